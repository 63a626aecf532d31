' Fetches lab-test rows for a chosen date range from a web API into a grid, and can write that
' grid to an Excel workbook. The date button formats both dates and passes query fragments to
' ShowTest. ShowTest sends an authorized GET, turns the JSON array into a DataTable and binds it,
' showing the export button only when rows arrived. ExportExcel reads the grid rather than the
' table, so it writes whatever ShowTest last bound.
Imports System.Globalization
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop
Public Class frmListTest
    Private _curCulture As CultureInfo
    Dim pPcucode As String

    Private Sub frmListTest_Load(sender As Object, e As EventArgs) Handles Me.Load
        _curCulture = CultureInfo.GetCultureInfo("en-US")
        If db.pcu_code <> "admin" Then
        Else
        End If
    End Sub
    ''' <summary>
    ''' Sends a GET with the bearer token and binds the result to the combo box. The request and
    ''' read sit outside the Try, so a network error reaches the caller, while a null table throws
    ''' inside the Try and is ignored.
    ''' </summary>
    Public Sub ShowPcuCode()
        Dim api_url As String = db.server_url + "/loadpcucode"
        Dim request As WebRequest = WebRequest.Create(api_url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Dim response = request.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)
        Dim reader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer = reader.ReadToEnd
        response.Close()
        ' Newtonsoft maps a JSON array of objects to rows, with property names becoming columns,
        ' so the display and value members below need pcuname and pcucode fields.
        Dim tb1 As DataTable = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
        Try
            If tb1.Rows.Count > 0 Then
                ComboBoxEx1.DataSource = tb1
                ComboBoxEx1.DisplayMember = "pcuname"
                ComboBoxEx1.ValueMember = "pcucode"
            Else
                ComboBoxEx1.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        ' Formatting with en-US keeps a Gregorian yyyy-MM-dd in the query even when the machine
        ' culture uses another calendar.
        Dim strDate = dtpStr.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))
        Dim stpDate = dtpStp.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))
        ' The two arguments are URL fragments joined in order after db.server_url, e.g.
        ' "/labreporttest?strdate=2020-01-01" + "&stpdate=2020-01-31".
        ShowTest("/labreporttest?strdate=" + strDate, "&stpdate=" + stpDate)
    End Sub
    Public Sub ShowTest(strdate As String, stpdate As String)
        ' No separator is added, so the fragments must carry their own path, ? and & characters.
        Dim api_url As String = db.server_url + strdate + stpdate
        Dim request As WebRequest = WebRequest.Create(api_url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Try
            ' GetResponse throws WebException on an error status; it is inside the Try.
            Dim response = request.GetResponse()
            Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)
            Dim reader = New StreamReader(response.GetResponseStream())
            Dim responseFromServer = reader.ReadToEnd
            response.Close()
            Dim tb1 As DataTable = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
            ' An empty result clears the grid and hides the export button, so export is offered
            ' only when rows are loaded. A failed request or a null table does the same and shows
            ' the error.
            If tb1.Rows.Count > 0 Then
                DataGridViewX1.DataSource = tb1
                ButtonX2.Visible = True
            Else
                DataGridViewX1.DataSource = Nothing
                ButtonX2.Visible = False
            End If
        Catch ex As Exception
            DataGridViewX1.DataSource = Nothing
            ButtonX2.Visible = False
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ผิดพลาด")
        End Try
    End Sub
    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        ExportExcel()
    End Sub
    Public Sub ExportExcel()
        _curCulture = CultureInfo.GetCultureInfo("en-US")
        ' The second-resolution timestamp keeps repeated exports from overwriting one another
        ' unless two happen in the same second.
        Dim strDateNow As String = DateTime.Now.ToString("yyyyMMddHHmmss")
        Dim fileName As String = "C:\ExportLab\TestAll" & strDateNow & ".xlsx"
        Dim m_objExcel As Excel.Application = Nothing
        Try
            m_objExcel = New Excel.ApplicationClass()
        Catch err As Exception

        End Try
        ' A failed construction is swallowed above, so Nothing here is the only sign that Excel
        ' could not be started.
        If m_objExcel Is Nothing Then
            MessageBox.Show("Excel is not Install.")
            Exit Sub
        End If
        Dim obj As Object
        ' Missing.Value fills the optional template argument, giving a default blank workbook.
        obj = System.Reflection.Missing.Value
        Dim workbook As Excel.Workbook = m_objExcel.Workbooks.Add(obj)
        Dim sheet As Excel.Worksheet = CType(workbook.Sheets("sheet1"), Excel.Worksheet)
        Dim colCount As Integer = DataGridViewX1.Columns.Count
        For Each column In DataGridViewX1.Columns
            ' Headers go in sheet row 1 at column Index+1, because Excel cells are 1-based.
            sheet.Cells(1, column.Index + 1).Value = column.Name
        Next
        For row As Integer = 0 To DataGridViewX1.Rows.Count - 1
            ' The loop runs to colCount but exits there, so with 3 columns only cols 0 to 2 are
            ' written. Grid row 0 lands in sheet row 2, below the headers.
            For col As Integer = 0 To colCount
                If col = colCount Then
                    Exit For
                End If
                sheet.Cells(row + 2, col + 1).Value = DataGridViewX1(col, row).Value
            Next
        Next
        ' Excel's SaveAs does not create C:\ExportLab, so the folder is created first.
        Try
            My.Computer.FileSystem.CreateDirectory("C:\ExportLab")
            workbook.SaveAs(fileName)
        Catch err As Exception
            MsgBox("ส่งออกไม่สำเร็จ " & err.Message, MsgBoxStyle.Critical, "ผลการส่งออก")
            ' Exit Sub still runs Finally, so Excel is closed and quit on failure too, and the
            ' success message is reached only after SaveAs returns.
            Exit Sub
        Finally
            workbook.Close()
            m_objExcel.Quit()
        End Try
        MsgBox("ส่งออกสำเร็จ จัดเก็บไฟล์ที่ " & fileName, MsgBoxStyle.Information, "ผลการส่งออก")
    End Sub
End Class

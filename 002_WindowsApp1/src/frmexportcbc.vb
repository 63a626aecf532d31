' Fetches CBC rows for a date range from the server as JSON, shows them in a grid and writes the
' grid to an Excel workbook. ButtonX1_Click formats both date pickers and calls one of two
' loaders, depending on whether db.pcu_code is "admin". Each loader sends a GET with the bearer
' token from db.jwt_token, turns the body into a DataTable, binds it to DataGridViewX1 and sets
' whether ButtonX2 is visible. ButtonX2 runs ExportExcel, which reads straight from the grid, so
' an export writes whatever the last load left there.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json

Public Class frmexportcbc
    Dim _curCulture As CultureInfo

    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click

        ' The en-US culture keeps the year Gregorian whatever the machine's culture is, so 5 March
        ' 2024 always becomes "2024-03-05".
        Dim strDateS = dtpStr.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))
        Dim strStp = dtpStp.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))
        pPcucode = ComboBoxEx1.SelectedValue
        ' Each argument carries its own query prefix, so the admin URL ends as
        ' "/showcbcpccadmin?strdate=2024-03-01&stpdate=2024-03-31". Other users also send
        ' db.user_token and db.pcu_code.
        If db.pcu_code = "admin" Then
            ShowCBCPccAdmin("/showcbcpccadmin?strdate=" + strDateS, "&stpdate=" + strStp)
        Else
            ShowCBCPcc("/showcbcpcc?strdate=" + strDateS, "&stpdate=" + strStp, "&userid=" + db.user_token, "&pcucode=" + db.pcu_code)
        End If
    End Sub
    ''' <summary>
    ''' Holds the SelectedValue of ComboBoxEx1 as it was at the last search click.
    ''' </summary>
    Dim pPcucode As String
    Public Sub ShowCBCPccAdmin(strdate As String, stpdate As String)
        ' The URL is plain concatenation of db.server_url and the prefixed parts; no separator is
        ' added here.
        Dim url = db.server_url + strdate + stpdate
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)
        Try
            ' GetResponse throws WebException on a non-success status. It is inside the Try.
            Dim response As WebResponse = request.GetResponse()
            Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)
            Dim dataStream As Stream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd()
            response.Close()
            ' If the body is JSON null, dt is Nothing. That, like a failed request, empties the grid,
            ' hides the export button and shows the error.
            Dim dt = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
            ' A result with zero rows is treated like a failure for display: the grid is cleared
            ' and ButtonX2 is hidden. No message is shown, so export is only offered when there is
            ' data to write.
            If dt.Rows.Count > 0 Then
                DataGridViewX1.DataSource = dt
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
    Public Sub ShowCBCPcc(strdate As String, stpdate As String, userid As String, pcucode As String)
        ' Follows the same flow as ShowCBCPccAdmin. Only the first part starts with "?", and the
        ' others start with "&", so the first argument must stay first:
        ' "/showcbcpcc?strdate=…&stpdate=…&userid=…&pcucode=…".
        Dim url = db.server_url + strdate + stpdate + userid + pcucode
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)
        Try
            Dim response As WebResponse = request.GetResponse()
            Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)
            Dim dataStream As Stream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd()
            response.Close()
            Dim dt = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
            If dt.Rows.Count > 0 Then
                DataGridViewX1.DataSource = dt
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

    Private Sub frmexportcbc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _curCulture = CultureInfo.GetCultureInfo("en-US")
        If db.pcu_code = "admin" Then
        Else
        End If
    End Sub
    ''' <summary>
    ''' Fills ComboBoxEx1 from "/loadpcucode", showing pcuname and exposing pcucode as
    ''' SelectedValue. The request, read and deserialize happen before the Try, so network, HTTP or
    ''' parse errors reach the caller. Only the binding is guarded, and an empty list hides the
    ''' combo.
    ''' </summary>
    Public Sub ShowPcuCode()
        Dim url = db.server_url + "/loadpcucode"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        Dim dt = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
        Try
            If dt.Rows.Count > 0 Then
                ComboBoxEx1.DataSource = dt
                ComboBoxEx1.DisplayMember = "pcuname"
                ComboBoxEx1.ValueMember = "pcucode"
            Else
                ComboBoxEx1.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        ExportExcel()
    End Sub

    Public Sub ExportExcel()
        _curCulture = CultureInfo.GetCultureInfo("en-US")
        Dim pDate As String = DateTime.Now.ToString("yyyyMMddHHmmss")
        ' A 14-digit timestamp to the second. Two exports in the same second get the same name.
        ' The folder is created when missing.
        Dim pNamefile As String = "C:\ExportLab\CBC_PCC" & pDate & ".xlsx"
        Dim excel As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            ' Creating the COM application throws when Excel is not available. That exception is
            ' swallowed here and reported by the Nothing check below.
            excel = New Microsoft.Office.Interop.Excel.ApplicationClass()
        Catch ex As Exception

        End Try
        If excel Is Nothing Then
            MessageBox.Show("Excel is not Install.")
            Return
        End If
        Dim missing = System.Reflection.Missing.Value
        Dim workBooks As Microsoft.Office.Interop.Excel.Workbooks
        Dim workBook As Microsoft.Office.Interop.Excel.Workbook
        Dim workSheet As Microsoft.Office.Interop.Excel.Worksheet
        workBooks = excel.Workbooks
        workBook = workBooks.Add(missing)
        workSheet = workBook.Sheets("sheet1")
        Dim colCount As Integer
        colCount = DataGridViewX1.Columns.Count
        ' Row 1 holds the column names. Excel cells are 1-based, so grid column index 0 goes to
        ' column A.
        For Each column In DataGridViewX1.Columns
            workSheet.Cells(1, column.Index + 1).Value = column.Name
        Next
        ' Data starts at Excel row 2, one row below the header. Grid row 0, column 2 lands in
        ' Cells(2, 3). Every cell is written through its own COM call.
        For rowIndex As Integer = 0 To DataGridViewX1.Rows.Count - 1
            Dim colIndex As Integer = 0
            While (colIndex <> colCount)
                workSheet.Cells(rowIndex + 2, colIndex + 1).Value = DataGridViewX1(colIndex, rowIndex).Value
                colIndex += 1
            End While
        Next
        Try
            My.Computer.FileSystem.CreateDirectory("C:\ExportLab")
            workBook.SaveAs(pNamefile, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing)
        Catch ex As Exception
            MsgBox("ส่งออกไม่สำเร็จ " & ex.Message, MsgBoxStyle.Critical, "ผลการส่งออก")
            Exit Sub
        Finally
            workBook.Close(Type.Missing, Type.Missing, Type.Missing)
            excel.Quit()
        End Try
        ' Reached only when SaveAs did not throw, because the Catch leaves the method first.
        MsgBox("ส่งออกสำเร็จ จัดเก็บไฟล์ที่ " & pNamefile, MsgBoxStyle.Information, "ผลการส่งออก")
    End Sub

End Class

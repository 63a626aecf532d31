' A form that fetches rows for a chosen date range from the server's /showrh endpoint, shows them
' in a grid, and exports the grid to an Excel workbook under C:\ExportLab. Load fills a unit combo
' box from /loadpcucode, but only for the "admin" code in db. The search button captures the
' combo's value in pPcucode before querying. The export button becomes visible only after a query
' returns rows. All requests use db.server_url and send db.jwt_token as a bearer token.
Imports System.IO
Imports System.Net

Imports System.Security.Cryptography
Imports System.Globalization
Imports Newtonsoft.Json
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports Microsoft.Office.Interop

Public Class frmExportRh
    Dim _curCulture As CultureInfo
    ''' <summary>
    ''' Set from the combo on each search click; only the admin branch of ShowRh reads it.
    ''' </summary>
    Dim pPcucode As String  
    Private Sub ButtonX1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonX1.Click
        ' ShowRh gets db values, so the combo selection reaches the query only through pPcucode.
        pPcucode = ComboBoxEx1.SelectedValue
        ShowRh(db.user_token, db.pcu_code)
    End Sub
    Sub ShowRh(ByVal userid As String, ByVal pcucode As String)
        ' A fixed en-US culture keeps Gregorian year digits, so 5 March 2024 stays "2024-03-05"
        ' even where the machine culture uses a Buddhist-era calendar.
        Dim str_Strdate As String = dtpStr.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))
        Dim str_Stpdate As String = dtpStp.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))
        ' Admin sends the selected code as both userid and pcucode; other users send their own
        ' token and code.
        If pcucode = "admin" Then
            ShowGetRh("/showrh?strdate=" & str_Strdate, "&stpdate=" & str_Stpdate, "&userid=" & pPcucode, "&pcucode=" & pPcucode)
        Else
            ShowGetRh("/showrh?strdate=" & str_Strdate, "&stpdate=" & str_Stpdate, "&userid=" & db.user_token, "&pcucode=" & db.pcu_code)
        End If

    End Sub
    ''' <summary>
    ''' Each parameter is an already-prefixed query fragment, appended in order, giving e.g.
    ''' "/showrh?strdate=2024-01-01&amp;stpdate=2024-01-31&amp;userid=X&amp;pcucode=Y".
    ''' </summary>
    Sub ShowGetRh(ByVal strdate As String, ByVal stpdate As String, ByVal userid As String, ByVal pcucode As String)
        Dim _url As String = db.server_url & strdate & stpdate & userid & pcucode
        Dim _Request As System.Net.WebRequest = System.Net.HttpWebRequest.Create(_url)
        _Request.Method = "GET"
        _Request.ContentType = "application/json"
        _Request.Headers.Add("Authorization", "Bearer " & db.jwt_token)
        Try
            Dim _Response As WebResponse = _Request.GetResponse()
            Console.WriteLine(CType(_Response, HttpWebResponse).StatusDescription)
            Dim dataStream As Stream = _Response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            Dim sResponseFromServer As String = reader.ReadToEnd()
            _Response.Close()
            ' TryCast yields Nothing when the body is JSON null; reading Rows then throws. That, a
            ' request error or a parse error empties the grid, hides export and shows the error.
            Dim dtconv As DataTable = TryCast(JsonConvert.DeserializeObject(sResponseFromServer, GetType(DataTable)), DataTable)
            ' The export button is shown only when the grid holds rows.
            If dtconv.Rows.Count > 0 Then
                DataGridViewX1.DataSource = dtconv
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
    ''' <summary>
    ''' Unlike ShowGetRh, the request and parsing sit outside the Try, so network or JSON errors
    ''' reach the Load handler. Only the Rows check is guarded, and failures there are silently
    ''' ignored.
    ''' </summary>
    Sub ShowPcuCode()
        Dim _url As String = db.server_url & "/loadpcucode"
        Dim _Request As System.Net.WebRequest = System.Net.HttpWebRequest.Create(_url)
        _Request.Method = "GET"
        _Request.ContentType = "application/json"
        _Request.Headers.Add("Authorization", "Bearer " & db.jwt_token)
        Dim _Response As WebResponse = _Request.GetResponse()
        Console.WriteLine(CType(_Response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = _Response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim sResponseFromServer As String = reader.ReadToEnd()
        _Response.Close()
        Dim dtconv As DataTable = TryCast(JsonConvert.DeserializeObject(sResponseFromServer, GetType(DataTable)), DataTable)
        Try
            ' The server's JSON must contain pcuname and pcucode columns for these bindings to
            ' work.
            If dtconv.Rows.Count > 0 Then
                ComboBoxEx1.DataSource = dtconv
                ComboBoxEx1.DisplayMember = "pcuname"
                ComboBoxEx1.ValueMember = "pcucode"
            Else
                ' An empty list hides the combo that Load has just shown.
                ComboBoxEx1.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmExportRh_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _curCulture = System.Globalization.CultureInfo.GetCultureInfo("en-US")
        If db.pcu_code = "admin" Then
            ComboBoxEx1.Visible = True
            ShowPcuCode()
        End If

    End Sub
    Sub ExportExcel()
        _curCulture = System.Globalization.CultureInfo.GetCultureInfo("en-US")
        Dim pMakeDate As String = Date.Now.ToString("yyyyMMddHHmmss")
        ' The folder is created when missing. Two exports in the same second get the same name.
        Dim fn As String = "C:\ExportLab\anc_rhtyping" & pMakeDate & ".xlsx"
        Dim xcelapp As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            ' Creating the Excel application throws when Excel is absent; the empty Catch leaves
            ' xcelapp as Nothing for the check below.
            xcelapp = New Microsoft.Office.Interop.Excel.Application
        Catch ex As Exception

        End Try
        Dim xcelbook As Microsoft.Office.Interop.Excel.Workbook
        Dim xcelsheet As Microsoft.Office.Interop.Excel.Worksheet
        If xcelapp Is Nothing Then
            MessageBox.Show("Excel is not Install.")
            Exit Sub
        End If
        Dim misval As Object = System.Reflection.Missing.Value
        xcelbook = xcelapp.Workbooks.Add(misval)
        xcelsheet = xcelbook.Sheets("sheet1")
        Dim maxColumn As Integer = DataGridViewX1.Columns.Count
        ' Column names fill row 1, and data starts at row 2, because Excel cells are 1-based.
        For Each col In DataGridViewX1.Columns
            xcelsheet.Cells(1, col.Index + 1).Value = col.Name
        Next
        For rowNumber = 0 To DataGridViewX1.Rows.Count - 1
            ' The loop bound includes maxColumn but exits on it, so with 3 columns only indexes 0,
            ' 1 and 2 are written.
            For ColNumber = 0 To maxColumn
                If ColNumber = maxColumn Then
                    Exit For
                End If
                xcelsheet.Cells(rowNumber + 2, ColNumber + 1).Value = DataGridViewX1.Item(ColNumber, rowNumber).Value
            Next
        Next
        Try
            My.Computer.FileSystem.CreateDirectory("C:\ExportLab")
            xcelbook.SaveAs(fn, misval, misval, misval, misval, misval, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange, misval, misval, misval, misval, misval)
        Catch ex As Exception
            MsgBox("ส่งออกไม่สำเร็จ " & ex.Message, MsgBoxStyle.Critical, "ผลการส่งออก")
            Exit Sub
        Finally
            ' The Finally clause runs even after the Catch's Exit Sub, so the workbook is closed
            ' and Excel quits whether or not the save succeeded.
            xcelbook.Close(misval, misval, misval)
            xcelapp.Quit()
        End Try
        ' Reached only when SaveAs did not throw.
        MsgBox("ส่งออกสำเร็จ จัดเก็บไฟล์ที่ " & fn, MsgBoxStyle.Information, "ผลการส่งออก")
    End Sub

    Private Sub ButtonX2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX2.Click
        ExportExcel()
    End Sub

End Class

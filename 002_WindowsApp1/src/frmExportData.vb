' Looks up lab names from a web server, fetches a date-ranged report for the chosen lab into a
' grid, and saves that grid as an Excel workbook. Each request is a GET that sends the bearer
' token in jwt_token. On load, LoadLabName fills the combo box. ButtonX1_Click maps the selected
' lab code to a report endpoint and calls ShowReport, which binds the returned table and shows the
' export button only when there are rows. ButtonX2_Click then runs ExportExcel, which reads the
' labname stored by the last report click to name the file, so exporting relies on a report having
' been run first.
Imports Newtonsoft.Json
Imports System.Net
Imports System.IO
Imports System.Globalization
Public Class frmExportData
    ''' <summary>
    ''' Holds the first cell of the first row returned by LoadLabFiles, and keeps its previous value
    ''' if that lookup yields no rows.
    ''' </summary>
    Dim pFiles As String
    Dim _curCulture As CultureInfo
    ''' <summary>
    ''' Set from the combo box text each time a known lab code is reported, and used by ExportExcel
    ''' as the file name prefix; before any report it is Nothing, which concatenates as an empty
    ''' string.
    ''' </summary>
    Dim labname As String
    ''' <summary>
    ''' LoadLabName's request and JSON parsing run outside its Try, so an HTTP or parse error there
    ''' is raised from this Load handler.
    ''' </summary>
    Private Sub frmExportData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _curCulture = CultureInfo.GetCultureInfo("en-US")
        LoadLabName()
    End Sub
    ''' <summary>
    ''' Json.NET turns a JSON array of objects into a DataTable whose column names come from the
    ''' property names, so the reply must carry labname and labcode fields for the binding below.
    ''' </summary>
    Sub LoadLabName()
        Dim sUrl As String
        sUrl = server_url & "/loadlabname"
        Dim request As WebRequest = WebRequest.Create(sUrl)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)
        Dim reader As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        Dim dt = CType(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
        Try
            ComboBoxEx1.DataSource = dt
            ' ValueMember makes SelectedValue the lab code that ButtonX1_Click compares against
            ' its fixed list.
            ComboBoxEx1.DisplayMember = "labname"
            ComboBoxEx1.ValueMember = "labcode"
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes grid column names into row 1 and grid values from row 2 on; Excel cells are 1-based,
    ''' so grid cell (column 0, row 0) goes to ws.Cells(2, 1).
    ''' </summary>
    Sub ExportExcel()
        _curCulture = CultureInfo.GetCultureInfo("en-US")
        Dim Ttime As String = Date.Now.ToString("yyyyMMddHHmmss")
        ' Example: lab "HCT" exported at 14:05:09 on 31 Jan 2020 gives
        ' C:\ExportLab\HCT20200131140509.xlsx. The folder is created when missing, and the
        ' timestamp to the second keeps repeat exports apart.
        Dim PathFile As String = "C:\ExportLab\" & labname & Ttime & ".xlsx"
        Dim excel As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            ' If Excel cannot be started through COM, the exception is swallowed and excel stays
            ' Nothing, which selects the message branch below.
            excel = New Microsoft.Office.Interop.Excel.Application
        Catch ex As Exception

        End Try
        If excel Is Nothing Then
            MessageBox.Show("Excel is not Install.")
        Else
            Dim vIntTotalColumn As Integer
            Dim wb As Microsoft.Office.Interop.Excel.Workbook
            Dim ws As Microsoft.Office.Interop.Excel.Worksheet
            Dim oMissing As Object
            oMissing = System.Reflection.Missing.Value
            wb = excel.Workbooks.Add(oMissing)
            ' Looks up the worksheet by name in the new workbook.
            ws = wb.Sheets("sheet1")
            vIntTotalColumn = Me.DataGridViewX1.Columns.Count
            For Each lColumn In Me.DataGridViewX1.Columns
                ws.Cells(1, lColumn.Index + 1).Value = lColumn.Name
            Next
            For I = 0 To Me.DataGridViewX1.Rows.Count - 1
                For c = 0 To vIntTotalColumn - 1
                    If vIntTotalColumn = c Then Exit For
                    ws.Cells(I + 2, c + 1).Value = Me.DataGridViewX1.Item(c, I).Value
                Next
            Next
            Try
                ' CreateDirectory does nothing when the folder already exists, so repeat exports
                ' reuse it.
                My.Computer.FileSystem.CreateDirectory("C:\ExportLab")
                ' Only the access mode is given; every other SaveAs argument is passed as missing
                ' so Excel applies its own defaults.
                wb.SaveAs(PathFile, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlExclusive, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing)
            Catch ex As Exception
                ' On failure the exception text is shown and the method leaves before the success
                ' message, while the Finally block still runs.
                MsgBox("ส่งออกไม่สำเร็จ " & ex.Message, MsgBoxStyle.Critical, "ผลการส่งออก")
                Exit Sub
            Finally
                ' Closes the workbook and quits Excel on both the success and failure paths,
                ' including the Exit Sub above.
                wb.Close(System.Type.Missing, System.Type.Missing, System.Type.Missing)
                excel.Quit()
            End Try
            MsgBox("ส่งออกสำเร็จ จัดเก็บไฟล์ที่ " & PathFile, MsgBoxStyle.Information, "ผลการส่งออก")
        End If
    End Sub
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        Dim dateStr As String
        Dim dateStp As String
        ' Formatting with en-US fixes a Gregorian yyyy-MM-dd string whatever the machine culture
        ' is, for example 2020-01-31.
        dateStr = dtpStr.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))
        dateStp = dtpStp.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))
        Dim labcode As String
        ' A code not in the list below matches no branch, so nothing is requested and labname and
        ' the grid keep their earlier values.
        labcode = ComboBoxEx1.SelectedValue
        If labcode = "222" Then
            ' ShowReport joins its arguments with nothing in between, so each part carries its own
            ' "?" or "&". Example:
            ' "/labreporttg?strdate=2020-01-01&stpdate=2020-01-31&userid=...&pcucode=...".
            ShowReport("/labreportbun?strdate=", dateStr, "&stpdate=" & dateStp, "&userid=" & user_token, "&pcucode=" & pcu_code)
            ' labname is updated after ShowReport returns, even when that request failed and
            ' cleared the grid.
            labname = ComboBoxEx1.Text
        ElseIf labcode = "039" Then
            ShowReport("/labreporttg?strdate=", dateStr, "&stpdate=" & dateStp, "&userid=" & user_token, "&pcucode=" & pcu_code)
            labname = ComboBoxEx1.Text
        ElseIf labcode = "037" Then
            ShowReport("/labreportldl?strdate=", dateStr, "&stpdate=" & dateStp, "&userid=" & user_token, "&pcucode=" & pcu_code)
            labname = ComboBoxEx1.Text
        ElseIf labcode = "002" Then 'HCT
            ShowReport("/labreporthct?strdate=", dateStr, "&stpdate=" & dateStp, "&userid=" & user_token, "&pcucode=" & pcu_code)
            labname = ComboBoxEx1.Text
        ElseIf labcode = "229" Then 'MCV
            ' Every branch passes the same date, user and pcu arguments and differs only in the
            ' endpoint path.
            ShowReport("/labreportmcv?strdate=", dateStr, "&stpdate=" & dateStp, "&userid=" & user_token, "&pcucode=" & pcu_code)
            labname = ComboBoxEx1.Text
        ElseIf labcode = "126" Then
            ShowReport("/labreportdcip?strdate=", dateStr, "&stpdate=" & dateStp, "&userid=" & user_token, "&pcucode=" & pcu_code)
            labname = ComboBoxEx1.Text
        ElseIf labcode = "076" Then 'ABO
            ShowReport("/labreportabo?strdate=", dateStr, "&stpdate=" & dateStp, "&userid=" & user_token, "&pcucode=" & pcu_code)
            labname = ComboBoxEx1.Text
        ElseIf labcode = "077" Then 'RH
            ShowReport("/labreportrh?strdate=", dateStr, "&stpdate=" & dateStp, "&userid=" & user_token, "&pcucode=" & pcu_code)
            labname = ComboBoxEx1.Text
        ElseIf labcode = "070" Then 'AG
            ShowReport("/labreportag?strdate=", dateStr, "&stpdate=" & dateStp, "&userid=" & user_token, "&pcucode=" & pcu_code)
            labname = ComboBoxEx1.Text
        ElseIf labcode = "061" Then 'VDRL
            ShowReport("/labreportvdrl?strdate=", dateStr, "&stpdate=" & dateStp, "&userid=" & user_token, "&pcucode=" & pcu_code)
            labname = ComboBoxEx1.Text
        ElseIf labcode = "225" Then
            ShowReport("/labreporthba?strdate=", dateStr, "&stpdate=" & dateStp, "&userid=" & user_token, "&pcucode=" & pcu_code)
            labname = ComboBoxEx1.Text
        End If
    End Sub

    ''' <summary>
    ''' This button becomes visible only after ShowReport binds a table with at least one row.
    ''' </summary>
    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        ExportExcel()
    End Sub
    ''' <summary>
    ''' Joins server_url and the five pieces into one URL, requests it, and rebinds the grid from
    ''' the JSON table the server returns.
    ''' </summary>
    Sub ShowReport(ByVal purl As String, ByVal strdate As String, ByVal stpdate As String, ByVal userid As String, ByVal pcucode As String)
        Dim sUrl As String
        sUrl = server_url & purl & strdate & stpdate & userid & pcucode
        Dim request As WebRequest = WebRequest.Create(sUrl)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Try
            ' A non-success HTTP status throws here, inside the Try.
            Dim response As WebResponse = request.GetResponse()
            Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)
            Dim reader As StreamReader = New StreamReader(response.GetResponseStream())
            Dim responseFromServer As String = reader.ReadToEnd()
            response.Close()
            Dim dt = CType(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
            ' The export button is shown only when rows came back, so ExportExcel never runs on an
            ' empty grid. A failed request or JSON that does not parse as a table empties the grid,
            ' hides the button and shows the error.
            If (dt.Rows.Count > 0) Then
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
    ''' <summary>
    ''' Requests /labfiles for one lab code and keeps only the first cell of the reply.
    ''' </summary>
    Sub LoadLabFiles(ByVal labcode As String)
        Dim sUrl As String
        sUrl = server_url & "/labfiles?labcode=" & labcode
        Dim request As WebRequest = WebRequest.Create(sUrl)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)
        Dim reader As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = reader.ReadToEnd()
        Dim dt = CType(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
        Try
            ' The cell value is converted implicitly to String; an empty table makes Rows(0)
            ' throw, and the empty Catch leaves pFiles as it was.
            pFiles = dt.Rows(0).Item(0)
        Catch ex As Exception

        End Try
    End Sub
End Class

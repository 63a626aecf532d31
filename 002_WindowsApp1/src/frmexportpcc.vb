' Builds a lab report for a date range by driving a fixed sequence of authorized requests against
' server_url, shows the returned rows in a grid, and can export that grid to an Excel workbook.
' The run button calls createtablepcc, which chains into inserttablepcc. That method posts the
' dates and codes, runs the thirteen update routes in order, reads the rows through ShowPcc and
' finally calls deletetablepcc. All requests share the global server_url and jwt_token, and the
' user codes come from the globals user_token and pcu_code. For an "admin" user, the load event
' fills a combo box, and its selected code is copied into pPcucode at click time before the chain
' starts.
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports System.Text
Imports System.Globalization
Imports System.Reflection

Public Class frmexportpcc
    Private _curCulture As CultureInfo
    ''' <summary>
    ''' Holds the combo's selected code, captured on each click; only the admin path of
    ''' inserttablepcc reads it, where it fills both userid and pcucode.
    ''' </summary>
    Private pPcucode As String
    ''' <summary>
    ''' Sends a POST with no body, authorized by the bearer token, and reads and discards the reply
    ''' text. GetResponse throws a WebException on an error status, so inserttablepcc runs only
    ''' after the create call has succeeded.
    ''' </summary>
    Public Sub createtablepcc()
        Dim url As String = server_url + "/createtablepcc"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        inserttablepcc(user_token, pcu_code)
    End Sub
    ''' <summary>
    ''' The pcucode parameter only selects the admin branch. On the other branch, the body takes its
    ''' unit code from the global pcu_code, not from this parameter.
    ''' </summary>
    Public Sub inserttablepcc(userid As String, pcucode As String)
        Dim url As String = server_url + "/inserttablepcc"
        ' An explicit en-US culture pins the Gregorian calendar and ASCII digits whatever the
        ' current culture is, so 15 January 2020 always becomes "2020-01-15".
        Dim d1 As String = dtpStr.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))
        Dim d2 As String = dtpStp.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        Dim postData As String
        If (pcucode = "admin") Then
            ' For admin, the unit chosen in the combo fills both userid and pcucode, so the
            ' request targets that unit rather than the admin account.
            postData = "{""userid"":""" & pPcucode & """,""pcucode"":""" & pPcucode & """,""datestr"":""" & d1 & """,""datestp"":""" & d2 & """}"
        Else
            postData = "{""userid"":""" & userid & """,""pcucode"":""" & pcu_code & """,""datestr"":""" & d1 & """,""datestp"":""" & d2 & """}"
        End If

        ' ContentLength must be the UTF-8 byte count rather than the character count; the two
        ' differ as soon as the text holds any non-ASCII character.
        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(postData)
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        request.ContentLength = byteArray.Length
        ' The body is written and the request stream closed before GetResponse, so the whole JSON
        ' has been sent when the reply is awaited.
        Dim dataStream As Stream = request.GetRequestStream()
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        dataStream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        ' These calls run only after the insert POST has returned, and before ShowPcc reads the
        ' result. Each call blocks, and any exception stops the chain here; the click handler then
        ' shows it and runs deletetablepcc.
        updatetablecr()
        updatetablehchol()
        updatetablelchol()
        updatetabletchol()
        updatetabletgpcc()
        updatetablehba1cpcc()
        updatetableuric()
        updatetablefbs()
        updatetablecl()
        updatetableco2()
        updatetablegap()
        updatetablek()
        updatetablena()
        If (pcucode = "admin") Then
            ' ShowPcc joins these four fragments after server_url, which gives a URL like
            ' "/showpcc?strdate=2020-01-15&stpdate=2020-01-31&userid=...&pcucode=...". Admin
            ' requests use the showpccadmin route instead.
            ShowPcc("/showpccadmin?strdate=" + d1, "&stpdate=" + d2, "&userid=" + pPcucode, "&pcucode=" + pPcucode)
        Else
            ShowPcc("/showpcc?strdate=" + d1, "&stpdate=" + d2, "&userid=" + user_token, "&pcucode=" + pcu_code)
        End If

        ' The grid keeps its own DataTable in memory, so dropping the server table after ShowPcc
        ' has bound the rows leaves the displayed result intact.
        deletetablepcc()
    End Sub
    ''' <summary>
    ''' Like the other twelve update methods, this posts with no body to a single fixed route and
    ''' discards the reply. Only the route and the bearer token reach the server, with no dates or
    ''' codes. A non-success status throws and stops the chain in inserttablepcc.
    ''' </summary>
    Public Sub updatetablegap()
        Dim url As String = server_url + "/updatetablegap"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' Eleventh step of the update chain; it follows updatetablegap and comes before updatetablena.
    ''' </summary>
    Public Sub updatetablek()
        Dim url As String = server_url + "/updatetablek"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' Last update step; ShowPcc reads the result only after this call returns.
    ''' </summary>
    Public Sub updatetablena()
        Dim url As String = server_url + "/updatetablena"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' Ninth step of the chain, run after updatetablefbs.
    ''' </summary>
    Public Sub updatetablecl()
        Dim url As String = server_url + "/updatetablecl"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' Tenth step of the chain, run after updatetablecl and before updatetablegap.
    ''' </summary>
    Public Sub updatetableco2()
        Dim url As String = server_url + "/updatetableco2"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' Eighth step of the chain, run after updatetableuric.
    ''' </summary>
    Public Sub updatetablefbs()
        Dim url As String = server_url + "/updatetablefbs"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' Seventh step of the chain, run after updatetablehba1cpcc.
    ''' </summary>
    Public Sub updatetableuric()
        Dim url As String = server_url + "/updatetableuric"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' Sixth step of the chain, run after updatetabletgpcc.
    ''' </summary>
    Public Sub updatetablehba1cpcc()
        Dim url As String = server_url + "/updatetablehba1cpcc"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' Fifth step of the chain, run after the three cholesterol-named updates.
    ''' </summary>
    Public Sub updatetabletgpcc()
        Dim url As String = server_url + "/updatetabletgpcc"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' First update in the chain, so every later update runs only once this route has answered
    ''' without an error status.
    ''' </summary>
    Public Sub updatetablecr()
        Dim url As String = server_url + "/updatetablecr"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' Second step of the chain, run between updatetablecr and updatetablelchol.
    ''' </summary>
    Public Sub updatetablehchol()
        Dim url As String = server_url + "/updatetablehchol"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' Third step of the chain, run before updatetabletchol.
    ''' </summary>
    Public Sub updatetablelchol()
        Dim url As String = server_url + "/updatetablelchol"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' Fourth step of the chain, run before updatetabletgpcc.
    ''' </summary>
    Public Sub updatetabletchol()
        Dim url As String = server_url + "/updatetabletchol"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' The four arguments are URL fragments joined in order with no separator or encoding. Each one
    ''' must therefore carry its own "?" or "&amp;" prefix, and its value must already be safe
    ''' inside a query string.
    ''' </summary>
    Public Sub ShowPcc(strdate As String, stpdate As String, userid As String, pcucode As String)
        Dim url As String = server_url + strdate + stpdate + userid + pcucode
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        ' TryCast gives Nothing when the payload is not a table, and then dt.Rows throws inside
        ' the Try, whose Catch empties the grid and shows the error. A malformed JSON body throws
        ' from DeserializeObject, which sits outside the Try, so that error reaches the caller.
        Dim dt As DataTable = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
        Try
            ' Any rows bind to the grid and reveal the export button. Zero rows clear the grid and
            ' hide the button, so ExportExcel cannot be reached from an empty report.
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
    ''' <summary>
    ''' Called in two places: at the end of a successful chain from inserttablepcc, and from the
    ''' click handler after any failure, where a second error from this call is ignored.
    ''' </summary>
    Public Sub deletetablepcc()
        Dim url As String = server_url + "/deletetablepcc"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' The culture is set on every load. Only an admin user gets the combo shown and the extra
    ''' request for the unit list.
    ''' </summary>
    Private Sub frmexportpcc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _curCulture = CultureInfo.GetCultureInfo("en-US")
        If pcu_code = "admin" Then
            ComboBoxEx1.Visible = True
            ' ShowPcuCode makes its request outside any Try, so a network failure or malformed
            ' JSON there escapes from this Load handler.
            ShowPcuCode()
        Else

        End If

    End Sub

    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        ' The value is read for every user, but only the admin branch of inserttablepcc uses it.
        ' Assigning the Object SelectedValue to a String depends on implicit conversion.
        pPcucode = ComboBoxEx1.SelectedValue
        Try
            createtablepcc()
        Catch ex As Exception
            ' A failed step stops the chain: its error is shown and the report table is dropped.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ผิดพลาด")
            ' The inner Try keeps a failing cleanup from hiding the first error, which has already
            ' been shown.
            Try
                deletetablepcc()
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Fetches the unit list and binds it to the combo. DisplayMember shows the pcuname column, and
    ''' ValueMember makes SelectedValue return the pcucode column that the click handler copies into
    ''' pPcucode.
    ''' </summary>
    Public Sub ShowPcuCode()
        Dim url As String = server_url + "/loadpcucode"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        Dim dt As DataTable = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
        Try
            If dt.Rows.Count > 0 Then
                ComboBoxEx1.DataSource = dt
                ComboBoxEx1.DisplayMember = "pcuname"
                ComboBoxEx1.ValueMember = "pcucode"
            Else
                ' An empty list hides the combo. If the list stays empty, the admin chain posts
                ' whatever SelectedValue holds on the hidden combo.
                ComboBoxEx1.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        ExportExcel()
    End Sub
    ''' <summary>
    ''' Copies the grid cell by cell into a new workbook through Excel automation, saves it under a
    ''' timestamped name and always closes Excel afterwards.
    ''' </summary>
    Public Sub ExportExcel()
        _curCulture = CultureInfo.GetCultureInfo("en-US")
        Dim timestamp As String = DateTime.Now().ToString("yyyyMMddHHmmss")
        ' The folder is created when missing, before SaveAs.
        Dim fileName = "C:\ExportLab\" & "PCC" + timestamp + ".xlsx"
        Dim app As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            ' If the Excel COM object cannot be created, the exception is swallowed and app stays
            ' Nothing, which the check below turns into a message and an early exit.
            app = New Microsoft.Office.Interop.Excel.Application()
        Catch ex As Exception

        End Try
        Dim book As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Dim sheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim misValue As Object
        Dim cols As Integer
        If app Is Nothing Then
            MessageBox.Show("Excel is not Install.")
            Exit Sub
        End If
        misValue = System.Reflection.Missing.Value
        book = app.Workbooks.Add(misValue)
        ' The first worksheet is looked up by the name "sheet1" in the workbook that Workbooks.Add
        ' has just created.
        sheet = book.Sheets("sheet1")
        cols = DataGridViewX1.Columns.Count
        ' Row 1 holds the headers. Excel cells are 1-based, so grid column index 0 goes to Excel
        ' column 1.
        For Each iColumn As Object In DataGridViewX1.Columns
            sheet.Cells(1, iColumn.Index + 1).Value = iColumn.Name
        Next

        ' Data starts in row 2. Grid row 0, column 0 lands in cell (2, 1), and grid row 3, column
        ' 2 lands in cell (5, 3).
        For i As Integer = 0 To DataGridViewX1.Rows.Count - 1
            Dim j As Integer = 0
            While j <> cols
                sheet.Cells(i + 2, j + 1).Value = DataGridViewX1.Item(j, i).Value
                j = j + 1
            End While

        Next
        Try
            My.Computer.FileSystem.CreateDirectory("C:\ExportLab")
            ' Only the file name and access mode are given. Every other SaveAs option is passed as
            ' Missing.Value so that Excel's defaults apply.
            book.SaveAs(fileName, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value)
        Catch ex As Exception
            MsgBox("ส่งออกไม่สำเร็จ " & ex.Message, MsgBoxStyle.Critical, "ผลการส่งออก")
            Exit Sub
        Finally
            ' Finally also runs after the Exit Sub in the Catch, so the workbook is closed and
            ' Excel quit whether or not the save succeeded.
            book.Close()
            app.Quit()
        End Try
        ' Reached only when SaveAs did not throw; the message shows the full path of the saved
        ' file.
        MsgBox("ส่งออกสำเร็จ จัดเก็บไฟล์ที่ " & fileName, MsgBoxStyle.Information, "ผลการส่งออก")
    End Sub

End Class

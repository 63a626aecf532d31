' Produces a report on the server through a chain of authenticated HTTP calls, shows the returned
' rows in a grid and can save them to an Excel workbook. Every request joins a path to
' db.server_url and sends db.jwt_token as a bearer header. A click on ButtonX1 starts the chain:
' createtableanc, inserttableanc, nine update calls, ShowAnc, then deletetableanc, all run
' synchronously on the UI thread. pPcucode holds the unit picked in ComboBoxEx1, which is filled
' only for the admin account, and the admin branches use it in place of the signed-in user's
' values. ExportExcel writes whatever the grid holds at that moment.
Imports Newtonsoft.Json
Imports System.IO
Public Class frmexportanc

    Private _curCulture As Globalization.CultureInfo
    ''' <summary>
    ''' Unit code read from ComboBoxEx1 on each ButtonX1 click; in the admin branches it fills both
    ''' the userid and pcucode values of the insert body and the show query.
    ''' </summary>
    Private pPcucode As String
    ''' <summary>
    ''' purl is appended to the base address in db.server_url. The insert always follows, using the
    ''' signed-in user's token and unit code.
    ''' </summary>
    Public Sub createtableanc(ByVal purl As String)

        ' The two parts are joined by plain concatenation with no separator added, so the caller
        ' supplies the leading slash, as ButtonX1_Click does with "/createtableanc".
        Dim url As String = db.server_url & purl

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "POST"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        ' Nothing is written to the request stream, so the POST goes out with an empty body, as in
        ' each update call and deletetableanc.
        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        ' Reading to the end and closing the response releases the connection before the next
        ' request in the chain.
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()
        ' Reached only if the create request returned without an exception, so the table exists
        ' before rows are inserted.
        inserttableanc(db.user_token, db.pcu_code)
    End Sub

    Public Sub updatetablehivab()

        Dim url As String = db.server_url & "/updatehivab"

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "POST"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' First of the nine update calls. Each one sends the same empty-body POST to its own route and
    ''' differs from the others only in that path.
    ''' </summary>
    Public Sub updatetableabo()

        Dim url As String = db.server_url & "/updatetableabo"

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "POST"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()
    End Sub
    Public Sub updatetablerh()

        Dim url As String = db.server_url & "/updatetablerh"

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "POST"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()
    End Sub
    Public Sub updatetablehct()

        Dim url As String = db.server_url & "/updatetablehct"

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "POST"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()
    End Sub
    Public Sub updatetablemcv()

        Dim url As String = db.server_url & "/updatetablemcv"

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "POST"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()
    End Sub
    Public Sub updatetablemch()

        Dim url As String = db.server_url & "/updatetablemch"

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "POST"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()
    End Sub
    Public Sub updatetabledcip()

        Dim url As String = db.server_url & "/updatetabledcip"

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "POST"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()
    End Sub
    Public Sub updatetablevdrl()

        Dim url As String = db.server_url & "/updatetablevdrl"

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "POST"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()
    End Sub
    Public Sub updatetablehbsag()

        Dim url As String = db.server_url & "/updatetablehbsag"

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "POST"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()
    End Sub
    ''' <summary>
    ''' Runs at the end of a successful inserttableanc and again from the error path in
    ''' ButtonX1_Click. It can therefore run after a failed create call, when there may be no table
    ''' to drop.
    ''' </summary>
    Public Sub deletetableanc()

        Dim url As String = db.server_url & "/deletetableanc"

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "POST"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()

    End Sub

    ''' <summary>
    ''' The whole report runs in one fixed chain: create the table, insert rows for the date range,
    ''' run each lab update, read the rows back, then delete the table. Each request uses
    ''' GetResponse, which throws on a non-success HTTP status, so a failed step stops the chain and
    ''' the later steps do not run; the click handler then shows the error and drops the table.
    ''' </summary>
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        ' SelectedValue is the pcucode column bound in ShowPcuCode. For non-admin users Load never
        ' fills the combo, so this is Nothing, and only the admin branches read it.
        pPcucode = ComboBoxEx1.SelectedValue
        Try
            createtableanc("/createtableanc")
        Catch ex As Exception
            ' A failed step stops the chain: its error is shown and the report table is dropped.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ผิดพลาด")
            Try
                ' The nested Try keeps an error from dropping the table from replacing the message
                ' already shown for the original failure.
                deletetableanc()
            Catch
            End Try
        End Try
    End Sub
    Public Sub inserttableanc(ByVal userid As String, pcucode As String)

        Dim url As String = db.server_url & "/inserttableanc"

        ' Formatting with en-US gives a Gregorian year and ASCII digits in yyyy-MM-dd form,
        ' whatever the machine's own culture and calendar are.
        Dim strdate As String = dtpStr.Value.ToString("yyyy-MM-dd", New Globalization.CultureInfo("en-US"))
        Dim stpdate As String = dtpStp.Value.ToString("yyyy-MM-dd", New Globalization.CultureInfo("en-US"))

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "POST"

        Dim JSONdata As String

        ' The pcucode parameter is only tested for "admin". The Else branch reads db.pcu_code
        ' directly instead of the parameter, and it sends the caller's userid.
        If pcucode = "admin" Then
            JSONdata = "{""userid"":""" & pPcucode & """,""pcucode"":""" & pPcucode & """,""datestr"":""" & strdate & """,""datestp"":""" & stpdate & """}"
        Else
            JSONdata = "{""userid"":""" & userid & """,""pcucode"":""" & db.pcu_code & """,""datestr"":""" & strdate & """,""datestp"":""" & stpdate & """}"
        End If
        ' ContentLength must be the byte count of the UTF-8 encoding, not the string length,
        ' because non-ASCII characters take several bytes each.
        Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(JSONdata)

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        request.ContentLength = byteArray.Length

        ' The method, headers and ContentLength must be set before GetRequestStream, which begins
        ' sending the request.
        Dim dataStream As Stream = request.GetRequestStream()

        dataStream.Write(byteArray, 0, byteArray.Length)

        dataStream.Close()

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        dataStream = response.GetResponseStream()

        Dim reader As StreamReader = New StreamReader(dataStream)

        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        ' ShowAnc must come after all nine updates, and deletetableanc after ShowAnc, because the
        ' rows are read back before the table is dropped.
        updatetableabo()
        updatetablerh()
        updatetablehct()
        updatetablemcv()
        updatetablemch()
        updatetabledcip()
        updatetablevdrl()
        updatetablehbsag()
        updatetablehivab()
        If pcucode = "admin" Then
            ' ShowAnc only concatenates its four arguments, so the separators live in the
            ' arguments. The first piece opens the query with "?", and each later piece starts
            ' with "&", giving /showanc?strdate=<start>&stpdate=<stop>&userid=<id>&pcucode=<code>.
            ShowAnc("/showanc?strdate=" & strdate, "&stpdate=" & stpdate, "&userid=" & pPcucode, "&pcucode=" & pPcucode)
        Else
            ShowAnc("/showanc?strdate=" & strdate, "&stpdate=" & stpdate, "&userid=" & db.user_token, "&pcucode=" & db.pcu_code)
        End If

        deletetableanc()
    End Sub
    Public Sub ShowAnc(ByVal strdate As String, stpdate As String, ByVal userid As String, pcucode As String)

        ' No encoding is applied to any piece; the first argument carries the path and "?", and
        ' the others carry their "&name=" prefixes.
        Dim url As String = db.server_url & strdate & stpdate & userid & pcucode

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "GET"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()

        ' TryCast yields Nothing when the deserializer returns no DataTable. Text that is not
        ' valid JSON makes DeserializeObject throw here, outside the Try below, so the error
        ' reaches ButtonX1_Click, which shows it and drops the table.
        Dim dt As DataTable = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)

        Try
            ' If the response does not deserialize into a DataTable, dt is Nothing. Reading
            ' dt.Rows then throws, and the Catch empties the grid, hides export and shows the
            ' error.
            If dt.Rows.Count > 0 Then
                ' Rows go to the grid and the export button appears. An empty result clears the
                ' grid and hides the button, so there is nothing to export.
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
    ''' Works like ShowAnc with only two URL pieces, but its Catch is empty. If the response does
    ''' not yield a table, the grid and ButtonX2 keep their previous state and no message appears.
    ''' </summary>
    Public Sub ShowAncAdmin(ByVal strdate As String, stpdate As String)

        Dim url As String = db.server_url & strdate & stpdate

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "GET"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()

        Dim dt As DataTable = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)

        Try
            If dt.Rows.Count > 0 Then
                DataGridViewX1.DataSource = dt
                ButtonX2.Visible = True
            Else
                DataGridViewX1.DataSource = Nothing
                ButtonX2.Visible = False
            End If

        Catch ex As Exception
        End Try
    End Sub
    Private Sub frmexportanc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _curCulture = Globalization.CultureInfo.GetCultureInfo("en-US")
        ' Only the admin account gets the unit picker: here alone is ComboBoxEx1 made visible and
        ' filled.
        If db.pcu_code = "admin" Then
            ComboBoxEx1.Visible = True
            ' A network error in ShowPcuCode's request propagates out of Load, since its Try
            ' covers only the DataTable handling.
            ShowPcuCode()
        Else
        End If

    End Sub
    Public Sub ExportExcel()
        _curCulture = Globalization.CultureInfo.GetCultureInfo("en-US")

        ' A timestamp down to the second gives each export its own name, for example anc followed
        ' by fourteen digits and .xlsx. Two exports in the same second would get the same name.
        Dim curdate As String = DateTime.Now.ToString("yyyyMMddHHmmss")

        Dim strExportFile As String = "C:\ExportLab\anc" & curdate & ".xlsx"

        Dim oExcel As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim oBook As Microsoft.Office.Interop.Excel.Workbook
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet

        'Start Excel and get Application object. 
        Try
            ' Creating the COM Application object throws when Excel is not registered. The
            ' exception is swallowed, and the Nothing check below reports the problem instead.
            oExcel = New Microsoft.Office.Interop.Excel.Application()
        Catch ex As Exception

        End Try
        If oExcel Is Nothing Then
            MessageBox.Show("Excel is not Install.")
            Exit Sub
        End If

        'Get a new Workbook.

        Dim oMissing As Object = Reflection.Missing.Value

        ' Workbooks.Add with Missing creates a workbook from the default template, and the
        ' worksheet is then looked up by its name.
        oBook = oExcel.Workbooks.Add(oMissing)
        oSheet = oBook.Sheets("sheet1")

        Dim colcnt As Integer = DataGridViewX1.Columns.Count

        ' Add table Its Column Name header
        For Each column As Object In DataGridViewX1.Columns
            ' Excel cells are 1-based, so grid column index 0 goes to Excel column 1, and the
            ' header fills row 1.
            oSheet.Cells(1, column.Index + 1).Value = column.Name
        Next

        ' Add table Date of the data
        For rowIndex As Integer = 0 To DataGridViewX1.Rows.Count - 1
            For colIndex As Integer = 0 To colcnt - 1
                ' Data starts below the header: grid row 0, column index 2 lands in Excel row 2,
                ' column 3.
                oSheet.Cells(rowIndex + 2, colIndex + 1).Value = DataGridViewX1.Item(colIndex, rowIndex).Value
            Next
        Next

        ' The workbook is closed and Excel quits whether or not the save succeeds.
        Try
            ' CreateDirectory also succeeds when the folder already exists, so it runs before
            ' every save.
            My.Computer.FileSystem.CreateDirectory("C:\ExportLab")
            oBook.SaveAs(strExportFile)
        Catch ex As Exception
            MsgBox("ส่งออกไม่สำเร็จ " & ex.Message, MsgBoxStyle.Critical, "ผลการส่งออก")
            ' Exit Sub inside the Try still runs the Finally, so the workbook is closed and Excel
            ' quits before returning, and the success message is skipped.
            Exit Sub
        Finally
            'Quit Excel and clean up.
            oBook.Close()
            oExcel.Quit()
        End Try
        MsgBox("ส่งออกสำเร็จ จัดเก็บไฟล์ที่ " & strExportFile, vbOKOnly + vbInformation, "ผลการส่งออก")
    End Sub
    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        ExportExcel()
    End Sub
    ''' <summary>
    ''' Fills ComboBoxEx1 from /loadpcucode, showing pcuname and returning pcucode as SelectedValue,
    ''' which ButtonX1_Click copies into pPcucode. An empty list hides the combo. The empty Catch
    ''' also covers a response that does not deserialize to a table, which leaves the combo visible
    ''' but unbound.
    ''' </summary>
    Sub ShowPcuCode()
        Dim url As String = db.server_url & "/loadpcucode"

        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        request.Method = "GET"

        request.ContentType = "application/json"

        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, System.Net.HttpWebResponse).StatusDescription)

        Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()

        Dim dt As DataTable = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)

        Try
            If dt.Rows.Count > 0 Then
                ' Binding the table makes its first row the default selection, so a click before
                ' any choice uses that row's pcucode.
                ComboBoxEx1.DataSource = dt
                ComboBoxEx1.DisplayMember = "pcuname"
                ComboBoxEx1.ValueMember = "pcucode"
            Else
                ComboBoxEx1.Visible = False
            End If

        Catch ex As Exception
        End Try
    End Sub
End Class

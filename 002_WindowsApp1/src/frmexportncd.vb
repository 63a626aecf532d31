' Builds an NCD report through a chain of authenticated server calls, shows the returned rows in
' DataGridViewX1 and can save them as an Excel workbook. ButtonX1 calls createtablencd, which
' calls inserttablencd. That method posts the chosen date range, runs five update calls, loads the
' rows with ShowNcd and then calls deletetablencd. Every request goes to db.server_url with a
' Bearer header built from db.jwt_token. For the "admin" unit code, the load handler fills
' ComboBoxEx1, and its selected value, held in pPcucode, replaces both the user and the unit in
' the insert body and in the report query.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Excel = Microsoft.Office.Interop.Excel

Public Class frmexportncd
    ''' <summary>
    ''' Sends a POST with no body, reads the reply and discards it. It then starts the rest of the
    ''' chain by passing db.user_token and db.pcu_code to inserttablencd, so an exception from any
    ''' later step also surfaces here.
    ''' </summary>
    Public Sub createtablencd()

        Dim url As String = db.server_url & "/createtablencd"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response.GetResponseStream())

        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()
        inserttablencd(db.user_token, db.pcu_code)

    End Sub
    ''' <summary>
    ''' This and the next four update methods differ only in their endpoint path. Each sends an
    ''' empty POST, reads and ignores the reply body, and lets any request error propagate to
    ''' inserttablencd and from there to the click handler.
    ''' </summary>
    Public Sub updatetablebun()

        Dim url As String = db.server_url & "/updatetablebun"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response.GetResponseStream())

        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()

    End Sub
    Public Sub updatetabletg()

        Dim url As String = db.server_url & "/updatetabletg"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response.GetResponseStream())

        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()

    End Sub
    Public Sub updatetablelchol()

        ' The endpoint path ends in "ncd", unlike the method name.
        Dim url As String = db.server_url & "/updatetablelcholncd"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response.GetResponseStream())

        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()

    End Sub
    Public Sub updatetablehba1c()

        Dim url As String = db.server_url & "/updatetablehba1c"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response.GetResponseStream())

        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()

    End Sub
    Public Sub updatetablegfr()

        Dim url As String = db.server_url & "/updatetablegfr"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response.GetResponseStream())

        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()

    End Sub
    Public Sub deletetablencd()

        Dim url As String = db.server_url & "/deletetablencd"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response.GetResponseStream())

        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()
    End Sub
    Public Sub inserttablencd(userid As String, pcucode As String)
        Dim url As String = db.server_url & "/inserttablencd"
        ' The en-US culture forces Gregorian yyyy-MM-dd text whatever the machine's culture is, so
        ' 31 January 2020 is always sent as "2020-01-31".
        Dim datestr = dtpStr.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))
        Dim datestp = dtpStp.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))

        Dim req As WebRequest = WebRequest.Create(url)
        req.Method = "POST"
        Dim stdJson As String
        ' The test uses the pcucode argument, which createtablencd fills from db.pcu_code. In the
        ' admin case the combo selection fills both userid and pcucode; otherwise the userid
        ' argument and db.pcu_code are sent.
        If pcucode = "admin" Then
            stdJson = "{""userid"":""" & pPcucode & """,""pcucode"":""" & pPcucode & """,""datestr"":""" & datestr & """,""datestp"":""" & datestp & """}"
        Else
            stdJson = "{""userid"":""" & userid & """,""pcucode"":""" & db.pcu_code & """,""datestr"":""" & datestr & """,""datestp"":""" & datestp & """}"
        End If
        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(stdJson)
        req.ContentType = "application/json"
        req.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        ' ContentLength takes the UTF-8 byte count rather than the string length, so any multibyte
        ' characters in the body are counted correctly.
        req.ContentLength = byteArray.Length
        Dim dataStream As Stream = req.GetRequestStream()
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()
        ' The server calls run in a fixed order: insert into the table built by createtablencd,
        ' run the five updates, read the rows into the grid, then delete. Any exception along the
        ' way stops the chain, and the click handler shows it and runs deletetablencd.
        Dim response As WebResponse = req.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)
        dataStream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        ' The updates start only after the insert's reply has been read, so they run against rows
        ' already inserted.
        updatetablebun()
        updatetabletg()
        updatetablelchol()
        updatetablehba1c()
        updatetablegfr()
        ' ShowNcd concatenates its four arguments in order, so the first must carry the path and
        ' the "?". The URL then reads
        ' "/showncd?strdate=2020-01-01&stpdate=2020-01-31&userid=…&pcucode=…".
        If pcucode = "admin" Then
            ShowNcd("/showncd?strdate=" & datestr, "&stpdate=" & datestp, "&userid=" & pPcucode, "&pcucode=" & pPcucode)
        Else
            ShowNcd("/showncd?strdate=" & datestr, "&stpdate=" & datestp, "&userid=" & db.user_token, "&pcucode=" & db.pcu_code)

        End If
        ' The grid is bound to a DataTable deserialized locally, so dropping the server table here
        ' leaves the displayed rows intact.
        deletetablencd()
    End Sub
    Public Sub ShowNcd(strdate As String, stpdate As String, userid As String, pcucode As String)

        ' The pieces are joined exactly as passed, with no encoding added.
        Dim url As String = db.server_url & strdate & stpdate & userid & pcucode
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)
        Dim sr As New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = sr.ReadToEnd()
        response.Close()

        ' The JSON property names become the DataTable column names. These names then head the
        ' grid and become row 1 of an Excel export.
        Dim dt As DataTable = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)

        ' If the body is not a JSON table, dt is Nothing; the Catch then empties the grid, hides
        ' the export button and shows the error.
        Try
            ' An empty JSON array gives zero rows, which clears any earlier report and hides the
            ' export button instead of leaving stale data.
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
    ''' For users other than admin the combo box keeps its designer visibility and is never filled.
    ''' </summary>
    Private Sub frmexportncd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _curCulture = CultureInfo.GetCultureInfo("en-US")
        If db.pcu_code = "admin" Then
            ComboBoxEx1.Visible = True
            ShowPcuCode()
        Else

        End If
    End Sub
    ''' <summary>
    ''' Reassigned on every ButtonX1 click from ComboBoxEx1.SelectedValue, which holds the pcucode
    ''' column once ShowPcuCode has bound the combo. It is read only in the admin branches.
    ''' </summary>
    Private pPcucode As String
    ''' <summary>
    ''' The selection is captured before the chain starts, so changing the combo during a run does
    ''' not alter the values sent.
    ''' </summary>
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        pPcucode = ComboBoxEx1.SelectedValue
        Try
            createtablencd()
        Catch ex As Exception
            ' A failed step stops the chain: its error is shown and the report table is dropped.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ผิดพลาด")
            ' Any failure of the cleanup call is swallowed so that it cannot replace the error
            ' message already shown.
            Try
                deletetablencd()
            Catch
            End Try
        End Try
    End Sub
    Private _curCulture As CultureInfo
    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        ExportExcel()
    End Sub
    ''' <summary>
    ''' Copies whatever the grid currently holds, so the output matches the last ShowNcd result.
    ''' </summary>
    Public Sub ExportExcel()
        _curCulture = CultureInfo.GetCultureInfo("en-US")
        ' The second-resolution timestamp names the file, e.g.
        ' C:\ExportLab\ncd20200131143005.xlsx. Two exports in the same second get the same name,
        ' and the folder is created when missing.
        Dim timestamp As String = Date.Now.ToString("yyyyMMddHHmmss")
        Dim fileName As String = "C:\ExportLab\ncd" & timestamp & ".xlsx"

        Dim excelApp As Excel.Application = Nothing
        Dim workBook As Excel.Workbook
        Dim workSheet As Excel.Worksheet
        Dim misValue As Object


        ' Creating the COM object throws when Excel is not registered. The empty Catch leaves
        ' excelApp as Nothing, and the next check handles that case.
        Try
            excelApp = New Excel.Application
        Catch ex As Exception

        End Try
        If excelApp Is Nothing Then
            MessageBox.Show("Excel is not Install.")
            Exit Sub
        End If
        misValue = System.Reflection.Missing.Value
        ' Passing Missing.Value adds a workbook with default settings; its first sheet is then
        ' fetched by the name "sheet1".
        workBook = excelApp.Workbooks.Add(misValue)
        workSheet = workBook.Sheets("sheet1")

        Dim colCount As Integer
        colCount = DataGridViewX1.Columns.Count
        ' Row 1 holds the column names, and Excel cells are 1-based, hence the +1.
        For Each column In DataGridViewX1.Columns
            workSheet.Cells(1, column.Index + 1).Value = column.Name
        Next

        ' Grid row r and column c land at Excel row r + 2 and column c + 1, so grid cell (0, 0)
        ' becomes A2 under the header row.
        For row = 0 To DataGridViewX1.Rows.Count - 1
            Dim colIndex As Integer = 0
            Do Until colIndex = colCount
                workSheet.Cells(row + 2, colIndex + 1).Value = DataGridViewX1(colIndex, row).Value
                colIndex += 1
            Loop

        Next

        ' CreateDirectory does nothing if the folder already exists. The Finally block closes the
        ' workbook and quits Excel on both paths, even when the Catch leaves early and skips the
        ' success message.
        Try
            My.Computer.FileSystem.CreateDirectory("C:\ExportLab")
            workBook.SaveAs(fileName)
        Catch ex As Exception
            MsgBox("ส่งออกไม่สำเร็จ " & ex.Message, MsgBoxStyle.Critical, "ผลการส่งออก")
            Exit Sub
        Finally
            workBook.Close()
            excelApp.Quit()
        End Try
        MsgBox("ส่งออกสำเร็จ จัดเก็บไฟล์ที่ " & fileName, vbInformation, "ผลการส่งออก")
    End Sub
    ''' <summary>
    ''' Called only from the load handler for admin. It binds the combo so that pcuname is displayed
    ''' and pcucode becomes SelectedValue.
    ''' </summary>
    Public Sub ShowPcuCode()
        Dim url As String = db.server_url & "/loadpcucode"
        Dim reqpcucode As WebRequest = WebRequest.Create(url)
        reqpcucode.Method = "GET"
        reqpcucode.ContentType = "application/json"
        reqpcucode.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Dim responsepcucode As WebResponse = reqpcucode.GetResponse()
        Console.WriteLine(DirectCast(responsepcucode, HttpWebResponse).StatusDescription)
        Dim srpcucode As New StreamReader(responsepcucode.GetResponseStream())
        Dim resultpcucode As String = srpcucode.ReadToEnd()
        responsepcucode.Close()

        Dim dt As DataTable = TryCast(JsonConvert.DeserializeObject(resultpcucode, GetType(DataTable)), DataTable)

        Try
            ' An empty list hides the combo. Any exception, including a reply that is not a JSON
            ' table, is ignored and leaves the combo visible but unfilled.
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
End Class

Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Excel = Microsoft.Office.Interop.Excel

Public Class frmexportncd
    Public Sub createtablencd()

        Dim u As String = db.server_url & "/createtablencd"
        Dim req_createTablencd As WebRequest = WebRequest.Create(u)
        req_createTablencd.Method = "POST"
        req_createTablencd.ContentType = "application/json"
        req_createTablencd.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response_createTablencd As WebResponse = req_createTablencd.GetResponse()
        Console.WriteLine(DirectCast(response_createTablencd, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response_createTablencd.GetResponseStream())

        Dim result_createTablencd As String = sr.ReadToEnd()
        response_createTablencd.Close()
        inserttablencd(db.user_token, db.pcu_code)

    End Sub
    Public Sub updatetablebun()

        Dim u As String = db.server_url & "/updatetablebun"
        Dim req_createTablencd As WebRequest = WebRequest.Create(u)
        req_createTablencd.Method = "POST"
        req_createTablencd.ContentType = "application/json"
        req_createTablencd.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response_createTablencd As WebResponse = req_createTablencd.GetResponse()
        Console.WriteLine(DirectCast(response_createTablencd, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response_createTablencd.GetResponseStream())

        Dim result_createTablencd As String = sr.ReadToEnd()
        response_createTablencd.Close()

    End Sub
    Public Sub updatetabletg()

        Dim u As String = db.server_url & "/updatetabletg"
        Dim req_createTablencd As WebRequest = WebRequest.Create(u)
        req_createTablencd.Method = "POST"
        req_createTablencd.ContentType = "application/json"
        req_createTablencd.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response_createTablencd As WebResponse = req_createTablencd.GetResponse()
        Console.WriteLine(DirectCast(response_createTablencd, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response_createTablencd.GetResponseStream())

        Dim result_createTablencd As String = sr.ReadToEnd()
        response_createTablencd.Close()

    End Sub
    Public Sub updatetablelchol()

        Dim u As String = db.server_url & "/updatetablelcholncd"
        Dim req_createTablencd As WebRequest = WebRequest.Create(u)
        req_createTablencd.Method = "POST"
        req_createTablencd.ContentType = "application/json"
        req_createTablencd.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response_createTablencd As WebResponse = req_createTablencd.GetResponse()
        Console.WriteLine(DirectCast(response_createTablencd, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response_createTablencd.GetResponseStream())

        Dim result_createTablencd As String = sr.ReadToEnd()
        response_createTablencd.Close()

    End Sub
    Public Sub updatetablehba1c()

        Dim u As String = db.server_url & "/updatetablehba1c"
        Dim req_createTablencd As WebRequest = WebRequest.Create(u)
        req_createTablencd.Method = "POST"
        req_createTablencd.ContentType = "application/json"
        req_createTablencd.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response_createTablencd As WebResponse = req_createTablencd.GetResponse()
        Console.WriteLine(DirectCast(response_createTablencd, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response_createTablencd.GetResponseStream())

        Dim result_createTablencd As String = sr.ReadToEnd()
        response_createTablencd.Close()

    End Sub
    Public Sub updatetablegfr()

        Dim u As String = db.server_url & "/updatetablegfr"
        Dim req_createTablencd As WebRequest = WebRequest.Create(u)
        req_createTablencd.Method = "POST"
        req_createTablencd.ContentType = "application/json"
        req_createTablencd.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response_createTablencd As WebResponse = req_createTablencd.GetResponse()
        Console.WriteLine(DirectCast(response_createTablencd, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response_createTablencd.GetResponseStream())

        Dim result_createTablencd As String = sr.ReadToEnd()
        response_createTablencd.Close()

    End Sub
    Public Sub deletetablencd()

        Dim u As String = db.server_url & "/deletetablencd"
        Dim req_createTablencd As WebRequest = WebRequest.Create(u)
        req_createTablencd.Method = "POST"
        req_createTablencd.ContentType = "application/json"
        req_createTablencd.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response_createTablencd As WebResponse = req_createTablencd.GetResponse()
        Console.WriteLine(DirectCast(response_createTablencd, HttpWebResponse).StatusDescription)

        Dim sr As New StreamReader(response_createTablencd.GetResponseStream())

        Dim result_createTablencd As String = sr.ReadToEnd()
        response_createTablencd.Close()
    End Sub
    Public Sub inserttablencd(userid As String, pcucode As String)
        Dim u As String = db.server_url & "/inserttablencd"
        ' Both dates use en-US so the Gregorian calendar and ASCII digits apply whatever the
        ' machine culture is, e.g. 31 Jan 2020 becomes "2020-01-31" for the server and the query
        ' string.
        Dim datestr = dtpStr.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))
        Dim datestp = dtpStp.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))

        Dim req As WebRequest = WebRequest.Create(u)
        req.Method = "POST"
        Dim stdJson As String
        ' An administrator account sends the unit picked in the combo as both userid and pcucode;
        ' other accounts send their own token and unit code.
        If pcucode = "admin" Then
            stdJson = "{""userid"":""" & pPcucode & """,""pcucode"":""" & pPcucode & """,""datestr"":""" & datestr & """,""datestp"":""" & datestp & """}"
        Else
            stdJson = "{""userid"":""" & userid & """,""pcucode"":""" & db.pcu_code & """,""datestr"":""" & datestr & """,""datestp"":""" & datestp & """}"
        End If
        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(stdJson)
        req.ContentType = "application/json"
        req.Headers.Add("Authorization", "Bearer " + db.jwt_token)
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
        updatetablebun()
        updatetabletg()
        updatetablelchol()
        updatetablehba1c()
        updatetablegfr()
        If pcucode = "admin" Then
            ShowNcd("/showncd?strdate=" & datestr, "&stpdate=" & datestp, "&userid=" & pPcucode, "&pcucode=" & pPcucode)
        Else
            ShowNcd("/showncd?strdate=" & datestr, "&stpdate=" & datestp, "&userid=" & db.user_token, "&pcucode=" & db.pcu_code)

        End If
        ' Deletion runs only after ShowNcd has read the rows, so the grid keeps the data that the
        ' export uses.
        deletetablencd()
    End Sub
    ''' <summary>
    ''' Each argument already carries its own "?" or "&amp;" prefix, and the values are appended as
    ''' they are, e.g.
    ''' /showncd?strdate=2020-01-01&amp;stpdate=2020-01-31&amp;userid=X&amp;pcucode=Y.
    ''' </summary>
    Public Sub ShowNcd(strdate As String, stpdate As String, userid As String, pcucode As String)

        Dim u As String = db.server_url & strdate & stpdate & userid & pcucode
        Dim reqremedicine As WebRequest = WebRequest.Create(u)
        reqremedicine.Method = "GET"
        reqremedicine.ContentType = "application/json"
        reqremedicine.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Dim responseremedicine As WebResponse = reqremedicine.GetResponse()
        Console.WriteLine(DirectCast(responseremedicine, HttpWebResponse).StatusDescription)
        Dim srremedicine As New StreamReader(responseremedicine.GetResponseStream())
        Dim resultremedicine As String = srremedicine.ReadToEnd()
        responseremedicine.Close()

        Dim dt As DataTable = TryCast(JsonConvert.DeserializeObject(resultremedicine, GetType(DataTable)), DataTable)

        ' If the body is not a JSON table, dt is Nothing; the Catch then empties the grid, hides
        ' the export button and shows the error.
        Try
            If dt.Rows.Count > 0 Then

                DataGridViewX1.DataSource = dt
                ' The export button shows only while the grid has rows.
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
    Private Sub frmexportncd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _curCulture = CultureInfo.GetCultureInfo("en-US")
        If db.pcu_code = "admin" Then
            ComboBoxEx1.Visible = True
            ShowPcuCode()
        Else

        End If
    End Sub
    Private pPcucode As String
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        ' For non-admin accounts the combo has no data source, so this is Nothing; it is read only
        ' when pcu_code is "admin".
        pPcucode = ComboBoxEx1.SelectedValue
        ' createtablencd starts the whole chain, ending in the delete inside inserttablencd.
        Try
            createtablencd()
        Catch ex As Exception
            ' A failed step stops the chain: its error is shown and the report table is dropped.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ผิดพลาด")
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
    Public Sub ExportExcel()
        _curCulture = CultureInfo.GetCultureInfo("en-US")
        ' The second-resolution timestamp names the file, e.g.
        ' C:\ExportLab\ncd20200131143005.xlsx. Two exports in the same second get the same name,
        ' and the folder is created when missing.
        Dim datestart As String = Date.Now.ToString("yyyyMMddHHmmss")
        Dim _Description As String = "C:\ExportLab\ncd" & datestart & ".xlsx"

        Dim excelApp As Excel.Application = Nothing
        Dim workBoot As Excel.Workbook
        Dim workSheet As Excel.Worksheet
        Dim misValue As Object


        Try
            excelApp = New Excel.Application
        Catch ex As Exception

        End Try
        If excelApp Is Nothing Then
            MessageBox.Show("Excel is not Install.")
            Exit Sub
        End If
        misValue = System.Reflection.Missing.Value
        workBoot = excelApp.Workbooks.Add(misValue)
        workSheet = workBoot.Sheets("sheet1")

        Dim col As Integer
        col = DataGridViewX1.Columns.Count
        For Each column In DataGridViewX1.Columns
            ' Excel cells are 1-based, so grid column 0 goes to column A, and row 1 holds the
            ' headers.
            workSheet.Cells(1, column.Index + 1).Value = column.Name
        Next

        For row = 0 To DataGridViewX1.Rows.Count - 1
            Dim colIndex As Integer = 0
            Do Until colIndex = col
                ' Grid row 0 goes to sheet row 2, under the headers. The grid indexer takes the
                ' column first, then the row.
                workSheet.Cells(row + 2, colIndex + 1).Value = DataGridViewX1(colIndex, row).Value
                colIndex += 1
            Loop

        Next

        Try
            My.Computer.FileSystem.CreateDirectory("C:\ExportLab")
            workBoot.SaveAs(_Description)
        Catch ex As Exception
            MsgBox("ส่งออกไม่สำเร็จ " & ex.Message, MsgBoxStyle.Critical, "ผลการส่งออก")
            Exit Sub
        Finally
            workBoot.Close()
            excelApp.Quit()
        End Try
        MsgBox("ส่งออกสำเร็จ จัดเก็บไฟล์ที่ " & _Description, vbInformation, "ผลการส่งออก")
    End Sub
    Public Sub ShowPcuCode()
        Dim u As String = db.server_url & "/loadpcucode"
        Dim reqpcucode As WebRequest = WebRequest.Create(u)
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
            ' If the list is empty, the combo is hidden again, so an administrator has no unit to
            ' pick.
            If dt.Rows.Count > 0 Then

                ComboBoxEx1.DataSource = dt
                ComboBoxEx1.DisplayMember = "pcuname"
                ' ButtonX1_Click reads SelectedValue, so it gets the pcucode column, not the
                ' displayed name.
                ComboBoxEx1.ValueMember = "pcucode"
            Else
                ComboBoxEx1.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class

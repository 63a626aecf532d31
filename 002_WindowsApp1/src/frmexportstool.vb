' Builds a stool report on a server for a chosen date range, shows it in a grid, and can save that
' grid as an Excel workbook. Clicking ButtonX1 starts a fixed chain of authenticated HTTP calls:
' createtablestool posts to the given path, then inserttablestool posts the user, unit code and
' dates, updatetablestool runs, ShowStool loads the rows into DataGridViewX1, and deletetablestool
' ends the chain. Each request takes its base address from db.server_url and its bearer token from
' db.jwt_token. For the "admin" account the form fills ComboBoxEx1 with codes, and the picked
' value, held in pPcucode, stands in for both user and code. ButtonX2 is shown only while the grid
' has rows, and it exports them through Excel interop.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop
Imports System.Globalization
Public Class frmexportstool

    Private _curCulture As CultureInfo
    ''' <summary>
    ''' Set from ComboBoxEx1 on each ButtonX1 click, and read by inserttablestool only when the
    ''' caller passes "admin".
    ''' </summary>
    Private pPcucode As String

    ''' <summary>
    ''' Posts with no body and discards the reply. An error status makes GetResponse throw, which
    ''' reaches the Catch in ButtonX1_Click, so the later steps run only after this call succeeds.
    ''' </summary>
    Sub createtablestool(ByVal purl As String)
        Dim linkname = db.server_url & purl
        Dim request As WebRequest = WebRequest.Create(linkname)
        request.Method = "POST"

        request.ContentType = "application/json; "
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response As WebResponse = request.GetResponse()

        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()

        Dim reader As New StreamReader(dataStream)

        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()

        inserttablestool(db.user_token, db.pcu_code)

    End Sub

    ''' <summary>
    ''' The en-US culture fixes the Gregorian calendar and yyyy-MM-dd gives a four-digit year with
    ''' zero-padded month and day, so the machine's culture cannot change the dates sent.
    ''' </summary>
    Sub inserttablestool(ByVal userid As String, ByVal pcucode As String)
        Dim linkname = db.server_url & "/inserttablestool"

        Dim datestr As String
        datestr = dtpStr.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))

        Dim datestop As String
        datestop = dtpStp.Value.ToString("yyyy-MM-dd", New CultureInfo("en-US"))

        Dim request As WebRequest = WebRequest.Create(linkname)
        request.Method = "POST"

        Dim datastring As String
        ' The caller passes db.pcu_code here. An admin therefore sends the combo value as both
        ' userid and pcucode, and anyone else sends db.user_token and db.pcu_code.
        If (pcucode = "admin") Then
            datastring = "{""userid"":""" & pPcucode & """,""pcucode"":""" & pPcucode & """,""datestr"":""" & datestr & """,""datestp"":""" & datestop & """}"
        Else
            datastring = "{""userid"":""" & userid & """,""pcucode"":""" & db.pcu_code & """,""datestr"":""" & datestr & """,""datestp"":""" & datestop & """}"
        End If

        'run utf8
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(datastring)
        request.ContentType = "application/json "
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        ' The length is the UTF-8 byte count, not the character count, because a non-ASCII
        ' character takes more than one byte.
        request.ContentLength = byteArray.Length

        Dim dataStream As Stream = request.GetRequestStream()
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()
        Dim response As WebResponse = request.GetResponse()

        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        dataStream = response.GetResponseStream()

        Dim reader As New StreamReader(dataStream)

        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        ' Order matters: the grid is read after the update and before the delete, since
        ' deletetablestool removes the table that ShowStool reads.
        updatetablestool()

        If (pcucode = "admin") Then
            ' Each piece carries its own ? or & because ShowStool joins them with no separator,
            ' giving /showstool?strdate=D1&stpdate=D2&userid=U&pcucode=P.
            ShowStool("/showstool?strdate=" & datestr, "&stpdate=" & datestop, "&userid=" & pPcucode, "&pcucode=" & pPcucode)
        Else
            ShowStool("/showstool?strdate=" & datestr, "&stpdate=" & datestop, "&userid=" & db.user_token, "&pcucode=" & db.pcu_code)
        End If

        deletetablestool()
    End Sub


    ''' <summary>
    ''' Bodyless POST whose reply is discarded. An error propagates up through inserttablestool to
    ''' the ButtonX1 handler.
    ''' </summary>
    Sub updatetablestool()
        Dim linkname = db.server_url & "/updatetablestool"
        Dim request As WebRequest = WebRequest.Create(linkname)
        request.Method = "POST"

        request.ContentType = "application/json; "
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)

        Dim response As WebResponse = request.GetResponse()

        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()

        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub

    ''' <summary>
    ''' Also called from the ButtonX1_Click Catch, so it can run after a chain that failed part way.
    ''' There its own failure is swallowed.
    ''' </summary>
    Sub deletetablestool()
        Dim linkname = db.server_url & "/deletetablestool"

        Dim request As WebRequest = WebRequest.Create(linkname)
        request.Method = "POST"

        request.ContentType = "application/json; "
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()

        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
    End Sub

    ''' <summary>
    ''' The pieces are appended directly after db.server_url with no separator.
    ''' </summary>
    Sub ShowStool(ByVal strdate As String, ByVal stpdate As String, ByVal userid As String, ByVal pcucode As String)
        Dim linkname = db.server_url & strdate & stpdate & userid & pcucode

        Dim request As WebRequest = WebRequest.Create(linkname)
        request.Method = "GET"

        request.ContentType = "application/json; "
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        ' A failed request throws here, before the Try, so the error goes to the ButtonX1 handler
        ' rather than the Catch below.
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()

        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        ' The body must be a JSON array of objects. If it is null JSON, the Rows access below
        ' throws inside the Try, and the Catch empties the grid and shows the error.
        Dim dataTable As DataTable = JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable))

        Try
            ' An empty result clears the grid and hides ButtonX2, so an export can only start from
            ' a grid with rows.
            If dataTable.Rows.Count > 0 Then
                DataGridViewX1.DataSource = dataTable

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
    ''' Only the admin account gets the code list. For other users ComboBoxEx1 keeps its designer
    ''' visibility, and its value is read but not sent.
    ''' </summary>
    Private Sub frmexportstool_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _curCulture = Globalization.CultureInfo.GetCultureInfo("en-US")
        If db.pcu_code = "admin" Then
            ComboBoxEx1.Visible = True
            ShowPcuCode()

        Else

        End If
    End Sub

    ''' <summary>
    ''' Expects a JSON array whose objects have pcuname for display and pcucode as the value.
    ''' Request errors happen before the Try and reach the Load handler, and binding errors are
    ''' silently ignored.
    ''' </summary>
    Sub ShowPcuCode()
        Dim linkname = db.server_url & "/loadpcucode"

        Dim request As WebRequest = WebRequest.Create(linkname)
        request.Method = "GET"

        request.ContentType = "application/json; "
        request.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()

        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        Dim dataTable As DataTable = JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable))

        Try
            If dataTable.Rows.Count > 0 Then
                ComboBoxEx1.DataSource = dataTable
                ComboBoxEx1.DisplayMember = "pcuname"
                ComboBoxEx1.ValueMember = "pcucode"

            Else

                ' With no codes the combo is hidden and SelectedValue is Nothing, which the
                ' concatenation in inserttablestool writes as an empty value.
                ComboBoxEx1.Visible = False


            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        ExportExcel()


    End Sub

    Sub ExportExcel()
        _curCulture = Globalization.CultureInfo.GetCultureInfo("en-US")
        ' The yyyyMMddHHmmss stamp gives a 14-digit suffix, so each export run in a different
        ' second gets a new file name.
        Dim timestamp = Date.Now.ToString("yyyyMMddHHmmss")
        ' The folder is created when missing.
        Dim linkfilename As String = "C:\ExportLab\stool" & timestamp & ".xlsx"

        Dim xla As Excel.Application = Nothing
        Try
            ' Creation fails when Excel is not installed, which leaves xla as Nothing for the
            ' check below.
            xla = New Excel.Application() ' สร้าง Object เอาไว้เรียกใช้งาน Excel:
        Catch ex As Exception

        End Try

        If xla Is Nothing Then
            MessageBox.Show("Excel is not Install.")
            Return
        End If

        '//**---สร้าง Object Value แบบ Nothing เพื่อเอาไว้เติม Argument ที่ไม่ได้ใส่ค่า ใน Function ต่าง ๆ---**//
        Dim misValue As Object = System.Reflection.Missing.Value
        '//-------------------------------------------------------------//

        '//**---เพิ่ม Workbook เข้าไป 1 ไฟล์---**//
        Dim xlWb As Excel.Workbook = xla.Workbooks.Add(misValue)
        '//-----------------------------------//

        '//**---สร้าง Worksheet เรียกใช้ Worksheet ที่ Index ที่ 1---**//
        Dim xlWs As Excel.Worksheet = xlWb.Sheets("sheet1")
        '//-------------------------------------------------------//

        '//**---จำนวน Column---**//
        Dim colCount As Integer = DataGridViewX1.Columns.Count
        '//-------------------//

        '//**---สร้าง Header ใส่ชื่อ Column---**//
        For Each col In DataGridViewX1.Columns
            ' Excel cells are 1-based, so grid column 0 goes into cell (1,1). Each header is the
            ' column's Name, not its header text.
            xlWs.Cells(1, col.Index + 1).Value = col.Name
        Next
        '//-------------------------------//

        '//**---ใส่ Data---**//
        For i = 0 To DataGridViewX1.Rows.Count - 1
            For j = 0 To colCount - 1
                ' Data starts on row 2 under the header. The grid indexer takes the column first,
                ' so grid cell (column 0, row 0) lands in Excel cell (2,1).
                xlWs.Cells(i + 2, j + 1).Value = DataGridViewX1(j, i).Value
            Next
        Next
        '//--------------//

        '//**---บันทึกไฟล์ใหม่ +++
        Try
            My.Computer.FileSystem.CreateDirectory("C:\ExportLab")
            xlWb.SaveAs(linkfilename, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, Excel.XlSaveAsAccessMode.xlNoChange, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            '//------------------//
        Catch ex As Exception
            MsgBox("ส่งออกไม่สำเร็จ " & ex.Message, MsgBoxStyle.Critical, "ผลการส่งออก")
            ' Exit Sub inside the Catch still runs Finally, so the workbook is closed and Excel
            ' quits whether the save succeeds or fails. The success message is reached only when
            ' no exception occurs.
            Exit Sub
        Finally
            '//**---ปิดการใช้งาน Excel---**//
            xlWb.Close(System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            xla.Quit()
            '//-----------------------//
        End Try
        MsgBox("ส่งออกสำเร็จ จัดเก็บไฟล์ที่ " & linkfilename, MsgBoxStyle.Information, "ผลการส่งออก")


    End Sub


    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        ' Read before the chain starts, because inserttablestool uses the field instead of the
        ' combo.
        pPcucode = ComboBoxEx1.SelectedValue
        Try
            createtablestool("/createtablestool")
        Catch ex As Exception
            ' A failed step stops the chain: its error is shown and the report table is dropped.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ผิดพลาด")
            Try
                ' Wrapped in its own Try so that a second failure while cleaning up does not raise
                ' an error over the one already shown.
                deletetablestool()
            Catch
            End Try
        End Try

    End Sub
End Class

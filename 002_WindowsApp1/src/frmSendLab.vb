' Drives a lab-request workflow against a JSON web service whose base address is db.server_url,
' and every call sends db.jwt_token as a Bearer header. The user finds a patient by HN or CID.
' That fills the patient fields, keeps pvn, pttypeid and pDateTime for later posts, and loads the
' patient's earlier requests into DataGridViewX2. Pressing Enter in TextBoxX4 and then TextBoxX5
' unlocks lab selection: tests are picked one by one from DataGridViewX1 search results, or loaded
' as a routine set, and both routes end up in DataGridViewX3. ButtonX1 posts one request per
' DataGridViewX3 row, posts the bw, height and lab type against the visit, and resets the form;
' ButtonX2 and a confirmed Escape reset without sending.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports Microsoft.VisualBasic.CompilerServices
Imports Microsoft.VisualBasic.Strings
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Public Class frmSendLab
    ''' <summary>
    ''' Visit values captured by ShowPerson for the posts in ButtonX1_Click, UpdateOvst and
    ''' UpdateOvstLabType: pvn is the vn in every post, pttypeid goes out as pttype, and pDateTime
    ''' as vstdttm. ClearData does not reset them, so they hold the last found patient's values
    ''' until ShowPerson overwrites them.
    ''' </summary>
    Dim pttypeid, pday, pDateTime, pvn As String
    ''' <summary>
    ''' Looks up one patient by appending pvalue to recurl; for example, recurl
    ''' "/personovsthnlab?hn=" with pvalue "12345" requests db.server_url &amp;
    ''' "/personovsthnlab?hn=12345". The JSON is read as a DataTable and only its first row is used,
    ''' by column position, so the service's column order must stay fixed.
    ''' </summary>
    Sub ShowPerson(pvalue As String, recurl As String)
        Dim reader As System.IO.StreamReader
        Dim resulttext As String
        Dim strData As System.Data.DataTable
        Dim valuerequest As System.Net.WebRequest
        Dim uri As String = db.server_url + recurl + pvalue
        valuerequest = System.Net.WebRequest.Create(uri)
        valuerequest.Method = "GET"
        valuerequest.ContentType = "application/json"
        valuerequest.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Dim getresponse As System.Net.WebResponse
        ' Anything that fails here ends in the not-found message and ClearData: a network or HTTP
        ' error, an empty result with no Rows(0), a null table, or a cell that cannot convert to
        ' String.
        Try
            getresponse = valuerequest.GetResponse()
            Console.WriteLine(CType(getresponse, System.Net.HttpWebResponse).StatusDescription)
            reader = New System.IO.StreamReader(getresponse.GetResponseStream())
            resulttext = reader.ReadToEnd()
            getresponse.Close()
            ' TryCast yields Nothing when the result is not a DataTable; the Rows access below
            ' then throws, and the Catch treats that like a not-found.
            strData = TryCast(JsonConvert.DeserializeObject(resulttext, GetType(DataTable)), DataTable)

            txtHn.Text = strData.Rows(0).Item(1)
            ' Item(0) and Item(3) are joined with no separator; the other cells map one to one by
            ' position.
            txtTHFname.Text = strData.Rows(0).Item(0) & strData.Rows(0).Item(3)
            txtTHLname.Text = strData.Rows(0).Item(4)
            txtCid.Text = strData.Rows(0).Item(2)
            TextBoxX2.Text = strData.Rows(0).Item(5)
            TextBoxX1.Text = strData.Rows(0).Item(8)

            pttypeid = strData.Rows(0).Item(6)
            pvn = strData.Rows(0).Item(12)
            pDateTime = strData.Rows(0).Item(13)
            ' Item(13) is parsed with the current culture and rewritten as yyyy-MM-dd under en-US,
            ' so the year is Gregorian whatever the machine's culture; Item(11) follows after a
            ' space. An unparsable Item(13) throws FormatException into the Catch.
            pDateTime = Date.Parse(pDateTime).ToString("yyyy-MM-dd", New CultureInfo("en-US")) & " " & strData.Rows(0).Item(11)

            ' Only TextBoxX4 is unlocked here; TextBoxX5 and lab selection open later through the
            ' Enter handlers, which fixes the order of entry.
            TextBoxX4.Enabled = True
            ButtonX2.Enabled = True
            TextBoxX4.Focus()
            ' History is queried with the found patient's HN and this unit's pcu_code.
            ListLab("/listsendlab?hn=", txtHn.Text, "&pcucode=" & db.pcu_code)
        Catch ex As Exception
            ' This also runs when the patient was found but the ListLab history request failed,
            ' since that call sits in the same Try; ClearData then wipes the fields just filled.
            MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหากรุณาลงทะเบียน", MsgBoxStyle.Critical, "ผลการค้นหา")
            ClearData()

        End Try
    End Sub

    ''' <summary>
    ''' Empties the patient and entry fields and locks the later steps, so the flow must restart
    ''' from a patient search. It leaves the grids and the search boxes' text alone, which is why
    ''' ButtonX2_Click and the Escape handler clear those after calling it.
    ''' </summary>
    Sub ClearData()
        txtHn.Text = ""

        txtTHFname.Text = ""
        txtTHLname.Text = ""
        txtCid.Text = ""
        TextBoxX2.Text = ""
        TextBoxX1.Text = ""
        TextBoxX4.Text = ""
        TextBoxX5.Text = ""
        TextBoxX4.Enabled = False
        TextBoxX5.Enabled = False
        txtSearchLab.Text = ""
        ' SelectAll keeps the last HN highlighted, so the next typed value replaces it.
        txtSearchHn.SelectAll()


        txtSearchLab.Enabled = False
        ButtonX1.Enabled = False
        ButtonX2.Enabled = False
        LabelX16.Visible = False


    End Sub

    Private Sub frmSendLab_Load(sender As Object, e As EventArgs) Handles Me.Load
        db.Connectserver()
    End Sub

    Private Sub txtSearchHn_TextChanged(sender As Object, e As EventArgs) Handles txtSearchHn.TextChanged

    End Sub

    Private Sub txtSearchHn_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearchHn.KeyPress
        ' Keys.Enter is 13, the carriage-return code Asc returns for Enter. An empty box moves
        ' focus to the CID box instead of searching, and the CID handler does the reverse, so
        ' Enter alternates between the two empty boxes.
        If Asc(e.KeyChar) = Keys.Enter Then
            If txtSearchHn.Text = "" Then
                txtSearchCid.Focus()
            Else
                ShowPerson(txtSearchHn.Text, "/personovsthnlab?hn=")
            End If
        End If
    End Sub

    Private Sub txtSearchCid_TextChanged(sender As Object, e As EventArgs) Handles txtSearchCid.TextChanged

    End Sub

    ''' <summary>
    ''' Same as the HN handler but sends the CID to /personovstcidlab; an empty box returns focus to
    ''' the HN box.
    ''' </summary>
    Private Sub txtSearchCid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearchCid.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            If txtSearchCid.Text = "" Then
                txtSearchHn.Focus()
            Else
                ShowPerson(txtSearchCid.Text, "/personovstcidlab?cid=")
            End If

        End If
    End Sub
    ''' <summary>
    ''' Logs in by posting a username/password JSON body to /login and stores the returned token in
    ''' db.jwt_token, which every other request here sends as its Bearer header.
    ''' JsonConvert.ToString quotes and escapes each value, so credentials containing quotes still
    ''' give valid JSON.
    ''' </summary>
    Sub genToken()
        Dim requrl As String = db.server_url + "/login"
        Dim signin As System.Net.WebRequest
        Dim response As System.Net.WebResponse
        Dim datastream As System.IO.Stream

        Dim reader As System.IO.StreamReader
        signin = WebRequest.Create(requrl)
        signin.Method = "POST"

        Dim pdata As String = "{""username"":" & JsonConvert.ToString(db.user_token) & ",""password"":" & JsonConvert.ToString(db.pass_token) & "}"
        Dim postByte As Byte() = System.Text.Encoding.UTF8.GetBytes(pdata)
        signin.ContentType = "application/json"
        ' ContentLength must be the UTF-8 byte count, not the character count; one Thai character,
        ' for example, takes three bytes.
        signin.ContentLength = postByte.Length

        datastream = signin.GetRequestStream()
        datastream.Write(postByte, 0, postByte.Length)
        datastream.Close()
        response = signin.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        datastream = response.GetResponseStream()
        reader = New System.IO.StreamReader(datastream)
        Dim responseFromServer As String = reader.ReadToEnd

        Dim obj As JObject = JObject.Parse(responseFromServer)
        Dim access_token As String = obj.SelectToken("token")

        ' SelectToken returns Nothing when there is no token property, and VB's = treats Nothing
        ' as equal to "", so a missing and an empty token both reach the failure message and leave
        ' db.jwt_token unchanged.
        If access_token = "" Then
            MsgBox("Login Failed", MsgBoxStyle.Critical, "Alert")
        Else
            db.jwt_token = obj.SelectToken("token")
        End If
        reader.Close()
        datastream.Close()
        response.Close()
    End Sub

    ''' <summary>
    ''' Loads a routine lab set into DataGridViewX3 by binding it to the returned table; ButtonX3
    ''' passes "0" and ButtonX4 passes "1" after "/labroutein?typelab=". Exceptions from the
    ''' request, reading or deserializing happen before the Try and reach the caller; the Catch
    ''' covers a Nothing table.
    ''' </summary>
    Sub SearchLabRoutein(recurl As String, pvalue As String)
        Dim reader As System.IO.StreamReader
        Dim resulttext As String
        Dim strData As System.Data.DataTable
        Dim valuerequest As System.Net.WebRequest
        Dim uri As String = db.server_url + recurl + pvalue

        valuerequest = System.Net.WebRequest.Create(uri)
        valuerequest.Method = "GET"
        valuerequest.ContentType = "application/json"
        valuerequest.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Dim getresponse As System.Net.WebResponse
        getresponse = valuerequest.GetResponse()
        Console.WriteLine(CType(getresponse, System.Net.HttpWebResponse).StatusDescription)
        reader = New System.IO.StreamReader(getresponse.GetResponseStream())
        resulttext = reader.ReadToEnd()
        getresponse.Close()
        strData = TryCast(JsonConvert.DeserializeObject(resulttext, GetType(DataTable)), DataTable)

        Try
            ' The one-row and many-row branches differ only in unbinding the grid first; zero rows
            ' hides the grid and leaves ButtonX1 as it was.
            If strData.Rows.Count = 1 Then

                DataGridViewX3.Visible = True

                ' Binding makes the table's first two columns the labcode and name that
                ' ButtonX1_Click reads. It also makes DataGridViewX3 a bound grid, which Rows.Add
                ' in the double-click handler cannot add to until it is unbound.
                DataGridViewX3.DataSource = strData
                ButtonX1.Enabled = True
                ButtonX2.Enabled = True

                ButtonX1.Focus()
            ElseIf strData.Rows.Count > 1 Then
                DataGridViewX3.DataSource = Nothing
                DataGridViewX3.Visible = True

                DataGridViewX3.DataSource = strData
                ButtonX1.Enabled = True
                ButtonX2.Enabled = True
                ButtonX1.Focus()
            Else
                MsgBox("ไม่พบข้อมูล : " & recurl & " ที่ค้นหา", MsgBoxStyle.Critical, "ผลการค้นหา")
                DataGridViewX3.Visible = False
                txtSearchLab.SelectAll()

            End If
        Catch ex As Exception
            MsgBox("ไม่พบข้อมูล : " & recurl & " ที่ค้นหา", MsgBoxStyle.Critical, "ผลการค้นหา")
            DataGridViewX3.Visible = False
            txtSearchLab.SelectAll()
        End Try
    End Sub

    ''' <summary>
    ''' Searches lab names by joining the three parts; typing CBC, for example, requests
    ''' db.server_url &amp; "/labname?labname=CBC&amp;typelab=0". Matches go to DataGridViewX1 for
    ''' double-click picking. As in SearchLabRoutein, the Catch handles a Nothing table, while
    ''' request failures reach the caller.
    ''' </summary>
    Sub SearchLab(pvalue As String, recurl As String, typelab As String)
        Dim reader As System.IO.StreamReader
        Dim resulttext As String
        Dim strData As System.Data.DataTable
        Dim valuerequest As System.Net.WebRequest
        Dim uri As String = db.server_url + recurl + pvalue + typelab

        valuerequest = System.Net.WebRequest.Create(uri)
        valuerequest.Method = "GET"
        valuerequest.ContentType = "application/json"
        valuerequest.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Dim getresponse As System.Net.WebResponse
        getresponse = valuerequest.GetResponse()
        Console.WriteLine(CType(getresponse, System.Net.HttpWebResponse).StatusDescription)
        reader = New System.IO.StreamReader(getresponse.GetResponseStream())
        resulttext = reader.ReadToEnd()
        getresponse.Close()
        strData = TryCast(JsonConvert.DeserializeObject(resulttext, GetType(DataTable)), DataTable)

        Try
            If strData.Rows.Count = 1 Then

                DataGridViewX1.Visible = True
                ' DataGridViewX3 is shown here as well, so the tests picked from these results
                ' have a visible place to land.
                DataGridViewX3.Visible = True
                DataGridViewX1.DataSource = strData
                DataGridViewX1.Focus()
            ElseIf strData.Rows.Count > 1 Then

                DataGridViewX1.Visible = True
                DataGridViewX3.Visible = True
                DataGridViewX1.DataSource = strData
                DataGridViewX1.Focus()
            Else
                MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหา", MsgBoxStyle.Critical, "ผลการค้นหา")
                DataGridViewX1.Visible = False
                txtSearchLab.SelectAll()

            End If
        Catch ex As Exception
            MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหา", MsgBoxStyle.Critical, "ผลการค้นหา")
            DataGridViewX1.Visible = False
            txtSearchLab.SelectAll()
        End Try
    End Sub

    Private Sub txtSearchLab_TextChanged(sender As Object, e As EventArgs) Handles txtSearchLab.TextChanged

    End Sub

    Private Sub txtSearchLab_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearchLab.KeyPress
        ' Enter runs the name search; this box is enabled only by TextBoxX5_KeyPress and is
        ' disabled again by ClearData and the routine buttons.
        If Asc(e.KeyChar) = Keys.Enter Then
            SearchLab(txtSearchLab.Text, "/labname?labname=", "&typelab=0")
        End If
    End Sub

    ''' <summary>
    ''' Full reset without sending: ClearData, then all three grids are unbound and hidden and both
    ''' search boxes are emptied. Columns.Clear on DataGridViewX3 removes both routine columns and
    ''' the two columns added for manual picks, so the next selection starts from an empty grid.
    ''' </summary>
    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        ClearData()
        DataGridViewX1.DataSource = Nothing
        DataGridViewX1.Visible = False
        DataGridViewX2.DataSource = Nothing
        DataGridViewX2.Visible = False
        DataGridViewX3.DataSource = Nothing
        DataGridViewX3.Columns.Clear()
        DataGridViewX3.Visible = False
        txtSearchHn.Text = ""
        txtSearchCid.Text = ""
        txtSearchHn.Focus()
        txtSearchLab.Enabled = False
        ButtonX1.Enabled = False
        ButtonX2.Enabled = False
        ButtonX3.Enabled = False
        ButtonX4.Enabled = False
    End Sub


    ''' <summary>
    ''' Refuses to proceed while TextBoxX4 or TextBoxX5 is empty. Otherwise it posts one
    ''' /registerlbbk request per DataGridViewX3 row, then posts to /bwheight and /updatelabtype,
    ''' and finally resets the form. Every post carries pvn, so a patient must have been found
    ''' first. A failing request throws out of the handler and skips the remaining rows, both
    ''' updates and the reset.
    ''' </summary>
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click

        If TextBoxX4.Text = "" Then
            MsgBox("กรุณากรอกน้ำหนัก", MsgBoxStyle.Critical, "ผิดพลาด")
            TextBoxX4.Focus()
        ElseIf TextBoxX5.Text = "" Then
            MsgBox("กรุณากรอกส่วนสูง", MsgBoxStyle.Critical, "ผิดพลาด")
            TextBoxX5.Focus()
        Else
            Dim requrl As String
            Dim datastream As System.IO.Stream
            Dim response As System.Net.WebResponse
            ' Both stamps are taken once, so every row in one send shares the same senddate and
            ' sendtime. en-US keeps the year Gregorian, and HHmm gives a four-digit 24-hour time
            ' such as 1405 for 2:05 PM.
            Dim datetx = Date.Now().ToString("yyyy/MM/dd", New CultureInfo("en-US"))
            Dim sendtime = Date.Now().ToString("HHmm")

            ' The loop stops at Rows.Count - 2, so the grid's last row is not posted. In a
            ' DataGridView that allows user-added rows, that last row is the blank new-row entry.
            ' With three rows, i runs over 0 and 1.
            For i As Integer = 0 To DataGridViewX3.Rows.Count - 2

                requrl = db.server_url + "/registerlbbk"
                Dim sendlabRequest As System.Net.WebRequest
                sendlabRequest = WebRequest.Create(requrl)
                sendlabRequest.Method = "POST"

                ' Cells(0) and Cells(1) are the first two columns whether the grid is bound to a
                ' routine table or holds manual picks.
                Dim plabcode As String = Me.DataGridViewX3.Rows(i).Cells(0).Value
                Dim plname As String = Me.DataGridViewX3.Rows(i).Cells(1).Value

                ' Each variable value passes through JsonConvert.ToString, so it arrives quoted
                ' and escaped, while fixed fields such as an "0", srvtime "0" and labgroup "1" are
                ' literal text. hn comes from txtHn, vn, vstdttm and pttype from the fields
                ' ShowPerson set, and requestby from db.pcu_name.
                Dim passdata As String = "{""labcode"":" & JsonConvert.ToString(plabcode) & ",""vn"":" & JsonConvert.ToString(pvn) & ",""reportby"":"""",""requestby"":" & JsonConvert.ToString(db.pcu_name) & ",""vstdttm"":" & JsonConvert.ToString(pDateTime) & ",""c2automate"":"""",""hn"":" & JsonConvert.ToString(txtHn.Text) & ",""an"":""0"",""senddate"":" & JsonConvert.ToString(datetx) & ",""sendtime"":" & JsonConvert.ToString(sendtime) & ",""srvtime"":""0"",""pttype"":" & JsonConvert.ToString(pttypeid) & ",""hcode"":"""",""approve"":"""",""lcomment"":"""",""labcomment"":"""",""labgroup"":""1"",""pdffile"":"""",""acceptby"":"""",""accepttime"":""""}"

                Dim postByte As Byte() = System.Text.Encoding.UTF8.GetBytes(passdata)
                sendlabRequest.ContentType = "application/json"
                sendlabRequest.ContentLength = postByte.Length
                sendlabRequest.Headers.Add("Authorization", "Bearer " + db.jwt_token)
                datastream = sendlabRequest.GetRequestStream()
                datastream.Write(postByte, 0, postByte.Length)
                datastream.Close()
                ' The reply body is read and dropped. An HTTP error status makes GetResponse throw
                ' WebException, which ends the loop.
                response = sendlabRequest.GetResponse()
                Console.WriteLine(CType(response, System.Net.HttpWebResponse).StatusDescription)
                datastream = response.GetResponseStream()
                Dim sendreader As New System.IO.StreamReader(response.GetResponseStream)
                Dim responseFromServer As String = sendreader.ReadToEnd
                response.Close()
                sendlabRequest = Nothing
                response = Nothing
                datastream = Nothing
                responseFromServer = Nothing
                sendreader = Nothing
            Next

            ' These run only after all rows are posted and also use pvn. UpdateOvst reads
            ' TextBoxX4 and TextBoxX5, so it has to run before ClearData below empties them.
            Call UpdateOvst()
            Call UpdateOvstLabType()
            ClearData()
            DataGridViewX1.DataSource = Nothing
            DataGridViewX1.Visible = False
            DataGridViewX2.DataSource = Nothing
            DataGridViewX2.Visible = False
            ' The grid is unbound from a routine table and its columns are removed. Unbound rows
            ' from manual picks go with them.
            DataGridViewX3.DataSource = Nothing
            DataGridViewX3.Columns.Clear()
            DataGridViewX3.Visible = False
            txtSearchCid.Text = ""
            txtSearchHn.Text = ""
            txtSearchHn.Focus()
        End If

    End Sub

    Private Sub DataGridViewX1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellContentClick

    End Sub

    ''' <summary>
    ''' Copies the double-clicked result's first two cells into DataGridViewX3 as a new unbound row.
    ''' RowIndex -1 is the header row, which holds no data. Double-clicking the same test twice adds
    ''' it twice.
    ''' </summary>
    Private Sub DataGridViewX1_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellContentDoubleClick
        If e.RowIndex = -1 Then
            Exit Sub
        End If

        Dim labcode As String
        Dim lname As String

        With Me.DataGridViewX1

            labcode = .Rows(e.RowIndex).Cells(0).Value.ToString
            lname = .Rows(e.RowIndex).Cells(1).Value.ToString

        End With

        With DataGridViewX3
            ' Setting ColumnCount = 2 creates the two text columns on the first pick and leaves
            ' them in place on later picks, so earlier rows survive. Both this setter and Rows.Add
            ' require DataGridViewX3 to be unbound, which holds on first use and after any of the
            ' resets.
            .ColumnCount = 2
            .Columns(0).HeaderText = "รหัส"
            .Columns(0).Width = 50

            .Columns(1).HeaderText = "ชื่อตัวอย่าง"
            .Columns(1).Width = 150
            Dim row0 As String() = {labcode, lname}

            .Rows.Add(row0)

        End With

        txtSearchLab.SelectAll()
        txtSearchLab.Focus()

        ButtonX1.Enabled = True

        ButtonX2.Enabled = True

    End Sub
    ''' <summary>
    ''' Loads the patient's earlier lab requests into DataGridViewX2. ShowPerson passes
    ''' "/listsendlab?hn=", the HN and "&amp;pcucode=" &amp; db.pcu_code, which join into one query
    ''' string. Zero rows or a Nothing table hides the grid, and request or parse failures are
    ''' thrown back to ShowPerson.
    ''' </summary>
    Sub ListLab(recurl As String, pvalue As String, pcucode As String)
        Dim reader As System.IO.StreamReader
        Dim resulttext As String
        Dim strData As System.Data.DataTable
        Dim valuerequest As System.Net.WebRequest
        Dim uri As String = db.server_url + recurl + pvalue + pcucode

        valuerequest = System.Net.WebRequest.Create(uri)
        valuerequest.Method = "GET"
        valuerequest.ContentType = "application/json"
        valuerequest.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        Dim getresponse As System.Net.WebResponse
        getresponse = valuerequest.GetResponse()
        Console.WriteLine(CType(getresponse, System.Net.HttpWebResponse).StatusDescription)
        reader = New System.IO.StreamReader(getresponse.GetResponseStream())
        resulttext = reader.ReadToEnd()
        getresponse.Close()
        strData = TryCast(JsonConvert.DeserializeObject(resulttext, GetType(DataTable)), DataTable)

        Try
            If strData.Rows.Count = 1 Then
                DataGridViewX2.Visible = True
                DataGridViewX2.DataSource = strData

            ElseIf strData.Rows.Count > 1 Then
                DataGridViewX2.Visible = True
                DataGridViewX2.DataSource = strData

            Else
                DataGridViewX2.Visible = False

            End If
        Catch ex As Exception
            DataGridViewX2.Visible = False
        End Try
    End Sub
    Private Sub ButtonX3_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Writes DataGridViewX2 to a new Excel workbook through Office interop. Column names fill
    ''' sheet row 1, and grid row i goes to sheet row i + 2, because Excel counts from 1 and row 1
    ''' holds the headers. The workbook is saved to the fixed path and closed before Quit is called
    ''' on the application.
    ''' </summary>
    Sub ExportExcel()
        Dim strFilePath As String = "E:\vb_project\lablinkgate\bin\Debug\test.xlsx"
        Dim app As New Microsoft.Office.Interop.Excel.Application

        If app Is Nothing Then
            MessageBox.Show("Excel is not Install.")
            Return
        End If
        Dim wBook As Microsoft.Office.Interop.Excel.Workbook
        Dim wSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim misValue As Object = System.Reflection.Missing.Value
        wBook = app.Workbooks.Add(misValue)
        wSheet = wBook.Sheets("sheet1")
        Dim iColsCount As Integer = DataGridViewX2.Columns.Count
        For Each _Col In DataGridViewX2.Columns
            wSheet.Cells(1, (_Col.Index + 1)).Value = _Col.Name
        Next

        For i As Integer = 0 To DataGridViewX2.Rows.Count - 1
            For j As Integer = 0 To iColsCount - 1
                ' The grid indexer takes the column first, then the row, so j picks the column and
                ' i the row.
                wSheet.Cells(i + 2, j + 1).Value = DataGridViewX2(j, i).Value
            Next
        Next
        wBook.SaveAs(strFilePath, misValue, misValue, misValue, misValue, misValue, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange, misValue, misValue, misValue, misValue, misValue)
        wBook.Close(misValue, misValue, misValue)
        app.Quit()
        MsgBox("ส่งออกสำเร็จ จัดเก็บไฟล์ที่...", MsgBoxStyle.Information, "ผลการส่งออก")


    End Sub

    Private Sub TextBoxX4_TextChanged(sender As Object, e As EventArgs) Handles TextBoxX4.TextChanged

    End Sub

    ''' <summary>
    ''' Enter with text unlocks and focuses TextBoxX5; an empty box only shows a message and keeps
    ''' the next step locked.
    ''' </summary>
    Private Sub TextBoxX4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxX4.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            If TextBoxX4.Text = "" Then
                MsgBox("กรุณากรอกน้ำหนัก", MsgBoxStyle.Information, "ผิดพลาด")
            Else
                TextBoxX5.Enabled = True
                TextBoxX5.Focus()
            End If
        End If
    End Sub
    Private Sub TextBoxX5_TextChanged(sender As Object, e As EventArgs) Handles TextBoxX5.TextChanged

    End Sub
    ''' <summary>
    ''' Enter with text unlocks the lab search and both routine buttons, the last gate before tests
    ''' can be chosen; an empty box leaves them locked.
    ''' </summary>
    Private Sub TextBoxX5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxX5.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            If TextBoxX5.Text = "" Then
                MsgBox("กรุณากรอกส่วนสูง", MsgBoxStyle.Information, "ผิดพลาด")
            Else
                txtSearchLab.Enabled = True
                ButtonX3.Enabled = True
                ButtonX4.Enabled = True
                txtSearchLab.Focus()
            End If
        End If

    End Sub

    Private Sub TextBoxX5_LostFocus(sender As Object, e As EventArgs) Handles TextBoxX5.LostFocus


    End Sub

    Private Sub TextBoxX4_LostFocus(sender As Object, e As EventArgs) Handles TextBoxX4.LostFocus


    End Sub
    ''' <summary>
    ''' Posts TextBoxX4 as bw and TextBoxX5 as height for visit pvn to /bwheight. Both go as JSON
    ''' strings rather than numbers, because JsonConvert.ToString quotes them. It is called from
    ''' ButtonX1_Click after the lab rows are sent.
    ''' </summary>
    Sub UpdateOvst()
        Dim requrl As String
        Dim datastream As System.IO.Stream
        Dim response As System.Net.WebResponse
        Dim reader As System.IO.StreamReader


        requrl = db.server_url + "/bwheight"
        Dim updateBw As System.Net.WebRequest
        updateBw = WebRequest.Create(requrl)
        updateBw.Method = "POST"

        Dim passdata As String = "{""bw"":" & JsonConvert.ToString(TextBoxX4.Text) & ",""height"":" & JsonConvert.ToString(TextBoxX5.Text) & ",""vn"":" & JsonConvert.ToString(pvn) & "}"
        Dim postByte As Byte() = System.Text.Encoding.UTF8.GetBytes(passdata)
        updateBw.ContentType = "application/json"
        updateBw.ContentLength = postByte.Length

        updateBw.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        datastream = updateBw.GetRequestStream()
        datastream.Write(postByte, 0, postByte.Length)
        datastream.Close()

        response = updateBw.GetResponse()
        Console.WriteLine(CType(response, System.Net.HttpWebResponse).StatusDescription)
        datastream = response.GetResponseStream()
        reader = New System.IO.StreamReader(datastream)

        Dim responseFromServer As String = reader.ReadToEnd
        reader.Close()
        datastream.Close()
        response.Close()

    End Sub
    ''' <summary>
    ''' Posts labtype "0" for visit pvn to /updatelabtype; the value is the same whether a routine
    ''' button or manual picks filled DataGridViewX3.
    ''' </summary>
    Sub UpdateOvstLabType()
        Dim requrl As String
        Dim datastream As System.IO.Stream
        Dim response As System.Net.WebResponse
        Dim reader As System.IO.StreamReader


        requrl = db.server_url + "/updatelabtype"
        Dim updateLabtype As System.Net.WebRequest
        updateLabtype = WebRequest.Create(requrl)
        updateLabtype.Method = "POST"
        Dim ptype = "0"
        Dim passdata As String = "{""labtype"":" & JsonConvert.ToString(ptype) & ",""vn"":" & JsonConvert.ToString(pvn) & "}"
        Dim postByte As Byte() = System.Text.Encoding.UTF8.GetBytes(passdata)
        updateLabtype.ContentType = "application/json"
        updateLabtype.ContentLength = postByte.Length

        updateLabtype.Headers.Add("Authorization", "Bearer " + db.jwt_token)
        datastream = updateLabtype.GetRequestStream()
        datastream.Write(postByte, 0, postByte.Length)
        datastream.Close()

        response = updateLabtype.GetResponse()
        Console.WriteLine(CType(response, System.Net.HttpWebResponse).StatusDescription)
        datastream = response.GetResponseStream()
        reader = New System.IO.StreamReader(datastream)

        Dim responseFromServer As String = reader.ReadToEnd
        reader.Close()
        datastream.Close()
        response.Close()

    End Sub

    Private Sub DataGridViewX3_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX3.CellContentClick

    End Sub

    Private Sub DataGridViewX3_ControlAdded(sender As Object, e As ControlEventArgs) Handles DataGridViewX3.ControlAdded

    End Sub

    Private Sub DataGridViewX3_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX3.CellValueChanged

    End Sub

    ''' <summary>
    ''' Replaces any manual picks with routine set typelab 0. The columns are cleared first so the
    ''' bound table supplies its own, and txtSearchLab is disabled so no manual search runs while
    ''' the grid is bound. LabelX16 shows the active routine until ClearData hides it.
    ''' </summary>
    Private Sub ButtonX3_Click_1(sender As Object, e As EventArgs) Handles ButtonX3.Click

        txtSearchLab.Enabled = False

        DataGridViewX3.Columns.Clear()
        DataGridViewX1.Columns.Clear()


        SearchLabRoutein("/labroutein?typelab=", "0")
        LabelX16.Visible = True
        LabelX16.Text = "กำลังใช้ Routein DM"

    End Sub

    ''' <summary>
    ''' Same as ButtonX3_Click_1 but loads routine set typelab 1.
    ''' </summary>
    Private Sub ButtonX4_Click(sender As Object, e As EventArgs) Handles ButtonX4.Click

        txtSearchLab.Enabled = False
        DataGridViewX3.Columns.Clear()
        DataGridViewX1.Columns.Clear()
        SearchLabRoutein("/labroutein?typelab=", "1")
        LabelX16.Visible = True
        LabelX16.Text = "กำลังใช้ Routein HT"
    End Sub

    Private Sub frmSendLab_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Escape is key code 27. After confirmation, Yes performs the same reset as
        ' ButtonX2_Click; No leaves everything as it was.
        If Asc(e.KeyChar) = Keys.Escape Then
            Dim result = MessageBox.Show("ต้องการยกเลิกใช่หรือไม่", "ยืนยัน", MessageBoxButtons.YesNo)
            If result = DialogResult.Yes Then
                ClearData()
                DataGridViewX1.DataSource = Nothing
                DataGridViewX1.Visible = False
                DataGridViewX2.DataSource = Nothing
                DataGridViewX2.Visible = False
                DataGridViewX3.DataSource = Nothing
                DataGridViewX3.Columns.Clear()
                DataGridViewX3.Visible = False
                txtSearchHn.Text = ""
                txtSearchCid.Text = ""
                txtSearchHn.Focus()
                txtSearchLab.Enabled = False
                ButtonX1.Enabled = False
                ButtonX2.Enabled = False
                ButtonX3.Enabled = False
                ButtonX4.Enabled = False

            Else

            End If

        End If
    End Sub
End Class

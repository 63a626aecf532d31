' Looks up one person's visit record through a web API, lists that person's earlier lab requests,
' and searches a lab-test catalogue so the user can send one lab request per chosen test. Every
' call appends a path and query to server_url, sends jwt_token as a bearer header and turns the
' JSON reply into a DataTable with Newtonsoft.Json. ShowPerson has to succeed first, because it
' fills txtHn and the pvn, pttypeid and pDateTime fields that ButtonX1_Click and UpdateOvstLabType
' send later. After submitting, and on Escape or ButtonX2, ClearData plus grid clearing put the
' form back to its search state.
Imports Newtonsoft.Json
Imports System.Net
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json.Linq

Public Class frmpap
    Private Sub txtSearchHn_TextChanged(sender As Object, e As EventArgs) Handles txtSearchHn.TextChanged

    End Sub

    ''' <summary>
    ''' A non-empty value is sent as the hn query parameter. Keys.Enter is 13, the same as the
    ''' carriage-return character that Asc returns here.
    ''' </summary>
    Private Sub txtSearchHn_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearchHn.KeyPress
        ' An empty box moves focus to the ID search instead of querying.
        If Asc(e.KeyChar) = Keys.Enter Then
            If txtSearchHn.Text = "" Then
                txtSearchCid.Focus()
            Else
                ShowPerson(txtSearchHn.Text, "/personovsthnlab?hn=")
            End If
        End If
    End Sub
    ''' <summary>
    ''' pttypeid, pvn and pDateTime hold the loaded visit for the submit step. Only ShowPerson sets
    ''' them, and a failed lookup does not reset them.
    ''' </summary>
    Dim pttypeid As String
    Dim pday As String
    Dim pDateTime As String
    Dim pvn As String
    ''' <summary>
    ''' Fetches the record for pvalue, fills the person fields, then loads history and lab lists.
    ''' Any exception in the Try, including those from ListLab and SearchLab, shows the not-found
    ''' message and clears the person fields.
    ''' </summary>
    Public Sub ShowPerson(pvalue As String, recurl As String)

        ' pvalue is appended unchanged, so recurl must already end with its own "?name=".
        Dim url = server_url & recurl & pvalue

        Dim httpreq = CType(WebRequest.Create(url), HttpWebRequest)

        httpreq.Method = WebRequestMethods.Http.Get

        httpreq.ContentType = "application/json"


        httpreq.Headers.Add("Authorization", "Bearer " & jwt_token)
        Try
            ' GetResponse throws WebException on an HTTP error. This call sits inside the Try, so
            ' such errors are turned into the not-found message too.
            Dim response = httpreq.GetResponse()
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
            Dim sr = New StreamReader(response.GetResponseStream())
            Dim responseText = sr.ReadToEnd()
            ' TryCast yields Nothing if the reply is not a table. Rows(0) below then throws, which
            ' lands in the Catch.
            Dim dt As DataTable = TryCast(JsonConvert.DeserializeObject(responseText, GetType(DataTable)), DataTable)


            ' Only the first row is read, by column position, so the reply's column order must
            ' match these indexes.
            txtHn.Text = dt.Rows(0).Item(1)
            ' Columns 0 and 3 are joined with no separator.
            txtTHFname.Text = dt.Rows(0).Item(0) & dt.Rows(0).Item(3)
            txtTHLname.Text = dt.Rows(0).Item(4)
            txtCid.Text = dt.Rows(0).Item(2)
            TextBoxX2.Text = dt.Rows(0).Item(5)
            TextBoxX1.Text = dt.Rows(0).Item(8)
            pttypeid = dt.Rows(0).Item(6)
            pvn = dt.Rows(0).Item(12)
            pDateTime = dt.Rows(0).Item(13)
            ' The date in column 13 is parsed with the machine's culture and rewritten as
            ' yyyy-MM-dd with en-US digits and calendar. A space and column 11 are then appended,
            ' giving "yyyy-MM-dd " followed by that column's text.
            pDateTime = Date.Parse(pDateTime).ToString("yyyy-MM-dd", New Globalization.CultureInfo("en-US")) & " " & dt.Rows(0).Item(11)
            Me.txtSearchLab.Enabled = True
            Me.ButtonX1.Enabled = True
            Me.ButtonX1.Focus()
            Me.ButtonX2.Enabled = True
            ListLab("/listsendlab?hn=", txtHn.Text, "&pcucode=" & pcu_code)
            ' The current lab search text is used, which is empty after ClearData, with typelab
            ' fixed at 3.
            SearchLab(txtSearchLab.Text, "/labname?labname=", "&typelab=3")

        Catch ex As Exception
            MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหากรุณาลงทะเบียน", vbCritical + vbOKOnly, "ผลการค้นหา")
            ClearData()
        End Try


    End Sub
    ''' <summary>
    ''' Resets the person fields and disables the lab search and both buttons, so nothing can be
    ''' submitted until ShowPerson succeeds again. Grids are left alone; callers clear those
    ''' themselves.
    ''' </summary>
    Public Sub ClearData()
        txtHn.Text = ""
        txtTHFname.Text = ""
        txtTHLname.Text = ""
        txtCid.Text = ""
        TextBoxX2.Text = ""
        TextBoxX1.Text = ""
        TextBoxX4.Text = ""
        TextBoxX5.Text = ""
        txtSearchCid.Text = ""
        TextBoxX4.Enabled = False
        TextBoxX5.Enabled = False
        txtSearchLab.Text = ""
        txtSearchHn.SelectAll()
        txtSearchLab.Enabled = False
        ButtonX1.Enabled = False
        ButtonX2.Enabled = False
    End Sub
    ''' <summary>
    ''' Binds the history reply to DataGridViewX2. pcucode must carry its own "&amp;pcucode="
    ''' prefix.
    ''' </summary>
    Public Sub ListLab(recurl As String, pvalue As String, pcucode As String)
        Dim url = server_url & recurl & pvalue & pcucode

        Dim httpreq = CType(WebRequest.Create(url), HttpWebRequest)

        httpreq.Method = WebRequestMethods.Http.Get

        httpreq.ContentType = "application/json"
        httpreq.Headers.Add("Authorization", "Bearer " & jwt_token)


        ' The request is outside the Try, so an HTTP error reaches the caller; from ShowPerson
        ' that becomes the not-found message.
        Dim response = httpreq.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim sr = New StreamReader(response.GetResponseStream())
        Dim responseText = sr.ReadToEnd()
        ' A Nothing table makes Rows.Count throw, and the Catch hides the grid.
        Dim dt As DataTable = TryCast(JsonConvert.DeserializeObject(responseText, GetType(DataTable)), DataTable)


        Try
            ' One row or more shows the history grid.
            If dt.Rows.Count = 1 Then
                DataGridViewX2.Visible = True
                DataGridViewX2.DataSource = dt
            ElseIf dt.Rows.Count > 1 Then
                DataGridViewX2.Visible = True
                DataGridViewX2.DataSource = dt
            Else
                DataGridViewX2.Visible = False
            End If
        Catch ex As Exception

            DataGridViewX2.Visible = False
        End Try
    End Sub

    Private Sub frmpap_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Connectserver()
    End Sub

    Private Sub txtSearchCid_TextChanged(sender As Object, e As EventArgs) Handles txtSearchCid.TextChanged

    End Sub

    ''' <summary>
    ''' Same flow as the HN box, querying by the cid parameter. An empty box moves focus back to the
    ''' HN search.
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

    Private Sub frmpap_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        ' KeyPreview on the form lets it catch the key whichever control has focus.
        If Asc(e.KeyChar) = Keys.Escape Then
            ' Yes resets the form completely; No leaves everything as it is.
            Dim button As DialogResult = MessageBox.Show("ต้องการยกเลิกใช่หรือไม่", "ยืนยัน", MessageBoxButtons.YesNo)
            If button = DialogResult.Yes Then
                ClearData()
                DataGridViewX1.DataSource = Nothing
                DataGridViewX1.Visible = False
                DataGridViewX2.DataSource = Nothing
                DataGridViewX2.Visible = False
                DataGridViewX3.DataSource = Nothing
                DataGridViewX3.Visible = False
                txtSearchHn.Text = ""
                txtSearchCid.Text = ""
                txtSearchHn.Focus()
                txtSearchLab.Enabled = False
                ButtonX1.Enabled = False
                ButtonX2.Enabled = False
            Else

            End If

        End If
    End Sub

    Private Sub txtSearchLab_TextChanged(sender As Object, e As EventArgs) Handles txtSearchLab.TextChanged

    End Sub

    ''' <summary>
    ''' Enter reruns the catalogue search with the typed text, always with typelab 3.
    ''' </summary>
    Private Sub txtSearchLab_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearchLab.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            SearchLab(txtSearchLab.Text, "/labname?labname=", "&typelab=3")
        End If
    End Sub
    ''' <summary>
    ''' Binds the catalogue reply to both the result grid and the picked grid. Like ListLab, its
    ''' request sits outside the Try, so HTTP errors go to the caller.
    ''' </summary>
    Public Sub SearchLab(pvalue As String, recurl As String, typelab As String)

        Dim url = server_url & recurl & pvalue & typelab

        Dim httpreq = CType(WebRequest.Create(url), HttpWebRequest)

        httpreq.Method = WebRequestMethods.Http.Get

        httpreq.ContentType = "application/json"
        httpreq.Headers.Add("Authorization", "Bearer " & jwt_token)


        Dim response = httpreq.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim sr = New StreamReader(response.GetResponseStream())
        Dim responseText = sr.ReadToEnd()
        Dim dt As DataTable = TryCast(JsonConvert.DeserializeObject(responseText, GetType(DataTable)), DataTable)


        Try
            If dt.Rows.Count = 1 Then
                DataGridViewX1.Visible = True
                DataGridViewX3.Visible = True
                ' With X3 bound to the same table, double-click adding is blocked, and submitting
                ' posts every result row.
                DataGridViewX1.DataSource = dt
                DataGridViewX3.DataSource = dt

                ButtonX1.Focus()
                ButtonX1.Enabled = True
                ButtonX2.Enabled = True

            ElseIf dt.Rows.Count > 1 Then
                DataGridViewX1.Visible = True
                DataGridViewX3.Visible = True
                DataGridViewX1.DataSource = dt
                DataGridViewX3.DataSource = dt
                ButtonX1.Focus()
                ButtonX1.Enabled = True
                ButtonX2.Enabled = True

            Else
                ' Zero rows or a failed parse shows the message and hides only DataGridViewX1;
                ' DataGridViewX3 keeps its last state.
                MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหา", vbCritical + vbOKOnly, "ผลการค้นหา")
                DataGridViewX1.Visible = False
                txtSearchLab.SelectAll()
            End If
        Catch ex As Exception

            MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหา", vbCritical + vbOKOnly, "ผลการค้นหา")
            DataGridViewX1.Visible = False
            txtSearchLab.SelectAll()
        End Try

    End Sub

    Private Sub DataGridViewX1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellContentClick
    End Sub

    Private Sub DataGridViewX1_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellContentDoubleClick
        ' A row index of -1 is the header row. While SearchLab has bound the picked-items grid to
        ' the search result, the listed tests are the picked ones.
        If e.RowIndex = -1 OrElse DataGridViewX3.DataSource IsNot Nothing Then Return

        Dim labcode As String
        Dim labname As String
        With DataGridViewX1
            ' Cells 0 and 1 are the test code and name; an empty cell value makes ToString throw.
            labcode = .Rows(e.RowIndex).Cells(0).Value.ToString
            labname = .Rows(e.RowIndex).Cells(1).Value.ToString
        End With

        With DataGridViewX3
            ' Setting two columns on each add is harmless once they exist; the headers are simply
            ' rewritten.
            .ColumnCount = 2

            .Columns(0).HeaderText = "รหัส"
            .Columns(0).Width = 50
            .Columns(1).HeaderText = "ชื่อตัวอย่าง"
            .Columns(1).Width = 150

            Dim row = New String() {labcode, labname}
            ' The array fills cells 0 and 1 in order.
            .Rows.Add(row)

        End With

        txtSearchLab.SelectAll()
        txtSearchLab.Focus()
        ButtonX1.Enabled = True
        ButtonX2.Enabled = True
    End Sub

    ''' <summary>
    ''' Posts one request per row of DataGridViewX3, marks the visit with UpdateOvstLabType, then
    ''' resets the form.
    ''' </summary>
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click

        Dim MyCulture As Globalization.CultureInfo = New Globalization.CultureInfo("en-US")

        ' en-US fixes the Gregorian year and the slashes, for example yyyy/MM/dd. hournow is
        ' 24-hour with no separator, so 9:05 gives "0905".
        Dim datenow As String = DateTime.Now.ToString("yyyy/MM/dd", MyCulture)
        Dim hournow = DateTime.Now.ToString("HHmm")

        Dim labcode, labname As String
        ' The last grid row is skipped; by default a DataGridView ends with an empty row for new
        ' entries. With three tests and that row, Count is 4 and i runs 0 to 2.
        For i = 0 To DataGridViewX3.Rows.Count - 2
            Dim url = server_url & "/registerlbbk"

            Dim httpreq = CType(WebRequest.Create(url), HttpWebRequest)
            httpreq.Method = WebRequestMethods.Http.Post
            labcode = DataGridViewX3.Rows(i).Cells(0).Value
            labname = DataGridViewX3.Rows(i).Cells(1).Value
            ' Every value is sent as a JSON string. an and srvtime are "0", labgroup is "1",
            ' requestby is pcu_name and vstdttm is the pDateTime built by ShowPerson.
            Dim Json As String = "{""labcode"":" & """" & labcode & """" & "," & """vn"":" & """" & pvn & """" & "," & """reportby"":" & """" & "" & """" & "," & """requestby"":" & """" & pcu_name & """" & "," & """vstdttm"":" & """" & pDateTime & """" & "," & """c2automate"":" & """" & "" & """" & "," & """hn"":" & """" & txtHn.Text & """" & "," & """an"":" & """" & "0" & """" & "," & """senddate"":" & """" & datenow & """" & "," & """sendtime"":" & """" & hournow & """" & "," & """srvtime"":" & """" & "0" & """" & "," & """pttype"":" & """" & pttypeid & """" & "," & """hcode"":" & """" & "" & """" & "," & """approve"":" & """" & "" & """" & "," & """lcomment"":" & """" & "" & """" & "," & """labcomment"":" & """" & "" & """" & "," & """labgroup"":" & """" & "1" & """" & "," & """pdffile"":" & """" & "" & """" & "," & """acceptby"":" & """" & "" & """" & "," & """accepttime"":" & """" & "" & """" & "}"
            Dim byteArray() As Byte
            byteArray = Encoding.UTF8.GetBytes(Json)

            httpreq.ContentType = "application/json"
            httpreq.ContentLength = byteArray.Length

            httpreq.Headers.Add("Authorization", "Bearer " & jwt_token)

            Dim newStream As Stream = httpreq.GetRequestStream()

            newStream.Write(byteArray, 0, byteArray.Length)
            newStream.Close()

            ' The reply is read and discarded. An exception here ends the handler before
            ' UpdateOvstLabType and the reset run.
            Dim response = httpreq.GetResponse()
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
            newStream = response.GetResponseStream()
            Dim sr1 = New StreamReader(response.GetResponseStream())
            Dim responseText = sr1.ReadToEnd()
            response.Close()
            httpreq = Nothing
            response = Nothing
            newStream = Nothing
            responseText = Nothing
            sr1 = Nothing
        Next
        ' Runs once, only after every row has posted.
        UpdateOvstLabType()

        ClearData()
        DataGridViewX1.DataSource = Nothing
        DataGridViewX1.Visible = False
        DataGridViewX2.DataSource = Nothing
        DataGridViewX2.Visible = False
        ' The columns are removed so the next double-click add rebuilds the picked grid from
        ' scratch.
        DataGridViewX3.Columns.Clear()
        DataGridViewX3.Visible = False
        txtSearchCid.Text = ""
        txtSearchHn.Text = ""
        txtSearchHn.Focus()
    End Sub
    ''' <summary>
    ''' Posts {"labtype":"2","vn":pvn} for the visit loaded by ShowPerson and ignores the reply
    ''' text.
    ''' </summary>
    Public Sub UpdateOvstLabType()
        Dim url = server_url & "/updatelabtype"

        Dim httpreq = CType(WebRequest.Create(url), HttpWebRequest)

        httpreq.Method = WebRequestMethods.Http.Post
        Dim labtype = "2"
        Dim Json As String = "{""labtype"":" & """" & labtype & """" & "," & """vn"":" & """" & pvn & """" & "}"
        Dim byteArray() As Byte
        byteArray = Encoding.UTF8.GetBytes(Json)

        httpreq.ContentType = "application/json"
        httpreq.ContentLength = byteArray.Length

        httpreq.Headers.Add("Authorization", "Bearer " & jwt_token)

        Dim newStream As Stream = httpreq.GetRequestStream()


        newStream.Write(byteArray, 0, byteArray.Length)
        newStream.Close()

        Dim response = httpreq.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        newStream = response.GetResponseStream()
        Dim sr1 = New StreamReader(newStream)
        Dim responseText = sr1.ReadToEnd()
        sr1.Close()
        newStream.Close()
        response.Close()

    End Sub

    ''' <summary>
    ''' Same reset as confirmed Escape, without asking first.
    ''' </summary>
    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        ClearData()
        DataGridViewX1.DataSource = Nothing
        DataGridViewX1.Visible = False
        DataGridViewX2.DataSource = Nothing
        DataGridViewX2.Visible = False
        DataGridViewX3.DataSource = Nothing
        DataGridViewX3.Visible = False
        txtSearchHn.Text = ""
        txtSearchHn.Focus()
        txtSearchLab.Enabled = False
        ButtonX1.Enabled = False
        ButtonX2.Enabled = False
    End Sub

End Class

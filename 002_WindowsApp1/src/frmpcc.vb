' Runs a Windows Forms screen that finds a patient visit by HN or CID, lets the user pick lab
' items, and registers those items with a REST server. Every call builds a URL from db.server_url,
' sends a GET or POST with a bearer token from db.jwt_token, and reads any JSON reply into a
' DataTable. A successful ShowPerson fills the patient boxes and the pvn, pttypeid and pDateTime
' fields, enables lab search, and lists earlier sent labs in DataGridViewX2. SearchLab fills
' DataGridViewX1, and double-clicking a row copies it into DataGridViewX3. ButtonX1 then posts
' each picked row, marks the visit's lab type and resets the screen.
Imports DevComponents.DotNetBar
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net
Imports System.Globalization


Public Class frmpcc
    ''' <summary>
    ''' Column 6 of the ShowPerson reply; it is posted as pttype for each lab in ButtonX1_Click.
    ''' </summary>
    Private pttypeid As String
    Private pday As String
    ''' <summary>
    ''' Visit date and time from ShowPerson, posted as vstdttm. ClearData does not reset it, nor
    ''' pttypeid or pvn, so each keeps the last loaded visit's value until the next successful
    ''' lookup.
    ''' </summary>
    Private pDateTime As String
    ''' <summary>
    ''' Visit number from column 12 of the ShowPerson reply; it is sent as vn both in each lab
    ''' registration and in UpdateOvstLabType.
    ''' </summary>
    Private pvn As String
    Private Sub txtSearchHn_TextChanged(sender As Object, e As EventArgs) Handles txtSearchHn.TextChanged

    End Sub

    ''' <summary>
    ''' Enter with an empty box moves focus to the CID box instead of querying, so an empty HN is
    ''' never sent.
    ''' </summary>
    Private Sub txtSearchHn_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearchHn.KeyPress
        'ตรวจสอบว่ามีการกดปุ่ม Enter หรือไม่
        If Asc(e.KeyChar) = Keys.Enter Then
            If txtSearchHn.Text = "" Then
                txtSearchCid.Focus()
            Else
                ShowPerson(txtSearchHn.Text, "/personovsthnlab?hn=")
            End If

        End If
    End Sub
    ''' <summary>
    ''' Looks up one visit and fills the form from the first row only; pvalue goes straight onto the
    ''' end of recurl, for example "/personovsthnlab?hn=" plus the typed HN. Any failure lands in
    ''' the Catch, which shows the not-found message and clears the form. This includes an empty
    ''' reply table, where Rows(0) throws, and a null table from TryCast.
    ''' </summary>
    Sub ShowPerson(ByVal pvalue As String, ByVal recurl As String)
        Dim url As String = db.server_url & recurl & pvalue
        Dim request As System.Net.WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Try
            ' GetResponse throws on network or HTTP errors. This call is inside the Try, so such
            ' errors show the not-found message too.
            Dim response As System.Net.WebResponse = request.GetResponse()
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
            Dim reader As New StreamReader(response.GetResponseStream())
            Dim responseFromServer As String = reader.ReadToEnd()
            response.Close()

            Dim dt As DataTable
            ' TryCast yields Nothing when the reply is not a table, and the first dt.Rows access
            ' then throws into the Catch below.
            dt = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)



            txtHn.Text = dt.Rows(0)(1) 'HN 
            ' Columns 0 and 3 are joined with no separator into the first-name box.
            txtTHFname.Text = dt.Rows(0)(0) & dt.Rows(0)(3) 'ชื่อ
            txtTHLname.Text = dt.Rows(0)(4) 'สกุล
            txtCid.Text = dt.Rows(0)(2) 'CID

            TextBoxX2.Text = dt.Rows(0)(5) 'rkppp = สิทธิการรักษา
            TextBoxX1.Text = dt.Rows(0)(8) 'age 
            pttypeid = dt.Rows(0)(6) 'pttypeid
            pvn = dt.Rows(0)(12) 'vn
            pDateTime = dt.Rows(0)(13) 'pDateTime
            ' Parses column 13 with the current culture, then reformats it as yyyy-MM-dd with
            ' en-US so the Gregorian calendar is used whatever the machine settings. A space and
            ' the column 11 text are appended after the date.
            pDateTime = Date.Parse(pDateTime).ToString("yyyy-MM-dd", New CultureInfo("en-US")) & " " & dt.Rows(0)(11) 'pDateTime
            ' These controls are enabled only after the visit fields above have been set.
            txtSearchLab.Enabled = True
            ButtonX1.Enabled = True
            txtSearchLab.Focus()
            ButtonX2.Enabled = True

            ' Lists labs already sent for this HN at this unit. An exception from it is caught by
            ' this Catch too, so a failure there shows the not-found message and clears the
            ' patient just loaded.
            ListLab("/listsendlab?hn=", txtHn.Text, "&pcucode=" & db.pcu_code)
        Catch ex As Exception
            MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหากรุณาลงทะเบียน", MsgBoxStyle.Critical, "ผลการค้นหา")
            ClearData()
        End Try

    End Sub

    ''' <summary>
    ''' Resets the patient boxes and the lab search box, and disables lab search and both buttons.
    ''' It leaves the grids to the callers, and keeps the txtSearchHn text but selects it.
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
        txtSearchCid.Text = "" 'CID 
        TextBoxX4.Enabled = False
        TextBoxX5.Enabled = False
        txtSearchLab.Text = ""
        txtSearchHn.SelectAll()
        txtSearchLab.Enabled = False
        ButtonX1.Enabled = False
        ButtonX2.Enabled = False
    End Sub

    ''' <summary>
    ''' Appends recurl, pvalue and pcucode without separators, so pcucode must carry its own
    ''' "&amp;pcucode=" prefix; with hn 12345 the URL ends in "/listsendlab?hn=12345&amp;pcucode="
    ''' followed by the unit code. The GET and read happen before the Try, so only table handling is
    ''' covered by its Catch.
    ''' </summary>
    Sub ListLab(ByVal recurl As String, ByVal pvalue As String, ByVal pcucode As String)
        Dim url As String = db.server_url & recurl & pvalue & pcucode
        Dim request As System.Net.WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim reader As New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()

        Dim dt As DataTable
        dt = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
        Try
            ' One row and several rows are handled alike; zero rows, or a null table caught below,
            ' hide the grid.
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

    Private Sub frmpcc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        db.Connectserver()
    End Sub

    Private Sub txtSearchCid_TextChanged(sender As Object, e As EventArgs) Handles txtSearchCid.TextChanged

    End Sub

    ''' <summary>
    ''' Mirrors the HN box: Enter with an empty CID moves focus back to HN, otherwise the CID is
    ''' looked up through the CID endpoint.
    ''' </summary>
    Private Sub txtSearchCid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearchCid.KeyPress
        'ตรวจสอบว่ามีการกดปุ่ม Enter หรือไม่
        If Asc(e.KeyChar) = Keys.Enter Then
            If txtSearchCid.Text = "" Then
                txtSearchHn.Focus()
            Else
                ShowPerson(txtSearchCid.Text, "/personovstcidlab?cid=")
            End If

        End If
    End Sub

    Private Sub frmpcc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' KeyPreview is True in the designer, so the form gets this key before the focused control.
        If Asc(e.KeyChar) = Keys.Escape Then
            Dim dr As DialogResult
            dr = MessageBox.Show("ต้องการยกเลิกใช่หรือไม่", "ยืนยัน", MessageBoxButtons.YesNo)
            If dr = DialogResult.Yes Then
                ' Yes performs the same reset as ButtonX2 and also clears the CID search box; No
                ' leaves everything as it is.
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
            Else
            End If
        End If
    End Sub

    Private Sub txtSearchLab_TextChanged(sender As Object, e As EventArgs) Handles txtSearchLab.TextChanged

    End Sub

    Private Sub txtSearchLab_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearchLab.KeyPress
        'ตรวจสอบว่ามีการกดปุ่ม Enter หรือไม่
        If Asc(e.KeyChar) = Keys.Enter Then
            ' Every search asks only for type "p" items; the suffix is passed separately so
            ' SearchLab can append it after the typed name.
            SearchLab(txtSearchLab.Text, "/labname?labname=", "&typelab=p")

        End If
    End Sub
    ''' <summary>
    ''' Shows matching lab items in DataGridViewX1 and reveals DataGridViewX3 so picks can be
    ''' collected; the typed name is appended to the URL as typed. Zero rows, or a reply that does
    ''' not read as a table, show the not-found message and reselect the text for retyping.
    ''' </summary>
    Sub SearchLab(ByVal pvalue As String, ByVal recurl As String, ByVal typelab As String)
        Dim url As String = db.server_url & recurl & pvalue & typelab
        Dim request As System.Net.WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim reader As New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()

        Dim dt As DataTable
        dt = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)
        Try
            If dt.Rows.Count = 1 Then
                DataGridViewX1.Visible = True
                DataGridViewX3.Visible = True
                DataGridViewX1.DataSource = dt
                ButtonX1.Focus()
                ButtonX1.Enabled = True
                ButtonX2.Enabled = True

            ElseIf dt.Rows.Count > 1 Then

                DataGridViewX1.Visible = True
                DataGridViewX3.Visible = True
                DataGridViewX1.DataSource = dt
                ButtonX1.Focus()
                ButtonX1.Enabled = True
                ButtonX2.Enabled = True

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

    Private Sub DataGridViewX1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellContentClick

    End Sub

    Private Sub DataGridViewX1_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellContentDoubleClick

        ' RowIndex -1 is the header row, which has no data cells.
        If e.RowIndex <> -1 Then
            With DataGridViewX1

                Dim code As String = .Rows(e.RowIndex).Cells(0).Value.ToString
                Dim desc As String = .Rows(e.RowIndex).Cells(1).Value.ToString
                With DataGridViewX3
                    ' Setting ColumnCount and headers repeats on every pick. The reset paths clear
                    ' the columns, so the next pick rebuilds them.
                    .ColumnCount = 2


                    .Columns(0).HeaderText = "รหัส"
                    .Columns(0).Width = 50
                    .Columns(1).HeaderText = "ชื่อตัวอย่าง"
                    .Columns(1).Width = 150

                    Dim row_data_list As String() = {code, desc}
                    ' No duplicate check is made: picking the same item twice adds two rows, and
                    ' ButtonX1 posts both.
                    .Rows.Add(row_data_list)

                End With

                txtSearchLab.SelectAll()
                txtSearchLab.Focus()
                ButtonX1.Enabled = True
                ButtonX2.Enabled = True

            End With

        End If
    End Sub

    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click

        ' Both stamps come from the moment of the click; with en-US the date uses "/" and the
        ' Gregorian calendar, and HHmm at 2:05 PM gives "1405".
        Dim daydate As String = DateTime.Now.ToString("yyyy/MM/dd", New CultureInfo("en-US"))
        Dim minstime As String = DateTime.Now.ToString("HHmm")


        ' Stops at Count - 2, leaving out the last row, which the loop treats as the grid's blank
        ' new-entry row; with three picked items Count is 4 and i runs from 0 to 2.
        For i = 0 To DataGridViewX3.Rows.Count - 2
            Dim url As String = db.server_url & "/registerlbbk"
            Dim request As System.Net.WebRequest = WebRequest.Create(url)
            request.Method = "POST"


            Dim labcode As String = DataGridViewX3.Rows(i).Cells(0).Value
            Dim labname As String = DataGridViewX3.Rows(i).Cells(1).Value

            Dim postData As String
            ' Builds the JSON body by joining strings. labcode, vn, hn, pttype, vstdttm, senddate
            ' and sendtime come from the picked row and the stored fields; the rest are fixed,
            ' such as an "0" and labgroup "1".
            postData = "{" & """labcode"":""" & labcode & """,""vn"":""" & pvn & """,""reportby""" & ":""" & "" & """,""requestby""" & ":""" & db.pcu_name & """,""vstdttm""" & ":""" & pDateTime & """,""c2automate""" & ":""" & "" & """,""hn""" & ":""" & txtHn.Text & """,""an""" & ":""" & "0" & """,""senddate""" & ":""" & daydate & """,""sendtime""" & ":""" & minstime & """,""srvtime""" & ":""" & "0" & """,""pttype""" & ":""" & pttypeid & """,""hcode""" & ":""" & "" & """,""approve""" & ":""" & "" & """,""lcomment""" & ":""" & "" & """,""labcomment""" & ":""" & "" & """,""labgroup""" & ":""" & "1" & """,""pdffile""" & ":""" & "" & """,""acceptby""" & ":""" & "" & """,""accepttime""" & ":""" & "" & """" + "}"


            Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)
            request.ContentType = "application/json"
            request.ContentLength = byteArray.Length


            request.Headers.Add("Authorization", "Bearer " & db.jwt_token)


            Dim dataStream As Stream = request.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()

            ' No Try surrounds the requests, so an error on any row leaves the handler, and later
            ' rows, the lab type update and the reset then do not run.
            Dim response As System.Net.WebResponse = request.GetResponse()
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)

            dataStream = response.GetResponseStream()
            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(response.GetResponseStream())
            ' Read the content.
            Dim responseFromServer As String = reader.ReadToEnd()
            response.Close()

            request = Nothing
            response = Nothing
            dataStream = Nothing
            responseFromServer = Nothing
            reader = Nothing

        Next
        ' Runs once after all rows have posted and tags the visit with lab type "p"; the same
        ' reset as ButtonX2 follows.
        UpdateOvstLabType()
        ClearData()
        DataGridViewX1.DataSource = Nothing
        DataGridViewX1.Visible = False
        DataGridViewX2.DataSource = Nothing
        DataGridViewX2.Visible = False
        Me.DataGridViewX3.Columns.Clear()
        DataGridViewX3.Visible = False
        txtSearchCid.Text = "" 'cid
        txtSearchHn.Text = "" 'hn
        txtSearchHn.Focus()


    End Sub
    ''' <summary>
    ''' Posts {"labtype":"p","vn":...} to /updatelabtype using pvn from the last successful
    ''' ShowPerson; the reply is read and then discarded.
    ''' </summary>
    Sub UpdateOvstLabType()

        Dim url As String = db.server_url & "/updatelabtype"
        Dim request As System.Net.WebRequest = WebRequest.Create(url)
        request.Method = "POST"

        Dim labtype As String = "p"

        Dim postData As String
        postData = "{" & """labtype""" & ":""" & labtype & """,""vn""" & ":""" & pvn & """" + "}"

        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)
        request.ContentType = "application/json"
        request.ContentLength = byteArray.Length
        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim dataStream As Stream = request.GetRequestStream()
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()

        Dim response As System.Net.WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)

        dataStream = response.GetResponseStream()
        ' Open the stream using a StreamReader for easy access.
        Dim reader As New StreamReader(dataStream)
        ' Read the content.
        Dim responseFromServer As String = reader.ReadToEnd()
        ' Clean up the streams.
        reader.Close()
        dataStream.Close()
        response.Close()

    End Sub

    ''' <summary>
    ''' Cancels the current work without confirmation: clears the patient fields, empties all three
    ''' grids, removes DataGridViewX3's columns, and returns focus to the HN search.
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
        txtSearchHn.Focus()
        txtSearchLab.Enabled = False
        ButtonX1.Enabled = False
        ButtonX2.Enabled = False
    End Sub
End Class

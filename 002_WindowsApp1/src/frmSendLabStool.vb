' Looks up a patient visit on a REST server from one of two search boxes, shows the lab requests
' already sent for that patient, lets the user pick lab tests of type 2, and posts one request for
' each picked test. Every call is a GET or POST to server_url with the shared jwt_token as a
' bearer header, and replies are read as JSON tables through Newtonsoft.Json. ShowPerson fills the
' visit fields and unlocks lab search and the buttons, so sending depends on the values it stores.
' ButtonX1_Click posts the picked rows, marks the visit through UpdateOvstLabType and resets the
' form, while ButtonX2 and Escape reset it without sending.
Imports System
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports DevComponents.DotNetBar
Imports System.Globalization
Public Class frmSendLabStool
    ''' <summary>
    ''' pttypeid, pvn and pDateTime hold the visit from the last successful ShowPerson and are read
    ''' when sending; ClearData leaves them as they were.
    ''' </summary>
    Dim pttypeid As String
    Dim pday As String
    Dim pDateTime As String
    Dim pvn As String
    Private Sub txtSearchHn_TextChanged(sender As Object, e As EventArgs) Handles txtSearchHn.TextChanged

    End Sub

    Private Sub txtSearchHn_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearchHn.KeyPress
        ' Asc gives 13 for the Enter key, the same value as Keys.Enter, so other keys pass through
        ' untouched.
        If Asc(e.KeyChar) = Keys.Enter Then
            ' An empty HN box moves focus to the citizen ID box; the ID box does the reverse, so
            ' Enter alternates between the two.
            If txtSearchHn.Text = "" Then
                txtSearchCid.Focus()
            Else
                ShowPerson(txtSearchHn.Text, "/personovsthnlab?hn=")
            End If
        End If
    End Sub


    ''' <summary>
    ''' pvalue is appended to recurl as it is, so the same method serves both the HN and the citizen
    ''' ID endpoints.
    ''' </summary>
    Sub ShowPerson(pvalue As String, recurl As String)
        Dim url = server_url & recurl & pvalue

        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        ' A failed web call, no row or a null table throws inside this Try and falls into the
        ' not-found path.
        Try
            Dim response As WebResponse = request.GetResponse()
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
            Dim reader As New StreamReader(response.GetResponseStream())
            Dim responseFromServer As String = reader.ReadToEnd()
            response.Close()
            Dim dt As DataTable

            dt = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)

            ' Columns are read by position, so the server must return them in this fixed order; a
            ' missing row makes Rows(0) throw and lands in the Catch below.
            txtHn.Text = dt.Rows(0).Item(1)
            ' Columns 0 and 3 are joined with no separator to form the first-name box.
            txtTHFname.Text = dt.Rows(0).Item(0) & dt.Rows(0).Item(3)
            txtTHLname.Text = dt.Rows(0).Item(4)
            txtCid.Text = dt.Rows(0).Item(2)
            TextBoxX2.Text = dt.Rows(0).Item(5)
            TextBoxX1.Text = dt.Rows(0).Item(8)
            pttypeid = dt.Rows(0).Item(6)
            pvn = dt.Rows(0).Item(12)
            pDateTime = dt.Rows(0).Item(13)
            ' The visit date from column 13 is reformatted as yyyy-MM-dd, and column 11 is
            ' appended after a space to form the visit timestamp sent as vstdttm. The en-US
            ' culture keeps the year Gregorian even when the machine culture uses another
            ' calendar.
            pDateTime = Date.Parse(pDateTime).ToString("yyyy-MM-dd", New CultureInfo("en-US")) & " " & dt.Rows(0).Item(11)

            txtSearchLab.Enabled = True
            ButtonX1.Enabled = True
            ButtonX1.Focus()
            ButtonX2.Enabled = True
            ' ListLab and SearchLab run inside this Try, so a failed call in either also shows the
            ' not-found message and clears the form.
            ListLab("/listsendlab?hn=", txtHn.Text, "&pcucode=" & pcu_code)
            SearchLab(txtSearchLab.Text, "/labname?labname=", "&typelab=2")

        Catch ex As Exception
            MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหากรุณาลงทะเบียน", MsgBoxStyle.Critical, "ผลการค้นหา")
            ClearData()
        End Try

    End Sub

    ''' <summary>
    ''' Only resets the patient fields and locks searching and sending; callers that need empty
    ''' grids reset DataGridViewX1 to X3 themselves. The HN search box is selected rather than
    ''' cleared, so the next value typed replaces it.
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
    ''' Fills DataGridViewX2 with the lab requests already on file for the HN and health unit code.
    ''' The request sits outside the Try, so a network failure is thrown to the caller.
    ''' </summary>
    Sub ListLab(recurl As String, pvalue As String, pcucode As String)
        Dim url = server_url & recurl & pvalue & pcucode

        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()

        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim reader As New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = reader.ReadToEnd()
        Dim dt As DataTable

        dt = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)

        Try
            ' One row and several rows are handled the same way; zero rows hide the grid, and a
            ' null table throws and is caught below, which also hides it.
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

    Private Sub frmSendLabStool_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Connectserver()
    End Sub

    Private Sub txtSearchLab_TextChanged(sender As Object, e As EventArgs) Handles txtSearchLab.TextChanged

    End Sub

    Private Sub txtSearchLab_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearchLab.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            SearchLab(txtSearchLab.Text, "/labname?labname=", "&typelab=2")
        End If
    End Sub
    ''' <summary>
    ''' Binds the same result table to both the search grid and the picked-items grid, so without
    ''' further picking every listed test is sent. typelab arrives as a ready query fragment.
    ''' </summary>
    Sub SearchLab(pvalue As String, recurl As String, typelab As String)
        Dim url = server_url & recurl & pvalue & typelab

        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim reader As New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = reader.ReadToEnd()
        Dim dt As DataTable

        dt = TryCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)

        Try
            If dt.Rows.Count = 1 Then
                DataGridViewX1.Visible = True
                DataGridViewX3.Visible = True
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
                ' Zero rows and a failed parse give the same message, and the search text stays
                ' selected for retyping.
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

    ''' <summary>
    ''' When the guard passes, the picked-items grid is unbound and its two columns are rebuilt, and
    ''' the code and name of the clicked row are appended as a new row.
    ''' </summary>
    Private Sub DataGridViewX1_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellContentDoubleClick

        ' A double-click on the column header gives row index -1. While SearchLab has bound the
        ' picked-items grid to the search result, the listed tests are the picked ones.
        If e.RowIndex = -1 OrElse DataGridViewX3.DataSource IsNot Nothing Then

            Return
        End If


        With DataGridViewX1
            Dim c1 = .Rows(e.RowIndex).Cells(0).Value.ToString
            Dim c2 = .Rows(e.RowIndex).Cells(1).Value.ToString
            With DataGridViewX3
                .ColumnCount = 2
                .Columns(0).HeaderText = "รหัส"
                .Columns(0).Width = 50

                .Columns(1).HeaderText = "ชื่อตัวอย่าง"
                .Columns(1).Width = 150

                Dim row() As String = {c1, c2}
                .Rows.Add(row)

            End With

        End With

        txtSearchLab.SelectAll()
        txtSearchLab.Focus()
        ButtonX1.Enabled = True
        ButtonX2.Enabled = True
    End Sub

    ''' <summary>
    ''' Resets everything ClearData does and also unbinds and hides all three grids, so the next HN
    ''' lookup starts empty.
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

    ''' <summary>
    ''' Sends one registerlbbk POST for each picked row, then one updatelabtype POST for the visit.
    ''' A failure partway leaves the earlier posts sent, and the form is not reset.
    ''' </summary>
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        ''insert
        Dim datenow As String
        Dim timenow As String
        Dim response As WebResponse
        Dim Requestlabcode As String
        Dim PLabName As String
        ' senddate uses slashes under en-US, and sendtime is hours and minutes with no separator,
        ' so 14:05 becomes 1405.
        datenow = DateTime.Now.ToString("yyyy/MM/dd", New CultureInfo("en-US"))
        timenow = DateTime.Now.ToString("HHmm")

        ' The last grid row is left out; in a grid that lets users add rows, that row is the blank
        ' entry row.
        For i As Integer = 0 To DataGridViewX3.Rows.Count - 2

            Dim ServerUri As String = server_url & "/registerlbbk"
            Dim request As WebRequest = WebRequest.Create(ServerUri)
            request.Method = "POST"
            Requestlabcode = DataGridViewX3.Rows(i).Cells(0).Value
            PLabName = DataGridViewX3.Rows(i).Cells(1).Value
            ' The body is built as text: the test code and name come from the grid row, the visit
            ' fields come from ShowPerson, and the remaining keys carry fixed values such as an
            ' "0" and labgroup "1". Both reportby and requestby carry pcu_name.
            Dim postData As String = "{""labcode"":""" & Requestlabcode & """" & "," &
                """vn"":""" & pvn & """" & "," &
                """reportby"":""" & pcu_name & """" & "," &
                """requestby"":""" & pcu_name & """" & "," &
                """vstdttm"":""" & pDateTime & """" & "," &
                """c2automate"":""" & "" & """" & "," &
                """hn"":""" & txtHn.Text & """" & "," &
                """an"":""" & "0" & """" & "," &
                """senddate"":""" & datenow & """" & "," &
                """sendtime"":""" & timenow & """" & "," &
                """srvtime"":""" & "0" & """" & "," &
                """pttype"":""" & pttypeid & """" & "," &
                """hcode"":""" & "" & """" & "," &
                """approve"":""" & "" & """" & "," &
                """lcomment"":""" & "" & """" & "," &
                """labcomment"":""" & "" & """" & "," &
                """labgroup"":""" & "1" & """" & "," &
                """pdffile"":""" & "" & """" & "," &
                """acceptby"":""" & "" & """" & "," &
                """accepttime"":""" & "" & """" & "}"

            ' ContentLength must count UTF-8 bytes rather than characters, because Thai text takes
            ' several bytes per character.
            Dim data As Byte() = Encoding.UTF8.GetBytes(postData)

            ' Set the Request's ContentType to application/json
            request.ContentType = "application/json"

            ' Set the Request's content length this equal to the length of the data being sent
            request.ContentLength = data.Length
            request.Headers.Add("Authorization", "Bearer " & jwt_token)
            Dim stream As Stream = request.GetRequestStream()
            stream.Write(data, 0, data.Length)

            stream.Close()
            response = request.GetResponse()

            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)

            stream = response.GetResponseStream()

            Dim reader As New StreamReader(stream)
            Dim responseFromServer As String = reader.ReadToEnd()
            request = Nothing
            response = Nothing
            stream = Nothing
            responseFromServer = Nothing
            reader = Nothing

        Next
        ' Runs once after all rows are posted, flagging the visit held in pvn.
        UpdateOvstLabType()
        ClearData()
        DataGridViewX1.DataSource = Nothing
        DataGridViewX1.Visible = False
        DataGridViewX2.DataSource = Nothing
        DataGridViewX2.Visible = False
        ' Drops the grid's columns so that the next pick or search starts from an empty layout.
        DataGridViewX3.Columns.Clear()

        DataGridViewX3.Visible = False

        txtSearchCid.Text = ""
        txtSearchHn.Text = ""
        txtSearchHn.Focus()
    End Sub

    ''' <summary>
    ''' Posts labtype 2, the same type used by the lab search, for the current visit. The reply is
    ''' read and discarded, and an HTTP error is thrown to the caller.
    ''' </summary>
    Sub UpdateOvstLabType()
        Dim request As WebRequest
        Dim response As WebResponse
        Dim ServerUri As String = server_url & "/updatelabtype"
        request = WebRequest.Create(ServerUri)

        request.Method = "POST"
        Dim PostData As String
        Dim labtype As String = "2"
        PostData = "{""labtype"":""" & labtype & """" & "," &
                    """vn"":""" & pvn & """" & "}"

        Dim bytes As Byte() = Encoding.UTF8.GetBytes(PostData)
        request.ContentType = "application/json"
        request.ContentLength = bytes.Length
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim dataStream As Stream = request.GetRequestStream()
        dataStream.Write(bytes, 0, bytes.Length)
        dataStream.Close()
        response = request.GetResponse()

        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        dataStream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        reader.Close()
        dataStream.Close()
        response.Close()

    End Sub

    Private Sub txtSearchCid_TextChanged(sender As Object, e As EventArgs) Handles txtSearchCid.TextChanged

    End Sub

    ''' <summary>
    ''' Mirrors the HN box but searches by citizen ID through the matching endpoint.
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
    ''' Escape asks for confirmation and, on Yes, performs the same reset as ButtonX2 and also
    ''' empties the citizen ID box; on No, nothing changes.
    ''' </summary>
    Private Sub frmSendLabStool_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If Asc(e.KeyChar) = Keys.Escape Then

            Dim result As DialogResult = MessageBox.Show("ต้องการยกเลิกใช่หรือไม่", "ยืนยัน", MessageBoxButtons.YesNo)

            ' If the result of the dialog is equal to "Yes"
            If result = DialogResult.Yes Then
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
End Class

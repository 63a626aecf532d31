' Looks up a patient visit by HN or ID number through a JSON web API, lets the user build a list
' of lab items in DataGridViewX3, and then posts one registration per item and updates the visit.
' The user adds items either one at a time by double-clicking SearchLab results, or all at once by
' loading a routine set with ButtonX3, ButtonX4 or ButtonX5. Each GET sends the bearer jwt_token
' to server_url, and Newtonsoft turns the JSON array it gets back into a DataTable that is bound
' to a grid. ShowPerson must succeed first, because it fills pvn and pDateTime, which
' ButtonX1_Click and the three UpdateOvst methods put into their POST bodies. Controls are enabled
' step by step as each stage succeeds. ClearData, together with unbinding the grids, puts the form
' back in its starting state.
Imports System
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class frmSendLabAnc
    ''' <summary>
    ''' ShowPerson fills these from the first result row. pMale is reset to vbNullString at each
    ''' lookup. The local pttypeid declared in UpdateOvstPttype and ButtonX1_Click hides this field,
    ''' so those request bodies send "62" and not the value read here.
    ''' </summary>
    Dim pttypeid, pday, pDateTime, pvn, pMale As String
    ''' <summary>
    ''' The URL is recurl with pvalue appended. For example, "/personovsthnlab?hn=" and "12345" give
    ''' server_url &amp; "/personovsthnlab?hn=12345".
    ''' </summary>
    Sub ShowPerson(ByVal pvalue As String, ByVal recurl As String)
        Dim request As WebRequest = WebRequest.Create(server_url & recurl & pvalue)
        pMale = vbNullString
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        ' A failed HTTP request, an empty table (Rows(0) out of range), a DBNull cell or a bad
        ' date all show the "not found, please register" box and clear the form.
        Try
            Dim response As WebResponse = request.GetResponse
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
            Dim reader As New StreamReader(response.GetResponseStream())
            Dim jsonResponse As String = reader.ReadToEnd()
            Dim dt As DataTable
            ' Newtonsoft's DataTable converter expects a JSON array of objects. The lines below
            ' read cells by position, so they depend on the order of columns in the server's
            ' response.
            dt = JsonConvert.DeserializeObject(jsonResponse, GetType(DataTable))
            txtHn.Text = dt.Rows(0).Item(1)
            ' Column 0 and column 3 are joined with no separator between them.
            txtTHFname.Text = dt.Rows(0).Item(0) & dt.Rows(0).Item(3)
            txtTHLname.Text = dt.Rows(0).Item(4)
            txtCid.Text = dt.Rows(0).Item(2)
            TextBoxX2.Text = dt.Rows(0).Item(5)
            TextBoxX1.Text = dt.Rows(0).Item(8)
            pttypeid = dt.Rows(0).Item(6)
            pvn = dt.Rows(0).Item(12)
            pDateTime = dt.Rows(0).Item(13)
            ' Date.Parse reads column 13 using the machine's current culture. The en-US culture
            ' then forces a Gregorian yyyy-MM-dd result, and a space plus the column 11 text is
            ' appended. This value is later sent as vstdttm.
            pDateTime = Date.Parse(pDateTime).ToString("yyyy-MM-dd", New System.Globalization.CultureInfo("en-US")) & " " & dt.Rows(0).Item(11)
            pMale = dt.Rows(0).Item(7)
            ' The text "1" converts to 1.0 and takes the first branch, and any other number takes
            ' the Else branch. Text that is not a number throws and lands in the Catch, which
            ' clears the form. In the first branch TextBoxX4 gets "-" and lab entry opens at once.
            ' In the Else branch lab entry opens only after the user fills TextBoxX4 and presses
            ' Enter (TextBoxX4_KeyPress).
            If CType(pMale, Double) = 1 Then
                TextBoxX4.Text = "-"
                txtSearchLab.Enabled = True
                ButtonX2.Enabled = True
                ButtonX3.Enabled = True
                ButtonX4.Enabled = True
                ButtonX5.Enabled = True
                txtSearchLab.Focus()
                ' ListLab loads the lab requests already on record for this HN and pcu_code into
                ' DataGridViewX2. Its HTTP call is outside its own Try, so a network error there
                ' reaches this Catch, shows the not-found box and clears the patient that was just
                ' filled in.
                ListLab("/listsendlab?hn=", txtHn.Text, "&pcucode=" & pcu_code)
            Else

                ButtonX2.Enabled = True
                TextBoxX4.Enabled = True
                TextBoxX4.Focus()
                ListLab("/listsendlab?hn=", txtHn.Text, "&pcucode=" & pcu_code)
            End If


        Catch ex As Exception
            MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหากรุณาลงทะเบียน", vbCritical, "ผลการค้นหา")
            ClearData()

        End Try
    End Sub
    ''' <summary>
    ''' Resets only the patient fields and the control states. Callers unbind the grids themselves.
    ''' pvn and pDateTime are not cleared, so they keep the last patient's values. ButtonX1 stays
    ''' disabled until items are added again.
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
        ' The search HN is selected rather than cleared, so typing replaces it while Enter can
        ' resend it.
        txtSearchHn.SelectAll()
        txtSearchLab.Enabled = False
        ButtonX1.Enabled = False
        ButtonX2.Enabled = False
        ButtonX3.Enabled = False
        ButtonX4.Enabled = False
        ButtonX5.Enabled = False
        LabelX16.Visible = False
    End Sub

    Private Sub frmSendLabAnc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Connectserver()
    End Sub
    ''' <summary>
    ''' Posts the user_token and pass_token credentials to /login and stores the returned token in
    ''' jwt_token. On failure jwt_token keeps its previous value. A non-success HTTP status throws
    ''' from GetResponse, and this method does not catch it.
    ''' </summary>
    Sub genToken()
        Dim url As String = server_url & "/login"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "POST"
        Dim postData As String = """username"":""" & user_token & """,""password"":""" & pass_token & """"
        postData = "{" + postData + "}"
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)
        request.ContentType = "application/json"
        request.ContentLength = byteArray.Length
        Dim dataStream As IO.Stream = request.GetRequestStream()
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        dataStream = response.GetResponseStream()
        Dim reader As New IO.StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd
        Dim jres As JObject = JObject.Parse(responseFromServer)
        ' A missing "token" property gives Nothing, which VB compares equal to "", so that case
        ' also shows Login Failed.
        Dim tp_tk As String = jres.SelectToken("token")
        If tp_tk = "" Then
            MsgBox("Login Failed", vbCritical, "Alert")
        Else
            jwt_token = jres.SelectToken("token")
        End If
        reader.Close()
        dataStream.Close()
        response.Close()
    End Sub
    ''' <summary>
    ''' The URL pieces are joined in the order recurl, pvalue, typelab. For example,
    ''' "/labname?labname=", "CBC" and "&amp;typelab=1" give "/labname?labname=CBC&amp;typelab=1".
    ''' </summary>
    Public Sub SearchLab(ByVal pvalue As String, ByVal recurl As String, ByVal typelab As String)

        Dim request As WebRequest = WebRequest.Create(server_url & recurl & pvalue & typelab)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        ' This call and the parse below sit outside the Try, so an HTTP error or malformed JSON
        ' goes up to txtSearchLab_KeyPress.
        Dim response As WebResponse = request.GetResponse
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim reader As New StreamReader(response.GetResponseStream())
        Dim jsonResponse As String = reader.ReadToEnd()
        Dim dt As DataTable
        dt = JsonConvert.DeserializeObject(jsonResponse, GetType(DataTable))
        Try
            ' One row and several rows are handled the same way. A JSON "null" makes dt Nothing,
            ' so dt.Rows throws and the Catch shows the same not-found handling as an empty
            ' result.
            If dt.Rows.Count = 1 Then
                DataGridViewX1.Visible = True
                ' DataGridViewX3 is shown at the same time, so items picked from DataGridViewX1
                ' have a visible target.
                DataGridViewX3.Visible = True
                DataGridViewX1.DataSource = dt
                DataGridViewX1.Focus()
            ElseIf dt.Rows.Count > 1 Then
                DataGridViewX1.Visible = True
                DataGridViewX3.Visible = True
                DataGridViewX1.DataSource = dt
                DataGridViewX1.Focus()
            Else
                MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหา", vbCritical, "ผลการค้นหา")
                DataGridViewX1.Visible = False
                txtSearchLab.SelectAll()

            End If

        Catch ex As Exception
            MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหา", vbCritical, "ผลการค้นหา")
            DataGridViewX1.Visible = False
            txtSearchLab.SelectAll()
        End Try
    End Sub
    ''' <summary>
    ''' The parameter order (recurl, pvalue, pcucode) differs from SearchLab's. The URL is built in
    ''' that same order.
    ''' </summary>
    Public Sub ListLab(ByVal recurl As String, ByVal pvalue As String, ByVal pcucode As String)

        Dim request As WebRequest = WebRequest.Create(server_url & recurl & pvalue & pcucode)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim reader As New StreamReader(response.GetResponseStream())
        Dim jsonResponse As String = reader.ReadToEnd()
        Dim dt As DataTable
        dt = JsonConvert.DeserializeObject(jsonResponse, GetType(DataTable))
        Try
            If dt.Rows.Count = 1 Then
                DataGridViewX2.Visible = True
                DataGridViewX2.DataSource = dt
            ElseIf dt.Rows.Count > 1 Then
                DataGridViewX2.Visible = True
                DataGridViewX2.DataSource = dt
            Else
                ' With no rows the grid is only hidden, and the previous DataSource stays bound.
                DataGridViewX2.Visible = False
            End If

        Catch ex As Exception
            DataGridViewX2.Visible = False

        End Try
    End Sub

    ''' <summary>
    ''' Copies DataGridViewX2 to a new workbook. Row 1 gets the column names (Name, not HeaderText),
    ''' and data starts at row 2, because Excel cells are 1-based. The workbook is saved to the
    ''' fixed fileName, and Excel is then closed.
    ''' </summary>
    Sub ExportExcel()
        Dim fileName As String = "E:\vb_project\lablinkgate\bin\Debug\test.xlsx"
        Dim exApp As New Microsoft.Office.Interop.Excel.Application
        Dim exBook As Microsoft.Office.Interop.Excel.Workbook
        Dim exSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim misValue As Object
        If exApp Is Nothing Then
            MessageBox.Show("Excel is not Install.")
        Else
            'กำหนดค่าให้ตัวแปร
            misValue = System.Reflection.Missing.Value
            'สร้าง workbook ให้เท่ากับแอปที่เราเรียก
            exBook = exApp.Workbooks.Add(misValue)
            exSheet = exBook.Sheets("sheet1")
            Dim colcount As Integer = DataGridViewX2.Columns.Count
            For Each column In DataGridViewX2.Columns
                exSheet.Cells(1, column.Index + 1).value = column.Name
            Next
            For i As Integer = 0 To DataGridViewX2.Rows.Count - 1
                ' Because of the j = colcount exit, the loop writes only columns 0 to colcount -
                ' 1.
                For j As Integer = 0 To colcount
                    If j = colcount Then
                        Exit For
                    End If
                    exSheet.Cells(i + 2, j + 1).value = DataGridViewX2.Item(j, i).Value
                Next
            Next
            exBook.SaveAs(fileName)
            exBook.Close()
            exApp.Quit()
            MsgBox("ส่งออกสำเร็จ จัดเก็บไฟล์ที่...", vbInformation, "ผลการส่งออก")

        End If
    End Sub
    ''' <summary>
    ''' Posts {"ga": TextBoxX4 text, "vn": pvn}. When pMale was 1, TextBoxX4 holds "-". The response
    ''' is read and discarded. A non-success status throws from GetResponse, and this method does
    ''' not catch it.
    ''' </summary>
    Sub UpdateOvstGa()
        Dim strURL As String
        strURL = server_url & "/updatega"
        Dim request As WebRequest = WebRequest.Create(strURL)
        request.Method = "POST"
        Dim postData As String = """ga"":""" & TextBoxX4.Text & """,""vn"":""" & pvn & """"
        postData = "{" + postData + "}"
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)

        request.ContentType = "application/json"
        request.ContentLength = byteArray.Length
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim dataStream As IO.Stream = request.GetRequestStream()
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        dataStream = response.GetResponseStream()
        Dim reader As New IO.StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd
        reader.Close()
        dataStream.Close()
        response.Close()
    End Sub
    ''' <summary>
    ''' Posts a fixed labtype of "1" for the visit pvn to /updatelabtype. It handles the response
    ''' the same way as UpdateOvstGa.
    ''' </summary>
    Sub UpdateOvstLabType()
        Dim strURL As String
        strURL = server_url & "/updatelabtype"
        Dim request As WebRequest = WebRequest.Create(strURL)
        request.Method = "POST"
        Dim labtype As String = "1"
        Dim postData As String = """labtype"":""" & labtype & """,""vn"":""" & pvn & """"
        postData = "{" + postData + "}"
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)
        request.ContentType = "application/json"
        request.ContentLength = byteArray.Length
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim dataStream As IO.Stream = request.GetRequestStream()
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        dataStream = response.GetResponseStream()
        Dim reader As New IO.StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd
        reader.Close()
        dataStream.Close()
        response.Close()
    End Sub
    ''' <summary>
    ''' Posts a fixed pttype of "62" for the visit pvn. It sends the local pttypeid, not the field.
    ''' </summary>
    Sub UpdateOvstPttype()
        Dim strURL As String
        strURL = server_url & "/updatepttype"
        Dim pttypeid As String = "62"
        Dim request As WebRequest = WebRequest.Create(strURL)
        request.Method = "POST"
        Dim postData As String = """pttype"":""" & pttypeid & """,""vn"":""" & pvn & """"
        postData = "{" + postData + "}"
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)

        request.ContentType = "application/json"
        request.ContentLength = byteArray.Length
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim dataStream As IO.Stream = request.GetRequestStream()
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        dataStream = response.GetResponseStream()
        Dim reader As New IO.StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd
        reader.Close()
        dataStream.Close()
        response.Close()
    End Sub

    ''' <summary>
    ''' Sends every item in DataGridViewX3 and then updates the visit. An empty TextBoxX4 stops it
    ''' before anything is posted.
    ''' </summary>
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        Dim pttypeid As String
        Dim i As Integer
        Dim senddate As String
        Dim labcode, labname As String
        Dim request As WebRequest, response As WebResponse
        If TextBoxX4.Text = "" Then
            MsgBox("กรุณากรอกอายุครรภ์", vbCritical, "ผิดพลาด")
            TextBoxX4.Focus()
        Else
            ' senddate uses slashes (yyyy/MM/dd) with the en-US calendar. sendtime is the hour and
            ' minute with no separator, so 14:05 gives "1405".
            senddate = DateTime.Now.ToString("yyyy/MM/dd", New System.Globalization.CultureInfo("en-US"))
            pttypeid = "62"
            Dim sendtime = DateTime.Now.ToString("HHmm")
            ' The upper bound Rows.Count - 2 leaves out the grid's last row, which is the blank
            ' new-row line when the grid allows user-added rows. With four rows, i runs from 0 to
            ' 2.
            For i = 0 To DataGridViewX3.Rows.Count - 2
                Dim url As String = server_url & "/registerlbbk"
                request = WebRequest.Create(url)
                request.Method = "POST"
                labcode = DataGridViewX3.Rows(i).Cells(0).Value
                labname = DataGridViewX3.Rows(i).Cells(1).Value
                ' Each item gets one POST. Only labcode changes per row. vn, vstdttm, hn and
                ' requestby come from the current patient, and an, srvtime, labgroup and pttype
                ' are fixed values.
                Dim postData As String = """labcode"":""" & labcode & """,""vn"":""" & pvn & """,""reportby"":""" & "" & """,""requestby"":""" & pcu_name & """,""vstdttm"":""" & pDateTime & """,""c2automate"":""" & "" & """,""hn"":""" & txtHn.Text & """,""an"":""" & "0" & """,""senddate"":""" & senddate & """,""sendtime"":""" & sendtime & """,""srvtime"":""" & "0" & """,""pttype"":""" & pttypeid & """,""hcode"":""" & "" & """,""approve"":""" & "" & """,""lcomment"":""" & "" & """,""labcomment"":""" & "" & """,""labgroup"":""" & "1" & """,""pdffile"":""" & "" & """,""acceptby"":""" & "" & """,""accepttime"":""" & "" & """"
                postData = "{" + postData + "}"
                Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)
                request.ContentType = "application/json"
                request.ContentLength = byteArray.Length
                request.Headers.Add("Authorization", "Bearer " & jwt_token)
                Dim dataStream As IO.Stream = request.GetRequestStream()
                dataStream.Write(byteArray, 0, byteArray.Length)
                dataStream.Close()
                ' A failing POST throws out of this handler. The items already posted remain, and
                ' the later items, the three updates and the reset below do not run.
                response = request.GetResponse()
                Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
                dataStream = response.GetResponseStream()
                Dim reader As New IO.StreamReader(response.GetResponseStream())
                Dim responseFromServer As String = reader.ReadToEnd
                request = Nothing
                response = Nothing
                dataStream = Nothing
                responseFromServer = Nothing
                reader = Nothing

            Next
            ' These run after all items are posted and before ClearData, because UpdateOvstGa
            ' reads TextBoxX4.Text and all three read pvn.
            UpdateOvstGa()
            UpdateOvstPttype()
            UpdateOvstLabType()
            ClearData()
            DataGridViewX1.DataSource = Nothing
            DataGridViewX1.Visible = False
            DataGridViewX2.DataSource = Nothing
            DataGridViewX2.Visible = False
            ' Unbinding drops a routine table, and Columns.Clear also removes manually added
            ' rows, so the next patient starts with an empty selection.
            DataGridViewX3.DataSource = Nothing
            DataGridViewX3.Columns.Clear()
            DataGridViewX3.Visible = False
            txtSearchCid.Text = ""
            txtSearchHn.Text = ""
            txtSearchHn.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Cancels the current patient with the same reset used after a send, then disables lab entry
    ''' and the two action buttons.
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

    Private Sub txtSearchHn_TextChanged(sender As Object, e As EventArgs) Handles txtSearchHn.TextChanged

    End Sub

    Private Sub txtSearchHn_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearchHn.KeyPress
        ' A blank HN moves focus to the ID box, and a blank ID moves it back, so Enter alternates
        ' between the two search fields.
        If Asc(e.KeyChar) = Keys.Enter Then
            If txtSearchHn.Text = "" Then
                txtSearchCid.Focus()
            Else
                ' The route ends in "hn=", so the typed HN becomes the query value.
                ShowPerson(txtSearchHn.Text, "/personovsthnlab?hn=")

            End If
        End If
    End Sub

    Private Sub txtSearchLab_TextChanged(sender As Object, e As EventArgs) Handles txtSearchLab.TextChanged

    End Sub

    Private Sub txtSearchLab_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearchLab.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            ' Manual lab search always asks for typelab 1. The routine buttons ask for 2, 3 and 4.
            SearchLab(txtSearchLab.Text, "/labname?labname=", "&typelab=1")
        End If
    End Sub

    Private Sub DataGridViewX1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellContentClick

    End Sub

    ''' <summary>
    ''' A double-click on the header row gives RowIndex -1 and is ignored.
    ''' </summary>
    Private Sub DataGridViewX1_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewX1.CellContentDoubleClick
        If e.RowIndex = -1 Then
            Exit Sub
        Else
            With DataGridViewX1
                Dim labcode, labname As String
                labcode = .Rows(e.RowIndex).Cells(0).Value.ToString()
                labname = .Rows(e.RowIndex).Cells(1).Value.ToString()

                With DataGridViewX3
                    ' Setting ColumnCount to 2 on every pick only creates the columns the first
                    ' time, so rows build up. Picking the same item twice adds two rows, and each
                    ' row is posted separately.
                    .ColumnCount = 2
                    .Columns(0).HeaderText = "รหัส"
                    .Columns(0).Width = 50
                    .Columns(1).HeaderText = "ชื่อตัวอย่าง"
                    .Columns(1).Width = 150
                    Dim row As String() = New String() {labcode, labname}
                    .Rows.Add(row)
                End With
            End With

            txtSearchLab.SelectAll()
            txtSearchLab.Focus()
            ' Once at least one item is listed, sending and cancelling are allowed.
            ButtonX1.Enabled = True
            ButtonX2.Enabled = True
        End If
    End Sub

    Private Sub TextBoxX4_TextChanged(sender As Object, e As EventArgs) Handles TextBoxX4.TextChanged

    End Sub

    ''' <summary>
    ''' Enter in TextBoxX4 opens lab entry only when it holds text. ButtonX1 stays disabled until an
    ''' item is listed.
    ''' </summary>
    Private Sub TextBoxX4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxX4.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            If TextBoxX4.Text = "" Then
                MsgBox("กรุณากรอกอายุครรภ์", vbInformation, "ผิดพลาด")
            Else
                txtSearchLab.Enabled = True
                ButtonX3.Enabled = True
                ButtonX4.Enabled = True
                ButtonX5.Enabled = True
                txtSearchLab.Focus()
            End If
        End If
    End Sub
    Public Sub SearchLabRoutein(ByVal recurl As String, ByVal pvalue As String)

        ' Here recurl carries the path and pvalue the query value, the reverse of SearchLab and
        ' ShowPerson. For example, "/labroutein?typelab=" and "2" give server_url &
        ' "/labroutein?typelab=2".
        Dim request As WebRequest = WebRequest.Create(server_url & recurl & pvalue)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & jwt_token)
        Dim response As WebResponse = request.GetResponse
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim reader As New StreamReader(response.GetResponseStream())
        Dim jsonResponse As String = reader.ReadToEnd()
        Dim dt As DataTable
        dt = JsonConvert.DeserializeObject(jsonResponse, GetType(DataTable))
        Try
            ' One row and several rows end the same way: the grid is bound, and focus moves to
            ' ButtonX1 so Enter can send. The several-row branch unbinds first.
            If dt.Rows.Count = 1 Then

                DataGridViewX3.Visible = True
                DataGridViewX3.DataSource = dt
                ButtonX1.Enabled = True
                ButtonX2.Enabled = True
                ButtonX1.Focus()

            ElseIf dt.Rows.Count > 1 Then

                DataGridViewX3.DataSource = Nothing
                DataGridViewX3.Visible = True
                DataGridViewX3.DataSource = dt
                ButtonX1.Enabled = True
                ButtonX2.Enabled = True
                ButtonX1.Focus()
            Else
                ' The message shows the route, not the typelab value.
                MsgBox("ไม่พบข้อมูล : " & recurl & " ที่ค้นหา", vbCritical, "ผลการค้นหา")
                DataGridViewX3.Visible = False

                txtSearchLab.SelectAll()

            End If


        Catch ex As Exception
            MsgBox("ไม่พบข้อมูล : " & recurl & " ที่ค้นหา", vbCritical, "ผลการค้นหา")
            DataGridViewX3.Visible = False
            txtSearchLab.SelectAll()

        End Try
    End Sub

    ''' <summary>
    ''' Clearing DataGridViewX3's columns drops any manually picked rows, so the routine set
    ''' replaces them rather than adding to them. LabelX16 names the set in use until ClearData
    ''' hides it.
    ''' </summary>
    Private Sub ButtonX3_Click(sender As Object, e As EventArgs) Handles ButtonX3.Click
        txtSearchLab.Enabled = False

        DataGridViewX3.Columns.Clear()
        SearchLabRoutein("/labroutein?typelab=", "2")
        LabelX16.Visible = True
        LabelX16.Text = "กำลังใช้ Routein Anc ภรรยา 1"
    End Sub

    Private Sub ButtonX4_Click(sender As Object, e As EventArgs) Handles ButtonX4.Click
        txtSearchLab.Enabled = False
        DataGridViewX3.Columns.Clear()
        ' ButtonX4 and ButtonX5 also clear DataGridViewX1's columns, but ButtonX3 does not.
        DataGridViewX1.Columns.Clear()
        SearchLabRoutein("/labroutein?typelab=", "3")
        LabelX16.Visible = True
        LabelX16.Text = "กำลังใช้ Routein Anc ภรรยา 2"
    End Sub

    Private Sub ButtonX5_Click(sender As Object, e As EventArgs) Handles ButtonX5.Click
        txtSearchLab.Enabled = False
        DataGridViewX3.Columns.Clear()
        DataGridViewX1.Columns.Clear()
        SearchLabRoutein("/labroutein?typelab=", "4")
        LabelX16.Visible = True
        LabelX16.Text = "กำลังใช้ Routein Anc สามี 1"
    End Sub

    Private Sub txtSearchCid_TextChanged(sender As Object, e As EventArgs) Handles txtSearchCid.TextChanged

    End Sub

    Private Sub txtSearchCid_Leave(sender As Object, e As EventArgs) Handles txtSearchCid.Leave


    End Sub

    Private Sub txtSearchCid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearchCid.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            If txtSearchCid.Text = "" Then
                txtSearchHn.Focus()
            Else
                ' The typed ID number is appended to the cid= route, and ShowPerson handles the
                ' lookup from there.
                ShowPerson(txtSearchCid.Text, "/personovstcidlab?cid=")

            End If
        End If
    End Sub

    Private Sub frmSendLabAnc_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        ' This form-level handler sees keys typed in any control only because KeyPreview is True
        ' in the designer.
        If Asc(e.KeyChar) = Keys.Escape Then
            Dim opt As DialogResult
            opt = MessageBox.Show("ต้องการยกเลิกใช่หรือไม่", "ยืนยัน", MessageBoxButtons.YesNo)
            ' Yes performs the same reset as ButtonX2 and also disables ButtonX3 and ButtonX4. No
            ' leaves the form as it is.
            If opt = DialogResult.Yes Then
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

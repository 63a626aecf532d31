' Runs a single form that looks up one record over an HTTP JSON API and then registers a visit for
' it. On load it fetches the staff value. Pressing Enter in either search box calls ShowPerson,
' which fills the on-screen fields and pttypeid from row 0 of the returned table. ButtonX1_Click
' posts the visit, then showVN reads that visit back by hn and the same timestamp to fill the
' p-prefixed fields and savetime. Only after that do registerLabLink and SaveOday post, because
' both build their bodies from that state. Every request is built on server_url and sends
' jwt_token as a bearer header, which genToken can set from a login call.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq
Imports System.Globalization

''' <summary>
''' Most fields are shared state between the calls in one registration: ButtonX1_Click and showVN
''' write them, and registerLabLink and SaveOday read them, so the order of those calls matters.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Set to th-TH in ButtonX1_Click and registerLabLink. SaveOday formats with it without setting
    ''' it, so it relies on one of those having run first.
    ''' </summary>
    Dim _curCulture As CultureInfo
    ''' <summary>
    ''' Always "o" followed by ddMMyy. Under th-TH the two-digit year comes from the Thai Buddhist
    ''' calendar, so it runs 543 years ahead of the Gregorian year.
    ''' </summary>
    Dim thdate As String
    ''' <summary>
    ''' Filled from column 6 of the ShowPerson result and sent as pttype by both registration posts.
    ''' </summary>
    Dim pttypeid As String
    Dim pday As String
    ''' <summary>
    ''' Gregorian timestamp of the visit being registered. The same string goes into the
    ''' registercard body, the showVN lookup query and the registerlab body, so all three refer to
    ''' one visit.
    ''' </summary>
    Dim pDateTime As String
    Dim pvn As String, phn As String, pfname As String, plname As String, pmale As String, page As String
    Dim ppttype As String, pvsttime As String, psavetime As String
    ''' <summary>
    ''' Digits-only visit time built by showVN, for example "0905", and sent by SaveOday as vsttime.
    ''' </summary>
    Dim savetime As String = ""
    ''' <summary>
    ''' recurl must end with its query key and "=", because pvalue is appended as is, for example
    ''' "/personhihn?hn=" followed by the typed value.
    ''' </summary>
    Public Sub ShowPerson(ByVal pvalue As String, ByVal recurl As String)

        Dim url As String = server_url + recurl + pvalue
        Dim req As WebRequest = WebRequest.Create(url)

        req.Method = "GET"
        req.ContentType = "application/json"
        req.Headers.Add("Authorization", "Bearer " + jwt_token)

        Try
            Dim resp As WebResponse = req.GetResponse()
            Console.WriteLine(CType(resp, HttpWebResponse).StatusDescription)

            Dim oReader As New StreamReader(resp.GetResponseStream())
            Dim responseStr As String = oReader.ReadToEnd()
            resp.Close()

            Dim dt As DataTable = TryCast(Newtonsoft.Json.JsonConvert.DeserializeObject(responseStr, GetType(DataTable)), DataTable)
            ' A failed request, an empty result or a missing column ends in the message and a
            ' cleared screen.
            txtHn.Text = dt.Rows(0)(1)
            ' Columns are read by position. The first-name box is column 0 joined to column 3 with
            ' no separator.
            txtTHFname.Text = dt.Rows(0)(0) & dt.Rows(0)(3)
            txtTHLname.Text = dt.Rows(0)(4)
            txtCid.Text = dt.Rows(0)(2)

            TextBoxX2.Text = dt.Rows(0)(5)
            TextBoxX1.Text = dt.Rows(0)(8)
            ' Kept for ButtonX1_Click, which sends it with the visit. Focus moves to ButtonX1 so
            ' that registering is the next step.
            pttypeid = dt.Rows(0)(6)
            ButtonX1.Focus()

        Catch ex As Exception
            MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหา", MsgBoxStyle.Critical, "ผลการค้นหา")
            ClearData()
        End Try


    End Sub

    ''' <summary>
    ''' Leaves the HN search box's text in place and only selects it. Callers that want it blank set
    ''' txtSearchHn.Text themselves.
    ''' </summary>
    Public Sub ClearData()
        txtHn.Text = ""
        txtTHFname.Text = ""
        txtTHLname.Text = ""
        txtCid.Text = ""

        TextBoxX2.Text = ""
        TextBoxX1.Text = ""
        txtSearchCid.Text = ""
        txtSearchHn.SelectAll()
    End Sub


    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Connectserver()
        ' LoadStaff needs server_url and jwt_token, so it runs after Connectserver.
        LoadStaff("staff")

    End Sub

    ''' <summary>
    ''' The request sits outside the Try, so a network or HTTP error reaches the caller. Only the
    ''' read of row 0 is guarded, and an empty result leaves pttypelist unchanged.
    ''' </summary>
    Public Sub LoadPttypeList(p_pttypelist As String)
        Dim url As String = server_url + "/pttypelist?pttype=" + p_pttypelist

        Dim req As WebRequest = WebRequest.Create(url)

        req.Method = "GET"
        req.ContentType = "application/json"
        req.Headers.Add("Authorization", "Bearer " + jwt_token)

        Dim resp As WebResponse = req.GetResponse()
        Console.WriteLine(CType(resp, HttpWebResponse).StatusDescription)


        Dim oReader As New StreamReader(resp.GetResponseStream())
        Dim responseStr As String = oReader.ReadToEnd()

        Dim dt As DataTable = TryCast(Newtonsoft.Json.JsonConvert.DeserializeObject(responseStr, GetType(DataTable)), DataTable)
        Try
            pttypelist = dt.Rows(0)(0)


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Calls the same pttypelist endpoint as LoadPttypeList, passing p_staff as the pttype value.
    ''' Row 0, column 0 becomes staff, which both registration bodies send as register.
    ''' </summary>
    Public Sub LoadStaff(p_staff As String)
        Dim url As String = server_url + "/pttypelist?pttype=" + p_staff

        Dim req As WebRequest = WebRequest.Create(url)

        req.Method = "GET"
        req.ContentType = "application/json"
        req.Headers.Add("Authorization", "Bearer " + jwt_token)

        Dim resp As WebResponse = req.GetResponse()
        Console.WriteLine(CType(resp, HttpWebResponse).StatusDescription)


        Dim oReader As New StreamReader(resp.GetResponseStream())
        Dim responseStr As String = oReader.ReadToEnd()

        Dim dt As DataTable = TryCast(Newtonsoft.Json.JsonConvert.DeserializeObject(responseStr, GetType(DataTable)), DataTable)
        Try
            staff = dt.Rows(0)(0)


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Inserts user_token and pass_token between quotes without escaping, so the body is valid JSON
    ''' only while they contain no quote or backslash.
    ''' </summary>
    Public Sub genToken()
        Dim uri As String
        uri = server_url + "/login"
        Dim req As WebRequest = WebRequest.Create(uri)
        req.Method = "POST"

        Dim data As String = "{""username"":""" + user_token + """,""password"":""" + pass_token + """}"

        Dim sendData As Byte() = Encoding.UTF8.GetBytes(data)

        req.ContentType = "application/json"
        req.ContentLength = sendData.Length

        Dim newStream As Stream = req.GetRequestStream()
        newStream.Write(sendData, 0, sendData.Length)
        newStream.Close()

        Dim res As WebResponse = req.GetResponse()
        Console.WriteLine(CType(res, HttpWebResponse).StatusDescription)


        newStream = res.GetResponseStream()


        Dim reader As StreamReader = New StreamReader(newStream)

        Dim responseStr As String = reader.ReadToEnd()


        Dim root As JObject = JObject.Parse(responseStr)
        ' SelectToken returns Nothing when the key is absent, and in VB Nothing compares equal to
        ' "". So a missing token and an empty token both show the failure message and leave
        ' jwt_token as it was.
        Dim ok As String = root.SelectToken("token")
        If ok = "" Then
            MsgBox("Login Failed", MsgBoxStyle.Critical, "Alert")
        Else
            jwt_token = root.SelectToken("token")
        End If

        reader.Close()
        newStream.Close()
        res.Close()
    End Sub

    Private Sub txtSearchHn_TextChanged(sender As Object, e As EventArgs) Handles txtSearchHn.TextChanged

    End Sub

    Private Sub txtSearchHn_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearchHn.KeyPress
        ' Asc gives 13 for Enter, which matches Keys.Enter. An empty box passes focus to the CID
        ' box, so Enter moves between the two search boxes.
        If Asc(e.KeyChar) = Keys.Enter Then
            If txtSearchHn.Text = "" Then
                txtSearchCid.Focus()
            Else
                ShowPerson(txtSearchHn.Text, "/personhihn?hn=")
            End If

        End If
    End Sub

    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        _curCulture = CultureInfo.GetCultureInfo("th-TH")
        thdate = Now.ToString("ddMMyy", _curCulture)
        thdate = "o" & thdate
        pday = thdate
        ' A fixed en-US culture keeps a Gregorian year with "/" separators whatever the machine
        ' culture is. With th-TH the year would be Buddhist.
        pDateTime = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss", New CultureInfo("en-US"))

        Dim uri As String
        uri = server_url + "/registercard"
        Dim req As WebRequest = WebRequest.Create(uri)
        req.Method = "POST"

        Dim data As String = "{""vstdttm"":""" + pDateTime + """,""hn"":""" + txtHn.Text + """,""nrxtime"":""0"",""drxtime"":""0"",""cln"":""70100"",""pttype"":""" + pttypeid + """,""ovstist"":""0"",""ovstost"":""1"",""overtime"":""0"",""bw"":""0"",""height"":""0"",""bmi"":""0"",""tt"":""0"",""pr"":""0"",""rr"":""0"",""sbp"":""0"",""dbp"":""0"",""preg"":""0"",""tb"":""0"",""toq"":""0"",""drink"":""0"",""mr"":""0"",""smoke"":""0"",""an"":""0"",""rcptno"":""0"",""register"":""" + staff + """,""waist_cm"":""0""}"


        Dim sendData As Byte() = Encoding.UTF8.GetBytes(data)
        req.ContentType = "application/json"
        req.ContentLength = sendData.Length
        req.Headers.Add("Authorization", "Bearer " + jwt_token)
        Dim newStream As Stream = req.GetRequestStream()
        newStream.Write(sendData, 0, sendData.Length)
        newStream.Close()

        Dim response As WebResponse = req.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)


        newStream = response.GetResponseStream()


        Dim reader As StreamReader = New StreamReader(response.GetResponseStream())

        Dim responseStr As String = reader.ReadToEnd()
        response.Close()

        Dim root As JObject = JObject.Parse(responseStr)
        ' A JSON boolean true converts to the string "True". A string "true" or a missing key does
        ' not match and goes to the failure branch.
        Dim ok As String = root("ok")

        If ok = "True" Then
            ' Must run before registerLabLink and SaveOday, because it sets pvn, the p-prefixed
            ' fields and savetime that both of them send.
            showVN(txtHn.Text, pDateTime)
            ' A visit that showVN could not read leaves pvn empty, and nothing is sent for it.
            If pvn <> "" Then
                registerLabLink()
                SaveOday()
            End If
            ClearData()
            txtSearchHn.Text = ""
            txtSearchHn.Focus()
        Else
            MsgBox("บันทึกไม่สำเร็จ", MsgBoxStyle.Critical, "ไม่สำเร็จ")
            ClearData()
        End If
    End Sub

    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        ClearData()
        txtSearchHn.Text = ""
        txtSearchCid.Text = ""
        txtSearchHn.Focus()
    End Sub

    ''' <summary>
    ''' The request sits outside the Try, so a network error here propagates into ButtonX1_Click.
    ''' Only a missing row or column is caught.
    ''' </summary>
    Public Sub showVN(pvalue As String, pdatettm As String)
        ' Reset first because the digit loop below appends to it. Without the reset, a second
        ' registration would append to the previous time.
        savetime = ""
        Dim url As String = server_url + "/personovsthn?hn=" + pvalue + "&vstdttm=" + pdatettm

        Dim req As WebRequest = WebRequest.Create(url)

        req.Method = "GET"
        req.ContentType = "application/json"
        req.Headers.Add("Authorization", "Bearer " + jwt_token)

        Dim resp As WebResponse = req.GetResponse()
        Console.WriteLine(CType(resp, HttpWebResponse).StatusDescription)

        Dim oReader As New StreamReader(resp.GetResponseStream())
        Dim responseStr As String = oReader.ReadToEnd()

        Dim dt As DataTable = TryCast(Newtonsoft.Json.JsonConvert.DeserializeObject(responseStr, GetType(DataTable)), DataTable)
        Try
            ' Columns are read by position: 12 is the vn, 13 the visit time, and 7 and 8 go to
            ' pmale and page.
            pvn = dt.Rows(0)(12)
            phn = dt.Rows(0)(1)
            pfname = dt.Rows(0)(3)
            plname = dt.Rows(0)(4)
            pmale = dt.Rows(0)(7)
            page = dt.Rows(0)(8)
            ppttype = dt.Rows(0)(6)
            pvsttime = dt.Rows(0)(13)
            ' CDate parses with the current culture, then the value is shifted forward seven hours
            ' before formatting.
            Dim datemydate As Date = CDate(pvsttime)
            datemydate = datemydate.AddHours(7)

            Dim mydatem As String = datemydate.ToString("HH:mm")


            Dim m_timea As String = ""
            ' Keeps only the digits of the HH:mm text, so "09:05" becomes "0905". Each character
            ' is compared as a one-character string against the range "0" to "9".
            For i = 1 To Len(mydatem)
                m_timea = Mid(mydatem, i, 1)
                Select Case m_timea
                    Case "0" To "9"
                        savetime = savetime & m_timea
                End Select
            Next


        Catch ex As Exception
            MsgBox("ไม่พบข้อมูล : " & pvalue & " ที่ค้นหากรุณาลงทะเบียน", MsgBoxStyle.Critical, "ผลการค้นหา")
            pvn = ""
            ClearData()
        End Try

    End Sub
    Public Sub SaveOday()
        ' Uses _curCulture as ButtonX1_Click or registerLabLink left it, so tablename gets the
        ' same Buddhist-year day name as pday.
        thdate = Now.ToString("ddMMyy", _curCulture)
        thdate = "o" & thdate

        Dim uri As String
        uri = server_url + "/registeroday"
        Dim req As WebRequest = WebRequest.Create(uri)
        req.Method = "POST"

        Dim data As String = "{""tablename"":""" + thdate + """,""vn"":""" + pvn + """,""hn"":""" + phn + """,""fname"":""" + pfname + """,""lname"":""" + plname + """,""male"":""" + pmale + """,""age"":""" + page + """,""pttype"":""" + ppttype + """,""vsttime"":""" + savetime + """,""bw"":""0"",""tt"":""0"",""pr"":""0"",""rr"":""0"",""sbp"":""0"",""dbp"":""0"",""nrs"":""0"",""dtr"":""0"",""dtt"":""0"",""lab"":""0"",""xry"":""0"",""er"":""0"",""ors"":""0"",""rec"":""0"",""phm"":""0"",""hpt"":""0"",""phy"":""0"",""drxtime"":""0"",""fudate"":""0000-00-00"",""fus1"":""0"",""fus2"":""0"",""fus3"":""0"",""fus4"":""0"",""fus5"":""0"",""ldrug"":""0""}"


        Dim sendData As Byte() = Encoding.UTF8.GetBytes(data)

        req.ContentType = "application/json"
        req.ContentLength = sendData.Length
        req.Headers.Add("Authorization", "Bearer " + jwt_token)
        Dim newStream As Stream = req.GetRequestStream()
        newStream.Write(sendData, 0, sendData.Length)
        newStream.Close()

        Dim response As WebResponse = req.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)


        newStream = response.GetResponseStream()


        Dim reader As StreamReader = New StreamReader(response.GetResponseStream())

        Dim responseStr As String = reader.ReadToEnd()


        Dim root As JObject = JObject.Parse(responseStr)
        Dim ok As String = root("ok")
    End Sub

    Public Sub registerLabLink()
        _curCulture = CultureInfo.GetCultureInfo("th-TH")
        thdate = Now.ToString("ddMMyy", _curCulture)
        thdate = "o" & thdate
        pday = thdate

        Dim uri As String
        uri = server_url + "/registerlab"
        Dim req As WebRequest = WebRequest.Create(uri)
        req.Method = "POST"

        ' Carries the same fields as the registercard body, plus the vn that showVN read back,
        ' pcu_code and user_token.
        Dim data As String = "{""vn"":""" + pvn + """,""vstdttm"":""" + pDateTime + """,""hn"":""" + txtHn.Text + """,""nrxtime"":""0"",""drxtime"":""0"",""cln"":""70100"",""pttype"":""" + pttypeid + """,""ovstist"":""0"",""ovstost"":""1"",""overtime"":""0"",""bw"":""0"",""height"":""0"",""bmi"":""0"",""tt"":""0"",""pr"":""0"",""rr"":""0"",""sbp"":""0"",""dbp"":""0"",""preg"":""0"",""tb"":""0"",""toq"":""0"",""drink"":""0"",""mr"":""0"",""smoke"":""0"",""an"":""0"",""rcptno"":""0"",""register"":""" + staff + """,""waist_cm"":""0"",""pcucode"":""" + pcu_code + """,""userid"":""" + user_token + """}"


        Dim sendData As Byte() = Encoding.UTF8.GetBytes(data)

        req.ContentType = "application/json"
        req.ContentLength = sendData.Length
        req.Headers.Add("Authorization", "Bearer " + jwt_token)
        Dim newStream As Stream = req.GetRequestStream()
        newStream.Write(sendData, 0, sendData.Length)
        newStream.Close()

        Dim response As WebResponse = req.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)


        newStream = response.GetResponseStream()


        Dim reader As StreamReader = New StreamReader(response.GetResponseStream())

        Dim responseStr As String = reader.ReadToEnd()
        response.Close()

    End Sub

    Private Sub txtSearchCid_TextChanged(sender As Object, e As EventArgs) Handles txtSearchCid.TextChanged

    End Sub

    ''' <summary>
    ''' Mirrors the HN box. An empty CID box passes focus back to HN, and any other value is looked
    ''' up through the cid query.
    ''' </summary>
    Private Sub txtSearchCid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearchCid.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            If txtSearchCid.Text = "" Then
                txtSearchHn.Focus()
            Else
                ShowPerson(txtSearchCid.Text, "/personhicid?cid=")
            End If

        End If
    End Sub
End Class

Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports System.Windows.Forms
Imports System.Data.Odbc
Public Class frmLogin
    Dim version As String
    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs when the form loads, so the shared db connection is set up before the user can
        ' press OK.
        db.Connectserver()
    End Sub
    ''' <summary>
    ''' Logs in by posting the entered credentials to the server's /login endpoint, then loads the
    ''' unit code and the server version with the returned token, and finally either starts the
    ''' updater or closes the form and re-enables the parent's menu.
    ''' </summary>
    Public Sub genToken()
        Dim purl As String = db.server_url & "/login"


        Dim request As WebRequest = WebRequest.Create(purl)
        request.Method = "POST"
        ' SerializeObject turns each text box value into a quoted, escaped JSON string, so quotes
        ' or backslashes typed by the user cannot break the hand-built JSON object.
        Dim jstring As String = "{""username"":" & JsonConvert.SerializeObject(Me.txtUsername.Text) & ",""password"":" & JsonConvert.SerializeObject(Me.txtPassword.Text) & "}"

        Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(jstring)
        request.ContentType = "application/json"
        ' ContentLength is the UTF-8 byte count, not the character count; for example a
        ' three-letter Thai password takes 9 bytes here.
        request.ContentLength = byteArray.Length
        Dim dataStream As Stream = request.GetRequestStream()
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        dataStream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()

        Dim jsonObject As JObject = JObject.Parse(responseFromServer)
        Dim jw_token As String = jsonObject.SelectToken("token")
        ' When the reply has no "token" property, SelectToken yields Nothing, and VB treats
        ' Nothing as equal to "", so a missing token also counts as a failed login.
        If jw_token = "" Then
            MsgBox("Login Failed", MsgBoxStyle.Critical, "Alert")
        Else

            ' The token and user name go into db so that GetPcuCode, GetVersion and other forms
            ' can send it as a Bearer header.
            db.jwt_token = jsonObject.SelectToken("token")
            db.user_token = txtUsername.Text


            ' This must come after db.jwt_token is set, because GetPcuCode sends that token in its
            ' Authorization header.
            Call GetPcuCode("/pcucode?userid=", Me.txtUsername.Text)

            Call GetVersion()
            If My.Application.Info.Version.ToString <> version Then
                Dim myButtonResult As System.Windows.Forms.DialogResult
                myButtonResult = MessageBox.Show("โปรแกรมมีเวอร์ชั่นที่ใหม่กว่า กด Yes ถ้าต้องการอัปเดต",
             "แจ้งอัปเดต", MessageBoxButtons.YesNo)
                If (myButtonResult = Windows.Forms.DialogResult.Yes) Then

                    Call updateAuto()
                    End
                Else

                    ' Assumes the form was opened as an MDI child; the parent's menu is only
                    ' re-enabled after a successful login.
                    Me.MdiParent.MainMenuStrip.Enabled = True
                    Me.Close()

                End If
            Else
                Me.MdiParent.MainMenuStrip.Enabled = True
                Me.Close()


            End If
        End If

        ' Me.Close does not leave the method, so these closes still run after both branches.
        reader.Close()
        dataStream.Close()
        response.Close()
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        genToken()

    End Sub

    Private Sub txtUsername_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUsername.TextChanged

    End Sub

    Private Sub txtUsername_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUsername.KeyPress
        ' Asc of the Enter key character is 13, which equals Keys.Enter, so Enter moves on to the
        ' password box.
        If (Asc(e.KeyChar) = Keys.Enter) Then
            txtPassword.Focus()
        End If
    End Sub

    Private Sub txtPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged

    End Sub

    Private Sub txtPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress
        If (Asc(e.KeyChar) = Keys.Enter) Then
            ' With the focus on OK, a further Enter presses the button and starts the login.
            btnOK.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        End
    End Sub
    ''' <summary>
    ''' Fetches the logged-in user's unit code and name; the user id is appended to the URL as
    ''' given.
    ''' </summary>
    Sub GetPcuCode(ByVal purl As String, ByVal userid As String)


        Dim url As String = db.server_url & purl & userid
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim reader As New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        ' The reply is expected to be a JSON array of objects, which becomes a DataTable whose
        ' first row supplies column 0 as the code and column 1 as the name.
        Dim datatable As DataTable = DirectCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)

        ' Errors while reading the row are swallowed, so db.pcu_code and db.pcu_name may keep
        ' earlier values; network errors above are not caught here.
        Try
            If datatable.Rows.Count > 0 Then
                db.pcu_code = datatable.Rows(0).Item(0)
                db.pcu_name = datatable.Rows(0).Item(1)
            Else
                db.pcu_code = ""
                db.pcu_name = ""
            End If


        Catch ex As Exception

        End Try
    End Sub
    Sub GetVersion()
        Dim url As String = db.server_url & "/loadversion"
        Dim request As WebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & db.jwt_token)

        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim reader As New StreamReader(response.GetResponseStream())
        Dim responseFromServer As String = reader.ReadToEnd()
        response.Close()
        Dim datatable As DataTable = DirectCast(JsonConvert.DeserializeObject(responseFromServer, GetType(DataTable)), DataTable)

        Try
            If datatable.Rows.Count > 0 Then
                ' The first cell of the first row is taken as the server's version string for the
                ' comparison in genToken.
                version = datatable.Rows(0).Item(0)

            Else
                version = ""

            End If


        Catch ex As Exception

        End Try
    End Sub
    Sub Download()
        Dim directoryName As String = My.Application.Info.DirectoryPath

        Dim delpath As String = directoryName & "\lablinkgate.exe"
        Dim URL As String = "http://203.0.113.10:8210/scanchart/uploads/lablinkgate.exe"
        ' GetName returns the last segment of the URL, the executable's file name, so destPath
        ' points to the same file as delpath.
        Dim FName As String = My.Computer.FileSystem.GetName(URL)
        Dim Local As String = directoryName
        Dim destPath As String = Local & "\" & FName
        Try
            ' The old program is deleted only after the new one has downloaded beside it.
            My.Computer.Network.DownloadFile(URL, destPath & ".new", "", "", False, 100000, True)
            If System.IO.File.Exists(delpath) Then

                System.IO.File.Delete(delpath)

            End If
            System.IO.File.Move(destPath & ".new", destPath)
            MsgBox("ปรับปรุงโปรแกรมสำเร็จ  ระบบจะปิดโปรแกรม กรุณาเข้าใช้งานใหม่", MsgBoxStyle.Critical, "ผลการอัปเดต")
        Catch ex As Exception

            MsgBox("File Download No Success", MsgBoxStyle.OkOnly)

        End Try
    End Sub
    Sub updateAuto()
        Dim directoryName As String = My.Application.Info.DirectoryPath

        Dim startInfo As New ProcessStartInfo

        ' Starts a separate updater program from the application folder; genToken ends this
        ' process right after, so the running executable is no longer in use.
        startInfo.FileName = directoryName & "\updatelablinkgate.exe"
        startInfo.WorkingDirectory = directoryName
        ' set arguments if required
        startInfo.Arguments = "<specify the command line arguments here if necessary>"

        Process.Start(startInfo)
    End Sub

End Class

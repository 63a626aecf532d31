''' <summary>Sign-in on frmLogin and the update offer after it.</summary>
Public Class LoginTests

    <Fact>
    Public Sub SignInSetsTheUnitAndEnablesTheMenu()
        ' Sets the stored version to the built program's own version so that sign-in shows no
        ' update offer; the database is shared by the whole run.
        Sql("UPDATE setting SET value = @p0 WHERE name = 'version'", WindowsApp1.My.MyProject.Application.Info.Version.ToString)
        UseServer()
        Using main As New frmMain
            main.Show()
            main.Activate()
            Pump()
            Dim login = main.MdiChildren.OfType(Of frmLogin).Single()
            login.txtUsername.Text = "admin"
            login.txtPassword.Text = "admin123"
            ' Boxes answers OK to any message box, so an empty list means none was shown.
            Dim shown = Boxes(Sub() login.btnOK.PerformClick())
            Pump()
            Assert.Empty(shown)
            ' A successful sign-in is expected to close the login child, enable the menu and set
            ' both the unit code and the token to the user name.
            Assert.Empty(main.MdiChildren)
            Assert.True(main.MainMenuStrip.Enabled)
            Assert.Equal("admin", db.pcu_code)
            Assert.Equal("admin", db.user_token)
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordShowsLoginFailed()
        UseServer()
        Using main As New frmMain
            main.Show()
            main.Activate()
            Pump()
            Dim login = main.MdiChildren.OfType(Of frmLogin).Single()
            login.txtUsername.Text = "admin"
            login.txtPassword.Text = "wrong"
            ' A wrong password must show exactly one box, leave the menu disabled and keep the
            ' same login form as the only child.
            Assert.Equal({"Login Failed"}, Boxes(Sub() login.btnOK.PerformClick()))
            Assert.False(main.MainMenuStrip.Enabled)
            Assert.Same(login, main.MdiChildren.Single())
        End Using
    End Sub

    <Fact>
    Public Sub NewerVersionOffersUpdateAndNoEnablesTheMenu()
        ' Any version above the built one makes the login offer an update; the Finally block puts
        ' the built version back so later tests see no offer.
        Sql("UPDATE setting SET value = '9.9.9.9' WHERE name = 'version'")
        Try
            UseServer()
            Using main As New frmMain
                main.Show()
                main.Activate()
                Pump()
                Dim login = main.MdiChildren.OfType(Of frmLogin).Single()
                login.txtUsername.Text = "admin"
                login.txtPassword.Text = "admin123"
                ' No declines the update, and the menu is still expected to be enabled.
                Dim asked = Boxes(Sub() login.btnOK.PerformClick(), DialogResult.No)
                Assert.Equal({"โปรแกรมมีเวอร์ชั่นที่ใหม่กว่า กด Yes ถ้าต้องการอัปเดต"}, asked)
                Assert.True(main.MainMenuStrip.Enabled)
            End Using
        Finally
            Sql("UPDATE setting SET value = @p0 WHERE name = 'version'", WindowsApp1.My.MyProject.Application.Info.Version.ToString)
        End Try
    End Sub

    ''' <summary>Starts a copy of the built programs, pointed at the stand-in, and types the user's name and password.</summary>
    Private Function StartAndType(password As String) As Process
        ' The whole bin folder is copied to a fresh temporary folder so that rewriting the
        ' config's server address leaves the built files untouched.
        Dim dir = Path.Combine(Path.GetTempPath(), "lablinkgate-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each name In Directory.GetFiles(Bin)
            File.Copy(name, Path.Combine(dir, Path.GetFileName(name)))
        Next
        Dim config = Path.Combine(dir, "lablinkgate.exe.config")
        File.WriteAllText(config, File.ReadAllText(config).Replace("http://localhost:8210", ServerUrl()))
        Dim p = StartMono(Path.Combine(dir, "lablinkgate.exe"))
        ' WaitWindow gives "" if the program exits or 20 s pass.
        Dim window = WaitWindow("Lab Smart Online", p)
        KeyIn(window, "--delay 200 a d m i n Return")
        ' The password goes to whatever has focus after the Return typed after the name; an empty
        ' password sends only Return.
        Xdo("key --delay 200 " & String.Join(" ", password.Select(Function(c) c.ToString())) & " Return")
        Return p
    End Function

    <Fact>
    Public Sub CancelEndsTheProgram()
        Using p = StartAndType("")
            ' Tab then space presses the control after the focused one, which must end the program
            ' within 10 s.
            Xdo("key --delay 200 Tab space")
            Assert.True(p.WaitForExit(10000))
        End Using
    End Sub

    <Fact>
    Public Sub YesToTheUpdateStartsTheUpdaterAndEnds()
        Sql("UPDATE setting SET value = '9.9.9.9' WHERE name = 'version'")
        Try
            Using p = StartAndType("admin123")
                Try
                    Xdo("key space")
                    KeyIn(WaitWindow("แจ้งอัปเดต", p), "Return")
                    Assert.True(p.WaitForExit(10000))
                    Dim updater = WaitWindow("อัปเดต")
                    Assert.NotEqual("", updater)
                    Xdo("windowkill " & updater)
                Finally
                    ' Kills the program if an assertion failed before it exited, so it does not
                    ' outlive the test.
                    If Not p.HasExited Then p.Kill()
                End Try
            End Using
        Finally
            Sql("UPDATE setting SET value = @p0 WHERE name = 'version'", WindowsApp1.My.MyProject.Application.Info.Version.ToString)
        End Try
    End Sub
End Class

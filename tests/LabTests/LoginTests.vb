''' <summary>Sign-in on frmLogin and the update offer after it.</summary>
Public Class LoginTests

    <Fact>
    Public Sub SignInSetsTheUnitAndEnablesTheMenu()
        Sql("UPDATE setting SET value = @p0 WHERE name = 'version'", WindowsApp1.My.MyProject.Application.Info.Version.ToString)
        UseServer()
        Using main As New frmMain
            main.Show()
            main.Activate()
            Pump()
            Dim login = main.MdiChildren.OfType(Of frmLogin).Single()
            login.txtUsername.Text = "admin"
            login.txtPassword.Text = "admin123"
            Dim shown = Boxes(Sub() login.btnOK.PerformClick())
            Pump()
            Assert.Empty(shown)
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
            Assert.Equal({"Login Failed"}, Boxes(Sub() login.btnOK.PerformClick()))
            Assert.False(main.MainMenuStrip.Enabled)
            Assert.Same(login, main.MdiChildren.Single())
        End Using
    End Sub

    <Fact>
    Public Sub NewerVersionOffersUpdateAndNoEnablesTheMenu()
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
                Dim asked = Boxes(Sub() login.btnOK.PerformClick(), DialogResult.No)
                Assert.Equal({"โปรแกรมมีเวอร์ชั่นที่ใหม่กว่า กด Yes ถ้าต้องการอัปเดต"}, asked)
                Assert.True(main.MainMenuStrip.Enabled)
            End Using
        Finally
            Sql("UPDATE setting SET value = @p0 WHERE name = 'version'", WindowsApp1.My.MyProject.Application.Info.Version.ToString)
        End Try
    End Sub
End Class

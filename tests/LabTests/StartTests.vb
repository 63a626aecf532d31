''' <summary>Each program started as the README starts it, and the main window's own start.</summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowOpensWithLoginInsideAndMenuDisabled()
        UseServer()
        Using main As New frmMain
            main.Show()
            Pump()
            ' Before sign-in, the login form is the only MDI child and the main menu is disabled.
            Assert.IsType(Of frmLogin)(main.MdiChildren.Single())
            Assert.False(main.MainMenuStrip.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub EachProgramStartsFromItsCommand()
        For Each started In {New With {.Exe = "lablinkgate.exe", .Title = "Lab Smart Online"}, New With {.Exe = "updatelablinkgate.exe", .Title = "อัปเดต"}}
            Using p = StartMono(Path.Combine(Bin, started.Exe))
                ' WaitWindow must return a non-empty value for a window with this title, after
                ' which the process is killed.
                Assert.NotEqual("", WaitWindow(started.Title, p))
                p.Kill()
            End Using
        Next
        ' With no HN the viewer closes itself.
        Using p = StartMono(Path.Combine(Bin, "pcc.exe"))
            ' Started with no arguments, the viewer must exit by itself within 20000 ms.
            Assert.True(p.WaitForExit(20000))
        End Using
    End Sub

    <Fact>
    Public Sub AboutOpensInsideMainWindow()
        Using main = SignIn("admin", "admin123")
            Dim about = Open(Of AboutBox1)(main, main.ผพฒนาToolStripMenuItem)
            ' The label shows the product name from the application's assembly info.
            Assert.Equal(WindowsApp1.My.MyProject.Application.Info.ProductName, about.LabelProductName.Text)
            about.OKButton.PerformClick()
            Pump()
            ' OK closes the About box, leaving no child windows.
            Assert.Empty(main.MdiChildren)
        End Using
    End Sub
End Class

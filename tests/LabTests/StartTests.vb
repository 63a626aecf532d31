''' <summary>Each program started as the README starts it, and the main window's own start.</summary>
Public Class StartTests

    ''' <summary>Starts a built program under Mono and waits for a window with the title, or for it to end.</summary>
    Private Function Run(exe As String, args As String, title As String, ByRef ended As Boolean) As Boolean
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Bin, exe) & """ " & args)
        psi.UseShellExecute = False
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            Try
                For i = 1 To 100
                    If p.WaitForExit(200) Then
                        ended = True
                        Return False
                    End If
                    Dim search As New ProcessStartInfo("xdotool", "search --name """ & title & """")
                    search.UseShellExecute = False
                    search.RedirectStandardOutput = True
                    Using x = Process.Start(search)
                        Dim found = x.StandardOutput.ReadToEnd().Trim() <> ""
                        x.WaitForExit()
                        If found Then Return True
                    End Using
                Next
                Return False
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Function

    <Fact>
    Public Sub MainWindowOpensWithLoginInsideAndMenuDisabled()
        UseServer()
        Using main As New frmMain
            main.Show()
            Pump()
            Assert.IsType(Of frmLogin)(main.MdiChildren.Single())
            Assert.False(main.MainMenuStrip.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub EachProgramStartsFromItsCommand()
        Dim ended As Boolean
        Assert.True(Run("lablinkgate.exe", "", "Lab Smart Online", ended))
        Assert.True(Run("updatelablinkgate.exe", "", "อัปเดต", ended))
        Assert.False(Run("pcc.exe", "", "ประวัติการตรวจ Lab", ended))
        Assert.True(ended)
    End Sub

    <Fact>
    Public Sub AboutOpensInsideMainWindow()
        Using main = SignIn("admin", "admin123")
            Dim about = Open(Of AboutBox1)(main, main.ผพฒนาToolStripMenuItem)
            Assert.Equal("Lab Smart Online (LSO)", about.LabelProductName.Text)
            about.OKButton.PerformClick()
            Pump()
            Assert.Empty(main.MdiChildren)
        End Using
    End Sub
End Class

''' <summary>updatelablinkgate.exe in a folder of its own, its download address pointed at the stand-in.</summary>
Public Class UpdateTests

    ''' <summary>Copies the updater and an old lablinkgate.exe into a new folder, with the update address set.</summary>
    Private Function UpdaterIn(url As String) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "updater-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each name In {"updatelablinkgate.exe", "DevComponents.DotNetBar.dll"}
            File.Copy(Path.Combine(Bin, name), Path.Combine(dir, name))
        Next
        Dim config = File.ReadAllText(Path.Combine(Bin, "updatelablinkgate.exe.config"))
        File.WriteAllText(Path.Combine(dir, "updatelablinkgate.exe.config"), config.Replace("http://localhost:8210/scanchart/uploads/lablinkgate.exe", url))
        File.WriteAllText(Path.Combine(dir, "lablinkgate.exe"), "old build")
        Return dir
    End Function

    ''' <summary>Starts the updater, presses its button and closes the result box; True when the updater then ended.</summary>
    Private Function RunUpdate(dir As String) As Boolean
        Using p = StartMono(Path.Combine(dir, "updatelablinkgate.exe"))
            Try
                KeyIn(WaitWindow("อัปเดต", p), "space")
                Dim box = WaitWindow("ผลการอัปเดต", p)
                Assert.NotEqual("", box)
                KeyIn(box, "Return")
                Return p.WaitForExit(10000)
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Function

    <Fact>
    Public Sub UpdateDownloadsTheNewProgramAndEnds()
        ServerUrl()
        File.WriteAllText(Path.Combine(Uploads, "lablinkgate.exe"), "new build")
        Dim dir = UpdaterIn(ServerUrl() & "/scanchart/uploads/lablinkgate.exe")
        Assert.True(RunUpdate(dir))
        Assert.Equal("new build", File.ReadAllText(Path.Combine(dir, "lablinkgate.exe")))
    End Sub

    <Fact>
    Public Sub UpdateWithServerDownShowsFailureStaysOpenAndKeepsTheOldProgram()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        Dim dir = UpdaterIn("http://localhost:" & port & "/scanchart/uploads/lablinkgate.exe")
        Assert.False(RunUpdate(dir))
        Assert.Equal("old build", File.ReadAllText(Path.Combine(dir, "lablinkgate.exe")))
    End Sub
End Class

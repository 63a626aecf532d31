' Test helpers: the lab server stand-in on a free port with a fresh database, the programs'
' server setting pointed at it, message boxes read and answered while a form's action runs,
' and key presses sent to controls as a user's keyboard would.
Public Module Harness
    Public ReadOnly Root As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(Harness).Assembly.Location), "..", ".."))
    Public ReadOnly Bin As String = Path.Combine(Root, "bin")
    Public DbFile As String
    Public Uploads As String
    Private _server As Process
    Private _url As String

    ''' <summary>An exception in a form's event handler fails the test, instead of waiting in Mono's error dialog.</summary>
    Sub New()
        AddHandler Application.ThreadException, Sub(s, e) Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.Exception).Throw()
    End Sub

    ''' <summary>The stand-in's address; it is started once for the whole run.</summary>
    Public Function ServerUrl() As String
        If _url Is Nothing Then
            Dim dir = Path.Combine(Path.GetTempPath(), "labtests-" & Guid.NewGuid().ToString("N"))
            Uploads = Path.Combine(dir, "uploads")
            Directory.CreateDirectory(Uploads)
            DbFile = Path.Combine(dir, "lab.db")
            Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            listener.Start()
            Dim port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
            listener.Stop()
            Dim psi As New ProcessStartInfo("dotnet", String.Format("""{0}"" --port {1} --db ""{2}"" --uploads ""{3}""", Path.Combine(Bin, "labserver", "labserver.dll"), port, DbFile, Uploads))
            psi.UseShellExecute = False
            _server = Process.Start(psi)
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub(s, e) StopServer()
            Dim url = "http://localhost:" & port
            For i = 1 To 100
                Try
                    Using client As New Net.WebClient
                        client.DownloadString(url & "/loadversion")
                    End Using
                    Exit For
                Catch ex As Net.WebException
                    Threading.Thread.Sleep(200)
                End Try
            Next
            _url = url
        End If
        Return _url
    End Function

    Public Sub StopServer()
        If _server IsNot Nothing AndAlso Not _server.HasExited Then _server.Kill()
    End Sub

    ''' <summary>Points both programs' server setting at the stand-in.</summary>
    Public Sub UseServer()
        Dim url = ServerUrl()
        WindowsApp1.My.MySettings.Default.Item("ServerUrl") = url
        pcc.My.MySettings.Default.Item("ServerUrl") = url
    End Sub

    ''' <summary>Runs SQL on the stand-in's database with the sqlite3 shell, values as parameters @p0, @p1, ...</summary>
    Public Function Sql(text As String, ParamArray args() As Object) As String
        ServerUrl()
        Dim psi As New ProcessStartInfo("sqlite3", """" & DbFile & """")
        psi.UseShellExecute = False
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        Using p = Process.Start(psi)
            For i = 0 To args.Length - 1
                p.StandardInput.WriteLine(".parameter set @p{0} ""'{1}'""", i, CStr(args(i)).Replace("'", "''"))
            Next
            p.StandardInput.WriteLine(text & ";")
            p.StandardInput.Close()
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    ''' <summary>Runs action; each message box it opens is read and closed with answer. Returns their texts.</summary>
    Public Function Boxes(action As Action, Optional answer As DialogResult = DialogResult.OK) As List(Of String)
        Dim texts As New List(Of String)
        Dim boxType = GetType(MessageBox).GetNestedType("MessageBoxForm", Reflection.BindingFlags.NonPublic)
        Dim textField = boxType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub(s, e)
                                       For Each frm In Application.OpenForms.Cast(Of Form).ToList()
                                           If frm.GetType() Is boxType AndAlso frm.Visible Then
                                               texts.Add(CStr(textField.GetValue(frm)))
                                               frm.DialogResult = answer
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>Lets the forms handle their pending messages for a while.</summary>
    Public Sub Pump(Optional ms As Integer = 300)
        Dim until = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < until
    End Sub

    ''' <summary>Presses a key (its xdotool name) on a control of a shown form, as a user at the keyboard does.</summary>
    Public Sub Press(target As Control, key As String)
        target.Focus()
        Pump(100)
        Xdo("key " & key)
        Pump()
    End Sub

    ''' <summary>
    ''' Clicks (or double-clicks) a grid cell with the mouse, as a user does. Each click is handled
    ''' before the next, so that it lands on what the one before opened (a cell editor, say).
    ''' </summary>
    Public Sub ClickCell(grid As DataGridView, column As Integer, row As Integer, Optional clicks As Integer = 1)
        Dim cell = grid.GetCellDisplayRectangle(column, row, False)
        Dim point = grid.PointToScreen(New Drawing.Point(cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2))
        Xdo(String.Format("mousemove {0} {1}", point.X, point.Y))
        For i = 1 To clicks
            Xdo("click 1")
            Pump(100)
        Next
        Pump()
    End Sub

    ''' <summary>Starts a built program under Mono as the README does.</summary>
    Public Function StartMono(exe As String, Optional args As String = "") As Process
        Pump() ' lets the windows of this process's closed forms go first
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & args)
        psi.UseShellExecute = False
        psi.WorkingDirectory = Path.GetDirectoryName(exe)
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables("MONO_PATH") = psi.WorkingDirectory
        Return Process.Start(psi)
    End Function

    ''' <summary>Runs xdotool and returns what it printed.</summary>
    Public Function Xdo(args As String) As String
        Dim psi As New ProcessStartInfo("xdotool", args)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using x = Process.Start(psi)
            Dim output = x.StandardOutput.ReadToEnd()
            x.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    ''' <summary>Waits up to 20 s for a shown window whose title starts with the text; its id, or "" when none came or p ended.</summary>
    Public Function WaitWindow(title As String, Optional p As Process = Nothing) As String
        For i = 1 To 40
            For Each id In Xdo("search --onlyvisible --name .").Split({ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                If Xdo("getwindowname " & id).StartsWith(title) Then Return id
            Next
            If p IsNot Nothing AndAlso p.WaitForExit(0) Then Return ""
            Threading.Thread.Sleep(500)
        Next
        Return ""
    End Function

    ''' <summary>Presses a key in a window, as a user at the keyboard does.</summary>
    Public Sub KeyIn(window As String, key As String)
        Xdo("windowactivate --sync " & window)
        Xdo("key " & key)
    End Sub

    ''' <summary>Opens frmMain as the program does and signs in through its login screen, answering No to an update offer.</summary>
    Public Function SignIn(user As String, password As String) As frmMain
        UseServer()
        Dim main As New frmMain
        main.Show()
        main.Activate()
        ' The login's last line enables the menu of Form.ActiveForm: wait for the window manager.
        For i = 1 To 50
            Pump(100)
            If Form.ActiveForm Is main Then Exit For
        Next
        Dim login = main.MdiChildren.OfType(Of frmLogin).Single()
        login.txtUsername.Text = user
        login.txtPassword.Text = password
        Boxes(Sub() login.btnOK.PerformClick(), DialogResult.No)
        Pump()
        Return main
    End Function

    ''' <summary>Opens a screen from the main menu and returns it.</summary>
    Public Function Open(Of T As Form)(main As frmMain, item As ToolStripMenuItem) As T
        item.PerformClick()
        Pump()
        Return main.MdiChildren.OfType(Of T).Single()
    End Function
End Module

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Subclasses the generated My application so a test can build the real main form through
''' OnCreateMainForm without calling Run.
''' </summary>
Friend Class App
    Inherits Global.RTCWMapDownloader.My.MyApplication

    ''' <summary>
    ''' Shows the form, then pumps messages for about a second so events raised by showing it are
    ''' handled first.
    ''' </summary>
    Function MakeMainForm() As frmRTCWMapDownloader
        OnCreateMainForm()
        MainForm.Show()
        Tests.WaitFor(Function() False, 1)
        Return MainForm
    End Function
End Class

''' <summary>
''' xUnit makes a new instance per test, so each test gets a fresh temp folder for served maps and
''' the window table, an emptied game Main folder and its own map service, all removed by Dispose;
''' tests run one at a time as they share the game folder, process names and settings.
''' </summary>
Public Class Tests
    Implements IDisposable

    ReadOnly sRoot As String = Path.GetFullPath("../../../..")
    ReadOnly sMaps As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName)
    ReadOnly sGame As String = Path.Combine(sRoot, "stubs/wolf")
    ReadOnly sService As String
    ReadOnly service As Process

    Shared Sub New()
        'Mono may still paint a form that a test has disposed; unhandled, that would close every form.
        AddHandler Application.ThreadException, Sub(sender, e) If Not TypeOf e.Exception Is ObjectDisposedException Then Throw e.Exception
    End Sub

    Sub New()
        ' Game processes started later inherit this variable; in a fresh table the game's windows
        ' get handles 1 to 3 again.
        Environment.SetEnvironmentVariable("USER32_WINDOWS", Directory.CreateDirectory(Path.Combine(sMaps, "windows")).FullName)
        ' Main must already exist, as Delete throws on a missing folder; recreating it clears maps
        ' and .tmp files left by earlier tests.
        Directory.Delete(Path.Combine(sGame, "Main"), True)
        Directory.CreateDirectory(Path.Combine(sGame, "Main"))
        Dim port As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        port.Start()
        Dim nPort As Integer = CType(port.LocalEndpoint, Net.IPEndPoint).Port
        port.Stop()
        sService = "http://127.0.0.1:" & nPort
        service = Process.Start("mono", Path.Combine(sRoot, "stubs/mapdb/bin/Debug/net48/mapdb.exe") & " " & nPort & " " & sMaps)
        ' Points the generated client at this service; the service answers any POST by its SOAP
        ' body, whatever the path.
        Global.RTCWMapDownloader.My.MySettings.Default("RTCWMapDownloader_mapdb_InteropTest") = sService & "/rtcw/mapdownloader/downloadws.php"
        ' Returns once the service answers; calls made before it listens throw, which WaitFor
        ' treats as not done.
        WaitFor(Function() New mapdb.InteropTest().latestVersion("1.0.0.0"))
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        If Not service.HasExited Then service.Kill()
        For Each game As Process In Process.GetProcessesByName("WolfMP")
            game.Kill()
        Next
        Directory.Delete(sMaps, True)
    End Sub

    ''' <summary>
    ''' Pumps the message queue and polls done every 50 ms, counting an exception as not done; on
    ''' timeout it just returns, so callers check the result themselves.
    ''' </summary>
    Shared Sub WaitFor(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 20)
        Dim dEnd As Date = Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            Try
                If done() Then Return
            Catch ex As Exception
            End Try
            Threading.Thread.Sleep(50)
        Loop Until Now > dEnd
    End Sub

    Function StartGame(ByVal sArgs As String) As Process
        Dim game As Process = Process.Start(New ProcessStartInfo(Path.Combine(sGame, "WolfMP.exe"), sArgs) With {.WorkingDirectory = sGame, .UseShellExecute = False})
        ' Only the +connect line is printed at once, so without +connect this waits the full 20
        ' seconds.
        WaitFor(Function() ConsoleText() <> "")
        Return game
    End Function

    Function ConsoleText() As String
        ' Window 3 is the second Edit the game creates, its output buffer.
        Return File.ReadAllText(Path.Combine(sMaps, "windows/3/text"))
    End Function

    <Fact>
    Sub MainFormStartsHiddenWithTrayMenu()
        Dim f As frmRTCWMapDownloader = New App().MakeMainForm()
        Assert.False(f.ShowInTaskbar)
        Assert.Equal(0, f.Opacity)
        Assert.NotNull(f.Icon)
        Assert.NotNull(f.niTray.Icon)
        Assert.Equal({"About", "Exit"}, f.niTray.ContextMenuStrip.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        f.Dispose()
    End Sub

    <Fact>
    Sub AboutShowsTitleAndVersionAndOKClosesIt()
        Dim f As frmRTCWMapDownloader = New App().MakeMainForm()
        Dim sShown As String = Nothing
        ' The tick runs from the message loop 200 ms later; if the click shows About modally, the
        ' tick fires inside that dialog's loop.
        Dim timer As New Timer With {.Interval = 200, .Enabled = True}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim about As frmAbout = Application.OpenForms.OfType(Of frmAbout).Single
                                   sShown = about.lblTitle.Text & " " & about.lblVersion.Text
                                   about.btnOK.PerformClick()
                                   Assert.False(about.Visible)
                               End Sub
        f.AboutToolStripMenuItem.PerformClick()
        Assert.Equal("RTCWMapDownloader Version 1.0.0.0", sShown)
        f.Dispose()
    End Sub

    <Fact>
    Sub ExitClosesTheMainForm()
        Dim f As frmRTCWMapDownloader = New App().MakeMainForm()
        f.ExitToolStripMenuItem.PerformClick()
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Sub ProgressShowsMegabytesToTwoDecimals()
        Assert.Equal(1.5, clsHelper.BytesToMegabytes(1572864))
        ' 1572864 is 1.5 × 1048576; 10486 / 1048576 is about 0.0100002, which rounds to 0.01.
        Assert.Equal(0.01, clsHelper.BytesToMegabytes(10486))
    End Sub

    <Fact>
    Sub MapServiceGivesURLsAndVersions()
        File.WriteAllText(Path.Combine(sMaps, "mp_test.pk3"), "pk3")
        Dim ws As New mapdb.InteropTest
        Assert.Equal(sService & "/maps/mp_test.pk3", ws.getURL("mp_test.pk3"))
        Assert.Equal("", ws.getURL("mp_none.pk3"))
        Assert.True(ws.latestVersion("1.0.0.0"))
        Assert.False(ws.latestVersion("0.9.0.0"))
        Dim sAsync As String = Nothing
        AddHandler ws.getURLCompleted, Sub(sender, e) sAsync = e.Result
        ws.getURLAsync("mp_test.pk3")
        WaitFor(Function() sAsync IsNot Nothing)
        Assert.Equal(sService & "/maps/mp_test.pk3", sAsync)
    End Sub

    <Fact>
    Sub ConsoleRunsCommandsAndReadsServerIP()
        Assert.Equal("", Console.GetServerIP)
        Dim game As Process = StartGame("+connect 127.0.0.1:27960")
        Assert.Equal("127.0.0.1:27960", Console.GetServerIP)
        Console.SendText("status")
        WaitFor(Function() ConsoleText().Contains("Unknown command: status"))
        Assert.Contains("]status" & vbCrLf & "Unknown command: status", ConsoleText)
        Console.SendText("quit")
        Assert.True(game.WaitForExit(5000))
    End Sub

    <Fact>
    Sub MissingMapIsDownloadedAndGameReconnects()
        ' 600001 bytes make ten 65536-byte chunks with a 100 ms pause after each, so the download
        ' lasts about a second.
        Dim data(600000) As Byte
        Call New Random().NextBytes(data)
        File.WriteAllBytes(Path.Combine(sMaps, "mp_test.pk3"), data)
        Dim f As frmRTCWMapDownloader = New App().MakeMainForm()
        Dim game As Process = StartGame("+connect 127.0.0.1:27960 +pak mp_test")
        ' The game leaves only on quit or being killed, so this waits for the app to have ended it
        ' and shown its form.
        WaitFor(Function() game.HasExited AndAlso f.Opacity > 0)
        Assert.True(game.HasExited)
        ' Single throws unless exactly one form titled Error is open when the tick fires.
        Dim timer As New Timer With {.Interval = 500, .Enabled = True}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Application.OpenForms.Cast(Of Form).Single(Function(m) m.Text = "Error").Close()
                               End Sub
        f.Close()
        Assert.False(f.IsDisposed)
        ' The first game deleted its windows on quit, so an address reappears only once another
        ' game prints its resolve line.
        WaitFor(Function() Console.GetServerIP <> "", 30)
        Assert.Equal(data, File.ReadAllBytes(Path.Combine(sGame, "Main/mp_test.pk3")))
        ' The .tmp file the first game left for the missing map must be gone.
        Assert.Empty(Directory.GetFiles(Path.Combine(sGame, "Main"), "*.tmp"))
        Assert.Equal("127.0.0.1:27960", Console.GetServerIP)
        Assert.Single(Process.GetProcessesByName("WolfMP"))
        f.Dispose()
    End Sub

    <Fact>
    Sub UnknownMapLeavesTheGameRunning()
        Dim f As frmRTCWMapDownloader = New App().MakeMainForm()
        Dim game As Process = StartGame("+connect 127.0.0.1:27960 +pak mp_unknown")
        WaitFor(Function() ConsoleText().Contains("Downloading"))
        ' The game printed Downloading only after its 3-second delay; three more seconds give the
        ' app time to act on it.
        WaitFor(Function() False, 3)
        Assert.False(game.HasExited)
        Assert.True(f.tmrProcessScanner.Enabled)
        Assert.False(File.Exists(Path.Combine(sGame, "Main/mp_unknown.pk3")))
        ' The game's empty .tmp file stays, and no map is written, as the service has no such
        ' file.
        Assert.True(File.Exists(Path.Combine(sGame, "Main/mp_unknown.pk3.tmp")))
        f.Dispose()
    End Sub

    <Fact>
    Sub FailedDownloadIsShownAndRemoved()
        'A map that the service finds but never reads: it hangs before answering, then goes away.
        Process.Start("mkfifo", Path.Combine(sMaps, "mp_test.pk3")).WaitForExit()
        Dim f As frmRTCWMapDownloader = New App().MakeMainForm()
        StartGame("+connect 127.0.0.1:27960 +pak mp_test")
        ' Waits until the form shows, then kills the service so the hanging request fails.
        WaitFor(Function() f.Opacity > 0)
        service.Kill()
        Dim bShown As Boolean = False
        Dim timer As New Timer With {.Interval = 200, .Enabled = True}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(m) m.Text = "Error").ToList
                                       bShown = True
                                       box.Close()
                                   Next
                               End Sub
        WaitFor(Function() bShown AndAlso f.tmrProcessScanner.Enabled)
        timer.Stop()
        Assert.True(bShown)
        Assert.Empty(Directory.GetFiles(Path.Combine(sGame, "Main")))
        Assert.Empty(Process.GetProcessesByName("WolfMP"))
        f.Dispose()
    End Sub
End Class

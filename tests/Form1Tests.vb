Imports System.Reflection
Imports Microsoft.Win32

' Drives the real Form1 as its user does, in the run folder that ./test prepares and starts
' the tests in, answering each of its dialogs as it opens.
Public Class Form1Tests
    ''' <summary>
    ''' PWD is the shell's current folder, which ./test sets to the run folder. If PWD is unset,
    ''' RunFolder is Nothing and the &amp; below makes HostsFile rooted at "/".
    ''' </summary>
    Private Shared ReadOnly RunFolder As String = Environment.GetEnvironmentVariable("PWD")
    ''' <summary>
    ''' "C:" is a plain folder name here, so the Windows path Form1 uses becomes a literal chain of
    ''' subfolders under the run folder.
    ''' </summary>
    Private Shared ReadOnly HostsFile As String = RunFolder & "/C:/WINDOWS/system32/drivers/etc/HOSTS"
    ''' <summary>
    ''' Holds the text of every dialog answered, in the order they opened. xUnit builds a new
    ''' instance of the class for each test, so each test starts with an empty list.
    ''' </summary>
    Private ReadOnly Dialogs As New List(Of String)

    ''' <summary>
    ''' Runs before every test and puts the working folder back, because
    ''' HostsFailures_LeaveProtectionOffAndPutTheBoxesBack moves it elsewhere.
    ''' </summary>
    Public Sub New()
        Directory.SetCurrentDirectory(RunFolder)
    End Sub

    ' Shows a new Form1, takes the steps and closes it, on a thread of its own since Application.Exit
    ' ends the message loops of its thread; a timer answers each dialog, noting its text.
    Private Sub AsUser(steps As Action(Of Form1), Optional beforeShow As Action(Of Form1) = Nothing)
        ' Holds any exception from the UI thread so it can be rethrown on the test thread with its
        ' original stack trace.
        Dim failure As Runtime.ExceptionServices.ExceptionDispatchInfo = Nothing
        Dim ui As New Threading.Thread(
            Sub()
                ' The timer is created on the UI thread, so its Tick runs in that thread's message
                ' loop. That loop keeps running while a modal dialog is open, so every 50 ms any
                ' open dialog gets answered.
                Dim answer As New Timer With {.Interval = 50, .Enabled = True}
                AddHandler answer.Tick, AddressOf AnswerDialogs
                Dim f As New Form1
                Try
                    ' This runs before Show, so handlers it adds are in place before Load runs on
                    ' the first Show.
                    If beforeShow IsNot Nothing Then beforeShow(f)
                    f.Show()
                    ' The steps run on the UI thread. A step that sets Checked runs the form's
                    ' handlers before the next step starts.
                    steps(f)
                Catch ex As Exception
                    failure = Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex)
                End Try
                ' Some steps close the form themselves, or the form closes itself on update.
                ' Closing a shown modeless form disposes it, so the check keeps it from being
                ' closed twice.
                If Not f.IsDisposed Then f.Close()
                answer.Dispose()
            End Sub)
        ui.Start()
        ui.Join()
        ' Rethrowing only after Join means Dialogs is complete by the time the caller checks it.
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        ' ToList takes a snapshot because closing a dialog removes it from OpenForms during the
        ' loop. Any open form other than Form1 counts as a dialog.
        For Each dialog In Application.OpenForms.OfType(Of Form).Where(Function(f) Not TypeOf f Is Form1).ToList()
            ' The message text is read by reflection from a non-public instance field named
            ' msgbox_text on the dialog's own type.
            Dialogs.Add(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
            dialog.Close()
        Next
    End Sub

    ' Shell and Process.Start don't wait for the programs they start, nor X for the window manager.
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        ' After ten seconds it simply returns, so each caller asserts afterwards to get a failure
        ' message that names the expected value.
        Dim giveUp = Now.AddSeconds(10)
        Do Until condition() OrElse Now > giveUp
            ' DoEvents keeps Form1's handlers and the answer timer running while this thread
            ' waits.
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    Private Shared Function Tcpip(name As String) As RegistryKey
        ' OpenSubKey with a single argument opens the key read-only, and it returns Nothing if the
        ' key is absent.
        Return Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\" & name)
    End Function

    Private Shared Function Interfaces() As IEnumerable(Of RegistryKey)
        Dim netKey = Tcpip("Parameters\Interfaces")
        ' Select is lazy, so each interface key is opened only when the loop reaches it. The
        ' values then reflect the registry at that moment.
        Return netKey.GetSubKeyNames().Select(Function(name) netKey.OpenSubKey(name))
    End Function

    Private Shared Function Priorities() As Object()
        Dim cKey = Tcpip("ServiceProvider")
        ' The order is Local, Hosts, Dns, Netbt, matching the four-number arrays the tests compare
        ' against.
        Return {cKey.GetValue("LocalPriority"), cKey.GetValue("HostsPriority"), cKey.GetValue("DnsPriority"), cKey.GetValue("NetbtPriority")}
    End Function

    <Fact>
    Public Sub Start_EnablesProtection()
        AsUser(Sub(f)
                   Assert.Equal("X-Optimizer " & GetType(Form1).Assembly.GetName().Version.ToString(), f.Text)
                   Assert.Equal("Internet Protection is Enabled", f.Label1.Text)
                   Assert.True(f.CheckBox_block_ads.Checked And f.CheckBox_block_malware.Checked)
                   ' At start, Form1 is expected to write the bundled HOSTS resource byte for
                   ' byte.
                   Assert.Equal(My.Resources.HOSTS, File.ReadAllBytes(HostsFile))
                   Assert.Equal("1.0.0.0", File.ReadAllText("latestVersion.txt"))
               End Sub)
        ' Exactly one dialog is expected: the browser notice shown when protection is switched on.
        Assert.Equal({"If your Web Browser is open, may need it restart after activate this option."}, Dialogs)
    End Sub

    <Fact>
    Public Sub UpdateCheck_TakesTheUpdatePathOrGoesOnOffline()
        ' A newer version on the update host sends Form1 down its update path. The empty archive
        ' is expected to be gone afterwards, and the form closes itself.
        File.WriteAllText(RunFolder & "/updatehost/latestVersion.txt", "1.0.0.1")
        File.WriteAllText("X_Optimizer.rar", "")
        Try
            AsUser(Sub(f) Assert.True(f.IsDisposed))
        Finally
            File.WriteAllText(RunFolder & "/updatehost/latestVersion.txt", "1.0.0.0")
        End Try
        Assert.Equal("There is a new version of X-Optimizer 1.0.0.1 available", Dialogs(0))
        Assert.False(File.Exists("X_Optimizer.rar"))

        Dialogs.Clear()
        Dim updateHost = Net.WebRequest.DefaultWebProxy
        ' Names under .invalid never resolve, so the version download fails. The form must stay
        ' open and report the error in a dialog.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://updatehost.invalid")
        Try
            AsUser(Sub(f) Assert.False(f.IsDisposed))
        Finally
            Net.WebRequest.DefaultWebProxy = updateHost
        End Try
        Assert.Contains("NameResolutionFailure", Dialogs(0))
    End Sub

    <Fact>
    Public Sub BlockAds_UntickRestoresTheStockHostsAndTickBlocksAgain()
        AsUser(Sub(f)
                   f.CheckBox_block_ads.Checked = False
                   Assert.Equal(My.Resources.Original_HOSTS, File.ReadAllBytes(HostsFile))
                   Assert.Equal("Internet Protection is Disabled", f.Label1.Text)
                   ' Unticking the ads box also unticks the malware box.
                   Assert.False(f.CheckBox_block_ads.Checked Or f.CheckBox_block_malware.Checked)

                   f.CheckBox_block_ads.Checked = True
                   Assert.Equal(My.Resources.HOSTS, File.ReadAllBytes(HostsFile))
                   ' Ticking the ads box ticks the malware box again.
                   Assert.True(f.CheckBox_block_malware.Checked)
               End Sub)
    End Sub

    <Fact>
    Public Sub OptimizeInternet_SetsTunedValuesAndUntickSetsDefaults()
        Dim tuned = {"autotuninglevel=restricted", "chimney=enabled", "congestionprovider=ctcp", "ecncapability=disabled", "heuristics=disabled", "rss=enabled", "timestamps=disabled"}
        Dim defaults = {"autotuninglevel=normal", "chimney=default", "congestionprovider=default", "ecncapability=default", "heuristics=default", "rss=default", "timestamps=default"}
        ' The lines are sorted so the order of the netsh calls does not matter. This works because
        ' tuned and defaults are already written in alphabetical order. A missing file gives an
        ' empty array.
        Dim state = Function() If(File.Exists("netsh.state"), File.ReadAllLines("netsh.state").OrderBy(Function(line) line).ToArray(), {})
        AsUser(Sub(f)
                   f.CheckBox_optimize_internet.Checked = True
                   ' The netsh calls finish later, so this waits for the file to match, then
                   ' asserts.
                   WaitFor(Function() state().SequenceEqual(tuned))
                   Assert.Equal(tuned, state())

                   f.CheckBox_optimize_internet.Checked = False
                   WaitFor(Function() state().SequenceEqual(defaults))
                   Assert.Equal(defaults, state())
               End Sub)
    End Sub

    <Fact>
    Public Sub Latency_SetsAckFrequencyAndNoDelayOnEveryInterfaceAndUntickDeletesThem()
        AsUser(Sub(f)
                   f.CheckBox_optimize_latency.Checked = True
                   For Each ipKey In Interfaces()
                       Assert.Equal({1, 1}, {ipKey.GetValue("TcpAckFrequency"), ipKey.GetValue("TcpNoDelay")})
                   Next
                   ' The latency change is expected to show the restart panel.
                   Assert.True(f.Panel2.Visible)

                   f.CheckBox_optimize_latency.Checked = False
                   For Each ipKey In Interfaces()
                       ' Unticking deletes both values, so GetValue returns Nothing.
                       Assert.Equal({Nothing, Nothing}, {ipKey.GetValue("TcpAckFrequency"), ipKey.GetValue("TcpNoDelay")})
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub TcpOptimizer_WritesParametersAndPrioritiesAndUntickPutsThemBack()
        AsUser(Sub(f)
                   f.CheckBox_tcp_optimizer.Checked = True
                   Assert.Equal(64, Tcpip("Parameters").GetValue("DefaultTTL"))
                   Assert.Equal(7, Tcpip("Parameters").GetValue("TCPMaxDataRetransmissions"))
                   Assert.Equal({4, 5, 6, 7}, Priorities())

                   f.CheckBox_tcp_optimizer.Checked = False
                   ' On untick, DefaultTTL is deleted, while TCPMaxDataRetransmissions is set back
                   ' to 5 rather than removed.
                   Assert.Null(Tcpip("Parameters").GetValue("DefaultTTL"))
                   Assert.Equal(5, Tcpip("Parameters").GetValue("TCPMaxDataRetransmissions"))
                   Assert.Equal({499, 500, 2000, 2001}, Priorities())
               End Sub)
    End Sub

    <Fact>
    Public Sub RunAtStart_SetsTheRunValueAndUntickRemovesIt()
        ' The key is opened once. Each GetValue below reads the value as it stands at that moment.
        Dim runKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
        AsUser(Sub(f)
                   f.CheckBox_win_start.Checked = True
                   ' The expected path joins StartupPath and the exe name with a backslash.
                   Assert.Equal(Application.StartupPath & "\X-Optimizer.exe", runKey.GetValue("X-Optimizer"))

                   f.CheckBox_win_start.Checked = False
                   Assert.Null(runKey.GetValue("X-Optimizer"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Settings_ATickedBoxIsTickedAgainAtTheNextStart()
        AsUser(Sub(f) f.CheckBox_win_start.Checked = True)
        ' Reload drops the in-memory settings, so the second form can only see what the first one
        ' saved.
        My.Settings.Reload()
        AsUser(Sub(f)
                   Assert.True(f.CheckBox_win_start.Checked)
                   ' Unticking at the end removes the Run value again, so it does not carry over
                   ' into other tests.
                   f.CheckBox_win_start.Checked = False
               End Sub)
    End Sub

    <Fact>
    Public Sub RestartPanel_RestartNowAsksForARestartAndBothButtonsHideIt()
        AsUser(Sub(f)
                   f.CheckBox_optimize_latency.Checked = True
                   f.Button_restart_later.PerformClick()
                   Assert.False(f.Panel2.Visible)

                   f.CheckBox_optimize_latency.Checked = False
                   ' Restart Now runs shutdown with "-r -t 00", which logs its arguments to
                   ' shutdown.log without waiting for it to finish.
                   f.Button_restart.PerformClick()
                   Assert.False(f.Panel2.Visible)
                   WaitFor(Function() File.Exists("shutdown.log"))
                   Assert.Equal({"-r -t 00"}, File.ReadAllLines("shutdown.log"))
               End Sub)
    End Sub

    ' Under Mono the window stays hidden after the double-click: Mono raises Resize while it shows
    ' the still minimized window, and Form1_Resize hides it again.
    <Fact>
    Public Sub Tray_MinimizedHidesTheWindowAndShowsTheIconThatADoubleClickTakesAway()
        AsUser(Sub(f)
                   ' The icon is hidden first, so the assertion below shows that minimizing made
                   ' it visible.
                   f.NotifyIcon1.Visible = False
                   f.WindowState = FormWindowState.Minimized
                   WaitFor(Function() Not f.Visible)
                   Assert.False(f.Visible)
                   Assert.True(f.NotifyIcon1.Visible)

                   ' NotifyIcon has no public way to raise a double-click, so its protected
                   ' OnMouseDoubleClick is called with a left-button, two-click event.
                   GetType(NotifyIcon).GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.NotifyIcon1, {New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)})
                   Assert.False(f.NotifyIcon1.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub Close_PutsTheUsersHostsBack()
        ' These entries differ from both bundled resources, so the comparison proves Form1 put
        ' back exactly what it found.
        Dim userHosts = Text.Encoding.ASCII.GetBytes("127.0.0.1 localhost" & vbCrLf & "10.0.0.5 fileserver" & vbCrLf)
        File.WriteAllBytes(HostsFile, userHosts)
        Try
            ' The form closes inside the steps, and AsUser then skips its own Close.
            AsUser(Sub(f) f.Close())
            Assert.Equal(userHosts, File.ReadAllBytes(HostsFile))
        Finally
            ' Writes the stock hosts back whatever the outcome, for the tests that follow.
            File.WriteAllBytes(HostsFile, My.Resources.Original_HOSTS)
        End Try
    End Sub

    <Fact>
    Public Sub XPBranches_TuneLatencyAndTcpIpTheXPWay()
        AsUser(Sub(f)
                   ' The label is overwritten after Load, so the checkbox handlers that read it
                   ' take their XP branches.
                   f.Label_os_version.Text = "Operation System Version = Microsoft Windows XP Professional"
                   f.CheckBox_optimize_latency.Checked = True
                   For Each ipKey In Interfaces()
                       Assert.Equal({1, 0, 1500}, {ipKey.GetValue("TcpAckFrequency"), ipKey.GetValue("TcpDelAckTicks"), ipKey.GetValue("MTU")})
                   Next
                   f.CheckBox_optimize_latency.Checked = False
                   For Each ipKey In Interfaces()
                       ' On XP, unticking sets both values to 2 instead of deleting them.
                       Assert.Equal({2, 2}, {ipKey.GetValue("TcpAckFrequency"), ipKey.GetValue("TcpDelAckTicks")})
                   Next

                   f.CheckBox_tcp_optimizer.Checked = True
                   Assert.Equal(65535, Tcpip("Parameters").GetValue("GlobalMaxTcpWindowSize"))
                   Assert.Equal({5, 6, 7, 8}, Priorities())
                   f.CheckBox_tcp_optimizer.Checked = False
                   ' On XP, unticking writes DefaultTTL as 128 instead of deleting it.
                   Assert.Equal(128, Tcpip("Parameters").GetValue("DefaultTTL"))
                   Assert.Null(Tcpip("Parameters").GetValue("GlobalMaxTcpWindowSize"))
                   Assert.Equal({499, 500, 2000, 2001}, Priorities())
               End Sub)
    End Sub

    <Fact>
    Public Sub Windows8_LocksTheThreeNetworkBoxes()
        ' Each time Load sets the label, Windows 8 text is appended. Appending raises TextChanged
        ' again, and the check for "8" stops that second run from appending once more.
        AsUser(Sub(f) Assert.False(f.CheckBox_optimize_internet.Enabled Or f.CheckBox_optimize_latency.Enabled Or f.CheckBox_tcp_optimizer.Enabled),
               Sub(f) AddHandler f.Label_os_version.TextChanged,
                          Sub() If Not f.Label_os_version.Text.Contains("8") Then f.Label_os_version.Text &= " Microsoft Windows 8 Pro")
    End Sub

    <Fact>
    Public Sub HostsFailures_LeaveProtectionOffAndPutTheBoxesBack()
        ' Form1 writes C:\WINDOWS\... under its working folder: where that has none, each write fails.
        File.WriteAllBytes(HostsFile, My.Resources.Original_HOSTS)
        ' SystemRoot points at the run folder's C:/WINDOWS, while the working folder below has no
        ' such subfolder.
        Environment.SetEnvironmentVariable("SystemRoot", RunFolder & "/C:/WINDOWS")
        ' Moving the working folder here makes every write under C:\WINDOWS fail. The constructor
        ' moves it back for the next test.
        Directory.SetCurrentDirectory(Directory.CreateDirectory(RunFolder & "/elsewhere").FullName)
        Try
            AsUser(Sub(f)
                       Assert.Equal("Internet Protection is Disabled", f.Label1.Text)
                       ' Comparing one pixel checks that the error icon is the one shown.
                       Assert.Equal(My.Resources.error_icon.GetPixel(0, 0), CType(f.PictureBox1.Image, Bitmap).GetPixel(0, 0))
                       f.CheckBox_block_ads.Checked = True
                       ' A failed hosts write leaves both boxes unticked.
                       Assert.False(f.CheckBox_block_ads.Checked Or f.CheckBox_block_malware.Checked)

                       File.WriteAllBytes(HostsFile, My.Resources.HOSTS)
                       f.CheckBox_block_ads.Checked = True
                       f.CheckBox_block_ads.Checked = False
                       ' The untick's write fails, so both boxes are expected to be put back
                       ' ticked.
                       Assert.True(f.CheckBox_block_ads.Checked And f.CheckBox_block_malware.Checked)
                   End Sub)
        Finally
            ' Sets SystemRoot for any later test that starts the form.
            Environment.SetEnvironmentVariable("SystemRoot", "C:\WINDOWS")
        End Try
    End Sub
End Class

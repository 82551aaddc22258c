Imports Microsoft.Win32
Imports System.Net
Imports System.IO
Public Class Form1
    ''' <summary>
    ''' Starts as the embedded stock copy. Form1_Load replaces it with the on-disk HOSTS only when
    ''' that file exists and lacks the marker string, so a blocking HOSTS left behind by an earlier
    ''' run is never captured as the user's own.
    ''' </summary>
    Private UserHosts As Byte() = My.Resources.Original_HOSTS ' The HOSTS file as it was before X-Optimizer, the stock one if none.
    ''' <summary>
    ''' Returns the folder of the running executable, which CheckBox_win_start uses to build the
    ''' autostart command line.
    ''' </summary>
    Private Function AppPath() As String
        Return Application.StartupPath
    End Function

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            ' The marker string identifies the blocking HOSTS. When the marker is found, the file
            ' is treated as the program's own and UserHosts keeps the embedded stock copy.
            If File.Exists("C:\WINDOWS\system32\drivers\etc\HOSTS") AndAlso Not File.ReadAllText("C:\WINDOWS\system32\drivers\etc\HOSTS").Contains("18-07-2013") Then UserHosts = File.ReadAllBytes("C:\WINDOWS\system32\drivers\etc\HOSTS")
            ' Writing UserHosts first replaces any blocking file left over from an unclean exit. A
            ' failure here, such as no admin rights or a locked file, only shows a message, and
            ' load goes on.
            IO.File.WriteAllBytes("C:\WINDOWS\system32\drivers\etc\HOSTS", UserHosts) ' Restore Original HOSTS.
        Catch ex As Exception
            MessageBox.Show("Need admin rights, or your Antivirus blocks changes to X-Optimizer.", "X-Optimizer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Me.Text = "X-Optimizer " & My.Application.Info.Version.ToString

        ' The local file sits in the current working directory and is always overwritten with the
        ' running version. As a result, the comparison below is effectively remote version against
        ' running version.
        If File.Exists("latestVersion.txt") = True Then
            File.WriteAllText("latestVersion.txt", My.Application.Info.Version.ToString)
        Else
            ' File.Create returns an open stream, and closing it releases the handle before
            ' WriteAllText opens the file again.
            File.Create("latestVersion.txt").Close()
            File.WriteAllText("latestVersion.txt", My.Application.Info.Version.ToString)
        End If

        Try

            Dim wc As New WebClient
            Dim latestVersion As String = wc.DownloadString("http://www.updatehost.example/updates/xoptimizer/latestVersion.txt")

            If latestVersion <> File.ReadAllText("latestVersion.txt") Then
                MsgBox("There is a new version of X-Optimizer " & latestVersion & " available", MsgBoxStyle.Information)
                ' Removes an older archive from the working directory. File.Delete does nothing
                ' when the file is absent.
                File.Delete("X_Optimizer.rar")
                MsgBox("Update a new version of X-Optimizer " & latestVersion, MsgBoxStyle.Information)
                ' Hands the archive URL to the default handler, normally the browser. The code
                ' itself downloads nothing.
                Process.Start("http://updatehost.example/updates/xoptimizer/X_Optimizer.rar")
                Process.Start("http://northwindlabs.example")
                MsgBox("Download the new version of X-Optimizer " & latestVersion & ", extract the rar files on current directory and run the new version.", MsgBoxStyle.Information)
                ' Application.Exit requests shutdown but does not leave this method, so the
                ' statements after the Try still run.
                Application.Exit()
            Else
            End If

        Catch ex As WebException ' Offline or no update host: X-Optimizer works without it.
            ' Being offline or having the update host unreachable only shows the message, and load
            ' continues.
            MsgBox(ex.Message)
        Catch ex As Exception
            ' Any other failure in the update check ends the application after showing the
            ' message.
            MsgBox(ex.Message)
            Application.Exit()
        End Try

        ' Later checks read this label text: the "8" test below, and the "XP" tests in the latency
        ' and TCP handlers.
        Label_os_version.Text = "Operation System Version = " & My.Computer.Info.OSFullName

        ' InStr returns the position of "8", or 0 when there is none, and a nonzero position
        ' converts to True. "Microsoft Windows 8 Pro" disables the three tuning boxes. "Microsoft
        ' Windows 7 Ultimate" leaves them enabled.
        If InStr(Label_os_version.Text, "8") Then
            CheckBox_optimize_internet.Enabled = False
            CheckBox_optimize_latency.Enabled = False
            CheckBox_tcp_optimizer.Enabled = False
        End If

        Dim sr As New StreamReader(System.Environment.GetEnvironmentVariable("SystemRoot") & "\System32\drivers\etc\hosts")

        Dim fileBuffer As String = sr.ReadToEnd()

        sr.Close()

        ' When the marker is already present, only the UI is updated. Checking CheckBox_block_ads
        ' raises its handler, which rereads the file, finds the marker, and writes nothing.
        If fileBuffer.Contains("18-07-2013") Then
            PictureBox1.Image = My.Resources.hidden
            Label1.Text = "Internet Protection is Enabled"
            CheckBox_block_ads.Checked = True
            CheckBox_block_malware.Checked = True
        Else
            Try
                ' Installs the embedded blocking HOSTS. The checkbox assignments that follow raise
                ' CheckBox_block_ads_CheckedChanged, which rereads the file just written.
                IO.File.WriteAllBytes("C:\WINDOWS\system32\drivers\etc\HOSTS", My.Resources.HOSTS)
                PictureBox1.Image = My.Resources.hidden
                Label1.Text = "Internet Protection is Enabled"
                CheckBox_block_ads.Checked = True
                CheckBox_block_malware.Checked = True
                MessageBox.Show("If your Web Browser is open, may need it restart after activate this option.", "X-Optimizer", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                ' On failure the checkboxes are left as they are, and only the label and icon show
                ' the disabled state.
                Label1.Text = "Internet Protection is Disabled"
                PictureBox1.Image = My.Resources.error_icon
                MessageBox.Show("Need admin rights, or your Antivirus blocks changes to X-Optimizer.", "X-Optimizer", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        ' Each assignment raises the box's CheckedChanged handler only when the saved value
        ' differs from the current state. That handler reapplies its tweak and saves the settings
        ' again.
        CheckBox_optimize_internet.Checked = My.Settings.check_internet_teweak
        CheckBox_optimize_latency.Checked = My.Settings.check_internet_latency
        CheckBox_tcp_optimizer.Checked = My.Settings.check_tcp_optimizer
        CheckBox_win_start.Checked = My.Settings.check_win_start

    End Sub

    ''' <summary>
    ''' Restores the user's HOSTS as the window starts closing. FormClosed repeats the write, so a
    ''' normal close attempts the restore twice.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            ' Writes the user's HOSTS back, so the blocking file is not left in place after the
            ' window closes.
            IO.File.WriteAllBytes("C:\WINDOWS\system32\drivers\etc\HOSTS", UserHosts) ' Restore Original HOSTS.
        Catch ex As Exception
            MessageBox.Show("Need admin rights, or your Antivirus blocks changes to X-Optimizer.", "X-Optimizer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Runs after FormClosing and writes the same bytes again, giving the restore a second attempt.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            IO.File.WriteAllBytes("C:\WINDOWS\system32\drivers\etc\HOSTS", UserHosts) ' Restore Original HOSTS.
        Catch ex As Exception
            MessageBox.Show("Need admin rights, or your Antivirus blocks changes to X-Optimizer.", "X-Optimizer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Minimizing hides the window and shows the tray icon instead, so the form leaves the taskbar.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Visible = False
            NotifyIcon1.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Reverses the tray hiding: it shows the form, raises it, and then restores the window state
    ''' before hiding the tray icon again.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Me.Visible = True
        Me.BringToFront()
        Me.WindowState = FormWindowState.Normal
        NotifyIcon1.Visible = False
    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick

    End Sub

    Private Sub ToolStripStatusLabel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.Click
        Process.Start("http://www.northwindlabs.example")
    End Sub

    Private Sub CheckBox2_CheckStateChanged(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Handles both directions in one method, and its own Checked assignments re-enter it. Setting
    ''' a checkbox to the value it already has raises no event, which is what stops the recursion.
    ''' </summary>
    Private Sub CheckBox_block_ads_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_block_ads.CheckedChanged

        If CheckBox_block_ads.Checked = True Then

            ' Ticking ad blocking also ticks malware blocking, because both rules come from the
            ' same HOSTS file.
            CheckBox_block_malware.Checked = True

            ' Rereads HOSTS on every change instead of trusting the checkbox, so the file on disk
            ' decides whether a write is needed.
            Dim sr As New StreamReader(System.Environment.GetEnvironmentVariable("SystemRoot") & "\System32\drivers\etc\hosts")
            Dim fileBuffer As String = sr.ReadToEnd()
            sr.Close()

            ' The marker is already present, so the blocking file is in place and nothing is
            ' written.
            If fileBuffer.Contains("18-07-2013") Then
                CheckBox_block_malware.Checked = True
            Else

                Try
                    IO.File.WriteAllBytes("C:\WINDOWS\system32\drivers\etc\HOSTS", My.Resources.HOSTS)
                    PictureBox1.Image = My.Resources.hidden
                    Label1.Text = "Internet Protection is Enabled"
                    ' The box is already checked at this point, so this assignment raises no
                    ' event.
                    CheckBox_block_ads.Checked = True
                    CheckBox_block_malware.Checked = True
                    MessageBox.Show("If your Web Browser is open, may need it restart after activate this option.", "X-Optimizer", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    MessageBox.Show("Need admin rights, or your Antivirus blocks changes to X-Optimizer.", "X-Optimizer", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Unticking after a failed write re-enters this handler through the unchecked
                    ' path. That nested call finds no marker and only reassigns False, which
                    ' raises nothing further.
                    CheckBox_block_ads.Checked = False
                    CheckBox_block_malware.Checked = False
                End Try
            End If
        End If

        ' This is a separate If, not an Else, so it also runs in the same call after a failed
        ' install has just cleared the box. In that case it rereads HOSTS, finds no marker, and
        ' only reassigns False.
        If CheckBox_block_ads.Checked = False Then

            CheckBox_block_malware.Checked = False

            Dim sr As New StreamReader(System.Environment.GetEnvironmentVariable("SystemRoot") & "\System32\drivers\etc\hosts")
            Dim fileBuffer As String = sr.ReadToEnd()
            sr.Close()

            ' Only a HOSTS carrying the marker is swapped back to UserHosts, so a user file
            ' already in place is never overwritten here.
            If fileBuffer.Contains("18-07-2013") Then
                Try
                    IO.File.WriteAllBytes("C:\WINDOWS\system32\drivers\etc\HOSTS", UserHosts)
                    PictureBox1.Image = My.Resources.error_icon
                    Label1.Text = "Internet Protection is Disabled"
                    CheckBox_block_ads.Checked = False
                    CheckBox_block_malware.Checked = False
                    MessageBox.Show("If your Web Browser is open, may need it restart after deactivate this option.", "X-Optimizer", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    MessageBox.Show("Need admin rights, or your Antivirus blocks changes to X-Optimizer.", "X-Optimizer", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Re-ticking after a failed restore re-enters the handler through the checked
                    ' path, which sees the marker still present and writes nothing.
                    CheckBox_block_ads.Checked = True
                    CheckBox_block_malware.Checked = True
                End Try
            Else
                CheckBox_block_ads.Checked = False
                CheckBox_block_malware.Checked = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' The setting receives the CheckState enum converted to Boolean: Unchecked (0) becomes False,
    ''' and Checked (1) becomes True. It is saved before the commands run, so it persists even if
    ''' they fail.
    ''' </summary>
    Private Sub CheckBox_optimize_internet_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_optimize_internet.CheckedChanged

        My.Settings.check_internet_teweak = CheckBox_optimize_internet.CheckState
        My.Settings.Save()

        If CheckBox_optimize_internet.Checked = True Then

            ' Shell starts each cmd hidden and returns without waiting, so the netsh commands are
            ' not awaited one by one, and their exit codes are never read.
            Shell("cmd.exe , /c netsh int tcp set heuristics disabled", AppWinStyle.Hide)
            Shell("cmd.exe , /c netsh int tcp set global rss=enabled", AppWinStyle.Hide)
            Shell("cmd.exe , /c netsh int tcp set global chimney=enabled", AppWinStyle.Hide)
            Shell("cmd.exe , /c netsh int tcp set global autotuninglevel=restricted", AppWinStyle.Hide)
            Shell("cmd.exe , /c netsh int tcp set global congestionprovider=ctcp", AppWinStyle.Hide)
            Shell("cmd.exe , /c netsh int tcp set global ecncapability=disabled", AppWinStyle.Hide)

            Shell("cmd.exe , /c netsh int tcp set global timestamps=disabled", AppWinStyle.Hide)
        Else
            ' Unticking returns each global to its default; autotuning goes back to "normal".
            Shell("cmd.exe , /c netsh int tcp set heuristics default", AppWinStyle.Hide)
            Shell("cmd.exe , /c netsh int tcp set global rss=default", AppWinStyle.Hide)
            Shell("cmd.exe , /c netsh int tcp set global chimney=default", AppWinStyle.Hide)
            Shell("cmd.exe , /c netsh int tcp set global autotuninglevel=normal", AppWinStyle.Hide)
            Shell("cmd.exe , /c netsh int tcp set global congestionprovider=default", AppWinStyle.Hide)
            Shell("cmd.exe , /c netsh int tcp set global ecncapability=default", AppWinStyle.Hide)

            Shell("cmd.exe , /c netsh int tcp set global timestamps=default", AppWinStyle.Hide)
        End If
    End Sub

    ''' <summary>
    ''' The XP and non-XP branches write different values. In both, TcpAckFrequency being "1" marks
    ''' an interface as already tuned.
    ''' </summary>
    Private Sub CheckBox_optimize_latency_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_optimize_latency.CheckedChanged

        My.Settings.check_internet_latency = CheckBox_optimize_latency.CheckState
        My.Settings.Save()

        Try
            If Label_os_version.Text.Contains("XP") Then

                If CheckBox_optimize_latency.Checked = True Then
                    Dim netKey As RegistryKey, ipKey As RegistryKey, subName As String, ackFrequency As String
                    ' Opens the Interfaces key read-only and then each per-interface subkey
                    ' writable. If the key is missing, OpenSubKey returns Nothing, the next call
                    ' throws, and the Catch shows the admin message.
                    netKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\Parameters\Interfaces")
                    For Each subName In netKey.GetSubKeyNames()
                        ipKey = netKey.OpenSubKey(subName, True)
                        ' The DWORD is converted to a String, so 1 reads as "1". A missing value
                        ' gives Nothing, which is not equal to "1", so that interface gets tuned.
                        ackFrequency = ipKey.GetValue("TcpAckFrequency")
                        If ackFrequency = "1" Then
                            Continue For
                        Else
                            ipKey.SetValue("TcpAckFrequency", &H1)
                            ipKey.SetValue("TcpDelAckTicks", &H0)
                            ' &H5DC is 1500. Panel2 appears only when at least one interface was
                            ' changed.
                            ipKey.SetValue("MTU", &H5DC)
                            Panel2.Visible = True
                        End If
                    Next
                Else

                    ' TcpAckFrequency: Specifies the number of received segments that can
                    'be outstanding before an acknowledgment has to be sent.
                    'Acknowledging every other received segment is recommended for optimal performance.

                    Dim netKey As RegistryKey, ipKey As RegistryKey, subName As String, ackFrequency As String
                    netKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\Parameters\Interfaces")
                    For Each subName In netKey.GetSubKeyNames()
                        ipKey = netKey.OpenSubKey(subName, True)
                        ackFrequency = ipKey.GetValue("TcpAckFrequency")
                        If ackFrequency = "1" Then
                            ' Only interfaces marked by TcpAckFrequency 1 are reverted. The
                            ' literal &HFFFFFFFF is Integer -1, which is stored as DWORD
                            ' 0xFFFFFFFF.
                            ipKey.SetValue("TcpAckFrequency", &H2)
                            ipKey.SetValue("TcpDelAckTicks", &H2)
                            ipKey.SetValue("MTU", &HFFFFFFFF)
                            Panel2.Visible = True
                        Else
                            Continue For
                        End If

                    Next
                End If
            Else
                If CheckBox_optimize_latency.Checked = True Then
                    Dim netKey As RegistryKey, ipKey As RegistryKey, subName As String, ackFrequency As String
                    netKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\Parameters\Interfaces")
                    For Each subName In netKey.GetSubKeyNames()
                        ipKey = netKey.OpenSubKey(subName, True)
                        ackFrequency = ipKey.GetValue("TcpAckFrequency")
                        ' Interfaces already at 1 are skipped, so repeated ticks do not rewrite
                        ' them.
                        If ackFrequency = "1" Then
                            Continue For
                        Else
                            ipKey.SetValue("TcpAckFrequency", &H1)
                            ipKey.SetValue("TcpNoDelay", &H1)
                            Panel2.Visible = True
                        End If
                    Next
                Else


                    Dim netKey As RegistryKey, ipKey As RegistryKey, subName As String, ackFrequency As String
                    netKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\Parameters\Interfaces")
                    For Each subName In netKey.GetSubKeyNames()
                        ipKey = netKey.OpenSubKey(subName, True)
                        ackFrequency = ipKey.GetValue("TcpAckFrequency")
                        If ackFrequency = "1" Then
                            ' DeleteValue with True throws when the value is absent. If TcpNoDelay
                            ' is missing, the exception jumps to the Catch and the remaining
                            ' interfaces stay unprocessed.
                            ipKey.DeleteValue("TcpAckFrequency", True)
                            ipKey.DeleteValue("TcpNoDelay", True)
                            Panel2.Visible = True
                        Else
                            Continue For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Every failure in this handler, whatever its cause, produces the same admin-rights
            ' message.
            MessageBox.Show("Need admin rights, or your Antivirus blocks changes to X-Optimizer.", "X-Optimizer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' DefaultTTL "64" (&amp;H40) serves as the "applied" flag. The checked path writes only when
    ''' the TTL is not 64, and the unchecked path reverts only when it is. For example: TTL absent
    ''' reads Nothing, so ticking applies the values, and a later untick sees "64" and reverts.
    ''' </summary>
    Private Sub CheckBox_tcp_optimizer_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_tcp_optimizer.CheckedChanged

        My.Settings.check_tcp_optimizer = CheckBox_tcp_optimizer.CheckState
        My.Settings.Save()

        Try
            If Label_os_version.Text.Contains("XP") Then

                If CheckBox_tcp_optimizer.Checked = True Then
                    Dim oKey As RegistryKey, defaultTTL As String
                    oKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\Parameters", True)
                    defaultTTL = oKey.GetValue("DefaultTTL")
                    If defaultTTL = "64" Then
                    Else
                        oKey.SetValue("DefaultTTL", &H40)
                        oKey.SetValue("TCPMaxDupAcks", &H2)
                        oKey.SetValue("Tcp1323Opts", &H1)
                        ' RWIN Fix
                        oKey.SetValue("MaxUserPort", &HFFFE)
                        oKey.SetValue("TCPTimedWaitDelay", &H1E)
                        oKey.SetValue("SackOpts", &H1)
                        oKey.SetValue("EnablePMTUBHDetect", &H1)
                        oKey.SetValue("EnablePMTUDiscovery", &H1)
                        oKey.SetValue("GlobalMaxTcpWindowSize", &HFFFF)
                        oKey.SetValue("TcpWindowSize", &HFBA4)
                        Panel2.Visible = True
                    End If
                Else
                    Dim oKey As RegistryKey, defaultTTL As String
                    oKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\Parameters", True)
                    defaultTTL = oKey.GetValue("DefaultTTL")
                    If defaultTTL = "64" Then
                        ' Unticking on XP writes DefaultTTL 128 (&H80). That value is not 64, so a
                        ' later tick applies the values again.
                        oKey.SetValue("DefaultTTL", &H80)
                        oKey.SetValue("TCPMaxDupAcks", &H2)
                        oKey.SetValue("Tcp1323Opts", &H3)
                        ' RWIN Fix
                        oKey.SetValue("MaxUserPort", &H1388)
                        oKey.SetValue("TCPTimedWaitDelay", &HF0)
                        oKey.SetValue("SackOpts", &H1)
                        oKey.SetValue("EnablePMTUBHDetect", &H0)
                        oKey.SetValue("EnablePMTUDiscovery", &H1)
                        ' Throws if GlobalMaxTcpWindowSize is absent. In that case TcpWindowSize,
                        ' Panel2 and the ServiceProvider block below are skipped.
                        oKey.DeleteValue("GlobalMaxTcpWindowSize", True)
                        'RWIN Fix
                        oKey.SetValue("TcpWindowSize", &HFFFF)
                        Panel2.Visible = True
                    Else
                        ' Leave Original value=64
                    End If
                End If

                ' LocalPriority "5" marks the XP name-resolution order as applied. Unticking
                ' restores 499, 500, 2000 and 2001 (&H1F3, &H1F4, &H7D0, &H7D1).
                If CheckBox_tcp_optimizer.Checked = True Then
                    Dim oKey As RegistryKey, localPriority As String
                    oKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\ServiceProvider", True)
                    localPriority = oKey.GetValue("LocalPriority")
                    If localPriority = "5" Then

                    Else
                        oKey.SetValue("LocalPriority", &H5)
                        oKey.SetValue("HostsPriority", &H6)
                        oKey.SetValue("DnsPriority", &H7)
                        oKey.SetValue("NetbtPriority", &H8)
                        Panel2.Visible = True
                    End If
                Else
                    Dim oKey As RegistryKey, localPriority As String
                    oKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\ServiceProvider", True)
                    localPriority = oKey.GetValue("LocalPriority")
                    If localPriority = "5" Then

                        oKey.SetValue("LocalPriority", &H1F3)
                        oKey.SetValue("HostsPriority", &H1F4)
                        oKey.SetValue("DnsPriority", &H7D0)
                        oKey.SetValue("NetbtPriority", &H7D1)
                        Panel2.Visible = True
                    Else
                    End If
                End If


            Else ' Windows 7
                ' Taken for every OS label without "XP", not only Windows 7.
                If CheckBox_tcp_optimizer.Checked = True Then
                    Dim oKey As RegistryKey, defaultTTL As String
                    oKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\Parameters", True)
                    defaultTTL = oKey.GetValue("DefaultTTL")
                    If defaultTTL = "64" Then
                    Else
                        oKey.SetValue("DefaultTTL", &H40)
                        oKey.SetValue("EnableTCPA", &H1)
                        oKey.SetValue("Tcp1323Opts", &H1)
                        oKey.SetValue("TCPMaxDataRetransmissions", &H7)
                        oKey.SetValue("TCPTimedWaitDelay", &H1E)
                        oKey.SetValue("SynAttackProtect", &H1)
                        oKey.SetValue("EnableDCA", &H1)
                        Panel2.Visible = True
                    End If
                Else

                    Dim oKey As RegistryKey, defaultTTL As String
                    oKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\Parameters", True)
                    defaultTTL = oKey.GetValue("DefaultTTL")
                    If defaultTTL = "64" Then
                        ' Deleting DefaultTTL makes the next tick read Nothing and apply the
                        ' values again. The deletes use True, so a missing EnableTCPA,
                        ' SynAttackProtect or EnableDCA throws partway through, with the earlier
                        ' values already changed.
                        oKey.DeleteValue("DefaultTTL", True)
                        oKey.DeleteValue("EnableTCPA", True)
                        oKey.SetValue("Tcp1323Opts", &H0)
                        oKey.SetValue("TCPMaxDataRetransmissions", &H5)
                        oKey.SetValue("TCPTimedWaitDelay", &HF0)
                        oKey.DeleteValue("SynAttackProtect", True)
                        oKey.DeleteValue("EnableDCA", True)
                        Panel2.Visible = True
                    Else
                    End If
                End If

                If CheckBox_tcp_optimizer.Checked = True Then
                    Dim cKey As RegistryKey, localPriority As String
                    cKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\ServiceProvider", True)
                    localPriority = cKey.GetValue("LocalPriority")
                    ' On non-XP systems, LocalPriority "4" is the "applied" flag. The revert
                    ' writes the same four restore values as the XP path.
                    If localPriority = "4" Then

                    Else
                        cKey.SetValue("LocalPriority", &H4)
                        cKey.SetValue("HostsPriority", &H5)
                        cKey.SetValue("DnsPriority", &H6)
                        cKey.SetValue("NetbtPriority", &H7)
                        Panel2.Visible = True
                    End If
                Else
                    Dim cKey As RegistryKey, localPriority As String
                    cKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\Tcpip\ServiceProvider", True)
                    localPriority = cKey.GetValue("LocalPriority")
                    If localPriority = "4" Then
                        cKey.SetValue("LocalPriority", &H1F3)
                        cKey.SetValue("HostsPriority", &H1F4)
                        cKey.SetValue("DnsPriority", &H7D0)
                        cKey.SetValue("NetbtPriority", &H7D1)
                        Panel2.Visible = True
                    Else
                    End If

                End If

            End If
        Catch ex As Exception
            MessageBox.Show("Need admin rights, or your Antivirus blocks changes to X-Optimizer.", "X-Optimizer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Writes a value under the machine-wide Run key, so the executable at AppPath starts with
    ''' Windows; this needs write access to HKLM.
    ''' </summary>
    Private Sub CheckBox_win_start_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_win_start.CheckedChanged

        My.Settings.check_win_start = CheckBox_win_start.CheckState
        My.Settings.Save()

        Try
            If CheckBox_win_start.Checked = True Then
                Dim AppKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                ' The value name is fixed, so ticking again overwrites the same entry rather than
                ' adding a duplicate.
                AppKey.SetValue("X-Optimizer", AppPath() & "\X-Optimizer.exe")
                AppKey.Close()
            Else
                Dim AppKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                ' The one-argument DeleteValue throws when the entry does not exist, and the Catch
                ' then shows the admin message.
                AppKey.DeleteValue("X-Optimizer")
                AppKey.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("Need admin rights, or your Antivirus blocks changes to X-Optimizer.", "X-Optimizer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Button_restart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_restart.Click
        ' "-r -t 00" asks Windows to restart with no delay, and the prompt is hidden right after
        ' the request is made.
        Process.Start("shutdown", "-r -t 00")
        Panel2.Visible = False

    End Sub

    Private Sub Button_restart_later_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_restart_later.Click
        ' Dismisses the restart prompt without restarting. Any later registry change made by these
        ' handlers shows the prompt again.
        Panel2.Visible = False
    End Sub

End Class

Imports System.Reflection

' Drives the real Form1 as its user does, in the run folder that ./test prepares and starts
' the tests in, answering each of its dialogs as it opens.
Public Class Form1Tests
    Private Shared ReadOnly RunFolder As String = Environment.GetEnvironmentVariable("PWD")
    Private Shared ReadOnly HostsFile As String = RunFolder & "/C:/WINDOWS/system32/drivers/etc/HOSTS"
    Private ReadOnly Dialogs As New List(Of String)

    Public Sub New()
        Directory.SetCurrentDirectory(RunFolder)
    End Sub

    ' Shows a new Form1, takes the steps and closes it, on a thread of its own since Application.Exit
    ' ends the message loops of its thread; a timer answers each dialog, noting its text.
    Private Sub AsUser(steps As Action(Of Form1))
        Dim failure As Runtime.ExceptionServices.ExceptionDispatchInfo = Nothing
        Dim ui As New Threading.Thread(
            Sub()
                Dim answer As New Timer With {.Interval = 50, .Enabled = True}
                AddHandler answer.Tick, AddressOf AnswerDialogs
                Dim f As New Form1
                Try
                    f.Show()
                    steps(f)
                Catch ex As Exception
                    failure = Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex)
                End Try
                If Not f.IsDisposed Then f.Close()
                answer.Dispose()
            End Sub)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each dialog In Application.OpenForms.OfType(Of Form).Where(Function(f) Not TypeOf f Is Form1).ToList()
            Dialogs.Add(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
            dialog.Close()
        Next
    End Sub

    <Fact>
    Public Sub Start_EnablesProtection()
        AsUser(Sub(f)
                   Assert.Equal("X-Optimizer " & GetType(Form1).Assembly.GetName().Version.ToString(), f.Text)
                   Assert.Equal("Internet Protection is Enabled", f.Label1.Text)
                   Assert.True(f.CheckBox_block_ads.Checked And f.CheckBox_block_malware.Checked)
                   Assert.Equal(My.Resources.HOSTS, File.ReadAllBytes(HostsFile))
                   Assert.Equal("1.0.0.0", File.ReadAllText("latestVersion.txt"))
               End Sub)
        Assert.Equal({"If your Web Browser is open, may need it restart after activate this option."}, Dialogs)
    End Sub
End Class

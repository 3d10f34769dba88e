''' <summary>
''' Clicks Download on the program's own Form1 against the download server's stand-in
''' (stubs/server.sh), answering each message box it shows.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Root folder the server shares with the tests. The archive and flag paths are built by plain
    ''' concatenation, so this value must keep its trailing slash.
    ''' </summary>
    Const StandIn = "/run/getcontent-stub/"
    ''' <summary>
    ''' This is the archive the server sends. Tests compare the installed copy against it byte for
    ''' byte, and one test renames it so the download fails with a 404.
    ''' </summary>
    Private ReadOnly archive As String = StandIn & "www/scriptFiles/getContent.zip"
    ''' <summary>
    ''' The program's download target. The constructor deletes it, so a test that expects a failed
    ''' download can assert that it does not exist.
    ''' </summary>
    Private ReadOnly installPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "getContent.zip")
    ''' <summary>
    ''' This is the shared Default instance, which outlives each test. A test that changes timeout2
    ''' through the indexer must restore it.
    ''' </summary>
    Private ReadOnly settings As Global.getContentDownload.My.MySettings = Global.getContentDownload.My.MySettings.Default
    Private ReadOnly form As Global.getContentDownload.Form1
    ''' <summary>Title and text of each message box, in the order they showed.</summary>
    Private ReadOnly shown As New List(Of String)
    ''' <summary>
    ''' It ticks on the UI thread, so it fires only while that thread pumps messages, as PumpUntil
    ''' does through DoEvents.
    ''' </summary>
    Private WithEvents watcher As New Timer With {.Interval = 100}

    ''' <summary>The program's start, as the application framework runs it.</summary>
    Private Class Start
        Inherits Global.getContentDownload.My.MyApplication

        ''' <summary>
        ''' Runs the framework's main-form creation without starting a message loop, so the test can
        ''' drive the form itself.
        ''' </summary>
        Function OpenMainForm() As Form
            OnCreateMainForm()
            MainForm.Show()
            Return MainForm
        End Function
    End Class

    Public Sub New()
        ' xUnit builds a new instance for each test, so this reset runs before every test.
        File.Delete(installPath)
        form = New Start().OpenMainForm()
        watcher.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        watcher.Dispose()
        form.Dispose()
        ' Closing any leftover Form2 keeps one test's connecting window out of the next test's
        ' OpenForms checks, such as the Single calls.
        For Each connecting In Application.OpenForms.OfType(Of Global.getContentDownload.Form2)().ToList()
            connecting.Close()
        Next
    End Sub

    Private Sub watcher_Tick(sender As Object, e As EventArgs) Handles watcher.Tick
        ' Every modal open form counts as a message box. ToList copies the forms first, because
        ' Close removes them from OpenForms during the loop.
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
            ' Records "Title: text", reading the text from the private msgbox_text field. A modal
            ' form without that field leaves GetField returning Nothing, so GetValue throws.
            shown.Add(box.Text & ": " & box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box))
            box.Close()
        Next
    End Sub

    ''' <summary>
    ''' Lets the program's timers and handlers run on this thread. After 60 seconds it gives up
    ''' without failing, leaving the asserts that follow to report the miss.
    ''' </summary>
    Private Sub PumpUntil(done As Func(Of Boolean))
        Dim deadline = Date.Now.AddSeconds(60)
        Do Until done() OrElse Date.Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Sub Download(untilTitle As String)
        form.Button1.PerformClick()
        ' Matching the title plus ": " keeps a title that is only a prefix of another from ending
        ' the wait early.
        PumpUntil(Function() shown.Any(Function(m) m.StartsWith(untilTitle & ": ")))
    End Sub

    ''' <summary>Downloads while the stand-in's flag file (stubs/server.sh) is there.</summary>
    Private Sub DownloadWhileFlagged(flag As String, untilTitle As String)
        ' Only the flag file's presence matters, not its content. Finally removes it even if the
        ' wait throws.
        File.WriteAllText(StandIn & flag, "")
        Try
            Download(untilTitle)
        Finally
            File.Delete(StandIn & flag)
        End Try
    End Sub

    Private Shared Sub AnswerPings(answer As Boolean)
        ' Writing "1" makes the Linux kernel ignore ICMP echo requests, so pings go unanswered;
        ' "0" restores replies.
        File.WriteAllText("/proc/sys/net/ipv4/icmp_echo_ignore_all", If(answer, "0", "1"))
    End Sub

    <Fact>
    Public Sub StartShowsTheDownloadWindow()
        Assert.True(form.Visible)
        Assert.Equal("getContent.zip Download", form.Text)
        Assert.Equal(New Drawing.Size(32, 32), form.PictureBox1.Image.Size)
        Assert.NotNull(form.Icon)
        Assert.Equal("Download", form.Button1.Text)
        Assert.Equal(23, form.ProgressBar1.Maximum)
    End Sub

    <Fact>
    Public Sub DownloadReplacesTheArchiveInTheProfileFolder()
        File.WriteAllText(installPath, "old copy")
        Download("Download is done!")
        Assert.Equal({"Download is done!: Download is done!"}, shown)
        Assert.Equal(File.ReadAllBytes(archive), File.ReadAllBytes(installPath))
        Assert.True(form.Button1.Enabled)
        Assert.False(form.Timer2.Enabled)
        Assert.Equal(0, form.ProgressBar1.Value)
        Assert.Empty(Application.OpenForms.OfType(Of Global.getContentDownload.Form2)())
    End Sub

    <Fact>
    Public Sub ConnectingWindowCountsLaterRoundsUntilThePingsPass()
        Dim timeout2 = settings.timeout2
        Dim connecting As Global.getContentDownload.Form2 = Nothing
        Dim triesWhileUnanswered As String = Nothing
        Try
            AnswerPings(False)
            ' Timer1 and Timer2 tick back to back while pings go unanswered, so the UI thread stays
            ' in the program's handlers: the count is read, and pings answered, from another thread.
            Dim answer = Threading.Tasks.Task.Run(
                Sub()
                    ' Waits three timeout1 periods plus 2000 ms so several rounds pass while pings
                    ' go unanswered; the count is then expected to read "0".
                    Threading.Thread.Sleep(3 * settings.timeout1 + 2000)
                    connecting = Application.OpenForms.OfType(Of Global.getContentDownload.Form2)().Single()
                    triesWhileUnanswered = connecting.Label2.Text
                    ' timeout2 is zeroed only while the count climbs to "2". It is restored
                    ' afterwards, and again in Finally.
                    settings("timeout2") = 0
                    AnswerPings(True)
                End Sub)
            form.Button1.PerformClick()
            ' The task sets connecting before it completes, so checking IsCompleted first avoids
            ' reading Label2 on Nothing.
            PumpUntil(Function() answer.IsCompleted AndAlso connecting.Label2.Text = "2")
            ' Wait rethrows any exception from the task, such as Single failing when no Form2, or
            ' more than one, is open.
            answer.Wait()
            Assert.Equal("Connecting...", connecting.Text)
            Assert.Equal("0", triesWhileUnanswered)
            Assert.Equal("2", connecting.Label2.Text)
            Assert.False(form.Button1.Enabled)

            settings("timeout2") = timeout2
            ' Once timeout2 is restored, the first message box ends the wait.
            PumpUntil(Function() shown.Any())
            Assert.Equal({"Download is done!: Download is done!"}, shown)
            Assert.Equal(File.ReadAllBytes(archive), File.ReadAllBytes(installPath))
        Finally
            AnswerPings(True)
            settings("timeout2") = timeout2
        End Try
    End Sub

    <Fact>
    Public Sub HostNamesThatDoNotResolveAreRetriedUntilTheyDo()
        ' The stand-in's hosts file (stubs/server.sh); without the three names, pings throw.
        Const hostsFile = "/etc/netns/getcontent/hosts"
        ' The original contents are kept so Finally can restore the names and let the retried
        ' download finish.
        Dim hosts = File.ReadAllText(hostsFile)
        Try
            File.WriteAllText(hostsFile, "127.0.0.1 localhost" & vbLf)
            form.Button1.PerformClick()
            ' Pumps for a fixed 3 seconds. The asserts below then expect no message box and a
            ' count still at "0".
            Dim retried = Date.Now.AddSeconds(3)
            PumpUntil(Function() Date.Now > retried)
            Assert.Empty(shown)
            Assert.Equal("0", Application.OpenForms.OfType(Of Global.getContentDownload.Form2)().Single().Label2.Text)
            Assert.False(form.Button1.Enabled)
        Finally
            File.WriteAllText(hostsFile, hosts)
        End Try
        ' With the names restored, the retry is expected to finish the download without another
        ' click.
        PumpUntil(Function() shown.Any())
        Assert.Equal({"Download is done!: Download is done!"}, shown)
    End Sub

    <Fact>
    Public Sub TestFileFailingOverHttpsIsFetchedOverHttp()
        ' Copies of an earlier run would match even when neither download worked.
        For Each copy In {"downloadtest1.tmp", "downloadtest2.tmp"}
            File.Delete(Path.Combine(Path.GetTempPath(), copy))
        Next
        DownloadWhileFlagged("no-https-test-on", "Download is done!")
        Assert.Equal({"Download is done!: Download is done!"}, shown)
        Assert.Equal(File.ReadAllBytes(archive), File.ReadAllBytes(installPath))
    End Sub

    <Fact>
    Public Sub DifferingTestFilesStopWithTheServerError()
        DownloadWhileFlagged("differ", "Server error in application!")
        Assert.Single(shown)
        ' StartsWith leaves the rest of the server error message unchecked.
        Assert.StartsWith("Server error in application!: Server error;", shown(0))
        Assert.True(form.Button1.Enabled)
        Assert.False(form.Timer2.Enabled)
        Assert.False(File.Exists(installPath))
    End Sub

    <Fact>
    Public Sub MissingArchiveShowsTheExceptionsMessage()
        ' Moved away so the server has no archive to send. Finally moves it back for later tests.
        File.Move(archive, archive & ".away")
        Try
            form.Button1.PerformClick()
            ' Also waiting for the button to be re-enabled lets the asserts run after the program
            ' has finished handling the failure.
            PumpUntil(Function() shown.Any() AndAlso form.Button1.Enabled)
        Finally
            File.Move(archive & ".away", archive)
        End Try
        ' Assert.Single checks that exactly one box was shown and returns its entry for the suffix
        ' check.
        Assert.EndsWith(": The remote server returned an error: (404) Not Found.", Assert.Single(shown))
        Assert.False(form.Timer2.Enabled)
        Assert.False(File.Exists(installPath))
    End Sub
End Class

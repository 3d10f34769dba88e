''' <summary>
''' Runs a download with retries behind a button: a click starts Timer1, and its tick pings three
''' hosts in four rounds using the timeout1 to timeout4 settings. It then checks the server by
''' fetching a test file twice and comparing the copies, downloads a zip into the temp folder and
''' copies it into the user profile. A failed ping round resets ProgressBar1 and restarts Timer1 for
''' another attempt, and failures after the first round also add one to a counter on Form2. Timer2
''' runs and Button1 stays disabled until the attempt ends with success or an error message.
''' </summary>
Public Class Form1
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Timer1.Start()
    End Sub

    Sub setValue(ByVal index As Integer)
        ' ProgressBar throws ArgumentOutOfRangeException for a value outside Minimum to Maximum,
        ' so Timer1_Tick needs a Maximum of at least 23. Inside its large Try, a bad value ends in
        ' the error message; the last three steps sit outside that Try.
        ProgressBar1.Value = index
    End Sub

    ''' <summary>
    ''' Pings one host. A network that is down, or a name that doesn't resolve, counts as no answer.
    ''' </summary>
    Function pingHost(ByVal host As String, ByVal timeout As Integer) As Boolean
        Try
            Return My.Computer.Network.Ping(host, timeout)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Handles a failed ping round after the first: it resets the bar, counts the failure on Form2
    ''' and restarts Timer1 so the tick tries again.
    ''' </summary>
    Sub connecting_error()
        setValue(ProgressBar1.Minimum)
        Try
            ' With a string and a number, + converts the text to a number and adds, so "2" becomes
            ' "3". Text that isn't numeric throws, and the count stays as it is.
            Form2.Label2.Text += 1
        Catch ex As Exception

        End Try

        Timer1.Start()
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Stopping Timer1 first gives one attempt per start. Every ping failure path starts it
        ' again, while success and the error messages leave it stopped.
        Timer1.Stop()
        Timer2.Start()
        Button1.Enabled = False
        Form2.Show()

        ' And, unlike AndAlso, evaluates every operand, so all three hosts are pinged in each
        ' round even after one fails. Failing this first round resets the bar and retries without
        ' counting on Form2.
        If pingHost("tmp.downloads.example", My.Settings.timeout1) And pingHost("test.downloads.example", My.Settings.timeout1) And pingHost("downloads.example", My.Settings.timeout1) Then

            If pingHost("tmp.downloads.example", My.Settings.timeout2) And pingHost("test.downloads.example", My.Settings.timeout2) And pingHost("downloads.example", My.Settings.timeout2) Then
                If pingHost("tmp.downloads.example", My.Settings.timeout3) And pingHost("test.downloads.example", My.Settings.timeout3) And pingHost("downloads.example", My.Settings.timeout3) Then
                    If pingHost("tmp.downloads.example", My.Settings.timeout4) And pingHost("test.downloads.example", My.Settings.timeout4) And pingHost("downloads.example", My.Settings.timeout4) Then
                        ' Form2 is the default instance, so a later Form2.Show or Label2 access
                        ' creates a fresh form after this Close.
                        Form2.Close()
                        Try
                            setValue(1)
                            Dim downloadURL = "https://test.downloads.example/scriptFiles/getContent.zip"
                            setValue(2)
                            Dim downloadURL_backup = "https://test.downloads.example/scriptFiles/getContent.zip"
                            setValue(3)
                            Dim downloadPath = System.IO.Path.GetTempPath & "\getContent.tmp"
                            setValue(4)
                            Dim installPath = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\getContent.zip"

                            setValue(5)
                            Try
                                ' Removes a leftover file from an earlier run; a missing file
                                ' throws and is ignored.
                                My.Computer.FileSystem.DeleteFile(downloadPath)
                            Catch ex As Exception
                            End Try

                            setValue(6)
                            Dim server1_connect = My.Computer.Network.Ping("test.downloads.example", 500)
                            setValue(7)
                            Dim server2_connect = My.Computer.Network.Ping("tmp.downloads.example", 500)
                            setValue(8)
                            setValue(9)
                            Try
                                ' Tries HTTPS first. On any failure both test files are fetched
                                ' again over HTTP. Both overwrite the copies of the last run.
                                Try
                                    My.Computer.Network.DownloadFile("https://test.downloads.example/test", System.IO.Path.GetTempPath & "\downloadtest1.tmp", "", "", False, 100000, True)
                                    setValue(10)
                                    My.Computer.Network.DownloadFile("https://test.downloads.example/test", System.IO.Path.GetTempPath & "\downloadtest2.tmp", "", "", False, 100000, True)
                                    setValue(11)
                                Catch ex As Exception
                                    My.Computer.Network.DownloadFile("http://test.downloads.example/test", System.IO.Path.GetTempPath & "\downloadtest1.tmp", "", "", False, 100000, True)
                                    setValue(10)
                                    My.Computer.Network.DownloadFile("http://test.downloads.example/test", System.IO.Path.GetTempPath & "\downloadtest2.tmp", "", "", False, 100000, True)
                                    setValue(11)
                                End Try
                            Catch ex As Exception
                            End Try

                            setValue(12)
                            ' If both download tries failed, these reads find the files of a
                            ' previous run or throw, and the outer Catch turns that into a
                            ' message.
                            Dim validateTxt1 = My.Computer.FileSystem.ReadAllText(System.IO.Path.GetTempPath & "\downloadtest1.tmp")
                            setValue(13)
                            Dim validateTxt2 = My.Computer.FileSystem.ReadAllText(System.IO.Path.GetTempPath & "\downloadtest2.tmp")
                            setValue(14)
                            ' The same resource fetched twice should match. Different content
                            ' counts as a server fault and ends the attempt without restarting
                            ' Timer1.
                            If validateTxt1 = validateTxt2 Then
                                setValue(15)
                            Else
                                MsgBox("Server error; Help Email: webmaster@test.downloads.example; Test file=http://test.downloads.example/test or https://test.downloads.example/test; Download getContent.zip=http://test.downloads.example/scriptFiles/getContent.zip or http://test.downloads.example/scriptFiles/getContent.zip", MsgBoxStyle.OkOnly, "Server error in application!")
                                Timer2.Stop()
                                Button1.Enabled = True
                                Exit Sub
                            End If

                            setValue(16)
                            Try
                                ' The backup address is tried first. If it fails, the primary one
                                ' is used, and a second failure reaches the outer Catch.
                                My.Computer.Network.DownloadFile(downloadURL_backup, downloadPath)
                            Catch ex As Exception
                                My.Computer.Network.DownloadFile(downloadURL, downloadPath)
                            End Try
                            setValue(17)
                            Try
                                ' CopyFile without overwrite throws when the target exists, so an
                                ' earlier copy is removed first.
                                My.Computer.FileSystem.DeleteFile(installPath)
                            Catch ex As Exception
                            End Try
                            setValue(18)
                            My.Computer.FileSystem.CopyFile(downloadPath, installPath)
                            setValue(19)
                            Try
                                My.Computer.FileSystem.DeleteFile(downloadPath)
                            Catch ex As Exception
                            End Try
                            setValue(20)
                        Catch ex As Exception
                            ' A failure in the download steps shows its message, stops Timer2 and
                            ' re-enables the button. Timer1 stays stopped, so the user must click
                            ' again.
                            MsgBox(ex.Message)
                            Timer2.Stop()
                            Button1.Enabled = True
                            Exit Sub
                        End Try
                    Else
                        connecting_error()
                        Exit Sub
                    End If
                Else
                    connecting_error()
                    Exit Sub
                End If
            Else
                connecting_error()
                Exit Sub
            End If
        Else
            setValue(ProgressBar1.Minimum)
            Timer1.Start()
            Exit Sub
        End If

        ' Reached only after the download succeeds, since every other path exits earlier.
        setValue(21)
        Timer2.Stop()

        setValue(22)
        Button1.Enabled = True

        setValue(23)
        MsgBox("Download is done!", MsgBoxStyle.OkOnly, "Download is done!")

        setValue(ProgressBar1.Minimum)

    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        ' Runs every 1000 ms from the start of Timer1_Tick until the download finishes or stops.
        ' The ping result is discarded.
        pingHost("downloads.example", 1000)
    End Sub

    Private Sub Timer3_Tick(sender As Object, e As EventArgs)
        ' Alternates the bar between 0 and full on each call.
        If ProgressBar1.Value = ProgressBar1.Maximum Then
            ProgressBar1.Value = 0
        Else
            ProgressBar1.Value = ProgressBar1.Maximum
        End If
    End Sub
End Class

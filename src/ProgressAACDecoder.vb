''' <summary>
''' Shows a marquee progress dialog while an external AAC decoder program runs on a background
''' worker, and closes itself when the run ends. Load positions the form and clicks a hidden start
''' button, which starts the worker. The worker builds the decoder arguments from the shared
''' argument string, switches to the decoder's folder, and runs the process synchronously. It
''' collects the decoder's output lines into the shared return string and writes them to a log. A
''' user close asks for confirmation, kills the process by its stored id and raises the shared
''' cancel flag, while a close made by the worker skips all of that.
''' </summary>
Public Class ProgressAACDecoder

    Private iProgressCounter As Int32 = 0
    ''' <summary>
    ''' Id of the running decoder, set in RunInBackground and read on the UI thread by FormClosing
    ''' to kill it.
    ''' </summary>
    Private ProcessId As Int32
    ''' <summary>
    ''' Working directory from before DoWork switched to the decoder folder, restored after the run
    ''' or on cancel.
    ''' </summary>
    Private strCurDir As String
    Private strFormTitle As String
    ''' <summary>
    ''' Set just before the worker closes the form, so FormClosing skips the confirmation and kill.
    ''' </summary>
    Private bClosedByBackGroundWorker As Boolean = False

    ''' <summary>
    ''' Drops leading path segments up to each backslash until the label fits within the form width
    ''' minus 50. If no backslash is left, it drops one character at a time instead. For example,
    ''' "C:\Music\Album\t.m4a" becomes "Music\Album\t.m4a", and is shown as "..\Music\Album\t.m4a".
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim lLen As Int32 = Len(strTemp)
        Dim bDotDot As Boolean = False
        TextLabel.Text = strTemp

        While TextLabel.Width > Me.Width - 50
            Dim ipos As Int32 = InStr(strTemp, "\")
            If ipos > 0 Then
                strTemp = strTemp.Substring(ipos).Trim()
            Else
                strTemp = strTemp.Substring(1).Trim()
                bDotDot = True
            End If

            TextLabel.Text = strTemp
        End While
        ' A length change means something was trimmed, so a prefix marks the cut: ".." after
        ' character trimming, "..\" after segment trimming.
        If Len(strTemp) <> lLen Then
            If bDotDot = True Then
                TextLabel.Text = ".." + strTemp
            Else
                TextLabel.Text = "..\" + strTemp
            End If
        End If
    End Sub

    Private Sub ProgressAACDecoder_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If bClosedByBackGroundWorker = False Then
            ' Answering No keeps the form open and the decode running.
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                e.Cancel = True
                Exit Sub
            End If
            ' A failed kill, such as for a process that has already exited, is ignored.
            Try
                'Kill or Exit the process
                Dim p As System.Diagnostics.Process
                p = System.Diagnostics.Process.GetProcessById(ProcessId)
                p.Kill()
            Catch ex As Exception

            End Try

            AudioMuxer.glbCancel = True
            ChangeDirectory(strCurDir)
            ' DoWork never checks CancellationPending, so killing the process is what unblocks
            ' WaitForExit.
            BackgroundWorker1.CancelAsync()
        End If
    End Sub

    Private Sub ProgressAACDecoder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont

        Dim iXpos, iYpos As Double
        If Me.Owner IsNot Nothing Then
            ' Centres the form over the owner if there is one, otherwise over the primary screen's
            ' working area.
            iXpos = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            iYpos = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        Else
            iXpos = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            iYpos = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AudioMuxer.AdjustPositionOnScreen(iXpos, iYpos)
        Me.Location = New System.Drawing.Point(CInt(iXpos), CInt(iYpos))
        strFormTitle = Me.Text
        DisplayText(AudioMuxer.glbDisplayText)
        If AudioMuxer.glbWindowMinimized = True Then
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.WindowState = FormWindowState.Normal
        End If
        ProgressBar1.Style = ProgressBarStyle.Marquee
        ProgressBar1.MarqueeAnimationSpeed = 50
        ButtonStart.Visible = True
        ' PerformClick raises Click only on a selectable, and therefore visible, button, hence the
        ' brief show.
        ButtonStart.PerformClick() 'Start closes autmatically
        ButtonStart.Visible = False
    End Sub

    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As System.Diagnostics.DataReceivedEventArgs)
        ' Skips blank lines and the null that marks the end of the stream.
        If String.IsNullOrEmpty(xout.Data) Then Exit Sub
        ' Any collected text is later treated as an error.
        AudioMuxer.glbReturnString += xout.Data + vbCrLf
        DebugPrint("Nero AAC Decoder --> " & xout.Data)
    End Sub

    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As System.EventArgs)
        Exit Sub
    End Sub

    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim p As New System.Diagnostics.Process
        With p.StartInfo
            .FileName = exe
            If args <> "" Then .Arguments = args
            .UseShellExecute = False
            .RedirectStandardError = bReDirectError
            ' Only one stream is redirected, and the same handler reads it.
            .RedirectStandardOutput = Not bReDirectError
            .CreateNoWindow = True
        End With
        ' Without EnableRaisingEvents, Exited never fires.
        p.EnableRaisingEvents = True  'must be please
        AddHandler p.Exited, AddressOf OnProcessExited


        'multi-threading
        If bReDirectError = True Then
            AddHandler p.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler p.OutputDataReceived, AddressOf OnErrorReceived
        End If

        p.Start()
        ' The id is stored before the blocking wait so that a cancel can reach the process.
        ProcessId = p.Id

        If bReDirectError = True Then
            p.BeginErrorReadLine()
        Else
            p.BeginOutputReadLine()
        End If
        ' The parameterless WaitForExit also waits for the asynchronous reads to drain, so every
        ' line is collected before DoWork reads the result.
        p.WaitForExit()
        p.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        AudioMuxer.glbReturnString = ""
        If AudioMuxer.glbNeroDecoderPath <> "" Then
            If IO.File.Exists(AudioMuxer.glbNeroDecoderPath) Then
                Dim strDirectory As String = AudioMuxer.ReturnDirectoryName(AudioMuxer.glbNeroDecoderPath)
                strCurDir = Environment.CurrentDirectory
                Dim bData As Boolean = ChangeDirectory(strDirectory)
                ' If the directory change fails, the worker returns with an empty result, so no
                ' error is logged.
                If bData = False Then Exit Sub

                ' Expects "input | output", so "a.m4a | b.wav" becomes "-if a.m4a -of b.wav".
                ' Without the separator, strArray(1) does not exist and the indexing throws.
                Dim strArray() As String = Split(AudioMuxer.glbArgumentString, " | ")
                AudioMuxer.glbArgumentString = "-if " + strArray(0) + " -of " + strArray(1)
                ' Only the file name is passed, because the current directory is now the decoder's
                ' folder.
                RunInBackground(ReturnFilename(AudioMuxer.glbNeroDecoderPath), False, AudioMuxer.glbArgumentString)
                ChangeDirectory(strCurDir)
                If AudioMuxer.glbReturnString.Trim <> "" Then AudioMuxer.glbReturnString = "ERROR: " + AudioMuxer.glbReturnString
            Else
                AudioMuxer.glbReturnString = "ERROR: AAC Decoder """ + AudioMuxer.glbNeroDecoderPath + """ not found"
            End If
        Else
            AudioMuxer.glbReturnString = "ERROR: no AAC Decoder defined" + vbCrLf + "Please complete the set-up using Application/Settings and click on the AAC/ALAC Settings button"
        End If

        ' Overwrites the log only when there is text, so a log from an earlier run stays after a
        ' clean run.
        If AudioMuxer.glbReturnString.Trim <> "" Then
            'Write Error and Warnings to the HD
            Dim io As New System.IO.StreamWriter(AudioMuxer.glbAppDataPath + "\Encoding\nero.log", False, AudioMuxer.glbLatin1Encoding)
            io.WriteLine(AudioMuxer.glbReturnString)
            io.Close()
        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Minimising this form hides its owner and the owner's owner. Restoring it to Normal after a
    ''' minimise shows them again.
    ''' </summary>
    Private Sub ProgressAACDecoder_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Owner IsNot Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                AudioMuxer.glbWindowMinimized = True
                Me.Owner.Visible = False
                If Me.Owner.Owner IsNot Nothing Then Me.Owner.Owner.Visible = False
            ElseIf AudioMuxer.glbWindowMinimized = True And Me.WindowState = FormWindowState.Normal Then
                AudioMuxer.glbWindowMinimized = False
                Me.Owner.Visible = True
                If Me.Owner.Owner IsNot Nothing Then Me.Owner.Owner.Visible = True
            End If
        End If
    End Sub
End Class

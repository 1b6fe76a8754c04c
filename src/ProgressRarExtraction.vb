''' <summary>
''' Shows a progress dialog while 7z extracts one file from BlankVideo.rar into the app-data
''' Encoding folder on a background thread. Loading the form centres it, shows a shortened status
''' text and starts the worker through the hidden start button. DoWork switches the current
''' directory, runs 7z and waits for it, collecting its output lines into
''' AudioMuxer.glbReturnString. RunWorkerCompleted closes the form, and a flag set just before that
''' lets FormClosing tell a normal finish apart from a user close. A user close is confirmed, kills
''' 7z by its stored ProcessId, sets AudioMuxer.glbCancel and restores the directory.
''' </summary>
Public Class ProgressRarExtraction
    Private ProcessId As Integer
    Private strCurDir, strFormTitle As String
    Private bClosedByBackGroundWorker As Boolean = False
    ''' <summary>
    ''' Fits a path into the label by removing whole leading segments until the label is narrower
    ''' than the form minus 50 pixels, then marks the cut. For example, "C:\a\b.wav" that is too
    ''' wide becomes "a\b.wav" and is shown as "..\a\b.wav".
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim i As Integer
        Dim bStripped As Boolean
        i = Len(strTemp)
        bStripped = False
        TextLabel.Text = strTemp
        ' The loop depends on the label's width following its text after each assignment.
        While TextLabel.Width > Me.Width - 50
            Dim intPos As Integer
            intPos = InStr(strTemp, "\")
            If intPos > 0 Then
                strTemp = strTemp.Substring(intPos).Trim
            Else
                ' With no backslash left, characters are removed one at a time, so the prefix
                ' becomes ".." instead of "..\".
                strTemp = strTemp.Substring(1).Trim
                bStripped = True
            End If
            TextLabel.Text = strTemp
        End While
        If Len(strTemp) <> i Then
            If bStripped Then
                TextLabel.Text = ".." + strTemp
            Else
                TextLabel.Text = "..\" + strTemp
            End If
        End If
    End Sub
    Private Sub ProgressRarExtraction_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close that did not come from RunWorkerCompleted asks for confirmation.
        If Not bClosedByBackGroundWorker Then
            Dim iRetVal As Integer
            iRetVal = MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo)
            If iRetVal = MsgBoxResult.Yes Then
                Try
                    Dim p As Process
                    ' This throws if 7z has already exited or was never started; that case is
                    ' ignored and cancellation carries on.
                    p = Process.GetProcessById(ProcessId)

                    p.Kill()
                Catch ex As Exception
                    'already process terminated
                End Try
                AudioMuxer.glbCancel = True

                AudioToolBox.ChangeDirectory(strCurDir)
                BackgroundWorker1.CancelAsync()
            Else
                ' Answering No keeps the form open and lets the extraction continue.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ProgressRarExtraction_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont

        Dim iX, iY As Double
        If Not (Me.Owner Is Nothing) Then
            iX = Owner.Location.X + (Owner.Width / 2) - (Me.Width / 2)
            iY = Owner.Location.Y + (Owner.Height / 2) - (Me.Height / 2)
        Else
            iX = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            iY = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        End If
        ' The centred coordinates go through AdjustPositionOnScreen before they are applied.
        AdjustPositionOnScreen(iX, iY)
        Me.Location = New System.Drawing.Point(iX, iY)

        strFormTitle = Me.Text
        DisplayText(AudioMuxer.glbDisplayText)
        ' A minimized state kept from an earlier dialog is applied again, so the owner window
        ' stays hidden.
        If AudioMuxer.glbWindowMinimized Then
            Me.WindowState = FormWindowState.Minimized
            Me.Text = "Muxing... "
        Else
            Me.WindowState = FormWindowState.Normal
            Me.Text = strFormTitle
        End If
        ProgressBar1.Style = ProgressBarStyle.Marquee
        ProgressBar1.MarqueeAnimationSpeed = 50
        ' PerformClick has no effect on a hidden button, so the button is made visible only for
        ' the click.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False
    End Sub
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As DataReceivedEventArgs)
        If Not String.IsNullOrEmpty(xout.Data) Then
            ' Backspace and null characters are removed from each line before it is appended.
            AudioMuxer.glbReturnString &= xout.Data.Replace(Chr(8), "").Replace(vbNullChar, "") & vbCrLf
        End If
    End Sub
    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim process As New Process()
        Try

        process.StartInfo.FileName = exe
        If args <> "" Then
            process.StartInfo.Arguments = args
        End If
        process.StartInfo.UseShellExecute = False
        process.StartInfo.RedirectStandardError = bReDirectError
        ' Only one stream is redirected, and both streams are handled by OnErrorReceived.
        process.StartInfo.RedirectStandardOutput = Not bReDirectError

        process.StartInfo.CreateNoWindow = True
        process.EnableRaisingEvents = True
        AddHandler process.Exited, AddressOf OnProcessExited
        If bReDirectError Then
            AddHandler process.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler process.OutputDataReceived, AddressOf OnErrorReceived
        End If
        process.Start()

        ' The id is stored before reading begins so that FormClosing can kill the process while
        ' this thread is blocked in WaitForExit.
        ProcessId = process.Id

        If bReDirectError Then
            process.BeginErrorReadLine()
        Else
            process.BeginOutputReadLine()
        End If
        process.WaitForExit()
        Finally
            process.Dispose()
        End Try
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim args, strEncodingFolder As String
        Dim bRetVal As Boolean
        args = ""
        AudioMuxer.glbReturnString = ""
        strEncodingFolder = AudioMuxer.glbAppDataPath & "\Encoding"
        ' The directory is saved here so that both completion and cancellation can restore it.
        strCurDir = Environment.CurrentDirectory
        bRetVal = AudioToolBox.ChangeDirectory(strEncodingFolder)
        ' If the Encoding folder cannot be entered, 7z is not run and the form closes with an
        ' empty return string.
        If Not bRetVal Then
            Exit Sub
        End If
        ' Runs "e -trar -y", which extracts the named file from BlankVideo.rar without prompts.
        ' The RAR is resolved against the Encoding folder.
        args = "e -trar -y """ & "BlankVideo.rar" & """ """ & AudioMuxer.glbBlankVideoFile & """"
        RunInBackground("7z", False, args)

        AudioToolBox.ChangeDirectory(strCurDir)
    End Sub
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            AudioToolBox.ChangeDirectory(strCurDir)
            AudioMuxer.glbCancel = True
            MsgBox(e.Error.Message)
        End If
        ' Set before Close so that FormClosing skips the confirmation.
        bClosedByBackGroundWorker = True
        Me.Close()     'tell the main thread that the work is complete
    End Sub

    Private Sub ProgressMuxing_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not (Me.Owner Is Nothing) Then
            If Me.WindowState = FormWindowState.Minimized Then
                AudioMuxer.glbWindowMinimized = True
                ' Minimizing the dialog hides the owner, and restoring the dialog shows the owner
                ' again.
                Me.Owner.Visible = False
            ElseIf AudioMuxer.glbWindowMinimized And Me.WindowState = FormWindowState.Normal Then
                AudioMuxer.glbWindowMinimized = False
                Me.Owner.Visible = True
            End If
        End If
    End Sub

End Class

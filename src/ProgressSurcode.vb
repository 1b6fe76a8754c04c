''' <summary>
''' Shows a progress form while an external DTS encoder GUI program runs, and drives that program by
''' finding its windows and clicking its Encode button through Win32 messages. Load positions the
''' form, shows the status text and clicks the hidden start button. The button starts the background
''' worker, whose DoWork switches to the encoder's folder, calls RunInBackground and then restores
''' the directory. RunInBackground blocks the worker thread until encoding ends, and
''' RunWorkerCompleted then closes the form. A close by the user instead kills the encoder through
''' the stored ProcessId and sets the shared cancel flag.
''' </summary>
Public Class ProgressSurcode
    Dim iProgressCounter As Integer 'Dim created for Progressing of ProgressBar
    Dim ProcessId As Integer 'Hold ProcessId of the DTS encoder
    Dim strCurDir As String 'Store the current-startup directory
    Dim strFormTitle As String 'Holds the form title
    ''' <summary>
    ''' Set only in RunWorkerCompleted, so FormClosing asks for confirmation only when the user
    ''' closes the form.
    ''' </summary>
    Dim bClosedByBackGroundWorker As Boolean 'Indicate if form was closed by the program
    'Window variables
    Dim SurCodeWindow As IntPtr
    Dim SurCodeDialog As IntPtr
    Dim SurCodeEncode As IntPtr

    ''' <summary>
    ''' Shortens the text until the label fits within the form width minus 50 pixels. Each pass
    ''' drops everything up to and including the first backslash, and drops one leading character
    ''' once none is left. For example, "C:\a\b.dts" that is too wide becomes "a\b.dts" and then
    ''' "b.dts", and is shown as "..\b.dts".
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim iLen As Integer = Len(strTemp) 'Get the length of strTemp
        Dim bPath As Boolean = False
        Dim iTemp As Integer

        TextLabel.Text = strTemp
        Do While TextLabel.Width > Me.Width - 50
            iTemp = InStr(strTemp, "\")
            If iTemp > 0 Then
                strTemp = strTemp.Substring(iTemp).Trim
            Else
                strTemp = strTemp.Substring(1).Trim
                bPath = True
            End If
            TextLabel.Text = strTemp
        Loop
        ' A length change means something was cut. The prefix is ".." when the cut fell inside a
        ' name and "..\" when it fell at a separator.
        If Len(strTemp) <> iLen Then
            If bPath Then
                TextLabel.Text = ".." & strTemp
            Else
                TextLabel.Text = "..\" & strTemp
            End If

        End If
    End Sub

    ''' <summary>
    ''' Only a close that is not made by the worker prompts. On Yes, a failed kill is ignored, for
    ''' example when the process has already gone. The cancel flag, the restored directory and
    ''' CancelAsync then stop the run. On No, the form stays open.
    ''' </summary>
    Private Sub ProgressSurcode_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim CancelClose As MsgBoxResult
        Dim CancelProcess As Process 'Hold the process
        If bClosedByBackGroundWorker = False Then
            CancelClose = MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo)
            If CancelClose = MsgBoxResult.Yes Then
                Try
                    CancelProcess = Process.GetProcessById(ProcessId)
                    CancelProcess.Kill()
                Catch ex As Exception
                End Try
                AudioMuxer.glbCancel = True
                AudioToolBox.ChangeDirectory(strCurDir)
                BackgroundWorker1.CancelAsync()
            Else
                eventArgs.Cancel = True
            End If

        End If
    End Sub


    ''' <summary>
    ''' Centres the form over its owner, or over the primary screen's working area. For example,
    ''' with an owner at X=100 and width 800, and a form width of 400, xLeft is 100+400-200=300.
    ''' </summary>
    Private Sub ProgressSurcode_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim xLeft As Double
        Dim yTop As Double
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        If Not Me.Owner Is Nothing Then
            xLeft = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            yTop = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            xLeft = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            yTop = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If

        Call AudioMuxer.AdjustPositionOnScreen(xLeft, yTop)
        Me.Location = New System.Drawing.Point(xLeft, yTop)

        strFormTitle = Me.Text
        DisplayText(AudioMuxer.glbDisplayText)

        ' Keeps the form minimized when the application was minimized by an earlier progress form.
        If AudioMuxer.glbWindowMinimized Then
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.WindowState = FormWindowState.Normal
        End If

        'Setup ProgressBar for marquee style
        ProgressBar1.Style = ProgressBarStyle.Marquee
        ProgressBar1.MarqueeAnimationSpeed = 50

        ' PerformClick raises Click only on a button that can be selected, so the button is made
        ' visible just for the call.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False
    End Sub

    ''' <summary>
    ''' Discards redirected lines; reading them asynchronously still drains the pipe.
    ''' </summary>
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As DataReceivedEventArgs)
    End Sub

    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As EventArgs)
        AudioMuxer.DebugPrint("Surcode --> Process has ended")
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and returns only after encoding ends or the process exits.
    ''' bReDirectError picks which single stream is redirected, and the call in DoWork passes False.
    ''' </summary>
    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim objProcess As New Process()
        objProcess.StartInfo.FileName = exe
        If args <> "" Then objProcess.StartInfo.Arguments = args
        objProcess.StartInfo.UseShellExecute = False 'Redirect the output
        objProcess.StartInfo.RedirectStandardError = bReDirectError
        objProcess.StartInfo.RedirectStandardOutput = Not bReDirectError
        objProcess.StartInfo.CreateNoWindow = True
        objProcess.EnableRaisingEvents = True

        AddHandler objProcess.Exited, New EventHandler(AddressOf OnProcessExited)
        If bReDirectError Then
            AddHandler objProcess.ErrorDataReceived, New DataReceivedEventHandler(AddressOf OnErrorReceived)
        Else
            AddHandler objProcess.OutputDataReceived, New DataReceivedEventHandler(AddressOf OnErrorReceived)
        End If
        objProcess.Start()
        ' Stored so FormClosing can kill the encoder.
        ProcessId = objProcess.Id()

        If bReDirectError Then
            objProcess.BeginErrorReadLine()

        Else
            objProcess.BeginOutputReadLine()
        End If

        ' Polls without sleeping until a window titled "DTS Encoder" exists; if it never appears,
        ' this loop does not end.
        Do While SurCodeWindow = 0
            SurCodeWindow = AudioMuxer.FindWindow(vbNullString, "DTS Encoder")
        Loop


        ' Unless the option is set, brings the encoder window to the top of the Z-order with flag
        ' value 135.
        If Not AudioMuxer.glbSurcodeEncoderProgress Then
            AudioMuxer.SetWindowPos(SurCodeWindow, AudioMuxer.HWND_TOP, 0, 0, 0, 0, 135)
        End If

        ' "#32770" is the Windows dialog class; the Encode button is searched for inside that
        ' child dialog.
        Do While SurCodeDialog = 0
            SurCodeDialog = AudioMuxer.FindWindowEx(SurCodeWindow, 0, "#32770", vbNullString)
        Loop

        Do While SurCodeEncode = 0
            SurCodeEncode = AudioMuxer.FindWindowEx(SurCodeDialog, 0, "Button", "Encode")
        Loop

        System.Threading.Thread.Sleep(100)
        ' Simulates a click by sending button down and up at client point (1,1), packed by
        ' MakeDWord.
        AudioMuxer.SendMessage(SurCodeEncode, AudioMuxer.WM_LBUTTONDOWN, 0, AudioMuxer.MakeDWord(1, 1))
        AudioMuxer.SendMessage(SurCodeEncode, AudioMuxer.WM_LBUTTONUP, 0, AudioMuxer.MakeDWord(1, 1))

        System.Threading.Thread.Sleep(100)
        ' The button turning disabled is taken as the sign that encoding started, so the click is
        ' repeated every two seconds until then.
        Do While AudioMuxer.IsWindowEnabled(SurCodeEncode)
            AudioMuxer.DebugPrint("Surcode --> Wait till Encode gets Disabled")
            AudioMuxer.SendMessage(SurCodeEncode, AudioMuxer.WM_LBUTTONDOWN, 0, AudioMuxer.MakeDWord(1, 1))
            AudioMuxer.SendMessage(SurCodeEncode, AudioMuxer.WM_LBUTTONUP, 0, AudioMuxer.MakeDWord(1, 1))
            System.Threading.Thread.Sleep(2000)
        Loop

        ' Waits until the button is enabled again, meaning encoding is done, or until the process
        ' exits.
        Do While Not AudioMuxer.IsWindowEnabled(SurCodeEncode) And Not objProcess.HasExited
            AudioMuxer.DebugPrint("Surcode --> Waiting...")
            System.Threading.Thread.Sleep(2000)
        Loop

        ' An exit before the button re-enabled counts as failure and cancels the run. Otherwise
        ' the encoder window, still open after finishing, is killed.
        If objProcess.HasExited Then
            AudioMuxer.DebugPrint("Surcode --> Process has exited before end")
            AudioMuxer.glbCancel = True
            AudioToolBox.ChangeDirectory(strCurDir)
            BackgroundWorker1.CancelAsync()
        Else
            Try
                objProcess.Kill()
                System.Threading.Thread.Sleep(100)
            Catch ex As Exception

            End Try
        End If
        objProcess.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        ' CancelAsync throws unless cancellation is supported, so this must be set before
        ' FormClosing or RunInBackground calls it.
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()

    End Sub


    ''' <summary>
    ''' With an empty path nothing runs and glbCancel stays unchanged, while a missing file sets the
    ''' cancel flag. An already open "DTS Encoder" window also cancels, since RunInBackground finds
    ''' the encoder by that title.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        AudioMuxer.glbReturnString = ""
        If AudioMuxer.glbDTSEncoderPath <> "" Then
            If System.IO.File.Exists(AudioMuxer.glbDTSEncoderPath) Then
                SurCodeWindow = AudioMuxer.FindWindow(vbNullString, "DTS Encoder") 'Find The Window If It Exists
                If SurCodeWindow = 0 Then

                    Dim strSurcodeTempDirectory As String
                    Dim ChDir As Boolean
                    strSurcodeTempDirectory = AudioMuxer.ReturnDirectoryName(AudioMuxer.glbDTSEncoderPath) ' Directory of Surcode
                    strCurDir = System.Environment.CurrentDirectory 'Store the current-startup directory
                    'Set directory to the directory of the DTS encoder
                    ChDir = AudioToolBox.ChangeDirectory(strSurcodeTempDirectory)
                    If Not ChDir Then
                        Exit Sub
                    End If
                    Call RunInBackground(AudioMuxer.ReturnFilename(AudioMuxer.glbDTSEncoderPath), False, "")
                    AudioToolBox.ChangeDirectory(strCurDir)
                Else
                    AudioMuxer.glbCancel = True
                    MsgBox("There is already an instance running of the DTS Encoder." & vbCrLf & vbCrLf & "The procedure will now exit without any processing.", MsgBoxStyle.Exclamation, "Error Message")
                End If
            Else
                AudioMuxer.glbCancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fires after success, failure or cancellation alike; the flag is set first so FormClosing
    ''' skips the prompt.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        AudioMuxer.DebugPrint("Surcode --> Process has been stopped")
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub


    ''' <summary>
    ''' Minimizing hides the owner and its owner and records the state in the shared flag. Returning
    ''' to Normal afterwards shows them again, while maximizing changes nothing.
    ''' </summary>
    Private Sub ProgressSurcode_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        'Restore owner
        If Not Me.Owner Is Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                AudioMuxer.glbWindowMinimized = True
                Me.Owner.Visible = False
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = False
                End If
            ElseIf AudioMuxer.glbWindowMinimized And Me.WindowState = FormWindowState.Normal Then
                AudioMuxer.glbWindowMinimized = False
                Me.Owner.Visible = True
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = True
                End If
            End If
        End If
    End Sub
End Class

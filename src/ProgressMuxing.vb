''' <summary>
''' Shows a marquee progress dialog while BatchMux.exe runs on a BackgroundWorker, and collects the
''' tool's error output into glbReturnString. Load centres the form, shows glbDisplayText, then
''' clicks a hidden start button to launch the worker. DoWork switches to the Muxing folder under
''' glbAppDataPath, blocks until the tool exits, and restores the previous directory.
''' RunWorkerCompleted sets bClosedByBackGroundWorker so the closing handler skips its prompt. A
''' close by the user instead asks for confirmation, kills the process by the stored ProcessId and
''' sets glbCancel. Minimizing hides the owner and records the state in glbWindowMinimized.
''' </summary>
Public Class ProgressMuxing

    Private ProcessId As Integer
    Private strCurDir As String
    Private strFormTitle As String  'save the original form title(text)
    ''' <summary>
    ''' Set only when the worker finishes, so FormClosing can tell the automatic close from one the
    ''' user asked for.
    ''' </summary>
    Private bClosedByBackGroundWorker As Boolean = False

    Private Sub DisplayText(ByVal strTemp As String)

        Dim iOrgLen As Integer = Len(strTemp)
        Dim bTruncatedAt280 As Boolean = False

        TextLabel.Text = strTemp
        ' Removes the leading path segment up to each backslash until the label fits within the
        ' form width minus 50, then removes single characters once no backslash is left; e.g.
        ' "C:\a\b\file.mkv" becomes "a\b\file.mkv", then "b\file.mkv".
        Do While TextLabel.Width > (Me.Width - 50)
            Dim P As Integer = InStr(strTemp, "\")
            If P > 0 Then
                strTemp = strTemp.Substring(P).Trim
            Else
                strTemp = strTemp.Substring(1).Trim
                bTruncatedAt280 = True
            End If
            TextLabel.Text = strTemp
        Loop

        ' A changed length means something was cut; ".." marks character-level cuts and "..\"
        ' marks cuts made only at path separators.
        If Len(strTemp) <> iOrgLen Then
            If bTruncatedAt280 Then
                TextLabel.Text = ".." & strTemp
            Else
                TextLabel.Text = "..\" & strTemp
            End If
        End If
    End Sub

    Private Sub ProgressMuxing_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If bClosedByBackGroundWorker Then Exit Sub
        If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Kill can throw if the process has already exited or the id no longer matches; the
            ' exception is swallowed so cancellation still goes ahead.
            Try
                Dim exProc As Process = Process.GetProcessById(ProcessId)
                exProc.Kill()
            Catch Z As Exception

            End Try
            glbCancel = True
            ' Puts back the working directory that DoWork changed.
            ChangeDirectory(strCurDir)
            Me.BackgroundWorker1.CancelAsync()
        Else
            ' Answering No keeps the form open and leaves the tool running.
            e.Cancel = True
        End If
    End Sub

    Private Sub ProgressMuxing_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        Dim PosX, PosY As Double
        If Owner IsNot Nothing Then
            ' Centres over the owner, or over the primary screen's working area when there is no
            ' owner; the coordinates go through AdjustPositionOnScreen before they are applied.
            PosX = Owner.Location.X + Owner.Width / 2 - Me.Width / 2
            PosY = Owner.Location.Y + Owner.Height / 2 - Me.Height / 2
        Else
            PosX = Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            PosY = Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AdjustPositionOnScreen(PosX, PosY)
        Me.Location = New System.Drawing.Point(CInt(PosX), CInt(PosY))

        ' Saved before the minimized branch below can replace the title.
        strFormTitle = Me.Text  'save original text for later use

        DisplayText(glbDisplayText)

        If glbWindowMinimized Then
            Me.WindowState = Windows.Forms.FormWindowState.Minimized
            Me.Text = "Muxing... "
        Else
            Me.WindowState = Windows.Forms.FormWindowState.Normal
            Me.Text = strFormTitle
        End If

        ProgressBar1.Style = ProgressBarStyle.Marquee
        ProgressBar1.MarqueeAnimationSpeed = 50
        Me.ButtonStart.Visible = True
        ' The button is shown only for the click, since PerformClick does nothing on a button that
        ' cannot be selected.
        Me.ButtonStart.PerformClick()
        Me.ButtonStart.Visible = False
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread; each non-empty line has backspace and NUL characters stripped
    ''' and is appended with CRLF, so the whole log builds up.
    ''' </summary>
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As System.Diagnostics.DataReceivedEventArgs)
        If Not [String].IsNullOrEmpty(xout.Data) Then
            glbReturnString &= xout.Data.Replace(ChrW(8), "").Replace(ChrW(0), "") & vbCrLf
        End If
    End Sub

    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    ''' <summary>
    ''' Redirects exactly one stream, stderr when bReDirectError is set and stdout otherwise, both
    ''' into OnErrorReceived; it blocks the calling thread until the process exits.
    ''' </summary>
    Private Sub RunInBackground(ByVal exe As String,
                                ByVal bReDirectError As Boolean,
                                ByVal args As String)

        Dim exeProcess As New Process()
        exeProcess.StartInfo.FileName = exe
        If args <> "" Then
            exeProcess.StartInfo.Arguments = args
        End If

        exeProcess.StartInfo.UseShellExecute = False
        exeProcess.StartInfo.RedirectStandardError = bReDirectError
        exeProcess.StartInfo.RedirectStandardOutput = Not bReDirectError
        exeProcess.StartInfo.CreateNoWindow = True
        exeProcess.EnableRaisingEvents = True

        AddHandler exeProcess.Exited, AddressOf OnProcessExited

        If bReDirectError Then
            AddHandler exeProcess.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler exeProcess.OutputDataReceived, AddressOf OnErrorReceived
        End If

        exeProcess.Start()
        ' Stored right after Start so FormClosing can kill the process while this thread waits.
        ProcessId = exeProcess.Id
        If bReDirectError Then
            exeProcess.BeginErrorReadLine()
        Else
            exeProcess.BeginOutputReadLine()
        End If

        ' The parameterless wait also waits for the redirected stream to reach its end, so every
        ' line has reached OnErrorReceived before Dispose.
        exeProcess.WaitForExit()
        exeProcess.Dispose()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim strTemp As String = ""
        glbReturnString = ""
        Dim strMuxingDir As String = glbAppDataPath & "\" & "Muxing"
        strCurDir = System.Environment.CurrentDirectory
        ' If the directory cannot be entered, the tool is not run, but RunWorkerCompleted still
        ' closes the form.
        Dim bDirChanged As Boolean = ChangeDirectory(strMuxingDir)
        If Not bDirChanged Then Exit Sub

        ' The quotes keep the argument-list path in one piece when glbAppDataPath contains spaces.
        strTemp = "-arglist " & Chr(34) & glbAppDataPath & "\Encoding\MuxManBatch.txt" & Chr(34)

        RunInBackground("BatchMux.exe", True, strTemp)

        'restore current directory
        ChangeDirectory(strCurDir)

    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Set before Close so FormClosing returns without the cancel prompt.
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    Private Sub ProgressMuxing_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Minimizing hides the owner; the owner comes back only on a return to Normal after a
        ' minimize recorded here.
        If Owner IsNot Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Owner.Visible = False
            ElseIf glbWindowMinimized And (Me.WindowState = FormWindowState.Normal) Then
                glbWindowMinimized = False
                Owner.Visible = True
            End If
        End If
    End Sub
End Class

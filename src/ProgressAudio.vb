' Runs an external command-line audio tool on a background worker and shows its progress in a
' small dialog that starts the work as soon as it loads. The load handler centres the form and
' clicks a hidden start button, which launches the worker. The worker switches into the tool's
' folder, runs the process with standard output redirected, and blocks until the process exits.
' Each output line is checked for a percentage and for status phrases, added to the shared return
' string, and pushed to the UI through a marshalled update. When the worker completes, the form
' closes itself; if the user closes it instead, they are asked to confirm, and the process is
' killed and the shared cancel flag is set.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Public Class ProgressAudio

    Private Delegate Sub UpdateProgressDelegate()
    ''' <summary>
    ''' Last parsed percentage, written on the output-reading thread and read by UpdateProgress on
    ''' the UI thread.
    ''' </summary>
    Dim iProgressCounter As Integer = 0
    ''' <summary>
    ''' Id of the running child process, kept so the closing handler can look it up and kill it.
    ''' </summary>
    Dim ProcessId As Integer
    ''' <summary>
    ''' Working directory before the switch to the tool folder; it is restored after the run, on
    ''' error and on cancel.
    ''' </summary>
    Dim strCurDir As String
    Dim strFormTitle As String
    Dim strFormMessage As String
    Dim strProgressToken As String
    ''' <summary>
    ''' Set just before the completed handler closes the form, so FormClosing skips the confirmation
    ''' prompt.
    ''' </summary>
    Dim bClosedByBackGroundWorker As Boolean = False
    ''' <summary>
    ''' Once set, later resampling and decoder lines no longer overwrite the status message, so the
    ''' second-pass notice stays in the title.
    ''' </summary>
    Dim bSecondPass As Boolean = False

    ''' <summary>
    ''' Fits a path into the label. While the label is wider than the form minus 50 pixels, it drops
    ''' everything up to the first backslash; with no backslash left, it drops one character at a
    ''' time. For example, "C:\a\b\f.wav" can become "a\b\f.wav", shown as "..\a\b\f.wav".
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim iTemp As Integer
        Dim sTemp As Integer
        Dim bStarted As Boolean

        iTemp = Len(strTemp)
        bStarted = False

        TextLabel.Text = strTemp
        Do While TextLabel.Width > Me.Width - 50
            sTemp = InStr(strTemp, "\")
            If sTemp > 0 Then
                strTemp = strTemp.Substring(sTemp).Trim
            Else
                strTemp = strTemp.Substring(1).Trim
                bStarted = True
            End If
            TextLabel.Text = strTemp
        Loop
        ' A prefix is added only if something was cut; ".." replaces "..\" once characters, not
        ' whole folders, were removed.
        If Len(strTemp) <> iTemp Then
            If bStarted Then
                TextLabel.Text = ".." & strTemp
            Else
                TextLabel.Text = "..\" & strTemp
            End If
        End If
    End Sub

    Private Sub ProgressAudio_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' A user close asks first, and answering No cancels the close. Exceptions from finding or
        ' killing the process are ignored.
        If Not bClosedByBackGroundWorker Then
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Try
                    Dim procToKill As Process = Process.GetProcessById(ProcessId)
                    procToKill.Kill()
                Catch Ex As Exception
                End Try
                glbCancel = True
                ChangeDirectory(strCurDir)
                ' DoWork never checks for cancellation, so the worker ends because WaitForExit
                ' returns after the kill.
                BackgroundWorker1.CancelAsync()
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ProgressAudio_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim PosX, PosY As Double

        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        ' Centres over the owner, or on the primary screen's working area. With an owner at X=100
        ' and width 800 and this form 400 wide, PosX is 100+400-200=300.
        If Me.Owner IsNot Nothing Then
            PosX = (Me.Owner.Location.X + (Me.Owner.Width / 2)) - (Me.Width / 2)
            PosY = (Me.Owner.Location.Y + (Me.Owner.Height / 2)) - (Me.Height / 2)
        Else
            PosX = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            PosY = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        End If
        AdjustPositionOnScreen(PosX, PosY)
        Me.Location = New System.Drawing.Point(PosX, PosY)

        ' The designer title is kept so UpdateProgress can rebuild it with the current status
        ' message.
        strFormTitle = Me.Text
        strFormMessage = ""

        DisplayText(glbDisplayText)

        If glbWindowMinimized Then
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.WindowState = FormWindowState.Normal
        End If

        Me.ProgressBar1.Maximum = 100
        Me.ProgressBar1.Minimum = 0
        Me.ProgressBar1.Value = 0
        Me.ProgressBar1.Step = 1
        ProgressLabel.Text = "0%"

        Me.ProgressBar2.MarqueeAnimationSpeed = 50
        ' Shows either the percentage bar and label or the second, animated bar, depending on
        ' glbShowProgress.
        If glbShowProgress Then
            Me.ProgressBar1.Visible = True
            Me.ProgressBar2.Visible = False
            Me.ProgressLabel.Visible = True
        Else
            Me.ProgressBar1.Visible = False
            Me.ProgressBar2.Visible = True
            Me.ProgressLabel.Visible = False
        End If

        ' PerformClick raises Click only for a button that can be selected, so the button is shown
        ' briefly around the call.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False
    End Sub

    Private Sub UpdateProgress()
        ' Output events arrive on a non-UI thread; BeginInvoke re-posts this method to the UI
        ' thread without blocking the reader.
        If Me.InvokeRequired Then
            Dim x As New UpdateProgressDelegate(AddressOf UpdateProgress)
            Me.BeginInvoke(x)
        Else
            ' Clamps to the maximum so setting Value does not throw; a parsed 104 shows as 100.
            If iProgressCounter > Me.ProgressBar1.Maximum Then
                iProgressCounter = Me.ProgressBar1.Maximum
            End If
            If glbShowProgress Then
                Me.ProgressBar1.Value = iProgressCounter
                Me.ProgressLabel.Text = iProgressCounter & "%"
            Else
                ' glbShowProgress can turn False mid-run when the encoding-start line appears, so
                ' the bars are swapped here too.
                Me.ProgressBar1.Visible = False
                Me.ProgressBar2.Visible = True
                Me.ProgressLabel.Visible = False
            End If

            If glbWindowMinimized Then
                If glbShowProgress Then
                    Me.Text = "Working... " & Me.ProgressLabel.Text
                Else
                    Me.Text = "Working... "
                End If
            Else
                Me.Text = strFormTitle & " " & strFormMessage

            End If

            Me.ProgressBar1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Handles each redirected line; RunInBackground attaches it to whichever stream it redirects.
    ''' </summary>
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As DataReceivedEventArgs)

        Dim strTemp As String
        If Not String.IsNullOrEmpty(xout.Data) Then

            strTemp = xout.Data.Replace(ChrW(8), "").Replace(Chr(0), "")
            If strTemp.StartsWith(strProgressToken) Then
                ' Takes the text from character 9, just after the 8-character token, up to the "%"
                ' sign. For "process: 42%", Mid(s, 9, 3) gives " 42", and Val gives 42.
                iProgressCounter = Val(Mid(strTemp, 9, InStr(strTemp, "%") - 9))
            Else
                ' Status phrases set the message shown in the title bar; the encoding-start line
                ' also switches to the animated bar.
                If strTemp.Contains("Starting 2nd pass") Then
                    strFormMessage = "2nd Pass Needed..."
                    bSecondPass = True
                ElseIf strTemp.StartsWith("Surcode encoding") Then
                    strFormMessage = "DTS Encoding Started..."
                    glbShowProgress = False
                ElseIf strTemp.StartsWith("Resampling") Then
                    If Not bSecondPass Then
                        strFormMessage = "Resampling Started..."
                    End If
                ElseIf strTemp.Contains("Decoding with ArcSoft DTS Decoder") Then
                    If Not bSecondPass Then
                        strFormMessage = "ArcSoft DTS Decoder Started..."
                    End If
                ElseIf strTemp.Contains("Decoding with libDcaDec DTS Decoder") Then
                    If Not bSecondPass Then
                        strFormMessage = "dcadec DTS Decoder Started..."
                    End If
                ElseIf strTemp.Contains("Decoding with libav/ffmpeg") Then
                    If Not bSecondPass Then
                        strFormMessage = "libav Decoder Started..."
                    End If
                End If
            End If

            'Progress info is not printed in debug console
            If Not (strTemp.StartsWith("process:") Or strTemp.StartsWith("analyze:")) Then
                glbReturnString = glbReturnString & strTemp & vbCrLf
                DebugPrint("Eac3to --> " & strTemp)
            End If

            ' The UI is refreshed after every non-empty line, including status lines that change
            ' no percentage.
            UpdateProgress()
        End If

    End Sub

    Private Sub OnProcessExited(ByVal sender As Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Starts the process with no shell or window, redirects either stderr or stdout, and routes
    ''' that stream to OnErrorReceived.
    ''' </summary>
    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim Proc As New Process

        Proc.StartInfo.FileName = exe
        If args <> "" Then
            Proc.StartInfo.Arguments = args
        End If
        Proc.StartInfo.UseShellExecute = False
        Proc.StartInfo.RedirectStandardError = bReDirectError
        Proc.StartInfo.RedirectStandardOutput = Not bReDirectError
        Proc.StartInfo.CreateNoWindow = True
        Proc.EnableRaisingEvents = True
        AddHandler Proc.Exited, AddressOf OnProcessExited
        If bReDirectError Then
            AddHandler Proc.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler Proc.OutputDataReceived, AddressOf OnErrorReceived
        End If
        Proc.Start()
        ' The id is stored right after Start so a user close can kill the process while this
        ' thread waits.
        ProcessId = Proc.Id
        ' Async reading can begin only after Start; the parameterless WaitForExit also waits for
        ' the redirected output to finish.
        If bReDirectError Then
            Proc.BeginErrorReadLine()
        Else
            Proc.BeginOutputReadLine()
        End If
        Proc.WaitForExit()
        Proc.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Dim strParm As String = ""
        Dim Eac3toFolder As String
        Dim bChangedDir As Boolean

        glbReturnString = ""
        ' Chooses the prefix that marks progress lines, which OnErrorReceived parses and keeps out
        ' of the log.
        If glbShowProcess Then
            strProgressToken = "process:"
        Else
            strProgressToken = "analyze:"
        End If

        Eac3toFolder = glbAppDataPath & "\Eac3to"
        strCurDir = System.Environment.CurrentDirectory
        ' The tool is launched by bare file name, so the working directory must be its folder; if
        ' the change fails, nothing runs and the form simply closes.
        bChangedDir = ChangeDirectory(Eac3toFolder)

        If bChangedDir = False Then
            Exit Sub
        End If

        strParm = glbArgumentString

        DebugPrint("Eac3to --> " & strParm)
        RunInBackground("eac3to.exe", False, strParm)

        ChangeDirectory(strCurDir)

    End Sub


    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' An exception thrown in DoWork arrives here; the directory is restored, since DoWork may
        ' have stopped before restoring it.
        If e.Error IsNot Nothing Then
            ChangeDirectory(strCurDir)
            glbReturnString = glbReturnString & e.Error.Message & vbCrLf
            DebugPrint("Eac3to --> " & e.Error.Message)
            MsgBox(e.Error.Message, MsgBoxStyle.Critical)
        End If
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Minimizing hides the owner and its owner; restoring to Normal shows them again.
    ''' glbWindowMinimized is also read by Load, so later dialogs open minimized.
    ''' </summary>
    Private Sub ProgressAudio_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.Owner IsNot Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If Me.Owner.Owner IsNot Nothing Then
                    Me.Owner.Owner.Visible = False
                End If
            Else
                If glbWindowMinimized And Me.WindowState = FormWindowState.Normal Then
                    glbWindowMinimized = False
                    Me.Owner.Visible = True
                    If Me.Owner.Owner IsNot Nothing Then
                        Me.Owner.Owner.Visible = True
                    End If
                End If
            End If
        End If
    End Sub


End Class

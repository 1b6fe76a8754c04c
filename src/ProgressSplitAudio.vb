''' <summary>
''' A progress dialog that runs eac3to.exe once for each input/output file pair on a
''' BackgroundWorker and turns its output lines into either a percentage bar or a marquee bar. Load
''' places the form, sets up both bars and clicks the hidden start button, which starts the worker.
''' DoWork builds the arguments for each file and blocks in RunInBackground until that process
''' exits. Meanwhile OnErrorReceived runs on the process reader thread, updates the shared counters
''' and messages, and marshals the display through UpdateProgress. A close started by the user asks
''' for confirmation, kills the running process and sets glbCancel so no further file is started.
''' </summary>
Public Class ProgressSplitAudio

    ''' <summary>
    ''' Overall percentage shown, built as iProgressBase plus the current file's percent scaled by
    ''' iProgressMultiplier; e.g. with 3 files the base is 33 after the first, and "process: 50%" in
    ''' the second gives 33 + CInt(50 * 0.333) = 50.
    ''' </summary>
    Dim iProgressCounter As Integer = 0
    Dim iProgressMultiplier As Double = 1
    Dim iProgressBase As Integer = 0
    ''' <summary>
    ''' Id of the eac3to process currently running, so FormClosing can kill it.
    ''' </summary>
    Dim ProcessId As Integer
    Dim strCurDir As String
    Dim strFormTitle As String
    Dim strFormMessage As String
    Dim strProgressToken As String
    ''' <summary>
    ''' Set before the worker's own Close so that close skips the confirmation prompt.
    ''' </summary>
    Dim bClosedByBackGroundWorker As Boolean = False
    ''' <summary>
    ''' Once a second pass has been reported, later "Resampling" lines no longer replace the
    ''' message.
    ''' </summary>
    Dim bSecondPass As Boolean = False

    Private Delegate Sub DisplayTextDelegate(ByVal strTemp As String)
    ''' <summary>
    ''' Shortens a path until the label fits the form less 50 pixels, dropping one leading folder at
    ''' a time. For example, "C:\a\b\out.wav" becomes "a\b\out.wav", shown as "..\a\b\out.wav". When
    ''' no backslash is left, it drops single characters and prefixes ".." instead.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        If Me.InvokeRequired Then
            ' DoWork calls this from the worker thread, so the call is re-posted to the UI thread.
            Me.BeginInvoke(New DisplayTextDelegate(AddressOf DisplayText), New Object() {strTemp})
        Else
            Dim iFullLen As Integer = Len(strTemp)
            Dim bHasDotsNow As Boolean = False
            Dim iPos As Integer

            TextLabel.Text = strTemp

            ' The label width is checked again after each change of its text.
            While TextLabel.Width > (Me.Width - 50)
                iPos = InStr(strTemp, "\")
                If iPos > 0 Then
                    strTemp = strTemp.Substring(iPos).Trim
                Else
                    strTemp = strTemp.Substring(1).Trim
                    bHasDotsNow = True
                End If
                TextLabel.Text = strTemp
            End While

            ' A prefix is added only when something was actually cut off.
            If Len(strTemp) <> iFullLen Then
                If bHasDotsNow = True Then
                    TextLabel.Text = ".." + strTemp
                Else
                    TextLabel.Text = "..\" + strTemp
                End If
            End If

        End If
    End Sub

    Private Sub ProgressSplitAudio_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only closes started by the user are questioned; the worker's own close passes straight
        ' through.
        If bClosedByBackGroundWorker = False Then
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No Then
                e.Cancel = True
            Else
                Dim parentProcess As System.Diagnostics.Process
                Try
                    ' Errors are swallowed, so a process that has already exited does not stop the
                    ' cancel.
                    parentProcess = System.Diagnostics.Process.GetProcessById(ProcessId)
                    parentProcess.Kill()
                Catch ex As Exception
                End Try

                ' DoWork checks this flag before each file, so the loop ends after the killed run
                ' returns.
                glbCancel = True
                ' Restores the working directory that DoWork switched to the eac3to folder.
                ChangeDirectory(strCurDir)
                Me.BackgroundWorker1.CancelAsync()
            End If
        End If
    End Sub

    Private Sub ProgressSplitAudio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = SystemFonts.MessageBoxFont
        Dim dOwnerLeft, dOwnerTop As Double
        ' Centres the form over its owner, or over the primary screen's working area when there is
        ' no owner.
        If (Me.Owner Is Nothing) Then
            dOwnerLeft = Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            dOwnerTop = Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        Else
            dOwnerLeft = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            dOwnerTop = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        End If
        AdjustPositionOnScreen(dOwnerLeft, dOwnerTop)
        Me.Location = New Point(dOwnerLeft, dOwnerTop)


        strFormTitle = Me.Text
        strFormMessage = ""
        ' only display the last part of the file name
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
        Me.ProgressLabel.Text = "0%"

        Me.ProgressBar2.MarqueeAnimationSpeed = 50

        ' glbShowProgress picks the determinate bar with a percent label, or the marquee bar
        ' without one.
        If glbShowProgress Then
            Me.ProgressBar1.Visible = True
            Me.ProgressBar2.Visible = False
            Me.ProgressLabel.Visible = True
        Else
            Me.ProgressBar1.Visible = False
            Me.ProgressBar2.Visible = True
            Me.ProgressLabel.Visible = False
        End If

        ' PerformClick raises Click only when the button can be selected, so it is shown for the
        ' call and hidden again.
        Me.ButtonStart.Visible = True
        Me.ButtonStart.PerformClick()
        Me.ButtonStart.Visible = False

    End Sub

    Private Delegate Sub UpdateProgressDelegate()
    Private Sub UpdateProgress()
        If Me.InvokeRequired Then
            'invoke our delegate
            Me.BeginInvoke(New UpdateProgressDelegate(AddressOf UpdateProgress))
        Else
            ' Clamped because ProgressBar.Value throws above Maximum, and the base plus the
            ' rounded share can pass 100.
            If iProgressCounter > ProgressBar1.Maximum Then iProgressCounter = ProgressBar1.Maximum
            If glbShowProgress Then
                ProgressBar1.Value = iProgressCounter
                ProgressLabel.Text = iProgressCounter & "%"
            Else
                ' Switches to the marquee when glbShowProgress is turned off during a run, as the
                ' "Surcode encoding" line does.
                ProgressBar1.Visible = False
                ProgressBar2.Visible = True
                ProgressLabel.Visible = False
            End If

            ' While minimized, the title carries the progress, since the form itself is not
            ' visible.
            If glbWindowMinimized Then
                If glbShowProgress Then
                    Me.Text = "Splitting... " + ProgressLabel.Text
                Else
                    Me.Text = "Splitting... "
                End If
            Else
                Me.Text = strFormTitle & " " & strFormMessage
            End If
            ProgressBar1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Handles each redirected output line; both redirect modes of RunInBackground route here.
    ''' </summary>
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As DataReceivedEventArgs)
        If Not String.IsNullOrEmpty(xout.Data) Then
            ' Backspace and null characters are removed so that the prefix and "%" checks see
            ' plain text.
            Dim strTemp11 As String = xout.Data.Replace(vbBack, "").Replace(vbNullChar, "")
            If strTemp11.StartsWith(strProgressToken) Then
                ' Both tokens are 8 characters long, so Mid from position 9 up to the "%" yields
                ' the number; e.g. "process: 42%" gives " 42", Val 42.
                iProgressCounter = iProgressBase + CInt(Val(Mid(strTemp11, 9, (InStr(strTemp11, "%") - 9))) * iProgressMultiplier)
            ElseIf strTemp11.StartsWith("Starting 2nd pass") Then
                strFormMessage = "2nd Pass Needed..."
                bSecondPass = True
            ElseIf strTemp11.StartsWith("Surcode encoding") Then
                strFormMessage = "DTS Encoding Started..."
                glbShowProgress = False
            ElseIf strTemp11.StartsWith("Resampling") Then
                If bSecondPass = False Then
                    strFormMessage = "Resampling Started..."
                End If
            End If

            ' Collects the output text so DoWork can test whether the run reported success.
            glbReturnString = glbReturnString + strTemp11 + vbNewLine
            DebugPrint("Eac3to Split Audio --> " + strTemp11)
            UpdateProgress()

        End If
    End Sub

    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' bReDirectError chooses whether stderr or stdout is read; the other stream is not redirected.
    ''' </summary>
    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim proc As New System.Diagnostics.Process
        proc.StartInfo.FileName = exe
        If args <> "" Then proc.StartInfo.Arguments = args

        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.RedirectStandardError = bReDirectError
        proc.StartInfo.RedirectStandardOutput = Not (bReDirectError)

        proc.StartInfo.CreateNoWindow = True
        proc.EnableRaisingEvents = True
        AddHandler proc.Exited, AddressOf OnProcessExited
        If bReDirectError = True Then
            AddHandler proc.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler proc.OutputDataReceived, AddressOf OnErrorReceived
        End If

        ' run the process
        proc.Start()

        ' Stored before reading starts, so a cancel during the run can find the process.
        ProcessId = proc.Id

        ' start async read
        If bReDirectError = True Then
            proc.BeginErrorReadLine()
        Else
            proc.BeginOutputReadLine()
        End If

        ' wait for exit
        proc.WaitForExit()
        proc.Dispose()
    End Sub

    ''' <summary>
    ''' Starts the worker; RunWorkerAsync throws if the worker is already busy.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        Me.BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        glbReturnString = ""

        ' Picks which eac3to progress prefix OnErrorReceived treats as a percentage.
        If glbShowProcess Then
            strProgressToken = "process:"
        Else
            strProgressToken = "analyze:"
        End If

        ' eac3to is run from its own folder; if changing there fails, the worker ends and the form
        ' closes.
        Dim strEac3toDir As String = glbAppDataPath & "\Eac3to"
        strCurDir = Environment.CurrentDirectory
        Dim bSuccess As Boolean = ChangeDirectory(strEac3toDir)
        If bSuccess = False Then
            Exit Sub
        End If

        ' Inputs and outputs are parallel newline-separated lists matched by index.
        Dim strInputFile() As String = Split(glbNameOfInputFile, vbNewLine)
        Dim strOutputFile() As String = Split(glbNameOfOutputFile, vbNewLine)
        ' Holds the index of the last file, so -1 (no non-blank entries) skips the loop.
        Dim iNumFiles As Integer = -1

        For iTemp1 As Integer = 0 To UBound(strInputFile)
            If Trim(strInputFile(iTemp1)) <> "" Then
                iNumFiles += 1
            End If
        Next

        For iTemp1 As Integer = 0 To iNumFiles
            If glbCancel Then Exit For
            ' Builds e.g. "in.dts" 1: "out.wav" -progressnumbers, with -simple added when
            ' glbStandardWav is set.
            Dim strArguments As String = """" + strInputFile(iTemp1) + """ 1: """ + strOutputFile(iTemp1) + """"
            If glbStandardWav Then
                strArguments = strArguments + " -simple"
            End If
            strArguments = strArguments + " -progressnumbers"
            ' Each file gets an equal share of 100%; e.g. 4 files give 0.25.
            iProgressMultiplier = 1 / (iNumFiles + 1)
            DisplayText(strOutputFile(iTemp1))
            DebugPrint("Eac3to Split Audio --> " + strArguments)
            glbReturnString = ""
            RunInBackground("eac3to.exe", False, strArguments)
            ' Moves the base to the end of this file's share; e.g. after the 2nd of 4 files,
            ' Round(100 * 0.25 * 2) = 50.
            iProgressBase = CInt(Round(100 * iProgressMultiplier * (iTemp1 + 1)))

            ' Each file's log and its input are deleted whether or not the run succeeded.
            DeleteLogFile(strOutputFile(iTemp1))
            DeleteFile(strInputFile(iTemp1))

            ' A run counts as processed only when its output contained eac3to's timing line.
            If glbReturnString.Contains("eac3to processing took") Then
                glbFilesProcessed += 1
            End If
        Next

        ChangeDirectory(strCurDir)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Marks the close as coming from the worker so FormClosing does not prompt.
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub


    Private Sub ProgressSplitAudio_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Hides the owner and its owner while this form is minimized, and shows them again when it
        ' returns to Normal.
        If Not Me.Owner Is Nothing Then
            If (Me.WindowState = FormWindowState.Minimized) Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If Not Me.Owner.Owner Is Nothing Then Me.Owner.Owner.Visible = False
            ElseIf (glbWindowMinimized And Me.WindowState = FormWindowState.Normal) Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If Not Me.Owner.Owner Is Nothing Then Me.Owner.Owner.Visible = True
            End If
        End If
    End Sub
End Class

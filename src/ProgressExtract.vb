''' <summary>
''' Runs mkvextract.exe with glbArgumentString on a background worker, from the Muxing folder under
''' glbAppDataPath, and shows its percentage in a progress dialog. Load positions the form and
''' clicks the hidden start button. DoWork then changes directory, and RunInBackground starts the
''' hidden process, stores its id and blocks until it exits. Meanwhile OnErrorReceived turns each
''' redirected output line into progress or collected error text, and UpdateProgress moves the value
''' to the bar on the UI thread. RunWorkerCompleted closes the form with bClosedByBackGroundWorker
''' set, so only a user close asks for confirmation; a confirmed user close kills the process by
''' ProcessId and restores the working directory.
''' </summary>
Public Class ProgressExtract
    Private iProgressCounter As Integer = 0
    ''' <summary>
    ''' Id of the running child process, written by RunInBackground and read by FormClosing to kill
    ''' it.
    ''' </summary>
    Private ProcessId As Integer
    ' Delegate and update method are for handling updates to the
    ' dialog box from the backgroundworker thread
    Private Delegate Sub UpdateProgressDelegate()
    ''' <summary>
    ''' Working directory saved before the switch to the Muxing folder; it is restored after the run
    ''' or on cancel.
    ''' </summary>
    Private strCurDir As String
    Private strFormTitle As String
    Private bClosedByBackGroundWorker As Boolean = False

    ''' <summary>
    ''' Cuts the path from the left as in the download dialog: whole folders first, then single
    ''' characters. It prefixes "..\" or ".." only when something was cut.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim iTemp As Integer = Len(strTemp)
        Dim bLongFilename As Boolean = False
        TextLabel.Text = strTemp
        ' truncate strTemp if too big
        Do While (TextLabel.Width > (Me.Width - 50))
            Dim i As Integer = InStr(strTemp, "\")
            If i > 0 Then
                strTemp = Trim(strTemp.Substring(i))
            Else
                strTemp = Trim(strTemp.Substring(1))
                bLongFilename = True
            End If
            TextLabel.Text = strTemp
        Loop
        ' add .. if path was truncated
        If Len(strTemp) <> iTemp Then
            If bLongFilename Then
                TextLabel.Text = ".." + strTemp
            Else
                TextLabel.Text = "..\" + strTemp
            End If
        End If
    End Sub

    ''' <summary>
    ''' Killing mkvextract lets WaitForExit in the worker return, so the worker can finish. Errors
    ''' from a process that has already exited, or was never started, are ignored.
    ''' </summary>
    Private Sub ProgressExtract_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not bClosedByBackGroundWorker Then
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Try
                    Dim p As Process = Process.GetProcessById(ProcessId)
                    p.Kill()
                Catch ex As Exception
                End Try
                glbCancel = True
                ChangeDirectory(strCurDir)
                BackgroundWorker1.CancelAsync()
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ProgressExtract_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' reset the font in case it got messed up in the designer
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont()

        ' position the form
        Dim posX As Double
        Dim posY As Double

        If Me.Owner IsNot Nothing Then
            posX = (Me.Owner.Location.X + Me.Owner.Width / 2) - Me.Width / 2
            posY = (Me.Owner.Location.Y + Me.Owner.Height / 2) - Me.Height / 2
        Else
            posX = (Screen.PrimaryScreen.WorkingArea.Width / 2) - Me.Width / 2
            posY = (Screen.PrimaryScreen.WorkingArea.Height / 2) - Me.Height / 2
        End If

        AdjustPositionOnScreen(posX, posY)
        ' The Doubles are narrowed to Integer implicitly here.
        Me.Location = New Point(posX, posY)

        strFormTitle = Me.Text

        DisplayText(glbDisplayText)

        If glbWindowMinimized Then
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.WindowState = FormWindowState.Normal
        End If

        ProgressBar1.Maximum = 100
        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        ProgressBar1.Step = 1
        ProgressLabel.Text = "0%"

        ' The button is shown only for PerformClick, which ignores a button that can't be
        ' selected; the click starts the worker at load.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False
    End Sub

    Private Sub UpdateProgress()
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.InvokeRequired Then
            Dim d As New UpdateProgressDelegate(AddressOf UpdateProgress)
            Me.BeginInvoke(d, New Object() {})
        Else
            ' ProgressBar.Value throws when set above Maximum, so a parsed value over 100 is
            ' clamped first.
            If iProgressCounter > ProgressBar1.Maximum Then iProgressCounter = ProgressBar1.Maximum
            ProgressBar1.Value = iProgressCounter
            ProgressLabel.Text = iProgressCounter & "%"
            If glbWindowMinimized Then
                Me.Text = "Working... " + ProgressLabel.Text
            Else
                Me.Text = strFormTitle
            End If
            ' Forces an immediate repaint, so the new value appears without waiting for the next
            ' paint cycle.
            ProgressBar1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Handles each redirected line from mkvextract. For a line like "Progress: 45%", the text from
    ''' the 10th character up to the '%' is " 45", and Val reads it as 45. Other lines go to the
    ''' debug log. Any line containing "Error:" is also appended to glbReturnString for the caller.
    ''' </summary>
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As System.Diagnostics.DataReceivedEventArgs)
        If (Not String.IsNullOrEmpty(xout.Data)) Then
            If xout.Data.StartsWith("Progress:") Then
                iProgressCounter = Val(Mid(xout.Data, 10, InStr(xout.Data, "%") - 10))
            Else
                DebugPrint("MKVExtract --> " & xout.Data)
            End If
            If xout.Data.Contains("Error:") Then
                glbReturnString += xout.Data + vbNewLine
            End If
            UpdateProgress()
        End If
    End Sub

    ''' <summary>
    ''' Left empty; completion is detected by WaitForExit in RunInBackground, not by this event.
    ''' </summary>
    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Starts exe hidden with either stderr or stdout redirected, never both, and routes that one
    ''' stream to OnErrorReceived. Handlers are attached before Start, and the asynchronous read
    ''' begins after Start. WaitForExit without a timeout also waits until the redirected stream is
    ''' fully read, so every line is handled before the process is disposed.
    ''' </summary>
    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim process_hidden As New Process
        process_hidden.StartInfo.FileName = exe
        If args <> "" Then
            process_hidden.StartInfo.Arguments = args
        End If
        process_hidden.StartInfo.UseShellExecute = False
        process_hidden.StartInfo.RedirectStandardError = bReDirectError
        process_hidden.StartInfo.RedirectStandardOutput = Not bReDirectError
        process_hidden.StartInfo.CreateNoWindow = True
        process_hidden.EnableRaisingEvents = True
        AddHandler process_hidden.Exited, AddressOf OnProcessExited
        If bReDirectError Then
            AddHandler process_hidden.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler process_hidden.OutputDataReceived, AddressOf OnErrorReceived
        End If
        process_hidden.Start()
        ' Stored at once so that a cancel during the run can find the process.
        ProcessId = process_hidden.Id
        If bReDirectError Then
            process_hidden.BeginErrorReadLine()
        Else
            process_hidden.BeginOutputReadLine()
        End If
        process_hidden.WaitForExit()
        process_hidden.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        ' Start the asynchronous operation.
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim strMuxingDir As String
        ' Cleared so that only errors from this run are collected.
        glbReturnString = ""

        strMuxingDir = glbAppDataPath + "\Muxing"
        strCurDir = System.Environment.CurrentDirectory
        ' If the Muxing folder can't be entered, the worker ends at once and RunWorkerCompleted
        ' still closes the form.
        If Not ChangeDirectory(strMuxingDir) Then Exit Sub

        DebugPrint("MKVExtract --> " & glbArgumentString)

        ' False redirects standard output, where this tool's progress lines are read.
        RunInBackground("mkvextract.exe", False, glbArgumentString)

        ChangeDirectory(strCurDir)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unlike the other dialogs, only the direct owner is hidden or shown here.
    ''' </summary>
    Private Sub ProgressExtract_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Owner IsNot Nothing Then
            If WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Owner.Visible = False
            ElseIf glbWindowMinimized And WindowState = FormWindowState.Normal Then
                glbWindowMinimized = False
                Owner.Visible = True
            End If
        End If
    End Sub
End Class

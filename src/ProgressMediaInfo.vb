''' <summary>
''' Runs MediaInfo.exe as a hidden child process on a BackgroundWorker behind a marquee progress
''' dialog, collecting the tool's text into glbReturnString. DoWork switches the working directory
''' to the MediaInfo folder under glbAppDataPath, calls RunInBackground with glbArgumentString, and
''' then switches back. RunInBackground records the child's id in ProcessId and blocks until the
''' child exits. If the user closes the window first, FormClosing kills that process and restores
''' the directory saved in strCurDir. Text fitting, auto-start through the hidden button, and hiding
''' owners on minimize are handled within this form.
''' </summary>
Public Class ProgressMediaInfo

    Dim strFormTitle As String
    ''' <summary>
    ''' Id of the running child; RunInBackground writes it on the worker thread and FormClosing
    ''' reads it to kill the child.
    ''' </summary>
    Dim ProcessId As Integer
    ''' <summary>
    ''' Working directory before DoWork's switch; both DoWork and FormClosing restore it.
    ''' </summary>
    Dim strCurDir As String

    Private Sub DisplayText(ByVal strTemp As String)

        Dim intFullLen As Integer
        Dim strDot As Boolean = False

        intFullLen = Len(strTemp)

        TextLabel.Text = strTemp
        ' Each pass removes the text up to and including the first backslash, or one character
        ' when none is left, until the label fits within the form width less 50.
        Do While TextLabel.Width > (Me.Width - 50)
            Dim intPos As Integer = InStr(strTemp, "\")

            If intPos > 0 Then
                strTemp = (strTemp.Substring(intPos)).Trim
            Else
                strTemp = (strTemp.Substring(1).Trim)
                strDot = True
            End If
            TextLabel.Text = strTemp
        Loop

        ' Any shortening adds a prefix: C:\Tools\x.mkv cut to Tools\x.mkv shows as ..\Tools\x.mkv,
        ' while a cut inside a name gets only "..".
        If (Len(strTemp) <> intFullLen) Then
            If strDot Then
                TextLabel.Text = ".." + strTemp
            Else
                TextLabel.Text = "..\" + strTemp
            End If
        End If
    End Sub

    Dim bClosedByBackGroundWorker As Boolean = False
    Private Sub ProgressMediaInfo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If bClosedByBackGroundWorker = False Then
            If MsgBox("Are you sure to cancel the complete process?", vbYesNo) = MsgBoxResult.Yes Then
                ' If the child has already exited, GetProcessById throws and the exception is
                ' ignored, so cancellation still proceeds.
                Try
                    Dim _Proc As Process = Process.GetProcessById(ProcessId)
                    _Proc.Kill()

                Catch ex As Exception

                End Try
                glbCancel = True
                AudioToolBox.ChangeDirectory(strCurDir)
                BackgroundWorker1.CancelAsync()
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ProgressMediaInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strFormTitle = Me.Text

        DisplayText(glbDisplayText)

        If glbWindowMinimized Then
            Me.WindowState = FormWindowState.Minimized
            Me.Text = "Working... "
        Else
            Me.WindowState = FormWindowState.Normal
            Me.Text = strFormTitle
        End If
        Me.ProgressBar1.Style = ProgressBarStyle.Marquee
        Me.ProgressBar1.MarqueeAnimationSpeed = 50

        Me.ButtonStart.Visible = True
        ' PerformClick raises Click only on a visible, enabled button, so the button is shown just
        ' for the call.
        Me.ButtonStart.PerformClick()
        Me.ButtonStart.Visible = False

    End Sub


    Private Sub OnErrorReceived(ByVal sender As System.Object, ByVal xout As System.Diagnostics.DataReceivedEventArgs)
        'string is passed into the DataReceivedEventArgs.Data
        If (Not String.IsNullOrEmpty(xout.Data)) Then
            ' Called on a thread-pool thread once per received line. Backspace and NUL characters
            ' are removed, each nonempty line is appended with CRLF, and empty lines are skipped.
            glbReturnString = glbReturnString & xout.Data.Replace(vbBack, "").Replace(Chr(0), "") & vbCrLf
        End If
    End Sub
    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)

        Dim BTP_PROC As New Process()

        BTP_PROC.StartInfo.FileName = exe ' Give the E-xecutable FileName to os
        If args <> "" Then BTP_PROC.StartInfo.Arguments = args
        ' Stream redirection requires UseShellExecute to be False.
        BTP_PROC.StartInfo.UseShellExecute = False  ' We are not use the Shell (Check runas requirements)
        ' Only one stream is redirected: stderr when bReDirectError is True, otherwise stdout.
        ' Both feed the same OnErrorReceived handler.
        BTP_PROC.StartInfo.RedirectStandardError = bReDirectError
        BTP_PROC.StartInfo.RedirectStandardOutput = Not bReDirectError
        BTP_PROC.StartInfo.CreateNoWindow = True ' Dont create a console window
        BTP_PROC.EnableRaisingEvents = True
        AddHandler BTP_PROC.Exited, AddressOf OnProcessExited 'The event Exited is raised When Process Ends
        If bReDirectError Then
            AddHandler BTP_PROC.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler BTP_PROC.OutputDataReceived, AddressOf OnErrorReceived
        End If
        BTP_PROC.Start() 'Start the Process
        ' Stored right after Start so that a cancel from the UI thread can find and kill the
        ' child.
        ProcessId = BTP_PROC.Id
        If bReDirectError Then
            ' Asynchronous reading may begin only after Start. WaitForExit without a timeout also
            ' waits for the redirected stream to reach its end, so glbReturnString is complete
            ' once it returns.
            BTP_PROC.BeginErrorReadLine()
        Else
            BTP_PROC.BeginOutputReadLine()
        End If
        BTP_PROC.WaitForExit()
        BTP_PROC.Dispose()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        Me.BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Dim strReturn As String = "" 'will contain true/false
        'strInputFileName, strArgument are already supplied
        glbReturnString = "" 'will contain output/error from the Command Line tool

        Dim strCurDir1 As String = glbAppDataPath + "\MediaInfo"
        ' Saved before the switch so the original directory can be restored even if the run is
        ' cancelled.
        strCurDir = Environment.CurrentDirectory

        ' If the switch fails, the tool is not run and glbReturnString stays empty.
        Dim bReturn As Boolean = AudioToolBox.ChangeDirectory(strCurDir1)
        If bReturn = False Then
            Exit Sub
        End If

        RunInBackground("MediaInfo.exe", True, glbArgumentString)

        AudioToolBox.ChangeDirectory(strCurDir)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        bClosedByBackGroundWorker = True

        Me.Close()
    End Sub

    Private Sub ProgressMediaInfo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If Not (Me.Owner Is Nothing) Then
            If (Me.WindowState = FormWindowState.Minimized) Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If Not (Me.Owner.Owner() Is Nothing) Then
                    Me.Owner.Owner.Visible = False
                End If
            ElseIf (glbWindowMinimized And Me.WindowState = FormWindowState.Normal) Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If Not (Me.Owner.Owner() Is Nothing) Then
                    Me.Owner.Owner.Visible = True
                End If
            End If
        End If

    End Sub

End Class

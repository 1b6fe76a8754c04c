' Shows a progress window that runs aften.exe from the Eac3to folder under glbAppDataPath on a
' BackgroundWorker and closes itself when the worker completes. Load clicks the hidden start
' button, which starts the worker. DoWork switches the current directory, runs the process until
' it exits, and switches back. Redirected output lines are collected into glbReturnString. Closing
' the window by hand asks for confirmation and, on Yes, kills the process through the saved
' ProcessId.
Imports System.ComponentModel
Imports System.Windows.Forms.Timer
Imports System.IO

Public Class ProgressAften
    Dim iProgressCounter As Integer = 0  'to progress if necessary.
    Dim ProcessId As Integer
    Dim strCurDir As String
    Dim strFormTitle As String
    Dim bClosedByBackGroundWorker As Boolean = False
    ''' <summary>
    ''' Fits a path into the label, 50 pixels narrower than the form, by cutting whole leading
    ''' segments through each backslash. For example "C:\a\b.ac3" becomes "a\b.ac3", shown as
    ''' "..\a\b.ac3". When no backslash is left, it drops one character at a time instead. The loop
    ''' relies on the label's width following its text.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim iOrginalLength As Integer = Len(strTemp)
        Dim bAddedSlash As Boolean = False

        Me.TextLabel.Text = strTemp
        While Me.TextLabel.Width > Me.Width - 50

            Dim iPosition As Integer = InStr(strTemp, "\")

            If iPosition > 0 Then
                ' InStr is 1-based, so Substring(iPosition) starts just after the backslash.
                strTemp = strTemp.Substring(iPosition).Trim
            Else
                strTemp = strTemp.Substring(1).Trim
                bAddedSlash = True
            End If
            Me.TextLabel.Text = strTemp
        End While

        If Len(strTemp) <> iOrginalLength Then
            ' After cutting single characters the text may not begin at a segment, so only ".." is
            ' added.
            If bAddedSlash = True Then
                Me.TextLabel.Text = ".." + strTemp
            Else
                Me.TextLabel.Text = "..\" + strTemp
            End If
        End If

    End Sub

    Private Sub ProgressAften_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' A close that follows worker completion skips the prompt; any other close asks the user
        ' first.
        If bClosedByBackGroundWorker = False Then
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) = Microsoft.VisualBasic.MsgBoxResult.Yes Then
                Try
                    ' Errors are ignored, such as when the process has already exited.
                    Dim myProcess As Process = Process.GetProcessById(ProcessId)
                    myProcess.Kill()
                Catch ex As Exception

                End Try
                glbCancel = True
                ' Restores the directory changed in DoWork without waiting for the worker to
                ' finish.
                AudioToolBox.ChangeDirectory(strCurDir)
                BackgroundWorker1.CancelAsync()
            Else
                ' Answering No keeps the form open and the process running.
                e.Cancel = True
            End If
        End If

    End Sub
    Private Sub ProgressAften_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strFormTitle = Me.Text
        Me.DisplayText(glbDisplayText)

        ' A minimized state recorded by an earlier window carries over to this one.
        If glbWindowMinimized = True Then
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.WindowState = FormWindowState.Normal
        End If
        Me.ProgressBar1.Style = ProgressBarStyle.Marquee
        Me.ProgressBar1.MarqueeAnimationSpeed = 50
        Me.ButtonStart.Visible = True
        ' PerformClick only raises Click on a control that can be selected, so the button is
        ' briefly made visible.
        Me.ButtonStart.PerformClick()
        Me.ButtonStart.Visible = False

    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread once per output line. A null Data marks the end of the stream.
    ''' </summary>
    Private Sub OnErrorReceived(sender As Object, xout As DataReceivedEventArgs)
        If Not (String.IsNullOrEmpty(xout.Data)) Then
            glbReturnString = glbReturnString + xout.Data + vbNewLine
        End If
    End Sub

    Private Sub OnProcessExited(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Redirects exactly one stream, chosen by bReDirectError, to OnErrorReceived. The call blocks
    ''' until the process exits, so it belongs on the worker thread.
    ''' </summary>
    Private Sub RunInBackground(exe As String, bReDirectError As Boolean, args As String)
        Using ps As New Process()

        ' Redirect the error stream of the child process.
        ps.StartInfo.FileName = exe
        If args <> "" Then
            ps.StartInfo.Arguments = args
        End If

        ' Stream redirection needs UseShellExecute set to False.
        ps.StartInfo.UseShellExecute = False
        ps.StartInfo.RedirectStandardError = bReDirectError
        ps.StartInfo.RedirectStandardOutput = Not bReDirectError
        ps.StartInfo.CreateNoWindow = True

        ' Tell the Process to fire the Exited event when the underlying
        ' Windows process exits.
        ps.EnableRaisingEvents = True
        AddHandler ps.Exited, New EventHandler(AddressOf OnProcessExited)

        ' Tell the Process which event handler to call when a line of output is written by the target Process.
        If bReDirectError Then
            AddHandler ps.ErrorDataReceived, New DataReceivedEventHandler(AddressOf OnErrorReceived)
        Else
            AddHandler ps.OutputDataReceived, New DataReceivedEventHandler(AddressOf OnErrorReceived)
        End If

        ps.Start()
        ' Saved so FormClosing can kill the process from the UI thread.
        ProcessId = ps.Id
        ' Begin asynchronous reads on the error stream of the child process.
        If bReDirectError Then
            ps.BeginErrorReadLine()
        Else
            ps.BeginOutputReadLine()
        End If

        ' WaitForExit without a timeout also waits for the asynchronous reads to drain.
        ps.WaitForExit()
        End Using
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles ButtonStart.Click
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        Me.BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        glbReturnString = ""
        Dim bReturnvalue As Boolean
        Dim strAppPath As String = glbAppDataPath + "\Eac3to"

        strCurDir = System.Environment.CurrentDirectory
        bReturnvalue = AudioToolBox.ChangeDirectory(strAppPath)
        ' If the folder change fails, nothing runs, but RunWorkerCompleted still closes the form.
        If bReturnvalue = False Then
            Exit Sub
        End If
        RunInBackground("aften.exe", True, glbArgumentString)
        AudioToolBox.ChangeDirectory(strCurDir)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Set before Close so FormClosing treats this as a normal finish and skips the cancel
        ' prompt.
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Minimizing hides the owner and the owner's owner, and restoring shows them again. The
    ''' restore path is taken only if this window recorded the minimize.
    ''' </summary>
    Private Sub ProgressAften_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Me.Owner IsNot Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True

                Me.Owner.Visible = False
                If Me.Owner.Owner IsNot Nothing Then
                    Me.Owner.Owner.Visible = False
                End If
            ElseIf glbWindowMinimized = True And Me.WindowState = FormWindowState.Normal Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If Me.Owner.Owner IsNot Nothing Then
                    Me.Owner.Owner.Visible = True
                End If
            End If
        End If
    End Sub
End Class

' Shows a progress window while ImgBurn.exe runs from the glbImgBurnPath folder with
' glbArgumentString, then closes when the program exits. Load positions the form and clicks the
' hidden ButtonStart to start BackgroundWorker1. DoWork switches directory and blocks in
' RunInBackground while stderr lines collect in glbReturnString. RunWorkerCompleted marks the
' close as its own, so FormClosing prompts only on a user cancel, which kills the process by
' ProcessId.
Imports System.ComponentModel

Public Class ProgressIso
    ''' <summary>
    ''' Id of the running ImgBurn process, set right after Start and used by FormClosing to kill it.
    ''' </summary>
    Dim ProcessId As Integer
    Dim strCurDir As String
    Dim strFormTitle As String
    ''' <summary>
    ''' True only once the worker has finished; it suppresses the cancel prompt in FormClosing.
    ''' </summary>
    Dim bClosedByBackGroundWorker As Boolean = False

    ''' <summary>
    ''' Drops leading backslash-delimited folders until the label fits inside the form width less 50
    ''' pixels; for example C:\Iso\disc.iso loses C:\ first and becomes Iso\disc.iso.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)

        Dim iLen As Integer
        Dim iSearch As Integer
        Dim bDeleteFirstCharFromPath As Boolean

        iLen = Len(strTemp)
        bDeleteFirstCharFromPath = False

        TextLabel.Text = strTemp
        While TextLabel.Width > (Me.Width - 50)

            iSearch = InStr(strTemp, "\", CompareMethod.Binary)

            If iSearch > 0 Then
                strTemp = strTemp.Substring(iSearch).Trim
            Else
                ' Once no backslash remains, characters go one by one, and the .. prefix replaces
                ' ..\ to show the cut fell inside a name.
                strTemp = strTemp.Substring(1).Trim
                bDeleteFirstCharFromPath = True
            End If
            TextLabel.Text = strTemp
        End While

        If Len(strTemp) <> iLen Then
            If bDeleteFirstCharFromPath Then
                TextLabel.Text = ".." & strTemp
            Else
                TextLabel.Text = "..\" & strTemp
            End If
        End If

    End Sub

    Private Sub ProgressIso_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' A close requested by the user while ImgBurn runs must be confirmed first.
        If bClosedByBackGroundWorker = False Then

            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
                Try
                    ' Killing the process returns WaitForExit in RunInBackground, which is what
                    ' lets the worker finish; errors from an already exited process are ignored.
                    Dim localByName As Process = Process.GetProcessById(ProcessId)
                    localByName.Kill()
                Catch ex As Exception

                End Try
                glbCancel = True
                ChangeDirectory(strCurDir)
                BackgroundWorker1.CancelAsync()
            Else
                ' Declining keeps the form and ImgBurn running.
                e.Cancel = True
            End If

        End If

    End Sub


    Private Sub ProgressIso_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        Dim FormLocationX As Double
        Dim FormLocationY As Double

        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        If Me.Owner IsNot Nothing Then
            FormLocationX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            FormLocationY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            FormLocationX = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            FormLocationY = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        End If

        AdjustPositionOnScreen(FormLocationX, FormLocationY)

        Me.Location = New System.Drawing.Point(CInt(FormLocationX), CInt(FormLocationY))

        strFormTitle = Me.Text
        DisplayText(glbDisplayText)

        ' A minimized state left over in glbWindowMinimized opens this window minimized, with a
        ' short title.
        If glbWindowMinimized Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
            Me.Text = "Working... "

        Else
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
            Me.Text = strFormTitle
        End If

        ProgressBar1.Style = ProgressBarStyle.Marquee
        ProgressBar1.MarqueeAnimationSpeed = 50

        ' The button must be visible for PerformClick to raise Click, which starts the worker.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False

    End Sub

    ''' <summary>
    ''' Strips backspace and NUL characters from each non-empty line and appends it with a CRLF; it
    ''' is raised off the UI thread.
    ''' </summary>
    Private Sub OnErrorReceived(sender As Object, xout As DataReceivedEventArgs)

        If (Not String.IsNullOrEmpty(xout.Data)) Then
            glbReturnString = glbReturnString & xout.Data.Replace(Chr(8), "").Replace(Chr(0), "") & vbCrLf
        End If
    End Sub

    Private Sub OnProcessExited(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Starts exe without the shell so one stream can be redirected, routes that stream to
    ''' OnErrorReceived, and blocks the worker thread until the process exits.
    ''' </summary>
    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)

        Dim p As New Process()

        p.StartInfo.FileName = exe

        If args <> "" Then
            p.StartInfo.Arguments = args
        End If
        p.StartInfo.UseShellExecute = False

        p.StartInfo.RedirectStandardError = bReDirectError
        p.StartInfo.RedirectStandardOutput = Not bReDirectError


        p.StartInfo.CreateNoWindow = True
        p.EnableRaisingEvents = True

        AddHandler p.Exited, AddressOf OnProcessExited

        If bReDirectError Then
            AddHandler p.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler p.OutputDataReceived, AddressOf OnErrorReceived
        End If

        p.Start()
        ' The Id must be stored before WaitForExit so the UI thread can kill the process during
        ' the wait.
        ProcessId = p.Id

        If bReDirectError Then
            p.BeginErrorReadLine()
        Else
            p.BeginOutputReadLine()
        End If

        p.WaitForExit()
        ' Dispose releases the process handle once the wait returns.
        p.Dispose()

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles ButtonStart.Click
        ' CancelAsync in FormClosing throws unless cancellation support is enabled first.
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        glbReturnString = ""

        Dim bExists As Boolean
        Dim Dir As String = glbImgBurnPath
        strCurDir = Environment.CurrentDirectory
        ' When ChangeDirectory returns False, ImgBurn is not started and the worker ends at once,
        ' closing the form.
        bExists = ChangeDirectory(Dir)
        If bExists = False Then
            Exit Sub
        End If

        ' ImgBurn.exe is named without a path and started after the switch into glbImgBurnPath,
        ' with stderr captured.
        RunInBackground("ImgBurn.exe", True, glbArgumentString)
        ChangeDirectory(strCurDir)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        ' No check of e.Error is made here; the flag is set so the following Close skips the
        ' prompt.
        bClosedByBackGroundWorker = True
        Me.Close()

    End Sub

    Private Sub ProgressMuxing_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' Minimizing this form hides its owner and records it in glbWindowMinimized; returning to
        ' Normal shows the owner again.
        If Me.Owner IsNot Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
            Else
                If glbWindowMinimized = True And Me.WindowState = FormWindowState.Normal Then
                    glbWindowMinimized = False
                    Me.Owner.Visible = True
                End If
            End If
        End If
    End Sub
End Class

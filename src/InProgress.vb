' Two progress dialogs run a long job on a BackgroundWorker and close themselves when it finishes.
' On Load each form centers itself and shows glbDisplayText, then clicks a hidden start button to
' launch the worker. When the worker completes, it sets a flag so the closing handler skips the
' cancel prompt. ProgressTsMuxing runs tsmuxer.exe from the Muxing folder under glbAppDataPath,
' turns its "% complete" output lines into a percentage for the bar, and appends other lines to
' glbReturnString. ProgressWavAddHeader calls AddWAVHeader behind a marquee bar. Both forms share
' the globals glbCancel, glbWindowMinimized, glbArgumentString and glbDisplayText.
Option Strict On

Public Class ProgressTsMuxing
    ''' <summary>
    ''' Written on the thread that reads tsmuxer output and read on the UI thread in UpdateProgress.
    ''' </summary>
    Dim iProgressCounter As Integer = 0
    ''' <summary>
    ''' Holds an id only after RunInBackground has started tsmuxer.exe.
    ''' </summary>
    Dim ProcessId As Integer ' Used to kill a process launched by the program in case of Cancellation

    ''' <summary>
    ''' Working directory saved by DoWork before it switches to the Muxing folder; it is restored
    ''' after the run or on cancel.
    ''' </summary>
    Dim strCurDir As String
    Dim strFormTitle As String
    ''' <summary>
    ''' Set only by RunWorkerCompleted, so a close it triggers skips the confirmation prompt.
    ''' </summary>
    Dim bClosedByBackGroundWorker As Boolean = False

    Private Delegate Sub UpdateProgressDelegate()

    ' Display a long string in pieces which fill the width of the form
    Private Sub DisplayText(ByVal strTemp As String)
        Dim lg As Integer = Len(strTemp)
        Dim bNoCut As Boolean = False

        TextLabel.Text = strTemp
        ' Strips leading path segments until the label is narrower than the form minus 50 pixels.
        ' For example, "C:\Media\film.ts" becomes "Media\film.ts", then "film.ts". Once no
        ' backslash is left, it drops one character at a time. The loop relies on the label's
        ' width following its text.
        Do While TextLabel.Width > Me.Width - 50
            Dim i As Integer = InStr(strTemp, "\")

            If i > 0 Then
                ' InStr is 1-based, so Substring(i) also drops the backslash: for "C:\a", i is 3
                ' and the result is "a".
                strTemp = strTemp.Substring(i).Trim
            Else
                strTemp = strTemp.Substring(1).Trim ' Enlève 1 caractère de gauche
                bNoCut = True
            End If
            TextLabel.Text = strTemp
        Loop

        ' A prefix appears only if something was removed. It is "..\" when every cut fell on a
        ' separator and ".." once any single characters were dropped.
        If Len(strTemp) <> lg Then
            If bNoCut = True Then
                TextLabel.Text = ".." + strTemp
            Else
                TextLabel.Text = "..\" + strTemp
            End If
        End If
    End Sub

    Private Sub ProgressTsMuxing_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Only a close started by the user asks for confirmation.
        If bClosedByBackGroundWorker = False Then
            If MsgBox("Are you sure to cancel the complete process?", vbYesNo) = vbYes Then
                Try
                    ' The empty Catch ignores failures, such as the process having already exited.
                    Dim myProcess As Process = Process.GetProcessById(ProcessId)
                    myProcess.Kill()

                Catch ex As Exception
                End Try

                ' Sets glbCancel for the caller and puts back the directory that DoWork saved.
                glbCancel = True
                ChangeDirectory(strCurDir)
                Me.BackgroundWorker1.CancelAsync()
            Else
                ' Keeps the form open and lets the work go on.
                e.Cancel = True
            End If
        End If


    End Sub

    Private Sub ProgressTsMuxing_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont

        ' The new form should appear over the selected dlg
        Dim xCoord, yCoord As Double

        If Me.Owner IsNot Nothing Then
            ' Centers the form on its owner; e.g. owner X=100 and width 800 with a form width of
            ' 400 gives 100+400-200 = 300.
            xCoord = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            yCoord = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            xCoord = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            yCoord = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        End If

        ' Adjust the new form position if it's not completely on screen
        AdjustPositionOnScreen(xCoord, yCoord)

        ' Adjust form's current location
        Me.Location = New Point(CInt(xCoord), CInt(yCoord))

        ' Keeps the designer title so UpdateProgress can restore it when not minimized.
        strFormTitle = Me.Text
        DisplayText(glbDisplayText)

        ' Depending on the global variable setting, the form is minimized or appears in default mode
        If glbWindowMinimized = True Then
            WindowState = FormWindowState.Minimized
        Else
            WindowState = FormWindowState.Normal
        End If

        ProgressBar1.Maximum = 100
        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        ProgressBar1.Step = 1
        ProgressLabel.Text = "0%"

        ' PerformClick raises Click only on a visible, enabled button, so the button is shown just
        ' long enough to start the worker.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False

    End Sub

    Private Sub UpdateProgress()
        ' Update the ProgressBar with Thread-Safe Calls
        If Me.InvokeRequired Then
            Dim d As New UpdateProgressDelegate(AddressOf UpdateProgress)
            Me.BeginInvoke(d, New Object() {})

        Else
            ' Check range
            If iProgressCounter > ProgressBar1.Maximum Then iProgressCounter = ProgressBar1.Maximum

            ' The clamp above stops values over 100 from reaching Value, which rejects numbers
            ' outside Minimum..Maximum.
            ProgressBar1.Value = iProgressCounter
            ProgressLabel.Text = CStr(iProgressCounter & "%")

            ' While minimized the title carries the percentage, so progress stays visible in the
            ' taskbar.
            If glbWindowMinimized Then
                Me.Text = "Muxing... " + ProgressLabel.Text
            Else
                Me.Text = strFormTitle
            End If
            ProgressBar1.Refresh()
        End If

    End Sub

    ' Store and manage the redirected output 
    Private Sub OnErrorReceived(ByVal sender As System.Object, ByVal xout As System.Diagnostics.DataReceivedEventArgs)
        If (Not String.IsNullOrEmpty(xout.Data)) Then
            ' Example: "47.5% complete" gives Mid "47.5", Val 47.5, and CInt rounds that to 48.
            If xout.Data.EndsWith("% complete") Then
                iProgressCounter = CInt(Val(Mid(xout.Data, 1, InStr(xout.Data, "%") - 1)))
            Else
                ' Non-progress lines are kept for the caller and logged.
                glbReturnString += xout.Data & vbCrLf
                DebugPrint("tsMuxer --> " & xout.Data)
            End If
            UpdateProgress()
        End If
    End Sub

    Private Sub OnProcessExited(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim myProcess As New Process

        myProcess.StartInfo.FileName = exe
        ' An empty argument string leaves Arguments unset.
        If Not args = "" Then
            myProcess.StartInfo.Arguments = args
        End If

        ' Stream redirection requires UseShellExecute to be False.
        myProcess.StartInfo.UseShellExecute = False
        ' Exactly one stream is redirected, and either one is routed to OnErrorReceived.
        myProcess.StartInfo.RedirectStandardError = bReDirectError
        myProcess.StartInfo.RedirectStandardOutput = Not bReDirectError
        myProcess.StartInfo.CreateNoWindow = True
        myProcess.EnableRaisingEvents = True
        AddHandler myProcess.Exited, AddressOf OnProcessExited

        If bReDirectError Then
            AddHandler myProcess.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler myProcess.OutputDataReceived, AddressOf OnErrorReceived
        End If

        ' The bare name "tsmuxer.exe" is started while the current directory is the Muxing folder
        ' set by DoWork.
        myProcess.Start()

        ' Published so FormClosing can kill the process on cancel.
        ProcessId = myProcess.Id

        If bReDirectError Then
            ' Asynchronous reading can only begin after Start.
            myProcess.BeginErrorReadLine()
        Else
            myProcess.BeginOutputReadLine()
        End If

        ' Blocks the worker thread. With asynchronous reading, the parameterless WaitForExit also
        ' waits until the redirected stream has been read to its end.
        myProcess.WaitForExit()
        myProcess.Dispose()

    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        ' Lets FormClosing call CancelAsync without an exception.
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Cleared so glbReturnString holds only this run's output.
        glbReturnString = ""
        Dim strStartPath As String = glbAppDataPath + "\Muxing"

        strCurDir = Environment.CurrentDirectory
        Dim bChDirOk As Boolean = ChangeDirectory(strStartPath)
        ' If the folder change fails, tsmuxer is not run, but RunWorkerCompleted still closes the
        ' form.
        If bChDirOk = False Then Exit Sub

        RunInBackground("tsmuxer.exe", False, glbArgumentString)    ' Utilise Standard Output, pour afficher le type de progrès

        ChangeDirectory(strCurDir)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Set before Close so FormClosing sees it and does not prompt.
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    Private Sub ProgressTsMuxing_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Manage the display of elements coming back to normal mode (not minimized)
        If Me.Owner IsNot Nothing Then
            ' Minimizing hides the owner. Restoring shows it again, but only if this form had
            ' recorded the minimized state.
            If Me.WindowState = FormWindowState.Minimized Then

                glbWindowMinimized = True
                Me.Owner.Visible = False

            ElseIf glbWindowMinimized And Me.WindowState = FormWindowState.Normal Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
            End If
        End If
    End Sub

End Class


'****************************************************************************************
#Region " Wav Header Progress-No Progress Bar "
'****************************************************************************************

Public Class ProgressWavAddHeader
    Dim strFormTitle As String
    ''' <summary>
    ''' Set only by RunWorkerCompleted so the closing handler can tell an automatic close from a
    ''' user close.
    ''' </summary>
    Dim bClosedByBackGroundWorker As Boolean = False

    ' Display a long string in pieces which fill the width of the form
    Private Sub DisplayText(ByVal strTemp As String)
        Dim lg As Integer = Len(strTemp)
        Dim bNoCut As Boolean = False

        TextLabel.Text = strTemp
        Do While TextLabel.Width > Me.Width - 50
            Dim i As Integer = InStr(strTemp, "\")
            If i > 0 Then
                strTemp = strTemp.Substring(i).Trim
            Else
                strTemp = strTemp.Substring(1).Trim ' Enlève 1 caractère de gauche
                bNoCut = True
            End If
            TextLabel.Text = strTemp
        Loop

        If Len(strTemp) <> lg Then
            If bNoCut = True Then
                TextLabel.Text = ".." + strTemp
            Else
                TextLabel.Text = "..\" + strTemp
            End If
        End If
    End Sub

    ' Closing event : if the form is closed by the BackGroundWorker completion, not asked for confirmation
    Private Sub ProgressWavAddHeader_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If bClosedByBackGroundWorker = False Then   'Function AddWav may be stucked, in case of a defect on the DTS stream

            If MsgBox("Are you sure to cancel the complete process?", vbYesNo) = vbYes Then
                ' With no child process to kill, only glbCancel is set, and the worker runs until
                ' AddWAVHeader returns.
                glbCancel = True
                ' Impossible to stop the function called by the background worker in an easy way, like it was done for Demux or Muxing phases
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ProgressWavAddHeader_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont

        Dim xCoord, yCoord As Double

        ' The new form should appear over the selected dlg
        If Me.Owner IsNot Nothing Then
            xCoord = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            yCoord = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            xCoord = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            yCoord = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        End If

        ' Adjust the new form position if it's not completely on screen
        AdjustPositionOnScreen(xCoord, yCoord)

        ' Adjust form's current location
        Me.Location = New Point(CInt(xCoord), CInt(yCoord))

        strFormTitle = Me.Text
        DisplayText(glbDisplayText)

        ' Depending on the global variable setting, the form is minimized or appears in default mode
        If glbWindowMinimized Then
            WindowState = FormWindowState.Minimized
            ' The title is fixed here because nothing reports progress later.
            Me.Text = "Working... "
        Else
            WindowState = FormWindowState.Normal
            Me.Text = strFormTitle
        End If

        ' A marquee bar is used because AddWAVHeader reports no percentage.
        ProgressBar1.Style = ProgressBarStyle.Marquee
        ProgressBar1.MarqueeAnimationSpeed = 50
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim bOk As Boolean = AddWAVHeader(glbArgumentString)
        ' The error box is raised from the worker thread, before RunWorkerCompleted closes the
        ' form.
        If bOk = False Then MsgBox("An Error occurred when adding the Wav header to the DTS stream", MsgBoxStyle.Exclamation, "Error Message")
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    Private Sub ProgressWavAddHeader_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Manage the display of elements coming back to normal mode (not minimized)
        If Me.Owner IsNot Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then

                glbWindowMinimized = True
                Me.Owner.Visible = False
                ' Unlike the muxing form, this one also hides and restores the owner's own owner,
                ' two levels up.
                If Me.Owner.Owner IsNot Nothing Then
                    Me.Owner.Owner.Visible = False
                End If

            ElseIf glbWindowMinimized And Me.WindowState = FormWindowState.Normal Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If Me.Owner.Owner IsNot Nothing Then
                    Me.Owner.Owner.Visible = True
                End If
            End If
        End If
    End Sub

End Class

#End Region

' Runs a list of spdifer.exe conversions one after another on a background worker, while this form
' shows a progress bar and the current file. Load centres the form and clicks a hidden start
' button, which starts the worker. DoWork splits glbArgumentString into lines and runs each line
' through RunInBackground, which blocks until the process exits. OnErrorReceived turns each
' percentage the tool writes into a position within the current line's slice of the bar. When the
' worker finishes it sets bClosedByBackGroundWorker and closes the form; a close by the user
' instead asks for confirmation, kills the running process and sets glbCancel.
Option Strict On
Option Explicit On
Option Infer Off

Partial Public Class ProgressSPDIF

    ''' <summary>
    ''' Percentage shown on the bar; OnErrorReceived writes it on the process output thread and
    ''' UpdateProgress reads it on the UI thread.
    ''' </summary>
    Private iProgressCounter As Integer = 0
    ''' <summary>
    ''' Width in percent of the current command's slice of the bar.
    ''' </summary>
    Private iProgressStep As Integer = 0
    ''' <summary>
    ''' Percent at which the current command's slice starts.
    ''' </summary>
    Private iProgressTemp As Integer = 0
    Private iProgressFraction As Double = 0
    Private TotTrackLength As String = "" 'in sec
    ''' <summary>
    ''' Id of the most recently started process, kept so the closing handler can kill it.
    ''' </summary>
    Private ProcessId As Integer
    Private strCurDir As String
    Private strFormTitle As String
    Private bClosedByBackGroundWorker As Boolean = False

    Private Delegate Sub DisplayTextDelegate(ByVal strTemp As String)
    Private Delegate Sub UpdateProgressDelegate()

    ''' <summary>
    ''' Marshals to the UI thread, then shortens the path until the label fits within the form width
    ''' minus 50. Each pass drops everything up to and including the first backslash, or one
    ''' character once no backslash is left. For example, "C:\a\b\x.wav" loses "C:\" and is shown as
    ''' "..\a\b\x.wav".
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim temLen As Integer
        Dim TestVal As Integer
        Dim Slash As Boolean
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DisplayTextDelegate(AddressOf DisplayText), New Object() {strTemp})
        Else
            temLen = Len(strTemp)
            Slash = False
            TextLabel.Text = strTemp
            Do While TextLabel.Width > Me.Width - 50
                TestVal = InStr(strTemp, "\", CompareMethod.Binary)
                If TestVal > 0 Then
                    strTemp = strTemp.Substring(TestVal).Trim
                Else
                    strTemp = strTemp.Substring(1).Trim
                    Slash = True
                End If
                TextLabel.Text = strTemp
            Loop
            ' A changed length means the text was shortened, so a prefix marks the omitted part.
            If (Len(strTemp) <> temLen) Then
                If Slash Then
                    TextLabel.Text = ".." & strTemp
                Else
                    TextLabel.Text = "..\" & strTemp
                End If
            End If
        End If
    End Sub

    Private Sub ProgressSPDIF_FormClosed(ByVal sender As Object, _
                               ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                               Handles Me.FormClosing

        ' When the worker closes the form this flag is set, so no confirmation is asked.
        If Not bClosedByBackGroundWorker Then
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim returnedProcess As Process

                ' The process may already have exited or never started, so any failure to find or
                ' kill it is ignored.
                Try
                    returnedProcess = Process.GetProcessById(ProcessId)
                    returnedProcess.Kill()
                Catch ex As Exception
                End Try
                ' DoWork checks glbCancel before each command, so no further commands start.
                glbCancel = True
                ChangeDirectory(strCurDir)
                Me.BackgroundWorker1.CancelAsync()
            Else
                ' Answering No keeps the form open and lets the conversion continue.
                e.Cancel = True
            End If

        End If
    End Sub
    Private Sub ProgressSPDIF_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        Dim iX As Double
        Dim iY As Double

        If Me.Owner IsNot Nothing Then
            ' Centres the form on its owner, or on the primary screen's working area when it has
            ' no owner.
            iX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            iY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            iX = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            iY = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        End If

        AudioMuxer.AdjustPositionOnScreen(iX, iY)
        Me.Location = New Point(CInt(iX), CInt(iY))

        ' The title is saved so UpdateProgress can restore it after showing a percentage while
        ' minimized.
        strFormTitle = Me.Text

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
        Me.ButtonStart.Visible = True
        ' PerformClick raises Click only on a visible button, so the button is shown just for this
        ' call.
        Me.ButtonStart.PerformClick()
        Me.ButtonStart.Visible = False
    End Sub
    Private Sub UpdateProgress()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New UpdateProgressDelegate(AddressOf Me.UpdateProgress))
        Else
            ' The value is clamped only at the top, to the maximum of 100.
            If iProgressCounter > ProgressBar1.Maximum Then iProgressCounter = ProgressBar1.Maximum
            Me.ProgressBar1.Value = iProgressCounter
            Me.ProgressLabel.Text = CStr(iProgressCounter) & "%"
            If glbWindowMinimized Then
                Me.Text = "Converting... " & ProgressLabel.Text
            Else
                Me.Text = strFormTitle
            End If
            Me.ProgressBar1.Refresh()
        End If
    End Sub
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As System.Diagnostics.DataReceivedEventArgs)
        If Not String.IsNullOrEmpty(xout.Data) Then
            If xout.Data.Contains("%") Then
                ' Parses the text before the first "%" and scales it into the current slice. With
                ' iProgressTemp 33 and iProgressStep 34, a line "45%" gives Int(0.45 * 34) = 15,
                ' so the bar shows 48.
                iProgressCounter = CInt(iProgressTemp + Int(CInt(Val(Mid(xout.Data, 1, InStr(xout.Data, "%", CompareMethod.Binary) - 1))) / 100 * iProgressStep))
                UpdateProgress()
            End If
            ' Every non-empty line is collected, and DoWork writes the lines to the log after each
            ' command.
            glbReturnString += xout.Data & Chr(13) & Chr(10)
        End If
    End Sub
    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    ''' <summary>
    ''' Sends either stderr or stdout to OnErrorReceived, never both, and blocks until the process
    ''' ends. It must therefore run on the worker thread.
    ''' </summary>
    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim proc As Process
        proc = New Process
        proc.StartInfo.FileName = exe

        If args <> "" Then proc.StartInfo.Arguments = args

        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.RedirectStandardError = bReDirectError
        proc.StartInfo.RedirectStandardOutput = Not bReDirectError
        proc.StartInfo.CreateNoWindow = True

        proc.EnableRaisingEvents = True

        AddHandler proc.Exited, AddressOf OnProcessExited


        If bReDirectError Then
            AddHandler proc.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler proc.OutputDataReceived, AddressOf OnErrorReceived
        End If


        proc.Start()
        ' Stored right after Start, so a close during the run can kill this process.
        ProcessId = proc.Id

        If bReDirectError Then
            proc.BeginErrorReadLine()
        Else
            proc.BeginOutputReadLine()
        End If
        ' Waiting without a timeout also lets the asynchronous read handlers finish, so
        ' glbReturnString is complete before DoWork logs it.
        proc.WaitForExit()
        proc.Dispose()

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        ' This event handler kicks off the asynchronous operation.
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        glbReturnString = ""
        Dim strEac3toCommand As String
        Dim strEac3toCommands() As String
        Dim dataOutput As System.IO.StreamWriter
        Dim bChangeDirectory As Boolean
        Dim iArgcounter, iArgUbound, iArgLast As Integer
        Dim strWavcpArguments() As String

        strEac3toCommand = glbAppDataPath & "\Eac3to"
        strCurDir = Environment.CurrentDirectory
        bChangeDirectory = ChangeDirectory(strEac3toCommand)
        ' If the tool directory cannot be entered, nothing runs; RunWorkerCompleted still closes
        ' the form.
        If Not bChangeDirectory Then Return

        ' The log is overwritten on each run.
        dataOutput = New System.IO.StreamWriter(glbAppDataPath & "\Eac3to\spdifer.log", False, glbLatin1Encoding)
        strEac3toCommands = Split(glbArgumentString, vbCrLf)
        iArgUbound = UBound(strEac3toCommands)
        ' iArgLast is the index of the last non-blank line, so trailing blank lines are not run.
        For iArgcounter = 0 To iArgUbound
            If Trim(strEac3toCommands(iArgcounter)) <> "" Then
                iArgLast = iArgcounter
            End If
        Next
        ' With three commands the fraction is 33.33 and the first step is 33.
        iProgressFraction = 100 / (iArgLast + 1)
        iProgressStep = CInt(Round(iProgressFraction))
        iProgressTemp = 0
        If iArgLast = 0 Then
            ' With a single command the bar starts at 10 rather than 0.
            iProgressCounter = 10 'So when not working it seems to hany...
            UpdateProgress()
        Else
            iProgressCounter = 0
        End If
        iArgcounter = 0

        Do While iArgcounter <= iArgLast And Not glbCancel

            strWavcpArguments = Split(strEac3toCommands(iArgcounter), " | ")

            DisplayText(strWavcpArguments(1).Replace(ChrW(34), ""))
            ' The first field, the second field and "-wav" form the tool's arguments. The command
            ' list was already split, so overwriting glbArgumentString does not change the loop.
            glbArgumentString = strWavcpArguments(0) & " " & strWavcpArguments(1) & " -wav"
            RunInBackground("spdifer.exe", True, glbArgumentString)
            dataOutput.WriteLine("> SPDIFWav " & strWavcpArguments(0))
            dataOutput.WriteLine(glbReturnString)
            glbReturnString = ""

            iArgcounter = iArgcounter + 1
            ' The slice boundaries are rounded from the exact fraction, so the slices add up to
            ' 100. With three commands the slices are 0–33, 33–67 and 67–100.
            iProgressTemp = CInt(Round(iArgcounter * iProgressFraction))
            iProgressStep = CInt(Round((iArgcounter + 1) * iProgressFraction) - iProgressTemp)
        Loop
        dataOutput.Close()
        ChangeDirectory(strCurDir)
    End Sub
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' This also runs after a cancellation, and the flag stops the closing prompt from
        ' appearing.
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Minimizing hides the owner and its owner, and restoring to Normal shows them again.
    ''' glbWindowMinimized is shared with Load and UpdateProgress.
    ''' </summary>
    Private Sub ProgressSPDIF_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        If Me.Owner IsNot Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If Me.Owner.Owner IsNot Nothing Then Me.Owner.Owner.Visible = False
            ElseIf glbWindowMinimized And Me.WindowState = FormWindowState.Normal Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If Me.Owner.Owner IsNot Nothing Then Me.Owner.Owner.Visible = True
            End If
        End If
    End Sub

End Class

' Runs a batch of SoX command lines one after another on a background worker, while this dialog
' shows the current file name and an overall percentage. The load handler centres the form and
' clicks a hidden start button, which starts the worker. DoWork splits the global argument string
' into lines and parses each " | "-separated line into sox arguments and flags. It runs sox.exe
' with stderr redirected and writes the collected output to sox.log in the SoX folder. Progress
' lines from stderr become a percentage inside the current command's slice of the bar. The
' worker's completion closes the form, while a user close asks first and kills the running
' process.
Imports System.IO

Public Class ProgressSoX
    ''' <summary>
    ''' iProgressCounter is the bar value, iProgressTemp the start of the current command's slice,
    ''' iProgressStep that slice's width, and iProgressFraction the exact share of 100 per command.
    ''' </summary>
    Private iProgressCounter As Integer = 0
    Private iProgressStep As Integer = 0
    Private iProgressTemp As Integer = 0
    Private iProgressFraction As Double = 0
    ''' <summary>
    ''' Id of the running sox process, set in RunInBackground and used by FormClosing to kill it.
    ''' </summary>
    Private ProcessId As Integer
    ''' <summary>
    ''' Working directory saved before switching to the SoX folder, restored when the batch ends or
    ''' is cancelled.
    ''' </summary>
    Private strCurDir As String
    Private strFormTitle As String
    ''' <summary>
    ''' Duration from GetDuration when the command has --ignore-length; empty selects percentage
    ''' parsing of sox progress lines.
    ''' </summary>
    Private TotTrackLength As String = ""
    ''' <summary>
    ''' Set by RunWorkerCompleted so that the close it triggers skips the confirmation prompt.
    ''' </summary>
    Private bClosedByBackGroundWorker As Boolean = False

    Private Delegate Sub DisplayTextDelegate(ByVal strTemp As String)

    ''' <summary>
    ''' Fits a path into the label by trimming from the left until the label is narrower than the
    ''' form minus 50 pixels, which relies on the label's width following its text. Whole leading
    ''' folders are dropped first, for example "C:\Music\Album\a.wav" becomes "Music\Album\a.wav".
    ''' Only when no backslash remains are single characters cut.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        ' DoWork calls this from the worker thread, so the call is re-posted to the UI thread.
        If InvokeRequired Then
            BeginInvoke(New DisplayTextDelegate(AddressOf DisplayText), strTemp)
            Return
        End If

        Dim temp_len As Integer
        temp_len = Len(strTemp)
        Dim bShortened As Boolean = False

        TextLabel.Text = strTemp
        While TextLabel.Width > (Me.Width - 50)
            Dim pos As Integer = InStr(strTemp, "\")
            If pos > 0 Then
                strTemp = strTemp.Substring(pos).Trim
            Else
                strTemp = strTemp.Substring(1).Trim
                bShortened = True
            End If
            TextLabel.Text = strTemp
        End While

        ' Compares against the original length, so the ".." or "..\" prefix appears only when
        ' something was trimmed; ".." marks that characters were cut, not just folders.
        If Len(strTemp) <> temp_len Then
            If bShortened Then
                TextLabel.Text = ".." & strTemp
            Else
                TextLabel.Text = "..\" & strTemp
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a user-initiated close asks for confirmation. Yes kills sox, sets glbCancel so the
    ''' worker's loop starts no further command, restores the directory and requests cancellation.
    ''' No keeps the form open.
    ''' </summary>
    Private Sub ProgressSoX_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not bClosedByBackGroundWorker Then
            Dim ans As MsgBoxResult
            ans = MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo)
            If ans = MsgBoxResult.Yes Then
                Try
                    ' Any failure here, such as the process having already exited, is ignored so
                    ' that cancellation still proceeds.
                    Dim proc As Process = Process.GetProcessById(ProcessId)
                    proc.Kill()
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

    Private Sub ProgressSoX_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont

        Dim posX As Double
        Dim posY As Double

        ' Centres the form over its owner, or over the primary screen's working area when there is
        ' none, before AdjustPositionOnScreen is given the coordinates.
        If Not Me.Owner Is Nothing Then
            posX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            posY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            posX = Screen.PrimaryScreen.WorkingArea.Width / 2 - (Me.Width / 2)
            posY = Screen.PrimaryScreen.WorkingArea.Height / 2 - (Me.Height / 2)
        End If
        AdjustPositionOnScreen(posX, posY)

        Me.Location = New Point(CInt(posX), CInt(posY))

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

        ' PerformClick raises Click only on a visible button, so the button is shown just long
        ' enough to start the worker.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False
    End Sub

    Private Delegate Sub UpdateProgressDelegate()

    Private Sub UpdateProgress()
        If InvokeRequired Then
            BeginInvoke(New UpdateProgressDelegate(AddressOf UpdateProgress))
            Return
        End If

        ' Clamps the counter because ProgressBar.Value throws outside Minimum..Maximum.
        If iProgressCounter > ProgressBar1.Maximum Then
            iProgressCounter = ProgressBar1.Maximum
        End If
        ProgressBar1.Value = iProgressCounter
        ProgressLabel.Text = iProgressCounter & "%"
        ' While minimised, the title carries the percentage so progress stays visible on the
        ' taskbar.
        If glbWindowMinimized Then
            Me.Text = "Converting... " & ProgressLabel.Text
        Else
            Me.Text = strFormTitle
        End If
        ProgressBar1.Refresh()
    End Sub

    ''' <summary>
    ''' Lines beginning "In:" are sox progress lines and only move the bar. All other lines are
    ''' collected into glbReturnString, which DoWork checks for "Done.".
    ''' </summary>
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As System.Diagnostics.DataReceivedEventArgs)
        If Not String.IsNullOrEmpty(xout.Data) Then
            If xout.Data.StartsWith("In:") Then
                If TotTrackLength <> "" Then
                    Dim TotSeconds As TimeSpan
                    ' Time mode reads the 11 characters starting two positions after '%' as
                    ' elapsed time. With a total of 240 s, an elapsed time of 60 s, temp 50 and
                    ' step 25, the counter is 50 + Int(0.25 * 25) = 56.
                    If TimeSpan.TryParse(TotTrackLength, TotSeconds) Then
                        Dim pos As Integer = InStr(xout.Data, "%")
                        Dim te As TimeSpan
                        If pos <> 0 AndAlso TimeSpan.TryParse(Mid$(xout.Data, pos + 2, 11), te) Then
                            iProgressCounter = CInt(iProgressTemp + Int((te.TotalSeconds / TotSeconds.TotalSeconds) * iProgressStep))
                            UpdateProgress()
                        End If
                    End If
                Else
                    Dim pos1 As Integer
                    Dim pos2 As Integer = InStr(xout.Data, "%")
                    If pos2 <> 0 Then
                        pos1 = InStr(xout.Data, ":")
                        ' Percentage mode takes the number between the first ':' and '%'. With 40
                        ' from "In:40.0%", temp 33 and step 33, the counter is 33 + Int(0.4 * 33)
                        ' = 46.
                        iProgressCounter = CInt(iProgressTemp + Int((Val(Mid$(xout.Data, pos1 + 1, pos2 - (pos1 + 1))) / 100) * iProgressStep))
                        UpdateProgress()
                    End If
                End If
            Else
                glbReturnString &= xout.Data & vbNewLine
                DebugPrint("Sox --> " & xout.Data)
            End If
        End If
    End Sub

    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Redirects either stderr or stdout, never both, and feeds its lines to OnErrorReceived on a
    ''' pool thread.
    ''' </summary>
    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim prc As New Process()
        prc.StartInfo.FileName = exe
        If args <> "" Then prc.StartInfo.Arguments = args
        prc.StartInfo.UseShellExecute = False
        prc.StartInfo.RedirectStandardError = bReDirectError
        prc.StartInfo.RedirectStandardOutput = Not bReDirectError
        prc.StartInfo.CreateNoWindow = True
        prc.EnableRaisingEvents = True
        AddHandler prc.Exited, AddressOf OnProcessExited
        If bReDirectError Then
            AddHandler prc.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler prc.OutputDataReceived, AddressOf OnErrorReceived
        End If
        prc.Start()
        ProcessId = prc.Id
        If bReDirectError Then
            prc.BeginErrorReadLine()
        Else
            prc.BeginOutputReadLine()
        End If
        ' Parameterless WaitForExit also waits for the redirected stream to reach its end, so
        ' every output line is handled before DoWork inspects glbReturnString.
        prc.WaitForExit()
        prc.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim i As Integer
        Dim iMaxProg As Integer
        Dim bChangeDirOK As Boolean
        Dim bOverwrite As Boolean
        Dim bDisplayMessage As Boolean
        Dim bShowOutput As Boolean
        Dim bNoShow As Boolean
        Dim j As Integer
        Dim sw As StreamWriter
        Dim columns() As String
        Dim args() As String
        Dim outfilename As String = ""
        Dim outfilenameShow As String
        Dim bContinue As Boolean = True

        glbReturnString = ""

        Dim SoXPath As String = glbAppDataPath & "\SoX"
        strCurDir = System.Environment.CurrentDirectory
        ' If the SoX folder cannot be entered, nothing runs and no log is opened.
        bChangeDirOK = ChangeDirectory(SoXPath)
        If Not bChangeDirOK Then Return

        ' The log is overwritten on every batch.
        sw = New StreamWriter(SoXPath & "\sox.log", False, glbLatin1Encoding)
        Try

        columns = Split(glbArgumentString, vbNewLine)

        iMaxProg = 0

        ' iMaxProg is the index of the last non-blank line, so trailing blank lines are not run.
        For i = 0 To UBound(columns)
            If Trim(columns(i)) <> "" Then
                iMaxProg = i
            End If
        Next

        ' Slices always sum to 100. For three commands, the fraction is 33.33 and the slices are
        ' 0–33, 33–67 and 67–100 because each one is recomputed from rounded boundaries.
        iProgressFraction = 100 / (iMaxProg + 1)
        iProgressStep = CInt(Round(iProgressFraction))
        iProgressTemp = 0
        iProgressCounter = 0

        i = 0
        TotTrackLength = ""

        ' The batch stops on cancel or after the first failed command.
        While i <= iMaxProg And glbCancel = False And bContinue
            args = Split(columns(i), " | ")
            glbArgumentString = ""
            bOverwrite = False
            bDisplayMessage = False
            bShowOutput = False
            bNoShow = False
            outfilename = ""
            outfilenameShow = ""
            ' Field 0 may carry --ignore-length, field 1 is the output file, and field 3 is the
            ' file to display or move. The last field holds only the AM_ flags, which are not
            ' passed to sox.
            For j = 0 To UBound(args)
                args(j) = args(j).Trim
                If args(j) <> "" Then
                    If j = 0 Then
                        If args(j).Contains("--ignore-length") Then
                            bDisplayMessage = True
                        End If
                    ElseIf j = 1 Then
                        outfilename = args(j).Replace(ControlChars.Quote, "")
                    ElseIf j = 3 Then
                        outfilenameShow = args(j).Replace(ControlChars.Quote, "")
                    ElseIf j = UBound(args) Then
                        If (args(j).Contains("AM_OVERWRITEINPUTFILE")) Then
                            bOverwrite = True
                        End If
                        If args(j).Contains("AM_SHOWOUTPUTFILE") Then
                            bShowOutput = True
                        End If
                        If args(j).Contains("AM_NOSHOW") Then
                            bNoShow = True
                        End If
                    End If
                    If j <> UBound(args) Then
                        glbArgumentString = glbArgumentString & args(j) & " "
                    End If
                End If
            Next j

            If bDisplayMessage Then
                TotTrackLength = GetDuration(outfilename)
            Else
                TotTrackLength = ""
            End If
            If Not bNoShow Then
                If bShowOutput Then
                    DisplayText(outfilenameShow)
                Else
                    DisplayText(outfilename)
                End If
            End If

            ' -S makes sox print the progress lines parsed in OnErrorReceived.
            glbArgumentString = "-S " & glbArgumentString

            DebugPrint("Sox --> " & glbArgumentString)
            xStartWatch()
            RunInBackground("sox.exe", True, glbArgumentString)
            xStopWatch("Sox")

            sw.WriteLine(glbReturnString)

            ' Success is judged only by "Done." appearing in sox's collected output, and failure
            ' clears glbSuccess.
            If Not glbReturnString.Contains("Done.") Then
                bContinue = False
                glbSuccess = False
            Else
                ' For overwrite, the file in field 1 is deleted and the file in field 3 is moved
                ' onto its name. Either failure is logged and ends the batch.
                If bOverwrite Then
                    Try
                        DeleteFile(outfilename)
                        My.Computer.FileSystem.MoveFile(outfilenameShow, outfilename, True)
                    Catch ex As Exception
                        sw.WriteLine(ex.Message)
                        bContinue = False
                        glbSuccess = False
                    End Try
                End If
            End If

            glbReturnString = ""
            i += 1
            ' Moves the slice to the next command using rounded cumulative boundaries.
            iProgressTemp = CInt(Round(i * iProgressFraction))
            iProgressStep = CInt(Round((i + 1) * iProgressFraction) - iProgressTemp)
        End While

        Finally
            ' Runs even when a command throws, so the log is closed and the original directory
            ' restored.
            sw.Close()

            ChangeDirectory(strCurDir)
        End Try
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Set before Close so FormClosing treats this close as normal completion.
        bClosedByBackGroundWorker = True

        Me.Close()
    End Sub

    ''' <summary>
    ''' Minimising hides the owner and its own owner, and restoring shows them again.
    ''' glbWindowMinimized also steers the title in UpdateProgress and the start state in Load.
    ''' </summary>
    Private Sub ProgressSoX_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not Me.Owner Is Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = False
                End If
            ElseIf glbWindowMinimized And Me.WindowState = FormWindowState.Normal Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = True
                End If
            End If
        End If
    End Sub
End Class

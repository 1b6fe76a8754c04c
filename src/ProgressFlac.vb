' Converts a batch of audio files with sox.exe on a background worker, one job per line of
' glbArgumentString, and shows overall progress across all jobs in a dialog. DoWork parses each
' line into input, output options and output name, builds the sox command, runs it through
' RunInBackground and writes the collected messages to sox.log in the SoX folder. OnErrorReceived
' scales each job's own percentage into that job's slice of the bar. The loop stops on glbCancel,
' which a confirmed user close sets while also killing the running sox. It also stops on a job
' whose messages lack "Done.", and glbSuccess is then cleared.
Imports System.IO

Public Class ProgressFlac
    Private iProgressCounter As Integer = 0
    ''' <summary>
    ''' iProgressTemp is where the current job's slice starts on the 0 to 100 bar, and iProgressStep
    ''' is its width; iProgressFraction is the unrounded share of each job.
    ''' </summary>
    Private iProgressStep As Integer = 0
    Private iProgressTemp As Integer = 0
    Private iProgressFraction As Double = 0
    Private ProcessId As Integer
    Private strCurDir As String
    Private strFormTitle As String
    Private bClosedByBackGroundWorker As Boolean = False

    ''' <summary>
    ''' Needed because DoWork calls DisplayText from the worker thread for every job.
    ''' </summary>
    Private Delegate Sub DisplayTextDelegate(ByVal strTemp As String)

    ''' <summary>
    ''' Re-posts itself to the UI thread when needed, then cuts the path from the left like the
    ''' other dialogs, prefixing "..\" after dropping folders or ".." after dropping characters.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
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

        If Len(strTemp) <> temp_len Then
            If bShortened Then
                TextLabel.Text = ".." & strTemp
            Else
                TextLabel.Text = "..\" & strTemp
            End If
        End If
    End Sub

    Private Sub ProgressFlac_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not bClosedByBackGroundWorker Then
            Dim ans As MsgBoxResult
            ans = MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo)
            If ans = MsgBoxResult.Yes Then
                Try
                    ' Killing sox ends the current job; its messages then lack "Done.", so the
                    ' batch stops even before glbCancel is read.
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

    Private Sub ProgressFlac_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont

        Dim posX As Double
        Dim posY As Double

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

        ' The button is briefly visible because PerformClick ignores a button that can't be
        ' selected; the click starts the worker.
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

        ' ProgressBar.Value throws above Maximum, so rounding overshoot is clamped.
        If iProgressCounter > ProgressBar1.Maximum Then
            iProgressCounter = ProgressBar1.Maximum
        End If
        ProgressBar1.Value = iProgressCounter
        ProgressLabel.Text = iProgressCounter & "%"
        If glbWindowMinimized Then
            Me.Text = "Converting... " & ProgressLabel.Text
        Else
            Me.Text = strFormTitle
        End If
        ProgressBar1.Refresh()
    End Sub

    ''' <summary>
    ''' Status lines start with "In:", and the text between the first ':' and the '%' is the job's
    ''' own percentage. With three jobs and the second one running (iProgressTemp 33, iProgressStep
    ''' 34), "In:50.0%" gives 33 + Int(50 / 100 * 34) = 50. Status lines without '%' are ignored.
    ''' Every other non-empty line is collected in glbReturnString, which DoWork checks and logs.
    ''' </summary>
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As System.Diagnostics.DataReceivedEventArgs)
        If Not String.IsNullOrEmpty(xout.Data) Then
            If xout.Data.StartsWith("In:") Then
                Dim pos1 As Integer = InStr(xout.Data, ":")
                Dim pos2 As Integer = InStr(xout.Data, "%")
                If pos2 <> 0 Then
                    iProgressCounter = CInt(iProgressTemp + Int(Val(Mid$(xout.Data, pos1 + 1, pos2 - (pos1 + 1))) / 100 * iProgressStep))
                    UpdateProgress()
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
    ''' Same runner as in the extract dialog: one stream goes to OnErrorReceived and the id is kept
    ''' for a kill. The untimed WaitForExit also drains the redirected stream, so glbReturnString is
    ''' complete before DoWork inspects it.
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
        Dim sw As StreamWriter
        Dim columns() As String
        Dim args() As String
        Dim infilename As String
        Dim outfilename As String
        Dim tmpfilename As String
        Dim outoptions As String
        Dim bContinue As Boolean = True

        glbReturnString = ""

        ' sox.exe is started by bare name after the working directory moves to this folder; the
        ' previous directory is restored at the end.
        Dim SoXPath As String = glbAppDataPath & "\SoX"
        strCurDir = System.Environment.CurrentDirectory
        If Not ChangeDirectory(SoXPath) Then Return

        ' Overwritten on every run; it receives each job's collected messages.
        sw = New StreamWriter(SoXPath & "\sox.log", False, glbLatin1Encoding)

        columns = Split(glbArgumentString, vbCrLf)

        iMaxProg = 0
        ' iMaxProg becomes the index of the last non-blank line, so trailing empty lines are
        ' skipped, but blank lines before it are still treated as jobs.
        For i = 0 To UBound(columns)
            If Trim(columns(i)) <> "" Then
                iMaxProg = i
            End If
        Next

        ' Each job gets an equal share of 100. With three jobs the fraction is 33.33 and the first
        ' step is 33; the recalculation after each job then gives slices 0-33, 33-67 and 67-100,
        ' so the last job ends at 100.
        iProgressFraction = 100 / (iMaxProg + 1)
        iProgressStep = CInt(Round(iProgressFraction))
        iProgressTemp = 0
        iProgressCounter = 0

        i = 0
        ' glbCancel is checked before each job, so a confirmed cancel ends the batch after the
        ' killed job.
        While i <= iMaxProg And glbCancel = False And bContinue
            ' line: "in" | [sox output options ]"out"
            args = Split(columns(i), " | ")
            infilename = args(0).Replace(ControlChars.Quote, "").Trim
            ' The output options are everything in the second field before its first quote,
            ' trailing space included. For -r 48000 "b.flac" they are "-r 48000 " and the output
            ' name is b.flac.
            outoptions = Mid(args(1), 1, InStr(args(1), ControlChars.Quote) - 1)
            outfilename = args(1).Substring(outoptions.Length).Replace(ControlChars.Quote, "").Trim
            ' same input and output: write to a temporary file first
            tmpfilename = outfilename
            ' The names are compared case-insensitively. On a match the original is replaced only
            ' after the job reports success.
            If outfilename.ToLower = infilename.ToLower Then tmpfilename = outfilename & ".tmp.flac"

            DisplayText(outfilename)

            ' glbArgumentString is reused for the sox command. The jobs were already split into
            ' columns, so later jobs are unaffected. The options end in a space when present, so
            ' they can run straight into the quoted target.
            glbArgumentString = "-S """ & infilename & """ -C " & glbFlacLevel & " " & outoptions & """" & tmpfilename & """"
            DebugPrint("Sox --> " & glbArgumentString)
            RunInBackground("sox.exe", True, glbArgumentString)

            sw.WriteLine(glbReturnString)

            ' A job without "Done.", including a killed one, stops the batch. A failed replace of
            ' the original only clears glbSuccess, and the batch goes on.
            If Not glbReturnString.Contains("Done.") Then
                bContinue = False
                glbSuccess = False
            ElseIf tmpfilename <> outfilename Then
                Try
                    DeleteFile(outfilename)
                    My.Computer.FileSystem.MoveFile(tmpfilename, outfilename, True)
                Catch ex As Exception
                    glbSuccess = False
                End Try
            End If

            ' Cleared so that the next job's "Done." check and log entry see only its own
            ' messages.
            glbReturnString = ""
            i += 1
            ' The slice start and width are rounded from the running total, not added up, so
            ' rounding errors don't build up across jobs.
            iProgressTemp = CInt(Round(i * iProgressFraction))
            iProgressStep = CInt(Round((i + 1) * iProgressFraction) - iProgressTemp)
        End While

        sw.Close()

        ChangeDirectory(strCurDir)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        bClosedByBackGroundWorker = True

        Me.Close()
    End Sub

    ''' <summary>
    ''' Minimizing hides the owner and its owner; restoring shows them again only after this dialog
    ''' hid them.
    ''' </summary>
    Private Sub ProgressFlac_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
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

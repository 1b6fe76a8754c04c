''' <summary>
''' Encodes up to six channel inputs into one DTS output with the ffdcaenc program at
''' glbFreeDTSPath, on a background worker, and shows its percentage in a progress dialog. DoWork
''' rewrites glbArgumentString from a pipe-separated field list into the encoder's command line. It
''' runs the encoder from the encoder's own folder through RunInBackground and writes everything
''' collected in glbReturnString to freedts.log. OnErrorReceived reads progress from the encoder's
''' stderr and collects every other line. RunWorkerCompleted closes the form with
''' bClosedByBackGroundWorker set; a confirmed user close kills the encoder by ProcessId, restores
''' the directory and sets glbCancel.
''' </summary>
Public Class ProgressFreeDTS

    Private iProgressCounter As Int32 = 0
    ''' <summary>
    ''' Id of the running encoder, kept so FormClosing can kill it.
    ''' </summary>
    Private ProcessId As Int32
    Private strCurDir As String
    Private strFormTitle As String
    Private bClosedByBackGroundWorker As Boolean = False

    ''' <summary>
    ''' Cuts the path from the left while it is too wide: whole folders first, then single
    ''' characters, with a "..\" or ".." prefix only if something was cut.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim lLen As Int32 = Len(strTemp)
        Dim bDotDot As Boolean = False
        TextLabel.Text = strTemp

        While TextLabel.Width > Me.Width - 50
            Dim ipos As Int32 = InStr(strTemp, "\")
            If ipos > 0 Then
                strTemp = strTemp.Substring(ipos).Trim()
            Else
                strTemp = strTemp.Substring(1).Trim()
                bDotDot = True
            End If

            TextLabel.Text = strTemp
        End While
        If Len(strTemp) <> lLen Then
            If bDotDot = True Then
                TextLabel.Text = ".." + strTemp
            Else
                TextLabel.Text = "..\" + strTemp
            End If
        End If
    End Sub

    ''' <summary>
    ''' A user close needs a Yes, and any other answer cancels the close. Killing the encoder lets
    ''' WaitForExit in the worker return; errors from a process already gone are ignored.
    ''' </summary>
    Private Sub ProgressFreeDTS_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If bClosedByBackGroundWorker = False Then
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                e.Cancel = True
                Exit Sub
            End If
            Try
                'Kill or Exit the process
                Dim p As System.Diagnostics.Process
                p = System.Diagnostics.Process.GetProcessById(ProcessId)
                p.Kill()
            Catch ex As Exception

            End Try

            AudioMuxer.glbCancel = True
            ChangeDirectory(strCurDir)
            BackgroundWorker1.CancelAsync()
        End If
    End Sub

    Private Sub ProgressFreeDTS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont

        Dim iXpos, iYpos As Double
        ' With an owner at (100, 100) sized 800x600 and this form 400x200, the centred position is
        ' (300, 300) before AdjustPositionOnScreen.
        If Me.Owner IsNot Nothing Then
            iXpos = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            iYpos = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        Else
            iXpos = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            iYpos = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AudioMuxer.AdjustPositionOnScreen(iXpos, iYpos)
        Me.Location = New System.Drawing.Point(CInt(iXpos), CInt(iYpos))
        strFormTitle = Me.Text
        DisplayText(AudioMuxer.glbDisplayText)
        If AudioMuxer.glbWindowMinimized = True Then
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.WindowState = FormWindowState.Normal
        End If
        ProgressBar1.Maximum = 100
        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        ProgressLabel.Text = "0%"
        ButtonStart.Visible = True
        ButtonStart.PerformClick() 'Start closes autmatically
        ButtonStart.Visible = False
    End Sub

    Private Delegate Sub UpdateProgressDelegate()

    Private Sub UpdateProgress()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New UpdateProgressDelegate(AddressOf UpdateProgress))
            Exit Sub
        End If
        ' ProgressBar.Value throws above Maximum, so the value is clamped first.
        If iProgressCounter > ProgressBar1.Maximum Then iProgressCounter = ProgressBar1.Maximum
        ProgressBar1.Value = iProgressCounter
        ProgressLabel.Text = iProgressCounter & "%"
        If AudioMuxer.glbWindowMinimized Then
            Me.Text = "Encoding... " & ProgressLabel.Text
        Else
            Me.Text = strFormTitle
        End If
        ProgressBar1.Refresh()
    End Sub

    ''' <summary>
    ''' Progress comes from stderr. For "Encoding... 1:23 [45.6%]" the text between "[" and "%]" is
    ''' 45.6, and Int makes it 45.
    ''' </summary>
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As System.Diagnostics.DataReceivedEventArgs)
        If String.IsNullOrEmpty(xout.Data) Then Exit Sub
        'Progress lines: Encoding... m:ss [xx.x%]
        If xout.Data.StartsWith("Encoding...") Then
            Dim ipos1 As Int32 = InStr(xout.Data, "[")
            Dim ipos2 As Int32 = InStr(xout.Data, "%]")
            ' Needs "%]" after "["; a line without "%]" gives position 0 and is skipped.
            If ipos2 > ipos1 Then
                iProgressCounter = CInt(Int(Val(Mid(xout.Data, ipos1 + 1, ipos2 - ipos1 - 1))))
                UpdateProgress()
            End If
            Exit Sub
        End If
        ' Every non-progress line is kept, so the log written by DoWork holds all the encoder's
        ' messages.
        AudioMuxer.glbReturnString += xout.Data + vbCrLf
        DebugPrint("ffdcaenc --> " & xout.Data)
    End Sub

    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As System.EventArgs)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Starts exe hidden with one stream redirected to OnErrorReceived and blocks until it exits.
    ''' The untimed WaitForExit also drains that stream before the process is disposed.
    ''' </summary>
    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim p As New System.Diagnostics.Process
        With p.StartInfo
            .FileName = exe
            If args <> "" Then .Arguments = args
            .UseShellExecute = False
            .RedirectStandardError = bReDirectError
            .RedirectStandardOutput = Not bReDirectError
            .CreateNoWindow = True
        End With
        p.EnableRaisingEvents = True  'must be please
        AddHandler p.Exited, AddressOf OnProcessExited


        'multi-threading
        If bReDirectError = True Then
            AddHandler p.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler p.OutputDataReceived, AddressOf OnErrorReceived
        End If

        p.Start()
        ProcessId = p.Id

        If bReDirectError = True Then
            p.BeginErrorReadLine()
        Else
            p.BeginOutputReadLine()
        End If
        p.WaitForExit()
        p.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        AudioMuxer.glbReturnString = ""
        ' A missing encoder isn't run; an error text becomes the log content instead.
        If IO.File.Exists(AudioMuxer.glbFreeDTSPath) Then
            Dim strDirectory As String = AudioMuxer.ReturnDirectoryName(AudioMuxer.glbFreeDTSPath)
            strCurDir = Environment.CurrentDirectory
            ' If the encoder's folder can't be entered, the worker returns before the log is
            ' written.
            Dim bData As Boolean = ChangeDirectory(strDirectory)
            If bData = False Then Exit Sub

            'L | R | C | LFE | SL | SR | <out> | <type> | <kbps>  -->  ffdcaenc -m -0 L -1 R -2 C -3 LFE -4 SL -5 SR -o out -b kbps
            Dim strArray() As String = Split(AudioMuxer.glbArgumentString, " | ")
            AudioMuxer.glbArgumentString = "-m"
            For i As Integer = 0 To 5
                If strArray(i).Trim <> "" Then AudioMuxer.glbArgumentString += " -" & i & " """ & strArray(i).Trim & """"
            Next
            AudioMuxer.glbArgumentString += " -o """ & strArray(6) & """ -b " & strArray(8)
            'DTS in WAV (CD): 14-bit words, little endian; the WAV header is added afterwards
            If strArray(7) = ".dts.wav" Then AudioMuxer.glbArgumentString += " -e -r"
            DebugPrint("ffdcaenc --> " & AudioMuxer.glbArgumentString)
            ' Started by bare file name after the switch into its folder, with stderr redirected
            ' for progress.
            RunInBackground(ReturnFilename(AudioMuxer.glbFreeDTSPath), True, AudioMuxer.glbArgumentString)
            ChangeDirectory(strCurDir)
        Else
            AudioMuxer.glbReturnString = "ERROR: ffdcaenc """ + AudioMuxer.glbFreeDTSPath + """ not found"
        End If

        'Write the output to the HD
        Dim swLog As New System.IO.StreamWriter(AudioMuxer.glbAppDataPath + "\Encoding\freedts.log", False, AudioMuxer.glbLatin1Encoding)
        swLog.WriteLine(AudioMuxer.glbReturnString)
        swLog.Close()
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Minimizing hides the owner and its owner; restoring shows them again only if
    ''' glbWindowMinimized records that they were hidden.
    ''' </summary>
    Private Sub ProgressFreeDTS_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Owner IsNot Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                AudioMuxer.glbWindowMinimized = True
                Me.Owner.Visible = False
                If Me.Owner.Owner IsNot Nothing Then Me.Owner.Owner.Visible = False
            ElseIf AudioMuxer.glbWindowMinimized = True And Me.WindowState = FormWindowState.Normal Then
                AudioMuxer.glbWindowMinimized = False
                Me.Owner.Visible = True
                If Me.Owner.Owner IsNot Nothing Then Me.Owner.Owner.Visible = True
            End If
        End If
    End Sub
End Class

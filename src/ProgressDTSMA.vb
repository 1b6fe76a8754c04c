' Runs the hand-off of a prepared set of mono WAV files to an external encoder and shows the
' progress of that job. Load lists the files and clicks a hidden button, which starts the
' background worker. The worker starts or finds the encoder window, places this form beside it,
' and then polls until the encoder closes, the user cancels, or the job's output is reported. A
' file-system watcher reads the job's queue XML to get the output name, and marks the output as
' created when that XML is deleted. The worker's completion closes the form, and the closing
' handler sets AudioMuxer.glbCancel unless an output was produced.
Imports System.Threading
Imports System.IO
Imports System.Environment
Imports System.Windows.Forms.DataFormats
Imports Microsoft.VisualBasic.FileIO
Imports System.ComponentModel
Imports System.Xml

Public Class ProgressDTSMA
    Dim strCurDir As String
    Dim strFormTitle As String
    ''' <summary>
    ''' Set only by FSWGeneralHandler when the captured queue XML is deleted. It ends the worker's
    ''' wait loop and stops the close handler from setting the cancel flag.
    ''' </summary>
    Dim bOutputFileCreated As Boolean
    Dim bForceExit As Boolean
    ''' <summary>
    ''' True only when the worker closes the form, so FormClosing can tell that close apart from a
    ''' user close that needs confirmation.
    ''' </summary>
    Dim bClosedByBackGroundWorker As Boolean
    ''' <summary>
    ''' Full path of the first queue XML captured. An empty string means no job has been captured
    ''' yet.
    ''' </summary>
    Dim xmlQueueFile As String
    Dim SuiteWindow As IntPtr
    Dim MainWindow As IntPtr
    Dim rctSuite As RECT

    Private Delegate Sub DisplayTextDelegate(ByVal strTemp As String)

    ''' <summary>
    ''' Fits a path into the label by cutting leading folders until the label is narrower than the
    ''' form minus 50 pixels. For example, "C:\a\b\x.wav" becomes "a\b\x.wav" and is shown as
    ''' "..\a\b\x.wav". If no backslash is left, single characters are cut and the prefix is "..".
    ''' Calls from other threads are posted back to the UI thread.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        If Not (Me.InvokeRequired) Then
            Dim iTextLenth As Integer
            Dim iPos As Integer
            Dim bFirstCharRemoved As Boolean

            iTextLenth = Len(strTemp)
            bFirstCharRemoved = False
            TextLabel.Text = strTemp
            Do While TextLabel.Width > (Me.Width - 50)
                iPos = InStr(strTemp, "\")
                If iPos > 0 Then
                    ' InStr is 1-based, so Substring(iPos) also drops the backslash itself.
                    strTemp = strTemp.Substring(iPos).Trim
                Else
                    strTemp = strTemp.Substring(1).Trim
                    bFirstCharRemoved = True
                End If
                TextLabel.Text = strTemp
            Loop
            ' The prefix is added only when something was cut, so text that fits is shown
            ' unchanged.
            If Len(strTemp) <> iTextLenth Then
                If bFirstCharRemoved Then
                    TextLabel.Text = ".." & strTemp
                Else
                    TextLabel.Text = "..\" & strTemp
                End If
            End If
        Else
            Me.BeginInvoke(New DisplayTextDelegate(AddressOf DisplayText), strTemp)
        End If
    End Sub

    Private Sub ProgressDTSMA_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not bClosedByBackGroundWorker Then
            ' A Yes answer also ends the worker's polling loop within one 2-second sleep, through
            ' bForceExit.
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                bForceExit = True
                AudioMuxer.glbCancel = True
            Else
                ' A No answer keeps the form open, and the job goes on.
                e.Cancel = True
            End If
        Else
            ' A close by the worker without a reported output still counts as a cancel for the
            ' caller.
            If Not bOutputFileCreated Then
                AudioMuxer.glbCancel = True
            End If
        End If
    End Sub

    Private Sub ProgressDTSMA_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Me.Font = SystemFonts.MessageBoxFont

        Dim XPos As Double
        Dim YPos As Double

        ' The form is centred on its owner, or on the primary working area if it has no owner,
        ' before AudioMuxer.AdjustPositionOnScreen may shift the point.
        If Me.Owner IsNot Nothing Then
            XPos = ((Me.Owner.Location.X + (Me.Owner.Width / 2)) - (Me.Width / 2))
            YPos = ((Me.Owner.Location.Y + (Me.Owner.Height / 2)) - (Me.Height / 2))

        Else
            XPos = ((Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2))
            YPos = ((Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2))
        End If

        AudioMuxer.AdjustPositionOnScreen(XPos, YPos)
        Me.Location = New Point(XPos, YPos)

        strFormTitle = Me.Text
        DisplayText("")
        Me.WindowState = FormWindowState.Normal
        ProgressBar1.Style = ProgressBarStyle.Marquee
        ProgressBar1.MarqueeAnimationSpeed = 50
        ProgressBar1.Visible = False
        InfoLabel.Text = ""

        ' The file list has to be filled before the worker starts, because the user drags files
        ' from it once the encoder is up.
        UpdateListMonoWavs(AudioMuxer.glbArgumentString)

        ButtonStart.Visible = True
        ' The button is shown only long enough for the click to start the worker, then hidden
        ' again.
        ButtonStart.PerformClick()
        ButtonStart.Visible = False

        ' The handle is read here and used by the worker thread to move this window.
        MainWindow = Me.Handle()

    End Sub

    Private Sub FSWGeneralHandler(sender As System.Object, e As System.IO.FileSystemEventArgs)
        Dim xmlFile As XmlDocument = New XmlDocument
        xmlFile.XmlResolver = Nothing

        ' Only the first XML change is taken while no job is captured, so later queue files are
        ' ignored.
        If ((e.ChangeType = IO.WatcherChangeTypes.Changed) And
            (e.FullPath.EndsWith(".xml")) And
            xmlQueueFile = "") Then
            xmlQueueFile = e.FullPath
            Try
                xmlFile.Load(xmlQueueFile)
                ' The output path is the queue job's directory, file name and file type joined
                ' with no separator.
                AudioMuxer.glbNameOfDTSHDFile = xmlFile.SelectSingleNode("job/savetodirectory/text()").Value &
                    xmlFile.SelectSingleNode("job/savetofilename/text()").Value &
                    xmlFile.SelectSingleNode("job/filetype/text()").Value
            Catch ex As Exception
                ' still being written or locked by the encoder: read it at its next change
                xmlQueueFile = ""
                Exit Sub
            End Try
            DisplayText(AudioMuxer.glbNameOfDTSHDFile)
            ProgressBar1.Visible = True
            AudioMuxer.SetWindowPos(MainWindow, AudioMuxer.HWND_TOP, 0, 0, 0, 0, 67)
        ElseIf (e.ChangeType = IO.WatcherChangeTypes.Deleted) And
            (e.FullPath = xmlQueueFile) Then
            bOutputFileCreated = True
        End If
    End Sub

    ''' <summary>
    ''' Starts the process without waiting for it. Either stderr or stdout is redirected, never
    ''' both, and asynchronous reading starts on that one stream.
    ''' </summary>
    Private Sub RunInBackground(exe As String, bReDirectError As Boolean, args As String)
        Dim myProcess As Process = New Process

        myProcess.StartInfo.FileName = exe
        If (args <> "") Then myProcess.StartInfo.Arguments = args
        myProcess.StartInfo.UseShellExecute = False
        myProcess.StartInfo.RedirectStandardError = bReDirectError
        myProcess.StartInfo.RedirectStandardOutput = Not bReDirectError
        myProcess.StartInfo.CreateNoWindow = True
        myProcess.EnableRaisingEvents = True
        myProcess.Start()
        If bReDirectError Then
            myProcess.BeginErrorReadLine()
        Else
            myProcess.BeginOutputReadLine()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Sorts the newline-separated paths into eight fixed channel slots by suffix, ignoring case. A
    ''' later match overwrites an earlier one in the same slot, and unmatched lines are dropped.
    ''' Nodes are added in slot order, so a ".L.wav" file comes first, matching the "start with the
    ''' Left channel" prompt.
    ''' </summary>
    Private Sub UpdateListMonoWavs(strListOfMonoWavs As String)

        Dim arrListOfMonoWavs(7) As String
        Dim i As Integer
        Dim arrStringsSplit() As String
        Dim strInfo As String

        For i = 0 To UBound(arrListOfMonoWavs)
            arrListOfMonoWavs(i) = ""
        Next

        arrStringsSplit = Split(strListOfMonoWavs, vbCrLf)

        For i = 0 To UBound(arrStringsSplit)
            If arrStringsSplit(i).ToLower.EndsWith(".l.wav") Then
                arrListOfMonoWavs(0) = arrStringsSplit(i)
            ElseIf arrStringsSplit(i).ToLower.EndsWith(".r.wav") Then
                arrListOfMonoWavs(1) = arrStringsSplit(i)
            ElseIf arrStringsSplit(i).ToLower.EndsWith(".c.wav") Then
                arrListOfMonoWavs(2) = arrStringsSplit(i)
            ElseIf arrStringsSplit(i).ToLower.EndsWith(".lfe.wav") Then
                arrListOfMonoWavs(3) = arrStringsSplit(i)
            ElseIf arrStringsSplit(i).ToLower.EndsWith(".ls.wav") Or
                    arrStringsSplit(i).ToLower.EndsWith(".lss.wav") Then
                arrListOfMonoWavs(4) = arrStringsSplit(i)
            ElseIf arrStringsSplit(i).ToLower.EndsWith(".rs.wav") Or
                   arrStringsSplit(i).ToLower.EndsWith(".rss.wav") Then
                arrListOfMonoWavs(5) = arrStringsSplit(i)
            ElseIf arrStringsSplit(i).ToLower.EndsWith(".lsr.wav") Or
                    arrStringsSplit(i).ToLower.EndsWith(".cs.wav") Then
                arrListOfMonoWavs(6) = arrStringsSplit(i)
            ElseIf arrStringsSplit(i).ToLower.EndsWith(".rsr.wav") Then
                arrListOfMonoWavs(7) = arrStringsSplit(i)
            End If
        Next

        TreeViewAudio.Nodes.Clear()
        For i = 0 To UBound(arrListOfMonoWavs)
            If arrListOfMonoWavs(i) <> "" Then
                TreeViewAudio.Nodes.Add(arrListOfMonoWavs(i))
            End If
        Next
        If TreeViewAudio.Nodes.Count > 0 Then
            TreeViewAudio.SelectedNode = TreeViewAudio.Nodes(0)
            TreeViewAudio.SelectedNode.EnsureVisible()

            ' Media info is shown only for the first node, and only when the lookup returns text
            ' that is not an error.
            strInfo = AudioToolBox.GetMediaInfo(TreeViewAudio.SelectedNode.Text, "duration|bitdepth|samplerate", True, False)
            If (strInfo <> "") And Not (strInfo.StartsWith("<ERROR>")) Then
                InfoLabel.Text = "Info: " & strInfo
            End If
        End If

    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        ' When the encoder option is off, the worker returns at once and completion closes the
        ' form.
        If AudioMuxer.glbDTSHDEncoder Then
            Dim bValidPath As Boolean
            Dim strPath As String
            Dim iTopBorderSize As Integer = 0
            Dim iBorderSize As Integer = 0
            Dim iXPos As Integer
            Dim iYPos As Integer

            bOutputFileCreated = False
            bForceExit = False

            SuiteWindow = AudioMuxer.FindWindow(Nothing, "DTS-HD Master Audio Suite Encoder")
            ' The encoder is launched from its own folder, and the working directory is restored
            ' afterwards. If the executable or the folder is missing, the worker exits, which
            ' closes the form.
            If SuiteWindow = 0 Then
                If File.Exists(AudioMuxer.glbDTSHDEncoderPath & "dtshd.exe") Then
                    strPath = AudioMuxer.glbDTSHDEncoderPath
                    strCurDir = System.Environment.CurrentDirectory
                    bValidPath = AudioToolBox.ChangeDirectory(strPath)
                    If bValidPath Then
                        DisplayText("DTS-HD Master Audio Suite Encoder is being started...")
                        RunInBackground("dtshd.exe", False, "")
                        AudioToolBox.ChangeDirectory(strCurDir)
                        AudioMuxer.glbAMStartedDTSHD = True
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            End If
            ' Waits, without sleeping, until the launched encoder's window exists.
            While SuiteWindow = 0
                SuiteWindow = AudioMuxer.FindWindow(Nothing, "DTS-HD Master Audio Suite Encoder")
            End While

            With FSW
                ' Watches the user's encoder queue folder, including subfolders, for file-name,
                ' folder-name and write changes.
                .Path = GetFolderPath(SpecialFolder.UserProfile) & "\.DTS\MAS-SAS\Queue"
                .IncludeSubdirectories = True
                .NotifyFilter = IO.NotifyFilters.FileName Or
                    IO.NotifyFilters.DirectoryName Or
                    IO.NotifyFilters.LastWrite

                AddHandler .Changed, AddressOf FSWGeneralHandler
                AddHandler .Created, AddressOf FSWGeneralHandler
                AddHandler .Deleted, AddressOf FSWGeneralHandler
            End With

            AudioMuxer.ShowWindow(SuiteWindow, 1)
            ' Setting topmost and then not-topmost brings the encoder window to the front without
            ' leaving it pinned there.
            AudioMuxer.SetWindowPos(SuiteWindow, AudioMuxer.HWND_TOPMOST, 0, 0, 0, 0, 3)
            AudioMuxer.SetWindowPos(SuiteWindow, AudioMuxer.HWND_NOTOPMOST, 0, 0, 0, 0, 3)

            rctSuite.Left = 0
            rctSuite.Top = 0
            rctSuite.Right = 0
            rctSuite.Bottom = 0

            ' Polls every 500 ms until GetWindowRect reports a rectangle whose left or right edge
            ' is non-zero.
            Do While (rctSuite.Left = 0) And (rctSuite.Right = 0)
                Thread.Sleep(500)
                AudioMuxer.GetWindowRect(SuiteWindow, rctSuite)
            Loop

            iBorderSize = SystemInformation.FixedFrameBorderSize.Width + SystemInformation.Border3DSize.Width + 1
            ' Places this form just left of the encoder, with the bottom edges aligned. For
            ' example, encoder left 800, form width 400 and border 4 give x = 800 − 400 − 8 = 392.
            iXPos = (rctSuite.Left - Me.Size.Width - (2 * iBorderSize))
            iYPos = (rctSuite.Bottom - Me.Size.Height + iTopBorderSize)

            ' If more than half of the form would fall off the left side, it snaps to the working
            ' area's left edge.
            If (iXPos + Me.Size.Width) < (Me.Size.Width / 2) Then
                iXPos = SystemInformation.WorkingArea.X
            End If
            ' The form is moved up only when its vertical middle would fall below the working
            ' area.
            If (iYPos + (Me.Size.Height / 2)) > (SystemInformation.WorkingArea.Y + SystemInformation.WorkingArea.Height) Then
                iYPos = (SystemInformation.WorkingArea.Y + SystemInformation.WorkingArea.Height) - Me.Size.Height
            End If

            AudioMuxer.ShowWindow(MainWindow, 1)
            AudioMuxer.SetWindowPos(MainWindow, AudioMuxer.HWND_TOPMOST, iXPos, iYPos, 0, 0, 3)
            AudioMuxer.SetWindowPos(MainWindow, AudioMuxer.HWND_NOTOPMOST, iXPos, iYPos, 0, 0, 3)
            AudioMuxer.SetWindowPos(MainWindow, AudioMuxer.HWND_TOP, iXPos, iYPos, 0, 0, 65)

            DisplayText("Drag and drop the file(s) into the application. Start with the Left channel.")

            ' Rechecks every 2 seconds. It stops when the encoder window is gone, the output is
            ' reported, or the user forces an exit.
            While (SuiteWindow <> 0) And (Not bOutputFileCreated) And (Not bForceExit)
                Thread.Sleep(2000)
                SuiteWindow = AudioMuxer.FindWindow(Nothing, "DTS-HD Master Audio Suite Encoder")
            End While

        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        bClosedByBackGroundWorker = True
        ' Stops watcher events before closing, so no handler runs against a closing form.
        FSW.EnableRaisingEvents = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Dragging a node offers its text as a file-drop path, so the file can be dropped into the
    ''' encoder window.
    ''' </summary>
    Private Sub TreeViewAudio_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TreeViewAudio.MouseDown
        Dim NodeClicked As TreeNode
        ' Store the node that we're dragging.
        NodeClicked = Me.TreeViewAudio.GetNodeAt(e.X, e.Y)
        If Not (NodeClicked Is Nothing) Then
            Me.TreeViewAudio.SelectedNode = NodeClicked
            Dim DragDataObject As DataObject
            DragDataObject = New DataObject(DataFormats.FileDrop, New String() {Me.TreeViewAudio.SelectedNode.Text})
            TreeViewAudio.DoDragDrop(DragDataObject, DragDropEffects.Copy)
        End If
    End Sub

End Class

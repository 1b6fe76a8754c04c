''' <summary>
''' Loads one Matroska file, lists its audio streams in a tree, and extracts a chosen stream to its
''' own file, with optional conversion to SPDIF WAV or FLAC, retagging and chapter splitting. A file
''' arrives from the open dialog or a drop and goes to AddMatroskaFile. That method runs the
''' ProgressAudio parse and rebuilds the tree from the log, and NumberOfChapters adds a chapter note
''' to the root. ButtonExtract_Click reads the selected node's text to choose format and extension,
''' asks for an output name, and gets chapter points through ReadChapterPoints. It then runs a chain
''' of progress dialogs and hands the result to the AudioMuxer list. Every external step is driven
''' through AudioMuxer globals (glbArgumentString, glbCancel, glbReturnString, glbSuccess), which
''' are set before each modal dialog and read right after it closes.
''' </summary>
Public Class AudioMKV
    ''' <summary>
    ''' Shared by every instance of the form. While True, the open dialog keeps its default folder
    ''' and AddMatroskaFile does not record ReadDirectory; SelectAudio_Click clears it the first
    ''' time it runs.
    ''' </summary>
    Public Shared bFirstTimeSelectLoaded As Boolean = True
    ''' <summary>
    ''' Same scheme for the save dialog: the first extraction starts in the dialog's default folder,
    ''' and later ones start in WriteDirectory.
    ''' </summary>
    Public Shared bFirstTimeExtractLoaded As Boolean = True
    ''' <summary>
    ''' Duration from AudioToolBox.GetDuration, taken when the file is parsed. It is attached as a
    ''' "|len=" suffix when an unconverted extracted file is added to the main list.
    ''' </summary>
    Private tmpDuration As String = ""
    Private ReadDirectory As String = ""
    Private WriteDirectory As String = ""
    Private InputFileName As String = ""
    ''' <summary>
    ''' Chapter count from the last NumberOfChapters call. Extraction tries to pull chapter points
    ''' only when this is above zero; otherwise an empty cue file is created instead.
    ''' </summary>
    Private numChapters As Integer = 0
    ''' <summary>
    ''' A single report dialog reused by the double-click and menu handlers; only its title and text
    ''' change between uses.
    ''' </summary>
    Private LogReport As New DialogLogReport

    ''' <summary>
    ''' Makes the form visible again after a progress dialog or an error. If the application was
    ''' recorded as minimized, the owner is shown too and the global flag is cleared, so later calls
    ''' do not reshow it.
    ''' </summary>
    Private Sub ShowMainForm()
        Me.Visible = True
        If AudioMuxer.glbWindowMinimized Then
            If Not Owner Is Nothing Then Owner.Visible = True
            AudioMuxer.glbWindowMinimized = False
        End If
    End Sub
    ''' <summary>
    ''' Fits a path into the label. While the label is wider than the room beside the two buttons
    ''' (form width minus 50 minus both button widths), it strips everything up to and including the
    ''' first backslash. When no backslash is left, it drops one character at a time. Example:
    ''' "C:\Music\Live\Set.mkv" too wide becomes "Music\Live\Set.mkv" and is shown as
    ''' "..\Music\Live\Set.mkv"; if characters had to be cut, the prefix is ".." instead.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim OrigLen As Integer = Len(strTemp)
        Dim bGenericName As Boolean = False

        Me.TextLabel.Text = strTemp
        ' The width is measured again after each new text is assigned, so the loop depends on the
        ' label resizing itself to its text.
        While (Me.TextLabel.Width > (Me.Width - 50 - Me.SelectAudio.Width - Me.ClearAudioList.Width))
            Dim intTemp As Integer = InStr(strTemp, "\")
            If intTemp > 0 Then
                strTemp = strTemp.Substring(intTemp).Trim
            Else
                strTemp = strTemp.Substring(1).Trim
                bGenericName = True
            End If
            Me.TextLabel.Text = strTemp
        End While

        ' Comparing against the original length tells whether anything was cut; a path that fitted
        ' first time gets no prefix.
        If Len(strTemp) <> OrigLen Then
            If bGenericName Then
                Me.TextLabel.Text = ".." & strTemp
            Else
                Me.TextLabel.Text = "..\" & strTemp
            End If
        End If

    End Sub
    ''' <summary>
    ''' Clears the previous tree first, so only one file is ever listed and its node is always the
    ''' last, and only, root node that ButtonExtract_Click indexes into.
    ''' </summary>
    Private Sub AddMatroskaFile(ByVal Filename As String)
        Dim AudioNumber As Integer
        Dim TrackNumber As Integer
        Dim bGotToContain As Boolean
        Dim bGotEncodingInfo As Boolean
        Dim bModifyLine As Boolean
        Dim bTestLine As Boolean
        Dim FileReadString As String

        Me.TreeViewAudio.Nodes.Clear()
        Me.TextLabel.Text = ""

        ' The folder is remembered only once a dialog has been shown, matching how
        ' SelectAudio_Click uses ReadDirectory.
        If Not (bFirstTimeSelectLoaded) Then
            ReadDirectory = AudioMuxer.ReturnDirectoryName(Filename)
        End If
        InputFileName = Filename

        ' ProgressAudio takes its job from AudioMuxer globals, so they must be set before
        ' ShowDialog. The argument is the quoted input name followed by -progressnumbers.
        ' glbCancel is reset so an earlier cancel does not carry over. Results come back through
        ' glbReturnString and the log file read below.
        Dim ProgressAudio As New ProgressAudio
        AudioMuxer.glbCancel = False
        AudioMuxer.glbShowProgress = True
        AudioMuxer.glbNameOfInputFile = Filename
        AudioMuxer.glbDisplayText = AudioMuxer.glbNameOfInputFile
        AudioMuxer.glbArgumentString = """" & AudioMuxer.glbNameOfInputFile & """" & " -progressnumbers"

        ' The process window flag is switched off only for this parsing run and is restored as
        ' soon as the modal dialog closes.
        AudioMuxer.glbShowProcess = False
        ProgressAudio.Text = "Parsing In Progress..."
        ProgressAudio.Owner = Me
        ProgressAudio.ShowDialog()
        ProgressAudio.Dispose()
        AudioMuxer.glbShowProcess = True

        If (Not AudioMuxer.glbCancel) Then
            ' Parsing counts as failed if the log file is missing or the returned text contains
            ' "<ERROR>", and both cases show the same message. A cancelled run shows nothing at
            ' all.
            If IO.File.Exists(AudioMuxer.glbAppDataPath & "\Eac3to\log.txt") And Not AudioMuxer.glbReturnString.Contains("<ERROR>") Then
                Try

                    tmpDuration = AudioToolBox.GetDuration(AudioMuxer.glbNameOfInputFile)

                    Using iFile As New IO.StreamReader(AudioMuxer.glbAppDataPath & "\Eac3to\log.txt", AudioMuxer.glbLatin1Encoding)

                    bTestLine = False
                    bModifyLine = False
                    bGotToContain = False
                    ' Line-driven state machine over the log. Lines are skipped until one begins
                    ' with "-". bGotToContain then makes the next line the root node. After that,
                    ' qualifying stream lines become level-1 children, and bModifyLine lets the
                    ' single line after a stream become that stream's detail child.
                    While iFile.EndOfStream = False
                        FileReadString = iFile.ReadLine
                        If bTestLine Then
                            If bGotToContain Then
                                ' Root text is the trimmed line with NUL characters removed, plus
                                ' the chapter note. The NumberOfChapters call also refreshes
                                ' numChapters as a side effect through its ByRef argument. Image 6
                                ' marks the file node.
                                Me.TreeViewAudio.Nodes.Add(FileReadString.Trim.Replace(Chr(0), "") & " " & NumberOfChapters(Filename, numChapters))
                                Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).ImageIndex = 6
                                Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).SelectedImageIndex = 6
                                bGotToContain = False
                            Else
                                ' A stream line is an unindented line containing a colon and one
                                ' of the codec keywords, matched case-insensitively. For example,
                                ' "3: AC3, 5.1 channels" becomes a level-1 node. An unindented
                                ' line with a colon but no keyword is dropped and leaves
                                ' bModifyLine unchanged.
                                If FileReadString.Contains(":") And Not FileReadString.StartsWith(" ") Then
                                    If FileReadString.ToLower.Contains("dts") Or FileReadString.ToLower.Contains("ac3") Or FileReadString.ToLower.Contains("pcm") _
                                        Or FileReadString.ToLower.Contains("true") Or FileReadString.ToLower.Contains("aac") Or FileReadString.ToLower.Contains("vorbis") _
                                        Or FileReadString.ToLower.Contains("wavpack") Or FileReadString.ToLower.Contains("flac") Then
                                        Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Add(FileReadString.Trim.Replace(Chr(0), ""))
                                        AudioNumber = Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Count
                                        Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Item(AudioNumber - 1).ImageIndex = 1
                                        Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Item(AudioNumber - 1).SelectedImageIndex = 1
                                        bModifyLine = True
                                    End If
                                Else
                                    ' Only the first non-stream line after a stream line is added
                                    ' beneath it, as a level-2 detail node. Resetting bModifyLine
                                    ' makes later lines of that kind be ignored until the next
                                    ' stream appears.
                                    If bModifyLine Then
                                        bModifyLine = False
                                        AudioNumber = Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Count
                                        Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Item(AudioNumber - 1).Nodes.Add(FileReadString.Trim.Replace(Chr(0), ""))
                                        AudioNumber = Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Count
                                        TrackNumber = Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Item(AudioNumber - 1).Nodes.Count
                                        Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Item(AudioNumber - 1).Nodes.Item(TrackNumber - 1).ImageIndex = 1
                                        Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Item(AudioNumber - 1).Nodes.Item(TrackNumber - 1).SelectedImageIndex = 1
                                    End If
                                End If
                            End If
                        Else
                            If FileReadString.StartsWith("-") Then
                                bTestLine = True
                                bGotToContain = True
                            End If
                        End If
                    End While

                    End Using

                    ' These steps are reached only after a full read: show the shortened path,
                    ' restore the main form, and focus and expand the tree so that every stream
                    ' and detail line is visible.
                    DisplayText(Filename)
                    ShowMainForm()
                    Me.TreeViewAudio.Focus()
                    Me.TreeViewAudio.ExpandAll()

                Catch ex As Exception
                    ' Any exception while getting the duration or reading the log ends up here.
                    ' Nodes added before the failure remain in the tree.
                    ShowMainForm()
                    MsgBox("An Error has occurred when parsing " & """" & AudioMuxer.glbNameOfInputFile & """" & ".", MsgBoxStyle.Exclamation, "Error message")
                End Try
            Else
                ShowMainForm()
                MsgBox("An Error has occurred when parsing " & """" & AudioMuxer.glbNameOfInputFile & """" & ".", MsgBoxStyle.Exclamation, "Error message")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Configures the open dialog for a single existing .mkv or .mka file. The first call leaves
    ''' InitialDirectory unset and clears the shared flag; later calls start in ReadDirectory. Only
    ''' an OK result loads the file.
    ''' </summary>
    Private Sub SelectAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAudio.Click
        With Me.GetAudioDialog
            Dim ShowDialogTest As DialogResult

            .FileName = ""
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DereferenceLinks = True
            .Tag = False
            .Filter = "Matroska Files (*.mkv, *.mka)|*.mkv;*.mka"
            .Multiselect = False
            .RestoreDirectory = False
            If bFirstTimeSelectLoaded Then
                bFirstTimeSelectLoaded = False
            Else
                .InitialDirectory = ReadDirectory
            End If
            .ShowHelp = True
            .ShowReadOnly = False
            .Title = "Select Matroska File"
            .ValidateNames = True

            ShowDialogTest = .ShowDialog()

            If ShowDialogTest = System.Windows.Forms.DialogResult.OK Then
                AddMatroskaFile(.FileName)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Only the first dropped path is loaded; DragEnter has already restricted the drop to .mkv or
    ''' .mka names.
    ''' </summary>
    Private Sub TreeViewAudio_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeViewAudio.DragDrop
        Dim paths() As String
        paths = e.Data.GetData("FileDrop", False)
        If paths.Length >= 1 Then
            AddMatroskaFile(paths(0))
        End If
    End Sub

    ''' <summary>
    ''' Allows a drop only when the data is a file drop whose first path ends in .mkv or .mka,
    ''' compared in lower case. For other data the paths array is read as Nothing, but the
    ''' GetDataPresent check sends that case to the None branch before it is used.
    ''' </summary>
    Private Sub TreeViewAudio_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeViewAudio.DragEnter
        Dim FileNameString As String
        Dim paths() As String

        paths = e.Data.GetData("FileDrop", False)
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            If paths.Length >= 1 Then
                FileNameString = paths(0).ToLower
                If FileNameString.EndsWith(".mkv") Or FileNameString.EndsWith(".mka") Then
                    e.Effect = DragDropEffects.All
                Else
                    e.Effect = DragDropEffects.None
                End If
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Returns a "(N chapters)" note and sets iChapters through ByRef. For anything it cannot
    ''' parse, it returns an empty string and zero.
    ''' </summary>
    Private Function NumberOfChapters(ByVal strInputFile As String, ByRef iChapters As Integer) As String
        Dim iPos1 As Integer
        Dim iPos2 As Integer
        Dim strChapterLine As String
        Dim strReturn As String = ""

        iChapters = 0

        strChapterLine = AudioToolBox.ExtractInfoForMKV(strInputFile)


        If Not (strChapterLine = "") Then
            ' InStr is 1-based and returns 0 when the text is not found; adding 10 skips the
            ' "Chapters: " label itself. Example: the label found at position 5 gives a start of
            ' 15. The next space at 17 makes Mid(…, 15, 2) return "12", so the result is "(12
            ' chapters)" and iChapters is 12.
            iPos2 = InStr(strChapterLine, "Chapters: ")
            If Not (iPos2 = 0) Then
                iPos2 = iPos2 + 10
                iPos1 = InStr(iPos2, strChapterLine, " ")
                ' The count must be followed by a space. A number at the very end of the info
                ' string gives no note and zero chapters.
                If Not (iPos1 = 0) Then
                    Dim strTemp As String = Mid(strChapterLine, iPos2, iPos1 - iPos2).Trim
                    ' iPos2 is reused as the parse target. Non-numeric text leaves iChapters at
                    ' the zero set above.
                    If Int32.TryParse(strTemp, iPos2) Then
                        iChapters = iPos2
                        strReturn = "(" & Trim(Str(iChapters)) & " chapters)"
                    End If
                End If
            End If
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' Runs the external chapter extraction into ChapterFile and reports whether that file
    ''' appeared. The working directory is switched to the Muxing folder under the app data path for
    ''' the run and restored afterwards. If the switch fails, the function returns False before
    ''' anything else is done.
    ''' </summary>
    Private Function ReadChapterPoints(ByVal strInputFile As String, ByVal ChapterFile As String) As Boolean
        Dim ChapExtraction As String
        Dim WorkingWrite As IO.BinaryWriter
        Dim bSuccess As Boolean = False
        Dim bDirExists As Boolean

        Dim strOldCurrentDirectory As String
        Dim strNewCurrentDirectory As String
        strNewCurrentDirectory = AudioMuxer.glbAppDataPath & "\Muxing"
        strOldCurrentDirectory = Environment.CurrentDirectory
        bDirExists = AudioToolBox.ChangeDirectory(strNewCurrentDirectory)

        If Not bDirExists Then Return bSuccess

        ' Quotes are removed from both names because the command line below wraps each of them in
        ' its own quotes.
        strInputFile = strInputFile.Replace("""", "").Trim

        ChapExtraction = "mkvextract chapters -s " & """" & strInputFile & """" & " -r " & """" & ChapterFile.Replace("""", "") & """"

        ' Any old chapter file is deleted first, so its existence after the command shows that
        ' this run produced it.
        If IO.File.Exists(ChapterFile) Then
            AudioToolBox.DeleteFile(ChapterFile)
        End If


        ' Shell with Wait set to True blocks until the hidden command exits, so the existence
        ' check below sees the finished output.
        Shell(ChapExtraction, AppWinStyle.Hide, True)


        If IO.File.Exists(ChapterFile) Then
            bSuccess = True
            ' In-place patch: seek to offset 9 and read that byte, which moves the position to 10.
            ' If the byte is "=", the fixed 12 bytes overwrite offsets 10 to 21 through the same
            ' stream.
            WorkingWrite = New IO.BinaryWriter(IO.File.Open(ChapterFile, IO.FileMode.Open, IO.FileAccess.ReadWrite))
            WorkingWrite.BaseStream.Seek(9, IO.SeekOrigin.Begin)
            If ChrW(WorkingWrite.BaseStream.ReadByte) = "=" Then
                WorkingWrite.BaseStream.Write(New Byte() {48, 48, 58, 48, 48, 58, 48, 48, 46, 48, 48, 48}, 0, 12)
            End If
            WorkingWrite.Close()
        Else
            bSuccess = False
        End If
        ' The previous working directory is restored whether or not the chapter file appeared. The
        ' result of the restore is not used.
        bDirExists = AudioToolBox.ChangeDirectory(strOldCurrentDirectory)

        Return bSuccess

    End Function
    ''' <summary>
    ''' Extracts the selected stream. It checks the selection, chooses the extension and filter from
    ''' the node text, and loops over the save dialog. It then gets chapters, runs the extraction
    ''' and optional conversions, and adds the result to the main list with optional cue processing.
    ''' </summary>
    Private Sub ButtonExtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExtract.Click

        Dim TrackSelect As String = ""
        Dim bCueHasChapters As Boolean
        Dim bLegit As Boolean = True
        Dim bLegitStringExtraction As Boolean = True
        Dim bCancel As Boolean
        Dim bSuccess As Boolean
        Dim SelectedTrack As Integer
        Dim AudioNumber As Integer
        Dim iFile As IO.StreamReader
        Dim FileString As String = ""
        Dim bRawExtraction As Boolean = False
        Dim ChapterInfo As String = ""
        Dim SelectedExtension As String = ""
        Dim FileToTag As String = ""
        Dim FileKind As String = ""

        If Not (Me.TreeViewAudio.SelectedNode Is Nothing) Then
            ' Image 5 marks log nodes added after an extraction; selecting one does nothing. Level
            ' 0 is the file node and gets the message further down. Only stream nodes (level 1)
            ' and their detail lines (level 2) proceed.
            If Not Me.TreeViewAudio.SelectedNode.ImageIndex = 5 Then
                If (Me.TreeViewAudio.SelectedNode.Level > 0) Then
                    ' A detail line maps to its parent stream's index. Indexes count under the
                    ' last root node, which is the only root because every load clears the tree.
                    If (Me.TreeViewAudio.SelectedNode.Level = 2) Then
                        SelectedTrack = Me.TreeViewAudio.SelectedNode.Parent.Index
                    Else
                        SelectedTrack = Me.TreeViewAudio.SelectedNode.Index
                    End If
                    ' The track id is the text before the first colon of the stream node, e.g. "3:
                    ' AC3, 5.1 channels" gives "3".
                    TrackSelect = Mid(Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Item(SelectedTrack).Text, 1, InStr(Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Item(SelectedTrack).Text, ":") - 1)
                    With Me.SaveFileDialog
                        ' The format is chosen from the selected node's own text, so for a detail
                        ' line its text is tested rather than the parent's. Keywords are tried in
                        ' this fixed order and the first match wins.
                        If Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("dts") Then
                            ' DTS text naming one of the high-resolution or lossless variants gets
                            ' .dtshd, with .dts offered as an alternative. Any other DTS is marked
                            ' raw and gets plain .dts.
                            If Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("dts master") Or Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("dts-ma") Or Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("dts-hd") Or Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("dts hi-res") Or Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("dts express") Then

                            Else
                                bRawExtraction = True
                            End If
                            If bRawExtraction Then
                                .DefaultExt = ".dts"
                                .Filter = "DTS Files (*.dts)|*.dts"
                                FileKind = "DTS"
                            Else
                                .DefaultExt = ".dtshd"
                                .Filter = "DTSHD Files (*.dtshd)|*.dtshd|DTS Files|*.dts"
                                FileKind = "DTSHD"
                            End If

                        ElseIf Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("ac3") Then
                            ' AC3 text that also contains "true" gets the combined .thd+ac3 type
                            ' with FileKind TrueHD. Plain AC3 is marked raw.
                            If Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("true") Then

                            Else
                                bRawExtraction = True
                            End If
                            If bRawExtraction Then
                                .DefaultExt = ".ac3"
                                .Filter = "AC3 files (*.ac3)|*.ac3"
                                FileKind = "AC3"
                            Else
                                .DefaultExt = ".thd+ac3"
                                .Filter = "TrueHD/AC3 files (*.thd+ac3)|*.thd+ac3|AC3 Files|*.ac3"
                                FileKind = "TrueHD"
                            End If

                        ElseIf Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("true") Then
                            .DefaultExt = ".thd"
                            .Filter = "TrueHD files (*.thd)|*.thd"
                            FileKind = "TrueHD"
                        ElseIf Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("pcm") Then
                            .DefaultExt = ".wav"
                            .Filter = "PCM Wav files (*.wav)|*.wav"
                            FileKind = "WAV"
                        ElseIf Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("mlp") Then
                            .DefaultExt = ".mlp"
                            .Filter = "MLP files (*.mlp)|*.mlp"
                            FileKind = "MLP"
                        ElseIf Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("aac") Then
                            .DefaultExt = ".m4a"
                            .Filter = "AAC files (*.m4a)|*.m4a"
                            FileKind = "AAC"
                        ElseIf Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("vorbis") Then
                            .DefaultExt = ".ogg"
                            .Filter = "Ogg Files (*.ogg)|*.ogg"
                            FileKind = "OGG"
                        ElseIf Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("wavpack") Then
                            .DefaultExt = ".wv"
                            .Filter = "WavPack Files (*.wv)|*.wv"
                            FileKind = "WavPack"
                        ElseIf Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("flac") Then
                            .DefaultExt = ".flac"
                            .Filter = "Flac files (*.flac)|*.flac"
                            FileKind = "FLAC"
                        Else
                            ' An unrecognised format leaves bLegitStringExtraction False, so the
                            ' save loop below never runs and no message is shown.
                            bLegitStringExtraction = False
                        End If
                        ' SaveFileDialog stores DefaultExt without its leading dot, which is why
                        ' it is compared with "ac3" and "dts". The real extension is kept in
                        ' SelectedExtension while the dialog offers .wav. A .dtshd or any other
                        ' type only triggers the warning.
                        If Me.CheckBoxSPDIF.Checked Then
                            If .DefaultExt = "ac3" Or .DefaultExt = "dts" Then
                                SelectedExtension = "." & .DefaultExt
                                .DefaultExt = ".wav"
                                .Filter = "PCM Wav files (*.wav)|*.wav"
                            Else
                                MsgBox("Extraction as SPDIF Wav is only applicable on AC3 or DTS (Core) streams." & vbCrLf & "This option will therefore be ignored.", MsgBoxStyle.Information, "Warning")
                            End If
                        End If
                        ' FLAC export makes the dialog offer .flac whatever the source format is;
                        ' the extraction target is changed to .wav further down.
                        If Me.CheckBoxFlacExport.Checked Then
                            .DefaultExt = ".flac"
                            .Filter = "Flac files (*.flac)|*.flac"
                        End If
                        .FileName = "Output"
                        bLegit = False
                        bCancel = False
                        .AutoUpgradeEnabled = True
                        If bFirstTimeExtractLoaded Then
                            bFirstTimeExtractLoaded = False
                        Else
                            .InitialDirectory = WriteDirectory
                        End If
                        .RestoreDirectory = False
                        .AddExtension = True
                        .OverwritePrompt = True
                        .Title = "Provide the Name of the Output File"

                        ' The loop shows the dialog again only when the chosen file is not
                        ' writable. Any attempt on a writable file sets bLegit True at the end, so
                        ' it runs once. Cancel in the dialog or in the list prompt leaves the
                        ' loop.
                        While (bLegitStringExtraction And Not bLegit And Not bCancel)
                            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                ' If the main list already has entries, the user can clear it,
                                ' keep it, or cancel, which abandons this extraction.
                                If AudioMuxer.AudioList.Nodes.Count > 0 Then
                                    FileString = MsgBox("AudioMuxer audio list is not empty. Do you want to empty it now?" & vbCrLf & vbCrLf & "Press Yes to empty the list. No to keep it or Cancel to return.", MsgBoxStyle.YesNoCancel, "Warning")
                                    If FileString = MsgBoxResult.Yes Then
                                        AudioMuxer.ClearAudioListTasks()
                                    ElseIf FileString = MsgBoxResult.Cancel Then
                                        Exit While
                                    End If
                                End If
                                If Not (bFirstTimeExtractLoaded) Then
                                    WriteDirectory = AudioMuxer.ReturnDirectoryName(.FileName)
                                End If
                                If (AudioToolBox.FileAccessible(.FileName)) Then
                                    AudioMuxer.glbNameOfOutputFile = .FileName
                                    AudioMuxer.glbNameOfInputFile = InputFileName
                                    FileToTag = AudioMuxer.ReturnBaseFilename(AudioMuxer.glbNameOfOutputFile, True)
                                    ' Picks the actual extraction target from FileToTag. If
                                    ' FileToTag is "D:\Out\Show" and SPDIF applies to an AC3
                                    ' stream, the raw stream goes to "D:\Out\Show.ac3". With FLAC
                                    ' export it goes to "D:\Out\Show.wav". Later steps build their
                                    ' names from FileToTag.
                                    If Me.CheckBoxSPDIF.Checked And Not (SelectedExtension = "") Then
                                        AudioMuxer.glbNameOfOutputFile = FileToTag & SelectedExtension
                                    ElseIf Me.CheckBoxFlacExport.Checked Then
                                        AudioMuxer.glbNameOfOutputFile = FileToTag & ".wav"
                                    End If

                                    ' The chapter file is named after the extraction target plus
                                    ' ".chapters.txt". When there are no chapters or the
                                    ' extraction fails, an empty cue is written, so a chapter file
                                    ' exists for the later steps.
                                    If (numChapters > 0) Then
                                        bCueHasChapters = ReadChapterPoints(AudioMuxer.glbNameOfInputFile, AudioMuxer.glbNameOfOutputFile & ".chapters.txt")
                                    Else
                                        bCueHasChapters = False
                                    End If

                                    If Not (bCueHasChapters) Then
                                        AudioMuxer.CreateEmptyCUE(AudioMuxer.glbNameOfOutputFile & ".chapters.txt")
                                    End If
                                    ChapterInfo = "(Chapter file " & """" & AudioMuxer.ReturnFilename(AudioMuxer.glbNameOfOutputFile & ".chapters.txt") & """" & " created)"
                                    ' Retagging runs only if the cue parses. AudioTagFiles
                                    ' receives WriteDirectory through glbArgumentString, which is
                                    ' why that global is cleared right afterwards.
                                    If (Me.CheckBoxReTag.Checked) Then
                                        If AudioMuxer.ParseCueSheet(AudioMuxer.glbNameOfOutputFile & ".chapters.txt") Then
                                            AudioMuxer.glbArgumentString = WriteDirectory
                                            Dim AudioTagFiles As New AudioTagFiles
                                            AudioTagFiles.Owner = Me
                                            AudioTagFiles.ShowDialog()
                                            AudioTagFiles.Dispose()
                                        End If
                                    End If


                                    AudioMuxer.glbArgumentString = ""
                                    ' With an empty track id nothing is extracted; the loop still
                                    ' ends because bLegit is set to True after this block.
                                    If Not (TrackSelect = "") Then
                                        bLegit = True
                                        Dim ProgressExtract As ProgressExtract
                                        Dim FileToDecode As String
                                        ' These formats go through ProgressExtract with a "tracks"
                                        ' command instead of the ProgressAudio path below.
                                        If FileKind = "ALAC" Or FileKind = "OGG" Or FileKind = "WavPack" Then
                                            If Not (Me.CheckBoxFlacExport.Checked) Then
                                                ' Without FLAC export the stream is written straight
                                                ' to the chosen name. The user is warned and may
                                                ' back out, which leaves bLegit False so that none
                                                ' of the later steps run.
                                                FileToDecode = AudioMuxer.glbNameOfOutputFile
                                                If Not (MsgBox(FileKind & " files cannot be handled directly in AudioMuxer. It is adviced that the Flac export is selected for these files." & vbCrLf & vbCrLf & "Press Yes to continue or No to return.", MsgBoxStyle.YesNo, "Warning Message") = MsgBoxResult.Yes) Then
                                                    bLegit = False
                                                End If
                                            Else
                                                ' With FLAC export the stream is first written to
                                                ' FileToTag plus its native extension and then
                                                ' decoded into glbNameOfOutputFile (the .wav).
                                                ' Example: "Show.ogg" is decoded into "Show.wav",
                                                ' and later steps turn that into "Show.flac".
                                                FileToDecode = AudioMuxer.ReturnBaseFilename(AudioMuxer.glbNameOfOutputFile, True)
                                                If FileKind = "ALAC" Then
                                                    FileToDecode = FileToDecode & ".m4a"
                                                ElseIf FileKind = "OGG" Then
                                                    FileToDecode = FileToDecode & ".ogg"
                                                ElseIf FileKind = "WavPack" Then
                                                    FileToDecode = FileToDecode & ".wv"
                                                End If
                                            End If
                                            If bLegit Then
                                                ProgressExtract = New ProgressExtract
                                                ' The listed track numbers are turned into this
                                                ' command's index by subtracting one, with the
                                                ' string converted implicitly. Example: "3" gives
                                                ' `tracks "in.mkv" 2:"Show.ogg"`.
                                                AudioMuxer.glbArgumentString = "tracks " & """" & AudioMuxer.glbNameOfInputFile & """" & " " & Trim(CStr(TrackSelect - 1)) & ":" & """" & FileToDecode & """"
                                                AudioMuxer.glbDisplayText = AudioMuxer.glbNameOfInputFile
                                                ProgressExtract.Text = "Extraction In Progress..."
                                                ProgressExtract.Owner = Me
                                                ProgressExtract.ShowDialog()
                                                ProgressExtract.Dispose()
                                                ' Extraction counts as successful only if it was not
                                                ' cancelled and returned no text.
                                                If Not (AudioMuxer.glbCancel) And AudioMuxer.glbReturnString = "" Then
                                                    If (Me.CheckBoxFlacExport.Checked) Then
                                                        If (FileKind = "WavPack") Then
                                                            Dim ProgressSoX As New ProgressSoX
                                                            AudioMuxer.glbSoXInputOptions = ""
                                                            AudioMuxer.glbSoXInputFile = """" & FileToDecode & """"
                                                            AudioMuxer.glbSoXOutputOptions = ""
                                                            AudioMuxer.glbSoXOutputFile = """" & AudioMuxer.glbNameOfOutputFile & """"
                                                            AudioMuxer.glbSoXOutputExtraOptions = ""
                                                            AudioMuxer.glbSoXAMOptions = ""
                                                            ' ProgressSoX takes six pipe-separated fields in
                                                            ' this order: input options, input file, output
                                                            ' options, output file, extra output options, and
                                                            ' the last option field. Only the two file fields
                                                            ' are filled in. glbSuccess decides the outcome.
                                                            AudioMuxer.glbArgumentString = AudioMuxer.glbSoXInputOptions & " | " & AudioMuxer.glbSoXInputFile & " | " & AudioMuxer.glbSoXOutputOptions & " | " & AudioMuxer.glbSoXOutputFile & " | " & AudioMuxer.glbSoXOutputExtraOptions & " | " & AudioMuxer.glbSoXAMOptions
                                                            AudioMuxer.glbDisplayText = ""
                                                            ProgressSoX.Text = "Conversion In Progress..."
                                                            ProgressSoX.Owner = Me
                                                            ProgressSoX.ShowDialog()
                                                            ProgressSoX.Dispose()
                                                            If Not (AudioMuxer.glbSuccess) Then bLegit = False
                                                        ElseIf (FileKind = "ALAC") Then
                                                            Dim ProgressQaac As New ProgressQaac
                                                            ' Arguments are input | output | DECODE. Success
                                                            ' requires the returned text to contain "samples
                                                            ' processed in".
                                                            AudioMuxer.glbArgumentString = """" & FileToDecode & """" & " | " & """" & AudioMuxer.glbNameOfOutputFile & """" & " | DECODE"
                                                            AudioMuxer.glbDisplayText = FileToDecode
                                                            ProgressQaac.Text = "Conversion In Progress..."
                                                            ProgressQaac.Owner = Me
                                                            ProgressQaac.ShowDialog()
                                                            ProgressQaac.Dispose()
                                                            If Not AudioMuxer.glbReturnString.Contains("samples processed in") Then bLegit = False
                                                        ElseIf FileKind = "OGG" Then
                                                            Dim ProgressOgg As New ProgressOgg
                                                            ' ProgressOgg gets -w with the output name, followed
                                                            ' by the input name. Its outcome is not checked
                                                            ' here.
                                                            AudioMuxer.glbArgumentString = "-w " & """" & AudioMuxer.glbNameOfOutputFile & """" & " " & """" & FileToDecode & """"
                                                            AudioMuxer.glbDisplayText = FileToDecode
                                                            ProgressOgg.Text = "Conversion In Progress..."
                                                            ProgressOgg.Owner = Me
                                                            ProgressOgg.ShowDialog()
                                                            ProgressOgg.Dispose()
                                                        End If
                                                    End If
                                                Else
                                                    ' On failure or cancel, a beep is given only when
                                                    ' minimized, and the form is shown again. The error
                                                    ' text is displayed only when the user did not
                                                    ' cancel.
                                                    bLegit = False
                                                    If AudioMuxer.glbWindowMinimized Then
                                                        Beep()
                                                    End If
                                                    ShowMainForm()
                                                    If Not AudioMuxer.glbCancel Then
                                                        MsgBox("ERROR: " & """" & AudioMuxer.glbReturnString & """", MsgBoxStyle.Exclamation, "Error Message")
                                                    End If
                                                End If
                                            End If

                                        Else
                                            ' AAC streams need the decoder flag from the
                                            ' application settings; without it extraction stops
                                            ' with an explanation.
                                            If FileKind = "AAC" And Not AudioMuxer.glbNeroAudioDecoder Then
                                                bLegit = False
                                                If AudioMuxer.glbWindowMinimized Then
                                                    Beep()
                                                End If
                                                ShowMainForm()
                                                MsgBox("ERROR: In order to properly decode the AAC stream in a Matroska file (MKV, MKA) you will need to have the Nero Audio Decoder installed (Part of Nero 7)." & vbCrLf & vbCrLf & "Go to Application/Settings and then click the AAC/ALAC Settings button for the option to check for the presence of the Nero Audio Decoder.", MsgBoxStyle.Exclamation, "Error Message")
                                            Else
                                                ' Base argument is the track id, a colon, and the
                                                ' quoted target, e.g. 3:"D:\Out\Show.ac3".
                                                AudioMuxer.glbArgumentString = TrackSelect & ":" & """" & AudioMuxer.glbNameOfOutputFile & """"
                                                ' A decoder switch is appended only for DTS with
                                                ' FLAC export and both DTS decoder flags set. Text
                                                ' containing "strange setup" lets the user choose
                                                ' between the two switches; all other streams get
                                                ' the second one.
                                                If Me.CheckBoxFlacExport.Checked And Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("dts") And AudioMuxer.glbDTSDecoder And AudioMuxer.glbDTSDecoderPriority Then
                                                    If Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("strange setup") Then
                                                        If MsgBox("The ArcSoft DTS Decoder has some decoding issues with some specific 7.x DTS streams. Therefore, it's advised to use the dcadec DTS Decoder for these streams." & vbCrLf & vbCrLf & "Press Yes to switch to the dcadec DTS Decoder or No to continue with the ArcSoft DTS Decoder for the selected DTS stream.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                                            AudioMuxer.glbArgumentString = AudioMuxer.glbArgumentString & " -dcadec"
                                                        Else
                                                            AudioMuxer.glbArgumentString = AudioMuxer.glbArgumentString & " -arcsoft"
                                                        End If
                                                    Else
                                                        AudioMuxer.glbArgumentString = AudioMuxer.glbArgumentString & " -arcsoft"
                                                    End If
                                                End If
                                                ' Text containing "core:" or "embedded:" extracts
                                                ' only the core stream and marks the extraction as
                                                ' raw.
                                                If (Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("core:") Or Me.TreeViewAudio.SelectedNode.Text.ToLower.Contains("embedded:")) Then
                                                    AudioMuxer.glbArgumentString = AudioMuxer.glbArgumentString & " -core"
                                                    bRawExtraction = True
                                                End If
                                                ' Final command line: quoted input, a space, the
                                                ' accumulated arguments, then -progressnumbers, e.g.
                                                ' `"in.mkv" 3:"D:\Out\Show.ac3" -core
                                                ' -progressnumbers`. glbCancel is reset before the
                                                ' dialog runs.
                                                Dim ProgressAudio As New ProgressAudio
                                                AudioMuxer.glbCancel = False
                                                AudioMuxer.glbShowProgress = True
                                                AudioMuxer.glbArgumentString = AudioMuxer.glbArgumentString & " -progressnumbers"
                                                AudioMuxer.glbArgumentString = """" & AudioMuxer.glbNameOfInputFile & """" & " " & AudioMuxer.glbArgumentString
                                                AudioMuxer.glbDisplayText = AudioMuxer.glbNameOfOutputFile
                                                ProgressAudio.Text = "Extraction In Progress..."
                                                ProgressAudio.Owner = Me
                                                ProgressAudio.ShowDialog()
                                                ProgressAudio.Dispose()
                                                If Not (AudioMuxer.glbCancel) Then
                                                    If IO.File.Exists(AudioMuxer.glbAppDataPath & "\Eac3to\log.txt") Then
                                                        Try
                                                            ' The whole tool log is added as a level-1 node with
                                                            ' image 5 under the file node. Double-click shows
                                                            ' it, and extraction refuses it. Read errors are
                                                            ' ignored so the success check below still runs.
                                                            iFile = New IO.StreamReader(AudioMuxer.glbAppDataPath & "\Eac3to\log.txt", AudioMuxer.glbLatin1Encoding)
                                                            FileString = iFile.ReadToEnd
                                                            FileString = FileString.Replace(Chr(0), "")
                                                            iFile.Close()
                                                            Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Add(FileString)
                                                            AudioNumber = Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Count
                                                            Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Item(AudioNumber - 1).ImageIndex = 5
                                                            Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Item(AudioNumber - 1).SelectedImageIndex = 5
                                                        Catch ex As Exception

                                                        End Try

                                                    End If
                                                    ' Success is judged by the completion phrase in the
                                                    ' returned text. Without it bLegit becomes False and
                                                    ' the user is referred to the log node.
                                                    If Not (AudioMuxer.glbReturnString.Contains("eac3to processing took")) Then
                                                        bLegit = False
                                                        If AudioMuxer.glbWindowMinimized Then
                                                            Beep()
                                                        End If
                                                        ShowMainForm()
                                                        MsgBox("There was an error extracting the file. See Log entry for more details.", MsgBoxStyle.Exclamation, "Error Message")
                                                    End If
                                                End If
                                                ' Runs after every attempt on this path, including a
                                                ' cancelled one.
                                                AudioToolBox.DeleteLogFile(AudioMuxer.glbNameOfOutputFile)
                                            End If

                                        End If
                                        ' Post-processing after a successful extraction.
                                        ' glbSuccess is preset to True and checked after the
                                        ' conversions. FileToDecode follows whichever file finally
                                        ' goes into the list.
                                        If bLegit And Not (AudioMuxer.glbCancel) Then
                                            AudioMuxer.glbSuccess = True
                                            FileToDecode = AudioMuxer.glbNameOfOutputFile
                                            ' Conversion happens here only when cue splitting is
                                            ' off. When it is on, the SPDIF and FLAC choices are
                                            ' passed to ProcessCueSplit instead, and the extracted
                                            ' file is added as it is.
                                            If (Me.CheckBoxFlacExport.Checked Or (Me.CheckBoxSPDIF.Checked And Not (SelectedExtension = ""))) And Not Me.CheckBoxSplitCUE.Checked Then
                                                If (Me.CheckBoxSPDIF.Checked And Not (SelectedExtension = "")) Then
                                                    AudioMuxer.glbDisplayText = ""
                                                    ' The raw stream becomes FileToTag.wav. The raw file
                                                    ' is deleted afterwards unless the conversion was
                                                    ' cancelled.
                                                    AudioMuxer.glbArgumentString = """" & AudioMuxer.glbNameOfOutputFile & """" & " | " & """" & FileToTag & ".wav" & """"
                                                    Dim ProgressSPDIF As New ProgressSPDIF
                                                    ProgressSPDIF.Owner = Me
                                                    ProgressSPDIF.ShowDialog()
                                                    ProgressSPDIF.Dispose()
                                                    If Not (AudioMuxer.glbCancel) Then
                                                        AudioToolBox.DeleteFile(AudioMuxer.glbNameOfOutputFile)
                                                        FileToDecode = FileToTag & ".wav"
                                                    End If
                                                End If
                                                If Me.CheckBoxFlacExport.Checked And Not AudioMuxer.glbCancel Then
                                                    AudioMuxer.glbDisplayText = ""
                                                    ' The FLAC source is the SPDIF WAV when that step
                                                    ' ran, otherwise the extracted WAV. After a
                                                    ' successful conversion the source is deleted and
                                                    ' the .flac is what gets listed.
                                                    If Me.CheckBoxSPDIF.Checked And Not (SelectedExtension = "") Then
                                                        AudioMuxer.glbArgumentString = """" & FileToTag & ".wav" & """" & " | " & """" & FileToTag & ".flac" & """"
                                                    Else
                                                        AudioMuxer.glbArgumentString = """" & AudioMuxer.glbNameOfOutputFile & """" & " | " & """" & FileToTag & ".flac" & """"
                                                    End If
                                                    Dim ProgressFlac As New ProgressFlac
                                                    ProgressFlac.Text = "Conversion In Progress..."
                                                    ProgressFlac.Owner = Me
                                                    ProgressFlac.ShowDialog()
                                                    ProgressFlac.Dispose()
                                                    If Not (AudioMuxer.glbCancel) And AudioMuxer.glbSuccess Then
                                                        If Me.CheckBoxSPDIF.Checked And Not (SelectedExtension = "") Then
                                                            AudioToolBox.DeleteFile(FileToTag & ".wav")
                                                        Else
                                                            AudioToolBox.DeleteFile(AudioMuxer.glbNameOfOutputFile)
                                                        End If
                                                        FileToDecode = FileToTag & ".flac"
                                                    End If
                                                End If
                                                If AudioMuxer.glbSuccess And Not (AudioMuxer.glbCancel) Then
                                                    bSuccess = AudioMuxer.AddAudioFilesToList(New String() {FileToDecode}, False)
                                                End If
                                            Else
                                                ' Without conversion the file is added with "|len="
                                                ' and the duration taken during parsing.
                                                bSuccess = AudioMuxer.AddAudioFilesToList(New String() {FileToDecode & "|len=" & tmpDuration}, False)
                                            End If
                                            If bSuccess Then
                                                ' The chapter file is created above in every case.
                                                ' The last list node, which is the file just added,
                                                ' is selected before the cue is processed. When
                                                ' splitting, the unsplit file is deleted afterwards.
                                                If IO.File.Exists(AudioMuxer.glbNameOfOutputFile & ".chapters.txt") Then
                                                    AudioMuxer.AudioList.SelectedNode = AudioMuxer.AudioList.Nodes.Item(AudioMuxer.AudioList.Nodes.Count - 1)
                                                    AudioMuxer.ProcessCueSplit(AudioMuxer.glbNameOfOutputFile & ".chapters.txt", Me.CheckBoxSplitCUE.Checked, Me.CheckBoxRenameFiles.Checked, Me.CheckBoxFlacExport.Checked, Me.CheckBoxReTag.Checked, False, Me.CheckBoxSPDIF.Checked)
                                                    If Me.CheckBoxSplitCUE.Checked Then
                                                        AudioToolBox.DeleteFile(FileToDecode)
                                                    End If
                                                End If
                                                If AudioMuxer.glbWindowMinimized Then
                                                    Beep()
                                                End If
                                                ShowMainForm()
                                                ' The status dialog reports the list update together
                                                ' with the name of the chapter file that was
                                                ' written.
                                                Dim StatusMessage As New StatusMessage
                                                StatusMessage.TextLabel1.Text = "AudioMuxer input list has been updated"
                                                StatusMessage.TextLabel2.Text = ChapterInfo
                                                StatusMessage.ShowDialog()
                                                StatusMessage.Dispose()
                                                Me.TreeViewAudio.Focus()
                                            Else
                                                If AudioMuxer.glbWindowMinimized Then
                                                    Beep()
                                                End If
                                                ShowMainForm()
                                                MsgBox("An Error has occurred or the Process was cancelled on request.", MsgBoxStyle.Exclamation, "Error Message")
                                            End If

                                        End If

                                    End If
                                    ' Any attempt on a writable file ends the loop, whether or not
                                    ' it succeeded.
                                    bLegit = True
                                Else
                                    ' An unwritable target shows this message, and the loop opens
                                    ' the save dialog again.
                                    MsgBox(""""c & .FileName & """"c & " appears not to be writable." & vbCrLf & "Please choose another output location/name.", MsgBoxStyle.Exclamation, "Error Message")
                                End If
                            Else
                                bCancel = True
                            End If
                        End While
                    End With
                Else
                    ' Reached when the file node itself is selected.
                    MsgBox("Please select first an audio track from the list.", MsgBoxStyle.Information)
                End If
            End If
        Else
            MsgBox("Please select first an audio track from the list.", MsgBoxStyle.Information)
        End If

    End Sub

    ''' <summary>
    ''' Empties only the tree and the label. ReadDirectory, numChapters and tmpDuration keep their
    ''' values until the next load.
    ''' </summary>
    Private Sub ClearAudioList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAudioList.Click
        Me.TreeViewAudio.Nodes.Clear()
        Me.TextLabel.Text = ""
    End Sub

    ''' <summary>
    ''' Centres the form on its owner, or on the primary screen's working area when it has none,
    ''' passing the position through AdjustPositionOnScreen before applying it. The check boxes are
    ''' reset to a combination the change handlers accept: load cue on, everything else off.
    ''' </summary>
    Private Sub AudioMKV_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont
        Dim FormX As Double
        Dim FormY As Double

        If Not Me.Owner Is Nothing Then
            FormX = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            FormY = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        Else
            FormX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            FormY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AudioMuxer.AdjustPositionOnScreen(FormX, FormY)
        Me.Location = New Point(FormX, FormY)
        Me.TreeViewAudio.ContextMenuStrip = Me.ContextMenuStrip1
        ' Setting this fires its handler, which changes nothing while split and rename are both
        ' off.
        Me.CheckBoxLoadCUE.Checked = True
        Me.CheckBoxSplitCUE.Checked = False
        Me.CheckBoxRenameFiles.Checked = False
        Me.CheckBoxReTag.Checked = False
        Me.CheckBoxSPDIF.Checked = False
        Me.CheckBoxFlacExport.Checked = False
        ' The FLAC level is selected by matching the global's text. IndexOf returns -1 when it is
        ' not listed, which leaves nothing selected.
        Me.ComboBoxFlacLevel.SelectedIndex = Me.ComboBoxFlacLevel.Items.IndexOf(AudioMuxer.glbFlacLevel)
        Me.TreeViewAudio.Nodes.Clear()
        Me.TextLabel.Text = ""

        Me.ToolTip1.SetToolTip(Me.CheckBoxSPDIF, "The files created in this way are not standard audio files" & vbCrLf & "and therefore will not play on all software/hardware." & vbCrLf & "Turn down the volume in order not to damage your speakers" & vbCrLf & "while testing these files on your system!!")
        Me.ToolTip1.ToolTipTitle = "Warning"
        Me.ToolTip1.ToolTipIcon = ToolTipIcon.Warning

    End Sub

    ''' <summary>
    ''' Load cue and split cue are kept as exact opposites. Unchecking load checks split, whose
    ''' handler then finds load already off and stops. Checking load also clears rename, since
    ''' rename requires split.
    ''' </summary>
    Private Sub CheckBoxLoadCUE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLoadCUE.CheckedChanged
        If CheckBoxLoadCUE.Checked Then
            If CheckBoxSplitCUE.Checked Then CheckBoxSplitCUE.Checked = False
            If CheckBoxRenameFiles.Checked Then CheckBoxRenameFiles.Checked = False
        Else
            If Not CheckBoxSplitCUE.Checked Then CheckBoxSplitCUE.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the load cue handler, which keeps exactly one of the two boxes checked whichever
    ''' one the user clicks.
    ''' </summary>
    Private Sub CheckBoxSplitCUE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSplitCUE.CheckedChanged
        If CheckBoxSplitCUE.Checked Then
            If CheckBoxLoadCUE.Checked Then CheckBoxLoadCUE.Checked = False
        Else
            If Not CheckBoxLoadCUE.Checked Then CheckBoxLoadCUE.Checked = True
        End If
    End Sub

    Private Sub ComboBoxFlacLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxFlacLevel.SelectedIndexChanged
        ' Writes the chosen FLAC level back to the global, so later conversions use it.
        AudioMuxer.glbFlacLevel = CStr(Me.ComboBoxFlacLevel.SelectedItem)
    End Sub

    ''' <summary>
    ''' Rename requires split. Checking it forces split on, which in turn unchecks load cue;
    ''' unchecking rename changes nothing else.
    ''' </summary>
    Private Sub CheckBoxRenameFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRenameFiles.CheckedChanged
        If CheckBoxRenameFiles.Checked Then
            If Not CheckBoxSplitCUE.Checked Then CheckBoxSplitCUE.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Retagging follows FLAC export in both directions; the user can still change it afterwards.
    ''' </summary>
    Private Sub CheckBoxFlacExport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFlacExport.CheckedChanged
        Me.CheckBoxReTag.Checked = Me.CheckBoxFlacExport.Checked
    End Sub

    ''' <summary>
    ''' Only log nodes (image 5) open the report, which shows the node's full text.
    ''' </summary>
    Private Sub TreeViewAudio_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeViewAudio.DoubleClick
        If Me.TreeViewAudio.SelectedNode IsNot Nothing AndAlso Me.TreeViewAudio.SelectedNode.ImageIndex = 5 Then
            Me.LogReport.Text = "Information Detail"
            Me.LogReport.TextBoxReport.Text = Me.TreeViewAudio.SelectedNode.Text
            Me.LogReport.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Builds a text report: the label with "==&gt;", each root node with "&gt;&gt;", and each
    ''' level-1 node trimmed with "&gt; " followed by a blank line. Level-2 detail lines are not
    ''' included, and nothing is shown when the tree is empty.
    ''' </summary>
    Private Sub ShowLogReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowLogReportToolStripMenuItem.Click
        Dim AudioNumber As Integer
        Dim TrackNumber As Integer
        Dim LogString As String = ""
        If Me.TreeViewAudio.Nodes.Count > 0 Then

            LogString = LogString & "==> " & TextLabel.Text & vbCrLf
            For AudioNumber = 1 To Me.TreeViewAudio.Nodes.Count
                LogString = LogString & ">> " & TreeViewAudio.Nodes.Item(AudioNumber - 1).Text & vbCrLf
                If Me.TreeViewAudio.Nodes(AudioNumber - 1).Nodes.Count > 0 Then
                    For TrackNumber = 1 To Me.TreeViewAudio.Nodes.Item(AudioNumber - 1).Nodes.Count
                        LogString = LogString & "> " & Me.TreeViewAudio.Nodes.Item(AudioNumber - 1).Nodes.Item(TrackNumber - 1).Text.Trim & vbCrLf & vbCrLf
                    Next
                End If
            Next
            Me.LogReport.Text = "Audio Conversion Log Report"
            Me.LogReport.TextBoxReport.Text = LogString
            Me.LogReport.ShowDialog()
        End If

    End Sub
End Class

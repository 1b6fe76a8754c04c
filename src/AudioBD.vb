''' <summary>
''' Lists the playlists of a Blu-ray folder or .mpls file with eac3to, shows one playlist's streams,
''' and extracts a chosen audio track or its core into a file that is added to the AudioMuxer audio
''' list. Every eac3to run goes through RunEac3to, which passes arguments to the ProgressAudio
''' dialog and reads results back through AudioMuxer shared globals; ReadLogLines reads the analysis
''' output from log.txt. The tree has three levels: playlists (Tag = playlist number), their streams
''' (Tag "A" for audio, "C" for chapters), and core or embedded sub-streams. ButtonExtract_Click
''' chains chapter extraction, optional tagging, extraction, SPDIF or FLAC conversion, and the
''' hand-over.
''' </summary>
Public Class AudioBD
    ''' <summary>
    ''' Shared across all instances. The first browse or save of the session leaves the dialog's
    ''' initial directory at its default; later ones reuse ReadDirectory or WriteDirectory.
    ''' </summary>
    Public Shared bFirstTimeSelectLoaded As Boolean = True
    Public Shared bFirstTimeExtractLoaded As Boolean = True
    ''' <summary>
    ''' The last folder browsed and the last output folder, kept per form instance.
    ''' </summary>
    Private ReadDirectory As String = ""
    Private WriteDirectory As String = ""
    ''' <summary>
    ''' The Blu-ray folder or .mpls path passed to every eac3to call; for index.bdmv it holds the
    ''' containing folder.
    ''' </summary>
    Private InputFileName As String = ""

    ''' <summary>
    ''' Makes this form visible again. If glbWindowMinimized is set, it also shows the owner and
    ''' clears the flag.
    ''' </summary>
    Private Sub ShowMainForm()
        Me.Visible = True
        If AudioMuxer.glbWindowMinimized Then
            If Not Owner Is Nothing Then Owner.Visible = True
            AudioMuxer.glbWindowMinimized = False
        End If
    End Sub
    ''' <summary>
    ''' Shortens a path until the label fits beside the two buttons with 50 pixels to spare. It
    ''' first drops leading folders up to each backslash, then, with none left, removes one
    ''' character at a time. The prefix marks the cut: "..\" after whole folders, ".." after a cut
    ''' inside a name. For example, a too-wide "D:\Movies\Disc" that fits after one step becomes
    ''' "..\Movies\Disc".
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim OrigLen As Integer = Len(strTemp)
        Dim bGenericName As Boolean = False

        Me.TextLabel.Text = strTemp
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

        ' An unchanged length means the text already fitted, so no prefix is added.
        If Len(strTemp) <> OrigLen Then
            If bGenericName Then
                Me.TextLabel.Text = ".." & strTemp
            Else
                Me.TextLabel.Text = "..\" & strTemp
            End If
        End If

    End Sub

    'Runs eac3to through ProgressAudio: analysis (log.txt parsed afterwards) or extraction
    Private Function RunEac3to(ByVal strArguments As String, ByVal bAnalyse As Boolean) As Boolean
        Dim ProgressAudio As New ProgressAudio

        ' Reset before each run so that a cancel from an earlier run does not carry into this one.
        AudioMuxer.glbCancel = False
        AudioMuxer.glbShowProgress = True
        AudioMuxer.glbArgumentString = strArguments & " -progressnumbers"
        If bAnalyse Then
            ' The old log is removed first, so the File.Exists check below succeeds only when this
            ' run wrote a new log.
            AudioToolBox.DeleteFile(AudioMuxer.glbAppDataPath & "\Eac3to\log.txt")
            AudioMuxer.glbDisplayText = InputFileName
            ' Cleared for analysis runs only. It is set back to True after the dialog, so
            ' extraction runs always see True.
            AudioMuxer.glbShowProcess = False
            ProgressAudio.Text = "Parsing In Progress..."
        Else
            AudioMuxer.glbDisplayText = AudioMuxer.glbNameOfOutputFile
            ProgressAudio.Text = "Extraction In Progress..."
        End If
        ProgressAudio.Owner = Me
        ProgressAudio.ShowDialog()
        ProgressAudio.Dispose()
        AudioMuxer.glbShowProcess = True
        ShowMainForm()

        ' Cancel overrides everything else. Otherwise, analysis needs a log and no "<ERROR>" in
        ' the captured output, and extraction needs the "eac3to processing took" summary line.
        If AudioMuxer.glbCancel Then Return False
        If bAnalyse Then
            Return IO.File.Exists(AudioMuxer.glbAppDataPath & "\Eac3to\log.txt") And Not AudioMuxer.glbReturnString.Contains("<ERROR>")
        End If
        Return AudioMuxer.glbReturnString.Contains("eac3to processing took")
    End Function

    'Lines of the eac3to log that follow its "-----" line
    Private Function ReadLogLines() As String()
        ' A line feed is prepended so that a dash line at the very start of the file is found by
        ' the same search.
        Dim strLog As String = vbLf & My.Computer.FileSystem.ReadAllText(AudioMuxer.glbAppDataPath & "\Eac3to\log.txt", AudioMuxer.glbLatin1Encoding)
        Dim iPos As Integer

        ' NULs and carriage returns are stripped so that lines split on LF alone and the regex
        ' tests see clean text.
        strLog = strLog.Replace(Chr(0), "").Replace(vbCr, "")
        iPos = InStr(strLog, vbLf & "-")
        If iPos > 0 Then
            ' InStr is 1-based, so its result used as a 0-based Substring index starts just after
            ' the newline that ends the dash line. For example, LF + "---" + LF + "1) a" gives 1,
            ' then 5, and Substring(5) is "1) a".
            iPos = InStr(iPos + 1, strLog, vbLf)
            If iPos > 0 Then Return Split(strLog.Substring(iPos), vbLf)
        End If
        ' With no dash line, or nothing after it, an empty array is returned and callers add no
        ' nodes.
        Return New String() {}
    End Function

    ''' <summary>
    ''' Maps an eac3to stream description to an output extension; an empty result means the stream
    ''' is not extractable audio. Order matters: "dts" and "truehd" are tested before "ac3", and
    ''' "eac3"/"e-ac3" before plain "ac3", which both contain. bCore asks for the core, so DTS-HD
    ''' becomes .dts and TrueHD becomes .ac3. For example, "DTS Master Audio, 5.1" gives .dtshd, or
    ''' .dts with bCore.
    ''' </summary>
    Private Function StreamExtension(ByVal strStream As String, ByVal bCore As Boolean) As String
        Dim strTemp As String = strStream.ToLower

        If strTemp.Contains("dts") Then
            If bCore Or Not (strTemp.Contains("dts master") Or strTemp.Contains("dts-ma") Or strTemp.Contains("dts-hd") Or strTemp.Contains("dts hi-res") Or strTemp.Contains("dts express")) Then
                Return ".dts"
            End If
            Return ".dtshd"
        ElseIf strTemp.Contains("truehd") Then
            If bCore Then Return ".ac3"
            If strTemp.Contains("ac3") Then Return ".thd+ac3"
            Return ".thd"
        ElseIf strTemp.Contains("eac3") Or strTemp.Contains("e-ac3") Then
            Return ".eac3"
        ElseIf strTemp.Contains("ac3") Then
            Return ".ac3"
        ElseIf strTemp.Contains("pcm") Then
            Return ".wav"
        ElseIf strTemp.Contains("flac") Then
            Return ".flac"
        End If
        Return ""
    End Function

    Private Sub AddBluray(ByVal Filename As String)
        Dim bListStarted As Boolean = False
        Dim FileReadString As String

        Me.TreeViewAudio.Nodes.Clear()
        Me.TextLabel.Text = ""

        ' index.bdmv is replaced by its folder, which is what eac3to is given.
        If Filename.ToLower.EndsWith("index.bdmv") Then
            Filename = AudioMuxer.ReturnDirectoryName(Filename)
        End If
        If Not (bFirstTimeSelectLoaded) Then
            ReadDirectory = AudioMuxer.ReturnDirectoryName(Filename)
        End If
        InputFileName = Filename

        ' Playlist analysis runs eac3to on the bare input.
        If RunEac3to("""" & InputFileName & """", True) Then
            ' Any exception while parsing ends the loop silently; nodes added before the failure
            ' stay.
            Try
                For Each FileReadString In ReadLogLines()
                    ' Playlist lines look like "1) 00800.mpls, 1:45:00". The number before ")"
                    ' becomes the Tag, which is later passed back as "1)".
                    If System.Text.RegularExpressions.Regex.IsMatch(FileReadString, "^[0-9]+\)") Then
                        Me.TreeViewAudio.Nodes.Add(FileReadString.Trim).Tag = Mid(FileReadString, 1, InStr(FileReadString, ")") - 1)
                    ElseIf FileReadString.StartsWith(" ") And FileReadString.Trim <> "" And Me.TreeViewAudio.Nodes.Count > 0 Then
                        ' Indented non-blank lines belong to the last playlist added and are shown
                        ' as its summary; lines before any playlist are skipped.
                        Me.TreeViewAudio.Nodes.Item(Me.TreeViewAudio.Nodes.Count - 1).Nodes.Add(FileReadString.Trim)
                    End If
                Next
            Catch ex As Exception
            End Try
        End If

        If Me.TreeViewAudio.Nodes.Count > 0 Then
            DisplayText(InputFileName)
            Me.TreeViewAudio.ExpandAll()
            Me.TreeViewAudio.Focus()
            ' A single playlist is expanded into its streams at once, saving a double-click.
            If Me.TreeViewAudio.Nodes.Count = 1 Then
                ListStreams(Me.TreeViewAudio.Nodes.Item(0))
            End If
        ElseIf Not AudioMuxer.glbCancel Then
            ' Reached only when no playlist was found and the run was not cancelled.
            MsgBox("An Error has occurred when parsing " & """" & InputFileName & """" & ".", MsgBoxStyle.Exclamation, "Error message")
        End If
    End Sub

    'Replaces the summary of a playlist by its streams: audio tracks (Tag "A", core as child) and chapters (Tag "C")
    Private Sub ListStreams(ByVal PlaylistNode As TreeNode)
        ' The last audio node seen. Core and embedded lines attach to it, and any other numbered
        ' stream line resets it, so they cannot attach to a chapter or unlisted stream.
        Dim AudioNode As TreeNode = Nothing
        Dim FileReadString As String

        ' The argument "N)" selects the playlist by its Tag number.
        If RunEac3to("""" & InputFileName & """ " & PlaylistNode.Tag & ")", True) Then
            Try
                ' The playlist's summary lines are replaced by its stream list, and only after a
                ' successful run.
                PlaylistNode.Nodes.Clear()
                For Each FileReadString In ReadLogLines()
                    If System.Text.RegularExpressions.Regex.IsMatch(FileReadString, "^[0-9]+:") Then
                        AudioNode = Nothing
                        If FileReadString.ToLower.Contains(": chapters") Then
                            PlaylistNode.Nodes.Add(FileReadString.Trim).Tag = "C"
                        ElseIf StreamExtension(FileReadString, False) <> "" Then
                            ' Only streams that StreamExtension recognises are listed as audio;
                            ' other streams are not listed.
                            AudioNode = PlaylistNode.Nodes.Add(FileReadString.Trim)
                            AudioNode.Tag = "A"
                        End If
                    ElseIf Not AudioNode Is Nothing And (FileReadString.Contains("core:") Or FileReadString.Contains("embedded:")) Then
                        ' A level-2 child; selecting it makes ButtonExtract_Click add -core.
                        AudioNode.Nodes.Add(FileReadString.Trim).Tag = "A"
                    End If
                Next
                PlaylistNode.ExpandAll()
                Me.TreeViewAudio.SelectedNode = PlaylistNode
            Catch ex As Exception
            End Try
        ElseIf Not AudioMuxer.glbCancel Then
            MsgBox("An Error has occurred when parsing " & """" & InputFileName & """" & ".", MsgBoxStyle.Exclamation, "Error message")
        End If
    End Sub

    Private Sub SelectAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAudio.Click
        With Me.GetAudioDialog
            .FileName = ""
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "Blu-ray Folder Or Playlist (index.bdmv, *.mpls)|index.bdmv;*.mpls;INDEX.BDMV;*.MPLS"
            .Multiselect = False
            .RestoreDirectory = False
            If bFirstTimeSelectLoaded Then
                bFirstTimeSelectLoaded = False
            Else
                .InitialDirectory = ReadDirectory
            End If
            .Title = "Select index.bdmv Of The BDMV Folder Or A Playlist"

            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                AddBluray(.FileName)
            End If
        End With
    End Sub

    Private Sub TreeViewAudio_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeViewAudio.DoubleClick
        ' Only playlist nodes (level 0) are re-analysed; double-clicking a stream does nothing.
        If Me.TreeViewAudio.SelectedNode IsNot Nothing AndAlso Me.TreeViewAudio.SelectedNode.Level = 0 Then
            ListStreams(Me.TreeViewAudio.SelectedNode)
        End If
    End Sub

    Private Sub ButtonExtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExtract.Click
        Dim TrackNode As TreeNode = Me.TreeViewAudio.SelectedNode
        Dim PlaylistNode As TreeNode
        Dim ChapterNode As TreeNode
        Dim bCore As Boolean = False
        Dim bLegit As Boolean = False
        Dim bCancel As Boolean = False
        Dim bSuccess As Boolean = False
        Dim TrackSelect As String
        Dim SelectedExtension As String = ""
        Dim strExtension As String
        Dim strArguments As String
        Dim ChapterFile As String
        Dim ChapterInfo As String
        Dim FileToTag As String
        Dim FileToDecode As String

        ' A core or embedded child stands for its parent track, extracted with -core.
        If Not TrackNode Is Nothing AndAlso TrackNode.Level = 2 Then
            TrackNode = TrackNode.Parent
            bCore = True
        End If
        ' Requiring Tag "A" at level 1 rules out chapter nodes and playlist summary lines, which
        ' have no Tag.
        If TrackNode Is Nothing OrElse TrackNode.Level <> 1 OrElse TrackNode.Tag <> "A" Then
            MsgBox("Please select first an audio track from the list.", MsgBoxStyle.Information)
            Exit Sub
        End If
        PlaylistNode = TrackNode.Parent
        ' The track number before the colon, for example "3" from "3: DTS Master Audio, 5.1".
        TrackSelect = Mid(TrackNode.Text, 1, InStr(TrackNode.Text, ":") - 1)
        strExtension = StreamExtension(TrackNode.Text, bCore)

        ' For SPDIF, the raw .ac3 or .dts stream is extracted first and converted later.
        ' SelectedExtension keeps that raw extension while the save dialog offers .wav.
        If Me.CheckBoxSPDIF.Checked Then
            If strExtension = ".ac3" Or strExtension = ".dts" Then
                SelectedExtension = strExtension
                strExtension = ".wav"
            Else
                MsgBox("Extraction as SPDIF Wav is only applicable on AC3 or DTS (Core) streams." & vbCrLf & "This option will therefore be ignored.", MsgBoxStyle.Information, "Warning")
            End If
        End If
        ' FLAC export overrides the offered extension, whatever the stream or SPDIF choice.
        If Me.CheckBoxFlacExport.Checked Then
            strExtension = ".flac"
        End If

        With Me.SaveFileDialog
            .DefaultExt = strExtension
            ' The filter is built from the extension; for example, ".dtshd" gives "DTSHD Files
            ' (*.dtshd)|*.dtshd".
            .Filter = Mid(strExtension, 2).ToUpper & " Files (*" & strExtension & ")|*" & strExtension
            .FileName = "Output"
            If bFirstTimeExtractLoaded Then
                bFirstTimeExtractLoaded = False
            Else
                .InitialDirectory = WriteDirectory
            End If
            .RestoreDirectory = False
            .AddExtension = True
            .OverwritePrompt = True
            .Title = "Provide the Name of the Output File"

            ' Asks again until a writable name is chosen or the dialog is cancelled. The
            ' audio-list question comes after each OK, and answering Cancel to it abandons the
            ' whole extraction.
            While Not bLegit And Not bCancel
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    If AudioMuxer.AudioList.Nodes.Count > 0 Then
                        Dim iAnswer As MsgBoxResult = MsgBox("AudioMuxer audio list is not empty. Do you want to empty it now?" & vbCrLf & vbCrLf & "Press Yes to empty the list. No to keep it or Cancel to return.", MsgBoxStyle.YesNoCancel, "Warning")
                        If iAnswer = MsgBoxResult.Yes Then
                            AudioMuxer.ClearAudioListTasks()
                        ElseIf iAnswer = MsgBoxResult.Cancel Then
                            Exit Sub
                        End If
                    End If
                    WriteDirectory = AudioMuxer.ReturnDirectoryName(.FileName)
                    If AudioToolBox.FileAccessible(.FileName) Then
                        bLegit = True
                    Else
                        MsgBox(""""c & .FileName & """"c & " appears not to be writable." & vbCrLf & "Please choose another output location/name.", MsgBoxStyle.Exclamation, "Error Message")
                    End If
                Else
                    bCancel = True
                End If
            End While
            If bCancel Then Exit Sub

            AudioMuxer.glbNameOfOutputFile = .FileName
        End With

        AudioMuxer.glbNameOfInputFile = InputFileName
        ' The output path used as the stem for the .wav and .flac names derived below.
        FileToTag = AudioMuxer.ReturnBaseFilename(AudioMuxer.glbNameOfOutputFile, True)
        ' The eac3to target is redirected: for SPDIF to the raw stream (Output.ac3 or Output.dts),
        ' and for FLAC to an intermediate Output.wav. Later steps turn these into the file the
        ' user named.
        If SelectedExtension <> "" Then
            AudioMuxer.glbNameOfOutputFile = FileToTag & SelectedExtension
        ElseIf Me.CheckBoxFlacExport.Checked Then
            AudioMuxer.glbNameOfOutputFile = FileToTag & ".wav"
        End If

        'Chapters of the playlist, else an empty chapter file
        ChapterFile = AudioMuxer.glbNameOfOutputFile & ".chapters.txt"
        ' The old chapter file is removed so that its existence below shows this run produced it.
        AudioToolBox.DeleteFile(ChapterFile)
        For Each ChapterNode In PlaylistNode.Nodes
            If ChapterNode.Tag = "C" Then
                ' Each chapter stream of the playlist is extracted by its number into ChapterFile;
                ' a cancel stops the whole extraction.
                RunEac3to("""" & InputFileName & """ " & PlaylistNode.Tag & ") " & Mid(ChapterNode.Text, 1, InStr(ChapterNode.Text, ":") - 1) & ":""" & ChapterFile & """", False)
                AudioToolBox.DeleteLogFile(ChapterFile)
                If AudioMuxer.glbCancel Then Exit Sub
            End If
        Next
        ' With no chapter stream, an empty CUE is created so later steps still get a chapter file.
        If Not IO.File.Exists(ChapterFile) Then
            AudioMuxer.CreateEmptyCUE(ChapterFile)
        End If
        ChapterInfo = "(Chapter file " & """" & AudioMuxer.ReturnFilename(ChapterFile) & """" & " created)"
        ' Tagging happens before extraction; the output folder reaches AudioTagFiles through
        ' glbArgumentString.
        If Me.CheckBoxReTag.Checked Then
            If AudioMuxer.ParseCueSheet(ChapterFile) Then
                AudioMuxer.glbArgumentString = WriteDirectory
                Dim AudioTagFiles As New AudioTagFiles
                AudioTagFiles.Owner = Me
                AudioTagFiles.ShowDialog()
                AudioTagFiles.Dispose()
            End If
        End If

        strArguments = """" & InputFileName & """ " & PlaylistNode.Tag & ") " & TrackSelect & ":" & """" & AudioMuxer.glbNameOfOutputFile & """"
        ' -arcsoft is added only for FLAC export of DTS tracks when both AudioMuxer DTS decoder
        ' flags are on.
        If Me.CheckBoxFlacExport.Checked And TrackNode.Text.ToLower.Contains("dts") And AudioMuxer.glbDTSDecoder And AudioMuxer.glbDTSDecoderPriority Then
            strArguments = strArguments & " -arcsoft"
        End If
        If bCore Then
            strArguments = strArguments & " -core"
        End If
        bLegit = RunEac3to(strArguments, False)
        AudioToolBox.DeleteLogFile(AudioMuxer.glbNameOfOutputFile)

        If bLegit Then
            ' Set before the conversions. After ProgressFlac it is read again together with
            ' glbCancel, so the value it then holds decides whether the file is added.
            AudioMuxer.glbSuccess = True
            FileToDecode = AudioMuxer.glbNameOfOutputFile
            ' With CUE splitting on, the conversions are skipped here and the FLAC and SPDIF flags
            ' go to ProcessCueSplit instead.
            If (Me.CheckBoxFlacExport.Checked Or SelectedExtension <> "") And Not Me.CheckBoxSplitCUE.Checked Then
                If SelectedExtension <> "" Then
                    AudioMuxer.glbDisplayText = ""
                    ' Conversion input and output are passed as one string: two quoted paths
                    ' separated by " | ".
                    AudioMuxer.glbArgumentString = """" & AudioMuxer.glbNameOfOutputFile & """" & " | " & """" & FileToTag & ".wav" & """"
                    Dim ProgressSPDIF As New ProgressSPDIF
                    ProgressSPDIF.Owner = Me
                    ProgressSPDIF.ShowDialog()
                    ProgressSPDIF.Dispose()
                    ' The raw stream is deleted only when the conversion was not cancelled; the
                    ' WAV then feeds FLAC encoding.
                    If Not (AudioMuxer.glbCancel) Then
                        AudioToolBox.DeleteFile(AudioMuxer.glbNameOfOutputFile)
                        FileToDecode = FileToTag & ".wav"
                    End If
                End If
                If Me.CheckBoxFlacExport.Checked And Not AudioMuxer.glbCancel Then
                    AudioMuxer.glbDisplayText = ""
                    AudioMuxer.glbArgumentString = """" & FileToDecode & """" & " | " & """" & FileToTag & ".flac" & """"
                    Dim ProgressFlac As New ProgressFlac
                    ProgressFlac.Text = "Conversion In Progress..."
                    ProgressFlac.Owner = Me
                    ProgressFlac.ShowDialog()
                    ProgressFlac.Dispose()
                    ' The intermediate WAV is removed only after an uncancelled, successful
                    ' encode.
                    If Not (AudioMuxer.glbCancel) And AudioMuxer.glbSuccess Then
                        AudioToolBox.DeleteFile(FileToDecode)
                        FileToDecode = FileToTag & ".flac"
                    End If
                End If
            End If
            If AudioMuxer.glbSuccess And Not (AudioMuxer.glbCancel) Then
                bSuccess = AudioMuxer.AddAudioFilesToList(New String() {FileToDecode}, False)
            End If
            If bSuccess Then
                ' ProcessCueSplit is called with the last list entry selected.
                AudioMuxer.AudioList.SelectedNode = AudioMuxer.AudioList.Nodes.Item(AudioMuxer.AudioList.Nodes.Count - 1)
                AudioMuxer.ProcessCueSplit(ChapterFile, Me.CheckBoxSplitCUE.Checked, Me.CheckBoxRenameFiles.Checked, Me.CheckBoxFlacExport.Checked, Me.CheckBoxReTag.Checked, False, Me.CheckBoxSPDIF.Checked)
                If Me.CheckBoxSplitCUE.Checked Then
                    ' After splitting, the unsplit extracted file is deleted.
                    AudioToolBox.DeleteFile(FileToDecode)
                End If
                ' An audible cue when glbWindowMinimized is set.
                If AudioMuxer.glbWindowMinimized Then
                    Beep()
                End If
                ShowMainForm()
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
        ElseIf Not AudioMuxer.glbCancel Then
            If AudioMuxer.glbWindowMinimized Then
                Beep()
            End If
            ShowMainForm()
            ' A cancelled extraction skips this branch silently; a failure shows eac3to's captured
            ' output.
            MsgBox("There was an error extracting the file." & vbCrLf & vbCrLf & AudioMuxer.glbReturnString, MsgBoxStyle.Exclamation, "Error Message")
        End If
    End Sub

    Private Sub ClearAudioList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAudioList.Click
        ' Clears only this form's tree, not the AudioMuxer audio list.
        Me.TreeViewAudio.Nodes.Clear()
        Me.TextLabel.Text = ""
    End Sub

    Private Sub AudioBD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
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
        ' The Double coordinates are converted to Integer implicitly when the Point is built.
        Me.Location = New Point(FormX, FormY)
        ' Raises CheckedChanged if the box was unchecked, and that handler unchecks CUE splitting
        ' and renaming.
        Me.CheckBoxLoadCUE.Checked = True
        ' IndexOf gives -1 when the stored level is not in the list, which leaves no item
        ' selected.
        Me.ComboBoxFlacLevel.SelectedIndex = Me.ComboBoxFlacLevel.Items.IndexOf(AudioMuxer.glbFlacLevel)
        Me.TextLabel.Text = ""

        Me.ToolTip1.SetToolTip(Me.CheckBoxSPDIF, "The files created in this way are not standard audio files" & vbCrLf & "and therefore will not play on all software/hardware." & vbCrLf & "Turn down the volume in order not to damage your speakers" & vbCrLf & "while testing these files on your system!!")
        ' The title and icon apply to every tooltip of ToolTip1, including the tree hint.
        Me.ToolTip1.ToolTipTitle = "Warning"
        Me.ToolTip1.ToolTipIcon = ToolTipIcon.Warning
        Me.ToolTip1.SetToolTip(Me.TreeViewAudio, "Double-click a playlist to list its audio streams")
    End Sub

    ''' <summary>
    ''' The load and split options stay opposite: checking one clears the other, and unchecking one
    ''' sets the other. The two handlers trigger each other through the Checked setters and stop
    ''' once the values agree.
    ''' </summary>
    Private Sub CheckBoxLoadCUE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLoadCUE.CheckedChanged
        If CheckBoxLoadCUE.Checked Then
            If CheckBoxSplitCUE.Checked Then CheckBoxSplitCUE.Checked = False
            If CheckBoxRenameFiles.Checked Then CheckBoxRenameFiles.Checked = False
        Else
            If Not CheckBoxSplitCUE.Checked Then CheckBoxSplitCUE.Checked = True
        End If
    End Sub

    Private Sub CheckBoxSplitCUE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSplitCUE.CheckedChanged
        If CheckBoxSplitCUE.Checked Then
            If CheckBoxLoadCUE.Checked Then CheckBoxLoadCUE.Checked = False
        Else
            If Not CheckBoxLoadCUE.Checked Then CheckBoxLoadCUE.Checked = True
        End If
    End Sub

    Private Sub ComboBoxFlacLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxFlacLevel.SelectedIndexChanged
        AudioMuxer.glbFlacLevel = CStr(Me.ComboBoxFlacLevel.SelectedItem)
    End Sub

    ''' <summary>
    ''' Renaming needs splitting, so it turns splitting on, which in turn turns loading off.
    ''' </summary>
    Private Sub CheckBoxRenameFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRenameFiles.CheckedChanged
        If CheckBoxRenameFiles.Checked Then
            If Not CheckBoxSplitCUE.Checked Then CheckBoxSplitCUE.Checked = True
        End If
    End Sub

    Private Sub CheckBoxFlacExport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFlacExport.CheckedChanged
        ' Re-tagging follows FLAC export on and off.
        Me.CheckBoxReTag.Checked = Me.CheckBoxFlacExport.Checked
    End Sub
End Class

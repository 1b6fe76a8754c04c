''' <summary>
''' Finds the DVD-Video title sets in a VIDEO_TS folder, lists the audio streams of one with eac3to,
''' and extracts a chosen stream to a file that is added to the AudioMuxer audio list. Title sets
''' are found from file names alone. eac3to runs through RunEac3to, which exchanges arguments and
''' results with the ProgressAudio dialog through AudioMuxer shared globals, and ReadLogLines reads
''' its log.txt. Tree nodes are title sets (Tag = their VOB paths joined by "+") with their audio
''' streams below (Tag "A"). Extraction writes an empty chapter file and never splits, then
''' optionally converts through the SPDIF and FLAC progress dialogs.
''' </summary>
Public Class AudioDVDV
    ''' <summary>
    ''' Shared by all instances. The first open and save dialogs of the session keep their default
    ''' folder; later ones start in ReadDirectory or WriteDirectory.
    ''' </summary>
    Public Shared bFirstTimeSelectLoaded As Boolean = True
    Public Shared bFirstTimeExtractLoaded As Boolean = True
    Private ReadDirectory As String = ""
    Private WriteDirectory As String = ""
    ''' <summary>
    ''' The folder of the chosen IFO; what eac3to actually receives is the VOB list in each node's
    ''' Tag.
    ''' </summary>
    Private InputFileName As String = ""

    ''' <summary>
    ''' Shows this form again. When glbWindowMinimized is set, it also shows the owner and clears
    ''' the flag.
    ''' </summary>
    Private Sub ShowMainForm()
        Me.Visible = True
        If AudioMuxer.glbWindowMinimized Then
            If Not Owner Is Nothing Then Owner.Visible = True
            AudioMuxer.glbWindowMinimized = False
        End If
    End Sub
    ''' <summary>
    ''' Trims a path until the label fits in the form width minus both button widths and 50 pixels.
    ''' It removes whole leading folders while a backslash remains and single characters after that,
    ''' then prefixes "..\" or ".." accordingly. For example, "E:\DVD\VIDEO_TS" trimmed once becomes
    ''' "..\DVD\VIDEO_TS".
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

        ' An unchanged length means the text fitted at once and is shown without a prefix.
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

        ' glbCancel and glbShowProgress are reset for every run; glbCancel and glbReturnString are
        ' read once the dialog closes.
        AudioMuxer.glbCancel = False
        AudioMuxer.glbShowProgress = True
        AudioMuxer.glbArgumentString = strArguments & " -progressnumbers"
        If bAnalyse Then
            ' Removing the old log makes the existence test below specific to this run.
            AudioToolBox.DeleteFile(AudioMuxer.glbAppDataPath & "\Eac3to\log.txt")
            AudioMuxer.glbDisplayText = InputFileName
            AudioMuxer.glbShowProcess = False
            ProgressAudio.Text = "Parsing In Progress..."
        Else
            AudioMuxer.glbDisplayText = AudioMuxer.glbNameOfOutputFile
            ProgressAudio.Text = "Extraction In Progress..."
        End If
        ProgressAudio.Owner = Me
        ProgressAudio.ShowDialog()
        ProgressAudio.Dispose()
        ' Restored unconditionally, so only analysis runs ever see it False.
        AudioMuxer.glbShowProcess = True
        ShowMainForm()

        ' Analysis counts as a success with a fresh log and no "<ERROR>" in the output; extraction
        ' needs eac3to's "processing took" summary.
        If AudioMuxer.glbCancel Then Return False
        If bAnalyse Then
            Return IO.File.Exists(AudioMuxer.glbAppDataPath & "\Eac3to\log.txt") And Not AudioMuxer.glbReturnString.Contains("<ERROR>")
        End If
        Return AudioMuxer.glbReturnString.Contains("eac3to processing took")
    End Function

    'Lines of the eac3to log that follow its "-----" line
    Private Function ReadLogLines() As String()
        ' The leading LF lets a dash line on the first line match the LF + "-" search.
        Dim strLog As String = vbLf & My.Computer.FileSystem.ReadAllText(AudioMuxer.glbAppDataPath & "\Eac3to\log.txt", AudioMuxer.glbLatin1Encoding)
        Dim iPos As Integer

        strLog = strLog.Replace(Chr(0), "").Replace(vbCr, "")
        iPos = InStr(strLog, vbLf & "-")
        If iPos > 0 Then
            ' The 1-based InStr result is reused as a 0-based Substring start, so the text begins
            ' right after the newline closing the dash line. For example, LF + "--" + LF + "1:
            ' AC3" yields "1: AC3".
            iPos = InStr(iPos + 1, strLog, vbLf)
            If iPos > 0 Then Return Split(strLog.Substring(iPos), vbLf)
        End If
        ' A missing dash line, or nothing after it, gives an empty array, and no streams are
        ' listed.
        Return New String() {}
    End Function

    ''' <summary>
    ''' Returns the extension for a DVD audio stream description; an empty result marks lines that
    ''' are not listed. "dts" is tested before "ac3", so a line mentioning both yields .dts, and
    ''' there is no core handling. For example, "2: AC3, 5.1" gives .ac3.
    ''' </summary>
    Private Function StreamExtension(ByVal strStream As String) As String
        Dim strTemp As String = strStream.ToLower

        If strTemp.Contains("dts") Then
            Return ".dts"
        ElseIf strTemp.Contains("ac3") Then
            Return ".ac3"
        ElseIf strTemp.Contains("pcm") Then
            Return ".wav"
        ElseIf strTemp.Contains("mp2") Then
            Return ".mp2"
        End If
        Return ""
    End Function

    'One node per title set: Text "VTS_nn: VTS_nn_1.VOB+...", Tag the VOB paths joined with "+"
    Private Sub AddDVD(ByVal Filename As String)
        Dim strTitleSet As String = ""
        Dim strFiles() As String
        Dim strFile As String
        Dim TitleMatch As System.Text.RegularExpressions.Match

        Me.TreeViewAudio.Nodes.Clear()
        Me.TextLabel.Text = ""

        If Not (bFirstTimeSelectLoaded) Then
            ReadDirectory = AudioMuxer.ReturnDirectoryName(Filename)
        End If
        ' A title set IFO such as VTS_03_0.IFO limits the list to set "03". Any other IFO, such as
        ' VIDEO_TS.IFO, leaves strTitleSet empty and lists every set.
        TitleMatch = System.Text.RegularExpressions.Regex.Match(AudioMuxer.ReturnFilename(Filename).ToUpper, "^VTS_([0-9]{2})_0\.IFO$")
        If TitleMatch.Success Then strTitleSet = TitleMatch.Groups(1).Value
        ' All files are searched in the IFO's folder.
        InputFileName = AudioMuxer.ReturnDirectoryName(Filename)

        ' A folder that cannot be read is swallowed here and reported below as no title sets
        ' found.
        Try
            strFiles = IO.Directory.GetFiles(InputFileName)
            ' Sorted case-insensitively so that parts are appended in the order VTS_nn_1, _2, and
            ' so on; GetFiles itself does not guarantee an order.
            Array.Sort(strFiles, StringComparer.OrdinalIgnoreCase)
            For Each strFile In strFiles
                ' Parts 1 to 9 of a title set match; VTS_nn_0.VOB does not.
                TitleMatch = System.Text.RegularExpressions.Regex.Match(AudioMuxer.ReturnFilename(strFile).ToUpper, "^VTS_([0-9]{2})_[1-9]\.VOB$")
                If TitleMatch.Success And (strTitleSet = "" Or TitleMatch.Groups(1).Value = strTitleSet) Then
                    ' The two-digit number is the node key, so each title set gets one node and
                    ' later parts are appended to its Text and Tag. For example, VTS_01_1.VOB and
                    ' VTS_01_2.VOB give the Text "VTS_01: VTS_01_1.VOB+VTS_01_2.VOB" and a Tag of
                    ' both full paths joined by "+".
                    If Me.TreeViewAudio.Nodes.ContainsKey(TitleMatch.Groups(1).Value) Then
                        With Me.TreeViewAudio.Nodes.Item(TitleMatch.Groups(1).Value)
                            .Text = .Text & "+" & AudioMuxer.ReturnFilename(strFile)
                            .Tag = .Tag & "+" & strFile
                        End With
                    Else
                        Me.TreeViewAudio.Nodes.Add(TitleMatch.Groups(1).Value, "VTS_" & TitleMatch.Groups(1).Value & ": " & AudioMuxer.ReturnFilename(strFile)).Tag = strFile
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

        If Me.TreeViewAudio.Nodes.Count > 0 Then
            DisplayText(InputFileName)
            Me.TreeViewAudio.Focus()
            ' With only one title set, its streams are listed at once.
            If Me.TreeViewAudio.Nodes.Count = 1 Then
                ListStreams(Me.TreeViewAudio.Nodes.Item(0))
            End If
        Else
            MsgBox("No DVD-Video title sets (VTS_nn_n.VOB) found in " & """" & InputFileName & """" & ".", MsgBoxStyle.Exclamation, "Error message")
        End If
    End Sub

    'Lists the audio streams of a title set (Tag "A")
    Private Sub ListStreams(ByVal TitleNode As TreeNode)
        Dim FileReadString As String

        ' The whole "+"-joined VOB list is passed as one quoted argument.
        If RunEac3to("""" & TitleNode.Tag & """", True) Then
            ' Exceptions while reading the log are ignored; children added before them stay.
            Try
                TitleNode.Nodes.Clear()
                For Each FileReadString In ReadLogLines()
                    ' Only numbered stream lines with a known audio extension become children;
                    ' DVDs get no chapter or core entries.
                    If System.Text.RegularExpressions.Regex.IsMatch(FileReadString, "^[0-9]+:") And StreamExtension(FileReadString) <> "" Then
                        TitleNode.Nodes.Add(FileReadString.Trim).Tag = "A"
                    End If
                Next
                TitleNode.ExpandAll()
                Me.TreeViewAudio.SelectedNode = TitleNode
            Catch ex As Exception
            End Try
        ElseIf Not AudioMuxer.glbCancel Then
            MsgBox("An Error has occurred when parsing " & """" & TitleNode.Tag & """" & ".", MsgBoxStyle.Exclamation, "Error message")
        End If
    End Sub

    Private Sub SelectAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAudio.Click
        With Me.GetAudioDialog
            .FileName = ""
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "DVD-Video IFO Files (*.ifo)|*.ifo;*.IFO"
            .Multiselect = False
            .RestoreDirectory = False
            If bFirstTimeSelectLoaded Then
                bFirstTimeSelectLoaded = False
            Else
                .InitialDirectory = ReadDirectory
            End If
            .Title = "Select VIDEO_TS.IFO Or The IFO Of A Title Set"

            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                AddDVD(.FileName)
            End If
        End With
    End Sub

    Private Sub TreeViewAudio_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeViewAudio.DoubleClick
        ' A double-click re-analyses title set nodes only.
        If Me.TreeViewAudio.SelectedNode IsNot Nothing AndAlso Me.TreeViewAudio.SelectedNode.Level = 0 Then
            ListStreams(Me.TreeViewAudio.SelectedNode)
        End If
    End Sub

    Private Sub ButtonExtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExtract.Click
        Dim TrackNode As TreeNode = Me.TreeViewAudio.SelectedNode
        Dim TitleNode As TreeNode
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

        ' Nothing selected, or a title set (level 0), is rejected.
        If TrackNode Is Nothing OrElse TrackNode.Level <> 1 OrElse TrackNode.Tag <> "A" Then
            MsgBox("Please select first an audio track from the list.", MsgBoxStyle.Information)
            Exit Sub
        End If
        TitleNode = TrackNode.Parent
        ' The stream number before the colon, for example "2" from "2: AC3, 5.1, 48kHz".
        TrackSelect = Mid(TrackNode.Text, 1, InStr(TrackNode.Text, ":") - 1)
        strExtension = StreamExtension(TrackNode.Text)

        ' For SPDIF, the raw .ac3 or .dts is extracted and converted afterwards, so the dialog
        ' asks for .wav while SelectedExtension remembers the raw one.
        If Me.CheckBoxSPDIF.Checked Then
            If strExtension = ".ac3" Or strExtension = ".dts" Then
                SelectedExtension = strExtension
                strExtension = ".wav"
            Else
                MsgBox("Extraction as SPDIF Wav is only applicable on AC3 or DTS streams." & vbCrLf & "This option will therefore be ignored.", MsgBoxStyle.Information, "Warning")
            End If
        End If
        ' FLAC export replaces any earlier choice of extension.
        If Me.CheckBoxFlacExport.Checked Then
            strExtension = ".flac"
        End If

        With Me.SaveFileDialog
            .DefaultExt = strExtension
            ' For example, ".mp2" gives "MP2 Files (*.mp2)|*.mp2".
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

            ' Loops until the name is writable or the dialog is cancelled; answering Cancel to the
            ' audio-list question abandons the extraction.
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
        ' The stem for the intermediate and final .wav and .flac names.
        FileToTag = AudioMuxer.ReturnBaseFilename(AudioMuxer.glbNameOfOutputFile, True)
        ' eac3to writes the raw stream for SPDIF, or a WAV for FLAC; the conversions below then
        ' produce the name the user chose.
        If SelectedExtension <> "" Then
            AudioMuxer.glbNameOfOutputFile = FileToTag & SelectedExtension
        ElseIf Me.CheckBoxFlacExport.Checked Then
            AudioMuxer.glbNameOfOutputFile = FileToTag & ".wav"
        End If

        'No chapters from the VOBs: an empty chapter file
        ChapterFile = AudioMuxer.glbNameOfOutputFile & ".chapters.txt"
        AudioMuxer.CreateEmptyCUE(ChapterFile)
        ChapterInfo = "(Chapter file " & """" & AudioMuxer.ReturnFilename(ChapterFile) & """" & " created)"
        ' Tagging runs before extraction, with the output folder handed to AudioTagFiles through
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

        ' The input is the joined VOB list; no playlist number or -core option applies.
        strArguments = """" & TitleNode.Tag & """ " & TrackSelect & ":" & """" & AudioMuxer.glbNameOfOutputFile & """"
        ' -arcsoft is added only for a DTS track exported to FLAC when both AudioMuxer DTS decoder
        ' flags are set.
        If Me.CheckBoxFlacExport.Checked And TrackNode.Text.ToLower.Contains("dts") And AudioMuxer.glbDTSDecoder And AudioMuxer.glbDTSDecoderPriority Then
            strArguments = strArguments & " -arcsoft"
        End If
        bLegit = RunEac3to(strArguments, False)
        AudioToolBox.DeleteLogFile(AudioMuxer.glbNameOfOutputFile)

        If bLegit Then
            ' Set True before the conversions. After ProgressFlac it is checked together with
            ' glbCancel to decide whether the converted file replaces the WAV and whether anything
            ' is added.
            AudioMuxer.glbSuccess = True
            FileToDecode = AudioMuxer.glbNameOfOutputFile
            If Me.CheckBoxFlacExport.Checked Or SelectedExtension <> "" Then
                If SelectedExtension <> "" Then
                    AudioMuxer.glbDisplayText = ""
                    ' Input and output travel as one string: two quoted paths joined by " | ".
                    AudioMuxer.glbArgumentString = """" & AudioMuxer.glbNameOfOutputFile & """" & " | " & """" & FileToTag & ".wav" & """"
                    Dim ProgressSPDIF As New ProgressSPDIF
                    ProgressSPDIF.Owner = Me
                    ProgressSPDIF.ShowDialog()
                    ProgressSPDIF.Dispose()
                    ' Only an uncancelled SPDIF conversion deletes the raw stream and hands the
                    ' WAV on to FLAC encoding.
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
                    ' The WAV is deleted only after a successful, uncancelled encode.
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
                ' Selects the last entry of the audio list before ProcessCueSplit runs.
                AudioMuxer.AudioList.SelectedNode = AudioMuxer.AudioList.Nodes.Item(AudioMuxer.AudioList.Nodes.Count - 1)
                ' Splitting and renaming are always off for DVDs; the FLAC, re-tag and SPDIF flags
                ' are passed through.
                AudioMuxer.ProcessCueSplit(ChapterFile, False, False, Me.CheckBoxFlacExport.Checked, Me.CheckBoxReTag.Checked, False, Me.CheckBoxSPDIF.Checked)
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
                ' Reached when adding to the list failed or a conversion was cancelled.
                MsgBox("An Error has occurred or the Process was cancelled on request.", MsgBoxStyle.Exclamation, "Error Message")
            End If
        ElseIf Not AudioMuxer.glbCancel Then
            If AudioMuxer.glbWindowMinimized Then
                Beep()
            End If
            ShowMainForm()
            ' A failure shows eac3to's captured output; a cancelled extraction skips this branch
            ' without a message.
            MsgBox("There was an error extracting the file." & vbCrLf & vbCrLf & AudioMuxer.glbReturnString, MsgBoxStyle.Exclamation, "Error Message")
        End If
    End Sub

    Private Sub ClearAudioList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAudioList.Click
        ' Only this form's tree is cleared.
        Me.TreeViewAudio.Nodes.Clear()
        Me.TextLabel.Text = ""
    End Sub

    Private Sub AudioDVDV_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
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
        ' The Double coordinates become Integers implicitly in the Point constructor.
        Me.Location = New Point(FormX, FormY)
        ' IndexOf returns -1 for a level not in the list, which leaves the box without a
        ' selection.
        Me.ComboBoxFlacLevel.SelectedIndex = Me.ComboBoxFlacLevel.Items.IndexOf(AudioMuxer.glbFlacLevel)
        Me.TextLabel.Text = ""

        Me.ToolTip1.SetToolTip(Me.CheckBoxSPDIF, "The files created in this way are not standard audio files" & vbCrLf & "and therefore will not play on all software/hardware." & vbCrLf & "Turn down the volume in order not to damage your speakers" & vbCrLf & "while testing these files on your system!!")
        Me.ToolTip1.ToolTipTitle = "Warning"
        ' The title and icon are shared by all ToolTip1 tips, including the tree's double-click
        ' hint.
        Me.ToolTip1.ToolTipIcon = ToolTipIcon.Warning
        Me.ToolTip1.SetToolTip(Me.TreeViewAudio, "Double-click a title set to list its audio streams")
    End Sub

    Private Sub ComboBoxFlacLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxFlacLevel.SelectedIndexChanged
        AudioMuxer.glbFlacLevel = CStr(Me.ComboBoxFlacLevel.SelectedItem)
    End Sub

    Private Sub CheckBoxFlacExport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFlacExport.CheckedChanged
        ' Re-tag is checked and unchecked together with FLAC export.
        Me.CheckBoxReTag.Checked = Me.CheckBoxFlacExport.Checked
    End Sub
End Class

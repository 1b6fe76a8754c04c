' Splits a selected audio file into tracks and drives several of the form's other dialogs: the
' properties, settings and enlarged-image viewers. It also supplies colour, font, process and
' video-format helpers. CUESplit_Click resolves the chosen top-level entry in AudioList and, for
' FLAC export, can reduce the list to that entry. It then takes the split definition from a chosen
' CUE/chapter file or from the entry's current split list, runs the tagging dialog, and converts
' the audio through modal progress dialogs before handing off to ProcessCueSplit or SplitFile.
' Data passes to and from the modal dialogs through shared glb variables, which are set before
' each ShowDialog and read back after it returns. DeriveValues combines the Derive helpers into
' video settings and a blank-video file name.
Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Written by AudioEdit_Click just before the properties dialog opens: the index of the
    ''' selected node's root entry in AudioList.
    ''' </summary>
    Public Shared glbTopNodeSelected As Integer
    ''' <summary>
    ''' Index of the selected node within its parent. It is forced to 0 when the properties dialog
    ''' should start at the first split track.
    ''' </summary>
    Public Shared glbNodeSelected As Integer
    ''' <summary>
    ''' Tree level of the selected node (0 entry, 1 child of the entry, 2 split track). It is set to
    ''' 2 when the entry's second child has track nodes.
    ''' </summary>
    Public Shared glbLevelSelected As Integer

    ''' <summary>
    ''' Checked and cleared after the properties and settings dialogs close; when True the title bar
    ''' is refreshed with UpdateTitleBar(True, False).
    ''' </summary>
    Public Shared glbChangesMade As Boolean

    ''' <summary>
    ''' Acts only when the selected node is at level 0 or 1. Each stage is gated by xSuccess, so a
    ''' cancelled dialog or a failed conversion skips every later stage. A temporary WAV that was
    ''' created is still deleted, and the main form is shown and focused for any selected node.
    ''' </summary>
    Private Sub CUESplit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CUESplit.Click

        ' Set once a whole-file output (temporary WAV or FLAC) exists, which makes the list be
        ' rebuilt from glbNameOfOutputFile.
        Dim xSplitAudioVerified As Boolean
        ' Stays False only when FLAC export is checked with several entries in the list and the
        ' user declines to drop the others; then nothing further runs.
        Dim xPerformDeleteInFile As Boolean
        Dim xSuccess As Boolean
        Dim xEmbeddedBitmap As Boolean = False
        ' True when the split is taken from the entry's current split list instead of a file
        ' chosen in the dialog.
        Dim xChapterFile As Boolean = False
        ' Always passed as True to GenerateTrackInfo for every track.
        Dim xPriorityTitle As Boolean = True
        Dim I As Integer
        Dim X As Integer
        Dim xSelectedArtistTagIDWv As String = ""
        Dim xSelectedTracks() As String
        Dim xSelectedTrack() As String
        Dim xSelectedArtistTagID As String = ""
        Dim xSelectedAlbumTagID As String = ""
        Dim xSelectedDateTagID As String = ""
        Dim xSelectedCommentTagID As String = ""
        Dim xSelectedGenreTagID As String = ""
        Dim xSelectedTrackTagID As String = ""
        Dim xInCUEFile As String = ""
        Dim xTmpCoverFile As String = ""
        Dim xTmpFile As String = ""
        ' Holds the temporary WAV path only after an intermediate conversion succeeded; it is
        ' deleted at the very end.
        Dim xSplitDeleteTmpFile As String = ""

        'look for a selected node
        If Not AudioList.SelectedNode Is Nothing Then

            'should be on root of second level
            If AudioList.SelectedNode.Level = 0 Or AudioList.SelectedNode.Level = 1 Then

                ' A level-1 node is a direct child of an audio entry, so both accepted levels
                ' resolve X to the top-level entry index.
                If AudioList.SelectedNode.Level = 1 Then
                    X = AudioList.SelectedNode.Parent.Index
                Else
                    X = AudioList.SelectedNode.Index
                End If

                'If the "User current split definition" is selected then
                '-the current CUE list must exist
                '-Use CUE definition for splitting audio file
                'Otherwise a CUE or chapter file will be used to provide the CUE definition
                'for splitting the Audio file.
                If CheckBoxUseCurrentSplit.Checked Then
                    ' The entry's second child (Nodes(1)) holds the current split list, one child
                    ' per track. When it has none, xChapterFile stays False and the file dialog is
                    ' used instead.
                    If AudioList.Nodes.Item(X).Nodes(1).Nodes.Count <> 0 Then
                        xChapterFile = True
                    Else
                        MsgBox("No current CUE list found for selected audio track." & vbNewLine & vbNewLine & _
                            "Switching to splitting with a CUE file method.", MsgBoxStyle.Information, "Warning")
                    End If
                End If

                'If "Export to FLAC" has been selected then only one audio track is allowed to be 
                'present in the Audio list.
                If CheckBoxFlacExport.Checked And AudioList.Nodes.Count > 1 Then
                    ' Assumed False until the user confirms. Declining leaves the list untouched
                    ' and skips the whole split.
                    xPerformDeleteInFile = False
                    If MsgBox("Since the ""Export to Flac"" Option has been selected only 1 audio file can be present in the list" & vbNewLine & _
                        "Are you sure that all other audio files can be removed from the list?" & vbNewLine & vbNewLine & _
                        "Press Yes to Continue or No to Return", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                        'Keep node selected and delete all other audio file entries
                        'Set selected node as top node.
                        Dim Y As TreeNode = CType(AudioList.Nodes(X).Clone, TreeNode)
                        ' The entry is cloned before Clear, so it survives with its subtree. After
                        ' being re-added it is the only entry, which makes X become 0 below.
                        AudioList.Nodes.Clear()
                        AudioList.Nodes.Add(Y)

                        'Update treeview selections
                        AudioList.SelectedNode = AudioList.Nodes.Item(0)
                        X = AudioList.SelectedNode.Index
                        AudioList.SelectedNode.Collapse(False)
                        xPerformDeleteInFile = True
                        UpdateTitleBar(True, False)
                    End If
                Else
                    ' With a single entry or without FLAC export, no pruning is needed.
                    xPerformDeleteInFile = True
                End If

                xSuccess = True

                If xPerformDeleteInFile Then
                    'Get CUE or chapter file
                    If Not xChapterFile Then
                        With OpenFileDialog
                            ' The first filter entry matches both .cue and .txt, and FilterIndex 1
                            ' makes it the default.
                            .FilterIndex = 1
                            .AddExtension = True
                            .CheckFileExists = True
                            .CheckPathExists = True
                            .DereferenceLinks = True
                            .Tag = False
                            .Filter = "CUE or OGG-format Chapter File " & "(*.cue, *.txt)|*.cue;*.txt|" & "CUE File (*.cue)|*.cue|" & "OGG-format Chapter File (*.txt)|*.txt"
                            .Multiselect = False
                            .RestoreDirectory = False
                            .ShowHelp = True
                            .ShowReadOnly = False
                            .Title = "Select CUE or OGG-format Chapter File"
                            .ValidateNames = True
                            .FileName = ""
                            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                xInCUEFile = .FileName
                            Else
                                ' A cancelled dialog stops retagging, conversion and splitting;
                                ' only the final cleanup and the main-form display still run.
                                xSuccess = False
                            End If

                        End With
                    End If

                    ' Retagging runs only after a definition source is known. The locals passed to
                    ' ReadTags are read back afterwards for the artist fallback and the embedded
                    ' cover.
                    If xSuccess And CheckBoxReTag.Checked Then
                        'Analyze tag content selections
                        ReadTags(AudioList.Nodes(X).Text, glbTagArtist, glbTagAlbum, glbTagComment, glbTagGenre, _
                                 glbTagDate, xSelectedArtistTagID, xSelectedAlbumTagID, _
                                 xSelectedCommentTagID, xSelectedGenreTagID, xSelectedDateTagID, _
                                 xSelectedArtistTagIDWv, xEmbeddedBitmap, xTmpCoverFile, _
                                 xTmpFile, False, False, True)

                        ' An empty per-file artist falls back to the album-level glbTagArtist.
                        If xSelectedArtistTagIDWv = "" Then xSelectedArtistTagIDWv = glbTagArtist

                        If xEmbeddedBitmap Then glbTagCoverFile = xTmpCoverFile

                        If Not xChapterFile Then
                            ' A False result from ParseCueSheet stops the run before the tagging
                            ' dialog opens.
                            If Not ParseCueSheet(xInCUEFile) Then xSuccess = False
                        Else
                            ' The split-list header text is split on " | ", and fields 1 to 5 are
                            ' used as album-level values. The header therefore needs at least six
                            ' fields.
                            xSelectedTracks = Split(AudioList.Nodes.Item(X).Nodes(1).Text, " | ")
                            For I = 1 To AudioList.Nodes.Item(X).Nodes(1).Nodes.Count
                                ' Each track starts with header field 1 as its tag value and
                                ' replaces it with its own field 3 when that field exists and is
                                ' non-empty. For example, "a | b | c" keeps the header value,
                                ' while "a | b | c | d" uses "d". Fields 0 and 1 of every track
                                ' are always read, and the loop is 1-based while Item uses I - 1.
                                xSelectedTrackTagID = xSelectedTracks(1)
                                xSelectedTrack = Split(AudioList.Nodes.Item(X).Nodes(1).Nodes.Item(I - 1).Text, " | ")

                                If UBound(xSelectedTrack) >= 3 Then
                                    If xSelectedTrack(3) <> "" Then
                                        xSelectedTrackTagID = xSelectedTrack(3)
                                    End If
                                End If

                                GenerateTrackInfo(xPriorityTitle, xSelectedTracks(1), xSelectedTracks(2), _
                                        xSelectedTracks(3), xSelectedTracks(4), xSelectedTracks(5), _
                                        xSelectedTrack(1), xSelectedTrackTagID, xSelectedTrack(0))
                            Next I
                        End If

                        ' The tagging dialog opens only if the definition was read. Afterwards
                        ' glbCancel alone decides whether the split continues.
                        If xSuccess Then
                            'Initialize Global variables
                            glbArgumentString = Environment.CurrentDirectory

                            'Format Track Tag Information
                            Dim TagGUI As New AudioTagFiles
                            TagGUI.Owner = Me
                            TagGUI.ShowDialog()
                            TagGUI.Dispose()

                            If Not glbCancel Then
                                ' Only the current-split path rewrites tags and writes a new CUE
                                ' file to glbTagCUEFile from the edited tag and track globals. A
                                ' chosen file is passed on to ProcessCueSplit as selected.
                                If xChapterFile Then
                                    'Update Audio List file nodes with proper Album Tags
                                    UpdateTags(X)

                                    CreateCUEFile(glbTagCUEFile, AudioList.Nodes(X).Text, glbTagArtist, _
                                                glbTagAlbum, glbTagDate, glbTagGenre, _
                                                glbTagComment, glbTagTracks, glbTrackTimes, False)
                                End If
                            Else
                                xSuccess = False
                            End If
                        End If
                    End If

                    ' FLAC export first produces a whole-file output from entry X; the split
                    ' further below then works on the rebuilt list.
                    If xSuccess And CheckBoxFlacExport.Checked Then
                        'First convert the audio file and delete it after the Flac file
                        'has been generated.
                        'Set the conersion to FLAC
                        glbNameOfInputFile = AudioList.Nodes.Item(X).Text
                        xSplitAudioVerified = False

                        ' Formats treated as directly convertible to FLAC are a .wav file whose
                        ' format mentions both DTS and 44100, anything containing FLAC, AAC or
                        ' ALAC, and PCM unless it is Wave64. Everything else needs a WAV
                        ' intermediate after the user confirms; for example, "PCM Wave64" fails
                        ' the PCM test and takes the WAV route.
                        If Not ((AudioListFormat.Contains("DTS") And AudioListFormat.Contains("44100") And _
                                AudioList.Nodes.Item(X).Text.ToLower.EndsWith(".wav")) Or AudioListFormat.Contains("FLAC") Or _
                                AudioListFormat.Contains("AAC") Or AudioListFormat.Contains("ALAC") Or (AudioListFormat.Contains("PCM") _
                                And Not AudioListFormat.Contains("Wave64"))) Then

                            If MsgBox("The Audio file format """ & AudioListFormat & _
                                      """ cannot be converted directly to Flac and will therefore be converted first to Wav." & vbNewLine & _
                                      "Are you sure to continue with this operation?" & vbNewLine & vbNewLine & _
                                      "Press Yes to Continue or No to Cancel", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then

                                'Set the conersion to WAV
                                glbNameOfOutputFile = glbNameOfInputFile & ".tmp.wav"

                                ' Each decoder dialog receives quoted paths in glbArgumentString
                                ' and signals failure differently. The AAC run fails on any
                                ' non-empty glbReturnString, the ALAC run needs glbQaacOK in it,
                                ' and the general run needs glbEac3toOK. glbCancel always fails
                                ' the step.
                                If AudioListFormat.Contains("AAC") Then
                                    Dim AudioAACDec As New ProgressAACDecoder
                                    glbArgumentString = """" & glbNameOfInputFile & """ | """ & glbNameOfOutputFile & """"
                                    glbDisplayText = glbNameOfOutputFile
                                    AudioAACDec.Text = "Conversion In Progress..."
                                    AudioAACDec.Owner = Me
                                    AudioAACDec.ShowDialog()
                                    AudioAACDec.Dispose()

                                    If glbCancel Or glbReturnString <> "" Then xSuccess = False
                                ElseIf AudioListFormat.Contains("ALAC") Then
                                    Dim AudioQaac As New ProgressQaac
                                    glbArgumentString = """" & glbNameOfInputFile & """ | """ & glbNameOfOutputFile & """ | DECODE"
                                    glbDisplayText = glbNameOfOutputFile
                                    AudioQaac.Text = "Conversion In Progress..."
                                    AudioQaac.Owner = Me
                                    AudioQaac.ShowDialog()
                                    AudioQaac.Dispose()

                                    If glbCancel Or Not (glbReturnString.Contains(glbQaacOK)) Then xSuccess = False
                                Else
                                    'Set progress to visible
                                    glbShowProgress = True
                                    glbDisplayText = glbNameOfOutputFile
                                    glbArgumentString = """" & glbNameOfInputFile & """ """ & glbNameOfOutputFile & """ -progressnumbers"
                                    ' A decoder flag is appended only for DTS formats when
                                    ' glbDTSDecoder And glbDTSDecoderPriority holds. Only formats
                                    ' containing both DTS-MA and "(3/2/2" prompt the user to
                                    ' choose between the two flags; other DTS formats get the
                                    ' default flag.
                                    If (AudioListFormat.Contains("DTS") AndAlso (glbDTSDecoder And glbDTSDecoderPriority)) Then
                                        If (AudioListFormat.Contains("DTS-MA") And AudioListFormat.Contains("(3/2/2")) Then
                                            If (MsgBox("The ArcSoft DTS Decoder has some decoding issues with some specific 7.x DTS streams. Therefore, it's advised to use the dcadec DTS Decoder for these streams." & vbNewLine & vbNewLine & _
                                                    "Press Yes to switch to the dcadec DTS Decoder or No to continue with the ArcSoft DTS Decoder for the selected DTS stream.", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes) Then
                                                glbArgumentString = glbArgumentString & " -dcadec"
                                            Else
                                                glbArgumentString = glbArgumentString & " -arcsoft"
                                            End If
                                        Else
                                            glbArgumentString = glbArgumentString & " -arcsoft"
                                        End If

                                    End If
                                    Dim AudioConversion As New ProgressAudio
                                    AudioConversion.Text = "Conversion In Progress..."
                                    AudioConversion.Owner = Me
                                    AudioConversion.ShowDialog()
                                    AudioConversion.Dispose()
                                    'Delete output log File
                                    DeleteLogFile(glbNameOfOutputFile)
                                    If glbCancel Or Not (glbReturnString.Contains(glbEac3toOK)) Then xSuccess = False
                                End If

                                ' On success the WAV becomes the input for the FLAC step and is
                                ' remembered for deletion at the end.
                                If xSuccess Then
                                    'Mark track for deletion
                                    glbNameOfInputFile = glbNameOfOutputFile
                                    xSplitDeleteTmpFile = glbNameOfOutputFile
                                    xSplitAudioVerified = True
                                End If
                            Else
                                xSuccess = False
                            End If
                        End If

                        If xSuccess Then
                            ' When splitting into files is checked, no whole-file FLAC is made
                            ' here; the FLAC export flag is passed to ProcessCueSplit or SplitFile
                            ' instead.
                            If Not CheckBoxSplitAudioInFiles.Checked Then
                                'Reset OutputFile for flac conversion
                                Call ReturnBaseFilename(glbNameOfInputFile, True)
                                glbNameOfOutputFile = ReturnBaseFilename(glbNameOfInputFile, True) & ".flac"
                                'Set Arguement String
                                glbArgumentString = """" & glbNameOfInputFile & """ | """ & glbNameOfOutputFile & """"
                                glbDisplayText = ""
                                ' Preset to True so that the state left by the FLAC dialog can be
                                ' read once it closes.
                                glbSuccess = True
                                Dim FlacConversion As New ProgressFlac
                                FlacConversion.Text = "Conversion In Progress..."
                                FlacConversion.Owner = Me
                                FlacConversion.ShowDialog()
                                FlacConversion.Dispose()

                                If glbCancel Or Not glbSuccess Then
                                    xSuccess = False
                                Else
                                    xSplitAudioVerified = True
                                End If
                            End If

                            ' The list is rebuilt with only glbNameOfOutputFile, the FLAC or
                            ' temporary WAV, as entry 0. Without a conversion nothing is rebuilt.
                            If xSuccess And xSplitAudioVerified Then
                                'Reset TreeView
                                ClearAudioListTasks()
                                xSuccess = AddAudioFilesToList(New String() {glbNameOfOutputFile}, False)
                                If xSuccess Then
                                    'Reposition node to top
                                    AudioList.SelectedNode = AudioList.Nodes.Item(0)
                                End If
                            End If
                        End If
                    End If

                    If xSuccess Then
                        If Not xChapterFile Then
                            ' A chosen CUE or chapter file goes to ProcessCueSplit together with
                            ' the option checkboxes, while the current-split path calls SplitFile
                            ' on entry X.
                            ProcessCueSplit(xInCUEFile, CheckBoxSplitAudioInFiles.Checked, _
                                            CheckBoxRenameFiles.Checked, CheckBoxFlacExport.Checked, CheckBoxReTag.Checked, True, _
                                            False)
                        Else
                            'Process file without cue definitions
                            SplitFile(X, True, _
                                      CheckBoxRenameFiles.Checked, CheckBoxFlacExport.Checked, _
                                      False, True)
                        End If
                    End If

                    'Delete temporary file
                    If xSplitDeleteTmpFile <> "" Then
                        ' Runs even when a later stage failed, so the temporary WAV does not
                        ' outlive this click.
                        DeleteFile(xSplitDeleteTmpFile)
                    End If
                End If
            End If

            'Set form to visible
            ShowMainForm()
            AudioList.Focus()

        Else
            MsgBox("Please select first an audio track from the list to split with a CUE File.", MsgBoxStyle.Information, "Warning")
        End If
    End Sub

    ''' <summary>
    ''' Records which node the properties dialog should start on, then refreshes the slide show and,
    ''' if needed, the title bar. Climbing Parent links finds the root entry. For example, the third
    ''' track under entry 2's split list (level 2, index 2) stores top 2, node 2, level 2.
    ''' </summary>
    Private Sub AudioEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudioEdit.Click
        Dim xNode As TreeNode
        Dim I As Integer

        If AudioList.Nodes.Count <> 0 Then
            If Not AudioList.SelectedNode Is Nothing Then
                xNode = AudioList.SelectedNode
                'Set selected node index
                glbNodeSelected = xNode.Index
                I = xNode.Level
                'Find root node
                While Not xNode.Parent Is Nothing
                    xNode = xNode.Parent
                End While

                glbTopNodeSelected = xNode.Index
                'Set selected node level
                glbLevelSelected = I
                ' Selecting an entry or one of its direct children redirects to the first split
                ' track (level 2, node 0) whenever that entry's second child has tracks.
                If I = 0 Or I = 1 Then
                    If AudioList.Nodes(glbTopNodeSelected).Nodes(1).Nodes.Count <> 0 Then
                        glbLevelSelected = 2
                        glbNodeSelected = 0
                    End If
                End If
            Else
                ' With no selection the dialog is told to start at the first entry, level 0.
                glbTopNodeSelected = 0
                glbNodeSelected = 0
                glbLevelSelected = 0
            End If

            ' Opens whenever the list is non-empty, even without a selection.
            Dim Conversions As New AudioProperties
            Conversions.Owner = Me
            Conversions.ShowDialog()
            Conversions.Dispose()

            'Refresh slide show
            GenerateSlide(False)

            AudioList.Focus()
            If glbChangesMade Then
                glbChangesMade = False
                UpdateTitleBar(True, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The image is scaled to the picture box's current size before the dialog opens, using
    ''' proportional and widescreen flags from the caller.
    ''' </summary>
    Public Sub ActivateLargerImage(ByVal strImageName As String, ByVal xPropResize As Boolean, ByVal xWideScreen As Boolean)
        Dim Conversions As New ViewImage
        Conversions.PictureBox1.Image = ResizeImage(strImageName, Conversions.PictureBox1.Width, _
                                              Conversions.PictureBox1.Height, xPropResize, _
                                              False, xWideScreen)
        Conversions.PictureBox1.Show()

        Conversions.Owner = Me
        Conversions.ShowDialog()
        Conversions.Dispose()
    End Sub

    Public Sub ActivateLargerAudioImage(ByVal strImageName As String, ByVal xPropResize As Boolean, ByVal xWideScreen As Boolean)
        ' Same flow as ActivateLargerImage but shown in the ViewSaveImage dialog.
        Dim Conversions As New ViewSaveImage
        Conversions.PictureBox1.Image = ResizeImage(strImageName, Conversions.PictureBox1.Width, _
                                              Conversions.PictureBox1.Height, xPropResize, _
                                              False, xWideScreen)
        Conversions.PictureBox1.Show()

        Conversions.Owner = Me
        Conversions.ShowDialog()
        Conversions.Dispose()
    End Sub

    Private Sub PictureBoxImages1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBoxImages1.Click
        ' SelectedIndex is -1 when nothing is selected, which skips the viewer.
        If ImageList.SelectedIndex >= 0 Then
            ActivateLargerImage(ImageList.Items(ImageList.SelectedIndex), True, glbWideScreen)
        End If
    End Sub

    Private Sub PictureBoxAudio1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBoxAudio1.Click
        If Not AudioList.SelectedNode Is Nothing Then
            ' The enlarged audio image is always read from the fixed thumbnail file under
            ' glbAppDataPath, not from the selected node.
            ActivateLargerAudioImage(glbAppDataPath & "\Encoding\TmpThumb.bmp", True, glbWideScreen)
        End If
    End Sub

    Private Sub SettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.Click
        Dim AppSettings As New AppSettings
        AppSettings.Owner = Me
        AppSettings.ShowDialog()
        AppSettings.Dispose()

        ' The title bar is refreshed only when the settings dialog reported changes, and the flag
        ' is reset so the next dialog starts clean.
        If glbChangesMade Then
            glbChangesMade = False
            UpdateTitleBar(True, False)
        End If

        Me.Refresh()

        ' A "Y" in glbReturnString regenerates the slide with True and redraws the thumbnail when
        ' the selected image is a DEFAULT entry; any other value regenerates with False.
        If glbReturnString = "Y" Then
            GenerateSlide(True)
            If ImageList.SelectedIndex >= 0 Then
                If ImageList.Items(ImageList.SelectedIndex).ToString.StartsWith("DEFAULT") Then
                    'Display the new default image
                    ShowImageThumb(ImageList.Items(ImageList.SelectedIndex))
                End If
            End If
        Else
            GenerateSlide(False)
        End If

    End Sub

    Public Function ToHexColor(ByVal c As Color) As String
        ' ToArgb formatted as "x8" gives AARRGGBB in lowercase, and Substring(2) drops the alpha
        ' byte; for example, Color.Red becomes ffff0000 and then "#ff0000".
        Return "#" & c.ToArgb().ToString("x8").Substring(2)
    End Function

    Public Function ToRGB(ByVal strHexColor As String) As Integer
        Dim xRGB As Integer
        ' Mid is 1-based, so two hex digits are read at positions 2, 4 and 6 and the input must
        ' look like "#RRGGBB". For example, "#102030" gives RGB(16, 32, 48) = 16 + 32*256 +
        ' 48*65536 = 3153936, with red in the low byte.
        xRGB = RGB(CInt("&H" & Mid(strHexColor, 2, 2)), CInt("&H" & Mid(strHexColor, 4, 2)), CInt("&H" & Mid(strHexColor, 6, 2)))
        Return xRGB
    End Function

    Public Function ConvertToColor(ByVal strColor As String) As Color
        Dim X As Color
        ' FromHtml accepts "#RRGGBB" as well as named colours. Rebuilding from ToArgb yields a
        ' plain ARGB colour that no longer carries a colour name.
        X = Color.FromArgb(ColorTranslator.FromHtml(strColor).ToArgb())
        Return X
    End Function

    Public Function ConvertToBrush(ByVal strColor As String) As Brush
        Dim xColor As Color
        Dim xBrush As Brush

        xColor = ConvertToColor(strColor)
        ' A new SolidBrush is created on every call, and the caller owns it and must dispose it.
        xBrush = New SolidBrush(xColor)
        Return xBrush
    End Function

    Public Function VerifyHexColor(ByVal strHexColor As String) As Boolean
        Try
            ' The first character is skipped and the rest must parse as a hex Long. For example,
            ' "#1A2B3C" passes, while "#GG0000", an empty string or more than 16 digits throw and
            ' return False.
            Dim X As Long = CLng("&H" & strHexColor.Substring(1))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function IsProcessStillRunning(ByVal ProcessId As Integer) As Boolean
        Try
            ' GetProcessById throws when no running process has that id, which is reported as not
            ' running.
            Dim Process As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessById(ProcessId)
        Catch e As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function IsFontInstalled(ByVal fontName As String, ByVal fontSize As Long, ByVal fontStyle As Byte) As Boolean
        Dim nFont As Font

        Try
            ' When the family is missing, GDI+ substitutes another one, so the exact
            ' (case-sensitive) name comparison detects it; a creation error also counts as not
            ' installed. fontStyle is a FontStyle bit set, for example 3 for Bold plus Italic.
            nFont = New Font(fontName, CSng(fontSize), CType(fontStyle, FontStyle))
            Using nFont
                Return nFont.FontFamily.Name = fontName
            End Using
        Catch e As Exception
            Return False
        End Try

    End Function

    Public Function DeriveWideScreen(ByVal xVideo As String) As Boolean
        ' Any string without "4:3", including an empty one, counts as widescreen.
        If InStr(xVideo, "4:3") > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function DeriveImageStyle(ByVal xVideo As String) As Boolean
        ' Anything without "NTSC" is treated as the non-NTSC (PAL) case by DeriveValues.
        If InStr(xVideo, "NTSC") > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function DeriveHDSize(ByVal xVideo As String) As Integer
        ' The first match wins in the order 480p, 720p, 1080p; 0 means no HD size, which
        ' DeriveValues treats as SD.
        If InStr(xVideo, "480p") > 0 Then
            Return 480
        ElseIf InStr(xVideo, "720p") > 0 Then
            Return 720
        ElseIf InStr(xVideo, "1080p") > 0 Then
            Return 1080
        Else
            Return 0
        End If
    End Function

    Public Function DeriveHD480WS(ByVal xvideo As String) As Integer
        ' Returns -1 rather than 1 so that CBool in DeriveValues gives True; 0 gives False.
        DeriveHD480WS = 0
        If InStr(xvideo, "480p") > 0 AndAlso _
            InStr(xvideo, "16:9") > 0 Then
            DeriveHD480WS = -1
        End If
    End Function

    Public Sub DeriveValues(ByVal xDefaultOutput As String, ByVal xVideoDVD As String, ByVal xVideoOther As String, _
                            ByRef xNTSCVideo As Boolean, ByRef xWideScreen As Boolean, ByRef xHDSize As Integer, _
                            ByRef xBlankVideoFile As String, ByRef xHD480WS As Boolean)
        Dim xVideo As String

        ' Only an exact, case-sensitive "DVD" selects the DVD video setting.
        If xDefaultOutput = "DVD" Then
            xVideo = xVideoDVD
        Else
            xVideo = xVideoOther
        End If

        'Determine all composite settings
        xNTSCVideo = DeriveImageStyle(xVideo)
        xWideScreen = DeriveWideScreen(xVideo)
        xHDSize = DeriveHDSize(xVideo)
        xHD480WS = CBool(DeriveHD480WS(xVideo))

        xBlankVideoFile = "EncBlankVid"

        ' SD names combine the standard and the aspect ratio, for example "NTSC 16:9" gives
        ' EncBlankVid.NTSC.16.9.m2v.
        If xHDSize = 0 Then
            If xNTSCVideo Then
                xBlankVideoFile = xBlankVideoFile & ".NTSC"
            Else
                xBlankVideoFile = xBlankVideoFile & ".PAL"
            End If

            If xWideScreen Then
                xBlankVideoFile = xBlankVideoFile & ".16.9.m2v"
            Else
                xBlankVideoFile = xBlankVideoFile & ".4.3.m2v"
            End If
        Else
            ' Str(720) yields " 720" with a leading space, hence the Trim. For example "720p"
            ' gives EncBlankVid.720p.h264 and "480p 16:9" gives EncBlankVid.480p.16.9.h264.
            xBlankVideoFile = xBlankVideoFile & "." & Trim(Str(xHDSize))

            If xHD480WS Then
                xBlankVideoFile = xBlankVideoFile & "p.16.9.h264"
            Else
                xBlankVideoFile = xBlankVideoFile & "p.h264"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Wraps each space-separated token in double quotes; empty tokens from repeated spaces are
    ''' skipped. For example, "a  b" splits into a, "", b and returns "a" "b" with one space between
    ''' them. Blank input returns an empty string.
    ''' </summary>
    Private Function CreateMKVCmdLine(ByVal strCmdLine As String) As String
        Dim strArgs() As String
        Dim strString As String = ""
        Dim I As Integer

        strCmdLine = Trim(strCmdLine)

        If Len(strCmdLine) > 0 Then
            'Split argument string
            strArgs = Split(strCmdLine, " ")
            For I = 0 To UBound(strArgs)
                If strArgs(I) <> "" Then
                    strString = strString & """" & strArgs(I) & """"
                    If I <> UBound(strArgs) Then
                        strString = strString & " "
                    End If
                End If
            Next I
            Return strString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Overwrites every ByRef argument with a fixed default and reads none of the incoming values,
    ''' so a caller can reset its whole settings set in one call.
    ''' </summary>
    Public Sub SpecWebDefaultValues(ByRef xSWMethod As String, ByRef xSWPreGain As Integer, _
                                ByRef xSWLFGain As Integer, ByRef xSWRFGain As Integer, ByRef xSWCGain As Integer, _
                                ByRef xSWLFEGain As Integer, ByRef xSWLSGain As Integer, ByRef xSWRSGain As Integer, _
                                ByRef xSWNormOnly As Boolean, ByRef xSWMatchLevel As Boolean, ByRef xSWPeakLevel As Integer, _
                                ByRef xSWC2FLevel As Integer, ByRef xSWLFE2FLevel As Integer, ByRef xSWR2FLevel As Integer, _
                                ByRef xSWImageWidth As Integer, ByRef xSWCenterWidth As Integer, _
                                ByRef xSWFrontWidth As Integer, ByRef xSWArcTanMode As String, _
                                ByRef xSWAdjSpeaker As Integer, ByRef xSWLSBlend As Integer, ByRef xSWRSBlend As Integer, _
                                ByRef xSWStage1 As Integer, ByRef xSWStage2 As Integer, ByRef xSWStage3 As Integer, ByRef xSWWrapRears As Boolean, ByRef xSWUseZag As Boolean, _
                                ByRef xSWKeepResult As Boolean, ByRef xSWIniPerFile As Boolean, ByRef xSWVersioning As Boolean, ByRef xSWAskIniOverwrite As Boolean, _
                                ByRef xSWPanMode As String, ByRef xSWRotation As Integer, _
                                ByRef xSWLFSpeaker As Integer, ByRef xSWRFSpeaker As Integer, ByRef xSWCSpeaker As Integer, _
                                ByRef xSWLSSpeaker As Integer, ByRef xSWRSSpeaker As Integer, ByRef xSWUseVST As Boolean, _
                                ByRef xSWOutputDevice As Integer, ByRef xSWCrossfade As Integer, ByRef xSWAmbientmode As String, ByRef xSWKeepAll As Boolean)

        'Upmix Defaults
        xSWMethod = "ArcTan"
        xSWPreGain = 0
        xSWLFGain = 0
        xSWRFGain = 0
        xSWCGain = 0
        xSWLFEGain = 0
        xSWLSGain = 0
        xSWRSGain = 0

        xSWUseZag = True
        xSWNormOnly = True
        xSWMatchLevel = True
        xSWPeakLevel = 0
        xSWC2FLevel = 30
        xSWLFE2FLevel = -90
        xSWR2FLevel = -30
        xSWImageWidth = 290
        xSWCenterWidth = 75
        xSWFrontWidth = 90
        xSWArcTanMode = "Across"
        xSWAdjSpeaker = 3
        xSWLSBlend = 4
        xSWRSBlend = 4
        xSWStage1 = 90
        xSWStage2 = 95
        xSWStage3 = 100
        xSWWrapRears = False
        xSWKeepResult = False
        xSWKeepAll = False
        xSWIniPerFile = False
        xSWVersioning = False
        xSWAskIniOverwrite = True


        'SpeakerPosition Defaults
        xSWLFSpeaker = 30
        xSWRFSpeaker = 330
        xSWCSpeaker = 0
        xSWLSSpeaker = 110
        xSWRSSpeaker = 250

        'AmbientModeSleep Defaults
        xSWPanMode = "Constant Power Panning"
        xSWRotation = 0
        xSWUseVST = True
        xSWOutputDevice = -1
        xSWCrossfade = 0
        xSWAmbientmode = "Crossfade"

    End Sub

End Class

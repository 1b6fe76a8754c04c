' Handles the mux button and its helpers for a form that turns a tree of audio items into
' DVD-Video, MKV or per-album exports. RunMuxer_Click picks one of three paths from shared
' settings: DVD output into a VIDEO_TS folder, split MKV output into a chosen folder, or a single
' MKV file. Each path loops on a folder or file dialog until a writable target is picked or the
' user cancels, and only then calls StartMuxingOperation. GenerateSlide and PrepareTags both read
' the same pipe-separated header and track texts from the tree. AACorALACConversion passes its
' work to a progress dialog only through shared fields.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms.ListViewItem
Imports Microsoft.Win32


Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the value "DVD" is tested here; any other value takes the MKV branches of
    ''' RunMuxer_Click.
    ''' </summary>
    Public Shared glbDefaultOutput As String
    Public Shared glbMKVExportIso As Boolean
    ''' <summary>
    ''' Only consulted for the "CDWav" and "DTSWav" export formats, where it triggers the 75-minute
    ''' duration check.
    ''' </summary>
    Public Shared glbMKVExportWriteCD As Boolean
    ''' <summary>
    ''' Compared against "AVCHD", "Blu-ray", "DTSWav", "AAC/ALAC" and "CDWav"; AVCHD and Blu-ray
    ''' export to a folder, the others to a single derived file.
    ''' </summary>
    Public Shared glbMKVExportFormat As String

    ''' <summary>
    ''' Cleared before and after a successful AAC/ALAC conversion so the progress dialog tags from
    ''' the list rather than from a CUE sheet.
    ''' </summary>
    Public Shared glbNameOfCUEFile As String
    Public Shared glbNameOfCoverFile As String
    ''' <summary>
    ''' Gates the DVD path; when False the DVD request is refused with a message and nothing runs.
    ''' </summary>
    Public Shared glbDVDCompatible As Boolean
    ''' <summary>
    ''' Set False before conversion so tags come from glbTagFromList, which PrepareTags fills.
    ''' </summary>
    Public Shared glbTagFromFile As Boolean
    Public Shared glbTagFromList As String
    ''' <summary>
    ''' Searched by substring only, e.g. "48000", "DTS", "DTS-MA" and "(3/2/2", so its exact layout
    ''' matters to every check that reads it.
    ''' </summary>
    Public Shared AudioListFormat As String
    ''' <summary>
    ''' A non-empty path counts as an available DTSWav encoder, alongside the three encoder flags
    ''' below.
    ''' </summary>
    Public Shared glbFreeDTSPath As String
    Public Shared glbQaacType As String
    Public Shared glbQaacQuality As String
    ''' <summary>
    ''' Together with glbDTSDecoderPriority, this decides whether the 7.x decoder prompt is offered
    ''' at all.
    ''' </summary>
    Public Shared glbDTSDecoder As Boolean
    Public Shared glbDTSDecoderPriority As Boolean
    Public Shared glbDTSHDEncoder As Boolean
    Public Shared glbDTSEncoder As Boolean
    Public Shared glbDTSCDEncoder As Boolean
    ''' <summary>
    ''' Cleared after the first 7.x prompt, so the question is not asked again while it stays False.
    ''' </summary>
    Public Shared glbFirst7xFile As Boolean
    ''' <summary>
    ''' Set True only when the user answers Yes to the 7.x prompt; nothing in this code resets it.
    ''' </summary>
    Public Shared glbForceUseDcaDec As Boolean

    ''' <summary>
    ''' Checks every top-level node's text with DTSFrameSizeOK and stops at the first failure. The
    ''' failing node's text is returned in xFileName, which the caller puts in its warning.
    ''' </summary>
    Private Function CheckDTSFrame(ByRef xFileName As String) As Boolean
        'required as DVD-Video (MPEG-1) only supports DTS-frame sizes of 8..12 kBytes instead of 8..16 kByte for MKV (dts-hd) format
        Dim iNodeIndex As Integer = 0
        ' An empty list never enters the loop, so it returns True with xFileName left empty.
        Dim bOK As Boolean = True

        ' Cleared first so the caller does not see a stale name when all frames pass.
        xFileName = ""

        Do While (iNodeIndex <= (AudioList.Nodes.Count - 1)) And bOK
            bOK = AudioToolBox.DTSFrameSizeOK(AudioList.Nodes.Item(iNodeIndex).Text)
            If bOK Then
                iNodeIndex = iNodeIndex + 1
            Else
                xFileName = AudioList.Nodes.Item(iNodeIndex).Text
            End If
        Loop
        Return bOK
    End Function

    ''' <summary>
    ''' An empty list makes the click do nothing. Every path saves and restores shared flags around
    ''' StartMuxingOperation, so temporary overrides last for this one run.
    ''' </summary>
    Private Sub RunMuxer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunMuxer.Click
        Dim bDirChosen As Boolean
        Dim bCanceled As Boolean
        Dim sResult As String = ""
        Dim sFileName As String
        Dim bEncode As Boolean
        Dim bMKVExport As Boolean
        Dim bStarted As Boolean = True


        sFileName = ""

        ' Nothing happens without items; the format checks below depend on AudioListFormat
        ' describing a non-empty list.
        If AudioList.Nodes.Count <> 0 Then

            bDirChosen = False
            bCanceled = False

            If glbDefaultOutput = "DVD" Then
                If Not glbDVDCompatible Then
                    MsgBox("The format of the audio files (" & AudioListFormat & ") is not compatible for DVD-Video/MPG, or the audio is part of a MKV/MKA container, or the bitrate is not the same for all DTS files in the list." & vbCrLf & vbCrLf & _
                           "Expected Input (and not part of a MKV/MKA container): PCM Wav (Microsoft PCM) 16 bits (max: 6.144 Kbps), DTS, DTS 96/24 or AC3 (max: 448 Kbps)" & vbCrLf & vbCrLf & _
                           "Please choose MKV as output format.", MsgBoxStyle.Exclamation, "Error Message")
                Else
                    'happens typically in case of dts master audio (5.1 ES + 2.0 core unless core is not suppprted or additional extensions like 96/24 are present)
                    If AudioListFormat.Contains("DTS") Then
                        ' Runs only when the list format mentions DTS; a failure blocks the DVD
                        ' path but does not fall back to MKV.
                        If Not CheckDTSFrame(sFileName) Then
                            MsgBox("""" & sFileName & """ has a DTS frame size which is not compatible for DVD-Video." & vbCrLf & vbCrLf & _
                                    "Please choose MKV as output format.", MsgBoxStyle.Exclamation, "Warning")
                            bStarted = False
                        End If
                    End If

                    If bStarted Then
                        With FolderBrowserDialogDVD
                            .ShowNewFolderButton = True

                            If AudioDirectory <> "" Then
                                .SelectedPath = AudioDirectory
                            Else
                                .SelectedPath = Environment.CurrentDirectory
                            End If

                            If glbSplitFiles Then
                                .Description = "Select Location to Store the MPG files. " & vbCrLf & "A DVD VIDEO_TS folder will be created together with a subdirectory for each Artist/Album combination."
                            Else
                                .Description = "Select Location to Store the DVD VIDEO_TS folder"
                            End If

                            ' The loop ends only when a target is accepted or the dialog is
                            ' dismissed; an unwritable folder sets neither flag, so the dialog
                            ' reopens.
                            Do Until (bDirChosen Or bCanceled)
                                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                    ' Collapsing the doubled separator covers a drive root, e.g.
                                    ' "C:\" + "\" + "VIDEO_TS" gives "C:\\VIDEO_TS", which becomes
                                    ' "C:\VIDEO_TS".
                                    sResult = .SelectedPath & "\" & "VIDEO_TS"
                                    sResult = sResult.Replace("\\", "\")

                                    If AudioToolBox.DirectoryWritable(.SelectedPath) Then
                                        ' RemoveDirectory is given both loop flags and must set
                                        ' one of them. If it sets neither, the dialog shows again
                                        ' for the same choice.
                                        RemoveDirectory(sResult, bDirChosen, bCanceled)
                                        If bDirChosen Then
                                            AudioDirectory = .SelectedPath
                                        End If
                                    Else
                                        MsgBox("""" & .SelectedPath & """ appears not to be writable." & vbCrLf & "Please choose another output location.", MsgBoxStyle.Exclamation, "Error Message")
                                        bDirChosen = False
                                    End If
                                Else
                                    bCanceled = True
                                End If
                            Loop

                            ' sResult still holds the VIDEO_TS path built for the last accepted
                            ' folder.
                            If Not (bCanceled) And (bDirChosen) Then
                                StartMuxingOperation(sResult, "DVD")
                            End If
                        End With
                    End If
                End If
            Else
                ' Split output writes one MKV per Artist/Album, so only a folder is asked for;
                ' otherwise a single file name is requested further down.
                If glbSplitFiles Then
                    With FolderBrowserDialogDVD
                        .ShowNewFolderButton = True

                        If AudioDirectory <> "" Then
                            .SelectedPath = AudioDirectory
                        Else
                            .SelectedPath = Environment.CurrentDirectory
                        End If

                        .Description = "Select Location to Store the MKV files. " & vbCrLf & "Subdirectories will be created for each Artist/Album combination."

                        Do Until (bDirChosen Or bCanceled)
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                If AudioToolBox.DirectoryWritable(.SelectedPath) Then
                                    AudioDirectory = .SelectedPath
                                    bDirChosen = True

                                    ' AVCHD and Blu-ray exports reuse one folder for every track,
                                    ' so ISO output is forced on here to keep each result. Setting
                                    ' the checkbox is expected to update glbMKVExportIso through
                                    ' its own handler.
                                    If glbMKVExport And (glbMKVExportFormat = "AVCHD" Or glbMKVExportFormat = "Blu-ray") And Not (glbMKVExportIso) Then
                                        MsgBox("ISO option enabled in order to store the output of the " & glbMKVExportFormat & " export folder, since the folder will be overwritten for each run by main audio track.", MsgBoxStyle.Information, "Warning")
                                        CheckBoxMKVIso.Checked = True
                                        CheckBoxMKVIso.Refresh()
                                    End If
                                Else
                                    MsgBox("""" & .SelectedPath & """ appears not to be writable." & vbCrLf & "Please choose another output location.", MsgBoxStyle.Exclamation, "Error Message")
                                    bDirChosen = False
                                End If
                            Else
                                bCanceled = True
                            End If
                        Loop

                        If Not (bCanceled) And (bDirChosen) Then
                            bMKVExport = glbMKVExport
                            If bMKVExport Then
                                If (glbMKVExportFormat = "AVCHD" Or glbMKVExportFormat = "Blu-ray") Then
                                    ' Sample-rate support is inferred from text in
                                    ' AudioListFormat, so a list listing "44100" alone fails this
                                    ' test and export is skipped.
                                    If Not (AudioListFormat.Contains("48000") Or AudioListFormat.Contains("96000") Or AudioListFormat.Contains("192000")) Then
                                        MsgBox("Audio files not in 48kHz, 96kHz or 192kHz are not compatible for " & glbMKVExportFormat & "." & vbCrLf & "Export will be temporarily disabled.", MsgBoxStyle.Information, "Warning")
                                        glbMKVExport = False
                                    End If
                                ElseIf glbMKVExportFormat = "DTSWav" Then
                                    ' Any one DTS encoder flag or a FreeDTS path is enough to keep
                                    ' DTSWav export on.
                                    If Not (glbDTSCDEncoder Or glbDTSEncoder Or glbDTSHDEncoder Or glbFreeDTSPath <> "") Then
                                        MsgBox("No compatible DTSWav Encoder found." & vbCrLf & "Export will be temporarily disabled.", MsgBoxStyle.Information, "Warning")
                                        glbMKVExport = False
                                    End If
                                ElseIf glbMKVExportFormat = "AAC/ALAC" Then
                                    ' Export is turned off without a message here; any feedback
                                    ' must come from CheckQaacWorking.
                                    If Not AudioToolBox.CheckQaacWorking(glbQaacPath) Then
                                        glbMKVExport = False
                                    End If
                                End If
                            End If
                            ' The decoder prompt only matters when a non-disc export actually
                            ' runs, since that path decodes DTS.
                            If glbMKVExport And Not (glbMKVExportFormat = "AVCHD" Or glbMKVExportFormat = "Blu-ray") Then
                                If glbDTSDecoder And glbDTSDecoderPriority Then
                                    ' Matches only master-audio lists whose layout text contains
                                    ' "(3/2/2", i.e. the 7.x streams named in the prompt.
                                    If (AudioListFormat.Contains("DTS-MA") And AudioListFormat.Contains("(3/2/2") And glbFirst7xFile) Then
                                        If MsgBox("The ArcSoft DTS Decoder has some decoding issues with some specific 7.x DTS streams. Therefore, it's advised to use the dcadec DTS Decoder for these streams." & vbCrLf & vbCrLf & _
                                                   "Press Yes to switch to the dcadec DTS Decoder or No to continue with the ArcSoft DTS Decoder for all 7.x DTS streams in the list.", vbYesNo) = MsgBoxResult.Yes Then
                                            glbForceUseDcaDec = True
                                        End If
                                        glbFirst7xFile = False
                                    End If
                                End If
                            End If

                            bEncode = glbEncode
                            ' Encoding is forced on for the muxing run and set back to the user's
                            ' value right after.
                            glbEncode = True
                            StartMuxingOperation(.SelectedPath, "MKV")
                            glbEncode = bEncode
                            glbMKVExport = bMKVExport

                            ' This depends only on the format and the encoder flag, so it also
                            ' runs when export was turned off for this run.
                            If glbMKVExportFormat = "DTSWav" And glbDTSHDEncoder Then
                                Call AudioToolBox.StopDTSHDEncoder()
                            End If
                        End If
                    End With
                Else
                    ' Single-file MKV output; the loop keeps asking until a writable name is given
                    ' or the dialog is canceled.
                    With SaveFileDialog
                        .AutoUpgradeEnabled = True
                        .DefaultExt = ".mkv"
                        .FileName = "Output.mkv"
                        If AudioDirectory <> "" Then
                            .InitialDirectory = AudioDirectory
                        Else
                            .InitialDirectory = Environment.CurrentDirectory
                        End If
                        .Filter = "mkv files (*.mkv)|*.mkv"
                        .AddExtension = True
                        .OverwritePrompt = True
                        .Title = "Provide the Name of the Output File"

                        Do Until (bDirChosen Or bCanceled)
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                ' If the file is not accessible, bDirChosen stays False and the
                                ' dialog reopens after the message.
                                If AudioToolBox.FileAccessible(.FileName) Then
                                    bDirChosen = True
                                    AudioDirectory = ReturnDirectoryName(.FileName)

                                    If glbMKVExport Then
                                        If glbMKVExportFormat = "AVCHD" Or glbMKVExportFormat = "Blu-ray" Then
                                            ' For disc-folder exports the choice is only final if
                                            ' RemoveDirectory accepts clearing the format-named
                                            ' folder beside the MKV.
                                            bDirChosen = False
                                            RemoveDirectory(ReturnDirectoryName(.FileName) & "\" & glbMKVExportFormat, bDirChosen, bCanceled)
                                        Else
                                            'check name conflicts but only if output is actually a file like for audio based formats or single layer image format (BDAV).
                                            'In case of DVD or BluRay FolderBrowserDialog is used for which a subfolder will be created.
                                            sFileName = DeriveExportFileName(.FileName)
                                            ' Only the derived export file is checked here;
                                            ' overwriting the MKV itself was already confirmed by
                                            ' the dialog's OverwritePrompt.
                                            If IO.File.Exists(sFileName) Then
                                                If MsgBox("""" & sFileName & """ already exists." & vbCrLf & "Press Yes to overwrite it or No to return.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                                    If Not (AudioToolBox.FileAccessible(sFileName)) Then
                                                        MsgBox("""" & sFileName & """ appears not to be writable." & vbCrLf & "Please choose another output location/name.", MsgBoxStyle.Exclamation, "Error Message")
                                                        bDirChosen = False
                                                    End If
                                                Else
                                                    ' Declining the overwrite reopens the dialog rather
                                                    ' than canceling.
                                                    bDirChosen = False
                                                End If
                                            End If

                                            'check if CD write option is enabled and if so check length of media to be written doesn't exceed 75 minutes
                                            If bDirChosen Then
                                                If glbMKVExportWriteCD And (glbMKVExportFormat = "CDWav" Or glbMKVExportFormat = "DTSWav") Then
                                                    ' CalcSize(True) is assumed to return a zero-padded
                                                    ' "hh:mm:ss.fff" duration string.
                                                    sResult = CalcSize(True)

                                                    ' This is a plain string comparison, which orders
                                                    ' correctly only for equal-width padded text, e.g.
                                                    ' "01:16:02.500" > "01:15:00.000" because '6' > '5'
                                                    ' at the fifth character.
                                                    If sResult > "01:15:00.000" Then
                                                        If MsgBox("The total duration """ & sResult & """ is above 75 minutes." & vbCrLf & _
                                                                  "Are you sure to continue with writing the output to a CD?" & vbCrLf & vbCrLf & _
                                                                  "Press Yes to continue or No to return.", vbYesNo) <> MsgBoxResult.Yes Then
                                                            ' Declining sets bCanceled, which ends the whole
                                                            ' operation rather than reopening the dialog.
                                                            bCanceled = True
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' bDirChosen is still False here, so the loop shows the save
                                    ' dialog again.
                                    MsgBox("""" & .FileName & """ appears not to be writable." & vbCrLf & "Please choose another output location/name.", MsgBoxStyle.Exclamation, "Error Message")
                                End If
                            Else
                                bCanceled = True
                            End If
                        Loop

                        ' Same per-run validation as in the split branch, but the output target is
                        ' the chosen file name instead of a folder.
                        If Not (bCanceled) And (bDirChosen) Then
                            bMKVExport = glbMKVExport
                            If bMKVExport Then
                                If (glbMKVExportFormat = "AVCHD" Or glbMKVExportFormat = "Blu-ray") Then
                                    If Not (AudioListFormat.Contains("48000") Or AudioListFormat.Contains("96000") Or AudioListFormat.Contains("192000")) Then
                                        MsgBox("Audio files not in 48kHz, 96kHz or 192kHz are not compatible for " & glbMKVExportFormat & "." & vbCrLf & "Export will be temporarily disabled.", MsgBoxStyle.Information, "Warning")
                                        glbMKVExport = False
                                    End If
                                ElseIf glbMKVExportFormat = "DTSWav" Then
                                    If Not (glbDTSCDEncoder Or glbDTSEncoder Or glbDTSHDEncoder Or glbFreeDTSPath <> "") Then
                                        MsgBox("No compatible DTSWav Encoder found." & vbCrLf & "Export will be temporarily disabled.", MsgBoxStyle.Information, "Warning")
                                        glbMKVExport = False
                                    End If
                                ElseIf glbMKVExportFormat = "AAC/ALAC" Then
                                    If Not AudioToolBox.CheckQaacWorking(glbQaacPath) Then
                                        glbMKVExport = False
                                    End If
                                End If
                            End If
                            If glbMKVExport And Not (glbMKVExportFormat = "AVCHD" Or glbMKVExportFormat = "Blu-ray") Then
                                If glbDTSDecoder And glbDTSDecoderPriority Then
                                    If (AudioListFormat.Contains("DTS-MA") And AudioListFormat.Contains("(3/2/2") And glbFirst7xFile) Then
                                        If MsgBox("The ArcSoft DTS Decoder has some decoding issues with some specific 7.x DTS streams. Therefore, it's advised to use the dcadec DTS Decoder for these streams." & vbCrLf & vbCrLf & _
                                                   "Press Yes to switch to the dcadec DTS Decoder or No to continue with the ArcSoft DTS Decoder for all 7.x DTS streams in the list.", vbYesNo) = MsgBoxResult.Yes Then
                                            glbForceUseDcaDec = True
                                        End If
                                        glbFirst7xFile = False
                                    End If
                                End If
                            End If

                            bEncode = glbEncode
                            glbEncode = True
                            StartMuxingOperation(.FileName, "MKV")
                            glbEncode = bEncode
                            ' Restores the user's export choice even if a check above switched it
                            ' off for this run.
                            glbMKVExport = bMKVExport

                            If glbMKVExportFormat = "DTSWav" And glbDTSHDEncoder Then
                                Call AudioToolBox.StopDTSHDEncoder()
                            End If
                        End If
                    End With
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Renders the slide for the selected tree item into a temporary bitmap, then shows a scaled
    ''' preview. Tree layout assumed: top-level item, child 1 holding the header text, and that
    ''' child's children as tracks.
    ''' </summary>
    Private Sub GenerateSlide(ByVal bForceGeneration As System.Boolean)
        Dim TmpStr() As String
        Dim TmpStrTrack() As String
        Dim TmpStrLine() As String
        Dim i As Integer
        Dim iIndex2 As Integer
        Dim iSelNode As Integer
        Dim iTrack As Integer
        Dim oNode As TreeNode
        Dim sThumbFile As String
        Dim sSlideMessage As String
        Dim sCommandLine As String

        sSlideMessage = ""
        ' With nothing selected there is no preview and the picture box is left as it was.
        If Not AudioList.SelectedNode Is Nothing Then
            iTrack = 0
            oNode = AudioList.SelectedNode
            ' A level-2 node is a track; its index inside its parent picks the track text. Any
            ' other level uses the first track.
            If oNode.Level = 2 Then
                iIndex2 = oNode.Index
            Else
                iIndex2 = 0
            End If
            ' Walks up to the top-level item so iSelNode is its position in the list.
            Do While oNode.Parent IsNot Nothing
                oNode = oNode.Parent
            Loop
            iSelNode = oNode.Index

            ' Counts the tracks in all earlier items, where an item without tracks counts as one,
            ' to get a running 1-based track number.
            For i = 0 To iSelNode - 1
                If AudioList.Nodes.Item(i).Nodes.Item(1).Nodes.Count <> 0 Then
                    iTrack = iTrack + AudioList.Nodes.Item(i).Nodes.Item(1).Nodes.Count
                Else
                    iTrack = iTrack + 1
                End If
            Next

            ' Example: item 0 has 3 tracks, item 1 has none, and the selection is track index 1 of
            ' item 2, giving 3 + 1 + 1 + 1 = 6.
            iTrack = iTrack + iIndex2 + 1

            ' A fixed file is reused and overwritten on every call; the preview below reads it
            ' back.
            sThumbFile = glbAppDataPath & "\Encoding\TmpThumb.bmp"

            If AudioList.Nodes.Item(iSelNode).Nodes.Item(1).Nodes.Count <> 0 Then
                ' Remove leading & trailing spaces 
                TmpStr = Split(AudioList.Nodes.Item(iSelNode).Nodes.Item(1).Text, "|")
                For i = 0 To UBound(TmpStr)
                    TmpStr(i) = Trim(TmpStr(i))
                Next

                ' The track text supplies title (field 1), info (field 2) and an optional override
                ' (field 3) for header field 1.
                TmpStrTrack = Split(AudioList.Nodes.Item(iSelNode).Nodes.Item(1).Nodes.Item(iIndex2).Text, "|")
                For i = 0 To UBound(TmpStrTrack)
                    TmpStrTrack(i) = Trim(TmpStrTrack(i))
                    If i = 3 Then
                        If TmpStrTrack(3) <> "" Then TmpStr(1) = TmpStrTrack(3)
                    End If
                Next


                ' The slide message lists every track title of this item, one per line, in tree
                ' order.
                For i = 0 To AudioList.Nodes.Item(iSelNode).Nodes.Item(1).Nodes.Count - 1
                    TmpStrLine = Split(AudioList.Nodes.Item(iSelNode).Nodes.Item(1).Nodes.Item(i).Text, "|")
                    If i <> 0 Then sSlideMessage = sSlideMessage & vbNewLine
                    sSlideMessage = sSlideMessage & TmpStrLine(1).Trim
                Next

                ' iIndex2, the track's position in its item, is passed so the template can mark
                ' the current track.
                sCommandLine = CreateImageText(TmpStr(1), TmpStr(2), TmpStr(3), TmpStr(4), TmpStr(5), TmpStrTrack(1), TmpStrTrack(2), glbTemplate, sSlideMessage, iIndex2, glbTemplateEnabled)
                ' Background choice: no images gives the default background; a track number past
                ' the list reuses the last image; otherwise image iTrack - 1 is used.
                If ImageList.Items.Count <= 0 Then
                    ' No images on disk  
                    CreateBMPImages(sThumbFile, sCommandLine, "DEFAULT", glbOutline, glbOutlineAsBrush, glbOutlineType, glbBackground, glbFill, glbFont, glbOrientation, glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, False, glbHDSize, glbAlignment, glbThumbWidth, glbThumbHorPos, glbThumbVertPos, glbThumbRounded, glbThumbReflection, glbBlur, glbBlurValue, bForceGeneration, True, glbHD480WS)
                ElseIf iTrack > ImageList.Items.Count Then
                    ' Use last image in case fewer images on disk than tracks 
                    CreateBMPImages(sThumbFile, sCommandLine, ImageList.Items.Item(ImageList.Items.Count - 1), glbOutline, glbOutlineAsBrush, glbOutlineType, glbBackground, glbFill, glbFont, glbOrientation, glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, False, glbHDSize, glbAlignment, glbThumbWidth, glbThumbHorPos, glbThumbVertPos, glbThumbRounded, glbThumbReflection, glbBlur, glbBlurValue, bForceGeneration, True, glbHD480WS)
                Else
                    ' >1 images are available  
                    CreateBMPImages(sThumbFile, sCommandLine, ImageList.Items.Item(iTrack - 1), glbOutline, glbOutlineAsBrush, glbOutlineType, glbBackground, glbFill, glbFont, glbOrientation, glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, False, glbHDSize, glbAlignment, glbThumbWidth, glbThumbHorPos, glbThumbVertPos, glbThumbRounded, glbThumbReflection, glbBlur, glbBlurValue, bForceGeneration, True, glbHD480WS)
                End If
            Else
                ' Remove leading & trailing spaces 
                TmpStr = Split(AudioList.Nodes.Item(iSelNode).Nodes.Item(1).Text, "|")
                ' Without tracks the header itself must have at least eight fields, since fields 1
                ' to 7 are passed below.
                For i = 0 To UBound(TmpStr)
                    TmpStr(i) = Trim(TmpStr(i))
                Next
                ' One line per top-level item, using field 6 when the header has more than six
                ' fields and field 2 otherwise.
                For i = 0 To AudioList.Nodes.Count - 1
                    TmpStrLine = Split(AudioList.Nodes.Item(i).Nodes.Item(1).Text, "|")
                    If i <> 0 Then sSlideMessage = sSlideMessage & vbNewLine
                    If UBound(TmpStrLine) > 5 Then
                        sSlideMessage = sSlideMessage & TmpStrLine(6).Trim
                    Else
                        sSlideMessage = sSlideMessage & TmpStrLine(2).Trim
                    End If
                Next

                ' Here the list position iSelNode takes the place of the track index used in the
                ' track branch.
                sCommandLine = CreateImageText(TmpStr(1), TmpStr(2), TmpStr(3), TmpStr(4), TmpStr(5), TmpStr(6), TmpStr(7), glbTemplate, sSlideMessage, iSelNode, glbTemplateEnabled)
                If ImageList.Items.Count <= 0 Then
                    ' No images on disk  
                    CreateBMPImages(sThumbFile, sCommandLine, "DEFAULT", glbOutline, glbOutlineAsBrush, glbOutlineType, glbBackground, glbFill, glbFont, glbOrientation, glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, False, glbHDSize, glbAlignment, glbThumbWidth, glbThumbHorPos, glbThumbVertPos, glbThumbRounded, glbThumbReflection, glbBlur, glbBlurValue, bForceGeneration, True, glbHD480WS)
                ElseIf iTrack > ImageList.Items.Count Then
                    ' Use last image in case fewer images on disk than tracks 
                    CreateBMPImages(sThumbFile, sCommandLine, ImageList.Items.Item(ImageList.Items.Count - 1), glbOutline, glbOutlineAsBrush, glbOutlineType, glbBackground, glbFill, glbFont, glbOrientation, glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, False, glbHDSize, glbAlignment, glbThumbWidth, glbThumbHorPos, glbThumbVertPos, glbThumbRounded, glbThumbReflection, glbBlur, glbBlurValue, bForceGeneration, True, glbHD480WS)
                Else
                    ' >1 images are available  
                    CreateBMPImages(sThumbFile, sCommandLine, ImageList.Items.Item(iTrack - 1), glbOutline, glbOutlineAsBrush, glbOutlineType, glbBackground, glbFill, glbFont, glbOrientation, glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, False, glbHDSize, glbAlignment, glbThumbWidth, glbThumbHorPos, glbThumbVertPos, glbThumbRounded, glbThumbReflection, glbBlur, glbBlurValue, bForceGeneration, True, glbHD480WS)
                End If
            End If


            ' Create Preview image 
            PictureBoxAudio1.Image = ResizeImage(sThumbFile, PictureBoxAudio1.Width, PictureBoxAudio1.Height, True, False, glbWideScreen)
            ' ResizeImage fits the bitmap to the picture box size, taking the widescreen setting
            ' into account.
            PictureBoxAudio1.Show()
        End If
    End Sub

    ''' <summary>
    ''' Builds the tag lines the conversion dialog reads through glbTagFromList. Each line has eight
    ''' " | "-separated fields: album, year, composer, genre, artist, title, info, original header.
    ''' </summary>
    Function PrepareTags(ByVal iNodeIdx As Integer, ByVal bSplit As Boolean) As String
        Dim sTagString As String
        Dim sTagHeader As String
        Dim sOrigHeader As String
        Dim sArtist As String
        Dim sComposer As String
        Dim sYear As String
        Dim sGenre As String
        Dim sAlbum As String
        Dim sTagInformation As String
        Dim asSplitTagHeader() As String
        Dim iIndex2 As Integer
        Dim iTrack As Integer
        Dim iTrackStartIdx As Integer
        Dim iTrackEndIdx As Integer


        sTagString = ""
        ' Splits on " | " with spaces, unlike GenerateSlide, so a field that contains a bare "|"
        ' stays whole here.
        asSplitTagHeader = Split(AudioList.Nodes.Item(iNodeIdx).Nodes.Item(1).Text, " | ")
        For iIndex2 = 0 To UBound(asSplitTagHeader)
            asSplitTagHeader(iIndex2) = asSplitTagHeader(iIndex2).Trim
        Next

        ' Field 0 is skipped; header fields 1 to 5 are album, year, composer, genre and artist, so
        ' the header needs at least six fields.
        sAlbum = asSplitTagHeader(1)
        sYear = asSplitTagHeader(2)
        sComposer = asSplitTagHeader(3)
        sGenre = asSplitTagHeader(4)
        sArtist = asSplitTagHeader(5)

        If bSplit Then
            iTrackStartIdx = 1
            iTrackEndIdx = AudioList.Nodes.Item(iNodeIdx).Nodes.Item(1).Nodes.Count

            For iTrack = iTrackStartIdx To iTrackEndIdx
                asSplitTagHeader = Split(AudioList.Nodes.Item(iNodeIdx).Nodes.Item(1).Nodes.Item(iTrack - 1).Text, " | ")
                For iIndex2 = 0 To UBound(asSplitTagHeader)
                    asSplitTagHeader(iIndex2) = asSplitTagHeader(iIndex2).Trim
                Next

                sTagHeader = asSplitTagHeader(1)
                sTagInformation = asSplitTagHeader(2)

                ' Tracks with only three fields have no override field, and an empty override
                ' falls back to the album.
                If UBound(asSplitTagHeader) >= 3 Then
                    sOrigHeader = asSplitTagHeader(3)
                Else
                    sOrigHeader = ""
                End If

                If sOrigHeader = "" Then
                    sOrigHeader = sAlbum
                End If

                sTagString = sTagString & sAlbum & " | " & sYear & " | " & sComposer & " | " & sGenre & " | " & sArtist & " | " & _
                                          sTagHeader & " | " & sTagInformation & " | " & sOrigHeader & vbCrLf
            Next

        Else
            ' One line for the whole item: the year takes the title slot, "01" the info slot and
            ' the album the last slot.
            sTagString = sTagString & sAlbum & " | " & sYear & " | " & sComposer & " | " & sGenre & " | " & sArtist & " | " & sYear & " | " & "01" & " | " & sAlbum & vbCrLf
        End If

        PrepareTags = sTagString

    End Function

    ''' <summary>
    ''' Encodes each listed WAV to M4A through the ProgressQaac dialog and returns True only on a
    ''' confirmed success. strOutputFiles receives the planned output names even when the conversion
    ''' fails.
    ''' </summary>
    Function AACorALACConversion(ByVal iNodeIdx As Integer, ByVal strInputFiles As String, ByVal bEncodeToAAC As Boolean, ByRef strOutputFiles As String) As Boolean
        Dim filenames() As String
        Dim bSuccess As Boolean
        Dim frm As ProgressQaac
        Dim sEncodingFormat As String
        Dim sQuality As String

        ' Blank lines, including the one left by a trailing newline, are skipped below.
        filenames = Split(strInputFiles, vbNewLine)

        'Second Build up argument string, this is used to control the actual Qaac encoding
        glbArgumentString = ""
        strOutputFiles = ""
        bSuccess = False

        If bEncodeToAAC Then
            ' An AAC request with a non-AAC preset selected falls back to constrained VBR at
            ' "Highest" quality.
            If glbQaacType.StartsWith("AAC") Then
                sEncodingFormat = glbQaacType
                sQuality = glbQaacQuality
            Else
                sEncodingFormat = "AAC: Variable Bitrate (CVBR)"
                sQuality = "Highest" 'can be "Most", "High", "Normal", "Low" or complete "0.." - "127" but higher the better
            End If
        Else
            sEncodingFormat = "ALAC: Apple Lossless Audio"
            ' ALAC is lossless, so no quality value is passed.
            sQuality = ""
        End If

        Dim sOutputFile As String

        For i = 0 To UBound(filenames)
            If Trim(filenames(i)) <> "" Then
                sOutputFile = ReturnBaseFilename(filenames(i), True) & ".m4a"
                ' One job per line, e.g. "in.wav" | "out.m4a" | ENCODE | AAC: Variable Bitrate
                ' (CVBR) | Highest.
                glbArgumentString = glbArgumentString & """" & filenames(i) & """ | """ & sOutputFile & """ | ENCODE | " & sEncodingFormat & " | " & sQuality & vbNewLine
                strOutputFiles = strOutputFiles & sOutputFile & vbNewLine
            End If
        Next

        ' The dialog takes no arguments, so the shared fields set next are its only inputs and
        ' must be set before ShowDialog.
        frm = New ProgressQaac
        glbTagFromFile = False
        glbNameOfCUEFile = ""
        glbNameOfCoverFile = glbTagCoverFile
        ' Tags are built in split mode, giving one line per track of this item in the same order
        ' as the files.
        glbTagFromList = PrepareTags(iNodeIdx, True)
        glbDisplayText = ""

        frm.Text = "Conversion In Progress..."
        frm.Owner = Me
        ' Modal: the method blocks until encoding ends or is canceled, then reads glbCancel and
        ' glbReturnString.
        frm.ShowDialog()
        frm.Dispose()

        'clean up associated wave files
        For i = 0 To UBound(filenames)
            If Trim(filenames(i)) <> "" Then
                ' Source WAVs are deleted whatever the outcome, including cancel or failure.
                AudioToolBox.DeleteFile(filenames(i))
            End If
        Next

        ' On cancel no message is shown and False is returned.
        If Not (glbCancel) Then
            'Check glbReturnString
            'in order to decide on result and possible error
            If glbReturnString.Contains(glbQaacOK) Then
                ' After success the list no longer matches the recorded format, so the format text
                ' and DVD compatibility are cleared for the next run's checks.
                AudioListFormat = ""
                glbDVDCompatible = False
                glbNameOfCUEFile = ""
                glbNameOfCoverFile = ""
                bSuccess = True
            Else
                MsgBox(glbReturnString, MsgBoxStyle.Exclamation, "Error Message")
            End If
        End If

        AACorALACConversion = bSuccess

    End Function

End Class

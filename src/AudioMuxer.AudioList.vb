' Builds and edits the form's two source lists: a tree of audio files and a list of background
' images. AddAudioFilesToList asks MediaInfo about each path and builds a summary line and a tag
' line from the answer. It stores them as the first two child nodes of the file node.
' UpdateAudioListFormat then uses the shared AudioListFormat and glbDVDCompatible to track whether
' the list still suits DVD-Video. CalcSize, DVDCompatibleFormat and ExtractAudioID later read
' those lines back by field position, so their layout must stay in step with the code that builds
' them. Most list edits end by refreshing the title bar and calling GenerateSlide, and the tree
' events select nodes so that AfterSelect rebuilds the slide.
Imports System.IO

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region "Audio List"
    'Each file in AudioList: Text = path
    '   Nodes(0) = MediaInfo summary  "codec (NNbits) | NNNNHz | bitrate | NCh (positions) | container [| ID n]"
    '   Nodes(1) = "duration | artist | album | date | genre | comment | title | track"
    '   Nodes(1).Nodes = chapters "duration | title | NN [| performer]"
    Public Function AddAudioFilesToList(ByVal files() As String, ByVal bFromToolBox As Boolean) As Boolean
        'Entries: "file", "file|len=<duration>" or, from the toolbox, "newfile|source of the tags"
        Dim strEntry(), strInfo() As String
        Dim strFile, strTagSource, strDuration, strSummary, strCUEFile As String
        Dim strPerformer, strAlbum, strComment, strGenre, strDate, strTitle, strTrack As String
        Dim strTrackTotal, strDisc, strDiscTotal, strAlbumPerformer, strCoverFile As String
        Dim bCover As Boolean
        Dim bAllAdded As Boolean = True
        Dim xNode As TreeNode
        Dim xFirstNode As TreeNode = Nothing

        ' Blank entries are skipped without counting as a failure; every other entry either adds
        ' one top-level node or shows an error and clears the overall success flag.
        For Each strLine As String In files
            If Trim(strLine) <> "" Then
                strEntry = Split(strLine, "|")
                strFile = Trim(strEntry(0))
                strTagSource = strFile
                strDuration = ""
                ' A second field is read as a duration override when it starts with "len=". Only
                ' otherwise, and only for toolbox calls, is it read as a different file to take
                ' the tags from; the audio is always probed from the first field.
                If UBound(strEntry) > 0 Then
                    If strEntry(1).StartsWith("len=") Then
                        strDuration = Trim(strEntry(1).Substring(4))
                    ElseIf bFromToolBox Then
                        strTagSource = Trim(strEntry(1))
                    End If
                End If

                ' The template asks for 13 fields joined by " | ", so the indexes below follow its
                ' order: 0 duration, 1 sample rate, 2 bitrate, 3 channels, 4 format, 6 codec info,
                ' 7 bit depth, 9 format profile, 10 id, 11 channel positions, 12 general format.
                strInfo = Split(AudioToolBox.GetMediaInfo(strFile, "duration|samplerate|bitrate|channels|format|codec|codecinfo|bitdepth" & _
                                                          "|bitratenumeric|formatprofile|id|channelpositions|formatgeneral", False, False), " | ")
                ' Fewer than 13 fields means no usable answer for an audio stream, so the file is
                ' rejected and the loop moves on.
                If UBound(strInfo) < 12 Then
                    MsgBox("""" & strFile & """ is not a valid audio file.", MsgBoxStyle.Exclamation, "Error Message")
                    bAllAdded = False
                Else
                    'Summary of the audio stream
                    strSummary = strInfo(4)
                    ' Example: format PCM, codec info Microsoft, bit depth 16, 48000 Hz, "1536
                    ' kb/s", 2 channels, no positions and container Wave give "PCM-Microsoft
                    ' (16bits) | 48000Hz | 1536 kb/s | 2Ch | Wave", which DVDCompatibleFormat
                    ' accepts.
                    If strInfo(4) = "PCM" And strInfo(6) <> "" Then strSummary &= "-" & strInfo(6)
                    ' Only the part before the first " / " of the profile is kept, so a profile
                    ' "MA / Core" turns "DTS" into "DTS-MA", the form UpdateAudioListFormat looks
                    ' for.
                    If strInfo(9) <> "" Then strSummary &= "-" & Split(strInfo(9), " / ")(0)
                    If strInfo(7) <> "" Then strSummary &= " (" & strInfo(7) & "bits)"
                    strSummary &= " | " & strInfo(1) & "Hz | " & strInfo(2) & " | " & strInfo(3) & "Ch"
                    If strInfo(11) <> "" Then strSummary &= " (" & strInfo(11) & ")"
                    strSummary &= " | " & strInfo(12)
                    ' The ID part is added only for a positive numeric ID; ExtractAudioID reads it
                    ' back and yields "0" when it is absent.
                    If Val(strInfo(10)) > 0 Then strSummary &= " | ID " & strInfo(10)

                    'Tags and embedded chapters
                    strCUEFile = strFile
                    ' strCUEFile starts as the audio path and is passed with the tag outputs;
                    ' whatever non-empty value it holds afterwards is handed to ProcessCueSplit
                    ' below.
                    ReadTags(strTagSource, strPerformer, strAlbum, strComment, strGenre, strDate, strTitle, strTrack, strTrackTotal, _
                             strDisc, strDiscTotal, strAlbumPerformer, bCover, strCoverFile, strCUEFile, False, False, False)
                    ' Fallbacks fill the tag line: album performer, then file name as title, then
                    ' list position as track, e.g. with two files already listed the track becomes
                    ' "03".
                    If strPerformer = "" Then strPerformer = strAlbumPerformer
                    If strTitle = "" Then strTitle = ReturnBaseFilename(strFile, False)
                    If strTrack = "" Then strTrack = Format(AudioList.Nodes.Count + 1, "0#")
                    ' A "len=" value given with the entry wins over the MediaInfo duration;
                    ' CalcSize sums this first field of the tag line.
                    If strDuration = "" Then strDuration = strInfo(0)

                    xNode = New TreeNode(strFile)
                    xNode.Nodes.Add(strSummary)
                    xNode.Nodes.Add(strDuration & " | " & strPerformer & " | " & strAlbum & " | " & strDate & " | " & strGenre & " | " & _
                                    strComment & " | " & strTitle & " | " & strTrack)
                    AudioList.Nodes.Add(xNode)
                    ' Every accepted summary goes through UpdateAudioListFormat, so
                    ' glbDVDCompatible stays False once any file in the list fails its checks.
                    UpdateAudioListFormat(strSummary)
                    If xFirstNode Is Nothing Then xFirstNode = xNode

                    If strCUEFile <> "" Then
                        ' Selecting the node first makes it the AudioList.SelectedNode that
                        ' ProcessCueSplit sees while handling this file's CUE source.
                        AudioList.SelectedNode = xNode
                        ProcessCueSplit(strCUEFile, False, False, False, False, True, False)
                    End If
                End If
            End If
        Next

        ' The list-wide refresh runs once per call, and only when at least one node was added.
        If xFirstNode IsNot Nothing Then
            'automatically place cursor on first newly added entry
            AudioList.SelectedNode = xFirstNode
            If glbUpdateAudioTotal Then
                LabelSize.Text = CalcSize(False)
            End If
            UpdateTitleBar(True, False)
            GenerateSlide(False)
        End If

        ' True only when every non-blank entry was accepted and at least one node was added; an
        ' array of blank entries returns False.
        Return bAllAdded And xFirstNode IsNot Nothing
    End Function

    ''' <summary>
    ''' The first summary since the last clear becomes AudioListFormat. A later file keeps
    ''' glbDVDCompatible only if it also passes DVDCompatibleFormat. When it and the list are both
    ''' DTS, its field 2 bitrate text must also match, e.g. "768 kb/s" against "1509 kb/s" turns the
    ''' flag off.
    ''' </summary>
    Private Sub UpdateAudioListFormat(ByVal strInfo As String)
        'The first file gives the format of the list. DVD-Video needs every file compatible and one bitrate for DTS
        If AudioListFormat = "" Then
            AudioListFormat = strInfo
            glbDVDCompatible = DVDCompatibleFormat(strInfo)
        Else
            glbDVDCompatible = glbDVDCompatible And DVDCompatibleFormat(strInfo) And _
                               Not (strInfo.StartsWith("DTS") And AudioListFormat.StartsWith("DTS") And Split(strInfo, " | ")(2) <> Split(AudioListFormat, " | ")(2))
        End If
        ' A DTS-MA summary whose channel positions begin with "3/2/2" sets glbFirst7xFile.
        If strInfo.Contains("DTS-MA") And strInfo.Contains("(3/2/2") Then glbFirst7xFile = True
    End Sub

    ''' <summary>
    ''' Works on a summary built by AddAudioFilesToList: field 0 codec with an optional "(NNbits)",
    ''' field 2 bitrate, field 4 container.
    ''' </summary>
    Private Function DVDCompatibleFormat(ByVal strInfo As String) As Boolean
        'PCM Wav (Microsoft PCM) 16 bits (max: 6.144 Kbps), DTS, DTS 96/24 or AC3 (max: 448 Kbps), not part of a MKV/MKA container
        Dim strField() As String = Split(strInfo, " | ")
        Dim strCodec As String = Split(strField(0), " (")(0)
        ' Val stops at the first non-digit, so "448 kb/s" gives 448. Removing spaces first makes
        ' "1 536 kb/s" read as 1536 rather than 1, and a value in Mb/s is scaled, e.g. "1.5 Mb/s"
        ' becomes 1500.
        Dim dKbps As Double = Val(strField(2).Replace(" ", ""))

        If strField(2).Contains("Mb/s") Then dKbps = dKbps * 1000
        If strField(4) = "Matroska" Then Return False
        ' Plain "DTS" and "DTS-96/24" pass at any bitrate, while longer names such as "DTS-MA"
        ' fail the exact comparison; AC3 above 448 kbps fails.
        Return (strCodec.StartsWith("PCM-Microsoft") And strField(0).Contains("(16bits)") And dKbps <= 6144) Or _
               strCodec = "DTS" Or strCodec = "DTS-96/24" Or (strCodec = "AC3" And dKbps <= 448)
    End Function

    ''' <summary>
    ''' Resets the list-wide state that AddAudioFilesToList and UpdateAudioListFormat build up, so
    ''' the next added file sets AudioListFormat again.
    ''' </summary>
    Public Sub ClearAudioListTasks()
        'Mono keeps a selected sub node as SelectedNode after Nodes.Clear
        AudioList.SelectedNode = Nothing
        AudioList.Nodes.Clear()
        AudioListFormat = ""
        glbDVDCompatible = False
        glbNameOfCUEFile = ""
        glbNameOfCoverFile = ""
        glbFirst7xFile = True
        glbForceUseDcaDec = False
        LabelSize.Text = ""
        PictureBoxAudio1.Hide()
    End Sub

    ''' <summary>
    ''' Durations are added with TimeCalc starting from "00:00:00.000", and paths that no longer
    ''' exist add nothing to the size. Example: files of 3,145,728 and 2,097,152 bytes give "5.00 MB
    ''' - " followed by the summed duration; glbUSLocale keeps the decimal point a dot.
    ''' </summary>
    Private Function CalcSize(ByVal bDurationOnly As Boolean) As String
        'Total duration (tag line of each file) and total size of the audio list
        Dim strTotal As String = "00:00:00.000"
        Dim dSize As Double = 0

        For Each xNode As TreeNode In AudioList.Nodes
            strTotal = TimeCalc(strTotal, Trim(Split(xNode.Nodes(1).Text, "|")(0)), "+")
            If File.Exists(xNode.Text) Then dSize = dSize + New FileInfo(xNode.Text).Length
        Next
        If bDurationOnly Then Return strTotal
        Return (dSize / 1048576).ToString("0.00", glbUSLocale) & " MB - " & strTotal
    End Function

    ''' <summary>
    ''' Example: a summary ending "| Matroska | ID 3" returns "2" for mkvmerge and "3" otherwise; no
    ''' ID field, or ID 0, returns "0" in both cases.
    ''' </summary>
    Public Function ExtractAudioID(ByVal strInfo As String, ByVal bForMKV As Boolean) As String
        'Stream ID of the summary ("ID n" = MediaInfo track number in its container):
        'mkvmerge counts the tracks from 0, eac3to from 1 ("0" = no stream number)
        Dim iID As Integer = 0

        For Each strField As String In Split(strInfo, " | ")
            If strField.StartsWith("ID ") Then iID = CInt(Val(strField.Substring(3)))
        Next
        If bForMKV And iID > 0 Then iID = iID - 1
        Return CStr(iID)
    End Function

    Public Shared Function SplitMediaInfo(ByVal strText As String) As String()
        'MediaInfo writes the General section first, then 12 lines per audio stream (template of GetMediaInfo).
        'Result: 12 entries per stream, the general format as the last entry
        Dim strLines() As String = Split(strText.Replace(vbCr, ""), vbLf)
        ' Rounding the line count down to a multiple of 12 drops a partial trailing block, such as
        ' the empty line after a final line break. Example: a general line, 24 stream lines and a
        ' trailing break give 26 lines, UBound 25 and iCount 24; entries 0-23 hold the two streams
        ' and entry 24 the general format.
        Dim iCount As Integer = (UBound(strLines) \ 12) * 12
        Dim strResult(iCount) As String

        For i As Integer = 0 To iCount - 1
            ' Offset 1 skips the general line, which is placed last in the result.
            strResult(i) = Trim(strLines(i + 1))
        Next
        strResult(iCount) = Trim(strLines(0))
        Return strResult
    End Function
#End Region

#Region "Audio List Events"
    Private Sub AudioDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudioDelete.Click
        If AudioList.SelectedNode Is Nothing Then Exit Sub
        Dim xNode As TreeNode = AudioList.SelectedNode
        ' The selection may be a summary, tag or chapter child, so the code climbs to the
        ' top-level file node; the whole file is removed with its children.
        While xNode.Parent IsNot Nothing
            xNode = xNode.Parent
        End While
        Dim iIndex As Integer = xNode.Index

        xNode.Remove()
        If AudioList.Nodes.Count > 0 Then
            'Select previously selected position
            If iIndex > AudioList.Nodes.Count - 1 Then iIndex = AudioList.Nodes.Count - 1
            AudioList.BeginUpdate()
            AudioList.SelectedNode = AudioList.Nodes(iIndex)
            AudioList.SelectedNode.EnsureVisible()
            SendMessage(AudioList.Handle, 276, CType(7, IntPtr), CType(0, IntPtr))
            AudioList.EndUpdate()
            LabelSize.Text = CalcSize(False)
        Else
            ' Removing the last file resets the list state as a full clear does.
            ClearAudioListTasks()
        End If
        UpdateTitleBar(True, False)
        GenerateSlide(False)
        AudioList.Focus()
    End Sub

    Private Sub AudioUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudioUp.Click
        MoveAudioNode(-1)
    End Sub

    Private Sub AudioDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudioDown.Click
        MoveAudioNode(1)
    End Sub

    Private Sub MoveAudioNode(ByVal iStep As Integer)
        'Move the file of the selected entry (with its sub nodes) one place
        If AudioList.SelectedNode Is Nothing Then Exit Sub
        Dim xNode As TreeNode = AudioList.SelectedNode
        While xNode.Parent IsNot Nothing
            xNode = xNode.Parent
        End While
        Dim iIndex As Integer = xNode.Index + iStep

        ' Moves past either end are ignored; the node is re-inserted with its children, so tags
        ' and chapters move with the file.
        If iIndex >= 0 And iIndex <= AudioList.Nodes.Count - 1 Then
            AudioList.BeginUpdate()
            xNode.Remove()
            AudioList.Nodes.Insert(iIndex, xNode)
            AudioList.SelectedNode = xNode
            xNode.EnsureVisible()
            AudioList.EndUpdate()
            UpdateTitleBar(True, False)
            GenerateSlide(False)
        End If
        AudioList.Focus()
    End Sub

    Private Sub AudioList_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles AudioList.AfterCollapse
        'Collapse All may collapse a node after its parent: selecting it then would open the parent again
        If e.Node.Parent Is Nothing OrElse e.Node.Parent.IsExpanded Then AudioList.SelectedNode = e.Node
    End Sub

    Private Sub AudioList_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles AudioList.AfterExpand
        ' Expanding selects the node, which raises AfterSelect and so rebuilds the slide.
        AudioList.SelectedNode = e.Node
    End Sub

    Private Sub AudioList_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles AudioList.AfterSelect
        GenerateSlide(False)
    End Sub

    Private Sub ClearAudioList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAudioList.Click
        ' Does nothing on an empty list, not even a title bar update.
        If AudioList.Nodes.Count > 0 Then
            ClearAudioListTasks()
            UpdateTitleBar(True, False)
        End If
    End Sub
#End Region

#Region "Image List Events"
    Private Sub ShowImageThumb(ByVal strImage As String)
        PictureBoxImages1.Image = ResizeImage(strImage, PictureBoxImages1.Width, PictureBoxImages1.Height, True, False, glbWideScreen)
        PictureBoxImages1.Show()
    End Sub

    Private Sub AddImagesToList(ByVal files() As String)
        'Background images are appended without thumbnail; the first new one is selected
        If UBound(files) < 0 Then Exit Sub
        For Each strPath As String In files
            ImageList.Items.Add(strPath)
        Next
        ' Count minus the number added is the index of the first new item: three existing plus two
        ' added gives index 3.
        ImageList.SelectedIndex = ImageList.Items.Count - files.Length
        ShowImageThumb(ImageList.SelectedItem)
        UpdateTitleBar(True, False)
        GenerateSlide(False)
        ImageList.Focus()
    End Sub

    Private Sub SelectImages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectImages.Click
        With OpenFileDialog
            .FilterIndex = glbImageFileTypeIndex
            .FileName = ""
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DereferenceLinks = True
            .Filter = "Compatible Image Files (*.bmp, *.gif, *.jpg, *.png)|*.bmp;*.gif;*.jpg;*.png" & _
                "|BMP Files|*.bmp" & _
                "|Gif Files|*.gif" & _
                "|JPG Files|*.jpg" & _
                "|PNG Files|*.png"
            .Multiselect = True
            .RestoreDirectory = False
            .ShowHelp = True
            .ShowReadOnly = False
            .Title = "Select Image files"
            .ValidateNames = True
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' The chosen filter is kept in glbImageFileTypeIndex so the next dialog opens on
                ' it.
                glbImageFileTypeIndex = .FilterIndex
                AddImagesToList(.FileNames)
            End If
        End With
    End Sub

    Private Sub ImageList_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ImageList.DragEnter
        e.Effect = DragDropEffects.None
        ' The drop is accepted only when every name ends in one of the four extensions, compared
        ' in lower case; a single other file blocks the whole drop.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
            For Each strName As String In e.Data.GetData("FileDrop", False)
                strName = strName.ToLower
                If Not (strName.EndsWith(".bmp") Or strName.EndsWith(".gif") Or strName.EndsWith(".jpg") Or strName.EndsWith(".png")) Then
                    e.Effect = DragDropEffects.None
                End If
            Next
        End If
    End Sub

    Private Sub ImageList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ImageList.DragDrop
        ' DragDrop is raised only after DragEnter allowed the drop, so only image paths arrive
        ' here.
        AddImagesToList(e.Data.GetData("FileDrop", False))
    End Sub

    Private Sub ImageList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImageList.MouseClick
        If ImageList.SelectedIndex >= 0 Then
            ShowImageThumb(ImageList.SelectedItem)
        End If
    End Sub

    Private Sub ImageDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImageDelete.Click
        Dim iIndex As Integer = ImageList.SelectedIndex
        If iIndex < 0 Then Exit Sub

        ImageList.Items.RemoveAt(iIndex)
        If ImageList.Items.Count > 0 Then
            ' Keeps the same position, or the new last item when the removed entry was last.
            ImageList.SelectedIndex = Math.Min(iIndex, ImageList.Items.Count - 1)
            ShowImageThumb(ImageList.SelectedItem)
        Else
            PictureBoxImages1.Hide()
        End If
        UpdateTitleBar(True, False)
        GenerateSlide(False)
        ImageList.Focus()
    End Sub

    Private Sub ImageUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImageUp.Click
        MoveImage(-1)
    End Sub

    Private Sub ImageDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImageDown.Click
        MoveImage(1)
    End Sub

    Private Sub MoveImage(ByVal iStep As Integer)
        Dim iIndex As Integer = ImageList.SelectedIndex
        Dim xItem As Object

        ' Ignored when nothing is selected or the move would leave the list.
        If iIndex >= 0 And iIndex + iStep >= 0 And iIndex + iStep <= ImageList.Items.Count - 1 Then
            xItem = ImageList.Items(iIndex)
            ImageList.Items.RemoveAt(iIndex)
            ImageList.Items.Insert(iIndex + iStep, xItem)
            ImageList.SelectedIndex = iIndex + iStep
            UpdateTitleBar(True, False)
            GenerateSlide(False)
        End If
        ImageList.Focus()
    End Sub

    Private Sub ButtonImageCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImageCopy.Click
        'Insert a copy of the selected entry below it
        Dim iIndex As Integer = ImageList.SelectedIndex
        If iIndex < 0 Then Exit Sub

        ' The same path is inserted again, so an image can be listed several times.
        ImageList.Items.Insert(iIndex + 1, ImageList.Items(iIndex))
        ImageList.SelectedIndex = iIndex + 1
        UpdateTitleBar(True, False)
        GenerateSlide(False)
        ImageList.Focus()
    End Sub

    Private Sub ClearImageList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearImageList.Click
        If ImageList.Items.Count > 0 Then
            ImageList.Items.Clear()
            PictureBoxImages1.Hide()
            UpdateTitleBar(True, False)
            GenerateSlide(False)
        End If
    End Sub
#End Region

End Class

' Handles the form's menu commands and the controls around the slide-show thumbnails and audio
' tree. Several handlers share one convention for the thumbnail list: each entry is "label | image
' path", and an entry with no " | " part has no image. Every handler that changes that list calls
' UpdateTitleBar(True, False) first, then refreshes AudioList, calls GenerateSlide(False) and
' moves focus back to the list. The remaining handlers gather log files into a report dialog, open
' a chapter file for conversion, set the blur option, accept dropped audio files, expand or
' collapse the tree, and toggle debug logging.
Imports System.IO
Imports System.Text.encoding
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports Microsoft.Win32
Imports Microsoft.VisualBasic

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created once with the form and reused each time the log is shown, so its text box is
    ''' overwritten on every show rather than rebuilt.
    ''' </summary>
    Private LogReport As New DialogLogReport
    ''' <summary>
    ''' Also reused across calls, so the cue conversion dialog keeps its instance between openings
    ''' and gets fresh text before each ShowDialog.
    ''' </summary>
    Private ConvertText As New DialogConvertText
    ''' <summary>
    ''' Remembers the filter the user last picked in either image dialog, so both start on that
    ''' filter next time; it stays 0 until the first pick.
    ''' </summary>
    Private glbImageFileTypeIndex As Integer
    ''' <summary>
    ''' Shared, so other code can read it without a form instance; it is flipped by the debug menu
    ''' item at the end of this class.
    ''' </summary>
    Public Shared glbDebugMode As Boolean

#Region "Save Log File"
    ''' <summary>
    ''' Builds a single report from all known log files, sorted, with local paths and control
    ''' characters removed, then shows it modally.
    ''' </summary>
    Private Sub SaveLogfileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveLogfileToolStripMenuItem.Click
        Dim SubStr() As String
        Dim logStr As String = ""

        ' FindLogFile appends to this string by reference; the code below expects entries split by
        ' vbNewLine, each in the form "key -- path".
        Dim logName As String = "" ' original log files placed here
        FindLogFile("\MediaInfo\MediaInfo.log", logName)
        FindLogFile("\Eac3to\log.txt", logName)
        FindLogFile("\Eac3to\spdifer.log", logName)
        FindLogFile("\Encoding\Encoding.log", logName)
        FindLogFile("\Muxing\BatchMux.log", logName)
        FindLogFile("\Muxing\tsmuxer.log", logName)
        FindLogFile("\Muxing\ImgBurn.log", logName)
        FindLogFile("\SoX\sox.log", logName)
        FindLogFile("\Encoding\qaac.log", logName)
        FindLogFile("\Encoding\nero.log", logName)
        FindLogFile("\Encoding\mkvextract.log", logName)
        FindLogFile("\Encoding\debug.log", logName)

        ' Sorting orders the entries by their text before " -- ", which sets the order of the logs
        ' in the report; an entry without exactly one separator is skipped.
        If logName <> "" Then
            SubStr = Split(logName, vbNewLine)
            Array.Sort(SubStr)
            For ii As Integer = 0 To UBound(SubStr)
                Dim jj() As String
                jj = Split(SubStr(ii), " -- ")
                If UBound(jj) = 1 Then
                    logStr &= ReadLogFile(jj(1))
                End If
            Next
            ' Removing glbAppDataPath shortens file paths in the log text, and the Chr(8) and
            ' Chr(0) characters are stripped so the text box shows clean lines.
            logStr = logStr.Replace(glbAppDataPath, "").Replace(Chr(8), "").Replace(Chr(0), "")
        End If
        ' The end marker is always added, so with no logs found the report holds only this line.
        logStr &= vbNewLine & "*** End Of Log" & vbNewLine

        LogReport.TextBoxReport.Text = logStr
        LogReport.ShowDialog()
    End Sub
#End Region
#Region "Convert Format Of Cue File"
    ''' <summary>
    ''' Loads a CUE or OGG-style chapter file as Latin-1 text into the conversion dialog.
    ''' </summary>
    Private Sub ConvertFormatOfCueFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConvertFormatOfCueFileToolStripMenuItem.Click
        With OpenFileDialog
            .FilterIndex = 1
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DereferenceLinks = True
            .Tag = False
            .Filter = "CUE or OGG-format Chapter File (*.cue, *.txt)|*.cue;*.txt|" & "CUE File (*.cue)|*.cue|OGG-format Chapter File (*.txt)|*.txt"
            .Multiselect = False
            .RestoreDirectory = False
            .ShowHelp = True
            .ShowReadOnly = False
            .Title = "Select CUE or OGG-format Chapter File"
            .ValidateNames = True
            .FileName = ""
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ConvertText.TextBoxReport.Text = My.Computer.FileSystem.ReadAllText(.FileName, glbLatin1Encoding)
                ' Set before the dialog opens, so the input file name is already in place while
                ' the dialog is showing.
                glbNameOfInputFile = .FileName
                ConvertText.ShowDialog()
            End If
        End With
    End Sub
#End Region
#Region "Create Slide Show"
    ''' <summary>
    ''' Scroll only updates the text box while the slider moves; the slide is rebuilt once, on
    ''' release, and only if blur is on and the value really changed.
    ''' </summary>
    Private Sub TrackBarBlur_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBarBlur.MouseUp
        If glbBlur AndAlso glbBlurValue <> Val(TextBoxBlur.Text.Trim) Then
            UpdateTitleBar(True, False)
            ' Val reads the text box rather than the slider, so a slider released at 12 while
            ' glbBlurValue is 8 stores 12 and redraws once.
            glbBlurValue = CInt(Val(TextBoxBlur.Text.Trim))
            GenerateSlide(True)
        End If
        Me.AudioList.Focus()
    End Sub
    Private Sub TrackBarBlur_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarBlur.Scroll
        Me.TextBoxBlur.Text = Me.TrackBarBlur.Value.ToString.Trim
    End Sub

    Private Sub CheckBoxBlur_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxBlur.CheckedChanged
        ' The comparison stops a redraw when the box is set to the state glbBlur already holds.
        If glbBlur <> CheckBoxBlur.Checked Then
            UpdateTitleBar(True, False)
            glbBlur = CheckBoxBlur.Checked
            ' The current slider position is taken as the blur strength so the first redraw uses
            ' what the user sees.
            glbBlurValue = TrackBarBlur.Value
            GenerateSlide(True)
            Me.AudioList.Focus()
        End If
    End Sub
#End Region
#Region "Thumbnail Context Menu"
    Private Sub ButtonThumbnail_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ButtonThumbnail.MouseClick
        ' Turns the click point, which is relative to the button, into a screen point by adding
        ' the form and button positions, the menu strip height and fixed offsets of 5 and 4.
        ButtonThumbnail.ContextMenuStrip.Show(New Point(Me.Location.X + 5 + ButtonThumbnail.Location.X + e.Location.X, Me.Location.Y + Me.MenuStrip1.Height + 4 + ButtonThumbnail.Location.Y + e.Location.Y))
    End Sub
#End Region
#Region "Convert AC-3 or DTS to SPDIF & Convert SPDIF to WAV, FLAC"
    Private Sub ConvertAC3DTSToSPDIFWavFlacToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConvertAC3DTSToSPDIFWavFlacToolStripMenuItem.Click
        ' Shows the conversion form as a modal child of this form, then disposes it, because a
        ' form closed after ShowDialog is not disposed by itself.
        Dim myConvertSPDIF As New ConvertToSPDIF
        myConvertSPDIF.Owner = Me
        myConvertSPDIF.ShowDialog()
        myConvertSPDIF.Dispose()
    End Sub

#End Region
#Region "Delete or Add or Copy Image files from ImageList"

    ''' <summary>
    ''' Copies each entry's label into its image part, so "x | y" and a bare "x" both become "x |
    ''' x".
    ''' </summary>
    Private Sub AutoGenerateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoGenerateToolStripMenuItem.Click
        If ImageList.Items.Count > 0 Then
            UpdateTitleBar(True, False)
            For ii As Integer = 1 To ImageList.Items.Count
                Dim strArr() As String = Split(CStr(ImageList.Items(ii - 1)), " | ")
                ImageList.Items(ii - 1) = strArr(0) & " | " & strArr(0)
            Next
            Me.AudioList.Refresh()
            GenerateSlide(False)
            Me.ImageList.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Assigns the chosen files to consecutive entries, starting at the selected one; for example,
    ''' with 3 entries, entry 1 selected and 4 files picked, entries 1 and 2 get the first two files
    ''' and the rest are dropped.
    ''' </summary>
    Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click
        Dim strArr() As String
        Dim strPath As String
        Dim ImageListIndex As Integer = Me.ImageList.SelectedIndex
        If ImageListIndex < 0 Then
            Return
        End If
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
            .Title = "Select Thumb Image files"
            .ValidateNames = True
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                glbImageFileTypeIndex = .FilterIndex
                UpdateTitleBar(True, False)
                For Each strPath In .FileNames
                    ' Only the label before " | " is kept, so any image path already on that entry
                    ' is replaced.
                    strArr = Split(CStr(ImageList.Items(ImageListIndex)), " | ")
                    ImageList.Items(ImageListIndex) = strArr(0) & " | " & strPath
                    ImageListIndex = ImageListIndex + 1
                    ' Stops at the last entry, because this handler never adds entries.
                    If ImageListIndex >= ImageList.Items.Count Then
                        Exit For
                    End If
                Next
                Me.AudioList.Refresh()
                GenerateSlide(False)
                Me.ImageList.Focus()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Unlike Add, this appends one new entry per chosen file with the label DEFAULT, so no
    ''' selection is needed and nothing is overwritten.
    ''' </summary>
    Private Sub AddOnDefaultBackgroundToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddOnDefaultBackgroundToolStripMenuItem.Click
        Dim strPath As String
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
            .Title = "Select Thumb Image files"
            .ValidateNames = True
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                glbImageFileTypeIndex = .FilterIndex
                UpdateTitleBar(True, False)
                For Each strPath In .FileNames
                    ImageList.Items.Insert(ImageList.Items.Count, "DEFAULT | " & strPath)
                Next
                Me.AudioList.Refresh()
                GenerateSlide(False)
                Me.ImageList.Focus()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies the selected entry's image path onto the next entry, keeping that entry's own label.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Dim strArr1() As String
        Dim strArr2() As String
        Dim ImageListIndex As Integer = Me.ImageList.SelectedIndex
        If ImageListIndex < 0 Then
            Return
        End If
        strArr1 = Split(CStr(ImageList.Items(ImageListIndex)), " | ")
        ' Nothing happens when the selected entry has no image part or is the last entry.
        If UBound(strArr1) <= 0 Then
            Return
        End If
        If (ImageListIndex + 1) > (ImageList.Items.Count - 1) Then
            Return
        End If
        UpdateTitleBar(True, False)
        strArr2 = Split(CStr(ImageList.Items(ImageListIndex + 1)), " | ")
        ImageList.Items(ImageListIndex + 1) = strArr2(0) & " | " & strArr1(1)
        Me.AudioList.Refresh()
        GenerateSlide(False)
        Me.ImageList.Focus()
    End Sub
    ''' <summary>
    ''' Same as copying to the next entry, but every entry below the selection gets the selected
    ''' image path, each keeping its label.
    ''' </summary>
    Private Sub CopyToAllBeowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToAllBeowToolStripMenuItem.Click
        Dim strArr1() As String
        Dim strArr2() As String
        Dim ImageListIndex As Integer = Me.ImageList.SelectedIndex
        If ImageListIndex < 0 Then
            Return
        End If
        strArr1 = Split(CStr(ImageList.Items(ImageListIndex)), " | ")
        If UBound(strArr1) <= 0 Then
            Return
        End If
        UpdateTitleBar(True, False)
        ' When the selection is the last entry, the loop runs zero times, but the title bar and
        ' slide are still refreshed.
        For ii As Integer = ImageListIndex + 1 To (ImageList.Items.Count - 1)
            strArr2 = Split(CStr(ImageList.Items(ii)), " | ")
            ImageList.Items(ii) = strArr2(0) & " | " & strArr1(1)
        Next
        Me.AudioList.Refresh()
        GenerateSlide(False)
        Me.ImageList.Focus()
    End Sub

    ''' <summary>
    ''' Strips the image part of the selected entry, leaving only its label.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Dim strArr() As String
        Dim ImageListIndex As Integer = Me.ImageList.SelectedIndex
        If ImageListIndex < 0 Then
            Return
        End If
        UpdateTitleBar(True, False)
        strArr = Split(CStr(ImageList.Items(ImageListIndex)), " | ")
        ImageList.Items(ImageListIndex) = strArr(0)
        Me.AudioList.Refresh()
        GenerateSlide(False)
        Me.ImageList.Focus()
    End Sub
    ''' <summary>
    ''' Strips the image part of every entry; the slide is only rebuilt if at least one entry had an
    ''' image.
    ''' </summary>
    Private Sub ClearAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllToolStripMenuItem.Click
        Dim strArr() As String
        Dim found As Boolean = False
        If ImageList.Items.Count > 0 Then
            UpdateTitleBar(True, False)
            For ii As Integer = 1 To ImageList.Items.Count
                strArr = Split(CStr(ImageList.Items(ii - 1)), " | ")
                If UBound(strArr) > 0 Then
                    found = True
                End If
                ImageList.Items(ii - 1) = strArr(0)
            Next
            If found Then
                Me.AudioList.Refresh()
                GenerateSlide(False)
                Me.ImageList.Focus()
            End If
        End If
    End Sub
#End Region
#Region "Set AudioDirectory to Current Directory"
    ''' <summary>
    ''' Makes the folder of the first dropped file the current and audio directory before the files
    ''' are added, so the add step sees that folder.
    ''' </summary>
    Private Sub AudioList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles AudioList.DragDrop
        Dim files() As String = e.Data.GetData("FileDrop", False)
        ' UBound of an empty array is -1, so with no files the current directory is left as it
        ' was.
        If UBound(files) >= 0 Then
            Environment.CurrentDirectory = ReturnDirectoryName(CStr(files(0)))
        End If
        AudioDirectory = Environment.CurrentDirectory
        AddAudioFilesToList(files, False)
        ' The update bracket keeps the tree from redrawing while the selected node is scrolled
        ' into view and the scroll message is sent to its window.
        Me.AudioList.BeginUpdate()
        Me.AudioList.Focus()
        If IsNothing(Me.AudioList.SelectedNode) = False Then
            Me.AudioList.SelectedNode.EnsureVisible()
            Me.SendMessage(Me.AudioList.Handle, &H114, 7, 0)
        End If
        Me.AudioList.EndUpdate()
    End Sub
    ''' <summary>
    ''' Accepts the drop only if every file ends in one of the listed audio extensions; one bad file
    ''' rejects the whole drop.
    ''' </summary>
    Private Sub AudioList_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles AudioList.DragEnter
        Dim ValidFileTypes As Boolean = True
        ' Read before the format check; when the data is not a file drop the loop below never
        ' runs, so the empty result is not used.
        Dim files() As String = e.Data.GetData("FileDrop", False)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim i As Integer
            For i = 0 To files.Length - 1
                Dim strName As String = files(i).ToLower
                If Not (strName.EndsWith(".ac3") Or _
                strName.EndsWith(".dts") Or _
                       strName.EndsWith(".cpt") Or _
                       strName.EndsWith(".dtshd") Or _
                       strName.EndsWith(".wav") Or _
                       strName.EndsWith(".mp3") Or _
                       strName.EndsWith(".flac") Or _
                       strName.EndsWith(".aac") Or _
                       strName.EndsWith(".mp4") Or _
                       strName.EndsWith(".m4a") Or _
                       strName.EndsWith(".thd") Or _
                       strName.EndsWith(".thd+ac3")) Then
                    ValidFileTypes = False
                End If
                ' Names ending in aac, .mp4 or .m4a also need both glbQaacPath and
                ' glbNeroDecoderPath set; for example, dropping a.wav and b.m4a with no qaac path
                ' rejects both files.
                If ValidFileTypes And (glbQaacPath = "" Or glbNeroDecoderPath = "") And (strName.EndsWith("aac") Or strName.EndsWith(".mp4") Or strName.EndsWith(".m4a")) Then
                    ValidFileTypes = False
                End If
            Next
            If ValidFileTypes Then
                e.Effect = DragDropEffects.All
            Else
                e.Effect = DragDropEffects.None
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
#End Region
#Region "Expand or Collapse All"
    ''' <summary>
    ''' Expands the whole tree but keeps the selection on the top-level entry that holds the current
    ''' node, so the view stays anchored.
    ''' </summary>
    Private Sub ButtonExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExpandAll.Click
        If AudioList.Nodes.Count <= 0 Then Return
        ' get current level 0 Node
        Dim tmpIntCur As Integer
        If IsNothing(AudioList.SelectedNode) Then
            ' no item selected, so assign zero index
            tmpIntCur = 0
        Else
            ' an item is selected, if Parent is nothing, Index of 
            ' selected item otherwise it's Parent index
            tmpIntCur = If(IsNothing(AudioList.SelectedNode.Parent), AudioList.SelectedNode.Index, If(IsNothing(AudioList.SelectedNode.Parent.Parent), AudioList.SelectedNode.Parent.Index, AudioList.SelectedNode.Parent.Parent.Index))
        End If
        ' The lookup above climbs at most two parent levels; ExpandAll runs inside the update
        ' bracket so the tree redraws only once.
        AudioList.BeginUpdate()
        AudioList.ExpandAll()
        ' The selection is reset only after the tree is expanded, so EnsureVisible scrolls to
        ' where that node ends up.
        AudioList.SelectedNode = AudioList.Nodes.Item(tmpIntCur)
        AudioList.SelectedNode.EnsureVisible()
        AudioList.Focus()
        AudioList.Refresh()
        AudioList.EndUpdate()
    End Sub
    ''' <summary>
    ''' Collapsing would hide a selected child, so the selection moves to its top-level entry, which
    ''' stays visible.
    ''' </summary>
    Private Sub ButtonCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCollapseAll.Click
        If AudioList.Nodes.Count <= 0 Then Return
        ' get current level 0 Node
        Dim tmpIntCur As Integer
        If IsNothing(AudioList.SelectedNode) Then
            ' no item selected, so assign zero index
            tmpIntCur = 0
        Else
            ' an item is selected, if Parent is nothing, Index of 
            ' selected item otherwise it's Parent index
            tmpIntCur = If(IsNothing(AudioList.SelectedNode.Parent), AudioList.SelectedNode.Index, If(IsNothing(AudioList.SelectedNode.Parent.Parent), AudioList.SelectedNode.Parent.Index, AudioList.SelectedNode.Parent.Parent.Index))
        End If
        AudioList.BeginUpdate()
        AudioList.CollapseAll()
        ' Only top-level nodes remain shown after CollapseAll, so the reselected node can be
        ' scrolled into view.
        AudioList.SelectedNode = AudioList.Nodes.Item(tmpIntCur)
        AudioList.SelectedNode.EnsureVisible()
        AudioList.Focus()
        AudioList.Refresh()
        AudioList.EndUpdate()
    End Sub

#End Region
#Region "Set Debug Mode"

    ''' <summary>
    ''' Flips the shared debug flag and reports the new state in a modal message.
    ''' </summary>
    Private Sub DebugLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DebugLogToolStripMenuItem.Click
        glbDebugMode = Not (glbDebugMode)
        Dim msg As New StatusMessage
        If glbDebugMode Then
            msg.TextLabel1.Text = "Debug Log is ON"
            msg.TextLabel2.Text = ""
            ' General debug information is written only when logging is turned on, so a fresh
            ' debug log starts with it.
            WriteGeneralDebugInfo()
        Else
            msg.TextLabel1.Text = "Debug Log is OFF"
            msg.TextLabel2.Text = ""
        End If
        msg.ShowDialog()
        ' The message form is disposed explicitly, because closing a ShowDialog form does not
        ' dispose it.
        msg.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' Holds four integer edges in Left, Top, Right, Bottom order; structures use sequential layout
    ''' by default, so changing the field order changes the layout passed to native code.
    ''' </summary>
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure
End Class

' Add audio files, Arrange the audio list, Images, Edit the selected entry: the main window's lists
Imports AM = AudioMuxer.AudioMuxer

''' <summary>
''' xUnit creates a new instance for each test and calls Dispose after it. The window m is shared
''' across tests, while each test gets a fresh folder d.
''' </summary>
Public Class MainListTests
    Implements IDisposable

    Private ReadOnly m As AM = MainWindow()
    Private ReadOnly d As String = NewFolder()
    ''' <summary>
    ''' Saved so that Dispose can restore the current directory if a test or the code under test
    ''' changes it.
    ''' </summary>
    Private ReadOnly startDirectory As String = Environment.CurrentDirectory

    ' The main window is shared by all tests: empty its lists and unmark the project again
    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub()
                m.ClearAudioListTasks()
                Field(Of ListBox)(m, "ImageList").Items.Clear()
                Field(Of PictureBox)(m, "PictureBoxImages1").Hide()
                Field(Of CheckBox)(m, "CheckBoxBlur").Checked = False
                CallPrivate(m, "UpdateTitleBar", False, True)
            End Sub)
        Closed.Clear()
        Environment.CurrentDirectory = startDirectory
        ' Recursive delete removes every file the test created, including encodes and images.
        Directory.Delete(d, True)
    End Sub

#Region "Helpers"
    Private Function Wav(ByVal name As String) As String
        ' Gives a 1 s tone in the test folder, so every Wav entry has the length 00:00:01.000.
        Return Tone(Path.Combine(d, name & ".wav"), 1)
    End Function

    Private Function Encode(ByVal source As String, ByVal name As String, ByVal args As String) As String
        Dim f = Path.Combine(d, name)
        ' -y overwrites an existing output and -v error keeps ffmpeg quiet. The return value is
        ' the full path, which the list shows as the node text.
        Tool("ffmpeg", "-v error -y -i """ & source & """ " & args & " """ & f & """")
        Return f
    End Function

    ' A FLAC whose CUESHEET tag makes two tracks (1 s and 2 s), the second with a performer of its own
    Private Function FlacWithCue() As String
        Dim f = Tone(Path.Combine(d, "cd.flac"), 3, 2, 44100)
        Dim cue = Path.Combine(d, "cd.cue")
        ' Lines end in LF only. The INDEX times split the 3 s tone at 1 s, giving a first chapter
        ' of 1 s and a second of 2 s.
        File.WriteAllText(cue, "PERFORMER ""Band""" & vbLf & "TITLE ""Record""" & vbLf & "FILE ""cd.flac"" WAVE" & vbLf &
                          "  TRACK 01 AUDIO" & vbLf & "    TITLE ""First""" & vbLf & "    INDEX 01 00:00:00" & vbLf &
                          "  TRACK 02 AUDIO" & vbLf & "    TITLE ""Second""" & vbLf & "    PERFORMER ""Guest""" & vbLf & "    INDEX 01 00:01:00" & vbLf)
        ' DATE and GENRE are tagged alongside the sheet. They appear as "1999 | Jazz" in the
        ' file's tag line.
        Tool("metaflac", "--set-tag-from-file=CUESHEET=""" & cue & """ --set-tag=DATE=1999 --set-tag=GENRE=Jazz """ & f & """")
        Return f
    End Function

    Private Function Image(ByVal name As String, ByVal color As String) As String
        Dim f = Path.Combine(d, name)
        ' The lavfi colour source produces a single 320x240 frame filled with the named colour.
        Tool("ffmpeg", "-v error -y -f lavfi -i color=c=" & color & ":s=320x240 -frames:v 1 """ & f & """")
        Return f
    End Function

    Private Function Add(ByVal ParamArray files() As String) As Boolean
        ' The result is False when some file was refused. Valid files in the same call are still
        ' added (see FileThatIsNoAudioIsRefused).
        Return Run(Function() m.AddAudioFilesToList(files, False))
    End Function

    Private ReadOnly Property List As TreeView
        Get
            Return Field(Of TreeView)(m, "AudioList")
        End Get
    End Property

    Private ReadOnly Property Images As ListBox
        Get
            Return Field(Of ListBox)(m, "ImageList")
        End Get
    End Property

    ' Top node texts, or the given line (0 = MediaInfo, 1 = tags) of each file
    Private Function Lines(Optional ByVal line As Integer = -1) As String()
        ' The default -1 gives each top node's text, which is the file path. For example,
        ' Lines(1)(0) is the tag line of the first file, and a file with a cue sheet holds its
        ' chapter nodes under that tag node.
        Return Run(Function() List.Nodes.Cast(Of TreeNode)().Select(Function(n) If(line < 0, n.Text, n.Nodes(line).Text)).ToArray())
    End Function

    Private Function Selected() As String
        Return Run(Function() List.SelectedNode.Text)
    End Function

    Private Function Items() As String()
        Return Run(Function() Images.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray())
    End Function

    Private Function Slide() As Byte()
        ' The window writes its rendered preview to this bitmap. The tests compare its raw bytes
        ' to detect a redraw.
        Return File.ReadAllBytes(Path.Combine(AppData, "Encoding", "TmpThumb.bmp"))
    End Function

    Private Function Changed() As Boolean
        Return Run(Function() Field(Of Boolean)(m, "bProjectToBeSaved"))
    End Function

    ' The colour in the middle of the picture of a larger view
    Private Function Middle(ByVal view As Form) As Drawing.Color
        Dim b = DirectCast(Field(Of PictureBox)(view, "PictureBox1").Image, Drawing.Bitmap)
        ' Integer division picks the centre pixel. For a 320x240 picture that is (160, 120).
        Return b.GetPixel(b.Width \ 2, b.Height \ 2)
    End Function

    ' Runs AudioEdit and answers the AudioProperties dialog with the given action
    Private Sub Edit(ByVal action As Action(Of Global.AudioMuxer.AudioProperties))
        Run(Sub()
                ' The dialog type is inferred from the action's parameter, and the handler is in
                ' place before the AudioEdit click opens the dialog.
                WhenShown(action)
                Click(m, "AudioEdit")
            End Sub)
    End Sub
#End Region

#Region "Add audio files"
    <Fact>
    Public Sub DroppedFilesGetOneNodeEachWithInfoTagsSizeAndPreview()
        Dim w = Wav("a")
        Dim f = Tone(Path.Combine(d, "b.flac"), 1, 2, 44100, 24)
        Dim files = {w, f, Encode(w, "c.ac3", "-c:a ac3 -b:a 448k"), Encode(w, "d.dts", "-c:a dca -strict -2"), Encode(w, "e.mp3", "-c:a libmp3lame")}

        Run(Sub() DropFiles(m, "AudioList", files))

        ' One top node per dropped file, in drop order, each showing the full path.
        Assert.Equal(files, Lines())
        Dim info = Lines(0)
        Assert.StartsWith("PCM-Microsoft PCM (16bits) | 48000Hz | 1 536 kb/s | 2Ch | Wave", info(0))
        Assert.StartsWith("FLAC (24bits) | 44100Hz | ", info(1))
        Assert.StartsWith("AC3 | 48000Hz | 448 kb/s | 2Ch (2/0/0) | AC-3", info(2))
        Assert.StartsWith("DTS", info(3))
        Assert.StartsWith("MPEG Audio", info(4))
        Dim tags = Lines(1)
        ' The tag line has the length, the empty tag fields, then the file name without extension,
        ' and finally the list position as a two-digit track number.
        Assert.Equal("00:00:01.000 |  |  |  |  |  | a | 01", tags(0))
        Assert.EndsWith(" | e | 05", tags(4))
        Assert.Equal(w, Selected())
        ' Five 1 s files give the total 00:00:05. The size is below 1 MB and uses two decimals.
        Assert.Matches("^0\.\d\d MB - 00:00:05\.\d{3}$", Run(Function() Field(Of Label)(m, "LabelSize").Text))
        Assert.True(Run(Function() Field(Of PictureBox)(m, "PictureBoxAudio1").Visible))
        Dim preview = Run(Function() DirectCast(Field(Of PictureBox)(m, "PictureBoxAudio1").Image, Drawing.Bitmap))
        ' A non-transparent centre pixel shows that the preview picture was actually drawn.
        Assert.NotEqual(0, Run(Function() preview.GetPixel(preview.Width \ 2, preview.Height \ 2).A))
        Assert.True(Changed())
    End Sub

    <Fact>
    Public Sub CueSheetOfAFileGivesChapterNodes()
        Dim f = FlacWithCue()

        Assert.True(Add(f))

        Dim file = Run(Function() List.Nodes(0).Nodes(1).Text)
        Assert.StartsWith("00:00:03.000 | Band | Record | 1999 | Jazz", file)
        Dim chapters = Run(Function() List.Nodes(0).Nodes(1).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
        ' Chapter lengths come from the INDEX positions: 1 s for the first and 3 − 1 = 2 s for the
        ' second. The track performer appears only where the sheet sets one.
        Assert.Equal({"00:00:01.000 | First | 01", "00:00:02.000 | Second | 02 | Guest"}, chapters)
    End Sub

    <Fact>
    Public Sub ListIsDvdCompatibleOnlyWhileEveryFileIs()
        Dim w = Wav("a")
        Add(w)
        Assert.True(AM.glbDVDCompatible)
        ' AudioListFormat holds the MediaInfo line of the first file.
        Assert.Equal(Lines(0)(0), AM.AudioListFormat)

        Add(Encode(w, "loud.ac3", "-c:a ac3 -b:a 640k"))

        ' One file that is not DVD compatible (an AC-3 at 640 kb/s, above the 448 kb/s that
        ' DVD-Video allows) clears the flag for the whole list, while AudioListFormat still
        ' follows the first file.
        Assert.False(AM.glbDVDCompatible)
        Assert.Equal(Lines(0)(0), AM.AudioListFormat)
    End Sub

    <Fact>
    Public Sub FileThatIsNoAudioIsRefused()
        Dim bad = Path.Combine(d, "text.wav")
        File.WriteAllText(bad, "no audio")
        Dim w = Wav("a")

        Assert.False(Add(bad, w))

        Assert.Equal({w}, Lines())
        ' The refused file is reported by name and the valid one is still listed.
        Assert.Contains(Closed, Function(s) s.Contains("text.wav"" is not a valid audio file."))
    End Sub

    <Fact>
    Public Sub DragEnterRefusesFilesThatAreNoAudioOrNeedQaac()
        For Each name In {"notes.txt", "song.m4a"}
            ' Each drop pairs a WAV with one bad entry. A single file that is not acceptable must
            ' refuse the whole drop.
            Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, {Path.Combine(d, "a.wav"), Path.Combine(d, name)}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
            Run(Sub() CallPrivate(m, "AudioList_DragEnter", m, e))
            Assert.Equal(DragDropEffects.None, e.Effect)
        Next
    End Sub

    <Fact>
    Public Sub EntriesCanGiveTheLengthOrTheFileOfTheTags()
        Dim w = Wav("a")
        Dim tagged = Tone(Path.Combine(d, "tagged.flac"), 1)
        Tool("metaflac", "--set-tag=ARTIST=Singer --set-tag=TITLE=Song """ & tagged & """")

        ' The "|len=" suffix overrides the measured length: 1 s becomes 00:01:02.500.
        Add(w & "|len=00:01:02.500")
        ' In "file|file" form the tags come from the second file, while the length shown stays
        ' that of the WAV.
        Run(Function() m.AddAudioFilesToList({w & "|" & tagged}, True))

        Dim tags = Lines(1)
        Assert.StartsWith("00:01:02.500 |  |", tags(0))
        Assert.StartsWith("00:00:01.000 | Singer |", tags(1))
        Assert.EndsWith(" | Song | 02", tags(1))
    End Sub
#End Region

#Region "Arrange the audio list"
    <Fact>
    Public Sub UpDownDeleteAndClearArrangeTheList()
        Dim a = Wav("a"), b = Wav("b"), c = Wav("c")
        Add(a, b, c)
        Run(Sub() List.SelectedNode = List.Nodes(2))

        ' Up swaps the selected file with the one above it, and the selection follows the moved
        ' file.
        Run(Sub() Click(m, "AudioUp"))
        Assert.Equal({a, c, b}, Lines())
        Assert.Equal(c, Selected())

        Run(Sub() Click(m, "AudioDown"))
        Assert.Equal({a, b, c}, Lines())

        ' Selects the tag child of b. Delete removes the whole file it belongs to, and c then
        ' takes the selection.
        Run(Sub() List.SelectedNode = List.Nodes(1).Nodes(1))
        Run(Sub() Click(m, "AudioDelete"))
        Assert.Equal({a, c}, Lines())
        Assert.Equal(c, Selected())
        ' Two 1 s files remain, so the total length drops to 00:00:02.000.
        Assert.EndsWith(" MB - 00:00:02.000", Run(Function() Field(Of Label)(m, "LabelSize").Text))

        Run(Sub() Click(m, "ClearAudioList"))
        Assert.Empty(Lines())
        Assert.Equal("", Run(Function() Field(Of Label)(m, "LabelSize").Text))
        Assert.False(Run(Function() Field(Of PictureBox)(m, "PictureBoxAudio1").Visible))
        Assert.Equal("", AM.AudioListFormat)
    End Sub

    <Fact>
    Public Sub MovesStopAtTheEndsAndDeletingTheLastFileSelectsTheOneBefore()
        Dim a = Wav("a"), b = Wav("b")
        Add(a, b)

        ' After Add the first file is selected, so Up is a no-op at the top. Down on the last file
        ' is likewise a no-op.
        Run(Sub() Click(m, "AudioUp"))
        Assert.Equal({a, b}, Lines())
        Run(Sub() List.SelectedNode = List.Nodes(1))
        Run(Sub() Click(m, "AudioDown"))
        Assert.Equal({a, b}, Lines())

        Run(Sub() Click(m, "AudioDelete"))
        Assert.Equal(a, Selected())
        Run(Sub() Click(m, "AudioDelete"))
        Assert.Empty(Lines())
        Assert.Equal("", AM.AudioListFormat)
        ' An empty list counts as not DVD compatible.
        Assert.False(AM.glbDVDCompatible)
    End Sub

    <Fact>
    Public Sub ClearWithAChapterSelectedLeavesNothingSelected()
        Add(FlacWithCue())
        Run(Sub() List.SelectedNode = List.Nodes(0).Nodes(1).Nodes(1))

        Run(Sub() Click(m, "ClearAudioList"))

        Assert.Null(Run(Function() List.SelectedNode))
        ' After a clear with a chapter selected, dropping an image must still work with no audio
        ' entry selected.
        Run(Sub() DropFiles(m, "ImageList", Image("red.png", "red")))
        Assert.Single(Items())
    End Sub

    <Fact>
    Public Sub ExpandAndCollapseAllKeepTheFileOfTheSelection()
        Dim f = FlacWithCue()
        Add(f, Wav("a"))
        Run(Sub() List.SelectedNode = List.Nodes(0).Nodes(1).Nodes(1))

        ' Expanding moves the selection from the chapter up to its file's top node.
        Run(Sub() Click(m, "ButtonExpandAll"))
        Assert.True(Run(Function() List.Nodes(0).Nodes(1).IsExpanded))
        Assert.Equal(f, Selected())

        Run(Sub() List.SelectedNode = List.Nodes(0).Nodes(1).Nodes(0))
        Run(Sub() Click(m, "ButtonCollapseAll"))
        Assert.False(Run(Function() List.Nodes(0).IsExpanded))
        Assert.Equal(f, Selected())
    End Sub

    <Fact>
    Public Sub SelectingAnotherFileRedrawsThePreview()
        Add(Wav("first"), Wav("second"))
        Dim firstSlide = Slide()

        Run(Sub() List.SelectedNode = List.Nodes(1))

        ' Selecting the other file rewrites TmpThumb.bmp. Going back reproduces the first file's
        ' bytes exactly.
        Assert.NotEqual(firstSlide, Slide())
        Run(Sub() List.SelectedNode = List.Nodes(0))
        Assert.Equal(firstSlide, Slide())
    End Sub
#End Region

#Region "Images"
    <Fact>
    Public Sub DroppedImagesCanBeMovedCopiedDeletedAndCleared()
        Dim red = Image("red.png", "red"), blue = Image("blue.jpg", "blue")

        Run(Sub() DropFiles(m, "ImageList", red, blue))
        Assert.Equal({red, blue}, Items())
        ' A drop selects the first image and shows it in the picture box.
        Assert.Equal(0, Run(Function() Images.SelectedIndex))
        Assert.True(Run(Function() Field(Of PictureBox)(m, "PictureBoxImages1").Visible))

        Run(Sub() Click(m, "ImageDown"))
        Assert.Equal({blue, red}, Items())
        Run(Sub() Click(m, "ImageUp"))
        Assert.Equal({red, blue}, Items())
        Run(Sub() Click(m, "ButtonImageCopy"))
        ' Copy inserts a duplicate right after the selected image and selects it at index 1.
        ' ImageDelete then removes that copy.
        Assert.Equal({red, red, blue}, Items())
        Assert.Equal(1, Run(Function() Images.SelectedIndex))
        Run(Sub() Click(m, "ImageDelete"))
        Assert.Equal({red, blue}, Items())
        Assert.True(Changed())

        Run(Sub() Click(m, "ClearImageList"))
        Assert.Empty(Items())
        Assert.False(Run(Function() Field(Of PictureBox)(m, "PictureBoxImages1").Visible))
    End Sub

    <Fact>
    Public Sub ImageDragEnterRefusesFilesThatAreNoImages()
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, {Path.Combine(d, "a.png"), Path.Combine(d, "a.wav")}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        Run(Sub() CallPrivate(m, "ImageList_DragEnter", m, e))
        Assert.Equal(DragDropEffects.None, e.Effect)
    End Sub

    <Fact>
    Public Sub ThumbnailMenuSetsCopiesAndRemovesThumbnails()
        Dim red = Image("red.png", "red"), blue = Image("blue.png", "blue"), green = Image("green.png", "green")
        Run(Sub() DropFiles(m, "ImageList", red, blue, green))

        Run(Sub() Click(m, "AutoGenerateToolStripMenuItem"))
        ' Items have the form "image | thumbnail". Auto-generate uses each image as its own
        ' thumbnail.
        Assert.Equal({red & " | " & red, blue & " | " & blue, green & " | " & green}, Items())
        Run(Sub() Click(m, "CopyToolStripMenuItem"))
        ' Copy puts the selected item's thumbnail (red) on the next item only. "Copy to all below"
        ' reaches green as well.
        Assert.Equal(blue & " | " & red, Items()(1))
        Run(Sub() Click(m, "CopyToAllBeowToolStripMenuItem"))
        Assert.Equal(green & " | " & red, Items()(2))
        Run(Sub() Click(m, "DeleteToolStripMenuItem"))
        ' Delete removes only the selected item's thumbnail. Clear all strips every thumbnail.
        Assert.Equal(red, Items()(0))
        Run(Sub() Click(m, "ClearAllToolStripMenuItem"))
        Assert.Equal({red, blue, green}, Items())
    End Sub

    <Fact>
    Public Sub ClickedImageAndSlideOpenInTheLargerViews()
        Add(Wav("a"))
        Run(Sub() DropFiles(m, "ImageList", Image("red.png", "red")))
        Dim imageMiddle, slideMiddle As Drawing.Color

        Run(Sub()
                WhenShown(Of Global.AudioMuxer.ViewImage)(Sub(v)
                                                              imageMiddle = Middle(v)
                                                              Click(v, "OKButton")
                                                          End Sub)
                ' A left click at (5,5) lands on the first item. The picture box click then opens
                ' the larger view of that image.
                CallPrivate(m, "ImageList_MouseClick", m, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                CallPrivate(m, "PictureBoxImages1_Click", m, EventArgs.Empty)
            End Sub)
        Run(Sub()
                WhenShown(Of Global.AudioMuxer.ViewSaveImage)(Sub(v)
                                                                  slideMiddle = Middle(v)
                                                                  Click(v, "OKButton")
                                                              End Sub)
                CallPrivate(m, "PictureBoxAudio1_Click", m, EventArgs.Empty)
            End Sub)

        ' The centre of the view must be opaque and close to pure red.
        Assert.True(imageMiddle.R > 240 And imageMiddle.G < 16 And imageMiddle.A = 255, imageMiddle.ToString())
        Assert.Equal(255, slideMiddle.A)
    End Sub

    <Fact>
    Public Sub BlurRedrawsTheSlideOfAnImage()
        ' The testsrc pattern has detail, so blurring changes the bitmap. A flat colour would give
        ' the blur little to change.
        Tool("ffmpeg", "-v error -y -f lavfi -i testsrc=s=320x240 -frames:v 1 """ & Path.Combine(d, "test.png") & """")
        Add(Wav("a"))
        Run(Sub() DropFiles(m, "ImageList", Path.Combine(d, "test.png")))
        Dim sharp = Slide()

        Run(Sub() Field(Of CheckBox)(m, "CheckBoxBlur").Checked = True)

        Assert.True(AM.glbBlur)
        Assert.NotEqual(sharp, Slide())
    End Sub
#End Region

#Region "Edit the selected entry"
    <Fact>
    Public Sub EditChangesTheTagsOfTheSelectedFile()
        Add(Wav("a"), Wav("b"))
        Run(Sub() List.SelectedNode = List.Nodes(1))

        Edit(Sub(p)
                 Field(Of Control)(p, "TextBoxArtist").Text = "Singer"
                 Field(Of Control)(p, "TextBoxTitle").Text = "New | Title"
                 Click(p, "OK_Button")
             End Sub)

        ' The pipe in "New | Title" is dropped to "New  Title" because | separates the fields of
        ' the tag line. The first file's line is untouched.
        Assert.Equal({"00:00:01.000 |  |  |  |  |  | a | 01", "00:00:01.000 | Singer |  |  |  |  | New  Title | 02"}, Lines(1))
        Assert.True(Changed())
    End Sub

    <Fact>
    Public Sub EditOfAFileWithChaptersChangesItsFirstChapter()
        Add(FlacWithCue())
        Dim label = ""

        Edit(Sub(p)
                 ' With no selection change the file's top node is selected. The dialog label
                 ' shows that the edit targets chapter 01.
                 label = Field(Of Control)(p, "LabelFile").Text
                 Field(Of Control)(p, "TextBoxDuration").Text = "00:00:01.500"
                 Field(Of Control)(p, "TextBoxTitle").Text = "Opening"
                 Field(Of Control)(p, "TextBoxTrackArtist").Text = "Soloist"
                 Click(p, "OK_Button")
             End Sub)

        Assert.StartsWith("Chapter 01 of ", label)
        Dim chapters = Run(Function() List.Nodes(0).Nodes(1).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
        ' Only the first chapter's length and names change, while the file's total stays
        ' 00:00:03.000.
        Assert.Equal({"00:00:01.500 | Opening | 01 | Soloist", "00:00:02.000 | Second | 02 | Guest"}, chapters)
        Assert.StartsWith("00:00:03.000 | Band | Record | 1999 | Jazz", Run(Function() List.Nodes(0).Nodes(1).Text))
    End Sub

    <Fact>
    Public Sub ChapterLengthInAnotherFormatIsRefused()
        Add(FlacWithCue())
        Run(Sub() List.SelectedNode = List.Nodes(0).Nodes(1).Nodes(1))
        Dim stillOpen As Boolean

        Edit(Sub(p)
                 ' "2.5" is not in hh:mm:ss.fff form. OK must refuse it and keep the dialog open,
                 ' and Cancel then closes it without any change.
                 Field(Of Control)(p, "TextBoxDuration").Text = "2.5"
                 Click(p, "OK_Button")
                 stillOpen = p.Visible
                 Click(p, "Cancel_Button")
             End Sub)

        Assert.True(stillOpen)
        Assert.Contains(Closed, Function(s) s.Contains("hh:mm:ss.fff"))
        Assert.Equal("00:00:02.000 | Second | 02 | Guest", Run(Function() List.Nodes(0).Nodes(1).Nodes(1).Text))
    End Sub
#End Region

End Class

' CUE / chapter split: an audio file + a .cue or OGG chapter .txt -> chapter nodes; "Split In Files" -> one file
' per track (WAV splitter, or mkvmerge + eac3to); options Export To Flac, Re-Tag, Rename, Use Current.
Public Class CueSplitTests

    ''' <summary>
    ''' Every option box the tests tick. Reset unticks all of them so each test starts with none
    ''' set, whatever an earlier test left behind.
    ''' </summary>
    Private Shared ReadOnly Boxes() As String = {"CheckBoxSplitAudioInFiles", "CheckBoxRenameFiles", "CheckBoxUseCurrentSplit", "CheckBoxReTag", "CheckBoxFlacExport"}

    ' Three tracks of one second; the second has a performer of its own
    Private Shared ReadOnly AlbumCue() As String = {"REM DATE 2001", "PERFORMER ""Band""", "TITLE ""Album""", "FILE ""album.wav"" WAVE",
        "  TRACK 01 AUDIO", "    TITLE ""One""", "    INDEX 01 00:00:00",
        "  TRACK 02 AUDIO", "    TITLE ""Two""", "    PERFORMER ""Guest""", "    INDEX 01 00:01:00",
        "  TRACK 03 AUDIO", "    TITLE ""Three""", "    INDEX 01 00:02:00"}

    ''' <summary>
    ''' Writes the lines in code page 28591 (Latin-1), each followed by a line break. It returns the
    ''' full path so the result can go straight into Split or into a test's expected message text.
    ''' </summary>
    Private Shared Function WriteCue(ByVal folder As String, ByVal name As String, ByVal ParamArray lines() As String) As String
        Dim f = Path.Combine(folder, name)
        File.WriteAllLines(f, lines, Text.Encoding.GetEncoding(28591))
        Return f
    End Function

    ' Drops the audio file on the list, ticks the options, clicks CUE Split and picks the CUE/chapter file when asked;
    ' returns the list as "file", "  info", "  tags", "    chapter" lines
    Friend Shared Function Split(ByVal audio As String, ByVal cueFile As String, ByVal ParamArray options() As String) As List(Of String)
        ' Closed is emptied before the drop, so assertions on it see only the messages raised by
        ' this call.
        Dim m = MainWindow()
        Closed.Clear()
        ' The drop runs in its own Run before the second one, so the new node is in AudioList by
        ' the time the second Run selects it.
        Run(Sub() DropFiles(m, "AudioList", audio))
        Return Run(Function()
                       Dim list = Field(Of TreeView)(m, "AudioList")
                       ' The first root node is always the one selected. When a test has dropped
                       ' another file earlier, that earlier file is the one split, not the audio
                       ' passed in.
                       list.SelectedNode = list.Nodes(0)
                       For Each b In options
                           Field(Of CheckBox)(m, b).Checked = True
                       Next
                       ' The file-dialog answer is queued before the click, because the dialog
                       ' opens inside the click. With Nothing, no answer is queued, for tests
                       ' where the job stops before a CUE file is asked for.
                       If cueFile IsNot Nothing Then Choose(Field(Of FileDialog)(m, "OpenFileDialog"), cueFile)
                       Click(m, "CUESplit")
                       ' The list is read inside the same Run, right after the click, so it shows
                       ' the result of this split.
                       Return Lines(list)
                   End Function)
    End Function

    ''' <summary>
    ''' Flattens the tree into three indent levels: root nodes as they are, children with two
    ''' spaces, grandchildren with four. Tests filter on these prefixes: four spaces means a chapter
    ''' line, and no leading space means a file path. Nodes deeper than three levels are not
    ''' included.
    ''' </summary>
    Private Shared Function Lines(ByVal list As TreeView) As List(Of String)
        Dim result As New List(Of String)
        For Each n As TreeNode In list.Nodes
            result.Add(n.Text)
            For Each c As TreeNode In n.Nodes
                result.Add("  " & c.Text)
                ' Grandchildren are the chapter nodes under a file's info or tags child.
                result.AddRange(c.Nodes.Cast(Of TreeNode).Select(Function(x) "    " & x.Text))
            Next
        Next
        Return result
    End Function

    ' The program's own clear of the list, and the options unticked
    Friend Shared Sub Reset()
        ' The list is emptied through the program's own Clear button, not by removing nodes
        ' directly.
        Dim m = MainWindow()
        Run(Sub()
                Click(m, "ClearAudioList")
                For Each b In Boxes
                    Field(Of CheckBox)(m, b).Checked = False
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' metaflac writes the tags to standard output ("-"), one NAME=value per line. Turning line
    ''' feeds into spaces gives one string, for example "TITLE=Two ARTIST=Guest ...", that
    ''' Assert.Contains can search.
    ''' </summary>
    Private Shared Function Tags(ByVal flac As String) As String
        Return Tool("metaflac", "--export-tags-to=- """ & flac & """").Replace(vbLf, " ")
    End Function

    ''' <summary>
    ''' Splits the three one-second WAV tracks, then checks the part files, their list lines and
    ''' that the source stays.
    ''' </summary>
    <Fact>
    Public Sub SplitInFilesWritesOneWavPerTrack()
        Dim d = NewFolder()
        Try
            ' A 3-second tone with tracks at 00:00:00, 00:01:00 and 00:02:00 (MM:SS:frames) gives
            ' three parts of exactly one second each.
            Dim result = Split(Tone(Path.Combine(d, "album.wav"), 3), WriteCue(d, "album.cue", AlbumCue), "CheckBoxSplitAudioInFiles")
            For i = 1 To 3
                ' The "00" prefix is hard-coded, which only suits track numbers below 10.
                Dim part = Path.Combine(d, "album.split-00" & i & ".wav")
                ' The duration is compared to two decimal places.
                Assert.Equal(1.0, Seconds(part), 2)
                Assert.Equal(2, Channels(part))
            Next
            ' Each part becomes its own list entry with an info line and a tags line, and no
            ' chapter lines. Track 02 carries its own PERFORMER "Guest". Tracks 01 and 03 take the
            ' album's "Band", and every track takes the year from REM DATE.
            Assert.Equal(New String() {
                Path.Combine(d, "album.split-001.wav"), "  PCM-Microsoft PCM (16bits) | 48000Hz | 1 536 kb/s | 2Ch | Wave", "  00:00:01.000 | Band | Album | 2001 |  |  | One | 01",
                Path.Combine(d, "album.split-002.wav"), "  PCM-Microsoft PCM (16bits) | 48000Hz | 1 536 kb/s | 2Ch | Wave", "  00:00:01.000 | Guest | Album | 2001 |  |  | Two | 02",
                Path.Combine(d, "album.split-003.wav"), "  PCM-Microsoft PCM (16bits) | 48000Hz | 1 536 kb/s | 2Ch | Wave", "  00:00:01.000 | Band | Album | 2001 |  |  | Three | 03"}, result)
            ' The source WAV is kept after splitting.
            Assert.True(File.Exists(Path.Combine(d, "album.wav")))
            ' A normal split shows no message at all.
            Assert.Empty(Closed)
        Finally
            Reset()
        End Try
    End Sub

    ''' <summary>
    ''' An OGG chapter .txt with no options ticked only builds chapter nodes.
    ''' </summary>
    <Fact>
    Public Sub OggChapterFileGivesChapterNodesWithDurations()
        Dim d = NewFolder()
        Try
            ' A blank line between the two chapter entries is part of the input the loader must
            ' accept.
            Dim chapters = WriteCue(d, "album.txt", "CHAPTER01=00:00:00.000", "CHAPTER01NAME=One", "", "CHAPTER02=00:00:01.250", "CHAPTER02NAME=Two")
            Dim result = Split(Tone(Path.Combine(d, "album.wav"), 3), chapters)
            ' Each duration runs to the next chapter start or to the end of the audio. One runs
            ' from 0 to 1.250, giving 1.250 s. Two runs from 1.250 to the 3 s end, giving 1.750 s.
            Assert.Equal(New String() {"    00:00:01.250 | One | 01", "    00:00:01.750 | Two | 02"}, result.Where(Function(l) l.StartsWith("    ")))
            ' Only album.wav and album.txt are in the folder, so loading chapters writes no file.
            Assert.Equal(2, Directory.GetFiles(d).Length)
        Finally
            Reset()
        End Try
    End Sub

    ' Compressed audio goes through mkvmerge (split at the times) and eac3to (each part back to its own format)
    <Fact>
    Public Sub Ac3IsSplitWithMkvmergeAndEac3to()
        Dim d = NewFolder()
        Try
            Dim ac3 = Path.Combine(d, "album.ac3")
            ' ffmpeg makes a 3-second stereo 48 kHz sine, encoded as AC3.
            Tool("ffmpeg", "-v error -f lavfi -i sine=d=3:r=48000 -ac 2 -c:a ac3 """ & ac3 & """")
            Dim result = Split(ac3, WriteCue(d, "album.cue", AlbumCue), "CheckBoxSplitAudioInFiles")
            ' Split parts keep the .ac3 extension, named like the WAV parts.
            Assert.Equal(Enumerable.Range(1, 3).Select(Function(i) Path.Combine(d, "album.split-00" & i & ".ac3")), result.Where(Function(l) Not l.StartsWith(" ")))
            ' Every AC3 info line must still report 48000 Hz.
            Assert.All(result.Where(Function(l) l.StartsWith("  AC3")), Sub(l) Assert.StartsWith("  AC3 | 48000Hz", l))
            ' The duration is the first "|" field of each tags line. A range of 0.9–1.1 s is
            ' accepted here, where WAV parts are checked to two decimals.
            Assert.All(result.Where(Function(l) l.Contains(" | Album | ")), Sub(l) Assert.InRange(TimeSpan.Parse(l.Split("|"c)(0)).TotalSeconds, 0.9, 1.1))
            ' No .mka file is left in the folder after the split.
            Assert.Empty(Directory.GetFiles(d, "*.mka"))
        Finally
            Reset()
        End Try
    End Sub

    ' A FLAC is decoded (eac3to), split as WAV, the parts encoded to FLAC again and tagged from the CUE
    <Fact>
    Public Sub FlacIsSplitIntoTaggedFlacTracks()
        Dim d = NewFolder()
        Try
            Dim result = Split(Tone(Path.Combine(d, "album.flac"), 3), WriteCue(d, "album.cue", AlbumCue), "CheckBoxSplitAudioInFiles")
            ' ToList lets the paths be indexed and searched with Contains below.
            Dim parts = Enumerable.Range(1, 3).Select(Function(i) Path.Combine(d, "album.split-00" & i & ".flac")).ToList()
            Assert.Equal(parts, result.Where(Function(l) Not l.StartsWith(" ")))
            ' parts(1) is track 02.
            Assert.Equal(1.0, Seconds(parts(1)), 2)
            ' Track 02's tags come from the CUE: its title, its own performer as ARTIST, the album
            ' title, and a two-digit TRACKNUMBER.
            Assert.Contains("TITLE=Two", Tags(parts(1)))
            Assert.Contains("ARTIST=Guest", Tags(parts(1)))
            Assert.Contains("ALBUM=Album", Tags(parts(1)))
            Assert.Contains("TRACKNUMBER=02", Tags(parts(1)))
            ' Track 03 has no performer of its own and gets the album's "Band".
            Assert.Contains("ARTIST=Band", Tags(parts(2)))
            ' Once the parts are removed, only the CUE and the source FLAC remain, so nothing else
            ' is left in the folder.
            Assert.Equal({"album.cue", "album.flac"}, Directory.GetFiles(d).Select(Function(f) Path.GetFileName(f)).Where(Function(f) Not parts.Contains(Path.Combine(d, f))).OrderBy(Function(f) f))
        Finally
            Reset()
        End Try
    End Sub

    ' Export To Flac (Re-Tag comes with it): the tag editor's values and a CUE written there end in one tagged FLAC
    <Fact>
    Public Sub ExportToFlacWritesOneFlacWithTheEditedTagsAndChapters()
        Dim d = NewFolder()
        Try
            ' The handler must be registered before Split, because the tag editor opens during the
            ' click. It sets a genre, ticks the editor's CUE box and applies.
            Run(Sub() WhenShown(Of Global.AudioMuxer.AudioTagFiles)(Sub(f)
                                                                         Field(Of TextBox)(f, "TextBoxGenre").Text = "Rock"
                                                                         Field(Of CheckBox)(f, "CheckBoxCUE").Checked = True
                                                                         Field(Of Button)(f, "ButtonApply").PerformClick()
                                                                     End Sub))
            ' Only Export To Flac is ticked; the tag editor still appears, as the handler above
            ' expects.
            Dim result = Split(Tone(Path.Combine(d, "album.wav"), 3), WriteCue(d, "album.cue", AlbumCue), "CheckBoxFlacExport")
            Dim flac = Path.Combine(d, "album.flac")
            ' The list entry becomes the single FLAC, named after the source.
            Assert.Equal(flac, result(0))
            ' result(2) is the tags line: full 3 s duration, album performer, album title, year,
            ' then the genre set in the editor.
            Assert.Equal("  00:00:03.000 | Band | Album | 2001 | Rock | ", result(2))
            Assert.Equal(3.0, Seconds(flac), 2)
            Dim t = Tags(flac)
            Assert.Contains("GENRE=Rock", t)
            ' Track 02's CUE start 00:01:00 becomes the chapter tag 00:00:01.000.
            Assert.Contains("CHAPTER02=00:00:01.000", t)
            Assert.Contains("CHAPTER03NAME=", t)
            ' A CUE named Album.cue must exist next to the FLAC and list a TRACK 02.
            Assert.Contains("TRACK 02", File.ReadAllText(Path.Combine(d, "Album.cue")))
        Finally
            Reset()
        End Try
    End Sub

    ' Re-Tag: closing the tag editor without Apply cancels the split
    <Fact>
    Public Sub ClosingTheTagEditorCancelsTheSplit()
        Dim d = NewFolder()
        Try
            ' Closing the editor without Apply is the cancel path.
            Run(Sub() WhenShown(Of Global.AudioMuxer.AudioTagFiles)(Sub(f) f.Close()))
            Dim result = Split(Tone(Path.Combine(d, "album.wav"), 3), WriteCue(d, "album.cue", AlbumCue), "CheckBoxSplitAudioInFiles", "CheckBoxReTag")
            ' The original WAV is still the first list entry.
            Assert.Equal(Path.Combine(d, "album.wav"), result(0))
            ' No split part is written.
            Assert.False(File.Exists(Path.Combine(d, "album.split-001.wav")))
        Finally
            Reset()
        End Try
    End Sub

    ' Use Current + Re-Tag: the chapters in the list are split; a track without performer of its own gets the album's
    <Fact>
    Public Sub UseCurrentReTagGivesTracksWithoutPerformerTheAlbumArtist()
        Dim d = NewFolder()
        Try
            ' A first pass with no options only loads the CUE's chapters into the list, so Use
            ' Current has something to work on.
            Split(Tone(Path.Combine(d, "album.wav"), 3), WriteCue(d, "album.cue", AlbumCue))
            Dim artists As New List(Of String)
            Run(Sub() WhenShown(Of Global.AudioMuxer.AudioTagFiles)(Sub(f)
                                                                         ' Column 1 of each track row is read as that track's
                                                                         ' artist, before Apply is clicked.
                                                                         For Each r As DataGridViewRow In Field(Of DataGridView)(f, "DataGridViewTracks").Rows
                                                                             artists.Add(CStr(r.Cells(1).Value))
                                                                         Next
                                                                         Field(Of Button)(f, "ButtonApply").PerformClick()
                                                                     End Sub))
            ' The second pass ticks Use Current and Re-Tag directly and queues no file answer,
            ' since the chapters already in the list are used.
            Dim result = Run(Function()
                                 Dim m = MainWindow()
                                 Field(Of CheckBox)(m, "CheckBoxUseCurrentSplit").Checked = True
                                 Field(Of CheckBox)(m, "CheckBoxReTag").Checked = True
                                 Click(m, "CUESplit")
                                 Return Lines(Field(Of TreeView)(m, "AudioList"))
                             End Function)
            ' Tracks 01 and 03 show the album's "Band" in the editor; track 02 keeps "Guest".
            Assert.Equal({"Band", "Guest", "Band"}, artists)
            ' Three parts with three lines each fill indices 0 to 8, so result(8) is track 03's
            ' tags line.
            Assert.Equal("  00:00:01.000 | Band | Album | 2001 |  |  | Three | 03", result(8))
            Assert.Equal(1.0, Seconds(Path.Combine(d, "album.split-003.wav")), 2)
        Finally
            Reset()
        End Try
    End Sub

    ''' <summary>
    ''' Renames the split parts into a "performer - album" folder, using the rename dialog's default
    ''' boxes.
    ''' </summary>
    <Fact>
    Public Sub RenameMovesTheTracksIntoAnAlbumFolder()
        Dim d = NewFolder()
        Try
            ' The rename dialog opens during the split; ButtonRename is clicked with its default
            ' options.
            Run(Sub() WhenShown(Of Global.AudioMuxer.AudioRenameFiles)(Sub(f) Field(Of Button)(f, "ButtonRename").PerformClick()))
            ' Dropping the "Guest" line gives every track the performer "Band", so one folder,
            ' "Band - Album", is expected.
            Dim result = Split(Tone(Path.Combine(d, "album.wav"), 3), WriteCue(d, "album.cue", AlbumCue.Where(Function(l) Not l.Contains("Guest")).ToArray()), "CheckBoxRenameFiles")
            Dim folder = Path.Combine(d, "Band - Album")
            ' Parts are renamed as "NN - Title.wav".
            Assert.Equal({"01 - One.wav", "02 - Two.wav", "03 - Three.wav"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
            ' result(3) is the second part's path line. GetFullPath normalizes the path before
            ' comparing.
            Assert.Equal(Path.Combine(folder, "02 - Two.wav"), Path.GetFullPath(result(3)))
            ' No file with the split-NNN name remains next to the source.
            Assert.Empty(Directory.GetFiles(d, "*.split-*"))
        Finally
            Reset()
        End Try
    End Sub

    ' A rename mask giving the file its own name must leave the audio in place (and say it was not renamed)
    <Fact>
    Public Sub RenameToTheSameNameKeepsTheAudio()
        Dim d = NewFolder()
        Try
            ' Only the file-name box stays ticked, so the mask produces the file's current name.
            Run(Sub() WhenShown(Of Global.AudioMuxer.AudioRenameFiles)(Sub(f)
                                                                            Field(Of CheckBox)(f, "CheckBoxCreateFolder").Checked = False
                                                                            Field(Of CheckBox)(f, "CheckBoxTrackNumber").Checked = False
                                                                            Field(Of CheckBox)(f, "CheckBoxTitle").Checked = False
                                                                            Field(Of CheckBox)(f, "CheckBoxFilename").Checked = True
                                                                            Field(Of Button)(f, "ButtonRename").PerformClick()
                                                                        End Sub))
            Dim report As String = Nothing
            ' The error dialog's text is captured before it is closed, so the assertion below can
            ' read it.
            Run(Sub() WhenShown(Of Global.AudioMuxer.DialogErrorMessage)(Sub(f)
                                                                              report = Field(Of Control)(f, "TextBoxError").Text
                                                                              f.Close()
                                                                          End Sub))
            ' One track starting at 0 covers the whole file, so the single part gets the source's
            ' own name.
            Dim oneTrack = WriteCue(d, "album.cue", "TITLE ""Album""", "FILE ""album.wav"" WAVE", "  TRACK 01 AUDIO", "    TITLE ""One""", "    INDEX 01 00:00:00")
            Split(Tone(Path.Combine(d, "album.wav"), 3), oneTrack, "CheckBoxRenameFiles")
            ' The source still lasts the full 3 s, so it was neither overwritten nor moved away.
            Assert.Equal(3.0, Seconds(Path.Combine(d, "album.wav")), 2)
            Assert.Contains("not renamed", report)
        Finally
            ' The shared flag is set back to True after the rename dialog's boxes were changed.
            Global.AudioMuxer.AudioRenameFiles.bFirstLoad = True
            Reset()
        End Try
    End Sub

    ' The CUE and chapter file rules: a file breaking one is refused with its reason and leaves no chapters
    <Theory>
    <InlineData("album.cue", "TITLE ""A""|TRACK 01 AUDIO|INDEX 01 00:00:00|TRACK 03 AUDIO|INDEX 01 00:01:00", """TRACK 02"" not found")>
    <InlineData("album.cue", "TRACK 01 AUDIO|INDEX 01 00:00:10", """INDEX 00 00:00:00 or INDEX 01 00:00:00"" not found for the first track")>
    <InlineData("album.cue", "TRACK 01 AUDIO|INDEX 01 0:00", "Chapter point ""0:00"" not in the format MM:SS:ss or MMM:SS:ss")>
    <InlineData("album.cue", "TRACK 01 AUDIO|INDEX 01 00:00:00|TRACK 02 AUDIO|INDEX 01 00:61:00", "Chapter point ""00:00:61.000"" not in a valid time format")>
    <InlineData("album.txt", "CHAPTER01=00:00:01.000|CHAPTER01NAME=One", """CHAPTER01=00:00:00.000"" not found as the first line")>
    <InlineData("album.txt", "CHAPTER01=00:00:00.000|CHAPTER01NAME=One|CHAPTER03=00:00:01.000|CHAPTER03NAME=Three", """CHAPTER02="" not found")>
    <InlineData("album.txt", "CHAPTER01=00:00:00.000|CHAPTER02=00:00:01.000", """CHAPTER01NAME="" not found")>
    <InlineData("album.txt", "CHAPTER01=0:00:00", "Chapter point ""0:00:00"" not in the format HH:MM:SS.sss")>
    <InlineData("album.txt", "CHAPTER01=00:00:00.000|CHAPTER01NAME=One|CHAPTER02=00:00:01.000|CHAPTER02NAME=Two|CHAPTER03=00:00:70.000", "Chapter point ""00:00:70.000"" not in a valid time format")>
    Public Sub BrokenCueOrChapterFileIsRefused(ByVal name As String, ByVal content As String, ByVal reason As String)
        Dim d = NewFolder()
        Try
            ' Pipes in the test data separate the lines of the file.
            Dim cueFile = WriteCue(d, name, content.Split("|"c))
            Dim result = Split(Tone(Path.Combine(d, "album.wav"), 2), cueFile, "CheckBoxSplitAudioInFiles")
            ' Exactly one message is shown: the file's full path, "not loaded:", a CRLF, then the
            ' reason.
            Assert.Equal({"Error Message: """ & cueFile & """ not loaded: " & vbCrLf & reason}, Closed)
            Assert.DoesNotContain(result, Function(l) l.StartsWith("    "))
            ' Only the WAV and the refused file are in the folder, so Split In Files wrote
            ' nothing.
            Assert.Equal(2, Directory.GetFiles(d).Length)
        Finally
            Reset()
        End Try
    End Sub

    ' Entries of no length and entries after the end of the audio are dropped, each with a notice
    <Fact>
    Public Sub EmptyAndTooLateEntriesAreDropped()
        Dim d = NewFolder()
        Try
            ' Entries start at 0, 1, 4 and 5 s against 3 s of audio.
            Dim cueFile = WriteCue(d, "album.cue", "TRACK 01 AUDIO", "TITLE ""One""", "INDEX 01 00:00:00", "TRACK 02 AUDIO", "TITLE ""Two""", "INDEX 01 00:01:00",
                                   "TRACK 03 AUDIO", "TITLE ""Three""", "INDEX 01 00:04:00", "TRACK 04 AUDIO", "TITLE ""Four""", "INDEX 01 00:05:00")
            Dim result = Split(Tone(Path.Combine(d, "album.wav"), 3), cueFile)
            ' One runs 0–1 s. Two runs from 1 s to the 3 s end, giving 2 s. Of the two entries
            ' past the end, one is reported as zero-length and one as beyond the audio.
            Assert.Equal({"    00:00:01.000 | One | 01", "    00:00:02.000 | Two | 02"}, result.Where(Function(l) l.StartsWith("    ")))
            Assert.Equal({"Warning: 1 CUE entry deleted with a 0 duration.", "Warning: 1 CUE entry deleted beyond the duration of the audio file."}, Closed)
        Finally
            Reset()
        End Try
    End Sub

    ' Re-Tag reads the CUE first: a CUE with tracks out of order stops the job before the tag editor
    <Fact>
    Public Sub ReTagWithTracksOutOfOrderStopsBeforeTheTagEditor()
        Dim d = NewFolder()
        Dim editor = False
        ' The timer checks every 100 ms for an open tag editor, notes it and closes it, so an
        ' editor that wrongly appears cannot block the test.
        Dim closer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each f In Application.OpenForms.OfType(Of Global.AudioMuxer.AudioTagFiles)().ToList()
                                        editor = True
                                        f.Close()
                                    Next
                                End Sub
        Try
            ' The timer is started inside Run, as it must tick on the thread that runs the forms.
            Run(Sub() closer.Start())
            ' TRACK 02 is missing, which the CUE rules refuse.
            Dim cueFile = WriteCue(d, "album.cue", "TRACK 01 AUDIO", "INDEX 01 00:00:00", "TRACK 03 AUDIO", "INDEX 01 00:01:00")
            Dim result = Split(Tone(Path.Combine(d, "album.wav"), 2), cueFile, "CheckBoxReTag")
            Assert.False(editor)
            Assert.DoesNotContain(result, Function(l) l.StartsWith("    "))
            ' The shared tag text stays empty because the editor was never reached.
            Assert.Equal("", Global.AudioMuxer.AudioMuxer.glbTagTracks)
        Finally
            ' The timer is disposed inside Run, on the same thread that started it.
            Run(Sub() closer.Dispose())
            Reset()
        End Try
    End Sub

    ' Use Current on a file without chapters says so and asks for a CUE file instead
    <Fact>
    Public Sub UseCurrentWithoutChaptersFallsBackToACueFile()
        Dim d = NewFolder()
        Try
            ' Take(11) keeps the header and tracks 01 and 02, at 0 and 1 s. With the 2 s tone,
            ' this gives two one-second parts.
            Dim result = Split(Tone(Path.Combine(d, "album.wav"), 2), WriteCue(d, "album.cue", AlbumCue.Take(11).ToArray()), "CheckBoxUseCurrentSplit")
            ' The warning comes first; then the file dialog opens and is answered with the queued
            ' CUE.
            Assert.Equal({"Warning: No current CUE list found for selected audio track." & vbCrLf & vbCrLf & "Switching to splitting with a CUE file method."}, Closed)
            Assert.Equal({Path.Combine(d, "album.split-001.wav"), Path.Combine(d, "album.split-002.wav")}, result.Where(Function(l) Not l.StartsWith(" ")))
        Finally
            Reset()
        End Try
    End Sub

    ' Export To Flac of a format sox cannot read: it is decoded to a temporary WAV first (eac3to), after a question
    <Fact>
    Public Sub ExportToFlacOfAc3GoesThroughATemporaryWav()
        Dim d = NewFolder()
        ' Yes answers the conversion question, and the Finally block puts OK back.
        Answer = DialogResult.Yes
        Try
            ' The tag editor is applied unchanged.
            Run(Sub() WhenShown(Of Global.AudioMuxer.AudioTagFiles)(Sub(f) Field(Of Button)(f, "ButtonApply").PerformClick()))
            Dim ac3 = Path.Combine(d, "album.ac3")
            Tool("ffmpeg", "-v error -f lavfi -i sine=d=2:r=48000 -ac 2 -c:a ac3 """ & ac3 & """")
            Dim result = Split(ac3, WriteCue(d, "album.cue", AlbumCue.Take(11).ToArray()), "CheckBoxFlacExport", "CheckBoxSplitAudioInFiles")
            ' Part names come from the temporary "album.ac3.tmp" name, not from the source name.
            Dim parts = {Path.Combine(d, "album.ac3.tmp.split-001.flac"), Path.Combine(d, "album.ac3.tmp.split-002.flac")}
            Assert.Equal(parts, result.Where(Function(l) Not l.StartsWith(" ")))
            ' A range of 0.95–1.05 s is allowed for the part's length.
            Assert.InRange(Seconds(parts(1)), 0.95, 1.05)
            ' Tags still come from the CUE: track 02 gets "Guest".
            Assert.Contains("ARTIST=Guest", Tags(parts(1)))
            Assert.Single(Closed)
            Assert.Contains("cannot be converted directly to Flac", Closed(0))
            ' Four files is a count already made up by the AC3, the CUE and the two FLAC parts.
            Assert.Equal(4, Directory.GetFiles(d).Length)
        Finally
            Answer = DialogResult.OK
            Reset()
        End Try
    End Sub

    ' Export To Flac keeps only the selected file in the list: answering No leaves everything as it was
    <Fact>
    Public Sub ExportToFlacWithMoreFilesInTheListAsksFirst()
        Dim d = NewFolder()
        ' No declines the question about the other file in the list.
        Answer = DialogResult.No
        Try
            Dim m = MainWindow()
            ' first.wav is dropped before Split adds second.wav, so Nodes(0), the one Split
            ' selects, is first.wav.
            Run(Sub() DropFiles(m, "AudioList", Tone(Path.Combine(d, "first.wav"), 1)))
            ' No CUE answer is queued, because the job stops at the question.
            Dim result = Split(Tone(Path.Combine(d, "second.wav"), 1), Nothing, "CheckBoxFlacExport")
            ' Both files stay in the list, in drop order.
            Assert.Equal({Path.Combine(d, "first.wav"), Path.Combine(d, "second.wav")}, result.Where(Function(l) Not l.StartsWith(" ")))
            Assert.Single(Closed)
            Assert.StartsWith("Warning: Since the ""Export to Flac"" Option has been selected only 1 audio file can be present in the list", Closed(0))
            Assert.Empty(Directory.GetFiles(d, "*.flac"))
        Finally
            Answer = DialogResult.OK
            Reset()
        End Try
    End Sub

    ''' <summary>
    ''' With an empty list, CUE Split only warns.
    ''' </summary>
    <Fact>
    Public Sub NothingSelectedAsksForATrack()
        ' Reset runs first because this test has no Finally, and it empties the list so no node
        ' can be selected.
        Reset()
        Dim m = MainWindow()
        ' Closed is emptied after Reset, so only the click's message is counted.
        Closed.Clear()
        Run(Sub() Click(m, "CUESplit"))
        Assert.Equal({"Warning: Please select first an audio track from the list to split with a CUE File."}, Closed)
    End Sub

End Class

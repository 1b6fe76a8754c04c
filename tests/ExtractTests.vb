' Extract audio from Blu-ray (Tools > Extract Audio From Blu-ray, AudioBD), from DVD-Video (AudioDVDV) and
' from MKV/MKA (AudioMKV): the source listed through eac3to, the chosen track extracted and added to the main list;
' then the rules they rest on (the eac3to stream list, input forms, options, wrong input refused, nothing chosen).
Public Class ExtractTests

#Region "Helpers"
    ' Opens the tool from the Tools menu with the main list empty, runs the steps in it, closes it; then empties the
    ' main list again
    Private Shared Sub InTool(Of TForm As Form)(ByVal menu As String, ByVal steps As Action(Of TForm))
        Dim m = MainWindow()
        Dim failure As Exception = Nothing
        Run(Sub() Click(m, "ClearAudioList"))
        Closed.Clear()
        Try
            Run(Sub()
                    WhenShown(Of TForm)(Sub(f)
                                            Try
                                                steps(f)
                                            Catch ex As Exception
                                                failure = ex
                                            Finally
                                                Click(f, "Cancel_Button")
                                            End Try
                                        End Sub)
                    Click(m, menu)
                End Sub)
            If failure IsNot Nothing Then Throw New Exception("In the tool: " & failure.Message, failure)
        Finally
            Run(Sub() Click(m, "ClearAudioList"))
            Answer = DialogResult.OK
        End Try
    End Sub

    ' Select Audio of the tool, its file dialog answered with the file
    Private Shared Sub SelectSource(ByVal f As Form, ByVal file As String)
        Choose(Field(Of FileDialog)(f, "GetAudioDialog"), file)
        Click(f, "SelectAudio")
    End Sub

    ' The tool's tree as "node", "  child" lines
    Private Shared Function Lines(ByVal f As Form) As List(Of String)
        Dim l As New List(Of String)
        For Each n As TreeNode In Field(Of TreeView)(f, "TreeViewAudio").Nodes
            l.Add(n.Text)
            l.AddRange(n.Nodes.Cast(Of TreeNode).Select(Function(c) "  " & c.Text))
        Next
        Return l
    End Function

    ' Selects the track whose text starts with the given text, answers the save dialog with the file and presses
    ' Extract; the status message that ends a good extraction is closed. Returns the main list as "file", "  line",
    ' "    chapter" lines
    Private Shared Function Extract(ByVal f As Form, ByVal track As String, ByVal target As String) As List(Of String)
        Dim tree = Field(Of TreeView)(f, "TreeViewAudio")
        tree.SelectedNode = tree.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text.StartsWith(track))
        Choose(Field(Of FileDialog)(f, "SaveFileDialog"), target)
        WhenShown(Of StatusMessage)(Sub(s) s.Close())
        Click(f, "ButtonExtract")
        Dim l As New List(Of String)
        For Each n As TreeNode In Field(Of TreeView)(MainWindow(), "AudioList").Nodes
            l.Add(n.Text)
            For Each c As TreeNode In n.Nodes
                l.Add("  " & c.Text)
                l.AddRange(c.Nodes.Cast(Of TreeNode).Select(Function(x) "    " & x.Text))
            Next
        Next
        Return l
    End Function

    ' The chapter titles of the main list's lines
    Private Shared Function Chapters(ByVal main As List(Of String)) As String()
        Return main.Where(Function(l) l.StartsWith("    ")).Select(Function(l) l.Split("|"c)(1).Trim()).ToArray()
    End Function

    ' codec, channels, sample rate of the first audio stream and the length in seconds, as ffprobe reads them
    Private Shared Function Probe(ByVal file As String) As String
        Return Tool("ffprobe", "-v error -select_streams a:0 -show_entries stream=codec_name,channels,sample_rate -of csv=p=0 """ & file & """").Trim()
    End Function

    Private Shared Function Length(ByVal file As String) As Double
        Return Double.Parse(Tool("ffprobe", "-v error -show_entries format=duration -of csv=p=0 """ & file & """").Trim(), Globalization.CultureInfo.InvariantCulture)
    End Function

    ' 2 seconds of 5.1 AC3 and of stereo WAV
    Private Shared Sub MakeTracks(ByVal d As String)
        Tone(Path.Combine(d, "t2.wav"), 2, 2)
        Tool("ffmpeg", "-v error -y -i """ & Tone(Path.Combine(d, "t6.wav"), 2, 6) & """ -c:a ac3 -b:a 448k """ & Path.Combine(d, "a.ac3") & """")
    End Sub

    ' An MKV with a 5.1 AC3 track (English), a stereo FLAC track (German), a stereo Vorbis track and chapters One (0 s)
    ' and Two (1 s), 2 seconds long
    Private Shared Function MakeMkv(ByVal d As String) As String
        MakeTracks(d)
        Tool("ffmpeg", "-v error -y -i """ & Path.Combine(d, "t2.wav") & """ -c:a flac """ & Path.Combine(d, "b.flac") & """")
        Tool("ffmpeg", "-v error -y -i """ & Path.Combine(d, "t2.wav") & """ -c:a libvorbis """ & Path.Combine(d, "c.ogg") & """")
        File.WriteAllLines(Path.Combine(d, "ch.txt"), {"CHAPTER01=00:00:00.000", "CHAPTER01NAME=One", "CHAPTER02=00:00:01.000", "CHAPTER02NAME=Two"})
        Dim mkv = Path.Combine(d, "in.mkv")
        Tool("mkvmerge", "-q -o """ & mkv & """ --chapters """ & Path.Combine(d, "ch.txt") & """ --language 0:eng """ & Path.Combine(d, "a.ac3") &
             """ --language 0:ger """ & Path.Combine(d, "b.flac") & """ """ & Path.Combine(d, "c.ogg") & """")
        Return mkv
    End Function

    ' A Blu-ray folder made by the tsMuxeR stand-in: MPEG-2 video, a 5.1 AC3 track, a stereo LPCM track, chapters at 0
    ' and 1 second, 2 seconds long; returns its BDMV\index.bdmv
    Private Shared Function MakeBluray(ByVal d As String) As String
        MakeTracks(d)
        Dim m2v = Path.Combine(d, "v.m2v"), meta = Path.Combine(d, "bd.meta")
        Tool("ffmpeg", "-v error -y -f lavfi -i color=c=blue:s=720x576:r=25 -t 2 -c:v mpeg2video """ & m2v & """")
        File.WriteAllLines(meta, {"MUXOPT --blu-ray --custom-chapters=00:00:00.000;00:00:01.000", "V_MPEG-2, """ & m2v & """",
                                  "A_AC3, """ & Path.Combine(d, "a.ac3") & """", "A_LPCM, """ & Path.Combine(d, "t2.wav") & """"})
        Tool("mono", """" & Path.Combine(AppData, "Muxing", "tsMuxeR.exe") & """ """ & meta & """ """ & Path.Combine(d, "BD") & """")
        Return Path.Combine(d, "BD", "BDMV", "index.bdmv")
    End Function

    ' A DVD-Video folder (ffmpeg -target pal-dvd, dvdauthor): a 5.1 AC3 track and a stereo MP2 track, 2 seconds long;
    ' returns its VIDEO_TS folder
    Private Shared Function MakeDvd(ByVal d As String) As String
        MakeTracks(d)
        Dim mpg = Path.Combine(d, "dvd.mpg"), dvd = Path.Combine(d, "DVD")
        Tool("ffmpeg", "-v error -y -f lavfi -i color=c=red:s=720x576:r=25 -i """ & Path.Combine(d, "t6.wav") & """ -i """ & Path.Combine(d, "t2.wav") &
             """ -t 2 -map 0:v -map 1:a -map 2:a -target pal-dvd -c:a:0 ac3 -b:a:0 448k -c:a:1 mp2 -b:a:1 192k """ & mpg & """")
        Tool("sh", "-c ""VIDEO_FORMAT=PAL dvdauthor -o '" & dvd & "' -t '" & mpg & "' && VIDEO_FORMAT=PAL dvdauthor -o '" & dvd & "' -T"" 2>/dev/null")
        Return Path.Combine(dvd, "VIDEO_TS")
    End Function
#End Region

#Region "Blu-ray"
    ' index.bdmv chosen: its one playlist is listed with the chapters and the audio tracks (not the video); the AC3
    ' track is extracted with the playlist's chapters into the main list
    <Fact>
    Public Sub BlurayAudioTrackIsExtractedWithThePlaylistChapters()
        Dim d = NewFolder()
        Dim index = MakeBluray(d)
        Dim target = Path.Combine(d, "Output.ac3")
        Dim listed As New List(Of String), main As New List(Of String)
        InTool(Of AudioBD)("ExtractAudioFromBlurayToolStripMenuItem", Sub(f)
                                                                          SelectSource(f, index)
                                                                          listed = Lines(f)
                                                                          main = Extract(f, "3: AC3", target)
                                                                      End Sub)
        Assert.Equal("1) 00000.mpls, 00000.m2ts, 0:00:02", listed(0))
        Assert.Equal({"  1: Chapters, 2 chapters", "  3: AC3", "  4: RAW/PCM"}, listed.Skip(1).Select(Function(l) If(l.Contains("Chapters"), l, l.Split(","c)(0))))
        Assert.Equal("ac3,48000,6", Probe(target))
        Assert.Equal(2.0, Length(target), 1)
        Assert.Contains("CHAPTER02=00:00:01.000", File.ReadAllText(target & ".chapters.txt"))
        Assert.Equal(target, main(0))
        Assert.Equal({"Chapter 01", "Chapter 02"}, Chapters(main))
        Assert.Empty(Closed)
    End Sub

    ' A playlist chosen instead of index.bdmv; the PCM track exported to FLAC (eac3to's WAV, then the FLAC encoder),
    ' the WAV removed; "SPDIF Wav", which only AC3 and DTS can take, is ignored with a warning
    <Fact>
    Public Sub BlurayPlaylistPcmTrackIsExportedAsFlac()
        Dim d = NewFolder()
        Dim mpls = Path.Combine(Path.GetDirectoryName(MakeBluray(d)), "PLAYLIST", "00000.mpls")
        Dim target = Path.Combine(d, "Output.flac")
        Dim main As New List(Of String)
        InTool(Of AudioBD)("ExtractAudioFromBlurayToolStripMenuItem", Sub(f)
                                                                          SelectSource(f, mpls)
                                                                          Field(Of CheckBox)(f, "CheckBoxFlacExport").Checked = True
                                                                          Field(Of CheckBox)(f, "CheckBoxReTag").Checked = False
                                                                          Field(Of CheckBox)(f, "CheckBoxSPDIF").Checked = True
                                                                          main = Extract(f, "4: RAW/PCM", target)
                                                                      End Sub)
        Assert.Equal("flac,48000,2", Probe(target))
        Assert.Equal(2.0, Seconds(target), 2)
        Assert.False(File.Exists(Path.Combine(d, "Output.wav")))
        Assert.Equal(target, main(0))
        Assert.Equal({"Warning: Extraction as SPDIF Wav is only applicable on AC3 or DTS (Core) streams." & vbCrLf & "This option will therefore be ignored."}, Closed)
    End Sub

    ' eac3to's stream lines as the real eac3to writes them: which are audio, and the file type each is extracted to
    ' (core: the DTS core / AC3 of a DTS-HD or TrueHD track)
    <Theory>
    <InlineData("3: DTS Master Audio, English, 5.1 channels, 24 bits, 48kHz", False, ".dtshd")>
    <InlineData("3: DTS Master Audio, English, 5.1 channels, 24 bits, 48kHz", True, ".dts")>
    <InlineData("4: DTS Hi-Res, Spanish, 7.1 channels, 2046kbps, 48kHz", False, ".dtshd")>
    <InlineData("4: DTS, French, 5.1 channels, 768kbps, 48kHz", False, ".dts")>
    <InlineData("3: TrueHD/AC3 (Atmos), English, 7.1 channels, 48kHz", False, ".thd+ac3")>
    <InlineData("3: TrueHD/AC3 (Atmos), English, 7.1 channels, 48kHz", True, ".ac3")>
    <InlineData("3: TrueHD, English, 5.1 channels, 48kHz", False, ".thd")>
    <InlineData("5: AC3 Surround, English, 2.0 channels, 192kbps, 48kHz, dialnorm: -27dB", False, ".ac3")>
    <InlineData("4: E-AC3, English, 7.1 channels, 1536kbps, 48kHz", False, ".eac3")>
    <InlineData("4: RAW/PCM, Japanese, 2.0 channels, 24 bits, 48kHz", False, ".wav")>
    <InlineData("2: h264/AVC, 1080p24 /1.001 (16:9)", False, "")>
    <InlineData("6: Subtitle (PGS), English", False, "")>
    Public Sub BlurayStreamLineGivesItsFileType(ByVal line As String, ByVal core As Boolean, ByVal extension As String)
        Assert.Equal(extension, Run(Function()
                                        Using f As New AudioBD
                                            Return CStr(CallPrivate(f, "StreamExtension", line, core))
                                        End Using
                                    End Function))
    End Sub

    ' index.bdmv of a folder without playlists or clips: eac3to's error, an error message, nothing listed
    <Fact>
    Public Sub BlurayFolderWithoutTitlesIsRefused()
        Dim d = NewFolder()
        Dim index = Path.Combine(d, "BDMV", "index.bdmv")
        Directory.CreateDirectory(Path.GetDirectoryName(index))
        File.WriteAllText(index, "INDX0200")
        Dim listed As New List(Of String)
        InTool(Of AudioBD)("ExtractAudioFromBlurayToolStripMenuItem", Sub(f)
                                                                          SelectSource(f, index)
                                                                          listed = Lines(f)
                                                                      End Sub)
        Assert.Empty(listed)
        Assert.Equal({"Error message: An Error has occurred when parsing """ & Path.Combine(d, "BDMV") & """."}, Closed)
    End Sub

    ' Extract with the chapters or the playlist selected: the user is asked for an audio track, nothing is written
    <Fact>
    Public Sub BlurayExtractNeedsAnAudioTrack()
        Dim d = NewFolder()
        Dim index = MakeBluray(d)
        InTool(Of AudioBD)("ExtractAudioFromBlurayToolStripMenuItem", Sub(f)
                                                                          SelectSource(f, index)
                                                                          Dim tree = Field(Of TreeView)(f, "TreeViewAudio")
                                                                          tree.SelectedNode = tree.Nodes(0).Nodes(0)
                                                                          Click(f, "ButtonExtract")
                                                                          tree.SelectedNode = tree.Nodes(0)
                                                                          Click(f, "ButtonExtract")
                                                                      End Sub)
        Assert.Equal(2, Closed.Where(Function(c) c.EndsWith(": Please select first an audio track from the list.")).Count())
        Assert.Empty(Directory.GetFiles(d, "Output*"))
    End Sub
#End Region

#Region "DVD-Video"
    ' VIDEO_TS.IFO chosen: its one title set is listed with the audio tracks; the MP2 track is extracted into the main list
    <Fact>
    Public Sub DvdAudioTrackIsExtractedIntoTheMainList()
        Dim d = NewFolder()
        Dim videoTs = MakeDvd(d)
        Dim target = Path.Combine(d, "Output.mp2")
        Dim listed As New List(Of String), main As New List(Of String)
        InTool(Of AudioDVDV)("ExtractAudioFromDVDVToolStripMenuItem", Sub(f)
                                                                          SelectSource(f, Path.Combine(videoTs, "VIDEO_TS.IFO"))
                                                                          listed = Lines(f)
                                                                          main = Extract(f, "3: MP2", target)
                                                                      End Sub)
        Assert.Equal({"VTS_01: VTS_01_1.VOB", "  2: AC3", "  3: MP2"}, listed.Select(Function(l) l.Split(","c)(0)))
        Assert.Equal("mp2,48000,2", Probe(target))
        Assert.Equal(2.0, Length(target), 1)
        Assert.Equal(target, main(0))
        Assert.Empty(Closed)
    End Sub

    ' Two title sets, the first in two VOBs: VIDEO_TS.IFO lists both and no streams yet; a double-click lists the
    ' streams of the first (its VOBs read as one), whose AC3 track becomes a SPDIF WAV of both VOBs' length; the IFO
    ' of the second title set lists only that one
    <Fact>
    Public Sub DvdTitleSetsAreListedByIfoAndTheirVobsJoined()
        Dim d = NewFolder()
        Dim videoTs = MakeDvd(d)
        File.Copy(Path.Combine(videoTs, "VTS_01_1.VOB"), Path.Combine(videoTs, "VTS_01_2.VOB"))
        File.Copy(Path.Combine(videoTs, "VTS_01_1.VOB"), Path.Combine(videoTs, "VTS_02_1.VOB"))
        File.Copy(Path.Combine(videoTs, "VTS_01_0.IFO"), Path.Combine(videoTs, "VTS_02_0.IFO"))
        Dim target = Path.Combine(d, "Output.wav")
        Dim first As New List(Of String), streams As New List(Of String), second As New List(Of String), main As New List(Of String)
        InTool(Of AudioDVDV)("ExtractAudioFromDVDVToolStripMenuItem", Sub(f)
                                                                          Dim tree = Field(Of TreeView)(f, "TreeViewAudio")
                                                                          SelectSource(f, Path.Combine(videoTs, "VIDEO_TS.IFO"))
                                                                          first = Lines(f)
                                                                          tree.SelectedNode = tree.Nodes(0)
                                                                          CallPrivate(f, "TreeViewAudio_DoubleClick", tree, EventArgs.Empty)
                                                                          streams = Lines(f)
                                                                          Field(Of CheckBox)(f, "CheckBoxSPDIF").Checked = True
                                                                          main = Extract(f, "2: AC3", target)
                                                                          SelectSource(f, Path.Combine(videoTs, "VTS_02_0.IFO"))
                                                                          second = Lines(f)
                                                                      End Sub)
        Assert.Equal({"VTS_01: VTS_01_1.VOB+VTS_01_2.VOB", "VTS_02: VTS_02_1.VOB"}, first)
        Assert.Equal({"VTS_01: VTS_01_1.VOB+VTS_01_2.VOB", "  2: AC3", "  3: MP2", "VTS_02: VTS_02_1.VOB"}, streams.Select(Function(l) l.Split(","c)(0)))
        Assert.Equal({"VTS_02: VTS_02_1.VOB", "  2: AC3", "  3: MP2"}, second.Select(Function(l) l.Split(","c)(0)))
        Assert.Equal({2, 16}, {Channels(target), CInt(Tool("soxi", "-b """ & target & """").Trim())})
        Assert.Equal("ac3,48000,6", Probe(target))
        Assert.Equal(4.0, Seconds(target), 1)
        Assert.False(File.Exists(Path.Combine(d, "Output.ac3")))
        Assert.Equal(target, main(0))
        Assert.Empty(Closed)
    End Sub

    ' An IFO in a folder without title set VOBs: a message, nothing listed
    <Fact>
    Public Sub DvdFolderWithoutTitleSetsIsRefused()
        Dim d = NewFolder()
        File.WriteAllText(Path.Combine(d, "VIDEO_TS.IFO"), "DVDVIDEO-VMG")
        Dim listed As New List(Of String)
        InTool(Of AudioDVDV)("ExtractAudioFromDVDVToolStripMenuItem", Sub(f)
                                                                          SelectSource(f, Path.Combine(d, "VIDEO_TS.IFO"))
                                                                          listed = Lines(f)
                                                                      End Sub)
        Assert.Empty(listed)
        Assert.Equal({"Error message: No DVD-Video title sets (VTS_nn_n.VOB) found in """ & d & """."}, Closed)
    End Sub
#End Region

#Region "MKV"
    ' An MKV dropped on the list: its tracks and chapter count listed; the AC3 track extracted by eac3to with the
    ' file's chapters into the main list
    <Fact>
    Public Sub MkvTrackIsExtractedWithItsChaptersIntoTheMainList()
        Dim d = NewFolder()
        Dim mkv = MakeMkv(d)
        Dim target = Path.Combine(d, "Output.ac3")
        Dim listed As New List(Of String), main As New List(Of String)
        InTool(Of AudioMKV)("ExtractAudioFromMKVToolStripMenuItem", Sub(f)
                                                                         DropFiles(f, "TreeViewAudio", mkv)
                                                                         listed = Lines(f)
                                                                         main = Extract(f, "1: AC3", target)
                                                                     End Sub)
        Assert.StartsWith("MKV, 3 audio tracks", listed(0))
        Assert.EndsWith("(2 chapters)", listed(0))
        Assert.Equal({"  1: AC3", "  2: FLAC", "  3: Vorbis"}, listed.Skip(1).Select(Function(l) l.Split(","c)(0)))
        Assert.Equal("ac3,48000,6", Probe(target))
        Assert.Equal(2.0, Length(target), 1)
        Assert.Equal(target, main(0))
        Assert.Equal({"One", "Two"}, Chapters(main))
        Assert.Empty(Closed)
    End Sub

    ' The AC3 track with "SPDIF Wav": eac3to's AC3, then the SPDIF WAV in its place
    <Fact>
    Public Sub MkvAc3TrackIsExtractedAsSpdifWav()
        Dim d = NewFolder()
        Dim mkv = MakeMkv(d)
        Dim target = Path.Combine(d, "Output.wav")
        Dim main As New List(Of String)
        InTool(Of AudioMKV)("ExtractAudioFromMKVToolStripMenuItem", Sub(f)
                                                                         DropFiles(f, "TreeViewAudio", mkv)
                                                                         Field(Of CheckBox)(f, "CheckBoxSPDIF").Checked = True
                                                                         main = Extract(f, "1: AC3", target)
                                                                     End Sub)
        Assert.Equal(2, Channels(target))
        Assert.Equal("ac3,48000,6", Probe(target))
        Assert.Equal(2.0, Seconds(target), 1)
        Assert.False(File.Exists(Path.Combine(d, "Output.ac3")))
        Assert.Equal(target, main(0))
        Assert.Empty(Closed)
    End Sub

    ' The Vorbis track with "Export To Flac": mkvextract's OGG, decoded to WAV, then the FLAC encoder
    <Fact>
    Public Sub MkvVorbisTrackIsExtractedByMkvextractAndExportedAsFlac()
        Dim d = NewFolder()
        Dim mkv = MakeMkv(d)
        Dim target = Path.Combine(d, "Output.flac")
        Dim main As New List(Of String)
        InTool(Of AudioMKV)("ExtractAudioFromMKVToolStripMenuItem", Sub(f)
                                                                         DropFiles(f, "TreeViewAudio", mkv)
                                                                         Field(Of CheckBox)(f, "CheckBoxFlacExport").Checked = True
                                                                         Field(Of CheckBox)(f, "CheckBoxReTag").Checked = False
                                                                         main = Extract(f, "3: Vorbis", target)
                                                                     End Sub)
        Assert.Equal("flac,48000,2", Probe(target))
        Assert.Equal(2.0, Seconds(target), 2)
        Assert.False(File.Exists(Path.Combine(d, "Output.wav")))
        Assert.Equal(target, main(0))
        Assert.Equal({"One", "Two"}, Chapters(main))
        Assert.Empty(Closed)
    End Sub

    ' Only .mkv/.mka are taken when dropped; a .mkv that is no Matroska file: a message, nothing listed
    <Fact>
    Public Sub NonMatroskaInputIsRefused()
        Dim d = NewFolder()
        Dim wav = Tone(Path.Combine(d, "a.wav"), 1)
        Dim bad = Path.Combine(d, "bad.mkv")
        File.WriteAllText(bad, "no matroska")
        Dim effect = DragDropEffects.All
        Dim listed As New List(Of String)
        InTool(Of AudioMKV)("ExtractAudioFromMKVToolStripMenuItem", Sub(f)
                                                                         Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, {wav}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
                                                                         CallPrivate(f, "TreeViewAudio_DragEnter", f, e)
                                                                         effect = e.Effect
                                                                         DropFiles(f, "TreeViewAudio", bad)
                                                                         listed = Lines(f)
                                                                     End Sub)
        Assert.Equal(DragDropEffects.None, effect)
        Assert.Empty(listed)
        Assert.Equal({"Error message: An Error has occurred when parsing """ & bad & """."}, Closed)
    End Sub
    ' "Split In Files" with "Export To Flac", Re-Tag and Rename: the AC3 track's chapters become tagged FLAC files of
    ' their own, renamed into a folder; they replace the whole track in the main list
    <Fact>
    Public Sub MkvTrackIsSplitByItsChaptersIntoRenamedTaggedFlacs()
        Dim d = NewFolder()
        Dim mkv = MakeMkv(d)
        Dim main As New List(Of String)
        Dim shown As New List(Of String)
        InTool(Of AudioMKV)("ExtractAudioFromMKVToolStripMenuItem", Sub(f)
                                                                         DropFiles(f, "TreeViewAudio", mkv)
                                                                         Field(Of CheckBox)(f, "CheckBoxFlacExport").Checked = True
                                                                         Field(Of CheckBox)(f, "CheckBoxRenameFiles").Checked = True
                                                                         WhenShown(Of AudioTagFiles)(Sub(x)
                                                                                                         shown.Add("Re-Tag")
                                                                                                         Field(Of Button)(x, "ButtonApply").PerformClick()
                                                                                                     End Sub)
                                                                         WhenShown(Of AudioRenameFiles)(Sub(x)
                                                                                                            shown.Add("Rename")
                                                                                                            Field(Of Button)(x, "ButtonRename").PerformClick()
                                                                                                        End Sub)
                                                                         main = Extract(f, "1: AC3", Path.Combine(d, "Output.flac"))
                                                                     End Sub)
        Dim parts = Directory.GetFiles(Path.Combine(d, "Unknown")).OrderBy(Function(x) x).ToArray()
        Assert.Equal({"Re-Tag", "Rename"}, shown)
        Assert.Equal({"01 - One.flac", "02 - Two.flac"}, parts.Select(Function(x) Path.GetFileName(x)))
        Assert.Equal({6, 6}, parts.Select(Function(x) Channels(x)))
        Assert.Equal(1.0, Seconds(parts(0)), 2)
        Assert.Contains("TITLE=Two", Tool("metaflac", "--export-tags-to=- """ & parts(1) & """"))
        Assert.Equal(parts, main.Where(Function(l) Not l.StartsWith(" ")).Select(Function(l) Path.GetFullPath(l)))
        Assert.Empty(Directory.GetFiles(d, "Output*.*").Where(Function(x) Not x.EndsWith(".chapters.txt")))
        Assert.Empty(Closed)
    End Sub
#End Region

End Class

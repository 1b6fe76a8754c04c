' Mux to DVD-Video: RunMuxer with output DVD -> VIDEO_TS (BatchMux/MuxMan), slides encoded (HCenc) or blank video
' (7z) with text subtitles, ISO (ImgBurn), one output per CUE entry; and the rules it rests on
Imports AM = AudioMuxer.AudioMuxer

Public Class DvdMuxTests
    Implements IDisposable

    Private ReadOnly m As AM = MainWindow()
    Private ReadOnly d As String = NewFolder()
    Private ReadOnly out As String = Directory.CreateDirectory(Path.Combine(d, "out")).FullName
    Private ReadOnly videoTs As String = Path.Combine(out, "VIDEO_TS")
    Private ReadOnly startDirectory As String = Environment.CurrentDirectory
    Private chooser As System.Windows.Forms.Timer
    Private folderAsked As Boolean

    ' The options these tests change, as the main window had them
    Private Shared ReadOnly Options() As String = {"glbDefaultOutput", "glbVideoDVD", "glbVideoOther", "glbBlankVideo", "glbEncode", "glbDVDExportIso",
                                                   "glbSplitFiles", "glbSplitFilesMethod", "glbThumbnails"}
    Private ReadOnly saved() As Object = Options.Select(Function(o) GetType(AM).GetField(o).GetValue(Nothing)).ToArray()
    Private ReadOnly savedDirectory As Object = Run(Function() Field(Of Object)(m, "AudioDirectory"))
    Private ReadOnly savedInitialDirectory As String = Run(Function() Field(Of FileDialog)(m, "OpenFileDialog").InitialDirectory)

    ' The main window is shared by all tests: empty its lists, put the options back as they were
    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub()
                If chooser IsNot Nothing Then chooser.Dispose()
                m.ClearAudioListTasks()
                Field(Of ListBox)(m, "ImageList").Items.Clear()
                Field(Of PictureBox)(m, "PictureBoxImages1").Hide()
                For i = 0 To Options.Length - 1
                    GetType(AM).GetField(Options(i)).SetValue(Nothing, saved(i))
                Next
                m.DeriveValues(AM.glbDefaultOutput, AM.glbVideoDVD, AM.glbVideoOther, AM.glbNTSCVideo, AM.glbWideScreen, AM.glbHDSize, AM.glbBlankVideoFile, AM.glbHD480WS)
                m.UpdateMainForm(AM.glbDefaultOutput)
                GetType(AM).GetField("AudioDirectory", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(m, savedDirectory)
                Field(Of FileDialog)(m, "OpenFileDialog").InitialDirectory = savedInitialDirectory
                CallPrivate(m, "UpdateTitleBar", False, True)
            End Sub)
        Answer = DialogResult.OK
        Closed.Clear()
        Environment.CurrentDirectory = startDirectory
        Directory.Delete(d, True)
    End Sub

#Region "Helpers"
    ' Output DVD with the given video standard and options, as the user sets them in the main window
    Private Sub Dvd(ByVal video As String, ByVal blankVideo As Boolean, ByVal encode As Boolean, Optional ByVal iso As Boolean = False,
                    Optional ByVal split As String = Nothing, Optional ByVal thumbnails As Boolean = False)
        Run(Sub()
                Field(Of ComboBox)(m, "ComboBoxOutputFormat").SelectedItem = "DVD"
                Field(Of ComboBox)(m, "ComboBoxVideoDVD").SelectedItem = video
                Field(Of CheckBox)(m, "CheckBoxBlankVideo").Checked = blankVideo
                Field(Of CheckBox)(m, "CheckBoxReEncode").Checked = encode
                Field(Of CheckBox)(m, "CheckBoxDVDIso").Checked = iso
                Field(Of CheckBox)(m, "CheckBoxSplitFiles").Checked = split IsNot Nothing
                If split IsNot Nothing Then Field(Of ComboBox)(m, "ComboBoxSplitFilesMethod").SelectedItem = split
                Field(Of CheckBox)(m, "CheckBoxCreateThumbNail").Checked = thumbnails
            End Sub)
    End Sub

    ' Clicks "Mux To"; the folder dialog (Mono's own dialog form), when it comes, is answered with the output folder
    Private Sub Mux()
        Run(Sub()
                Dim dialog = Field(Of FolderBrowserDialog)(m, "FolderBrowserDialogDVD")
                chooser = New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler chooser.Tick, Sub()
                                             If Not DialogForm(dialog).Visible Then Return
                                             chooser.Stop()
                                             folderAsked = True
                                             dialog.SelectedPath = out
                                             DialogForm(dialog).DialogResult = DialogResult.OK
                                         End Sub
                chooser.Start()
                Click(m, "RunMuxer")
            End Sub)
    End Sub

    ' The form Mono shows for a common dialog
    Private Shared Function DialogForm(ByVal dialog As CommonDialog) As Form
        Return DirectCast(GetType(CommonDialog).GetField("form", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog), Form)
    End Function

    ' A WAV with a CUE sheet of the given track starts (CUE frames, 1/75 s) for it, split into chapters with CUESplit
    Private Sub AddWithCue(ByVal seconds As Double, ByVal starts As IEnumerable(Of Integer))
        Dim wav = Tone(Path.Combine(d, "album.wav"), seconds)
        Dim cue As New List(Of String) From {"PERFORMER ""Band""", "TITLE ""Album""", "FILE ""album.wav"" WAVE"}
        Dim n = 0
        For Each frames In starts
            n += 1
            cue.AddRange({"  TRACK " & n.ToString("00") & " AUDIO", "    TITLE ""Track " & n & """",
                          "    INDEX 01 00:" & (frames \ 75).ToString("00") & ":" & (frames Mod 75).ToString("00")})
        Next
        File.WriteAllLines(Path.Combine(d, "album.cue"), cue)
        Run(Sub()
                DropFiles(m, "AudioList", wav)
                Dim list = Field(Of TreeView)(m, "AudioList")
                list.SelectedNode = list.Nodes(0)
                Choose(Field(Of FileDialog)(m, "OpenFileDialog"), Path.Combine(d, "album.cue"))
                Click(m, "CUESplit")
                Assert.Equal(n, list.Nodes(0).Nodes(1).Nodes.Count)
            End Sub)
    End Sub

    Private Function Image(ByVal name As String, ByVal color As String) As String
        Dim f = Path.Combine(d, name)
        Tool("ffmpeg", "-v error -y -f lavfi -i color=c=" & color & ":s=320x240 -frames:v 1 """ & f & """")
        Return f
    End Function

    ' Codec name -> duration (s) of each stream of an MPEG program stream, as ffprobe reads it
    Private Shared Function Streams(ByVal file As String) As Dictionary(Of String, Double)
        Dim result As New Dictionary(Of String, Double)
        For Each line In Tool("ffprobe", "-v error -show_entries stream=codec_name,duration -of csv=p=0 """ & file & """").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim parts = line.Trim().Split(","c)
            Dim seconds As Double = 0
            If parts.Length > 1 Then Double.TryParse(parts(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, seconds)
            If parts(0) <> "" Then result(parts(0)) = seconds
        Next
        Return result
    End Function

    ' Number of programs (chapters) of the title PGC in a VTS IFO
    Private Shared Function Chapters(ByVal ifo As String) As Integer
        Dim b = File.ReadAllBytes(ifo)
        Dim be = Function(at As Integer) CInt(b(at)) << 24 Or CInt(b(at + 1)) << 16 Or CInt(b(at + 2)) << 8 Or b(at + 3)
        Dim pgcit = be(&HCC) * 2048
        Return b(pgcit + be(pgcit + 12) + 2)
    End Function

    ' Colour of a video's frame at the given time, in the middle of the slide's image (above the text)
    Private Function ColorAt(ByVal video As String, ByVal seconds As String) As Drawing.Color
        Dim png = Path.Combine(d, "frame.png")
        Tool("ffmpeg", "-v error -y -ss " & seconds & " -i """ & video & """ -frames:v 1 """ & png & """")
        Using b As New Drawing.Bitmap(png)
            Return b.GetPixel(b.Width \ 2, b.Height * 2 \ 5)
        End Using
    End Function

    Private Function Messages() As String
        Return String.Join(vbLf, Closed)
    End Function
#End Region

    ' The job: a WAV with blank video (text as DVD subtitles shown by default) into an existing VIDEO_TS, replaced on Yes
    <Fact>
    Public Sub BlankVideoDvdReplacesOldVideoTs()
        Dim wav = Tone(Path.Combine(d, "tone.wav"), 2)
        Directory.CreateDirectory(videoTs)
        File.WriteAllText(Path.Combine(videoTs, "old.txt"), "from an earlier run")
        Run(Sub() DropFiles(m, "AudioList", wav))
        Dvd("NTSC (720x480) - 16:9", blankVideo:=True, encode:=True)
        Answer = DialogResult.Yes

        Mux()

        Assert.Contains("already exists", Messages())
        Assert.Contains("DVD created in", Messages())
        Assert.False(File.Exists(Path.Combine(videoTs, "old.txt")))
        For Each f In {"VIDEO_TS.IFO", "VTS_01_0.IFO", "VTS_01_0.BUP", "VTS_01_1.VOB"}
            Assert.True(File.Exists(Path.Combine(videoTs, f)), f)
        Next
        Dim s = Streams(Path.Combine(videoTs, "VTS_01_1.VOB"))
        Assert.InRange(s("pcm_dvd"), 1.9, 2.1)
        Assert.True(s.ContainsKey("mpeg2video") And s.ContainsKey("dvd_subtitle"), String.Join(",", s.Keys))
        ' SetSTN sub-picture stream 1 on, as first pre-command of the title
        Assert.Contains("51-00-00-00-C0-00-00-00", BitConverter.ToString(File.ReadAllBytes(Path.Combine(videoTs, "VTS_01_0.IFO"))))
    End Sub

    ' Two files, two images encoded to MPEG-2 (one chapter per file), and the ISO image of the VIDEO_TS
    <Fact>
    Public Sub EncodedSlidesWithChaptersAndIso()
        Dim files = {Tone(Path.Combine(d, "one.wav"), 1), Tone(Path.Combine(d, "two.wav"), 1)}
        Dim images = {Image("red.png", "red"), Image("blue.png", "blue")}
        Run(Sub()
                DropFiles(m, "AudioList", files)
                DropFiles(m, "ImageList", images)
            End Sub)
        Dvd("PAL (720x576) - 4:3", blankVideo:=False, encode:=True, iso:=True)

        Mux()

        Assert.Contains("DVD created in", Messages())
        Assert.Contains("ISO File", Messages())
        Dim vob = Path.Combine(videoTs, "VTS_01_1.VOB")
        ' each file shows its own image
        Dim first = ColorAt(vob, "0.5"), second = ColorAt(vob, "1.5")
        Assert.True(first.R > 150 And first.B < 100 And second.B > 150 And second.R < 100, first.ToString() & " " & second.ToString())
        Assert.InRange(Streams(vob)("pcm_dvd"), 1.9, 2.1)
        Assert.Contains("720,576", Tool("ffprobe", "-v error -select_streams v -show_entries stream=width,height -of csv=p=0 """ & vob & """"))
        Assert.Equal(2, Chapters(Path.Combine(videoTs, "VTS_01_0.IFO")))
        Dim iso = Path.Combine(out, "VIDEO_TS.iso")
        Assert.True(New FileInfo(iso).Length > New FileInfo(vob).Length)
        Assert.Contains("/VIDEO_TS/VTS_01_1.VOB", Tool("isoinfo", "-f -i """ & iso & """"))
    End Sub

    ' Split by CUE entries: one MPG (with a JPG thumbnail and an ISO) per track, the slide images used as they are (no encoding)
    <Fact>
    Public Sub OneMpgPerCueEntry()
        AddWithCue(2, {0, 75})
        Run(Sub() DropFiles(m, "ImageList", Image("green.png", "green")))
        Dvd("PAL (720x576) - 16:9", blankVideo:=False, encode:=False, iso:=True, split:="CUE Entries", thumbnails:=True)
        Dim report = ""
        Run(Sub() WhenShown(Of Global.AudioMuxer.DialogStatusReport)(Sub(f)
                                                                          report = Field(Of Control)(f, "TextBoxReport").Text
                                                                          f.Close()
                                                                      End Sub))
        Mux()

        Dim mpgs = Directory.GetFiles(out, "*.mpg", SearchOption.AllDirectories).OrderBy(Function(f) f).ToArray()
        Assert.Equal(2, mpgs.Length)
        For Each mpg In mpgs
            Assert.InRange(Streams(mpg)("pcm_dvd"), 0.9, 1.1)
            Assert.True(File.Exists(Path.ChangeExtension(mpg, ".jpg")), mpg)
            Assert.Contains("/VIDEO_TS/VTS_01_1.VOB", Tool("isoinfo", "-f -i """ & Path.ChangeExtension(mpg, ".iso") & """"))
            Assert.Contains(Path.GetFileName(mpg) & """ created.", report)
        Next
        Assert.False(Directory.Exists(videoTs))
        ' the split list is removed again: the file with its two chapters
        Assert.Equal(1, Run(Function() Field(Of TreeView)(m, "AudioList").Nodes.Count))
    End Sub

    ' Rule: DVD-Video takes 16-bit PCM, AC3, DTS only; anything else is refused before a folder is asked for
    <Fact>
    Public Sub IncompatibleFormatRefused()
        Run(Sub() DropFiles(m, "AudioList", Tone(Path.Combine(d, "hires.wav"), 1, 2, 48000, 24)))
        Dvd("PAL (720x576) - 4:3", blankVideo:=True, encode:=True)

        Mux()

        Assert.Contains("is not compatible for DVD-Video", Messages())
        Assert.False(folderAsked)
        Assert.False(Directory.Exists(videoTs))
    End Sub

    ' Rule: a DVD takes at most 99 chapter points
    <Fact>
    Public Sub MoreThan99ChaptersCancelled()
        AddWithCue(3, Enumerable.Range(0, 100).Select(Function(i) i * 2))
        Dvd("PAL (720x576) - 4:3", blankVideo:=True, encode:=True)

        Mux()

        Assert.Contains("More than 99 Chapter Points found for DVD", Messages())
        Assert.DoesNotContain("DVD created", Messages())
        Assert.False(Directory.Exists(videoTs))
    End Sub

    ' Rule: blank video is made for at most 5 hours of audio; Yes cancels (a sparse WAV header of 5:01:00)
    <Fact>
    Public Sub BlankVideoOverFiveHoursCancelled()
        Dim wav = Path.Combine(d, "long.wav")
        Dim bytes As Long = 48000L * 4 * (5 * 3600 + 60)
        Using fs As New FileStream(wav, FileMode.Create), w As New BinaryWriter(fs)
            w.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : w.Write(CUInt(36 + bytes)) : w.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt "))
            w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(2)) : w.Write(48000) : w.Write(48000 * 4) : w.Write(CShort(4)) : w.Write(CShort(16))
            w.Write(Text.Encoding.ASCII.GetBytes("data")) : w.Write(CUInt(bytes))
            w.Flush()
            fs.SetLength(44 + bytes)
        End Using
        Run(Sub() DropFiles(m, "AudioList", wav))
        Dvd("PAL (720x576) - 4:3", blankVideo:=True, encode:=True)
        Answer = DialogResult.Yes

        Mux()

        Assert.Contains("Total Audio Duration is above maximum of ""05:00:00.000"" for Blank Video", Messages())
        Assert.DoesNotContain("DVD created", Messages())
        Assert.False(Directory.Exists(videoTs))
    End Sub

    ' Error path: what BatchMux/MuxMan reports is shown in the error dialog, and no DVD is announced
    <Fact>
    Public Sub AuthoringErrorShown()
        Dim wav = Tone(Path.Combine(d, "gone.wav"), 1)
        Run(Sub() DropFiles(m, "AudioList", wav))
        File.Delete(wav)
        Dvd("PAL (720x576) - 4:3", blankVideo:=False, encode:=False)
        Dim shown = ""
        Run(Sub() WhenShown(Of Global.AudioMuxer.DialogErrorMessage)(Sub(f)
                                                                          shown = Field(Of Control)(f, "TextBoxError").Text
                                                                          f.Close()
                                                                      End Sub))
        Mux()

        Assert.Contains("gone.wav", shown)
        Assert.DoesNotContain("DVD created", Messages())
    End Sub

End Class

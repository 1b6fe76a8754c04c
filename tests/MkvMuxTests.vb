' Mux to MKV: RunMuxer with output MKV -> .mkv (mkvmerge) with chapters and images; split in files; export of the
' MKV to FLAC, Wav/CDWav (+ CD), AAC/ALAC, DTSWav, AVCHD/Blu-ray (+ ISO)
Imports AM = AudioMuxer.AudioMuxer

Public Class MkvMuxTests
    Implements IDisposable

    Private ReadOnly m As AM = MainWindow()
    Private ReadOnly d As String = NewFolder()
    Private ReadOnly startDirectory As String = Environment.CurrentDirectory
    Private ReadOnly startOutput As String = AM.glbDefaultOutput
    Private ReadOnly startBlankVideo As Boolean = AM.glbBlankVideo
    Private ReadOnly startThumbnails As Boolean = AM.glbThumbnails
    Private ReadOnly startExportFormat As String = AM.glbMKVExportFormat
    Private ReadOnly startEncoders() As String = {AM.glbQaacPath, AM.glbNeroDecoderPath, AM.glbFreeDTSPath}

    Public Sub New()
        Closed.Clear()
        ' the encoders as the settings dialog sets them, then the main window updated as its OK does
        Dim u = Path.Combine(AppData, "UserTools")
        AM.glbQaacPath = Path.Combine(u, "qaac.exe")
        AM.glbNeroDecoderPath = Path.Combine(u, "neroAacDec.exe")
        AM.glbFreeDTSPath = Path.Combine(u, "ffdcaenc.exe")
        Run(Sub()
                WatchReports()
                GetType(AM).GetField("AudioDirectory", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(m, "")
                Field(Of ComboBox)(m, "ComboBoxOutputFormat").SelectedItem = "MKV"
                m.UpdateMainForm(AM.glbDefaultOutput)
            End Sub)
    End Sub

    ' The main window is shared by all tests: empty its lists, put its options and the encoders back
    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub()
                watcher.Dispose()
                m.ClearAudioListTasks()
                Field(Of ListBox)(m, "ImageList").Items.Clear()
                For Each b In {"CheckBoxMKVIso", "CheckBoxMKV4GB", "CheckBoxMKVShortNames", "CheckBoxMKVWriteCD", "CheckBoxMKVReTag", "CheckBoxMKVExport", "CheckBoxSplitFiles"}
                    Field(Of CheckBox)(m, b).Checked = False
                Next
                Field(Of CheckBox)(m, "CheckBoxBlankVideo").Checked = startBlankVideo
                Field(Of CheckBox)(m, "CheckBoxCreateThumbNail").Checked = startThumbnails
                Field(Of ComboBox)(m, "ComboBoxMKVExport").SelectedItem = startExportFormat
                AM.glbQaacPath = startEncoders(0)
                AM.glbNeroDecoderPath = startEncoders(1)
                AM.glbFreeDTSPath = startEncoders(2)
                Field(Of ComboBox)(m, "ComboBoxOutputFormat").SelectedItem = startOutput
                m.UpdateMainForm(AM.glbDefaultOutput)
                CallPrivate(m, "UpdateTitleBar", False, True)
                ' the save dialog would open in this test's folder, deleted below
                GetType(AM).GetField("AudioDirectory", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(m, "")
            End Sub)
        Closed.Clear()
        Answer = DialogResult.OK
        Environment.CurrentDirectory = startDirectory
        Directory.Delete(d, True)
    End Sub

#Region "Helpers"
    ' Texts of the error and status report dialogs, closed as they show during the test
    Private ReadOnly Reports As New List(Of String)
    Private watcher As System.Windows.Forms.Timer

    Private Sub WatchReports()
        watcher = New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler watcher.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                         If f.Visible AndAlso (TypeOf f Is Global.AudioMuxer.DialogErrorMessage Or TypeOf f Is Global.AudioMuxer.DialogStatusReport) Then
                                             Reports.Add(Field(Of Control)(f, If(TypeOf f Is Global.AudioMuxer.DialogErrorMessage, "TextBoxError", "TextBoxReport")).Text)
                                             f.Close()
                                         End If
                                     Next
                                 End Sub
        watcher.Start()
    End Sub

    ' A 1 s tone named as the track
    Private Function Wav(ByVal name As String, Optional ByVal seconds As Double = 1, Optional ByVal channels As Integer = 2, Optional ByVal rate As Integer = 48000, Optional ByVal bits As Integer = 16) As String
        Return Tone(Path.Combine(d, name & ".wav"), seconds, channels, rate, bits)
    End Function

    Private Sub Check(ByVal ParamArray boxes() As String)
        Run(Sub()
                For Each b In boxes
                    Field(Of CheckBox)(m, b).Checked = True
                Next
            End Sub)
    End Sub

    ' Adds the files, sets the MKV export (format "" = none), answers the save dialog with Output.mkv (or the folder
    ' dialog with the test folder when splitting) and presses "Mux To"; returns the messages shown
    Private Function Mux(ByVal format As String, ByVal ParamArray audio() As String) As String
        Run(Sub() DropFiles(m, "AudioList", audio))
        Run(Sub()
                Field(Of CheckBox)(m, "CheckBoxMKVExport").Checked = format <> ""
                If format <> "" Then Field(Of ComboBox)(m, "ComboBoxMKVExport").SelectedItem = format
                If AM.glbSplitFiles Then
                    Choose(Field(Of CommonDialog)(m, "FolderBrowserDialogDVD"), d)
                Else
                    Choose(Field(Of CommonDialog)(m, "SaveFileDialog"), Path.Combine(d, "Output.mkv"))
                End If
                Click(m, "RunMuxer")
            End Sub)
        Return String.Join(vbLf, Closed.Concat(Reports))
    End Function

    Private Function Out(ByVal name As String) As String
        Return Path.Combine(d, name)
    End Function

    ' Length of the first audio track of a file, decoded by ffmpeg
    Private Function AudioSeconds(ByVal file As String) As Double
        Dim wav = Path.Combine(d, "probe.wav")
        Tool("ffmpeg", "-v error -y -i """ & file & """ -map 0:a:0 """ & wav & """")
        Return Seconds(wav)
    End Function

    Private Shared Function Probe(ByVal file As String, ByVal entries As String) As String
        Return Tool("ffprobe", "-v error -of default=nw=1 -show_entries " & entries & " """ & file & """").Replace(vbCr, "")
    End Function

    Private Shared Function Chapters(ByVal mkv As String) As String
        Return Tool("mkvextract", """" & mkv & """ chapters -s").Replace(vbCr, "").Trim()
    End Function
#End Region

#Region "MKV"
    ' Two files and a background image -> one MKV: the H.264 slideshow, the files' audio appended, a chapter per file,
    ' a thumbnail beside it
    <Fact>
    Public Sub MuxesFilesAndImageToMkvWithChapters()
        Dim img = Out("cover.png")
        Tool("ffmpeg", "-v error -y -f lavfi -i color=c=red:s=320x240 -frames:v 1 """ & img & """")
        Run(Sub()
                DropFiles(m, "ImageList", img)
                Field(Of CheckBox)(m, "CheckBoxBlankVideo").Checked = False
            End Sub)
        Check("CheckBoxCreateThumbNail")

        Dim said = Mux("", Wav("One"), Wav("Two"))

        Dim mkv = Out("Output.mkv")
        Assert.Contains("MKV File """ & mkv & """ created.", said)
        Dim json = Tool("mkvmerge", "-J """ & mkv & """")
        Assert.Contains("""codec"": ""AVC/H.264/MPEG-4p10""", json)
        Assert.DoesNotContain("""type"": ""subtitles""", json)
        Assert.Equal("audio", Probe(mkv, "stream=codec_type").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Last().Replace("codec_type=", ""))
        Assert.Equal(2.0, AudioSeconds(mkv), 1)
        Assert.Equal("CHAPTER01=00:00:00.000" & vbLf & "CHAPTER01NAME=One" & vbLf & "CHAPTER02=00:00:01.000" & vbLf & "CHAPTER02NAME=Two", Chapters(mkv))
        ' the slide shows the red image
        Dim frame = Out("frame.png")
        Tool("ffmpeg", "-v error -y -i """ & mkv & """ -frames:v 1 """ & frame & """")
        Using b As New Drawing.Bitmap(frame)
            Dim c = b.GetPixel(b.Width \ 2, b.Height \ 3)
            Assert.True(c.R > 200 And c.G < 60 And c.B < 60, c.ToString())
        End Using
        Assert.True(File.Exists(Out("Output.jpg")))
    End Sub

    ' Split In Files: one MKV per file in an "Artist - Album" folder, listed in the status report; with the AVCHD export
    ' the folder would be overwritten by each file, so the ISO option is switched on and the folder removed at the end
    <Fact>
    Public Sub SplitsOneMkvPerFileWithAvchdIsoEach()
        Check("CheckBoxSplitFiles")

        Dim said = Mux("AVCHD", Wav("One"), Wav("Two"))

        Assert.Contains("ISO option enabled", said)
        Assert.True(AM.glbMKVExportIso)
        For Each name In {"01 - One", "02 - Two"}
            Dim mkv = Path.Combine(d, "Unknown", name & ".mkv")
            Assert.Contains("<MKV File> """ & mkv.Replace("/Unknown/", "\Unknown\") & """ created.", said)
            Assert.Equal(1.0, AudioSeconds(mkv), 1)
            Assert.True(New FileInfo(Path.Combine(d, "Unknown", name & ".iso")).Length > 0)
        Next
        Assert.False(Directory.Exists(Out("AVCHD")))
    End Sub
#End Region

#Region "Exports"
    ' FLAC with Re-Tag: the tag dialog shows the tracks met while muxing; its artist and CUE sheet go into the FLAC
    <Fact>
    Public Sub ExportsFlacReTaggedWithCueSheet()
        Check("CheckBoxMKVReTag")
        Run(Sub() WhenShown(Of Global.AudioMuxer.AudioTagFiles)(Sub(f)
                                                                    Assert.Equal(2, Field(Of DataGridView)(f, "DataGridViewTracks").Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow))
                                                                    Field(Of TextBox)(f, "TextBoxArtist").Text = "New Artist"
                                                                    Field(Of CheckBox)(f, "CheckBoxCUE").Checked = True
                                                                    Field(Of Button)(f, "ButtonApply").PerformClick()
                                                                End Sub))

        Dim said = Mux("FLAC", Wav("One"), Wav("Two"))

        Dim flac = Out("Output.flac")
        Assert.Contains("FLAC Export """ & flac & """ created.", said)
        Assert.Equal(2.0, Seconds(flac), 2)
        Dim tags = Tool("metaflac", "--export-tags-to=- """ & flac & """")
        Assert.Contains("ARTIST=New Artist", tags)
        Assert.Contains("CHAPTER02=00:00:01.000", tags)
        Dim cue = File.ReadAllText(Out("CueFile.cue"))
        Assert.Contains("FILE ""Output.flac"" WAVE", cue)
        Assert.Contains("TITLE ""Two""", cue)
        Assert.False(File.Exists(Path.Combine(AppData, "Encoding", "TempExport.wav")))
    End Sub

    ' CDWav: 44.1 kHz 16 bit stereo from 6 channels 48 kHz 24 bit, with a CUE sheet for the CD (no writer here)
    <Fact>
    Public Sub ExportsCDWavAndCueForTheCD()
        Check("CheckBoxMKVWriteCD")

        Dim said = Mux("CDWav", Wav("Six", 2, 6, 48000, 24))

        Dim wavOut = Out("Output.wav")
        Assert.Contains("CDWav Export """ & wavOut & """ created.", said)
        Assert.Equal("sample_rate=44100" & vbLf & "channels=2" & vbLf & "bits_per_sample=16", Probe(wavOut, "stream=sample_rate,channels,bits_per_sample").Trim())
        Assert.Equal(2.0, Seconds(wavOut), 2)
        Assert.Contains("FILE ""Output.wav"" WAVE", File.ReadAllText(Out("Output.cue")))
        Assert.Contains("Error writing the audio CD from """ & Out("Output.cue") & """", said)
    End Sub

    <Fact>
    Public Sub ExportsAac()
        Dim said = Mux("AAC/ALAC", Wav("One", 2))

        Dim m4a = Out("Output.m4a")
        Assert.Contains("AAC/ALAC Export """ & m4a & """ created.", said)
        Assert.Equal("codec_name=aac" & vbLf & "sample_rate=48000" & vbLf & "channels=2", Probe(m4a, "stream=codec_name,sample_rate,channels").Trim())
        Assert.Equal(2.0, AudioSeconds(m4a), 1)
    End Sub

    ' DTSWav through ffdcaenc: DTS in a 44.1 kHz WAV for a CD
    <Fact>
    Public Sub ExportsDtsWav()
        Dim said = Mux("DTSWav", Wav("One", 2, 6))

        Dim dtsWav = Out("Output.dts.wav")
        Assert.Contains("DTSWav Export """ & dtsWav & """ created.", said)
        Assert.Equal("codec_name=dts" & vbLf & "sample_rate=44100" & vbLf & "channels=6", Probe(dtsWav, "stream=codec_name,sample_rate,channels").Trim())
        Assert.Equal(2.0, AudioSeconds(dtsWav), 1)
    End Sub

    ' AVCHD: an existing folder is deleted after asking, the new one gets 8.3 names, and an ISO of it is made
    <Fact>
    Public Sub ExportsAvchdWithShortNamesAndIso()
        Directory.CreateDirectory(Out("AVCHD/old"))
        File.WriteAllText(Out("AVCHD/old/junk.txt"), "x")
        Answer = DialogResult.Yes
        Check("CheckBoxMKVIso", "CheckBoxMKVShortNames")

        Dim said = Mux("AVCHD", Wav("One"), Wav("Two"))

        Assert.Contains("already exists", said)
        Assert.False(Directory.Exists(Out("AVCHD/old")))
        Dim mts = Out("AVCHD/BDMV/STREAM/00000.MTS")
        Assert.Contains("codec_name=h264", Probe(mts, "stream=codec_name"))
        Assert.Contains("codec_name=pcm_bluray", Probe(mts, "stream=codec_name"))
        Assert.Equal(2.0, AudioSeconds(mts), 1)
        Assert.True(File.Exists(Out("AVCHD/BDMV/PLAYLIST/00000.MPL")))
        Assert.Contains("ISO File """ & Out("Output.iso") & """ created.", said)
        Assert.Contains("00000.MTS", Tool("isoinfo", "-f -i """ & Out("Output.iso") & """"))
    End Sub
#End Region

#Region "Rules and errors"
    ' AVCHD/Blu-ray take 48/96/192 kHz only: the export is skipped for this run, the MKV is still made
    <Fact>
    Public Sub SkipsAvchdExportFor44kHzAudio()
        Dim said = Mux("Blu-ray", Wav("One", 1, 2, 44100))

        Assert.Contains("not compatible for Blu-ray", said)
        Assert.Contains("MKV File """ & Out("Output.mkv") & """ created.", said)
        Assert.DoesNotContain("Export", said.Substring(said.IndexOf("created.")))
        Assert.False(Directory.Exists(Out("Blu-ray")))
        Assert.True(AM.glbMKVExport)
    End Sub

    ' An export file of the name exists: "No" returns to the save dialog; cancelling it leaves everything as it was
    <Fact>
    Public Sub AsksBeforeOverwritingTheExportFile()
        File.WriteAllText(Out("Output.flac"), "mine")
        Answer = DialogResult.No
        Run(Sub() DropFiles(m, "AudioList", Wav("One")))
        Run(Sub()
                Field(Of CheckBox)(m, "CheckBoxMKVExport").Checked = True
                Field(Of ComboBox)(m, "ComboBoxMKVExport").SelectedItem = "FLAC"
                Choose(Field(Of CommonDialog)(m, "SaveFileDialog"), Out("Output.mkv"), Nothing)
                Click(m, "RunMuxer")
            End Sub)

        Assert.Contains(Closed, Function(s) s.Contains("""" & Out("Output.flac") & """ already exists."))
        Assert.False(File.Exists(Out("Output.mkv")))
        Assert.Equal("mine", File.ReadAllText(Out("Output.flac")))
    End Sub

    ' mkvmerge can't append FLAC tracks: its error is shown, nothing is exported
    <Fact>
    Public Sub ShowsMkvmergeErrorAndSkipsExport()
        Dim said = Mux("FLAC", Tone(Out("a.flac"), 1), Tone(Out("b.flac"), 1))

        Assert.Contains("Appending tracks of this type is not supported", said)
        Assert.DoesNotContain("created", said)
        Assert.False(File.Exists(Out("Output.flac")))
    End Sub
#End Region

End Class

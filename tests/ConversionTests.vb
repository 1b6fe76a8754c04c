' Audio conversion (Tools > Audio Conversion, AudioToolBox): one test per conversion button, then the rules they
' rest on (input formats, overwrite, target names, encoder checks, the eac3to log parser, DTS frame checks);
' AC3/DTS to SPDIF Wav/Flac (Tools > Convert AC-3 or DTS to SPDIF, ConvertToSPDIF)
Imports AM = AudioMuxer.AudioMuxer
Imports TB = AudioMuxer.AudioToolBox

Public Class ConversionTests

#Region "Helpers"
    ' The user-path tools as the settings point at them (stubs/install.sh puts them in UserTools)
    Private Shared Sub SetUserTools()
        Dim u = Path.Combine(AppData, "UserTools")
        AM.glbQaacPath = Path.Combine(u, "qaac.exe")
        AM.glbNeroDecoderPath = Path.Combine(u, "neroAacDec.exe")
        AM.glbFreeDTSPath = Path.Combine(u, "ffdcaenc.exe")
        AM.glbSpecWebPath = Path.Combine(u, "SpecWeb.exe")
    End Sub

    ' Tools > Audio Conversion, the files dropped on its list, the steps, Return; then the window's options and the
    ' tool paths back to those of a first opening
    Private Shared Sub InToolBox(ByVal files() As String, ByVal steps As Action(Of TB))
        Dim m = MainWindow()
        SetUserTools()
        Closed.Clear()
        Try
            Run(Sub()
                    WhenShown(Of TB)(Sub(t)
                                         Try
                                             If files.Length > 0 Then DropFiles(t, "TreeViewAudio", files)
                                             steps(t)
                                         Finally
                                             Click(t, "Cancel_Button")
                                         End Try
                                     End Sub)
                    Click(m, "AudioConversionToolStripMenuItem1")
                End Sub)
        Finally
            TB.bFirstTimeLoaded = False
            TB.glbRBSpecificDirectory = False : TB.glbCheckBoxAddToList = False : TB.glbCheckBoxRemix = False
            TB.glbWavBitDepth = False : TB.glbWavResample = False : TB.glbDTSHDResample = False : TB.glbLibav = False
            TB.glbArcSoft = False : TB.glbCheckBoxSpecWeb = False : TB.glbCheckBoxSpecWebResample = False
            AM.glbFlacLevel = "8"
            AM.glbQaacPath = "" : AM.glbNeroDecoderPath = "" : AM.glbFreeDTSPath = "" : AM.glbSpecWebPath = ""
            Answer = DialogResult.OK
        End Try
    End Sub

    ' The list of the window: each file with the lines under it
    Private Shared Function ListOf(ByVal t As TB) As List(Of String)
        Dim l As New List(Of String)
        For Each n As TreeNode In Field(Of TreeView)(t, "TreeViewAudio").Nodes
            l.Add(n.Text)
            For Each c As TreeNode In n.Nodes
                l.Add("  " & c.Text)
            Next
        Next
        Return l
    End Function

    Private Shared Sub Choose(ByVal form As Object, ByVal combo As String, ByVal item As String)
        Dim c = Field(Of ComboBox)(form, combo)
        c.SelectedIndex = c.Items.IndexOf(item)
    End Sub

    ' The given fields (codec, sample rate, channels unless told) of the first audio stream, as ffprobe lists them
    Private Shared Function Probe(ByVal file As String, Optional ByVal entries As String = "codec_name,sample_rate,channels") As String
        Return Tool("ffprobe", "-v error -select_streams a:0 -show_entries stream=" & entries & " -of csv=p=0 """ & file & """").Trim()
    End Function

    Private Shared Function Bits(ByVal file As String) As Integer
        Return CInt(Tool("soxi", "-b """ & file & """").Trim())
    End Function

    Private Shared Function Rate(ByVal file As String) As Integer
        Return CInt(Tool("soxi", "-r """ & file & """").Trim())
    End Function

    ' A 1 second 5.1 WAV (extensible, with its channel mask)
    Private Shared Function Wav51(ByVal folder As String) As String
        Return Tone(Path.Combine(folder, "a.wav"), 1, 6, 48000, 16)
    End Function

#End Region

#Region "One test per conversion button"
    ' WAV button, resampled to 48 kHz and raised to 24 bits; the file's nodes and the log report tell the result
    <Fact>
    Public Sub WavButtonWritesResampled24BitWavAndReportsIt()
        Dim d = NewFolder()
        Dim src = Tone(Path.Combine(d, "a.flac"), 1, 2, 44100, 16)
        Dim listed As New List(Of String)
        Dim report As String = ""
        InToolBox({src}, Sub(t)
                             Field(Of CheckBox)(t, "CheckBoxWavResample").Checked = True
                             Choose(t, "ComboBoxWavSample", "48000")
                             Field(Of CheckBox)(t, "CheckBoxWavBitDepth").Checked = True
                             Choose(t, "ComboBoxWavBitDepth", "24")
                             Click(t, "ButtonWav")
                             listed.AddRange(ListOf(t))
                             WhenShown(Of DialogLogReport)(Sub(r)
                                                               report = r.Text & vbLf & Field(Of RichTextBox)(r, "TextBoxReport").Text
                                                               r.Close()
                                                           End Sub)
                             Click(t, "ShowLogReportToolStripMenuItem")
                         End Sub)
        Dim wav = Path.Combine(d, "a.wav")
        Assert.Equal({48000, 24, 2}, {Rate(wav), Bits(wav), Channels(wav)})
        Assert.Equal(1.0, Seconds(wav), 2)
        Assert.Equal(src, listed(0))
        Assert.StartsWith("  FLAC (16bits) | 44100Hz", listed(1))
        Assert.Contains(listed, Function(s) s.StartsWith("  Eac3to LOG --> ") AndAlso s.Contains("eac3to processing took"))
        Assert.Equal("  " & wav & " created", listed.Last().TrimEnd())
        Assert.StartsWith("Audio Conversion Log Report", report)
        Assert.Contains("==> " & src, report)
        Assert.Contains("> " & wav & " created", report)
        Assert.Empty(Closed)
    End Sub

    ' FLAC button at level 5 (eac3to's WAV, then the FLAC encoder) into the output folder chosen earlier: all 6
    ' channels kept, the temporary WAV gone
    <Fact>
    Public Sub FlacButtonWrites51FlacIntoTheChosenFolder()
        Dim d = NewFolder(), out = NewFolder()
        Dim src = Wav51(d)
        InToolBox({src}, Sub(t)
                             TB.glbRBSpecificDirectory = True
                             Field(Of TextBox)(t, "TextBoxDirectory").Text = out
                             Field(Of RadioButton)(t, "RBSpecificDirectory").Checked = True
                             Choose(t, "ComboBoxFlacLevel", "5")
                             Click(t, "ButtonFlac")
                         End Sub)
        Dim flac = Path.Combine(out, "a.flac")
        Assert.Equal("flac,48000,6", Probe(flac))
        Assert.Equal(1.0, Seconds(flac), 2)
        Assert.Equal({flac}, Directory.GetFiles(out))
        Assert.Equal({src}, Directory.GetFiles(d))
        Assert.Empty(Closed)
    End Sub

    ' AAC button (qaac): a tagged FLAC becomes an AAC .m4a with the FLAC's tags
    <Fact>
    Public Sub QaacButtonEncodesTaggedFlacToAacWithItsTags()
        Dim d = NewFolder()
        Dim src = Tone(Path.Combine(d, "a.flac"), 1, 2, 48000, 16)
        Tool("metaflac", "--set-tag=TITLE=Sine --set-tag=ARTIST=Tester """ & src & """")
        InToolBox({src}, Sub(t)
                             Choose(t, "ComboBoxQaacType", "AAC: Variable Bitrate (TVBR)")
                             Click(t, "ButtonQaac")
                         End Sub)
        Dim m4a = Path.Combine(d, "a.m4a")
        Assert.Equal("aac,48000,2", Probe(m4a))
        Assert.Equal("Sine,Tester", Tool("ffprobe", "-v error -show_entries format_tags=title,artist -of csv=p=0 """ & m4a & """").Trim())
        Assert.False(File.Exists(Path.Combine(d, "a.tmp.wav")))
        Assert.Empty(Closed)
    End Sub

    ' AC3 button at 448 kbps with Remix to Stereo, the result added to the main list
    <Fact>
    Public Sub AC3ButtonRemixesToStereoAndAddsTheResultToTheMainList()
        Dim d = NewFolder()
        Dim src = Wav51(d)
        Dim m = MainWindow()
        Dim main As New List(Of String)
        Try
            InToolBox({src}, Sub(t)
                                 Field(Of CheckBox)(t, "CheckBoxRemix").Checked = True
                                 Choose(t, "ComboBoxRemix", "to Stereo")
                                 Choose(t, "ComboBoxAC3kbps", "448")
                                 Field(Of CheckBox)(t, "CheckBoxAddToList").Checked = True
                                 Click(t, "ButtonAC3")
                             End Sub)
            Run(Sub() main.AddRange(Field(Of TreeView)(m, "AudioList").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text)))
        Finally
            Run(Sub() Click(m, "ClearAudioList"))
        End Try
        Dim ac3 = Path.Combine(d, "a.ac3")
        Assert.Equal("ac3,48000,2,448000", Probe(ac3, "codec_name,sample_rate,channels,bit_rate"))
        Assert.Equal({ac3}, main)
    End Sub

    ' DTS button without SurCode: eac3to's mono WAVs, ffdcaenc, a 5.1 DTS at 48 kHz whose frames pass the program's own
    ' DVD check; the mono WAVs are removed
    <Fact>
    Public Sub DtsButtonEncodesWithFfdcaenc()
        Dim d = NewFolder()
        Dim src = Wav51(d)
        Dim listed As New List(Of String)
        Dim dvdFrames As Boolean
        InToolBox({src}, Sub(t)
                             Choose(t, "ComboBoxDTSkbps", "768")
                             Click(t, "ButtonDTS")
                             listed.AddRange(ListOf(t))
                             dvdFrames = t.DTSFrameSizeOK(Path.Combine(d, "a.dts"))
                         End Sub)
        Dim dts = Path.Combine(d, "a.dts")
        Assert.Equal("dts,48000,6", Probe(dts))
        Assert.True(dvdFrames)
        Assert.Equal({"a.dts", "a.wav"}, Directory.GetFiles(d).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Assert.Contains(listed, Function(s) s.StartsWith("  ffdcaenc LOG --> ") AndAlso s.Contains("Done."))
        Assert.Empty(Closed)
    End Sub

    ' DTS Wav button: the DTS stream for an audio CD in a 44.1 kHz WAV
    <Fact>
    Public Sub DtsWavButtonWritesDtsInA44kWav()
        Dim d = NewFolder()
        Dim src = Wav51(d)
        InToolBox({src}, Sub(t) Click(t, "ButtonDTSWav"))
        Dim dtswav = Path.Combine(d, "a.dts.wav")
        Dim head = File.ReadAllBytes(dtswav).Take(50).ToArray()
        Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(head, 0, 4))
        Assert.Equal({&HFF, &H1F, 0, &HE8}, head.Skip(44).Take(4).Select(Function(b) CInt(b)))
        Assert.Equal("dts,44100,6", Probe(dtswav))
        Assert.Equal({"a.dts.wav", "a.wav"}, Directory.GetFiles(d).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Assert.Empty(Closed)
    End Sub

    ' Mono WAVs button: one mono WAV per channel, named by its speaker
    <Fact>
    Public Sub MonoWavsButtonWritesOneWavPerChannel()
        Dim d = NewFolder()
        Dim src = Wav51(d)
        InToolBox({src}, Sub(t) Click(t, "ButtonMonoWavs"))
        For Each ch In {"L", "R", "C", "LFE", "Ls", "Rs"}
            Dim mono = Path.Combine(d, "a." & ch & ".wav")
            Assert.True(File.Exists(mono), mono)
            Assert.Equal(1, Channels(mono))
            Assert.Equal(1.0, Seconds(mono), 2)
        Next
        Assert.Equal(7, Directory.GetFiles(d).Length)
        Assert.Empty(Closed)
    End Sub

    ' SpecWeb Surround: a stereo FLAC upmixed to 5.1 and written as WAV, 24 bits kept when the user says Yes
    <Fact>
    Public Sub SpecWebUpmixesStereoFlacTo51Wav()
        Dim d = NewFolder()
        Dim src = Tone(Path.Combine(d, "a.flac"), 1, 2, 48000, 16)
        InToolBox({src}, Sub(t)
                             Field(Of CheckBox)(t, "CheckBoxSpecWeb").Checked = True
                             Answer = DialogResult.Yes
                             Click(t, "ButtonWav")
                         End Sub)
        Dim wav = Path.Combine(d, "a.wav")
        Assert.Equal({6, 24, 48000}, {Channels(wav), Bits(wav), Rate(wav)})
        Assert.Equal(1.0, Seconds(wav), 2)
        Assert.Contains(Closed, Function(s) s.Contains("SpecWeb Stereo to Surround converter will produce 24-bit"))
        Assert.False(Directory.GetFiles(d).Any(Function(f) f.Contains("SpecWeb.mch")))
    End Sub
#End Region

#Region "Conversion rules"
    ' Only the listed audio types are taken; AAC/M4A/MP4 only when qaac and the Nero decoder are both set
    <Fact>
    Public Sub DropTakesAudioTypesOnlyAndAacOnlyWithQaacAndNero()
        Dim effects As New List(Of DragDropEffects)
        Dim drag = Sub(t As TB, file As String)
                       Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, {file}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
                       CallPrivate(t, "TreeViewAudio_DragEnter", t, e)
                       effects.Add(e.Effect)
                   End Sub
        InToolBox({}, Sub(t)
                          drag(t, "/x/a.txt")
                          drag(t, "/x/a.m4a")
                          AM.glbNeroDecoderPath = ""
                          drag(t, "/x/a.m4a")
                          drag(t, "/x/a.thd+ac3")
                      End Sub)
        Assert.Equal({DragDropEffects.None, DragDropEffects.All, DragDropEffects.None, DragDropEffects.All}, effects.ToArray())
    End Sub

    ' Sources eac3to does not read are decoded to WAV first (WavPack by SoX, Vorbis by oggdec, ALAC by qaac, AAC by
    ' the Nero decoder, a Matroska track extracted by mkvextract first); the temporary files are removed
    <Fact>
    Public Sub SourcesDecodedFirstBecomeWav()
        Dim d = NewFolder()
        Dim sources As New List(Of String)
        For Each spec In {"a.wv|wavpack", "b.ogg|libvorbis", "c.m4a|alac", "d.m4a|aac", "e.mka|wavpack"}
            Dim f = Path.Combine(d, spec.Split("|"c)(0))
            Tool("ffmpeg", "-v error -f lavfi -i sine=440:d=1:r=48000 -ac 2 -c:a " & spec.Split("|"c)(1) & " """ & f & """")
            sources.Add(f)
        Next
        InToolBox(sources.ToArray(), Sub(t) Click(t, "ButtonWav"))
        For Each f In sources
            Dim wav = Path.ChangeExtension(f, ".wav")
            Assert.Equal("pcm_s16le,48000,2", Probe(wav))
            Assert.Equal(1.0, Seconds(wav), 1)
        Next
        Assert.Equal(10, Directory.GetFiles(d).Length)
        Assert.Empty(Closed)
    End Sub

    ' A file the encoder refuses (qaac has no 96 kHz AAC) is marked failed with the encoder's message in its log node
    ' and leaves no file behind; the next file is converted all the same
    <Fact>
    Public Sub FailedFileIsMarkedAndTheNextOneConverted()
        Dim d = NewFolder()
        Dim hiRes = Tone(Path.Combine(d, "a.flac"), 1, 2, 96000, 16), cd = Tone(Path.Combine(d, "b.flac"), 1, 2, 44100, 16)
        Dim listed As New List(Of String)
        Dim icons As New List(Of Integer)
        InToolBox({hiRes, cd}, Sub(t)
                                   Click(t, "ButtonQaac")
                                   listed.AddRange(ListOf(t))
                                   icons.AddRange(Field(Of TreeView)(t, "TreeViewAudio").Nodes.Cast(Of TreeNode).Select(Function(n) n.ImageIndex))
                               End Sub)
        Assert.Equal({3, 2}, icons.ToArray())
        Assert.Contains(listed, Function(s) s.StartsWith("  Qaac LOG --> ") AndAlso s.Contains("ERROR: 96000Hz and 2.0 channel layout"))
        Assert.DoesNotContain(listed, Function(s) s.Contains("a.m4a created"))
        Assert.Equal({"a.flac", "b.flac", "b.m4a"}, Directory.GetFiles(d).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Assert.Equal("aac,44100,2", Probe(Path.Combine(d, "b.m4a")))
    End Sub

    ' A dropped file without an audio stream is named in a message and not listed
    <Fact>
    Public Sub FileWithoutAudioIsRefused()
        Dim d = NewFolder()
        Dim bad = Path.Combine(d, "notaudio.mp3")
        File.WriteAllText(bad, "no audio here")
        Dim good = Tone(Path.Combine(d, "a.flac"), 1)
        Dim listed As New List(Of String)
        InToolBox({bad, good}, Sub(t) listed.AddRange(ListOf(t)))
        Assert.Equal(good, listed(0))
        Assert.Equal(2, listed.Count)
        Assert.Contains(Closed, Function(s) s.StartsWith("Error Message: No audio stream found in") AndAlso s.Contains(bad))
    End Sub

    ' Overwrite check on: an existing target is kept when the user answers No, and nothing runs
    <Fact>
    Public Sub ExistingTargetIsKeptWhenTheUserSaysNo()
        Dim d = NewFolder()
        Dim src = Tone(Path.Combine(d, "a.flac"), 1)
        Dim target = Path.Combine(d, "a.ac3")
        File.WriteAllText(target, "keep me")
        Dim icon As Integer = -1
        InToolBox({src}, Sub(t)
                             Answer = DialogResult.No
                             Click(t, "ButtonAC3")
                             icon = Field(Of TreeView)(t, "TreeViewAudio").Nodes(0).ImageIndex
                         End Sub)
        Assert.Equal("keep me", File.ReadAllText(target))
        Assert.Equal(3, icon)
        Assert.Contains(Closed, Function(s) s.Contains("""" & target & """ already exists."))
    End Sub

    ' A target of the source's own type (here Wave64, cut to 16 bits) is written beside it as <name>.new.<ext>
    <Fact>
    Public Sub SameTypeTargetIsNamedNew()
        Dim d = NewFolder()
        Dim src = Tone(Path.Combine(d, "a.w64"), 1, 2, 44100, 24)
        Dim before = File.ReadAllBytes(src)
        InToolBox({src}, Sub(t)
                             Choose(t, "ComboBoxWavType", "Extensible Wave64 Format")
                             Field(Of CheckBox)(t, "CheckBoxWavBitDepth").Checked = True
                             Choose(t, "ComboBoxWavBitDepth", "16")
                             Click(t, "ButtonWav")
                         End Sub)
        Dim newW64 = Path.Combine(d, "a.new.w64")
        Assert.Equal({16, 2, 44100}, {Bits(newW64), Channels(newW64), Rate(newW64)})
        Assert.Equal("riff", System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(newW64), 0, 4))
        Assert.Equal(before, File.ReadAllBytes(src))
    End Sub

    ' No DTS encoder at all (no SurCode, no ffdcaenc path): the DTS buttons refuse and write nothing
    <Fact>
    Public Sub DtsButtonsRefuseWithoutAnEncoder()
        Dim d = NewFolder()
        Dim src = Wav51(d)
        InToolBox({src}, Sub(t)
                             AM.glbFreeDTSPath = ""
                             Click(t, "ButtonDTS")
                             Click(t, "ButtonDTSWav")
                         End Sub)
        Assert.Equal({"Error message: Conversion cannot start since no compatible DTS Encoder (for DVD) was found.",
                      "Error message: Conversion cannot start since no compatible DTS Encoder (for CD) was found."}, Closed)
        Assert.Equal(1, Directory.GetFiles(d).Length)
    End Sub

    ' The eac3to log parser: the files of the "Creating file" lines after "Writing WAVs...", up to the first other line
    <Fact>
    Public Sub Eac3toLogParserListsTheMonoWavs()
        Dim log = Path.Combine(AppData, "Eac3to", "log.txt")
        Dim parse = Function(text As String) As String
                        If text Is Nothing Then File.Delete(log) Else File.WriteAllText(log, text.Replace(vbLf, vbCrLf), System.Text.Encoding.GetEncoding(28591))
                        Dim result As String = ""
                        Run(Sub()
                                Using t As New TB
                                    t.ParseEac3toLog(result)
                                End Using
                            End Sub)
                        Return result
                    End Function
        Try
            Assert.Equal("D:\m\a.L.wav" & vbCrLf & "D:\m\a.R.wav",
                         parse("WAV, 2.0 channels" & vbLf & "Creating file ""D:\m\x.wavs""..." & vbLf & "Writing WAVs..." & vbLf & "Resampling..." & vbLf &
                               "Creating file ""D:\m\a.L.wav""..." & vbLf & "Creating file ""D:\m\a.R.wav""..." & vbLf & "eac3to processing took 1 second." & vbLf &
                               "Creating file ""D:\m\late.wav""..."))
            Assert.Equal("", parse("WAV, 2.0 channels" & vbLf & "Creating file ""D:\m\a.wav""..." & vbLf & "Done."))
            Assert.Equal("", parse(Nothing))
        Finally
            File.Delete(log)
        End Try
    End Sub

    ' DVD-Video takes DTS frames of 2013 or 1006 bytes only (frame size field 7DC / 3ED after the sync word 7FFE8001)
    <Fact>
    Public Sub DtsFrameSizeRule()
        Dim d = NewFolder()
        Dim dts = Path.Combine(d, "a.dts")
        Tool("ffmpeg", "-v error -f lavfi -i sine=440:d=1:r=48000 -ac 2 -c:a dca -strict -2 -b:a 1536k -f dts """ & dts & """")
        Dim frame = File.ReadAllBytes(dts)
        Dim withSize = Function(name As String, b6 As Byte, b7 As Byte) As String
                           Dim b = DirectCast(frame.Clone(), Byte())
                           b(6) = b6 : b(7) = CByte((b7 And &HF0) Or (b(7) And &HF))
                           Dim f = Path.Combine(d, name)
                           File.WriteAllBytes(f, {CByte(0), CByte(0), CByte(0)}.Concat(b).ToArray())
                           Return f
                       End Function
        Dim ok2013 = withSize("2013.dts", &H7D, &HC0)
        Dim ok1006 = withSize("1006.dts", &H3E, &HD0)
        Dim tooShort = Path.Combine(d, "short.dts")
        File.WriteAllBytes(tooShort, frame.Take(500).ToArray())
        Dim results = Run(Function()
                              Using t As New TB
                                  Return {t.DTSFrameSizeOK(ok2013), t.DTSFrameSizeOK(ok1006), t.DTSFrameSizeOK(dts),
                                          t.DTSFrameSizeOK(Path.Combine(d, "missing.dts")), t.DTSFrameSizeOK(tooShort)}
                              End Using
                          End Function)
        Assert.Equal({True, True, False, False, True}, results)
    End Sub
#End Region

#Region "AC3/DTS to SPDIF"
    ' AC3 and DTS files chosen, Export To Flac: one SPDIF FLAC each; decoded, its samples are the IEC 61937 stream
    ' of the source; the temporary SPDIF WAVs are gone
    <Fact>
    Public Sub Ac3AndDtsBecomeSpdifFlacs()
        Dim m = MainWindow()
        Dim d = NewFolder()
        Dim ac3 = Path.Combine(d, "a.ac3"), dts = Path.Combine(d, "b.dts")
        Tool("ffmpeg", "-v error -f lavfi -i sine=440:d=1:r=48000 -ac 6 -c:a ac3 """ & ac3 & """")
        Tool("ffmpeg", "-v error -f lavfi -i sine=440:d=1:r=48000 -ac 2 -c:a dca -strict -2 """ & dts & """")
        Dim listed As New List(Of String)
        Closed.Clear()
        Run(Sub()
                WhenShown(Of ConvertToSPDIF)(Sub(f)
                                                 Try
                                                     Ui.Choose(Field(Of OpenFileDialog)(f, "GetAudioDialog"), Quoted(ac3, dts))
                                                     Click(f, "SelectAudio")
                                                     listed.AddRange(Field(Of ListBox)(f, "ListBoxAudio").Items.Cast(Of String))
                                                     Field(Of CheckBox)(f, "CheckBoxFlacExport").Checked = True
                                                     Click(f, "ButtonConvert")
                                                 Finally
                                                     Click(f, "Cancel_Button")
                                                 End Try
                                             End Sub)
                Click(m, "ConvertAC3DTSToSPDIFWavFlacToolStripMenuItem")
            End Sub)
        Assert.Equal({ac3, dts}, listed)
        Assert.Empty(Closed)
        For Each name In {"a", "b"}
            Dim flac = Path.Combine(d, name & ".flac")
            Assert.Equal("flac,48000,2", Probe(flac))
            Assert.False(File.Exists(Path.Combine(d, name & ".wav")))
            Dim back = Path.Combine(d, name & ".back.wav")
            Tool("sox", """" & flac & """ """ & back & """")
            Assert.Equal(If(name = "a", "ac3,48000,6", "dts,48000,2"), Probe(back))
        Next
    End Sub

    ' A file that is no AC3/DTS stream is named as not converted; the others are converted all the same
    <Fact>
    Public Sub SpdifNamesTheFilesItCouldNotConvert()
        Dim m = MainWindow()
        Dim d = NewFolder()
        Dim ac3 = Path.Combine(d, "a.ac3"), bad = Tone(Path.Combine(d, "b.wav"), 1)
        File.Move(bad, Path.Combine(d, "b.dts"))
        bad = Path.Combine(d, "b.dts")
        Tool("ffmpeg", "-v error -f lavfi -i sine=440:d=1:r=48000 -ac 2 -c:a ac3 """ & ac3 & """")
        Closed.Clear()
        Run(Sub()
                WhenShown(Of ConvertToSPDIF)(Sub(f)
                                                 Try
                                                     Ui.Choose(Field(Of OpenFileDialog)(f, "GetAudioDialog"), Quoted(ac3, bad))
                                                     Click(f, "SelectAudio")
                                                     Click(f, "ButtonConvert")
                                                 Finally
                                                     Click(f, "Cancel_Button")
                                                 End Try
                                             End Sub)
                Click(m, "ConvertAC3DTSToSPDIFWavFlacToolStripMenuItem")
            End Sub)
        Assert.Equal({"Error Message: The following files could not be converted:" & vbCrLf & vbCrLf & bad}, Closed)
        Assert.Equal("ac3,48000,2", Probe(Path.Combine(d, "a.wav")))
        Assert.False(File.Exists(Path.Combine(d, "b.wav")))
    End Sub
#End Region

End Class

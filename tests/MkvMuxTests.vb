' J08 Mux to MKV: RunMuxer with output MKV -> .mkv (mkvmerge) with chapters and images; split in files; export of the
' MKV to FLAC, Wav/CDWav (+ CD), AAC/ALAC, DTSWav, AVCHD/Blu-ray (+ ISO)
Imports System.Text.RegularExpressions
Imports AM = AudioMuxer.AudioMuxer

Public Class MkvMuxTests
    Implements IDisposable

    Private ReadOnly m As AM = MainWindow()
    Private ReadOnly d As String = NewFolder()
    Private ReadOnly startDirectory As String = Environment.CurrentDirectory
    Private ReadOnly startOutput As String = AM.glbDefaultOutput
    Private ReadOnly startBlankVideo As Boolean = AM.glbBlankVideo
    Private ReadOnly startThumbnails As Boolean = AM.glbThumbnails

    Public Sub New()
        Closed.Clear()
        Dim u = Path.Combine(AppData, "UserTools")
        ' the encoders as the settings dialog sets them, then the main window updated as its OK does
        AM.glbQaacPath = Path.Combine(u, "qaac.exe")
        AM.glbNeroDecoderPath = Path.Combine(u, "neroAacDec.exe")
        AM.glbFreeDTSPath = Path.Combine(u, "ffdcaenc.exe")
        Run(Sub()
                Field(Of ComboBox)(m, "ComboBoxOutputFormat").SelectedItem = "MKV"
                m.UpdateMainForm(AM.glbDefaultOutput)
            End Sub)
    End Sub

    ' The main window is shared by all tests: empty its lists, put its options and the encoders back
    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub()
                m.ClearAudioListTasks()
                Field(Of ListBox)(m, "ImageList").Items.Clear()
                For Each b In {"CheckBoxMKVIso", "CheckBoxMKV4GB", "CheckBoxMKVShortNames", "CheckBoxMKVWriteCD", "CheckBoxMKVReTag", "CheckBoxMKVExport", "CheckBoxSplitFiles"}
                    Field(Of CheckBox)(m, b).Checked = False
                Next
                Field(Of CheckBox)(m, "CheckBoxBlankVideo").Checked = startBlankVideo
                Field(Of CheckBox)(m, "CheckBoxCreateThumbNail").Checked = startThumbnails
                AM.glbQaacPath = ""
                AM.glbNeroDecoderPath = ""
                AM.glbFreeDTSPath = ""
                Field(Of ComboBox)(m, "ComboBoxOutputFormat").SelectedItem = startOutput
                m.UpdateMainForm(AM.glbDefaultOutput)
                CallPrivate(m, "UpdateTitleBar", False, True)
            End Sub)
        Closed.Clear()
        Answer = DialogResult.OK
        Environment.CurrentDirectory = startDirectory
        Directory.Delete(d, True)
    End Sub

#Region "Helpers"
    ' Answers the save dialog (Mono's own dialog form) as a user does: types the name and presses Save;
    ' Nothing presses Cancel
    Private Shared Sub SaveAs(ByVal dialog As CommonDialog, ByVal file As String)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim f = DirectCast(GetType(CommonDialog).GetField("form", flags).GetValue(dialog), Form)
                               If f Is Nothing OrElse Not f.Visible Then Return
                               t.Stop()
                               If TypeOf dialog Is FolderBrowserDialog Then
                                   If file IsNot Nothing Then DirectCast(dialog, FolderBrowserDialog).SelectedPath = file
                                   DirectCast(GetType(FolderBrowserDialog).GetField(If(file Is Nothing, "cancelButton", "okButton"), flags).GetValue(dialog), Button).PerformClick()
                               ElseIf file Is Nothing Then
                                   f.DialogResult = DialogResult.Cancel
                               Else
                                   DirectCast(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox).Text = file
                                   DirectCast(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button).PerformClick()
                               End If
                           End Sub
        t.Start()
    End Sub

    ' A FLAC tone with the tags the list shows
    Private Function Flac(ByVal name As String, ByVal title As String, Optional ByVal album As String = "Record") As String
        Dim f = Tone(Path.Combine(d, name & ".flac"), 1)
        Tool("metaflac", "--set-tag=ARTIST=Band --set-tag=ALBUM=" & album & " --set-tag=DATE=2001 --set-tag=TITLE=" & title & " """ & f & """")
        Return f
    End Function

    ' Adds the files, sets the MKV export (format "" = none) and the options, answers the save dialog with Output.mkv
    ' (or the folder dialog with the folder when splitting) and presses "Mux To"
    Private Function Mux(ByVal format As String, ByVal ParamArray audio() As String) As String
        Dim outFile = Path.Combine(d, "Output.mkv")
        Run(Sub() DropFiles(m, "AudioList", audio))
        Run(Sub()
                Field(Of CheckBox)(m, "CheckBoxMKVExport").Checked = format <> ""
                If format <> "" Then Field(Of ComboBox)(m, "ComboBoxMKVExport").SelectedItem = format
                If AM.glbSplitFiles Then
                    SaveAs(Field(Of CommonDialog)(m, "FolderBrowserDialogDVD"), d)
                Else
                    SaveAs(Field(Of CommonDialog)(m, "SaveFileDialog"), outFile)
                End If
                Click(m, "RunMuxer")
            End Sub)
        Return outFile
    End Function

    Private Sub Check(ByVal box As String)
        Run(Sub() Field(Of CheckBox)(m, box).Checked = True)
    End Sub

    ' Length of the (first) audio track of a file, decoded by ffmpeg
    Private Function AudioSeconds(ByVal file As String) As Double
        Dim wav = Path.Combine(d, "probe.wav")
        Tool("ffmpeg", "-v error -y -i """ & file & """ -map 0:a:0 """ & wav & """")
        Return Seconds(wav)
    End Function

    Private Shared Function Probe(ByVal file As String, ByVal entries As String) As String
        Return Tool("ffprobe", "-v error -of default=nw=1 -show_entries " & entries & " """ & file & """")
    End Function
#End Region

    <Fact>
    Public Sub Explore()
        Check("CheckBoxCreateThumbNail")
        Run(Sub() Field(Of CheckBox)(m, "CheckBoxBlankVideo").Checked = False)
        Dim img = Path.Combine(d, "cover.png")
        Tool("ffmpeg", "-v error -y -f lavfi -i color=c=red:s=320x240 -frames:v 1 """ & img & """")
        Run(Sub() DropFiles(m, "ImageList", img))
        Dim mkv = Mux("", Flac("a", "One"), Flac("b", "Two"))
        Console.WriteLine(String.Join(vbLf, Closed))
        Console.WriteLine(Tool("mkvmerge", "-J """ & mkv & """"))
        Console.WriteLine(Tool("mkvextract", """" & mkv & """ chapters -s"))
        Console.WriteLine(AudioSeconds(mkv))
        For Each f In Directory.GetFiles(d, "*", SearchOption.AllDirectories)
            Console.WriteLine(f & "  " & New FileInfo(f).Length)
        Next
    End Sub

    <Fact>
    Public Sub ExploreReTag()
        Check("CheckBoxMKVReTag")
        WhenShownRun(Of Global.AudioMuxer.AudioTagFiles)(Sub(f)
                                                           Console.WriteLine("TAGFORM " & Field(Of TextBox)(f, "TextBoxArtist").Text & "|" & Field(Of TextBox)(f, "TextBoxAlbum").Text & "|" & Field(Of DataGridView)(f, "DataGridViewTracks").Rows.Count)
                                                           Field(Of TextBox)(f, "TextBoxArtist").Text = "New Artist"
                                                           Field(Of CheckBox)(f, "CheckBoxCUE").Checked = True
                                                           Field(Of Button)(f, "ButtonApply").PerformClick()
                                                       End Sub)
        Dim mkv = Mux("FLAC", Flac("a", "One"), Flac("b", "Two"))
        Console.WriteLine(String.Join(vbLf, Closed))
        For Each f In Directory.GetFiles(d, "*", SearchOption.AllDirectories)
            Console.WriteLine(f & "  " & New FileInfo(f).Length)
            If f.EndsWith(".cue") Then Console.WriteLine(File.ReadAllText(f))
        Next
        Console.WriteLine(Tool("metaflac", "--export-tags-to=- """ & Path.Combine(d, "Output.flac") & """"))
    End Sub

    Private Sub WhenShownRun(Of T As Form)(ByVal a As Action(Of T))
        Run(Sub() WhenShown(Of T)(a))
    End Sub

    <Fact>
    Public Sub ExploreCD()
        Check("CheckBoxMKVWriteCD")
        Dim six = Tone(Path.Combine(d, "six.wav"), 1, 6, 48000, 24)
        Dim mkv = Mux("CDWav", six, Tone(Path.Combine(d, "two.wav"), 1))
        Console.WriteLine(String.Join(vbLf, Closed))
        For Each f In Directory.GetFiles(d, "*", SearchOption.AllDirectories)
            Console.WriteLine(f & "  " & New FileInfo(f).Length)
            If f.EndsWith(".cue") Then Console.WriteLine(File.ReadAllText(f))
        Next
        Console.WriteLine(Probe(Path.Combine(d, "Output.wav"), "stream=sample_rate,channels,bits_per_sample,duration"))
    End Sub

    <Fact>
    Public Sub ExploreSplit()
        Check("CheckBoxSplitFiles")
        WhenShownRun(Of Global.AudioMuxer.DialogStatusReport)(Sub(f)
                                                                Console.WriteLine("REPORT " & Field(Of Control)(f, "TextBoxReport").Text)
                                                                f.Close()
                                                            End Sub)
        Dim mkv = Mux("FLAC", Flac("a", "One"), Flac("b", "Two", "Other"))
        Console.WriteLine(String.Join(vbLf, Closed))
        For Each f In Directory.GetFiles(d, "*", SearchOption.AllDirectories)
            Console.WriteLine(f & "  " & New FileInfo(f).Length)
        Next
    End Sub

    <Fact>
    Public Sub ExploreAvchd()
        Directory.CreateDirectory(Path.Combine(d, "AVCHD", "old"))
        File.WriteAllText(Path.Combine(d, "AVCHD", "old", "junk.txt"), "x")
        Answer = DialogResult.Yes
        Check("CheckBoxMKVIso")
        Check("CheckBoxMKVShortNames")
        Dim mkv = Mux("AVCHD", Tone(Path.Combine(d, "a.wav"), 1), Tone(Path.Combine(d, "b.wav"), 1))
        Console.WriteLine(String.Join(vbLf, Closed))
        For Each f In Directory.GetFiles(d, "*", SearchOption.AllDirectories)
            Console.WriteLine(f & "  " & New FileInfo(f).Length)
        Next
        Console.WriteLine(Tool("isoinfo", "-l -i """ & Path.Combine(d, "Output.iso") & """"))
    End Sub
End Class

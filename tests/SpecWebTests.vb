' SpecWeb settings and playback: SpecWebSettings with its Gains, Speakers and Zag dialogs, opened from the Audio
' Conversion tool and from Application > Settings; SpecWeb ini files (per audio file, default, Open/Save As); Play/Stop
Imports AM = AudioMuxer.AudioMuxer

''' <summary>
''' Every test starts and ends with NoSpecWeb in a Finally, because the main window, the shared
''' globals and the AppData ini files are reused across tests; the dialog handlers are set up
''' through WhenShown before the click that opens each modal dialog, since that click blocks until
''' the dialog closes.
''' </summary>
Public Class SpecWebTests

#Region "Helpers"
    ''' <summary>
    ''' The SpecWeb executable under the program's AppData UserTools folder; both the path-picking
    ''' test and the Play test depend on it being there.
    ''' </summary>
    Private Shared ReadOnly Property SpecWebExe As String
        Get
            Return Path.Combine(AppData, "UserTools", "SpecWeb.exe")
        End Get
    End Property

    ''' <summary>
    ''' The default SpecWeb ini that Save Default writes and the program's start reads back;
    ''' NoSpecWeb deletes it so every test begins without one.
    ''' </summary>
    Private Shared ReadOnly Property DefaultIni As String
        Get
            Return Path.Combine(AppData, "Encoding", "SpecWeb.ini")
        End Get
    End Property

    ' Tools > Audio Conversion, SpecWeb Surround on, the files dropped, then SpecWeb Settings; the action runs on the dialog
    Private Shared Sub FromAudioConversion(ByVal m As AM, ByVal files() As String, ByVal action As Action(Of SpecWebSettings))
        ' Everything runs in one call on the UI thread; the handlers are set up first because the
        ' menu click at the end opens the tool modally and returns only after Cancel_Button.
        Run(Sub()
                WhenShown(Of AudioToolBox)(Sub(t)
                                               ' The helper ticks SpecWeb Surround itself and
                                               ' clears it again in the Finally, so the tool's
                                               ' checkbox does not carry over to the next test.
                                               Field(Of CheckBox)(t, "CheckBoxSpecWeb").Checked = True
                                               ' With an empty array nothing is dropped, so the
                                               ' settings dialog opens with no audio files; the
                                               ' ini-file test relies on this.
                                               If files.Length > 0 Then DropFiles(t, "TreeViewAudio", files)
                                               WhenShown(Of SpecWebSettings)(Sub(s)
                                                                                 Try
                                                                                     action(s)
                                                                                 Finally
                                                                                     ' Return is clicked only if the action left the
                                                                                     ' dialog open, so a failed assertion inside the
                                                                                     ' action still closes the modal dialog and unblocks
                                                                                     ' the settings click instead of hanging the test.
                                                                                     If s.Visible Then Click(s, "ButtonReturn")
                                                                                 End Try
                                                                             End Sub)
                                               Try
                                                   Click(t, "ButtonSpecWebSettings")
                                               Finally
                                                   ' These run even if the settings click threw, so the
                                                   ' modal tool always closes and the outer Run
                                                   ' returns.
                                                   Field(Of CheckBox)(t, "CheckBoxSpecWeb").Checked = False
                                                   Click(t, "Cancel_Button")
                                               End Try
                                           End Sub)
                Click(m, "AudioConversionToolStripMenuItem1")
            End Sub)
    End Sub

    ' The dialog's list: file nodes with their ini child nodes
    Private Shared Function Listed(ByVal s As SpecWebSettings) As List(Of String)
        ' Flattens the tree in order, with ini children indented by two spaces; files a and b give
        ' {a, "  a.ini", b, "  b.ini"}.
        Dim l As New List(Of String)
        For Each n As TreeNode In Field(Of TreeView)(s, "AudioList").Nodes
            l.Add(n.Text)
            For Each c As TreeNode In n.Nodes
                l.Add("  " & c.Text)
            Next
        Next
        Return l
    End Function

    Private Shared Function Ini(ByVal file As String) As String()
        ' Code page 28591 is ISO-8859-1, so each byte becomes one character and the lines compare
        ' exactly as written.
        Return IO.File.ReadAllLines(file, Text.Encoding.GetEncoding(28591))
    End Function

    ' Back to the SpecWeb state of a first start: no SpecWeb path, default settings, no default ini
    Private Shared Sub NoSpecWeb(ByVal m As AM)
        ' Removing both ini files means the Load below finds neither a stored SpecWeb path nor
        ' default SpecWeb settings.
        File.Delete(DefaultIni)
        File.Delete(Path.Combine(AppData, "AudioMuxer.ini"))
        ' The globals are shared fields that outlive each test, so they are emptied by hand as
        ' well as through the files.
        AM.glbSpecWebPath = ""
        AM.glbSpecWebIni = ""
        ' Load is rerun on the existing main window through reflection, redoing the start without
        ' creating a new form.
        Run(Sub() CallPrivate(m, "AudioMuxer_Load", m, EventArgs.Empty))
        ' The next test starts with the default message-box answer and an empty record of closed
        ' boxes.
        Answer = DialogResult.OK
        Closed.Clear()
    End Sub

    Private Shared Function Playing() As Boolean
        ' Counts every process on the machine named specweb, not only those this test started.
        Return Process.GetProcessesByName("specweb").Length > 0
    End Function
#End Region

    <Fact>
    Public Sub SettingsOfEachFileAreShownChangedAndSavedToItsIni()
        Dim m = MainWindow()
        NoSpecWeb(m)
        Dim d = NewFolder()
        Dim a = Tone(Path.Combine(d, "a.wav"), 1, 2, 48000, 24)
        Dim b = Tone(Path.Combine(d, "b.flac"), 1)
        ' Each audio file's ini sits beside it with the same base name, as the list assertion
        ' expects.
        Dim aIni = Path.Combine(d, "a.ini"), bIni = Path.Combine(d, "b.ini")
        Dim list As List(Of String) = Nothing
        Dim titles As New List(Of String)
        Dim shown As New List(Of String)
        Try
            FromAudioConversion(m, {a, b},
                Sub(s)
                    list = Listed(s)
                    titles.Add(s.Text)
                    ' The track bar counts tenths: 35 is shown as +3.5 and saved as pregain=3.5.
                    ' The change adds " *" to the title, the second title recorded.
                    Field(Of TrackBar)(s, "TrackBarPreGain").Value = 35
                    titles.Add(s.Text)
                    ' the three sub-dialogs
                    WhenShown(Of SpecWebSettingsGains)(Sub(g)
                                                           ' Same tenths scale: -20 is saved as lf=-2.
                                                           Field(Of TrackBar)(g, "TrackBarLFGain").Value = -20
                                                           Click(g, "ButtonReturn")
                                                       End Sub)
                    Click(s, "ButtonGainSettings")
                    WhenShown(Of SpecWebSettingsSpeakers)(Sub(k)
                                                              ' The Square preset is saved as
                                                              ' speakerangles=45,315,0,135,225.
                                                              Field(Of ComboBox)(k, "ComboBoxPresets").SelectedItem = "Square"
                                                              Click(k, "ButtonReturn")
                                                          End Sub)
                    ' Answer is set before the click because the click blocks while the advice box
                    ' is up, and the timer answers it with whatever Answer holds; it goes back to
                    ' OK right after.
                    Answer = DialogResult.Yes ' the Center Width advice for Square speakers: set it to 0
                    Click(s, "ButtonSpeakerSettings")
                    Answer = DialogResult.OK
                    WhenShown(Of SpecWebSettingsZag)(Sub(z)
                                                         ' Channel adjustment shows as "Automatic Peak Level
                                                         ' - Automatic Channel Adjustment" and is saved as
                                                         ' usezag=yes.
                                                         Field(Of CheckBox)(z, "CheckBoxChannelAdj").Checked = True
                                                         Click(z, "ButtonReturn")
                                                     End Sub)
                    Click(s, "ButtonZagGainSettings")
                    shown.Add(Field(Of TextBox)(s, "TextBoxLabAdditGainSettings").Text)
                    shown.Add(Field(Of TextBox)(s, "TextBoxLabSpeakerSettings").Text)
                    shown.Add(Field(Of TextBox)(s, "TextBoxLabZagGainSettings").Text)
                    ' Armed before Save, because Save shows a status message that would otherwise
                    ' stay open.
                    WhenShown(Of StatusMessage)(Sub(x) x.Close())
                    ' a.ini already exists when Save runs, since it was listed before anything was
                    ' saved; the "already exists" entry in Closed confirms the box was answered.
                    Answer = DialogResult.Yes ' overwrite the file's ini
                    Click(s, "ButtonSave")
                    Answer = DialogResult.OK
                    ' After the save the title loses its " *".
                    titles.Add(s.Text)
                    ' the other file shows its own settings, and back
                    Dim files = Field(Of TreeView)(s, "AudioList")
                    ' Selecting b's file node switches the title to b's ini and shows b's
                    ' untouched pregain of +0.0.
                    files.SelectedNode = files.Nodes(1)
                    titles.Add(s.Text)
                    shown.Add(Field(Of TextBox)(s, "TextBoxPreGain").Text)
                    ' Selecting a's ini child node brings back a's saved +3.5.
                    files.SelectedNode = files.Nodes(0).Nodes(0)
                    shown.Add(Field(Of TextBox)(s, "TextBoxPreGain").Text)
                End Sub)
            Assert.Equal({a, "  " & aIni, b, "  " & bIni}, list)
            Assert.Equal({"SpecWeb Settings - " & aIni, "SpecWeb Settings - " & aIni & " *", "SpecWeb Settings - " & aIni, "SpecWeb Settings - " & bIni}, titles)
            Assert.Contains(Closed, Function(x) x.StartsWith("AudioMuxer: File """ & aIni & """ already exists."))
            Assert.Equal({"Set !!!", "Square", "Automatic Peak Level - Automatic Channel Adjustment", "+0.0", "+3.5"}, shown)
            Dim saved = Ini(aIni)
            For Each line In {"pregain=3.5", "lf=-2", "speakerangles=45,315,0,135,225", "centerwidth=0", "usezag=yes"}
                Assert.Contains(line, saved)
            Next
            ' a's save leaves b.ini at its default pregain.
            Assert.Contains("pregain=0", Ini(bIni))
            ' Return hands the shown settings to the program
            Assert.Equal(35, AM.glbSWPreGain)
            Assert.Equal(aIni, AM.glbSpecWebIni)
        Finally
            NoSpecWeb(m)
        End Try
    End Sub

    ''' <summary>
    ''' The mono tone is accepted by the drop, but it is neither listed nor given an ini; the title
    ''' takes b's ini because b is the only listed file.
    ''' </summary>
    <Fact>
    Public Sub OnlyStereoWavAndFlacFilesAreListedWhateverTheirPlace()
        Dim m = MainWindow()
        NoSpecWeb(m)
        Dim d = NewFolder()
        Dim mono = Tone(Path.Combine(d, "mono.wav"), 1, 1)
        Dim b = Tone(Path.Combine(d, "b.flac"), 1)
        Dim list As List(Of String) = Nothing
        Dim title As String = Nothing
        Try
            FromAudioConversion(m, {mono, b}, Sub(s)
                                                  list = Listed(s)
                                                  title = s.Text
                                              End Sub)
            Assert.Equal({b, "  " & Path.Combine(d, "b.ini")}, list)
            Assert.Equal("SpecWeb Settings - " & Path.Combine(d, "b.ini"), title)
            Assert.False(File.Exists(Path.Combine(d, "mono.ini")))
        Finally
            NoSpecWeb(m)
        End Try
    End Sub

    <Fact>
    Public Sub FileWhoseIniCannotBeWrittenIsListedWithTheCurrentSettings()
        Dim m = MainWindow()
        NoSpecWeb(m)
        Dim d = NewFolder()
        Dim b = Tone(Path.Combine(d, "b.flac"), 1)
        ' With a folder named b.ini, the ini cannot be written. The file is then listed without an
        ' ini child, the title has no file part, and the pregain stays at the default +0.0.
        Directory.CreateDirectory(Path.Combine(d, "b.ini")) ' in the way of the ini file
        Dim list As List(Of String) = Nothing
        Dim title As String = Nothing, pregain As String = Nothing
        Try
            FromAudioConversion(m, {b}, Sub(s)
                                            list = Listed(s)
                                            title = s.Text
                                            pregain = Field(Of TextBox)(s, "TextBoxPreGain").Text
                                        End Sub)
            Assert.Equal({b}, list)
            Assert.Equal("SpecWeb Settings", title)
            Assert.Equal("+0.0", pregain)
        Finally
            NoSpecWeb(m)
        End Try
    End Sub

    <Fact>
    Public Sub FromApplicationSettingsTheDefaultIniIsSavedAndReadAtTheNextStart()
        Dim m = MainWindow()
        NoSpecWeb(m)
        Dim list As List(Of String) = Nothing
        Dim version As String = Nothing
        Try
            Run(Sub()
                    ' The Settings menu opens AppSettings modally, so this handler and the ones
                    ' nested in it are armed before that click.
                    WhenShown(Of AppSettings)(
                        Sub(f)
                            ' the template editor leaves its colour in glbArgumentString
                            WhenShown(Of InputTemplate)(Sub(t) Click(t, "Cancel_Button"))
                            Click(f, "ButtonTemplAdd")
                            WhenShown(Of AppSettingsSpecWeb)(
                                Sub(w)
                                    ' Choose is armed before ButtonSpecWeb, which shows the open
                                    ' dialog; picking SpecWeb.exe sets the path and fills the
                                    ' version label.
                                    Choose(Field(Of FileDialog)(w, "OpenFileDialog"), SpecWebExe)
                                    Click(w, "ButtonSpecWeb")
                                    version = Field(Of TextBox)(w, "TextBoxLabSWVersion").Text
                                    ' Opened from Application Settings, the dialog has no audio
                                    ' files, so the list stays empty.
                                    WhenShown(Of SpecWebSettings)(Sub(s)
                                                                      list = Listed(s)
                                                                      Field(Of ComboBox)(s, "ComboBoxMethod").SelectedItem = "Slice"
                                                                      WhenShown(Of StatusMessage)(Sub(x) x.Close())
                                                                      ' Save Default writes the default ini with
                                                                      ' mode=slice and a commented-out ";keepresult=no"
                                                                      ' line.
                                                                      Click(s, "ButtonSaveDefault")
                                                                      Click(s, "ButtonReturn")
                                                                  End Sub)
                                    Click(w, "ButtonSpecWebSettings")
                                    Click(w, "Cancel_Button")
                                End Sub)
                            ' This opens AppSettingsSpecWeb modally, running the handler set up
                            ' above.
                            Click(f, "ButtonSpecWeb")
                            ' ButtonSave shows a status message, which this handler closes.
                            WhenShown(Of StatusMessage)(Sub(x) x.Close())
                            Click(f, "ButtonSave")
                        End Sub)
                    Click(m, "SettingsToolStripMenuItem")
                End Sub)
            Assert.Empty(list)
            Assert.Equal("Version: 1.5", version)
            Assert.Equal(SpecWebExe, AM.glbSpecWebPath)
            Assert.Contains("mode=slice", Ini(DefaultIni))
            Assert.Contains(";keepresult=no", Ini(DefaultIni))
            ' next start: SpecWeb path from AudioMuxer.ini, settings from the default SpecWeb ini
            AM.glbSpecWebPath = "" : AM.glbSWMethod = "ArcTan" : AM.glbSpecWebIni = ""
            Run(Sub() CallPrivate(m, "AudioMuxer_Load", m, EventArgs.Empty))
            Assert.Equal(SpecWebExe, AM.glbSpecWebPath)
            Assert.Equal("Slice", AM.glbSWMethod)
            Assert.Equal(AM.glbSpecWebDefaultIni, AM.glbSpecWebIni)
        Finally
            NoSpecWeb(m)
        End Try
    End Sub

    <Fact>
    Public Sub IniFileIsOpenedWithItsRulesAndSavedAs()
        Dim m = MainWindow()
        NoSpecWeb(m)
        Dim d = NewFolder()
        Dim mine = Path.Combine(d, "mine.ini"), copy = Path.Combine(d, "copy.SpecWeb.ini")
        ' The ini has an out-of-range pregain, mode keys in two sections, only three speaker
        ' angles, a pre-Zag VST and Zag turned off.
        File.WriteAllLines(mine, {"[gain]", "pregain=99", "[method]", "mode=slice", "[arctan]", "speakerangles=10,20,30", "mode=sum",
                                  "[prezagvst]", "usevst=yes", "[zag]", "usezag=no"})
        Dim shown As New List(Of String)
        Try
            ' No files are dropped, so the settings come only from the opened ini.
            FromAudioConversion(m, {}, Sub(s)
                                           Choose(Field(Of FileDialog)(s, "OpenFileDialog"), mine)
                                           Click(s, "OpenSpecWebIniToolStripMenuItem")
                                           shown.Add(Field(Of ComboBox)(s, "ComboBoxMethod").SelectedItem)
                                           shown.Add(Field(Of ComboBox)(s, "ComboBoxArcTanMode").SelectedItem)
                                           shown.Add(Field(Of TextBox)(s, "TextBoxPreGain").Text)
                                           shown.Add(Field(Of TextBox)(s, "TextBoxLabSpeakerSettings").Text)
                                           shown.Add(Field(Of CheckBox)(s, "CheckBoxUseZag").Checked.ToString())
                                           shown.Add(Field(Of TextBox)(s, "TextBoxLabZagGainSettings").Text)
                                           ' The copy's name has a double extension, and it is
                                           ' saved under that full name.
                                           Choose(Field(Of FileDialog)(s, "SaveFileDialog"), copy)
                                           WhenShown(Of StatusMessage)(Sub(x) x.Close())
                                           Click(s, "SaveAsToolStripMenuItem")
                                       End Sub)
            ' pregain out of range is left at its value, wrong speaker angles give ITU 5.1, the limiter needs Zag (normalize only)
            Assert.Equal({"Slice", "Sum", "+0.0", "ITU 5.1", "True", "Automatic Peak Level - Normalize Only"}, shown)
            Dim saved = Ini(copy)
            ' The copy holds the corrected values (pregain=0, the ITU 5.1 angles, usezag=normonly)
            ' while keeping usevst=yes and both mode keys.
            For Each line In {"mode=slice", "mode=sum", "pregain=0", "speakerangles=30,330,0,110,250", "usevst=yes", "usezag=normonly"}
                Assert.Contains(line, saved)
            Next
        Finally
            NoSpecWeb(m)
        End Try
    End Sub

    <Fact>
    Public Sub PlayRunsSpecWebOnTheSelectedFileAndStopEndsIt()
        Dim m = MainWindow()
        NoSpecWeb(m)
        Dim d = NewFolder()
        Dim b = Tone(Path.Combine(d, "b.flac"), 5)
        Dim errorWithoutPath As String = Nothing
        Dim started, stopped As Boolean
        Try
            FromAudioConversion(m, {b}, Sub(s)
                                            ' NoSpecWeb emptied the SpecWeb path, so this first
                                            ' Play leaves an error in glbReturnString instead of
                                            ' starting anything.
                                            Click(s, "ButtonPlay")
                                            errorWithoutPath = AM.glbReturnString
                                            ' The path is set on the global directly, without
                                            ' going through the settings dialogs.
                                            AM.glbSpecWebPath = SpecWebExe
                                            Click(s, "ButtonPlay")
                                            Dim t = DateTime.Now
                                            ' Polls every 100 ms for up to 4 s on the UI thread;
                                            ' blocking here is fine because playback is a separate
                                            ' process.
                                            Do Until Playing() Or (DateTime.Now - t).TotalSeconds > 4
                                                Threading.Thread.Sleep(100)
                                            Loop
                                            ' Read again after the loop, so a timeout leaves
                                            ' started False.
                                            started = Playing()
                                            Click(s, "ButtonStopPlaying")
                                            t = DateTime.Now
                                            ' After Stop, waits up to 2 s for the process to end.
                                            Do While Playing() And (DateTime.Now - t).TotalSeconds < 2
                                                Threading.Thread.Sleep(100)
                                            Loop
                                            stopped = Not Playing()
                                        End Sub)
            Assert.StartsWith("ERROR: Location of SpecWeb.exe not defined", errorWithoutPath)
            Assert.True(started)
            Assert.True(stopped)
        Finally
            NoSpecWeb(m)
        End Try
    End Sub

End Class

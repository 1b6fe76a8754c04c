' Project (File menu), Application settings (AudioMuxer.ini), Version check at the start
Imports AM = AudioMuxer.AudioMuxer

''' <summary>
''' Covers three areas of the program, each driven through the shared main window returned by
''' MainWindow(): saving, clearing and loading a project from the File menu; the settings dialog
''' writing AudioMuxer.ini and the restart reading it back; and the version check at start. Each
''' test first calls NoProject so it begins with empty lists and an empty Closed list. Settings
''' tests end with DefaultSettings, which deletes the ini and reruns the load so the next test sees
''' first-start values. Any handler for a dialog (WhenShown, Choose, Answer) is set up before the
''' click that opens the dialog, because the dialog's code runs inside that click.
''' </summary>
Public Class ProjectAndSettingsTests

#Region "Helpers"

    ''' <summary>
    ''' Flattens the audio tree into one list, indenting two spaces per level. For example, a file
    ''' with two child nodes and two nodes below them gives five entries. This lets a whole tree be
    ''' compared with one Assert.Equal.
    ''' </summary>
    Private Shared Function AudioTexts(ByVal m As AM) As List(Of String)
        Dim l As New List(Of String)
        For Each n As TreeNode In Field(Of TreeView)(m, "AudioList").Nodes
            l.Add(n.Text)
            For Each c As TreeNode In n.Nodes
                l.Add("  " & c.Text)
                For Each cc As TreeNode In c.Nodes
                    l.Add("    " & cc.Text)
                Next
            Next
        Next
        Return l
    End Function

    ' Empty lists, no project, no change mark: the state every test starts from and leaves
    Private Shared Sub NoProject(ByVal m As AM)
        ' The list and title changes happen on the window's controls, so they go inside Run; the
        ' Answer and Closed resets below stay outside it.
        Run(Sub()
                CallPrivate(m, "ClearLists")
                AM.glbNameOfProjectFile = ""
                If Field(Of ComboBox)(m, "ComboBoxOutputFormat").SelectedItem <> "MKV" Then Field(Of ComboBox)(m, "ComboBoxOutputFormat").SelectedItem = "MKV"
                Field(Of ComboBox)(m, "ComboBoxFlacLevel").SelectedItem = "8"
                CallPrivate(m, "UpdateTitleBar", False, True)
            End Sub)
        ' Resetting Answer to OK and emptying Closed means a test's checks on Closed see only its
        ' own messages, and a prompt left over from the previous test is not answered with Yes or
        ' No.
        Answer = DialogResult.OK
        Closed.Clear()
    End Sub

    ' The program's start again (AudioMuxer_Load: defaults, AudioMuxer.ini, version check), as at the next run
    Private Shared Sub StartAgain(ByVal m As AM)
        ' Calls the private load handler by reflection, with the window as sender, on the same
        ' window object. The AM.glb values are Shared, so defaults and ini values are written
        ' straight over whatever the previous test left.
        Run(Sub() CallPrivate(m, "AudioMuxer_Load", m, EventArgs.Empty))
    End Sub

    Private Shared ReadOnly Property IniFile As String
        Get
            ' This is the ini that StartAgain reads and the Save button of the settings dialog
            ' writes; deleting it gives the state of a first start.
            Return Path.Combine(AppData, "AudioMuxer.ini")
        End Get
    End Property
#End Region

#Region "Project"
    <Fact>
    Public Sub ProjectIsSavedMarkedClearedAndLoadedBack()
        Dim m = MainWindow()
        NoProject(m)
        Dim d = NewFolder()
        Dim a = Tone(Path.Combine(d, "a.wav"), 1)
        ' b is a mono FLAC, so the two files differ in format and channels.
        Dim b = Tone(Path.Combine(d, "b.flac"), 1, 1)
        Dim img = Path.Combine(d, "c.png")
        Tool("ffmpeg", "-v error -f lavfi -i color=c=red:s=64x48 -frames:v 1 """ & img & """")
        Dim proj = Path.Combine(d, "p.project.txt")
        Try
            Run(Sub()
                    DropFiles(m, "AudioList", a, b)
                    DropFiles(m, "ImageList", img)
                    Field(Of ComboBox)(m, "ComboBoxOutputFormat").SelectedItem = "DVD"
                End Sub)
            ' Snapshot of the tree before saving; the load at the end of the test must rebuild
            ' exactly this.
            Dim audio = Run(Function() AudioTexts(m))
            ' Two files, each with its own node plus two child nodes (info and tags) and no
            ' chapters, give 3 × 2 = 6 entries.
            Assert.Equal(6, audio.Count)
            ' Save Project (no project yet) goes to Save As
            Run(Sub()
                    Choose(Field(Of FileDialog)(m, "SaveFileDialog"), proj)
                    Click(m, "SaveProjectToolStripMenuItem")
                End Sub)
            Assert.Equal("AudioMuxer 0.9.6.2 - " & proj, Run(Function() m.Text))
            ' Project lines are key=value. Code page 28591 (ISO-8859-1) maps each byte to one
            ' character, so paths compare as written.
            Assert.Contains("glbAudioFile=" & b, File.ReadAllLines(proj, Text.Encoding.GetEncoding(28591)))
            ' A change marks the title; Clear asks to save it (Yes) and empties the lists
            Run(Sub() Field(Of ComboBox)(m, "ComboBoxFlacLevel").SelectedItem = "5")
            ' Any option change after saving appends " *" to the title.
            Assert.EndsWith(" *", Run(Function() m.Text))
            ' Yes answers the save prompt of Clear; Answer is put back to OK right away so later
            ' message boxes are not answered Yes.
            Answer = DialogResult.Yes
            Run(Sub() Click(m, "ClearProjectToolStripMenuItem"))
            Answer = DialogResult.OK
            Assert.Contains(Closed, Function(s) s.StartsWith("Warning: The project """ & proj & """ has been changed."))
            Assert.Empty(Run(Function() AudioTexts(m)))
            Assert.Equal(0, Run(Function() Field(Of ListBox)(m, "ImageList").Items.Count))
            ' After Clear the title loses both the project path and the change mark.
            Assert.Equal("AudioMuxer 0.9.6.2", Run(Function() m.Text))
            ' Load Project: lists, options and title come back
            Run(Sub()
                    ' These options are set to other values before loading, so the later checks
                    ' prove the project restored them rather than leaving them in place.
                    Field(Of ComboBox)(m, "ComboBoxOutputFormat").SelectedItem = "MKV"
                    Field(Of ComboBox)(m, "ComboBoxFlacLevel").SelectedItem = "8"
                    Choose(Field(Of FileDialog)(m, "OpenFileDialog"), proj)
                    Click(m, "LoadProjectToolStripMenuItem")
                End Sub)
            Assert.Equal(audio, Run(Function() AudioTexts(m)))
            Assert.Equal({img}, Run(Function() Field(Of ListBox)(m, "ImageList").Items.Cast(Of String).ToArray()))
            Assert.Equal("DVD", Run(Function() Field(Of ComboBox)(m, "ComboBoxOutputFormat").SelectedItem))
            Assert.Equal("5", AM.glbFlacLevel)
            Assert.Equal("AudioMuxer 0.9.6.2 - " & proj, Run(Function() m.Text))
        Finally
            NoProject(m)
        End Try
    End Sub

    <Fact>
    Public Sub LoadTakesMovedFilesFromTheProjectFolderAndLeavesOutMissingOnes()
        Dim m = MainWindow()
        NoProject(m)
        Dim d = NewFolder()
        Tone(Path.Combine(d, "a.wav"), 2)
        File.WriteAllBytes(Path.Combine(d, "c.png"), {0})
        Dim proj = Path.Combine(d, "moved.project.txt")
        ' Each glbAudioFile line starts an entry, and the info, tags and chapter lines after it
        ' belong to that file. All paths point to a folder that does not exist. Only a.wav and
        ' c.png are in the project folder, so load must find them there by file name and drop
        ' gone.wav and none.png.
        File.WriteAllLines(proj, {"glbDefaultOutput=MKV",
            "glbAudioFile=/old/place/a.wav", "glbAudioInfo=PCM (16bits) | 48000Hz | 1 536 kb/s | 2Ch | Wave", "glbAudioTags=00:00:02.000 |  |  |  |  |  | a | 01",
            "glbAudioChapter=00:00:00.000 | One | 01", "glbAudioChapter=00:00:01.000 | Two | 02",
            "glbAudioFile=/old/place/gone.wav", "glbAudioInfo=PCM", "glbAudioTags=00:00:01.000", "glbAudioChapter=00:00:00.000 | Lost | 01",
            "glbImageFile=/old/place/c.png | DEFAULT", "glbImageFile=/old/place/none.png"})
        Try
            Run(Sub()
                    Choose(Field(Of FileDialog)(m, "OpenFileDialog"), proj)
                    Click(m, "LoadProjectToolStripMenuItem")
                End Sub)
            ' The moved file gets the project folder joined with a backslash. Its info, tags and
            ' both chapters stay, while the gone.wav entry and its "Lost" chapter are left out
            ' entirely.
            Assert.Equal({d & "\a.wav", "  PCM (16bits) | 48000Hz | 1 536 kb/s | 2Ch | Wave", "  00:00:02.000 |  |  |  |  |  | a | 01",
                          "    00:00:00.000 | One | 01", "    00:00:01.000 | Two | 02"}, Run(Function() AudioTexts(m)))
            ' The image keeps its " | DEFAULT" suffix after the path is replaced.
            Assert.Equal({d & "\c.png | DEFAULT"}, Run(Function() Field(Of ListBox)(m, "ImageList").Items.Cast(Of String).ToArray()))
            ' Both missing files are reported together in a single warning, not one message each.
            Dim warning = Assert.Single(Closed, Function(s) s.StartsWith("Warning: The following files of the project have not been found"))
            Assert.Contains("/old/place/gone.wav", warning)
            Assert.Contains("/old/place/none.png", warning)
        Finally
            NoProject(m)
        End Try
    End Sub

    <Fact>
    Public Sub ClearWithoutProjectAsksAndKeepsTheListsOnNo()
        Dim m = MainWindow()
        NoProject(m)
        Dim d = NewFolder()
        Dim a = Tone(Path.Combine(d, "a.wav"), 1)
        Try
            Run(Sub() DropFiles(m, "AudioList", a))
            ' With no project file, Clear warns that the lists are not empty; No keeps them, and
            ' Yes on the second click empties them.
            Answer = DialogResult.No
            Run(Sub() Click(m, "ClearProjectToolStripMenuItem"))
            Assert.Contains(Closed, Function(s) s.StartsWith("Warning: The list of Audio or Image files is not empty."))
            Assert.Equal(a, Run(Function() AudioTexts(m)(0)))
            Answer = DialogResult.Yes
            Run(Sub() Click(m, "ClearProjectToolStripMenuItem"))
            Assert.Empty(Run(Function() AudioTexts(m)))
        Finally
            NoProject(m)
        End Try
    End Sub
#End Region

#Region "Application settings"
    ' Opens Application > Settings, runs the action on the dialog, then presses Save (or Cancel)
    Private Shared Sub Settings(ByVal m As AM, ByVal action As Action(Of AppSettings), Optional ByVal save As Boolean = True)
        Run(Sub()
                ' The handler must be registered before the menu click, since the settings dialog
                ' only runs inside that click.
                WhenShown(Of AppSettings)(Sub(f)
                                              action(f)
                                              ' Save shows a StatusMessage; its closing handler is
                                              ' registered before Save is pressed so the test does
                                              ' not stop there.
                                              WhenShown(Of StatusMessage)(Sub(s) s.Close())
                                              Click(f, If(save, "ButtonSave", "ButtonCancel"))
                                          End Sub)
                Click(m, "SettingsToolStripMenuItem")
            End Sub)
    End Sub

    ' Back to the defaults of a first start (no AudioMuxer.ini)
    Private Shared Sub DefaultSettings(ByVal m As AM)
        ' Without an ini, the load falls back to first-start defaults; NoProject then empties the
        ' lists again.
        File.Delete(IniFile)
        StartAgain(m)
        NoProject(m)
    End Sub

    <Fact>
    Public Sub SettingsAreSavedToTheIniAndReadAtTheNextStart()
        Dim m = MainWindow()
        NoProject(m)
        Try
            Settings(m, Sub(f)
                            Field(Of CheckBox)(f, "CheckBoxReflection").Checked = True
                            Field(Of ComboBox)(f, "ComboBoxOrientation").SelectedItem = "Top"
                            Field(Of TextBox)(f, "TextBoxPx").Text = "300"
                            ' template editor: a new line with size and colour
                            WhenShown(Of InputTemplate)(Sub(t)
                                                            Field(Of TextBox)(t, "TextBoxText").Text = "%album% = live"
                                                            Field(Of NumericUpDown)(t, "NumericUpDownSize").Value = 80
                                                            Field(Of CheckBox)(t, "CheckBoxColor").Checked = True
                                                            Click(t, "OK_Button")
                                                        End Sub)
                            Click(f, "ButtonTemplAdd")
                            ' MKV options sub-dialog
                            WhenShown(Of AppSettingsMKV)(Sub(k)
                                                             Field(Of TextBox)(k, "TextBoxChapterFormat").Text = "%tracknumber% - %title%"
                                                             ' The MKV sub-dialog is closed with Cancel, yet the
                                                             ' test expects its chapter format in the ini.
                                                             Click(k, "Cancel_Button")
                                                         End Sub)
                            Click(f, "ButtonMKVOptions")
                        End Sub)
            Dim ini = File.ReadAllLines(IniFile, Text.Encoding.GetEncoding(28591))
            Assert.Contains("glbThumbReflection=True", ini)
            Assert.Contains("glbThumbWidth=300", ini)
            Assert.Contains("glbTemplate=%album% = live | 80% | #FFFFFF", ini)
            Assert.Contains("glbMKVChapterFormat=%tracknumber% - %title%", ini)
            ' the next start reads them again
            AM.glbThumbWidth = 1 : AM.glbTemplate = "" : AM.glbMKVChapterFormat = "" : AM.glbOrientation = ""
            StartAgain(m)
            Assert.True(AM.glbThumbReflection)
            Assert.Equal(300, AM.glbThumbWidth)
            Assert.Equal("Top", AM.glbOrientation)
            ' glbTemplate holds every template line joined by CRLF, with the added line last.
            Assert.EndsWith(vbCrLf & "%album% = live | 80% | #FFFFFF", AM.glbTemplate)
            Assert.Equal("%tracknumber% - %title%", AM.glbMKVChapterFormat)
            Assert.Empty(Closed)
            Dim shown As String() = Nothing
            ' Reopening the dialog and cancelling shows what it loads from the current values
            ' without writing the ini again.
            Settings(m, Sub(f) shown = {Field(Of TextBox)(f, "TextBoxPx").Text, Field(Of ListView)(f, "ListViewTemplate").Items.Cast(Of ListViewItem).Last().Text}, save:=False)
            Assert.Equal({"300", "%album% = live | 80% | #FFFFFF"}, shown)
        Finally
            DefaultSettings(m)
        End Try
    End Sub

    <Fact>
    Public Sub SurcodeProgressOptionIsShownSavedAndReadAgain()
        Dim m = MainWindow()
        NoProject(m)
        Dim visible As Boolean
        Try
            ' With glbDTSEncoder set, the settings dialog shows the progress option; the test
            ' records its visibility.
            AM.glbDTSEncoder = True
            Settings(m, Sub(f)
                            visible = Field(Of CheckBox)(f, "CheckBoxSurcodeEncoderProgress").Visible
                            Field(Of CheckBox)(f, "CheckBoxSurcodeEncoderProgress").Checked = True
                        End Sub)
            Assert.True(visible)
            Assert.Contains("glbSurcodeEncoderProgress=True", File.ReadAllLines(IniFile))
            ' Cleared before the restart so that True afterwards comes from the ini.
            AM.glbSurcodeEncoderProgress = False
            StartAgain(m)
            Assert.True(AM.glbSurcodeEncoderProgress)
        Finally
            AM.glbDTSEncoder = False
            DefaultSettings(m)
        End Try
    End Sub

    <Fact>
    Public Sub NeroDecoderOptionTakesEffectWithoutRestart()
        Dim m = MainWindow()
        NoProject(m)
        Try
            Settings(m, Sub(f)
                            WhenShown(Of AppSettingsAAC)(Sub(k)
                                                             Field(Of CheckBox)(k, "CheckBoxNeroAudioDecoder").Checked = True
                                                             Click(k, "Cancel_Button")
                                                         End Sub)
                            Click(f, "ButtonAACSettings")
                        End Sub)
            ' Checked right after the dialog closes, with no StartAgain, so the Nero option must
            ' take effect at once.
            Assert.True(AM.glbNeroAudioDecoder)
            Assert.Contains("glbNeroAudioDecoder=True", File.ReadAllLines(IniFile))
        Finally
            DefaultSettings(m)
        End Try
    End Sub

    <Fact>
    Public Sub FreeDtsEncoderIsKeptOnlyWhenItsUseIsConfirmed()
        Dim m = MainWindow()
        NoProject(m)
        Dim exe = Path.Combine(AppData, "UserTools", "ffdcaenc.exe")
        Dim shown As New List(Of String)
        Try
            ' On the first pass the confirm dialog is closed unchecked and the path box stays "";
            ' on the second, confirming keeps the exe.
            For Each confirm In {False, True}
                Settings(m, Sub(f)
                                WhenShown(Of AppSettingsFreeDTS)(Sub(k)
                                                                     WhenShown(Of AppFreeDTSConfirm)(Sub(c)
                                                                                                         ' A single-line If: both the check and the OK click
                                                                                                         ' belong to the Then branch, and Else only closes
                                                                                                         ' the dialog.
                                                                                                         If confirm Then Field(Of CheckBox)(c, "CheckBoxConfirm").Checked = True : Click(c, "ButtonOK") Else c.Close()
                                                                                                     End Sub)
                                                                     Choose(Field(Of FileDialog)(k, "OpenFileDialog"), exe)
                                                                     Click(k, "ButtonFreeDTS")
                                                                     shown.Add(Field(Of TextBox)(k, "TextBoxFreeDTS").Text)
                                                                     Click(k, "Cancel_Button")
                                                                 End Sub)
                                Click(f, "ButtonFreeDTS")
                            End Sub)
            Next
            Assert.Equal({"", exe}, shown)
            Assert.Equal(exe, AM.glbFreeDTSPath)
            Assert.Contains("glbFreeDTSPath=" & exe, File.ReadAllLines(IniFile))
        Finally
            ' The path is cleared before DefaultSettings because the global is not reset by
            ' deleting the ini alone.
            AM.glbFreeDTSPath = ""
            DefaultSettings(m)
        End Try
    End Sub

    <Fact>
    Public Sub TemplateIsSavedToAFileAndLoadedBack()
        Dim m = MainWindow()
        NoProject(m)
        Dim template = Path.Combine(NewFolder(), "mine.template.txt")
        Dim before As String() = Nothing, after As String() = Nothing
        Settings(m, Sub(f)
                        Dim list = Field(Of ListView)(f, "ListViewTemplate")
                        before = list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                        Choose(Field(Of FileDialog)(f, "SaveFileDialogTemplate"), template)
                        Click(f, "ButtonTemplSave")
                        ' The first line is deleted after saving, so a loaded list equal to the
                        ' saved one proves the template file was read back.
                        list.Items(0).Selected = True
                        Click(f, "ButtonTemplDelete")
                        Choose(Field(Of FileDialog)(f, "OpenFileDialogTemplate"), template)
                        Click(f, "ButtonTemplLoad")
                        after = list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                    End Sub, save:=False)
        ' The default template has several lines, so the round trip covers more than a single
        ' line.
        Assert.True(before.Length > 1)
        Assert.Equal(before, after)
        ' Cancel leaves the ini unwritten, and template save and load work on their own file.
        Assert.False(File.Exists(IniFile))
    End Sub

    <Fact>
    Public Sub TemplateLineIsEditedWithItsSizeAndColour()
        Dim m = MainWindow()
        NoProject(m)
        Dim shown As Object() = Nothing
        Dim edited As String = Nothing
        Settings(m, Sub(f)
                        Dim list = Field(Of ListView)(f, "ListViewTemplate")
                        ' The list text is written directly, so the editor must split it into
                        ' text, size and colour.
                        list.Items(0).Text = "%title% | 120% | #FF0000"
                        list.Items(0).Selected = True
                        WhenShown(Of InputTemplate)(Sub(t)
                                                        shown = {Field(Of TextBox)(t, "TextBoxText").Text, Field(Of NumericUpDown)(t, "NumericUpDownSize").Value, Field(Of CheckBox)(t, "CheckBoxColor").Checked}
                                                        Field(Of TextBox)(t, "TextBoxText").Text = "%artist% | %album%"
                                                        Click(t, "OK_Button")
                                                    End Sub)
                        Click(f, "ButtonTemplEdit")
                        edited = list.Items(0).Text
                    End Sub, save:=False)
        ' NumericUpDown.Value is Decimal, hence 120D.
        Assert.Equal(New Object() {"%title%", 120D, True}, shown)
        ' The " | " typed into the text is removed, leaving two spaces, and the kept size and
        ' colour are appended again.
        Assert.Equal("%artist%  %album% | 120% | #FF0000", edited)
    End Sub

    <Fact>
    Public Sub IniValuesOutOfRangeAreIgnoredAndAnUnreadableIniIsReported()
        Dim m = MainWindow()
        NoProject(m)
        Try
            ' Each value is split at the first "=" only, so "a = b = c" and "%title%=x" survive
            ' whole. A width of 5000 falls back to 150 and output AVI falls back to MKV, while
            ' orientation Center is kept; none of these shows a message.
            File.WriteAllLines(IniFile, {"glbThumbWidth=5000", "glbDefaultOutput=AVI", "glbOrientation=Center",
                                         "glbTemplate=a = b = c", "glbTemplate=%title%", "glbMKVChapterFormat=%title%=x"})
            StartAgain(m)
            Assert.Equal(150, AM.glbThumbWidth)
            Assert.Equal("MKV", AM.glbDefaultOutput)
            Assert.Equal("Center", AM.glbOrientation)
            Assert.Equal("a = b = c" & vbCrLf & "%title%", AM.glbTemplate)
            Assert.Equal("%title%=x", AM.glbMKVChapterFormat)
            Assert.Empty(Closed)
            ' A font line whose size is not a number makes the whole read fail, and that is
            ' reported as one warning.
            File.WriteAllLines(IniFile, {"glbFont=Arial,big,0"})
            StartAgain(m)
            Assert.Contains(Closed, Function(s) s.StartsWith("Warning: Error reading AudioMuxer.ini file."))
        Finally
            DefaultSettings(m)
        End Try
    End Sub
#End Region

#Region "Version check"
    <Fact>
    Public Sub StartWithAutoUpdateChecksQuietlyAndGoesOn()
        Dim m = MainWindow()
        NoProject(m)
        File.Delete(IniFile)
        ' A marker value; the start must reset it to "" without showing a dialog, downloading
        ' anything or hiding the window.
        AM.glbReturnString = "not checked"
        StartAgain(m)
        Assert.True(AM.glbAutoUpdate)
        Assert.Equal("", AM.glbReturnString)
        Assert.Empty(Closed)
        Assert.False(AM.glbNewVersionDownloaded)
        Assert.True(Run(Function() m.Visible))
    End Sub
#End Region

End Class

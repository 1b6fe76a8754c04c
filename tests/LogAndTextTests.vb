' Convert a CUE file's text format (Tools > Convert Text Format of CUE File -> DialogConvertText) and
' Logs and About (Show Logfile -> DialogLogReport, Debug Log Alt+D -> debug.log, About box)
Public Class LogAndTextTests

    ''' <summary>
    ''' Code page 28591 is ISO-8859-1, with one byte per character. The tests use it to build the
    ''' bytes expected in a saved file and to read a saved log without any multi-byte decoding.
    ''' </summary>
    Private Shared ReadOnly Latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)

    ' Opens a CUE file with the Tools menu entry and works the text dialog with the given action
    Private Shared Sub ConvertText(ByVal cueFile As String, ByVal action As Action(Of Global.AudioMuxer.DialogConvertText))
        Dim m = MainWindow()
        ' Emptied first so that the tests' checks on Closed see only what this conversion
        ' produced.
        Closed.Clear()
        Run(Sub()
                ' The handler is registered before the menu click because the click shows the
                ' dialog modally. The test action runs inside the open dialog, and the OK press
                ' closes it so that Run can return.
                WhenShown(Of Global.AudioMuxer.DialogConvertText)(Sub(f)
                                                                       action(f)
                                                                       Field(Of Button)(f, "OK_Button").PerformClick()
                                                                   End Sub)
                ' The open dialog is answered before the click that shows it, so the menu entry
                ' receives this CUE file.
                Choose(Field(Of FileDialog)(m, "OpenFileDialog"), cueFile)
                Click(m, "ConvertFormatOfCueFileToolStripMenuItem")
            End Sub)
    End Sub

    ' Alt+D, as the keyboard gives it to the main window; returns the notice shown
    Private Shared Function PressAltD() As String
        Dim m = MainWindow()
        Dim notice As String = Nothing
        Run(Sub()
                WhenShown(Of Global.AudioMuxer.StatusMessage)(Sub(f)
                                                                   notice = Field(Of Label)(f, "TextLabel1").Text
                                                                   f.Close()
                                                               End Sub)
                ' 0x104 is the Windows system key-down message, which is what Alt+letter
                ' combinations arrive as. Together with the Alt|D key data, ProcessCmdKey sees the
                ' same call a real key press would produce.
                Dim msg As Message = Message.Create(m.Handle, &H104, CType(Keys.D, IntPtr), IntPtr.Zero)
                CallPrivate(m, "ProcessCmdKey", msg, Keys.Alt Or Keys.D)
            End Sub)
        ' Stays Nothing if pressing the key showed no StatusMessage.
        Return notice
    End Function

    <Fact>
    Public Sub CueTextReadAsUtf8IsSavedAsLatin1()
        Dim d = NewFolder()
        Dim cueFile = Path.Combine(d, "album.cue")
        Dim saved = Path.Combine(d, "album.latin1.cue")
        ' The file is written as UTF-8 without a byte order mark. The conversion dialog therefore
        ' has no marker telling it the encoding.
        File.WriteAllText(cueFile, "PERFORMER ""Café Müller""" & vbCrLf & "TITLE ""Album""" & vbCrLf, New Text.UTF8Encoding(False))
        Dim shown As New List(Of String)
        ConvertText(cueFile, Sub(f)
                                 shown.Add(Field(Of Control)(f, "TextBoxReport").Text)
                                 Field(Of Button)(f, "ButtonUTF8").PerformClick()
                                 shown.Add(Field(Of Control)(f, "TextBoxReport").Text)
                                 Choose(Field(Of FileDialog)(f, "SaveFileDialog"), saved)
                                 Field(Of Button)(f, "ButtonSave").PerformClick()
                             End Sub)
        ' First read: each UTF-8 pair of bytes shows up as two characters. For example, é is bytes
        ' C3 A9, which appear as "Ã©". After ButtonUTF8 the same text is decoded correctly
        ' (shown(1)).
        Assert.StartsWith("PERFORMER ""CafÃ© MÃ¼ller""", shown(0))
        Assert.StartsWith("PERFORMER ""Café Müller""", shown(1))
        ' The saved file must be byte-for-byte Latin-1, so é is written as one byte rather than
        ' the two it had in the source.
        Assert.Equal(Latin1.GetBytes("PERFORMER ""Café Müller""" & vbCrLf & "TITLE ""Album""" & vbCrLf), File.ReadAllBytes(saved))
        Assert.Empty(Closed)
    End Sub

    ' A save that fails after the target was found writable is reported and the save dialog asks again
    ' (here: a target that refuses the text; the second time the user cancels)
    <Fact>
    Public Sub CueTextWriteFailureIsReported()
        Dim d = NewFolder()
        Dim cueFile = Path.Combine(d, "album.cue")
        File.WriteAllText(cueFile, "TITLE ""Album""" & vbCrLf)
        Dim target = Path.Combine(NewFolder(), "refuses.cue")
        ' The symbolic link points at a kernel file under /proc that only takes a number. The
        ' target looks writable, but writing the CUE text through it fails.
        Tool("ln", "-s /proc/self/oom_score_adj """ & target & """")
        ' Answer is shared state. Finally puts it back to OK even if the conversion throws, so
        ' later tests start from the default.
        Answer = DialogResult.Yes
        Try
            ConvertText(cueFile, Sub(f)
                                     Choose(Field(Of FileDialog)(f, "SaveFileDialog"), target, Nothing)
                                     Field(Of Button)(f, "ButtonSave").PerformClick()
                                 End Sub)
        Finally
            Answer = DialogResult.OK
        End Try
        Assert.Contains(Closed, Function(s) s.StartsWith("Error Message: "))
    End Sub

    ' Debug Log on (Alt+D), a run of the tools, Show Logfile: the tools' logs and debug.log, saved with Windows line ends;
    ' Debug Log off: debug.log is no longer written
    <Fact>
    Public Sub ShowLogfileListsTheToolsLogsAndDebugLogOnlyWhileOn()
        Dim debugLog = Path.Combine(AppData, "Encoding", "debug.log")
        Dim d = NewFolder()
        Dim twoTracks = Path.Combine(d, "album.cue")
        File.WriteAllLines(twoTracks, {"TRACK 01 AUDIO", "INDEX 01 00:00:00", "TRACK 02 AUDIO", "INDEX 01 00:01:00"})
        ' Deleted so that the log contents checked below come only from this run.
        File.Delete(debugLog)
        Try
            ' The first Alt+D must switch the log on, so the test needs debug mode to be off when
            ' it starts.
            Assert.Equal("Debug Log is ON", PressAltD())
            ' INDEX 01 00:01:00 is 0 min 1 s 0 frames in the CUE mm:ss:ff form. A 2 s tone
            ' therefore splits into two files.
            CueSplitTests.Split(Tone(Path.Combine(d, "album.flac"), 2), twoTracks, "CheckBoxSplitAudioInFiles")
            Dim report As String = Nothing
            Dim saved = Path.Combine(d, "log.txt")
            Dim m = MainWindow()
            Run(Sub()
                    WhenShown(Of Global.AudioMuxer.DialogLogReport)(Sub(f)
                                                                         report = Field(Of Control)(f, "TextBoxReport").Text
                                                                         Choose(Field(Of FileDialog)(f, "SaveFileDialog"), saved)
                                                                         Field(Of Button)(f, "ButtonSave").PerformClick()
                                                                         Field(Of Button)(f, "OK_Button").PerformClick()
                                                                     End Sub)
                    Click(m, "SaveLogfileToolStripMenuItem")
                End Sub)
            Assert.Contains("*** \Eac3to\log.txt -- ", report)
            Assert.Contains("eac3to processing took", report)
            Assert.Contains("*** \SoX\sox.log -- ", report)
            Assert.Contains("*** \Encoding\debug.log -- ", report)
            Assert.Contains("Info --> AudioMuxer 0.9.6.2", report)
            Assert.Contains("Wav Split --> Status OK", report)
            Assert.EndsWith("*** End Of Log", report.TrimEnd())
            Dim text = File.ReadAllText(saved, Latin1)
            ' The saved log must use CRLF line ends, and no line may end in CR CR.
            Assert.Contains("*** End Of Log" & vbCrLf, text)
            Assert.DoesNotContain(vbCr & vbCr, text)

            Assert.Equal("Debug Log is OFF", PressAltD())
            ' Snapshot taken right after switching off. Any later write would make the final
            ' comparison fail.
            Dim written = File.ReadAllText(debugLog)
            CueSplitTests.Reset()
            CueSplitTests.Split(Tone(Path.Combine(d, "other.wav"), 2), twoTracks, "CheckBoxSplitAudioInFiles")
            ' Proves the second split really ran, so an unchanged debug.log means nothing was
            ' logged rather than that nothing happened.
            Assert.True(File.Exists(Path.Combine(d, "other.split-002.wav")))
            Assert.Equal(written, File.ReadAllText(debugLog))
        Finally
            ' Forces debug mode off directly, because an assertion failing between the two key
            ' presses would otherwise leave it on for other tests.
            Global.AudioMuxer.AudioMuxer.glbDebugMode = False
            CueSplitTests.Reset()
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsTitleAndVersion()
        Dim m = MainWindow()
        Dim texts As New List(Of String)
        Run(Sub()
                WhenShown(Of Global.AudioMuxer.AboutBox)(Sub(f)
                                                              texts.Add(f.Text)
                                                              texts.Add(Field(Of Label)(f, "LabelVersion").Text)
                                                              texts.Add(Field(Of Control)(f, "TextBoxDescription").Text)
                                                              Field(Of Button)(f, "OKButton").PerformClick()
                                                          End Sub)
                Click(m, "AboutToolStripMenuItem")
            End Sub)
        Assert.Equal("About AudioMuxer", texts(0))
        Assert.Equal("Version 0.9.6.2", texts(1))
        Assert.StartsWith("AudioMuxer is a tool that generates a DVD", texts(2))
    End Sub

End Class

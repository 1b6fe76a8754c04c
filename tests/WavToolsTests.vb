' Join WAV/FLAC files, Merge mono files, Change volume; and the WAV/W64 header rules they rest on
Imports System.Reflection

''' <summary>
''' Drives the Tools windows through their own buttons and menu items, and checks the files they
''' write against sox's decoding of the inputs. Several tests set the shared Answer to Yes and
''' restore it to OK in a Finally block, so that a failed test does not change the answers that
''' later tests get.
''' </summary>
Public Class WavToolsTests

    ' Answers not yet used when a window closes (a failed step): stopped, so that they answer no later test's dialog
    Private Shared ReadOnly pending As New List(Of System.Windows.Forms.Timer)

    ' Answers the next file dialog (Mono shows it as a form of its own) with the given files, as a user types them
    Private Shared Sub FileDialogAnswer(ByVal ParamArray files() As String)
        ' A Windows Forms timer ticks on the UI message loop, so it keeps polling while a modal
        ' dialog's ShowDialog blocks the Click that opened it. For this reason each caller sets up
        ' the answer before it clicks the button that opens the dialog.
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        pending.Add(t)
        AddHandler t.Tick, Sub()
                               ' Every 100 ms the timer looks for the visible dialog form. Until
                               ' that form appears, each tick does nothing.
                               For Each f As Form In Application.OpenForms
                                   If f.GetType().Name = "DialogForm" AndAlso f.Visible Then
                                       ' The timer stops before it touches the dialog, so that one
                                       ' call answers exactly one dialog and not the next one that
                                       ' opens.
                                       t.Stop()
                                       ' The form's private "owner" field holds the FileDialog.
                                       ' The private combo box and button read below are fields of
                                       ' FileDialog, not of the form, so they are read from the
                                       ' FileDialog.
                                       Dim dlg = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                       Dim ff = Function(name As String) GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
                                       ' A single file is typed bare. Several files are each
                                       ' quoted and separated by spaces, as a user types them in a
                                       ' multiselect dialog. For example, a.wav and b.wav become
                                       ' "a.wav" "b.wav".
                                       DirectCast(ff("fileNameComboBox"), ComboBox).Text = If(files.Length = 1, files(0), String.Join(" ", files.Select(Function(s) """" & s & """")))
                                       DirectCast(ff("openSaveButton"), Button).PerformClick()
                                       Return
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ' Runs a Tools menu window through the given steps, as a user does, and closes it
    Private Shared Sub UseTool(Of TForm As Form)(ByVal menuItem As String, ByVal steps As Action(Of TForm))
        ' The main window is fetched before Run so that the menu item can be clicked on it inside
        ' the queued action.
        Dim m = MainWindow()
        Dim err As Exception = Nothing
        Run(Sub()
                ' The handler is registered before the menu click that shows the window, so the
                ' steps run as soon as the tool window appears.
                WhenShown(Of TForm)(Sub(f)
                                        Try
                                            steps(f)
                                        Catch ex As Exception
                                            ' A failure is stored and not rethrown here, so that
                                            ' Finally still closes the window and lets Click
                                            ' return.
                                            err = ex
                                        Finally
                                            ' The window is closed whether the steps pass or fail.
                                            ' Otherwise the test would wait on a window that no
                                            ' one closes.
                                            f.Close()
                                        End Try
                                    End Sub)
                Click(m, menuItem)
                ' Answers that were set up but never used, for example when a step failed before
                ' its dialog opened, are stopped so that they cannot answer a dialog in a later
                ' test.
                pending.ForEach(Sub(t) t.Stop())
                pending.Clear()
            End Sub)
        ' The failure is rethrown on the test's side with the window's type name in front of the
        ' message, and the original exception is kept as the inner exception.
        If err IsNot Nothing Then Throw New Exception("In " & GetType(TForm).Name & ": " & err.Message, err)
    End Sub

    ' A mono or multichannel sine of the given frequency, so that files and channels can be told apart
    Private Shared Function Sine(ByVal file As String, ByVal seconds As Integer, ByVal freq As Integer, Optional ByVal channels As Integer = 2) As String
        ' sox's null input (-n) with synth writes a 48 kHz, 16-bit tone. sox picks the container
        ' from the file's extension, so the same helper makes .wav, .w64 and .flac files. Tests
        ' give each file its own frequency so that a swapped or dropped part changes the samples.
        Tool("sox", String.Format("-n -c {0} -r 48000 -b 16 ""{1}"" synth {2} sine {3}", channels, file, seconds, freq))
        Return file
    End Function

    ' The samples of a file as sox decodes them (16-bit raw)
    Private Shared Function Raw(ByVal file As String, Optional ByVal remix As String = "") As Byte()
        ' The raw copy is written beside the source file and then read back.
        Dim r = file & ".raw"
        ' The remix text is placed after the output file as a sox effect. For example, "remix 3"
        ' keeps only the third channel, so one channel of a merged file can be compared byte for
        ' byte with its mono source.
        Tool("sox", """" & file & """ -t raw -b 16 """ & r & """ " & remix)
        Return IO.File.ReadAllBytes(r)
    End Function

    ''' <summary>
    ''' Returns the list box entries as they stand after selection and before the join, so a test
    ''' can check both the order and which files the tool refused.
    ''' </summary>
    Private Shared Function Join(ByVal output As String, ByVal ParamArray files() As String) As List(Of String)
        Dim listed As New List(Of String)
        UseTool(Of AudioJoin)("JoinWavFilesToolStripMenuItem", Sub(f)
                                                                    FileDialogAnswer(files)
                                                                    Click(f, "SelectAudio")
                                                                    listed.AddRange(Field(Of ListBox)(f, "ListBoxAudio").Items.Cast(Of String))
                                                                    FileDialogAnswer(output)
                                                                    Click(f, "ButtonJoin")
                                                                End Sub)
        Return listed
    End Function

#Region "Join"
    <Fact>
    Public Sub JoinTwoWavsInTheUsersOrder()
        Dim d = NewFolder()
        Dim a = Sine(Path.Combine(d, "a.wav"), 1, 440), b = Sine(Path.Combine(d, "b.wav"), 2, 1000)
        Dim output = Path.Combine(d, "joined.wav")
        Dim listed As New List(Of String)
        UseTool(Of AudioJoin)("JoinWavFilesToolStripMenuItem", Sub(f)
                                                                    FileDialogAnswer(a, b)
                                                                    Click(f, "SelectAudio")
                                                                    Dim lb = Field(Of ListBox)(f, "ListBoxAudio")
                                                                    ' The second entry, b, is selected and moved up, so
                                                                    ' the list should read b then a.
                                                                    lb.SelectedIndex = 1
                                                                    Click(f, "AudioUp")
                                                                    listed.AddRange(lb.Items.Cast(Of String))
                                                                    FileDialogAnswer(output)
                                                                    Click(f, "ButtonJoin")
                                                                End Sub)
        Assert.Equal({b, a}, listed)
        ' Durations of 2 s and 1 s add up to 3 s, checked to two decimal places.
        Assert.Equal(3.0, Seconds(output), 2)
        ' The joined samples must be b's samples followed by a's. This shows the join follows the
        ' list order and not the order in which the files were picked.
        Assert.Equal(Raw(b).Concat(Raw(a)), Raw(output))
    End Sub

    ' A Wave64 file after a Wav file is read as Wave64, not dropped
    <Fact>
    Public Sub JoinW64AfterWav()
        Dim d = NewFolder()
        Dim a = Sine(Path.Combine(d, "a.wav"), 1, 440), b = Sine(Path.Combine(d, "b.w64"), 2, 1000)
        Dim output = Path.Combine(d, "joined.wav")
        ' The 1 s WAV and the 2 s W64 both stay in the list, in the order they were picked, and
        ' give 3 s of output.
        Assert.Equal({a, b}, Join(output, a, b))
        Assert.Equal(3.0, Seconds(output), 2)
        Assert.Equal(Raw(a).Concat(Raw(b)), Raw(output))
    End Sub

    <Fact>
    Public Sub JoinFlacsDecodedToWave64()
        Dim d = NewFolder()
        Dim a = Sine(Path.Combine(d, "a.flac"), 1, 440), b = Sine(Path.Combine(d, "b.flac"), 1, 1000)
        ' The output name ends in .w64, and sox reads it back through Raw and Seconds like any
        ' other file.
        Dim output = Path.Combine(d, "joined.w64")
        Join(output, a, b)
        Assert.Equal(2.0, Seconds(output), 2)
        Assert.Equal(Raw(a).Concat(Raw(b)), Raw(output))
    End Sub

    ' Closing the progress window and answering Yes stops the join: the files left are not decoded, no output stays
    <Fact>
    Public Sub JoinCancelledLeavesNoOutput()
        Dim d = NewFolder()
        ' Four 1-second FLAC files at 440, 880, 1320 and 1760 Hz give the worker several files to
        ' decode, so the cancel arrives while work is still left.
        Dim files = Enumerable.Range(1, 4).Select(Function(i) Sine(Path.Combine(d, i & ".flac"), 1, 440 * i)).ToArray()
        Dim output = Path.Combine(d, "joined.w64")
        ' Yes is the answer to the question asked when the progress window is closed.
        Answer = DialogResult.Yes
        Try
            ' The progress window is queued to close as soon as it is shown, which starts the
            ' cancel at once.
            Run(Sub() WhenShown(Of ProgressWavJoining)(Sub(p) p.Close()))
            Join(output, files)
            ' the worker ends after the file it is joining
            Dim waited = Stopwatch.StartNew()
            ' The output may still exist while the worker finishes its current file. The loop
            ' polls every 200 ms for up to 10 s until the file is gone.
            Do While File.Exists(output) And waited.ElapsedMilliseconds < 10000
                Threading.Thread.Sleep(200)
            Loop
        Finally
            Answer = DialogResult.OK
        End Try
        Assert.False(File.Exists(output))
    End Sub

    <Fact>
    Public Sub JoinRefusesFlacAfterWav()
        Dim d = NewFolder()
        Dim a = Tone(Path.Combine(d, "a.wav"), 1), b = Tone(Path.Combine(d, "b.flac"), 1)
        Dim listed As New List(Of String)
        ' Closed is cleared first, so the assertion below sees only messages from this run.
        Closed.Clear()
        UseTool(Of AudioJoin)("JoinWavFilesToolStripMenuItem", Sub(f)
                                                                    FileDialogAnswer(a, b)
                                                                    Click(f, "SelectAudio")
                                                                    listed.AddRange(Field(Of ListBox)(f, "ListBoxAudio").Items.Cast(Of String))
                                                                End Sub)
        ' Only the WAV stays listed. The FLAC after it is refused, and the message names the
        ' FLAC's path.
        Assert.Equal({a}, listed)
        Assert.Contains(Closed, Function(s) s.Contains("Only files of the same type") AndAlso s.Contains(b))
    End Sub
#End Region

#Region "Merge"
    ' Selects mono files in AudioMerge, picks the layout and output type, then merges (answering the output name if given)
    Private Shared Sub Merge(ByVal layout As String, ByVal flac As Boolean, ByVal output As String, ByVal files() As String, Optional ByVal group As Action(Of AudioGroupFiles) = Nothing)
        ' The steps follow the order a user takes: select the files, choose the layout and the
        ' FLAC checkbox, optionally group the files, then merge.
        UseTool(Of AudioMerge)("MergeMonoWavsToWavOrFlacToolStripMenuItem", Sub(f)
                                                                                 FileDialogAnswer(files)
                                                                                 Click(f, "SelectAudio")
                                                                                 Field(Of ComboBox)(f, "ComboBoxLayout").SelectedItem = layout
                                                                                 Field(Of CheckBox)(f, "CheckBoxFlacExport").Checked = flac
                                                                                 ' The group window is handled only when a test
                                                                                 ' passes a grouping action. Its steps run before
                                                                                 ' ButtonReturn goes back to the merge window.
                                                                                 If group IsNot Nothing Then
                                                                                     WhenShown(Of AudioGroupFiles)(Sub(g)
                                                                                                                       group(g)
                                                                                                                       Click(g, "ButtonReturn")
                                                                                                                   End Sub)
                                                                                     Click(f, "ButtonGroup")
                                                                                 End If
                                                                                 ' Without an output name no save dialog is answered,
                                                                                 ' because a grouped merge writes its file under the
                                                                                 ' group name.
                                                                                 If output IsNot Nothing Then FileDialogAnswer(output)
                                                                                 Click(f, "ButtonMerge")
                                                                             End Sub)
    End Sub

    <Fact>
    Public Sub MergeSixMonoWavsTo51ByTheirChannelNames()
        Dim d = NewFolder()
        Dim names = {"L", "R", "C", "LFE", "SL", "SR"}
        ' There are six one-channel files, x.L.wav to x.SR.wav, at 300, 400, … 800 Hz.
        Dim files = names.Select(Function(n, i) Sine(Path.Combine(d, "x." & n & ".wav"), 1, 300 + 100 * i, 1)).ToArray()
        Dim output = Path.Combine(d, "out.wav")
        ' Sorted by name, the files run C, L, LFE, R, SL, SR. This order differs from 5.1 order,
        ' so the merge has to place each file by the channel name in its file name.
        Merge("5.1", False, output, files.OrderBy(Function(x) x).ToArray())
        Dim header = IO.File.ReadAllBytes(output).Take(68).ToArray()
        ' Offset 20 is the format tag, just after "RIFF", size, "WAVE", "fmt " and the chunk
        ' length. 0xFFFE marks WAVE_FORMAT_EXTENSIBLE.
        Assert.Equal(&HFFFE, BitConverter.ToUInt16(header, 20))
        Assert.Equal(6, Channels(output))
        ' Offset 40 is the extensible header's channel mask. 0x60F is FL, FR, FC, LFE (0x1 to 0x8)
        ' plus SL (0x200) and SR (0x400), which is 5.1 with side surrounds.
        Assert.Equal(&H60F, BitConverter.ToInt32(header, 40))
        For i = 0 To 5
            ' files(i) is still in L, R, C, LFE, SL, SR order, so output channel i + 1 must equal
            ' the mono file of that name.
            Assert.Equal(Raw(files(i)), Raw(output, "remix " & (i + 1)))
        Next
    End Sub

    ' Grouped in AudioGroupFiles, written beside the files as <group>.flac; the partial layout keeps its mask in the Flac
    <Fact>
    Public Sub MergeGroupedMonoFlacsToFlacWithTheirMask()
        Dim d = NewFolder()
        ' Only L, R and LFE are given, a partial 5.1 set.
        Dim files = {"L", "R", "LFE"}.Select(Function(n, i) Sine(Path.Combine(d, "y." & n & ".flac"), 1, 300 + 100 * i, 1)).ToArray()
        Merge("5.1", True, Nothing, files, Sub(g)
                                               ' Every file node is checked, so all three go into
                                               ' one group.
                                               For Each n As TreeNode In Field(Of TreeView)(g, "TreeViewGroupFiles").Nodes
                                                   n.Checked = True
                                               Next
                                               Click(g, "ButtonGroupTo")
                                               Field(Of TextBox)(g, "TextBoxInputName").Text = "group"
                                               Click(g, "ButtonOK")
                                           End Sub)
        Dim output = Path.Combine(d, "group.flac")
        Assert.Equal(3, Channels(output))
        ' The FLAC must keep the mask 0xB (FL, FR, LFE). mediainfo reports this as "L R LFE" and
        ' not as a plain three-channel layout.
        Assert.Equal("L R LFE", Tool("mediainfo", "--Inform=Audio;%ChannelLayout% """ & output & """").Trim())
        ' The third channel is the LFE file, which shows that the channels follow the layout
        ' order.
        Assert.Equal(Raw(files(2)), Raw(output, "remix 3"))
    End Sub

    <Fact>
    Public Sub MergeRefusesMonoFilesOfDifferentRates()
        Dim d = NewFolder()
        ' Two mono files at 48000 Hz and 44100 Hz have headers that differ only in their rate.
        Dim a = Tone(Path.Combine(d, "z.L.wav"), 1, 1, 48000), b = Tone(Path.Combine(d, "z.R.wav"), 1, 1, 44100)
        Dim output = Path.Combine(d, "out.wav")
        Closed.Clear()
        Merge("2.0", False, output, {a, b})
        Assert.Contains(Closed, Function(s) s.Contains("The WAV headers of the input files are not identical"))
        ' A refused merge writes no output.
        Assert.False(IO.File.Exists(output))
    End Sub

    <Fact>
    Public Sub MergeRefusesAStereoFile()
        Dim d = NewFolder()
        Dim a = Tone(Path.Combine(d, "a.wav"), 1, 2)
        Dim count As Integer
        Closed.Clear()
        UseTool(Of AudioMerge)("MergeMonoWavsToWavOrFlacToolStripMenuItem", Sub(f)
                                                                                 FileDialogAnswer(a)
                                                                                 Click(f, "SelectAudio")
                                                                                 ' The tree stays empty when the only file picked has
                                                                                 ' two channels.
                                                                                 count = Field(Of TreeView)(f, "TreeViewAudio").Nodes.Count
                                                                             End Sub)
        Assert.Equal(0, count)
        Assert.Contains(Closed, Function(s) s.Contains("Only mono Wav/Flac files can be merged") AndAlso s.Contains(a))
    End Sub
#End Region

#Region "Volume"
    ' Opens AudioVolume, loads the file through its Select File button, then runs the steps on the window
    Private Shared Sub Volume(ByVal file As String, ByVal steps As Action(Of AudioVolume))
        UseTool(Of AudioVolume)("ChangeVolumeOfWavOrFlacFileToolStripMenuItem", Sub(f)
                                                                                    FileDialogAnswer(file)
                                                                                    Click(f, "SelectAudio")
                                                                                    steps(f)
                                                                                End Sub)
    End Sub

    ' The value of a statistics grid: row 1 = Peak (dB), row 2 = RMS (dB); column 1 = Overall, 2.. = channels
    Private Shared Function Stat(ByVal f As AudioVolume, ByVal grid As String, ByVal row As Integer, ByVal col As Integer) As Double
        ' The grid shows silence as "-inf". That text is replaced with "-Infinity" so that
        ' Double.Parse can read it. The invariant culture keeps the decimal point independent of
        ' the test machine's locale.
        Return Double.Parse(CStr(Field(Of DataGridView)(f, grid).Rows(row).Cells(col).Value).Replace("-inf", "-Infinity"), Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Tags(ByVal file As String) As String
        ' metaflac writes the file's Vorbis comments to standard output, one NAME=value per line.
        Return Tool("metaflac", "--export-tags-to=- """ & file & """")
    End Function

    <Fact>
    Public Sub VolumeGainSavedOverTheFlacKeepsItsTags()
        Dim d = NewFolder()
        Dim file = Tone(Path.Combine(d, "v.flac"), 1)
        Tool("metaflac", "--set-tag=ARTIST=Someone --set-tag=TITLE=Song """ & file & """")
        Dim before, result As Double
        Answer = DialogResult.Yes
        Global.AudioMuxer.AudioMuxer.glbSuccess = False ' as after a start
        Try
            Volume(file, Sub(f)
                             ' The peak of the whole file is read before the change, so the
                             ' expected gain can be checked against it.
                             before = Stat(f, "DataGridViewStats", 1, 1)
                             ' A gain of -6 dB is entered for the first row.
                             Field(Of DataGridView)(f, "DataGridViewInput").Rows(0).Cells(1).Value = "-6"
                             Click(f, "ButtonChangeVolume")
                             result = Stat(f, "DataGridViewResult", 1, 1)
                             Click(f, "ButtonSaveResult")
                             ' After the save, the window reloads the file, so its statistics must
                             ' now match the result that was saved.
                             Assert.Equal(result, Stat(f, "DataGridViewStats", 1, 1), 1)
                         End Sub)
        Finally
            Answer = DialogResult.OK
        End Try
        ' A gain of -6 dB lowers the peak by 6 dB. For example, a peak of -1.0 dB becomes -7.0 dB,
        ' to one decimal place.
        Assert.Equal(before - 6, result, 1)
        Assert.Contains("ARTIST=Someone", Tags(file))
        Assert.Contains("TITLE=Song", Tags(file))
        ' The saved file keeps its length of 1 s.
        Assert.Equal(1.0, Seconds(file), 2)
    End Sub

    <Fact>
    Public Sub VolumeNormaliseWithAChannelMutedSavedAs()
        Dim d = NewFolder()
        Dim file = Tone(Path.Combine(d, "n.wav"), 1)
        Dim saved = Path.Combine(d, "n.new.wav")
        Volume(file, Sub(f)
                         Field(Of CheckBox)(f, "CheckBoxNormalise").Checked = True
                         ' The target peak for normalising is -3 dB.
                         Field(Of DataGridView)(f, "DataGridViewNormalise").Rows(0).Cells(0).Value = "-3"
                         ' Cell 3 of the mute row is the second channel, which the checks below
                         ' read as the right channel.
                         Field(Of DataGridView)(f, "DataGridViewMute").Rows(0).Cells(3).Value = True
                         Click(f, "ButtonChangeVolume")
                         Assert.Equal(-3.0, Stat(f, "DataGridViewResult", 1, 2), 1)
                         ' A muted channel shows a peak far below anything audible, down to -inf,
                         ' so a bound of -80 dB is used.
                         Assert.True(Stat(f, "DataGridViewResult", 1, 3) < -80)
                         FileDialogAnswer(saved)
                         Click(f, "ButtonSaveResultAs")
                     End Sub)
        Dim samples = Raw(saved)
        ' The samples are 16-bit stereo frames of 4 bytes: the left sample is at i*4 and the right
        ' at i*4+2. Dividing by 32768 gives full scale, so a peak of 23197 gives 0.708, and
        ' 20·log10 of that is -3.0 dB.
        Dim left = Enumerable.Range(0, samples.Length \ 4).Select(Function(i) Math.Abs(BitConverter.ToInt16(samples, i * 4) / 32768.0)).Max()
        Assert.Equal(-3.0, 20 * Math.Log10(left), 1)
        ' Every right sample must stay within two steps of zero.
        Assert.True(Enumerable.Range(0, samples.Length \ 4).All(Function(i) Math.Abs(BitConverter.ToInt16(samples, i * 4 + 2)) <= 2))
    End Sub

    <Fact>
    Public Sub VolumeRefusesToMuteAllChannels()
        Dim d = NewFolder()
        Dim file = Tone(Path.Combine(d, "m.wav"), 1)
        Dim results As Integer
        Closed.Clear()
        Volume(file, Sub(f)
                         ' Cells 2 and 3 together mute both channels of the stereo file, and the
                         ' tool refuses that.
                         Field(Of DataGridView)(f, "DataGridViewMute").Rows(0).Cells(2).Value = True
                         Field(Of DataGridView)(f, "DataGridViewMute").Rows(0).Cells(3).Value = True
                         Click(f, "ButtonChangeVolume")
                         results = Field(Of DataGridView)(f, "DataGridViewResult").Rows.Count
                     End Sub)
        Assert.Contains(Closed, Function(s) s.Contains("Not all channels can be muted"))
        ' A refused change produces no result rows.
        Assert.Equal(0, results)
    End Sub

    ' Save Result before any volume change leaves the file (and its tags) as it was
    <Fact>
    Public Sub VolumeSaveResultWithoutAResultKeepsTheFile()
        Dim d = NewFolder()
        Dim file = Tone(Path.Combine(d, "s.flac"), 1)
        Tool("metaflac", "--set-tag=ARTIST=Someone """ & file & """")
        ' The decoded samples are kept so that the file after Save can be compared with them.
        Dim samples = Raw(file)
        Dim lost As Boolean
        Answer = DialogResult.Yes
        Try
            Volume(file, Sub(f)
                             'a lost file is reported with DialogErrorMessage when the window reloads it
                             Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
                             AddHandler t.Tick, Sub()
                                                    For Each e In Application.OpenForms.OfType(Of DialogErrorMessage).Where(Function(x) x.Visible).ToList()
                                                        lost = True
                                                        e.Close()
                                                    Next
                                                End Sub
                             t.Start()
                             Click(f, "ButtonSaveResult")
                             ' The watcher is stopped after the save returns, so it cannot close
                             ' error windows in later tests.
                             t.Stop()
                         End Sub)
        Finally
            Answer = DialogResult.OK
        End Try
        Assert.False(lost)
        Assert.True(IO.File.Exists(file))
        ' The samples and the tag must be unchanged, since there was no result to save.
        Assert.Equal(samples, Raw(file))
        Assert.Contains("ARTIST=Someone", Tags(file))
    End Sub
#End Region

#Region "WAV/W64 headers and channel masks"
    ''' <summary>
    ''' Holds the values that StartOfData and StartOfData64 return through their ByRef parameters.
    ''' Start is the offset where the audio data begins and Size is the length of that data.
    ''' StartHeader and LenHeader are the offset and length of the format chunk's body.
    ''' </summary>
    Private Class Header
        Public Start, Size, StartHeader, LenHeader, ByteRate, Mask As Long
        Public BlockAlign, Channels, Bits As Integer
        Public Extensible As Boolean
    End Class

    Private Shared Function ReadHeader(ByVal file As String, ByVal w64 As Boolean) As Header
        Dim h As New Header
        ' The file is opened read-only and closed by the Using block before the values are
        ' checked.
        Using r As New BinaryReader(IO.File.OpenRead(file))
            If w64 Then
                ' The flag picks the reader, so one file can be read both as Wave64 and as WAV.
                h.Start = AudioToolBox.StartOfData64(r, h.Size, h.StartHeader, h.LenHeader, h.ByteRate, h.BlockAlign, h.Mask, h.Channels, h.Bits, h.Extensible)
            Else
                h.Start = AudioToolBox.StartOfData(r, h.Size, h.StartHeader, h.LenHeader, h.ByteRate, h.BlockAlign, h.Mask, h.Channels, h.Bits, h.Extensible)
            End If
        End Using
        Return h
    End Function

    ' sox writes WAVE_FORMAT_EXTENSIBLE and a "fact" chunk for 6 channels / 24 bits: the data is found behind it
    <Fact>
    Public Sub StartOfDataReadsAnExtensibleWavPastItsFactChunk()
        Dim file = Tone(Path.Combine(NewFolder(), "six.wav"), 1, 6, 48000, 24)
        Dim h = ReadHeader(file, False)
        ' The fmt chunk's body starts at 20 and is 40 bytes long, ending at 60. The fact chunk
        ' takes 12 bytes to 72, and the data header takes 8 more, which gives 80.
        Assert.Equal(80, h.Start)
        Assert.Equal(New FileInfo(file).Length - 80, h.Size)
        ' The block align is 6 channels × 3 bytes = 18, so the byte rate is 48000 × 18. The mask
        ' 0x3F is FL, FR, FC, LFE, BL, BR.
        Assert.Equal({20L, 40L, 48000L * 18, &H3FL}, {h.StartHeader, h.LenHeader, h.ByteRate, h.Mask})
        Assert.Equal({18, 6, 24}, {h.BlockAlign, h.Channels, h.Bits})
        Assert.True(h.Extensible)
    End Sub

    <Fact>
    Public Sub StartOfData64ReadsAWave64File()
        Dim file = Tone(Path.Combine(NewFolder(), "b.w64"), 1)
        Dim h = ReadHeader(file, True)
        ' Wave64 headers use 16-byte GUIDs and 8-byte sizes. The RIFF header is 40 bytes, the fmt
        ' header 24 more, so the fmt body starts at 64 and its 16 bytes end at 80. The data header
        ' adds another 24 bytes, which gives 104.
        Assert.Equal(104, h.Start)
        Assert.Equal(New FileInfo(file).Length - 104, h.Size)
        Assert.Equal({64L, 16L}, {h.StartHeader, h.LenHeader})
        Assert.Equal({2, 16}, {h.Channels, h.Bits})
        ' Read as a WAV, the same file gives 0, meaning no data was found.
        Assert.Equal(0, ReadHeader(file, False).Start)
    End Sub

    ' A data chunk longer than the file, and a file that is no RIFF at all, give no start of data
    <Fact>
    Public Sub StartOfDataRefusesATruncatedWavAndAFlac()
        Dim d = NewFolder()
        Dim wav = Tone(Path.Combine(d, "t.wav"), 1)
        Dim bytes = IO.File.ReadAllBytes(wav)
        ' Cutting the last 100 bytes leaves the data chunk declaring more bytes than the file
        ' holds.
        IO.File.WriteAllBytes(wav, bytes.Take(bytes.Length - 100).ToArray())
        Dim h = ReadHeader(wav, False)
        Assert.Equal({0L, 0L}, {h.Start, h.Size})
        Assert.Equal(0, ReadHeader(Tone(Path.Combine(d, "t.flac"), 1), False).Start)
    End Sub

    <Fact>
    Public Sub ConvertFromLittleIsUnsigned()
        ' Four 0xFF bytes read as 4294967295 and not as -1, so a chunk size above 2 GB stays
        ' positive.
        Assert.Equal(4294967295L, AudioToolBox.ConvertFromLittle(&HFF, &HFF, &HFF, &HFF))
        ' The bytes are little-endian: the first byte, 7, is the lowest, so the value is
        ' 0x0001020304050607.
        Assert.Equal(&H1020304050607L, AudioToolBox.ConvertFromLittle(New Byte() {7, 6, 5, 4, 3, 2, 1, 0}))
    End Sub

    <Fact>
    Public Sub ChannelSpecsCountFrontSideBackTopAndLfe()
        Dim spec = "", names = ""
        ' 0xE3F is 0x3F (FL, FR, FC, LFE, BL, BR) plus SL (0x200), SR (0x400) and TC (0x800).
        AudioToolBox.DeriveChannelSpecs(&HE3F, spec, names)
        ' The spec counts front, side, back and top channels, with LFE as ".1". From 0xE3F that
        ' gives front FL, FR, FC = 3, side 2, back 2, top 1, and one LFE.
        Assert.Equal("3/2/2/1.1", spec)
        Assert.Equal("FL FR FC LFE BL BR SL SR TC", names)
    End Sub

    ' A plain Wav has no mask: the default of its channel count; a Flac carries it in its WAVEFORMATEXTENSIBLE_CHANNEL_MASK tag
    <Fact>
    Public Sub ChannelMaskFromAPlainWavAndFromAFlacTag()
        ' The call's value is unused. Only the main window's presence is needed before the
        ' DeriveChannelMask calls.
        MainWindow()
        Dim d = NewFolder()
        Dim wav = Path.Combine(d, "plain6.wav")
        ' wavpcm makes sox write a plain PCM header with no extensible mask, even for six
        ' channels.
        Tool("sox", "-n -c 6 -r 48000 -b 16 -t wavpcm """ & wav & """ synth 1 sine 440")
        Dim flac = Tone(Path.Combine(d, "y.flac"), 1, 3)
        ' 0xB stands for FL (0x1), FR (0x2) and LFE (0x8) on the three-channel FLAC.
        Tool("metaflac", "--set-tag=WAVEFORMATEXTENSIBLE_CHANNEL_MASK=0XB """ & flac & """")
        Dim channels = "0", bits = "0", mask As Long, spec = "", names = "", found As Boolean
        ' channels and bits start at "0" and are filled in from the file.
        AudioToolBox.DeriveChannelMask(wav, "PCM", "Wave", channels, bits, mask, spec, names, found)
        Assert.False(found)
        Assert.Equal({"6", "16"}, {channels, bits})
        ' With no mask in the file, six channels default to the 5.1 side mask 0x60F, and found
        ' stays False.
        Assert.Equal(&H60F, mask)
        Assert.Equal("FL FR FC LFE SL SR", names)
        channels = "3" : spec = ""
        AudioToolBox.DeriveChannelMask(flac, "FLAC", "FLAC", channels, bits, mask, spec, names, found)
        Assert.True(found)
        Assert.Equal(&HB, mask)
        ' 0xB has two front channels, no side and no back channels, and one LFE, which gives
        ' "2/0/0.1".
        Assert.Equal("2/0/0.1", spec)
    End Sub
#End Region

End Class

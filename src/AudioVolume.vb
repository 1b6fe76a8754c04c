''' <summary>
''' Lets the user load one WAV or FLAC file, see its SoX statistics per channel, and produce a copy
''' with changed volume by overall gain, normalisation, per-channel gain or muting. That copy can
''' then be saved over the original or under a new name. RetrieveStatistics checks the media info,
''' rejects unsupported files, runs GenerateStatistics and fills the stats, input, mute and
''' normalise grids through UpdateDataGridView. ButtonChangeVolume_Click turns those grids into a
''' SoX effects string, writes a temp file and shows that file's statistics in the result grid. The
''' save handlers copy the temp file through CopyResult, which re-tags FLAC output. External work is
''' driven by shared globals set before each modal progress dialog, and strTempFilename stays empty
''' until a result exists.
''' </summary>
Public Class AudioVolume
    ''' <summary>
    ''' Shared across instances, so the overwrite choice carries over between openings of the form;
    ''' Load sets it to True only on the first opening in the process.
    ''' </summary>
    Public Shared glbCheckBoxOverwrite As Boolean = False
    ''' <summary>
    ''' Cleared by the first Load, so the True default of glbCheckBoxOverwrite is applied only once.
    ''' </summary>
    Public Shared bFirstTimeVolumeLoaded As Boolean = True
    Private strLog As String
    ''' <summary>
    ''' Per instance, so normalise mode starts off for each new form; it selects the enabled grid in
    ''' UpdateInputForm and the branch taken in ButtonChangeVolume_Click.
    ''' </summary>
    Private bCheckBoxNormalise As Boolean = False
    Private bDirWritable As Boolean = False
    ''' <summary>
    ''' Path of the processed temp file. It is empty after a new file is selected until a volume
    ''' change runs, and both save handlers do nothing while it is empty or the file is missing.
    ''' </summary>
    Private strTempFilename As String = ""
    ''' <summary>
    ''' These three are outputs of AudioToolBox.DeriveChannelMask and are reset before each call;
    ''' strChannelMaskLong supplies the space-separated channel names that UpdateDataGridView writes
    ''' into the header row.
    ''' </summary>
    Private ChannelMask As Long = 0
    Private strChannelMaskLong As String = ""
    Private bChannelMaskFound As Boolean = False
    Private bCellFormatting As Boolean = False 'Mono raises CellValueChanged again when a handler sets its cell

    ''' <summary>
    ''' When the shared minimized flag is set, makes this form and its owner visible again and
    ''' clears the flag.
    ''' </summary>
    Private Sub ShowMainForm()
        If glbWindowMinimized Then
            Me.Visible = True
            If Not Me.Owner Is Nothing Then Me.Owner.Visible = True
            glbWindowMinimized = False
        End If
    End Sub

    ''' <summary>
    ''' Marks a bad gain entry through ErrorText only; the edit is never cancelled, so the text is
    ''' kept and the error decides later whether ButtonChangeVolume_Click uses the value.
    ''' </summary>
    Private Sub DataGridViewInput_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridViewInput.CellValidating
        Dim dValue1 As Double
        Dim dValue2 As Double

        ' Column 0 holds the row label, and read-only cells are columns beyond the file's channel
        ' count, so only real gain cells are checked.
        If e.ColumnIndex > 0 AndAlso Not DataGridViewInput.Rows(e.RowIndex).Cells(e.ColumnIndex).ReadOnly Then
            If e.FormattedValue.ToString.Trim <> "" Then
                If Not Double.TryParse(e.FormattedValue.ToString, dValue2) Then
                    DataGridViewInput.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Only a numeric value is allowed"
                Else
                    DataGridViewInput.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = ""
                    ' Row 1 of the stats grid is the peak row, and gain plus peak predicts the new
                    ' peak: peak -1.25 with gain 2.00 gives 0.75, above 0 dB, so the warning is
                    ' set. Commas become dots because Val reads only a dot as decimal separator.
                    If DataGridViewStats.Rows(1).Cells(e.ColumnIndex).Value <> "-inf" Then
                        dValue1 = dValue2 + Val(CStr(DataGridViewStats.Rows(1).Cells(e.ColumnIndex).Value).Replace(",", "."))
                        ' Any ErrorText, including this warning, makes ButtonChangeVolume_Click
                        ' leave this gain out, which is why the message says the gain will not be
                        ' applied.
                        If dValue1 > 0 Then DataGridViewInput.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Clipping will occur" & vbCrLf & "Gain value will not be applied"
                    End If
                End If
            Else
                DataGridViewInput.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-formats each committed gain to two decimals with the "Fixed" style; blank or missing
    ''' input becomes 0.00.
    ''' </summary>
    Private Sub DataGridViewInput_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewInput.CellValueChanged
        If e.RowIndex >= 0 And Not bCellFormatting Then
            ' Assigning the formatted value raises CellValueChanged again, so the flag makes that
            ' nested call return at once.
            bCellFormatting = True
            Try
                If Not DataGridViewInput.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then
                    If DataGridViewInput.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString.Trim <> "" Then
                        DataGridViewInput.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Format(DataGridViewInput.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, "Fixed")
                    Else
                        DataGridViewInput.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Format(0, "Fixed")
                    End If
                Else
                    DataGridViewInput.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Format(0, "Fixed")
                End If

            Catch ex As Exception

            End Try
            ' Reset after the Try, so a failed Format, whose exception is swallowed, cannot leave
            ' later edits unformatted.
            bCellFormatting = False
        End If

    End Sub

    ''' <summary>
    ''' The normalise grid has a single value cell in column 0, hence &gt;= 0. The value is the
    ''' level that "gain -n" normalises to, so anything above 0 dB is flagged.
    ''' </summary>
    Private Sub DataGridViewNormalise_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridViewNormalise.CellValidating
        Dim dValue2 As Double

        If e.ColumnIndex >= 0 AndAlso Not DataGridViewNormalise.Rows(e.RowIndex).Cells(e.ColumnIndex).ReadOnly Then
            If e.FormattedValue.ToString.Trim <> "" Then
                If Not Double.TryParse(e.FormattedValue.ToString, dValue2) Then
                    DataGridViewNormalise.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Only a numeric value is allowed"
                Else
                    If dValue2 > 0 Then
                        DataGridViewNormalise.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Only 0 or a negative value is allowed"
                    Else
                        DataGridViewNormalise.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = ""
                    End If
                End If
            Else
                DataGridViewNormalise.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same formatting rule as for the input grid, and the same re-entry guard shared through
    ''' bCellFormatting.
    ''' </summary>
    Private Sub DataGridViewNormalise_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewNormalise.CellValueChanged
        If e.RowIndex >= 0 And Not bCellFormatting Then
            bCellFormatting = True
            Try
                If Not DataGridViewNormalise.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then
                    If DataGridViewNormalise.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString.Trim <> "" Then
                        DataGridViewNormalise.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Format(DataGridViewNormalise.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, "Fixed")
                    Else
                        DataGridViewNormalise.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Format(0, "Fixed")
                    End If
                Else
                    DataGridViewNormalise.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Format(0, "Fixed")
                End If

                ' Deselecting after the reformat keeps the single cell from staying highlighted.
                DataGridViewNormalise.Rows(e.RowIndex).Cells(e.ColumnIndex).Selected = False

            Catch ex As Exception

            End Try
            bCellFormatting = False

        End If
    End Sub

    ''' <summary>
    ''' Recomputes the overall peak (stats row 1, column 1) as the highest peak among unmuted
    ''' channels, then re-checks the overall gain for clipping against that new peak.
    ''' </summary>
    Private Sub DataGridViewMute_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewMute.CellContentClick
        Dim i As Integer
        Dim al As New ArrayList
        Dim dValue As Double

        If e.RowIndex >= 0 And e.ColumnIndex >= 2 Then

            ' Channel checkboxes start at column 2; read-only ones lie past the file's channel
            ' count and are skipped.
            For i = 2 To DataGridViewMute.Rows(0).Cells.Count - 1
                If Not DataGridViewMute.Rows(0).Cells(i).ReadOnly Then
                    If i = e.ColumnIndex Then
                        ' The clicked checkbox has not committed its new state when
                        ' CellContentClick fires, so its pending EditedFormattedValue is read
                        ' instead of Value. Channels whose peak reads "-inf" add nothing.
                        If Not DataGridViewMute.Rows(0).Cells(i).EditedFormattedValue Then
                            If DataGridViewStats.Rows(1).Cells(i).Value <> "-inf" Then al.Add(Val(DataGridViewStats.Rows(1).Cells(i).Value))
                        End If
                    Else
                        If Not DataGridViewMute.Rows(0).Cells(i).Value Then
                            If DataGridViewStats.Rows(1).Cells(i).Value <> "-inf" Then al.Add(Val(DataGridViewStats.Rows(1).Cells(i).Value))
                        End If
                    End If
                End If
            Next

            ' Example: peaks -3.20 and -1.50 with the -1.50 channel muted leave [-3.20], so the
            ' overall peak becomes -3.20. If every channel is muted the list is empty and the
            ' overall peak is left unchanged.
            If al.Count > 0 Then
                al.Sort()
                DataGridViewStats.Rows(1).Cells(1).Value = Format(al(al.Count - 1), "Fixed")
                ' Only a clear cell or an existing clipping warning is re-evaluated, so a "numeric
                ' only" error stays. With peak -3.20, gain 2.00 gives -1.20 and clears the
                ' warning, while gain 4.00 gives 0.80 and sets it.
                If DataGridViewInput.Rows(0).Cells(1).ErrorText = "" Or DataGridViewInput.Rows(0).Cells(1).ErrorText.Contains("Clipping") Then
                    dValue = CDbl(DataGridViewStats.Rows(1).Cells(1).Value) + CDbl(DataGridViewInput.Rows(0).Cells(1).Value)
                    If dValue > 0 Then
                        DataGridViewInput.Rows(0).Cells(1).ErrorText = "Clipping will occur" & vbCrLf & "Gain value will not be applied"
                    Else
                        DataGridViewInput.Rows(0).Cells(1).ErrorText = ""
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses sox.log into three rows (channel header, peak, RMS) and replaces the grid's contents
    ''' with them. strArray comes back holding the last row added, which callers use to count
    ''' columns. Returns False when the log is missing or reading fails.
    ''' </summary>
    Private Function UpdateDataGridView(ByVal DG As DataGridView, ByVal ChannelMaskString As String, ByRef strArray() As String) As Boolean
        Dim i As Integer
        Dim SRlog As System.IO.StreamReader
        Dim j As Integer
        Dim k As Integer
        Dim strTmp1 As String
        Dim strTmp2 As String
        Dim strLineArray(2) As String
        Dim strTmpArray() As String
        Dim bResult As Boolean = False

        ' No log means no rows are touched and the result is False.
        If System.IO.File.Exists(glbAppDataPath & "\SoX\sox.log") Then

            Try
                For i = 0 To 2
                    strLineArray(i) = ""
                Next

                strTmp2 = ""
                SRlog = New System.IO.StreamReader(glbAppDataPath & "\SoX\sox.log", glbLatin1Encoding)
                strTmp1 = SRlog.ReadLine
                Do While Not strTmp1 Is Nothing
                    ' The line before "DC offset" is used as the column header when it starts with
                    ' a space. Otherwise " Ch1" is used, so a single-channel log still gets a
                    ' header row.
                    If strTmp1.StartsWith("DC offset") Then
                        If strTmp2.StartsWith(" ") Then
                            strLineArray(0) = strTmp2
                        Else
                            strLineArray(0) = " Ch1"
                        End If
                    ElseIf strTmp1.StartsWith("Pk lev dB") Then
                        ' "Pk lev dB" becomes the single token "Peak(dB)" so the whitespace split
                        ' keeps the label in one cell; "-1.#J" becomes "-inf", the text other
                        ' handlers compare against.
                        strLineArray(1) = strTmp1.Replace("Pk lev dB", "Peak(dB)").Replace("-1.#J", "-inf")
                    ElseIf strTmp1.StartsWith("RMS lev dB") Then
                        strLineArray(2) = strTmp1.Replace("RMS lev dB", "RMS(dB)").Replace("-1.#J", "-inf")
                    End If

                    strTmp2 = strTmp1
                    strTmp1 = SRlog.ReadLine
                Loop
                SRlog.Close()

                ' Trailing spaces are removed so the split does not produce an empty last column.
                For i = 0 To 2
                    strLineArray(i) = strLineArray(i).TrimEnd
                Next

                DG.Rows.Clear()
                For i = 0 To 2
                    ' Example: "Peak(dB) -3.01 -4.20" splits into ["Peak(dB)", "-3.01", "-4.20"],
                    ' and the next line shows "Peak (dB)". " Ch1" splits into ["", "Ch1"], because
                    ' the leading space gives an empty first entry.
                    strArray = System.Text.RegularExpressions.Regex.Split(strLineArray(i), "[\s]+")
                    strArray(0) = strArray(0).Replace("(dB)", " (dB)")

                    ' The mask's names replace the header entries from the right, so a two-name
                    ' mask overwrites the last two columns and keeps earlier ones such as the
                    ' first value column. Names are written only when the mask has no more entries
                    ' than the header.
                    If i = 0 And ChannelMaskString <> "" Then
                        strTmpArray = Split(ChannelMaskString, " ")
                        If UBound(strTmpArray) <= UBound(strArray) Then
                            j = UBound(strTmpArray)
                            k = UBound(strArray)
                            Do While j >= 0
                                strArray(k) = strTmpArray(j)
                                j -= 1
                                k -= 1
                            Loop
                        End If
                    End If

                    DG.Rows.Add(strArray)
                Next

                bResult = True

            Catch ex As Exception
                ' A read or grid error gives False; by then the grid may already be cleared.
                bResult = False
            End Try
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' Runs SoX on the file with the null output "-n" and the stats effect inside the modal
    ''' ProgressSoX dialog. That dialog takes no arguments, so every setting goes through globals
    ''' and is joined with " | " into glbArgumentString in the order shown. strFilenameToShow is
    ''' only the display text.
    ''' </summary>
    Private Sub GenerateStatistics(ByVal strFilename As String, ByVal strFilenameToShow As String)

        glbSoXInputOptions = ""
        glbSoXInputFile = Chr(34) & strFilename & Chr(34)
        glbSoXOutputOptions = ""
        glbSoXOutputFile = "-n"
        glbSoXOutputExtraOptions = "stats"
        glbSoXAMOptions = "AM_NOSHOW"

        glbArgumentString = glbSoXInputOptions & " | " & glbSoXInputFile & " | " & glbSoXOutputOptions & " | " & glbSoXOutputFile & " | " & glbSoXOutputExtraOptions & " | " & glbSoXAMOptions
        Dim frmEnc As New ProgressSoX
        glbDisplayText = strFilenameToShow
        frmEnc.Text = "Retrieving Statistics..."
        frmEnc.Owner = Me
        ' ShowDialog blocks, so callers read the statistics only after the run has ended or been
        ' cancelled.
        frmEnc.ShowDialog()
        frmEnc.Dispose()
    End Sub

    ''' <summary>
    ''' Loads one file. On success it resets and refills every grid and leaves the result grid
    ''' empty; on failure it lists the file and the reason in an error dialog.
    ''' </summary>
    Private Sub RetrieveStatistics(ByVal strFilename As String)
        Dim bSupportedFileType As Boolean
        Dim i As Integer
        Dim strArray() As String
        Dim strErrorFiles As String = ""
        Dim strMessage As String
        Dim strFileInfo As String = ""
        Dim frmError As DialogErrorMessage
        Dim strStatusMessage As String = ""
        Dim AudioList() As String
        Dim strTempMediaInfo As String
        Dim strFileDetails() As String

        ' Reset first so a cancel from an earlier run cannot stop this load.
        glbCancel = False

        strTempMediaInfo = AudioToolBox.GetMediaInfo(strFilename, "duration|samplerate|bitrate|channels|format|codec|codecinfo|bitdepth" & _
                                        "|bitratenumeric|formatprofile|id|channelpositions|formatgeneral", False, False)

        ' Explains a rejection: the media info error text itself, or a generic message when the
        ' info is empty or has too few fields.
        If strTempMediaInfo.StartsWith("<ERROR>") Then
            strStatusMessage = strTempMediaInfo
        Else
            strStatusMessage = "<Not a valid audio file>"
        End If

        If strTempMediaInfo <> "" And Not strTempMediaInfo.StartsWith("<ERROR>") Then
            AudioList = Split(strTempMediaInfo, " | ")
            ' The fields follow the requested order: 0 duration, 1 sample rate, 2 bitrate, 3
            ' channels, 4 format, 5 codec, 6 codec info, 7 bit depth, and so on up to 12 general
            ' format; 13 fields give an upper bound of 12.
            If UBound(AudioList) >= 12 Then ' all details are provided

                If AudioList(4) = "PCM" Then
                    strFileInfo = AudioList(4) & "-" & AudioList(6) & " (" & AudioList(7) & "bits) | " & AudioList(1) & "Hz | " & AudioList(2) & " | " & AudioList(3) & "Ch"
                    ' PCM in a container other than wave gets the container name in front, which
                    ' also shows the user why the file is rejected.
                    If AudioList(UBound(AudioList)).ToLower <> "wave" Then
                        strFileInfo = AudioList(UBound(AudioList)) & " - " & strFileInfo
                    End If
                Else
                    strFileInfo = AudioList(4) & " (" & AudioList(7) & "bits) | " & AudioList(1) & "Hz |  | " & AudioList(3) & "Ch"
                End If

                ' Accepted only when the file is PCM in a wave container or FLAC, with at most 32
                ' bits and at most 8 channels. Example: 24-bit stereo PCM WAV passes, and a
                ' 10-channel FLAC fails.
                If ((AudioList(4) = "PCM" And AudioList(UBound(AudioList)).ToLower = "wave") Or AudioList(4) = "FLAC") And Val(AudioList(7)) <= 32 And Val(AudioList(3)) <= 8 Then
                    bSupportedFileType = True
                Else
                    bSupportedFileType = False
                End If

                If bSupportedFileType Then

                    GenerateStatistics(strFilename, strFilename)

                    ' A cancelled statistics run leaves the form showing the previous file.
                    If Not glbCancel Then
                        TextBoxFilename.Text = strFilename
                        ChannelMask = 0
                        strChannelMaskLong = ""
                        bChannelMaskFound = False
                        AudioToolBox.DeriveChannelMask(strFilename, AudioList(4), AudioList(UBound(AudioList)), AudioList(3), AudioList(7), ChannelMask, AudioList(11), strChannelMaskLong, bChannelMaskFound)

                        ' Channel positions are added to the specs, with "*" when
                        ' DeriveChannelMask found no matching mask.
                        If AudioList(11) <> "" Then
                            strFileInfo = strFileInfo & " (" & AudioList(11) & ")"
                            If Not bChannelMaskFound Then strFileInfo = strFileInfo & "*"
                        End If

                        TextBoxSpecs.Text = strFileInfo
                        PictureBox1.Show()

                        ' strArray is the split RMS row, so its length fixes the channel count. It
                        ' is reused as the gain row: label "Gain (dB)" followed by 0.00 for the
                        ' overall column and each channel.
                        If UpdateDataGridView(DataGridViewStats, strChannelMaskLong, strArray) Then
                            For i = 0 To UBound(strArray)
                                If i = 0 Then
                                    strArray(0) = "Gain (dB)"
                                Else
                                    strArray(i) = Format(0, "Fixed")
                                End If
                            Next

                            DataGridViewInput.Rows.Clear()
                            DataGridViewInput.Rows.Add(strArray)
                            ' Cells past the file's channel count stay read-only, which is how
                            ' every other handler tells real channels apart.
                            For i = 1 To DataGridViewInput.Rows(0).Cells.Count - 1
                                If i <= UBound(strArray) Then
                                    DataGridViewInput.Rows(0).Cells(i).ReadOnly = False
                                Else
                                    DataGridViewInput.Rows(0).Cells(i).ReadOnly = True
                                End If
                            Next
                            DataGridViewInput.Rows(0).Cells(1).Selected = True

                            DataGridViewMute.Rows.Clear()
                            DataGridViewMute.Rows.Add("Mute", "")
                            ' Mute checkboxes are editable exactly where the matching gain cell is
                            ' editable.
                            For i = 2 To DataGridViewMute.Rows(0).Cells.Count - 1
                                DataGridViewMute.Rows(0).Cells(i).ReadOnly = DataGridViewInput.Rows(0).Cells(i).ReadOnly
                            Next
                            DataGridViewMute.Rows(0).Cells(0).Selected = False

                            DataGridViewNormalise.Rows.Clear()
                            DataGridViewNormalise.Rows.Add(Format(0, "Fixed"))
                            DataGridViewNormalise.Rows(0).Cells(0).Selected = False

                            DataGridViewResult.Rows.Clear()

                            ' Applies the current normalise mode to the freshly filled grids.
                            UpdateInputForm(bCheckBoxNormalise)

                        End If
                    End If
                Else
                    ' Supported format but failed checks: the file info between angle brackets
                    ' gives the reason.
                    strErrorFiles = strErrorFiles & "- " & strFilename & vbCrLf & " <" & strFileInfo & ">" & vbCrLf & vbCrLf
                End If
            Else
                strErrorFiles = strErrorFiles & "- " & strFilename & vbCrLf & " " & strStatusMessage & vbCrLf & vbCrLf
            End If
        Else
            strErrorFiles = strErrorFiles & "- " & strFilename & vbCrLf & " " & strStatusMessage & vbCrLf & vbCrLf
        End If

        If strErrorFiles <> "" Then
            strMessage = "The following files have not been loaded because only WAV/Flac files (max. 8 channels and max. 32bits) are allowed:" & vbCrLf & vbCrLf
            frmError = New DialogErrorMessage
            frmError.TextBoxError.Text = strMessage & strErrorFiles
            Beep()
            frmError.ShowDialog()
            frmError.Dispose()
        End If
    End Sub

    Private Sub SelectAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAudio.Click
        With GetAudioDialog
            .FileName = ""
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DereferenceLinks = True
            .Tag = False
            .Filter = "Compatible Audio Files (*.wav, *.flac)|*.wav;*.flac|Flac Files|*.flac|Wav Files|*.wav"
            .Multiselect = False
            .RestoreDirectory = False
            .ShowHelp = True
            .ShowReadOnly = False
            .Title = "Select Audio file"
            .ValidateNames = True

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Clearing the temp path disables saving until a new volume change has produced a
                ' result.
                strTempFilename = ""
                RetrieveStatistics(.FileName)
            End If
        End With
    End Sub

    Private Sub UpdateInputForm(ByVal bNormalisedChecked As Boolean)

        If bNormalisedChecked Then
            DataGridViewInput.DefaultCellStyle.BackColor = SystemColors.Control
            DataGridViewNormalise.DefaultCellStyle.BackColor = SystemColors.Window
        Else
            DataGridViewInput.DefaultCellStyle.BackColor = SystemColors.Window
            DataGridViewNormalise.DefaultCellStyle.BackColor = SystemColors.Control
        End If

        DataGridViewInput.Enabled = Not bNormalisedChecked
        DataGridViewNormalise.Enabled = bNormalisedChecked

    End Sub

    Private Sub AudioVolume_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xPos As Double
        Dim yPos As Double

        Me.Font = SystemFonts.MessageBoxFont

        If Not Me.Owner Is Nothing Then
            ' Centers the form on its owner, or on the primary screen's working area. Example:
            ' owner at X 100 and 800 wide with a form 400 wide gives 100 + 400 - 200 = 300.
            xPos = Me.Owner.Location.X + Me.Owner.Width / 2 - (Me.Width / 2)
            yPos = Me.Owner.Location.Y + Me.Owner.Height / 2 - (Me.Height / 2)
        Else
            xPos = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            yPos = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AdjustPositionOnScreen(xPos, yPos)
        Me.Location = New Point(xPos, yPos)

        If bFirstTimeVolumeLoaded Then
            glbCheckBoxOverwrite = True
            bFirstTimeVolumeLoaded = False
        End If

        CheckBoxOverwrite.Checked = glbCheckBoxOverwrite
        CheckBoxNormalise.Checked = bCheckBoxNormalise
        PictureBox1.Image = ImageList1.Images.Item(0)
        PictureBox1.Hide()
    End Sub

    ''' <summary>
    ''' Builds the SoX effects for the temp file. Normalisation comes first when it is enabled, then
    ''' a nonzero, error-free overall gain, and otherwise per-channel gains. Muted channels become a
    ''' "remix" prefix.
    ''' </summary>
    Private Sub ButtonChangeVolume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonChangeVolume.Click
        Dim i As Integer
        Dim strExtension As String
        Dim bVolumeChange As Boolean = False
        Dim bAllow As Boolean = True
        Dim bAll As Boolean = True
        Dim bAllIfAny As Boolean = True
        Dim strArray() As String
        Dim strPanString As String = "remix"

        ' Example for stereo with channel 2 muted: "remix 1 0". bAll stays True only when no
        ' channel is muted, and bAllow stays True only when every channel is muted.
        For i = 2 To DataGridViewMute.Rows(0).Cells.Count - 1
            If Not DataGridViewMute.Rows(0).Cells(i).ReadOnly Then
                bAllIfAny = False
                If DataGridViewMute.Rows(0).Cells(i).Value = True Then
                    strPanString = strPanString & " 0"
                    bAll = False
                Else
                    strPanString = strPanString & " " & Trim(i - 1)
                    bAllow = False
                End If
            End If
        Next

        ' With no editable mute cells there is nothing to mute, so processing goes ahead.
        If bAllIfAny Then bAllow = False

        ' bAllow here means every channel is muted, which is refused with the message in the Else
        ' branch.
        If Not bAllow Then
            strExtension = ReturnExtension(TextBoxFilename.Text)
            ' The temp file keeps the source extension, so SoX writes the same format.
            strTempFilename = glbAppDataPath & "\Encoding\Temp" & strExtension

            glbSoXInputOptions = ""
            glbSoXInputFile = Chr(34) & TextBoxFilename.Text & Chr(34)
            ' "-C" passes the shared FLAC compression level to SoX.
            If strExtension.ToLower = ".flac" Then
                glbSoXOutputOptions = "-C " & glbFlacLevel
            Else
                glbSoXOutputOptions = ""
            End If
            glbSoXOutputFile = Chr(34) & strTempFilename & Chr(34)
            glbSoXAMOptions = "AM_NOSHOW"

            If bCheckBoxNormalise Then

                ' A normalise value with an error (positive or non-numeric) leaves bVolumeChange
                ' False, so nothing runs.
                If DataGridViewNormalise.Rows(0).Cells(0).ErrorText = "" Then
                    If Not bAll Then
                        glbSoXOutputExtraOptions = strPanString & " "
                    Else
                        glbSoXOutputExtraOptions = ""
                    End If

                    ' Example: one of two channels muted and target -1.00 gives "remix 1 0 gain -n
                    ' -1.00".
                    glbSoXOutputExtraOptions = glbSoXOutputExtraOptions & "gain -n " & DataGridViewNormalise.Rows(0).Cells(0).Value
                    bVolumeChange = True
                End If

            ElseIf DataGridViewInput.Rows(0).Cells(1).ErrorText = "" And DataGridViewInput.Rows(0).Cells(1).Value <> 0 Then
                If Not bAll Then
                    glbSoXOutputExtraOptions = strPanString & " "
                Else
                    glbSoXOutputExtraOptions = ""
                End If

                ' Example: overall gain -3.00 with nothing muted gives "gain -3.00". Per-channel
                ' values are ignored on this path.
                glbSoXOutputExtraOptions = glbSoXOutputExtraOptions & "gain " & DataGridViewInput.Rows(0).Cells(1).Value
                bVolumeChange = True

            Else
                ' Per-channel path: each channel is written as its number plus "p" and its gain,
                ' for example "remix 1p-3.00 2p0.00". A muted channel becomes "0". A channel whose
                ' cell has an error is written without "p" and keeps unity gain.
                glbSoXOutputExtraOptions = "remix"
                For i = 2 To DataGridViewInput.Rows(0).Cells.Count - 1
                    If Not DataGridViewInput.Rows(0).Cells(i).ReadOnly Then
                        If Not DataGridViewMute.Rows(0).Cells(i).Value Then
                            glbSoXOutputExtraOptions = glbSoXOutputExtraOptions & " " & Trim(i - 1)
                            If DataGridViewInput.Rows(0).Cells(i).ErrorText = "" Then
                                glbSoXOutputExtraOptions = glbSoXOutputExtraOptions & "p" & DataGridViewInput.Rows(0).Cells(i).Value
                                ' Only a nonzero channel gain counts as a change, so all-zero
                                ' gains run nothing.
                                If DataGridViewInput.Rows(0).Cells(i).Value <> 0 Then bVolumeChange = True
                            End If
                        Else
                            glbSoXOutputExtraOptions = glbSoXOutputExtraOptions & " 0"
                        End If
                    End If

                Next
            End If

            ' "Fixed" follows the current culture, so commas become dots to give SoX a decimal
            ' point.
            glbSoXOutputExtraOptions = glbSoXOutputExtraOptions.Replace(",", ".")

            If bVolumeChange Then
                glbArgumentString = glbSoXInputOptions & " | " & glbSoXInputFile & " | " & glbSoXOutputOptions & " | " & glbSoXOutputFile & " | " & glbSoXOutputExtraOptions & " | " & glbSoXAMOptions
                Dim frmEnc As New ProgressSoX
                glbDisplayText = ""
                ' Preset to True before the dialog, so only a failure reported during the run
                ' stops the result statistics.
                glbSuccess = True
                frmEnc.Text = "Performing Volume Change..."
                frmEnc.Owner = Me
                frmEnc.ShowDialog()
                frmEnc.Dispose()
                ' After a good run the temp file's statistics fill the result grid with the same
                ' channel names as the source.
                If Not glbCancel And glbSuccess Then
                    GenerateStatistics(strTempFilename, "")
                    UpdateDataGridView(DataGridViewResult, strChannelMaskLong, strArray)
                End If
            End If

        Else
            MsgBox("Not all channels can be muted", MsgBoxStyle.Information, "Error Message")
        End If

    End Sub

    Private Sub CheckBoxOverwrite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxOverwrite.CheckedChanged
        If glbCheckBoxOverwrite <> CheckBoxOverwrite.Checked Then glbCheckBoxOverwrite = CheckBoxOverwrite.Checked
    End Sub

    Private Sub CheckBoxNormalise_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxNormalise.CheckedChanged
        If bCheckBoxNormalise <> CheckBoxNormalise.Checked Then
            bCheckBoxNormalise = CheckBoxNormalise.Checked
            UpdateInputForm(bCheckBoxNormalise)
        End If
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSaveResult.Click
        Dim bMayProceed As Boolean = False

        ' Nothing is saved until a volume change has produced a temp file.
        If strTempFilename = "" Or Not System.IO.File.Exists(strTempFilename) Then Exit Sub
        ' With the checkbox set, overwriting the loaded file needs confirmation; with it cleared,
        ' the save goes ahead without asking.
        If glbCheckBoxOverwrite Then
            If System.IO.File.Exists(TextBoxFilename.Text) Then
                If MsgBox("File """ & TextBoxFilename.Text & """ already exists." & vbCrLf & "Press Yes to overwrite the file or No to keep it.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    bMayProceed = True
                End If
            Else
                bMayProceed = True
            End If
        Else
            bMayProceed = True
        End If

        If bMayProceed Then
            If CopyResult(TextBoxFilename.Text) Then
                ' Reloads the saved file, so the grids now start from the new levels.
                RetrieveStatistics(TextBoxFilename.Text)
            Else
                MsgBox("""" & TextBoxFilename.Text & """ appears not to be writable." & vbCrLf & "Please choose another output location/name.", MsgBoxStyle.Exclamation, "Error Message")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the temp file to strOutputFileName and returns True only when the copy and any
    ''' tagging finished without an exception. FLAC output gets its tags from the loaded file, since
    ''' the temp file came from SoX.
    ''' </summary>
    Private Function CopyResult(ByVal strOutputFileName As String) As Boolean
        Dim bSavingOK As Boolean = False
        Dim frmCpy As ProgressCopyFile
        Dim frmFlacTag As ProgressTagFlac

        ' An output that is not accessible returns False without a message; the callers show the
        ' "not writable" message.
        If AudioToolBox.FileAccessible(strOutputFileName) Then

            Try
                ' Overwriting the loaded FLAC itself needs its tags kept elsewhere first, so the
                ' original is renamed before the copy replaces it.
                If strOutputFileName = TextBoxFilename.Text And strOutputFileName.ToLower.EndsWith(".flac") Then

                    Try
                        ' RenameFile takes a bare name, so the renamed original stays in the same
                        ' folder.
                        My.Computer.FileSystem.RenameFile(TextBoxFilename.Text, ReturnFilename(TextBoxFilename.Text) & ".tmp.flac")
                    Catch ex As Exception
                        ' Rethrown so the outer Catch leaves bSavingOK False before anything is
                        ' copied.
                        Throw
                    End Try

                    frmCpy = New ProgressCopyFile()
                    glbArgumentString = strTempFilename & " | " & strOutputFileName
                    glbDisplayText = strOutputFileName
                    frmCpy.Text = "Saving In Progress..."
                    frmCpy.Owner = Me
                    frmCpy.ShowDialog()
                    frmCpy.Dispose()

                    ' Tags are read from the renamed original and written to the new file; the
                    ' flags and names are globals because ProgressTagFlac takes no arguments.
                    frmFlacTag = New ProgressTagFlac

                    glbShowProgress = False
                    glbTagFromFile = True
                    glbDisplayText = ""
                    glbNameOfCUEFile = ""
                    glbNameOfCoverFile = "FORCED"
                    glbArgumentString = TextBoxFilename.Text & ".tmp.flac"
                    glbNameOfFilesToBeTagged = strOutputFileName

                    frmFlacTag.Text = "Tagging In Progress..."
                    frmFlacTag.Owner = Me
                    frmFlacTag.ShowDialog()
                    frmFlacTag.Dispose()

                    ' The renamed original is removed only after tagging has finished.
                    My.Computer.FileSystem.DeleteFile(TextBoxFilename.Text & ".tmp.flac")
                Else
                    frmCpy = New ProgressCopyFile()
                    glbArgumentString = strTempFilename & " | " & strOutputFileName
                    glbDisplayText = strOutputFileName
                    frmCpy.Text = "Saving In Progress..."
                    frmCpy.Owner = Me
                    frmCpy.ShowDialog()
                    frmCpy.Dispose()

                    ' Saving FLAC under another name still copies tags from the loaded file, which
                    ' is unchanged here.
                    If strOutputFileName.ToLower.EndsWith(".flac") Then
                        frmFlacTag = New ProgressTagFlac
                        glbShowProgress = False
                        glbTagFromFile = True
                        glbDisplayText = ""
                        glbNameOfCUEFile = ""
                        glbNameOfCoverFile = "FORCED"
                        glbArgumentString = TextBoxFilename.Text
                        glbNameOfFilesToBeTagged = strOutputFileName
                        frmFlacTag.Text = "Tagging In Progress..."
                        frmFlacTag.Owner = Me
                        frmFlacTag.ShowDialog()
                        frmFlacTag.Dispose()
                    End If

                End If

                ' Reached only when no step threw; any exception skips it and the method returns
                ' False.
                bSavingOK = True

            Catch ex As Exception
            End Try

            If bSavingOK Then
                Dim frmMsg As StatusMessage

                ' The status message gets a longer display interval, and the shared interval is
                ' put back to 1500 afterwards.
                glbTimerInterval = 3000
                frmMsg = New StatusMessage
                frmMsg.TextLabel1.Text = strOutputFileName
                frmMsg.TextLabel2.Text = "has been saved"
                frmMsg.ShowDialog()
                frmMsg.Dispose()
                glbTimerInterval = 1500
            End If
        End If

        Return bSavingOK
    End Function

    ''' <summary>
    ''' Asks for a new name and retries until a save succeeds or the dialog is cancelled.
    ''' </summary>
    Private Sub ButtonSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSaveResultAs.Click
        Dim bSavingOK As Boolean = False
        Dim bCancel As Boolean = False

        If strTempFilename <> "" And System.IO.File.Exists(strTempFilename) Then

            Dim strExtension As String = ReturnExtension(TextBoxFilename.Text).ToLower
            With SaveFileDialog
                .AutoUpgradeEnabled = True
                .DefaultExt = strExtension
                ' Suggests the loaded file's base name with ".new"; DefaultExt and AddExtension
                ' then add the original extension.
                .FileName = ReturnBaseFilename(TextBoxFilename.Text, False) & ".new"
                .InitialDirectory = System.Environment.CurrentDirectory
                If strExtension = ".wav" Then
                    .Filter = "Wav Files (*.wav)|*.wav"
                ElseIf strExtension = ".flac" Then
                    .Filter = "Flac Files (*.flac)|*.flac"
                End If
                .AddExtension = True
                .OverwritePrompt = True
                .Title = "Save Result As..."

                ' A failed CopyResult shows the message and reopens the dialog, so only a cancel
                ' or a successful save ends the loop.
                Do Until bSavingOK Or bCancel
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        If CopyResult(.FileName) Then
                            bSavingOK = True
                        Else
                            MsgBox("""" & .FileName & """ appears not to be writable." & vbCrLf & "Please choose another output location/name.", MsgBoxStyle.Exclamation, "Error Message")
                        End If
                    Else
                        bCancel = True
                    End If
                Loop
            End With
        End If
    End Sub
End Class

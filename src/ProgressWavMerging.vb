' Merges several mono WAV files into one interleaved multichannel WAV or W64 file while a modal
' progress form shows the percentage. Loading the form clicks ButtonStart, which runs MergeWavs on
' a BackgroundWorker. MergeWavs checks every input header through ReadHeader and writes the output
' header once. It then streams each input in chunks through ReadBytes, interleaves them frame by
' frame with WriteBytes, and finally lets UpdateHeaderOutput patch the sizes and channel count.
' The shared BinWriter, the per-channel buffers and tmpHeader carry state between these steps, so
' their order must be kept. Cancellation travels through glbCancel, and the form closes itself
' only when the worker completes.
Imports System.ComponentModel

Public Class ProgressWavMerging
    ''' <summary>
    ''' Percentage last computed by MergeWavs on the worker thread; ProgressChanged reads this field
    ''' rather than the event argument.
    ''' </summary>
    Private iProgressCounter As Integer = 0
    Private strFormTitle As String
    ''' <summary>
    ''' Set only when the worker has finished, so FormClosing lets the close through instead of
    ''' asking the user.
    ''' </summary>
    Private bClosedByBackGroundWorker As Boolean = False
    ''' <summary>
    ''' Output writer opened by MergeWavs and used by WriteHeaderOutput, WriteBytes and
    ''' UpdateHeaderOutput; it must be open before any of them runs.
    ''' </summary>
    Private BinWriter As System.IO.BinaryWriter
    ''' <summary>
    ''' Per-input bytes handled in one pass. 12,000,000 divides by 2, 3 and 4, so every full chunk
    ''' ends on a sample boundary for 16, 24 and 32-bit mono input.
    ''' </summary>
    Private iBufferSize As Long = 12000000
    ''' <summary>
    ''' One buffer per channel index 0 to 7. ReadBytes replaces the array with whatever the reader
    ''' returns, so at the end of a file it can be shorter than iBufferSize.
    ''' </summary>
    Private strBufferCh0(iBufferSize) As Byte
    Private strBufferCh1(iBufferSize) As Byte
    Private strBufferCh2(iBufferSize) As Byte
    Private strBufferCh3(iBufferSize) As Byte
    Private strBufferCh4(iBufferSize) As Byte
    Private strBufferCh5(iBufferSize) As Byte
    Private strBufferCh6(iBufferSize) As Byte
    Private strBufferCh7(iBufferSize) As Byte
    ''' <summary>
    ''' Holds the first input's header: bytes 0 to 11 as read, then from 12 the fmt chunk id, size
    ''' and body, followed by the 8-byte data chunk header. Later inputs are compared against it,
    ''' and WriteHeaderOutput builds the output header from it.
    ''' </summary>
    Private tmpHeader(1023) As Byte
    Private bFirstHeaderLoaded As Boolean = False
    ''' <summary>
    ''' Written verbatim into the extensible fmt block right after the channel mask.
    ''' </summary>
    Private extGUIDPCM() As Byte = {1, 0, 0, 0, 0, 0, 16, 0, 128, 0, 0, 170, 0, 56, 155, 113}

    Private Delegate Sub DisplayTextDelegate(ByVal strTemp As String)

    ''' <summary>
    ''' Shortens a path until the label fits the form. Leading folders are dropped one at a time, or
    ''' single characters once no backslash remains, and ".." or "..\" marks the cut. For example, a
    ''' too-wide "C:\Music\Album\track.wav" becomes "..\Music\Album\track.wav" if that fits. The
    ''' loop depends on TextLabel's width following its text.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        ' Also called from the worker thread, so the call is re-posted to the UI thread without
        ' waiting for it.
        If Me.InvokeRequired = True Then
            Me.BeginInvoke(New DisplayTextDelegate(AddressOf DisplayText), New Object() {strTemp})
        Else
            Dim iLen As Integer = Len(strTemp)

            Dim iPos As Integer
            Dim bAdded As Boolean = False

            TextLabel.Text = strTemp
            Do While TextLabel.Width > Width - 50
                iPos = InStr(strTemp, "\")
                If iPos > 0 Then
                    strTemp = strTemp.Substring(iPos).Trim
                Else
                    strTemp = strTemp.Substring(1).Trim
                    bAdded = True
                End If
                TextLabel.Text = strTemp
            Loop
            ' Only a shortened text gets a prefix; bAdded tells whether the cut fell inside a name
            ' rather than at a backslash.
            If Len(strTemp) <> iLen Then
                If bAdded Then
                    TextLabel.Text = ".." & strTemp
                Else
                    TextLabel.Text = "..\" & strTemp
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A close by the user is always refused. Answering Yes only sets glbCancel, which MergeWavs
    ''' polls before each frame, and RunWorkerCompleted closes the form later.
    ''' </summary>
    Private Sub ProgressWavMerging_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not bClosedByBackGroundWorker Then
            Dim iAnswer As Integer = MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo)
            If iAnswer = MsgBoxResult.Yes Then
                glbCancel = True
            End If
            e.Cancel = True
        End If
    End Sub

    Private Sub ProgressWavMerging_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Font = SystemFonts.MessageBoxFont

        'Next lines of code are to center the Dialog in the Owner Form!!
        Dim dXpos As Double
        Dim dYpos As Double
        ' Centres over the owner form when there is one, otherwise over the primary screen's
        ' working area.
        If Not Me.Owner Is Nothing Then
            dXpos = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            dYpos = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        Else
            dXpos = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            dYpos = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If

        AdjustPositionOnScreen(dXpos, dYpos)
        Me.Location = New Point(dXpos, dYpos)

        ' Keeps the designer title so ProgressChanged can restore it once the window is no longer
        ' minimized.
        strFormTitle = Me.Text
        DisplayText(glbDisplayText)

        If glbWindowMinimized Then
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.WindowState = FormWindowState.Normal
        End If

        ProgressBar1.Maximum = 100
        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        ProgressBar1.Step = 1
        ProgressLabel.Text = "0%"
        ' Clicking ButtonStart here starts the worker as soon as the form loads; the button is
        ' visible only for that call.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ' Clamped because setting ProgressBar1.Value above Maximum throws.
        If iProgressCounter > ProgressBar1.Maximum Then iProgressCounter = ProgressBar1.Maximum
        ProgressBar1.Value = iProgressCounter
        ProgressLabel.Text = CStr(iProgressCounter) & "%"

        ' While minimized, the percentage is shown in the title so progress stays readable.
        If glbWindowMinimized Then
            Me.Text = "Merging... " & ProgressLabel.Text
        Else
            Me.Text = strFormTitle
        End If

        ProgressBar1.Refresh()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.WorkerReportsProgress = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Parses one input's header with StartOfData and returns True on success. The first call saves
    ''' the header in tmpHeader. Each later call compares the fmt id, size and first 16 bytes of the
    ''' fmt body, plus the data chunk header, against it and reports a mismatch through
    ''' bHeaderNotIdentical. Because the data chunk header holds the data size, inputs of different
    ''' length count as not identical. Any exception, including an unreadable file, returns False.
    ''' </summary>
    Private Function ReadHeader(ByVal xsourcefile As String, ByRef bHeaderNotIdentical As Boolean, _
                                ByRef iStartOfData As Long, ByRef SizeData As Long, ByRef StartHeader As Long, ByRef LenHeader As Long, _
                                ByRef ChannelMask As Long, ByRef iBitDepth As Integer) As Boolean
        Dim iBitDepthTmp, iNumChannels As Integer
        Dim iSampleRate As Long
        Dim bW64 As Boolean = False
        Dim bHeaderNotIdenticalTmp As Boolean = False

        Try
            Dim BinReader As System.IO.BinaryReader
            BinReader = New System.IO.BinaryReader(New System.IO.StreamReader(xsourcefile).BaseStream)
            iStartOfData = StartOfData(BinReader, SizeData, StartHeader, LenHeader, iSampleRate, iNumChannels, ChannelMask, iBitDepthTmp, iBitDepth, bW64)
            ' A zero start together with a zero size is how StartOfData reports failure.
            If iStartOfData = 0 And SizeData = 0 Then
                ReadHeader = False
                BinReader.Close()
                Exit Function
            End If

            BinReader.BaseStream.Position = 0
            ' Everything up to the first sample byte is read, since the data chunk header sits
            ' just before iStartOfData.
            Dim Buffer() As Byte = BinReader.ReadBytes(iStartOfData)
            BinReader.Close()

            Dim i As Integer

            If Not bFirstHeaderLoaded Then
                For i = 0 To 11
                    tmpHeader(i) = Buffer(i)
                Next
                ' Copies the fmt chunk starting from its 8-byte header at StartHeader - 8, so its
                ' body lands at tmpHeader(20).
                For i = 0 To LenHeader + 8 - 1
                    tmpHeader(12 + i) = Buffer(StartHeader - 8 + i)
                Next
                ' The 8 bytes just before the samples are the data chunk id and size; in tmpHeader
                ' they follow the fmt chunk at 12 + LenHeader + 8.
                For i = 0 To 7
                    tmpHeader(12 + LenHeader + 8 + i) = Buffer(iStartOfData - 8 + i)
                Next
                bFirstHeaderLoaded = True
            Else
                For i = 0 To 23
                    If tmpHeader(12 + i) <> Buffer(StartHeader - 8 + i) Then bHeaderNotIdenticalTmp = True
                Next
                For i = 0 To 7
                    If tmpHeader(12 + LenHeader + 8 + i) <> Buffer(iStartOfData - 8 + i) Then bHeaderNotIdenticalTmp = True
                Next
                ' Only assigned on comparison calls; the first file leaves the caller's flag
                ' untouched.
                bHeaderNotIdentical = bHeaderNotIdenticalTmp
            End If

            ReadHeader = True

        Catch ex As Exception
            ReadHeader = False
        End Try
    End Function

    ''' <summary>
    ''' Loads iLength bytes from one input, starting at iFromPosition, into the buffer of channel
    ''' iChannel. An absent channel is skipped but still counts as success.
    ''' </summary>
    Private Function ReadBytes(ByVal ChannelFileAvailable As Boolean, ByVal xsourcefile As String, ByVal iChannel As Byte, _
                               ByVal iFromPosition As Long, ByVal iLength As Long) As Boolean
        Try
            If ChannelFileAvailable Then
                Dim BinReader As System.IO.BinaryReader
                BinReader = New System.IO.BinaryReader(New System.IO.StreamReader(xsourcefile).BaseStream)
                BinReader.BaseStream.Position = iFromPosition

                If iChannel = 0 Then
                    strBufferCh0 = BinReader.ReadBytes(iLength)
                ElseIf iChannel = 1 Then
                    strBufferCh1 = BinReader.ReadBytes(iLength)
                ElseIf iChannel = 2 Then
                    strBufferCh2 = BinReader.ReadBytes(iLength)
                ElseIf iChannel = 3 Then
                    strBufferCh3 = BinReader.ReadBytes(iLength)
                ElseIf iChannel = 4 Then
                    strBufferCh4 = BinReader.ReadBytes(iLength)
                ElseIf iChannel = 5 Then
                    strBufferCh5 = BinReader.ReadBytes(iLength)
                ElseIf iChannel = 6 Then
                    strBufferCh6 = BinReader.ReadBytes(iLength)
                ElseIf iChannel = 7 Then
                    strBufferCh7 = BinReader.ReadBytes(iLength)
                End If

                BinReader.Close()
            End If

            ReadBytes = True

        Catch ex As Exception
            ReadBytes = False
        End Try
    End Function

    ''' <summary>
    ''' Appends iNumBytes from channel iChannel's buffer, starting at iPos, to the output. For an
    ''' absent channel, zero bytes of the same count are written only when a forced layout is in use
    ''' (iNumMainChannels nonzero). Otherwise nothing is written, and that channel is left out of
    ''' the frame.
    ''' </summary>
    Private Function WriteBytes(ByVal ChannelFileAvailable As Boolean, ByVal iChannel As Byte, ByVal iPos As Long, _
                                ByVal iNumBytes As Integer, ByVal iNumMainChannels As Integer) As Boolean
        Dim i As Integer
        Try
            If ChannelFileAvailable Then
                If iChannel = 0 Then
                    BinWriter.Write(strBufferCh0, iPos, iNumBytes)
                ElseIf iChannel = 1 Then
                    BinWriter.Write(strBufferCh1, iPos, iNumBytes)
                ElseIf iChannel = 2 Then
                    BinWriter.Write(strBufferCh2, iPos, iNumBytes)
                ElseIf iChannel = 3 Then
                    BinWriter.Write(strBufferCh3, iPos, iNumBytes)
                ElseIf iChannel = 4 Then
                    BinWriter.Write(strBufferCh4, iPos, iNumBytes)
                ElseIf iChannel = 5 Then
                    BinWriter.Write(strBufferCh5, iPos, iNumBytes)
                ElseIf iChannel = 6 Then
                    BinWriter.Write(strBufferCh6, iPos, iNumBytes)
                ElseIf iChannel = 7 Then
                    BinWriter.Write(strBufferCh7, iPos, iNumBytes)
                End If
            ElseIf iNumMainChannels Then
                For i = 1 To iNumBytes
                    BinWriter.Write(CByte(0))
                Next
            End If

            WriteBytes = True

        Catch ex As Exception
            WriteBytes = False
        End Try
    End Function

    ''' <summary>
    ''' Builds the channel mask for the extensible header. With five or more main channels the mask
    ''' is fixed: 5 gives &amp;H60F, 6 gives &amp;H60F + &amp;H100 = &amp;H70F, and 7 gives
    ''' &amp;H60F + &amp;H30 = &amp;H63F. Otherwise the masks of the present channels are summed, so
    ''' channels with masks 1 and 2 give 3.
    ''' </summary>
    Private Function ChannelMask(ByVal bChannelAvailable() As Boolean, ByVal iChannelMask() As Integer, ByVal iNumMainChannels As Integer) As Long
        ChannelMask = 0
        If iNumMainChannels >= 5 Then
            ChannelMask = &H60F 'For 5.1 and 6.1 channels 
            If iNumMainChannels = 6 Then
                ChannelMask += &H100
            ElseIf iNumMainChannels = 7 Then
                ChannelMask += &H10 + &H20
            End If
        Else
            Dim i As Integer
            For i = 0 To 7
                If bChannelAvailable(i) Then ChannelMask += iChannelMask(i)
            Next
        End If
    End Function

    ''' <summary>
    ''' Patches the header after all samples are written, at offsets matching the layout
    ''' WriteHeaderOutput produced. Channel count and block align are written as single bytes. For
    ''' WAV, with 1,000,000 bytes per input and 6 channels, the data size is 6,000,000 and the RIFF
    ''' size is 6,000,060 for the 68-byte header, each passed through Mod4Gb.
    ''' </summary>
    Private Function UpdateHeaderOutput(ByVal sizeData As Long, ByVal NumChannels As Byte, ByVal byteRate As Long, ByVal iNumBytes As Integer, _
                                        ByVal iBitDepth As Integer, ByVal bW64 As Boolean, ByVal LenHeader As Long) As Boolean
        Try
            If bW64 Then
                '*****************************************
                'Update RIFF chunk size
                BinWriter.BaseStream.Seek(16, IO.SeekOrigin.Begin)
                BinWriter.Write(ConvertToLittle8(BinWriter.BaseStream.Length))

                'Update nc of Channels in the fmt chunk
                BinWriter.BaseStream.Seek(66, IO.SeekOrigin.Begin)
                BinWriter.Write(NumChannels)

                'Update Bytes/Sec in the fmt chunk
                BinWriter.BaseStream.Seek(72, IO.SeekOrigin.Begin)
                BinWriter.Write(ConvertToLittle(byteRate * NumChannels))

                'Update BlockAlign in the fmt chunk
                BinWriter.BaseStream.Seek(76, IO.SeekOrigin.Begin)
                BinWriter.Write(CByte(iNumBytes * NumChannels))

                'Update New File Size in the data chunk
                BinWriter.BaseStream.Seek(64 + LenHeader + 24 - 8, IO.SeekOrigin.Begin)
                BinWriter.Write(ConvertToLittle8(BinWriter.BaseStream.Length - (64 + LenHeader + 24 - 8 - 16)))

            Else
                '*****************************************
                'Update RIFF chunk size
                BinWriter.BaseStream.Seek(4, IO.SeekOrigin.Begin)
                ' The RIFF size excludes the first 8 bytes. The data size field is at 64 in the
                ' 68-byte extensible header and at 40 in the 44-byte float header.
                If iBitDepth < 32 Then
                    BinWriter.Write(ConvertToLittle(Mod4Gb(sizeData * NumChannels + 68 - 8)))
                Else
                    BinWriter.Write(ConvertToLittle(Mod4Gb(sizeData * NumChannels + 44 - 8)))
                End If

                'Update nc of channels in the fmt chunk
                BinWriter.BaseStream.Seek(22, IO.SeekOrigin.Begin)
                BinWriter.Write(NumChannels)

                'Update ByteRate in the fmt chunk
                BinWriter.BaseStream.Seek(28, IO.SeekOrigin.Begin)
                BinWriter.Write(ConvertToLittle(byteRate * NumChannels))

                'Update Blockalign in the fmt chunk
                BinWriter.BaseStream.Seek(32, IO.SeekOrigin.Begin)
                BinWriter.Write(CByte(iNumBytes * NumChannels))

                'Update New File Size in the data chunk
                If iBitDepth < 32 Then
                    BinWriter.BaseStream.Seek(64, IO.SeekOrigin.Begin)
                Else
                    BinWriter.BaseStream.Seek(40, IO.SeekOrigin.Begin)
                End If

                BinWriter.Write(ConvertToLittle(Mod4Gb(sizeData * NumChannels)))
            End If

            UpdateHeaderOutput = True

        Catch ex As Exception
            UpdateHeaderOutput = False
        End Try
    End Function

    ''' <summary>
    ''' Writes the output header before any samples. Byte rate and block align are taken from the
    ''' first input's fmt body and returned ByRef for the sample loop and UpdateHeaderOutput. The
    ''' sizes and channel count keep the source's mono values until UpdateHeaderOutput rewrites
    ''' them.
    ''' </summary>
    Private Function WriteHeaderOutput(ByVal bChannelAvailable() As Boolean, ByVal iChannelMask() As Integer, ByVal iNumMainChannels As Integer, _
                                       ByRef byteRate As Long, ByRef iNumBytes As Integer, _
                                       ByVal iBitDepth As Integer, ByVal bW64 As Boolean, ByVal StartHeader As Long, ByVal LenHeader As Long) As Boolean
        Try
            byteRate = ConvertFromLittle(tmpHeader(28), tmpHeader(29), tmpHeader(30), tmpHeader(31))
            iNumBytes = ConvertFromLittle(tmpHeader(32), tmpHeader(33))

            ' W64 output copies the source fmt body unchanged, after a fmt chunk size of LenHeader
            ' + 24.
            If bW64 Then
                BinWriter.Write(w64riff)
                BinWriter.Write(w64wave)
                BinWriter.Write(w64fmt)

                BinWriter.Write(ConvertToLittle8(LenHeader + 24))
                BinWriter.Write(tmpHeader, 20, LenHeader)

                BinWriter.Write(w64data)
            Else
                ' Below 32 bits the header becomes WAVE_FORMAT_EXTENSIBLE: fmt size 40 and tag
                ' &HFFFE, the first 36 source bytes, cbSize 22, valid bits copied from the source
                ' bits per sample, the channel mask and the GUID. The data chunk header follows,
                ' which UpdateHeaderOutput treats as a 68-byte header.
                If iBitDepth < 32 Then
                    tmpHeader(16) = 40
                    tmpHeader(17) = 0
                    tmpHeader(18) = 0
                    tmpHeader(19) = 0

                    tmpHeader(20) = &HFE
                    tmpHeader(21) = &HFF

                    BinWriter.Write(tmpHeader, 0, 36)
                    BinWriter.Write(CByte(22))
                    BinWriter.Write(CByte(0))

                    BinWriter.Write(tmpHeader(34))
                    BinWriter.Write(CByte(0))

                    BinWriter.Write(ConvertToLittle(ChannelMask(bChannelAvailable, iChannelMask, iNumMainChannels)))

                    BinWriter.Write(extGUIDPCM)

                    ' These bytes are the data chunk id; its size stays zero until
                    ' UpdateHeaderOutput runs.
                    BinWriter.Write(New Byte() {&H64, &H61, &H74, &H61})
                    BinWriter.Write(New Byte() {&H0, &H0, &H0, &H0})
                Else
                    ' At 32 bits a plain 16-byte fmt with tag 3 (IEEE float) is written, which
                    ' UpdateHeaderOutput treats as a 44-byte header.
                    tmpHeader(16) = &H10
                    tmpHeader(17) = &H0
                    tmpHeader(18) = &H0
                    tmpHeader(19) = &H0

                    tmpHeader(20) = &H3
                    tmpHeader(21) = &H0

                    BinWriter.Write(tmpHeader, 0, 36)

                    BinWriter.Write(New Byte() {&H64, &H61, &H74, &H61})
                    BinWriter.Write(New Byte() {&H0, &H0, &H0, &H0})
                End If
            End If

            WriteHeaderOutput = True

        Catch ex As Exception
            WriteHeaderOutput = False
        End Try
    End Function

    ''' <summary>
    ''' Each Channels entry is "hexmask | path", with EMPTY as the path of a missing channel. With
    ''' iNumMainChannels nonzero, channels 0 through iNumMainChannels are all written and missing
    ''' ones become silence. With zero, indices 0 to 7 are scanned and only present channels appear.
    ''' Returns True only after the header has been patched.
    ''' </summary>
    Private Function MergeWavs(ByVal Channels() As String, ByVal iNumMainChannels As Integer) As Boolean
        Dim iBitDepth As Integer = 0

        Dim SizeOfOutputData As Long = 0
        Dim StartHeaderPending As Integer
        Dim iStartHeader As Long = 0

        Dim PosFromSourceFile As Long
        Dim bEOFreached As Boolean = True
        Dim bChannelAvailable(7) As Boolean
        Dim iChannelMask(7) As Integer
        Dim ChannelMask As Long = 0
        Dim bFirstFile As Boolean = False
        Dim bFilesNotIdentical As Boolean = False
        Dim NumChannels As Byte = 0

        Dim MaximumProcess As Long
        Dim ThresholdOfProgress As Double
        Dim ProgressPointer As Double

        Dim i As Integer
        Dim TmpStr() As String

        For i = 0 To 7
            bChannelAvailable(i) = False
            iChannelMask(i) = 0
        Next

        ' For example, "4 | EMPTY" sets mask 4 and leaves the channel absent. Entries are
        ' rewritten in place to hold only the path.
        For i = 0 To UBound(Channels)
            TmpStr = Split(Channels(i), " | ")
            iChannelMask(i) = CInt("&H" & TmpStr(0))
            Channels(i) = TmpStr(1)
            If Channels(i) <> "EMPTY" Then
                NumChannels += 1
                bChannelAvailable(i) = True
            End If
        Next

        Dim iStartOfDataSourceFile As Long = 0
        Dim LenHeaderSourceFile As Long = 0
        Dim byteRate As Long = 0
        Dim bW64Output As Boolean = False
        Dim k As Integer

        ' A forced layout counts absent channels too, since WriteBytes fills them with zeros.
        If iNumMainChannels Then 'Takes into account also the absent, but present, channels, that also need to be read
            NumChannels = iNumMainChannels + 1
            MaximumProcess = iNumMainChannels
        Else
            MaximumProcess = 7
        End If

        i = 0
        ' bEOFreached doubles as the success flag here; the loop stops at the first header that
        ' fails or differs from the first one.
        Do While i <= MaximumProcess And Not bFilesNotIdentical And bEOFreached
            If bChannelAvailable(i) Then
                ' SizeOfOutputData ends up as the data size of the last input read, which the
                ' comparison requires to match every other input.
                bEOFreached = ReadHeader(Channels(i), bFilesNotIdentical, iStartOfDataSourceFile, SizeOfOutputData, iStartHeader, LenHeaderSourceFile, ChannelMask, iBitDepth)
                If bEOFreached And Not bFirstFile Then
                    bFirstFile = True
                    'The output file from the merge of the different channels will use the same bit depth of the input files
                    'We make a check in order to have the same information also inside the WAVE_FORMAT_EXTENSIBLE header
                    If iBitDepth < 32 Then
                        StartHeaderPending = 68
                    Else
                        StartHeaderPending = 44
                    End If

                    If Not glbCheckboxFlacExport Then
                        ' Example: 800,000,000 bytes per input times 6 channels plus 60 exceeds
                        ' 4,294,967,295, so the user is offered W64 output. With FLAC export the
                        ' check is skipped.
                        If (SizeOfOutputData * NumChannels + StartHeaderPending - 8) > 4294967295L Then
                            Dim iAnswer As Integer
                            iAnswer = MsgBox("Merged Wav File will be above the 4Gb size limit for Wav files." & vbNewLine & _
                                             "Save the file in Wave W64 format?" & vbNewLine & vbNewLine & _
                                             "Press Yes to save in W64 format or No to save in Wav format.", MsgBoxStyle.YesNo)
                            If iAnswer = MsgBoxResult.Yes Then bW64Output = True
                        End If
                    End If
                End If
            End If
            i += 1
        Loop

        If bW64Output Then
            glbNameOfOutputFile = ReturnBaseFilename(glbNameOfOutputFile, True) & ".w64"
            DisplayText(glbNameOfOutputFile)
        End If


        If bFilesNotIdentical Or Not bEOFreached Then
            If bFilesNotIdentical Then
                MsgBox("The WAV headers of the input files are not identical. No Output file created.", MsgBoxStyle.Exclamation, "Error Message")
            ElseIf Not bEOFreached Then
                MsgBox("Error reading from the input files. Verify that they are not locked by another process. No Output file created.", MsgBoxStyle.Exclamation, "Error Message")
            End If
            ' The function's default False makes DoWork report a failure after this message too.
            Exit Function
        End If


        'We define a threshold value to write to screen that correspond to 1%. (Otherwise it takes too much time to update each % increment)
        ThresholdOfProgress = SizeOfOutputData / 100 'Corresponding to 1%
        ' Progress counts per-input bytes: with 12,000,000 bytes per input, the bar moves every
        ' 120,000 bytes, i.e. every 1%.
        ThresholdOfProgress = Round(ThresholdOfProgress)
        ProgressPointer = ThresholdOfProgress


        Try
            BinWriter = New System.IO.BinaryWriter(New IO.StreamWriter(glbNameOfOutputFile).BaseStream)
            Dim iNumBytesPerInput As Integer
            bEOFreached = WriteHeaderOutput(bChannelAvailable, iChannelMask, iNumMainChannels, byteRate, iNumBytesPerInput, iBitDepth, bW64Output, iStartHeader, LenHeaderSourceFile)
            If Not bEOFreached Then
                BinWriter.Close()
                Return (False)
            End If

            Dim iCountLoops As Integer
            Dim iBytesRemainedToWrite As Long

            PosFromSourceFile = 0

            'Processing 'iBufferSize' bytes at the time
            iCountLoops = Int(SizeOfOutputData / iBufferSize)
            iBytesRemainedToWrite = SizeOfOutputData - iCountLoops * iBufferSize

            Dim k1 As Long
            For i = 1 To iCountLoops
                'Reading portion of bytes ... one time for ever (as they are the same for each file)
                For k = 0 To MaximumProcess
                    If bChannelAvailable(k) Then
                        ' Every input is read at the same offset, since all share the same header
                        ' length and data size.
                        bEOFreached = ReadBytes(bChannelAvailable(k), Channels(k), CByte(k), iStartOfDataSourceFile + (i - 1) * iBufferSize, iBufferSize)
                        If Not bEOFreached Then
                            BinWriter.Close()
                            Return (False)
                        End If
                    End If
                Next k

                k1 = 0
                ' Each pass writes one frame: iNumBytesPerInput bytes from each channel in index
                ' order, so the output is interleaved with the lowest channel first.
                Do While k1 < iBufferSize
                    If glbCancel Then
                        BinWriter.Close()
                        Return (False)
                    End If
                    For k = 0 To MaximumProcess
                        bEOFreached = WriteBytes(bChannelAvailable(k), CByte(k), k1, iNumBytesPerInput, iNumMainChannels)
                        If Not bEOFreached Then
                            BinWriter.Close()
                            Return (False)
                        End If
                    Next
                    k1 += iNumBytesPerInput
                    PosFromSourceFile += iNumBytesPerInput

                    If PosFromSourceFile >= ProgressPointer Then
                        ProgressPointer += ThresholdOfProgress
                        iProgressCounter = Int(PosFromSourceFile / SizeOfOutputData * 100)
                        If iProgressCounter > 100 Then iProgressCounter = 100
                        BackgroundWorker1.ReportProgress(iProgressCounter)
                    End If
                Loop
            Next

            ' Repeats the chunk loop for the remaining bytes; the buffers now hold only that many
            ' bytes.
            If iBytesRemainedToWrite Then
                'Reading last portion of bytes ... one time for ever (as they are the same for each file)
                For k = 0 To MaximumProcess
                    If bChannelAvailable(k) Then
                        bEOFreached = ReadBytes(bChannelAvailable(k), Channels(k), CByte(k), iStartOfDataSourceFile + iCountLoops * iBufferSize, iBytesRemainedToWrite)
                        If Not bEOFreached Then
                            BinWriter.Close()
                            Return (False)
                        End If
                    End If
                Next k

                k1 = 0
                Do While k1 < iBytesRemainedToWrite
                    If glbCancel Then
                        BinWriter.Close()
                        Return (False)
                    End If
                    For k = 0 To MaximumProcess
                        bEOFreached = WriteBytes(bChannelAvailable(k), CByte(k), k1, iNumBytesPerInput, iNumMainChannels)
                        If Not bEOFreached Then
                            BinWriter.Close()
                            Return (False)
                        End If
                    Next
                    k1 += iNumBytesPerInput
                    PosFromSourceFile += iNumBytesPerInput

                    If PosFromSourceFile >= ProgressPointer Then
                        ProgressPointer += ThresholdOfProgress
                        iProgressCounter = Int(PosFromSourceFile / SizeOfOutputData * 100)
                        If iProgressCounter > 100 Then iProgressCounter = 100
                        BackgroundWorker1.ReportProgress(iProgressCounter)
                    End If
                Loop
            End If

            'Update Output Header, only if WriteHeaderOutput was successful
            bEOFreached = UpdateHeaderOutput(SizeOfOutputData, NumChannels, byteRate, iNumBytesPerInput, iBitDepth, bW64Output, LenHeaderSourceFile)
            If Not bEOFreached Then
                BinWriter.Close()
                Return (False)
            End If

            BinWriter.Close()
            Return (True)

        Catch ex As Exception
            Return (False)

        End Try

    End Function

    ''' <summary>
    ''' Reads the merge list from the app data folder and runs MergeWavs with or without the forced
    ''' channel count. The element after the final line break is dropped, and sorting orders the
    ''' lines by their leading hex mask text. Fewer than six lines leaves Success False, so the
    ''' error box is shown.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        glbReturnString = ""
        Dim Success As Boolean

        If IO.File.Exists(glbAppDataPath & "\Encoding\mergelist.txt") Then
            Dim tmp As String = My.Computer.FileSystem.ReadAllText(glbAppDataPath & "\Encoding\mergelist.txt", glbUTF8Encoding)
            Dim Channels() As String = Split(tmp, vbNewLine)
            ReDim Preserve Channels(UBound(Channels) - 1)
            Array.Sort(Channels)
            If UBound(Channels) >= 5 Then
                If glbcheckboxForceLayout Then
                    Success = MergeWavs(Channels, glbNumMainChannels)
                Else
                    ' Nothing converts to 0 for the Integer parameter, which means no forced
                    ' layout.
                    Success = MergeWavs(Channels, Nothing)
                End If
            End If

            If Not Success Then
                MsgBox("An Error occurred during the creation of the output file """ & glbNameOfOutputFile & """", MsgBoxStyle.Exclamation, "Error Message")
                glbSuccess = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks the close as the worker's own so FormClosing no longer cancels it.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Minimizing hides the owner and its owner; restoring from minimized shows them again.
    ''' glbWindowMinimized also drives the title in ProgressChanged and the initial window state in
    ''' Load.
    ''' </summary>
    Private Sub ProgressWavMerging_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If Not Me.Owner Is Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = False
                End If
            ElseIf glbWindowMinimized And Me.WindowState = FormWindowState.Normal Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = True
                End If
            End If
        End If
    End Sub
End Class

''' <summary>
''' Shows a progress dialog while a WAV or W64 file is cut into numbered parts on a
''' BackgroundWorker, starting automatically when the form loads. SplitWavFile turns the
''' "|"-separated times in glbArgumentString into byte offsets aligned to whole sample blocks. It
''' then calls ExtractPartWavFile once per part; each call copies the source header, the slice of
''' audio and the patched size fields into a new file. The worker thread and the UI share
''' iProgressCounter and the global cancel flag. The form closes itself when the worker completes,
''' and it asks for confirmation only when the user closes it.
''' </summary>
Public Class ProgressWavSplit
    Dim iProgressCounter As Integer = 0
    Dim TotTrackLength As String = ""
    Private ProcessId As Integer
    Dim strFormTitle As String
    Dim bClosedByBackGroundWorker As Boolean = False


    ''' <summary>
    ''' Lets DisplayText call itself again on the UI thread when it is invoked from the worker
    ''' thread.
    ''' </summary>
    Private Delegate Sub DisplayTextDelegate(ByVal strTemp As String)
    ''' <summary>
    ''' Shortens a path until the label fits within the form width minus 50 pixels. It first drops
    ''' whole leading folders up to each "\". If no "\" remains, it drops one character at a time. A
    ''' shortened result gets a "..\" prefix, or ".." if characters were cut from the start.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim intInsert, strLenTemp As Integer
        Dim bTrimFromStartOfText As Boolean
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DisplayTextDelegate(AddressOf DisplayText), New Object() {strTemp})
        Else
            strLenTemp = Len(strTemp)
            bTrimFromStartOfText = False

            TextLabel.Text = strTemp
            Do Until TextLabel.Width <= Me.Width - 50
                intInsert = InStr(strTemp, "\", vbBinaryCompare)
                If intInsert > 0 Then
                    strTemp = strTemp.Substring(intInsert).Trim
                Else
                    strTemp = strTemp.Substring(1).Trim
                    bTrimFromStartOfText = True
                End If
                TextLabel.Text = strTemp
            Loop

            ' Only text that was actually shortened gets a prefix, so a path that already fits is
            ' shown unchanged.
            If Len(strTemp) <> strLenTemp Then
                If bTrimFromStartOfText Then
                    TextLabel.Text = ".." & strTemp
                Else
                    TextLabel.Text = "..\" & strTemp
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' A close started by the user needs confirmation. Answering Yes sets the shared cancel flag
    ''' and keeps the form open while the worker is still busy. The split loop then stops, and
    ''' RunWorkerCompleted closes the form without asking again. Answering No always keeps the form
    ''' open.
    ''' </summary>
    Private Sub ProgressWavSplit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If bClosedByBackGroundWorker = False Then
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                AudioMuxer.glbCancel = True
                e.Cancel = BackgroundWorker1.IsBusy
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ProgressWavSplit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = SystemFonts.MessageBoxFont
        Dim xx, yy As Double

        ' Centres the dialog on its owner, or on the primary screen's working area when there is
        ' no owner, before AudioMuxer adjusts the position.
        If Me.Owner Is Nothing Then
            xx = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            yy = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        Else
            xx = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            yy = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        End If
        AudioMuxer.AdjustPositionOnScreen(xx, yy)
        Me.Location = New Point(xx, yy)


        ' Saves the original title so ProgressChanged can restore it after showing a percentage
        ' while minimized.
        strFormTitle = Me.Text
        DisplayText(glbDisplayText)
        If AudioMuxer.glbWindowMinimized Then
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.WindowState = FormWindowState.Normal
        End If

        ProgressBar1.Maximum = 100
        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        ProgressBar1.Step = 1
        ProgressLabel.Text = "0%"
        ' PerformClick raises Click only on a button that can be selected. The start button is
        ' made visible just long enough to start the worker, then hidden again.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False
    End Sub

    ''' <summary>
    ''' Reads the shared iProgressCounter rather than the event's percentage, and caps it at the
    ''' bar's maximum of 100. While minimized, the title shows the percentage, for example
    ''' "Splitting... 50%".
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        If iProgressCounter > ProgressBar1.Maximum Then iProgressCounter = ProgressBar1.Maximum
        ProgressBar1.Value = iProgressCounter
        ProgressLabel.Text = iProgressCounter & "%"
        If AudioMuxer.glbWindowMinimized Then
            Me.Text = "Splitting... " & ProgressLabel.Text
        Else
            Me.Text = strFormTitle
        End If
        ProgressBar1.Refresh()
    End Sub

    ''' <summary>
    ''' Cancellation and progress reporting must be enabled before RunWorkerAsync; ReportProgress
    ''' would fail without the second setting.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.WorkerReportsProgress = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Writes one output file: header tags, the copied format header, the data tag, then iLength
    ''' bytes read from iFrom. It then seeks back to fill in the size fields. It returns False after
    ''' closing the writer on any exception, so the caller stops.
    ''' </summary>
    Private Function ExtractPartWavFile(ByVal BinReader As System.IO.BinaryReader, ByVal xTargetFile As String, ByRef tmpHeader() As Byte, ByVal StartHeader As Long, ByVal LenHeader As Long, _
    ByVal StartOfWavData As Long, ByVal iFrom As Long, ByVal iLength As Long) As Boolean

        Dim binTarget As IO.BinaryWriter = Nothing
        Try
            Dim i As Integer
            Dim cycle_Writes As Integer
            Dim byteArray As Byte()

            binTarget = New IO.BinaryWriter(New IO.StreamWriter(xTargetFile).BaseStream)

            If xTargetFile.ToLower.EndsWith(".w64") Then
                binTarget.Write(AudioToolBox.w64riff)
                binTarget.Write(AudioToolBox.w64wave)
                binTarget.Write(AudioToolBox.w64fmt)
                ' The W64 format size field is written 8 bytes wide, with LenHeader + 24 added;
                ' the WAV format size below is 4 bytes and holds LenHeader alone.
                binTarget.Write(AudioToolBox.ConvertToLittle8(LenHeader + 24))
                binTarget.Write(tmpHeader, StartHeader, LenHeader)
                binTarget.Write(AudioToolBox.w64data)
            Else
                binTarget.Write(AudioToolBox.wavriff)
                binTarget.Write(AudioToolBox.wavwave)
                binTarget.Write(AudioToolBox.wavfmt)
                binTarget.Write(AudioToolBox.ConvertToLittle(LenHeader))
                binTarget.Write(tmpHeader, StartHeader, LenHeader)
                binTarget.Write(AudioToolBox.wavdata)
            End If

            BinReader.BaseStream.Position = iFrom

            ' Copies in 1 GiB blocks to keep each buffer bounded. For example, 2.5 GiB gives two
            ' full blocks, and the remaining 0.5 GiB is copied by the final ReadBytes.
            cycle_Writes = Int(iLength / 1073741824)
            For i = 1 To cycle_Writes
                byteArray = BinReader.ReadBytes(1073741824)
                binTarget.Write(byteArray)
                ' Repositions the reader after each block from iFrom, so every block starts
                ' exactly i GiB past the start of the slice.
                BinReader.BaseStream.Position = iFrom + (i * 1073741824L)
                iLength -= 1073741824
            Next
            If iLength > 0 Then
                byteArray = BinReader.ReadBytes(iLength)
                binTarget.Write(byteArray)
            End If

            If xTargetFile.ToLower.EndsWith(".w64") Then
                binTarget.BaseStream.Seek(16, IO.SeekOrigin.Begin)
                binTarget.Write(AudioToolBox.ConvertToLittle8(binTarget.BaseStream.Length))
                ' Seeks back to the data chunk's size field, 64 + LenHeader + 16 bytes in, and
                ' writes the length measured from that field's tag.
                binTarget.BaseStream.Seek(64 + LenHeader + 24 - 8, IO.SeekOrigin.Begin)
                binTarget.Write(AudioToolBox.ConvertToLittle8(binTarget.BaseStream.Length - (64 + LenHeader + 24 - 8 - 16)))
            Else
                ' Offset 4 receives the RIFF size, which is the file length minus 8. The data size
                ' sits at 20 + LenHeader + 4. With a 16-byte format header it is at offset 40 and
                ' equals the length minus 44. Mod4Gb is applied to both values before they are
                ' written.
                binTarget.BaseStream.Seek(4, IO.SeekOrigin.Begin)
                binTarget.Write(AudioToolBox.ConvertToLittle(AudioToolBox.Mod4Gb(binTarget.BaseStream.Length - 8)))
                binTarget.BaseStream.Seek(20 + LenHeader + 4, IO.SeekOrigin.Begin)
                binTarget.Write(AudioToolBox.ConvertToLittle(AudioToolBox.Mod4Gb(binTarget.BaseStream.Length - (20 + LenHeader + 4 + 4))))
            End If

            binTarget.Close()

            ExtractPartWavFile = True
            DebugPrint("Wav Split --> Status OK ; Output File: " & xTargetFile)

        Catch ex As Exception
            ExtractPartWavFile = False
            DebugPrint("Wav Split --> Status NOT OK ; Output File: " & xTargetFile)
            If binTarget IsNot Nothing Then
                Try
                    binTarget.Close()
                Catch
                End Try
            End If
        End Try

    End Function

    ''' <summary>
    ''' Parses the source header through AudioToolBox, keeps the raw header bytes, converts the
    ''' split times to byte offsets and writes one part per offset. It returns False only if an
    ''' exception escapes. A part that fails stops the loop but still returns True.
    ''' </summary>
    Private Function SplitWavFile(ByVal xSourceFile As String) As Boolean
        Dim StartOfData, SrcFileLen, StartHeader, LenHeader, NumBytesPerSec, TrackLength As Long
        Dim NumCountedBytesPerSec As Long
        Dim NumBlockAlign As Integer
        Dim bIs4GBFile As Boolean = False
        Dim binSource As IO.BinaryReader = Nothing
        Dim bOK As Boolean = True
        Dim tmpTrackLength As Long
        Dim f As Integer
        Dim LastTrack As Integer
        Dim tmpTotalInSec As Long
        Dim tmpTargetFile As String
        Dim tmpRoundSampleBytes As Integer
        Dim tmpTotalInSamples As Integer
        Dim tmpTrackSplits() As String
        Dim tmpTimeInSec As Double

        Dim glbFMsplittimes As String = ""

        Try
            binSource = New IO.BinaryReader(New IO.StreamReader(xSourceFile).BaseStream)

            If xSourceFile.ToLower.EndsWith(".w64") Then
                StartOfData = AudioToolBox.StartOfData64(binSource, TrackLength, StartHeader, LenHeader, NumBytesPerSec, NumBlockAlign, NumCountedBytesPerSec, tmpRoundSampleBytes, tmpTotalInSamples, bIs4GBFile)
                SrcFileLen = StartOfData + TrackLength
            Else
                StartOfData = AudioToolBox.StartOfData(binSource, TrackLength, StartHeader, LenHeader, NumBytesPerSec, NumBlockAlign, NumCountedBytesPerSec, tmpRoundSampleBytes, tmpTotalInSamples, bIs4GBFile)
                SrcFileLen = StartOfData + TrackLength
            End If


            'Reset binarypointer to start of file and fill in file part before Filelen value
            binSource.BaseStream.Position = 0
            ' Keeps every byte before the audio data so each part can reuse the format header
            ' found at StartHeader.
            Dim tmpHeader() As Byte = binSource.ReadBytes(StartOfData)

            DebugPrint("Wav Split --> " & glbArgumentString & " ; Input File: " & xSourceFile)

            tmpTrackSplits = Split(glbArgumentString, "|")

            glbFMsplittimes = ""

            Dim ExtensionNOF As String = AudioMuxer.ReturnExtension(glbNameOfOutputFile).ToLower
            Dim BasefilenameNOF As String
            BasefilenameNOF = AudioMuxer.ReturnBaseFilename(glbNameOfOutputFile, True)

            ' Each time becomes a byte offset rounded to a whole block. For example, 0.12345 s at
            ' 176400 bytes/s is 21777, which is not a multiple of a block align of 4.
            ' Round(5444.25) * 4 gives 21776. Non-first zero times are skipped; a first zero
            ' becomes offset "0".
            For f = 0 To UBound(tmpTrackSplits)
                tmpTimeInSec = AudioMuxer.ConvertTimeToSec(tmpTrackSplits(f))
                If tmpTimeInSec <> 0 Then
                    tmpTotalInSec = CLng(tmpTimeInSec * NumBytesPerSec)
                    If (tmpTotalInSec Mod NumBlockAlign) <> 0 Then
                        tmpTotalInSec = Round(tmpTotalInSec / NumBlockAlign) * NumBlockAlign
                    End If
                    glbFMsplittimes += Trim(CStr(tmpTotalInSec)) & vbNewLine
                Else
                    If f = 0 Then
                        glbFMsplittimes += "0" & vbNewLine
                    End If
                End If
            Next

            If glbFMsplittimes <> "" Then
                ' Splitting on the newline leaves an empty trailing entry. LastTrack therefore
                ' records the last non-blank index, and the loop stops there.
                tmpTrackSplits = Split(glbFMsplittimes.ToString, vbNewLine)

                For f = 0 To UBound(tmpTrackSplits)
                    If Trim(tmpTrackSplits(f)) <> "" Then
                        LastTrack = f
                    End If
                Next

                f = 0
                Do While f <= LastTrack And bOK And Not glbCancel
                    If f = LastTrack Then
                        iProgressCounter = 100
                    Else
                        ' With LastTrack = 3, the progress steps are 25, 50 and 75, and the last
                        ' part forces 100.
                        iProgressCounter = Round(100 / (LastTrack + 1) * (f + 1))
                    End If
                    BackgroundWorker1.ReportProgress(iProgressCounter)

                    ' Parts are numbered from 001 on the output base name, for example
                    ' name-001.wav, keeping the output extension.
                    tmpTargetFile = BasefilenameNOF & "-" & Format(f + 1, "00#") & ExtensionNOF
                    DisplayText(tmpTargetFile)

                    ' A part runs to the next offset. The last part runs to the end of the data,
                    ' trimmed down to a whole block.
                    If f + 1 <= LastTrack Then
                        tmpTrackLength = CLng(Val(tmpTrackSplits(f + 1)) - Val(tmpTrackSplits(f)))
                    Else
                        SrcFileLen -= StartOfData
                        If (SrcFileLen Mod NumBlockAlign) <> 0 Then
                            tmpTrackLength = CLng(SrcFileLen - (SrcFileLen Mod NumBlockAlign) - Val(tmpTrackSplits(f)))
                        Else
                            tmpTrackLength = CLng(SrcFileLen - Val(tmpTrackSplits(f)))
                        End If
                    End If
                    bOK = ExtractPartWavFile(binSource, tmpTargetFile, tmpHeader, StartHeader, LenHeader, StartOfData, CLng(StartOfData + Val(tmpTrackSplits(f))), tmpTrackLength)

                    ' Only parts written successfully are added to glbReturnString, one path per
                    ' line.
                    If bOK Then glbReturnString += tmpTargetFile & vbNewLine

                    f += 1
                Loop
            End If
            binSource.Close()
            SplitWavFile = True

        Catch ex As Exception
            SplitWavFile = False
            If binSource IsNot Nothing Then binSource.Close()
        End Try
    End Function


    ''' <summary>
    ''' Runs on the worker thread and clears glbReturnString before splitting. A failure shows a
    ''' message and sets glbCancel.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim tmpbOk As Boolean = False
        glbReturnString = ""
        tmpbOk = SplitWavFile(glbNameOfInputFile)
        If tmpbOk = False Then
            MsgBox("An Error occurred during the splitting of the file", MsgBoxStyle.Exclamation, "Error Message")
            glbCancel = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the flag first so FormClosing skips the confirmation when the form closes itself.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' When an owned dialog is minimized, its owner and that owner's owner are hidden. They are
    ''' shown again only when the window returns to Normal after a minimize recorded in
    ''' glbWindowMinimized.
    ''' </summary>
    Private Sub ProgressWavSplit_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If Not Me.Owner Is Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = False
                End If
            ElseIf AudioMuxer.glbWindowMinimized And Me.WindowState = FormWindowState.Normal Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = True
                End If
            End If
        End If
    End Sub
End Class

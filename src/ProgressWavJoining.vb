' Joins a list of audio files into one WAV or Wave64 output file while showing progress. Load
' centers the form and clicks the hidden start button, which runs BackgroundWorker1. DoWork reads
' joinlist.txt, turns entries into WAV through an external decoder when the first entry is not a
' .wav, and calls JoinWavs once per entry. JoinWavs appends each file's sample data through the
' shared BinWriter and advances iProgressCounter, which ProgressChanged displays. The RIFF and
' data size fields are patched only after the loop, because the final length is known only then.
Imports System.ComponentModel
Imports System.Math
Imports System.IO
Imports System.Text

Public Class ProgressWavJoining
    ''' <summary>
    ''' Percentage from 0 to 100, written on the worker thread and read by ProgressChanged, which
    ''' clamps it to the bar maximum.
    ''' </summary>
    Dim iProgressCounter As Integer = 0
    ''' <summary>
    ''' Share of the bar given to one list entry, 100 / (iHighestIdx + 1); for example, 4 entries
    ''' give 25.
    ''' </summary>
    Dim iProgressStep As Double = 0
    ''' <summary>
    ''' Holds the id of the external process most recently started by RunInBackground.
    ''' </summary>
    Dim ProcessId As Integer
    Dim strFormTitle As String
    ''' <summary>
    ''' Set by RunWorkerCompleted just before it closes the form, so FormClosing does not ask the
    ''' user for confirmation.
    ''' </summary>
    Dim bClosedByBackGroundWorker As Boolean = False
    ''' <summary>
    ''' Set in DoWork when the output name ends in .w64. It selects the Wave64 header layout and
    ''' turns off the 4 GB overflow warning.
    ''' </summary>
    Dim bW64Processing As Boolean = False
    ''' <summary>
    ''' Output writer opened in DoWork, appended to by JoinWavs and closed by DoWork on every path.
    ''' </summary>
    Private BinWriter As BinaryWriter

    Private Delegate Sub DisplayTextDelegate(ByVal strTemp As String, ByVal strNewTitle As String)

    ''' <summary>
    ''' Always stores a non-empty title in strFormTitle, even while minimized, so ProgressChanged
    ''' can restore it later. Calls from other threads are re-posted to the UI thread.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String, ByVal strNewTitle As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DisplayTextDelegate(AddressOf DisplayText), strTemp, strNewTitle)
            Return         'exit
        End If

        Dim iLen As Integer = Len(strTemp)
        Dim bTrimmed As Boolean = False
        If strNewTitle <> "" Then
            strFormTitle = strNewTitle
            If glbWindowMinimized = False Then
                Me.Text = strNewTitle
            End If
        End If
        TextLabel.Text = strTemp
        ' Each pass drops everything up to the first backslash; once no backslash remains, it
        ' drops one character at a time. For example, "C:\music\a.wav" becomes "music\a.wav" and
        ' then "a.wav" until the label fits within the form width minus 50 pixels.
        Do While TextLabel.Width > (Me.Width - 50)
            Dim txtIdx As Integer = InStr(strTemp, "\")
            If txtIdx > 0 Then
                strTemp = strTemp.Substring(txtIdx).Trim
            Else
                strTemp = strTemp.Substring(1).Trim
                bTrimmed = True
            End If
            TextLabel.Text = strTemp
        Loop
        ' Marks a shortened path: "..\" when only whole folders were removed, ".." when characters
        ' of the last segment were cut.
        If Len(strTemp) <> iLen Then
            If bTrimmed Then
                TextLabel.Text = ".." & strTemp
            Else
                TextLabel.Text = "..\" & strTemp
            End If
        End If
    End Sub

    ''' <summary>
    ''' A close by the user asks for confirmation. Yes sets glbCancel, which the DoWork loop checks
    ''' before each entry; No keeps the form open.
    ''' </summary>
    Private Sub ProgressWavJoining_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If bClosedByBackGroundWorker = False Then
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                glbCancel = True
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ProgressWavJoining_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont
        Dim dLeft As Double
        Dim dTop As Double
        If (Me.Owner IsNot Nothing) Then
            ' Centers on the owner form, or on the primary screen's working area when there is no
            ' owner.
            dLeft = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            dTop = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        Else
            dLeft = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            dTop = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AdjustPositionOnScreen(dLeft, dTop)
        Me.Location = New Point(dLeft, dTop)
        strFormTitle = Me.Text
        DisplayText(glbDisplayText, "")
        If glbWindowMinimized = True Then
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.WindowState = FormWindowState.Normal
        End If
        ProgressBar1.Maximum = 100
        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        ProgressBar1.Step = 1
        ProgressLabel.Text = "0%"
        ' The button is shown only for PerformClick, because PerformClick raises Click only for a
        ' visible, enabled button. The click starts the background worker.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False

    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ' Reads the shared counter instead of e.ProgressPercentage. The clamp stops per-chunk
        ' rounding from pushing the value past 100.
        If iProgressCounter > ProgressBar1.Maximum Then iProgressCounter = ProgressBar1.Maximum
        ProgressBar1.Value = iProgressCounter
        ProgressLabel.Text = CStr(iProgressCounter) & "%"
        ' While minimized, the title shows the percentage; otherwise the stored title is put back.
        If glbWindowMinimized = True Then
            Me.Text = "Joining... " & ProgressLabel.Text
        Else
            Me.Text = strFormTitle
        End If
        ProgressBar1.Refresh()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        ' RunWorkerAsync throws if the worker is already busy, so this handler should run only
        ' once per form.
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.WorkerReportsProgress = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Handles both stdout and stderr lines, whichever one RunInBackground redirected. It removes
    ''' backspace and NUL characters and skips progress lines starting with "process:", "analyze:"
    ''' or "[". All other lines are collected in glbReturnString, which DoWork searches for success
    ''' markers.
    ''' </summary>
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As System.Diagnostics.DataReceivedEventArgs)
        If Not String.IsNullOrEmpty(xout.Data) Then
            Dim strOutput As String
            strOutput = xout.Data.Replace(ChrW(8), "").Replace(ChrW(0), "")
            If Not (strOutput.StartsWith("process:") Or strOutput.StartsWith("analyze:") Or strOutput.StartsWith("[")) Then
                glbReturnString = glbReturnString & strOutput & vbCrLf
                DebugPrint("Joining --> " & strOutput)
            End If
        End If
    End Sub

    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Blocks the worker thread until the tool exits. Only one stream is redirected, chosen by
    ''' bReDirectError. The parameterless WaitForExit also waits for the asynchronous output events
    ''' to finish, so glbReturnString is complete when this returns.
    ''' </summary>
    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim p As New System.Diagnostics.Process()
        p.StartInfo.FileName = exe
        If args <> "" Then
            p.StartInfo.Arguments = args
        End If
        p.StartInfo.UseShellExecute = False 'must be false to be able to redirect the output
        p.StartInfo.RedirectStandardError = bReDirectError
        p.StartInfo.RedirectStandardOutput = Not bReDirectError
        p.StartInfo.CreateNoWindow = True
        p.EnableRaisingEvents = True

        AddHandler p.Exited, AddressOf OnProcessExited
        If bReDirectError = True Then
            AddHandler p.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler p.OutputDataReceived, AddressOf OnErrorReceived
        End If

        p.Start()
        ProcessId = p.Id
        If bReDirectError = True Then
            p.BeginErrorReadLine()
        Else
            p.BeginOutputReadLine()
        End If

        p.WaitForExit()
        p.Dispose()
    End Sub

    ''' <summary>
    ''' The ByRef arguments carry state across calls. bFirstFile turns False once the first file's
    ''' header has been written, and TotalSize adds up the iFileSize values. StartHeader and
    ''' LenHeader locate the first file's fmt chunk for the final size patch. Any exception returns
    ''' False, which stops the join loop.
    ''' </summary>
    Private Function JoinWavs(ByVal xSourceFile As String, ByRef bFirstFile As Boolean, ByRef iStartOfData As Long, ByRef TotalSize As Long, _
                              ByRef bFileOverFlow As Boolean, ByRef StartHeader As Long, ByRef LenHeader As Long) As Boolean

        ' Files are copied in blocks of this many bytes. The header branch assumes the whole
        ' header lies in the first block.
        Const BUFMAX As Long = 60000000
        Dim bRtn As Boolean = False
        Dim bStartOfDataFound As Boolean = False
        Dim iFileSize As Long = 0
        Dim jChunks As Integer
        Dim iRestOfBytes As Long
        Dim j As Integer
        Dim iEndSize As Long
        Dim previousProgress As Integer
        Dim StartData As Long
        Dim StartHeader64 As Long
        Dim LenHeader64 As Long
        Dim bDSDReplace As Boolean
        Dim BitsPerSample As Int32 = 0
        Dim ChannelNum As Int32 = 0
        Dim TotalSamples32 As Int32 = 0
        Dim TotalSamples16 As Int64 = 0
        Dim MaxBuf(BUFMAX) As Byte


        Dim SourceReader As BinaryReader = Nothing
        Try
            DebugPrint("Joining --> Start joining file """ & xSourceFile & """")
            SourceReader = New BinaryReader(New StreamReader(xSourceFile).BaseStream)
            If xSourceFile.ToLower.EndsWith(".w64") Then
                'never the first file here (that one is decoded): keep the header position of the first file
                iStartOfData = StartOfData64(SourceReader, iFileSize, StartHeader64, LenHeader64, StartData, ChannelNum, TotalSamples16, TotalSamples32, BitsPerSample, bDSDReplace)
            Else
                ' The code treats iStartOfData as the offset where sample data begins and
                ' iFileSize as the number of bytes after it.
                iStartOfData = StartOfData(SourceReader, iFileSize, StartHeader, LenHeader, StartData, ChannelNum, TotalSamples16, TotalSamples32, BitsPerSample, bDSDReplace)
            End If
            iEndSize = iStartOfData + iFileSize
            ' Example: iEndSize 150,000,000 gives jChunks = 2 full blocks of 60,000,000 and
            ' iRestOfBytes = 30,000,000.
            jChunks = Int(iEndSize / BUFMAX)
            iRestOfBytes = iEndSize - jChunks * BUFMAX
            previousProgress = iProgressCounter
            For j = 1 To jChunks
                SourceReader.BaseStream.Position = (j - 1) * BUFMAX
                MaxBuf = SourceReader.ReadBytes(BUFMAX)
                ' Adds this file's fraction of one entry's share. With a step of 25, the first
                ' block of the example above adds Round(0.4 * 25) = 10.
                iProgressCounter = previousProgress + Round(((j * BUFMAX) / iEndSize) * iProgressStep)
                BackgroundWorker1.ReportProgress(iProgressCounter)
                'save modified data
                If bStartOfDataFound = False Then
                    bStartOfDataFound = True
                    ' 4294967295 is the largest value of the 32-bit RIFF size field. Wave64 uses
                    ' 8-byte sizes, so it is not checked.
                    If (TotalSize + iFileSize + (iStartOfData - 8)) > 4294967295L And bW64Processing = False Then
                        bFileOverFlow = True
                    End If
                    TotalSize = TotalSize + iFileSize
                    ' Files after the first contribute only their sample data; their headers are
                    ' dropped.
                    If bFirstFile = False Then
                        BinWriter.Write(MaxBuf, iStartOfData, BUFMAX - iStartOfData)
                    Else
                        ' Builds new Wave64 headers: riff, wave and fmt blocks, then the fmt size
                        ' as 8 bytes. That size is LenHeader + 24, covering the 16-byte GUID, the
                        ' 8-byte size and the first file's fmt body. The data block follows; its
                        ' size is written later in DoWork.
                        If bW64Processing = True Then
                            BinWriter.Write(w64riff)
                            BinWriter.Write(w64wave)
                            BinWriter.Write(w64fmt)
                            BinWriter.Write(ConvertToLittle8(LenHeader + 24))
                            BinWriter.Write(MaxBuf, StartHeader, LenHeader)
                            BinWriter.Write(w64data)
                            BinWriter.Write(MaxBuf, iStartOfData, BUFMAX - iStartOfData)
                        Else
                            ' Copies the bytes up to the end of the fmt chunk, then resumes 8
                            ' bytes before the samples, where a WAV data chunk keeps its ID and
                            ' size. Any chunks between fmt and data are therefore left out.
                            BinWriter.Write(MaxBuf, 0, StartHeader + LenHeader)
                            BinWriter.Write(MaxBuf, iStartOfData - 8, BUFMAX - (iStartOfData - 8))
                        End If
                        bFirstFile = False
                    End If
                Else
                    BinWriter.Write(MaxBuf, 0, BUFMAX)
                End If
            Next j
            ' Sets the counter to this file's full share, whatever rounding the per-block steps
            ' produced.
            iProgressCounter = previousProgress + iProgressStep
            BackgroundWorker1.ReportProgress(iProgressCounter)

            ' For a file smaller than one block this is the only block, which is why the header
            ' handling is repeated here.
            If iRestOfBytes <> 0 Then
                SourceReader.BaseStream.Position = jChunks * BUFMAX
                MaxBuf = SourceReader.ReadBytes(iRestOfBytes)
                'write modified data
                If bStartOfDataFound = False Then
                    bStartOfDataFound = True
                    If (TotalSize + iFileSize + (iStartOfData - 8)) > 4294967295L And bW64Processing = False Then
                        bFileOverFlow = True
                    End If
                    TotalSize = TotalSize + iFileSize
                    If bFirstFile = False Then
                        BinWriter.Write(MaxBuf, iStartOfData, iRestOfBytes - iStartOfData)
                    Else
                        If bW64Processing = True Then
                            BinWriter.Write(w64riff)
                            BinWriter.Write(w64wave)
                            BinWriter.Write(w64fmt)
                            BinWriter.Write(ConvertToLittle8(LenHeader + 24))
                            BinWriter.Write(MaxBuf, StartHeader, LenHeader)
                            BinWriter.Write(w64data)
                            BinWriter.Write(MaxBuf, iStartOfData, iRestOfBytes - iStartOfData)
                        Else
                            BinWriter.Write(MaxBuf, 0, StartHeader + LenHeader)
                            BinWriter.Write(MaxBuf, iStartOfData - 8, iRestOfBytes - (iStartOfData - 8))
                        End If
                        bFirstFile = False
                    End If
                Else
                    BinWriter.Write(MaxBuf, 0, iRestOfBytes)
                End If
            End If
            SourceReader.Close()
            bRtn = True

            DebugPrint("Joining --> Join successful """ & xSourceFile & """")
        Catch exbin As Exception
            bRtn = False
            DebugPrint("Joining --> Join error """ & xSourceFile & """ " & exbin.GetBaseException.ToString)
        Finally
            If SourceReader IsNot Nothing Then SourceReader.Close()
        End Try
        Return bRtn
    End Function


    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim bFirstFile As Boolean = True
        Dim xListofWavs As String
        Dim xCurrentDir As String
        Dim i As Integer
        Dim iHighestIdx As Integer
        Dim iStartOfData As Long = 0
        Dim StartHeader As Long
        Dim TotalSize As Long = 0
        Dim LenHeader As Long = 0
        Dim bFileOverFlow As Boolean
        Dim bProceed As Boolean = True
        Dim bAdjustedPath As Boolean = False
        Dim xWavFormat As String
        Dim xCurrentCommands As String
        Dim xMsg As String

        bFileOverFlow = False
        bProceed = True
        bAdjustedPath = False
        ' Nothing happens, not even an error message, when the list file is missing.
        If File.Exists(glbAppDataPath & "\Encoding\joinlist.txt") Then
            xListofWavs = My.Computer.FileSystem.ReadAllText(glbAppDataPath & "\Encoding\joinlist.txt", glbUTF8Encoding)
            Dim lstLines() As String = Split(xListofWavs, vbCrLf)
            iHighestIdx = 0
            ' Only the first line decides bAdjustedPath. iHighestIdx ends on the last non-blank
            ' line, so trailing blank lines are skipped.
            For i = 0 To UBound(lstLines)
                If i = 0 Then
                    'check first line first file extension
                    If lstLines(0).ToLower.EndsWith(".wav") = False Then
                        bAdjustedPath = True
                    End If
                End If
                If Trim(lstLines(i)) <> "" Then
                    iHighestIdx = i
                End If
            Next i
            If glbNameOfOutputFile.ToLower.EndsWith(".w64") Then
                bW64Processing = True
            End If
            Try
                DebugPrint("Joining --> Opening output file """ & glbNameOfOutputFile & """")
                BinWriter = New BinaryWriter(New StreamWriter(glbNameOfOutputFile).BaseStream)
                i = 0
                xCurrentDir = Environment.CurrentDirectory
                ' Example: 3 entries give iHighestIdx = 2 and a step of 33.33.
                iProgressStep = 100 / (iHighestIdx + 1)
                iProgressCounter = 0
                ' Stops at the first failed entry or when the user cancels.
                Do While i <= iHighestIdx And bProceed = True And glbCancel = False
                    ' Cleared for each entry so a success marker from an earlier decode cannot
                    ' count again.
                    glbReturnString = ""
                    If bAdjustedPath = True Then
                        ' Every decoder writes to the same temporary newwav.wav, which is
                        ' overwritten for each entry. The working directory is switched to the
                        ' tool's folder before each run.
                        xWavFormat = GetMediaInfo(lstLines(i), "format", False, False)
                        If xWavFormat = "AAC" Then
                            'decode with nero aac decoder
                            If glbNeroDecoderPath <> "" Then
                                If File.Exists(glbNeroDecoderPath) Then
                                    ChDir(ReturnDirectoryName(glbNeroDecoderPath))
                                    xCurrentCommands = "-if """ & lstLines(i) & """ -of """ & glbAppDataPath & "\Encoding\newwav.wav"""
                                    DebugPrint("Joining --> Decoding AAC to Wav """ & lstLines(i) & """")
                                    RunInBackground(ReturnFilename(glbNeroDecoderPath), False, xCurrentCommands)
                                    ' Success means the decoder printed nothing, after
                                    ' OnErrorReceived has filtered out progress lines.
                                    If glbReturnString.Trim = "" Then
                                        bProceed = JoinWavs(glbAppDataPath & "\Encoding\" & "newwav.wav", bFirstFile, iStartOfData, TotalSize, bFileOverFlow, StartHeader, LenHeader)
                                    Else
                                        bProceed = False
                                    End If
                                Else
                                    bProceed = False
                                End If
                            Else
                                bProceed = False
                            End If
                        ElseIf xWavFormat = "ALAC" Then
                            'decode with qaac
                            If glbQaacPath <> "" Then
                                If File.Exists(glbQaacPath) Then
                                    ChDir(ReturnDirectoryName(glbQaacPath))
                                    xCurrentCommands = "-D """ & lstLines(i) & """ -o """ & glbAppDataPath & "\Encoding\newwav.wav"""
                                    DebugPrint("Joining --> Decoding ALAC to Wav """ & lstLines(i) & """")
                                    RunInBackground(ReturnFilename(glbQaacPath), True, xCurrentCommands)
                                    ' qaac writes to stderr, which is redirected here; success is
                                    ' judged by this completion text.
                                    If glbReturnString.Contains("samples processed in") Then
                                        bProceed = JoinWavs(glbAppDataPath & "\Encoding\" & "newwav.wav", bFirstFile, iStartOfData, TotalSize, bFileOverFlow, StartHeader, LenHeader)
                                    Else
                                        bProceed = False
                                    End If
                                Else
                                    bProceed = False
                                End If
                            Else
                                bProceed = False
                            End If
                        Else
                            'decode with eac3to
                            ChDir(glbAppDataPath & "\Eac3to")
                            xCurrentCommands = """" & lstLines(i) & """ """ & glbAppDataPath & "\Encoding\newwav.wav"" -progressnumbers"
                            DebugPrint("Joining --> Decoding to Wav """ & lstLines(i) & """")
                            RunInBackground("eac3to.exe", False, xCurrentCommands)
                            ' Without this completion text, or if eac3to.exe is missing from the
                            ' folder, the whole join fails.
                            If glbReturnString.Contains("eac3to processing took") Then
                                bProceed = JoinWavs(glbAppDataPath & "\Encoding\" & "newwav.wav", bFirstFile, iStartOfData, TotalSize, bFileOverFlow, StartHeader, LenHeader)
                            Else
                                bProceed = False
                            End If
                        End If
                    Else
                        bProceed = JoinWavs(lstLines(i), bFirstFile, iStartOfData, TotalSize, bFileOverFlow, StartHeader, LenHeader)
                    End If
                    i = i + 1
                    ' Recomputed from the index so rounding errors from each file do not add up.
                    iProgressCounter = Round(i * iProgressStep)
                Loop
                ' Headers are patched only when every entry succeeded and some sample data was
                ' written.
                If bProceed = True And TotalSize > 0 And glbCancel = False Then
                    'start modifying last cells
                    'first modification
                    If bW64Processing = True Then
                        ' Offset 16 follows the 16-byte riff GUID. Wave64 sizes include their own
                        ' header, so the whole file length is stored.
                        BinWriter.BaseStream.Seek(16, SeekOrigin.Begin)
                        BinWriter.Write(ConvertToLittle8(BinWriter.BaseStream.Length))
                        ' The data size field sits at 64 + LenHeader + 16: 40 bytes for riff and
                        ' wave, 24 for the fmt GUID and size, the fmt body, then the 16-byte data
                        ' GUID. The stored value counts from the data GUID to the end of the file.
                        BinWriter.BaseStream.Seek(64 + LenHeader + 24 - 8, SeekOrigin.Begin)
                        BinWriter.Write(ConvertToLittle8(BinWriter.BaseStream.Length - (64 + LenHeader + 24 - 8 - 16)))
                    Else
                        ' The RIFF size at offset 4 excludes the 8-byte RIFF ID and size field.
                        BinWriter.BaseStream.Seek(4, SeekOrigin.Begin)
                        BinWriter.Write(ConvertToLittle(Mod4Gb(BinWriter.BaseStream.Length - 8)))
                        'data chunk size
                        BinWriter.BaseStream.Seek(StartHeader + LenHeader + 4, SeekOrigin.Begin)
                        ' Example: with StartHeader + LenHeader = 36, the size field is at 40,
                        ' samples start at 44, and the stored value is Length - 44.
                        BinWriter.Write(ConvertToLittle(Mod4Gb(BinWriter.BaseStream.Length - (StartHeader + LenHeader + 4 + 4))))
                    End If
                    BinWriter.Close()
                    ' Restores the working directory changed for the decoders and removes the
                    ' temporary WAV.
                    If bAdjustedPath = True Then
                        ChangeDirectory(xCurrentDir)
                        DeleteFile(glbAppDataPath & "\Encoding\" & "newwav.wav")
                    End If
                    If bFileOverFlow = True Then
                        xMsg = "The size of the Wav file """ & glbNameOfOutputFile & """"
                        xMsg = xMsg & " is above 4Gb, which could not be compatible for some applications."
                        xMsg = xMsg & vbCrLf & vbCrLf & "It is adviced to use the Wave64 format for files above 4Gb."
                        MsgBox(xMsg, MsgBoxStyle.Information, "Warning")
                    End If
                Else
                    ' On failure or cancel, the partial output is deleted. The error box is
                    ' skipped when the user cancelled.
                    BinWriter.Close()
                    If bAdjustedPath = True Then
                        ChangeDirectory(xCurrentDir)
                        DeleteFile(glbAppDataPath & "\Encoding\" & "newwav.wav")
                    End If
                    DeleteFile(glbNameOfOutputFile)
                    If glbCancel = False Then MsgBox("An error occurred during the Join process." & vbCrLf & vbCrLf & "No Output file created.", MsgBoxStyle.Exclamation, "Error Message")
                    glbSuccess = False
                End If
            Catch ex As Exception
                DebugPrint("Joining --> Join error " & ex.GetBaseException.ToString)
                If BinWriter IsNot Nothing Then BinWriter.Close()
                DeleteFile(glbNameOfOutputFile)
                MsgBox("An error occurred during the Join process." & vbCrLf & vbCrLf & "No Output file created.", MsgBoxStyle.Exclamation, "Error Message")
                glbSuccess = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork ends. The flag is set before Close so FormClosing does
    ''' not prompt.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        bClosedByBackGroundWorker = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Minimizing hides the owner and the owner's owner; restoring shows them again, but only after
    ''' a minimize tracked in glbWindowMinimized. DisplayText and ProgressChanged read that flag to
    ''' pick the title.
    ''' </summary>
    Private Sub ProgressWavJoining_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not (Me.Owner Is Nothing) Then
            If Me.WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If (Me.Owner.Owner IsNot Nothing) Then
                    Me.Owner.Owner.Visible = False
                End If
            ElseIf glbWindowMinimized = True And Me.WindowState = FormWindowState.Normal Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If (Me.Owner.Owner IsNot Nothing) Then
                    Me.Owner.Owner.Visible = True
                End If
            End If
        End If
    End Sub

End Class

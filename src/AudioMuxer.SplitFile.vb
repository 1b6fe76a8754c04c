' Splits an audio file into per-track files at the cue entries stored under its AudioList node,
' optionally converts the pieces to FLAC, back to AAC/ALAC, or to WAV through an S/PDIF step, and
' then adds them to the list, usually in place of the source node. A top node's Text is the file
' path, its Nodes(0) holds the track ID text, and its Nodes(1) holds a " | "-separated description
' whose children are the cue entries, each starting with a time. Each stage runs as a modal
' progress form that takes its inputs from shared glb* fields (glbArgumentString, glbDisplayText,
' glbNameOfOutputFile) and reports back through glbReturnString, glbSuccess, glbCancel and
' glbFilesProcessed. Those fields must therefore be set just before each ShowDialog and read just
' after it. Smaller helpers format track numbers, rewrite the tag text held in the nodes, and
' write a minimal chapter file.
Imports System
Imports System.Text
Imports System.IO
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marker text searched for in glbReturnString after the ALAC decode form closes; if it is
    ''' absent, SplitFile treats the decode as failed.
    ''' </summary>
    Public Const glbQaacOK As String = "samples processed in" ' qaac output success
#Region "Data item string constants"
#End Region
    ''' <summary>
    ''' Set by FlacConversion to the CRLF-separated list of .flac files it just produced, just
    ''' before the tagging form opens.
    ''' </summary>
    Public Shared glbNameOfFilesToBeTagged As String ' track files to be tagged - most recent ripped/conv/processed files
    ''' <summary>
    ''' In SplitFile this first holds the path being decoded, and on the MKV route it later holds
    ''' the CRLF list of .mka segment files for the segment form.
    ''' </summary>
    Public Shared glbNameOfInputFile As String
    Public Shared glbWindowMinimized As Boolean
    ''' <summary>
    ''' SplitFile sets this to one more than the index of the last non-blank line of its output
    ''' list; with a trailing CRLF that equals the file count.
    ''' </summary>
    Public Shared glbNumOfFiles As Integer ' Expected number of files after completing a specific process
    ''' <summary>
    ''' Reset to zero before the segment conversion form and then compared with the number of
    ''' segments found; any mismatch stops the pieces from being added to the list.
    ''' </summary>
    Public Shared glbFilesProcessed As Integer ' Files processed - used to increment files ripped (CD Rip)/converted (audio process)
    ''' <summary>
    ''' True only when the format text contains PCM-Microsoft and does not contain Wave64.
    ''' </summary>
    Public Shared glbStandardWav As Boolean ' signifies to Muxing process if files to be combined are standard .wav / .wave64
    ''' <summary>
    ''' Track digit count kept as text; UpdateTags converts it with CType, so it must hold an
    ''' integer string.
    ''' </summary>
    Public Shared glbTagTrackDigits As String
    ' Audio Formatting
    Public Shared glbTagTrackTotal As Boolean

    ''' <summary>
    ''' Encodes each non-blank CRLF-separated path in strInputFiles to a .flac with the same base
    ''' name, deletes the sources if the encode succeeded, then tags the results from node iNodeIdx.
    ''' strOutputFiles receives the .flac list even when the encode fails. Returns True only when
    ''' the run was neither cancelled nor failed. A failure shows a message, while a cancel returns
    ''' False without one.
    ''' </summary>
    Public Function FlacConversion(iNodeIdx As Integer, strInputFiles As String, ByRef strOutputFiles As String) As Boolean
        Dim strTmpArray() As String
        Dim iIndex, iLastIndex As Integer
        Dim strOutputFile As String
        Dim AudioConversion As ProgressFlac
        Dim TagForm As ProgressTagFlac
        ' Blank lines, including the empty one left by a trailing CRLF, are skipped in both loops
        ' below.
        strTmpArray = Split(strInputFiles, vbCrLf)
        glbArgumentString = ""
        strOutputFiles = ""
        FlacConversion = False
        ' Convert files to Flac
        For iIndex = (LBound(strTmpArray)) To UBound(strTmpArray)
            If Trim(strTmpArray(iIndex)) <> "" Then
                strOutputFile = ReturnBaseFilename(strTmpArray(iIndex), True) & ".flac"
                ' One job per line in the form "input" | "output", handed to ProgressFlac through
                ' glbArgumentString.
                glbArgumentString = glbArgumentString & """" & strTmpArray(iIndex) & """" & " | """ & strOutputFile & """" & vbCrLf
                strOutputFiles = strOutputFiles & strOutputFile & vbCrLf
            End If
        Next
        ' Preset to True, so the conversion form only has to clear it when an error occurs.
        glbSuccess = True
        AudioConversion = New ProgressFlac()
        glbDisplayText = ""
        AudioConversion.Text = "Conversion In Progress..."
        AudioConversion.Owner = Me
        AudioConversion.ShowDialog()
        AudioConversion.Dispose()
        For iIndex = (LBound(strTmpArray)) To UBound(strTmpArray)
            If Trim(strTmpArray(iIndex)) <> "" Then
                If glbCancel = False And glbSuccess = True Then
                    ' Sources are deleted only after a successful, uncancelled encode, so a failed
                    ' run leaves the originals in place.
                    DeleteFile(strTmpArray(iIndex))
                End If
                ' Records the position of the last non-blank entry; it stays 0 when only the first
                ' line holds a path.
                iLastIndex = iIndex
            End If
        Next
        If glbCancel = False Then
            If glbSuccess = True Then
                TagForm = New ProgressTagFlac()
                ' Per-file progress is shown only for lists beyond the first position. For
                ' example, "a.wav" CRLF "b.wav" CRLF gives iLastIndex 1 and progress is shown,
                ' while a single path gives 0.
                If iLastIndex > 0 Then
                    glbShowProgress = True
                Else
                    glbShowProgress = False
                End If
                glbTagFromFile = False
                glbDisplayText = ""
                ' The CUE and cover names are set for the tagging form and cleared again after it
                ' closes, so later tagging runs start without them.
                glbNameOfCUEFile = ""
                glbNameOfCoverFile = glbTagCoverFile
                glbNameOfFilesToBeTagged = strOutputFiles
                ' The tag argument built from node iNodeIdx replaces the conversion job list in
                ' glbArgumentString.
                glbArgumentString = PrepareTags(iNodeIdx, True)
                TagForm.Text = "Tagging In Progress..."
                TagForm.Owner = Me
                TagForm.ShowDialog()
                TagForm.Dispose()
                ' The format description and DVD flag are reset once tagging of the new files has
                ' finished.
                AudioListFormat = ""
                glbDVDCompatible = False
                glbNameOfCUEFile = ""
                glbNameOfCoverFile = ""
                FlacConversion = True
            Else
                MsgBox("An Error has occurred during the Conversion to Flac or Process Cancelled on request.", MsgBoxStyle.Exclamation, "Error Message")
            End If
        End If
    End Function

    ''' <summary>
    ''' Splits the file of top node iNodeIdx at its cue entries by one of three routes chosen from
    ''' AudioListFormat. DTS in a 44.1 kHz .wav uses sync-word split points. FLAC, AAC, ALAC and PCM
    ''' other than Wave64 are split as WAV. Every other format is split through an mkvmerge-style
    ''' batch file. When CUEListAlreadyLoaded is False the entries hold start times; when True they
    ''' hold durations that are added up. The pieces are then added to AudioList with the source
    ''' tags and may replace the source node.
    ''' </summary>
    Private Sub SplitFile(iNodeIdx As Integer, CUEListAlreadyLoaded As Boolean, bRenameFiles As Boolean, bExportToFlac As Boolean, bSPDIFWav As Boolean, bDeleteSelectedNode As Boolean)
        Dim CueSplitter As ProgressWavSplit
        Dim FileProcessing As ProgressDTSWavSplit
        Dim DTSWavCheck As ProgressDTSWavUpdate
        Dim AACProcessing As ProgressAACDecoder
        Dim ALACProcessing As ProgressQaac
        Dim FlacProcessing As ProgressAudio
        Dim NodeItemArray() As String
        Dim NodeDescriptionArray() As String
        Dim NewTreeNode As TreeNode
        Dim iIndex As Integer
        Dim iLstIndex, iFileIndex, iAudioFileCount, iNodeCount As Integer
        Dim CueSplitString As String = ""
        Dim Duration As String
        Dim tmpString As String
        Dim DurationArray() As String
        Dim tmpArray() As String
        Dim AudioConvertBool, AudioConvertBoolWav As Boolean
        Dim DecompressBoolAAC, DecompressBoolALAC, AudioFilesProcessed As Boolean
        Dim IDNumber As String
        Dim strDefaultAudio, strDefaultAudioCompr, strTmpInput, strOutput As String
        Dim FileSplitting As ProgressMerging
        Dim SplitAudioFiles As ProgressSplitAudio
        Dim ConvertSPDIF As ProgressSPDIF
        Dim audioRenameFileTypes As AudioRenameFiles
        Dim excError As Exception
        Dim strNameOfCompressedFile, strNameOfdecompressedFile, strbFile, strSegmentFile As String
        Dim strVideoInput As String
        Dim strWavName As String
        glbCancel = False
        Duration = ""
        DecompressBoolAAC = False
        DecompressBoolALAC = False
        AudioFilesProcessed = False
        AudioConvertBoolWav = False
        AudioConvertBool = True
        strbFile = ""
        'Count Number of Cue entries and if entries exist split file into mutiple files
        If AudioList.Nodes(iNodeIdx).Nodes(1).Nodes.Count > 0 Then
            strOutput = ""
            If AudioListFormat.Contains("PCM-Microsoft") And AudioListFormat.Contains("Wave64") = False Then
                glbStandardWav = True
            Else
                glbStandardWav = False
            End If
            'Call CUE Splitter
            strNameOfdecompressedFile = ReturnExtension(AudioList.Nodes(iNodeIdx).Text).ToLower
            ' Base path plus ".split"; every intermediate and segment file name below is built
            ' from it.
            strNameOfCompressedFile = ReturnBaseFilename(AudioList.Nodes(iNodeIdx).Text, True) & ".split"
            'For forensic wav audio check correct start time and update in batch argument
            If AudioListFormat.Contains("DTS") And AudioListFormat.Contains("44100") And AudioList.Nodes(iNodeIdx).Text.ToLower.EndsWith(".wav") Then
                ' The DTS split list starts as "0", and each split point is appended as "|" plus
                ' its sync-word form. It therefore still equals "0" when there is no split point.
                tmpString = "0"
                For iFileIndex = 1 To AudioList.Nodes(iNodeIdx).Nodes(1).Nodes.Count
                    NodeDescriptionArray = Split(AudioList.Nodes(iNodeIdx).Nodes(1).Nodes(iFileIndex - 1).Text, " | ")
                    'Build CUE file only for standard wav type input file
                    If CUEListAlreadyLoaded = False Then
                        ' Here entries are absolute start times, so the first entry, which is the
                        ' start of the file, adds no split.
                        If iFileIndex <> 1 Then
                            tmpString &= "|" & Trim(ConvertTimeToSyncWords(NodeDescriptionArray(0)))
                        End If
                    Else
                        ' Here entries are durations, so split points are running totals, and the
                        ' last entry is skipped because its end is the end of the file. Durations
                        ' 3:00, 4:00 and 5:00 give splits at 3:00 and 7:00.
                        If iFileIndex = 1 Then
                            Duration = NodeDescriptionArray(0)
                            tmpString &= "|" & Trim(ConvertTimeToSyncWords(Duration))
                        ElseIf iFileIndex > 1 And iFileIndex < AudioList.Nodes(iNodeIdx).Nodes(1).Nodes.Count Then
                            Duration = TimeCalc(Duration, NodeDescriptionArray(0), "+")
                            tmpString &= "|" & Trim(ConvertTimeToSyncWords(Duration))
                        End If
                    End If
                Next
                ' A single cue entry gives no split point, and the else branch passes the original
                ' file on unchanged.
                If tmpString <> "0" Then
                    glbSuccess = True
                    DTSWavCheck = New ProgressDTSWavUpdate()
                    glbDisplayText = strNameOfCompressedFile & strNameOfdecompressedFile
                    ' The check form gets its source and target as "source | base.split<ext>".
                    glbArgumentString = AudioList.Nodes(iNodeIdx).Text & " | " & strNameOfCompressedFile & strNameOfdecompressedFile
                    DTSWavCheck.Text = "Checking File..."
                    DTSWavCheck.Owner = Me
                    DTSWavCheck.ShowDialog()
                    DTSWavCheck.Dispose()
                    If glbCancel = False And glbSuccess = True Then
                        FileProcessing = New ProgressDTSWavSplit()
                        glbNameOfOutputFile = strNameOfCompressedFile & strNameOfdecompressedFile
                        glbArgumentString = tmpString
                        glbDisplayText = ""
                        FileProcessing.Owner = Me
                        FileProcessing.ShowDialog()
                        FileProcessing.Dispose()
                        ' The .split file named in glbNameOfOutputFile is deleted after the split
                        ' form closes, whether or not the split was cancelled.
                        DeleteFile(glbNameOfOutputFile)
                        If glbCancel = False Then
                            ' glbReturnString now holds the CRLF list of split pieces.
                            glbNameOfOutputFile = glbReturnString
                            If bExportToFlac = True Then
                                AudioConvertBoolWav = FlacConversion(iNodeIdx, glbReturnString, strOutput)
                            Else
                                strOutput = glbReturnString
                                AudioConvertBoolWav = True
                            End If
                        End If
                    End If
                Else
                    strOutput = AudioList.Nodes(iNodeIdx).Text
                    AudioConvertBoolWav = True
                End If
            ElseIf AudioListFormat.Contains("FLAC") = True Or AudioListFormat.Contains("AAC") Or AudioListFormat.Contains("ALAC") Or (AudioListFormat.Contains("PCM") And AudioListFormat.Contains("Wave64") = False) Then
                ' Same scheme as the DTS route, but with plain time strings starting at
                ' 00:00:00.000.
                tmpString = "00:00:00.000"
                For iFileIndex = 1 To AudioList.Nodes(iNodeIdx).Nodes(1).Nodes.Count
                    NodeDescriptionArray = Split(AudioList.Nodes(iNodeIdx).Nodes(1).Nodes(iFileIndex - 1).Text, " | ")
                    'Build CUE file only for standard wav type input file
                    If CUEListAlreadyLoaded = False Then
                        If iFileIndex <> 1 Then
                            tmpString &= "|" & NodeDescriptionArray(0)
                        End If
                    Else
                        If iFileIndex = 1 Then
                            Duration = NodeDescriptionArray(0)
                            tmpString &= "|" & Duration
                        ElseIf iFileIndex > 1 And iFileIndex < AudioList.Nodes(iNodeIdx).Nodes(1).Nodes.Count Then
                            Duration = TimeCalc(Duration, NodeDescriptionArray(0), "+")
                            tmpString &= "|" & Duration
                        End If
                    End If
                Next
                ' With only one cue entry there is no split, and the else branch makes the source
                ' itself the result.
                If tmpString <> "00:00:00.000" Then
                    glbNameOfInputFile = AudioList.Nodes(iNodeIdx).Text
                    AudioConvertBool = True
                    ' Every input is PCM by the time it reaches the splitter on this route, so the
                    ' splitter is always given base.split.wav as its output name.
                    strNameOfdecompressedFile = ".wav"
                    If AudioListFormat.Contains("AAC") Then
                        glbNameOfOutputFile = ReturnBaseFilename(glbNameOfInputFile, True) & ".tmp.wav"
                        AACProcessing = New ProgressAACDecoder()
                        glbArgumentString = """" & glbNameOfInputFile & """" & " | """ & glbNameOfOutputFile & """"
                        glbDisplayText = glbNameOfOutputFile
                        AACProcessing.Text = "Conversion In Progress..."
                        AACProcessing.Owner = Me
                        AACProcessing.ShowDialog()
                        AACProcessing.Dispose()
                        ' The AAC decoder signals success by leaving glbReturnString empty.
                        If glbCancel = True Or glbReturnString <> "" Then
                            AudioConvertBool = False
                        Else
                            DecompressBoolAAC = True
                            glbNameOfInputFile = glbNameOfOutputFile
                            strbFile = glbNameOfOutputFile
                        End If
                    ElseIf AudioListFormat.Contains("ALAC") Then
                        glbNameOfOutputFile = ReturnBaseFilename(glbNameOfInputFile, True) & ".tmp.wav"
                        ALACProcessing = New ProgressQaac()
                        glbArgumentString = """" & glbNameOfInputFile & """" & " | """ & glbNameOfOutputFile & """" & " | DECODE"
                        glbDisplayText = glbNameOfOutputFile
                        ALACProcessing.Text = "Conversion In Progress..."
                        ALACProcessing.Owner = Me
                        ALACProcessing.ShowDialog()
                        ALACProcessing.Dispose()
                        ' ALAC decode success is detected by glbQaacOK appearing in the returned
                        ' output.
                        If glbCancel = True Or glbReturnString.Contains(glbQaacOK) = False Then
                            AudioConvertBool = False
                        Else
                            DecompressBoolALAC = True
                            glbNameOfInputFile = glbNameOfOutputFile
                            strbFile = glbNameOfOutputFile
                        End If
                    ElseIf AudioListFormat.Contains("FLAC") Then
                        glbNameOfOutputFile = ReturnBaseFilename(glbNameOfInputFile, True) & ".tmp.wav"
                        FlacProcessing = New ProgressAudio()
                        glbShowProgress = True
                        glbDisplayText = glbNameOfOutputFile
                        glbArgumentString = """" & glbNameOfInputFile & """" & " """ & glbNameOfOutputFile & """" & " -progressnumbers"
                        FlacProcessing.Text = "Conversion In Progress..."
                        FlacProcessing.Owner = Me
                        FlacProcessing.ShowDialog()
                        FlacProcessing.Dispose()
                        DeleteLogFile(glbNameOfOutputFile)
                        ' FLAC decode success is detected by glbEac3toOK appearing in the returned
                        ' output.
                        If glbCancel = True Or glbReturnString.Contains(glbEac3toOK) = False Then
                            AudioConvertBool = False
                        Else
                            ' Forces FLAC encoding of the split WAV pieces, so a FLAC source
                            ' yields FLAC pieces.
                            bExportToFlac = True
                            glbNameOfInputFile = glbNameOfOutputFile
                            strbFile = glbNameOfOutputFile
                        End If
                    End If
                    If AudioConvertBool = True Then
                        CueSplitter = New ProgressWavSplit()
                        glbNameOfOutputFile = strNameOfCompressedFile & strNameOfdecompressedFile
                        glbArgumentString = tmpString
                        glbDisplayText = ""
                        CueSplitter.Owner = Me
                        CueSplitter.ShowDialog()
                        CueSplitter.Dispose()
                        ' strbFile is set only by a successful decode. The temporary WAV is
                        ' therefore removed here, while a PCM source file is left alone.
                        If strbFile <> "" Then
                            DeleteFile(strbFile)
                        End If
                        If glbCancel = True Then
                            ' An empty glbReturnString marks the split as abandoned for the check
                            ' that follows.
                            glbReturnString = ""
                        End If
                    Else
                        glbReturnString = ""
                    End If
                Else
                    glbReturnString = AudioList.Nodes(iNodeIdx).Text
                End If
                If glbReturnString <> "" Then
                    glbNameOfOutputFile = glbReturnString
                    If bExportToFlac = True Then
                        AudioConvertBoolWav = FlacConversion(iNodeIdx, glbReturnString, strOutput)
                    ElseIf DecompressBoolAAC = True Or DecompressBoolALAC = True Then
                        ' AAC or ALAC sources are encoded back to their own format;
                        ' DecompressBoolAAC decides which one.
                        AudioConvertBoolWav = AACorALACConversion(iNodeIdx, glbReturnString, DecompressBoolAAC, strOutput)
                    Else
                        strOutput = glbReturnString
                        AudioConvertBoolWav = True
                    End If
                End If
            Else
                ' Fallback route: split points go into an mkvmerge-style "--split" "timecodes:..."
                ' option instead of a separate split form.
                For iFileIndex = 1 To AudioList.Nodes(iNodeIdx).Nodes(1).Nodes.Count
                    NodeDescriptionArray = Split(AudioList.Nodes(iNodeIdx).Nodes(1).Nodes(iFileIndex - 1).Text, " | ")
                    'Build CUE file only for standard wav type input file
                    If CUEListAlreadyLoaded = False Then
                        If iFileIndex = 1 Then
                            ' Opens the option text; the closing quote is added after the loop.
                            CueSplitString = """--split"" ""timecodes:"
                        Else
                            ' AudioFilesProcessed is used here as a flag meaning a timecode has
                            ' already been written, so commas appear only between values.
                            If AudioFilesProcessed = True Then
                                CueSplitString = CueSplitString & ","
                            End If
                            CueSplitString = CueSplitString & Trim(NodeDescriptionArray(0))
                            AudioFilesProcessed = True
                        End If
                    Else
                        ' Durations are added up here as in the other routes. Durations 3:00, 4:00
                        ' and 5:00 give "timecodes:3:00,7:00", and the last entry is left out.
                        If iFileIndex = 1 Then
                            CueSplitString = """--split"" ""timecodes:"
                            Duration = NodeDescriptionArray(0)
                            CueSplitString = CueSplitString & Trim(NodeDescriptionArray(0))
                            AudioFilesProcessed = True
                        ElseIf iFileIndex > 1 And iFileIndex < AudioList.Nodes(iNodeIdx).Nodes(1).Nodes.Count Then
                            If AudioFilesProcessed = True Then
                                CueSplitString = CueSplitString & ","
                            End If
                            Duration = TimeCalc(Duration, NodeDescriptionArray(0), "+")
                            CueSplitString = CueSplitString & Trim(Duration)
                        End If
                    End If
                Next
                CueSplitString = CueSplitString & """"
                ' The ID taken from the Nodes(0) text replaces each X in the two default-audio
                ' option templates.
                IDNumber = ExtractAudioID(AudioList.Nodes(iNodeIdx).Nodes(0).Text, True)
                strDefaultAudio = strMKVDefaultAudio.Replace("X", IDNumber)
                strDefaultAudioCompr = strMKVDefaultAudioCompr.Replace("X", IDNumber)
                'Call Audio File Splitter and Cleanup
                Try
                    ' MKVBatch.txt in the Encoding folder under glbAppDataPath is overwritten each
                    ' time using glbLatin1Encoding. It holds the .mka output name, the track
                    ' options with the source path, and then the split option.
                    oMuxBatchMKV = New StreamWriter(Path.Combine(glbAppDataPath & "\Encoding\", "MKVBatch.txt"), False, glbLatin1Encoding)
                    oMuxBatchMKV.WriteLine("""-o"" """ & strNameOfCompressedFile & ".mka""")
                    oMuxBatchMKV.WriteLine("""--forced-track"" """ & IDNumber & ":no""" & strDefaultAudioCompr & """-a""" & strDefaultAudio & """" & Trim(AudioList.Nodes(iNodeIdx).Text) & """")
                    oMuxBatchMKV.WriteLine(CueSplitString)
                    oMuxBatchMKV.Close()
                Catch excError
                    MsgBox(excError.Message, MsgBoxStyle.Exclamation, "Error Message")
                    Exit Sub
                End Try
                glbCancel = False
                glbAudioFiles = 0
                FileSplitting = New ProgressMerging()
                FileSplitting.Text = "File Splitting In Progress..."
                glbDisplayText = "Initialising..."
                FileSplitting.Owner = Me
                FileSplitting.ShowDialog()
                FileSplitting.Dispose()
                'Rename .mka files containing audio segments to required file type
                If Trim(glbReturnString) = "" And glbCancel = False Then
                    iFileIndex = 1
                    iAudioFileCount = 0
                    glbNameOfInputFile = ""
                    glbNameOfOutputFile = ""
                    For iFileIndex = 1 To AudioList.Nodes(iNodeIdx).Nodes(1).Nodes.Count
                        ' Segments are expected as base.split-001.mka, base.split-002.mka and so
                        ' on; Format(iFileIndex, "00#") gives 001 for 1 and 012 for 12. A segment
                        ' that does not exist is skipped rather than treated as an error.
                        strSegmentFile = strNameOfCompressedFile & "-" & Format(iFileIndex, "00#") & ".mka"
                        If File.Exists(strSegmentFile) Then
                            Duration = GetDuration(strSegmentFile)
                            ' Old legacy DTS ExtractBin (and ES)
                            If strNameOfdecompressedFile = ".cpt" Then
                                strbFile = strNameOfCompressedFile & "-" & Format(iFileIndex, "00#") & ".dts"
                            Else
                                strbFile = strNameOfCompressedFile & "-" & Format(iFileIndex, "00#") & strNameOfdecompressedFile
                            End If
                            'Name of the final file if SPDIF conversion needs to occur
                            If bSPDIFWav Then
                                If bExportToFlac = True Then
                                    strVideoInput = strNameOfCompressedFile & "-" & Format(iFileIndex, "00#") & ".flac"
                                Else
                                    strVideoInput = strNameOfCompressedFile & "-" & Format(iFileIndex, "00#") & ".wav"
                                End If
                            Else
                                strVideoInput = strbFile
                            End If
                            ' Each output line is the file name followed by "|len=" and the
                            ' duration measured from the .mka segment.
                            strOutput &= strVideoInput & "|len=" & Duration & vbCrLf
                            glbNameOfInputFile = glbNameOfInputFile & strSegmentFile & vbCrLf
                            glbNameOfOutputFile = glbNameOfOutputFile & strbFile & vbCrLf
                            iAudioFileCount = iAudioFileCount + 1
                        End If
                    Next
                    glbFilesProcessed = 0
                    SplitAudioFiles = New ProgressSplitAudio()
                    glbShowProgress = True
                    SplitAudioFiles.Text = "File Splitting In Progress..."
                    glbDisplayText = ""
                    SplitAudioFiles.Owner = Me
                    SplitAudioFiles.ShowDialog()
                    SplitAudioFiles.Dispose()
                    ' If number of files are processed correctly Split produces output parameter for passing to output MUX argument
                    If glbFilesProcessed = iAudioFileCount And glbCancel = False Then
                        If bSPDIFWav Then
                            ' DurationArray is reused here to hold the list of extracted files.
                            DurationArray = Split(glbNameOfOutputFile, vbCrLf)
                            'If an input file is muxed then recreate argument for input files for muxing
                            glbArgumentString = ""
                            strbFile = ""
                            For iFileIndex = (LBound(DurationArray)) To UBound(DurationArray)
                                If Trim(DurationArray(iFileIndex)) <> "" Then
                                    strWavName = ReturnBaseFilename(DurationArray(iFileIndex), True) & ".wav"
                                    ' Each extracted file is paired with a .wav of the same base
                                    ' name as one "in" | "out" job line for ProgressSPDIF.
                                    glbArgumentString = glbArgumentString & """" & DurationArray(iFileIndex) & """" & " | """ & strWavName & """" & vbCrLf
                                    strbFile = strbFile & strWavName & vbCrLf
                                End If
                            Next
                            glbDisplayText = ""
                            ConvertSPDIF = New ProgressSPDIF()
                            ConvertSPDIF.Owner = Me
                            ConvertSPDIF.ShowDialog()
                            ConvertSPDIF.Dispose()
                            If glbCancel = False Then
                                ' The extracted files are deleted only when the S/PDIF conversion
                                ' was not cancelled.
                                For iFileIndex = (LBound(DurationArray)) To UBound(DurationArray)
                                    If Trim(DurationArray(iFileIndex)) <> "" Then
                                        DeleteFile(DurationArray(iFileIndex))
                                    End If
                                Next
                                AudioListFormat = ""
                                glbDVDCompatible = False
                                AudioConvertBoolWav = True
                                If bExportToFlac = True Then
                                    strVideoInput = ""
                                    ' The .flac list returned into strVideoInput is not used
                                    ' further, because strOutput already names the .flac files.
                                    AudioConvertBoolWav = FlacConversion(iNodeIdx, strbFile, strVideoInput)
                                End If
                            End If
                        Else
                            AudioConvertBoolWav = True
                        End If
                    End If
                End If
            End If
            ' Add Audio Files to list
            If AudioConvertBoolWav Then
                ' Node count before anything is added, so the new nodes occupy index iLstIndex
                ' onwards.
                iLstIndex = AudioList.Nodes.Count
                tmpArray = Split(strOutput, vbCrLf)
                glbNumOfFiles = 0
                For iIndex = LBound(tmpArray) To UBound(tmpArray)
                    If Trim(tmpArray(iIndex)) <> "" Then
                        ' For "a|len=1" CRLF "b|len=2" CRLF, the last non-blank index is 1, which
                        ' gives 2.
                        glbNumOfFiles = iIndex + 1
                    End If
                Next
                If CUEListAlreadyLoaded = True And bDeleteSelectedNode = False Then
                    ' When the source node is kept, the names in glbNameOfOutputFile are appended
                    ' to glbFilesToDelete.
                    glbFilesToDelete = glbFilesToDelete & glbNameOfOutputFile
                End If
                ' Every path below ends with EndUpdate to match this call.
                AudioList.BeginUpdate()
                AudioConvertBool = AddAudioFilesToList(tmpArray, False)

                ' Update audio description with new duration period
                If AudioConvertBool = True Then
                    NodeItemArray = Split(AudioList.Nodes(iNodeIdx).Nodes(1).Text, " | ")

                    iNodeCount = AudioList.Nodes.Count
                    ' New node k, counted from iLstIndex+1, takes cue entry k-iLstIndex-1. In a
                    ' cue entry, field 1 is the title, field 2 the track, and the optional field 3
                    ' the artist.
                    For iIndex = iLstIndex + 1 To iNodeCount
                        strTmpInput = NodeItemArray(1)
                        tmpArray = Split(AudioList.Nodes(iNodeIdx).Nodes(1).Nodes(iIndex - iLstIndex - 1).Text, " | ")
                        If UBound(tmpArray) >= 3 AndAlso tmpArray(3) <> "" Then
                            strTmpInput = tmpArray(3)
                        End If
                        DurationArray = Split(AudioList.Nodes(iIndex - 1).Nodes(1).Text, " | ")
                        ' The new description keeps the node's own duration field and takes album,
                        ' date, genre and comment from the source description. It uses the
                        ' per-track artist when one is set, then the cue title and track. The
                        ' source description must have at least six fields and each cue entry at
                        ' least three.
                        AudioList.Nodes(iIndex - 1).Nodes(1).Text = DurationArray(0) & " | " & strTmpInput & " | " & NodeItemArray(2) & " | " & NodeItemArray(3) & " | " & NodeItemArray(4) & " | " & NodeItemArray(5) & " | " & tmpArray(1) & " | " & tmpArray(2)
                    Next
                    If CUEListAlreadyLoaded = False Or (CUEListAlreadyLoaded = True And bDeleteSelectedNode) Then

                        ' Moves each node that followed the source to the end, one at a time, so
                        ' the new nodes start at iNodeIdx once the source is removed. For example,
                        ' with the source at 1 of 5 nodes and 3 new nodes, nodes 2 to 4 move
                        ' behind the new ones, and removing node 1 leaves the new ones at 1 to 3.
                        For iIndex = iNodeIdx + 1 To iLstIndex - 1

                            ' Clone, remove and add re-appends the node together with its child
                            ' nodes.
                            NewTreeNode = AudioList.Nodes(iNodeIdx + 1).Clone()
                            AudioList.Nodes(iNodeIdx + 1).Remove()
                            AudioList.Nodes.Add(NewTreeNode)
                        Next
                        AudioList.Nodes(iNodeIdx).Remove()
                        AudioList.SelectedNode = AudioList.Nodes(iNodeIdx)
                        AudioList.EndUpdate()
                        ' Call Rename Audio functions
                        If bRenameFiles Then
                            ' A beep signals completion if the window was minimized, before the
                            ' main form is shown for the rename dialog.
                            If glbWindowMinimized = True Then
                                Beep()
                            End If
                            ShowMainForm()
                            audioRenameFileTypes = New AudioRenameFiles()
                            audioRenameFileTypes.Owner = Me
                            audioRenameFileTypes.ShowDialog()
                            audioRenameFileTypes.Dispose()
                        End If
                    Else
                        AudioList.EndUpdate()
                    End If
                Else
                    AudioList.EndUpdate()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Builds a pattern of iDigits-1 zeros followed by "#": 3 gives "00#", and 1 or less gives "#".
    ''' </summary>
    Public Function CreateNumberFormat(iDigits As Integer) As String
        Dim iIndex As Integer
        Dim strTrackFormat As String

        strTrackFormat = ""
        For iIndex = 1 To iDigits - 1
            strTrackFormat = strTrackFormat & "0"
        Next
        strTrackFormat = strTrackFormat & "#"
        Return strTrackFormat
    End Function

    ''' <summary>
    ''' Formats iIndex to the padded width, adding "/" and the padded iTotal when bAddTotal is set;
    ''' 7, 12, 2, True gives "07/12".
    ''' </summary>
    Public Function CreateTrackNumber(iIndex As Integer, iTotal As Integer, iDigits As Integer, bAddTotal As Boolean) As String
        Dim strFormat, strTrackNumber As String

        strFormat = CreateNumberFormat(iDigits)
        strTrackNumber = Format(iIndex, strFormat)
        If bAddTotal = True Then
            strTrackNumber = strTrackNumber & "/" & Format(iTotal, strFormat)
        End If
        Return strTrackNumber
    End Function

    ''' <summary>
    ''' Writes the current glbTag* values into the description of node iNodeIdx. For a node with cue
    ''' entries, it also rebuilds each entry as time | title | track [| artist] from glbTagTracks,
    ''' which has one "title|artist" line per entry.
    ''' </summary>
    Private Sub UpdateTags(iNodeIdx As Integer)
        Dim tmpArray(), tmpDetailArray(), tmpTitleArray(), tmpNameArray() As String
        Dim iTitleIndex, iIndexTmp As Integer
        Dim name, Track As String

        tmpNameArray = Split(AudioList.Nodes(iNodeIdx).Nodes(1).Text, " | ")
        tmpTitleArray = Split(glbTagTracks, vbCrLf)
        ' Without cue entries the whole file is one track and takes the first title line.
        If AudioList.Nodes(iNodeIdx).Nodes(1).Nodes.Count = 0 Then
            ' A description with more than two fields is treated as the full layout, which reads
            ' index 7, so it must have eight fields.
            If UBound(tmpNameArray) > 1 Then
                tmpNameArray(1) = Trim(glbTagArtist)
                tmpNameArray(2) = Trim(glbTagAlbum)
                tmpNameArray(3) = Trim(glbTagDate)
                tmpNameArray(4) = Trim(glbTagGenre)
                tmpNameArray(5) = Trim(glbTagComment)
                tmpNameArray(6) = Trim(tmpTitleArray(0))
                AudioList.Nodes(iNodeIdx).Nodes(1).Text = tmpNameArray(0) & " | " & tmpNameArray(1) & " | " & tmpNameArray(2) & " | " & tmpNameArray(3) & " | " & tmpNameArray(4) & " | " & tmpNameArray(5) & " | " & tmpNameArray(6) & " | " & tmpNameArray(7)
            Else
                tmpNameArray(1) = Trim(tmpTitleArray(0))
                AudioList.Nodes(iNodeIdx).Nodes(1).Text = tmpNameArray(0) & " | " & tmpNameArray(1)
            End If
        Else
            ' With cue entries only fields 0 to 5 of the description are rewritten and kept; any
            ' later fields are dropped.
            tmpNameArray(1) = Trim(glbTagArtist)
            tmpNameArray(2) = Trim(glbTagAlbum)
            tmpNameArray(3) = Trim(glbTagDate)
            tmpNameArray(4) = Trim(glbTagGenre)
            tmpNameArray(5) = Trim(glbTagComment)
            AudioList.Nodes(iNodeIdx).Nodes(1).Text = tmpNameArray(0) & " | " & tmpNameArray(1) & " | " & tmpNameArray(2) & " | " & tmpNameArray(3) & " | " & tmpNameArray(4) & " | " & tmpNameArray(5)
            For iTitleIndex = 1 To AudioList.Nodes(iNodeIdx).Nodes(1).Nodes.Count
                tmpArray = Split(AudioList.Nodes(iNodeIdx).Nodes(1).Nodes(iTitleIndex - 1).Text, " | ")
                ' The track number comes from the entry's own field 2 via Val, so a non-numeric
                ' field gives 0; the total is the number of cue entries.
                Track = CreateTrackNumber(CType(Val(tmpArray(2)), Integer), AudioList.Nodes(iNodeIdx).Nodes(1).Nodes.Count, CType(glbTagTrackDigits, Integer), glbTagTrackTotal)
                ' Entries beyond the last title line keep their time and track but get an empty
                ' title.
                If iTitleIndex - 1 <= UBound(tmpTitleArray) Then
                    tmpDetailArray = Split(tmpTitleArray(iTitleIndex - 1), "|")
                    For iIndexTmp = (LBound(tmpDetailArray)) To UBound(tmpDetailArray)
                        tmpDetailArray(iIndexTmp) = tmpDetailArray(iIndexTmp).Trim
                    Next
                    name = tmpArray(0) & " | " & tmpDetailArray(0) & " | " & Track
                    'Trim any spaces off title tags and update list
                    If UBound(tmpDetailArray) >= 1 AndAlso tmpDetailArray(1) <> "" Then
                        name = name & " | " & tmpDetailArray(1)
                    End If
                    AudioList.Nodes(iNodeIdx).Nodes(1).Nodes(iTitleIndex - 1).Text = name
                Else
                    AudioList.Nodes(iNodeIdx).Nodes(1).Nodes(iTitleIndex - 1).Text = tmpArray(0) & " |  | " & Track
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Overwrites ChapterFile with a single chapter at zero that has an empty name, written with
    ''' glbLatin1Encoding.
    ''' </summary>
    Public Sub CreateEmptyCUE(ChapterFile As String)
        Dim chapters As StreamWriter

        chapters = New StreamWriter(ChapterFile, False, glbLatin1Encoding)
        chapters.WriteLine("CHAPTER01=00:00:00.000")
        chapters.WriteLine("CHAPTER01NAME=")
        chapters.Close()
    End Sub
End Class

' Builds the video, subtitle and export outputs of the muxer by writing scripts, meta files and
' command lines for outside tools. Each tool runs behind a modal progress form that reads its
' input from globals: glbArgumentString for the command line and glbDisplayText for the target.
' The tool reports back through glbCancel, glbReturnString or glbSuccess, so every global must be
' set before ShowDialog and read right after it. ExportMKV chains the steps (tag editing, CUE
' sheet, eac3to, then tsMuxeR, flac, qaac or a DTS encoder) and hands on to ExportDVD for an ISO.
' ForceDVDSubtitle edits the authored IFO/BUP bytes in place.
Imports System.IO

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region "Subtitles and Video Encoding"

    ''' <summary>
    ''' lngCount is ByRef so the caller's running counter numbers consecutive entries. The number
    ''' also names the image, e.g. count 7 gives "0007" in the SST line and "TmpImage007.sub.bmp".
    ''' "0##" pads only to three digits, so count 1234 gives "TmpImage1234".
    ''' </summary>
    Private Sub CreateSRTLines(ByVal strStartFrames As String, ByVal strEndFrames As String, ByVal strText As String, _
                               ByVal dFPS As Double, ByRef lngCount As Long, ByVal xOutType As String)
        'One subtitle entry per image: SRT entry for the MKV, and for DVD a SST line naming the image TmpImageNNN.sub.bmp
        lngCount = lngCount + 1

        oSubtitleFile.WriteLine(lngCount)
        oSubtitleFile.WriteLine(CreateSRTTimeFormat(ConvertFSToTime(strStartFrames, dFPS, 0)) & " --> " & CreateSRTTimeFormat(ConvertFSToTime(strEndFrames, dFPS, 0)))
        oSubtitleFile.WriteLine(ConvertImageTextToSRTLine(strText))

        If xOutType = "DVD" Then
            oSubtitleFileDVD.WriteLine(Format(lngCount, "0000") & vbTab & ConvertToFS(ConvertFSToTime(strStartFrames, dFPS, 0), dFPS, False) & vbTab & _
                                       ConvertToFS(ConvertFSToTime(strEndFrames, dFPS, 0), dFPS, False) & vbTab & "TmpImage" & Format(lngCount, "0##") & ".sub.bmp")
        End If
    End Sub

    ''' <summary>
    ''' The blank branch and the encode branch are exclusive. If neither flag is set, strOutputFile
    ''' stays empty and the final check returns "".
    ''' </summary>
    Private Function EncodeIfNeeded(ByVal xOutType As String, ByVal iChapterPoints As Integer) As String
        'Blank Video: extract the blank clip from BlankVideo.rar. Otherwise (if Encode) encode the TmpImageNNN.bmp slideshow
        '(frames per image in EncFrames.txt) with HCenc to EncVid.m2v, or with x264 to EncVid.h264 for HD.
        'Returns "" when done, else the error text.
        Dim strEncodingDir As String = glbAppDataPath & "\Encoding"
        Dim strOutputFile As String = ""
        Dim strCurDir As String
        Dim strFrames() As String
        Dim oScript As StreamWriter
        Dim i As Integer

        ' Cleared so a stale message from an earlier tool cannot end up in the error text at the
        ' end.
        glbReturnString = ""
        If glbBlankVideo Then
            strOutputFile = strEncodingDir & "\" & glbBlankVideoFile
            AudioToolBox.DeleteFile(strOutputFile)

            Dim dlgProgressRarExtraction As New ProgressRarExtraction
            glbDisplayText = strOutputFile
            dlgProgressRarExtraction.Text = "Extraction In Progress..."
            dlgProgressRarExtraction.Owner = Me
            dlgProgressRarExtraction.ShowDialog()
            dlgProgressRarExtraction.Dispose()
        ElseIf glbEncode Then
            'AviSynth script of the slideshow, resized to the frame size of the video
            strFrames = File.ReadAllLines(strEncodingDir & "\EncFrames.txt", glbLatin1Encoding)
            oScript = New StreamWriter(strEncodingDir & "\EncVid.avs", False, glbLatin1Encoding)
            For i = 1 To iChapterPoints
                ' The first image starts v and each later one is spliced on with "++". end is the
                ' last frame index, counted from 0, so a line "50" in EncFrames.txt gives end=49,
                ' i.e. 50 frames. iChapterPoints must not exceed the line count of EncFrames.txt.
                oScript.WriteLine(If(i = 1, "v = ", "v = v ++ ") & "ImageSource(""TmpImage" & Format(i, "0##") & ".bmp"", end=" & Trim(Val(strFrames(i - 1)) - 1) & ")")
            Next
            ' glbHDSize 0 means SD: NTSC gives 720x480 at 30000/1001 and PAL gives 720x576 at 25.
            ' Otherwise 24000/1001 at a width chosen by height: 480 gives 720, 720 gives 1280, and
            ' any other value gives 1920.
            If glbHDSize = 0 Then
                oScript.WriteLine("v.AssumeFPS(" & If(glbNTSCVideo, "30000, 1001", "25, 1") & ").LanczosResize(720, " & If(glbNTSCVideo, "480", "576") & ").ConvertToYV12()")
            Else
                oScript.WriteLine("v.AssumeFPS(24000, 1001).LanczosResize(" & If(glbHDSize = 480, "720", If(glbHDSize = 720, "1280", "1920")) & ", " & glbHDSize & ").ConvertToYV12()")
            End If
            oScript.Close()

            If glbHDSize = 0 Then
                strOutputFile = strEncodingDir & "\EncVid.m2v"
                AudioToolBox.DeleteFile(strOutputFile)
                glbArgumentString = "-i ""EncVid.avs"" -o ""EncVid.m2v"" -b 5000 -maxbitrate 8000 -profile best -aspectratio " & If(glbWideScreen, "16:9", "4:3") & " -log ""Encoding.log"""
                ' A chapter file is passed only when there is more than one image.
                If iChapterPoints > 1 Then glbArgumentString = glbArgumentString & " -chapters ""EncChFile.txt"""

                Dim dlgProgressHCEncoding As New ProgressHCEncoding
                glbDisplayText = strOutputFile
                dlgProgressHCEncoding.Text = "Encoding In Progress..."
                dlgProgressHCEncoding.Owner = Me
                dlgProgressHCEncoding.ShowDialog()
                dlgProgressHCEncoding.Dispose()
            Else
                'x264 has no progress form: run it here as the forms run their tool
                strOutputFile = strEncodingDir & "\EncVid.h264"
                AudioToolBox.DeleteFile(strOutputFile)
                ' The sample aspect ratio is 1:1 for 720 and 1080. For 480 it is 32:27 when
                ' widescreen, else 8:9.
                glbArgumentString = "--crf 18 --level 4.1 --keyint 24 --vbv-maxrate 30000 --vbv-bufsize 30000 --aud --sar " & _
                                    If(glbHDSize <> 480, "1:1", If(glbHD480WS, "32:27", "8:9")) & " --qpfile ""EncQpFile.txt"" -o ""EncVid.h264"" ""EncVid.avs"""
                strCurDir = Environment.CurrentDirectory
                ' The arguments use bare file names, so x264 must run inside the Encoding folder.
                ' If the directory change fails, x264 is not run, and the missing output is
                ' reported below.
                If AudioToolBox.ChangeDirectory(strEncodingDir) Then
                    DebugPrint("x264 --> " & glbArgumentString)
                    Dim p As New Process()
                    p.StartInfo.FileName = "x264.exe"
                    p.StartInfo.Arguments = glbArgumentString
                    p.StartInfo.UseShellExecute = False
                    p.StartInfo.RedirectStandardError = True
                    p.StartInfo.CreateNoWindow = True
                    p.Start()
                    ' Stderr is read to the end before WaitForExit; waiting first could block once
                    ' the redirected pipe fills. The text becomes the detail of the error message.
                    glbReturnString = p.StandardError.ReadToEnd()
                    p.WaitForExit()
                    AudioToolBox.ChangeDirectory(strCurDir)
                End If
            End If
        End If

        ' A cancelled run is not reported as an error even when the file is missing.
        If strOutputFile <> "" And Not glbCancel And Not File.Exists(strOutputFile) Then
            Return "Video File """ & strOutputFile & """ not created." & vbNewLine & glbReturnString
        End If
        Return ""
    End Function

#End Region

#Region "DVD Export"

    Private Function CheckSubError() As String
        'BatchMux reports nothing when MuxMan fails on the subtitles: the errors are in its log
        Dim strLine As String

        ' The result is "" when the log is missing or no line contains "error" in any letter case.
        ' Otherwise it holds every matching line, each ending in a newline.
        CheckSubError = ""
        If File.Exists(glbAppDataPath & "\Muxing\BatchMux.log") Then
            For Each strLine In File.ReadAllLines(glbAppDataPath & "\Muxing\BatchMux.log", glbLatin1Encoding)
                If strLine.ToLower.Contains("error") Then CheckSubError = CheckSubError & strLine & vbNewLine
            Next
        End If
    End Function

    Private Sub ForceDVDSubtitle(ByVal xOutLocation As String)
        'The SST is authored non_forced: add "SetSTN Sub-picture stream = 1, on" (51 00 00 00 C0 00 00 00) as first
        'pre-command of the title PGC in VTS_01_0.IFO and .BUP, so the track text is displayed by default
        Dim bIfo() As Byte = Nothing
        Dim strFile As String
        Dim iPGCIT, iPGC, iCmd, iPos, iSize, iEnd, i As Integer
        ' Reads iLen bytes at iAt as a big-endian number; for example bytes 00 00 01 0A give 266.
        ' Both lambdas capture the variable bIfo, so they work on whichever file was loaded last.
        Dim GetBE As Func(Of Integer, Integer, Integer) = Function(iAt, iLen)
                                                             Dim iValue As Integer = 0
                                                             For k As Integer = iAt To iAt + iLen - 1
                                                                 iValue = iValue * 256 + bIfo(k)
                                                             Next
                                                             Return iValue
                                                         End Function
        ' Writes iValue big-endian, filling bytes from the last position backwards and shifting 8
        ' bits each step.
        Dim SetBE As Action(Of Integer, Integer, Integer) = Sub(iAt, iLen, iValue)
                                                               For k As Integer = iAt + iLen - 1 To iAt Step -1
                                                                   bIfo(k) = CByte(iValue And 255)
                                                                   iValue = iValue >> 8
                                                               Next
                                                           End Sub

        ' The IFO and its BUP copy are patched independently with the same logic; a missing file
        ' is skipped.
        For Each strFile In New String() {xOutLocation & "\VTS_01_0.IFO", xOutLocation & "\VTS_01_0.BUP"}
            If File.Exists(strFile) Then
                bIfo = File.ReadAllBytes(strFile)
                ' The 4-byte value at 0xCC is a sector number, and times 2048 it gives the byte
                ' offset. iPGC adds the 4-byte offset at iPGCIT+12, i.e. the first table entry.
                iPGCIT = GetBE(&HCC, 4) * 2048
                iPGC = iPGCIT + GetBE(iPGCIT + 12, 4)
                ' The 2-byte value at PGC+0xE4 is an offset relative to iPGC.
                iCmd = GetBE(iPGC + &HE4, 2)
                If iCmd = 0 Then
                    'no command table yet: insert one after the PGC header
                    iPos = &HEC
                    iSize = 16
                Else
                    ' The new command goes right after the 8-byte table header, so it becomes the
                    ' first pre-command. The existing commands move down by 8.
                    iPos = iCmd + 8
                    iSize = 8
                End If
                ' The 4-byte value at iPGCIT+4 is the offset of the last byte, so +1 gives the
                ' exclusive end.
                iEnd = iPGCIT + GetBE(iPGCIT + 4, 4) + 1

                'the PGCIT grows into the padding of its last sector
                If iEnd + iSize <= ((iEnd + 2047) \ 2048) * 2048 Then
                    ' Array.Copy handles overlapping ranges, so everything from the insertion
                    ' point to iEnd shifts iSize bytes forward. The same number of padding bytes
                    ' at the end is overwritten.
                    Array.Copy(bIfo, iPGC + iPos, bIfo, iPGC + iPos + iSize, iEnd - iPGC - iPos)
                    ' The three 2-byte PGC-relative offsets at 0xE6, 0xE8 and 0xEA are moved by
                    ' iSize when they lie at or after the insertion point. The command-table
                    ' offset at 0xE4 is not in this loop.
                    For i = &HE6 To &HEA Step 2
                        If GetBE(iPGC + i, 2) >= iPos Then SetBE(iPGC + i, 2, GetBE(iPGC + i, 2) + iSize)
                    Next
                    ' The 2-byte count at iPGCIT gives the number of 8-byte entries. Any PGC
                    ' stored after this one is shifted by iSize, and this PGC's own entry is not.
                    For i = 0 To GetBE(iPGCIT, 2) - 1
                        If iPGCIT + GetBE(iPGCIT + 12 + 8 * i, 4) > iPGC Then SetBE(iPGCIT + 12 + 8 * i, 4, GetBE(iPGCIT + 12 + 8 * i, 4) + iSize)
                    Next
                    SetBE(iPGCIT + 4, 4, iEnd - iPGCIT - 1 + iSize)

                    If iCmd = 0 Then
                        ' A new table header gets 1 at +0 and 15 at +6, i.e. 16 bytes minus one.
                        SetBE(iPGC + &HE4, 2, &HEC)
                        Array.Clear(bIfo, iPGC + iPos, 8)
                        SetBE(iPGC + iPos, 2, 1)
                        SetBE(iPGC + iPos + 6, 2, 15)
                    Else
                        ' An existing header gets its count at +0 raised by 1 and its value at +6
                        ' raised by 8.
                        SetBE(iPGC + iCmd, 2, GetBE(iPGC + iCmd, 2) + 1)
                        SetBE(iPGC + iCmd + 6, 2, GetBE(iPGC + iCmd + 6, 2) + 8)
                    End If
                    ' iPos+iSize-8 is the last 8 bytes of the inserted gap: right after the new
                    ' header, or right after the existing header.
                    Array.Copy(New Byte() {&H51, 0, 0, 0, &HC0, 0, 0, 0}, 0, bIfo, iPGC + iPos + iSize - 8, 8)
                    File.WriteAllBytes(strFile, bIfo)
                End If
            End If
        Next
    End Sub

    Private Sub ExportDVD(ByVal xOutLocation As String, ByVal xOutFile As String, ByRef strMessage As String)
        'ISO image of the VIDEO_TS folder (also of the AVCHD/Blu-ray folder of ExportMKV) with ImgBurn
        Dim strIsoFile As String = ReturnBaseFilename(xOutFile, True) & ".iso"
        ' The folder name decides the image type. For VIDEO_TS it uses UDF 1.02, label DVD_VIDEO
        ' and the folder contents at the root. Otherwise it uses UDF 2.50 and includes the folder
        ' itself, with the label taken from the format, e.g. "Blu-ray" gives "BLU_RAY".
        Dim bDVD As Boolean = xOutLocation.EndsWith("VIDEO_TS")
        Dim dlgProgressIso As New ProgressIso

        AudioToolBox.DeleteFile(strIsoFile)
        glbArgumentString = "/MODE BUILD /BUILDINPUTMODE STANDARD /BUILDOUTPUTMODE IMAGEFILE /SRC """ & xOutLocation & """ /DEST """ & strIsoFile & _
                            """ /FILESYSTEM ""ISO9660 + UDF"" /UDFREVISION """ & If(bDVD, "1.02", "2.50") & """ /VOLUMELABEL """ & _
                            If(bDVD, "DVD_VIDEO", glbMKVExportFormat.ToUpper.Replace("-", "_")) & """ /ROOTFOLDER " & If(bDVD, "NO", "YES") & " /START /CLOSE /NOIMAGEDETAILS"
        DebugPrint("ImgBurn --> " & glbArgumentString)
        glbDisplayText = strIsoFile
        dlgProgressIso.Text = "ISO Creation In Progress..."
        dlgProgressIso.Owner = Me
        dlgProgressIso.ShowDialog()
        dlgProgressIso.Dispose()

        ' The result is appended to the caller's message on a new line, so the MKV export message
        ' is kept.
        If strMessage <> "" Then strMessage = strMessage & vbNewLine
        If Not glbCancel And File.Exists(strIsoFile) Then
            strMessage = strMessage & "ISO File """ & strIsoFile & """ created."
        Else
            strMessage = strMessage & "Error creating ISO File """ & strIsoFile & """."
        End If
    End Sub

#End Region

#Region "MKV Export"

    ''' <summary>
    ''' Wav, CDWav and anything else fall back to .wav. For AVCHD and Blu-ray, ExportMKV later
    ''' replaces this name with a folder.
    ''' </summary>
    Private Function DeriveExportFileName(ByVal strMKVFile As String) As String
        'Audio file exported next to the MKV
        Select Case glbMKVExportFormat
            Case "FLAC"
                Return ReturnBaseFilename(strMKVFile, True) & ".flac"
            Case "DTSWav"
                Return ReturnBaseFilename(strMKVFile, True) & ".dts.wav"
            Case "AAC/ALAC"
                Return ReturnBaseFilename(strMKVFile, True) & ".m4a"
            Case Else
                Return ReturnBaseFilename(strMKVFile, True) & ".wav"
        End Select
    End Function

    Private Sub ExportMKV(ByRef strMessage As String)
        'Export the MKV just created (glbNameOfOutputFile): an AVCHD/Blu-ray folder with tsMuxeR (8.3 names, ISO), or its
        'audio as FLAC, Wav, CDWav, DTSWav or AAC/ALAC, tagged with the tags collected while muxing (Re-Tag: edited first,
        'with a CUE sheet), optionally written to an audio CD
        Dim strMKVFile As String = glbNameOfOutputFile
        Dim strTarget As String = DeriveExportFileName(strMKVFile)
        Dim strWavFile As String = glbAppDataPath & "\Encoding\TempExport.wav"
        Dim strCUEFile As String = ""
        Dim strFormat As String = ""
        Dim strChapters As String = ""
        Dim strLine, strFile As String
        Dim strName As String
        Dim bBD As Boolean = (glbMKVExportFormat = "AVCHD" Or glbMKVExportFormat = "Blu-ray")
        ' CD writing needs the option, a CD-compatible Wav format and an ImgBurn path all at once.
        Dim bCD As Boolean = glbMKVExportWriteCD And (glbMKVExportFormat = "CDWav" Or glbMKVExportFormat = "DTSWav") And glbImgBurnPath <> ""
        Dim bSuccess As Boolean = True
        Dim bCancel As Boolean = False
        Dim oMeta As StreamWriter

        strFile = ""
        glbNameOfExportDirectory = ""
        If bBD Then
            strFormat = AudioToolBox.GetMediaInfo(strMKVFile, "format", False, False)
            ' The media format is read before conversion so that AC-3 or DTS audio can skip eac3to
            ' and be muxed straight from the MKV.
            strTarget = AudioDirectory & "\" & glbMKVExportFormat
        ElseIf glbMKVExportFormat = "Wav" Or glbMKVExportFormat = "CDWav" Then
            ' Wav and CDWav need no further step, so eac3to writes straight to the target. DTSWav
            ' uses a ".wavs" name in the Encoding folder for the encoder input.
            strWavFile = strTarget
        ElseIf glbMKVExportFormat = "DTSWav" Then
            strWavFile = ReturnBaseFilename(strWavFile, True) & ".wavs"
        End If

        'Re-Tag: edit the tags first and choose the CUE sheet
        If glbMKVExportReTag And Not bBD Then
            glbArgumentString = ReturnDirectoryName(strTarget)
            Dim TagGUI As New AudioTagFiles
            TagGUI.Owner = Me
            TagGUI.ShowDialog()
            TagGUI.Dispose()
            ' A cancelled tag dialog stops the whole export and leads to the error message at the
            ' end.
            bSuccess = Not glbCancel
            strCUEFile = glbTagCUEFile
        End If
        ' A CD is written from a CUE sheet, so one is always made, next to the MKV when Re-Tag did
        ' not choose one.
        If bCD And strCUEFile = "" Then strCUEFile = ReturnBaseFilename(strMKVFile, True) & ".cue"
        If bSuccess And strCUEFile <> "" Then
            CreateCUEFile(strCUEFile, strTarget, glbTagArtist, glbTagAlbum, glbTagDate, glbTagGenre, glbTagComment, glbTagTracks, glbTrackTimes, glbMKVExportFormat = "AAC/ALAC")
        End If

        'Audio of the MKV to Wav (AVCHD/Blu-ray take AC-3 and DTS as they are)
        If bSuccess And Not (bBD And (strFormat.Contains("AC3") Or strFormat.Contains("DTS"))) Then
            AudioToolBox.DeleteFile(glbAppDataPath & "\Eac3to\log.txt")
            ' "2:" selects the second track of the MKV. CDWav and DTSWav are resampled to 44.1 kHz
            ' 16 bit, and CDWav is also mixed down to stereo.
            glbArgumentString = """" & strMKVFile & """ 2: """ & strWavFile & """"
            If glbMKVExportFormat = "CDWav" Or glbMKVExportFormat = "DTSWav" Then glbArgumentString = glbArgumentString & " -resampleto44100 -down16"
            If glbMKVExportFormat = "CDWav" Then glbArgumentString = glbArgumentString & " -downStereo"
            glbArgumentString = glbArgumentString & " -progressnumbers"

            Dim dlgProgressAudio As New ProgressAudio
            glbShowProgress = True
            glbDisplayText = strWavFile
            dlgProgressAudio.Text = "Conversion In Progress..."
            dlgProgressAudio.Owner = Me
            dlgProgressAudio.ShowDialog()
            dlgProgressAudio.Dispose()

            AudioToolBox.DeleteLogFile(strWavFile)
            ' Success needs both no cancel and eac3to's success text in the returned output.
            bSuccess = Not glbCancel And glbReturnString.Contains(glbEac3toOK)
        End If

        If bSuccess Then
            Select Case glbMKVExportFormat
                Case "AVCHD", "Blu-ray"
                    glbNameOfExportDirectory = strTarget
                    ' Any earlier export folder of the same format is removed first so stale files
                    ' are not mixed in.
                    If Directory.Exists(strTarget) Then My.Forms.AudioToolBox.DeleteDirectoryRecursive(strTarget, bCancel)

                    For Each strLine In File.ReadAllLines(glbAppDataPath & "\Encoding\chaptersMKV.txt", glbLatin1Encoding)
                        If strLine.StartsWith("CHAPTER") And Not strLine.Contains("NAME=") Then
                            ' Only timestamp lines are kept, taking the text after the first "=".
                            ' For example CHAPTER01=00:00:00.000 and CHAPTER02=00:05:10.500 give
                            ' "00:00:00.000;00:05:10.500".
                            strChapters = strChapters & If(strChapters = "", "", ";") & Mid(strLine, InStr(strLine, "=") + 1)
                        End If
                    Next
                    oMeta = New StreamWriter(glbAppDataPath & "\Encoding\tsMuxeR.meta", False, glbLatin1Encoding)
                    oMeta.WriteLine("MUXOPT --no-pcr-on-video-pid --new-audio-pes --vbr --" & If(glbMKVExportFormat = "AVCHD", "avchd", "blu-ray") & _
                                    " --custom-chapters=" & strChapters & If(glbMKVExport4Gb, " --split-size=4GB", "") & " --vbv-len=500")
                    ' The video codec follows glbHDSize, as in EncodeIfNeeded: MPEG-2 for SD and
                    ' AVC for HD. The video is taken from track 1 of the MKV.
                    If glbHDSize = 0 Then
                        oMeta.WriteLine("V_MPEG-2, """ & strMKVFile & """, track=1")
                    Else
                        oMeta.WriteLine("V_MPEG4/ISO/AVC, """ & strMKVFile & """, insertSEI, contSPS, track=1")
                    End If
                    ' DTS is tested before AC3; any other audio is muxed as LPCM from the Wav made
                    ' above.
                    If strFormat.Contains("DTS") Then
                        oMeta.WriteLine("A_DTS, """ & strMKVFile & """, track=2")
                    ElseIf strFormat.Contains("AC3") Then
                        oMeta.WriteLine("A_AC3, """ & strMKVFile & """, track=2")
                    Else
                        oMeta.WriteLine("A_LPCM, """ & strWavFile & """")
                    End If
                    oMeta.Close()

                    Dim dlgProgressTsMuxing As New ProgressTsMuxing
                    glbArgumentString = """" & glbAppDataPath & "\Encoding\tsMuxeR.meta"" """ & strTarget & """"
                    DebugPrint("tsMuxer --> " & glbArgumentString)
                    glbDisplayText = strTarget
                    dlgProgressTsMuxing.Text = "Muxing In Progress..."
                    dlgProgressTsMuxing.Owner = Me
                    dlgProgressTsMuxing.ShowDialog()
                    dlgProgressTsMuxing.Dispose()

                    AudioToolBox.DeleteFile(strWavFile)
                    ' The export counts as successful only when tsMuxeR created a BDMV folder.
                    bSuccess = Not glbCancel And Directory.Exists(strTarget & "\BDMV")

                    'AVCHD 8.3 file names
                    If bSuccess And glbMKVExportShortNames Then
                        ' The file list is read once before any rename. Names are uppercased and
                        ' shortened, e.g. 00000.m2ts becomes 00000.MTS and MovieObject.bdmv
                        ' becomes MOVIEOBJ.BDM. A file is renamed only when its name changes.
                        For Each strFile In Directory.GetFiles(strTarget, "*", SearchOption.AllDirectories)
                            strName = Path.GetFileName(strFile).ToUpper.Replace(".M2TS", ".MTS").Replace(".MPLS", ".MPL").Replace(".CLPI", ".CPI").Replace(".BDMV", ".BDM").Replace("MOVIEOBJECT", "MOVIEOBJ")
                            If strName <> Path.GetFileName(strFile) Then My.Computer.FileSystem.RenameFile(strFile, strName)
                        Next
                    End If

                Case "FLAC"
                    Dim dlgProgressFlac As New ProgressFlac
                    glbArgumentString = """" & strWavFile & """ | """ & strTarget & """"
                    glbDisplayText = ""
                    ' Preset to True, so only the flac form clearing it marks a failure.
                    glbSuccess = True
                    dlgProgressFlac.Text = "Conversion In Progress..."
                    dlgProgressFlac.Owner = Me
                    dlgProgressFlac.ShowDialog()
                    dlgProgressFlac.Dispose()

                    AudioToolBox.DeleteFile(strWavFile)
                    bSuccess = Not glbCancel And glbSuccess
                    ' Tagging runs only after a good conversion; its result does not change
                    ' bSuccess.
                    If bSuccess Then
                        'One tag line empty = album tags from glbTag..., chapters from the CUE sheet
                        Dim dlgProgressTagFlac As New ProgressTagFlac
                        glbTagFromFile = False
                        glbShowProgress = False
                        glbDisplayText = ""
                        glbNameOfCUEFile = strCUEFile
                        glbNameOfCoverFile = glbTagCoverFile
                        glbNameOfFilesToBeTagged = strTarget
                        glbArgumentString = ""
                        dlgProgressTagFlac.Text = "Tagging In Progress..."
                        dlgProgressTagFlac.Owner = Me
                        dlgProgressTagFlac.ShowDialog()
                        dlgProgressTagFlac.Dispose()
                    End If

                Case "AAC/ALAC"
                    'No tag list = album tags from glbTag..., chapters from the CUE sheet's chapter file
                    Dim dlgProgressQaac As New ProgressQaac
                    glbArgumentString = """" & strWavFile & """ | """ & strTarget & """ | ENCODE | " & glbQaacType & " | " & glbQaacQuality & vbNewLine
                    glbTagFromFile = False
                    glbTagFromList = ""
                    ' With no CUE sheet, no chapter file is passed.
                    glbNameOfCUEFile = If(strCUEFile = "", "", strCUEFile & ".oggfmt.txt")
                    glbNameOfCoverFile = glbTagCoverFile
                    glbDisplayText = ""
                    dlgProgressQaac.Text = "Conversion In Progress..."
                    dlgProgressQaac.Owner = Me
                    dlgProgressQaac.ShowDialog()
                    dlgProgressQaac.Dispose()

                    AudioToolBox.DeleteFile(strWavFile)
                    ' Success needs qaac's success text in the returned output.
                    bSuccess = Not glbCancel And glbReturnString.Contains(glbQaacOK)

                Case "DTSWav"
                    'DTS encoders take the mono Wavs listed in the eac3to log
                    AudioToolBox.DeleteFile(strTarget)
                    ' The DTS-HD encoder is used when enabled and either given priority or no
                    ' other encoder is available. Then the file named by strFile gets a WAV header
                    ' and is moved over the target. Otherwise Surcode is used when either of its
                    ' encoders is enabled, else FreeDTS.
                    If glbDTSHDEncoder And (glbDTSHDPriority Or Not (glbDTSEncoder Or glbDTSCDEncoder Or glbFreeDTSPath <> "")) Then
                        If My.Forms.AudioToolBox.ExecuteDTSHD(strWavFile, strFile) Then
                            AudioToolBox.AddWAVHeader(strFile)
                            My.Computer.FileSystem.MoveFile(strFile, strTarget, True)
                        End If
                    ElseIf glbDTSEncoder Or glbDTSCDEncoder Then
                        My.Forms.AudioToolBox.ExecuteSurcodeDTS(".dts.wav", "1536", strTarget)
                    Else
                        My.Forms.AudioToolBox.ExecuteFreeDTS(".dts.wav", "1536", strTarget)
                    End If
                    ' Whichever encoder ran, success is judged only by the target file existing.
                    bSuccess = Not glbCancel And File.Exists(strTarget)
            End Select
        End If

        If bSuccess Then
            ' The message is replaced here, not appended, and ExportDVD then adds the ISO result
            ' on a new line.
            strMessage = glbMKVExportFormat & " Export """ & strTarget & """ created."
            If bBD And glbMKVExportIso Then ExportDVD(strTarget, strMKVFile, strMessage)

            'Audio CD from the CUE sheet
            If bCD Then
                Dim dlgProgressIso As New ProgressIso
                glbArgumentString = "/MODE WRITE /SRC """ & strCUEFile & """ /START /CLOSE"
                DebugPrint("ImgBurn --> " & glbArgumentString)
                glbDisplayText = strCUEFile
                dlgProgressIso.Text = "Writing CD In Progress..."
                dlgProgressIso.Owner = Me
                dlgProgressIso.ShowDialog()
                dlgProgressIso.Dispose()
                ' There are three outcomes: cancelled, failed when ImgBurn returned any text, or
                ' written.
                strMessage = strMessage & vbNewLine & If(glbCancel, "Writing of the audio CD cancelled.", If(glbReturnString.Trim <> "", "Error writing the audio CD from """ & strCUEFile & """: " & glbReturnString.Trim, "Audio CD written from """ & strCUEFile & """."))
            End If
        Else
            strMessage = "Error during the " & glbMKVExportFormat & " Export of """ & strMKVFile & """ or Process Cancelled on request."
        End If
    End Sub

#End Region

End Class

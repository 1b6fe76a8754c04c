' Runs the MediaInfo command-line tool from its folder under AudioMuxer.glbAppDataPath and turns
' its output into field strings, tags and cue sheets, alongside direct byte-level checks of DTS,
' DTS-HD and Wav files. GetMediaInfo, ReadTags and MediaHasChapters follow one pattern: make the
' MediaInfo folder the current directory, write a CustomView.txt template where needed, run the
' tool with its output going to MediaInfo.log, read that log, then switch back. The relative file
' names only resolve while that folder is current, and because every call uses the same file
' names, calls must not overlap. ReadTags calls MediaHasChapters once its tags are read, and the
' parsing helpers here serve those two. The byte checks open the file themselves without
' MediaInfo.
Imports System.IO

Partial Public Class AudioToolBox
    Inherits System.Windows.Forms.Form


#Region "Return Media Info as string"
    ''' <summary>
    ''' Returns the requested audio fields joined by " | ". Each value goes through UpdateMediaInfo
    ''' and, when bExtraInfo is set, is followed by ExtraMediaInfo's text. strInfo is a
    ''' "|"-separated list of the names below, in the order wanted. An empty strInfo returns all
    ''' fields of the first block plus the last entry, and bAllInfo repeats the fields for every
    ''' block. Failures on the cpt/dtshd path come back as text starting with "&lt;ERROR&gt;". A
    ''' missing file, a failed directory change or an empty log give an empty string.
    ''' </summary>
    Public Shared Function GetMediaInfo(ByVal strSourceFile As String, ByVal strInfo As String, ByVal bExtraInfo As Boolean, ByVal bAllInfo As Boolean) As String
        'xinfo(1) = "duration"
        'xinfo(2) = "samplerate"
        'xinfo(3) = "bitrate"
        'xinfo(4) = "channels"
        'xinfo(5) = "format"
        'xinfo(6) = "codec"
        'xinfo(7) = "codecinfo"
        'xinfo(8) = "bitdepth"
        'xinfo(9) = "bitratenumeric"
        'xinfo(10)= "formatprofile"
        'xinfo(11)= "id"
        'xinfo(12)= "channelpositions"
        'xinfo(13)= "formatgeneral" 

        Dim InfoArrayIndex As Integer     'Index of first info in result array of infos
        Dim strSectionOutput As String    'Result String
        Dim OutputSR As System.IO.StreamWriter
        Dim MediaInfoPath As String
        Dim bTempBool, bOutput As Boolean
        Dim strTempString As String
        Dim strCurrentDirectory As String
        Dim strArray() As String
        Dim bFirstinfo As Boolean
        Dim bTruncatedDTSMD As Boolean
        Dim strTruncatedDTSMDFilename As String
        Dim strMpegPSEac3toLog As String
        ' StepInfo matches the twelve Audio values the template writes per stream, so the index
        ' arithmetic below puts field k of block n at (n - 1) * 12 + k in the array that
        ' SplitMediaInfo returns.
        Dim StepInfo As Integer = 12
        Dim MaxLoop As Integer

        'initialize variables
        bFirstinfo = True
        bTruncatedDTSMD = False
        bTempBool = False
        strTruncatedDTSMDFilename = ""
        GetMediaInfo = ""
        strTempString = ""

        strSectionOutput = ""
        strMpegPSEac3toLog = ""

        MediaInfoPath = AudioMuxer.glbAppDataPath & "\" & "MediaInfo"
        'save current directory
        strCurrentDirectory = Environment.CurrentDirectory
        'change directory
        bOutput = ChangeDirectory(MediaInfoPath)
        ' If the folder cannot be entered, the function returns an empty string before the
        ' template is written or MediaInfo runs.
        If bOutput = False Then
            Exit Function
        End If
        Try
            
            ' The template asks for twelve Audio values, one per line, followed by the General
            ' format. A failed write is swallowed, so MediaInfo then runs with whatever
            ' CustomView.txt already holds, if anything.
            OutputSR = New StreamWriter(MediaInfoPath & "\CustomView.txt")
            OutputSR.WriteLine("Audio;%Duration/String3%\r\n%SamplingRate%\r\n%BitRate/String%\r\n%Channel(s)%\r\n%Format%\r\n%Codec/CC%\r\n%Codec/Info%\r\n%Resolution%\r\n%BitRate%\r\n%Format_Profile%\r\n%ID%\r\n%ChannelPositions/String2%\r\n")
            OutputSR.WriteLine("General;%Format%\r\n")
            OutputSR.Close()
        Catch ex As Exception
        End Try
        If System.IO.File.Exists(strSourceFile) = True Then

            ' Any log left from an earlier run is removed first, so a run that writes nothing
            ' reads as empty rather than as stale data.
            DeleteFile(MediaInfoPath & "\MediaInfo.log")

            ' A cpt or dtshd file is renamed in place to its name plus ".tmp.dts" while MediaInfo
            ' reads it and renamed back afterwards, so the tool is handed a dts extension.
            If strSourceFile.ToLower.EndsWith(".cpt") Or strSourceFile.ToLower.EndsWith(".dtshd") Then
                Try
                    ' FileAccessible is called on the default form instance because this method is
                    ' Shared. Retry checks the file again, and any other answer ends the loop with
                    ' bTempBool set, which becomes the "cancelled by the user" error result.
                    Do Until My.Forms.AudioToolBox.FileAccessible(strSourceFile) Or bTempBool
                        If MsgBox("""" & strSourceFile & """ is locked by another process.", MsgBoxStyle.RetryCancel, Nothing) <> MsgBoxResult.Retry Then
                            bTempBool = True
                        End If
                    Loop
                    If Not bTempBool Then
                        My.Computer.FileSystem.RenameFile(strSourceFile, AudioMuxer.ReturnFilename(strSourceFile) & ".tmp.dts")
                        strTempString = "--Inform=file://CustomView.txt" & " " & Chr(34) & strSourceFile & ".tmp.dts" & Chr(34) & " " & "--Logfile=MediaInfo.log"
                        ExecInBackground("MediaInfo.exe", True, strTempString)
                        My.Computer.FileSystem.RenameFile(strSourceFile & ".tmp.dts", AudioMuxer.ReturnFilename(strSourceFile))
                    Else
                        strTempString = "<ERROR> : Operation cancelled by the user"
                    End If
                Catch ex As Exception
                    ' Any exception from the renames or the MediaInfo run is returned to the
                    ' caller as "<ERROR> : " followed by its message.
                    strTempString = "<ERROR> : " & ex.Message.ToString
                End Try
                If Not strTempString.StartsWith("<ERROR>") Then
                    Try
                        ' The path is relative to the current directory, which is the MediaInfo
                        ' folder at this point. A missing or unreadable log yields an empty
                        ' string.
                        strTempString = My.Computer.FileSystem.ReadAllText("MediaInfo.log", AudioMuxer.glbLatin1Encoding)
                    Catch ex As Exception
                        strTempString = ""
                    End Try
                End If
            Else
                strTempString = "--Inform=file://CustomView.txt" & " " & Chr(34) & strSourceFile & Chr(34) & " " & "--Logfile=MediaInfo.log"
                ExecInBackground("MediaInfo.exe", True, strTempString)
                Try
                    strTempString = My.Computer.FileSystem.ReadAllText("MediaInfo.log", AudioMuxer.glbLatin1Encoding)
                Catch ex As Exception
                    strTempString = ""
                End Try
            End If

            If Not strTempString.StartsWith("<ERROR>") Then
                ' A log holding nothing but line breaks counts as no information, so the result
                ' stays empty.
                If Len(Trim(strTempString.Replace(vbCrLf, ""))) <> 0 Then

                    strArray = AudioMuxer.SplitMediaInfo(strTempString)

                    ' For MPEG-PS input an eac3to log is generated and scanned. After the first
                    ' line that starts with "-", the first line that has a colon, does not start
                    ' with a space and mentions dts, ac3, pcm or true (in any case) supplies the
                    ' text before its colon; for example, "2: DTS, 5.1" gives "2". That text later
                    ' replaces each "id" value requested.
                    If strTempString.Contains("MPEG-PS") Then
                        strMpegPSEac3toLog = GenerateEac3toLog(strSourceFile)
                        Dim aLignes() As String = Split(strMpegPSEac3toLog, vbCrLf)
                        Const mKey = "-"
                        Dim bInLabel As Boolean
                        Dim iCpt As Integer
                        bInLabel = False
                        iCpt = 0
                        Do While iCpt <= UBound(aLignes) And bTruncatedDTSMD = False
                            If Not bInLabel Then
                                If aLignes(iCpt).StartsWith(mKey) Then bInLabel = True
                            Else
                                If aLignes(iCpt).Contains(":") And Not aLignes(iCpt).StartsWith(" ") Then
                                    If aLignes(iCpt).ToLower.Contains("dts") Or aLignes(iCpt).ToLower.Contains("ac3") Or aLignes(iCpt).ToLower.Contains("pcm") Or aLignes(iCpt).ToLower.Contains("true") Then
                                        strTruncatedDTSMDFilename = Mid(aLignes(iCpt), 1, InStr(aLignes(iCpt), ":") - 1)
                                        bTruncatedDTSMD = True
                                    End If
                                End If
                            End If
                            iCpt += 1
                        Loop
                    End If

                    'Analyze Info Requested
                    If strInfo <> "" Then
                        Dim xinfo() As String
                        xinfo = Split(strInfo, "|")
                        Dim i As Integer
                        Dim iCol As Integer
                        If bAllInfo Then
                            ' With bAllInfo the requested names are emitted once per block, and
                            ' MaxLoop is the whole number of 12-entry blocks. For example, an
                            ' upper bound of 24 gives MaxLoop 2, and an upper bound of 12 gives 1.
                            MaxLoop = Int((UBound(strArray) / StepInfo))
                        Else
                            MaxLoop = 1
                        End If
                        For iCounter As Integer = 1 To MaxLoop
                            'Point to the beginning of the info
                            i = (iCounter - 1) * StepInfo
                            For iCol = 0 To UBound(xinfo)
                                If xinfo(iCol) = "duration" Then
                                    InfoArrayIndex = 0 + (i)
                                ElseIf xinfo(iCol) = "samplerate" Then
                                    InfoArrayIndex = 1 + (i)
                                ElseIf xinfo(iCol) = "bitrate" Then
                                    InfoArrayIndex = 2 + (i)
                                ElseIf xinfo(iCol) = "channels" Then
                                    InfoArrayIndex = 3 + (i)
                                ElseIf xinfo(iCol) = "format" Then
                                    InfoArrayIndex = 4 + (i)
                                ElseIf xinfo(iCol) = "codec" Then
                                    InfoArrayIndex = 5 + (i)
                                ElseIf xinfo(iCol) = "codecinfo" Then
                                    InfoArrayIndex = 6 + (i)
                                ElseIf xinfo(iCol) = "bitdepth" Then
                                    InfoArrayIndex = 7 + (i)
                                ElseIf xinfo(iCol) = "bitratenumeric" Then
                                    InfoArrayIndex = 8 + (i)
                                ElseIf xinfo(iCol) = "formatprofile" Then
                                    InfoArrayIndex = 9 + (i)
                                ElseIf xinfo(iCol) = "id" Then
                                    InfoArrayIndex = 10 + (i)
                                    ' The id slot in the array itself is overwritten, so the
                                    ' eac3to value is what UpdateMediaInfo receives for that
                                    ' block.
                                    If bTruncatedDTSMD Then
                                        strArray(InfoArrayIndex) = strTruncatedDTSMDFilename
                                    End If
                                ElseIf xinfo(iCol) = "channelpositions" Then
                                    InfoArrayIndex = 11 + (i)
                                ElseIf xinfo(iCol) = "formatgeneral" Then
                                    ' formatgeneral takes the last array entry, whichever block is
                                    ' being read; this code treats that entry as the General
                                    ' format.
                                    InfoArrayIndex = UBound(strArray)
                                End If
                                ' Indexes past the end of the array are skipped without notice, so
                                ' the result can hold fewer fields than were asked for;
                                ' AddAudioFiles detects this by counting fields.
                                If InfoArrayIndex <= UBound(strArray) Then
                                    ' bFirstinfo keeps a " | " separator off the front of the
                                    ' result.
                                    If bFirstinfo Then
                                        strSectionOutput = UpdateMediaInfo(InfoArrayIndex, StepInfo, strArray(InfoArrayIndex))
                                        If bExtraInfo Then
                                            strSectionOutput = strSectionOutput & ExtraMediaInfo(InfoArrayIndex, StepInfo)
                                        End If
                                        bFirstinfo = False
                                    Else
                                        strSectionOutput = strSectionOutput & " | " & UpdateMediaInfo(InfoArrayIndex, StepInfo, strArray(InfoArrayIndex))
                                        If bExtraInfo Then
                                            strSectionOutput = strSectionOutput & ExtraMediaInfo(InfoArrayIndex, StepInfo)
                                        End If
                                    End If
                                End If
                            Next
                        Next
                    Else
                        ' Without a name list, bAllInfo walks every entry in array order, the last
                        ' one included. Otherwise the first twelve entries are taken, and the last
                        ' entry is appended after them below.
                        If bAllInfo Then
                            MaxLoop = UBound(strArray)
                        Else
                            MaxLoop = StepInfo - 1
                        End If
                        For i As Integer = 0 To MaxLoop
                            If bFirstinfo Then
                                strSectionOutput = UpdateMediaInfo(i, StepInfo, strArray(i))
                                If bExtraInfo Then
                                    strSectionOutput = strSectionOutput & ExtraMediaInfo(i, StepInfo)
                                End If
                                bFirstinfo = False
                            Else
                                strSectionOutput = strSectionOutput & " | " & UpdateMediaInfo(i, StepInfo, strArray(i))
                                If bExtraInfo Then
                                    strSectionOutput = strSectionOutput & ExtraMediaInfo(i, StepInfo)
                                End If
                            End If
                        Next
                        If bAllInfo = False Then
                            strSectionOutput = strSectionOutput & " | " & UpdateMediaInfo(UBound(strArray), StepInfo, strArray(UBound(strArray)))
                            If bExtraInfo Then
                                strSectionOutput = strSectionOutput & ExtraMediaInfo(UBound(strArray), StepInfo)
                            End If
                        End If
                    End If
                    GetMediaInfo = strSectionOutput
                End If
                ' The log and the template are deleted only on this path. After an error they stay
                ' until the next call deletes the log and overwrites the template.
                DeleteFile(MediaInfoPath & "\MediaInfo.log")
                DeleteFile(MediaInfoPath & "\CustomView.txt")
            Else
                ' Error text from the cpt/dtshd branch is returned unchanged.
                GetMediaInfo = strTempString
            End If
        End If
        ' The caller's directory is restored before returning, on the error and missing-file paths
        ' as well.
        ChangeDirectory(strCurrentDirectory)
     End Function

#End Region

    ''' <summary>
    ''' Returns True only when both the first block's bit depth from MediaInfo and strBitDepth parse
    ''' as integers and the requested depth is the larger. For example, source 16 with request "24"
    ''' gives True; an empty or non-numeric bit depth gives False.
    ''' </summary>
    Private Function UpsampleNeeded(ByVal strSourceFile As String, ByVal strBitDepth As String) As Boolean

        Dim bTempBool As Boolean
        Dim StrREsult As String
        Dim MediainfoBitdepth, BitdepthToUpsample As Integer
        bTempBool =  false
        StrREsult = GetMediaInfo(strSourceFile, "bitdepth", False, False)
        If Integer.TryParse(strREsult, MediainfoBitdepth) AndAlso Integer.TryParse(strBitDepth, BitdepthToUpsample) _
                AndAlso BitdepthToUpsample > MediainfoBitdepth Then bTempBool=True
        Return bTempBool

    End Function


    ''' <summary>
    ''' Runs MediaInfo with its default report and builds chapter text from the Menu section, or
    ''' takes an embedded CUESHEET value instead. The text is converted with
    ''' AudioMuxer.ConvertToCUEFile and written to CueFilename in Latin-1. The function returns True
    ''' only when there was text and the write succeeded; a failed directory change, a missing log,
    ''' no chapters or a write error all give False. bToOggFormat, bForQaac and FilenameInCUE go to
    ''' the converter unchanged.
    ''' </summary>
    Public Shared Function MediaHasChapters(ByVal SrcFilename As String, ByVal CueFilename As String,ByVal bToOggFormat As Boolean,ByVal bForQaac As Boolean,ByVal FilenameInCUE as String) As Boolean

        Dim bTempBool As Boolean
        Dim bOutput As Boolean
        Dim bChapterFound As Boolean
        Dim bGeneralFound As Boolean
        Dim bCueFound As Boolean

        Dim strCueSheet As String
        Dim MediaInfoPath As String
        Dim strTempString As String
        Dim strCurrentDirectory As String
        Dim strCueOutput As String
        ' FormatIs is the 1-based position where the kept chapter text starts. It becomes 4 for
        ' Matroska, which drops the first three characters of each title.
        Dim FormatIs As Integer = 1
        Dim sr As StreamReader
        Dim CueOutput As StreamWriter

        bTempBool = False
        strCueSheet = ""
        strCueOutput = ""

        MediaInfoPath = AudioMuxer.glbAppDataPath & "\" & "MediaInfo"
        'save current directory
        strCurrentDirectory = Environment.CurrentDirectory
        'change directory
        bOutput = ChangeDirectory(MediaInfoPath)
        If bOutput = False Then
            Exit Function
        End If

        DeleteFile(MediaInfoPath & "\MediaInfo.log")
        strTempString = "MediaInfo " & Chr(34) & SrcFilename & Chr(34) & " " & "--Logfile=MediaInfo.log"
        ' Shell with Wait set to True blocks until MediaInfo exits, and AppWinStyle.Hide keeps its
        ' window out of view.
        Shell(strTempString, AppWinStyle.Hide, True)
        If System.IO.File.Exists(MediaInfoPath & "\MediaInfo.log") Then

            sr = New StreamReader(MediaInfoPath & "\MediaInfo.log", AudioMuxer.glbLatin1Encoding)
            strTempString = sr.ReadLine()
            bChapterFound = False
            bGeneralFound = False
            bCueFound = False

            Do While Not strTempString Is Nothing
                ' The content checks come before the section-header checks, so a "General" or
                ' "Menu" header line is never parsed as content itself.
                If bGeneralFound Then
                    If strTempString.StartsWith("Format ") Then
                        Dim General_Format As String
                        ' The value is the text after the first colon found from position 8 on.
                        ' Only the first Format line after General is read, because the flag is
                        ' cleared once that line is seen.
                        General_Format = Mid(strTempString, InStr(8, strTempString, ":") + 1).Trim
                        If General_Format = "Matroska" Then FormatIs = 4
                        bGeneralFound = False
                    End If
                ElseIf bChapterFound And Not bCueFound Then
                    ' Every line after Menu is treated as a chapter until a CUESHEET line appears.
                    ' Its first twelve characters are the code, and the text after the first colon
                    ' from position 13 is the title, with "|" removed. For example, "00:01:30.000
                    ' : Intro" gives "00:01:30.000 | Intro", and for Matroska a title "en:Intro"
                    ' becomes "Intro". Blank lines add nothing.
                    Dim strChapterCode As String
                    strChapterCode = Mid(strTempString, 1, 12)
                    strCueSheet = Mid(strTempString, InStr(13, strTempString, ":") + 1).Trim
                    If FormatIs <> 1 Then strCueSheet = Mid(strCueSheet, FormatIs)
                    strCueSheet = strCueSheet.Replace("|", "")
                    If strChapterCode <> "" Then
                        strCueOutput = strCueOutput & strChapterCode & " | " & strCueSheet & vbCrLf
                    End If
                End If

                If strTempString = "General" Then
                    bGeneralFound = True
                ElseIf strTempString = "Menu" Then
                    bChapterFound = True
                ElseIf strTempString.StartsWith("CUESHEET") Then
                    strCueOutput = Mid(strTempString, InStr(9, strTempString, ":") + 1).Trim
                    bCueFound = True
                End If

                strTempString = sr.ReadLine()

            Loop
            sr.Close()

            DeleteFile(MediaInfoPath & "\MediaInfo.log")
        End If

        If strCueOutput <> "" Then

            Dim strConvertedCue As String
            ' Not bCueFound tells the converter whether the text was built from Menu lines rather
            ' than taken from a CUESHEET value.
            strConvertedCue = My.Forms.AudioMuxer.ConvertToCUEFile(strcueoutput, Not bCueFound, bToOggFormat,bForQaac,FilenameInCUE)
            Try
                ' The target file is overwritten rather than appended to, and any exception while
                ' writing leaves the result False.
                CueOutput = New StreamWriter(CueFilename, False, AudioMuxer.glbLatin1Encoding)
                CueOutput.WriteLine(strConvertedCue)
                CueOutput.Close()
                bTempBool = True
            Catch ex As Exception

            End Try
        End If

        ChangeDirectory(strCurrentDirectory)

        MediaHasChapters = bTempBool

    End Function

    'Definition : The album performer is the first name/artist. 
    'A "/" inside a name/artist must be taken into account
    'To bypass the "/" the main delimiter we have used quotation marks
    'We take the substring until we find "/" or """"/
    'As escape character for """ we have used..."""" (well found by JRiver Tag Manager, not me before searching intenet)

    Public Shared Function RetrieveAlbumPerformer(ByVal  strAlbumPerformer As Object) As String
        ' Unquoted input is cut at the first "/". Input that starts with a quote is read up to the
        ' next single quote, with each doubled quote kept as one quote. Trailing spaces are then
        ' trimmed. For example, 'Artist A/Artist B' gives 'Artist A', '"AC/DC"/Other' gives
        ' 'AC/DC', and '"Say ""Hi"""' gives 'Say "Hi"'. Nothing or an empty value gives an empty
        ' string.
        Dim bTempBool As Boolean
        bTempBool = False
        Dim bOutput As Boolean
        bOutput = False
        Dim i,iLenAlbumPerformer As Integer
        Dim strAlbumPerformerClean As String
        Dim strAlbumPerformerResult As String
        strAlbumPerformerResult = ""
        strAlbumPerformerClean = ""
        iLenAlbumPerformer = Len(strAlbumPerformer)
         If iLenAlbumPerformer > 0 Then
            i = 1
            Do While i <= iLenAlbumPerformer And bOutput = False
                Dim x As Char    'Tricky Char used loops in basic for performer between """"
                Dim y As Char    'Tricky Char used loops in basic for escape character """"
                Dim z As Integer 'Index pointing to character next to x
                x = Mid(strAlbumPerformer, i, 1)
                If i = 1 Then
                    If x = Chr(34) Then
                        bTempBool = True
                    Else
                        strAlbumPerformerClean = strAlbumPerformerClean & x
                    End If
                Else
                    'First Char not = """
                    If bTempBool = False Then
                        'So we don't do render "cleaning" of artist included between text qualifiers ("here")
                        If x = "/" Then
                            'Coming here means we have reached the end of Artist
                            bOutput = True
                        Else
                            'Other characters are included normally 
                            strAlbumPerformerClean = strAlbumPerformerClean & x
                        End If
                    Else
                        If x = Chr(34) Then
                            'Character "" detected inside the album performer. 
                            'Maybe a text qualifier : delimitor, tricky character...
                            z = i + 1
                            If z <= iLenAlbumPerformer Then
                                'Examine next character
                                y = Mid(strAlbumPerformer, z, 1)
                                If y = Chr(34) Then
                                    'Character """" escape character for a tricky character detected
                                    'Clean the album performer, add the tricky character, point to next character
                                    strAlbumPerformerClean = strAlbumPerformerClean & y
                                    ' Moving i onto the second quote makes the increment at the
                                    ' end of the loop step past both quotes.
                                    i = z
                                Else
                                    'Character "/" second text qualifier found, we stop here our search
                                    bOutput = True
                                End If
                            Else
                                'Character " is the last character of the album performer, we stop here 
                                bOutput = True
                            End If
                        Else
                            strAlbumPerformerClean = strAlbumPerformerClean & x
                        End If
                    End If
                End If
                i = i + 1
            Loop
            strAlbumPerformerResult = RTrim(strAlbumPerformerClean)

       End If
        Return strAlbumPerformerResult
    End Function


    ''' <summary>
    ''' Returns the text before the first "/", right-trimmed, or the whole value when there is no
    ''' slash. For example, "3/12" gives "3" and "12" gives "12"; an empty argument gives an empty
    ''' string.
    ''' </summary>
    Public Shared Function RetrieveTotalNumber(ByVal strTotalNumber As String) As String
        Dim strResult As String
        strResult = ""
        If strTotalNumber <> "" Then
            Dim xTotalNumber() As String
            xTotalNumber = Split(strTotalNumber,"/")
            strResult = RTrim(xTotalNumber(0))
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' The lines it receives are ignored. ExecInBackground attaches this handler to whichever
    ''' stream it redirects, so that output is read and dropped.
    ''' </summary>
    Public Shared Sub ExecErrorReceived(ByVal sender As Object, ByVal xout As DataReceivedEventArgs)
    End Sub


    ''' <summary>
    ''' This Exited handler does nothing, because ExecInBackground waits for the process itself.
    ''' </summary>
    Public Shared Sub ExecProcessExited(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Starts exe with args and no window, redirecting standard error when bReDirectError is True
    ''' and standard output otherwise. It reads that stream asynchronously into the empty handler
    ''' and blocks the calling thread until the process ends. Draining the redirected stream keeps
    ''' the child from stalling once the pipe buffer fills.
    ''' </summary>
    Public Shared Sub ExecInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim p As Process
        p = New Process()
        p.StartInfo.FileName = exe
        If args <> "" Then
            p.StartInfo.Arguments = args
        End If
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardError = bReDirectError
        p.StartInfo.RedirectStandardOutput = Not bReDirectError
        p.StartInfo.CreateNoWindow = True
        p.EnableRaisingEvents = True
        AddHandler p.Exited, AddressOf ExecProcessExited
        If bReDirectError Then
            AddHandler p.ErrorDataReceived, AddressOf ExecErrorReceived
        Else
            AddHandler p.OutputDataReceived, AddressOf ExecErrorReceived
        End If
        p.Start()
        If bReDirectError Then
            p.BeginErrorReadLine()
        Else
            p.BeginOutputReadLine()
        End If
        p.WaitForExit()
        p.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the ByRef tag values for xSourceFile from one MediaInfo template run and, when asked,
    ''' extracts embedded cover art to a file under SoX. It then tries to build SoX\Cue.txt from
    ''' chapters through MediaHasChapters. All outputs are cleared first, so a failed directory
    ''' change returns early with them empty. On entry, xCUEFile carries the file name to write
    ''' inside the cue sheet; on return it holds the cue path only when one was written.
    ''' </summary>
    Public Shared Sub ReadTags(ByVal xSourceFile As String, ByRef xPerformer As String, ByRef xAlbum As String, ByRef xComment As String, ByRef xGenre As String, ByRef xDate As String, ByRef xTrackTitle As String, ByRef xTrackNumber As String, ByRef xTrackNumberTotal As String, ByRef xDiscNumber As String, ByRef xDiscNumberTotal As String, ByRef xAlbumPerformer As String, ByRef xCover As Boolean, ByRef xCoverFile As String, ByRef xCUEFile As String,ByVal xCueFormatNeededIsOgg As Boolean,ByVal bForQaac As boolean,ByVal bExtractCover As Boolean)

        Dim bTempBool As Boolean

        bTempBool = False
        xPerformer = ""
        xAlbumPerformer = ""
        xAlbum = ""
        xComment = ""
        xGenre = ""
        xDate = ""
        xTrackTitle = ""
        xTrackNumber = ""
        xTrackNumberTotal = ""
        xDiscNumber = ""
        xDiscNumberTotal = ""
        xCover = False
        xCoverFile = ""
        Dim strCUEFile As String
        If xCUEFile <> "" Then
            strCUEFile = xCUEFile
        Else
            strCUEFile = ""
        End If
        xCUEFile =""
        Dim strTempString As String = ""
        Dim strCoverPath As String = ""
        'save current directory
        Dim ReplyDir As String
        Dim MediaInfoPath As String
        MediaInfoPath = AudioMuxer.glbAppDataPath & "\" & "MediaInfo"
        ReplyDir = Environment.CurrentDirectory

        bTempBool = ChangeDirectory(MediaInfoPath)
        If bTempBool = False Then
            Exit Sub
        End If

        Dim OutputSR As streamWriter
        OutputSR = New StreamWriter(MediaInfoPath & "\CustomView.txt")
        ' The General template yields fourteen lines in a fixed order that the loop below maps by
        ' index 0 to 13. Lines missing from the log leave their outputs empty.
        OutputSR.WriteLine("General;%Album/Performer%\r\n%Album%\r\n%Comment%\r\n%Genre%\r\n%Recorded_Date%\r\n%Track%\r\n%Performer%\r\n%Track/Position%\r\n%Track/Position_Total%\r\n%Part/Position%\r\n%Part/Position_Total%\r\n%Cover%\r\n%Cover_Mime%\r\n%Part%\r\n")
        OutputSR.Close()

        Dim strCode As String
        DeleteFile(MediaInfoPath & "\MediaInfo.log")
        strTempString = "--Inform=file://CustomView.txt" & " " & Chr(34) & xSourceFile & Chr(34) & " " & "--Logfile=MediaInfo.log"
        ExecInBackground("MediaInfo.exe", True, strTempString)
        Try
            ' Tags are read as UTF-8, while the audio field logs are read as Latin-1.
            strCode = My.Computer.FileSystem.ReadAllText("MediaInfo.log", AudioMuxer.glbUTF8Encoding)
        Catch ex As Exception
            strCode = ""
        End Try

        If Len(Trim(strCode.Replace(vbCrLf, ""))) <> 0 Then

            Dim xSectionOutput() As String
            xSectionOutput = Split(strCode, vbCrLf)
            For i As Integer = 0 To UBound(xSectionOutput)
                ' "|" is stripped from every line before it is used, so none of the stored values
                ' contains it.
                xSectionOutput(i) = xSectionOutput(i).Replace("|", "").Trim
                If i = 0 Then
                    ' The album performer and both totals go through the helpers above; for
                    ' example, a total field of "3/12" gives "3".
                    xAlbumPerformer = RetrieveAlbumPerformer(xSectionOutput(0))
                ElseIf i = 1 Then
                    xAlbum = xSectionOutput(1)
                ElseIf i = 2 Then
                    xComment = xSectionOutput(2)
                ElseIf i = 3 Then
                    xGenre = xSectionOutput(3)
                ElseIf i = 4 Then
                    xDate = xSectionOutput(4)
                ElseIf i = 5 Then
                    xTrackTitle = xSectionOutput(5)
                ElseIf i = 6 Then
                    xPerformer = xSectionOutput(6)
                ElseIf i = 7 Then
                    xTrackNumber = xSectionOutput(7)
                ElseIf i = 8 Then
                    xTrackNumberTotal = RetrieveTotalNumber(xSectionOutput(8))
                ElseIf i = 9 Then
                    xDiscNumber = xSectionOutput(9)
                ElseIf i = 10 Then
                    xDiscNumberTotal = RetrieveTotalNumber(xSectionOutput(10))
                ElseIf i = 11 Then
                    ' Only the exact text "Yes" marks a cover as present.
                    If xSectionOutput(11) = "Yes" Then
                        xCover = True
                    Else
                        xCover = False
                    End If
                ElseIf i = 12 Then
                    ' The mime text chooses the cover file's extension; an unrecognised type
                    ' leaves the file with no extension.
                    If xSectionOutput(12).Contains("jpeg") Then
                        strCoverPath = ".jpg"
                    ElseIf xSectionOutput(12).Contains("bmp") Then
                        strCoverPath = ".bmp"
                    ElseIf xSectionOutput(12).Contains("png") Then
                        strCoverPath = ".png"
                    End If
                ElseIf i = 13 Then
                    ' The Part value fills the disc number only when Part/Position was empty.
                    If xDiscNumber = "" Then
                        xDiscNumber = xSectionOutput(13)
                    End If
                End If
            Next

            ' Cover data is requested in a second run and decoded from Base64 into SoX\Cover plus
            ' the extension. If decoding fails, xCoverFile is cleared; the writer is closed either
            ' way.
            If xCover And bExtractCover Then
                'Extract Cover
                strTempString = "--Inform=General;%Cover_Data%" & " " & Chr(34) & xSourceFile & Chr(34) & " " & "--Logfile=MediaInfo.log"
                ExecInBackground("MediaInfo.exe", True, strTempString)
                Try
                    strCode = My.Computer.FileSystem.ReadAllText("MediaInfo.log", AudioMuxer.glbUTF8Encoding)
                Catch ex As Exception
                    strCode = ""
                End Try
                If strCode <> "" Then
                    xCoverFile = AudioMuxer.glbAppDataPath & "\SoX\" & "Cover" & strCoverPath

                    'Write base64>Bin file
                    Dim binReader As New BinaryWriter(New streamwriter(xCoverFile).BaseStream)
                    Dim binDatas As Byte()
                    Try
                        binDatas = System.Convert.FromBase64String(strCode)
                        binReader.Write(binDatas)
                    Catch ex As Exception
                        xCoverFile = ""
                    Finally
                        binReader.Close()
                    End Try
                End If

            End If

        End If  'Len(Trim (strcode)) <>
        ' Chapter handling runs even when no tags were found. MediaHasChapters restores the
        ' directory that was current when it was called, which is the MediaInfo folder here, so
        ' ReadTags still has to restore its own saved directory afterwards.
        bTempBool = MediaHasChapters(xSourceFile, AudioMuxer.glbAppDataPath & "\SoX\Cue.txt", xCueFormatNeededIsOgg, bForQaac,strCUEFile)
        If bTempBool Then xCUEFile = AudioMuxer.glbAppDataPath & "\SoX\Cue.txt"

        DeleteFile(MediaInfoPath & "\MediaInfo.log")
        DeleteFile(MediaInfoPath & "\CustomView.txt")
        'return to current directory
        ChangeDirectory(ReplyDir)
    End Sub

    ''' <summary>
    ''' Reads the first 140 bytes. If they start with a fixed eight-byte signature, it searches from
    ''' offset 8 for a second eight-byte marker. At the first match it reads a 3-byte big-endian
    ''' value at marker offsets 19 to 21 as the sample rate and a 4-byte big-endian value at offsets
    ''' 29 to 32 as the sample count. It returns their quotient formatted by
    ''' AudioMuxer.DblTimeToStringTime. A shorter file, or one without the signature or the marker,
    ''' returns an empty string.
    ''' </summary>
    Public Function CheckDTSHD(ByVal xSourceFile As String) As String
        Dim br As BinaryReader
        br = New BinaryReader(New StreamReader(xSourceFile).BaseStream)
        Dim x As Integer
        Dim xnd As Integer
        Dim DWFlag As Boolean
        Dim bErrorStructure As Boolean
        x = 140
        DWFlag = False
        Dim B(x) As Byte
        Dim values As String
        Dim iSampleRate As Double
        Dim iTotalSample As Double

        If br.BaseStream.Length < x Then
            bErrorStructure = True
            br.Close()
        Else
            br.BaseStream.Position = 0
            B = br.ReadBytes(x)
            br.Close()
            bErrorStructure = False
        End If
        values = ""

        If bErrorStructure = False Then
            If B(0) = 68 AndAlso B(1) = 84 And B(2) = 83 And B(3) = 72 And B(4) = 68 And _
                           B(5) = 72 And B(6) = 68 And B(7) = 82 Then
                xnd = 8
                ' The bound xnd + 32 < 140 keeps the last byte read, 32 past the marker, inside
                ' the buffer.
                Do While xnd + 32 < x And Not DWFlag
                    If B(xnd) = 65 AndAlso B(xnd + 1) = 85 And B(xnd + 2) = 80 And B(xnd + 3) = 82 And B(xnd + 4) = 45 And _
                                    B(xnd + 5) = 72 And B(xnd + 6) = 68 And B(xnd + 7) = 82 Then
                        DWFlag = True
                        Dim StrTemp As String
                        StrTemp = ""
                        ' Each byte becomes two hex digits, so the bytes 00 BB 80 give "00BB80",
                        ' which VB's conversion reads from its &H form as 48000.
                        For cpt As Integer = 19 To 19 + 2
                            StrTemp = StrTemp + Strings.Right("0" + Hex(B(xnd + cpt)), 2)
                        Next cpt
                        iSampleRate = CType("&H" + StrTemp, Double)
                        StrTemp = ""
                        For cpt As Integer = 29 To 32
                            StrTemp = StrTemp + Strings.Right("0" + Hex(B(xnd + cpt)), 2)
                        Next cpt
                        iTotalSample = CType("&H" + StrTemp, Double)
                        Dim TotalDuration As Double
                        TotalDuration = iTotalSample / iSampleRate
                        values = AudioMuxer.DblTimeToStringTime(TotalDuration, 1000, "."c, 3)
                    End If
                    xnd = xnd + 1
                Loop

            End If

        End If
        Return values
    End Function
    ''' <summary>
    ''' Reads the first 140 bytes and divides the 4-byte value at offsets 40 to 43 by the one at 28
    ''' to 31, each decoded by ConvertFromLittle from its bytes in file order. It returns that
    ''' quotient as formatted time. A file shorter than 140 bytes returns an empty string.
    ''' </summary>
    Public Function DTSWavDuration(ByVal xSourceFile As String) As String
        Dim br As BinaryReader
        br = New BinaryReader(New StreamReader(xSourceFile).BaseStream)
        Dim iTotalSample As Long
        Dim iSampleRate As Long
        Dim values As String
        Dim x As Integer
        Dim bErrorStructure As Boolean
        x = 140

        Dim B(x) As Byte
        Dim bTemp(3) As Byte
        If br.BaseStream.Length < x Then
            bErrorStructure = True
            br.Close()
        Else
            br.BaseStream.Position = 0
            B = br.ReadBytes(x)
            br.Close()
            bErrorStructure = False
        End If

        values = ""
        If bErrorStructure = False Then
            bTemp(0) = B(28)
            bTemp(1) = B(29)
            bTemp(2) = B(30)
            bTemp(3) = B(31)
            iSampleRate = ConvertFromLittle(bTemp)
            bTemp(0) = B(40)
            bTemp(1) = B(41)
            bTemp(2) = B(42)
            bTemp(3) = B(43)
            iTotalSample = ConvertFromLittle(bTemp)
            values = AudioMuxer.DblTimeToStringTime(iTotalSample / iSampleRate, 1000, "."c, 3)
        End If

        Return values

    End Function

    ''' <summary>
    ''' Walks the file from byte 44 in 4096-byte steps and requires a fixed six-byte pattern at the
    ''' start of each step, with the fifth byte checked only in its upper four bits. It returns
    ''' False only when every step matches and the file ends exactly on a step boundary. For
    ''' example, a length of 44 + 2 × 4096 = 8236 with both blocks matching passes. A mismatch, too
    ''' few bytes at a step start, or a last block running past the end gives True, and a file of 44
    ''' bytes or fewer passes without any check.
    ''' </summary>
    Public Function DTSWavStructureError(ByVal xSourceFile As String) As Boolean
        Dim brDTS As BinaryReader
        Dim iFileLength As long
        Dim iReadPosition As long
        Dim xByte(5) As Byte

        brDTS = New BinaryReader(new StreamReader(xSourceFile).BaseStream)


        iFileLength = brDTS.BaseStream.Length
        Dim iStartCalculatedPosition As Long
        iStartCalculatedPosition = 44

        iReadPosition = 44

        Dim xSyncWordFound As boolean
        Dim xStructureInError As boolean
        xSyncWordFound = False
        xStructureInError = False
        Do Until iStartCalculatedPosition >= iFileLength Or xStructureInError
            If (iStartCalculatedPosition + 5 <= iFileLength) Then
                ' The seek is relative. The first pass moves from 0 to 44, and because the
                ' six-byte read has already advanced the position, each later seek of 4090 lands
                ' exactly 4096 bytes past the previous check.
                brDTS.BaseStream.Seek(iReadPosition, SeekOrigin.Current)
                brDTS.BaseStream.Read(xByte, 0, 6)
                If xByte(0) = &HFF And xByte(1) = &H1F And xByte(2) = 0 And xByte(3) = &HE8 And (xByte(4) And &HF0) = &HF0 And xByte(5) = &H7 Then
                    xSyncWordFound = True
                    iReadPosition = 4090
                    iStartCalculatedPosition = iStartCalculatedPosition + 4096
                    If iStartCalculatedPosition > iFileLength Then
                        xStructureInError = True
                    End If
                Else
                    xStructureInError = True
                End If
            Else
                xStructureInError = True
            End If
        Loop
        DTSWavStructureError = xStructureInError

        brDTS.Close()
    End Function

    ''' <summary>
    ''' Returns True when StartDataChunk plus the value StartOfData returns differs from the file
    ''' length, and False only when they are equal. StartOfData receives the open reader, and the
    ''' length is taken before that reader is closed.
    ''' </summary>
    Public Function WavStructureError(ByVal xSourceFile As String) As Boolean
        Dim brDTS As BinaryReader
        Dim iFileLength As long
        Dim iDataChunk As long
        Dim iBitsPerSample As long
        Dim iSampleRate As Long
        Dim iCompressionCode As Integer
        Dim iNumberOfChannels As Integer
        Dim iDVD As Integer
        Dim iBextStart As long
        Dim iStartOfData As Long
        Dim StartDataChunk As Long
        Dim bErrorStructure As Boolean

        StartDataChunk = 0
        bErrorStructure = False
        brDTS = New BinaryReader(new StreamReader(xSourceFile).BaseStream)
        iStartOfData = StartOfData(brDTS, StartDataChunk, iBitsPerSample, iBextStart, iSampleRate, iCompressionCode, iDataChunk, iNumberOfChannels, iDVD, bErrorStructure)
        iFileLength = brDTS.BaseStream.Length
        brDTS.Close()
        If StartDataChunk + iStartOfData <> iFileLength Then
            WavStructureError = True
        Else
            WavStructureError = False
        End If


    End Function

    ''' <summary>
    ''' Scans BinFile for the first position whose four bytes are &amp;H7F, &amp;HFE,
    ''' WavChannelMask_FRC and 1, and stores that index in iStartOfData. The loop runs while i + 3
    ''' still fits the array, so a match ending on the last byte is found. When nothing matches,
    ''' iStartOfData stays 0, the same value as a match at index 0.
    ''' </summary>
    Public Sub FindDTSSync(ByRef BinFile() As Byte, ByRef iStartOfData As Long)
        Dim bFound As Boolean
        Dim i As Long
        Dim j As Long
        j = UBound(BinFile)
        bFound = False
        i = 0
        iStartOfData = 0
        Do Until i + 3 > j Or bFound
            If BinFile(i) = &H7F Then
                If BinFile(i + 1) = &HFE And BinFile(i + 2) = WavChannelMask_FRC And BinFile(i + 3) = 1 Then
                    bFound = True
                    iStartOfData = i
                Else
                    i = i + 1
                End If
            Else
                i = i + 1
            End If
        Loop


    End Sub

End Class

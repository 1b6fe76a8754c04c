' Converts between CUE sheets and CHAPTERnn=/CHAPTERnnNAME= chapter text, writes both from tag
' values, and reads either back into the shared glbTag fields. ConvertToCUEFile takes CUE text
' joined with " / " or "time | title" chapter lines. It returns chapter text or a CUE sheet, and
' an empty string when a CUE sheet breaks its rules. CreateCUEFile writes a CUE file and a
' matching ".oggfmt.txt" chapter file from per-track durations and titles. ParseCueSheet fills
' glbTagAlbum, glbTagArtist, glbTagTracks and the other tag globals from either kind of file.
' CreateStrCounter supplies the zero-padded numbers that generated names carry and parsed names
' must match.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class AudioMuxer
    Inherits Form

    ''' <summary>
    ''' Cleared together with the other tag globals by ParseCueSheet, but not set by it.
    ''' </summary>
    Public Shared glbTagDiscNumber As String


    ''' <summary>
    ''' There are three modes. Without bSrcHasOggFormat the input is a CUE sheet joined with " / ";
    ''' with bToOggFormat it becomes chapter text, otherwise its lines are returned as split. With
    ''' bSrcHasOggFormat the input is one "time | title" line per chapter, turned into chapter text
    ''' or into a CUE sheet naming FilenameInCUE.
    ''' </summary>
    Public Function ConvertToCUEFile(ByVal strMediaInfo As String,
                                 ByVal bSrcHasOggFormat As Boolean,
                                 ByVal bToOggFormat As Boolean,
                                 ByVal bForQaac As Boolean,
                                 ByVal FilenameInCUE As String) As String
        Dim OggComment() As String
        Dim Chapters() As String
        Dim i, iHours, ipos As Integer
        Dim bFirst, bFirstIndexFound, bFirstChapterFound, bDone, b1stTrkFound As Boolean
        Dim bInQuotes As Boolean
        Dim strTimeDiff, strTrackPrefmr As String
        Dim iMinutes As Integer
        Dim strPrefmrText, strLangText, strDateText, strGenreText, strCommentText As String
        Dim strSongNameText, strIndex, strText As String
        Dim strHrMin, strImageText, strError, strTrackName, strMKVChapter As String
        Dim strRem As String

        Dim ValidTimeFormat1 As String = "^[0-9]{2}:[0-9]{2}:[0-9]{2}$"
        Dim ValidTimeFormat2 As String = "^[0-9]{3}:[0-9]{2}:[0-9]{2}$"
        strText = ""
        strTrackName = "CHAPTER"
        ' With bForQaac every generated name starts with "Chapter" instead of "CHAPTER".
        If bForQaac Then strTrackName = StrConv(strTrackName, VbStrConv.ProperCase)


        ' The " / " joins are turned back into CRLF line breaks except inside double quotes, so a
        ' title such as "A / B" stays on one line.
        If Not bSrcHasOggFormat Then
            bInQuotes = False
            i = 1
            Do While i <= Len(strMediaInfo)
                If Mid(strMediaInfo, i, 1) = """" Then bInQuotes = Not bInQuotes
                If Mid(strMediaInfo, i, 3) = " / " Then
                    If Not bInQuotes Then
                        strText = strText & vbCrLf
                    Else
                        strText = strText & Mid(strMediaInfo, i, 3)
                    End If
                    i = i + 3
                Else
                    strText = strText & Mid(strMediaInfo, i, 1)
                    i = i + 1
                End If
            Loop

            If bToOggFormat Then
                OggComment = Split(strText, vbCrLf)
                strPrefmrText = ""
                strLangText = ""
                strDateText = ""
                strGenreText = ""
                strSongNameText = ""
                strIndex = ""
                strCommentText = ""
                strError = ""
                strMKVChapter = ""
                strTrackPrefmr = ""
                strImageText = ""

                bFirstIndexFound = False
                bDone = False
                bFirstChapterFound = False
                b1stTrkFound = False
                iMinutes = 0
                strText = ""

                ' First pass: every TITLE after the first TRACK line is collected into a CRLF
                ' list, which is handed to CreateImageText for each chapter name.
                For i = 0 To UBound(OggComment)
                    OggComment(i) = OggComment(i).Trim
                    If OggComment(i).StartsWith("TRACK") Then
                        bFirst = True
                    Else
                        If bFirst Then
                            If OggComment(i).StartsWith("TITLE") Then
                                If strMKVChapter = "" Then
                                    strMKVChapter = OggComment(i).Substring(5).Replace("|", "").Replace("""", "").Trim
                                Else
                                    strMKVChapter = strMKVChapter & vbCrLf & OggComment(i).Substring(5).Replace("|", "").Replace("""", "").Trim
                                End If
                            End If

                        End If
                    End If
                Next
                ' bFirst is reused in the second pass: False while the sheet header is read, True
                ' from the first TRACK line on.
                bFirst = False

                ' iMinutes counts the tracks seen so far. TRACK numbers must run 01, 02, ...
                ' without gaps, and any error sets bDone, which stops the loop and makes the
                ' result empty.
                i = 0
                Do While i <= UBound(OggComment) And Not bDone
                    ' A PERFORMER in the header is the album performer; inside a track, a
                    ' non-empty performer also replaces strPrefmrText, which the non-qaac names
                    ' use.
                    If Mid(OggComment(i), 1, 9) = "PERFORMER" Then                  'Performer, Artist, Singer, Composer
                        If bFirst Then
                            strTrackPrefmr = OggComment(i).Substring(9).Replace("|", "").Replace("""", "").Trim
                            If strTrackPrefmr <> "" Then strPrefmrText = strTrackPrefmr
                        Else
                            strPrefmrText = OggComment(i).Substring(9).Replace("|", "").Replace("""", "").Trim
                        End If
                    Else
                        ' REM GENRE, DATE and COMMENT are taken from the header only. Bars and
                        ' quotes are stripped from values here and below, since the texts built
                        ' from them use "|" as a separator.
                        If Mid(OggComment(i), 1, 3) = "REM" Then
                            strRem = OggComment(i).Substring(3).Trim
                            If Mid(strRem, 1, 5) = "GENRE" Then                     'Genre
                                If Not bFirst Then strGenreText = strRem.Substring(5).Replace("|", "").Replace("""", "").Trim
                            ElseIf Mid(strRem, 1, 4) = "DATE" Then                  'Date
                                If Not bFirst Then strDateText = strRem.Substring(4).Replace("|", "").Replace("""", "").Trim
                            ElseIf Mid(strRem, 1, 7) = "COMMENT" Then               'Comment
                                If Not bFirst Then strCommentText = strRem.Substring(7).Replace("|", "").Replace("""", "").Trim
                            End If
                        ElseIf Mid(OggComment(i), 1, 5) = "TITLE" Then              'Title, Song Name
                            ' TITLE is the song name inside a track and the album title, kept in
                            ' strLangText, in the header.
                            If bFirst Then
                                strSongNameText = OggComment(i).Substring(5).Replace("|", "").Replace("""", "").Trim
                            Else
                                strLangText = OggComment(i).Substring(5).Replace("|", "").Replace("""", "").Trim
                            End If
                        ElseIf Mid(OggComment(i), 1, 5) = "TRACK" Then              'Track
                            ' A matching TRACK line closes the previous track: its start time and
                            ' the name computed for it are appended before the counters move on.
                            ' When the track being closed is the first (iMinutes 1), the text
                            ' restarts with CHAPTER01 at 00:00:00.000, whatever its INDEX said.
                            If OggComment(i).StartsWith("TRACK " & Format(iMinutes + 1, "0#")) Then
                                b1stTrkFound = False
                                If Not bFirst Then
                                    bFirst = True
                                Else
                                    If iMinutes = 1 Then                                        'Special case for Chapter 1 in some Oggs that missing in calculation
                                        strText = strTrackName & "01" & "=00:00:00.000"
                                        strText = strText & vbCrLf & strTrackName & "01NAME=" & strImageText
                                    Else
                                        strText = strText & vbCrLf & strTrackName & CreateStrCounter(iMinutes)
                                        strText = strText & "=" & strIndex
                                        strText = strText & vbCrLf & strTrackName & CreateStrCounter(iMinutes)
                                        strText = strText & "NAME=" & strImageText
                                    End If
                                End If
                                iMinutes = iMinutes + 1
                                strSongNameText = ""
                                strTrackPrefmr = ""
                                strIndex = ""
                            Else
                                ' Example: after TRACK 02 a line "TRACK 04 AUDIO" stops parsing
                                ' with "TRACK 03" not found.
                                strError = """TRACK " & Format(iMinutes + 1, "0#") & """ not found"
                                bDone = True
                            End If
                        ElseIf Mid(OggComment(i), 1, 5) = "INDEX" Then              'Index
                            ' Only the first INDEX 01 of a track is used: each TRACK line resets
                            ' b1stTrkFound, and reading INDEX 01 sets it.
                            If Not b1stTrkFound Then
                                strIndex = OggComment(i).Substring(5).Trim
                                ' Before the first INDEX 01, an "INDEX 00 00:00:00" shows the
                                ' sheet starts at zero, which lets the first track's INDEX 01 lie
                                ' later than 00:00:00.
                                If Not bFirstIndexFound Then
                                    If Val(Trim(Mid(strIndex, 1, 2))) = 0 Then
                                        strTimeDiff = strIndex.Substring(2).Trim
                                        If Regex.IsMatch(strTimeDiff, ValidTimeFormat1) _
                        Or Regex.IsMatch(strTimeDiff, ValidTimeFormat2) Then
                                            If strTimeDiff = "00:00:00" Then bFirstChapterFound = True
                                        End If
                                    End If

                                End If
                                ' Any other index number clears strIndex, so an INDEX 00 time
                                ' never becomes a chapter start.
                                If Val(Trim(Mid(strIndex, 1, 2))) = 1 Then
                                    b1stTrkFound = True
                                    strIndex = strIndex.Substring(2).Trim
                                    If Regex.IsMatch(strIndex, ValidTimeFormat1) _
                    Or Regex.IsMatch(strIndex, ValidTimeFormat2) Then

                                        ' The first track must start at 00:00:00 unless INDEX 00
                                        ' 00:00:00 came before it.
                                        If Not bFirstIndexFound Then
                                            bFirstIndexFound = True
                                            If strIndex <> "00:00:00" And Not bFirstChapterFound Then
                                                strError = """INDEX 00 00:00:00 or INDEX 01 00:00:00"" not found for the first track"
                                                bDone = True
                                            End If
                                        End If

                                        ' CUE times are minutes:seconds:frames at 75 frames per
                                        ' second, and the minutes may exceed 59, so they are split
                                        ' into hours. Example: "75:30:45" gives 1 hour 15 minutes
                                        ' and 45/75*1000 = 600 ms, so "01:15:30.600"; "03:20:15"
                                        ' gives "00:03:20.200".
                                        ipos = InStr(strIndex, ":")
                                        iHours = Val(Mid(strIndex, 1, ipos - 1))
                                        If iHours >= 60 Then
                                            strHrMin = Format(Int(iHours / 60), "0#") & ":" & Format(iHours Mod 60, "0#") & ":"
                                        Else
                                            strHrMin = "00:" & Format(iHours, "0#") & ":"
                                        End If
                                        strIndex = strHrMin _
                                & Mid(strIndex, ipos + 1, 2) _
                                & "." & Format(Val(Mid(strIndex, ipos + 4, 2)) / 75 * 1000, "0##")

                                        ' The rebuilt hh:mm:ss.fff value is checked once more
                                        ' before it can be used as a chapter start.
                                        If Not ValidTimeFormat(strIndex) Then
                                            strError = "Chapter point """ & strIndex & """ not in a valid time format"
                                            bDone = True
                                        End If
                                    Else
                                        strError = "Chapter point """ & strIndex & """ not in the format MM:SS:ss or MMM:SS:ss"
                                        bDone = True
                                    End If
                                Else
                                    strIndex = ""
                                End If
                            End If
                        End If
                    End If
                    ' From the first TRACK on, the name is recomputed after every line, so when
                    ' the next TRACK line arrives strImageText already holds the name of the track
                    ' being closed. qaac names use only the track's own performer; others use
                    ' strPrefmrText, which starts as the header performer.
                    If bFirst Then
                        If bForQaac Then
                            strImageText = CreateImageText(strTrackPrefmr,
                                                        strLangText,
                                                        strDateText,
                                                        strGenreText,
                                                        strCommentText,
                                                        strSongNameText,
                                                        Format(iMinutes + 1, "0#"),
                                                        glbMKVChapterFormat,
                                                        strMKVChapter,
                                                        iMinutes,
                                                        True)
                        Else
                            strImageText = CreateImageText(strPrefmrText,
                                                        strLangText,
                                                        strDateText,
                                                        strGenreText,
                                                        strCommentText,
                                                        strSongNameText,
                                                        Format(iMinutes + 1, "0#"),
                                                        glbMKVChapterFormat,
                                                        strMKVChapter,
                                                        iMinutes,
                                                        True)
                        End If
                    End If
                    i = i + 1
                Loop

                ' The last track has no following TRACK line to close it, so it is closed here; a
                ' sheet with one track yields a single chapter at 00:00:00.000.
                If Not bDone Then
                    If iMinutes = 1 Then
                        strText = strTrackName & "01" & "=00:00:00.000"
                    Else
                        strText = strText & vbCrLf & strTrackName & CreateStrCounter(iMinutes)
                        strText = strText & "=" & strIndex
                    End If
                    strText = strText & vbCrLf & strTrackName & CreateStrCounter(iMinutes)
                    strText = strText & "NAME=" & strImageText
                Else
                    ' Any error during parsing returns an empty string.
                    strText = ""
                End If
            End If
        Else
            ' Each non-blank line is read as "time | title". The first chapter always starts at
            ' 00:00:00.000, and the number comes from the line's position.
            OggComment = Split(strMediaInfo, vbCrLf)
            For i = 0 To UBound(OggComment)
                If Not OggComment(i).Trim = "" Then
                    Chapters = Split(OggComment(i), " | ")
                    If bToOggFormat Then
                        If i = 0 Then
                            strText = strTrackName & CreateStrCounter(i + 1) & "=" & "00:00:00.000"
                        Else
                            strText = strText & vbCrLf & strTrackName & CreateStrCounter(i + 1) & "=" & Chapters(0)
                        End If
                        strText = strText & vbCrLf & strTrackName & CreateStrCounter(i + 1) & "NAME=" & Chapters(1)
                    Else
                        'http://en.wikipedia.org/wiki/Cue_sheet_%28computing%29
                        'Define file
                        'FILE "filename1" fileformat
                        If i = 0 Then
                            ' Only the file name part of FilenameInCUE is written, and the file
                            ' type is always WAVE.
                            strText = "FILE """ & ReturnFilename(FilenameInCUE) & """ WAVE"
                            'Define Track
                            'TRACK xx audio
                            strText = strText & vbCrLf & "  " & "TRACK " & Format(i + 1, "0#") & " AUDIO"
                            'Meta data about Track
                            'TITLE "tracktitle"
                            strText = strText & vbCrLf & "    " & "TITLE """ & Chapters(1) & """"
                            'Index point
                            'INDEX xx mm:ss:ff
                            strText = strText & vbCrLf & "    " & "INDEX 01 00:00:00"
                        Else
                            'Define Track
                            'TRACK xx audio
                            strText = strText & vbCrLf & "  " & "TRACK " & Format(i + 1, "0#") & " AUDIO"
                            'Meta data about Track
                            'TITLE "tracktitle"
                            strText = strText & vbCrLf & "    " & "TITLE """ & Chapters(1) & """"
                            ' The chapter time is converted at the CUE rate of 75 frames per
                            ' second into the mm:ss:ff form that INDEX lines use.
                            strText = strText & vbCrLf & "    " & "INDEX 01 " & ConvertToCueTime(ConvertToFS(Chapters(0), 75, False))
                        End If
                    End If
                End If
            Next
        End If

        ConvertToCUEFile = strText
    End Function

    ''' <summary>
    ''' Writes a CUE sheet to CUEFileName and the same chapters as CHAPTERnn text to CUEFileName
    ''' &amp; ".oggfmt.txt", both in glbLatin1Encoding. strTrackTitles holds one "title|performer"
    ''' line per track and strTimes one duration per track. Returns True only when both files were
    ''' written; with an empty CUEFileName nothing is written and it returns False.
    ''' </summary>
    Public Function CreateCUEFile(ByVal CUEFileName As String,
                                  ByVal xSrcFileName As String,
                                  ByVal strArtist As String,
                                  ByVal strAlbum As String,
                                  ByVal strDate As String,
                                  ByVal strGenre As String,
                                  ByVal strComment As String,
                                  ByVal strTrackTitles As String,
                                  ByVal strTimes As String,
                                  ByVal bForQaac As Boolean) As Boolean
        Dim bReturn As Boolean
        Dim i As Integer
        Dim tStreamWriter, tStreamWriterChapter As StreamWriter
        Dim strImageText, strTrackName As String
        Dim strSongName, strIndexTime, strPrefmr As String
        Dim TrackTitles() As String
        Dim Chapters() As String
        Dim StrSplitted() As String
        Dim strPrefmrText, strStartTime, strMKVChapter As String

        strSongName = ""
        strPrefmr = ""
        bReturn = False
        strStartTime = ""
        strTrackName = "CHAPTER"
        If bForQaac Then strTrackName = StrConv(strTrackName, VbStrConv.ProperCase)

        If Not CUEFileName = "" Then
            Try
                TrackTitles = Split(strTrackTitles, vbCrLf)
                strMKVChapter = ""
                For i = 0 To UBound(TrackTitles)
                    ' "%cr%" markers are removed from each title, and the bare titles are gathered
                    ' for CreateImageText.
                    TrackTitles(i) = Replace(TrackTitles(i), "%cr%", "")
                    If i <> 0 Then strMKVChapter = strMKVChapter & vbCrLf
                    StrSplitted = Split(TrackTitles(i), "|")
                    strMKVChapter = strMKVChapter & StrSplitted(0).Trim
                Next
                Chapters = Split(strTimes, vbCrLf)
                tStreamWriter = New StreamWriter(CUEFileName, False, glbLatin1Encoding)
                tStreamWriterChapter = New StreamWriter(CUEFileName & ".oggfmt.txt", False, glbLatin1Encoding)
                ' Header lines are written only for non-empty values; the FILE line, with only the
                ' file name part of xSrcFileName, always follows them.
                If Not strGenre = "" Then tStreamWriter.WriteLine("REM GENRE " & strGenre)          'Genre
                If Not strDate = "" Then tStreamWriter.WriteLine("REM DATE " & strDate)             'Date
                If Not strComment = "" Then tStreamWriter.WriteLine("REM COMMENT " & strComment)    'Comment
                If Not strArtist = "" Then tStreamWriter.WriteLine("PERFORMER """ & strArtist & """")   'Performer, AlbumArtist
                If Not strAlbum = "" Then tStreamWriter.WriteLine("TITLE """ & strAlbum & """")     'Album
                tStreamWriter.WriteLine("FILE """ & ReturnFilename(xSrcFileName) & """ WAVE")       'Image Source File

                ' A blank duration skips its track, but i still counts it, so later TRACK numbers
                ' keep their position.
                For i = 0 To UBound(Chapters)
                    If Not Trim(Chapters(i)) = "" Then
                        strPrefmrText = strArtist
                        tStreamWriter.WriteLine("  TRACK " & Format(i + 1, "0#") & " AUDIO")
                        ' Tracks beyond the end of the title list get no TITLE or PERFORMER line.
                        If i <= UBound(TrackTitles) Then
                            StrSplitted = Split(TrackTitles(i), "|")
                            If UBound(StrSplitted) >= 1 Then
                                strPrefmr = StrSplitted(1).Trim
                            Else
                                strPrefmr = ""
                            End If
                            strSongName = StrSplitted(0).Trim
                        Else
                            strSongName = ""
                            strPrefmr = ""
                        End If
                        If strPrefmr <> "" Then strPrefmrText = strPrefmr
                        If strSongName <> "" Then tStreamWriter.WriteLine("    TITLE """ & strSongName & """")
                        If strPrefmr <> "" Then tStreamWriter.WriteLine("    PERFORMER """ & strPrefmr & """")
                        ' For qaac the name uses only the track's own performer; otherwise
                        ' strArtist is used unless the track names its own performer.
                        If bForQaac Then
                            strImageText = CreateImageText(strPrefmr,
                                                        strAlbum,
                                                        strDate,
                                                        strGenre,
                                                        strComment,
                                                        strSongName,
                                                        Format(i + 1, "0#"),
                                                        glbMKVChapterFormat,
                                                        strMKVChapter,
                                                        i,
                                                        True)
                        Else
                            strImageText = CreateImageText(strPrefmrText,
                                                        strAlbum,
                                                        strDate,
                                                        strGenre,
                                                        strComment,
                                                        strSongName,
                                                        Format(i + 1, "0#"),
                                                        glbMKVChapterFormat,
                                                        strMKVChapter,
                                                        i,
                                                        True)
                        End If
                        ' strTimes holds durations, so each start is the sum of the earlier ones.
                        ' Example: durations 00:03:00.000, 00:04:30.000 and 00:02:00.000 put track
                        ' 2 at 00:03:00.000 and track 3 at 00:07:30.000.
                        If i = 0 Then
                            tStreamWriter.WriteLine("    INDEX 01 00:00:00")
                            tStreamWriterChapter.WriteLine(strTrackName & "01=00:00:00.000")
                            tStreamWriterChapter.WriteLine(strTrackName & "01NAME=" & strImageText)
                            strStartTime = Chapters(i)
                        Else
                            ' The same running start feeds both files: the CUE INDEX gets it
                            ' converted to mm:ss:ff at 75 frames per second, and the chapter file
                            ' gets it as it is.
                            strIndexTime = ConvertToCueTime(ConvertToFS(strStartTime, 75, False))
                            tStreamWriter.WriteLine("    INDEX 01 " & strIndexTime)
                            tStreamWriterChapter.WriteLine(strTrackName & CreateStrCounter(i + 1) & "=" & strStartTime)
                            tStreamWriterChapter.WriteLine(strTrackName & CreateStrCounter(i + 1) & "NAME=" & strImageText)
                            strStartTime = TimeCalc(strStartTime, Chapters(i), "+")
                        End If
                    End If
                Next
                tStreamWriter.Close()
                tStreamWriterChapter.Close()
                bReturn = True
            Catch ex As Exception
                If tStreamWriter IsNot Nothing Then tStreamWriter.Close()
                If tStreamWriterChapter IsNot Nothing Then tStreamWriterChapter.Close()
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Message")
            End Try
        End If

        CreateCUEFile = bReturn
    End Function

    Public Function ParseCueSheet(ByVal ChapterFile As String) As Boolean
        'Basic checking of CUE Sheet
        ' 1. Performer -> Artist
        ' 2. Title -> Album
        ' 3. Genre -> Genre
        ' 4. Date -> Released Year
        ' 5. CHAPTERn -> Chapter point
        ' 6. CHAPTERnNAME -> Name of the chapter
        Dim i As Integer
        Dim bFound As Boolean = False
        Dim bTrackFound As Boolean = False
        Dim MtStreamReader As StreamReader
        Dim strRead, strChapter, strChapterCheck, strTrackTitle As String
        Dim strRemTrackArtist As String

        If IO.File.Exists(ChapterFile) Then
            Try
                ' All tag globals are cleared first so that no value from an earlier file
                ' survives.
                glbTagDiscNumber = ""
                glbTagAlbum = ""
                glbTagArtist = ""
                glbTagGenre = ""
                glbTagTracks = ""
                glbTagDate = ""
                glbTagComment = ""

                strTrackTitle = ""
                strRemTrackArtist = ""

                i = 0
                MtStreamReader = New StreamReader(ChapterFile, glbLatin1Encoding)
                strRead = MtStreamReader.ReadLine()
                If Not strRead Is Nothing Then
                    ' A first line starting with CHAPTER selects the chapter-text format; anything
                    ' else is read as a CUE sheet.
                    If strRead.StartsWith("CHAPTER") Then
                        Do While Not strRead Is Nothing And Not bFound
                            ' Lines must come in CHAPTERnn= and CHAPTERnnNAME= pairs numbered from
                            ' 01, and any line that breaks the sequence ends the loop as a
                            ' failure. Each name becomes one glbTagTracks line, or "Track nn" when
                            ' it is blank.
                            If strRead.StartsWith("CHAPTER" & CreateStrCounter(i + 1) & "=") Then
                                i = i + 1
                                strRead = MtStreamReader.ReadLine()
                                If Not strRead Is Nothing Then
                                    strChapterCheck = "CHAPTER" & CreateStrCounter(i) & "NAME="
                                    If strRead.StartsWith(strChapterCheck) Then
                                        strChapter = strRead.Substring(Len(strChapterCheck)).Replace("|", "").Replace("""", "").Trim
                                        If strChapter = "" Then
                                            glbTagTracks = glbTagTracks & "Track " & CreateStrCounter(i) & vbCrLf
                                        Else
                                            glbTagTracks = glbTagTracks & strChapter & vbCrLf
                                        End If
                                    Else
                                        bFound = True
                                    End If
                                Else
                                    bFound = True
                                End If
                            Else
                                bFound = True
                            End If
                            strRead = MtStreamReader.ReadLine()
                        Loop

                    Else
                        Do While Not strRead Is Nothing And Not bFound
                            ' Header REM, PERFORMER and TITLE lines fill the album globals; after
                            ' the first TRACK, PERFORMER and TITLE belong to the current track and
                            ' REM lines are ignored.
                            strRead = Trim(strRead)
                            If Mid(strRead, 1, 3) = "REM" Then
                                strRead = strRead.Substring(3).Trim
                                If Mid(strRead, 1, 4) = "DATE" Then                     'Date
                                    If Not bTrackFound Then glbTagDate = strRead.Substring(4).Replace("|", "").Replace("""", "").Trim
                                ElseIf Mid(strRead, 1, 5) = "GENRE" Then                'Genre
                                    If Not bTrackFound Then glbTagGenre = strRead.Substring(5).Replace("|", "").Replace("""", "").Trim
                                ElseIf Mid(strRead, 1, 7) = "COMMENT" Then              'Comment
                                    If Not bTrackFound Then glbTagComment = strRead.Substring(7).Replace("|", "").Replace("""", "").Trim
                                End If
                            ElseIf Mid(strRead, 1, 9) = "PERFORMER" Then                'Performer, Artist, Singer, Composer
                                If bTrackFound Then
                                    strRemTrackArtist = strRead.Substring(9).Replace("|", "").Replace("""", "").Trim
                                Else
                                    glbTagArtist = strRead.Substring(9).Replace("|", "").Replace("""", "").Trim
                                End If
                            ElseIf Mid(strRead, 1, 5) = "TITLE" Then                    'Title
                                If bTrackFound Then
                                    strTrackTitle = strRead.Substring(5).Replace("|", "").Replace("""", "").Trim
                                Else
                                    glbTagAlbum = strRead.Substring(5).Replace("|", "").Replace("""", "").Trim
                                End If
                            ElseIf Mid(strRead, 1, 5) = "TRACK" Then                    'Track
                                ' Each TRACK after the first appends the previous track as "title
                                ' | performer", or "Track nn" when it had no title, the shape
                                ' CreateCUEFile splits on "|". Track numbers must run 01, 02, ...
                                ' or parsing fails.
                                If strRead.StartsWith("TRACK " & Format(i + 1, "0#")) Then
                                    If Not bTrackFound Then
                                        bTrackFound = True
                                    Else
                                        If strTrackTitle = "" Then
                                            glbTagTracks = glbTagTracks & "Track " & Format(i, "0#")
                                        Else
                                            glbTagTracks = glbTagTracks & strTrackTitle
                                        End If
                                        If Not strRemTrackArtist = "" Then
                                            glbTagTracks = glbTagTracks & " | " & strRemTrackArtist
                                        End If
                                        glbTagTracks = glbTagTracks & vbCrLf
                                    End If
                                    i = i + 1
                                    strTrackTitle = ""
                                    strRemTrackArtist = ""
                                Else
                                    bFound = True
                                End If
                            ElseIf Mid(strRead, 1, 5) = "INDEX" Then                    'Index
                            End If
                            strRead = MtStreamReader.ReadLine()
                        Loop
                        ' The last track has no following TRACK line, so it is appended here.
                        If Not bFound Then
                            If strTrackTitle = "" Then
                                glbTagTracks = glbTagTracks & "Track " & Format(i, "0#")
                            Else
                                glbTagTracks = glbTagTracks & strTrackTitle
                            End If
                            If Not strRemTrackArtist = "" Then
                                glbTagTracks = glbTagTracks & " | " & strRemTrackArtist
                            End If
                            glbTagTracks = glbTagTracks & vbCrLf
                        End If
                    End If
                End If
                MtStreamReader.Close()
            Catch ex As Exception
                bFound = True
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Message")
            End Try
        Else
            bFound = True
            MsgBox("CUE/Chapter File """ & ChapterFile & """ not found.", MsgBoxStyle.Exclamation, "Error Message")
        End If
        ' On any failure the tag globals are cleared again, so callers see either a full result or
        ' none; the function returns True only on success.
        If bFound Then
            glbTagDiscNumber = ""
            glbTagAlbum = ""
            glbTagArtist = ""
            glbTagGenre = ""
            glbTagTracks = ""
            glbTagDate = ""
            glbTagComment = ""
        End If
        ParseCueSheet = Not bFound
    End Function

    ''' <summary>
    ''' Pads to at least two digits: 7 gives "07", 150 gives "150" and 1234 gives "1234". The String
    ''' is returned as an Object and joined into the CHAPTER and Track names built and matched
    ''' above.
    ''' </summary>
    Public Function CreateStrCounter(ByVal icounter As Integer) As Object
        If icounter < 100 Then
            CreateStrCounter = Format(icounter, "0#")
        ElseIf icounter < 1000 Then
            CreateStrCounter = Format(icounter, "00#")
        Else
            CreateStrCounter = Format(icounter, "000#")
        End If
    End Function
End Class

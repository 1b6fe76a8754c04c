' Loads either a chapter list or a CUE sheet for the file selected in the AudioList tree, checks
' it, and turns it into child entries under the file's second child node. That node's own text
' holds " | "-separated header fields, with the file's total time first. ProcessCueSplit picks the
' mode from the first line: a first line beginning with CHAPTER is read as CHAPTER key pairs, and
' anything else is read as a CUE sheet whose INDEX 01 times are converted from frames to
' milliseconds. Any check that fails sets BreakOutLoop, clears the entries and reports the reason.
' On success, zero-length and past-the-end entries are pruned and spans are computed; then,
' depending on the flags, the file is retagged, tagged as FLAC through a modal ProgressTagFlac
' dialog, or handed to SplitFile.
Imports System.IO

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region "Global Variables"

    ''' <summary>
    ''' These are shared strings, so one set of values serves all AudioMuxer instances, and VB gives
    ''' every name in this comma list the trailing As String type. ProcessCueSplit reads them as the
    ''' CUE path, cover file and tag values for CreateCUEFile and the FLAC tagging globals, but
    ''' never assigns them itself.
    ''' </summary>
    Public Shared glbTagCUEFile, _
                  glbTagCoverFile, _
                  glbTagDate, _
                  glbTagGenre, _
                  glbTagArtist, _
                  glbTagAlbum, _
                  glbTagTracks, _
                  glbTagComment As String

#End Region

    ''' <summary>
    ''' Returns True whenever the file was handled without an exception, even when it was rejected
    ''' and an error box was shown; False comes only from the Catch block. bSplitInFiles chooses
    ''' between keeping entries as chapters and calling SplitFile. bReTag, bFromMainPanel and
    ''' bExportToFlac only matter after a successful load.
    ''' </summary>
    Public Function ProcessCueSplit(ByVal ChapterFile As String, _
                                    ByVal bSplitInFiles As Boolean, _
                                    ByVal bRenameFiles As Boolean, _
                                    ByVal bExportToFlac As Boolean, _
                                    ByVal bReTag As Boolean, _
                                    ByVal bFromMainPanel As Boolean, _
                                    ByVal bSPDIFWav As Boolean) As Boolean

        ' Several of these serve more than one purpose. CountEntryDeleted is both a count of
        ' removed entries and a loop variable, and TrackNumber counts chapters in one mode and CUE
        ' tracks in the other.
        Dim StrPattern As String, _
            BreakOutLoop As Boolean, _
            TrackNumber As Integer, _
            Track_MM_SS As Integer, _
            Track_MMM_SS As String, _
            AudioDurationFormat_MSS As String, _
            AudioDurationFormat_MMMSS As String, _
            FirstTrack_INDEX_01 As Boolean, _
            Counter, EntryCount, _
            TrackNo, _
            CountEntryDeleted, ColonPos As Integer, _
            TempString, _
            TempTitle, _
            TempDate, _
            TempGenre, _
            TempComment, _
            TempCDTrackText, _
            ReturnStr, _
            TempCDPerformer, _
            TempCDtext, _
            TempIndex, _
            CueDurationTime, _
            TempCueDurationTime, _
            TempCueEndTime As String, _
            TempTime As String, _
            ReadLine() As String, _
            TrimSplit() As String, _
            AudioDurationSplit() As String, _
            LineFound, _
            AllValuesExist, _
            AllITemsTagExist, _
            ZeroIndex_00_found_for_first_track, _
            Overflow As Boolean, _
            LineStrCounter As String, _
            ZeroIndex_00_For_First_Track_Exists_In_File As Boolean

        Dim temptasklaunch As ProgressTagFlac  'created for flac only

        ' StrPattern describes a chapter point with two-digit hours, minutes and seconds plus
        ' three fractional digits. The two cue patterns accept INDEX times as
        ' minutes:seconds:frames with two- or three-digit minutes, because CUE times do not roll
        ' minutes into hours.
        StrPattern = "^[0-9]{2}:[0-9]{2}:[0-9]{2}.[0-9]{3}$"
        AudioDurationFormat_MSS = "^[0-9]{2}:[0-9]{2}:[0-9]{2}$"
        AudioDurationFormat_MMMSS = "^[0-9]{3}:[0-9]{2}:[0-9]{2}$"

        'assume that chapter file mode requires Chapter points in HH:MM:SS.sss format
        '***************************************************************************
        'Start of processing a Chapter file for adding Chapters or Splitting an audio file
        '*********************************************************************************
        TempIndex = "" : TempCDPerformer = "" : TempCDtext = "" : TempDate = "" : TempGenre = ""
        TempTitle = "" : TempCueEndTime = "" : TempComment = "" : ReturnStr = "" : TempCDTrackText = ""
        AllValuesExist = False : ZeroIndex_00_found_for_first_track = False : BreakOutLoop = False
        Overflow = False : ZeroIndex_00_For_First_Track_Exists_In_File = False
        FirstTrack_INDEX_01 = False : AllITemsTagExist = False
        TrackNumber = 0
        ' Whichever node is selected (the file node at level 0, a child at level 1 or a grandchild
        ' at level 2), TrackNo ends up as the index of the top-level file node.
        If AudioList.SelectedNode.Level = 1 Then
            TrackNo = AudioList.SelectedNode.Parent.Index 'make sure you get to the main file parent node
        ElseIf AudioList.SelectedNode.Level = 2 Then
            TrackNo = AudioList.SelectedNode.Parent.Parent.Index 'make sure you get to the main file parent node
        Else
            TrackNo = AudioList.SelectedNode.Index 'main file parent node
        End If

        AudioList.SelectedNode = AudioList.Nodes(TrackNo) 'set selected node to TrackNo
        AudioList.SelectedNode.Collapse(False)
        ' Existing entries are removed before the file is even opened, so a file that fails to
        ' load leaves this node with no entries. Removing Nodes(0) repeatedly works because each
        ' removal shifts the rest down.
        If AudioList.Nodes(TrackNo).Nodes(1).Nodes.Count <> 0 Then
            'clear any existing chapters or cue entries
            Do Until AudioList.Nodes(TrackNo).Nodes(1).Nodes.Count = 0
                AudioList.Nodes(TrackNo).Nodes(1).Nodes(0).Remove()
            Loop
        End If
        'get current values to populate deleted chapters if there is a mismatch
        AudioDurationSplit = Split(AudioList.Nodes(TrackNo).Nodes(1).Text, " | ")
        ' The header text of Nodes(1) is kept as trimmed fields. Field 0 is used below as the
        ' file's total time when measuring the last entry, and fields 1 to 5 are rewritten after a
        ' successful load.
        For Counter = 0 To UBound(AudioDurationSplit)
            AudioDurationSplit(Counter) = Trim(AudioDurationSplit(Counter))
        Next
        Dim sr As StreamReader = Nothing
        Try
            sr = New StreamReader(ChapterFile, glbLatin1Encoding)
            Dim line As String = sr.ReadLine()
            ' An empty file, where the first ReadLine returns Nothing, goes to the final Else,
            ' which flags an error with an empty reason. A first line not starting with CHAPTER
            ' jumps straight into the CUE loop with that line still unprocessed.
            If Not line Is Nothing Then
                If Not line.StartsWith("CHAPTER") Then
                    GoTo NextCueLine
                End If

                ' Chapter mode expects strict pairs: a time key, then a NAME key, both carrying
                ' the number CreateStrCounter gives for 1, 2, 3 and so on, with no gaps. Blank
                ' lines between pairs are skipped, but any other line stops the load. TrackNumber
                ' + 1 is the number the next pair must carry.
                Do While (Not line Is Nothing) And Not BreakOutLoop
                    LineStrCounter = "CHAPTER" & CreateStrCounter(TrackNumber + 1) & "="
                    If Not line.StartsWith(LineStrCounter) Then
                        ReturnStr = """" & LineStrCounter & """ not found"
                        BreakOutLoop = True
                    Else
                        line = line.Substring(Len(LineStrCounter)).Trim()
                        ' Mid takes exactly the twelve characters the pattern matched, and
                        ' ValidTimeFormat is then applied as a second check on that value.
                        If System.Text.RegularExpressions.Regex.IsMatch(line, StrPattern) Then
                            'valid chapter point found in line. check if 1st item is 00:00:00.000
                            TempCueEndTime = Mid(line, 1, 12)
                            If Not ValidTimeFormat(TempCueEndTime) Then
                                ReturnStr = "Chapter point """ & TempCueEndTime & """ not in a valid time format"
                                BreakOutLoop = True
                            Else
                                ' Only the first chapter is tested: it must be 00:00:00.000, so
                                ' the first entry starts at the beginning of the file.
                                If Not ZeroIndex_00_found_for_first_track Then
                                    ZeroIndex_00_found_for_first_track = True
                                    If TempCueEndTime <> "00:00:00.000" Then
                                        'first item must be a 00:00:00.000
                                        ReturnStr = """CHAPTER01=00:00:00.000"" not found as the first line"
                                        BreakOutLoop = True
                                    End If
                                End If
                                If Not BreakOutLoop Then
                                    TrackNumber = TrackNumber + 1
                                    line = sr.ReadLine() 'check that the above line is followed by a chapter name
                                    ' TrackNumber was already incremented, so this name key
                                    ' carries the same number as the time key just read. Each
                                    ' accepted pair adds an entry "time | title | counter".
                                    LineStrCounter = "CHAPTER" & CreateStrCounter(TrackNumber) & "NAME="
                                    If Not line Is Nothing Then
                                        If line.StartsWith(LineStrCounter) Then
                                            line = line.Substring(Len(LineStrCounter)).Trim()
                                            TempTitle = Trim(line)
                                            AudioList.Nodes(TrackNo).Nodes(1).Nodes.Add(TempCueEndTime & " | " & TempTitle & " | " & CreateStrCounter(TrackNumber))
                                        Else
                                            ReturnStr = """" & LineStrCounter & """ not found"
                                            BreakOutLoop = True
                                        End If
                                    Else
                                        ReturnStr = """" & LineStrCounter & """ not found"
                                        BreakOutLoop = True
                                    End If
                                End If
                            End If
                        Else
                            ReturnStr = "Chapter point """ & line & """ not in the format HH:MM:SS.sss"
                            BreakOutLoop = True
                        End If
                    End If

                    ' After each pair the reader moves past blank lines, leaving line on the next
                    ' non-blank line or on Nothing. Nothing ends the loop normally; anything else
                    ' must be the next CHAPTER time key.
                    line = sr.ReadLine() 'skip any following empty lines
                    LineFound = False
                    Do While (Not line Is Nothing) And (Not LineFound)
                        If Trim(line) = "" Then
                            line = sr.ReadLine()
                        Else
                            LineFound = True
                        End If
                    Loop
                Loop 'individual chapter loop terminate if no more lines

                ' On error the jump skips the header rewrite below, so the header keeps its
                ' original text.
                If BreakOutLoop Then
                    GoTo TerminateChapterProcessing
                End If

                'to get here, chapter file is validated and all the chapters are added
                TempString = ""
                ' Rebuilds the header with exactly six fields, padding missing ones with empty
                ' strings; a header with more than six fields loses the extras. For example, "a |
                ' b | c" becomes "a | b | c |  |  | " after Counter 3, 4 and 5 each add " | ".
                For Counter = 0 To 5
                    If Counter <= UBound(AudioDurationSplit) Then
                        If Counter = 0 Then
                            TempString = TempString & AudioDurationSplit(Counter)
                        Else
                            TempString = TempString & " | " & AudioDurationSplit(Counter)
                        End If
                    Else
                        TempString = TempString & " | "
                    End If
                Next
                AudioList.Nodes(TrackNo).Nodes(1).Text = TempString
                AudioList.Nodes(TrackNo).Nodes(1).ForeColor = Color.DarkBlue
                ' Skips the whole CUE section, so a completed chapter load goes straight to the
                ' shared closing code.
                GoTo TerminateChapterProcessing

NextCueLine:
                'lets do the cue file processing
                Do While (Not line Is Nothing) And Not BreakOutLoop
                    line = Trim(line)
                    If Mid(line, 1, 9) = "PERFORMER" Then
                        If AllValuesExist Then
                            'multi-artist for individual track
                            TempCDTrackText = line.Substring(9).Replace("|", "").Replace("""", "").Trim()
                        Else
                            TempCDPerformer = line.Substring(9).Replace("|", "").Replace("""", "").Trim()
                        End If
                    ElseIf Mid(line, 1, 3) = "REM" Then
                        TempString = line.Substring(3).Trim()
                        If Mid(TempString, 1, 4) = "DATE" Then
                            If Not AllValuesExist Then
                                TempDate = TempString.Substring(4).Replace("|", "").Replace("""", "").Trim()
                            End If
                        ElseIf Mid(TempString, 1, 5) = "GENRE" Then
                            If Not AllValuesExist Then
                                TempGenre = TempString.Substring(5).Replace("|", "").Replace("""", "").Trim()
                            End If
                        ElseIf Mid(TempString, 1, 7) = "COMMENT" Then
                            If Not AllValuesExist Then
                                TempComment = TempString.Substring(7).Replace("|", "").Replace("""", "").Trim()
                            End If
                        End If
                    ElseIf Mid(line, 1, 5) = "TITLE" Then
                        If AllValuesExist Then
                            'multi-title for individual track
                            TempTitle = line.Substring(5).Replace("|", "").Replace("""", "").Trim()
                        Else
                            TempCDtext = line.Substring(5).Replace("|", "").Replace("""", "").Trim()
                        End If
                    ElseIf Mid(line, 1, 5) = "TRACK" Then
                        ' Tracks must appear in order with no gaps: Format(TrackNumber + 1, "0#")
                        ' asks for "TRACK 01" first, "TRACK 10" tenth and "TRACK 100" after 99.
                        ' Each TRACK after the first flushes the previous track's pending time,
                        ' title and optional performer as an entry numbered with TrackNumber
                        ' before the counter advances. It also resets FirstTrack_INDEX_01 so the
                        ' new track's INDEX lines are read again.
                        If line.StartsWith("TRACK " & Format(TrackNumber + 1, "0#")) Then
                            FirstTrack_INDEX_01 = False
                            If Not AllValuesExist Then
                                AllValuesExist = True
                            ElseIf TempCDTrackText = "" Then
                                AudioList.Nodes(TrackNo).Nodes(1).Nodes.Add(TempCueEndTime & " | " & TempTitle & " | " & Format(TrackNumber, "0#"))
                            Else
                                AudioList.Nodes(TrackNo).Nodes(1).Nodes.Add(TempCueEndTime & " | " & TempTitle & " | " & Format(TrackNumber, "0#") & " | " & TempCDTrackText)
                            End If
                            TrackNumber = TrackNumber + 1
                            TempTitle = ""
                            TempCDTrackText = ""
                            TempCueEndTime = ""
                        Else
                            ReturnStr = """TRACK " & Format(TrackNumber + 1, "0#") & """ not found"
                            BreakOutLoop = True
                        End If
                    ElseIf Mid(line, 1, 5) = "INDEX" Then
                        ' Once a track's INDEX 01 has been taken, later INDEX lines of that track
                        ' are ignored. Lines before it keep overwriting TempCueEndTime, and any
                        ' index other than 01 leaves it empty.
                        If FirstTrack_INDEX_01 = False Then
                            TempCueEndTime = line.Substring(5).Trim()
                            'check for an INDEX 00 00:00:00 at start of first track
                            If ZeroIndex_00_found_for_first_track = False Then
                                If Val(Trim(Mid(TempCueEndTime, 1, 2))) = 0 Then
                                    TempTime = TempCueEndTime.Substring(2).Trim() 'get the time portion; &remove the 00 from start
                                    If System.Text.RegularExpressions.Regex.IsMatch(TempTime, AudioDurationFormat_MSS) Or _
                                    System.Text.RegularExpressions.Regex.IsMatch(TempTime, AudioDurationFormat_MMMSS) Then
                                        If TempTime = "00:00:00" Then
                                            ZeroIndex_00_For_First_Track_Exists_In_File = True
                                        End If
                                    End If
                                End If
                            End If

                            ' Val of the first two characters gives the index number. After
                            ' Substring(2) only the time remains, and it must match one of the two
                            ' cue patterns.
                            If Val(Trim(Mid(TempCueEndTime, 1, 2))) = 1 Then 'FirstTrack must contain INDEX 01
                                FirstTrack_INDEX_01 = True
                                TempCueEndTime = TempCueEndTime.Substring(2).Trim() 'get the time portion; &remove the 01 from start
                                If System.Text.RegularExpressions.Regex.IsMatch(TempCueEndTime, AudioDurationFormat_MSS) Or _
                                   System.Text.RegularExpressions.Regex.IsMatch(TempCueEndTime, AudioDurationFormat_MMMSS) Then
                                    If ZeroIndex_00_found_for_first_track = False Then
                                        'this conditional is requuired as the First Line of cue info does not announce the track being worked with
                                        ZeroIndex_00_found_for_first_track = True
                                        ' For the first track, INDEX 01 must be 00:00:00 unless an
                                        ' INDEX 00 00:00:00 came before it. The test runs only
                                        ' once per file because the flag is set just above.
                                        If (TempCueEndTime <> "00:00:00") And Not ZeroIndex_00_For_First_Track_Exists_In_File Then
                                            'first item must be a INDEX 00 00:00:00 at start of first track unless the current index 01 is 0
                                            ReturnStr = """INDEX 00 00:00:00 or INDEX 01 00:00:00"" not found for the first track"
                                            BreakOutLoop = True
                                        End If
                                    End If
                                    ' Converts minutes:seconds:frames to
                                    ' hours:minutes:seconds.milliseconds at 75 frames per second,
                                    ' and minutes of 60 or more are split into hours. "65:30:45"
                                    ' gives "01:05:" plus "30" plus 45 / 75 * 1000 = 600, i.e.
                                    ' "01:05:30.600"; "123:04:00" becomes "02:03:04.000". Frames
                                    ' start four characters after the first colon, past the
                                    ' seconds and the second colon.
                                    ColonPos = InStr(TempCueEndTime, ":")
                                    Track_MM_SS = Val(Mid(TempCueEndTime, 1, ColonPos - 1))
                                    If Track_MM_SS >= 60 Then
                                        Track_MMM_SS = Format(Int(Track_MM_SS / 60), "0#") & ":" & Format(Track_MM_SS Mod 60, "0#") & ":"
                                    Else
                                        Track_MMM_SS = "00:" & Format(Track_MM_SS, "0#") & ":"
                                    End If
                                    TempCueEndTime = Track_MMM_SS & Mid(TempCueEndTime, ColonPos + 1, 2) & "." & Format(Val(Mid(TempCueEndTime, ColonPos + 4, 2)) / 75 * 1000, "0##")
                                    If Not ValidTimeFormat(TempCueEndTime) Then
                                        ReturnStr = "Chapter point """ & TempCueEndTime & """ not in a valid time format"
                                        BreakOutLoop = True
                                    End If
                                Else
                                    ReturnStr = "Chapter point """ & TempCueEndTime & """ not in the format MM:SS:ss or MMM:SS:ss"
                                    BreakOutLoop = True
                                End If
                            Else
                                TempCueEndTime = ""
                            End If
                        End If
                    End If
                    ' The next line is read only here at the bottom of the loop, so every branch
                    ' above works on the current line alone.
                    line = sr.ReadLine()
                Loop 'end of cue processing loop

                ' When the sheet ends, the last track's values are still pending because no
                ' following TRACK line flushed them, so they are added here.
                If Not BreakOutLoop Then
                    'add the last cue entry
                    If TempCDTrackText = "" Then
                        AudioList.Nodes(TrackNo).Nodes(1).Nodes.Add(TempCueEndTime & " | " & TempTitle & " | " & Format(TrackNumber, "0#"))
                    Else
                        AudioList.Nodes(TrackNo).Nodes(1).Nodes.Add(TempCueEndTime & " | " & TempTitle & " | " & Format(TrackNumber, "0#") & " | " & TempCDTrackText)
                    End If
                    TempString = ""
                    ' Rebuilds the header as six fields, like the chapter path, but fields 1 to 5
                    ' take the disc performer, title, date, genre and comment when the sheet
                    ' supplied them, and otherwise keep the old field. A field is only filled if
                    ' the old header already had it; missing positions are padded empty even when
                    ' the sheet has a value.
                    For Counter = 0 To 5
                        If Counter <= UBound(AudioDurationSplit) Then
                            If Counter = 0 Then
                                TempString = TempString & AudioDurationSplit(Counter)
                            ElseIf Counter >= 1 And Counter <= 5 Then
                                ' AllITemsTagExist is reset for each field and only records
                                ' whether this one field was replaced.
                                AllITemsTagExist = False
                                If Counter = 1 Then
                                    If TempCDPerformer <> "" Then
                                        TempString = TempString & " | " & TempCDPerformer
                                        AllITemsTagExist = True
                                    End If
                                ElseIf Counter = 2 Then
                                    If TempCDtext <> "" Then
                                        TempString = TempString & " | " & TempCDtext
                                        AllITemsTagExist = True
                                    End If
                                ElseIf Counter = 3 Then
                                    If TempDate <> "" Then
                                        TempString = TempString & " | " & TempDate
                                        AllITemsTagExist = True
                                    End If
                                ElseIf Counter = 4 Then
                                    If TempGenre <> "" Then
                                        TempString = TempString & " | " & TempGenre
                                        AllITemsTagExist = True
                                    End If
                                ElseIf Counter = 5 Then
                                    If TempComment <> "" Then
                                        TempString = TempString & " | " & TempComment
                                        AllITemsTagExist = True
                                    End If
                                End If
                                If Not AllITemsTagExist Then
                                    TempString = TempString & " | " & AudioDurationSplit(Counter)
                                End If
                            End If
                        Else
                            TempString = TempString & " | "
                        End If
                    Next
                    AudioList.Nodes(TrackNo).Nodes(1).Text = TempString
                    AudioList.Nodes(TrackNo).Nodes(1).ForeColor = Color.DarkBlue
                End If

TerminateChapterProcessing:
                ' Both modes and both outcomes meet here, and the reader is closed before any
                ' dialog or split work follows.
                sr.Close()
                ' On any failed check, every entry added so far is removed, so a partly read file
                ' never leaves partial entries. The header then gains two empty fields unless it
                ' already splits into eight.
                If BreakOutLoop Then
                    'there was an error in cue file. 
                    'first delete any existing chapters from DestinationList
                    If AudioList.Nodes(TrackNo).Nodes(1).Nodes.Count <> 0 Then
                        'clear any existing chapters or cue entries
                        Do Until AudioList.Nodes(TrackNo).Nodes(1).Nodes.Count = 0
                            AudioList.Nodes(TrackNo).Nodes(1).Nodes(0).Remove()
                        Loop
                    End If
                    If UBound(AudioDurationSplit) <> 7 Then
                        AudioList.Nodes(TrackNo).Nodes(1).Text = AudioList.Nodes(TrackNo).Nodes(1).Text & " |  | "
                    End If
                End If

                'if not breakoutloop i.e. good chapters or cue , add them to the destination list
                If Not BreakOutLoop Then
                    'remove the entries with a 0 duration
                    Counter = 1
                    ' First pruning pass. Each entry's span is TimeCalc with "-" of the next
                    ' entry's start and its own, or, for the last entry, of the total time in
                    ' header field 0 and its own. An entry whose span is 00:00:00.000 is removed
                    ' and Counter is not advanced, so the entry that slid into its place is
                    ' checked next; EntryCount is re-read after each removal.
                    EntryCount = AudioList.Nodes(TrackNo).Nodes(1).Nodes.Count
                    CountEntryDeleted = 0
                    Do While Counter <= EntryCount
                        ReadLine = Split(AudioList.Nodes(TrackNo).Nodes(1).Nodes(Counter - 1).Text, " | ")
                        If Counter = EntryCount Then
                            CueDurationTime = TimeCalc(AudioDurationSplit(0), ReadLine(0), "-")
                        Else
                            TrimSplit = Split(AudioList.Nodes(TrackNo).Nodes(1).Nodes(Counter).Text, " | ")
                            CueDurationTime = TimeCalc(TrimSplit(0), ReadLine(0), "-")
                        End If
                        If CueDurationTime = "00:00:00.000" Then
                            AudioList.Nodes(TrackNo).Nodes(1).Nodes(Counter - 1).Remove()
                            EntryCount = AudioList.Nodes(TrackNo).Nodes(1).Nodes.Count
                            CountEntryDeleted = CountEntryDeleted + 1
                        Else
                            Counter = Counter + 1
                        End If
                    Loop
                    If CountEntryDeleted <> 0 Then
                        If CountEntryDeleted = 1 Then
                            MsgBox(CountEntryDeleted & " CUE entry deleted with a 0 duration.", MsgBoxStyle.Information, "Warning")
                        Else
                            MsgBox(CountEntryDeleted & " CUE entries deleted with a 0 duration.", MsgBoxStyle.Information, "Warning")
                        End If
                    End If

                    'begin further processing by adding the durations to the entries
                    Counter = 1
                    EntryCount = AudioList.Nodes(TrackNo).Nodes(1).Nodes.Count
                    ' This second pass computes spans again. If TimeCalc of the total time and the
                    ' next entry's start gives zero, the current entry is measured to the end of
                    ' the file instead, Overflow is set, and the loop stops after it with Counter
                    ' on the first entry to discard.
                    Do While Counter <= EntryCount And Not Overflow
                        ReadLine = Split(AudioList.Nodes(TrackNo).Nodes(1).Nodes(Counter - 1).Text, " | ")
                        If Counter = EntryCount Then
                            CueDurationTime = TimeCalc(AudioDurationSplit(0), ReadLine(0), "-")
                        Else
                            TrimSplit = Split(AudioList.Nodes(TrackNo).Nodes(1).Nodes(Counter).Text, " | ")
                            CueDurationTime = TimeCalc(TrimSplit(0), ReadLine(0), "-")
                            TempCueDurationTime = TimeCalc(AudioDurationSplit(0), TrimSplit(0), "-")
                            If TempCueDurationTime = "00:00:00.000" Then
                                CueDurationTime = TimeCalc(AudioDurationSplit(0), ReadLine(0), "-")
                                Overflow = True
                            End If
                        End If
                        ' When not splitting, field 0 of each entry is overwritten with its span,
                        ' so from here on these entries hold durations rather than start times;
                        ' the other fields keep their order.
                        If Not bSplitInFiles Then
                            TempString = CueDurationTime
                            For CountEntryDeleted = 1 To UBound(ReadLine)
                                TempString = TempString & " | " & ReadLine(CountEntryDeleted)
                            Next
                            AudioList.Nodes(TrackNo).Nodes(1).Nodes(Counter - 1).Text = TempString
                            AudioList.Nodes(TrackNo).Nodes(1).Nodes(Counter - 1).ForeColor = Color.DarkBlue
                        End If
                        Counter = Counter + 1
                    Loop

                    'treat the end of book outliers here. Remove the entries beyond the duration of the audio file
                    If Overflow Then
                        ' Removal always takes index Counter - 1 because each Remove shifts later
                        ' entries down. With 10 entries and Overflow found while handling entry 7,
                        ' Counter is 8, and entries 8, 9 and 10 go: 10 - 8 + 1 = 3.
                        For CountEntryDeleted = Counter To EntryCount
                            AudioList.Nodes(TrackNo).Nodes(1).Nodes(Counter - 1).Remove()
                        Next
                        CountEntryDeleted = EntryCount - Counter + 1
                        If CountEntryDeleted = 1 Then
                            MsgBox(EntryCount - Counter + 1 & " CUE entry deleted beyond the duration of the audio file.", MsgBoxStyle.Information, "Warning")
                        Else
                            MsgBox(EntryCount - Counter + 1 & " CUE entries deleted beyond the duration of the audio file.", MsgBoxStyle.Information, "Warning")
                        End If
                    End If

                    ' TempIndex collects one span per entry, separated by new lines. Without
                    ' splitting, field 0 already holds the span from the pass above; with
                    ' splitting it still holds start times, so the span is recomputed the same
                    ' way. UpdateTags runs first, and CreateCUEFile then receives the shared
                    ' glbTag values together with this list.
                    If bReTag Then 'update id3 tags to reflect the chapters
                        UpdateTags(TrackNo)
                        For Counter = 1 To AudioList.Nodes(TrackNo).Nodes(1).Nodes.Count
                            ReadLine = Split(AudioList.Nodes(TrackNo).Nodes(1).Nodes(Counter - 1).Text, " | ")
                            If Not bSplitInFiles Then
                                TempIndex = TempIndex & ReadLine(0) & vbNewLine
                            Else
                                If Counter = AudioList.Nodes(TrackNo).Nodes(1).Nodes.Count Then
                                    CueDurationTime = TimeCalc(AudioDurationSplit(0), ReadLine(0), "-")
                                Else
                                    TrimSplit = Split(AudioList.Nodes(TrackNo).Nodes(1).Nodes(Counter).Text, " | ")
                                    CueDurationTime = TimeCalc(TrimSplit(0), ReadLine(0), "-")
                                End If
                                TempIndex = TempIndex & CueDurationTime & vbNewLine
                            End If
                        Next
                        CreateCUEFile(glbTagCUEFile, _
                                      AudioList.Nodes(TrackNo).Text, _
                                      glbTagArtist, glbTagAlbum, _
                                      glbTagDate, glbTagGenre, _
                                      glbTagComment, glbTagTracks, _
                                      TempIndex, False)
                    End If

                    If Not bSplitInFiles Then 'reTag applies for chapters only
                        'tag chapters in flac if not from the main panel or if export to flac is chosen from the main panel
                        If ((Not bFromMainPanel) Or (bFromMainPanel And bExportToFlac)) And AudioListFormat.Contains("FLAC") Then
                            glbShowProgress = False
                            glbTagFromFile = False
                            glbDisplayText = ""
                            glbNameOfCUEFile = glbTagCUEFile
                            glbNameOfCoverFile = glbTagCoverFile
                            glbNameOfFilesToBeTagged = AudioList.Nodes(TrackNo).Text
                            glbArgumentString = PrepareTags(TrackNo, bSplitInFiles)
                            temptasklaunch = New ProgressTagFlac
                            temptasklaunch.Text = "Tagging In Progress..."
                            temptasklaunch.Owner = Me
                            temptasklaunch.ShowDialog()
                            temptasklaunch.Dispose()
                        End If
                        AudioList.Nodes(TrackNo).ExpandAll() 'expand the audio file as now the cue list built
                    Else
                        ' With splitting chosen, entries keep their start times and the file is
                        ' handed to SplitFile, with the rename, FLAC-export and S/PDIF WAV flags
                        ' passed through.
                        SplitFile(TrackNo, False, bRenameFiles, bExportToFlac, bSPDIFWav, True)
                    End If
                End If
            Else
                ' Reached only when the file has no first line; ReturnStr is still empty, so the
                ' message shows no reason.
                BreakOutLoop = True
                sr.Close()
            End If
            ' Success refreshes the slide, the size label when glbUpdateAudioTotal is set, and the
            ' title bar; the function returns True either way.
            If BreakOutLoop Then
                MsgBox("""" & ChapterFile & """ not loaded: " & vbNewLine & ReturnStr, MsgBoxStyle.Exclamation, "Error Message")
            Else
                GenerateSlide(False)
                If glbUpdateAudioTotal Then
                    LabelSize.Text = CalcSize(False)
                End If
                UpdateTitleBar(True, False)
            End If
            Return True
        Catch ex As Exception
            ' Any exception, including one from opening the file, closes the reader if it was
            ' created, sets the result to False and shows the exception message. Entries already
            ' removed or added are not restored.
            If sr IsNot Nothing Then sr.Close()
            ProcessCueSplit = False
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Message")
        End Try
    End Function
End Class

' Stands in for BatchMux.exe and MuxMan.exe (Muxing folder, MuxMan.Palette.txt beside them): a DVD-Video VIDEO_TS from
' the batch file the program writes (Encoding\MuxManBatch.txt), with ffmpeg (MPEG-2 PS, slides, LPCM), spumux
' (subtitles) and dvdauthor:
'   BatchMux -arglist "MuxManBatch.txt"      (MuxMan takes the same, or the batch lines as its arguments)
' Batch lines understood: -d <VIDEO_TS folder>, -l <log>, -vidmode PS_LB|4:3, -v <.m2v or image> / -v_N <image>,
' -vduration[_N] <hh:mm:ss:ff|DEFAULT>, -a1 / -a1_N <audio, joined in order: WAV becomes LPCM, AC3/DTS/MP2 kept>,
' -a1lang, -s1 <Scenarist .sst with its .bmp images>, -s1lang, -chapfr <frame numbers of the chapters>;
' -muxman, -mxp, -palette, -a1ext, -s1ext, -s1dmode, -cellfr, -progfr are taken and not needed.
' As BatchMux, it prints nothing on stderr when it worked (the program treats any text there as the error), and the
' log (-l) has the word "error" only when something failed (CheckSubError looks for it).
Module DvdAuthoringStandIn

    Private ReadOnly lstLog As New List(Of String)

    Public Function MuxMan(ByVal args As List(Of String)) As Integer
        Return BatchMux(args)
    End Function

    Public Function BatchMux(ByVal args As List(Of String)) As Integer
        Dim lstItems As New List(Of KeyValuePair(Of String, String))
        Dim iList As Integer = args.FindIndex(Function(a) a.ToLowerInvariant() = "-arglist")
        If iList >= 0 And iList < args.Count - 1 Then
            For Each strLine As String In File.ReadAllLines(FixPath(args(iList + 1)), Latin1)
                Dim m As Match = Regex.Match(strLine.Trim(), "^(-\S+)\s*(.*)$")
                If m.Success Then lstItems.Add(New KeyValuePair(Of String, String)(m.Groups(1).Value.ToLowerInvariant(), m.Groups(2).Value.Trim().Trim(""""c)))
            Next
        Else
            For i As Integer = 0 To args.Count - 2 Step 2
                lstItems.Add(New KeyValuePair(Of String, String)(args(i).ToLowerInvariant(), args(i + 1)))
            Next
        End If

        Dim strLog As String = FixPath(Item(lstItems, "-l"))
        lstLog.Add("BatchMux/MuxMan (stand-in: ffmpeg, spumux, dvdauthor) " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        Dim strError As String
        Try
            strError = AuthorDvd(lstItems)
        Catch ex As Exception
            strError = ex.Message
        End Try
        If strError <> "" Then
            lstLog.Add("Error: " & strError)
            Console.Error.WriteLine("Error: " & strError)
        Else
            lstLog.Add("Muxing completed.")
        End If
        If strLog <> "" Then File.WriteAllText(strLog, String.Join(vbCrLf, lstLog) & vbCrLf, Latin1)
        Return If(strError = "", 0, 1)
    End Function

    Private Function Item(ByVal lstItems As List(Of KeyValuePair(Of String, String)), ByVal strKey As String) As String
        Return lstItems.Where(Function(kv) kv.Key = strKey).Select(Function(kv) kv.Value).LastOrDefault()
    End Function

    ' Items "-key", "-key_2", "-key_3"... in the order of the file.
    Private Function Series(ByVal lstItems As List(Of KeyValuePair(Of String, String)), ByVal strKey As String) As List(Of KeyValuePair(Of String, String))
        Return lstItems.Where(Function(kv) kv.Key = strKey Or Regex.IsMatch(kv.Key, "^" & Regex.Escape(strKey) & "_\d+$")).ToList()
    End Function

    ' "hh:mm:ss:ff" at the (rounded) frame rate to seconds
    Private Function TimecodeSeconds(ByVal strTime As String, ByVal dFps As Double) As Double
        Dim strParts() As String = strTime.Split(":"c)
        If strParts.Length <> 4 Then Return -1
        Return ((Val(strParts(0)) * 3600 + Val(strParts(1)) * 60 + Val(strParts(2))) * Math.Round(dFps) + Val(strParts(3))) / dFps
    End Function

    ' "" when the VIDEO_TS was made, else the error text.
    Private Function AuthorDvd(ByVal lstItems As List(Of KeyValuePair(Of String, String))) As String
        Dim strOut As String = FixPath(If(Item(lstItems, "-d"), ""))
        If strOut = "" Then Return "no output folder (-d) given"
        Dim strWork As String = strOut.TrimEnd("/"c) & ".stand-in"
        If Directory.Exists(strWork) Then Directory.Delete(strWork, True)
        Directory.CreateDirectory(strWork)
        Dim lstErrors As New List(Of String)

        ' Audio: the files of -a1, -a1_2, ... joined
        Dim lstAudio As List(Of String) = Series(lstItems, "-a1").Select(Function(kv) FixPath(kv.Value)).ToList()
        If lstAudio.Count = 0 Then Return "no audio (-a1) given"
        Dim dAudio As Double = 0
        Dim strCodec As String = ""
        Dim iRate As Integer = 48000
        For Each strFile As String In lstAudio
            Dim info As MediaProbe = Probe(strFile)
            If info Is Nothing OrElse info.Audio().Count = 0 Then Return "audio file """ & strFile & """ can't be read"
            dAudio += info.Duration
            strCodec = Value(info.Audio()(0), "codec_name")
            iRate = CInt(Num(info.Audio()(0), "sample_rate"))
            lstLog.Add("Audio: """ & strFile & """, " & strCodec & ", " & HMS(info.Duration))
        Next
        Dim strList As String = Path.Combine(strWork, "audio.txt")
        File.WriteAllLines(strList, lstAudio.Select(Function(f) "file '" & Path.GetFullPath(f).Replace("'", "'\''") & "'"))

        ' Video: an MPEG-2 stream as it is, or the images for their durations (DEFAULT = up to the end of the audio)
        Dim lstVideo As List(Of KeyValuePair(Of String, String)) = Series(lstItems, "-v")
        If lstVideo.Count = 0 Then Return "no video (-v) given"
        Dim strVideo As String = FixPath(lstVideo(0).Value)
        Dim dFps As Double = 25
        Dim bNTSC As Boolean = False
        Dim strAspect As String = If(Item(lstItems, "-vidmode") = "4:3", "4:3", "16:9")
        If Not strVideo.ToLowerInvariant().EndsWith(".m2v") And Not strVideo.ToLowerInvariant().EndsWith(".mpv") Then
            Dim lstDurations As List(Of KeyValuePair(Of String, String)) = Series(lstItems, "-vduration")
            Dim imgInfo As MediaProbe = Probe(strVideo)
            bNTSC = imgInfo IsNot Nothing AndAlso Num(imgInfo.Streams(0), "height") = 480
            dFps = If(bNTSC, 30000 / 1001, 25)
            Dim lstArgs As New List(Of String)
            Dim strFilter As String = ""
            Dim iFramesSoFar As Integer = 0
            For i As Integer = 0 To lstVideo.Count - 1
                Dim strDuration As String = If(i < lstDurations.Count, lstDurations(i).Value, "DEFAULT")
                Dim dSeconds As Double = TimecodeSeconds(strDuration, dFps)
                Dim iFrames As Integer = If(dSeconds >= 0, CInt(Math.Round(dSeconds * dFps)), CInt(Math.Ceiling(dAudio * dFps)) - iFramesSoFar)
                iFrames = Math.Max(1, iFrames)
                iFramesSoFar += iFrames
                lstArgs.AddRange({"-loop", "1", "-framerate", If(bNTSC, "30000/1001", "25"), "-i", FixPath(lstVideo(i).Value)})
                strFilter &= "[" & i & ":v]scale=720:" & If(bNTSC, "480", "576") & ",setsar=1,trim=end_frame=" & iFrames & ",setpts=PTS-STARTPTS[v" & i & "];"
            Next
            strFilter &= String.Concat(Enumerable.Range(0, lstVideo.Count).Select(Function(k) "[v" & k & "]")) & "concat=n=" & lstVideo.Count & ":v=1:a=0,format=yuv420p[out]"
            strVideo = Path.Combine(strWork, "video.m2v")
            lstArgs.AddRange({"-filter_complex", strFilter, "-map", "[out]", "-c:v", "mpeg2video", "-b:v", "5000k", "-maxrate", "8000k",
                              "-bufsize", "1835k", "-g", If(bNTSC, "18", "15"), "-bf", "2", "-aspect", strAspect, "-f", "mpeg2video", strVideo})
            If Ffmpeg(lstArgs, 0, Nothing, lstErrors) <> 0 Then Return "video of the images not made: " & String.Join(" ", lstErrors)
            lstLog.Add("Video: " & lstVideo.Count & " image(s), " & iFramesSoFar & " frames")
        Else
            Dim vidInfo As MediaProbe = Probe(strVideo)
            If vidInfo Is Nothing Then Return "video file """ & strVideo & """ can't be read"
            bNTSC = Num(vidInfo.Streams(0), "height") = 480
            dFps = If(bNTSC, 30000 / 1001, 25)
            If Value(vidInfo.Streams(0), "display_aspect_ratio") = "4:3" Then strAspect = "4:3"
            lstLog.Add("Video: """ & strVideo & """")
        End If

        ' The title: video + joined audio in a DVD program stream
        Dim strTitle As String = Path.Combine(strWork, "title.mpg")
        ' (a raw MPEG-2 stream has no time stamps: without them ffmpeg writes one NAV pack, dvdauthor one VOBU, no chapters)
        Dim lstMux As New List(Of String) From {"-fflags", "+genpts", "-i", strVideo, "-f", "concat", "-safe", "0", "-i", strList, "-map", "0:v", "-map", "1:a", "-c:v", "copy"}
        If {"ac3", "dts", "mp2"}.Contains(strCodec) Then
            lstMux.AddRange({"-c:a", "copy"})
        Else
            lstMux.AddRange({"-c:a", "pcm_dvd", "-ar", If(iRate = 96000, "96000", "48000")})
        End If
        lstMux.AddRange({"-f", "dvd", strTitle})
        If Ffmpeg(lstMux, dAudio, Nothing, lstErrors) <> 0 Then Return "program stream not made: " & String.Join(" ", lstErrors)

        ' Subtitles from the Scenarist file
        Dim strSst As String = Item(lstItems, "-s1")
        If strSst IsNot Nothing Then
            Dim strSubError As String = Subtitles(FixPath(strSst), strWork, strTitle, dFps, bNTSC)
            If strSubError <> "" Then Return strSubError
        End If

        ' Chapters at the frames of -chapfr
        Dim lstChapters As New List(Of String) From {"0"}
        Dim strChapterFile As String = Item(lstItems, "-chapfr")
        If strChapterFile IsNot Nothing AndAlso File.Exists(FixPath(strChapterFile)) Then
            For Each strLine As String In File.ReadAllLines(FixPath(strChapterFile))
                Dim dSeconds As Double = Val(strLine) / dFps
                If dSeconds > 0.5 And dSeconds < dAudio - 0.5 Then lstChapters.Add(dSeconds.ToString("0.000", Globalization.CultureInfo.InvariantCulture))
            Next
        End If

        Dim strXml As String = Path.Combine(strWork, "dvd.xml")
        File.WriteAllText(strXml,
            "<dvdauthor dest=""" & Security.SecurityElement.Escape(Path.Combine(strWork, "DVD")) & """>" & vbLf &
            " <vmgm />" & vbLf & " <titleset>" & vbLf & "  <titles>" & vbLf &
            "   <video format=""" & If(bNTSC, "ntsc", "pal") & """ aspect=""" & strAspect & """" & If(strAspect = "16:9", " widescreen=""nopanscan""", "") & " />" & vbLf &
            "   <audio lang=""" & If(Item(lstItems, "-a1lang"), "en") & """ />" & vbLf &
            If(strSst IsNot Nothing, "   <subpicture lang=""" & If(Item(lstItems, "-s1lang"), "en") & """ />" & vbLf, "") &
            "   <pgc>" & vbLf & "    <vob file=""" & Security.SecurityElement.Escape(strTitle) & """ chapters=""" & String.Join(",", lstChapters) & """ />" & vbLf &
            "   </pgc>" & vbLf & "  </titles>" & vbLf & " </titleset>" & vbLf & "</dvdauthor>" & vbLf)
        Dim lstAuthor As New List(Of String)
        If RunCapture("sh", {"-c", "VIDEO_FORMAT=" & If(bNTSC, "NTSC", "PAL") & " dvdauthor -x ""$1""", "dvdauthor", strXml}, Sub(l) lstAuthor.Add(l), Sub(l) lstAuthor.Add(l)) <> 0 Then
            Return "dvdauthor failed: " & String.Join(" ", lstAuthor.Where(Function(l) l.StartsWith("ERR")))
        End If
        lstLog.Add("Chapters: " & lstChapters.Count)

        Directory.CreateDirectory(strOut)
        For Each strFile As String In Directory.GetFiles(Path.Combine(strWork, "DVD", "VIDEO_TS"))
            Dim strTarget As String = Path.Combine(strOut, Path.GetFileName(strFile))
            If File.Exists(strTarget) Then File.Delete(strTarget)
            File.Move(strFile, strTarget)
            lstLog.Add("Written: " & strTarget)
        Next
        Directory.Delete(strWork, True)
        Return ""
    End Function

    ' Scenarist subtitles (SP_NUMBER, START, END, FILE_NAME lines; Directory, BG colour of the header) muxed in with spumux;
    ' the images get the four colours of the header, the BG colour transparent.
    Private Function Subtitles(ByVal strSst As String, ByVal strWork As String, ByVal strTitle As String, ByVal dFps As Double, ByVal bNTSC As Boolean) As String
        Dim strDirectory As String = Path.GetDirectoryName(Path.GetFullPath(strSst))
        Dim lstColours As New Dictionary(Of String, Integer())
        Dim lstSpu As New List(Of String)
        Dim lstErrors As New List(Of String)
        For Each strLine As String In File.ReadAllLines(strSst, Latin1)
            Dim strParts() As String = strLine.Split(ControlChars.Tab)
            If strParts.Length >= 2 AndAlso strParts(0) = "Directory" Then strDirectory = FixPath(strParts(1).Trim())
            If strParts.Length >= 2 AndAlso {"BG", "PA", "E1", "E2"}.Contains(strParts(0)) Then
                lstColours(strParts(0)) = Regex.Matches(strParts(1), "\d+").Cast(Of Match)().Take(3).Select(Function(m) CInt(m.Value)).ToArray()
            End If
            If strParts.Length >= 4 AndAlso Regex.IsMatch(strParts(0), "^\d+$") Then
                Dim strImage As String = Path.Combine(strDirectory, FixPath(strParts(3).Trim()))
                Dim strPng As String = Path.Combine(strWork, "sub" & strParts(0) & ".png")
                lstSpu.Add("   <spu start=""" & TimecodeSeconds(strParts(1), dFps).ToString("0.00", Globalization.CultureInfo.InvariantCulture) &
                           """ end=""" & TimecodeSeconds(strParts(2), dFps).ToString("0.00", Globalization.CultureInfo.InvariantCulture) &
                           """ image=""" & Security.SecurityElement.Escape(strPng) & """ transparent=""" & HexColour(lstColours, "BG") & """ force=""yes"" />")
                lstSpu.Add(strImage & "|" & strPng)
            End If
        Next
        If lstSpu.Count = 0 Then Return ""

        ' a 16x16 palette image (paletteuse takes 256 entries) of the four colours, repeated
        Dim strPalette As String = Path.Combine(strWork, "palette.ppm")
        Using fs As New FileStream(strPalette, FileMode.Create)
            Dim bytHeader() As Byte = Encoding.ASCII.GetBytes("P6" & vbLf & "16 16" & vbLf & "255" & vbLf)
            fs.Write(bytHeader, 0, bytHeader.Length)
            For i As Integer = 0 To 255
                Dim strName As String = {"BG", "PA", "E1", "E2"}(i Mod 4)
                Dim rgb() As Integer = If(lstColours.ContainsKey(strName), lstColours(strName), {255, 255, 255})
                fs.Write(rgb.Select(Function(c) CByte(c)).ToArray(), 0, 3)
            Next
        End Using
        Dim lstXml As New List(Of String) From {"<subpictures>", " <stream>"}
        For i As Integer = 0 To lstSpu.Count - 1 Step 2
            Dim strPair() As String = lstSpu(i + 1).Split("|"c)
            If Ffmpeg({"-i", strPair(0), "-i", strPalette, "-lavfi", "scale=720:" & If(bNTSC, "480", "576") & ",paletteuse=dither=none", "-frames:v", "1", strPair(1)}, 0, Nothing, lstErrors) <> 0 Then
                Return "subtitle image """ & strPair(0) & """ can't be read: " & String.Join(" ", lstErrors)
            End If
            lstXml.Add(lstSpu(i))
        Next
        lstXml.AddRange({" </stream>", "</subpictures>"})
        Dim strXml As String = Path.Combine(strWork, "spu.xml")
        File.WriteAllLines(strXml, lstXml)
        Dim lstOutput As New List(Of String)
        Dim rc As Integer = RunCapture("sh", {"-c", "VIDEO_FORMAT=" & If(bNTSC, "NTSC", "PAL") & " spumux -s 0 ""$1"" < ""$2"" > ""$3""", "spumux", strXml, strTitle, strTitle & ".sub"},
                                       Sub(l) lstOutput.Add(l), Sub(l) lstOutput.Add(l))
        If rc <> 0 Then Return "subtitles not muxed: " & String.Join(" ", lstOutput.Where(Function(l) l.StartsWith("ERR")))
        File.Delete(strTitle)
        File.Move(strTitle & ".sub", strTitle)
        lstLog.Add("Subtitles: " & lstSpu.Count \ 2 & " picture(s)")
        Return ""
    End Function

    Private Function HexColour(ByVal lstColours As Dictionary(Of String, Integer()), ByVal strName As String) As String
        Dim rgb() As Integer = If(lstColours.ContainsKey(strName), lstColours(strName), {255, 255, 255})
        Return String.Concat(rgb.Select(Function(c) c.ToString("X2")))
    End Function

End Module

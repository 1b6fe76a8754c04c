' Stands in for qaac (user path: qaac.exe / qaac64.exe as picked in the AAC settings, and "Qaac" beside it for VB Shell),
' with ffmpeg's AAC and ALAC coders:
'   qaac --check [--log=Qaac.log]            version line (the program only needs text that does not start with ERROR)
'   qaac --formats                           the "LC 44100Hz Stereo -- 64,80,..." table ReadQaacFormats reads (CRLF lines)
'   qaac [-V n | -v n | -a n | -c n | -A] [--he] [--threading] [--artist|--album|--comment|--genre|--date|--title|
'        --track|--disk|--band "value"] [--artwork "image"] [--chapter "chapters.txt"] "input" -o "output.m4a"
'                                            AAC (TVBR -V 0..127, CVBR/ABR/CBR kbps; HE-AAC is encoded as LC) or ALAC (-A)
'   qaac -D "input.m4a" -o "output.wav"      decode
' Progress goes to stderr as "[45.2%] ..." lines, success ends with "N/N samples processed in m:ss.s".
Module QaacStandIn

    Public Function Qaac(ByVal args As List(Of String)) As Integer
        ' The --check answer is a fixed version line, written whether or not any encoder works,
        ' whereas qaac reports the CoreAudio library it actually loads and fails without one.
        If args.Contains("--check") Then
            Dim strText As String = "qaac 2.64 (stand-in: ffmpeg), CoreAudioToolbox 7.10.9.0"
            Console.Error.WriteLine(strText)
            Dim strLog As String = args.Where(Function(a) a.StartsWith("--log=")).Select(Function(a) FixPath(a.Substring(6))).FirstOrDefault()
            If strLog IsNot Nothing Then File.WriteAllText(strLog, strText & vbCrLf, Latin1)
            Return 0
        End If
        If args.Contains("--formats") Then
            Formats()
            Return 0
        End If

        Dim lstTags As New List(Of String)
        Dim lstInputs As New List(Of String)
        Dim strOutput As String = ""
        Dim strArtwork As String = ""
        Dim strChapters As String = ""
        Dim strMode As String = "V"
        Dim iValue As Integer = 91
        Dim bDecode As Boolean = False
        Dim tagNames As New Dictionary(Of String, String) From {{"--artist", "artist"}, {"--album", "album"}, {"--comment", "comment"},
            {"--genre", "genre"}, {"--date", "date"}, {"--title", "title"}, {"--track", "track"}, {"--disk", "disc"}, {"--band", "album_artist"}}
        Dim i As Integer = 0
        While i < args.Count
            Dim strArg As String = args(i)
            Dim m As Match = Regex.Match(strArg, "^-([VvacA])(\d*)$")
            If tagNames.ContainsKey(strArg) And i < args.Count - 1 Then
                lstTags.AddRange({"-metadata", tagNames(strArg) & "=" & args(i + 1)})
                i += 1
            ElseIf strArg = "--artwork" And i < args.Count - 1 Then
                strArtwork = FixPath(args(i + 1))
                i += 1
            ElseIf strArg = "--chapter" And i < args.Count - 1 Then
                strChapters = FixPath(args(i + 1))
                i += 1
            ElseIf strArg = "-o" And i < args.Count - 1 Then
                strOutput = FixPath(args(i + 1))
                i += 1
            ElseIf strArg = "-D" Or strArg = "--decode" Then
                bDecode = True
            ElseIf m.Success Then
                strMode = m.Groups(1).Value
                If m.Groups(2).Value <> "" Then
                    iValue = CInt(m.Groups(2).Value)
                ElseIf strMode <> "A" And i < args.Count - 1 Then
                    iValue = CInt(Val(args(i + 1)))
                    i += 1
                End If
            ElseIf Not strArg.StartsWith("-") Then
                lstInputs.Add(FixPath(strArg))
            End If
            i += 1
        End While
        If lstInputs.Count = 0 Then
            Console.Error.WriteLine("ERROR: no input file")
            Return 2
        End If
        ' Only the first input is encoded or decoded and any further ones are ignored, unlike
        ' qaac, which processes each input file in turn.
        Dim info As MediaProbe = Probe(lstInputs(0))
        Dim stream As Dictionary(Of String, String) = If(info Is Nothing, Nothing, info.Audio().FirstOrDefault())
        If stream Is Nothing Then
            Console.Error.WriteLine("ERROR: " & lstInputs(0) & ": Not available input file format")
            Return 2
        End If
        If strOutput = "" Then strOutput = Path.ChangeExtension(lstInputs(0), If(bDecode, ".wav", ".m4a"))

        Dim lstArgs As New List(Of String) From {"-i", lstInputs(0)}
        Dim strMetadata As String = ""
        If bDecode Then
            lstArgs.AddRange({"-map", "0:a:0", "-c:a", If(SourceBits(stream) = 16, "pcm_s16le", "pcm_s24le"), "-f", "wav", strOutput})
        Else
            Dim iChannels As Integer = CInt(Num(stream, "channels"))
            Dim iInput As Integer = 1
            Dim strCover As String = ""
            If strArtwork <> "" AndAlso File.Exists(strArtwork) Then
                lstArgs.AddRange({"-i", strArtwork})
                strCover = CStr(iInput)
                iInput += 1
            End If
            If strChapters <> "" AndAlso File.Exists(strChapters) Then
                strMetadata = ChapterMetadata(strChapters, info.Duration)
                lstArgs.AddRange({"-f", "ffmetadata", "-i", strMetadata})
                lstArgs.AddRange({"-map_chapters", CStr(iInput)})
            End If
            lstArgs.AddRange({"-map", "0:a:0"})
            If strCover <> "" Then lstArgs.AddRange({"-map", strCover & ":v", "-c:v", "copy", "-disposition:v", "attached_pic"})
            If strMode = "A" Then
                lstArgs.AddRange({"-c:a", "alac"})
            Else
                ' TVBR becomes a fixed ffmpeg bitrate here rather than a quality-driven variable
                ' rate as in qaac: -V 91 on stereo gives (48 + 91 × 2.1) × 2 / 2 = 239.1, so 239k;
                ' CVBR, ABR and CBR pass their kbps straight to -b:a.
                Dim iKbps As Integer = If(strMode = "V", CInt((48 + Math.Min(127, iValue) * 2.1) * Math.Max(1, iChannels) / 2), iValue)
                lstArgs.AddRange({"-c:a", "aac", "-b:a", iKbps & "k"})
            End If
            lstArgs.AddRange(lstTags)
            lstArgs.AddRange({"-f", "ipod", strOutput})
        End If

        Dim watch As Stopwatch = Stopwatch.StartNew()
        Dim lstErrors As New List(Of String)
        Dim dDuration As Double = info.Duration
        Dim rc As Integer = Ffmpeg(lstArgs, dDuration, Sub(iPercent) Console.Error.WriteLine("[" & iPercent & ".0%] " &
                                   TimeText(dDuration * iPercent / 100) & "/" & TimeText(dDuration)), lstErrors)
        If strMetadata <> "" Then File.Delete(strMetadata)
        If rc <> 0 Then
            lstErrors.ForEach(Sub(l) Console.Error.WriteLine("ERROR: " & l))
            Return 2
        End If
        Dim lngSamples As Long = CLng(dDuration * Num(stream, "sample_rate"))
        Console.Error.WriteLine(lngSamples & "/" & lngSamples & " samples processed in " & TimeText(watch.Elapsed.TotalSeconds))
        Return 0
    End Function

    ' "m:ss.s"
    Private Function TimeText(ByVal dSeconds As Double) As String
        Return CInt(Math.Floor(dSeconds / 60)) & ":" & (dSeconds Mod 60).ToString("00.0", Globalization.CultureInfo.InvariantCulture)
    End Function

    ' OGG style (CHAPTER01=hh:mm:ss.sss, CHAPTER01NAME=..., in any case as qaac reads them) or "hh:mm:ss.sss title" lines to an ffmetadata file.
    Private Function ChapterMetadata(ByVal strChapters As String, ByVal dDuration As Double) As String
        Dim lstStarts As New List(Of Double)
        Dim lstNames As New List(Of String)
        For Each strLine As String In File.ReadAllLines(strChapters)
            Dim ogg As Match = Regex.Match(strLine, "(?i)^CHAPTER\d+=(\d+):(\d+):(\d+(?:\.\d+)?)")
            Dim name As Match = Regex.Match(strLine, "(?i)^CHAPTER\d+NAME=(.*)$")
            Dim plain As Match = Regex.Match(strLine, "^(\d+):(\d+):(\d+(?:\.\d+)?)\s*(.*)$")
            If ogg.Success Then
                lstStarts.Add(CInt(ogg.Groups(1).Value) * 3600 + CInt(ogg.Groups(2).Value) * 60 + Val(ogg.Groups(3).Value))
                lstNames.Add("")
            ElseIf name.Success And lstNames.Count > 0 Then
                lstNames(lstNames.Count - 1) = name.Groups(1).Value
            ElseIf plain.Success Then
                lstStarts.Add(CInt(plain.Groups(1).Value) * 3600 + CInt(plain.Groups(2).Value) * 60 + Val(plain.Groups(3).Value))
                lstNames.Add(plain.Groups(4).Value)
            End If
        Next
        Dim sb As New StringBuilder(";FFMETADATA1" & vbLf)
        For k As Integer = 0 To lstStarts.Count - 1
            Dim dEnd As Double = If(k < lstStarts.Count - 1, lstStarts(k + 1), Math.Max(dDuration, lstStarts(k)))
            sb.Append("[CHAPTER]" & vbLf & "TIMEBASE=1/1000" & vbLf & "START=" & CLng(lstStarts(k) * 1000) & vbLf & "END=" & CLng(dEnd * 1000) & vbLf)
            sb.Append("title=" & Regex.Replace(lstNames(k), "([=;#\\])", "\$1") & vbLf)
        Next
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "qaac-stand-in-" & Process.GetCurrentProcess().Id & ".ffmeta")
        File.WriteAllText(strFile, sb.ToString())
        Return strFile
    End Function

    ' One line per encoder, rate and layout: "LC 48000Hz 5.1 -- 192,240,...", lines ended by CRLF as on Windows.
    Private Sub Formats()
        Dim layouts() As String = {"Mono", "Stereo", "3.0", "4.0", "5.0", "5.1", "6.1", "7.1"}
        Dim channels() As Integer = {1, 2, 3, 4, 5, 6, 7, 8}
        Dim perChannel() As Integer = {16, 24, 32, 40, 48, 56, 64, 80, 96, 112, 128, 160}
        Dim stdout As Stream = Console.OpenStandardOutput()
        For Each strType As String In {"LC", "HE"}
            For Each iRate As Integer In {8000, 11025, 12000, 16000, 22050, 24000, 32000, 44100, 48000}
                If strType = "HE" And iRate < 32000 Then Continue For
                For k As Integer = 0 To layouts.Length - 1
                    ' The lists come from one rule, not from the encoder as in qaac: LC allows
                    ' per-channel steps up to max(48, rate × 6 / 1000), so 44100 Hz stereo gets
                    ' all twelve steps, 32 to 320; HE stops at 48.
                    Dim iMax As Integer = If(strType = "HE", 48, Math.Max(48, iRate * 6 \ 1000))
                    Dim iCh As Integer = channels(k)
                    Dim lstRates As List(Of String) = perChannel.Where(Function(b) b <= iMax).Select(Function(b) CStr(b * iCh)).ToList()
                    Dim bytLine() As Byte = Encoding.ASCII.GetBytes(strType & " " & iRate & "Hz " & layouts(k) & " -- " & String.Join(",", lstRates) & vbCrLf)
                    stdout.Write(bytLine, 0, bytLine.Length)
                Next
            Next
        Next
        stdout.Flush()
    End Sub

End Module

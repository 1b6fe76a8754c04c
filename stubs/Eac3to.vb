' Stands in for eac3to.exe / eac3to (Eac3to folder), with ffmpeg and ffprobe doing the work:
'   eac3to "source"                       analysis: the stream list (MKV/M2TS/VOB: "N: codec, ..." lines) -> stdout, log.txt
'   eac3to "folder|x.mpls" [N)]           Blu-ray/DVD titles ("N) ..." lines), or the tracks of title N (see the region below)
'   eac3to "a.VOB+b.VOB" ...              files joined
'   eac3to "source" [N)] [N:]"target" [N: "target2"] [options]
'       target by extension: .wav .w64 .pcm/.raw (decoded PCM), .wavs (one mono WAV per channel, "Writing WAVs..." and
'       "Creating file "..."" lines), .flac, .ac3, .eac3, .dts, .m4a/.aac, or the stream copied as it is (.ac3 .dts
'       .dtshd .thd .mlp .flac .m2v .h264 ...) when the target has the source's format and nothing is to be changed;
'   options: -progressnumbers ("analyze: N%" / "process: N%" lines), -resampletoNNNNN, -down16/-down24, -down6,
'       -downStereo, -downDpl, -core (DTS core), -simple (plain WAV header), -NNN (AC3/DTS kbps), -libav/-arcsoft/-dcadec
'       (all decode with ffmpeg), -r8brain, -0,1,4,5,2,3 (ignored: ffmpeg already gives the channels in WAV order).
'   Every run writes log.txt beside the stand-in (the console text without progress lines, Windows line ends, Latin-1),
'   and a conversion also "<target> - Log.txt" beside the target; a conversion that worked ends with
'   "eac3to processing took N seconds." and "Done." (an analysis ends with its last stream line, as the list parsers expect).
Module Eac3toStandIn

    Private ReadOnly lstLog As New List(Of String)
    Private bProgressNumbers As Boolean

    Private Sub Say(ByVal strLine As String)
        Console.WriteLine(strLine)
        lstLog.Add(strLine)
    End Sub

    Private Sub SayError(ByVal strMessage As String)
        Say("<ERROR>" & strMessage & "</ERROR>")
    End Sub

    Private Sub ShowProgress(ByVal strKind As String, ByVal iPercent As Integer)
        If bProgressNumbers Then Console.WriteLine(strKind & ": " & iPercent & "%")
    End Sub

    Public Function Eac3to(ByVal args As List(Of String)) As Integer
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Dim lstOptions As List(Of String) = args.Where(Function(a) a.StartsWith("-")).Select(Function(a) a.ToLowerInvariant()).ToList()
        Dim lstItems As List(Of String) = args.Where(Function(a) Not a.StartsWith("-")).ToList()
        Dim lstTargets As New List(Of KeyValuePair(Of Integer, String))
        Dim strTitle As String = ""
        Dim rc As Integer

        bProgressNumbers = lstOptions.Contains("-progressnumbers")
        Say("eac3to v3.34 (stand-in: ffmpeg)")
        Say("command line: eac3to " & String.Join(" ", args.Select(Function(a) If(a.Contains(" "), """" & a & """", a))))
        Say(New String("-"c, 78))

        ' "N)" title, "N:" track (alone, or glued to its target), target
        For i As Integer = 1 To lstItems.Count - 1
            Dim m As Match = Regex.Match(lstItems(i), "^(\d+):(.*)$")
            If Regex.IsMatch(lstItems(i), "^\d+\)$") Then
                strTitle = lstItems(i)
            ElseIf m.Success Then
                If m.Groups(2).Value = "" And i < lstItems.Count - 1 Then
                    i += 1
                    lstTargets.Add(New KeyValuePair(Of Integer, String)(CInt(m.Groups(1).Value), lstItems(i)))
                Else
                    lstTargets.Add(New KeyValuePair(Of Integer, String)(CInt(m.Groups(1).Value), m.Groups(2).Value))
                End If
            Else
                lstTargets.Add(New KeyValuePair(Of Integer, String)(0, lstItems(i)))
            End If
        Next

        If lstItems.Count = 0 Then
            SayError("No source file given.")
            rc = 1
        Else
            Dim strSource As String = FixPath(lstItems(0))
            If Directory.Exists(strSource) Or strSource.ToLowerInvariant().EndsWith(".mpls") Then
                rc = DiscFolder(strSource, strTitle, lstTargets, lstOptions)
            Else
                rc = SourceFile(strSource, lstTargets, lstOptions)
            End If
        End If

        If rc = 0 And lstTargets.Count > 0 Then
            Dim iSeconds As Integer = CInt(Math.Max(1, Math.Round(watch.Elapsed.TotalSeconds)))
            Say("eac3to processing took " & If(iSeconds >= 60, iSeconds \ 60 & If(iSeconds < 120, " minute, ", " minutes, "), "") &
                iSeconds Mod 60 & If(iSeconds Mod 60 = 1, " second.", " seconds."))
            Say("Done.")
        End If

        Dim strLog As String = String.Join(vbCrLf, lstLog) & vbCrLf
        File.WriteAllText(Path.Combine(ToolFolder, "log.txt"), strLog, Latin1)
        If lstTargets.Count > 0 Then
            Dim strTarget As String = FixPath(lstTargets(0).Value)
            Dim strBase As String = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(strTarget)), Path.GetFileNameWithoutExtension(strTarget))
            Try
                File.WriteAllText(strBase & " - Log.txt", strLog, Latin1)
            Catch ex As Exception
            End Try
        End If
        Return rc
    End Function

#Region "Analysis"
    ' A file, files joined with "+" (VOBs of a title), or a disc title; lstChapters: the chapter marks of a title, as track 1.
    Private Function SourceFile(ByVal strSource As String, ByVal lstTargets As List(Of KeyValuePair(Of Integer, String)), ByVal lstOptions As List(Of String),
                                Optional ByVal lstChapters As List(Of Double) = Nothing) As Integer
        If Not File.Exists(strSource) And strSource.Contains("+") AndAlso strSource.Split("+"c).All(Function(f) File.Exists(f)) Then
            strSource = JoinedSource(strSource.Split("+"c).ToList())
        End If
        If Not File.Exists(strSource) And Not strSource.StartsWith("concat:") Then
            SayError("Source file """ & strSource & """ not found.")
            Return 1
        End If
        Dim info As MediaProbe = Probe(strSource)
        If info Is Nothing Then
            SayError("The format of the source file could not be detected.")
            Return 1
        End If
        Dim iOffset As Integer = If(lstChapters IsNot Nothing AndAlso lstChapters.Count > 0, 1, 0)
        ListStreams(info, Path.GetExtension(strSource).ToLowerInvariant(), If(iOffset = 1, lstChapters.Count, 0))
        If lstTargets.Count = 0 Then
            ShowProgress("analyze", 100)
            Return 0
        End If
        For Each target As KeyValuePair(Of Integer, String) In lstTargets
            Dim rc As Integer
            If iOffset = 1 And target.Key = 1 Then
                Say("Track 1 is used for destination file """ & target.Value & """.")
                Say("Writing chapters...")
                File.WriteAllText(FixPath(target.Value), String.Concat(lstChapters.Select(Function(d, i) "CHAPTER" & (i + 1).ToString("00") & "=" & ChapterTime(d) & vbCrLf &
                                                                                                  "CHAPTER" & (i + 1).ToString("00") & "NAME=Chapter " & (i + 1).ToString("00") & vbCrLf)), Latin1)
            Else
                rc = Convert(strSource, info, If(target.Key > 0, target.Key - iOffset, 0), target.Value, lstOptions)
            End If
            If rc <> 0 Then Return rc
        Next
        Return 0
    End Function

    ' The container line and, for containers with several tracks, one "N: ..." line per track (N = track order,
    ' as mkvextract numbers them plus one).
    Private Sub ListStreams(ByVal info As MediaProbe, ByVal strExtension As String, ByVal iChapters As Integer)
        Dim strFormat As String = Value(info.Format, "format_name")
        Dim strContainer As String = ""
        Select Case True
            Case strFormat.StartsWith("matroska") : strContainer = If(strExtension = ".mka", "MKA", "MKV")
            Case strFormat = "mpegts" : strContainer = If(strExtension = ".ts", "TS", "M2TS")
            Case strFormat = "mpeg" : strContainer = If(strExtension = ".vob" Or strExtension = ".evo", "EVO/VOB", "MPG")
            Case strFormat.StartsWith("mov") : strContainer = "MP4"
            Case strFormat = "ogg" : strContainer = "OGG"
        End Select
        If strContainer = "" Then
            Say(StreamText(info.Streams(0), info.Duration))
            If Value(info.Streams(0), "profile") = "DTS-HD MA" Or Value(info.Streams(0), "profile") = "DTS-HD HRA" Then Say("   " & CoreText(info.Streams(0)))
            Return
        End If
        Dim strCounts As String = ""
        For Each kind As String In {"video", "audio", "subtitle"}
            Dim iCount As Integer = info.Streams.Where(Function(s) Value(s, "codec_type") = kind).Count()
            If iCount > 0 Then strCounts &= ", " & iCount & " " & kind & If(iCount = 1, " track", " tracks")
        Next
        Say(strContainer & strCounts & ", " & HMS(info.Duration))
        If iChapters > 0 Then Say("1: Chapters, " & iChapters & " chapters")
        For i As Integer = 0 To info.Streams.Count - 1
            Say((i + 1 + If(iChapters > 0, 1, 0)) & ": " & StreamText(info.Streams(i), 0))
            If Value(info.Streams(i), "profile") = "DTS-HD MA" Or Value(info.Streams(i), "profile") = "DTS-HD HRA" Then Say("   " & CoreText(info.Streams(i)))
        Next
    End Sub

    Private Function CodecText(ByVal stream As Dictionary(Of String, String)) As String
        Dim strCodec As String = Value(stream, "codec_name")
        Select Case True
            Case strCodec = "ac3" : Return "AC3"
            Case strCodec = "eac3" : Return "E-AC3"
            Case strCodec = "truehd" : Return "TrueHD"
            Case strCodec = "mlp" : Return "MLP"
            Case strCodec = "dts"
                Select Case Value(stream, "profile")
                    Case "DTS-HD MA" : Return "DTS Master Audio"
                    Case "DTS-HD HRA" : Return "DTS Hi-Res"
                    Case "DTS-ES" : Return "DTS-ES"
                    Case "DTS 96/24" : Return "DTS 96/24"
                    Case "DTS Express" : Return "DTS Express"
                End Select
                Return "DTS"
            Case strCodec = "pcm_dvd" : Return "LPCM"
            Case strCodec.StartsWith("pcm_") : Return "RAW/PCM"
            Case strCodec = "flac" : Return "FLAC"
            Case strCodec = "aac" : Return "AAC"
            Case strCodec = "vorbis" : Return "Vorbis"
            Case strCodec = "wavpack" : Return "WavPack"
            Case strCodec = "alac" : Return "ALAC"
            Case strCodec = "opus" : Return "Opus"
            Case strCodec = "mp2", strCodec = "mp3" : Return strCodec.ToUpperInvariant()
            Case strCodec = "h264" : Return "h264/AVC"
            Case strCodec = "hevc" : Return "h265/HEVC"
            Case strCodec = "mpeg2video" : Return "MPEG2"
            Case strCodec = "vc1" : Return "VC-1"
            Case strCodec = "subrip" : Return "Subtitle (SRT)"
            Case strCodec = "ass" : Return "Subtitle (ASS)"
            Case strCodec = "hdmv_pgs_subtitle" : Return "Subtitle (PGS)"
            Case strCodec = "dvd_subtitle" : Return "Subtitle (DVD)"
        End Select
        Return strCodec
    End Function

    Private Function LanguageText(ByVal stream As Dictionary(Of String, String)) As String
        Dim strLanguage As String = Value(stream, "language")
        Dim names As New Dictionary(Of String, String) From {{"eng", "English"}, {"ger", "German"}, {"deu", "German"},
            {"fre", "French"}, {"fra", "French"}, {"spa", "Spanish"}, {"ita", "Italian"}, {"dut", "Dutch"}, {"nld", "Dutch"},
            {"jpn", "Japanese"}}
        If strLanguage = "" Or strLanguage = "und" Then Return ""
        Return ", " & If(names.ContainsKey(strLanguage), names(strLanguage), strLanguage)
    End Function

    Private Function ChannelText(ByVal iChannels As Integer, ByVal strLayout As String) As String
        If LayoutChannels(strLayout).Contains("LFE") Then Return (iChannels - 1) & ".1 channels"
        Return iChannels & ".0 channels"
    End Function

    ' "AC3, English, 5.1 channels, 448kbps, 48kHz" / "WAV, 2.0 channels, 0:00:03, 16 bits, 1536kbps, 48kHz" /
    ' "h264/AVC, 1080p24 /1.001 (16:9)"
    Private Function StreamText(ByVal stream As Dictionary(Of String, String), ByVal dDuration As Double) As String
        Dim strType As String = Value(stream, "codec_type")
        Dim strText As String = CodecText(stream) & LanguageText(stream)
        If strType = "video" Then
            Dim strRate() As String = Value(stream, "r_frame_rate").Split("/"c)
            Dim dFps As Double = If(strRate.Length = 2 AndAlso Val(strRate(1)) <> 0, Val(strRate(0)) / Val(strRate(1)), 0)
            strText &= ", " & Value(stream, "height") & "p" & If(Math.Abs(dFps - Math.Round(dFps)) > 0.01, Math.Round(dFps) & " /1.001", CStr(Math.Round(dFps)))
            If Value(stream, "display_aspect_ratio") <> "" And Value(stream, "display_aspect_ratio") <> "0:1" Then strText &= " (" & Value(stream, "display_aspect_ratio") & ")"
            Return strText
        ElseIf strType <> "audio" Then
            Return strText
        End If
        Dim strCodec As String = Value(stream, "codec_name")
        If dDuration > 0 Then
            Select Case True
                Case strCodec.StartsWith("pcm_") : strText = "WAV" & LanguageText(stream)
            End Select
        End If
        Dim bLossless As Boolean = strCodec.StartsWith("pcm_") Or {"flac", "truehd", "mlp", "wavpack", "alac"}.Contains(strCodec) Or Value(stream, "profile") = "DTS-HD MA"
        strText &= ", " & ChannelText(CInt(Num(stream, "channels")), LayoutOf(stream))
        If dDuration > 0 Then strText &= ", " & HMS(dDuration)
        If bLossless Then strText &= ", " & SourceBits(stream) & " bits"
        If Num(stream, "bit_rate") > 0 And (Not bLossless Or strCodec.StartsWith("pcm_")) Then strText &= ", " & Math.Round(Num(stream, "bit_rate") / 1000) & "kbps"
        strText &= ", " & (Num(stream, "sample_rate") / 1000).ToString(Globalization.CultureInfo.InvariantCulture) & "kHz"
        Return strText
    End Function

    Private Function CoreText(ByVal stream As Dictionary(Of String, String)) As String
        Return "(core: DTS, " & ChannelText(CInt(Num(stream, "channels")), LayoutOf(stream)) & ", 1509kbps, " &
            (Num(stream, "sample_rate") / 1000).ToString(Globalization.CultureInfo.InvariantCulture) & "kHz)"
    End Function
#End Region

#Region "Conversion"
    ' The raw formats a stream is copied to, by target extension.
    Private ReadOnly CopyFormats As New Dictionary(Of String, String()) From {
        {".ac3", {"ac3", "ac3"}}, {".eac3", {"eac3", "eac3"}}, {".ec3", {"eac3", "eac3"}}, {".dts", {"dts", "dts"}},
        {".dtshd", {"dts", "dts"}}, {".thd", {"truehd", "truehd"}}, {".thd+ac3", {"truehd", "truehd"}}, {".mlp", {"mlp", "mlp"}},
        {".flac", {"flac", "flac"}}, {".m2v", {"mpeg2video", "mpeg2video"}}, {".h264", {"h264", "h264"}}, {".264", {"h264", "h264"}},
        {".vc1", {"vc1", "vc1"}}, {".aac", {"aac", "adts"}}, {".m4a", {"aac", "ipod"}}, {".mp2", {"mp2", "mp2"}}, {".mp3", {"mp3", "mp3"}},
        {".srt", {"subrip", "srt"}}, {".sup", {"hdmv_pgs_subtitle", "sup"}}}

    Private Function Convert(ByVal strSource As String, ByVal info As MediaProbe, ByVal iTrack As Integer, ByVal strTargetAsGiven As String, ByVal lstOptions As List(Of String)) As Integer
        Dim stream As Dictionary(Of String, String)
        If iTrack > 0 Then
            If iTrack > info.Streams.Count Then
                SayError("The source file has no track " & iTrack & ".")
                Return 1
            End If
            stream = info.Streams(iTrack - 1)
        Else
            stream = If(info.Audio().FirstOrDefault(), info.Streams(0))
        End If

        Dim strTarget As String = FixPath(strTargetAsGiven)
        ' A ".thd+ac3" target gets only the TrueHD stream here, copied with ffmpeg's truehd muxer,
        ' whereas eac3to itself also writes AC3 frames into such a file.
        Dim strExtension As String = If(strTarget.ToLowerInvariant().EndsWith(".thd+ac3"), ".thd+ac3", Path.GetExtension(strTarget).ToLowerInvariant())
        Dim strCodec As String = Value(stream, "codec_name")
        Dim iRate As Integer = CInt(Num(stream, "sample_rate"))
        Dim strLayout As String = LayoutOf(stream)
        Dim iBits As Integer = SourceBits(stream)
        Dim lstFilters As New List(Of String)
        Dim lstInput As New List(Of String)
        Dim iKbps As Integer = 0
        Dim bCore As Boolean = lstOptions.Contains("-core")

        For Each strOption As String In lstOptions
            If strOption.StartsWith("-resampleto") Then
                iRate = CInt(Val(strOption.Substring(11)))
                lstFilters.Add("aresample=" & iRate)
            ElseIf strOption = "-down16" Then
                iBits = 16
            ElseIf strOption = "-down24" Then
                iBits = Math.Min(iBits, 24)
            ElseIf strOption = "-down6" And LayoutChannels(strLayout).Length > 6 Then
                strLayout = "5.1(side)"
            ElseIf strOption = "-downstereo" And LayoutChannels(strLayout).Length > 2 Then
                strLayout = "stereo"
            ElseIf strOption = "-downdpl" And LayoutChannels(strLayout).Length > 2 Then
                lstFilters.Add("aresample=matrix_encoding=dplii")
                strLayout = "stereo"
            ElseIf Regex.IsMatch(strOption, "^-\d{2,4}$") Then
                iKbps = CInt(strOption.Substring(1))
            End If
        Next
        If strLayout <> LayoutOf(stream) Then lstFilters.Add("aformat=channel_layouts=" & strLayout)
        Dim bChanged As Boolean = lstFilters.Count > 0 Or lstOptions.Contains("-down16")

        Say("Track " & If(iTrack > 0, iTrack, info.Streams.IndexOf(stream) + 1) & " is used for destination file """ & strTargetAsGiven & """.")

        ' Copy the stream as it is
        If CopyFormats.ContainsKey(strExtension) AndAlso CopyFormats(strExtension)(0) = strCodec AndAlso Not bChanged Then
            Dim lstArgs As New List(Of String) From {"-i", strSource, "-map", "0:" & Value(stream, "index"), "-c", "copy"}
            If bCore And strCodec = "dts" Then lstArgs.AddRange({"-bsf:a", "dca_core"})
            If bCore And strCodec = "truehd" Then lstArgs.AddRange({"-bsf:a", "truehd_core"})
            lstArgs.AddRange({"-f", CopyFormats(strExtension)(1), strTarget})
            Say("Extracting " & CodecText(stream) & If(bCore, " core", "") & "...")
            Say("Creating file """ & strTargetAsGiven & """...")
            Return RunFfmpeg(lstArgs, info.Duration)
        End If

        If Value(stream, "codec_type") <> "audio" Then
            SayError("This track can't be converted to the destination format.")
            Return 1
        End If
        If bCore And strCodec = "dts" Then lstInput.AddRange({"-core_only", "1"})
        If strCodec = "dts" Or strCodec = "ac3" Or strCodec = "eac3" Or strCodec = "aac" Or strCodec = "truehd" Or strCodec = "mlp" Then
            Say("Decoding with libav/ffmpeg...")
        Else
            Say("Reading " & CodecText(stream) & "...")
        End If
        ' The line names SSRC, but the rate change is always done by the ffmpeg aresample filter
        ' added for -resampleto, and -r8brain does not change it.
        If lstOptions.Any(Function(o) o.StartsWith("-resampleto")) Then Say("Resampling audio with SSRC...")

        Dim lstCommon As New List(Of String)(lstInput)
        lstCommon.AddRange({"-i", strSource, "-map", "0:" & Value(stream, "index")})
        If lstFilters.Count > 0 Then lstCommon.AddRange({"-af", String.Join(",", lstFilters)})
        Dim strPcm As String = If(iBits = 16, "s16le", "s24le")
        Dim bExtensible As Boolean = Not lstOptions.Contains("-simple")

        Select Case strExtension
            Case ".wav", ".w64", ".pcm", ".raw"
                Say("Writing " & strExtension.Substring(1).ToUpperInvariant() & "...")
                Say("Creating file """ & strTargetAsGiven & """...")
                Dim lstArgs As New List(Of String)(lstCommon)
                lstArgs.AddRange({"-c:a", "pcm_" & strPcm, "-f", strPcm, strTarget & ".stand-in.raw"})
                Dim rc As Integer = RunFfmpeg(lstArgs, info.Duration)
                If rc <> 0 Then Return rc
                If strExtension = ".pcm" Or strExtension = ".raw" Then
                    File.Delete(strTarget)
                    File.Move(strTarget & ".stand-in.raw", strTarget)
                Else
                    Dim iChannels As Integer = LayoutChannels(strLayout).Length
                    WrapRawPcm(strTarget & ".stand-in.raw", strTarget, iChannels, iRate, iBits, ChannelMask(strLayout), bExtensible, strExtension = ".w64")
                End If
                Return 0

            Case ".wavs"
                Dim strBaseAsGiven As String = strTargetAsGiven.Substring(0, strTargetAsGiven.Length - 5)
                Dim strBase As String = strTarget.Substring(0, strTarget.Length - 5)
                Dim strChannels() As String = LayoutChannels(strLayout)
                Dim strNames() As String = strChannels.Select(Function(c) If(c = "FL", "L", If(c = "FR", "R", If(c = "FC", "C", c)))).ToArray()
                Dim lstArgs As New List(Of String)(lstInput)
                lstArgs.AddRange({"-i", strSource, "-filter_complex",
                    "[0:" & Value(stream, "index") & "]" & If(lstFilters.Count > 0, String.Join(",", lstFilters) & ",", "") &
                    "channelsplit=channel_layout=" & strLayout & String.Concat(strChannels.Select(Function(c) "[" & c & "]"))})
                For Each strChannel As String In strChannels
                    lstArgs.AddRange({"-map", "[" & strChannel & "]", "-c:a", "pcm_" & strPcm, "-f", strPcm, strBase & "." & strChannel & ".stand-in.raw"})
                Next
                Say("Writing WAVs...")
                For Each strName As String In strNames
                    Say("Creating file """ & strBaseAsGiven & "." & strName & ".wav""...")
                Next
                Dim rc As Integer = RunFfmpeg(lstArgs, info.Duration)
                If rc <> 0 Then Return rc
                For i As Integer = 0 To strChannels.Length - 1
                    WrapRawPcm(strBase & "." & strChannels(i) & ".stand-in.raw", strBase & "." & strNames(i) & ".wav", 1, iRate, iBits,
                               ChannelBit(strChannels(i)), bExtensible, False)
                Next
                Return 0

            Case ".flac"
                Say("Encoding FLAC with libFlac...")
                Say("Creating file """ & strTargetAsGiven & """...")
                Dim lstArgs As New List(Of String)(lstCommon)
                lstArgs.AddRange({"-c:a", "flac", "-compression_level", "8", "-sample_fmt", If(iBits = 16, "s16", "s32")})
                If iBits = 24 Then lstArgs.AddRange({"-bits_per_raw_sample", "24"})
                lstArgs.AddRange({"-f", "flac", strTarget})
                Return RunFfmpeg(lstArgs, info.Duration)

            Case ".ac3", ".eac3", ".dts", ".m4a", ".aac"
                Dim strEncoder As String = If(strExtension = ".dts", "dca", If(strExtension = ".m4a" Or strExtension = ".aac", "aac", strExtension.Substring(1)))
                If iKbps = 0 Then iKbps = If(strExtension = ".dts", 1536, If(LayoutChannels(strLayout).Length > 2, 640, 256))
                If strExtension = ".dts" Then iKbps = If(iKbps <= 768, 768, 1536)
                Say("Encoding " & strExtension.Substring(1).ToUpperInvariant() & " " & iKbps & "kbps with ffmpeg...")
                Say("Creating file """ & strTargetAsGiven & """...")
                Dim lstArgs As New List(Of String)(lstCommon)
                lstArgs.AddRange({"-c:a", strEncoder, "-b:a", iKbps & "k", "-strict", "-2"})
                lstArgs.AddRange({"-f", CopyFormats(strExtension)(1), strTarget})
                Return RunFfmpeg(lstArgs, info.Duration)
        End Select

        SayError("The destination file format """ & strExtension & """ is not supported.")
        Return 1
    End Function

    Private Function RunFfmpeg(ByVal lstArgs As List(Of String), ByVal dDuration As Double) As Integer
        Dim lstErrors As New List(Of String)
        Dim rc As Integer = Ffmpeg(lstArgs, dDuration, Sub(iPercent) ShowProgress("process", iPercent), lstErrors)
        If rc <> 0 Then
            For Each strLine As String In lstErrors
                Say(strLine)
            Next
            SayError("ffmpeg failed (exit code " & rc & ").")
        End If
        Return rc
    End Function
#End Region

#Region "Blu-ray and DVD folders"
    Private Class DiscTitle
        Public Name As String
        Public Source As String
        Public Chapters As New List(Of Double)
    End Class

    ' A Blu-ray folder (BDMV\PLAYLIST\*.mpls, else BDMV\STREAM\*.m2ts), a playlist (.mpls) or a DVD folder
    ' (VIDEO_TS\VTS_nn_*.VOB): without a title the titles are listed ("1) 00000.mpls, 00000.m2ts, 0:01:00" and "   - ..."
    ' lines), with "N)" the tracks of that title are listed or converted as for a file; a Blu-ray title with chapter
    ' marks has them as track 1 ("1: Chapters, N chapters"), written as an OGG style chapter file.
    Private Function DiscFolder(ByVal strFolder As String, ByVal strTitle As String, ByVal lstTargets As List(Of KeyValuePair(Of Integer, String)), ByVal lstOptions As List(Of String)) As Integer
        Dim lstTitles As List(Of DiscTitle) = DiscTitles(strFolder)
        If lstTitles.Count = 0 Then
            SayError("""" & strFolder & """ holds no Blu-ray or DVD titles.")
            Return 1
        End If
        If strTitle = "" And lstTargets.Count = 0 Then
            For i As Integer = 0 To lstTitles.Count - 1
                Dim info As MediaProbe = Probe(lstTitles(i).Source)
                Say((i + 1) & ") " & lstTitles(i).Name & ", " & HMS(If(info Is Nothing, 0, info.Duration)))
                If lstTitles(i).Chapters.Count > 0 Then Say("   - Chapters, " & lstTitles(i).Chapters.Count & " chapters")
                If info IsNot Nothing Then
                    For Each stream As Dictionary(Of String, String) In info.Streams
                        Say("   - " & StreamText(stream, 0))
                    Next
                End If
                Say("")
            Next
            ShowProgress("analyze", 100)
            Return 0
        End If
        Dim iTitle As Integer = If(strTitle = "", 1, CInt(Val(strTitle)))
        If iTitle < 1 Or iTitle > lstTitles.Count Then
            SayError("There is no title " & strTitle & ".")
            Return 1
        End If
        Return SourceFile(lstTitles(iTitle - 1).Source, lstTargets, lstOptions, lstTitles(iTitle - 1).Chapters)
    End Function

    Private Function DiscTitles(ByVal strSource As String) As List(Of DiscTitle)
        Dim lstTitles As New List(Of DiscTitle)
        If strSource.ToLowerInvariant().EndsWith(".mpls") Then
            Dim title As DiscTitle = PlaylistTitle(strSource)
            If title IsNot Nothing Then lstTitles.Add(title)
            Return lstTitles
        End If
        For Each strBDMV As String In {Path.Combine(strSource, "BDMV"), strSource}
            If Directory.Exists(Path.Combine(strBDMV, "PLAYLIST")) Then
                For Each strPlaylist As String In Directory.GetFiles(Path.Combine(strBDMV, "PLAYLIST")).Where(Function(f) f.ToLowerInvariant().EndsWith(".mpls")).OrderBy(Function(f) f)
                    Dim title As DiscTitle = PlaylistTitle(strPlaylist)
                    If title IsNot Nothing Then lstTitles.Add(title)
                Next
            End If
            If lstTitles.Count = 0 And Directory.Exists(Path.Combine(strBDMV, "STREAM")) Then
                For Each strClip As String In Directory.GetFiles(Path.Combine(strBDMV, "STREAM")).Where(Function(f) f.ToLowerInvariant().EndsWith(".m2ts")).OrderBy(Function(f) f)
                    lstTitles.Add(New DiscTitle With {.Name = Path.GetFileName(strClip), .Source = strClip})
                Next
            End If
            If lstTitles.Count > 0 Then Return lstTitles
        Next
        For Each strDir As String In {strSource, Path.Combine(strSource, "VIDEO_TS")}
            If Directory.Exists(strDir) Then
                Dim vobs = Directory.GetFiles(strDir).Where(Function(f) Regex.IsMatch(Path.GetFileName(f), "^VTS_\d\d_[1-9]\.VOB$", RegexOptions.IgnoreCase)).OrderBy(Function(f) f)
                For Each vts In vobs.GroupBy(Function(f) Path.GetFileName(f).Substring(0, 6).ToUpperInvariant())
                    lstTitles.Add(New DiscTitle With {.Name = String.Join("+", vts.Select(Function(f) Path.GetFileName(f))), .Source = JoinedSource(vts.ToList())})
                Next
                If lstTitles.Count > 0 Then Return lstTitles
            End If
        Next
        Return lstTitles
    End Function

    ' The clips of a playlist (..\STREAM\<clip>.m2ts) and its chapter marks in seconds from its start.
    Private Function PlaylistTitle(ByVal strPlaylist As String) As DiscTitle
        Dim b() As Byte = File.ReadAllBytes(strPlaylist)
        Dim U16 As Func(Of Integer, Integer) = Function(i) (CInt(b(i)) << 8) Or b(i + 1)
        Dim U32 As Func(Of Integer, Long) = Function(i) (CLng(U16(i)) << 16) Or U16(i + 2)
        If b.Length < 40 OrElse Encoding.ASCII.GetString(b, 0, 4) <> "MPLS" Then Return Nothing
        Dim strStream As String = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(Path.GetFullPath(strPlaylist))), "STREAM")
        Dim iList As Integer = CInt(U32(8))
        Dim iMarks As Integer = CInt(U32(12))
        Dim lstClips As New List(Of String)
        Dim lstStart As New List(Of Double)
        Dim lstIn As New List(Of Long)
        Dim dTotal As Double = 0
        Dim p As Integer = iList + 10
        For i As Integer = 1 To U16(iList + 6)
            Dim strClip As String = Path.Combine(strStream, Encoding.ASCII.GetString(b, p + 2, 5) & ".m2ts")
            If Not File.Exists(strClip) Then strClip = Path.ChangeExtension(strClip, ".MTS")
            lstClips.Add(strClip)
            lstIn.Add(U32(p + 14))
            lstStart.Add(dTotal)
            dTotal += (U32(p + 18) - U32(p + 14)) / 45000.0
            p += 2 + U16(p)
        Next
        If lstClips.Count = 0 Then Return Nothing
        Dim title As New DiscTitle With {.Name = Path.GetFileName(strPlaylist) & ", " & String.Join("+", lstClips.Select(Function(c) Path.GetFileName(c))), .Source = JoinedSource(lstClips)}
        For i As Integer = 0 To U16(iMarks + 4) - 1
            Dim e As Integer = iMarks + 6 + 14 * i
            Dim iItem As Integer = U16(e + 2)
            If b(e + 1) = 1 And iItem < lstClips.Count Then title.Chapters.Add(lstStart(iItem) + (U32(e + 4) - lstIn(iItem)) / 45000.0)
        Next
        Return title
    End Function

    ' Several files of one title (VOBs, clips) read as one (ffmpeg's concat protocol).
    Private Function JoinedSource(ByVal lstFiles As List(Of String)) As String
        If lstFiles.Count = 1 Then Return lstFiles(0)
        Return "concat:" & String.Join("|", lstFiles)
    End Function

    ' "hh:mm:ss.zzz"
    Private Function ChapterTime(ByVal dSeconds As Double) As String
        Dim ts As TimeSpan = TimeSpan.FromMilliseconds(Math.Round(dSeconds * 1000))
        Return CInt(Math.Floor(ts.TotalHours)).ToString("00") & ":" & ts.Minutes.ToString("00") & ":" & ts.Seconds.ToString("00") & "." & ts.Milliseconds.ToString("000")
    End Function
#End Region

End Module

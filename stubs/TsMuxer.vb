' Stands in for tsMuxeR.exe / tsmuxer.exe (Muxing folder): a Blu-ray or AVCHD folder from a tsMuxeR meta file, with
' ffmpeg writing the M2TS stream and the stand-in writing the BDMV navigation files around it:
'   tsMuxeR "tsMuxeR.meta" "output folder"
' meta file lines understood:
'   MUXOPT ... --blu-ray | --avchd ... --custom-chapters=hh:mm:ss.zzz;hh:mm:ss.zzz...   (other options taken, not needed)
'   V_MPEG-2 | V_MPEG4/ISO/AVC, "file", [insertSEI, contSPS,] track=N
'   A_AC3 | A_DTS | A_LPCM, "file"[, track=N]        (LPCM becomes Blu-ray PCM; track N = N-th track of the file)
' Written: BDMV\index.bdmv, MovieObject.bdmv, PLAYLIST\00000.mpls (chapter marks), CLIPINF\00000.clpi (with the
' EP map of the video's entry points), STREAM\00000.m2ts, BDMV\BACKUP copies, CERTIFICATE\BACKUP.
' Progress goes to stdout as "NN.N% complete" lines (ProgressTsMuxing reads them).
Module TsMuxerStandIn

    Private Class Track
        Public Kind As String
        Public File As String
        Public Index As Integer
        Public Stream As Dictionary(Of String, String)
    End Class

    Public Function TsMuxeR(ByVal args As List(Of String)) As Integer
        If args.Count < 2 Then
            Console.WriteLine("Usage: tsMuxeR <meta file> <output folder>")
            Return 1
        End If
        Dim strMeta As String = FixPath(args(0))
        Dim strOut As String = FixPath(args(1)).TrimEnd("/"c)
        Dim bAVCHD As Boolean = False
        Dim lstMarks As New List(Of Double)
        Dim lstTracks As New List(Of Track)

        For Each strLine As String In File.ReadAllLines(strMeta, Latin1)
            ' Every run writes a BDMV folder tree, whereas tsMuxeR writes a single TS or M2TS file
            ' when MUXOPT names neither --blu-ray nor --avchd.
            If strLine.StartsWith("MUXOPT") Then
                bAVCHD = strLine.Contains("--avchd")
                Dim chapters As Match = Regex.Match(strLine, "--custom-chapters=(\S*)")
                If chapters.Success Then
                    For Each strTime As String In chapters.Groups(1).Value.Split(";"c)
                        Dim t As Match = Regex.Match(strTime, "^(\d+):(\d+):(\d+(?:\.\d+)?)$")
                        If t.Success Then lstMarks.Add(CInt(t.Groups(1).Value) * 3600 + CInt(t.Groups(2).Value) * 60 + Val(t.Groups(3).Value))
                    Next
                End If
            Else
                ' Only A_ and V_ lines are taken, so subtitle tracks such as S_HDMV/PGS, which
                ' tsMuxeR muxes, are dropped, and no track option other than track= (lang= among
                ' them) is read.
                Dim m As Match = Regex.Match(strLine, "^\s*([AV]_[^,]+),\s*""([^""]+)""(.*)$")
                If m.Success Then
                    Dim trackNo As Match = Regex.Match(m.Groups(3).Value, "track=(\d+)")
                    lstTracks.Add(New Track With {.Kind = m.Groups(1).Value.Trim(), .File = FixPath(m.Groups(2).Value), .Index = If(trackNo.Success, CInt(trackNo.Groups(1).Value) - 1, -1)})
                End If
            End If
        Next
        Dim video As Track = lstTracks.FirstOrDefault(Function(t) t.Kind.StartsWith("V_"))
        If video Is Nothing Then
            Console.WriteLine("Error: no video track in """ & strMeta & """")
            Return 1
        End If

        ' ffmpeg: the tracks into BDMV\STREAM\00000.m2ts, video PID 0x1011, audio 0x1100...
        Dim strBDMV As String = Path.Combine(strOut, "BDMV")
        For Each strDir As String In {"PLAYLIST", "CLIPINF", "STREAM", "AUXDATA", "BDJO", "JAR", "META", "BACKUP/PLAYLIST", "BACKUP/CLIPINF", "BACKUP/BDJO"}
            Directory.CreateDirectory(Path.Combine(strBDMV, strDir))
        Next
        Directory.CreateDirectory(Path.Combine(strOut, "CERTIFICATE", "BACKUP"))
        Dim strM2ts As String = Path.Combine(strBDMV, "STREAM", "00000.m2ts")
        Dim lstFiles As List(Of String) = lstTracks.Select(Function(t) t.File).Distinct().ToList()
        Dim lstArgs As New List(Of String)
        Dim dDuration As Double = 0
        For Each strFile As String In lstFiles
            Dim info As MediaProbe = Probe(strFile)
            If info Is Nothing Then
                Console.WriteLine("Error: can't read """ & strFile & """")
                Return 1
            End If
            dDuration = Math.Max(dDuration, info.Duration)
            For Each t As Track In lstTracks.Where(Function(x) x.File = strFile)
                Dim strType As String = If(t.Kind.StartsWith("V_"), "video", "audio")
                Dim candidates = info.Streams.Where(Function(s) Value(s, "codec_type") = strType).ToList()
                t.Stream = If(t.Index >= 0 And t.Index < info.Streams.Count, info.Streams(Math.Max(0, t.Index)), candidates.FirstOrDefault())
            Next
            If {".m2v", ".h264", ".264", ".mpv"}.Contains(Path.GetExtension(strFile).ToLowerInvariant()) Then lstArgs.AddRange({"-fflags", "+genpts"})
            lstArgs.AddRange({"-i", strFile})
        Next
        If lstTracks.Any(Function(t) t.Stream Is Nothing) Then
            Console.WriteLine("Error: a track of the meta file is not in its file")
            Return 1
        End If
        Dim iAudio As Integer = 0
        For i As Integer = 0 To lstTracks.Count - 1
            Dim t As Track = lstTracks(i)
            lstArgs.AddRange({"-map", lstFiles.IndexOf(t.File) & ":" & Value(t.Stream, "index")})
            If t.Kind = "A_LPCM" Then
                lstArgs.AddRange({"-c:" & i, "pcm_bluray"})
            Else
                lstArgs.AddRange({"-c:" & i, "copy"})
            End If
            If t Is video Then
                lstArgs.AddRange({"-streamid", i & ":" & &H1011})
            Else
                lstArgs.AddRange({"-streamid", i & ":" & (&H1100 + iAudio)})
                iAudio += 1
            End If
        Next
        If Value(video.Stream, "codec_name") = "h264" Then lstArgs.AddRange({"-bsf:v", "h264_mp4toannexb"})
        lstArgs.AddRange({"-mpegts_pmt_start_pid", CStr(&H100), "-mpegts_m2ts_mode", "1", "-muxrate", "48000000", "-f", "mpegts", strM2ts})
        Dim lstErrors As New List(Of String)
        If Ffmpeg(lstArgs, dDuration, Sub(iPercent) Console.WriteLine(iPercent.ToString("0.0", Globalization.CultureInfo.InvariantCulture) & "% complete"), lstErrors) <> 0 Then
            lstErrors.ForEach(AddressOf Console.WriteLine)
            Return 1
        End If

        ' the navigation files
        Dim clip As ClipScan = ScanM2ts(strM2ts, &H1011, Value(video.Stream, "codec_name") = "h264")
        If clip.EntryPoints.Count = 0 Then
            Console.WriteLine("Error: no entry point found in the video of """ & strM2ts & """")
            Return 1
        End If
        Dim strVersion As String = If(bAVCHD, "0100", "0200")
        Dim lstPids As New List(Of Integer) From {&H1011}
        lstPids.AddRange(Enumerable.Range(0, iAudio).Select(Function(k) &H1100 + k))
        Dim lstStreams As List(Of Track) = {video}.Concat(lstTracks.Where(Function(t) t IsNot video)).ToList()
        Dim files As New Dictionary(Of String, Byte()) From {
            {"index.bdmv", IndexBdmv(strVersion)}, {"MovieObject.bdmv", MovieObjectBdmv(strVersion)},
            {"PLAYLIST/00000.mpls", Mpls(strVersion, clip, lstStreams, lstPids, lstMarks)},
            {"CLIPINF/00000.clpi", Clpi(strVersion, clip, lstStreams, lstPids)}}
        For Each kv As KeyValuePair(Of String, Byte()) In files
            File.WriteAllBytes(Path.Combine(strBDMV, kv.Key), kv.Value)
            File.WriteAllBytes(Path.Combine(strBDMV, "BACKUP", kv.Key), kv.Value)
        Next
        Console.WriteLine("100.0% complete")
        Console.WriteLine("Mux successful complete")
        Return 0
    End Function

#Region "M2TS scan"
    Private Class ClipScan
        Public Packets As Long
        Public FirstPts As Long = -1
        Public LastPts As Long
        Public EntryPoints As New List(Of KeyValuePair(Of Long, Long))   ' PTS, source packet number
    End Class

    ' Source packets, video PTS range and the video's entry points (PES that start with a sequence header / SPS / IDR).
    Private Function ScanM2ts(ByVal strFile As String, ByVal iPid As Integer, ByVal bH264 As Boolean) As ClipScan
        Dim scan As New ClipScan
        Dim bytPacket(191) As Byte
        Using fs As New FileStream(strFile, FileMode.Open, FileAccess.Read)
            While fs.Read(bytPacket, 0, 192) = 192
                Dim lngSpn As Long = scan.Packets
                scan.Packets += 1
                If bytPacket(4) <> &H47 Then Continue While
                Dim iThisPid As Integer = ((bytPacket(5) And &H1F) << 8) Or bytPacket(6)
                If iThisPid <> iPid Or (bytPacket(5) And &H40) = 0 Then Continue While
                Dim iPayload As Integer = 8
                If (bytPacket(7) And &H20) <> 0 Then iPayload += 1 + bytPacket(8)
                If iPayload + 14 > 192 OrElse Not (bytPacket(iPayload) = 0 And bytPacket(iPayload + 1) = 0 And bytPacket(iPayload + 2) = 1) Then Continue While
                If (bytPacket(iPayload + 7) And &H80) = 0 Then Continue While
                Dim p As Integer = iPayload + 9
                Dim lngPts As Long = (CLng(bytPacket(p) And &HE) << 29) Or (CLng(bytPacket(p + 1)) << 22) Or (CLng(bytPacket(p + 2) And &HFE) << 14) Or
                                     (CLng(bytPacket(p + 3)) << 7) Or (CLng(bytPacket(p + 4)) >> 1)
                If scan.FirstPts < 0 Or lngPts < scan.FirstPts Then scan.FirstPts = lngPts
                scan.LastPts = Math.Max(scan.LastPts, lngPts)
                Dim iData As Integer = iPayload + 9 + bytPacket(iPayload + 8)
                ' Only the TS packet that starts a PES is searched, so a picture counts as an
                ' entry point only if its sequence header, SPS or IDR start code begins in that
                ' packet's payload; tsMuxeR parses the stream itself to find its random access
                ' points.
                For i As Integer = iData To 188
                    If bytPacket(i) = 0 And bytPacket(i + 1) = 0 And bytPacket(i + 2) = 1 Then
                        Dim b As Byte = bytPacket(i + 3)
                        If (Not bH264 And b = &HB3) Or (bH264 And ((b And &H1F) = 7 Or (b And &H1F) = 5)) Then
                            scan.EntryPoints.Add(New KeyValuePair(Of Long, Long)(lngPts, lngSpn))
                            Exit For
                        End If
                    End If
                Next
            End While
        End Using
        Return scan
    End Function
#End Region

#Region "BDMV files"
    ' Big-endian writer
    Private Class BE
        Public ReadOnly Data As New MemoryStream
        Public Sub U8(ByVal v As Long)
            Data.WriteByte(CByte(v And 255))
        End Sub
        Public Sub U16(ByVal v As Long)
            U8(v >> 8) : U8(v)
        End Sub
        Public Sub U32(ByVal v As Long)
            U16(v >> 16) : U16(v And &HFFFF)
        End Sub
        Public Sub Text(ByVal s As String)
            Data.Write(Encoding.ASCII.GetBytes(s), 0, s.Length)
        End Sub
        Public Sub Zeros(ByVal n As Integer)
            Data.Write(New Byte(n - 1) {}, 0, n)
        End Sub
        Public ReadOnly Property Position As Long
            Get
                Return Data.Length
            End Get
        End Property
        Public Sub Patch32(ByVal lngAt As Long, ByVal v As Long)
            Dim lngEnd As Long = Data.Position
            Data.Position = lngAt
            U32(v)
            Data.Position = lngEnd
        End Sub
        Public Sub Patch16(ByVal lngAt As Long, ByVal v As Long)
            Dim lngEnd As Long = Data.Position
            Data.Position = lngAt
            U16(v)
            Data.Position = lngEnd
        End Sub
        ' a length field (32 or 16 bits) that is filled in by EndLength
        Public Function StartLength(ByVal iBytes As Integer) As Long
            Dim lngAt As Long = Position
            Zeros(iBytes)
            Return lngAt
        End Function
        Public Sub EndLength(ByVal lngAt As Long, ByVal iBytes As Integer)
            If iBytes = 4 Then Patch32(lngAt, Position - lngAt - 4) Else Patch16(lngAt, Position - lngAt - 2)
        End Sub
    End Class

    Private Function IndexBdmv(ByVal strVersion As String) As Byte()
        Dim w As New BE
        w.Text("INDX") : w.Text(strVersion)
        w.U32(78) : w.U32(0) : w.Zeros(24)
        w.U32(34) : w.U8(0) : w.U8(0) : w.Zeros(32)                 ' AppInfoBDMV
        Dim lngLength As Long = w.StartLength(4)                     ' Indexes
        For i As Integer = 1 To 2                                    ' First Playback, Top Menu: HDMV movie object 0
            w.U32(&H40000000L) : w.U16(0) : w.U16(0) : w.U32(0)
        Next
        w.U16(1)                                                     ' one title: HDMV movie object 0
        w.U32(&H40000000L) : w.U16(0) : w.U16(0) : w.U32(0)
        w.EndLength(lngLength, 4)
        Return w.Data.ToArray()
    End Function

    Private Function MovieObjectBdmv(ByVal strVersion As String) As Byte()
        Dim w As New BE
        w.Text("MOBJ") : w.Text(strVersion)
        w.U32(0) : w.Zeros(28)
        Dim lngLength As Long = w.StartLength(4)
        w.U32(0) : w.U16(1)                                          ' one movie object
        w.U16(&H8000) : w.U16(1)                                     ' resume intention; one command:
        w.U32(&H22800000L) : w.U32(0) : w.U32(0)                     ' PlayPL 0
        w.EndLength(lngLength, 4)
        Return w.Data.ToArray()
    End Function

    Private Function VideoFormat(ByVal stream As Dictionary(Of String, String)) As Integer
        Dim iHeight As Integer = CInt(Num(stream, "height"))
        Dim strRate() As String = Value(stream, "r_frame_rate").Split("/"c)
        Dim dFps As Double = If(strRate.Length = 2 AndAlso Val(strRate(1)) <> 0, Val(strRate(0)) / Val(strRate(1)), 25)
        Dim iFormat As Integer = If(iHeight >= 1080, 6, If(iHeight >= 720, 5, If(iHeight >= 576, 2, 1)))
        Dim iRate As Integer = If(dFps < 23.99, 1, If(dFps < 24.5, 2, If(dFps < 26, 3, If(dFps < 29.99, 4, If(dFps < 51, 6, 7)))))
        Return (iFormat << 4) Or iRate
    End Function

    ' coding type and the attribute bytes that follow it (video: format/rate; audio: format/rate and language)
    Private Sub StreamAttributes(ByVal w As BE, ByVal t As Track, ByVal bClip As Boolean)
        Dim lngLength As Long = w.StartLength(1)
        If t.Kind.StartsWith("V_") Then
            w.U8(If(Value(t.Stream, "codec_name") = "h264", &H1B, 2))
            w.U8(VideoFormat(t.Stream))
            ' The clip info always marks the video as 16:9, even for a 4:3 source, whereas tsMuxeR
            ' takes the aspect from the video stream.
            If bClip Then w.U8(&H30) Else w.U8(0)                     ' aspect 16:9
            w.Zeros(2)
        Else
            w.U8(If(t.Kind = "A_AC3", &H81, If(t.Kind = "A_DTS", &H82, &H80)))
            Dim iChannels As Integer = CInt(Num(t.Stream, "channels"))
            Dim iRate As Integer = CInt(Num(t.Stream, "sample_rate"))
            w.U8((If(iChannels = 1, 1, If(iChannels = 2, 3, 6)) << 4) Or If(iRate >= 192000, 5, If(iRate >= 96000, 4, 1)))
            ' The language code is always eng, whereas tsMuxeR writes the lang= value of the meta
            ' line.
            w.Text("eng")
        End If
        Dim iLength As Integer = CInt(w.Position - lngLength - 1)
        w.Data.Position = lngLength : w.U8(iLength) : w.Data.Position = w.Data.Length
    End Sub

    Private Function Mpls(ByVal strVersion As String, ByVal clip As ClipScan, ByVal lstStreams As List(Of Track), ByVal lstPids As List(Of Integer), ByVal lstMarks As List(Of Double)) As Byte()
        Dim w As New BE
        Dim lngInTime As Long = clip.FirstPts \ 2
        Dim lngOutTime As Long = clip.LastPts \ 2 + 1800
        w.Text("MPLS") : w.Text(strVersion)
        Dim lngHeader As Long = w.Position
        w.U32(0) : w.U32(0) : w.U32(0) : w.Zeros(20)
        Dim lngApp As Long = w.StartLength(4)                        ' AppInfoPlayList: sequential playback
        w.U8(0) : w.U8(1) : w.U16(0) : w.Zeros(8) : w.U16(&H4000)
        w.EndLength(lngApp, 4)

        w.Patch32(lngHeader, w.Position)                             ' PlayList
        Dim lngList As Long = w.StartLength(4)
        w.U16(0) : w.U16(1) : w.U16(0)                               ' one PlayItem, no SubPath
        Dim lngItem As Long = w.StartLength(2)
        w.Text("00000") : w.Text("M2TS")
        w.U16(1) : w.U8(0)                                           ' connection condition 1, STC 0
        w.U32(lngInTime) : w.U32(lngOutTime)
        w.Zeros(8) : w.U8(0) : w.U8(0) : w.U16(0)                   ' UO mask, random access, still
        Dim lngStn As Long = w.StartLength(2)                        ' STN table
        w.U16(0) : w.U8(1) : w.U8(lstStreams.Count - 1) : w.Zeros(10)
        For i As Integer = 0 To lstStreams.Count - 1
            w.U8(9) : w.U8(1) : w.U16(lstPids(i)) : w.Zeros(6)       ' stream entry: PlayItem stream, its PID
            StreamAttributes(w, lstStreams(i), False)
        Next
        w.EndLength(lngStn, 2)
        w.EndLength(lngItem, 2)
        w.EndLength(lngList, 4)

        w.Patch32(lngHeader + 4, w.Position)                         ' PlayListMark: the chapters
        If lstMarks.Count = 0 Then lstMarks.Add(0)
        Dim lngMarks As Long = w.StartLength(4)
        w.U16(lstMarks.Count)
        For Each dMark As Double In lstMarks
            w.U8(0) : w.U8(1) : w.U16(0) : w.U32(lngInTime + CLng(dMark * 45000)) : w.U16(&HFFFF) : w.U32(0)
        Next
        w.EndLength(lngMarks, 4)
        Return w.Data.ToArray()
    End Function

    Private Function Clpi(ByVal strVersion As String, ByVal clip As ClipScan, ByVal lstStreams As List(Of Track), ByVal lstPids As List(Of Integer)) As Byte()
        Dim w As New BE
        Dim dSeconds As Double = Math.Max(1, (clip.LastPts - clip.FirstPts) / 90000.0)
        w.Text("HDMV") : w.Text(strVersion)
        Dim lngHeader As Long = w.Position
        w.U32(0) : w.U32(0) : w.U32(0) : w.U32(0) : w.U32(0) : w.Zeros(12)
        Dim lngInfo As Long = w.StartLength(4)                        ' ClipInfo
        w.U16(0) : w.U8(1) : w.U8(1) : w.U32(0)
        w.U32(CLng(clip.Packets * 192 / dSeconds)) : w.U32(clip.Packets)
        w.Zeros(128)
        w.U16(30) : w.U8(&H80) : w.Text("HDMV") : w.Zeros(25)           ' TS type info block
        w.EndLength(lngInfo, 4)

        w.Patch32(lngHeader, w.Position)                             ' SequenceInfo: one ATC, one STC sequence
        Dim lngSeq As Long = w.StartLength(4)
        w.U8(0) : w.U8(1) : w.U32(0) : w.U8(1) : w.U8(0)
        w.U16(&H1011) : w.U32(0) : w.U32(clip.FirstPts \ 2) : w.U32(clip.LastPts \ 2 + 1800)
        w.EndLength(lngSeq, 4)

        w.Patch32(lngHeader + 4, w.Position)                         ' ProgramInfo
        Dim lngProg As Long = w.StartLength(4)
        w.U8(0) : w.U8(1) : w.U32(0) : w.U16(&H100) : w.U8(lstStreams.Count) : w.U8(0)
        For i As Integer = 0 To lstStreams.Count - 1
            w.U16(lstPids(i))
            StreamAttributes(w, lstStreams(i), True)
        Next
        w.EndLength(lngProg, 4)

        w.Patch32(lngHeader + 8, w.Position)                         ' CPI: EP map of the video
        Dim lngCpi As Long = w.StartLength(4)
        w.U16(1)
        Dim lngEpMap As Long = w.Position
        Dim lstCoarse As New List(Of Integer)                          ' index of the fine entry each coarse entry starts at
        For i As Integer = 0 To clip.EntryPoints.Count - 1
            If i = 0 OrElse (clip.EntryPoints(i).Key >> 19) <> (clip.EntryPoints(i - 1).Key >> 19) OrElse
               (clip.EntryPoints(i).Value >> 17) <> (clip.EntryPoints(i - 1).Value >> 17) Then lstCoarse.Add(i)
        Next
        w.U8(0) : w.U8(1)
        w.U16(&H1011)
        Dim lngFine As Long = clip.EntryPoints.Count
        w.U32((1L << 18) Or (CLng(lstCoarse.Count) << 2) Or (lngFine >> 16))   ' reserved 10, type 1, coarse count, fine count (high 2 bits)
        w.U16(lngFine And &HFFFF)                                    ' fine count (low 16 bits)
        Dim lngStartField As Long = w.StartLength(4)
        w.Patch32(lngStartField, w.Position - lngEpMap)
        w.U32(4 + 8 * lstCoarse.Count)                               ' fine table start
        For Each i As Integer In lstCoarse
            w.U32((CLng(i) << 14) Or ((clip.EntryPoints(i).Key >> 19) And &H3FFF))
            w.U32(clip.EntryPoints(i).Value)
        Next
        For Each ep As KeyValuePair(Of Long, Long) In clip.EntryPoints
            w.U32((1L << 28) Or (((ep.Key >> 9) And &H7FF) << 17) Or (ep.Value And &H1FFFF))
        Next
        w.EndLength(lngCpi, 4)

        w.Patch32(lngHeader + 12, w.Position)                        ' ClipMark
        w.U32(0)
        Return w.Data.ToArray()
    End Function
#End Region

End Module

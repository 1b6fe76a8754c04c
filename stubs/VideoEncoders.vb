' Stands in for HCenc_023.exe and x264.exe (Encoding folder), the encoders of the slide show EncodeIfNeeded hands them
' as an AviSynth script (EncVid.avs). The script is read, not run: the part the program writes is understood,
'   v = ImageSource("TmpImage001.bmp", end=99)  /  v = v ++ ImageSource(...)  /  v.AssumeFPS(25, 1).LanczosResize(720, 576)...
' and ffmpeg renders it (each image for end+1 frames, scaled, in a row).
'   HCenc_023 -i "EncVid.avs" -o "EncVid.m2v" -b 5000 -maxbitrate 8000 [-profile best] -aspectratio 16:9|4:3
'             -log "Encoding.log" [-chapters "EncChFile.txt"]      DVD MPEG-2 with ffmpeg (I-frames at the chapter frames)
'   x264 [x264 options] [--qpfile "EncQpFile.txt"] -o "EncVid.h264" "EncVid.avs"
'             the rendered frames are piped (y4m) into Debian's x264, which gets the other options as they are.
Module VideoEncodersStandIn

    ' ffmpeg input and filter arguments that render the script; the frame count and rate come back.
    Private Function RenderScript(ByVal strScript As String, ByRef iFrames As Integer, ByRef strRate As String) As List(Of String)
        Dim strText As String = File.ReadAllText(FixPath(strScript), Latin1)
        Dim strFolder As String = Path.GetDirectoryName(Path.GetFullPath(FixPath(strScript)))
        Dim fps As Match = Regex.Match(strText, "AssumeFPS\(\s*(\d+)\s*,\s*(\d+)\s*\)")
        Dim size As Match = Regex.Match(strText, "Resize\(\s*(\d+)\s*,\s*(\d+)\s*\)")
        Dim lstArgs As New List(Of String)
        Dim strFilter As String = ""
        Dim i As Integer = 0

        strRate = If(fps.Success, fps.Groups(1).Value & "/" & fps.Groups(2).Value, "25/1")
        iFrames = 0
        For Each m As Match In Regex.Matches(strText, "ImageSource\(\s*""([^""]+)""(?:\s*,\s*start\s*=\s*(\d+))?(?:\s*,\s*end\s*=\s*(\d+))?")
            Dim iCount As Integer = If(m.Groups(3).Success, CInt(m.Groups(3).Value), 1000) - If(m.Groups(2).Success, CInt(m.Groups(2).Value), 0) + 1
            lstArgs.AddRange({"-loop", "1", "-framerate", strRate, "-i", Path.Combine(strFolder, FixPath(m.Groups(1).Value))})
            strFilter &= "[" & i & ":v]" & If(size.Success, "scale=" & size.Groups(1).Value & ":" & size.Groups(2).Value & ":flags=lanczos,", "") &
                         "setsar=1,trim=end_frame=" & iCount & ",setpts=PTS-STARTPTS[v" & i & "];"
            iFrames += iCount
            i += 1
        Next
        If i = 0 Then Throw New InvalidDataException("no ImageSource in """ & strScript & """")
        strFilter &= String.Concat(Enumerable.Range(0, i).Select(Function(k) "[v" & k & "]")) & "concat=n=" & i & ":v=1:a=0,format=yuv420p[out]"
        lstArgs.AddRange({"-filter_complex", strFilter, "-map", "[out]", "-r", strRate})
        Return lstArgs
    End Function

    Private Function Arg(ByVal args As List(Of String), ByVal strName As String, ByVal strDefault As String) As String
        Dim i As Integer = args.FindIndex(Function(a) a.Equals(strName, StringComparison.OrdinalIgnoreCase))
        If i >= 0 And i < args.Count - 1 Then Return args(i + 1)
        Return strDefault
    End Function

    Public Function HCenc(ByVal args As List(Of String)) As Integer
        Dim strInput As String = Arg(args, "-i", "")
        Dim strOutput As String = FixPath(Arg(args, "-o", ""))
        Dim strLog As String = FixPath(Arg(args, "-log", "HC.log"))
        Dim strChapters As String = FixPath(Arg(args, "-chapters", ""))
        Dim iFrames As Integer
        Dim strRate As String = ""
        Dim lstLog As New List(Of String) From {"HCenc 0.23 (stand-in: ffmpeg)", "command line: HCenc_023 " & String.Join(" ", args)}

        If strInput = "" Or strOutput = "" Then
            Console.Error.WriteLine("HCenc: -i <input.avs> and -o <output.m2v> are needed")
            Return 1
        End If
        Dim lstArgs As List(Of String) = RenderScript(strInput, iFrames, strRate)
        Dim bNTSC As Boolean = strRate.StartsWith("30000") Or strRate.StartsWith("24000")
        lstArgs.AddRange({"-c:v", "mpeg2video", "-b:v", Arg(args, "-b", "5000") & "k", "-maxrate", Arg(args, "-maxbitrate", "8000") & "k",
                          "-minrate", "0", "-bufsize", "1835k", "-g", If(bNTSC, "18", "15"), "-bf", "2", "-flags", "+cgop", "-sc_threshold", "1000000000",
                          "-aspect", Arg(args, "-aspectratio", "4:3")})
        If strChapters <> "" AndAlso File.Exists(strChapters) Then
            Dim lstFrames As List(Of String) = File.ReadAllLines(strChapters).Where(Function(l) Val(l) > 0).Select(Function(l) "eq(n," & CInt(Val(l)) & ")").ToList()
            If lstFrames.Count > 0 Then lstArgs.AddRange({"-force_key_frames", "expr:" & String.Join("+", lstFrames)})
        End If
        lstArgs.AddRange({"-f", "mpeg2video", strOutput})

        Dim lstErrors As New List(Of String)
        Console.Error.WriteLine("encoding " & iFrames & " frames of """ & strInput & """ to """ & strOutput & """")
        Dim rc As Integer = Ffmpeg(lstArgs, 0, Nothing, lstErrors)
        lstErrors.ForEach(Sub(l) Console.Error.WriteLine(l))
        lstLog.AddRange(lstErrors)
        lstLog.Add(If(rc = 0, iFrames & " frames encoded, " & strRate & " fps, to """ & strOutput & """", "encoding failed (ffmpeg exit code " & rc & ")"))
        File.WriteAllText(strLog, String.Join(vbCrLf, lstLog) & vbCrLf, Latin1)
        Console.Error.WriteLine(lstLog.Last())
        Return rc
    End Function

    Public Function X264(ByVal args As List(Of String)) As Integer
        Dim strScript As String = args.LastOrDefault(Function(a) a.ToLowerInvariant().EndsWith(".avs"))
        If strScript Is Nothing Then Return RunInherit("x264", args.Select(AddressOf FixPathArg))
        Dim iFrames As Integer
        Dim strRate As String = ""
        Dim lstRender As List(Of String) = RenderScript(strScript, iFrames, strRate)
        lstRender.InsertRange(0, {"-hide_banner", "-nostdin", "-v", "error"})
        lstRender.AddRange({"-f", "yuv4mpegpipe", "-"})
        Dim lstX264 As List(Of String) = args.Select(Function(a) If(a Is strScript, "-", FixPathArg(a))).ToList()
        lstX264.InsertRange(0, {"--demuxer", "y4m", "--frames", CStr(iFrames)})
        Dim strShell As String = "'" & Which("ffmpeg") & "' " & String.Join(" ", lstRender.Select(AddressOf ShellQuote)) &
                                 " | '" & Which("x264") & "' " & String.Join(" ", lstX264.Select(AddressOf ShellQuote))
        Return RunInherit("bash", {"-c", "set -o pipefail; " & strShell})
    End Function

    Private Function ShellQuote(ByVal strArg As String) As String
        Return "'" & strArg.Replace("'", "'\''") & "'"
    End Function

End Module

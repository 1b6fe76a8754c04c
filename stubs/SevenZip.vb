' Stands in for 7z.exe / 7z (Encoding folder, with 7z.dll and BlankVideo.rar beside it):
'   7z e -trar -y "BlankVideo.rar" "EncBlankVid.<PAL|NTSC>.<16.9|4.3>.m2v"      (DVD: black MPEG-2, 720x576 25 fps / 720x480 29.97 fps)
'   7z e -trar -y "BlankVideo.rar" "EncBlankVid.<480|720|1080>p[.16.9].h264"    (HD: black H.264, 23.976 fps)
' A real archive goes to Debian's 7z as it is. The installed BlankVideo.rar is a placeholder: the clip named on the
' command line is made with ffmpeg instead, one closed GOP repeated for as long as the program needs it (the
' "--split timecodes:" length of MKVBatch.txt in the working folder plus a margin, else the program's maximum of 5 hours).
Module SevenZipStandIn

    Public Function SevenZip(ByVal args As List(Of String)) As Integer
        Dim lstItems As List(Of String) = args.Where(Function(a) Not a.StartsWith("-")).ToList()
        If lstItems.Count < 2 Then Return RunInherit("7z", args.Select(AddressOf FixPathArg))
        Dim strArchive As String = FixPath(lstItems(1))
        If Not File.Exists(strArchive) OrElse Not File.ReadAllText(strArchive).StartsWith("Placeholder") Then
            Return RunInherit("7z", args.Select(AddressOf FixPathArg))
        End If

        Console.WriteLine("7-Zip 9.20 (stand-in: ffmpeg)")
        Console.WriteLine()
        Console.WriteLine("Processing archive: " & lstItems(1))
        Console.WriteLine()
        For Each strName As String In lstItems.Skip(2)
            Dim strError As String = BlankClip(FixPath(strName), NeededSeconds())
            If strError <> "" Then
                Console.WriteLine("Error: " & strError)
                Return 2
            End If
            Console.WriteLine("Extracting  " & strName)
        Next
        Console.WriteLine()
        Console.WriteLine("Everything is Ok")
        Return 0
    End Function

    ' Length of the audio the clip is for: MKVBatch.txt's split point plus a minute, else 5 hours.
    Private Function NeededSeconds() As Double
        If File.Exists("MKVBatch.txt") Then
            Dim m As Match = Regex.Match(File.ReadAllText("MKVBatch.txt", Latin1), "timecodes:(\d+):(\d+):(\d+(\.\d+)?)")
            If m.Success Then Return CInt(m.Groups(1).Value) * 3600 + CInt(m.Groups(2).Value) * 60 + Val(m.Groups(3).Value) + 60
        End If
        Return 5 * 3600
    End Function

    Private Function BlankClip(ByVal strName As String, ByVal dSeconds As Double) As String
        Dim sd As Match = Regex.Match(Path.GetFileName(strName), "^EncBlankVid\.(NTSC|PAL)\.(16\.9|4\.3)\.m2v$", RegexOptions.IgnoreCase)
        Dim hd As Match = Regex.Match(Path.GetFileName(strName), "^EncBlankVid\.(\d+)p(\.16\.9)?\.h264$", RegexOptions.IgnoreCase)
        Dim strUnit As String = strName & ".stand-in.unit"
        Dim iGop As Integer
        Dim dFps As Double
        Dim lstArgs As New List(Of String)
        If sd.Success Then
            Dim bNTSC As Boolean = sd.Groups(1).Value.ToUpperInvariant() = "NTSC"
            iGop = If(bNTSC, 18, 15)
            dFps = If(bNTSC, 30000 / 1001, 25)
            lstArgs.AddRange({"-f", "lavfi", "-i", "color=black:size=720x" & If(bNTSC, "480:rate=30000/1001", "576:rate=25"),
                              "-frames:v", CStr(iGop), "-c:v", "mpeg2video", "-g", CStr(iGop), "-bf", "2", "-flags", "+cgop",
                              "-sc_threshold", "1000000000", "-q:v", "31", "-aspect", sd.Groups(2).Value.Replace(".", ":"), "-f", "mpeg2video", strUnit})
        ElseIf hd.Success Then
            Dim iHeight As Integer = CInt(hd.Groups(1).Value)
            Dim iWidth As Integer = If(iHeight = 480, 720, iHeight * 16 \ 9)
            iGop = 24
            dFps = 24000 / 1001
            lstArgs.AddRange({"-f", "lavfi", "-i", "color=black:size=" & iWidth & "x" & iHeight & ":rate=24000/1001", "-frames:v", CStr(iGop),
                              "-c:v", "libx264", "-g", CStr(iGop), "-bf", "0", "-sc_threshold", "0", "-crf", "40", "-pix_fmt", "yuv420p",
                              "-aspect", If(iHeight = 480, If(hd.Groups(2).Success, "16:9", "4:3"), "16:9"), "-f", "h264", strUnit})
        Else
            Return "no blank video clip """ & Path.GetFileName(strName) & """ in this archive"
        End If

        Dim lstErrors As New List(Of String)
        If Ffmpeg(lstArgs, 0, Nothing, lstErrors) <> 0 Then Return String.Join(" ", lstErrors)
        Dim bytUnit() As Byte = File.ReadAllBytes(strUnit)
        File.Delete(strUnit)
        Using fs As New FileStream(strName, FileMode.Create, FileAccess.Write)
            For i As Integer = 1 To CInt(Math.Ceiling(dSeconds * dFps / iGop))
                fs.Write(bytUnit, 0, bytUnit.Length)
            Next
        End Using
        Return ""
    End Function

End Module

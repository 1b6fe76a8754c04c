' Stands in for the Windows builds of sox.exe, metaflac(.exe), MediaInfo(.exe), mkvmerge(.exe), mkvextract(.exe) and
' oggdec.exe: the arguments go to the Debian program of the same job (sox, metaflac, mediainfo, mkvmerge, mkvextract,
' oggdec), its output and exit code come back unchanged. What differs from Windows is mended on the way: "\" paths,
' Windows line ends in the files the program reads (MediaInfo --Logfile, mkvtoolnix -r), the "-w" switch of oggdec.
Module PassThrough

    ' sox.exe (SoX folder): conversion, remix, gain, stats, FLAC level; "-S" progress and "Done." come from sox itself.
    Public Function Sox(ByVal args As List(Of String)) As Integer
        Return RunInherit("sox", args.Select(AddressOf FixPathArg))
    End Function

    ' metaflac(.exe) (SoX folder): export/import/remove tags and pictures.
    Public Function Metaflac(ByVal args As List(Of String)) As Integer
        Return RunInherit("metaflac", args.Select(AddressOf FixPathArg))
    End Function

    ' MediaInfo(.exe) (MediaInfo folder): "--Inform=file://CustomView.txt "file" --Logfile=MediaInfo.log" and plain
    ' "file --Logfile=...": the text comes with Windows line ends, as the program splits it at vbCrLf.
    ' Debian's mediainfo leaves the old fields %Resolution%, %Codec/CC% and %Codec/Info% of the template empty; they are
    ' filled as the Windows build does: bit depth, codec id, and the codec text of the WAV format tag.
    Public Function MediaInfo(ByVal args As List(Of String)) As Integer
        Dim lstArgs As List(Of String) = args.Select(AddressOf FixPathArg).ToList()
        Dim strLog As String = lstArgs.Where(Function(a) a.ToLowerInvariant().StartsWith("--logfile=")).Select(Function(a) a.Substring(10)).LastOrDefault()
        Dim iInform As Integer = lstArgs.FindIndex(Function(a) a.StartsWith("--Inform=file://"))
        Dim strTemplate As String = Nothing
        If iInform >= 0 AndAlso File.Exists(lstArgs(iInform).Substring(16)) Then
            strTemplate = Path.GetTempFileName()
            File.WriteAllText(strTemplate, File.ReadAllText(lstArgs(iInform).Substring(16)).Replace("%Resolution%", "%BitDepth%") _
                .Replace("%Codec/CC%", "%CodecID%").Replace("%Codec/Info%", "#CodecInfo#%CodecID%#"))
            lstArgs(iInform) = "--Inform=file://" & strTemplate
        End If
        Dim stdout As Stream = Console.OpenStandardOutput()
        Dim rc As Integer = RunCapture("mediainfo", lstArgs,
            Sub(strLine)
                Dim bytLine() As Byte = Encoding.UTF8.GetBytes(CodecInfo(strLine) & vbCrLf)
                stdout.Write(bytLine, 0, bytLine.Length)
            End Sub, Nothing)
        stdout.Flush()
        If strTemplate IsNot Nothing Then File.Delete(strTemplate)
        If strTemplate IsNot Nothing AndAlso strLog IsNot Nothing AndAlso File.Exists(strLog) Then File.WriteAllText(strLog, CodecInfo(File.ReadAllText(strLog)))
        If strLog IsNot Nothing Then ToWindowsText(strLog)
        Return rc
    End Function

    ' The codec text of the Windows build for the PCM WAV format tags (1, 3, extensible)
    Private Function CodecInfo(ByVal strText As String) As String
        Return Regex.Replace(strText, "#CodecInfo#([^#\r\n]*)#",
            Function(m As Match)
                Select Case m.Groups(1).Value.ToUpperInvariant()
                    Case "1" : Return "Microsoft PCM"
                    Case "3" : Return "IEEE FLOAT"
                    Case "FFFE", "00000001-0000-0010-8000-00AA00389B71", "00000003-0000-0010-8000-00AA00389B71" : Return "Extensible wave format"
                    Case Else : Return ""
                End Select
            End Function)
    End Function

    ' mkvmerge(.exe) and mkvextract(.exe) (Muxing folder): muxing, splitting, "-i" identification, "tracks" and
    ' "chapters -s" extraction; the "-r" file gets Windows line ends and no byte order mark (the program reads the
    ' chapter file by byte offsets).
    Public Function MkvToolNix(ByVal args As List(Of String)) As Integer
        Dim lstArgs As List(Of String) = args.Select(AddressOf FixPathArg).ToList()
        Dim iRedirect As Integer = lstArgs.FindIndex(Function(a) a = "-r" Or a = "--redirect-output")
        Dim rc As Integer = RunInherit(ToolName, lstArgs)
        If iRedirect >= 0 And iRedirect < lstArgs.Count - 1 Then ToWindowsText(lstArgs(iRedirect + 1))
        Return rc
    End Function

    ' oggdec.exe (Eac3to folder): "-w "out.wav" "in.ogg"" (the Windows build names the output with -w, Debian's with -o).
    Public Function OggDec(ByVal args As List(Of String)) As Integer
        Return RunInherit("oggdec", args.Select(Function(a) If(a = "-w", "-o", FixPathArg(a))))
    End Function

End Module

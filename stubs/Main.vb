' AudioMuxer stand-in program: one console program that is copied under the name of every Windows tool the program
' runs. It looks at the name it was started under (lower-cased, without extension) and does that tool's job by handing
' the work on to the Debian program that does it (see README and the file of each tool).
Module StandIn

    Public ToolName As String
    Public ToolFolder As String

    Function Main() As Integer
        Dim argv() As String = Environment.GetCommandLineArgs()
        Dim args As New List(Of String)(argv.Skip(1))

        ToolName = Path.GetFileNameWithoutExtension(argv(0)).ToLowerInvariant()
        ToolFolder = Path.GetDirectoryName(Path.GetFullPath(argv(0)))
        Console.OutputEncoding = New UTF8Encoding(False)

        Try
            Select Case True
                Case ToolName = "sox" : Return Sox(args)
                Case ToolName = "metaflac" : Return Metaflac(args)
                Case ToolName = "mediainfo" : Return MediaInfo(args)
                Case ToolName = "mkvmerge", ToolName = "mkvextract" : Return MkvToolNix(args)
                Case ToolName = "oggdec" : Return OggDec(args)
                Case ToolName = "eac3to" : Return Eac3to(args)
                Case ToolName = "spdifer" : Return Spdifer(args)
                Case ToolName = "7z" : Return SevenZip(args)
                Case ToolName = "hcenc_023" : Return HCenc(args)
                Case ToolName = "x264" : Return X264(args)
                Case ToolName = "batchmux" : Return BatchMux(args)
                Case ToolName = "muxman" : Return MuxMan(args)
                Case ToolName = "tsmuxer" : Return TsMuxeR(args)
                Case ToolName = "imgburn" : Return ImgBurn(args)
                Case ToolName.StartsWith("qaac") : Return Qaac(args)
                Case ToolName.StartsWith("neroaacdec") : Return NeroAacDec(args)
                Case ToolName.StartsWith("ffdcaenc") : Return FfdcaEnc(args)
                Case ToolName = "specweb" : Return SpecWeb(args)
                Case ToolName = "cmd" : Return Cmd(args)
            End Select
        Catch ex As Exception
            Console.Error.WriteLine(ToolName & " stand-in: " & ex.Message)
            Return 1
        End Try

        Console.Error.WriteLine("AudioMuxer stand-in: started as """ & ToolName & """, which is no tool it stands in for." & vbLf &
            "Copy it as sox.exe, metaflac(.exe), MediaInfo(.exe), mkvmerge(.exe), mkvextract(.exe), oggdec.exe, eac3to(.exe)," & vbLf &
            "spdifer.exe, 7z(.exe), HCenc_023.exe, x264.exe, BatchMux.exe, MuxMan.exe, tsMuxeR.exe, ImgBurn.exe, qaac(.exe)," & vbLf &
            "neroAacDec(.exe), ffdcaenc(.exe), SpecWeb.exe or cmd.exe (stubs/install.sh does this).")
        Return 2
    End Function

End Module

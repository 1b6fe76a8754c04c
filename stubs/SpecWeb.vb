' Stands in for SpecWeb.exe (user path, run from its own folder), the stereo to 5.1 upmixer, with ffmpeg's surround filter:
'   SpecWeb -q "source" "target"     writes the 5.1 upmix of the stereo source (.flac target as FLAC, else 24-bit WAV)
'                                    and ends with "Successfully completed" (ProgressSpecWeb looks for it)
'   SpecWeb -q -P<device> "source"   plays the upmix on an output device until it ends or is stopped
' The settings of the ini file beside the source are not read: the surround filter has none of them.
' Playing: there is no sound device here, so the upmix is decoded at its real pace to nowhere, by a copy of ffmpeg named
' "specweb" beside the stand-in: the program's Stop button kills the processes named "specweb", and Mono names a managed
' stand-in "mono-sgen".
Module SpecWebStandIn

    Public Function SpecWeb(ByVal args As List(Of String)) As Integer
        Dim lstFiles As List(Of String) = args.Where(Function(a) Not a.StartsWith("-")).Select(AddressOf FixPath).ToList()
        Dim bPlay As Boolean = args.Any(Function(a) a.StartsWith("-P"))
        If lstFiles.Count <> If(bPlay, 1, 2) OrElse Not File.Exists(lstFiles(0)) Then
            Console.WriteLine("Usage: SpecWeb -q <stereo source> <target> | SpecWeb -q -P<device> <stereo source>")
            Return 1
        End If

        If bPlay Then
            Dim strPlayer As String = Path.Combine(ToolFolder, "specweb")
            If Not File.Exists(strPlayer) Then
                File.Copy("/usr/bin/ffmpeg", strPlayer)
                Process.Start("chmod", "755 """ & strPlayer & """").WaitForExit()
            End If
            Using p As Process = Process.Start(New ProcessStartInfo(strPlayer, JoinArgs({"-nostdin", "-v", "error", "-re", "-i", lstFiles(0),
                                                                                          "-af", "surround=chl_out=5.1", "-f", "null", "-"})) With {.UseShellExecute = False})
                p.WaitForExit()
                Return 0
            End Using
        End If

        Dim lstErrors As New List(Of String)
        Dim strCodec As String = If(lstFiles(1).ToLowerInvariant().EndsWith(".flac"), "flac", "pcm_s24le")
        Dim rc As Integer = Ffmpeg({"-i", lstFiles(0), "-af", "surround=chl_out=5.1", "-c:a", strCodec, lstFiles(1)},
                                   0, Nothing, lstErrors)
        lstErrors.ForEach(AddressOf Console.WriteLine)
        If rc = 0 Then Console.WriteLine("Successfully completed")
        Return rc
    End Function

End Module

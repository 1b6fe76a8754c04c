' Stands in for neroAacDec.exe (user path, as picked in the AAC settings), the AAC decoder, with ffmpeg:
'   neroAacDec -if "input.m4a|.aac|.mp4" -of "output.wav"
' As the real decoder, it writes nothing to stdout when it worked (ProgressAACDecoder takes any text there as the
' error); errors go to stdout.
Module NeroAacDecStandIn

    Public Function NeroAacDec(ByVal args As List(Of String)) As Integer
        Dim iIn As Integer = args.IndexOf("-if")
        Dim iOut As Integer = args.IndexOf("-of")
        If iIn < 0 Or iOut < 0 Or iIn >= args.Count - 1 Or iOut >= args.Count - 1 Then
            Console.WriteLine("Usage: neroAacDec -if <input file> -of <output.wav>")
            Return 1
        End If
        Dim strInput As String = FixPath(args(iIn + 1))
        Dim info As MediaProbe = Probe(strInput)
        If info Is Nothing OrElse info.Audio().Count = 0 Then
            Console.WriteLine("Could not open input file: " & strInput)
            Return 1
        End If
        Console.Error.WriteLine("Decoding """ & strInput & """ (stand-in: ffmpeg)")
        Dim lstErrors As New List(Of String)
        If Ffmpeg({"-i", strInput, "-map", "0:a:0", "-c:a", "pcm_s16le", "-f", "wav", FixPath(args(iOut + 1))}, info.Duration, Nothing, lstErrors) <> 0 Then
            lstErrors.ForEach(AddressOf Console.WriteLine)
            Return 1
        End If
        Return 0
    End Function

End Module

' Stands in for spdifer.exe (Eac3to folder): an AC3 or DTS stream packed as IEC 61937 (S/PDIF) into a 16-bit stereo WAV.
'   spdifer "in.ac3|in.dts" "out.wav" -wav
' ffmpeg's spdif muxer makes the bursts, the stand-in writes the plain PCM WAV header around them. Progress goes to
' stderr as "NN%" lines (ProgressSPDIF reads the number before "%").
Module SpdiferStandIn

    Public Function Spdifer(ByVal args As List(Of String)) As Integer
        Dim lstFiles As List(Of String) = args.Where(Function(a) Not a.StartsWith("-")).Select(AddressOf FixPath).ToList()
        If lstFiles.Count < 2 Then
            Console.Error.WriteLine("Usage: spdifer <input.ac3|input.dts> <output.wav> -wav")
            Return 1
        End If
        Dim info As MediaProbe = Probe(lstFiles(0))
        Dim stream As Dictionary(Of String, String) = If(info Is Nothing, Nothing, info.Audio().FirstOrDefault())
        If stream Is Nothing OrElse Not {"ac3", "dts", "eac3"}.Contains(Value(stream, "codec_name")) Then
            Console.Error.WriteLine("Error: """ & lstFiles(0) & """ is no AC3 or DTS stream.")
            Return 1
        End If

        Dim strRaw As String = lstFiles(1) & ".stand-in.raw"
        Dim lstErrors As New List(Of String)
        Dim rc As Integer = Ffmpeg({"-i", lstFiles(0), "-map", "0:" & Value(stream, "index"), "-c", "copy", "-f", "spdif", strRaw},
                                   info.Duration, Sub(iPercent) Console.Error.WriteLine(iPercent & "%"), lstErrors)
        If rc <> 0 Then
            lstErrors.ForEach(Sub(strLine) Console.Error.WriteLine(strLine))
            File.Delete(strRaw)
            Return rc
        End If
        WrapRawPcm(strRaw, lstFiles(1), 2, CInt(Num(stream, "sample_rate")), 16, 3, False, False)
        Console.Error.WriteLine(Value(stream, "codec_name").ToUpperInvariant() & " stream written as S/PDIF WAV """ & lstFiles(1) & """.")
        Return 0
    End Function

End Module

' Test input made at test time with the Debian tools (sox, ffmpeg, ...), in a folder of the test's own
Public Module Media
    Public Function NewFolder() As String
        Dim d = Path.Combine(Path.GetTempPath(), "am-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ' Runs a tool and fails the test when it fails; returns its standard output
    Public Function Tool(ByVal exe As String, ByVal args As String) As String
        Dim p As New Process()
        p.StartInfo = New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        p.Start()
        Dim errText = p.StandardError.ReadToEndAsync()
        Dim out = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        If p.ExitCode <> 0 Then Throw New Exception(exe & " " & args & " failed: " & errText.Result)
        Return out
    End Function

    ' A tone of the given length, channels, rate and bits; the extension picks the format (.wav, .flac, ...)
    Public Function Tone(ByVal file As String, ByVal seconds As Double, Optional ByVal channels As Integer = 2, Optional ByVal rate As Integer = 48000, Optional ByVal bits As Integer = 16) As String
        Tool("sox", String.Format(Globalization.CultureInfo.InvariantCulture, "-n -c {0} -r {1} -b {2} ""{3}"" synth {4} sine 440", channels, rate, bits, file, seconds))
        Return file
    End Function

    ' Length in seconds, channels, rate of an audio file, as sox reads it
    Public Function Seconds(ByVal file As String) As Double
        Return Double.Parse(Tool("soxi", "-D """ & file & """").Trim(), Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function Channels(ByVal file As String) As Integer
        Return CInt(Tool("soxi", "-c """ & file & """").Trim())
    End Function
End Module

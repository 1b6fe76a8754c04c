' Shared helpers of the stand-ins: starting the Debian programs (output passed on or read line by line), ffmpeg with a
' percent callback, ffprobe, the code's "\" paths, WAV/W64 headers and channel masks, CRLF log files.
Module Common

    Public ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

#Region "Paths and arguments"
    ' The program builds paths with "\" (glbAppDataPath & "\Encoding\..."); the Debian programs need "/".
    Public Function FixPath(ByVal strPath As String) As String
        Return strPath.Replace("\", "/")
    End Function

    ' For arguments handed on unchanged: only a "\" path (whole argument, after "=" or after "N:") whose folder exists
    ' is turned into a "/" path; everything else stays as it is.
    Public Function FixPathArg(ByVal strArg As String) As String
        If Not strArg.Contains("\") Then Return strArg
        For Each iStart As Integer In {0, strArg.IndexOf("=") + 1, strArg.IndexOf(":") + 1}
            Dim strPart As String = FixPath(strArg.Substring(iStart))
            Dim strDir As String = Path.GetDirectoryName(strPart)
            If File.Exists(strPart) Or Directory.Exists(strPart) Or (strDir <> "" AndAlso Directory.Exists(strDir)) Then
                Return strArg.Substring(0, iStart) & strPart
            End If
        Next
        Return strArg
    End Function

    ' Mono splits ProcessStartInfo.Arguments like a shell without expansion: quote every argument.
    Public Function JoinArgs(ByVal args As IEnumerable(Of String)) As String
        Return String.Join(" ", args.Select(Function(a) """" & a.Replace("\", "\\").Replace("""", "\""") & """"))
    End Function
#End Region

#Region "Running the Debian programs"
    ' The Debian program of that name from PATH, never a stand-in of the same name in the working or own folder
    ' (Mono looks in the working folder first).
    Public Function Which(ByVal strName As String) As String
        For Each strDir As String In (If(Environment.GetEnvironmentVariable("PATH"), "") & ":/usr/bin:/bin").Split(":"c)
            If strDir.StartsWith("/") AndAlso File.Exists(Path.Combine(strDir, strName)) Then
                Dim strFull As String = Path.GetFullPath(strDir).TrimEnd("/"c)
                If strFull <> ToolFolder.TrimEnd("/"c) And strFull <> Environment.CurrentDirectory.TrimEnd("/"c) Then Return Path.Combine(strDir, strName)
            End If
        Next
        Return "/usr/bin/" & strName
    End Function

    ' Output and exit code of the program are passed on as they are (the child writes to our stdout/stderr).
    Public Function RunInherit(ByVal strExe As String, ByVal args As IEnumerable(Of String)) As Integer
        Using p As Process = Process.Start(New ProcessStartInfo(Which(strExe), JoinArgs(args)) With {.UseShellExecute = False})
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ' Each output line goes to its handler; a stream without handler is passed on as it is.
    Public Function RunCapture(ByVal strExe As String, ByVal args As IEnumerable(Of String), ByVal onOut As Action(Of String), ByVal onErr As Action(Of String)) As Integer
        Dim psi As New ProcessStartInfo(Which(strExe), JoinArgs(args)) With {.UseShellExecute = False,
            .RedirectStandardOutput = onOut IsNot Nothing, .RedirectStandardError = onErr IsNot Nothing}
        Using p As New Process With {.StartInfo = psi}
            If onOut IsNot Nothing Then AddHandler p.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then onOut(e.Data)
            If onErr IsNot Nothing Then AddHandler p.ErrorDataReceived, Sub(s, e) If e.Data IsNot Nothing Then onErr(e.Data)
            p.Start()
            If onOut IsNot Nothing Then p.BeginOutputReadLine()
            If onErr IsNot Nothing Then p.BeginErrorReadLine()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ' ffmpeg quietly; its error lines are collected, the progress (out_time) is turned into a percent of dDuration.
    Public Function Ffmpeg(ByVal args As IEnumerable(Of String), ByVal dDuration As Double, ByVal onPercent As Action(Of Integer), ByVal lstErrors As List(Of String)) As Integer
        Dim iLast As Integer = -1
        Dim lstArgs As New List(Of String) From {"-hide_banner", "-nostdin", "-y", "-v", "error", "-nostats", "-progress", "pipe:1"}
        lstArgs.AddRange(args)
        Return RunCapture("ffmpeg", lstArgs,
            Sub(strLine)
                Dim iPercent As Integer = -1
                If strLine.StartsWith("out_time_us=") And dDuration > 0 Then
                    Dim lngUs As Long
                    If Long.TryParse(strLine.Substring(12), lngUs) Then iPercent = CInt(Math.Min(99, Math.Max(0, lngUs / 10000.0 / dDuration)))
                ElseIf strLine = "progress=end" Then
                    iPercent = 100
                End If
                If iPercent > iLast And onPercent IsNot Nothing Then
                    iLast = iPercent
                    onPercent(iPercent)
                End If
            End Sub,
            Sub(strLine)
                If lstErrors IsNot Nothing Then lstErrors.Add(strLine)
            End Sub)
    End Function
#End Region

#Region "ffprobe"
    ' Streams: the tracks in file order (no data or attachment streams), each with ffmpeg's "index".
    Public Class MediaProbe
        Public Format As New Dictionary(Of String, String)
        Public Streams As New List(Of Dictionary(Of String, String))

        Public ReadOnly Property Duration As Double
            Get
                Return Num(Format, "duration")
            End Get
        End Property

        Public Function Audio() As List(Of Dictionary(Of String, String))
            Return Streams.Where(Function(s) Value(s, "codec_type") = "audio").ToList()
        End Function
    End Class

    Public Function Value(ByVal dict As Dictionary(Of String, String), ByVal strKey As String) As String
        Dim strValue As String = Nothing
        If dict IsNot Nothing AndAlso dict.TryGetValue(strKey, strValue) AndAlso strValue <> "N/A" Then Return strValue
        Return ""
    End Function

    Public Function Num(ByVal dict As Dictionary(Of String, String), ByVal strKey As String) As Double
        Dim dValue As Double
        Double.TryParse(Value(dict, strKey), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dValue)
        Return dValue
    End Function

    ' Nothing when ffprobe does not know the file.
    Public Function Probe(ByVal strFile As String) As MediaProbe
        Dim result As New MediaProbe
        Dim current As Dictionary(Of String, String) = Nothing
        Dim bProgram As Boolean = False
        Dim rc As Integer = RunCapture("ffprobe", {"-v", "error", "-show_entries",
            "format=format_name,duration,bit_rate:stream=index,codec_type,codec_name,profile,channels,channel_layout,sample_rate," &
            "bits_per_raw_sample,bits_per_sample,sample_fmt,bit_rate,width,height,r_frame_rate,display_aspect_ratio:stream_tags=language",
            strFile},
            Sub(strLine)
                If strLine = "[PROGRAM]" Or strLine = "[/PROGRAM]" Then
                    bProgram = strLine = "[PROGRAM]"
                    current = Nothing
                ElseIf bProgram Then
                    ' the streams of a program come again at the top level
                ElseIf strLine = "[STREAM]" Then
                    current = New Dictionary(Of String, String)
                    result.Streams.Add(current)
                ElseIf strLine = "[FORMAT]" Then
                    current = result.Format
                ElseIf strLine.Contains("=") And current IsNot Nothing Then
                    current(strLine.Substring(0, strLine.IndexOf("=")).Replace("TAG:", "")) = strLine.Substring(strLine.IndexOf("=") + 1)
                End If
            End Sub, Sub(strLine)
                     End Sub)
        result.Streams.RemoveAll(Function(st) Value(st, "codec_type") = "data" Or Value(st, "codec_type") = "attachment")
        If rc <> 0 Or result.Streams.Count = 0 Then Return Nothing
        Return result
    End Function

    ' Bits of the decoded samples: lossless sources keep theirs, lossy ones give 24.
    Public Function SourceBits(ByVal stream As Dictionary(Of String, String)) As Integer
        Dim iBits As Integer = CInt(Num(stream, "bits_per_raw_sample"))
        If iBits = 0 And Value(stream, "codec_name").StartsWith("pcm_") Then iBits = CInt(Num(stream, "bits_per_sample"))
        If iBits = 0 Then iBits = If(Value(stream, "sample_fmt").StartsWith("s16"), 16, 24)
        Return If(iBits <= 16, 16, 24)
    End Function

    ' "0:00:03"
    Public Function HMS(ByVal dSeconds As Double) As String
        Dim ts As TimeSpan = TimeSpan.FromSeconds(Math.Round(dSeconds))
        Return CInt(Math.Floor(ts.TotalHours)) & ":" & ts.Minutes.ToString("00") & ":" & ts.Seconds.ToString("00")
    End Function
#End Region

#Region "Channels, WAV and W64"
    Private ReadOnly ChannelBits As New Dictionary(Of String, Integer) From {
        {"FL", &H1}, {"FR", &H2}, {"FC", &H4}, {"LFE", &H8}, {"BL", &H10}, {"BR", &H20}, {"FLC", &H40}, {"FRC", &H80},
        {"BC", &H100}, {"SL", &H200}, {"SR", &H400}}

    Private ReadOnly Layouts As New Dictionary(Of String, String) From {
        {"mono", "FC"}, {"stereo", "FL FR"}, {"2.1", "FL FR LFE"}, {"3.0", "FL FR FC"}, {"3.0(back)", "FL FR BC"},
        {"4.0", "FL FR FC BC"}, {"quad", "FL FR BL BR"}, {"quad(side)", "FL FR SL SR"}, {"3.1", "FL FR FC LFE"},
        {"5.0", "FL FR FC BL BR"}, {"5.0(side)", "FL FR FC SL SR"}, {"4.1", "FL FR FC LFE BC"}, {"5.1", "FL FR FC LFE BL BR"},
        {"5.1(side)", "FL FR FC LFE SL SR"}, {"6.0", "FL FR FC BC SL SR"}, {"6.1", "FL FR FC LFE BC SL SR"},
        {"6.1(back)", "FL FR FC LFE BL BR BC"}, {"7.0", "FL FR FC BL BR SL SR"}, {"7.1", "FL FR FC LFE BL BR SL SR"},
        {"7.1(wide)", "FL FR FC LFE BL BR FLC FRC"}, {"7.1(wide-side)", "FL FR FC LFE FLC FRC SL SR"}}

    Private ReadOnly DefaultLayouts() As String = {"", "mono", "stereo", "2.1", "quad", "5.0", "5.1", "6.1", "7.1"}

    ' The layout ffmpeg gives a stream (its own name, or the default one for the channel count).
    Public Function LayoutOf(ByVal stream As Dictionary(Of String, String)) As String
        Dim strLayout As String = Value(stream, "channel_layout")
        Dim iChannels As Integer = CInt(Num(stream, "channels"))
        If Layouts.ContainsKey(strLayout) AndAlso Layouts(strLayout).Split(" "c).Length = iChannels Then Return strLayout
        If iChannels >= 1 And iChannels <= 8 Then Return DefaultLayouts(iChannels)
        Return ""
    End Function

    Public Function LayoutChannels(ByVal strLayout As String) As String()
        If Layouts.ContainsKey(strLayout) Then Return Layouts(strLayout).Split(" "c)
        Return New String() {}
    End Function

    Public Function DefaultLayout(ByVal iChannels As Integer) As String
        If iChannels >= 1 And iChannels <= 8 Then Return DefaultLayouts(iChannels)
        Return ""
    End Function

    Public Function ChannelMask(ByVal strLayout As String) As Integer
        Return LayoutChannels(strLayout).Sum(Function(c) ChannelBits(c))
    End Function

    Public Function ChannelBit(ByVal strChannel As String) As Integer
        Return ChannelBits(strChannel)
    End Function

    ' Writes a WAV (plain or WAVE_FORMAT_EXTENSIBLE) or W64 file around raw little-endian PCM and deletes the raw file.
    Public Sub WrapRawPcm(ByVal strRaw As String, ByVal strOut As String, ByVal iChannels As Integer, ByVal iRate As Integer,
                          ByVal iBits As Integer, ByVal iMask As Integer, ByVal bExtensible As Boolean, ByVal bW64 As Boolean)
        Dim lngData As Long = New FileInfo(strRaw).Length
        Dim iBlock As Integer = iChannels * iBits \ 8
        Using fs As New FileStream(strOut, FileMode.Create, FileAccess.Write), w As New BinaryWriter(fs)
            Dim fmt As New MemoryStream
            Using f As New BinaryWriter(fmt)
                f.Write(CUShort(If(bExtensible, &HFFFE, 1)))
                f.Write(CShort(iChannels))
                f.Write(iRate)
                f.Write(iRate * iBlock)
                f.Write(CShort(iBlock))
                f.Write(CShort(iBits))
                If bExtensible Then
                    f.Write(CShort(22))
                    f.Write(CShort(iBits))
                    f.Write(iMask)
                    f.Write(New Guid("00000001-0000-0010-8000-00aa00389b71").ToByteArray())
                End If
            End Using
            Dim bytFmt() As Byte = fmt.ToArray()
            If bW64 Then
                Dim guidRiff As New Guid("66666972-912e-11cf-a5d6-28db04c10000")
                Dim guidWave As New Guid("65766177-acf3-11d3-8cd1-00c04f8edb8a")
                Dim guidFmt As New Guid("20746d66-acf3-11d3-8cd1-00c04f8edb8a")
                Dim guidData As New Guid("61746164-acf3-11d3-8cd1-00c04f8edb8a")
                Dim iFmtPadded As Integer = (bytFmt.Length + 7) And Not 7
                w.Write(guidRiff.ToByteArray()) : w.Write(CLng(40 + 24 + iFmtPadded + 24 + lngData))
                w.Write(guidWave.ToByteArray())
                w.Write(guidFmt.ToByteArray()) : w.Write(CLng(24 + bytFmt.Length)) : w.Write(bytFmt)
                w.Write(New Byte(iFmtPadded - bytFmt.Length - 1) {})
                w.Write(guidData.ToByteArray()) : w.Write(CLng(24 + lngData))
            Else
                w.Write(Encoding.ASCII.GetBytes("RIFF")) : w.Write(CUInt(Math.Min(UInteger.MaxValue, 4 + 8 + bytFmt.Length + 8 + lngData)))
                w.Write(Encoding.ASCII.GetBytes("WAVE"))
                w.Write(Encoding.ASCII.GetBytes("fmt ")) : w.Write(bytFmt.Length) : w.Write(bytFmt)
                w.Write(Encoding.ASCII.GetBytes("data")) : w.Write(CUInt(Math.Min(UInteger.MaxValue, lngData)))
            End If
            w.Flush()
            Using raw As New FileStream(strRaw, FileMode.Open, FileAccess.Read)
                raw.CopyTo(fs)
            End Using
        End Using
        File.Delete(strRaw)
    End Sub
#End Region

#Region "Text files"
    ' Windows line ends, optional leading UTF-8 byte order mark removed (the program reads Latin-1 text by offsets).
    Public Sub ToWindowsText(ByVal strFile As String)
        If Not File.Exists(strFile) Then Return
        Dim bytText() As Byte = File.ReadAllBytes(strFile)
        Dim iStart As Integer = If(bytText.Length >= 3 AndAlso bytText(0) = &HEF AndAlso bytText(1) = &HBB AndAlso bytText(2) = &HBF, 3, 0)
        Dim lst As New List(Of Byte)(bytText.Length + 64)
        For i As Integer = iStart To bytText.Length - 1
            If bytText(i) = 10 And (i = 0 OrElse bytText(i - 1) <> 13) Then lst.Add(13)
            lst.Add(bytText(i))
        Next
        File.WriteAllBytes(strFile, lst.ToArray())
    End Sub
#End Region

End Module

' Stands in for ffdcaenc (user path: ffdcaenc*.exe as picked in the ffdcaenc settings), the DTS encoder, with ffmpeg's
' DTS (dca) encoder:
'   ffdcaenc -m -0 "L.wav" -1 "R.wav" -2 "C.wav" -3 "LFE.wav" -4 "SL.wav" -5 "SR.wav" -o "out.dts" -b 1536 [-e] [-r]
'   ffdcaenc -i "input.wav" -o "out.dts" -b 1536 [-e] [-r]
'     -m: mono inputs by channel index (missing ones left out), -b: kbps (1536/768 at 48 kHz: DVD frames of 2013/1006
'     bytes), -e: little-endian words,
'     -r: 14-bit words in 2048-byte frames (DTS for audio CD, 1234 kbps at 44.1 kHz; the WAV header is added later).
' Progress goes to stderr as "Encoding... m:ss [xx.x%]" lines, and "Done." ends a run that worked.
Module FfdcaencStandIn

    Public Function FfdcaEnc(ByVal args As List(Of String)) As Integer
        Dim strOutput As String = ""
        Dim iKbps As Integer = 1536
        Dim bLittle As Boolean = args.Contains("-e")
        Dim b14 As Boolean = args.Contains("-r")
        Dim monos(5) As String
        Dim strInput As String = ""
        For i As Integer = 0 To args.Count - 2
            Select Case args(i)
                Case "-o" : strOutput = FixPath(args(i + 1))
                Case "-b" : iKbps = CInt(Val(args(i + 1)))
                Case "-i" : strInput = FixPath(args(i + 1))
                Case "-0", "-1", "-2", "-3", "-4", "-5" : monos(CInt(args(i).Substring(1))) = FixPath(args(i + 1))
            End Select
        Next
        If strOutput = "" Or (strInput = "" And monos.All(Function(m) m Is Nothing)) Then
            Console.Error.WriteLine("Usage: ffdcaenc -i <input.wav> | -m -0 <L.wav> ... -5 <SR.wav>  -o <output.dts> -b <kbps> [-e] [-r]")
            Return 1
        End If

        Dim lstArgs As New List(Of String)
        Dim dDuration As Double = 0
        Dim iRate As Integer = 48000
        If strInput <> "" Then
            Dim info As MediaProbe = Probe(strInput)
            If info Is Nothing Then
                Console.Error.WriteLine("Error: can't read """ & strInput & """")
                Return 1
            End If
            dDuration = info.Duration
            iRate = CInt(Num(info.Audio()(0), "sample_rate"))
            lstArgs.AddRange({"-i", strInput})
        Else
            ' the mono files joined into one stream of the layout they make
            Dim names() As String = {"FL", "FR", "FC", "LFE", "SL", "SR"}
            Dim lstMap As New List(Of String)
            Dim lstPresent As New List(Of String)
            For i As Integer = 0 To 5
                If monos(i) IsNot Nothing Then
                    Dim info As MediaProbe = Probe(monos(i))
                    If info Is Nothing Then
                        Console.Error.WriteLine("Error: can't read """ & monos(i) & """")
                        Return 1
                    End If
                    dDuration = Math.Max(dDuration, info.Duration)
                    iRate = CInt(Num(info.Audio()(0), "sample_rate"))
                    lstMap.Add(lstPresent.Count & ".0-" & names(i))
                    lstPresent.Add(names(i))
                    lstArgs.AddRange({"-i", monos(i)})
                End If
            Next
            Dim strLayout As String = {"mono", "stereo", "2.1", "3.0", "3.1", "quad(side)", "5.0(side)", "5.1(side)"}.FirstOrDefault(
                Function(l) LayoutChannels(l).OrderBy(Function(c) c).SequenceEqual(lstPresent.Select(Function(c) If(lstPresent.Count = 1, "FC", c)).OrderBy(Function(c) c)))
            If strLayout Is Nothing Then strLayout = "5.1(side)"
            If lstPresent.Count = 1 Then
                lstArgs.AddRange({"-filter_complex", "[0:a]aformat=channel_layouts=mono[a]", "-map", "[a]"})
            Else
                lstArgs.AddRange({"-filter_complex", String.Concat(Enumerable.Range(0, lstPresent.Count).Select(Function(k) "[" & k & ":a]")) &
                                  "join=inputs=" & lstPresent.Count & ":channel_layout=" & strLayout & ":map=" & String.Join("|", lstMap) & "[a]", "-map", "[a]"})
            End If
        End If
        If b14 Then iKbps = 1792 * 8 * iRate \ 512 \ 1000
        ' DVD frame sizes as the real encoder writes them at 48 kHz: 2013 bytes (1536 kbps), 1006 bytes (768 kbps); ffmpeg's
        ' frames are whole 32-bit words, so they are made a few bytes smaller and padded to that size (WriteDts)
        Dim iFrame As Integer = 0
        If Not b14 And iRate = 48000 And (iKbps = 1536 Or iKbps = 768) Then
            iFrame = If(iKbps = 1536, 2013, 1006)
            iKbps = If(iKbps = 1536, 1508, 752)
        End If
        Dim strRaw As String = strOutput & ".stand-in.dts"
        lstArgs.AddRange({"-c:a", "dca", "-strict", "-2", "-b:a", iKbps & "k", "-f", "dts", strRaw})

        Dim lstErrors As New List(Of String)
        Dim rc As Integer = Ffmpeg(lstArgs, dDuration, Sub(iPercent) Console.Error.WriteLine("Encoding... " & HMS(dDuration * iPercent / 100).Substring(2) &
                                   " [" & iPercent & ".0%]"), lstErrors)
        If rc <> 0 Then
            lstErrors.ForEach(Sub(l) Console.Error.WriteLine("Error: " & l))
            If File.Exists(strRaw) Then File.Delete(strRaw)
            Return 1
        End If
        WriteDts(strRaw, strOutput, bLittle, b14, iFrame)
        File.Delete(strRaw)
        Console.Error.WriteLine("Done.")
        Return 0
    End Function

    ' The big-endian 16-bit stream of ffmpeg as it is, byte-swapped (-e) and/or as 14-bit words, each frame padded to
    ' 2048 bytes (-r).
    Private Sub WriteDts(ByVal strRaw As String, ByVal strOutput As String, ByVal bLittle As Boolean, ByVal b14 As Boolean, ByVal iFrame As Integer)
        Dim bytIn() As Byte = File.ReadAllBytes(strRaw)
        Using fs As New FileStream(strOutput, FileMode.Create, FileAccess.Write)
            If Not b14 Then
                If iFrame > 0 Then bytIn = PadFrames(bytIn, iFrame)
                If bLittle Then
                    For i As Integer = 0 To bytIn.Length - 2 Step 2
                        Dim bytTemp As Byte = bytIn(i)
                        bytIn(i) = bytIn(i + 1)
                        bytIn(i + 1) = bytTemp
                    Next
                End If
                fs.Write(bytIn, 0, bytIn.Length)
                Return
            End If
            Dim iPos As Integer = 0
            While iPos + 8 <= bytIn.Length
                Dim iSize As Integer = (((bytIn(iPos + 5) And 3) << 12) Or (CInt(bytIn(iPos + 6)) << 4) Or (bytIn(iPos + 7) >> 4)) + 1
                Dim iSamples As Integer = ((((bytIn(iPos + 4) And 1) << 6) Or (bytIn(iPos + 5) >> 2)) + 1) * 32
                iSize = Math.Min(iSize, bytIn.Length - iPos)
                Dim lstFrame As New List(Of Byte)
                Dim lngBits As Long = 0
                Dim iBits As Integer = 0
                For i As Integer = iPos To iPos + iSize - 1
                    lngBits = (lngBits << 8) Or bytIn(i)
                    iBits += 8
                    While iBits >= 14
                        AddWord(lstFrame, CInt((lngBits >> (iBits - 14)) And &H3FFF), bLittle)
                        iBits -= 14
                    End While
                Next
                If iBits > 0 Then AddWord(lstFrame, CInt((lngBits << (14 - iBits)) And &H3FFF), bLittle)
                While lstFrame.Count < iSamples * 4
                    lstFrame.Add(0)
                End While
                fs.Write(lstFrame.ToArray(), 0, lstFrame.Count)
                iPos += iSize
            End While
        End Using
    End Sub

    ' Each frame padded with zeros to iFrame bytes, its frame size field (FSIZE = bytes - 1) set to match.
    Private Function PadFrames(ByVal bytIn() As Byte, ByVal iFrame As Integer) As Byte()
        Dim lstOut As New List(Of Byte)
        Dim iPos As Integer = 0
        While iPos + 8 <= bytIn.Length
            Dim iSize As Integer = Math.Min((((bytIn(iPos + 5) And 3) << 12) Or (CInt(bytIn(iPos + 6)) << 4) Or (bytIn(iPos + 7) >> 4)) + 1, bytIn.Length - iPos)
            Dim bytFrame(Math.Max(iFrame, iSize) - 1) As Byte
            Array.Copy(bytIn, iPos, bytFrame, 0, iSize)
            Dim iField As Integer = bytFrame.Length - 1
            bytFrame(5) = CByte((bytFrame(5) And &HFC) Or ((iField >> 12) And 3))
            bytFrame(6) = CByte((iField >> 4) And 255)
            bytFrame(7) = CByte((bytFrame(7) And &HF) Or ((iField And &HF) << 4))
            lstOut.AddRange(bytFrame)
            iPos += iSize
        End While
        Return lstOut.ToArray()
    End Function

    ' A 14-bit word sign-extended to 16 bits.
    Private Sub AddWord(ByVal lstFrame As List(Of Byte), ByVal iWord As Integer, ByVal bLittle As Boolean)
        If (iWord And &H2000) <> 0 Then iWord = iWord Or &HC000
        Dim bytHigh As Byte = CByte((iWord >> 8) And 255)
        Dim bytLow As Byte = CByte(iWord And 255)
        If bLittle Then
            lstFrame.Add(bytLow) : lstFrame.Add(bytHigh)
        Else
            lstFrame.Add(bytHigh) : lstFrame.Add(bytLow)
        End If
    End Sub

End Module

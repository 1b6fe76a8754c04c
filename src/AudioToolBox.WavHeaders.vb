' Copies WAV data under a header with corrected sizes, or under a fixed header starting at a DTS
' sync word, and packs and unpacks little-endian integers for those headers. Reads channel count,
' bit depth and channel mask from WAV, Wave64, MLP and FLAC sources, and patches the mask and
' valid-bits fields of extensible WAV headers in place. Turns a channel mask into channel-layout
' strings and back, and builds FLAC tag arguments from them. Several routines run mkvmerge,
' eac3to, metaflac or Qaac hidden and wait for them. They first change the current directory to
' the tool's folder, read the log or tag file the run leaves there, and then restore the previous
' directory.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class AudioToolBox
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the 8-byte little-endian form by padding the hex text of the value to 16 digits and
    ''' reading the digit pairs from the right. For example, 1000 gives "00000000000003E8", which
    ''' becomes E8 03 00 00 00 00 00 00.
    ''' </summary>
    Public Shared Function ConvertToLittle8(ByVal iDouble As Double) As Byte()
        Dim bytReturnValue() As Byte
        Dim j As Integer
        Dim strHex As String = ""
        Dim strHexTemp As String = ""

        ReDim bytReturnValue(7)
        strHex = Hex(iDouble)

        For j = 1 To 16 - Len(strHex)
            strHexTemp &= "0"
        Next
        strHexTemp &= strHex

        ' Byte j takes the pair that starts at character (7-j)*2+1, so byte 0 is the last pair and
        ' byte 7 is the first.
        For j = 0 To 7
            bytReturnValue(j) = CByte("&H" & Mid(strHexTemp, ((7 - j) * 2) + 1, 2))
        Next

        Return bytReturnValue
    End Function

    ''' <summary>
    ''' This is the 4-byte version of ConvertToLittle8. 1000 pads to "000003E8": j=0 reads position
    ''' 7 ("E8"), j=1 reads position 5 ("03"), and the rest read "00", giving E8 03 00 00.
    ''' </summary>
    Public Shared Function ConvertToLittle(ByVal iDouble As Double) As Byte()
        Dim bytReturnValue() As Byte
        Dim j As Integer
        Dim strHex As String = ""
        Dim strHexTemp As String = ""

        ReDim bytReturnValue(3)
        strHex = Hex(iDouble)

        ' Pads to exactly 8 hex digits. The loop runs zero times when the hex text already has 8
        ' or more digits.
        For j = 1 To 8 - Len(strHex)
            strHexTemp &= "0"
        Next
        strHexTemp &= strHex

        For j = 0 To 3
            bytReturnValue(j) = CByte("&H" & Mid(strHexTemp, ((3 - j) * 2) + 1, 2))
        Next

        Return bytReturnValue
    End Function

    ''' <summary>
    ''' Reads from the last byte back to the first, multiplying by 256 each step. For E8 03, j=1
    ''' gives 3 and j=0 gives 3*256+232 = 1000.
    ''' </summary>
    Public Shared Function ConvertFromLittle(ByVal ParamArray b() As Byte) As Long
        'Unsigned little endian bytes to a number
        Dim lngReturnValue As Long = 0
        Dim j As Integer

        For j = UBound(b) To 0 Step -1
            lngReturnValue = lngReturnValue * 256 + b(j)
        Next

        Return lngReturnValue
    End Function

    Public Shared Function ChangeWAVHeader(ByVal strFile As String, ByVal strArg2 As String) As Boolean
        'Writes strFile to strArg2 with the RIFF and data sizes set to the real length of the data
        Return CopyWavData(strFile, strArg2, False)
    End Function

    Public Shared Function ChangeDTSHeader(ByVal strSource As String, ByVal strTarget As String) As Boolean
        'Writes the DTS wav strSource to strTarget as a wav (44-byte header) whose data starts at the first 14-bit DTS sync word
        Return CopyWavData(strSource, strTarget, True)
    End Function

    ''' <summary>
    ''' Both public header routines share this method. It returns False when no data marker is found
    ''' in the first 64 KB, when DTS mode finds no sync word, or when any I/O step throws.
    ''' </summary>
    Private Shared Function CopyWavData(ByVal strSource As String, ByVal strTarget As String, ByVal bFromDTSSync As Boolean) As Boolean
        Dim bytHeader() As Byte
        ' A 1 MB buffer is used both for the sync-word search and for the copy, so neither needs
        ' the whole file in memory.
        Dim bytBuffer(1048575) As Byte
        Dim lngStart, lngEnd, lngSize As Long
        Dim iRead, i As Integer
        Dim bFound As Boolean = False

        Try
            Using reader As New FileStream(strSource, FileMode.Open, FileAccess.Read)
                'Find the "data" chunk in the header, even when the sizes in the header are wrong
                ReDim bytHeader(CInt(Math.Min(reader.Length, 65536)) - 1)
                reader.Read(bytHeader, 0, bytHeader.Length)
                ' The scan starts at offset 12 to skip the RIFF id, size and form type. It moves
                ' one byte at a time instead of jumping from chunk to chunk.
                lngStart = 12
                Do Until lngStart + 8 > bytHeader.Length OrElse ConvertFromLittle(bytHeader(lngStart), bytHeader(lngStart + 1), bytHeader(lngStart + 2), bytHeader(lngStart + 3)) = 1635017060
                    lngStart += 1
                Loop
                ' The scan ran out of bytes: fewer than 8 remain for a chunk id and size, so there
                ' is no usable data chunk.
                If lngStart + 8 > bytHeader.Length Then Return False
                lngSize = ConvertFromLittle(bytHeader(lngStart + 4), bytHeader(lngStart + 5), bytHeader(lngStart + 6), bytHeader(lngStart + 7))
                ' lngStart now points at the first payload byte. By default lngEnd is end of file,
                ' so any trailing bytes count as data.
                lngStart += 8
                lngEnd = reader.Length

                If bFromDTSSync Then
                    ' The declared data size is trusted only when it is positive and fits inside
                    ' the file.
                    If lngSize > 0 And lngStart + lngSize <= lngEnd Then lngEnd = lngStart + lngSize
                    'Search FF 1F 00 E8 Fx 07
                    Do Until bFound Or lngStart + 6 > lngEnd
                        reader.Seek(lngStart, SeekOrigin.Begin)
                        iRead = reader.Read(bytBuffer, 0, CInt(Math.Min(bytBuffer.Length, lngEnd - lngStart)))
                        i = 0
                        ' A match needs six bytes, so the inner scan stops at i = iRead-5. Adding
                        ' that to lngStart makes the next window re-read the last five bytes,
                        ' which catches a sync word that straddles two windows.
                        Do Until bFound Or i + 6 > iRead
                            If bytBuffer(i) = &HFF And bytBuffer(i + 1) = &H1F And bytBuffer(i + 2) = 0 And bytBuffer(i + 3) = &HE8 And (bytBuffer(i + 4) And &HF0) = &HF0 And bytBuffer(i + 5) = &H7 Then
                                bFound = True
                            Else
                                i += 1
                            End If
                        Loop
                        ' When the sync is found, i is its offset in the window, so lngStart lands
                        ' exactly on the sync word. The copy below then starts there.
                        lngStart += i
                    Loop
                    If Not bFound Then Return False
                    ' The fixed 44-byte header has zeros at offsets 4 and 40. Those slots are
                    ' filled by the two size writes below.
                    bytHeader = New Byte() {&H52, &H49, &H46, &H46, 0, 0, 0, 0, &H57, &H41, &H56, &H45, &H66, &H6D, &H74, &H20, _
                                            &H10, 0, 0, 0, &H1, 0, &H2, 0, &H44, &HAC, 0, 0, &H10, &HB1, &H2, 0, &H4, 0, &H10, 0, _
                                            &H64, &H61, &H74, &H61, 0, 0, 0, 0}
                Else
                    ' Keeps every byte before the payload, including fmt and any other chunks. The
                    ' header therefore ends with the data chunk's own size field, which the next
                    ' step overwrites through its last 4 bytes.
                    ReDim Preserve bytHeader(CInt(lngStart) - 1)
                End If

                'Sizes of RIFF and data
                Array.Copy(ConvertToLittle(Mod4Gb(bytHeader.Length - 8 + lngEnd - lngStart)), 0, bytHeader, 4, 4)
                Array.Copy(ConvertToLittle(Mod4Gb(lngEnd - lngStart)), 0, bytHeader, bytHeader.Length - 4, 4)

                Using writer As New FileStream(strTarget, FileMode.Create, FileAccess.Write)
                    writer.Write(bytHeader, 0, bytHeader.Length)
                    reader.Seek(lngStart, SeekOrigin.Begin)
                    ' Copies only the range lngStart to lngEnd and stops early if a read returns
                    ' nothing. The sizes written above can then exceed what was really copied.
                    Do While lngStart < lngEnd
                        iRead = reader.Read(bytBuffer, 0, CInt(Math.Min(bytBuffer.Length, lngEnd - lngStart)))
                        If iRead <= 0 Then Exit Do
                        writer.Write(bytBuffer, 0, iRead)
                        lngStart += iRead
                    Loop
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows this form again. If the shared minimized flag is set, it also shows the owner and
    ''' clears the flag so the next call does not repeat it.
    ''' </summary>
    Private Sub ShowMainForm()
        Me.Visible = True
        If AudioMuxer.glbWindowMinimized Then
            If Not Owner Is Nothing Then Owner.Visible = True
            AudioMuxer.glbWindowMinimized = False
        End If
    End Sub

    ''' <summary>
    ''' Runs mkvmerge's identify mode with its report sent to mkvmerge.log in the Muxing folder, and
    ''' returns that text. It returns an empty string if the folder cannot be entered or the log is
    ''' missing or unreadable.
    ''' </summary>
    Public Function ExtractInfoForMKV(ByVal strInputFile As String) As String
        Dim bPathOK As Boolean
        Dim strLogContent As String = ""

        Dim strMuxingPath As String = glbAppDataPath & "\Muxing"
        Dim PreviousDirectory As String

        PreviousDirectory = System.Environment.CurrentDirectory
        ' The log name on the command line and in ReadAllText is relative, so the working
        ' directory must be the Muxing folder.
        bPathOK = ChangeDirectory(strMuxingPath)
        If bPathOK = False Then
            Return strLogContent
        End If

        ' Strips quotes so the path can be wrapped in exactly one pair of quotes on the command
        ' line.
        strInputFile = strInputFile.Replace("""", "").Trim

        Dim strCommandLine As String = "mkvmerge -i """ & strInputFile & """ -r mkvmerge.log"

        ' Deletes any old log so that the existence check after the run only sees output from this
        ' run.
        If File.Exists(strMuxingPath & "\mkvmerge.log") Then
            DeleteFile(strMuxingPath & "\mkvmerge.log")
        End If

        ' Wait=True blocks until mkvmerge exits, so the log is complete before it is read.
        Call Shell(strCommandLine, AppWinStyle.Hide, True)

        If File.Exists(strMuxingPath & "\mkvmerge.log") Then
            Try
                'get log
                strLogContent = My.Computer.FileSystem.ReadAllText("mkvmerge.log", glbLatin1Encoding)
                'delete the logfile
                DeleteFile(strMuxingPath & "\mkvmerge.log")
            Catch ex As Exception
                strLogContent = ""
            End Try
        End If
        ChangeDirectory(PreviousDirectory)

        Return strLogContent
    End Function

    ''' <summary>
    ''' Runs eac3to on the input from the Eac3to folder and returns the log.txt text found there
    ''' afterwards, with null characters removed. Any log.txt already in the folder is set aside as
    ''' log.tmp.txt and put back afterwards.
    ''' </summary>
    Public Shared Function GenerateEac3toLog(ByVal strInputFile As String) As String

        Dim bPathOK As Boolean
        Dim strLogContent As String = ""

        strInputFile = strInputFile.Trim

        Dim strEac3toPath As String = glbAppDataPath & "\Eac3to"
        Dim PreviousDirectory As String

        PreviousDirectory = System.Environment.CurrentDirectory
        bPathOK = ChangeDirectory(strEac3toPath)
        If bPathOK = False Then
            Return strLogContent
        End If

        If File.Exists(strEac3toPath & "\log.txt") Then
            Try
                ' A failed rename is ignored. A pre-existing log.txt would then be read and
                ' deleted as if this run had produced it.
                My.Computer.FileSystem.RenameFile("log.txt", "log.tmp.txt")
            Catch ex As Exception

            End Try
        End If

        strInputFile = strInputFile.Replace("""", "")

        Dim strCommandLine As String = "eac3to """ & strInputFile & """"

        Call Shell(strCommandLine, AppWinStyle.Hide, True)

        Try
            ' If reading fails, the result is an empty string and the log.txt file is left in
            ' place.
            strLogContent = My.Computer.FileSystem.ReadAllText("log.txt", glbLatin1Encoding)
            strLogContent = strLogContent.Replace(vbNullChar, "")
            DeleteFile(strEac3toPath & "\log.txt")
        Catch ex As Exception
            strLogContent = ""
        End Try

        If File.Exists(strEac3toPath & "\log.tmp.txt") Then
            Try
                My.Computer.FileSystem.RenameFile("log.tmp.txt", "log.txt")
            Catch ex As Exception

            End Try
        End If

        ChangeDirectory(PreviousDirectory)

        Return strLogContent
    End Function

    ''' <summary>
    ''' Opens the file, lets StartOfData fill the outputs from the header, and treats a nonzero data
    ''' offset as success. The three outputs are zeroed first, so on failure they hold whatever
    ''' StartOfData left, starting from zero.
    ''' </summary>
    Public Shared Function ExtractInfoFromWav(ByVal strInputfile As String, ByRef NumChannels As Integer, ByRef NumBits As Integer, ByRef ChannelMask As Long) As Boolean
        Dim bExtensibleWav As Boolean = False
        Dim binreader As BinaryReader
        Dim bReturn As Boolean = False

        'Create new instance of File stream
        NumChannels = 0
        NumBits = 0
        ChannelMask = 0
        binreader = New BinaryReader(New StreamReader(strInputfile).BaseStream)

        Dim SamplingRate, ByteRate As Long
        Dim AudioFormat As Integer
        Dim lngStartOfData, StartOfFMTData, SizeOfData As Long

        lngStartOfData = StartOfData(binreader, SizeOfData, StartOfFMTData, SamplingRate, ByteRate, AudioFormat, ChannelMask, NumChannels, NumBits, bExtensibleWav)
        binreader.Close()

        If lngStartOfData <> 0 Then
            bReturn = True
        End If

        ExtractInfoFromWav = bReturn

    End Function

    ''' <summary>
    ''' Returns the byte at offset 11 when the four bytes at offset 4 match the expected signature.
    ''' Otherwise it returns 0, including for files shorter than 12 bytes.
    ''' </summary>
    Public Function ExtractChanFromMLP(ByVal strInputfile As String) As Integer
        Dim r As BinaryReader
        Dim bytes(3) As Byte

        Dim iReturn As Integer
        Dim lngFileSize As Long = 0

        r = New BinaryReader(New StreamReader(strInputfile).BaseStream)

        lngFileSize = r.BaseStream.Length
        ' At least 12 bytes guarantees that offset 11 exists, so ReadByte cannot hit end of
        ' stream.
        If lngFileSize >= 12 Then
            r.BaseStream.Seek(4, SeekOrigin.Begin)
            r.BaseStream.Read(bytes, 0, 4)
            If bytes(0) = &HF8 And bytes(1) = &H72 And bytes(2) = &H6F And bytes(3) = &HBB Then
                r.BaseStream.Seek(11, SeekOrigin.Begin)
                iReturn = r.BaseStream.ReadByte
            End If
        End If
        r.Close()
        ExtractChanFromMLP = iReturn
    End Function

    ''' <summary>
    ''' Same flow as ExtractInfoFromWav, but the header is parsed by StartOfData64.
    ''' </summary>
    Public Shared Function ExtractInfoFromW64(ByVal strInputfile As String, ByRef NumChannels As Integer, ByRef NumBits As Integer, ByRef ChannelMask As Long) As Boolean
        Dim bExtensibleWav As Boolean = False
        Dim binreader As BinaryReader
        Dim bReturn As Boolean = False

        'Create new instance of File stream
        NumChannels = 0
        NumBits = 0
        ChannelMask = 0
        binreader = New BinaryReader(New StreamReader(strInputfile).BaseStream)

        Dim SamplingRate, ByteRate As Long
        Dim AudioFormat As Integer
        Dim lngStartOfData, StartOfFMTData, SizeOfData As Long

        lngStartOfData = StartOfData64(binreader, SizeOfData, StartOfFMTData, SamplingRate, ByteRate, AudioFormat, ChannelMask, NumChannels, NumBits, bExtensibleWav)
        binreader.Close()

        If lngStartOfData <> 0 Then
            bReturn = True
        End If

        ExtractInfoFromW64 = bReturn

    End Function

    ''' <summary>
    ''' Exports the FLAC tags with metaflac into Tagx.txt in the SoX folder and reads the
    ''' channel-mask tag back as a number. It returns 0 if the folder cannot be entered, the tag
    ''' file is missing, or no tag matches.
    ''' </summary>
    Public Shared Function ExtractChanMaskFromFlac(ByVal strInputfile As String) As Long
        Dim bPathOK As Boolean

        Dim strFlacPath As String = glbAppDataPath & "\SoX"
        Dim PreviousDirectory As String

        Dim strText As String
        'Create new instance of File stream

        Dim lngReturnValue As Long = 0

        PreviousDirectory = System.Environment.CurrentDirectory
        bPathOK = ChangeDirectory(strFlacPath)
        If bPathOK = False Then
            Exit Function
        End If

        Dim strCommandLine As String = "metaflac --export-tags-to=Tagx.txt """ & strInputfile & """"

        Call Shell(strCommandLine, AppWinStyle.Hide, True)

        If File.Exists(strFlacPath & "\Tagx.txt") Then
            Dim inputFile As New StreamReader(strFlacPath & "\Tagx.txt", glbLatin1Encoding)
            strText = inputFile.ReadLine()
            Dim bFound As Boolean = False
            ' bFound is never set, so every line is read and the last matching tag wins.
            Do While Not strText Is Nothing And Not bFound
                If strText.StartsWith("WAVEFORMATEXTENSIBLE_CHANNEL_MASK=") Then
                    ' The key takes 34 characters. Starting at 37 also skips the two-character
                    ' "0X" prefix that ConstructFlacWavTags writes, so "...=0X63F" becomes
                    ' Val("&H63F") = 1599.
                    lngReturnValue = Val("&H" & Mid(strText, 37, Len(strText) - 37 + 1))
                End If
                strText = inputFile.ReadLine
            Loop
            inputFile.Close()
            DeleteFile(strFlacPath & "\Tagx.txt")
        End If
        ChangeDirectory(PreviousDirectory)
        ExtractChanMaskFromFlac = lngReturnValue
    End Function

    ''' <summary>
    ''' Overwrites the 4-byte channel-mask field in place, and only when StartOfData reports an
    ''' extensible header. Errors while writing are swallowed.
    ''' </summary>
    Public Sub UpdateChanMaskInHeader(ByVal strInputfile As String, ByVal NewChannelMask As Long)
        Dim bExtensibleWav As Boolean = False
        'Create new instance of File stream
        Dim binreader As BinaryReader
        ' The header is parsed through a separate reader that is closed before the file is
        ' reopened for writing. This avoids holding two handles on the file at once.
        binreader = New BinaryReader(New StreamReader(strInputfile).BaseStream)

        Dim SamplingRate, ByteRate, ChannelMask As Long
        Dim AudioFormat, NumAudioChannels, QuantizationBits As Integer
        Dim lngStartOfData, StartOfFMTData, SizeOfData As Long

        lngStartOfData = StartOfData(binreader, SizeOfData, StartOfFMTData, SamplingRate, ByteRate, AudioFormat, ChannelMask, NumAudioChannels, QuantizationBits, bExtensibleWav)

        binreader.Close()

        If bExtensibleWav = True Then

            Dim writer As BinaryWriter = Nothing

            Try
                writer = New BinaryWriter(File.Open(strInputfile, FileMode.Open, FileAccess.ReadWrite))
                ' The mask field sits 20 bytes after the offset StartOfData returns in
                ' StartOfFMTData.
                writer.BaseStream.Seek(StartOfFMTData + 20, SeekOrigin.Begin)
                writer.Write(ConvertToLittle(NewChannelMask))
                writer.Close()
            Catch ex As Exception
                If writer IsNot Nothing Then writer.Close()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' For extensible headers, compares the 2-byte field at fmt offset +18 with the bit depth
    ''' StartOfData reported. It rewrites the field only when the two differ.
    ''' </summary>
    Public Sub UpdateValidBitsInHeader(ByVal strInputfile As String)
        Dim bExtensibleWav As Boolean

        Dim bytesValidBits(1) As Byte
        Dim iRealValidBits As Integer

        'Create new instance of File stream
        Dim binreader As BinaryReader
        Dim writer As BinaryWriter = Nothing
        bExtensibleWav = False

        binreader = New BinaryReader(New StreamReader(strInputfile).BaseStream)

        Dim SamplingRate, ByteRate, ChannelMask As Long
        Dim AudioFormat, NumAudioChannels, QuantizationBits As Integer
        Dim lngStartOfData, StartOfFMTData, SizeOfData As Long

        lngStartOfData = StartOfData(binreader, SizeOfData, StartOfFMTData, SamplingRate, ByteRate, AudioFormat, ChannelMask, NumAudioChannels, QuantizationBits, bExtensibleWav)

        binreader.Close()

        If bExtensibleWav = True Then

            Try
                ' The file is opened ReadWrite because the same stream first reads the stored
                ' value and then may write over it.
                writer = New BinaryWriter(File.Open(strInputfile, FileMode.Open, FileAccess.ReadWrite))
                writer.BaseStream.Seek(StartOfFMTData + 18, SeekOrigin.Begin)
                writer.BaseStream.Read(bytesValidBits, 0, 2)

                iRealValidBits = ConvertFromLittle(New Byte() {bytesValidBits(0), bytesValidBits(1)})
                If QuantizationBits <> iRealValidBits Then
                    writer.BaseStream.Seek(StartOfFMTData + 18, SeekOrigin.Begin)
                    ' Writes only the low 2 bytes of the 4-byte little-endian form. For 24 that is
                    ' 18 00.
                    writer.Write(ConvertToLittle(QuantizationBits), 0, 2)
                End If
                writer.Close()
            Catch ex As Exception
                If writer IsNot Nothing Then writer.Close()
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Adds up the numbers in a layout such as "3/2.1". With bCountLFE True, "3/2.1" gives "6";
    ''' with False it gives "5.1".
    ''' </summary>
    Public Shared Function CheckCountChannels(ByVal strChannelPositions As String, ByVal bCountLFE As Boolean) As String
        'bCountLFE is the Flag,
        ' if it is True, it will count all the channels
        ' if it is False, then it will not count the LFE channels and appends them after a "."

        Dim strTemp() As String
        Dim strSubTemp() As String

        Dim i, j As Integer

        Dim iChanCount As Integer = 0
        Dim iLFE As Integer = 0
        Dim iNum As Integer

        If strChannelPositions <> "" Then
            strTemp = Split(strChannelPositions, "/")
            For j = 0 To UBound(strTemp)
                strSubTemp = Split(strTemp(j), ".")
                For i = 0 To UBound(strSubTemp)
                    If bCountLFE = False And i = 1 Then
                        If Int32.TryParse(strSubTemp(i), iNum) Then
                            ' The LFE count is replaced, not added. Only the part after the last
                            ' "." in the string survives.
                            iLFE = iNum
                        End If
                    Else
                        If Int32.TryParse(strSubTemp(i), iNum) Then
                            iChanCount = iChanCount + iNum
                        End If
                    End If
                Next
            Next
        End If

        ' An empty or non-numeric input gives "0", or "0.0" when LFE is excluded.
        CheckCountChannels = Trim(CStr(iChanCount))
        If bCountLFE = False Then CheckCountChannels = CheckCountChannels & "." & Trim(CStr(iLFE))

    End Function


    ''' <summary>
    ''' Tests mask bits 0 to 17, lists the WavChannelInfo name for each set bit, and counts the
    ''' names by their first letter. The short string has the form front/side/back[/top][.1].
    ''' </summary>
    Public Shared Sub DeriveChannelSpecs(ByVal ChannelMask As Long, ByRef ChannelMaskString As String, ByRef ChannelMaskLongString As String)
        Dim x, res As Long
        Dim FrontChans As Byte = 0
        Dim LFE As Byte = 0
        Dim BackChans As Byte = 0
        Dim SideChans As Byte = 0
        Dim TopChans As Byte = 0
        Dim strTemp As String

        ChannelMaskString = ""
        ChannelMaskLongString = ""


        If ChannelMask <> 0 Then
            For i As Integer = 0 To 17
                x = 2 ^ i
                res = ChannelMask And x
                If res = x Then
                    ChannelMaskLongString = ChannelMaskLongString & WavChannelInfo(i) & " "
                    strTemp = WavChannelInfo(i)
                    ' Prefix tests run in order, so a name starting with "F" counts as front
                    ' before the LFE test is reached.
                    If strTemp.StartsWith("F") Then
                        FrontChans += 1
                    ElseIf strTemp.StartsWith("S") Then
                        SideChans += 1
                    ElseIf strTemp.StartsWith("B") Then
                        BackChans += 1
                    ElseIf strTemp.StartsWith("T") Then
                        TopChans += 1
                    ElseIf strTemp.StartsWith("LFE") Then
                        LFE += 1
                    End If
                End If
            Next
            ChannelMaskLongString = ChannelMaskLongString.Trim
            ChannelMaskString = Trim(CStr(FrontChans)) & "/" & Trim(CStr(SideChans)) & "/" & Trim(CStr(BackChans))
            If TopChans <> 0 Then
                ChannelMaskString = ChannelMaskString & "/" & Trim(CStr(TopChans))
            End If
            ' ".1" is added only when exactly one LFE name was counted.
            If LFE = 1 Then
                ChannelMaskString = ChannelMaskString & ".1"
            End If

        End If


    End Sub

    ''' <summary>
    ''' Picks a default mask from a channel count. A layout string such as "5.1" takes priority: its
    ''' first character is the count and a "1" as its third character adds the LFE bit &amp;H8.
    ''' </summary>
    Public Shared Function DeriveDefaultChannelMask(ByVal strNumberOfChannels As String, ByVal strChFormatIfAvalable As String) As Long
        Dim lngChanMask As Long = 0
        Dim strChCount As String
        Dim bLFE As Boolean = False
        Dim bFromChSpec As Boolean = False

        If strChFormatIfAvalable <> "" Then
            ' Only the first character is used, so a two-digit count matches no branch and yields
            ' 0, or just &H8 if LFE was flagged.
            strChCount = Mid(strChFormatIfAvalable, 1, 1)
            If Mid(strChFormatIfAvalable, 3, 1) = "1" Then
                bLFE = True
            End If
            bFromChSpec = True
        Else
            strChCount = strNumberOfChannels
        End If

        If strChCount = "1" Then
            lngChanMask = &H4
        ElseIf strChCount = "2" Then
            lngChanMask = &H3
        ElseIf strChCount = "3" Then
            lngChanMask = &H7
        ElseIf strChCount = "4" Then
            lngChanMask = &H603
        ElseIf strChCount = "5" Then
            lngChanMask = &H607
        ElseIf strChCount = "6" Then
            ' From a plain count, "6" gives &H607 Or &H8 = &H60F, the same as layout "5.1". From a
            ' layout, "6" gets &H100 instead, and any LFE is added afterwards.
            lngChanMask = &H607
            If bFromChSpec = True Then
                lngChanMask = lngChanMask Or &H100
            Else
                lngChanMask = lngChanMask Or &H8
            End If
        ElseIf strChCount = "7" Then
            lngChanMask = &H607
            If bFromChSpec = True Then
                lngChanMask = lngChanMask Or &H10 Or &H20
            Else
                lngChanMask = lngChanMask Or &H100 Or &H8
            End If
        ElseIf strChCount = "8" Then
            lngChanMask = &H63F
        End If

        If bFromChSpec = True And bLFE = True Then
            lngChanMask = lngChanMask Or &H8
        End If

        Return lngChanMask

    End Function

    ''' <summary>
    ''' Fills the channel count, bit depth, mask and the two layout strings for a source. The mask
    ''' comes from a WAV or Wave64 header, from FLAC tags, or, when none is found, from the default
    ''' for the channel count.
    ''' </summary>
    Public Shared Sub DeriveChannelMask(ByVal strInputFile As String, ByVal strSpecs As String, ByVal strSpecsExtraInfo As String, ByRef NumChannels As String, ByRef NumBits As String, ByRef ChannelMask As Long, ByRef ChannelMaskString As String, ByRef ChannelMaskLongString As String, ByRef bChannelMaskFound As Boolean)

        Dim BitsAvalable As Integer = 0
        Dim NumofChans As Integer = 0


        Dim bWavExtracted As Boolean
        Dim strTemp As String

        bChannelMaskFound = False


        'Try to extract if it is PCM or FLAC

        strTemp = CheckCountChannels(ChannelMaskString, True)
        ' A layout string already given overrides NumChannels when it counts to a nonzero total,
        ' so the default mask below uses the layout's count.
        If strTemp <> "0" And NumChannels <> strTemp Then
            NumChannels = strTemp
        End If

        If strSpecs.StartsWith("PCM") Then

            If strSpecsExtraInfo = "Wave" Then
                ' The string ByRef arguments are converted to Integer for the call and back on
                ' return, so the header values replace the passed-in count and bits.
                bWavExtracted = ExtractInfoFromWav(strInputFile, NumChannels, NumBits, ChannelMask)
                If bWavExtracted = True Then
                    If ChannelMask <> 0 Then
                        bChannelMaskFound = True
                    End If
                End If
            ElseIf strSpecsExtraInfo = "Wave64" Then
                bWavExtracted = ExtractInfoFromW64(strInputFile, NumChannels, NumBits, ChannelMask)

                If bWavExtracted = True Then
                    If ChannelMask <> 0 Then
                        bChannelMaskFound = True
                    End If
                End If
            End If
        ElseIf strSpecs.StartsWith("FLAC") Then
            ChannelMask = ExtractChanMaskFromFlac(strInputFile)
            If ChannelMask <> 0 Then
                bChannelMaskFound = True
            End If
        End If


        ' With no layout supplied, the strings are always rebuilt. A mask of 0 leaves both strings
        ' empty.
        If ChannelMaskString = "" Then
            If bChannelMaskFound = False Then
                ChannelMask = DeriveDefaultChannelMask(NumChannels, "")

                'if the channel mask is found earlier, or just calculated
            End If
            DeriveChannelSpecs(ChannelMask, ChannelMaskString, ChannelMaskLongString)
        Else
            'if there is a channel specs supplied
            If ChannelMask <> 0 Then
                DeriveChannelSpecs(ChannelMask, ChannelMaskString, ChannelMaskLongString)
            End If
            ' A supplied layout counts as found even if the mask stayed 0 and the strings were not
            ' rebuilt.
            bChannelMaskFound = True
        End If

    End Sub

    ''' <summary>
    ''' Builds the --add-comment arguments. Mask &amp;H60F and bits "24" give --add-comment
    ''' "WAVEFORMATEXTENSIBLE_CHANNEL_MASK=0X60F" --add-comment "VALID_BITS=24" --add-comment
    ''' "HDCD=0".
    ''' </summary>
    Public Shared Function ConstructFlacWavTags(ByVal ChannelMask As Long, ByVal BitsSpec As String) As String
        Dim strTemp As String = ""

        If ChannelMask <> 0 Then
            strTemp &= "--add-comment """ & "WAVEFORMATEXTENSIBLE_CHANNEL_MASK=0X" & Hex(ChannelMask) & """"
        End If

        ' Any non-empty BitsSpec is written, including "0".
        If BitsSpec <> "" Then
            If strTemp <> "" Then strTemp &= " "
            strTemp = strTemp & "--add-comment """ & "VALID_BITS=" & BitsSpec & """"
        End If

        If strTemp <> "" Then strTemp &= " "
        ' The HDCD=0 tag is always added, so the result is never empty.
        strTemp &= "--add-comment """ & "HDCD=0" & """"

        Return strTemp

    End Function

    ''' <summary>
    ''' Treats the input as a PCM Wave file. BitsSpec and ChanSpec start as "0" and are overwritten
    ''' with the header values when the header parses.
    ''' </summary>
    Public Shared Function DeriveFlacWavTags(ByVal strInputFile As String) As String
        Dim lngChanMask As Long = 0
        Dim strChanMaskKey As String = ""
        Dim strChanMaskLongKey As String = ""
        Dim bChanMaskFound As Boolean = False
        Dim strFLACTags As String = ""
        Dim BitsSpec As String = "0"
        Dim ChanSpec As String = "0"

        DeriveChannelMask(strInputFile, "PCM", "Wave", ChanSpec, BitsSpec, lngChanMask, strChanMaskKey, strChanMaskLongKey, bChanMaskFound)
        If bChanMaskFound = True Then
            strFLACTags = ConstructFlacWavTags(lngChanMask, BitsSpec)
        Else
            ' Without a found mask, only the bits and HDCD tags are produced.
            strFLACTags = ConstructFlacWavTags(0, BitsSpec)
        End If
        Return strFLACTags
    End Function

    ''' <summary>
    ''' Runs "Qaac --check" in the folder that holds strFileName and judges it by Qaac.log. A log
    ''' starting with "ERROR", or an empty or unreadable log, shows a message and returns False. It
    ''' also returns False when the folder cannot be entered.
    ''' </summary>
    Public Function CheckQaacWorking(ByVal strFileName As String) As Boolean
        Dim bReturn As Boolean = False
        Dim PreviousDirectory As String = System.Environment.CurrentDirectory
        Dim strQAACPath As String = ReturnDirectoryName(strFileName)
        Dim bPathOK As Boolean
        Dim strLogContent As String = ""

        bPathOK = ChangeDirectory(strQAACPath)
        If bPathOK = False Then
            Exit Function
        End If

        Dim strCommandLine As String = "Qaac --check --log=Qaac.log"

        Call Shell(strCommandLine, AppWinStyle.Hide, True)

        Try
            strLogContent = My.Computer.FileSystem.ReadAllText("Qaac.log", glbLatin1Encoding)
        Catch ex As Exception
            strLogContent = ""
        End Try

        If strLogContent <> "" Then
            If strLogContent.StartsWith("ERROR") Then
                If strLogContent.Contains("CoreAudioToolbox.dll") Then
                    MsgBox("Qaac " & strLogContent & vbCrLf & "Please install AppleApplicationSupport.msi which can be found in the QuickTimeInstaller package." & vbCrLf & vbCrLf & "Qaac functionality has been disabled.", MsgBoxStyle.Exclamation, "Qaac Error Message")
                Else
                    MsgBox("Qaac " & strLogContent & vbCrLf & vbCrLf & "Qaac functionality has been disabled.", MsgBoxStyle.Exclamation, "Qaac Error Message")
                End If
            Else
                bReturn = True
            End If
        Else
            MsgBox("There was an error executing Qaac." & vbCrLf & vbCrLf & "Qaac functionality has been disabled.", MsgBoxStyle.Exclamation, "Qaac Error Message")
        End If


        ' The log is deleted on every path that gets this far, so the next check never reads a
        ' stale log.
        DeleteFile(strQAACPath & "\Qaac.log")

        ChangeDirectory(PreviousDirectory)

        Return bReturn
    End Function

    ''' <summary>
    ''' Returns whatever GetMediaInfo gives for the "duration" key of the source.
    ''' </summary>
    Public Shared Function GetDuration(ByVal strSource As String) As String
        Dim strDuration As String = GetMediaInfo(strSource, "duration", False, False)
        Return strDuration
    End Function

    Public Shared Function UpdateMediaInfo(ByVal iIndex As Integer, ByVal iMediaCount As Integer, ByVal strMediaInfo As String) As String
        Dim strReturnString As String
        ' The index is taken modulo the field count to find its position within one record. For
        ' example, count 8 and index 12 give position 4. A count of 0 makes Integer Mod throw.
        Select Case iIndex Mod (iMediaCount)
            Case 4
                strReturnString = strMediaInfo.Replace("AC-3", "AC3")
            Case Else
                strReturnString = strMediaInfo
        End Select
        Return strReturnString
    End Function

    ''' <summary>
    ''' Returns the unit suffix for a field position: "Hz" at 1, "Ch" at 3 and "bits" at 7, and an
    ''' empty string otherwise.
    ''' </summary>
    Public Shared Function ExtraMediaInfo(ByVal iIndex As Integer, ByVal iMediaCount As Integer) As String
        Dim strReturnString As String = ""
        Select Case iIndex Mod (iMediaCount)
            Case 1
                strReturnString = "Hz"
            Case 3
                strReturnString = "Ch"
            Case 7
                strReturnString = "bits"
        End Select
        Return strReturnString
    End Function


End Class

Partial Public Class AudioToolBox
    Inherits System.Windows.Forms.Form

#Region "Public Declarations - (Win32 API, etc)"

#End Region

#Region "Functions used for DTS"

    Public Function DTSFrameSizeOK(ByVal xSourceFile As String) As Boolean
        Dim FoundOne, RetVar As Boolean
        Dim HexaDecimal As String
        Const FileBufferSize As Long = 1023
        Dim FileBuffer(FileBufferSize) As Byte
        Dim DTSLoc As Long

        FoundOne = False
        DTSLoc = 0
        HexaDecimal = ""
        RetVar = True
        Try

            Using reader As New System.IO.BinaryReader(New System.IO.StreamReader(xSourceFile).BaseStream)
            If reader.BaseStream.Length >= FileBufferSize Then
                reader.BaseStream.Position = 0
                FileBuffer = reader.ReadBytes(FileBufferSize)
                reader.Close()
                FoundOne = True
            End If
            End Using

            If FoundOne Then
                FindDTSSync(FileBuffer, DTSLoc)
                HexaDecimal = Strings.Right("0" & Hex(FileBuffer(DTSLoc + 6)), 2) & Mid(Strings.Right("0" & Hex(FileBuffer(DTSLoc + 7)), 2), 1, 1)
                If Not ((HexaDecimal = "7DC") Or (HexaDecimal = "3ED")) Then
                    RetVar = False
                End If
            End If
        Catch ex As Exception
            RetVar = False
        End Try

        Return RetVar

    End Function   'DTSFrameSizeOK

    Public Function Construct5dot1ChannelLayout(ByVal strSourceFile As String) As String
        'Determines how many channels are present, if the layout is normal 5.1, LS then RS, then uses hex to build the
        'normal layout as a string
        Dim bLFEPresent, bChannelPresent, bDeny51inWav As Boolean
        Dim iChannelMask As Long
        Dim strcl0, strcl1 As String
        Dim iii, iChannelCount As Integer
        Dim iChannel, iChannelValue As Long
        Dim strNewChannelLayout As String
        Dim strLFEInsertValue, strRUCInsertValue As String


        bDeny51inWav = False
        bChannelPresent = False
        iChannelMask = 0
        strcl0 = ""
        strcl1 = ""
        bLFEPresent = False

        strLFEInsertValue = "0"
        strRUCInsertValue = "0"

        DeriveChannelMask(strSourceFile, "PCM", "Wave", strRUCInsertValue, strLFEInsertValue, iChannelMask, strcl0, strcl1, bLFEPresent)

        strNewChannelLayout = ""
        iChannelCount = 0
        If iChannelMask = 0 Then
            GoTo Skip
        End If
        If ((CInt(iChannelMask And WavChannelMask_SL) = WavChannelMask_SL) Or (CInt(iChannelMask And WavChannelMask_SR) = WavChannelMask_SR)) Then
            bDeny51inWav = True
        End If

        For iii = 0 To 10
            iChannel = CLng(2 ^ iii)
            iChannelValue = iChannelMask And iChannel
            If iChannelValue = iChannel Then
                iChannelCount = iChannelCount + 1
                bChannelPresent = True
            Else
                bChannelPresent = False
            End If
            If ((iii <= 3) Or (iii = 4 And Not bDeny51inWav) Or (iii = 5 And Not bDeny51inWav) Or (iii = 9 And bDeny51inWav) Or (iii = 10 And bDeny51inWav)) Then
                If bChannelPresent Then
                    strNewChannelLayout = strNewChannelLayout & Trim(CStr(iChannelCount)) & " "
                Else
                    strNewChannelLayout = strNewChannelLayout & "0" & " "
                End If
            Else
                'Skip it, as needs to be ignored
            End If

        Next iii
        strNewChannelLayout = strNewChannelLayout.Trim()
Skip:
        Return strNewChannelLayout

    End Function    'Construct5dot1ChannelLayout()

    Public Function ConvertToChannelLayout(ByVal strSourceFile As String, ByVal strOutputFile As String, ByVal bSuffix As Boolean, _
                                       ByVal strChannelLayout As String, ByVal strSoxAMOptions As String, ByVal strFormText As String, ByVal strDisplayText As String) As Boolean
        'Creates the required SoX parameters and runs the conversion

        Dim bResultOK As Boolean
        Dim fmProgressSoX As ProgressSoX

        glbSoXInputOptions = ""
        glbSoXInputFile = Chr(34) & strSourceFile & Chr(34)
        glbSoXOutputOptions = ""
        If bSuffix Then
            glbSoXOutputFile = Chr(34) & strSourceFile & strOutputFile & Chr(34)
        Else
            glbSoXOutputFile = Chr(34) & strOutputFile & Chr(34)
        End If
        glbSoXOutputExtraOptions = "remix " & strChannelLayout
        glbSoXAMOptions = strSoxAMOptions

        glbArgumentString = glbSoXInputOptions & " | " & glbSoXInputFile & " | " & glbSoXOutputOptions & " | " & glbSoXOutputFile & " | " & glbSoXOutputExtraOptions & _
            " | " & glbSoXAMOptions


        fmProgressSoX = New ProgressSoX
        glbDisplayText = strDisplayText
        fmProgressSoX.Text = strFormText
        fmProgressSoX.Owner = Me
        fmProgressSoX.ShowDialog()
        fmProgressSoX.Dispose()


        If Not glbCancel And glbSuccess Then
            bResultOK = True
        Else
            bResultOK = False
        End If

        Return bResultOK

    End Function    'ConvertToChannelLayout

    Public Function ConvertTo24bit(ByVal strSourceFile As String, ByVal strOutputFileSuffix As String, ByVal iWavType As Integer, ByVal strSoxAMOptions As String, ByVal strFormText As String, ByVal strDisplayText As String) As Boolean
        'Creates the required SoX parameters and runs the conversion

        Dim bResultOK As Boolean
        Dim fmProgressSoX As ProgressSoX
        Dim strSources() As String

        strSources = Split(strSourceFile, vbCrLf)

        glbArgumentString = ""
        For iii As Integer = 0 To UBound(strSources) Step 1
            If Not strSources(iii) = "" Then
                glbSoXInputOptions = "--ignore-length"
                glbSoXInputFile = Chr(34) & strSources(iii) & Chr(34)
                If iWavType = 0 Then
                    glbSoXOutputOptions = "-t wavpcm -b 24"
                Else
                    glbSoXOutputOptions = "-b 24"
                End If

                glbSoXOutputFile = Chr(34) & strSources(iii) & strOutputFileSuffix & Chr(34)
                glbSoXOutputExtraOptions = ""
                glbSoXAMOptions = strSoxAMOptions

                glbArgumentString &= glbSoXInputOptions & " | " & glbSoXInputFile & " | " & glbSoXOutputOptions & " | " & glbSoXOutputFile & " | " & glbSoXOutputExtraOptions & _
                    " | " & glbSoXAMOptions & vbCrLf
            End If
        Next iii


        fmProgressSoX = New ProgressSoX
        glbDisplayText = strDisplayText
        fmProgressSoX.Text = strFormText
        fmProgressSoX.Owner = Me
        fmProgressSoX.ShowDialog()
        fmProgressSoX.Dispose()

        If Not glbCancel And glbSuccess Then
            bResultOK = True
        Else
            bResultOK = False
        End If

        Return bResultOK

    End Function    'ConvertTo24bit

    Public Shared Function AddWAVHeader(ByVal xSourceFile As String) As Boolean
        'Add/Create header for data written by TTaudio

        Dim DataFileSize, OutputFileSize As Long
        Const WriteSize As Long = 60000000
        Dim FileBuffer(WriteSize) As Byte
        Dim RetVar As Boolean
        Dim wavHeader As Double
        Dim W As Integer
        Dim NoOfSets As Integer
        Dim T1 As Boolean


        RetVar = False
        wavHeader = 0.0
        Dim TempFile As String = ""
        TempFile = xSourceFile & ".fixed.wav"

        Dim DescriptorBuffer() As Byte = {&H10, &H0, &H0, 0, &H1, &H0, _
                                            &H2, &H0, &H44, &HAC, 0, _
                                            0, &H10, &HB1, 2, 0, _
                                            &H4, &H0, &H10, 0}

        Try
            Using reader As New System.IO.BinaryReader(New System.IO.StreamReader(xSourceFile).BaseStream)
            Using writer As New System.IO.BinaryWriter(New System.IO.StreamWriter(TempFile).BaseStream)

            DataFileSize = reader.BaseStream.Length
            NoOfSets = CInt(Int(DataFileSize / WriteSize))
            OutputFileSize = DataFileSize - (NoOfSets * WriteSize)

            For W = 1 To NoOfSets
                reader.BaseStream.Position = (W - 1) * WriteSize
                FileBuffer = reader.ReadBytes(WriteSize)

                If Not T1 Then
                    T1 = True
                    writer.Write(wavriff)
                    writer.Write(wavwave)
                    writer.Write(wavfmt)
                    writer.Write(DescriptorBuffer)
                    writer.Write(wavdata)
                End If

                writer.Write(FileBuffer, 0, WriteSize)

            Next W
            If OutputFileSize <> 0 Then
                reader.BaseStream.Position = (NoOfSets) * WriteSize
                FileBuffer = reader.ReadBytes(OutputFileSize)

                If Not T1 Then
                    T1 = True
                    writer.Write(wavriff)
                    writer.Write(wavwave)
                    writer.Write(wavfmt)
                    writer.Write(DescriptorBuffer)
                    writer.Write(wavdata)
                End If
                writer.Write(FileBuffer, 0, OutputFileSize)
            End If
            'Wav file completed, now do fixup on file size and length of chunk
            writer.BaseStream.Seek(4, IO.SeekOrigin.Begin)
            writer.Write(ConvertToLittle(Mod4Gb(writer.BaseStream.Length - 8)))
            writer.BaseStream.Seek(40, IO.SeekOrigin.Begin)
            writer.Write(ConvertToLittle(Mod4Gb(DataFileSize)))
            reader.Close()
            writer.Close()
            End Using
            End Using

            DeleteFile(xSourceFile)
            My.Computer.FileSystem.MoveFile(TempFile, xSourceFile, True)

            RetVar = True
        Catch ex As Exception
            RetVar = False
        End Try

        Return RetVar

    End Function    'AddWAVHeader

    Public Shared Function WaveAbove4Gb(ByVal xsourcefile As String) As Boolean
        'Checks to see if the source file is above 4gb 

        Dim reader As New System.IO.BinaryReader(New System.IO.StreamReader(xsourcefile).BaseStream)
        Dim RetVar As Boolean

        If reader.BaseStream.Length > 4294967295 Then
            RetVar = True
        Else
            RetVar = False
        End If
        reader.Close()

        Return RetVar

    End Function

    Public Shared Function Mod4Gb(ByVal iSizeInBytes As Long) As Long
        'This is the modulus used to return the last '32 bits' of the number submitted.
        'Does not support more than 4 billion 4 gig chunks, ignores if it is.

        Dim GigsPresent As Integer
        Dim ReturnSize As Long

        GigsPresent = 0
        If iSizeInBytes > 4294967295 Then
            'we wave files are 4 gig or larger
            GigsPresent = CInt(Int(iSizeInBytes / 4294967296))
            ReturnSize = (iSizeInBytes - (GigsPresent * 4294967296))
        Else
            ReturnSize = iSizeInBytes
        End If

        Return ReturnSize

    End Function    'Mod4Gb

    Public Shared Function StartOfData64(ByVal BinReader As System.IO.BinaryReader, ByRef SizeOfData As Long, ByRef StartHeader As Long, _
                                       ByRef LenHeader As Long, ByRef SampleSize As Long, ByRef NumBytes As Integer, ByRef ChannelMask As Long, _
                                       ByRef NumChannels As Integer, ByRef NumBits As Integer, ByRef bExtWaveFmt As Boolean) As Long

        'Determines a wav files different chunks. 
        'Currently these are limited to 'fmt ' and 'data'
        'Will look for two chunks only. These are normal, or above 4 g
        Dim bChunk, bChunkB, bChunkC, bGt4Gb As Boolean
        Dim btemp(7) As Byte
        bGt4Gb = False
        Dim Start64FactSearchPos, WaveFileLen, WaveFileLenBy4G As Long
        Dim GigsPresent As Integer
        Dim DataStart As Long
        Dim Hexadecimal As String
        Dim BytesAsNumeric, BytesAsNumericStart As Long
        Dim iii, jjj As Integer

        Hexadecimal = ""
        GigsPresent = 0
        bChunk = False
        bChunkB = False
        bChunkC = False
        BytesAsNumericStart = 0
        BytesAsNumeric = 0
        SizeOfData = 0
        StartHeader = 0
        LenHeader = 0
        SampleSize = 0
        NumBytes = 0
        ChannelMask = 0
        NumChannels = 0
        NumBits = 0

        bExtWaveFmt = False

        Start64FactSearchPos = 0
        WaveFileLen = BinReader.BaseStream.Length
        If WaveFileLen < 8 Then GoTo ReturnSOD

        BinReader.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)   'Move the pointer to the first location, and try to find riff
        BinReader.BaseStream.Read(btemp, 0, 4)
        BytesAsNumeric = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})      'Conversion from little to big endian
        If Not BytesAsNumeric = 1717987698 Then
            'Not a 'riff' file
            GoTo ReturnSOD
        End If

        BinReader.BaseStream.Seek(16, System.IO.SeekOrigin.Begin)   'Move the pointer to the 16th location, and size of data
        BinReader.BaseStream.Read(btemp, 0, 8)
        BytesAsNumericStart = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3), btemp(4), btemp(5), btemp(6), btemp(7)})      'Conversion from little to big endian

        Select Case BytesAsNumericStart
            Case WaveFileLen
                'we wave files are smaller than 4 gig
            Case Else
                GigsPresent = CInt(Int(WaveFileLen / 4294967296))   'this is the number of 4gig files present
                WaveFileLenBy4G = BytesAsNumericStart + (GigsPresent * 4294967296)

                If WaveFileLenBy4G = WaveFileLen Then
                    'This is a wave file that is greater than 4gb in length
                    bGt4Gb = True
                End If

        End Select


        DataStart = 0
        Const Start64DataSearchPos = 40       'This is the minimum length of the file header when 'fmt ' chunk length is = 16

        iii = 0
        bChunkB = False
        While (Not bChunk) And (Not bChunkB)
            'read in data while our binary reader is positioned properly, and while we haven't found the file header

            If (Start64DataSearchPos + (DataStart + iii) + 4) <= WaveFileLen Then
                BinReader.BaseStream.Seek(Start64DataSearchPos + (DataStart + iii), System.IO.SeekOrigin.Begin)
                BinReader.BaseStream.Read(btemp, 0, 4)
                BytesAsNumeric = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})      'Conversion from little to big endian
                If BytesAsNumeric = 544501094 Then      'fmt 
                    bChunk = True
                Else
                    'Increment to see if start of fmt is in next byte
                    iii = iii + 1
                End If
            Else
                bChunkB = True
            End If

        End While

        If bChunk Then
            DataStart = Start64DataSearchPos + (DataStart + iii)
            If (DataStart + 16 + 8) <= WaveFileLen Then
                'This should be part of the file, but now it must be of a length of atleast 24bytes
                BinReader.BaseStream.Seek(DataStart + 16, System.IO.SeekOrigin.Begin)
                BinReader.BaseStream.Read(btemp, 0, 8)                  'Size of data
                LenHeader = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3), btemp(4), btemp(5), btemp(6), btemp(7)})      'Conversion from little to big endian
                LenHeader = LenHeader - 24  'Remove the 24 byte chunk header from the length
                StartHeader = DataStart + 16 + 8      'This gives us the start of the 'fmt ' data
                'Look for Data Chunk now at LenHeader location (after fmt Chunk)
                iii = 0
                Start64FactSearchPos = StartHeader + LenHeader      'Start of Data Header
                bChunkB = False
                While (Not bChunkC) And (Not bChunkB)
                    'read in data while our binary reader is positioned properly, and while we haven't found the data header

                    If (Start64FactSearchPos + iii + 4) <= WaveFileLen Then
                        BinReader.BaseStream.Seek(Start64FactSearchPos + iii, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 4)
                        BytesAsNumeric = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})      'Conversion from little to big endian
                        If BytesAsNumeric = 1635017060 Then      'data
                            bChunkC = True
                        Else
                            'Increment to see if start of data is in next byte
                            iii = iii + 1
                        End If
                    Else
                        bChunkB = True
                    End If

                End While

                If bChunkC Then
                    Start64FactSearchPos = Start64FactSearchPos + iii + 16 + 8  'Skip the 24 byte 'data' chunk header
                    If WaveFileLen >= Start64FactSearchPos Then

                        'CheckExtensibleWAVFmt
                        BinReader.BaseStream.Seek(StartHeader, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 2)
                        If btemp(0) = &HFE And btemp(1) = &HFF Then bExtWaveFmt = True

                        BinReader.BaseStream.Seek(StartHeader + 2, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 2)
                        NumChannels = ConvertFromLittle(New Byte() {btemp(0), btemp(1)})

                        BinReader.BaseStream.Seek(StartHeader + 8, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 4)
                        SampleSize = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})

                        BinReader.BaseStream.Seek(StartHeader + 12, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 2)
                        NumBytes = ConvertFromLittle(New Byte() {btemp(0), btemp(1)})

                        BinReader.BaseStream.Seek(StartHeader + 14, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 2)
                        NumBits = ConvertFromLittle(New Byte() {btemp(0), btemp(1)})

                        If bExtWaveFmt Then
                            BinReader.BaseStream.Seek(StartHeader + 20, System.IO.SeekOrigin.Begin)
                            BinReader.BaseStream.Read(btemp, 0, 4)
                            ChannelMask = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})
                        End If

                        'FINALLY READ THE SIZE OF DATA
                        BinReader.BaseStream.Seek(Start64FactSearchPos - 8, System.IO.SeekOrigin.Begin)   'Move the pointer to the 8 bytes from the end, size of data
                        BinReader.BaseStream.Read(btemp, 0, 8)
                        SizeOfData = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3), btemp(4), btemp(5), btemp(6), btemp(7)})      'Conversion from little to big endian

                        SizeOfData = SizeOfData - 24  'Remove the 24 byte chunk header from the size of data

                        If bGt4Gb Then
                            'This is an extra significant value, only when large files used
                            If GigsPresent Then
                                If SizeOfData + (GigsPresent * 4294967296) <= WaveFileLen Then
                                    'This is only used to verify proper multiplier size, for !RF64 wav files
                                    SizeOfData = SizeOfData + (GigsPresent * 4294967296)
                                End If
                            End If
                        End If

                        If Start64FactSearchPos + SizeOfData > WaveFileLen Then
                            DebugPrint("WAV ERROR: Size of data + header is bigger than file length")
                            SizeOfData = 0
                            Start64FactSearchPos = 0
                        End If
                        'We now have the beginning of the data, so we can read data from this point, plus length of signed data.

                    Else
                        'We have an error. the start of data is larger than the file length, this is an error
                        Start64FactSearchPos = 0
                    End If

                Else
                    'We didn't find a 'data' chunk, so something is wrong 
                    Start64FactSearchPos = 0
                End If
            Else
                'We have an error. the length is larger than the file itself
            End If

        Else
            'We didn't find a 'fmt ' chunk, so something is wrong
            'No changes
        End If

        If glbDebugMode And bChunkC Then

            iii = 0
            bChunkC = False
            bChunkB = False
            While (Not bChunkC) And (Not bChunkB)
                'read in data while our binary reader is positioned properly, and while we haven't found the data header

                If (iii + 4) <= WaveFileLen Then
                    BinReader.BaseStream.Seek(iii, System.IO.SeekOrigin.Begin)
                    BinReader.BaseStream.Read(btemp, 0, 4)
                    BytesAsNumeric = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})      'Conversion from little to big endian
                    If BytesAsNumeric = 1635017060 Then      'data
                        bChunkC = True

                        For jjj = 0 To 3 Step 1
                            Hexadecimal = Hexadecimal & Strings.Right("0" & Hex(btemp(jjj)), 2)
                        Next

                        BinReader.BaseStream.Seek(iii + 4, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 8)
                        For jjj = 0 To 7 Step 1
                            Hexadecimal = Hexadecimal & Strings.Right("0" & Hex(btemp(jjj)), 2)
                        Next

                    Else
                        'Increment to see if start of data is in next byte
                        iii = iii + 1
                        Hexadecimal = Hexadecimal & Strings.Right("0" & Hex(btemp(0)), 2)
                    End If
                Else
                    bChunkB = True
                End If

            End While

            DebugPrint("Length : " & WaveFileLen)
            DebugPrint("Header : " & Hexadecimal)
        End If

ReturnSOD:

        Return Start64FactSearchPos

    End Function    'StartOfData64

    Public Shared Function StartOfData(ByVal BinReader As System.IO.BinaryReader, ByRef SizeOfData As Long, ByRef StartHeader As Long, _
                                       ByRef LenHeader As Long, ByRef SampleSize As Long, ByRef NumBytes As Integer, ByRef ChannelMask As Long, _
                                       ByRef NumChannels As Integer, ByRef NumBits As Integer, ByRef bExtWaveFmt As Boolean) As Long

        'Determines a wav files different chunks. 
        'Currently these are limited to 'fmt ' and 'data'
        'Will look for two chunks only. These are normal, or above 4 g
        Dim bChunk, bChunkB, bChunkC, bGt4Gb As Boolean
        Dim btemp(3) As Byte
        bGt4Gb = False
        Dim StartFactSearchPos, WaveFileLen, WaveFileLenBy4G, DataStart As Long
        Dim GigsPresent As Integer
        Dim Hexadecimal As String
        Dim BytesAsNumeric As Long
        Dim iii, jjj As Integer

        Hexadecimal = ""
        GigsPresent = 0
        bChunk = False
        bChunkB = False
        bChunkC = False
        DataStart = 0
        BytesAsNumeric = 0
        SizeOfData = 0
        StartHeader = 0
        LenHeader = 0
        SampleSize = 0
        NumBytes = 0
        ChannelMask = 0
        NumChannels = 0
        NumBits = 0

        bExtWaveFmt = False

        StartFactSearchPos = 0
        WaveFileLen = BinReader.BaseStream.Length
        If WaveFileLen < 8 Then GoTo ReturnSOD

        BinReader.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)   'Move the pointer to the first location, and try to find RIFF
        BinReader.BaseStream.Read(btemp, 0, 4)
        BytesAsNumeric = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})      'Conversion from little to big endian
        If Not BytesAsNumeric = 1179011410 Then
            'Not a wave file with chunks, fail
            GoTo ReturnSOD
        End If

        'Find length of wave file, if wave file is > 4gb then find length by 4gb's
        BinReader.BaseStream.Seek(4, System.IO.SeekOrigin.Begin)      'start at byte position 4
        BinReader.BaseStream.Read(btemp, 0, 4)
        BytesAsNumeric = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})      'Conversion from little to big endian

        Select Case BytesAsNumeric + 8
            Case WaveFileLen
                'we wave files are smaller than 4 gig
            Case Else
                GigsPresent = CInt(Int(WaveFileLen / 4294967295))   'this is the number of 4gig files present
                WaveFileLenBy4G = (BytesAsNumeric + 8) + (GigsPresent * 4294967296)

                If WaveFileLenBy4G = WaveFileLen Then
                    'This is a wave file that is greater than 4gb in length
                    bGt4Gb = True
                End If

        End Select

        Const StartDataSearchPos = 12       'This is the minimum length of the file header when 'fmt ' chunk length is = 16


        iii = 0
        bChunkB = False
        While (Not bChunk) And (Not bChunkB)
            'read in data while our binary reader is positioned properly, and while we haven't found the file header

            If (StartDataSearchPos + DataStart + iii + 4) <= WaveFileLen Then
                BinReader.BaseStream.Seek(StartDataSearchPos + DataStart + iii, System.IO.SeekOrigin.Begin)
                BinReader.BaseStream.Read(btemp, 0, 4)
                BytesAsNumeric = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})      'Conversion from little to big endian
                If BytesAsNumeric = 544501094 Then      'fmt 
                    bChunk = True
                Else
                    'Increment to see if start of fmt is in next byte
                    iii = iii + 1
                End If
            Else
                bChunkB = True
            End If

        End While

        If bChunk Then
            DataStart = StartDataSearchPos + DataStart + iii
            If (DataStart + 8) <= WaveFileLen Then
                'This should be part of the file, but now it must be of a length of atleast 8bytes
                BinReader.BaseStream.Seek(DataStart + 4, System.IO.SeekOrigin.Begin)
                BinReader.BaseStream.Read(btemp, 0, 4)
                LenHeader = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})      'Conversion from little to big endian

                StartHeader = DataStart + 8      'This gives us the start of the 'fmt ' data
                'Look for Data Chunk now at LenHeader location (after fmt Chunk)
                iii = 0
                StartFactSearchPos = StartHeader + LenHeader      'Start of Data Header
                bChunkB = False
                While (Not bChunkC) And (Not bChunkB)
                    'read in data while our binary reader is positioned properly, and while we haven't found the data header

                    If (StartFactSearchPos + iii + 4) <= WaveFileLen Then
                        BinReader.BaseStream.Seek(StartFactSearchPos + iii, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 4)
                        BytesAsNumeric = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})      'Conversion from little to big endian
                        If BytesAsNumeric = 1635017060 Then      'data
                            bChunkC = True
                        Else
                            'Increment to see if start of data is in next byte
                            iii = iii + 1
                        End If
                    Else
                        bChunkB = True
                    End If

                End While

                If bChunkC Then
                    StartFactSearchPos = StartFactSearchPos + iii + 8  '+ 8 for data start
                    If WaveFileLen >= StartFactSearchPos Then

                        'CheckExtensibleWAVFmt
                        BinReader.BaseStream.Seek(StartHeader, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 2)
                        If btemp(0) = &HFE And btemp(1) = &HFF Then bExtWaveFmt = True

                        BinReader.BaseStream.Seek(StartHeader + 2, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 2)
                        NumChannels = ConvertFromLittle(New Byte() {btemp(0), btemp(1)})

                        BinReader.BaseStream.Seek(StartHeader + 8, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 4)
                        SampleSize = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})

                        BinReader.BaseStream.Seek(StartHeader + 12, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 2)
                        NumBytes = ConvertFromLittle(New Byte() {btemp(0), btemp(1)})

                        BinReader.BaseStream.Seek(StartHeader + 14, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 2)
                        NumBits = ConvertFromLittle(New Byte() {btemp(0), btemp(1)})

                        If bExtWaveFmt Then
                            BinReader.BaseStream.Seek(StartHeader + 20, System.IO.SeekOrigin.Begin)
                            BinReader.BaseStream.Read(btemp, 0, 4)
                            ChannelMask = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})
                        End If

                        'FINALLY READ THE SIZE OF DATA
                        BinReader.BaseStream.Seek(StartFactSearchPos - 4, System.IO.SeekOrigin.Begin)   'Move the pointer to the 4 bytes from the end, size of data
                        BinReader.BaseStream.Read(btemp, 0, 4)
                        SizeOfData = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})      'Conversion from little to big endian
                        If bGt4Gb Then
                            'This is an extra significant value, only when large files used
                            If GigsPresent Then
                                If SizeOfData + (GigsPresent * 4294967296) <= WaveFileLen Then
                                    'This is only used to verify proper multiplier size, for !RF64 wav files
                                    SizeOfData = SizeOfData + (GigsPresent * 4294967296)
                                End If
                            End If
                        End If

                        If StartFactSearchPos + SizeOfData > WaveFileLen Then
                            DebugPrint("WAV ERROR: Size of data + header is bigger than file length")
                            SizeOfData = 0
                            StartFactSearchPos = 0
                        End If
                        'We now have the beginning of the data, so we can read data from this point, plus length of signed data.

                    Else
                        'We have an error. the start of data is larger than the file length, this is an error
                        StartFactSearchPos = 0
                    End If

                Else
                    'We didn't find a 'data' chunk, so something is wrong 
                    StartFactSearchPos = 0
                End If
            Else
                'We have an error. the length is larger than the file itself
            End If

        Else
            'We didn't find a 'fmt ' chunk, so something is wrong
            'No changes
        End If

        If glbDebugMode And bChunkC Then

            iii = 0
            bChunkC = False
            bChunkB = False
            While (Not bChunkC) And (Not bChunkB)
                'read in data while our binary reader is positioned properly, and while we haven't found the data header

                If (iii + 4) <= WaveFileLen Then
                    BinReader.BaseStream.Seek(iii, System.IO.SeekOrigin.Begin)
                    BinReader.BaseStream.Read(btemp, 0, 4)
                    BytesAsNumeric = ConvertFromLittle(New Byte() {btemp(0), btemp(1), btemp(2), btemp(3)})      'Conversion from little to big endian
                    If BytesAsNumeric = 1635017060 Then      'data
                        bChunkC = True

                        For jjj = 0 To 3 Step 1
                            Hexadecimal = Hexadecimal & Strings.Right("0" & Hex(btemp(jjj)), 2)
                        Next

                        BinReader.BaseStream.Seek(iii + 4, System.IO.SeekOrigin.Begin)
                        BinReader.BaseStream.Read(btemp, 0, 4)
                        For jjj = 0 To 3 Step 1
                            Hexadecimal = Hexadecimal & Strings.Right("0" & Hex(btemp(jjj)), 2)
                        Next

                    Else
                        'Increment to see if start of data is in next byte
                        iii = iii + 1
                        Hexadecimal = Hexadecimal & Strings.Right("0" & Hex(btemp(0)), 2)
                    End If
                Else
                    bChunkB = True
                End If

            End While

            DebugPrint("Length : " & WaveFileLen)
            DebugPrint("Header : " & Hexadecimal)
        End If

ReturnSOD:

        Return StartFactSearchPos

    End Function    'StartOfData

    Public Shared Function DeleteFile(ByVal FileToDelete As String) As Boolean

        Dim xfile As String = FileToDelete.Replace(Chr(34), "")

        Dim RetVar As Boolean
        RetVar = True

        If System.IO.File.Exists(xfile) Then
            Try
                System.IO.File.Delete(xfile)
            Catch ex As Exception
                RetVar = False
            End Try
        Else
            'File doesn't exist, so return true
        End If

        Return RetVar

    End Function    'DeleteFile

    Public Function DeleteDirectory(ByVal DirectoryToDelete As String) As Boolean

        Dim xDirectory As String = DirectoryToDelete.Replace(Chr(34), "")
        Dim RetVar As Boolean
        RetVar = True
        If System.IO.Directory.Exists(xDirectory) Then
            Try
                System.IO.Directory.Delete(xDirectory)

            Catch ex As Exception
                RetVar = False
            End Try
        Else
            'Directory doesn't exist, return true

        End If

        Return RetVar

    End Function   'DeleteDirectory()

    Public Sub DeleteDirectoryRecursive(ByVal StartDirectory As String, ByRef ErrorFound As Boolean)
        'Recursively delete all files in the directory and its subdirectories

        Dim DirFiles() As String = System.IO.Directory.GetFiles(StartDirectory)
        Dim DirFilesCt As String
        Dim DirSubs() As String
        Dim DirSubsCt As String
        Dim RetVal As Boolean

        For Each DirFilesCt In DirFiles
            RetVal = DeleteFile(DirFilesCt)
            If Not RetVal And Not ErrorFound Then
                ErrorFound = True
            End If
        Next

        DirSubs = System.IO.Directory.GetDirectories(StartDirectory)
        For Each DirSubsCt In DirSubs
            Call DeleteDirectoryRecursive(DirSubsCt, ErrorFound)
        Next

        If Not DeleteDirectory(StartDirectory) Then ErrorFound = True

    End Sub 'DeleteDirectoryRecursive()

    Public Shared Function DeleteLogFile(ByVal FileToDelete As String) As Boolean

        Dim xfile As String = FileToDelete.Replace(Chr(34), "")

        xfile = ReturnBaseFilename(xfile, True) & " - Log.txt"
        DeleteLogFile = DeleteFile(xfile)

    End Function    'DeleteLogFile

#End Region

End Class

' Reads audio processing settings (per-channel gains, speaker angles, widths and switches) from an
' INI-style file into the caller's variables, and supplies the application's default settings.
' ReadSpecWebIniFile lowercases each line, tracks the current section and converts recognised
' key=value pairs after range checks. It scales gains and levels to tenths and fractions to
' percent. Any unknown, unparseable or out-of-range value is left untouched, so whatever the
' caller passed in acts as the default. AppDefaultValues assigns fixed defaults and leaves the
' video format flags to DeriveValues.
Option Strict Off
Option Explicit On

Imports System.Management
Imports Microsoft.Win32
Imports System.Math
Imports System.Text
Imports System.Globalization

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region "Global Variables"
#End Region
#Region "Miscellaneous Functions"
    ''' <summary>
    ''' Returns True when the file is missing (all arguments untouched) or has been read completely.
    ''' Returns False if an exception occurs while reading, in which case values assigned before the
    ''' failure remain. Numbers are parsed with the invariant culture, so "1.5" is accepted while
    ''' "1,5" fails and leaves the setting unchanged.
    ''' </summary>
    Public Function ReadSpecWebIniFile(ByVal xParameterFile As String, ByRef xSWMethod As String, ByRef xSWPreGain As Integer, ByRef xSWLFGain As Integer, ByRef xSWRFGain As Integer, ByRef xSWCGain As Integer, ByRef xSWLFEGain As Integer, ByRef xSWLSGain As Integer, ByRef xSWRSGain As Integer, ByRef xSWNormOnly As Boolean, ByRef xSWMatchLevel As Boolean, ByRef xSWPeakLevel As Integer, ByRef xSWC2FLevel As Integer, ByRef xSWLFE2FLevel As Integer, ByRef xSWR2FLevel As Integer, ByRef xSWImageWidth As Integer, ByRef xSWCenterWidth As Integer, ByRef xSWFrontWidth As Integer, ByRef xSWArcTanMode As String, ByRef xSWAdjSpeaker As Integer, ByRef xSWLSBlend As Integer, ByRef xSWRSBlend As Integer, ByRef xSWStage1 As Integer, ByRef xSWStage2 As Integer, ByRef xSWStage3 As Integer, ByRef xSWWrapRears As Boolean, ByRef xSWUseZag As Boolean, ByRef xSWKeepResult As Boolean, ByRef xSWIniPerFile As Boolean, ByRef xSWVersioning As Boolean, ByRef xSWAskIniOverwrite As Boolean, ByRef xSWPanMode As String, ByRef xSWRotation As Integer, ByRef xSWLFSpeaker As Integer, ByRef xSWRFSpeaker As Integer, ByRef xSWCSpeaker As Integer, ByRef xSWLSSpeaker As Integer, ByRef xSWRSSpeaker As Integer, ByRef xSWUseVST As Boolean, ByRef xSWOutputDevice As Integer, ByRef xSWCrossfade As Integer, ByRef xSWAmbientmode As String, ByRef xSWKeepAll As Boolean) As Boolean

        Dim xSWsettings As System.IO.StreamReader
        Dim xLineIn As String
        Dim xLineSplit(), xSection As String
        Dim xStringSplit() As String
        Dim xSplitValue As Double
        Dim xSplitValueI As Integer
        Dim i As Integer
        Dim xCorrectValue As Boolean

        ' set defaults
        xSection = ""
        ' xCorrectValue starts True once per call and is only ever set to False, by a
        ' speakerangles line.
        xCorrectValue = True

        If System.IO.File.Exists(xParameterFile) Then
            Try
                ' The file is read with the shared Latin-1 encoding, which must be assigned before
                ' this call.
                xSWsettings = New System.IO.StreamReader(xParameterFile, glbLatin1Encoding)
                xLineIn = xSWsettings.ReadLine

                While xLineIn IsNot Nothing
                    ' Keys, sections and values are compared in lower case after trimming, so
                    ' "[Method]" and "Mode = Slice" both match.
                    xLineIn = xLineIn.ToLower.Trim
                    If Not xLineIn.StartsWith(";") Then ' not a comment line
                        ' xSection keeps the whole bracketed header, e.g. "[arctan]"; only the
                        ' mode key depends on it.
                        If xLineIn.StartsWith("[") Then 'section
                            xSection = xLineIn
                        Else 'data
                            ' A line must contain exactly one "="; with none or several the line
                            ' is ignored.
                            xLineSplit = Split(xLineIn, "=")
                            If UBound(xLineSplit) = 1 Then ' contents = xx=yy
                                For i = 0 To UBound(xLineSplit)
                                    xLineSplit(i) = Trim(xLineSplit(i))
                                Next
                                ' Gains are stored in tenths, truncated toward zero:
                                ' "pregain=2.57" gives 25 and "lf=-3.55" gives -35. Pregain
                                ' accepts -15..15 and each channel gain accepts -110..15.
                                If xLineSplit(0) = "pregain" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= -15 And xSplitValue <= 15 Then
                                            xSWPreGain = Fix(xSplitValue * 10)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "lf" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= -110 And xSplitValue <= 15 Then
                                            xSWLFGain = Fix(xSplitValue * 10)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "rf" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= -110 And xSplitValue <= 15 Then
                                            xSWRFGain = Fix(xSplitValue * 10)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "c" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= -110 And xSplitValue <= 15 Then
                                            xSWCGain = Fix(xSplitValue * 10)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "lfe" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= -110 And xSplitValue <= 15 Then
                                            xSWLFEGain = Fix(xSplitValue * 10)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "ls" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= -110 And xSplitValue <= 15 Then
                                            xSWLSGain = Fix(xSplitValue * 10)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "rs" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= -110 And xSplitValue <= 15 Then
                                            xSWRSGain = Fix(xSplitValue * 10)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "mode" Then
                                    ' mode means two things. Under [method] it picks Slice, ArcTan
                                    ' or both; under [arctan] it picks Sum, Across or Diagonal; in
                                    ' any other section it is ignored.
                                    If xSection = "[method]" Then
                                        If xLineSplit(1) = "slice" Then
                                            xSWMethod = "Slice"
                                        ElseIf xLineSplit(1) = "arctan" Then
                                            xSWMethod = "ArcTan"
                                        ElseIf xLineSplit(1) = "arctan+slice" Then
                                            xSWMethod = "ArcTan & Slice"
                                        End If
                                    ElseIf xSection = "[arctan]" Then
                                        If xLineSplit(1) = "sum" Then
                                            xSWArcTanMode = "Sum"
                                        ElseIf xLineSplit(1) = "across" Then
                                            xSWArcTanMode = "Across"
                                        ElseIf xLineSplit(1) = "diagonal" Then
                                            xSWArcTanMode = "Diagonal"
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "imagewidth" Then
                                    ' Widths are whole numbers truncated from the value: image
                                    ' width 0..360, center width 0..119, front width 0..120.
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= 0 And xSplitValue <= 360 Then
                                            xSWImageWidth = Fix(xSplitValue)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "centerwidth" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= 0 And xSplitValue <= 119 Then
                                            xSWCenterWidth = Fix(xSplitValue)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "frontwidth" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= 0 And xSplitValue <= 120 Then
                                            xSWFrontWidth = Fix(xSplitValue)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "adjspkr" Then
                                    ' Fractions from 0 to 1 are stored as whole percent,
                                    ' truncated: 0.255 gives 25.
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= 0 And xSplitValue <= 1 Then
                                            xSWAdjSpeaker = Fix(xSplitValue * 100)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "lsblend" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= 0 And xSplitValue <= 1 Then
                                            xSWLSBlend = Fix(xSplitValue * 100)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "rsblend" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= 0 And xSplitValue <= 1 Then
                                            xSWRSBlend = Fix(xSplitValue * 100)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "stage1humidity" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= 0 And xSplitValue <= 1 Then
                                            xSWStage1 = Fix(xSplitValue * 100)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "stage2humidity" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= 0 And xSplitValue <= 1 Then
                                            xSWStage2 = Fix(xSplitValue * 100)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "stage3humidity" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= 0 And xSplitValue <= 1 Then
                                            xSWStage3 = Fix(xSplitValue * 100)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "wrap" Then
                                    ' Switches accept only the listed words. Any other word, such
                                    ' as "true" or "1", leaves the value as passed in.
                                    If xLineSplit(1) = "on" Then
                                        xSWWrapRears = True
                                    ElseIf xLineSplit(1) = "off" Then
                                        xSWWrapRears = False
                                    End If
                                ElseIf xLineSplit(0) = "usezag" Then
                                    ' usezag sets two flags together: "no" turns both off, "yes"
                                    ' turns on only xSWUseZag, and "normonly" turns both on.
                                    If xLineSplit(1) = "no" Then
                                        xSWUseZag = False
                                        xSWNormOnly = False
                                    ElseIf xLineSplit(1) = "yes" Then
                                        xSWUseZag = True
                                        xSWNormOnly = False
                                    ElseIf xLineSplit(1) = "normonly" Then
                                        xSWUseZag = True
                                        xSWNormOnly = True
                                    End If
                                ElseIf xLineSplit(0) = "matchlevel" Then
                                    If xLineSplit(1) = "yes" Then
                                        xSWMatchLevel = True
                                    ElseIf xLineSplit(1) = "no" Then
                                        xSWMatchLevel = False
                                    End If
                                ElseIf xLineSplit(0) = "outputlevel" Then
                                    ' Output level (-30..0), center-to-fronts (-6..6),
                                    ' LFE-to-fronts (-18..0) and rears-to-fronts (-9..3) are
                                    ' stored in tenths like the gains, so "outputlevel=-0.5" gives
                                    ' -5.
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= -30 And xSplitValue <= 0 Then
                                            xSWPeakLevel = Fix(xSplitValue * 10)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "center2fronts" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= -6 And xSplitValue <= 6 Then
                                            xSWC2FLevel = Fix(xSplitValue * 10)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "lfe2fronts" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= -18 And xSplitValue <= 0 Then
                                            xSWLFE2FLevel = Fix(xSplitValue * 10)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "rears2fronts" Then
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= -9 And xSplitValue <= 3 Then
                                            xSWR2FLevel = Fix(xSplitValue * 10)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "rotation" Then
                                    ' Rotation is whole degrees from -180 to 180, truncated.
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= -180 And xSplitValue <= 180 Then
                                            xSWRotation = Fix(xSplitValue)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "panmode" Then
                                    ' panmode and ambientmode store the display text of the chosen
                                    ' option, so "cpp" becomes "Constant Power Panning". Unknown
                                    ' words leave the value unchanged.
                                    If xLineSplit(1) = "cpp" Then
                                        xSWPanMode = "Constant Power Panning"
                                    ElseIf xLineSplit(1) = "cap" Then
                                        xSWPanMode = "Constant Amplitude Panning"
                                    End If

                                ElseIf xLineSplit(0) = "speakerangles" Then
                                    ' Speaker angles need exactly five comma-separated integers,
                                    ' each 0..360. Anything else, including a decimal such as
                                    ' 30.5, sets all five to 30, 330, 0, 110 and 250.
                                    xStringSplit = Split(xLineSplit(1), ",")
                                    If UBound(xStringSplit) = 4 Then
                                        For i = 0 To 4
                                            If Integer.TryParse(xStringSplit(i), xSplitValueI) Then
                                                If xSplitValueI < 0 Or xSplitValueI > 360 Then
                                                    xCorrectValue = False
                                                End If
                                            Else
                                                xCorrectValue = False
                                            End If
                                        Next
                                    Else
                                        xCorrectValue = False
                                    End If

                                    If xCorrectValue Then
                                        ' Val converts text that has already been validated.
                                        ' Integer.TryParse accepts surrounding spaces, so "30,
                                        ' 330, 0, 110, 250" passes. The values go to xSWLFSpeaker,
                                        ' xSWRFSpeaker, xSWCSpeaker, xSWLSSpeaker and xSWRSSpeaker
                                        ' in that order.
                                        xSWLFSpeaker = Val(xStringSplit(0))
                                        xSWRFSpeaker = Val(xStringSplit(1))
                                        xSWCSpeaker = Val(xStringSplit(2))
                                        xSWLSSpeaker = Val(xStringSplit(3))
                                        xSWRSSpeaker = Val(xStringSplit(4))
                                    Else
                                        xSWLFSpeaker = 30
                                        xSWRFSpeaker = 330
                                        xSWCSpeaker = 0
                                        xSWLSSpeaker = 110
                                        xSWRSSpeaker = 250
                                    End If
                                ElseIf xLineSplit(0) = "usevst" Then
                                    If xLineSplit(1) = "yes" Then
                                        xSWUseVST = True
                                    ElseIf xLineSplit(1) = "no" Then
                                        xSWUseVST = False
                                    End If
                                ElseIf xLineSplit(0) = "crossfade" Then
                                    ' Crossfade is a 0..1 fraction stored as whole percent, like
                                    ' the blends.
                                    If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                        If xSplitValue >= 0 And xSplitValue <= 1 Then
                                            xSWCrossfade = Fix(xSplitValue * 100)
                                        End If
                                    End If
                                ElseIf xLineSplit(0) = "ambientmode" Then
                                    If xLineSplit(1) = "crossfade" Then
                                        xSWAmbientmode = "Crossfade"
                                    ElseIf xLineSplit(1) = "add" Then
                                        xSWAmbientmode = "Add"
                                    End If
                                End If
                            End If
                        End If
                    Else ' this is a commented out line
                        ' These settings are read only from lines starting with ";", which the
                        ' branch above skips; a plain keepresult=yes line has no effect. Every ";"
                        ' is removed from the key, so ";keepresult = yes" sets xSWKeepResult, and
                        ' the section is not checked.
                        xLineSplit = Split(xLineIn, "=")
                        If UBound(xLineSplit) = 1 Then ' contents = xx=yy
                            xLineSplit(0) = xLineSplit(0).Replace(";", "").Trim
                            xLineSplit(1) = xLineSplit(1).Trim

                            If xLineSplit(0) = "keepresult" Then
                                If xLineSplit(1) = "yes" Then
                                    xSWKeepResult = True
                                ElseIf xLineSplit(1) = "no" Then
                                    xSWKeepResult = False
                                End If
                            ElseIf xLineSplit(0) = "keepall" Then
                                If xLineSplit(1) = "yes" Then
                                    xSWKeepAll = True
                                ElseIf xLineSplit(1) = "no" Then
                                    xSWKeepAll = False
                                End If
                            ElseIf xLineSplit(0) = "iniperfile" Then
                                If xLineSplit(1) = "yes" Then
                                    xSWIniPerFile = True
                                ElseIf xLineSplit(1) = "no" Then
                                    xSWIniPerFile = False
                                End If
                            ElseIf xLineSplit(0) = "versioning" Then
                                If xLineSplit(1) = "yes" Then
                                    xSWVersioning = True
                                ElseIf xLineSplit(1) = "no" Then
                                    xSWVersioning = False
                                End If
                            ElseIf xLineSplit(0) = "askinioverwrite" Then
                                If xLineSplit(1) = "yes" Then
                                    xSWAskIniOverwrite = True
                                ElseIf xLineSplit(1) = "no" Then
                                    xSWAskIniOverwrite = False
                                End If
                            ElseIf xLineSplit(0) = "outputdevice" Then
                                ' Output device accepts -1..9 or 100..106, truncated to a whole
                                ' number.
                                If Double.TryParse(xLineSplit(1), NumberStyles.Float, CultureInfo.InvariantCulture, xSplitValue) Then
                                    If (xSplitValue >= -1 And xSplitValue <= 9) Or (xSplitValue >= 100 And xSplitValue <= 106) Then
                                        xSWOutputDevice = Fix(xSplitValue)
                                    End If
                                End If
                            End If

                        End If
                    End If
                    xLineIn = xSWsettings.ReadLine
                End While
                xSWsettings.Close()

                ' now checking some settings
                If xSWUseVST And Not xSWUseZag Then
                    ' This check runs after the whole file is read, so it sees the final values
                    ' whatever order they appeared in. VST on with zag off is changed to zag on in
                    ' normalize-only mode, and a warning is logged.
                    xSWUseZag = True
                    xSWNormOnly = True
                    DebugPrint("Read SpecWeb ini File --> Warning: Error in ini file. Zag was switched off. Use of Zag with Normalize Only setting has now been enabled since the Master Limiter was used.")
                End If

                ReadSpecWebIniFile = True
            Catch ex As Exception
                ReadSpecWebIniFile = False
                DebugPrint("Read SpecWeb ini File --> Error: " & ex.Message)
            End Try
        Else
            ' A missing file is not an error: True is returned and every argument keeps the
            ' caller's value.
            ReadSpecWebIniFile = True
        End If

    End Function

    ''' <summary>
    ''' Resets the settings passed in to the application defaults. xNTSCVideo, xWidescreen, xHDSize,
    ''' xBlankVideoFile and xHD480WS get no value anywhere in this method except through the
    ''' DeriveValues call.
    ''' </summary>
    Public Sub AppDefaultValues(ByRef xBackgroundC As String, ByRef xBackground As Brush, ByRef xFillc As String, ByRef xFill As Brush, ByRef xOutlineC As String, ByRef xOutline As Color, ByRef xOutlineAsBrush As Brush, ByRef xOutlineType As String, ByRef xFont As System.Drawing.Font, ByRef xOrientation As String, ByRef xTemplate As String, ByRef xVideoDVD As String, ByRef xVideoOther As String, ByRef xNTSCVideo As Boolean, ByRef xWidescreen As Boolean, ByRef xEncode As Boolean, ByRef xFontAutoSize As Boolean, ByRef xHDSize As Integer, ByRef xDefaultOutput As String, ByRef xSplitFiles As Boolean, ByRef xThumbNails As Boolean, ByRef xMKVExport As Boolean, ByRef xMKVExportFormat As String, ByRef xMKVExportIso As Boolean, ByRef xMKVExport4Gb As Boolean, ByRef xMKVExportShortNames As Boolean, ByRef xDVDExportIso As Boolean, ByRef xDVDEncoderProgress As Boolean, ByRef xBlankVideo As Boolean, ByRef xBlankVideoFile As String, ByRef xAutoUpdate As Boolean, ByRef xSplitFilesMethod As String, ByRef xAlignment As String, ByRef xThumbWidth As Integer, ByRef xThumbRounded As Boolean, ByRef xThumbReflection As Boolean, ByRef xThumbHorPos As String, ByRef xThumbVertPos As String, ByRef xLoopPlayback As Boolean, ByRef xTemplateEnabled As Boolean, ByRef xSurcodeEncoderProgress As Boolean, ByRef xMKVWriteCD As Boolean, ByRef xDTSHDPriority As Boolean, ByRef xResamplingMethod As String, ByRef xQaacType As String, ByRef xQaacQuality As String, ByRef xMKVChapterFormat As String, ByRef xMKVExportReTag As Boolean, ByRef xMKVCmdLine As String, ByRef xHD480WS As Boolean, ByRef xDTSDecoderPriority As Boolean, ByRef xSpecWebShowConsole As Boolean)

        ' This contains all the default settings.

        xBackgroundC = "#000000"
        ' Each color is kept both as hex text and as a drawing object made from that text. The
        ' outline hex gives both a Color and a Brush, matching CreateBMPImages, which takes
        ' xOutline and xOutlineAsBrush separately.
        xBackground = ConvertToBrush(xBackgroundC)
        xFillc = "#FFFFFF"
        xFill = ConvertToBrush(xFillc)
        xOutlineC = "#808080"
        xOutline = ConvertToColor(xOutlineC)
        xOutlineAsBrush = ConvertToBrush(xOutlineC)
        xOutlineType = "Shadow"
        ' CreateBMPImages reads its starting font size from this font.
        xFont = New Font("Arial", 36, FontStyle.Bold)
        xOrientation = "Bottom"
        xTemplate = "%artist% %-% %album%" & vbNewLine & "%tracknumber% %-% %title%"
        xVideoDVD = "NTSC (720x480) - 16:9"
        xVideoOther = "HD 720p (1280x720)"
        xDefaultOutput = "MKV"
        ' DeriveValues receives the output type and both video format strings set just above, so
        ' those three assignments must come before the call.
        DeriveValues(xDefaultOutput, xVideoDVD, xVideoOther, xNTSCVideo, xWidescreen, xHDSize, xBlankVideoFile, xHD480WS)
        xEncode = True
        xSplitFiles = False
        xSplitFilesMethod = "Main Audio Track"
        xThumbNails = False
        xFontAutoSize = True
        xMKVExport = False
        xMKVExportFormat = "AVCHD"
        xMKVWriteCD = False
        xMKVExportIso = False
        xMKVExport4Gb = False
        xMKVExportShortNames = False
        xLoopPlayback = True
        xBlankVideo = True
        xDVDExportIso = False
        xDVDEncoderProgress = False
        xAutoUpdate = True
        ' With these thumbnail defaults (Left, Bottom) and orientation Bottom, CreateBMPImages
        ' treats a thumbnail as beside the text: the vertical position equals the orientation and
        ' the horizontal one is not Center. Centered text at 1280 wide is then shifted right by
        ' Int((64+150)/2)=107 px.
        xAlignment = "Center"
        xThumbWidth = 150
        xThumbRounded = True
        xThumbReflection = True
        xThumbHorPos = "Left"
        xThumbVertPos = "Bottom"
        xTemplateEnabled = True
        xSurcodeEncoderProgress = True
        xDTSHDPriority = False
        xDTSDecoderPriority = False
        xResamplingMethod = "SSRC"

        xQaacType = "AAC: Variable Bitrate (CVBR)"
        xQaacQuality = "Highest"
        ' The MKV chapter format uses the same %title% placeholder style as the slide template.
        xMKVChapterFormat = "%title%"
        xMKVExportReTag = False
        xMKVCmdLine = ""

        xSpecWebShowConsole = False

    End Sub
#End Region

End Class

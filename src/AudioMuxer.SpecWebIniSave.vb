' Writes a SpecWeb settings file from the form's option values as a sectioned ini of key=value
' lines. The one function opens the target with the shared glbLatin1Encoding, replacing any
' existing file, and writes a header. Only when the target path equals the shared default path
' does it add a block of semicolon-prefixed option lines. It then writes the sections gain,
' method, arctan, slice, ambiance, fft, prezagvst, zag and outputfile in that order. Integer
' control values are scaled to decimals in invariant culture, and the function returns True on
' success or False after logging an exception.
Imports System.Drawing
Imports System.IO
Imports System.Environment
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Imports System.Security.Permissions
Imports System.Text
Imports System.IO.IsolatedStorage
Imports System.Windows.Forms

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region "Globals"

    ''' <summary>
    ''' Path compared by exact string equality with the save target; only a match adds the semicolon
    ''' option block at the top of the file.
    ''' </summary>
    Public Shared glbSpecWebDefaultIni As String

#End Region

    ''' <summary>
    ''' Parameters are raw integer control values: gains, output level and the "2fronts" levels are
    ''' in tenths, while the blend, humidity, adjspkr and crossfade values are in hundredths.
    ''' Speaker angles, rotation and widths are written unscaled.
    ''' </summary>
    Public Function SaveSpecWebIniFile(ByVal xParameterFile As String, ByVal xSWMethod As String, ByVal xSWPreGain As Integer, ByVal xSWLFGain As Integer, _
                                       ByVal xSWRFGain As Integer, ByVal xSWCGain As Integer, ByVal xSWLFEGain As Integer, _
                                       ByVal xSWLSGain As Integer, ByVal xSWRSGain As Integer, ByVal xSWNormOnly As Boolean, _
                                       ByVal xSWMatchLevel As Boolean, ByVal xSWPeakLevel As Integer, ByVal xSWC2FLevel As Integer, _
                                       ByVal xSWLFE2FLevel As Integer, ByVal xSWR2FLevel As Integer, ByVal xSWImageWidth As Integer, _
                                       ByVal xSWCenterWidth As Integer, ByVal xSWFrontWidth As Integer, ByVal xSWArcTanMode As String, _
                                       ByVal xSWAdjSpeaker As Integer, ByVal xSWLSBlend As Integer, ByVal xSWRSBlend As Integer, _
                                       ByVal xSWStage1 As Integer, ByVal xSWStage2 As Integer, ByVal xSWStage3 As Integer, _
                                       ByVal xSWWrapRears As Boolean, ByVal xSWUseZag As Boolean, ByVal xSWKeepResult As Boolean, _
                                       ByVal xSWIniPerFile As Boolean, ByVal xSWVersioning As Boolean, ByVal xSWAskIniOverwrite As Boolean, _
                                       ByVal xSWPanMode As String, ByVal xSWRotation As Integer, ByVal xSWLFSpeaker As Integer, _
                                       ByVal xSWRFSpeaker As Integer, ByVal xSWCSpeaker As Integer, ByVal xSWLSSpeaker As Integer, _
                                       ByVal xSWRSSpeaker As Integer, ByVal xSWUseVST As Boolean, ByVal xSWOutputDevice As Integer, _
                                       ByVal xSWCrossfade As Integer, ByVal xSWAmbientmode As String, ByVal xSWKeepAll As Boolean) As Boolean

        Try
            ' The False argument truncates an existing file instead of appending, so each save
            ' rewrites the whole file.
            Dim xSWIniWriter As New StreamWriter(xParameterFile, False, glbLatin1Encoding)
            xSWIniWriter.WriteLine(";SpecWeb Ini File created by AudioMuxer")
            ' These lines begin with ';', which makes them comment lines in ini syntax, so they
            ' sit before and outside every section.
            If xParameterFile = glbSpecWebDefaultIni Then
                If xSWKeepResult = True Then
                    xSWIniWriter.WriteLine(";keepresult=yes")
                Else
                    xSWIniWriter.WriteLine(";keepresult=no")
                End If
                If xSWKeepAll = True Then
                    xSWIniWriter.WriteLine(";keepall=yes")
                Else
                    xSWIniWriter.WriteLine(";keepall=no")
                End If
                If xSWIniPerFile = True Then
                    xSWIniWriter.WriteLine(";iniperfile=yes")
                Else
                    xSWIniWriter.WriteLine(";iniperfile=no")
                End If
                If xSWVersioning = True Then
                    xSWIniWriter.WriteLine(";versioning=yes")
                Else
                    xSWIniWriter.WriteLine(";versioning=no")
                End If
                If xSWAskIniOverwrite = True Then
                    xSWIniWriter.WriteLine(";askinioverwrite=yes")
                Else
                    xSWIniWriter.WriteLine(";askinioverwrite=no")
                End If
                ' An integer passed through Val formats with no decimal separator, so no culture
                ' argument is needed here.
                xSWIniWriter.WriteLine(";outputdevice=" & Val(xSWOutputDevice).ToString.Trim)
            End If
            xSWIniWriter.WriteLine("[gain]")
            ' Dividing by 10 is floating-point division, so -35 becomes -3.5 and 20 becomes 2.
            ' InvariantCulture keeps the period as the separator on locales that would write a
            ' comma.
            xSWIniWriter.WriteLine("pregain=" & Val(xSWPreGain / 10).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("lf=" & Val(xSWLFGain / 10).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("rf=" & Val(xSWRFGain / 10).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("c=" & Val(xSWCGain / 10).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("lfe=" & Val(xSWLFEGain / 10).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("ls=" & Val(xSWLSGain / 10).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("rs=" & Val(xSWRSGain / 10).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("[method]")
            ' Only these three exact strings are matched. Any other text leaves [method] with no
            ' mode line.
            If xSWMethod = "Slice" Then
                xSWIniWriter.WriteLine("mode=slice")
            ElseIf xSWMethod = "ArcTan" Then
                xSWIniWriter.WriteLine("mode=arctan")
            ElseIf xSWMethod = "ArcTan & Slice" Then
                xSWIniWriter.WriteLine("mode=arctan+slice")
            End If
            xSWIniWriter.WriteLine("[arctan]")
            ' Five angles are joined by commas in the fixed order LF, RF, C, LS, RS.
            xSWIniWriter.WriteLine("speakerangles=" & Val(xSWLFSpeaker).ToString.Trim & "," & Val(xSWRFSpeaker).ToString.Trim & "," & _
                                    Val(xSWCSpeaker).ToString.Trim & "," & Val(xSWLSSpeaker).ToString.Trim & "," & _
                                    Val(xSWRSSpeaker).ToString.Trim)
            xSWIniWriter.WriteLine("rotation=" & Val(xSWRotation).ToString.Trim)
            xSWIniWriter.WriteLine("imagewidth=" & Val(xSWImageWidth).ToString.Trim)
            xSWIniWriter.WriteLine("centerwidth=" & Val(xSWCenterWidth).ToString.Trim)
            xSWIniWriter.WriteLine("frontwidth=" & Val(xSWFrontWidth).ToString.Trim)
            ' This second mode key sits under [arctan], so it does not clash with the one under
            ' [method]. The text is lowercased.
            xSWIniWriter.WriteLine("mode=" & xSWArcTanMode.ToLower())
            ' Any text other than this exact label falls through to CPP, including an empty
            ' selection.
            If xSWPanMode = "Constant Amplitude Panning" Then
                xSWIniWriter.WriteLine("panmode=CAP") ' = "Constant Amplitude Panning"
            Else
                xSWIniWriter.WriteLine("panmode=CPP") ' = "Constant Power Panning"
            End If
            ' Hundredths scaling: a value of 75 is written as adjspkr=0.75, and 100 as 1.
            xSWIniWriter.WriteLine("adjspkr=" & Val(xSWAdjSpeaker / 100).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("lsblend=" & Val(xSWLSBlend / 100).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("rsblend=" & Val(xSWRSBlend / 100).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("[slice]")
            xSWIniWriter.WriteLine("stage1humidity=" & Val(xSWStage1 / 100).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("stage2humidity=" & Val(xSWStage2 / 100).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            ' The wrap line is placed between stage2humidity and stage3humidity, keeping the key
            ' order of the slice section.
            If xSWWrapRears = True Then
                xSWIniWriter.WriteLine("wrap=on")
            Else
                xSWIniWriter.WriteLine("wrap=off")
            End If
            xSWIniWriter.WriteLine("stage3humidity=" & Val(xSWStage3 / 100).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)

            xSWIniWriter.WriteLine("[ambiance]")
            xSWIniWriter.WriteLine("crossfade=" & Val(xSWCrossfade / 100).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            ' The combo text is lowercased, so "Ambient" would be written as ambientmode=ambient.
            xSWIniWriter.WriteLine("ambientmode=" & xSWAmbientmode.ToLower)

            xSWIniWriter.WriteLine("[fft]")
            ' The FFT settings here and the output format at the end are fixed and take no
            ' parameters.
            xSWIniWriter.WriteLine("size=auto")
            xSWIniWriter.WriteLine("overlap=16")
            xSWIniWriter.WriteLine("window=hamming")

            xSWIniWriter.WriteLine("[prezagvst]")
            If xSWUseVST = True Then
                xSWIniWriter.WriteLine("usevst=yes")
            Else
                xSWIniWriter.WriteLine("usevst=no")
            End If
            xSWIniWriter.WriteLine("[zag]")
            ' When UseZag is True, usezag becomes normonly if NormOnly is set and yes otherwise.
            ' When UseZag is False, usezag is normonly if UseVST is set and no otherwise, so
            ' enabling the VST always yields at least normonly.
            If xSWUseZag = True Then
                If xSWNormOnly = True Then
                    xSWIniWriter.WriteLine("usezag=normonly")
                Else
                    xSWIniWriter.WriteLine("usezag=yes")
                End If
            Else
                If xSWUseVST = True Then
                    xSWIniWriter.WriteLine("usezag=normonly")
                Else
                    xSWIniWriter.WriteLine("usezag=no")
                End If
            End If
            If xSWMatchLevel = True Then
                xSWIniWriter.WriteLine("matchlevel=yes")
            Else
                xSWIniWriter.WriteLine("matchlevel=no")
            End If
            ' Tenths again: a peak level of -5 is written as outputlevel=-0.5.
            xSWIniWriter.WriteLine("outputlevel=" & Val(xSWPeakLevel / 10).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("center2fronts=" & Val(xSWC2FLevel / 10).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("lfe2fronts=" & Val(xSWLFE2FLevel / 10).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("rears2fronts=" & Val(xSWR2FLevel / 10).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim)
            xSWIniWriter.WriteLine("[outputfile]")
            xSWIniWriter.WriteLine("channels=mch")
            xSWIniWriter.WriteLine("bitdepth=24")
            ' Closing flushes the buffered text to disk, so True is returned only after every line
            ' has been written out.
            xSWIniWriter.Close()
            SaveSpecWebIniFile = True
        Catch xError As Exception
            ' Any failure, such as an invalid path, a locked file or a Nothing string argument,
            ' returns False. The exception message goes to DebugPrint, so callers must check the
            ' return value.
            SaveSpecWebIniFile = False
            DebugPrint("Save SpecWeb ini File --> Error: " + xError.Message)
        End Try
    End Function

End Class

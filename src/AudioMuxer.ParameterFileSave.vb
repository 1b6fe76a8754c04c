' Holds application-wide settings as shared fields of the form and writes a settings file in which
' each option becomes one key=value line. SaveParameterFile takes every value as an argument
' instead of reading the shared fields, so the caller decides what gets stored. Booleans are
' written as True or False, the same convention the project file reader uses, where only the exact
' text True counts as set. The caller learns of success or failure only through the Boolean
' result; the error text goes to DebugPrint.
Imports System.Drawing.Drawing2D

Partial Public Class AudioMuxer
    Inherits Form

#Region "Global section"

    ''' <summary>
    ''' Shared, so one value serves every AudioMuxer instance; ReadProjectFile overwrites
    ''' glbVideoDVD, glbVideoOther, glbMKVExport4Gb, glbMKVExportShortNames and glbMKVExportReTag
    ''' from a loaded project, and SaveProjectFile writes those back out.
    ''' </summary>
    Public Shared glbVideoDVD As String
    Public Shared glbVideoOther As String
    Public Shared glbAutoUpdate As Boolean
    Public Shared glbMKVExport4Gb As Boolean
    Public Shared glbMKVExportShortNames As Boolean
    Public Shared glbDVDEncoderProgress As Boolean
    Public Shared glbLoopPlayback As Boolean
    Public Shared glbMKVExportReTag As Boolean
    Public Shared glbResamplingMethod As String
    Public Shared glbNeroAudioDecoder As Boolean
    Public Shared glbDTSHDPriority As Boolean
    Public Shared glbSpecWebPath As String
    Public Shared glbSpecWebShowConsole As Boolean


#End Region

#Region "Parameter file"

    ''' <summary>
    ''' Each argument maps to one key of the same name with the x replaced by glb, except the
    ''' template, which may produce several lines; the shared fields are not changed here.
    ''' </summary>
    Public Function SaveParameterFile(ByVal xParameterFile As String, ByVal xBackgroundC As String, ByVal xFillC As String, ByVal xOutlineC As String, ByVal xOutlineType As String, ByVal xFont As Font, ByVal xOrientation As String, ByVal xTemplate As String, ByVal xVideoDVD As String, ByVal xVideoOther As String, ByVal xEncode As Boolean, ByVal xFontAutoSize As Boolean, ByVal xDefaultOutput As String, ByVal xSplitFiles As Boolean, ByVal xThumbNails As Boolean, ByVal xMKVExport As Boolean, ByVal xMKVExportFormat As String, ByVal xMKVExportIso As Boolean, ByVal xMKVExport4Gb As Boolean, ByVal xMKVExportShortNames As Boolean, ByVal xDVDExportIso As Boolean, ByVal xDVDEncoderProgress As Boolean, ByVal xBlankVideo As Boolean, ByVal xAutoUpdate As Boolean, ByVal xSplitFilesMethod As String, ByVal xAlignment As String, ByVal xThumbWidth As Int32, ByVal xThumbRounded As Boolean, ByVal xThumbReflection As Boolean, ByVal xThumbHorPos As String, ByVal xThumbVertPos As String, ByVal xLoopPlayback As Boolean, ByVal xTemplateEnabled As Boolean, ByVal xSurcodeEncoderProgress As Boolean, ByVal xMKVExportWriteCD As Boolean, ByVal xDTSHDPriority As Boolean, ByVal xResamplingMethod As String, ByVal xQaacPath As String, ByVal xQaacType As String, ByVal xQaacQuality As String, ByVal xNeroDecoderPath As String, ByVal xNeroAudioDecoder As Boolean, ByVal xMKVChapterFormat As String, ByVal xMKVExportReTag As Boolean, ByVal xFreeDTSPath As String, ByVal xMKVCmdLine As String, ByVal xDTSDecoderPriority As Boolean, ByVal xSpecWebPath As String, ByVal xSpecWebShowConsole As Boolean) As Boolean
        Dim i As Int32
        Dim s As IO.StreamWriter
        Dim xFooter() As String

        Try
            ' Append is False, so an existing file is replaced rather than extended; text is
            ' encoded with glbLatin1Encoding, which limits which characters in paths or templates
            ' survive.
            s = New IO.StreamWriter(xParameterFile, False, glbLatin1Encoding)

            s.WriteLine("glbAutoUpdate=" & xAutoUpdate)
            s.WriteLine("glbBackground=" & xBackgroundC)
            s.WriteLine("glbFill=" & xFillC)
            s.WriteLine("glbOutline=" & xOutlineC)
            s.WriteLine("glbOutlineType=" & xOutlineType)
            ' The font is stored as name, size and style joined by commas; the "##" format rounds
            ' the size to a whole number, so 9.75 is written as 10.
            s.WriteLine("glbFont=" & xFont.Name & "," & Format(xFont.Size, "##") & "," & xFont.Style)
            s.WriteLine("glbFontAutoSize=" & xFontAutoSize)
            s.WriteLine("glbOrientation=" & xOrientation)
            s.WriteLine("glbAlignment=" & xAlignment)
            ' Str puts a leading space before a non-negative number, so Str(120) gives " 120";
            ' Trim removes it to keep the value directly after the equals sign.
            s.WriteLine("glbThumbWidth=" & Str(xThumbWidth).Trim)
            s.WriteLine("glbThumbRounded=" & xThumbRounded)
            s.WriteLine("glbThumbReflection=" & xThumbReflection)
            s.WriteLine("glbThumbHorPos=" & xThumbHorPos)
            s.WriteLine("glbThumbVertPos=" & xThumbVertPos)

            ' The template is split on CR LF and each line becomes its own glbTemplate entry,
            ' trimmed of surrounding spaces; "A" CR LF " B " gives two lines, glbTemplate=A and
            ' glbTemplate=B, and an empty template still gives one empty glbTemplate= line.
            xFooter = Split(xTemplate, vbCrLf)
            For i = 0 To UBound(xFooter)
                s.WriteLine("glbTemplate=" & Trim(xFooter(i)))
            Next

            s.WriteLine("glbDefaultOutput=" & xDefaultOutput)
            s.WriteLine("glbVideoDVD=" & xVideoDVD)
            s.WriteLine("glbVideoOther=" & xVideoOther)
            s.WriteLine("glbEncode=" & xEncode)
            s.WriteLine("glbDVDExportIso=" & xDVDExportIso)
            s.WriteLine("glbDVDEncoderProgress=" & xDVDEncoderProgress)
            s.WriteLine("glbBlankVideo=" & xBlankVideo)
            s.WriteLine("glbSplitFiles=" & xSplitFiles)
            s.WriteLine("glbSplitFilesMethod=" & xSplitFilesMethod)
            s.WriteLine("glbThumbnails=" & xThumbNails)
            s.WriteLine("glbSurcodeEncoderProgress=" & xSurcodeEncoderProgress)
            'New parameters
            s.WriteLine("glbDTSHDPriority=" & xDTSHDPriority)
            s.WriteLine("glbDTSDecoderPriority=" & xDTSDecoderPriority)
            s.WriteLine("glbMKVExport=" & xMKVExport)
            s.WriteLine("glbMKVExportFormat=" & xMKVExportFormat)
            s.WriteLine("glbMKVExportIso=" & xMKVExportIso)
            s.WriteLine("glbMKVExport4Gb=" & xMKVExport4Gb)
            s.WriteLine("glbMKVExportShortNames=" & xMKVExportShortNames)
            s.WriteLine("glbMKVExportReTag=" & xMKVExportReTag)
            s.WriteLine("glbMKVExportWriteCD=" & xMKVExportWriteCD)
            s.WriteLine("glbMKVChapterFormat=" & xMKVChapterFormat)
            s.WriteLine("glbMKVCmdLine=" & xMKVCmdLine)
            s.WriteLine("glbLoopPlayback=" & xLoopPlayback)
            s.WriteLine("glbTemplateEnabled=" & xTemplateEnabled)
            s.WriteLine("glbResamplingMethod=" & xResamplingMethod)
            s.WriteLine("glbFreeDTSPath=" & xFreeDTSPath)
            s.WriteLine("glbQaacPath=" & xQaacPath)
            s.WriteLine("glbQaacType=" & xQaacType)
            s.WriteLine("glbQaacQuality=" & xQaacQuality)
            s.WriteLine("glbNeroDecoderPath=" & xNeroDecoderPath)
            s.WriteLine("glbNeroAudioDecoder=" & xNeroAudioDecoder)
            s.WriteLine("glbSpecWebPath=" & xSpecWebPath)
            s.WriteLine("glbSpecWebShowConsole=" & xSpecWebShowConsole)

            ' Closing flushes the buffered writer; the lines are only guaranteed on disk after
            ' this point.
            s.Close()
            Return True
        Catch ex As Exception
            ' Any failure, such as an unwritable path, ends writing at that point and reports
            ' False, so the file may be left partly written.
            DebugPrint("Save Param File --> Error: " & ex.Message)
            Return False
        End Try
    End Function

#End Region

End Class

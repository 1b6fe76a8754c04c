' Loads saved settings from a parameter file of "key = value" lines into the caller's ByRef
' variables, and handles clearing the current project. ReadParameterFile checks each recognised
' key against a fixed set of allowed values, a numeric range or the existence of a file. Otherwise
' it leaves the caller's variable untouched, so values set before the call act as defaults.
' ClearProject decides whether the audio and image lists may be emptied, asking to save when a
' project name is set and asking for confirmation otherwise. It then calls ClearLists and resets
' the project name and title bar.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Environment


Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

    'This is the main code in the tool
#Region "DATA"
    Public Shared glbSurcodeEncoderProgress As Boolean
    ''' <summary>
    ''' Upper bound used by ReadParameterFile for thumbnail widths; any value from 1 to 900 is
    ''' accepted.
    ''' </summary>
    Public Const glbThumbMaxSize As Integer = 900
    ''' <summary>
    ''' Blank means no project file is loaded; ClearProject uses this to choose between asking to
    ''' save and asking to confirm.
    ''' </summary>
    Public Shared glbNameOfProjectFile As String
#End Region

    ''' <summary>
    ''' Returns True when the file is missing, since the defaults stay as they are, and when all
    ''' lines were read. It returns False if any exception occurs while reading, in which case later
    ''' lines are skipped and xTemplate is not assigned. Unknown keys are ignored, and for a
    ''' repeated key the last valid line wins, except for glbTemplate.
    ''' </summary>
    Public Function ReadParameterFile(ByVal xParameterFile As String, ByRef xBackgroundC As String, ByRef xBackground As Brush, ByRef xFillC As String, ByRef xFill As Brush, ByRef xOutlineC As String, ByRef xOutline As Color, ByRef xOutlineAsBrush As Brush, ByRef xOutlineType As String, ByRef xFont As Font, ByRef xOrientation As String, ByRef xTemplate As String, ByRef xVideoDVD As String, ByRef xVideoOther As String, ByRef xEncode As Boolean, ByRef xFontAutoSize As Boolean, ByRef xDefaultOutput As String, ByRef xSplitFiles As Boolean, ByRef xThumbNails As Boolean, ByRef xMKVExport As Boolean, ByRef xMKVExportFormat As String, ByRef xMKVExportIso As Boolean, ByRef xMKVExport4Gb As Boolean, ByRef xMKVExportShortNames As Boolean, ByRef xDVDExportIso As Boolean, ByRef xDVDEncoderProgress As Boolean, ByRef xBlankVideo As Boolean, ByRef xAutoUpdate As Boolean, ByRef xSplitFilesMethod As String, ByRef xAlignment As String, ByRef xThumbWidth As Integer, ByRef xThumbRounded As Boolean, ByRef xThumbReflection As Boolean, ByRef xThumbHorPos As String, ByRef xThumbVertPos As String, ByRef xLoopPlayback As Boolean, ByRef xTemplateEnabled As Boolean, ByRef xSurcodeEncoderProgress As Boolean, ByRef xMKVExportWriteCD As Boolean, ByRef xDTSHDPriority As Boolean, ByRef xResamplingMethod As String, ByRef xQaacPath As String, ByRef xQaacType As String, ByRef xQaacQuality As String, ByRef xNeroDecoderPath As String, ByRef xNeroAudioDecoder As Boolean, ByRef xMKVChapterFormat As String, ByRef xMKVExportReTag As Boolean, ByRef xFreeDTSPath As String, ByRef xMKVCmdLine As String, ByRef xDTSDecoderPriority As Boolean, ByRef xSpecWebPath As String, ByRef xSpecWebShowConsole As Boolean) As Boolean
        Dim TemplateFound As Boolean
        Dim Index As Integer
        Dim Reader As StreamReader = Nothing
        Dim ThumbWidth As Integer
        Dim rtc As Boolean
        Dim Fields(), FontParts() As String
        Dim Line As String
        Dim Template As String = ""
        TemplateFound = False
        If File.Exists(xParameterFile) Then
            Try
                ' The file is read with the shared glbLatin1Encoding, so non-ASCII characters must
                ' be stored in that same encoding to read back unchanged.
                Reader = New StreamReader(xParameterFile, glbLatin1Encoding)
                Line = Reader.ReadLine()
                While Line IsNot Nothing
                    ' Splitting on every "=" lets the code tell plain pairs (exactly two parts)
                    ' from values that themselves contain "=" (three or more parts). Lines without
                    ' "=", including blank lines, give a single part and are skipped.
                    Fields = Split(Line, "=")
                    If UBound(Fields) = 1 Then
                        ' Both key and value are trimmed, so "glbEncode = True" and
                        ' "glbEncode=True" are read the same way.
                        For Index = 0 To UBound(Fields)
                            Fields(Index) = Trim(Fields(Index))
                        Next
                        If Fields(0) = "glbAutoUpdate" Then
                            ' Boolean keys accept only the exact words True or False; anything
                            ' else, such as "1" or "yes", keeps the previous value.
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xAutoUpdate = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbBackground" Then
                            ' Colours must pass VerifyHexColor. Both the text form and the
                            ' converted object are returned, so they always change together.
                            If VerifyHexColor(Fields(1)) Then
                                xBackgroundC = Fields(1)
                                xBackground = ConvertToBrush(xBackgroundC)
                            End If
                        ElseIf Fields(0) = "glbFill" Then
                            If VerifyHexColor(Fields(1)) Then
                                xFillC = Fields(1)
                                xFill = ConvertToBrush(xFillC)
                            End If
                        ElseIf Fields(0) = "glbOutline" Then
                            If VerifyHexColor(Fields(1)) Then
                                ' The outline colour is returned as a Color and also as a Brush,
                                ' built from the same text.
                                xOutlineC = Fields(1)
                                xOutline = ConvertToColor(xOutlineC)
                                xOutlineAsBrush = ConvertToBrush(xOutlineC)
                            End If
                        ElseIf Fields(0) = "glbOutlineType" Then
                            If Fields(1) = "Outline" Or Fields(1) = "Shadow" Or Fields(1) = "None" Then
                                xOutlineType = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbFont" Then
                            ' Font values have three comma-separated parts: name, integer size and
                            ' numeric FontStyle flags; for example, "Name, 12, 1" asks for a
                            ' 12-point bold font. Any other number of parts is ignored.
                            FontParts = Split(Fields(1), ",")
                            If UBound(FontParts) = 2 Then
                                FontParts(0) = Trim(FontParts(0))
                                FontParts(1) = Trim(FontParts(1))
                                FontParts(2) = Trim(FontParts(2))
                                ' A size or style that is not a number makes Convert throw. The
                                ' outer Catch then returns False and stops reading the rest of the
                                ' file.
                                If IsFontInstalled(FontParts(0), Convert.ToInt32(FontParts(1)), Convert.ToByte(FontParts(2))) Then
                                    xFont = New Font(FontParts(0), Convert.ToInt32(FontParts(1)), CType(Convert.ToByte(FontParts(2)), FontStyle))
                                End If
                            End If
                        ElseIf Fields(0) = "glbFontAutoSize" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xFontAutoSize = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbOrientation" Then
                            If Fields(1) = "Top" Or Fields(1) = "Center" Or Fields(1) = "Bottom" Then
                                xOrientation = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbAlignment" Then
                            If Fields(1) = "Left" Or Fields(1) = "Center" Or Fields(1) = "Right" Then
                                xAlignment = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbThumbWidth" Then
                            ' A width that is not an integer, or lies outside 1 to
                            ' glbThumbMaxSize, is ignored; for example, 0 or 901 keeps the old
                            ' width.
                            If Integer.TryParse(Fields(1), ThumbWidth) Then
                                If ThumbWidth > 0 And ThumbWidth <= glbThumbMaxSize Then
                                    xThumbWidth = ThumbWidth
                                End If
                            End If
                        ElseIf Fields(0) = "glbThumbRounded" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xThumbRounded = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbThumbReflection" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xThumbReflection = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbThumbHorPos" Then
                            If Fields(1) = "Left" Or Fields(1) = "Center" Or Fields(1) = "Right" Then
                                xThumbHorPos = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbThumbVertPos" Then
                            If Fields(1) = "Top" Or Fields(1) = "Center" Or Fields(1) = "Bottom" Then
                                xThumbVertPos = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbTemplate" Then
                            ' Each glbTemplate line adds one line to the template, joined with
                            ' CRLF, so a multi-line template is stored as repeated keys in file
                            ' order.
                            If Not TemplateFound Then
                                TemplateFound = True
                            Else
                                Template &= vbCrLf
                            End If
                            Template &= Fields(1)
                        ElseIf Fields(0) = "glbDefaultOutput" Then
                            If Fields(1) = "DVD" Or Fields(1) = "MKV" Then
                                xDefaultOutput = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbVideoDVD" Then
                            ' Video formats must match one of the listed labels exactly, including
                            ' spacing; the DVD key accepts only the four SD choices.
                            If Fields(1) = "NTSC (720x480) - 4:3" Or Fields(1) = "NTSC (720x480) - 16:9" Or Fields(1) = "PAL (720x576) - 4:3" Or Fields(1) = "PAL (720x576) - 16:9" Then
                                xVideoDVD = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbVideoOther" Then
                            If Fields(1) = "NTSC (720x480) - 4:3" Or Fields(1) = "NTSC (720x480) - 16:9" Or Fields(1) = "PAL (720x576) - 4:3" Or Fields(1) = "PAL (720x576) - 16:9" Or Fields(1) = "HD 480p (720x480)" Or Fields(1) = "HD 480p (720x480) - 16:9" Or Fields(1) = "HD 720p (1280x720)" Or Fields(1) = "HD 1080p (1920x1080)" Then
                                xVideoOther = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbEncode" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xEncode = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbDVDExportIso" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xDVDExportIso = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbDVDEncoderProgress" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xDVDEncoderProgress = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbBlankVideo" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xBlankVideo = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbSplitFiles" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xSplitFiles = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbSplitFilesMethod" Then
                            ' Only the two split methods that StartMuxingOperation understands are
                            ' accepted.
                            If Fields(1) = "Main Audio Track" Or Fields(1) = "CUE Entries" Then
                                xSplitFilesMethod = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbThumbnails" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xThumbNails = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbSurcodeEncoderProgress" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xSurcodeEncoderProgress = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbDTSHDPriority" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xDTSHDPriority = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbDTSDecoderPriority" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xDTSDecoderPriority = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbMKVExport" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xMKVExport = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbMKVExportFormat" Then
                            If Fields(1) = "AVCHD" Or Fields(1) = "Blu-ray" Or Fields(1) = "FLAC" Or Fields(1) = "Wav" Or Fields(1) = "CDWav" Or Fields(1) = "DTSWav" Or Fields(1) = "AAC/ALAC" Then
                                xMKVExportFormat = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbMKVExportIso" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xMKVExportIso = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbMKVExport4Gb" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xMKVExport4Gb = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbMKVExportShortNames" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xMKVExportShortNames = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbMKVExportWriteCD" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xMKVExportWriteCD = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbMKVExportReTag" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xMKVExportReTag = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbMKVChapterFormat" Then
                            ' Chapter format and command line are taken as they are, with no
                            ' validation; an empty value is allowed.
                            xMKVChapterFormat = Fields(1)
                        ElseIf Fields(0) = "glbMKVCmdLine" Then
                            xMKVCmdLine = Fields(1)
                        ElseIf Fields(0) = "glbLoopPlayback" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xLoopPlayback = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbTemplateEnabled" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xTemplateEnabled = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbResamplingMethod" Then
                            If Fields(1) = "SSRC" Or Fields(1) = "r8brain" Then
                                xResamplingMethod = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbFreeDTSPath" Then
                            ' Tool paths are kept only if the file exists at the time of reading,
                            ' so a path to a file that has been moved or deleted is dropped and
                            ' the previous value stays.
                            If File.Exists(Fields(1)) Then
                                xFreeDTSPath = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbQaacPath" Then
                            If File.Exists(Fields(1)) Then
                                xQaacPath = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbQaacType" Then
                            If Fields(1) = "AAC: Variable Bitrate (CVBR)" Or Fields(1) = "AAC: Variable Bitrate (TVBR)" Or Fields(1) = "AAC: Average Bitrate (ABR)" Or Fields(1) = "AAC: Constant Bitrate (CBR)" Or Fields(1) = "ALAC: Apple Lossless Audio" Then
                                xQaacType = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbQaacQuality" Then
                            If Fields(1) = "Highest" Or Fields(1) = "High" Or Fields(1) = "Medium" Or Fields(1) = "Low" Or Fields(1) = "Lowest" Then
                                xQaacQuality = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbNeroDecoderPath" Then
                            If File.Exists(Fields(1)) Then
                                xNeroDecoderPath = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbNeroAudioDecoder" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xNeroAudioDecoder = CBool(Fields(1))
                            End If
                        ElseIf Fields(0) = "glbSpecWebPath" Then
                            If File.Exists(Fields(1)) Then
                                xSpecWebPath = Fields(1)
                            End If
                        ElseIf Fields(0) = "glbSpecWebShowConsole" Then
                            If Fields(1) = "False" Or Fields(1) = "True" Then
                                xSpecWebShowConsole = CBool(Fields(1))
                            End If
                        End If
                    ElseIf UBound(Fields) > 1 Then
                        If Trim(Fields(0)) = "glbTemplate" Then
                            If Not TemplateFound Then
                                TemplateFound = True
                            Else
                                Template &= vbCrLf
                            End If
                            For Index = 1 To UBound(Fields)
                                If Index = 1 Then
                                    ' Only the outer ends are trimmed: the first value part on the
                                    ' left and the last on the right. With exactly two value
                                    ' parts, the first is left-trimmed and the second
                                    ' right-trimmed.
                                    Fields(Index) = LTrim(Fields(Index))
                                ElseIf Index = UBound(Fields) Then
                                    Fields(Index) = RTrim(Fields(Index))
                                End If
                                If Index = 1 Then
                                    Template &= Fields(Index)
                                Else
                                    Template = Template & "=" & Fields(Index)
                                End If
                            Next
                        ElseIf Trim(Fields(0)) = "glbMKVChapterFormat" Then
                            ' Unlike the template, a repeated chapter format line replaces the
                            ' earlier value instead of being appended.
                            For Index = 1 To UBound(Fields)
                                If Index = 1 Then
                                    Fields(Index) = LTrim(Fields(Index))
                                ElseIf Index = UBound(Fields) Then
                                    Fields(Index) = RTrim(Fields(Index))
                                End If
                                If Index = 1 Then
                                    xMKVChapterFormat = Fields(Index)
                                Else
                                    xMKVChapterFormat = xMKVChapterFormat & "=" & Fields(Index)
                                End If
                            Next
                        End If
                    End If
                    Line = Reader.ReadLine()
                End While
                ' The template is assigned even when no glbTemplate line was found, so a file read
                ' in full always resets it, possibly to an empty string.
                xTemplate = Template
                Reader.Close()
                rtc = True
            Catch ex As Exception
                rtc = False
                ' The error is only sent to DebugPrint; the caller learns of it from the False
                ' result.
                DebugPrint("Read Param File --> Error: " & ex.Message)
            Finally
                If Reader IsNot Nothing Then Reader.Close()
            End Try
        Else
            ' A missing parameter file is not an error; every ByRef value keeps what the caller
            ' passed in.
            rtc = True
        End If
        Return rtc
    End Function

    ''' <summary>
    ''' Looks for a file first at its stored path and then, by name only, in ProjectDirectory. It
    ''' returns the first path that exists, or an empty string if neither does.
    ''' </summary>
    Private Function CheckFileExists(ByVal FileName1$, ByVal ProjectDirectory$) As String
        Dim FileNameOnly As String = ReturnFilename(FileName1)
        ' Both checks run before the choice is made, so the project-directory lookup happens even
        ' when the original path exists.
        Dim File1Exists As Boolean = IO.File.Exists(FileName1)
        Dim File2Exists As Boolean = IO.File.Exists(ProjectDirectory & "\" & FileNameOnly)
        If File1Exists Then
            Return FileName1
        Else
            If File2Exists Then
                Return (ProjectDirectory & "\" & FileNameOnly)
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Each list is cleared only when it has items. The image preview box is hidden together with
    ''' the image list so that a stale picture is not shown.
    ''' </summary>
    Private Sub ClearLists()
        If AudioList.Nodes.Count >= 1 Then
            ClearAudioListTasks()
        End If
        If ImageList.Items.Count >= 1 Then
            ImageList.Items.Clear()
            PictureBoxImages1.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the lists were cleared or already empty, and False when the user declined.
    ''' The project name and the title bar are reset only on True.
    ''' </summary>
    Private Function ClearProject() As Boolean
        Dim rtc As Boolean = False
        If glbNameOfProjectFile <> "" Then
            ' With a project loaded, the user is offered a save and the lists are always cleared
            ' afterwards; there is no path to cancel here.
            AskToSaveProjectFile()
            ClearLists()
            rtc = True
        Else
            ' Without a project file, confirmation is needed only when either list has entries;
            ' empty lists clear without a prompt.
            If AudioList.Nodes.Count >= 1 Or ImageList.Items.Count >= 1 Then
                Beep()
                If MsgBox("The list of Audio or Image files is not empty." & vbCrLf & _
                          "Are you sure that the list(s) can be cleared?" & vbCrLf & vbCrLf & _
                          "Press Yes to continue or No to cancel clearing the list(s).", _
                          MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                    ClearLists()
                    rtc = True
                End If
            Else
                rtc = True
            End If
        End If
        If rtc = True Then
            glbNameOfProjectFile = ""
            Call UpdateTitleBar(False, True)
        End If
        Return rtc
    End Function

#Region "Clear Project"

    ''' <summary>
    ''' The menu handler clears the project and ignores the result; a declined confirmation simply
    ''' leaves everything as it was.
    ''' </summary>
    Private Sub ClearProjectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearProjectToolStripMenuItem.Click
        Dim rtc As Boolean = ClearProject()
    End Sub

#End Region

End Class

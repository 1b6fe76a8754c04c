' Backs a settings dialog that edits a private copy of the program's shared glb settings on
' AudioMuxer. On load, each listed glb value is copied into a tmp field, and UpdateForm pushes
' those tmp values into the controls. The control handlers change only the tmp fields, and for
' visual options they rebuild a preview thumbnail through CreateAndShowImage. Save writes the tmp
' values to the ini file in the app data folder, copies them back into the globals and refreshes
' the main form. Cancel just closes, and restoring defaults resets only the tmp fields.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class AppSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pushes the current tmp fields into the controls; it runs at load and again after defaults
    ''' are restored. Combo boxes are selected by looking up the stored string with Items.IndexOf,
    ''' so a value that is not in the list gives index -1 and leaves no selection. Setting these
    ''' properties raises the controls' change events, and those handlers compare against the tmp
    ''' field, so they do nothing when the value already matches.
    ''' </summary>
    Private Sub UpdateForm()

        CheckBoxAutoUpdate.Checked = tmpAutoUpdate
        ' Format with "##" rounds the point size to a whole number, so a 9.75pt font is shown as
        ' "10pt", followed by the style name.
        TextBoxFont.Text = tmpFont.Name & ", " & Format(tmpFont.Size, "##") & "pt, " & tmpFont.Style.ToString
        CheckBoxFontAutoSize.Checked = tmpFontAutoSize
        ComboBoxOrientation.SelectedIndex = ComboBoxOrientation.Items.IndexOf(tmpOrientation)
        ComboBoxAlignment.SelectedIndex = ComboBoxAlignment.Items.IndexOf(tmpAlignment)
        TextBoxPx.Text = Str(tmpThumbWidth).Trim
        CheckBoxRounded.Checked = tmpThumbRounded
        CheckBoxReflection.Checked = tmpThumbReflection
        ComboBoxThumbHorPos.SelectedIndex = ComboBoxThumbHorPos.Items.IndexOf(tmpThumbHorPos)
        ComboBoxThumbVertPos.SelectedIndex = ComboBoxThumbVertPos.Items.IndexOf(tmpThumbVertPos)
        ComboBoxVideoDVD.SelectedIndex = ComboBoxVideoDVD.Items.IndexOf(tmpVideoDVD)
        ComboBoxVideoOther.SelectedIndex = ComboBoxVideoOther.Items.IndexOf(tmpVideoOther)
        ComboBoxOutputFormat.SelectedIndex = ComboBoxOutputFormat.Items.IndexOf(tmpDefaultOutput)
        ComboBoxOutlineType.SelectedIndex = ComboBoxOutlineType.Items.IndexOf(tmpOutlineType)
        CheckBoxReEncode.Checked = tmpEncode
        CheckBoxDVDIso.Checked = tmpDVDExportIso
        CheckBoxDVDEncoderProgress.Checked = tmpDVDEncoderProgress
        CheckBoxSplitFiles.Checked = tmpSplitFiles
        ComboBoxSplitFilesMethod.SelectedIndex = ComboBoxSplitFilesMethod.Items.IndexOf(tmpSplitFilesMethod)
        CheckBoxCreateThumbNail.Checked = tmpThumbnails

        CheckBoxMKVIso.Checked = tmpMKVExportIso
        CheckBoxMKV4GB.Checked = tmpMKVExport4Gb
        CheckBoxMKVShortNames.Checked = tmpMKVExportShortNames
        CheckBoxMKVWriteCD.Checked = tmpMKVExportWriteCD
        CheckBoxMKVReTag.Checked = tmpMKVExportReTag

        CheckBoxLoopPlayback.Checked = tmpLoopPlayback
        CheckBoxBlankVideo.Checked = tmpBlankVideo

        CheckBoxTemplateEnabled.Checked = tmpTemplateEnabled

        ComboBoxResampling.SelectedIndex = ComboBoxResampling.Items.IndexOf(tmpResamplingMethod)

        ComboBoxQaacType.SelectedIndex = ComboBoxQaacType.Items.IndexOf(tmpQaacType)
        ComboBoxQaacQuality.SelectedIndex = ComboBoxQaacQuality.Items.IndexOf(tmpQaacQuality)

        ' These three set the status icon, visibility and tooltip of the external-tool buttons
        ' from the tmp path fields loaded earlier.
        FreeDTSSettingsInfo()
        AACSettingsInfo()
        SpecWebSettingsInfo()

        UpdateDTSPanel()
        ' MKVExportInfo must run before UpdateMKVExportForm, because it rebuilds the format list
        ' and may replace tmpMKVExportFormat with the fallback when the stored format is not
        ' offered; the visibility rules are then applied to that final value.
        MKVExportInfo()

        UpdateMKVExportForm(tmpMKVExportFormat)

        ' The template is stored as one string with CRLF-separated lines, and each line becomes a
        ' list row. An empty template still yields one blank row, because Split returns a
        ' one-element array for an empty string.
        Dim TemplateSingle As String() = Split(tmpTemplate, vbCrLf)
        Dim i As Integer

        ListViewTemplate.Items.Clear()

        For i = 0 To UBound(TemplateSingle)
            ListViewTemplate.Items.Add(TemplateSingle(i))
        Next

        ' Each colour button gets a 20 by 20 swatch painted with the matching tmp brush. The
        ' outline swatch uses tmpOutlineAsBrush because tmpOutline is handled as a Color
        ' elsewhere, not as a brush.
        Dim bkgImage As New Bitmap(20, 20, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim fillImage As New Bitmap(20, 20, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim OutlineImage As New Bitmap(20, 20, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

        Dim gFill As Graphics

        gFill = Graphics.FromImage(bkgImage)
        gFill.FillRectangle(tmpBackground, New Rectangle(0, 0, 20, 20))
        gFill.Dispose()
        BackColorPicker.Image = bkgImage

        gFill = Graphics.FromImage(fillImage)
        gFill.FillRectangle(tmpFill, New Rectangle(0, 0, 20, 20))
        gFill.Dispose()
        TextColorPicker.Image = fillImage

        gFill = Graphics.FromImage(OutlineImage)
        gFill.FillRectangle(tmpOutlineAsBrush, New Rectangle(0, 0, 20, 20))
        gFill.Dispose()
        OutlineColorPicker.Image = OutlineImage

        ' Rebuilds the preview last, after every tmp value it reads has been set.
        CreateAndShowImage()

    End Sub

    ''' <summary>
    ''' Positions the dialog, snapshots the globals into tmp fields, sets tooltips and then fills
    ''' the controls. The snapshot must come before UpdateForm, which reads only the tmp fields.
    ''' </summary>
    Private Sub AppSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' set font of the dialog to the system Font
        Me.Font = SystemFonts.MessageBoxFont

        Dim locX As Double
        Dim locY As Double

        ' define location to show
        With Me
            ' Centres the dialog over its owner, or over the primary screen's working area when
            ' there is no owner. For example, an owner at X = 100 with width 800 and a dialog
            ' width of 400 gives locX = 100 + 400 - 200 = 300; AdjustPositionOnScreen receives the
            ' pair before it is applied to Location.
            If Not (Me.Owner Is Nothing) Then
                locX = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
                locY = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
            Else
                locX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
                locY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
            End If

            AudioMuxer.AdjustPositionOnScreen(locX, locY)
            .Location = New Point(locX, locY)

        End With

        ' From here on the dialog works on these copies, and the globals are written back only in
        ' ButtonSave_Click.
        tmpAutoUpdate = AudioMuxer.glbAutoUpdate
        tmpBackgroundC = AudioMuxer.glbBackgroundC
        tmpBackground = AudioMuxer.glbBackground
        tmpFillC = AudioMuxer.glbFillC
        tmpFill = AudioMuxer.glbFill
        tmpOutlineC = AudioMuxer.glbOutlineC
        tmpOutline = AudioMuxer.glbOutline
        tmpOutlineAsBrush = AudioMuxer.glbOutlineAsBrush
        tmpOutlineType = AudioMuxer.glbOutlineType
        tmpFont = AudioMuxer.glbFont
        tmpFontAutoSize = AudioMuxer.glbFontAutoSize
        tmpOrientation = AudioMuxer.glbOrientation
        tmpAlignment = AudioMuxer.glbAlignment
        tmpThumbWidth = AudioMuxer.glbThumbWidth
        tmpThumbRounded = AudioMuxer.glbThumbRounded
        tmpThumbReflection = AudioMuxer.glbThumbReflection
        tmpThumbHorPos = AudioMuxer.glbThumbHorPos
        tmpThumbVertPos = AudioMuxer.glbThumbVertPos
        tmpTemplate = AudioMuxer.glbTemplate
        tmpVideoDVD = AudioMuxer.glbVideoDVD
        tmpVideoOther = AudioMuxer.glbVideoOther
        tmpNTSCVideo = AudioMuxer.glbNTSCVideo
        tmpDefaultOutput = AudioMuxer.glbDefaultOutput
        tmpSplitFiles = AudioMuxer.glbSplitFiles
        tmpSplitFilesMethod = AudioMuxer.glbSplitFilesMethod
        tmpThumbnails = AudioMuxer.glbThumbnails
        tmpEncode = AudioMuxer.glbEncode
        tmpDVDExportIso = AudioMuxer.glbDVDExportIso
        tmpDVDEncoderProgress = AudioMuxer.glbDVDEncoderProgress
        tmpWideScreen = AudioMuxer.glbWideScreen
        tmpHDSize = AudioMuxer.glbHDSize
        tmpHD480WS = AudioMuxer.glbHD480WS
        tmpSurcodeEncoderProgress = AudioMuxer.glbSurcodeEncoderProgress
        tmpDTSHDPriority = AudioMuxer.glbDTSHDPriority
        tmpDTSDecoderPriority = AudioMuxer.glbDTSDecoderPriority

        tmpMKVExport = AudioMuxer.glbMKVExport
        tmpMKVExportFormat = AudioMuxer.glbMKVExportFormat
        tmpMKVExportIso = AudioMuxer.glbMKVExportIso
        tmpMKVExport4Gb = AudioMuxer.glbMKVExport4Gb
        tmpMKVExportShortNames = AudioMuxer.glbMKVExportShortNames
        tmpMKVExportWriteCD = AudioMuxer.glbMKVExportWriteCD
        tmpMKVExportReTag = AudioMuxer.glbMKVExportReTag
        tmpMKVChapterFormat = AudioMuxer.glbMKVChapterFormat
        tmpMKVCmdLine = AudioMuxer.glbMKVCmdLine

        tmpLoopPlayback = AudioMuxer.glbLoopPlayback
        tmpTemplateEnabled = AudioMuxer.glbTemplateEnabled
        tmpResamplingMethod = AudioMuxer.glbResamplingMethod
        tmpFreeDTSPath = AudioMuxer.glbFreeDTSPath
        tmpQaacPath = AudioMuxer.glbQaacPath
        tmpQaacType = AudioMuxer.glbQaacType
        tmpQaacQuality = AudioMuxer.glbQaacQuality
        tmpNeroDecoderPath = AudioMuxer.glbNeroDecoderPath
        tmpNeroAudioDecoder = AudioMuxer.glbNeroAudioDecoder

        tmpBlankVideo = AudioMuxer.glbBlankVideo
        tmpBlankVideoFile = AudioMuxer.glbBlankVideoFile

        tmpSpecWebPath = AudioMuxer.glbSpecWebPath
        tmpSpecWebShowConsole = AudioMuxer.glbSpecWebShowConsole

        ' The 900 in this hint is the same upper bound that ButtonSave_Click enforces on the typed
        ' width.
        ToolTip1.SetToolTip(TextBoxPx, "Enter a Width value between 1 and " & 900)
        ToolTip1.SetToolTip(ComboBoxResampling, "Will set the sample rate conversion method for Eac3to")
        ToolTip1.SetToolTip(ButtonResampleInfo, "Click to go to a website for the Sample Rate Conversion comparison" & vbNewLine & "between Eac3to (SSRC) and r8brain Free 1.9")
        ToolTip1.SetToolTip(CheckBoxDTSHDPriority, "Use the DTS HD Encoder in priority when exporting to" & vbNewLine & "DTSWav in the main AudioMuxer panel")
        ToolTip1.SetToolTip(ButtonFreeDTS, "Settings for the free DTS Encoder")
        ToolTip1.SetToolTip(ButtonAACSettings, "Settings for the AAC/ALAC Encoder/Decoder")
        ToolTip1.SetToolTip(ButtonSpecWeb, "Settings for the SpecWeb Stereo to Surround Converter")

        UpdateForm()

    End Sub

    Private Sub ShowExample_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowExample1.Click
        ' Opens a larger view of the bitmap last written by CreateAndShowImage, so it reflects the
        ' tmp values as of the latest preview rebuild.
        AudioMuxer.ActivateLargerImage(AudioMuxer.glbAppDataPath & "\Encoding\TmpThumb.bmp", True, tmpWideScreen)
    End Sub

    ''' <summary>
    ''' Reopens the font dialog whenever showing it or applying the choice throws, and reports each
    ''' exception in a message box. The loop ends when the user confirms a font (Exit1) or closes
    ''' the dialog any other way (Exit2). On confirm, the label and the preview are refreshed; on
    ''' cancel, tmpFont keeps its old value.
    ''' </summary>
    Private Sub ButtonFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonFont.Click

        Dim Exit1 As Boolean = False
        Dim Exit2 As Boolean = False

        With FontPicker
            .Font = tmpFont
            Do While Not Exit1 And Not Exit2
                Try
                    If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                        Exit2 = True 'cancel the loop
                    Else
                        tmpFont = .Font
                        TextBoxFont.Text = tmpFont.Name & ", " & Format(tmpFont.Size, "##") & "pt, " & tmpFont.Style.ToString
                        CreateAndShowImage()
                        Exit1 = True

                    End If
                Catch ex As System.Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Warning Message")
                End Try
            Loop
        End With

    End Sub

    Private Sub ComboBoxOrientation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxOrientation.SelectedIndexChanged

        ' Only a real change of selection updates the tmp field and rebuilds the preview, because
        ' orientation and alignment are both passed to CreateAndShowImage.
        If ComboBoxOrientation.SelectedItem <> tmpOrientation Then

            tmpOrientation = ComboBoxOrientation.SelectedItem
            CreateAndShowImage()

        End If

    End Sub

    Private Sub ComboBoxAlignment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxAlignment.SelectedIndexChanged

        If ComboBoxAlignment.SelectedItem <> tmpAlignment Then

            tmpAlignment = ComboBoxAlignment.SelectedItem
            CreateAndShowImage()

        End If

    End Sub

    ''' <summary>
    ''' The DVD and other-video lists both overwrite the same derived fields (tmpNTSCVideo,
    ''' tmpWideScreen, tmpHDSize, tmpHD480WS), so the preview follows whichever list was changed
    ''' last.
    ''' </summary>
    Private Sub ComboBoxVideoDVD_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxVideoDVD.SelectedIndexChanged

        If ComboBoxVideoDVD.SelectedItem <> tmpVideoDVD Then

            tmpVideoDVD = ComboBoxVideoDVD.SelectedItem
            tmpNTSCVideo = AudioMuxer.DeriveImageStyle(tmpVideoDVD)
            tmpWideScreen = AudioMuxer.DeriveWideScreen(tmpVideoDVD)
            tmpHDSize = AudioMuxer.DeriveHDSize(tmpVideoDVD)
            tmpHD480WS = AudioMuxer.DeriveHD480WS(tmpVideoDVD)

            CreateAndShowImage()

        End If

    End Sub

    Private Sub ComboBoxVideoOther_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxVideoOther.SelectedIndexChanged

        If ComboBoxVideoOther.SelectedItem <> tmpVideoOther Then

            tmpVideoOther = ComboBoxVideoOther.SelectedItem
            tmpNTSCVideo = AudioMuxer.DeriveImageStyle(tmpVideoOther)
            tmpWideScreen = AudioMuxer.DeriveWideScreen(tmpVideoOther)
            tmpHDSize = AudioMuxer.DeriveHDSize(tmpVideoOther)
            tmpHD480WS = AudioMuxer.DeriveHD480WS(tmpVideoOther)

            CreateAndShowImage()

        End If

    End Sub

    ''' <summary>
    ''' Renders the thumbnail to TmpThumb.bmp under the app data Encoding folder, using the tmp
    ''' values plus the global blur settings. It then loads a copy scaled to the preview box. The
    ''' template text is passed only when tmpTemplateEnabled is set; otherwise an empty string goes
    ''' in.
    ''' </summary>
    Private Sub CreateAndShowImage()
        Dim ThumbTemplate As String = ""

        If tmpTemplateEnabled Then ThumbTemplate = tmpTemplate
        AudioMuxer.CreateBMPImages(AudioMuxer.glbAppDataPath & "\Encoding\TmpThumb.bmp", ThumbTemplate, "DEFAULT | DEFAULT",
                                    tmpOutline, tmpOutlineAsBrush, tmpOutlineType, tmpBackground, tmpFill, tmpFont,
                                    tmpOrientation, tmpNTSCVideo, tmpWideScreen, tmpEncode, tmpFontAutoSize,
                                    False, tmpHDSize, tmpAlignment, tmpThumbWidth, tmpThumbHorPos,
                                    tmpThumbVertPos, tmpThumbRounded, tmpThumbReflection, AudioMuxer.glbBlur, AudioMuxer.glbBlurValue, False, False, tmpHD480WS)
        ShowExample1.Image = AudioMuxer.ResizeImage(AudioMuxer.glbAppDataPath & "\Encoding\TmpThumb.bmp", ShowExample1.Width, ShowExample1.Height, True, False, tmpWideScreen)
        ShowExample1.Show()

    End Sub

    ''' <summary>
    ''' After the user confirms, AppDefaultValues receives the tmp fields to reset, and UpdateForm
    ''' repaints the controls from them. The globals and the ini file stay unchanged until Save.
    ''' </summary>
    Private Sub ButtonDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDefault.Click

        If MsgBox("Are you sure to restore the default values?", MsgBoxStyle.YesNo, "Restore Default Values") = MsgBoxResult.Yes Then

            AudioMuxer.AppDefaultValues(tmpBackgroundC, tmpBackground, tmpFillC, tmpFill, tmpOutlineC, tmpOutline,
                                    tmpOutlineAsBrush, tmpOutlineType, tmpFont, tmpOrientation, tmpTemplate, tmpVideoDVD,
                                    tmpVideoOther, tmpNTSCVideo, tmpWideScreen, tmpEncode, tmpFontAutoSize, tmpHDSize,
                                    tmpDefaultOutput, tmpSplitFiles, tmpThumbnails,
                                    tmpMKVExport, tmpMKVExportFormat, tmpMKVExportIso, tmpMKVExport4Gb, tmpMKVExportShortNames, tmpDVDExportIso, tmpDVDEncoderProgress, tmpBlankVideo, tmpBlankVideoFile,
                                    tmpAutoUpdate, tmpSplitFilesMethod, tmpAlignment, tmpThumbWidth, tmpThumbRounded, tmpThumbReflection, tmpThumbHorPos, tmpThumbVertPos, tmpLoopPlayback,
                                    tmpTemplateEnabled, tmpSurcodeEncoderProgress, tmpMKVExportWriteCD, tmpDTSHDPriority, tmpResamplingMethod, tmpQaacType, tmpQaacQuality,
                                    tmpMKVChapterFormat, tmpMKVExportReTag, tmpMKVCmdLine, tmpHD480WS, tmpDTSDecoderPriority, tmpSpecWebShowConsole)

            UpdateForm()

        End If

    End Sub

    ''' <summary>
    ''' Commits the dialog in a fixed order: validate the width, write the ini file, report the
    ''' result, copy into the globals, derive the dependent values and refresh the main form.
    ''' </summary>
    Private Sub ButtonSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSave.Click

        Dim Copied As Boolean
        Dim sMessage As StatusMessage
        Dim NewWidth As Integer

        ' A width is accepted only when it parses as an integer from 1 to 900; otherwise the
        ' previous tmpThumbWidth is kept. For example, "1200" or "abc" leave it unchanged, and the
        ' old value is what gets saved.
        If Int32.TryParse(TextBoxPx.Text, NewWidth) Then
            If NewWidth > 0 And NewWidth <= 900 Then
                tmpThumbWidth = NewWidth
            End If
        End If

        ' SaveParameterFile returns whether the file was written. That result only chooses the
        ' status text; the globals are updated and the dialog is closed either way.
        Copied = AudioMuxer.SaveParameterFile(AudioMuxer.glbAppDataPath & "\AudioMuxer.ini", tmpBackgroundC, tmpFillC, tmpOutlineC, tmpOutlineType, tmpFont,
                                              tmpOrientation, tmpTemplate, tmpVideoDVD, tmpVideoOther, tmpEncode, tmpFontAutoSize,
                                              tmpDefaultOutput, tmpSplitFiles, tmpThumbnails,
                                              tmpMKVExport, tmpMKVExportFormat, tmpMKVExportIso, tmpMKVExport4Gb, tmpMKVExportShortNames, tmpDVDExportIso, tmpDVDEncoderProgress, tmpBlankVideo,
                                              tmpAutoUpdate, tmpSplitFilesMethod, tmpAlignment, tmpThumbWidth, tmpThumbRounded, tmpThumbReflection, tmpThumbHorPos, tmpThumbVertPos,
                                              tmpLoopPlayback, tmpTemplateEnabled, tmpSurcodeEncoderProgress, tmpMKVExportWriteCD, tmpDTSHDPriority, tmpResamplingMethod, tmpQaacPath, tmpQaacType, tmpQaacQuality, tmpNeroDecoderPath, tmpNeroAudioDecoder,
                                              tmpMKVChapterFormat, tmpMKVExportReTag, tmpFreeDTSPath, tmpMKVCmdLine, tmpDTSDecoderPriority, tmpSpecWebPath, tmpSpecWebShowConsole)

        sMessage = New StatusMessage
        If Copied Then
            sMessage.TextLabel1.Text = "Settings have been saved"
            sMessage.TextLabel2.Text = ""
        Else
            sMessage.TextLabel1.Text = "Settings have not been saved"
            sMessage.TextLabel2.Text = "An error has occurred while saving the file"
        End If
        sMessage.ShowDialog()
        sMessage.Dispose()

        AudioMuxer.glbAutoUpdate = tmpAutoUpdate

        ' glbReturnString compares the new background colour string with the global before the
        ' global is overwritten below. If this test ran after the copy, it would always give "N".
        If tmpBackgroundC <> AudioMuxer.glbBackgroundC Then
            AudioMuxer.glbReturnString = "Y"
        Else
            AudioMuxer.glbReturnString = "N"
        End If

        AudioMuxer.glbBackgroundC = tmpBackgroundC
        AudioMuxer.glbBackground = tmpBackground
        AudioMuxer.glbFillC = tmpFillC
        AudioMuxer.glbFill = tmpFill
        AudioMuxer.glbOutlineC = tmpOutlineC
        AudioMuxer.glbOutline = tmpOutline
        AudioMuxer.glbOutlineAsBrush = tmpOutlineAsBrush
        AudioMuxer.glbOutlineType = tmpOutlineType
        AudioMuxer.glbFont = tmpFont
        AudioMuxer.glbFontAutoSize = tmpFontAutoSize
        AudioMuxer.glbOrientation = tmpOrientation
        AudioMuxer.glbAlignment = tmpAlignment
        AudioMuxer.glbThumbWidth = tmpThumbWidth
        AudioMuxer.glbThumbRounded = tmpThumbRounded
        AudioMuxer.glbThumbReflection = tmpThumbReflection
        AudioMuxer.glbThumbHorPos = tmpThumbHorPos
        AudioMuxer.glbThumbVertPos = tmpThumbVertPos
        AudioMuxer.glbTemplate = tmpTemplate
        AudioMuxer.glbVideoDVD = tmpVideoDVD
        AudioMuxer.glbVideoOther = tmpVideoOther
        AudioMuxer.glbDefaultOutput = tmpDefaultOutput
        ' glbNTSCVideo, glbWideScreen, glbHDSize, glbBlankVideoFile and glbHD480WS are not copied
        ' from the tmp fields; they are handed to DeriveValues together with the saved output and
        ' video choices.
        AudioMuxer.DeriveValues(tmpDefaultOutput, tmpVideoDVD, tmpVideoOther, AudioMuxer.glbNTSCVideo, AudioMuxer.glbWideScreen, AudioMuxer.glbHDSize, AudioMuxer.glbBlankVideoFile, AudioMuxer.glbHD480WS)
        AudioMuxer.glbEncode = tmpEncode
        AudioMuxer.glbDVDExportIso = tmpDVDExportIso
        AudioMuxer.glbDVDEncoderProgress = tmpDVDEncoderProgress
        AudioMuxer.glbSplitFiles = tmpSplitFiles
        AudioMuxer.glbSplitFilesMethod = tmpSplitFilesMethod
        AudioMuxer.glbThumbnails = tmpThumbnails
        AudioMuxer.glbSurcodeEncoderProgress = tmpSurcodeEncoderProgress
        AudioMuxer.glbDTSHDPriority = tmpDTSHDPriority
        AudioMuxer.glbDTSDecoderPriority = tmpDTSDecoderPriority
        AudioMuxer.glbMKVExport = tmpMKVExport
        AudioMuxer.glbMKVExportFormat = tmpMKVExportFormat
        AudioMuxer.glbMKVExportIso = tmpMKVExportIso
        AudioMuxer.glbMKVExport4Gb = tmpMKVExport4Gb
        AudioMuxer.glbMKVExportShortNames = tmpMKVExportShortNames
        AudioMuxer.glbMKVExportWriteCD = tmpMKVExportWriteCD
        AudioMuxer.glbMKVExportReTag = tmpMKVExportReTag
        AudioMuxer.glbMKVChapterFormat = tmpMKVChapterFormat
        AudioMuxer.glbLoopPlayback = tmpLoopPlayback
        AudioMuxer.glbTemplateEnabled = tmpTemplateEnabled
        AudioMuxer.glbResamplingMethod = tmpResamplingMethod
        AudioMuxer.glbFreeDTSPath = tmpFreeDTSPath
        AudioMuxer.glbQaacPath = tmpQaacPath
        AudioMuxer.glbQaacType = tmpQaacType
        AudioMuxer.glbQaacQuality = tmpQaacQuality
        AudioMuxer.glbNeroDecoderPath = tmpNeroDecoderPath
        AudioMuxer.glbNeroAudioDecoder = tmpNeroAudioDecoder
        AudioMuxer.glbBlankVideo = tmpBlankVideo
        AudioMuxer.glbMKVCmdLine = tmpMKVCmdLine
        AudioMuxer.glbSpecWebPath = tmpSpecWebPath
        AudioMuxer.glbSpecWebShowConsole = tmpSpecWebShowConsole

        AudioMuxer.UpdateMainForm(AudioMuxer.glbDefaultOutput) ' also deal with D1 special cases 
        ' glbChangesMade is raised on every save, whether or not any value actually differs from
        ' before.
        AudioMuxer.glbChangesMade = True

        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without copying any tmp field back, so all edits made since the dialog opened are
    ''' discarded.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The tmp field changes only when it differs from the box, so the assignment in UpdateForm has
    ''' no effect. The warning tooltip is reassigned only when the box is cleared, with the tooltip
    ''' deactivated while its text is set.
    ''' </summary>
    Private Sub CheckBoxReEncode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxReEncode.CheckedChanged
        If tmpEncode <> CheckBoxReEncode.Checked Then
            If CheckBoxReEncode.Checked = False Then
                ToolTip1.Active = False
                ToolTip1.SetToolTip(CheckBoxReEncode, "Deselecting this option will create a DVD which is" & vbNewLine & _
                                    "not compliant with the DVD-Video standard." & vbNewLine & _
                                    "Please check first whether it plays on your equipment.")
                ToolTip1.Active = True
            End If
            tmpEncode = CheckBoxReEncode.Checked
        End If
    End Sub

    ''' <summary>
    ''' Sets the same warning text each time the pointer rests on the box, whatever its checked
    ''' state.
    ''' </summary>
    Private Sub CheckBoxReEncode_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxReEncode.MouseHover
        ToolTip1.Active = False
        ToolTip1.SetToolTip(CheckBoxReEncode, "Deselecting this option will create a DVD which is" & vbNewLine & _
                                        "not compliant with the DVD-Video standard." & vbNewLine & _
                                        "Please check first whether it plays on your equipment.")
        ToolTip1.Active = True
    End Sub

    ''' <summary>
    ''' CheckDTS refreshes the global detection flags before the report is built. The encoder line
    ''' reports the first match in this order: glbDTSEncoder, then glbDTSCDEncoder, then a non-empty
    ''' glbFreeDTSPath. UpdateDTSPanel then mirrors the refreshed flags into the checkboxes.
    ''' </summary>
    Private Sub ButtonDTSTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDTSTest.Click

        Dim DTSMessage As String

        AudioMuxer.CheckDTS()

        If AudioMuxer.glbDTSDecoder Then
            DTSMessage = "Found ArcSoft Audio Decoder HD (" & AudioMuxer.glbDTSDecoderVersion & ")" & vbNewLine & vbNewLine
        Else
            DTSMessage = "No commercial DTS Decoder found." & vbNewLine & "DTS(-HD) Decoding will be done with the open-source alternative dcadec." & vbNewLine & vbNewLine
        End If

        If AudioMuxer.glbDTSHDEncoder Then
            DTSMessage = DTSMessage & "Found DTS-HD Master Audio Suite Encoder (" & AudioMuxer.glbDTSHDEncoderVersion & ")" & vbNewLine & vbNewLine
        Else
            DTSMessage = DTSMessage & "No compatible DTS-HD Encoder found." & vbNewLine & vbNewLine
        End If

        If AudioMuxer.glbDTSEncoder Then
            DTSMessage = DTSMessage & "Found Surcode DTS DVD Encoder (" & AudioMuxer.glbDTSEncoderVersion & ")" & vbNewLine
        ElseIf AudioMuxer.glbDTSCDEncoder Then
            DTSMessage = DTSMessage & "Found Surcode DTS CD Encoder (" & AudioMuxer.glbDTSCDEncoderVersion & ")" & vbNewLine
        ElseIf AudioMuxer.glbFreeDTSPath <> "" Then
            DTSMessage = DTSMessage & "Found ffdcaenc DTS Encoder (freeware)" & vbNewLine
        Else
            DTSMessage = DTSMessage & "No compatible DTS Encoder found." & vbNewLine
        End If

        MsgBox(DTSMessage, MsgBoxStyle.Information)

        UpdateDTSPanel()

    End Sub

    Private Sub CheckBoxFontAutoSize_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxFontAutoSize.CheckedChanged
        If tmpFontAutoSize <> CheckBoxFontAutoSize.Checked Then
            tmpFontAutoSize = CheckBoxFontAutoSize.Checked
            CreateAndShowImage()
        End If
    End Sub

    ''' <summary>
    ''' Split files, split method and thumbnail creation only store the value, because
    ''' CreateAndShowImage does not read these fields and so the preview does not need rebuilding.
    ''' </summary>
    Private Sub CheckBoxSplitFiles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxSplitFiles.CheckedChanged
        If tmpSplitFiles <> CheckBoxSplitFiles.Checked Then
            tmpSplitFiles = CheckBoxSplitFiles.Checked
        End If
    End Sub

    Private Sub ComboBoxSplitFilesMethod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxSplitFilesMethod.SelectedIndexChanged

        If ComboBoxSplitFilesMethod.SelectedItem <> tmpSplitFilesMethod Then

            tmpSplitFilesMethod = ComboBoxSplitFilesMethod.SelectedItem

        End If

    End Sub

    ''' <summary>
    ''' A new output format first re-derives the video-dependent tmp fields through DeriveValues,
    ''' and only then rebuilds the preview, so the preview matches the new format.
    ''' </summary>
    Private Sub ComboBoxOutputFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxOutputFormat.SelectedIndexChanged

        If ComboBoxOutputFormat.SelectedItem <> tmpDefaultOutput Then
            tmpDefaultOutput = ComboBoxOutputFormat.SelectedItem
            AudioMuxer.DeriveValues(tmpDefaultOutput, tmpVideoDVD, tmpVideoOther, tmpNTSCVideo, tmpWideScreen, tmpHDSize, tmpBlankVideoFile, tmpHD480WS)
            CreateAndShowImage()
        End If

    End Sub

    Private Sub ComboBoxOutlineType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxOutlineType.SelectedIndexChanged

        If ComboBoxOutlineType.SelectedItem <> tmpOutlineType Then

            tmpOutlineType = ComboBoxOutlineType.SelectedItem
            CreateAndShowImage()

        End If

    End Sub

    Private Sub CheckBoxCreateThumbNail_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxCreateThumbNail.CheckedChanged
        If tmpThumbnails <> CheckBoxCreateThumbNail.Checked Then
            tmpThumbnails = CheckBoxCreateThumbNail.Checked
        End If
    End Sub

End Class

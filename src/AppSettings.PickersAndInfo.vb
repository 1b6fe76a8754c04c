' Handles the three colour pickers and the helpers that shape the export and encoder panels for
' the settings dialog. Each picker seeds the colour dialog from the stored hex string and, on OK,
' turns the chosen colour into a hex string and a brush. It then paints a fresh 20 by 20 swatch,
' disposes the swatch it replaces and rebuilds the preview. UpdateMKVExportForm shows or hides
' options by export format, and MKVExportInfo offers the encoder-dependent formats only when
' detection flags or tool paths allow them, falling back to the first item when the stored format
' is absent. The remaining helpers mirror detection flags and tmp paths into checkboxes, icons and
' tooltips.
Partial Public Class AppSettings
    Inherits System.Windows.Forms.Form

    Private Sub BackColorPicker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackColorPicker.Click
        With ColorPicker
            .CustomColors = {My.Forms.AudioMuxer.ToRGB(tmpBackgroundC)}
            .Color = My.Forms.AudioMuxer.ConvertToColor(tmpBackgroundC)
            .AllowFullOpen = True
            .AnyColor = True
            .SolidColorOnly = False

            If .ShowDialog = DialogResult.OK Then
                tmpBackgroundC = My.Forms.AudioMuxer.ToHexColor(.Color)
                tmpBackground = My.Forms.AudioMuxer.ConvertToBrush(tmpBackgroundC)
                Dim b As New Bitmap(20, 20, Imaging.PixelFormat.Format24bppRgb)
                Dim g As Graphics = Graphics.FromImage(b)
                g.FillRectangle(tmpBackground, New Rectangle(0, 0, 20, 20))
                g.Dispose()
                Dim oldImage As Image = BackColorPicker.Image
                BackColorPicker.Image = b
                If oldImage IsNot Nothing Then oldImage.Dispose()
                CreateAndShowImage()
            End If
        End With
    End Sub

    Private Sub TextColorPicker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextColorPicker.Click
        With ColorPicker
            .CustomColors = {My.Forms.AudioMuxer.ToRGB(tmpFillC)}
            .Color = My.Forms.AudioMuxer.ConvertToColor(tmpFillC)
            .AllowFullOpen = True
            .AnyColor = True
            .SolidColorOnly = False

            If .ShowDialog = DialogResult.OK Then
                tmpFillC = My.Forms.AudioMuxer.ToHexColor(.Color)
                tmpFill = My.Forms.AudioMuxer.ConvertToBrush(tmpFillC)
                Dim b As New Bitmap(20, 20, Imaging.PixelFormat.Format24bppRgb)
                Dim g As Graphics = Graphics.FromImage(b)
                g.FillRectangle(tmpFill, New Rectangle(0, 0, 20, 20))
                g.Dispose()
                Dim oldImage As Image = TextColorPicker.Image
                TextColorPicker.Image = b
                If oldImage IsNot Nothing Then oldImage.Dispose()
                CreateAndShowImage()
            End If
        End With
    End Sub

    Private Sub OutlineColorPicker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutlineColorPicker.Click
        With ColorPicker
            .CustomColors = {My.Forms.AudioMuxer.ToRGB(tmpOutlineC)}
            .Color = tmpOutline
            .AllowFullOpen = True
            .AnyColor = True
            .SolidColorOnly = False
            If .ShowDialog = DialogResult.OK Then
                tmpOutlineC = My.Forms.AudioMuxer.ToHexColor(.Color)
                tmpOutline = My.Forms.AudioMuxer.ConvertToColor(tmpOutlineC)
                tmpOutlineAsBrush = My.Forms.AudioMuxer.ConvertToBrush(tmpOutlineC)
                Dim b As New Bitmap(20, 20, Imaging.PixelFormat.Format24bppRgb)
                Dim g As Graphics = Graphics.FromImage(b)
                g.FillRectangle(tmpOutlineAsBrush, New Rectangle(0, 0, 20, 20))
                g.Dispose()
                Dim oldImage As Image = OutlineColorPicker.Image
                OutlineColorPicker.Image = b
                If oldImage IsNot Nothing Then oldImage.Dispose()
                CreateAndShowImage()
            End If
        End With
    End Sub

    Private Sub UpdateMKVExportForm(ByVal strMKVExportFormat As String)
        If strMKVExportFormat = "AVCHD" Or strMKVExportFormat = "Blu-ray" Then
            If AudioMuxer.glbImgBurnPath = "" Then
                CheckBoxMKVIso.Visible = False
            Else
                CheckBoxMKVIso.Visible = True
            End If
            CheckBoxMKV4GB.Visible = True
            CheckBoxMKVShortNames.Visible = True
            CheckBoxLoopPlayback.Visible = True

            CheckBoxMKVWriteCD.Visible = False
            CheckBoxMKVReTag.Visible = False
            ComboBoxQaacType.Visible = False
            ComboBoxQaacQuality.Visible = False
            LabelQaacQuality.Visible = False

        Else
            CheckBoxMKVIso.Visible = False
            CheckBoxMKV4GB.Visible = False
            CheckBoxMKVShortNames.Visible = False
            CheckBoxLoopPlayback.Visible = False
            CheckBoxMKVReTag.Visible = True
            If strMKVExportFormat = "CDWav" Or strMKVExportFormat = "DTSWav" Then
                CheckBoxMKVWriteCD.Visible = True
            Else
                CheckBoxMKVWriteCD.Visible = False
            End If

            If strMKVExportFormat = "AAC/ALAC" Then
                ComboBoxQaacType.Visible = True
                ComboBoxQaacQuality.Visible = True
                LabelQaacQuality.Visible = True
            Else
                ComboBoxQaacType.Visible = False
                ComboBoxQaacQuality.Visible = False
                LabelQaacQuality.Visible = False
            End If
        End If
    End Sub

    Private Sub UpdateDTSPanel()
        CheckBoxDTSDecoder.Checked = AudioMuxer.glbDTSDecoder
        CheckBoxDTSHDEncoder.Checked = AudioMuxer.glbDTSHDEncoder
        CheckBoxDTSEncoder.Checked = AudioMuxer.glbDTSEncoder
        CheckBoxDTSCDEncoder.Checked = AudioMuxer.glbDTSCDEncoder

        If AudioMuxer.glbDTSEncoder = True Or AudioMuxer.glbDTSCDEncoder = True Then
            CheckBoxSurcodeEncoderProgress.Visible = True
            CheckBoxSurcodeEncoderProgress.Checked = tmpSurcodeEncoderProgress
        Else
            CheckBoxSurcodeEncoderProgress.Visible = False
        End If

        If AudioMuxer.glbDTSHDEncoder = True Then
            CheckBoxDTSHDPriority.Visible = True
            CheckBoxDTSHDPriority.Checked = tmpDTSHDPriority
        Else
            CheckBoxDTSHDPriority.Visible = False
        End If

        If AudioMuxer.glbDTSDecoder = True Then
            CheckBoxDTSDecoderPriority.Visible = True
            CheckBoxDTSDecoderPriority.Checked = tmpDTSDecoderPriority
        Else
            CheckBoxDTSDecoderPriority.Visible = False
        End If
    End Sub

    Private Sub MKVExportInfo()
        CheckBoxMKVExport.Checked = tmpMKVExport
        ComboBoxMKVExport.Items.Clear()
        ComboBoxMKVExport.Items.Add("AVCHD")
        ComboBoxMKVExport.Items.Add("Blu-ray")
        ComboBoxMKVExport.Items.Add("FLAC")
        ComboBoxMKVExport.Items.Add("Wav")
        ComboBoxMKVExport.Items.Add("CDWav")
        If AudioMuxer.glbDTSEncoder = True Or AudioMuxer.glbDTSCDEncoder = True Or AudioMuxer.glbDTSHDEncoder = True Or AudioMuxer.glbFreeDTSPath <> "" Then
            ComboBoxMKVExport.Items.Add("DTSWav")
        End If
        If tmpQaacPath <> "" And tmpNeroDecoderPath <> "" Then
            ComboBoxMKVExport.Items.Add("AAC/ALAC")
        End If
        ComboBoxMKVExport.SelectedIndex = ComboBoxMKVExport.Items.IndexOf(tmpMKVExportFormat)
        If ComboBoxMKVExport.SelectedIndex < 0 Then
            tmpMKVExportFormat = "AVCHD"
            ComboBoxMKVExport.SelectedIndex = ComboBoxMKVExport.Items.IndexOf(tmpMKVExportFormat)
        End If
    End Sub

    Private Sub SpecWebSettingsInfo()
        If tmpSpecWebPath = "" Then
            ButtonSpecWebSet.ImageIndex = 4
            ToolTip1.SetToolTip(ButtonSpecWebSet, "Path to SpecWeb not set")
        Else
            ButtonSpecWebSet.ImageIndex = 3
            ToolTip1.SetToolTip(ButtonSpecWebSet, "Settings completed")
        End If
    End Sub

    Private Sub AACSettingsInfo()
        If tmpQaacPath = "" Or tmpNeroDecoderPath = "" Then
            ButtonAACSet.ImageIndex = 4
            ToolTip1.SetToolTip(ButtonAACSet, "Settings not completed")
        Else
            ButtonAACSet.ImageIndex = 3
            ToolTip1.SetToolTip(ButtonAACSet, "Settings completed")
        End If
    End Sub

    Private Sub FreeDTSSettingsInfo()
        If tmpFreeDTSPath = "" Then
            ButtonFreeDTSSet.Visible = False
        Else
            ButtonFreeDTSSet.Visible = True
            ButtonFreeDTSSet.ImageIndex = 3
            ToolTip1.SetToolTip(ButtonFreeDTSSet, "Free DTS Encoder has been found")
        End If
    End Sub

End Class

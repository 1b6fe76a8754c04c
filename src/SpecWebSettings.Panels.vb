' Refreshes the form's panels from the shared tmpSW fields: control enable states per processing
' method, summary labels for Zag, speaker presets, gains and crossfade, and a drawn bar for the
' rear width. UpdateAudioList builds the tree of audio files and their matching ini files from
' glbArgumentString. It then selects the first node, which in turn loads that node's settings
' through the tree's selection handler. These helpers only read the tmpSW values. The one
' exception is UpdatePresets, which can move the center-width track bar after asking the user.
Partial Public Class SpecWebSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does anything only while glbWindowMinimized is True. It shows this form and its owner, if
    ''' any, then clears the flag so that repeated calls do nothing.
    ''' </summary>
    Private Sub ShowMainForm()
        If glbWindowMinimized = True Then
            Me.Visible = True
            If Me.Owner IsNot Nothing Then
                Me.Owner.Visible = True
            End If
            glbWindowMinimized = False
        End If
    End Sub

    ''' <summary>
    ''' Only three exact method strings are handled. "ArcTan" enables the ArcTan controls and
    ''' disables the Stage and WrapRears controls. "Slice" does the reverse. "ArcTan &amp; Slice"
    ''' enables both groups. Any other value leaves every control as it was.
    ''' </summary>
    Private Sub UpdateMethodPanel()
        If tmpSWMethod = "ArcTan" Then
            ButtonSpeakerSettings.Enabled = True
            TextBoxLabSpeakerSettings.Enabled = True
            TextBoxLabImageWidth.Enabled = True
            TrackBarImageWidth.Enabled = True
            TextBoxImageWidth.Enabled = True
            TextBoxLabCenterWidth.Enabled = True
            TrackBarCenterWidth.Enabled = True
            TextBoxCenterWidth.Enabled = True
            TextBoxLabFrontWidth.Enabled = True
            TrackBarFrontWidth.Enabled = True
            TextBoxFrontWidth.Enabled = True
            TextBoxLabRearWidth.Enabled = True
            PictureBoxRearWidth.Enabled = True
            TextBoxRearWidth.Enabled = True
            TextBoxLabPanMode.Enabled = True
            ComboBoxPanMode.Enabled = True
            TextBoxLabArcTanMode.Enabled = True
            ComboBoxArcTanMode.Enabled = True
            TextBoxLabRotation.Enabled = True
            TrackBarRotation.Enabled = True
            TextBoxRotation.Enabled = True
            LabelTemp08.Enabled = True
            TextBoxLabAdjSpeaker.Enabled = True
            TrackBarAdjSpeaker.Enabled = True
            TextBoxAdjSpeaker.Enabled = True
            LabelTemp01.Enabled = True
            TextBoxLabLSBlend.Enabled = True
            TrackBarLSBlend.Enabled = True
            TextBoxLSBlend.Enabled = True
            LabelTemp02.Enabled = True
            TextBoxLabRSBlend.Enabled = True
            TrackBarRSBlend.Enabled = True
            TextBoxRSBlend.Enabled = True
            LabelTemp03.Enabled = True
            TextBoxLabStage1.Enabled = False
            TrackBarStage1.Enabled = False
            TextBoxStage1.Enabled = False
            LabelTemp04.Enabled = False
            TextBoxLabStage2.Enabled = False
            TrackBarStage2.Enabled = False
            TextBoxStage2.Enabled = False
            LabelTemp05.Enabled = False
            TextBoxLabStage3.Enabled = False
            TrackBarStage3.Enabled = False
            TextBoxStage3.Enabled = False
            LabelTemp06.Enabled = False
            CheckBoxWrapRears.Enabled = False
        ElseIf tmpSWMethod = "Slice" Then
            ButtonSpeakerSettings.Enabled = False
            TextBoxLabSpeakerSettings.Enabled = False
            TextBoxLabImageWidth.Enabled = False
            TrackBarImageWidth.Enabled = False
            TextBoxImageWidth.Enabled = False
            TextBoxLabCenterWidth.Enabled = False
            TrackBarCenterWidth.Enabled = False
            TextBoxCenterWidth.Enabled = False
            TextBoxLabFrontWidth.Enabled = False
            TrackBarFrontWidth.Enabled = False
            TextBoxFrontWidth.Enabled = False
            TextBoxLabRearWidth.Enabled = False
            PictureBoxRearWidth.Enabled = False
            TextBoxRearWidth.Enabled = False
            TextBoxLabPanMode.Enabled = False
            ComboBoxPanMode.Enabled = False
            TextBoxLabArcTanMode.Enabled = False
            ComboBoxArcTanMode.Enabled = False
            TextBoxLabRotation.Enabled = False
            TrackBarRotation.Enabled = False
            TextBoxRotation.Enabled = False
            LabelTemp08.Enabled = False
            TextBoxLabAdjSpeaker.Enabled = False
            TrackBarAdjSpeaker.Enabled = False
            TextBoxAdjSpeaker.Enabled = False
            LabelTemp01.Enabled = False
            TextBoxLabLSBlend.Enabled = False
            TrackBarLSBlend.Enabled = False
            TextBoxLSBlend.Enabled = False
            LabelTemp02.Enabled = False
            TextBoxLabRSBlend.Enabled = False
            TrackBarRSBlend.Enabled = False
            TextBoxRSBlend.Enabled = False
            LabelTemp03.Enabled = False
            TextBoxLabStage1.Enabled = True
            TrackBarStage1.Enabled = True
            TextBoxStage1.Enabled = True
            LabelTemp04.Enabled = True
            TextBoxLabStage2.Enabled = True
            TrackBarStage2.Enabled = True
            TextBoxStage2.Enabled = True
            LabelTemp05.Enabled = True
            TextBoxLabStage3.Enabled = True
            TrackBarStage3.Enabled = True
            TextBoxStage3.Enabled = True
            LabelTemp06.Enabled = True
            CheckBoxWrapRears.Enabled = True
        ElseIf tmpSWMethod = "ArcTan & Slice" Then
            ButtonSpeakerSettings.Enabled = True
            TextBoxLabSpeakerSettings.Enabled = True
            TextBoxLabImageWidth.Enabled = True
            TrackBarImageWidth.Enabled = True
            TextBoxImageWidth.Enabled = True
            TextBoxLabCenterWidth.Enabled = True
            TrackBarCenterWidth.Enabled = True
            TextBoxCenterWidth.Enabled = True
            TextBoxLabFrontWidth.Enabled = True
            TrackBarFrontWidth.Enabled = True
            TextBoxFrontWidth.Enabled = True
            TextBoxLabRearWidth.Enabled = True
            PictureBoxRearWidth.Enabled = True
            TextBoxRearWidth.Enabled = True
            TextBoxLabPanMode.Enabled = True
            ComboBoxPanMode.Enabled = True
            TextBoxLabArcTanMode.Enabled = True
            ComboBoxArcTanMode.Enabled = True
            TextBoxLabRotation.Enabled = True
            TrackBarRotation.Enabled = True
            TextBoxRotation.Enabled = True
            LabelTemp08.Enabled = True
            TextBoxLabAdjSpeaker.Enabled = True
            TrackBarAdjSpeaker.Enabled = True
            TextBoxAdjSpeaker.Enabled = True
            LabelTemp01.Enabled = True
            TextBoxLabLSBlend.Enabled = True
            TrackBarLSBlend.Enabled = True
            TextBoxLSBlend.Enabled = True
            LabelTemp02.Enabled = True
            TextBoxLabRSBlend.Enabled = True
            TrackBarRSBlend.Enabled = True
            TextBoxRSBlend.Enabled = True
            LabelTemp03.Enabled = True
            TextBoxLabStage1.Enabled = True
            TrackBarStage1.Enabled = True
            TextBoxStage1.Enabled = True
            LabelTemp04.Enabled = True
            TextBoxLabStage2.Enabled = True
            TrackBarStage2.Enabled = True
            TextBoxStage2.Enabled = True
            LabelTemp05.Enabled = True
            TextBoxLabStage3.Enabled = True
            TrackBarStage3.Enabled = True
            TextBoxStage3.Enabled = True
            LabelTemp06.Enabled = True
            CheckBoxWrapRears.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The summary is built from two flags. For example, MatchLevel True with NormOnly False gives
    ''' "Automatic Peak Level - Automatic Channel Adjustment".
    ''' </summary>
    Private Sub UpdateZagPanel()
        Dim tmpMode As String = ""

        If tmpSWMatchLevel = True Then
            tmpMode = "Automatic Peak Level"
        Else
            tmpMode = "Manual Peak Level"
        End If

        If tmpSWNormOnly = True Then
            tmpMode += " - Normalize Only"
        Else
            tmpMode += " - Automatic Channel Adjustment"
        End If

        TextBoxLabZagGainSettings.Text = tmpMode

        'If Using Zag is disabled then disable the ZAG panel
        If CheckBoxUseZag.Checked = False Then
            CheckBoxUseVST.Enabled = False
            ButtonZagGainSettings.Enabled = False
            TextBoxLabZagGainSettings.Enabled = False
        Else
            CheckBoxUseVST.Enabled = True
            ButtonZagGainSettings.Enabled = True
            TextBoxLabZagGainSettings.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' The five angles are compared in the order LF, RF, C, LS, RS. An exact match to
    ''' 30/330/0/110/250 reads "ITU 5.1", an exact match to 45/315/0/135/225 reads "Square", and any
    ''' other combination reads "Custom".
    ''' </summary>
    Private Sub UpdatePresets()
        'Update speaker configuration presets text
        If tmpSWLFSpeaker = 30 And tmpSWRFSpeaker = 330 And tmpSWCSpeaker = 0 And tmpSWLSSpeaker = 110 And tmpSWRSSpeaker = 250 Then
            TextBoxLabSpeakerSettings.Text = "ITU 5.1"
        ElseIf tmpSWLFSpeaker = 45 And tmpSWRFSpeaker = 315 And tmpSWCSpeaker = 0 And tmpSWLSSpeaker = 135 And tmpSWRSSpeaker = 225 Then
            TextBoxLabSpeakerSettings.Text = "Square"
        Else
            TextBoxLabSpeakerSettings.Text = "Custom"
        End If

        ' Only the track bar is moved here, to 0 for Square or 75 for ITU 5.1. tmpSWCenterWidth is
        ' not assigned in this method. Answering No leaves everything as it was.
        If TextBoxLabSpeakerSettings.Text = "Square" And tmpSWCenterWidth <> 0 Then
            If MsgBox("For Quad surround conversions using the Square speaker layout it is adviced to put the Center Width in ArcTan to zero (0). Update the Center Width?" & vbCrLf & vbCrLf & _
                "Press Yes to change the Center Width to 0 or No to leave it unchanged.", vbYesNo, "Warning") = vbYes Then

                TrackBarCenterWidth.Value = 0
            End If

        ElseIf TextBoxLabSpeakerSettings.Text = "ITU 5.1" And tmpSWCenterWidth = 0 Then
            If MsgBox("For 5.1 surround conversions using the ITU 5.1 speaker layout it is adviced not to have a zero (0) Center Width in ArcTan. Update the Center Width?" & vbCrLf & vbCrLf & _
                "Press Yes to change the Center Width to the default value or No to leave it unchanged.", vbYesNo, "Warning") = vbYes Then

                TrackBarCenterWidth.Value = 75
            End If
        End If

    End Sub

    Private Sub UpdateLFESettings()
        ' Only the exact value -1100 checks the mute box. Every other gain unchecks it.
        If tmpSWLFEGain = -1100 Then
            CheckBoxMuteLFE.Checked = True
        Else
            CheckBoxMuteLFE.Checked = False
        End If

    End Sub

    Private Sub UpdateGainSettings()
        ' Reads "Not Set" only when all six gains are zero, with LFE also allowed at -1100. Muting
        ' the LFE alone therefore still counts as no extra gain.
        If tmpSWLFGain = 0 And tmpSWRFGain = 0 And tmpSWCGain = 0 And (tmpSWLFEGain = 0 Or tmpSWLFEGain = -1100) And tmpSWLSGain = 0 And tmpSWRSGain = 0 Then
            TextBoxLabAdditGainSettings.Text = "Not Set"
        Else
            TextBoxLabAdditGainSettings.Text = "Set !!!"
        End If
    End Sub

    Private Sub UpdateCrossfadeSettings()
        'Disable AmbientMode ComboBox when Crossfade is set to 0
        If tmpSWCrossfade = 0 Then
            ComboBoxAmbientmode.Enabled = False
        Else
            If ComboBoxAmbientmode.Enabled = False Then ComboBoxAmbientmode.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Clamps the value to the given range, shows it as text, and draws a green bar proportional to
    ''' value/max on a fresh bitmap.
    ''' </summary>
    Private Sub ShowRearWidthValue(ByVal iValue As Integer, ByVal iMinValue As Integer, ByVal iMaxValue As Integer)
        Dim iCalc As Integer
        Dim bmpTemp As New System.Drawing.Bitmap(Me.PictureBoxRearWidth.Width, Me.PictureBoxRearWidth.Height, Imaging.PixelFormat.Format32bppArgb)
        Dim objGraphicSpectrum As Graphics = Graphics.FromImage(bmpTemp)
        Dim objSolidBrush As System.Drawing.Brush
        Dim objRect As Rectangle

        objGraphicSpectrum.FillRectangle(SystemBrushes.ControlLight, New Rectangle(0, 0, bmpTemp.Width, bmpTemp.Height))

        'Set TextBox value and PictureBoxValue from TrackBar Value
        If iValue < iMinValue Then
            iValue = iMinValue
        ElseIf iValue > iMaxValue Then
            iValue = iMaxValue
        End If

        TextBoxRearWidth.Text = iValue.ToString.Trim

        'Calculate requested width x = dSliderChartWidth / dSliderTotalValue * dSliderValue
        iCalc = CInt(Fix(bmpTemp.Width / iMaxValue * iValue))

        'Check if alles is oke
        If iCalc < 0 Then
            iCalc = 0
        ElseIf iCalc > bmpTemp.Width Then
            iCalc = bmpTemp.Width
        End If

        objSolidBrush = New SolidBrush(Color.FromArgb(255, 0, 180, 0))
        objRect = New System.Drawing.Rectangle(0, 0, iCalc, bmpTemp.Height)

        objGraphicSpectrum.FillRectangle(objSolidBrush, objRect)
        objSolidBrush.Dispose()

        ' The new bitmap is assigned before the old image is disposed, so the PictureBox never
        ' holds a disposed image.
        Dim oldImage As Image = Me.PictureBoxRearWidth.Image
        Me.PictureBoxRearWidth.Image = bmpTemp 'display bitmap on the picturebox
        If oldImage IsNot Nothing Then oldImage.Dispose()

        objGraphicSpectrum.Dispose() 'Dispose of the GDI+ graphics buffer

    End Sub

    ''' <summary>
    ''' Does nothing to the tree when glbArgumentString is empty. Otherwise the string is split on "
    ''' | ", and each piece becomes a top-level node with image 0.
    ''' </summary>
    Private Sub UpdateAudioList()
        Dim strNewName As String
        Dim arAudioFiles() As String

        If glbArgumentString <> "" Then

            arAudioFiles = Split(glbArgumentString, " | ")
            AudioList.Nodes.Clear()

            For i As Integer = 0 To UBound(arAudioFiles)
                ' list the other selected files
                AudioList.Nodes.Add(arAudioFiles(i))
                AudioList.Nodes.Item(AudioList.Nodes.Count - 1).ImageIndex = 0
                AudioList.Nodes.Item(AudioList.Nodes.Count - 1).SelectedImageIndex = 0
                'Check for matching ini files
                strNewName = ReturnBaseFilename(arAudioFiles(i), True) & ".ini"

                If System.IO.File.Exists(strNewName) Then
                    AudioList.Nodes.Item(AudioList.Nodes.Count - 1).Nodes.Add(strNewName)
                    AudioList.Nodes.Item(AudioList.Nodes.Count - 1).Nodes.Item(0).ImageIndex = 1
                    AudioList.Nodes.Item(AudioList.Nodes.Count - 1).Nodes.Item(0).SelectedImageIndex = 1
                    AudioList.Nodes.Item(AudioList.Nodes.Count - 1).Expand()
                End If
            Next

            AudioList.Focus()
            ' Selecting the first node raises the tree's AfterSelect, which loads that node's ini
            ' into the form.
            AudioList.SelectedNode = AudioList.Nodes(0)
            If AudioList.SelectedNode IsNot Nothing Then
                AudioList.SelectedNode.EnsureVisible()
                SendMessage(AudioList.Handle, &H114UI, _
                New IntPtr(7), New IntPtr(0))
            End If

        End If

        'Enable Start and Stop Button if audio files are available
        If AudioList.Nodes.Count > 0 Then
            ButtonPlay.Enabled = True
            ButtonStopPlaying.Enabled = True
        Else
            ButtonPlay.Enabled = False
            ButtonStopPlaying.Enabled = False
        End If

    End Sub

End Class

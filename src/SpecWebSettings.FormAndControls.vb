' Lets the user edit SpecWeb settings on a working copy, the tmpSW values, which Load fills from
' the glbSW globals and UpdateForm pushes into the controls. Each control handler writes its value
' back to its tmp field. While bHighlightChange is True, the handler also marks the title with a
' trailing asterisk through UpdateTitleBar. ButtonSave and ButtonSaveDefault write the tmp values
' to an ini file with SaveSpecWebIniFile. ButtonReturn copies them to the globals after offering
' to save, and ButtonCancel closes without copying.
Imports AudioMuxer.AudioMuxer

Partial Public Class SpecWebSettings

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pushes every tmp value into its control. Setting a track bar, check box or selection raises
    ''' the matching handler only when the value really changes. Handlers that compare against the
    ''' tmp field then see no difference and do nothing. Items.IndexOf needs an exact match and
    ''' selects nothing (-1) when the stored text is not in the list, while FindString matches the
    ''' start of an item, ignoring case.
    ''' </summary>
    Private Sub UpdateForm()
        'Update all Settings Panels and Controls based upon updated settings 

        ComboBoxOutputDevice.SelectedIndex = ComboBoxOutputDevice.FindString(tmpSWOutputDevice)

        ComboBoxMethod.SelectedIndex = ComboBoxMethod.Items.IndexOf(tmpSWMethod)
        ' Setting TrackBar.Value throws if the tmp value is outside the bar's Minimum to Maximum
        ' range, so stored values must fit the designer ranges.
        TrackBarPreGain.Value = tmpSWPreGain
        UpdateMethodPanel()
        'PanelMethod
        '  ComboBoxMethod
        '  TrackBarPreGain
        ' TextBoxPreGain

        UpdateLFESettings()
        UpdateGainSettings()
        'PanelGains
        '  TrackBarLFGain
        '  TextBoxLFGain
        '  TrackBarRFGain
        '  TextBoxRFGain
        '  TrackBarCGain
        '  TextBoxCGain
        '  PanelLFE
        '    CheckBoxMuteLFE
        '  TrackBarLSGain
        '  TextBoxLSGain
        '  TrackBarRSGain
        '  TextBoxRSGain

        UpdatePresets()
        'PanelPresets
        '  ComboBoxPresets

        CheckBoxUseVST.Checked = tmpSWUseVST
        CheckBoxUseZag.Checked = tmpSWUseZag
        UpdateZagPanel()
        'PanelNormalization
        '  CheckBoxUseVST
        '  CheckBoxUseZag
        '  PanelZag
        '    PanelZagSubLevel1
        '      RadioButtonNormOnly
        '      RadioButtonChannelAdj
        '    PanelZagSubLevel2
        '      RadioButtonMatchLevel
        '      RadioButtonPeakLevel
        '      CheckBoxC2F
        '      TextBoxC2F
        '      CheckBoxLFE2F
        '      TextBoxLFE2F
        '      CheckBoxR2F
        '      TextBoxR2F

        UpdateCrossfadeSettings()
        'PanelCrossfade

        TrackBarImageWidth.Value = tmpSWImageWidth
        TrackBarCenterWidth.Value = tmpSWCenterWidth
        TrackBarFrontWidth.Value = tmpSWFrontWidth
        ' Rear width is derived as 180 minus half the centre width minus the front width,
        ' truncated by Fix. For example, centre 45 and front 30 give 180 - 52.5 = 127.5, shown as
        ' 127.
        ShowRearWidthValue(Fix(180 - (tmpSWCenterWidth * 0.5 + tmpSWFrontWidth)), 0, 180)
        'PanelPan
        '  TrackBarImageWidth
        '  TextBoxImageWidth
        '  TrackBarCenterWidth
        '  TextBoxCenterWidth
        '  TrackBarFrontWidth
        '  TextBoxFrontWidth
        '  TrackBarRearWidth
        '  TextBoxRearWidth
        '  ComboBoxPanMode

        ComboBoxPanMode.SelectedIndex = ComboBoxPanMode.Items.IndexOf(tmpSWPanMode)
        '  ComboBoxArcTanMode

        ComboBoxArcTanMode.SelectedIndex = ComboBoxArcTanMode.Items.IndexOf(tmpSWArcTanMode)

        TrackBarRotation.Value = tmpSWRotation
        ' The text boxes here and below are filled directly, because a bar's ValueChanged handler,
        ' which would echo the value, does not fire when the bar already holds it.
        TextBoxRotation.Text = tmpSWRotation.ToString.Trim
        'PanelRotation
        '  TrackBarRotation
        '  TextBoxRotation

        TrackBarAdjSpeaker.Value = tmpSWAdjSpeaker
        TrackBarLSBlend.Value = tmpSWLSBlend
        TrackBarRSBlend.Value = tmpSWRSBlend
        TrackBarStage1.Value = tmpSWStage1
        TrackBarStage2.Value = tmpSWStage2
        TrackBarStage3.Value = tmpSWStage3
        'PanelTrimmingAndImaging
        '  TrackBarAdjSpeaker
        '  TextBoxAdjSpeaker
        '  TrackBarLSBlend
        '  TextBoxLSBlend
        '  TrackBarRSBlend
        '  TextBoxRSBlend
        '  TrackBarStage1
        '  TextBoxStage1
        '  TrackBarStage2
        '  TextBoxStage2
        '  TrackBarStage3
        '  TextBoxStage3

        CheckBoxWrapRears.Checked = tmpSWWrapRears
        'PanelRear
        '  CheckBoxWrapRears

        ShowTextBoxValue(TextBoxPreGain.Text, tmpSWPreGain, 10)
        'TextBoxPreGain content update

        TextBoxImageWidth.Text = tmpSWImageWidth.ToString.Trim
        TextBoxCenterWidth.Text = tmpSWCenterWidth.ToString.Trim
        TextBoxFrontWidth.Text = tmpSWFrontWidth.ToString.Trim
        'TextBoxImageWidth content update
        'TextBoxCenterWidth content update
        'TextBoxFrontWidth content update

        TextBoxAdjSpeaker.Text = tmpSWAdjSpeaker.ToString.Trim
        TextBoxLSBlend.Text = tmpSWLSBlend.ToString.Trim
        TextBoxRSBlend.Text = tmpSWRSBlend.ToString.Trim
        TextBoxStage1.Text = tmpSWStage1.ToString.Trim
        TextBoxStage2.Text = tmpSWStage2.ToString.Trim
        TextBoxStage3.Text = tmpSWStage3.ToString.Trim
        'TextBoxAdjSpeaker content update
        'TextBoxLSBlend content update
        'TextBoxRSBlend content update
        'TextBoxStage1 content update
        'TextBoxStage2 content update
        'TextBoxStage3 content update

        TrackBarCrossfade.Value = tmpSWCrossfade
        TextBoxCrossfade.Text = tmpSWCrossfade.ToString.Trim
        'TextBoxCrossfade content update

        ComboBoxAmbientmode.SelectedIndex = ComboBoxAmbientmode.Items.IndexOf(tmpSWAmbientmode)
        'ComboBoxAmbientmode

        CheckBoxKeepResult.Checked = tmpSWKeepResult
        CheckBoxKeepAll.Checked = tmpSWKeepAll
        CheckBoxIniPerFile.Checked = tmpSWIniPerFile
        CheckBoxVersioning.Checked = tmpSWVersioning
        CheckBoxAskIniOverwrite.Checked = tmpSWAskIniOverwrite
        'PanelSWSettings
        '  CheckBoxKeepResult
        '  CheckBoxKeepAll
        '  CheckBoxIniPerFile
        '  CheckBoxVersioning
        '  CheckBoxAskIniOverwrite

        PictureBoxDonate.Image = ImageList1.Images.Item(0)
        ' The picture box takes the exact size of the first image in ImageList1.
        PictureBoxDonate.Height = ImageList1.Images.Item(0).Height
        PictureBoxDonate.Width = ImageList1.Images.Item(0).Width
        ToolTip1.SetToolTip(PictureBoxDonate, "Please Donate to keep SpecWeb Development Alive")

        ' The tooltip pairs the VST limiter with Zag normalization, which
        ' CheckBoxUseZag_CheckedChanged backs up by clearing the VST box when Zag is turned off.
        ToolTip1.SetToolTip(CheckBoxUseVST, "It is adviced when using the 5.1 Master Limiter" & vbCrLf & "to have the Zag Automatic Gain module" & vbCrLf & "to normalize to peak level only.")


        'PictureBoxDonate Relative Location
        PictureBoxDonate.Location = New Point(ButtonStopPlaying.Location.X + ButtonStopPlaying.Width - PictureBoxDonate.Width, PictureBoxDonate.Location.Y - (PictureBoxDonate.Location.Y + Fix(PictureBoxDonate.Height / 2) - (ButtonDefault.Location.Y + Fix(ButtonDefault.Height / 2))))
    End Sub

    ''' <summary>
    ''' Rebuilds the title from scratch, which also drops any trailing asterisk. The app data part
    ''' of the ini path is shown as ..\AudioMuxer.
    ''' </summary>
    Private Sub UpdateTextTitleBar()

        'Update Title Bar with current ini file
        Text = "SpecWeb Settings"
        If glbSpecWebIni <> "" Then
            Text = Text & " - " & glbSpecWebIni.Replace(glbAppDataPath, "..\AudioMuxer")
        End If

    End Sub

    ''' <summary>
    ''' Appends the asterisk only when the flag turns from False to True, so repeated edits add a
    ''' single marker. Passing False only clears the flag, and the asterisk goes away only when
    ''' UpdateTextTitleBar rebuilds the title.
    ''' </summary>
    Private Sub UpdateTitleBar(ByVal FileToBeSaved As Boolean)
        'Update Title Bar with current ini file
        If bIniFileToBeSaved <> FileToBeSaved Then
            bIniFileToBeSaved = FileToBeSaved
            If bIniFileToBeSaved Then
                Text = Text & " *"
            End If
        End If

    End Sub

    Private Sub SpecWebSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Font = SystemFonts.MessageBoxFont

        'Center the form on its owner or on the screen
        Dim dblLeft, dblTop As Double
        ' Centres on the owner or on the primary working area, as in the progress form.
        ' AdjustPositionOnScreen receives the coordinates before they are applied.
        If Owner IsNot Nothing Then
            dblLeft = Owner.Location.X + Owner.Width / 2 - Me.Width / 2
            dblTop = Owner.Location.Y + Owner.Height / 2 - Me.Height / 2
        Else
            dblLeft = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            dblTop = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AdjustPositionOnScreen(dblLeft, dblTop)
        Me.Location = New Point(CInt(dblLeft), CInt(dblTop))

        'Update TitleBar with current ini file
        UpdateTextTitleBar()

        'Fill-in initial temp settings
        tmpSWMethod = glbSWMethod
        tmpSWPreGain = glbSWPreGain
        tmpSWLFGain = glbSWLFGain
        tmpSWRFGain = glbSWRFGain
        tmpSWCGain = glbSWCGain
        tmpSWLFEGain = glbSWLFEGain
        tmpSWLSGain = glbSWLSGain
        tmpSWRSGain = glbSWRSGain
        tmpSWUseZag = glbSWUseZag
        tmpSWNormOnly = glbSWNormOnly
        ' Channel adjustment is not loaded from a global but set as the opposite of
        ' normalize-only, matching the paired RadioButtonNormOnly and RadioButtonChannelAdj.
        tmpSWChannelAdj = Not tmpSWNormOnly
        tmpSWMatchLevel = glbSWMatchLevel
        tmpSWPeakLevel = glbSWPeakLevel
        tmpSWC2FLevel = glbSWC2FLevel
        tmpSWLFE2FLevel = glbSWLFE2FLevel
        tmpSWR2FLevel = glbSWR2FLevel
        tmpSWUseVST = glbSWUseVST
        tmpSWImageWidth = glbSWImageWidth
        tmpSWCenterWidth = glbSWCenterWidth
        tmpSWFrontWidth = glbSWFrontWidth
        tmpSWPanMode = glbSWPanMode
        tmpSWArcTanMode = glbSWArcTanMode
        tmpSWRotation = glbSWRotation
        tmpSWLFSpeaker = glbSWLFSpeaker
        tmpSWRFSpeaker = glbSWRFSpeaker
        tmpSWCSpeaker = glbSWCSpeaker
        tmpSWLSSpeaker = glbSWLSSpeaker
        tmpSWRSSpeaker = glbSWRSSpeaker
        tmpSWAdjSpeaker = glbSWAdjSpeaker
        tmpSWLSBlend = glbSWLSBlend
        tmpSWRSBlend = glbSWRSBlend
        tmpSWStage1 = glbSWStage1
        tmpSWStage2 = glbSWStage2
        tmpSWStage3 = glbSWStage3
        tmpSWWrapRears = glbSWWrapRears
        tmpSWKeepResult = glbSWKeepResult
        tmpSWKeepAll = glbSWKeepAll
        tmpSWIniPerFile = glbSWIniPerFile
        tmpSWVersioning = glbSWVersioning
        tmpSWAskIniOverwrite = glbSWAskIniOverwrite
        tmpSWOutputDevice = glbSWOutputDevice
        tmpSWCrossfade = glbSWCrossfade
        tmpSWAmbientmode = glbSWAmbientmode

        ' Runs before UpdateForm, whose output-device selection searches the combo's items as they
        ' stand.
        UpdateAudioList()

        'Update Settings Panels and Controls based upon settings 
        bHighlightChange = False
        ' UpdateForm runs with highlighting off so that filling the controls does not mark the
        ' title. The dirty flag is cleared afterwards.
        UpdateForm()
        bHighlightChange = True
        bIniFileToBeSaved = False

    End Sub

    ''' <summary>
    ''' Formats a gain held in tenths as signed decibels with at least one decimal. For example, 20
    ''' gives 2 and then +2.0, -35 gives -3.5, and 0 gives +0.0. Invariant culture keeps the point
    ''' as the decimal separator, so the Contains check works under any locale. Passing a control's
    ''' Text property ByRef works because Visual Basic writes the argument back to the property
    ''' after the call.
    ''' </summary>
    Private Sub ShowTextBoxValue(ByRef strTextBoxText As String, ByVal iValue As Integer, ByVal iDivider As Integer)
        'Update Textbox with new gain value

        strTextBoxText = Val(iValue / iDivider).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim

        If Not strTextBoxText.Contains(".") Then
            'Append .0 in order to show we are dealing with dB
            strTextBoxText += ".0"
        End If

        ' Zero counts as positive and gets a plus sign.
        If iValue >= 0 Then
            'positive gain
            '+ sign is needed when there is no - sign
            strTextBoxText = "+" & strTextBoxText
        End If

    End Sub

    ''' <summary>
    ''' Only a real change updates the tmp value, the method panel and the title, so UpdateForm
    ''' selecting the stored item changes nothing.
    ''' </summary>
    Private Sub ComboBoxMethod_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxMethod.SelectedIndexChanged
        If ComboBoxMethod.SelectedItem <> tmpSWMethod Then
            tmpSWMethod = ComboBoxMethod.SelectedItem
            UpdateMethodPanel()
            If bHighlightChange Then
                UpdateTitleBar(True)
            End If
        End If
    End Sub

    Private Sub TrackBarPreGain_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBarPreGain.ValueChanged
        tmpSWPreGain = TrackBarPreGain.Value
        ShowTextBoxValue(TextBoxPreGain.Text, tmpSWPreGain, 10)
        If bHighlightChange Then
            UpdateTitleBar(True)
        End If
    End Sub

    ''' <summary>
    ''' Checking the box sets the LFE gain to -1100. Unchecking restores 0 only while the gain is
    ''' still -1100, so a gain set some other way is kept. UpdateGainSettings then redraws the gain
    ''' controls from the tmp values.
    ''' </summary>
    Private Sub CheckBoxMuteLFE_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxMuteLFE.CheckedChanged

        If CheckBoxMuteLFE.Checked Then
            tmpSWLFEGain = -1100
        ElseIf tmpSWLFEGain = -1100 Then
            tmpSWLFEGain = 0
        End If

        UpdateGainSettings()

        If bHighlightChange Then
            UpdateTitleBar(True)
        End If

    End Sub

    Private Sub CheckBoxUseVST_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxUseVST.CheckedChanged
        If tmpSWUseVST <> CheckBoxUseVST.Checked Then
            tmpSWUseVST = CheckBoxUseVST.Checked
            If bHighlightChange Then
                UpdateTitleBar(True)
            End If
        End If
    End Sub

    Private Sub CheckBoxUseZag_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxUseZag.CheckedChanged
        If tmpSWUseZag <> CheckBoxUseZag.Checked Then

            tmpSWUseZag = CheckBoxUseZag.Checked

            ' Turning Zag off also clears the VST box, whose own handler then updates tmpSWUseVST.
            ' Turning Zag on leaves VST as it is.
            If Not CheckBoxUseZag.Checked And CheckBoxUseVST.Checked Then
                CheckBoxUseVST.Checked = False
            End If

            UpdateZagPanel()
            If bHighlightChange Then
                UpdateTitleBar(True)
            End If
        End If
    End Sub

    Private Sub TrackBarRotation_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBarRotation.ValueChanged
        tmpSWRotation = TrackBarRotation.Value
        TextBoxRotation.Text = tmpSWRotation.ToString.Trim
        If bHighlightChange Then
            UpdateTitleBar(True)
        End If
    End Sub

    Private Sub TrackBarImageWidth_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBarImageWidth.ValueChanged
        tmpSWImageWidth = TrackBarImageWidth.Value
        TextBoxImageWidth.Text = tmpSWImageWidth.ToString.Trim
        If bHighlightChange Then
            UpdateTitleBar(True)
        End If
    End Sub

    Private Sub TrackBarCenterWidth_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBarCenterWidth.ValueChanged
        tmpSWCenterWidth = TrackBarCenterWidth.Value
        TextBoxCenterWidth.Text = tmpSWCenterWidth.ToString.Trim
        ' The centre and front widths both feed the derived rear width, so each of their handlers
        ' recomputes it. For example, centre 60 and front 40 give 180 - 30 - 40 = 110.
        ShowRearWidthValue(Fix(180 - (tmpSWCenterWidth * 0.5 + tmpSWFrontWidth)), 0, 180)
        If bHighlightChange Then
            UpdateTitleBar(True)
        End If
    End Sub

    Private Sub TrackBarFrontWidth_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBarFrontWidth.ValueChanged
        tmpSWFrontWidth = TrackBarFrontWidth.Value
        TextBoxFrontWidth.Text = tmpSWFrontWidth.ToString.Trim
        ShowRearWidthValue(Fix(180 - (tmpSWCenterWidth * 0.5 + tmpSWFrontWidth)), 0, 180)
        If bHighlightChange Then
            UpdateTitleBar(True)
        End If
    End Sub

    Private Sub ComboBoxPanMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxPanMode.SelectedIndexChanged
        If ComboBoxPanMode.SelectedItem <> tmpSWPanMode Then
            tmpSWPanMode = ComboBoxPanMode.SelectedItem
            If bHighlightChange Then
                UpdateTitleBar(True)
            End If
        End If
    End Sub

    Private Sub ComboBoxArcTanMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxArcTanMode.SelectedIndexChanged
        If ComboBoxArcTanMode.SelectedItem <> tmpSWArcTanMode Then
            tmpSWArcTanMode = ComboBoxArcTanMode.SelectedItem
            If bHighlightChange Then
                UpdateTitleBar(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The trimming and imaging bars store and echo their value without comparing first, since
    ''' ValueChanged fires only on a change.
    ''' </summary>
    Private Sub TrackBarAdjSpeaker_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBarAdjSpeaker.ValueChanged
        tmpSWAdjSpeaker = TrackBarAdjSpeaker.Value
        TextBoxAdjSpeaker.Text = tmpSWAdjSpeaker.ToString.Trim
        If bHighlightChange Then
            UpdateTitleBar(True)
        End If
    End Sub

    Private Sub TrackBarLSBlend_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBarLSBlend.ValueChanged
        tmpSWLSBlend = TrackBarLSBlend.Value
        TextBoxLSBlend.Text = tmpSWLSBlend.ToString.Trim
        If bHighlightChange Then
            UpdateTitleBar(True)
        End If
    End Sub

    Private Sub TrackBarRSBlend_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBarRSBlend.ValueChanged
        tmpSWRSBlend = TrackBarRSBlend.Value
        TextBoxRSBlend.Text = tmpSWRSBlend.ToString.Trim
        If bHighlightChange Then
            UpdateTitleBar(True)
        End If
    End Sub

    Private Sub TrackBarStage1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBarStage1.ValueChanged
        tmpSWStage1 = TrackBarStage1.Value
        TextBoxStage1.Text = tmpSWStage1.ToString.Trim
        If bHighlightChange Then
            UpdateTitleBar(True)
        End If
    End Sub

    Private Sub TrackBarStage2_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBarStage2.ValueChanged
        tmpSWStage2 = TrackBarStage2.Value
        TextBoxStage2.Text = tmpSWStage2.ToString.Trim
        If bHighlightChange Then
            UpdateTitleBar(True)
        End If
    End Sub

    Private Sub TrackBarStage3_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBarStage3.ValueChanged
        tmpSWStage3 = TrackBarStage3.Value
        TextBoxStage3.Text = tmpSWStage3.ToString.Trim
        If bHighlightChange Then
            UpdateTitleBar(True)
        End If
    End Sub

    Private Sub CheckBoxWrapRears_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxWrapRears.CheckedChanged
        If tmpSWWrapRears <> CheckBoxWrapRears.Checked Then
            tmpSWWrapRears = CheckBoxWrapRears.Checked
            If bHighlightChange Then
                UpdateTitleBar(True)
            End If
        End If
    End Sub

    Private Sub TrackBarCrossfade_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBarCrossfade.ValueChanged
        tmpSWCrossfade = TrackBarCrossfade.Value
        ' The crossfade panel is refreshed from the new value before the text box shows it.
        UpdateCrossfadeSettings()
        TextBoxCrossfade.Text = tmpSWCrossfade.ToString.Trim
        If bHighlightChange Then
            UpdateTitleBar(True)
        End If
    End Sub

    Private Sub ComboBoxAmbientmode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxAmbientmode.SelectedIndexChanged
        If ComboBoxAmbientmode.SelectedItem <> tmpSWAmbientmode Then
            tmpSWAmbientmode = ComboBoxAmbientmode.SelectedItem
            If bHighlightChange Then
                UpdateTitleBar(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closing here leaves the glbSW globals untouched, so edits not written to an ini are dropped.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        'Close SpecWeb Settings Form
        Close()
    End Sub

    Private Sub DisplayStatusOnScreen()
        Dim Status As New StatusMessage
        Status.TextLabel1.Text = "SpecWeb Settings have been saved"
        Status.TextLabel2.Text = ""
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        Status.ShowDialog()
        Status.Dispose()
    End Sub

    ''' <summary>
    ''' Picks the target ini. The default ini is used when none is selected, and also in place of
    ''' SpecWeb.ini in the SpecWeb.exe folder. Otherwise the selected file is used.
    ''' </summary>
    Private Sub ButtonSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSave.Click

        Dim strSWIni As String = ""
        Dim bSuccess As Boolean = False
        Dim bDoSave As Boolean = False

        If glbSpecWebIni = "" Then
            strSWIni = glbSpecWebDefaultIni
        ElseIf glbSpecWebIni = ReturnDirectoryName(glbSpecWebPath) & "\SpecWeb.ini" Then
            MsgBox("For consistency reasons the contents of SpecWeb.ini in the SpecWeb.exe directory will not be overwritten by AudioMuxer." & vbCrLf & vbCrLf _
            & "The settings will therefore be saved in """ & glbSpecWebDefaultIni & """." _
            , MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Warning Message")
            strSWIni = glbSpecWebDefaultIni
        Else
            strSWIni = glbSpecWebIni
        End If

        ' The prompt follows the form's pending tmp value, not the global. An existing file is
        ' written only after Yes, and a missing file is always written.
        If tmpSWAskIniOverwrite Then
            If IO.File.Exists(strSWIni) Then
                If MsgBox("File """ & strSWIni.Replace(glbAppDataPath, "..\AudioMuxer") & """ already exists." & vbCrLf & vbCrLf & "Press Yes to overwrite the file or No to keep it.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    bDoSave = True
                End If
            Else
                bDoSave = True
            End If
        Else
            bDoSave = True
        End If


        If bDoSave Then
            ' On failure an error box appears and the title, asterisk and dirty flag stay as they
            ' were.
            bSuccess = AudioMuxer.SaveSpecWebIniFile(strSWIni, tmpSWMethod, tmpSWPreGain, tmpSWLFGain, tmpSWRFGain, tmpSWCGain, tmpSWLFEGain, tmpSWLSGain, tmpSWRSGain, tmpSWNormOnly, tmpSWMatchLevel, tmpSWPeakLevel, tmpSWC2FLevel, tmpSWLFE2FLevel, tmpSWR2FLevel, tmpSWImageWidth, tmpSWCenterWidth, tmpSWFrontWidth, tmpSWArcTanMode, tmpSWAdjSpeaker, tmpSWLSBlend, tmpSWRSBlend, tmpSWStage1, tmpSWStage2, tmpSWStage3, tmpSWWrapRears, tmpSWUseZag, tmpSWKeepResult, tmpSWIniPerFile, tmpSWVersioning, tmpSWAskIniOverwrite, tmpSWPanMode, tmpSWRotation, tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker, tmpSWUseVST, tmpSWOutputDevice, tmpSWCrossfade, tmpSWAmbientmode, tmpSWKeepAll)

            If bSuccess Then
                DisplayStatusOnScreen()

                ' A save to a different file makes that file the selected ini and redraws the
                ' controls with highlighting off. In both branches the title is rebuilt, which
                ' removes the asterisk.
                If glbSpecWebIni <> strSWIni Then
                    glbSpecWebIni = strSWIni
                    UpdateTextTitleBar()

                    'Update Settings Panels and Controls based upon saved settings

                    bHighlightChange = False
                    UpdateForm()
                    bHighlightChange = True

                Else
                    UpdateTextTitleBar()
                End If

                bIniFileToBeSaved = False
            Else
                MsgBox("An error has occurred when saving the SpecWeb ini file """ & strSWIni.Replace(glbAppDataPath, "..\AudioMuxer") & """" _
                , MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Error Message")
            End If
        End If

    End Sub

    Private Sub ButtonSaveDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSaveDefault.Click

        Dim strSWIni As String = ""
        Dim bSuccess As Boolean = False
        Dim bDoSave As Boolean = False

        strSWIni = glbSpecWebDefaultIni

        If tmpSWAskIniOverwrite Then
            If IO.File.Exists(strSWIni) Then
                If MsgBox("File """ & ReturnFilename(strSWIni) & """ already exists in the ..\Audiomuxer\Encoding directory." & vbCrLf & vbCrLf & "Press Yes to overwrite the file or No to keep it.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    bDoSave = True
                End If
            Else
                bDoSave = True
            End If
        Else
            bDoSave = True
        End If


        If bDoSave Then
            bSuccess = AudioMuxer.SaveSpecWebIniFile(strSWIni, tmpSWMethod, tmpSWPreGain, tmpSWLFGain, tmpSWRFGain, tmpSWCGain, tmpSWLFEGain, tmpSWLSGain, tmpSWRSGain, tmpSWNormOnly, tmpSWMatchLevel, tmpSWPeakLevel, tmpSWC2FLevel, tmpSWLFE2FLevel, tmpSWR2FLevel, tmpSWImageWidth, tmpSWCenterWidth, tmpSWFrontWidth, tmpSWArcTanMode, tmpSWAdjSpeaker, tmpSWLSBlend, tmpSWRSBlend, tmpSWStage1, tmpSWStage2, tmpSWStage3, tmpSWWrapRears, tmpSWUseZag, tmpSWKeepResult, tmpSWIniPerFile, tmpSWVersioning, tmpSWAskIniOverwrite, tmpSWPanMode, tmpSWRotation, tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker, tmpSWUseVST, tmpSWOutputDevice, tmpSWCrossfade, tmpSWAmbientmode, tmpSWKeepAll)

            If bSuccess Then
                DisplayStatusOnScreen()

                ' The default ini becomes the selected one only when no ini or the default itself
                ' was selected. Otherwise the selected ini still lacks the changes, so the title
                ' keeps its asterisk and the dirty flag stays set.
                If glbSpecWebIni = "" Or glbSpecWebIni = glbSpecWebDefaultIni Then
                    glbSpecWebIni = strSWIni
                    UpdateTextTitleBar()

                    'Update Settings Panels and Controls based upon saved settings
                    bHighlightChange = False
                    UpdateForm()
                    bHighlightChange = True

                    bIniFileToBeSaved = False

                End If
            Else
                MsgBox("An error has occurred when saving the SpecWeb ini file """ & ReturnFilename(strSWIni) & """ in the ..\Audiomuxer\Encoding directory." _
                , MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Error Message")
            End If
        End If

    End Sub

    Private Sub SaveChangesIfNeeded()
        ' The trailing asterisk is the only test for pending changes. A Yes runs ButtonSave, which
        ' may still switch to the default ini or be declined at its overwrite prompt.
        If Text.EndsWith("*") Then
            'Pending changes: Warn User
            If MsgBox("Do you want to save the changes to the ini file before proceeding?" & vbCrLf & vbCrLf & "Press Yes to save the changes or No to continue without saving.", MsgBoxStyle.YesNo, "Save Changes") = MsgBoxResult.Yes Then
                ButtonSave.PerformClick()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The tmp values are copied to the globals whether or not the ini was saved.
    ''' </summary>
    Private Sub ButtonReturn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonReturn.Click
        'Return to Parent
        'Offer to save ini file if pending changes

        SaveChangesIfNeeded()

        'Save Changes to SpecWeb Variables
        glbSWMethod = tmpSWMethod
        glbSWPreGain = tmpSWPreGain
        glbSWLFGain = tmpSWLFGain
        glbSWRFGain = tmpSWRFGain
        glbSWCGain = tmpSWCGain
        glbSWLFEGain = tmpSWLFEGain
        glbSWLSGain = tmpSWLSGain
        glbSWRSGain = tmpSWRSGain
        glbSWUseZag = tmpSWUseZag
        glbSWNormOnly = tmpSWNormOnly
        glbSWMatchLevel = tmpSWMatchLevel
        glbSWPeakLevel = tmpSWPeakLevel
        glbSWC2FLevel = tmpSWC2FLevel
        glbSWLFE2FLevel = tmpSWLFE2FLevel
        glbSWR2FLevel = tmpSWR2FLevel
        glbSWUseVST = tmpSWUseVST
        glbSWImageWidth = tmpSWImageWidth
        glbSWCenterWidth = tmpSWCenterWidth
        glbSWFrontWidth = tmpSWFrontWidth
        glbSWPanMode = tmpSWPanMode
        glbSWArcTanMode = tmpSWArcTanMode
        glbSWRotation = tmpSWRotation
        glbSWLFSpeaker = tmpSWLFSpeaker
        glbSWRFSpeaker = tmpSWRFSpeaker
        glbSWCSpeaker = tmpSWCSpeaker
        glbSWLSSpeaker = tmpSWLSSpeaker
        glbSWRSSpeaker = tmpSWRSSpeaker
        glbSWAdjSpeaker = tmpSWAdjSpeaker
        glbSWLSBlend = tmpSWLSBlend
        glbSWRSBlend = tmpSWRSBlend
        glbSWStage1 = tmpSWStage1
        glbSWStage2 = tmpSWStage2
        glbSWStage3 = tmpSWStage3
        glbSWWrapRears = tmpSWWrapRears
        glbSWCrossfade = tmpSWCrossfade
        glbSWAmbientmode = tmpSWAmbientmode
        glbSWKeepResult = tmpSWKeepResult
        glbSWKeepAll = tmpSWKeepAll
        glbSWIniPerFile = tmpSWIniPerFile
        glbSWVersioning = tmpSWVersioning
        glbSWAskIniOverwrite = tmpSWAskIniOverwrite
        glbSWOutputDevice = tmpSWOutputDevice

        Close()

    End Sub

    Private Sub ButtonDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonDefault.Click
        'Standard Setting
        If MsgBox("Are you sure to restore the default values for the SpecWeb Settings?", MsgBoxStyle.YesNo, "Restore Default Values") = MsgBoxResult.Yes Then

            ' Highlighting stays on during the UpdateForm that follows. Controls whose values
            ' differ after this call therefore mark the title as changed.
            AudioMuxer.SpecWebDefaultValues(tmpSWMethod, tmpSWPreGain, tmpSWLFGain, tmpSWRFGain, tmpSWCGain, tmpSWLFEGain, tmpSWLSGain, tmpSWRSGain, tmpSWNormOnly, tmpSWMatchLevel, tmpSWPeakLevel, tmpSWC2FLevel, tmpSWLFE2FLevel, tmpSWR2FLevel, tmpSWImageWidth, tmpSWCenterWidth, tmpSWFrontWidth, tmpSWArcTanMode, tmpSWAdjSpeaker, tmpSWLSBlend, tmpSWRSBlend, tmpSWStage1, tmpSWStage2, tmpSWStage3, tmpSWWrapRears, tmpSWUseZag, tmpSWKeepResult, tmpSWIniPerFile, tmpSWVersioning, tmpSWAskIniOverwrite, tmpSWPanMode, tmpSWRotation, tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker, tmpSWUseVST, tmpSWOutputDevice, tmpSWCrossfade, tmpSWAmbientmode, tmpSWKeepAll)

            'Update Settings Panels and Controls based upon default settings
            UpdateForm()
        End If
    End Sub

    Private Sub ButtonGainSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonGainSettings.Click
        ' The flag is reset before the modal gains dialog opens. The LFE and gain controls are
        ' always redrawn afterwards, and the title is marked only when the flag comes back True.
        bExternalChanges = False
        'CustomDialogs
        Dim Gains As SpecWebSettingsGains = New SpecWebSettingsGains
        Gains.Owner = Me
        Gains.ShowDialog()
        Gains.Dispose()

        'Update Settings
        UpdateLFESettings()
        UpdateGainSettings()

        If bExternalChanges Then
            UpdateTitleBar(True)
        End If

    End Sub

End Class

''' <summary>
''' A settings dialog for adjusting channel levels. On load it copies seven values from
''' SpecWebSettings into private working fields and pushes them into checkboxes, radio buttons and
''' track bars. Control event handlers keep those fields in step with the controls, and they flag
''' SpecWebSettings.bExternalChanges only after loading has finished. The Return button writes the
''' fields back to SpecWebSettings. Cancel just closes, so edits made in the dialog are discarded.
''' </summary>
Public Class SpecWebSettingsZag

    ' Variables holding temporary values
    Private tmpSWNormOnly As Boolean
    Private tmpSWChannelAdj As Boolean
    Private tmpSWMatchLevel As Boolean
    Private tmpSWPeakLevel As Int32
    Private tmpSWC2FLevel As Int32
    Private tmpSWLFE2FLevel As Int32
    Private tmpSWR2FLevel As Int32
    ''' <summary>
    ''' Stays False while UpdateForm loads the controls, so the change events raised during loading
    ''' do not count as user edits.
    ''' </summary>
    Private bHighlightChange As Boolean

    ''' <summary>
    ''' Restores this form and its owner when the shared glbWindowMinimized flag says they were
    ''' hidden, then clears the flag.
    ''' </summary>
    Private Sub ShowMainForm()
        ' Make main form visible if hidden
        If glbWindowMinimized = True Then
            Me.Visible = True
            If Not Me.Owner Is Nothing Then
                Me.Owner.Visible = True
            End If
            glbWindowMinimized = False
        End If
    End Sub

    ''' <summary>
    ''' Pushes the working fields into the controls. tmpSWChannelAdj is forced to the inverse of
    ''' tmpSWNormOnly before its checkbox is set. That way both checkbox handlers see no difference
    ''' and do nothing, which is why the panel enable states are refreshed explicitly here.
    ''' </summary>
    Private Sub UpdateForm()

        CheckBoxNormOnly.Checked = tmpSWNormOnly
        tmpSWChannelAdj = Not tmpSWNormOnly
        CheckBoxChannelAdj.Checked = tmpSWChannelAdj
        UpdateChannelAdjPanel()

        RadioButtonAutoPeak.Checked = tmpSWMatchLevel
        RadioButtonManPeak.Checked = Not tmpSWMatchLevel
        UpdatePeakLevelPanel()

        ' Setting a track bar Value raises its ValueChanged handler, which stores the value back
        ' and may clamp it.
        TrackBarPeakLevel.Value = tmpSWPeakLevel
        TrackBarC2FLevel.Value = tmpSWC2FLevel
        TrackBarLFE2FLevel.Value = tmpSWLFE2FLevel
        TrackBarR2FLevel.Value = tmpSWR2FLevel

        ' The range -180 to 60 places the front-level marker boxes at the zero point of the C2F
        ' track bar's scale.
        ShowFrontLevel(-180, 60)
        ShowTextBoxValue(TextBoxPeakLevel.Text, tmpSWPeakLevel, 10)
        ShowTextBoxValue(TextBoxC2FLevel.Text, tmpSWC2FLevel, 10)
        ShowTextBoxValue(TextBoxLFE2FLevel.Text, tmpSWLFE2FLevel, 10)
        ShowTextBoxValue(TextBoxR2FLevel.Text, tmpSWR2FLevel, 10)

    End Sub

    Private Sub SpecWebSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ' The form is centred over its owner, or over the primary screen's working area when it
        ' has no owner, before the location is applied. AdjustPositionOnScreen may correct the
        ' coordinates through its arguments.
        Me.Font = SystemFonts.MessageBoxFont

        ' Position the window
        Dim tmpLeft As Double
        Dim tmpTop As Double
        ' Find upper left coordinates
        If Me.Owner Is Nothing Then
            tmpLeft = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            tmpTop = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        Else
            tmpLeft = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            tmpTop = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        End If
        ' Make sure the window is not placed offscreen
        AdjustPositionOnScreen(tmpLeft, tmpTop)

        ' Set the location
        Me.Location = New System.Drawing.Point(tmpLeft, tmpTop)
        ' Working copies are taken from SpecWebSettings so that Cancel can leave the originals
        ' untouched.
        tmpSWNormOnly = SpecWebSettings.tmpSWNormOnly
        tmpSWChannelAdj = SpecWebSettings.tmpSWChannelAdj
        tmpSWMatchLevel = SpecWebSettings.tmpSWMatchLevel
        tmpSWPeakLevel = SpecWebSettings.tmpSWPeakLevel
        tmpSWC2FLevel = SpecWebSettings.tmpSWC2FLevel
        tmpSWLFE2FLevel = SpecWebSettings.tmpSWLFE2FLevel
        tmpSWR2FLevel = SpecWebSettings.tmpSWR2FLevel

        bHighlightChange = False
        UpdateForm()
        bHighlightChange = True

    End Sub

    ''' <summary>
    ''' Aligns the two front-level text boxes over the spot where zero falls on the C2F track bar.
    ''' For -180 to 60, the zero fraction is 180/240 = 0.75, so a 200-pixel bar gives an offset of
    ''' 150. The boxes are then moved 8 pixels left, scaled by DPI (10 pixels at 120 DPI), so that
    ''' they sit centred on that point.
    ''' </summary>
    Private Sub ShowFrontLevel(iMinValue As Int32, iMaxValue As Int32)

        Dim ObjGraphics As Graphics
        ObjGraphics = Me.CreateGraphics()
        Dim iScreenDPI As Int32 = ObjGraphics.DpiX
        ObjGraphics.Dispose()

        '    - Ratio
        ' Total range    Left
        '------------- =
        ' Track Width    Dist
        ' So,
        ' Total range               Left
        ' --------------  * Width = ----
        '   Track Width             Ratio
        '
        ' Determine how many element on the left
        Dim dZeroPosition As Double
        Dim iDistLeft As Int32
        dZeroPosition = Math.Abs(iMinValue) / (Math.Abs(iMinValue) + Math.Abs(iMaxValue))

        ' Fix truncates toward zero, so the offset is a whole number of pixels.
        iDistLeft = Fix(TrackBarC2FLevel.Width * dZeroPosition)

        TextBoxFLevel.Location = New Point(TrackBarC2FLevel.Location.X + iDistLeft - 8 * (iScreenDPI / 96), TextBoxFLevel.Location.Y)
        TextBoxFLevel2.Location = New Point(TrackBarC2FLevel.Location.X + iDistLeft - 8 * (iScreenDPI / 96), TextBoxFLevel2.Location.Y)

    End Sub


    ''' <summary>
    ''' Formats a track bar value as a signed decimal with at least one fractional digit, written
    ''' back through the ByRef property argument. With a divider of 10, a value of 25 gives "+2.5",
    ''' -60 gives "-6.0" and 0 gives "+0.0".
    ''' </summary>
    Private Sub ShowTextBoxValue(ByRef strTextBoxText As String, ByVal iValue As Int32, ByVal iDivider As Int32)
        ' The invariant culture guarantees a dot as the decimal separator, which the Contains
        ' check below relies on.
        strTextBoxText = Val(iValue / iDivider).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim()
        If Not strTextBoxText.Contains(".") Then
            strTextBoxText = strTextBoxText + ".0"
        End If
        If iValue >= 0 Then
            strTextBoxText = "+" + strTextBoxText
        End If

    End Sub


    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Commits every working field back to SpecWebSettings and then closes.
    ''' </summary>
    Private Sub ButtonReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReturn.Click

        SpecWebSettings.tmpSWNormOnly = tmpSWNormOnly
        SpecWebSettings.tmpSWChannelAdj = tmpSWChannelAdj
        SpecWebSettings.tmpSWMatchLevel = tmpSWMatchLevel
        SpecWebSettings.tmpSWPeakLevel = tmpSWPeakLevel
        SpecWebSettings.tmpSWC2FLevel = tmpSWC2FLevel
        SpecWebSettings.tmpSWLFE2FLevel = tmpSWLFE2FLevel
        SpecWebSettings.tmpSWR2FLevel = tmpSWR2FLevel

        Me.Close()
    End Sub

    ''' <summary>
    ''' The manual peak-level controls are enabled only when automatic peak matching is off.
    ''' </summary>
    Private Sub UpdatePeakLevelPanel()
        If RadioButtonAutoPeak.Checked Then
            TextBoxLabPeakLevel.Enabled = False
            TrackBarPeakLevel.Enabled = False
            TextBoxPeakLevel.Enabled = False
            LabelTemp14.Enabled = False
        Else
            TextBoxLabPeakLevel.Enabled = True
            TrackBarPeakLevel.Enabled = True
            TextBoxPeakLevel.Enabled = True
            LabelTemp14.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' The three channel-level rows and the front-level marker boxes are enabled together,
    ''' following the channel-adjust checkbox.
    ''' </summary>
    Private Sub UpdateChannelAdjPanel()

        If CheckBoxChannelAdj.Checked Then
            TextBoxLabC2FLevel.Enabled = True
            TrackBarC2FLevel.Enabled = True
            TextBoxC2FLevel.Enabled = True
            LabelTemp15.Enabled = True

            TextBoxLabLFE2FLevel.Enabled = True
            TrackBarLFE2FLevel.Enabled = True
            TextBoxLFE2FLevel.Enabled = True
            LabelTemp16.Enabled = True

            TextBoxLabR2FLevel.Enabled = True
            TrackBarR2FLevel.Enabled = True
            TextBoxR2FLevel.Enabled = True
            LabelTemp17.Enabled = True

            TextBoxFLevel.Enabled = True
            TextBoxFLevel2.Enabled = True
        Else
            TextBoxLabC2FLevel.Enabled = False
            TrackBarC2FLevel.Enabled = False
            TextBoxC2FLevel.Enabled = False
            LabelTemp15.Enabled = False

            TextBoxLabLFE2FLevel.Enabled = False
            TrackBarLFE2FLevel.Enabled = False
            TextBoxLFE2FLevel.Enabled = False
            LabelTemp16.Enabled = False

            TextBoxLabR2FLevel.Enabled = False
            TrackBarR2FLevel.Enabled = False
            TextBoxR2FLevel.Enabled = False
            LabelTemp17.Enabled = False

            TextBoxFLevel.Enabled = False
            TextBoxFLevel2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The normalise-only and channel-adjust checkboxes are kept as opposites. Each handler sets
    ''' the other box, and the equality guard stops that change from bouncing back.
    ''' </summary>
    Private Sub CheckBoxNormOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxNormOnly.CheckedChanged
        If tmpSWNormOnly <> CheckBoxNormOnly.Checked Then
            tmpSWNormOnly = CheckBoxNormOnly.Checked
            CheckBoxChannelAdj.Checked = Not tmpSWNormOnly
            If bHighlightChange Then
                SpecWebSettings.bExternalChanges = True
            End If
        End If
    End Sub

    Private Sub CheckBoxChannelAdj_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxChannelAdj.CheckedChanged
        If tmpSWChannelAdj <> CheckBoxChannelAdj.Checked Then
            tmpSWChannelAdj = CheckBoxChannelAdj.Checked
            CheckBoxNormOnly.Checked = Not tmpSWChannelAdj
            UpdateChannelAdjPanel()
            If bHighlightChange Then
                SpecWebSettings.bExternalChanges = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This fires both when the auto button becomes checked and when it is cleared, so selecting
    ''' either radio button updates tmpSWMatchLevel.
    ''' </summary>
    Private Sub RadioButtonAutoPeak_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAutoPeak.CheckedChanged
        tmpSWMatchLevel = RadioButtonAutoPeak.Checked
        UpdatePeakLevelPanel()
        If bHighlightChange Then
            SpecWebSettings.bExternalChanges = True
        End If
    End Sub

    Private Sub TrackBarPeakLevel_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarPeakLevel.ValueChanged
        tmpSWPeakLevel = TrackBarPeakLevel.Value
        ShowTextBoxValue(TextBoxPeakLevel.Text, tmpSWPeakLevel, 10)
        If bHighlightChange Then
            SpecWebSettings.bExternalChanges = True
        End If
    End Sub
    ''' <summary>
    ''' Values below -60 (-6.0) are pushed back to -60. Setting Value re-enters this handler, which
    ''' then stores and displays the clamped value.
    ''' </summary>
    Private Sub TrackBarC2FLevel_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarC2FLevel.ValueChanged
        tmpSWC2FLevel = TrackBarC2FLevel.Value
        If tmpSWC2FLevel < -60 Then
            TrackBarC2FLevel.Value = -60
        End If
        ShowTextBoxValue(TextBoxC2FLevel.Text, tmpSWC2FLevel, 10)
        If bHighlightChange Then
            SpecWebSettings.bExternalChanges = True
        End If
    End Sub

    ''' <summary>
    ''' The LFE level is capped at 0. Positive track bar positions snap back to zero through a
    ''' re-entered ValueChanged.
    ''' </summary>
    Private Sub TrackBarLFE2FLevel_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarLFE2FLevel.ValueChanged
        tmpSWLFE2FLevel = TrackBarLFE2FLevel.Value
        If tmpSWLFE2FLevel > 0 Then
            TrackBarLFE2FLevel.Value = 0
        End If
        ShowTextBoxValue(TextBoxLFE2FLevel.Text, tmpSWLFE2FLevel, 10)
        If bHighlightChange Then
            SpecWebSettings.bExternalChanges = True
        End If
    End Sub

    ''' <summary>
    ''' The R2F level is held between -90 and 30, shown as -9.0 to +3.0, by the same re-entrant
    ''' clamping.
    ''' </summary>
    Private Sub TrackBarR2FLevel_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarR2FLevel.ValueChanged
        tmpSWR2FLevel = TrackBarR2FLevel.Value
        If tmpSWR2FLevel > 30 Then
            TrackBarR2FLevel.Value = 30
        ElseIf tmpSWR2FLevel < -90 Then
            TrackBarR2FLevel.Value = -90
        End If
        ShowTextBoxValue(TextBoxR2FLevel.Text, tmpSWR2FLevel, 10)
        If bHighlightChange Then
            SpecWebSettings.bExternalChanges = True
        End If
    End Sub

End Class

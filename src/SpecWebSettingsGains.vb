''' <summary>
''' A dialog for editing six per-channel gain values owned by SpecWebSettings. On load it copies
''' SpecWebSettings' six gains into local fields and pushes them into the trackbars. Each trackbar
''' move updates its local field and redraws its text box as a signed tenth. The values are written
''' back to SpecWebSettings only by ButtonReturn; bHighlightChange stops the initial fill from
''' setting SpecWebSettings.bExternalChanges.
''' </summary>
Public Class SpecWebSettingsGains

    ''' <summary>
    ''' Working copies in trackbar units, which are shown divided by 10, so 35 is displayed as +3.5.
    ''' </summary>
    Dim tmpSWLFGain As Integer
    Dim tmpSWRFGain As Integer
    Dim tmpSWCGain As Integer
    Dim tmpSWLFEGain As Integer
    Dim tmpSWLSGain As Integer
    Dim tmpSWRSGain As Integer
    ''' <summary>
    ''' False only while Load fills the controls, so the ValueChanged events raised by that fill do
    ''' not count as user edits.
    ''' </summary>
    Dim bHighlightChange As Boolean

    ''' <summary>
    ''' Restores this form and its owner when glbWindowMinimized is set, then clears the global
    ''' flag.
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
    ''' Setting Value outside a trackbar's Minimum or Maximum throws. The explicit text updates
    ''' cover values equal to the trackbar's current value, where ValueChanged does not fire.
    ''' </summary>
    Private Sub UpdateForm()
        TrackBarLFGain.Value = tmpSWLFGain
        TrackBarRFGain.Value = tmpSWRFGain
        TrackBarCGain.Value = tmpSWCGain
        TrackBarLFEGain.Value = tmpSWLFEGain
        TrackBarLSGain.Value = tmpSWLSGain
        TrackBarRSGain.Value = tmpSWRSGain
        ' Text is a property passed ByRef, so VB writes the formatted string back into the text
        ' box after the call.
        ShowTextBoxValue(TextBoxLFGain.Text, tmpSWLFGain, 10)
        ShowTextBoxValue(TextBoxRFGain.Text, tmpSWRFGain, 10)
        ShowTextBoxValue(TextBoxCGain.Text, tmpSWCGain, 10)
        ShowTextBoxValue(TextBoxLFEGain.Text, tmpSWLFEGain, 10)
        ShowTextBoxValue(TextBoxLSGain.Text, tmpSWLSGain, 10)
        ShowTextBoxValue(TextBoxRSGain.Text, tmpSWRSGain, 10)
    End Sub

    Private Sub SpecWebSettings_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim ParentPositionLeft As Double
        Dim ParentPositionTop As Double

        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        If Not Me.Owner Is Nothing Then
            ' Centres over the owner, e.g. owner X 100, width 800 and dialog width 400 give 100 +
            ' 400 - 200 = 300.
            ParentPositionLeft = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            ParentPositionTop = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            ParentPositionLeft = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            ParentPositionTop = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        End If

        ' The computed position goes through AdjustPositionOnScreen before CInt rounds it into
        ' Location.
        AdjustPositionOnScreen(ParentPositionLeft, ParentPositionTop)
        Me.Location = New System.Drawing.Point(CInt(ParentPositionLeft), CInt(ParentPositionTop))

        tmpSWLFGain = SpecWebSettings.tmpSWLFGain
        tmpSWRFGain = SpecWebSettings.tmpSWRFGain
        tmpSWCGain = SpecWebSettings.tmpSWCGain
        tmpSWLFEGain = SpecWebSettings.tmpSWLFEGain
        tmpSWLSGain = SpecWebSettings.tmpSWLSGain
        tmpSWRSGain = SpecWebSettings.tmpSWRSGain
        ' Suppresses change flagging during the programmatic fill below.
        bHighlightChange = False

        UpdateForm()

        ' From here on, every trackbar change counts as an external change.
        bHighlightChange = True

    End Sub

    Private Sub ShowTextBoxValue(ByRef strTextBoxText As String, iValue As Integer, iDivider As Integer)
        ' InvariantCulture guarantees a "." separator, which the next check relies on, e.g. 20
        ' gives "2", then "2.0", then "+2.0"; -35 gives "-3.5"; 0 gives "+0.0".
        strTextBoxText = Val(iValue / iDivider).ToString(System.Globalization.CultureInfo.InvariantCulture).Trim
        If Not strTextBoxText.Contains(".") Then strTextBoxText = strTextBoxText & ".0"
        If iValue >= 0 Then strTextBoxText = "+" & strTextBoxText
    End Sub

    Private Sub TrackBarLFGain_ValueChanged(sender As Object, e As EventArgs) Handles TrackBarLFGain.ValueChanged
        tmpSWLFGain = TrackBarLFGain.Value
        ShowTextBoxValue(TextBoxLFGain.Text, tmpSWLFGain, 10)
        ' Only marks SpecWebSettings as changed; the value itself is not copied until
        ' ButtonReturn.
        If bHighlightChange = True Then SpecWebSettings.bExternalChanges = True
    End Sub

    Private Sub TrackBarRFGain_ValueChanged(sender As Object, e As EventArgs) Handles TrackBarRFGain.ValueChanged
        tmpSWRFGain = TrackBarRFGain.Value
        ShowTextBoxValue(TextBoxRFGain.Text, tmpSWRFGain, 10)
        If bHighlightChange = True Then SpecWebSettings.bExternalChanges = True
    End Sub

    Private Sub TrackBarCGain_ValueChanged(sender As Object, e As EventArgs) Handles TrackBarCGain.ValueChanged
        tmpSWCGain = TrackBarCGain.Value
        ShowTextBoxValue(TextBoxCGain.Text, tmpSWCGain, 10)
        If bHighlightChange = True Then SpecWebSettings.bExternalChanges = True
    End Sub

    Private Sub TrackBarLFEGain_ValueChanged(sender As Object, e As EventArgs) Handles TrackBarLFEGain.ValueChanged
        tmpSWLFEGain = TrackBarLFEGain.Value
        ShowTextBoxValue(TextBoxLFEGain.Text, tmpSWLFEGain, 10)
        If bHighlightChange = True Then SpecWebSettings.bExternalChanges = True
    End Sub

    Private Sub TrackBarLSGain_ValueChanged(sender As Object, e As EventArgs) Handles TrackBarLSGain.ValueChanged
        tmpSWLSGain = TrackBarLSGain.Value
        ShowTextBoxValue(TextBoxLSGain.Text, tmpSWLSGain, 10)
        If bHighlightChange = True Then SpecWebSettings.bExternalChanges = True
    End Sub

    Private Sub TrackBarRSGain_ValueChanged(sender As Object, e As EventArgs) Handles TrackBarRSGain.ValueChanged
        tmpSWRSGain = TrackBarRSGain.Value
        ShowTextBoxValue(TextBoxRSGain.Text, tmpSWRSGain, 10)
        If bHighlightChange = True Then SpecWebSettings.bExternalChanges = True
    End Sub

    ''' <summary>
    ''' Closes without copying gains back, though bExternalChanges may already have been set by
    ''' trackbar moves.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub ButtonReturn_Click(sender As Object, e As EventArgs) Handles ButtonReturn.Click
        ' Commits all six local gains to SpecWebSettings before closing.
        SpecWebSettings.tmpSWLFGain = tmpSWLFGain
        SpecWebSettings.tmpSWRFGain = tmpSWRFGain
        SpecWebSettings.tmpSWCGain = tmpSWCGain
        SpecWebSettings.tmpSWLFEGain = tmpSWLFEGain
        SpecWebSettings.tmpSWLSGain = tmpSWLSGain
        SpecWebSettings.tmpSWRSGain = tmpSWRSGain
        Me.Close()
    End Sub

End Class

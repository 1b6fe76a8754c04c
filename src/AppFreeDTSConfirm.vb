Public Class AppFreeDTSConfirm

    Private Sub StatusMessage_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Close the form
        Me.Close()
    End Sub

    Private Sub FreeDTSConfirm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont

        'Calculate position of form in relationship to parent
        Dim LeftPos As Double
        Dim TopPos As Double

        ' Set the Location property so that the form is centered 
        If Not Me.Owner Is Nothing Then
            ' Center relative to the parent form.
            LeftPos = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            TopPos = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        Else
            ' Center relative to the desktop.
            LeftPos = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            TopPos = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        'Set position of form
        AdjustPositionOnScreen(LeftPos, TopPos)
        Me.Location = New System.Drawing.Point(CInt(LeftPos), CInt(TopPos))

        'Set disclaimer variable to false
        AppSettingsFreeDTS.ConfirmUsage = False
        'Set checkbox properties
        CheckBoxConfirm.Checked = False
        'Disable OK-button
        ButtonOK.Enabled = False
    End Sub

    Private Sub CheckBoxConfirm_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxConfirm.CheckedChanged
        'Enable OK-button when checkbox is checked and OK button was disabled
        If CheckBoxConfirm.Checked Then
            ButtonOK.Enabled = True
        Else
            ButtonOK.Enabled = False
        End If
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        'Set global variable so we know the disclaimer has been accepted
        AppSettingsFreeDTS.ConfirmUsage = True
        'Close the form
        Me.Close()
    End Sub
End Class

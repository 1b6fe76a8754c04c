Public Class InstallationMessage

    ' Clicking on the OK button, or clicking on the Close Box button, closes the form.
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub LinkAviSynth_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkAviSynth.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())  ' Download the missing software
    End Sub

    Private Sub InstallationMessage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim formX As Double
        Dim formY As Double
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont ' Use the same font as the MessageBox.

        If Me.Owner IsNot Nothing Then
            formX = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            formY = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        Else  ' The main form is not shown yet, center over the screen.
            formX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            formY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If

        AdjustPositionOnScreen(formX, formY) ' Make sure none of the form is off the edge of the screen.
        Me.Location = New Point(CInt(formX), CInt(formY))
    End Sub

End Class

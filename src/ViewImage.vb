Public Class ViewImage

    Private Sub ViewImage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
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
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click, PictureBox1.Click
        Me.Close()
    End Sub

End Class

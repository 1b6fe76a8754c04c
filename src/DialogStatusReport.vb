''' <summary>
''' A plain OK dialog whose only logic is placement. On load it takes the message-box font and
''' centres itself over its owner, or over the primary screen's working area when it has none, then
''' passes the position through AdjustPositionOnScreen.
''' </summary>
Public Class DialogStatusReport

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub DialogStatusReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont
        Dim dblX As Double
        Dim dblY As Double

        If Me.Owner IsNot Nothing Then
            dblX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            dblY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            dblX = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width / 2 - (Me.Width / 2)
            dblY = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height / 2 - (Me.Height / 2)
        End If

        AdjustPositionOnScreen(dblX, dblY)
        ' CInt rounds to the nearest integer, sending halves to the even number.
        Me.Location = New Point(CInt(dblX), CInt(dblY))
    End Sub

End Class

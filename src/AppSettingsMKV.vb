''' <summary>
''' Edits the MKV chapter format and command line strings held in AppSettings.tmpMKVChapterFormat
''' and tmpMKVCmdLine. Load centres the dialog on its owner or the primary screen and copies both
''' values into the text boxes. Each TextChanged handler then writes every keystroke straight back
''' to its field, so there is no separate save step and Cancel does not undo edits.
''' </summary>
Public Class AppSettingsMKV

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub AppSettingsMKV_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        Dim dblFormPositionX As Double
        Dim dblFormPositionY As Double

        If Me.Owner IsNot Nothing Then
            dblFormPositionX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            dblFormPositionY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            dblFormPositionX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            dblFormPositionY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AdjustPositionOnScreen(dblFormPositionX, dblFormPositionY)
        Me.Location = New System.Drawing.Point(CInt(dblFormPositionX), CInt(dblFormPositionY))

        ' These assignments raise TextChanged when the text changes; the handlers then write the
        ' same values back, leaving the fields unchanged.
        Me.TextBoxChapterFormat.Text = AppSettings.tmpMKVChapterFormat
        Me.TextBoxCmdLine.Text = AppSettings.tmpMKVCmdLine
    End Sub

    Private Sub TextBoxChapterFormat_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxChapterFormat.TextChanged
        AppSettings.tmpMKVChapterFormat = Me.TextBoxChapterFormat.Text
    End Sub

    Private Sub TextBoxCmdLine_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxCmdLine.TextChanged
        AppSettings.tmpMKVCmdLine = Me.TextBoxCmdLine.Text
    End Sub
End Class

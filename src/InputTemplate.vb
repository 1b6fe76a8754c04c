''' <summary>
''' Edits one template line of the form text | size% | colour, exchanged with the caller through
''' AudioMuxer.glbReturnString. Load splits the incoming line into the text box, the size control
''' and the colour checkbox, and OK writes the rebuilt line back. The default colour arrives in
''' AudioMuxer.glbArgumentString and is kept in strColor, which the colour picker replaces and
''' ShowColor paints as a swatch on ButtonColor. Cancel leaves glbReturnString as it was on entry.
''' </summary>
Public Class InputTemplate

    ''' <summary>
    ''' Current colour, in the string form that the AudioMuxer colour helpers accept. It starts as
    ''' the default colour.
    ''' </summary>
    Private strColor As String

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'Template line: text [| size% [| #RRGGBB]]
        AudioMuxer.glbReturnString = TextBoxText.Text.Replace("|", "").Trim
        ' The colour is the third field, so the size is written whenever a colour is, even at 100.
        ' For example, size 120 without colour gives "Title | 120%", and size 100 with colour
        ' gives "Title | 100% | " followed by strColor.
        If NumericUpDownSize.Value <> 100 Or CheckBoxColor.Checked Then
            AudioMuxer.glbReturnString = AudioMuxer.glbReturnString & " | " & CStr(NumericUpDownSize.Value) & "%"
        End If
        If CheckBoxColor.Checked Then
            AudioMuxer.glbReturnString = AudioMuxer.glbReturnString & " | " & strColor
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub InputTemplate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        Dim dblFormPositionX As Double
        Dim dblFormPositionY As Double
        Dim lineparts() As String
        Dim pctSize As Double

        If Me.Owner IsNot Nothing Then
            dblFormPositionX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            dblFormPositionY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            dblFormPositionX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            dblFormPositionY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AdjustPositionOnScreen(dblFormPositionX, dblFormPositionY)
        Me.Location = New System.Drawing.Point(CInt(dblFormPositionX), CInt(dblFormPositionY))

        'Split the current line (empty when a line is added); the text colour is the default colour
        lineparts = Split(AudioMuxer.glbReturnString, "|")
        strColor = AudioMuxer.glbArgumentString
        TextBoxText.Text = lineparts(0).Trim
        If UBound(lineparts) > 0 Then
            ' Accepts "120%" or " 120 ". An unparsable size keeps the control's current value, and
            ' out-of-range values are clamped to 1–999, so 0 becomes 1.
            If Double.TryParse(lineparts(1).Trim.Replace("%", ""), pctSize) Then
                NumericUpDownSize.Value = CDec(Math.Max(1, Math.Min(999, pctSize)))
            End If
            If UBound(lineparts) = 2 Then
                ' A colour field of "default" keeps the default colour and leaves the checkbox
                ' unticked.
                If lineparts(2).Trim <> "default" Then
                    strColor = lineparts(2).Trim
                    CheckBoxColor.Checked = True
                End If
            End If
        End If
        ShowColor()
    End Sub

    Private Sub ShowColor()
        ' Paints a 20×20 swatch of strColor that becomes the button's image.
        Dim b As New Bitmap(20, 20, Imaging.PixelFormat.Format24bppRgb)
        Dim g As Graphics = Graphics.FromImage(b)
        g.FillRectangle(My.Forms.AudioMuxer.ConvertToBrush(strColor), New Rectangle(0, 0, 20, 20))
        ButtonColor.Image = b
        ButtonColor.Enabled = CheckBoxColor.Checked
    End Sub

    Private Sub ComboBoxTags_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxTags.SelectionChangeCommitted
        'Insert the chosen tag at the cursor position
        TextBoxText.SelectedText = CStr(ComboBoxTags.SelectedItem)
        TextBoxText.Focus()
    End Sub

    Private Sub CheckBoxColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxColor.CheckedChanged
        ButtonColor.Enabled = CheckBoxColor.Checked
    End Sub

    Private Sub ButtonColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonColor.Click
        With ColorPicker
            ' The current colour is offered as the first custom colour and is also preselected.
            .CustomColors = {My.Forms.AudioMuxer.ToRGB(strColor)}
            .Color = My.Forms.AudioMuxer.ConvertToColor(strColor)
            .AllowFullOpen = True
            .AnyColor = True
            .SolidColorOnly = False

            If .ShowDialog = DialogResult.OK Then
                strColor = My.Forms.AudioMuxer.ToHexColor(.Color)
                ShowColor()
            End If
        End With
    End Sub
End Class

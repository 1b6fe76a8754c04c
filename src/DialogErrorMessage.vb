Imports System.Windows.Forms

Public Class DialogErrorMessage

    ' Clicking on the OK button, or clicking on the Close Box button, closes the form.
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.OK ' Set to OK, closing the form.
        Me.Close() ' Does the whole enchilada.
    End Sub

    Private Sub TextBoxError_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles TextBoxError.LinkClicked
        System.Diagnostics.Process.Start(e.LinkText.ToString)  ' Launch the File Explorer/Window open at the specified folder/file.
    End Sub

    Private Sub DialogErrorMessage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim formX As Double
        Dim formY As Double
        Dim stringLength As Integer
        Dim stringStart As Integer
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont ' Use the same font as the MessageBox.

        If Me.Owner IsNot Nothing Then
            formX = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2 ' Center over our "owner", which in this case should be our main form.
            formY = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2  ' Center over our "owner", which in this case should be our main form.
        Else  ' If for some odd reason there's no parent form, center over the screen.
            formX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2  ' Center the form horizontally on the screen.
            formY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2  ' Center the form vertically on the screen.
        End If

        AdjustPositionOnScreen(formX, formY) ' Make sure none of the form is off the edge of the screen.
        Me.Location = New Point(formX, formY)

        stringStart = TextBoxError.Find("<") ' Look for a "<"...
        Do Until stringStart = -1 ' If it found any...
            stringLength = TextBoxError.Find(">", stringStart, RichTextBoxFinds.None) - stringStart + 1 ' Figure out the length the string starting with whatever it found 
            If stringLength < 1 Then stringLength = TextBoxError.TextLength - stringStart ' No closing ">", so run to the end of the text.
            TextBoxError.SelectionStart = stringStart '  Back it up to the beginning of the "<".
            TextBoxError.SelectionLength = stringLength ' Select the extent of the string being applied with the color attribute; starts with a "<" add some letters and ends with a ">".
            TextBoxError.SelectionColor = Color.DarkBlue ' Set the foreground color.
            stringStart = TextBoxError.Find("<", stringStart + 1, RichTextBoxFinds.None) ' Look for the next "<"...
        Loop
    End Sub

End Class

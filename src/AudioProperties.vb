''' <summary>
''' Dialog that edits the tags of the file node chosen in AudioMuxer.AudioList by
''' glbTopNodeSelected, or of chapter glbNodeSelected beneath its Nodes(1) when glbLevelSelected is
''' 2. On load, the " | "-separated file line is split into strFields and fields 1–7 are mapped in
''' order onto TagBoxes; each box past the line's last field is disabled. The window is centred on
''' the owner or the screen and then clamped. OK strips "|" from each value and writes back only
''' existing indices, so the field count never changes. It sets glbChangesMade only when a line's
''' text actually differs. A chapter duration that fails the hh:mm:ss.fff pattern blocks saving.
''' </summary>
Public Class AudioProperties

    Private xFileNode As TreeNode
    Private strFields() As String
    Private TagBoxes() As TextBox

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub AudioProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont

        Dim iX, iY As Double
        Dim i As Integer
        Dim strChapter() As String

        If Me.Owner IsNot Nothing Then
            iX = Owner.Location.X + Owner.Width / 2 - Me.Width / 2
            iY = Owner.Location.Y + Owner.Height / 2 - Me.Height / 2
        Else
            iX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            iY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If

        AudioMuxer.AdjustPositionOnScreen(iX, iY)

        Me.Location = New Point(CInt(iX), CInt(iY))

        ' File line: duration | artist | album | date | genre | comment [| title | track]
        xFileNode = AudioMuxer.AudioList.Nodes(glbTopNodeSelected)
        strFields = Split(xFileNode.Nodes(1).Text, " | ")
        TagBoxes = New TextBox() {TextBoxArtist, TextBoxAlbum, TextBoxDate, TextBoxGenre, TextBoxComment, TextBoxTitle, TextBoxTrack}
        LabelFile.Text = xFileNode.Text
        TextBoxDuration.Text = strFields(0)
        For i = 1 To 7
            If i <= UBound(strFields) Then
                TagBoxes(i - 1).Text = strFields(i)
            Else
                TagBoxes(i - 1).Enabled = False
            End If
        Next

        ' Chapter line: duration | title | track [| track artist]
        If glbLevelSelected = 2 Then
            strChapter = Split(xFileNode.Nodes(1).Nodes(glbNodeSelected).Text, " | ")
            LabelFile.Text = "Chapter " & Format(glbNodeSelected + 1, "0#") & " of " & xFileNode.Text
            TextBoxDuration.ReadOnly = False
            TextBoxDuration.Text = strChapter(0)
            TextBoxTitle.Enabled = True
            TextBoxTitle.Text = strChapter(1)
            TextBoxTrack.Enabled = True
            TextBoxTrack.Text = strChapter(2)
            If UBound(strChapter) >= 3 Then TextBoxTrackArtist.Text = strChapter(3)
        Else
            TextBoxTrackArtist.Enabled = False
        End If
    End Sub

    Private Function CleanText(ByVal strText As String) As String
        ' "|" separates the fields of a line
        Return strText.Replace("|", "").Trim
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim i As Integer
        Dim strText As String
        Dim xNode As TreeNode

        If glbLevelSelected = 2 Then
            If Not System.Text.RegularExpressions.Regex.IsMatch(TextBoxDuration.Text.Trim, "^[0-9]{2}:[0-9]{2}:[0-9]{2}.[0-9]{3}$") Then
                MsgBox("Please enter the chapter duration in the format ""hh:mm:ss.fff"".", MsgBoxStyle.Exclamation, "Error Message")
                TextBoxDuration.Focus()
                Exit Sub
            End If
            xNode = xFileNode.Nodes(1).Nodes(glbNodeSelected)
            strText = TextBoxDuration.Text.Trim & " | " & CleanText(TextBoxTitle.Text) & " | " & CleanText(TextBoxTrack.Text)
            If CleanText(TextBoxTrackArtist.Text) <> "" Then strText = strText & " | " & CleanText(TextBoxTrackArtist.Text)
            If xNode.Text <> strText Then
                xNode.Text = strText
                glbChangesMade = True
            End If
        End If

        ' Title and track of the file line are only edited when it has no chapters
        For i = 1 To UBound(strFields)
            If i <= 5 Or (i <= 7 And glbLevelSelected <> 2) Then
                strFields(i) = CleanText(TagBoxes(i - 1).Text)
            End If
        Next
        strText = Join(strFields, " | ")
        If xFileNode.Nodes(1).Text <> strText Then
            xFileNode.Nodes(1).Text = strText
            glbChangesMade = True
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class

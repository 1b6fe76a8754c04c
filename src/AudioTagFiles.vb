''' <summary>
''' Dialog that shows and edits the album tags held in the shared glbTag variables. Load copies them
''' into text boxes and turns each CRLF line of glbTagTracks into a grid row numbered 01, 02 and so
''' on, skipping a trailing empty line. It defaults the track digits to "2" and proposes a CUE name
''' from the album, or "CueFile", with invalid filename characters removed. Apply strips "|" and
''' quotes and rebuilds glbTagTracks as "title | artist" lines, adding the artist part only when it
''' is filled. It sets glbTagCUEFile under glbArgumentString only when the CUE box is ticked and
''' named, then clears glbCancel.
''' </summary>
Public Class AudioTagFiles

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub AudioTagFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont

        Dim iX, iY As Double
        Dim i As Integer
        Dim strTracks(), strTrack() As String
        Dim strName As String

        If Me.Owner IsNot Nothing Then
            iX = Owner.Location.X + Owner.Width / 2 - Me.Width / 2
            iY = Owner.Location.Y + Owner.Height / 2 - Me.Height / 2
        Else
            iX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            iY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If

        AudioMuxer.AdjustPositionOnScreen(iX, iY)

        Me.Location = New Point(CInt(iX), CInt(iY))

        ' Closing the form without Apply cancels the tagging and writes no CUE file
        glbCancel = True
        glbTagCUEFile = ""
        If glbTagTrackDigits = "" Then glbTagTrackDigits = "2"

        TextBoxArtist.Text = glbTagArtist
        TextBoxAlbum.Text = glbTagAlbum
        TextBoxDate.Text = glbTagDate
        TextBoxGenre.Text = glbTagGenre
        TextBoxComment.Text = glbTagComment
        TextBoxCover.Text = glbTagCoverFile

        ' One line per track: title [| track artist]
        strTracks = Split(glbTagTracks, vbCrLf)
        For i = 0 To UBound(strTracks)
            If i < UBound(strTracks) Or strTracks(i) <> "" Then
                strTrack = Split(strTracks(i), "|")
                If UBound(strTrack) >= 1 Then
                    DataGridViewTracks.Rows.Add(strTrack(0).Trim, strTrack(1).Trim)
                Else
                    DataGridViewTracks.Rows.Add(strTrack(0).Trim, "")
                End If
                DataGridViewTracks.Rows(DataGridViewTracks.Rows.Count - 1).HeaderCell.Value = Format(i + 1, "0#")
            End If
        Next

        ComboBoxDigits.SelectedItem = glbTagTrackDigits
        CheckBoxTrackTotal.Checked = glbTagTrackTotal

        ' CUE file written in the output folder (glbArgumentString)
        If glbTagAlbum <> "" Then strName = glbTagAlbum Else strName = "CueFile"
        For Each c As Char In IO.Path.GetInvalidFileNameChars
            strName = strName.Replace(c, "")
        Next
        TextBoxCUE.Text = strName & ".cue"
        CheckBoxCUE.Checked = False
        TextBoxCUE.Enabled = False
    End Sub

    Private Function CleanTag(ByVal strTag As String) As String
        ' "|" separates the fields and quotes enclose the CUE values
        Return strTag.Replace("|", "").Replace("""", "").Trim
    End Function

    Private Sub ButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonApply.Click
        Dim i As Integer
        Dim strTrack As String

        DataGridViewTracks.EndEdit()

        glbTagArtist = CleanTag(TextBoxArtist.Text)
        glbTagAlbum = CleanTag(TextBoxAlbum.Text)
        glbTagDate = CleanTag(TextBoxDate.Text)
        glbTagGenre = CleanTag(TextBoxGenre.Text)
        glbTagComment = CleanTag(TextBoxComment.Text)
        glbTagCoverFile = TextBoxCover.Text.Trim

        glbTagTracks = ""
        For i = 0 To DataGridViewTracks.Rows.Count - 1
            strTrack = CleanTag(CStr(DataGridViewTracks.Rows(i).Cells(0).Value & ""))
            If CleanTag(CStr(DataGridViewTracks.Rows(i).Cells(1).Value & "")) <> "" Then
                strTrack = strTrack & " | " & CleanTag(CStr(DataGridViewTracks.Rows(i).Cells(1).Value & ""))
            End If
            If i <> 0 Then glbTagTracks = glbTagTracks & vbCrLf
            glbTagTracks = glbTagTracks & strTrack
        Next

        glbTagTrackDigits = CStr(ComboBoxDigits.SelectedItem)
        glbTagTrackTotal = CheckBoxTrackTotal.Checked

        If CheckBoxCUE.Checked And TextBoxCUE.Text.Trim <> "" Then
            glbTagCUEFile = glbArgumentString & "\" & TextBoxCUE.Text.Trim
        Else
            glbTagCUEFile = ""
        End If

        glbCancel = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonCover_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCover.Click
        With OpenFileDialog
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "Image Files (*.jpg, *.png, *.bmp)|*.jpg;*.jpeg;*.png;*.bmp"
            .Multiselect = False
            .InitialDirectory = glbArgumentString
            .Title = "Select the Cover Image"
            .FileName = ""
            If .ShowDialog = DialogResult.OK Then
                TextBoxCover.Text = .FileName
            End If
        End With
    End Sub

    Private Sub CheckBoxCUE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxCUE.CheckedChanged
        TextBoxCUE.Enabled = CheckBoxCUE.Checked
    End Sub

End Class

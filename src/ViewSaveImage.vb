''' <summary>
''' Shows an image in PictureBox1 and offers to save it as a JPEG file. On load, the form is
''' centered over its owner, or over the primary screen's working area when it has no owner, and
''' AdjustPositionOnScreen may correct that spot before the location is set. Clicking OK or the
''' picture closes the form.
''' </summary>
Public Class ViewSaveImage

    Private Sub ViewSaveImage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = SystemFonts.MessageBoxFont

        'Calculate position of form in relationship to parent
        Dim LeftPos As Double
        Dim TopPos As Double

        ' Set the Location property so that the form is centered 
        If Not Me.Owner Is Nothing Then
            ' Center relative to the parent form.
            LeftPos = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            ' Example: with the owner at Y=100 and 600 high, and this form 200 high, TopPos = 100
            ' + 300 - 100 = 300, so both middles line up.
            TopPos = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        Else
            ' Center relative to the desktop.
            LeftPos = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            ' Only the working area's size is used here, not its origin.
            TopPos = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        'Set position of form
        AdjustPositionOnScreen(LeftPos, TopPos)
        Me.Location = New System.Drawing.Point(CInt(LeftPos), CInt(TopPos))
    End Sub

    ''' <summary>
    ''' The picture itself also acts as a close button.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click, PictureBox1.Click
        Me.Close()
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        ' There is one encoder parameter slot, and it is filled only after the dialog is
        ' confirmed.
        Dim mParams As New Imaging.EncoderParameters(1)

        With SaveFileDialog
            .AutoUpgradeEnabled = True
            .DefaultExt = ".jpg"
            .FileName = "AudioMuxer.jpg"
            .InitialDirectory = System.Environment.CurrentDirectory
            .Filter = "Jpeg File (*.jpg)|*.jpg"
            .AddExtension = True
            .OverwritePrompt = True
            .Title = "Save the Image As a Jpeg File"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Quality 90 is passed as a Long (90L).
                mParams.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, 90L)
                Try
                    ' A failed save is shown in a message box, and the form stays open.
                    PictureBox1.Image.Save(.FileName, jpegCodec, mParams)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Message")
                End Try
            End If
        End With
    End Sub

End Class

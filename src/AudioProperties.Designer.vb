<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelFile = New System.Windows.Forms.Label()
        Me.LabelDuration = New System.Windows.Forms.Label()
        Me.TextBoxDuration = New System.Windows.Forms.TextBox()
        Me.LabelArtist = New System.Windows.Forms.Label()
        Me.TextBoxArtist = New System.Windows.Forms.TextBox()
        Me.LabelAlbum = New System.Windows.Forms.Label()
        Me.TextBoxAlbum = New System.Windows.Forms.TextBox()
        Me.LabelDate = New System.Windows.Forms.Label()
        Me.TextBoxDate = New System.Windows.Forms.TextBox()
        Me.LabelGenre = New System.Windows.Forms.Label()
        Me.TextBoxGenre = New System.Windows.Forms.TextBox()
        Me.LabelComment = New System.Windows.Forms.Label()
        Me.TextBoxComment = New System.Windows.Forms.TextBox()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.TextBoxTitle = New System.Windows.Forms.TextBox()
        Me.LabelTrack = New System.Windows.Forms.Label()
        Me.TextBoxTrack = New System.Windows.Forms.TextBox()
        Me.LabelTrackArtist = New System.Windows.Forms.Label()
        Me.TextBoxTrackArtist = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelFile
        '
        Me.LabelFile.AutoEllipsis = True
        Me.LabelFile.Location = New System.Drawing.Point(12, 9)
        Me.LabelFile.Name = "LabelFile"
        Me.LabelFile.Size = New System.Drawing.Size(486, 20)
        Me.LabelFile.TabIndex = 0
        '
        'LabelDuration
        '
        Me.LabelDuration.AutoSize = True
        Me.LabelDuration.Location = New System.Drawing.Point(12, 39)
        Me.LabelDuration.Name = "LabelDuration"
        Me.LabelDuration.TabIndex = 1
        Me.LabelDuration.Text = "Duration:"
        '
        'TextBoxDuration
        '
        Me.TextBoxDuration.Location = New System.Drawing.Point(100, 36)
        Me.TextBoxDuration.Name = "TextBoxDuration"
        Me.TextBoxDuration.ReadOnly = True
        Me.TextBoxDuration.Size = New System.Drawing.Size(398, 20)
        Me.TextBoxDuration.TabIndex = 2
        '
        'LabelArtist
        '
        Me.LabelArtist.AutoSize = True
        Me.LabelArtist.Location = New System.Drawing.Point(12, 66)
        Me.LabelArtist.Name = "LabelArtist"
        Me.LabelArtist.TabIndex = 3
        Me.LabelArtist.Text = "Artist:"
        '
        'TextBoxArtist
        '
        Me.TextBoxArtist.Location = New System.Drawing.Point(100, 63)
        Me.TextBoxArtist.Name = "TextBoxArtist"
        Me.TextBoxArtist.Size = New System.Drawing.Size(398, 20)
        Me.TextBoxArtist.TabIndex = 4
        '
        'LabelAlbum
        '
        Me.LabelAlbum.AutoSize = True
        Me.LabelAlbum.Location = New System.Drawing.Point(12, 93)
        Me.LabelAlbum.Name = "LabelAlbum"
        Me.LabelAlbum.TabIndex = 5
        Me.LabelAlbum.Text = "Album:"
        '
        'TextBoxAlbum
        '
        Me.TextBoxAlbum.Location = New System.Drawing.Point(100, 90)
        Me.TextBoxAlbum.Name = "TextBoxAlbum"
        Me.TextBoxAlbum.Size = New System.Drawing.Size(398, 20)
        Me.TextBoxAlbum.TabIndex = 6
        '
        'LabelDate
        '
        Me.LabelDate.AutoSize = True
        Me.LabelDate.Location = New System.Drawing.Point(12, 120)
        Me.LabelDate.Name = "LabelDate"
        Me.LabelDate.TabIndex = 7
        Me.LabelDate.Text = "Date:"
        '
        'TextBoxDate
        '
        Me.TextBoxDate.Location = New System.Drawing.Point(100, 117)
        Me.TextBoxDate.Name = "TextBoxDate"
        Me.TextBoxDate.Size = New System.Drawing.Size(398, 20)
        Me.TextBoxDate.TabIndex = 8
        '
        'LabelGenre
        '
        Me.LabelGenre.AutoSize = True
        Me.LabelGenre.Location = New System.Drawing.Point(12, 147)
        Me.LabelGenre.Name = "LabelGenre"
        Me.LabelGenre.TabIndex = 9
        Me.LabelGenre.Text = "Genre:"
        '
        'TextBoxGenre
        '
        Me.TextBoxGenre.Location = New System.Drawing.Point(100, 144)
        Me.TextBoxGenre.Name = "TextBoxGenre"
        Me.TextBoxGenre.Size = New System.Drawing.Size(398, 20)
        Me.TextBoxGenre.TabIndex = 10
        '
        'LabelComment
        '
        Me.LabelComment.AutoSize = True
        Me.LabelComment.Location = New System.Drawing.Point(12, 174)
        Me.LabelComment.Name = "LabelComment"
        Me.LabelComment.TabIndex = 11
        Me.LabelComment.Text = "Comment:"
        '
        'TextBoxComment
        '
        Me.TextBoxComment.Location = New System.Drawing.Point(100, 171)
        Me.TextBoxComment.Name = "TextBoxComment"
        Me.TextBoxComment.Size = New System.Drawing.Size(398, 20)
        Me.TextBoxComment.TabIndex = 12
        '
        'LabelTitle
        '
        Me.LabelTitle.AutoSize = True
        Me.LabelTitle.Location = New System.Drawing.Point(12, 201)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.TabIndex = 13
        Me.LabelTitle.Text = "Title:"
        '
        'TextBoxTitle
        '
        Me.TextBoxTitle.Location = New System.Drawing.Point(100, 198)
        Me.TextBoxTitle.Name = "TextBoxTitle"
        Me.TextBoxTitle.Size = New System.Drawing.Size(398, 20)
        Me.TextBoxTitle.TabIndex = 14
        '
        'LabelTrack
        '
        Me.LabelTrack.AutoSize = True
        Me.LabelTrack.Location = New System.Drawing.Point(12, 228)
        Me.LabelTrack.Name = "LabelTrack"
        Me.LabelTrack.TabIndex = 15
        Me.LabelTrack.Text = "Track:"
        '
        'TextBoxTrack
        '
        Me.TextBoxTrack.Location = New System.Drawing.Point(100, 225)
        Me.TextBoxTrack.Name = "TextBoxTrack"
        Me.TextBoxTrack.Size = New System.Drawing.Size(398, 20)
        Me.TextBoxTrack.TabIndex = 16
        '
        'LabelTrackArtist
        '
        Me.LabelTrackArtist.AutoSize = True
        Me.LabelTrackArtist.Location = New System.Drawing.Point(12, 255)
        Me.LabelTrackArtist.Name = "LabelTrackArtist"
        Me.LabelTrackArtist.TabIndex = 17
        Me.LabelTrackArtist.Text = "Track Artist:"
        '
        'TextBoxTrackArtist
        '
        Me.TextBoxTrackArtist.Location = New System.Drawing.Point(100, 252)
        Me.TextBoxTrackArtist.Name = "TextBoxTrackArtist"
        Me.TextBoxTrackArtist.Size = New System.Drawing.Size(398, 20)
        Me.TextBoxTrackArtist.TabIndex = 18
        '
        'OK_Button
        '
        Me.OK_Button.AutoSize = True
        Me.OK_Button.Location = New System.Drawing.Point(360, 285)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 19
        Me.OK_Button.Text = "Apply"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(431, 285)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 20
        Me.Cancel_Button.Text = "Return"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'AudioProperties
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(509, 321)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.TextBoxTrackArtist)
        Me.Controls.Add(Me.LabelTrackArtist)
        Me.Controls.Add(Me.TextBoxTrack)
        Me.Controls.Add(Me.LabelTrack)
        Me.Controls.Add(Me.TextBoxTitle)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.TextBoxComment)
        Me.Controls.Add(Me.LabelComment)
        Me.Controls.Add(Me.TextBoxGenre)
        Me.Controls.Add(Me.LabelGenre)
        Me.Controls.Add(Me.TextBoxDate)
        Me.Controls.Add(Me.LabelDate)
        Me.Controls.Add(Me.TextBoxAlbum)
        Me.Controls.Add(Me.LabelAlbum)
        Me.Controls.Add(Me.TextBoxArtist)
        Me.Controls.Add(Me.LabelArtist)
        Me.Controls.Add(Me.TextBoxDuration)
        Me.Controls.Add(Me.LabelDuration)
        Me.Controls.Add(Me.LabelFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AudioProperties"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Audio Properties"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelFile As System.Windows.Forms.Label
    Friend WithEvents LabelDuration As System.Windows.Forms.Label
    Friend WithEvents TextBoxDuration As System.Windows.Forms.TextBox
    Friend WithEvents LabelArtist As System.Windows.Forms.Label
    Friend WithEvents TextBoxArtist As System.Windows.Forms.TextBox
    Friend WithEvents LabelAlbum As System.Windows.Forms.Label
    Friend WithEvents TextBoxAlbum As System.Windows.Forms.TextBox
    Friend WithEvents LabelDate As System.Windows.Forms.Label
    Friend WithEvents TextBoxDate As System.Windows.Forms.TextBox
    Friend WithEvents LabelGenre As System.Windows.Forms.Label
    Friend WithEvents TextBoxGenre As System.Windows.Forms.TextBox
    Friend WithEvents LabelComment As System.Windows.Forms.Label
    Friend WithEvents TextBoxComment As System.Windows.Forms.TextBox
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents TextBoxTitle As System.Windows.Forms.TextBox
    Friend WithEvents LabelTrack As System.Windows.Forms.Label
    Friend WithEvents TextBoxTrack As System.Windows.Forms.TextBox
    Friend WithEvents LabelTrackArtist As System.Windows.Forms.Label
    Friend WithEvents TextBoxTrackArtist As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class

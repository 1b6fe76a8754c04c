<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioRenameFiles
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
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.ButtonRename = New System.Windows.Forms.Button()
        Me.CheckBoxCreateFolder = New System.Windows.Forms.CheckBox()
        Me.CheckBoxArtist = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAlbum = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTrackNumber = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTitle = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListBoxRenameFiles = New System.Windows.Forms.ListBox()
        Me.CheckBoxFilename = New System.Windows.Forms.CheckBox()
        Me.TextBoxMask = New System.Windows.Forms.TextBox()
        Me.CheckBoxDate = New System.Windows.Forms.CheckBox()
        Me.CheckBoxGenre = New System.Windows.Forms.CheckBox()
        Me.CheckBoxComment = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(777, 342)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(89, 28)
        Me.Cancel_Button.TabIndex = 0
        Me.Cancel_Button.Text = "Quit"
        '
        'ButtonRename
        '
        Me.ButtonRename.AutoSize = True
        Me.ButtonRename.Location = New System.Drawing.Point(639, 332)
        Me.ButtonRename.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonRename.Name = "ButtonRename"
        Me.ButtonRename.Size = New System.Drawing.Size(96, 38)
        Me.ButtonRename.TabIndex = 13
        Me.ButtonRename.Text = "Rename"
        '
        'CheckBoxCreateFolder
        '
        Me.CheckBoxCreateFolder.AutoSize = True
        Me.CheckBoxCreateFolder.Location = New System.Drawing.Point(639, 290)
        Me.CheckBoxCreateFolder.Name = "CheckBoxCreateFolder"
        Me.CheckBoxCreateFolder.Size = New System.Drawing.Size(204, 21)
        Me.CheckBoxCreateFolder.TabIndex = 12
        Me.CheckBoxCreateFolder.Text = "Create Artist - Album Folder"
        Me.CheckBoxCreateFolder.UseVisualStyleBackColor = True
        '
        'CheckBoxArtist
        '
        Me.CheckBoxArtist.AutoSize = True
        Me.CheckBoxArtist.Location = New System.Drawing.Point(664, 33)
        Me.CheckBoxArtist.Name = "CheckBoxArtist"
        Me.CheckBoxArtist.Size = New System.Drawing.Size(97, 21)
        Me.CheckBoxArtist.TabIndex = 3
        Me.CheckBoxArtist.Text = "Artist (%A)"
        Me.CheckBoxArtist.UseVisualStyleBackColor = True
        '
        'CheckBoxAlbum
        '
        Me.CheckBoxAlbum.AutoSize = True
        Me.CheckBoxAlbum.Location = New System.Drawing.Point(664, 60)
        Me.CheckBoxAlbum.Name = "CheckBoxAlbum"
        Me.CheckBoxAlbum.Size = New System.Drawing.Size(103, 21)
        Me.CheckBoxAlbum.TabIndex = 4
        Me.CheckBoxAlbum.Text = "Album (%L)"
        Me.CheckBoxAlbum.UseVisualStyleBackColor = True
        '
        'CheckBoxTrackNumber
        '
        Me.CheckBoxTrackNumber.AutoSize = True
        Me.CheckBoxTrackNumber.Location = New System.Drawing.Point(664, 87)
        Me.CheckBoxTrackNumber.Name = "CheckBoxTrackNumber"
        Me.CheckBoxTrackNumber.Size = New System.Drawing.Size(156, 21)
        Me.CheckBoxTrackNumber.TabIndex = 5
        Me.CheckBoxTrackNumber.Text = "Track Number (%N)"
        Me.CheckBoxTrackNumber.UseVisualStyleBackColor = True
        '
        'CheckBoxTitle
        '
        Me.CheckBoxTitle.AutoSize = True
        Me.CheckBoxTitle.Location = New System.Drawing.Point(664, 114)
        Me.CheckBoxTitle.Name = "CheckBoxTitle"
        Me.CheckBoxTitle.Size = New System.Drawing.Size(92, 21)
        Me.CheckBoxTitle.TabIndex = 6
        Me.CheckBoxTitle.Text = "Title (%T)"
        Me.CheckBoxTitle.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(636, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 17)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Rename Mask:"
        '
        'ListBoxRenameFiles
        '
        Me.ListBoxRenameFiles.FormattingEnabled = True
        Me.ListBoxRenameFiles.HorizontalScrollbar = True
        Me.ListBoxRenameFiles.ItemHeight = 16
        Me.ListBoxRenameFiles.Location = New System.Drawing.Point(12, 13)
        Me.ListBoxRenameFiles.Name = "ListBoxRenameFiles"
        Me.ListBoxRenameFiles.Size = New System.Drawing.Size(614, 356)
        Me.ListBoxRenameFiles.TabIndex = 1
        Me.ListBoxRenameFiles.TabStop = False
        '
        'CheckBoxFilename
        '
        Me.CheckBoxFilename.AutoSize = True
        Me.CheckBoxFilename.Location = New System.Drawing.Point(664, 222)
        Me.CheckBoxFilename.Name = "CheckBoxFilename"
        Me.CheckBoxFilename.Size = New System.Drawing.Size(121, 21)
        Me.CheckBoxFilename.TabIndex = 10
        Me.CheckBoxFilename.Text = "Filename (%F)"
        Me.CheckBoxFilename.UseVisualStyleBackColor = True
        '
        'TextBoxMask
        '
        Me.TextBoxMask.Location = New System.Drawing.Point(639, 249)
        Me.TextBoxMask.Name = "TextBoxMask"
        Me.TextBoxMask.Size = New System.Drawing.Size(227, 22)
        Me.TextBoxMask.TabIndex = 11
        '
        'CheckBoxDate
        '
        Me.CheckBoxDate.AutoSize = True
        Me.CheckBoxDate.Location = New System.Drawing.Point(664, 141)
        Me.CheckBoxDate.Name = "CheckBoxDate"
        Me.CheckBoxDate.Size = New System.Drawing.Size(96, 21)
        Me.CheckBoxDate.TabIndex = 7
        Me.CheckBoxDate.Text = "Date (%D)"
        Me.CheckBoxDate.UseVisualStyleBackColor = True
        '
        'CheckBoxGenre
        '
        Me.CheckBoxGenre.AutoSize = True
        Me.CheckBoxGenre.Location = New System.Drawing.Point(664, 168)
        Me.CheckBoxGenre.Name = "CheckBoxGenre"
        Me.CheckBoxGenre.Size = New System.Drawing.Size(107, 21)
        Me.CheckBoxGenre.TabIndex = 8
        Me.CheckBoxGenre.Text = "Genre (%G)"
        Me.CheckBoxGenre.UseVisualStyleBackColor = True
        '
        'CheckBoxComment
        '
        Me.CheckBoxComment.AutoSize = True
        Me.CheckBoxComment.Location = New System.Drawing.Point(664, 195)
        Me.CheckBoxComment.Name = "CheckBoxComment"
        Me.CheckBoxComment.Size = New System.Drawing.Size(124, 21)
        Me.CheckBoxComment.TabIndex = 9
        Me.CheckBoxComment.Text = "Comment (%C)"
        Me.CheckBoxComment.UseVisualStyleBackColor = True
        '
        'AudioRenameFiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(881, 384)
        Me.Controls.Add(Me.CheckBoxComment)
        Me.Controls.Add(Me.CheckBoxGenre)
        Me.Controls.Add(Me.CheckBoxDate)
        Me.Controls.Add(Me.TextBoxMask)
        Me.Controls.Add(Me.CheckBoxFilename)
        Me.Controls.Add(Me.ListBoxRenameFiles)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBoxTitle)
        Me.Controls.Add(Me.CheckBoxTrackNumber)
        Me.Controls.Add(Me.CheckBoxAlbum)
        Me.Controls.Add(Me.CheckBoxArtist)
        Me.Controls.Add(Me.CheckBoxCreateFolder)
        Me.Controls.Add(Me.ButtonRename)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AudioRenameFiles"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Rename Files"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ButtonRename As System.Windows.Forms.Button
    Friend WithEvents CheckBoxCreateFolder As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxArtist As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAlbum As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTrackNumber As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTitle As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBoxRenameFiles As System.Windows.Forms.ListBox
    Friend WithEvents CheckBoxFilename As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxMask As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxDate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxGenre As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxComment As System.Windows.Forms.CheckBox
End Class

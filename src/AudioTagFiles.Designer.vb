<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioTagFiles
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
        Me.DataGridViewTracks = New System.Windows.Forms.DataGridView()
        Me.ColumnTitle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTrackArtist = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LabelCover = New System.Windows.Forms.Label()
        Me.TextBoxCover = New System.Windows.Forms.TextBox()
        Me.ButtonCover = New System.Windows.Forms.Button()
        Me.LabelDigits = New System.Windows.Forms.Label()
        Me.ComboBoxDigits = New System.Windows.Forms.ComboBox()
        Me.CheckBoxTrackTotal = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCUE = New System.Windows.Forms.CheckBox()
        Me.TextBoxCUE = New System.Windows.Forms.TextBox()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        CType(Me.DataGridViewTracks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelArtist
        '
        Me.LabelArtist.AutoSize = True
        Me.LabelArtist.Location = New System.Drawing.Point(12, 15)
        Me.LabelArtist.Name = "LabelArtist"
        Me.LabelArtist.TabIndex = 0
        Me.LabelArtist.Text = "Artist:"
        '
        'TextBoxArtist
        '
        Me.TextBoxArtist.Location = New System.Drawing.Point(100, 12)
        Me.TextBoxArtist.Name = "TextBoxArtist"
        Me.TextBoxArtist.Size = New System.Drawing.Size(560, 20)
        Me.TextBoxArtist.TabIndex = 1
        '
        'LabelAlbum
        '
        Me.LabelAlbum.AutoSize = True
        Me.LabelAlbum.Location = New System.Drawing.Point(12, 42)
        Me.LabelAlbum.Name = "LabelAlbum"
        Me.LabelAlbum.TabIndex = 2
        Me.LabelAlbum.Text = "Album:"
        '
        'TextBoxAlbum
        '
        Me.TextBoxAlbum.Location = New System.Drawing.Point(100, 39)
        Me.TextBoxAlbum.Name = "TextBoxAlbum"
        Me.TextBoxAlbum.Size = New System.Drawing.Size(560, 20)
        Me.TextBoxAlbum.TabIndex = 3
        '
        'LabelDate
        '
        Me.LabelDate.AutoSize = True
        Me.LabelDate.Location = New System.Drawing.Point(12, 69)
        Me.LabelDate.Name = "LabelDate"
        Me.LabelDate.TabIndex = 4
        Me.LabelDate.Text = "Date:"
        '
        'TextBoxDate
        '
        Me.TextBoxDate.Location = New System.Drawing.Point(100, 66)
        Me.TextBoxDate.Name = "TextBoxDate"
        Me.TextBoxDate.Size = New System.Drawing.Size(560, 20)
        Me.TextBoxDate.TabIndex = 5
        '
        'LabelGenre
        '
        Me.LabelGenre.AutoSize = True
        Me.LabelGenre.Location = New System.Drawing.Point(12, 96)
        Me.LabelGenre.Name = "LabelGenre"
        Me.LabelGenre.TabIndex = 6
        Me.LabelGenre.Text = "Genre:"
        '
        'TextBoxGenre
        '
        Me.TextBoxGenre.Location = New System.Drawing.Point(100, 93)
        Me.TextBoxGenre.Name = "TextBoxGenre"
        Me.TextBoxGenre.Size = New System.Drawing.Size(560, 20)
        Me.TextBoxGenre.TabIndex = 7
        '
        'LabelComment
        '
        Me.LabelComment.AutoSize = True
        Me.LabelComment.Location = New System.Drawing.Point(12, 123)
        Me.LabelComment.Name = "LabelComment"
        Me.LabelComment.TabIndex = 8
        Me.LabelComment.Text = "Comment:"
        '
        'TextBoxComment
        '
        Me.TextBoxComment.Location = New System.Drawing.Point(100, 120)
        Me.TextBoxComment.Name = "TextBoxComment"
        Me.TextBoxComment.Size = New System.Drawing.Size(560, 20)
        Me.TextBoxComment.TabIndex = 9
        '
        'DataGridViewTracks
        '
        Me.DataGridViewTracks.AllowUserToAddRows = False
        Me.DataGridViewTracks.AllowUserToDeleteRows = False
        Me.DataGridViewTracks.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridViewTracks.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnTitle, Me.ColumnTrackArtist})
        Me.DataGridViewTracks.Location = New System.Drawing.Point(12, 151)
        Me.DataGridViewTracks.Name = "DataGridViewTracks"
        Me.DataGridViewTracks.RowHeadersWidth = 50
        Me.DataGridViewTracks.Size = New System.Drawing.Size(648, 220)
        Me.DataGridViewTracks.TabIndex = 10
        '
        'ColumnTitle
        '
        Me.ColumnTitle.FillWeight = 60.0!
        Me.ColumnTitle.HeaderText = "Title"
        Me.ColumnTitle.Name = "ColumnTitle"
        Me.ColumnTitle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnTrackArtist
        '
        Me.ColumnTrackArtist.FillWeight = 40.0!
        Me.ColumnTrackArtist.HeaderText = "Track Artist"
        Me.ColumnTrackArtist.Name = "ColumnTrackArtist"
        Me.ColumnTrackArtist.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'LabelCover
        '
        Me.LabelCover.AutoSize = True
        Me.LabelCover.Location = New System.Drawing.Point(12, 382)
        Me.LabelCover.Name = "LabelCover"
        Me.LabelCover.TabIndex = 11
        Me.LabelCover.Text = "Cover:"
        '
        'TextBoxCover
        '
        Me.TextBoxCover.Location = New System.Drawing.Point(100, 379)
        Me.TextBoxCover.Name = "TextBoxCover"
        Me.TextBoxCover.Size = New System.Drawing.Size(480, 20)
        Me.TextBoxCover.TabIndex = 12
        '
        'ButtonCover
        '
        Me.ButtonCover.AutoSize = True
        Me.ButtonCover.Location = New System.Drawing.Point(585, 378)
        Me.ButtonCover.Name = "ButtonCover"
        Me.ButtonCover.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCover.TabIndex = 13
        Me.ButtonCover.Text = "Browse"
        Me.ButtonCover.UseVisualStyleBackColor = True
        '
        'LabelDigits
        '
        Me.LabelDigits.AutoSize = True
        Me.LabelDigits.Location = New System.Drawing.Point(12, 412)
        Me.LabelDigits.Name = "LabelDigits"
        Me.LabelDigits.TabIndex = 14
        Me.LabelDigits.Text = "Track Digits:"
        '
        'ComboBoxDigits
        '
        Me.ComboBoxDigits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDigits.Items.AddRange(New Object() {"1", "2", "3"})
        Me.ComboBoxDigits.Location = New System.Drawing.Point(100, 409)
        Me.ComboBoxDigits.Name = "ComboBoxDigits"
        Me.ComboBoxDigits.Size = New System.Drawing.Size(50, 21)
        Me.ComboBoxDigits.TabIndex = 15
        '
        'CheckBoxTrackTotal
        '
        Me.CheckBoxTrackTotal.AutoSize = True
        Me.CheckBoxTrackTotal.Location = New System.Drawing.Point(170, 411)
        Me.CheckBoxTrackTotal.Name = "CheckBoxTrackTotal"
        Me.CheckBoxTrackTotal.TabIndex = 16
        Me.CheckBoxTrackTotal.Text = "Add Total Number of Tracks (e.g. 01/12)"
        Me.CheckBoxTrackTotal.UseVisualStyleBackColor = True
        '
        'CheckBoxCUE
        '
        Me.CheckBoxCUE.AutoSize = True
        Me.CheckBoxCUE.Location = New System.Drawing.Point(12, 441)
        Me.CheckBoxCUE.Name = "CheckBoxCUE"
        Me.CheckBoxCUE.TabIndex = 17
        Me.CheckBoxCUE.Text = "Create CUE File:"
        Me.CheckBoxCUE.UseVisualStyleBackColor = True
        '
        'TextBoxCUE
        '
        Me.TextBoxCUE.Location = New System.Drawing.Point(140, 439)
        Me.TextBoxCUE.Name = "TextBoxCUE"
        Me.TextBoxCUE.Size = New System.Drawing.Size(300, 20)
        Me.TextBoxCUE.TabIndex = 18
        '
        'ButtonApply
        '
        Me.ButtonApply.AutoSize = True
        Me.ButtonApply.Location = New System.Drawing.Point(500, 473)
        Me.ButtonApply.Name = "ButtonApply"
        Me.ButtonApply.Size = New System.Drawing.Size(75, 23)
        Me.ButtonApply.TabIndex = 19
        Me.ButtonApply.Text = "Apply"
        Me.ButtonApply.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(585, 473)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 20
        Me.Cancel_Button.Text = "Quit"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'AudioTagFiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(672, 508)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.ButtonApply)
        Me.Controls.Add(Me.TextBoxCUE)
        Me.Controls.Add(Me.CheckBoxCUE)
        Me.Controls.Add(Me.CheckBoxTrackTotal)
        Me.Controls.Add(Me.ComboBoxDigits)
        Me.Controls.Add(Me.LabelDigits)
        Me.Controls.Add(Me.ButtonCover)
        Me.Controls.Add(Me.TextBoxCover)
        Me.Controls.Add(Me.LabelCover)
        Me.Controls.Add(Me.DataGridViewTracks)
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
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AudioTagFiles"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Tag Files"
        CType(Me.DataGridViewTracks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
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
    Friend WithEvents DataGridViewTracks As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnTitle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTrackArtist As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LabelCover As System.Windows.Forms.Label
    Friend WithEvents TextBoxCover As System.Windows.Forms.TextBox
    Friend WithEvents ButtonCover As System.Windows.Forms.Button
    Friend WithEvents LabelDigits As System.Windows.Forms.Label
    Friend WithEvents ComboBoxDigits As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxTrackTotal As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxCUE As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxCUE As System.Windows.Forms.TextBox
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog

End Class

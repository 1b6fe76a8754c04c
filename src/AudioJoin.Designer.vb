<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioJoin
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
        Me.SelectAudio = New System.Windows.Forms.Button()
        Me.ClearAudioList = New System.Windows.Forms.Button()
        Me.ListBoxAudio = New System.Windows.Forms.ListBox()
        Me.AudioUp = New System.Windows.Forms.Button()
        Me.AudioDown = New System.Windows.Forms.Button()
        Me.AudioDelete = New System.Windows.Forms.Button()
        Me.ButtonJoin = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GetAudioDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.SuspendLayout()
        '
        'SelectAudio
        '
        Me.SelectAudio.AutoSize = True
        Me.SelectAudio.Location = New System.Drawing.Point(9, 9)
        Me.SelectAudio.Name = "SelectAudio"
        Me.SelectAudio.Size = New System.Drawing.Size(120, 31)
        Me.SelectAudio.TabIndex = 0
        Me.SelectAudio.Text = "Select Wav/Flac Files"
        Me.SelectAudio.UseVisualStyleBackColor = True
        '
        'ClearAudioList
        '
        Me.ClearAudioList.AutoSize = True
        Me.ClearAudioList.Location = New System.Drawing.Point(472, 17)
        Me.ClearAudioList.Name = "ClearAudioList"
        Me.ClearAudioList.Size = New System.Drawing.Size(49, 23)
        Me.ClearAudioList.TabIndex = 1
        Me.ClearAudioList.Text = "Clear"
        Me.ClearAudioList.UseVisualStyleBackColor = True
        '
        'ListBoxAudio
        '
        Me.ListBoxAudio.FormattingEnabled = True
        Me.ListBoxAudio.HorizontalScrollbar = True
        Me.ListBoxAudio.Location = New System.Drawing.Point(9, 45)
        Me.ListBoxAudio.Name = "ListBoxAudio"
        Me.ListBoxAudio.Size = New System.Drawing.Size(450, 238)
        Me.ListBoxAudio.TabIndex = 2
        '
        'AudioUp
        '
        Me.AudioUp.AutoSize = True
        Me.AudioUp.Location = New System.Drawing.Point(466, 45)
        Me.AudioUp.Name = "AudioUp"
        Me.AudioUp.Size = New System.Drawing.Size(55, 23)
        Me.AudioUp.TabIndex = 3
        Me.AudioUp.Text = "Up"
        Me.AudioUp.UseVisualStyleBackColor = True
        '
        'AudioDown
        '
        Me.AudioDown.AutoSize = True
        Me.AudioDown.Location = New System.Drawing.Point(466, 74)
        Me.AudioDown.Name = "AudioDown"
        Me.AudioDown.Size = New System.Drawing.Size(55, 23)
        Me.AudioDown.TabIndex = 4
        Me.AudioDown.Text = "Down"
        Me.AudioDown.UseVisualStyleBackColor = True
        '
        'AudioDelete
        '
        Me.AudioDelete.AutoSize = True
        Me.AudioDelete.Location = New System.Drawing.Point(466, 103)
        Me.AudioDelete.Name = "AudioDelete"
        Me.AudioDelete.Size = New System.Drawing.Size(55, 23)
        Me.AudioDelete.TabIndex = 5
        Me.AudioDelete.Text = "Delete"
        Me.AudioDelete.UseVisualStyleBackColor = True
        '
        'ButtonJoin
        '
        Me.ButtonJoin.AutoSize = True
        Me.ButtonJoin.Location = New System.Drawing.Point(383, 292)
        Me.ButtonJoin.Name = "ButtonJoin"
        Me.ButtonJoin.Size = New System.Drawing.Size(60, 31)
        Me.ButtonJoin.TabIndex = 6
        Me.ButtonJoin.Text = "Join"
        Me.ButtonJoin.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(454, 296)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 7
        Me.Cancel_Button.Text = "Return"
        '
        'AudioJoin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(530, 330)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.ButtonJoin)
        Me.Controls.Add(Me.AudioDelete)
        Me.Controls.Add(Me.AudioDown)
        Me.Controls.Add(Me.AudioUp)
        Me.Controls.Add(Me.ListBoxAudio)
        Me.Controls.Add(Me.ClearAudioList)
        Me.Controls.Add(Me.SelectAudio)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AudioJoin"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Join Wav or Flac Files"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SelectAudio As System.Windows.Forms.Button
    Friend WithEvents ClearAudioList As System.Windows.Forms.Button
    Friend WithEvents ListBoxAudio As System.Windows.Forms.ListBox
    Friend WithEvents AudioUp As System.Windows.Forms.Button
    Friend WithEvents AudioDown As System.Windows.Forms.Button
    Friend WithEvents AudioDelete As System.Windows.Forms.Button
    Friend WithEvents ButtonJoin As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GetAudioDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
End Class

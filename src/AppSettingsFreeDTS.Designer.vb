<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppSettingsFreeDTS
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
        Me.ButtonFreeDTS = New System.Windows.Forms.Button()
        Me.TextBoxFreeDTS = New System.Windows.Forms.TextBox()
        Me.ButtonFreeDTSEmpty = New System.Windows.Forms.Button()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(451, 45)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.Text = "Return"
        '
        'ButtonFreeDTS
        '
        Me.ButtonFreeDTS.Location = New System.Drawing.Point(11, 11)
        Me.ButtonFreeDTS.Name = "ButtonFreeDTS"
        Me.ButtonFreeDTS.Size = New System.Drawing.Size(90, 23)
        Me.ButtonFreeDTS.TabIndex = 0
        Me.ButtonFreeDTS.Text = "ffdcaenc"
        Me.ButtonFreeDTS.UseVisualStyleBackColor = True
        '
        'TextBoxFreeDTS
        '
        Me.TextBoxFreeDTS.Location = New System.Drawing.Point(106, 13)
        Me.TextBoxFreeDTS.Name = "TextBoxFreeDTS"
        Me.TextBoxFreeDTS.ReadOnly = True
        Me.TextBoxFreeDTS.Size = New System.Drawing.Size(350, 20)
        Me.TextBoxFreeDTS.TabIndex = 1
        Me.TextBoxFreeDTS.TabStop = False
        '
        'ButtonFreeDTSEmpty
        '
        Me.ButtonFreeDTSEmpty.Location = New System.Drawing.Point(461, 11)
        Me.ButtonFreeDTSEmpty.Name = "ButtonFreeDTSEmpty"
        Me.ButtonFreeDTSEmpty.Size = New System.Drawing.Size(57, 23)
        Me.ButtonFreeDTSEmpty.TabIndex = 2
        Me.ButtonFreeDTSEmpty.Text = "Empty"
        Me.ButtonFreeDTSEmpty.UseVisualStyleBackColor = True
        '
        'AppSettingsFreeDTS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(529, 80)
        Me.Controls.Add(Me.ButtonFreeDTSEmpty)
        Me.Controls.Add(Me.TextBoxFreeDTS)
        Me.Controls.Add(Me.ButtonFreeDTS)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppSettingsFreeDTS"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Free DTS Encoder Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ButtonFreeDTS As System.Windows.Forms.Button
    Friend WithEvents TextBoxFreeDTS As System.Windows.Forms.TextBox
    Friend WithEvents ButtonFreeDTSEmpty As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog

End Class

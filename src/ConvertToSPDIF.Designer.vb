<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConvertToSPDIF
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
        Me.components = New System.ComponentModel.Container()
        Me.SelectAudio = New System.Windows.Forms.Button()
        Me.ClearAudioList = New System.Windows.Forms.Button()
        Me.ListBoxAudio = New System.Windows.Forms.ListBox()
        Me.CheckBoxFlacExport = New System.Windows.Forms.CheckBox()
        Me.ButtonConvert = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GetAudioDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'SelectAudio
        '
        Me.SelectAudio.AutoSize = True
        Me.SelectAudio.Location = New System.Drawing.Point(9, 9)
        Me.SelectAudio.Name = "SelectAudio"
        Me.SelectAudio.Size = New System.Drawing.Size(120, 31)
        Me.SelectAudio.TabIndex = 0
        Me.SelectAudio.Text = "Select AC3/DTS Files"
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
        Me.ListBoxAudio.Size = New System.Drawing.Size(513, 238)
        Me.ListBoxAudio.TabIndex = 2
        '
        'CheckBoxFlacExport
        '
        Me.CheckBoxFlacExport.AutoSize = True
        Me.CheckBoxFlacExport.Location = New System.Drawing.Point(9, 300)
        Me.CheckBoxFlacExport.Name = "CheckBoxFlacExport"
        Me.CheckBoxFlacExport.Size = New System.Drawing.Size(95, 17)
        Me.CheckBoxFlacExport.TabIndex = 3
        Me.CheckBoxFlacExport.Text = "Export To Flac"
        Me.CheckBoxFlacExport.UseVisualStyleBackColor = True
        '
        'ButtonConvert
        '
        Me.ButtonConvert.AutoSize = True
        Me.ButtonConvert.Location = New System.Drawing.Point(383, 292)
        Me.ButtonConvert.Name = "ButtonConvert"
        Me.ButtonConvert.Size = New System.Drawing.Size(60, 31)
        Me.ButtonConvert.TabIndex = 4
        Me.ButtonConvert.Text = "Convert"
        Me.ButtonConvert.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(454, 296)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 5
        Me.Cancel_Button.Text = "Return"
        '
        'ConvertToSPDIF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(530, 330)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.ButtonConvert)
        Me.Controls.Add(Me.CheckBoxFlacExport)
        Me.Controls.Add(Me.ListBoxAudio)
        Me.Controls.Add(Me.ClearAudioList)
        Me.Controls.Add(Me.SelectAudio)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConvertToSPDIF"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Convert AC3/DTS to SPDIF Wav/Flac"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SelectAudio As System.Windows.Forms.Button
    Friend WithEvents ClearAudioList As System.Windows.Forms.Button
    Friend WithEvents ListBoxAudio As System.Windows.Forms.ListBox
    Friend WithEvents CheckBoxFlacExport As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonConvert As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GetAudioDialog As System.Windows.Forms.OpenFileDialog
End Class

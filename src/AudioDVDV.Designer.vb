<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioDVDV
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
        Me.TreeViewAudio = New System.Windows.Forms.TreeView()
        Me.SelectAudio = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.GetAudioDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ButtonExtract = New System.Windows.Forms.Button()
        Me.ClearAudioList = New System.Windows.Forms.Button()
        Me.CheckBoxFlacExport = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxFlacLevel = New System.Windows.Forms.ComboBox()
        Me.CheckBoxReTag = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSPDIF = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TextLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TreeViewAudio
        '
        Me.TreeViewAudio.HideSelection = False
        Me.TreeViewAudio.Location = New System.Drawing.Point(9, 43)
        Me.TreeViewAudio.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TreeViewAudio.Name = "TreeViewAudio"
        Me.TreeViewAudio.Size = New System.Drawing.Size(513, 268)
        Me.TreeViewAudio.TabIndex = 0
        Me.TreeViewAudio.TabStop = False
        '
        'SelectAudio
        '
        Me.SelectAudio.AutoSize = True
        Me.SelectAudio.Location = New System.Drawing.Point(9, 9)
        Me.SelectAudio.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.SelectAudio.Name = "SelectAudio"
        Me.SelectAudio.Size = New System.Drawing.Size(150, 31)
        Me.SelectAudio.TabIndex = 1
        Me.SelectAudio.Text = "Select DVD-Video Folder/IFO"
        Me.SelectAudio.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(454, 372)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 0
        Me.Cancel_Button.Text = "Return"
        '
        'ButtonExtract
        '
        Me.ButtonExtract.AutoSize = True
        Me.ButtonExtract.Location = New System.Drawing.Point(287, 368)
        Me.ButtonExtract.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ButtonExtract.Name = "ButtonExtract"
        Me.ButtonExtract.Size = New System.Drawing.Size(60, 31)
        Me.ButtonExtract.TabIndex = 10
        Me.ButtonExtract.Text = "Extract"
        Me.ButtonExtract.UseVisualStyleBackColor = True
        '
        'ClearAudioList
        '
        Me.ClearAudioList.AutoSize = True
        Me.ClearAudioList.Location = New System.Drawing.Point(472, 17)
        Me.ClearAudioList.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ClearAudioList.Name = "ClearAudioList"
        Me.ClearAudioList.Size = New System.Drawing.Size(49, 23)
        Me.ClearAudioList.TabIndex = 2
        Me.ClearAudioList.Text = "Clear"
        Me.ClearAudioList.UseVisualStyleBackColor = True
        '
        'CheckBoxFlacExport
        '
        Me.CheckBoxFlacExport.AutoSize = True
        Me.CheckBoxFlacExport.Location = New System.Drawing.Point(287, 341)
        Me.CheckBoxFlacExport.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CheckBoxFlacExport.Name = "CheckBoxFlacExport"
        Me.CheckBoxFlacExport.Size = New System.Drawing.Size(95, 17)
        Me.CheckBoxFlacExport.TabIndex = 9
        Me.CheckBoxFlacExport.Text = "Export To Flac"
        Me.CheckBoxFlacExport.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(285, 321)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Flac Level :"
        '
        'ComboBoxFlacLevel
        '
        Me.ComboBoxFlacLevel.FormattingEnabled = True
        Me.ComboBoxFlacLevel.Items.AddRange(New Object() {"8", "7", "6", "5", "4", "3", "2", "1", "0"})
        Me.ComboBoxFlacLevel.Location = New System.Drawing.Point(350, 319)
        Me.ComboBoxFlacLevel.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ComboBoxFlacLevel.Name = "ComboBoxFlacLevel"
        Me.ComboBoxFlacLevel.Size = New System.Drawing.Size(31, 21)
        Me.ComboBoxFlacLevel.TabIndex = 8
        '
        'CheckBoxReTag
        '
        Me.CheckBoxReTag.AutoSize = True
        Me.CheckBoxReTag.Location = New System.Drawing.Point(9, 321)
        Me.CheckBoxReTag.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CheckBoxReTag.Name = "CheckBoxReTag"
        Me.CheckBoxReTag.Size = New System.Drawing.Size(62, 17)
        Me.CheckBoxReTag.TabIndex = 6
        Me.CheckBoxReTag.Text = "Re-Tag"
        Me.CheckBoxReTag.UseVisualStyleBackColor = True
        '
        'CheckBoxSPDIF
        '
        Me.CheckBoxSPDIF.AutoSize = True
        Me.CheckBoxSPDIF.Location = New System.Drawing.Point(352, 376)
        Me.CheckBoxSPDIF.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CheckBoxSPDIF.Name = "CheckBoxSPDIF"
        Me.CheckBoxSPDIF.Size = New System.Drawing.Size(98, 17)
        Me.CheckBoxSPDIF.TabIndex = 11
        Me.CheckBoxSPDIF.Text = "As SPDIF Wav"
        Me.CheckBoxSPDIF.UseVisualStyleBackColor = True
        '
        'TextLabel
        '
        Me.TextLabel.AutoSize = True
        Me.TextLabel.Location = New System.Drawing.Point(163, 18)
        Me.TextLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TextLabel.Name = "TextLabel"
        Me.TextLabel.Size = New System.Drawing.Size(39, 13)
        Me.TextLabel.TabIndex = 1
        Me.TextLabel.Text = "Label1"
        '
        'AudioDVDV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(530, 410)
        Me.Controls.Add(Me.TextLabel)
        Me.Controls.Add(Me.CheckBoxSPDIF)
        Me.Controls.Add(Me.CheckBoxReTag)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ComboBoxFlacLevel)
        Me.Controls.Add(Me.CheckBoxFlacExport)
        Me.Controls.Add(Me.ClearAudioList)
        Me.Controls.Add(Me.ButtonExtract)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.SelectAudio)
        Me.Controls.Add(Me.TreeViewAudio)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AudioDVDV"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Extract Audio From DVD-Video"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TreeViewAudio As System.Windows.Forms.TreeView
    Friend WithEvents SelectAudio As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GetAudioDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ButtonExtract As System.Windows.Forms.Button
    Friend WithEvents ClearAudioList As System.Windows.Forms.Button
    Friend WithEvents CheckBoxFlacExport As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxFlacLevel As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxReTag As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSPDIF As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TextLabel As System.Windows.Forms.Label
End Class

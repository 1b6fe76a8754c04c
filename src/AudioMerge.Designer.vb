<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioMerge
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
        Me.TreeViewAudio = New System.Windows.Forms.TreeView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBoxLayout = New System.Windows.Forms.ComboBox()
        Me.LabelChannels = New System.Windows.Forms.Label()
        Me.CheckBoxForceLayout = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFlacExport = New System.Windows.Forms.CheckBox()
        Me.ButtonGroup = New System.Windows.Forms.Button()
        Me.ButtonMerge = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GetAudioDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.SuspendLayout()
        '
        'SelectAudio
        '
        Me.SelectAudio.AutoSize = True
        Me.SelectAudio.Location = New System.Drawing.Point(9, 9)
        Me.SelectAudio.Name = "SelectAudio"
        Me.SelectAudio.Size = New System.Drawing.Size(150, 31)
        Me.SelectAudio.TabIndex = 0
        Me.SelectAudio.Text = "Select Mono Wav/Flac Files"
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
        'TreeViewAudio
        '
        Me.TreeViewAudio.HideSelection = False
        Me.TreeViewAudio.Location = New System.Drawing.Point(9, 45)
        Me.TreeViewAudio.Name = "TreeViewAudio"
        Me.TreeViewAudio.Size = New System.Drawing.Size(513, 238)
        Me.TreeViewAudio.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 294)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Layout :"
        '
        'ComboBoxLayout
        '
        Me.ComboBoxLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLayout.FormattingEnabled = True
        Me.ComboBoxLayout.Items.AddRange(New Object() {"2.0", "3.0", "4.0", "5.0", "5.1", "6.1", "7.1"})
        Me.ComboBoxLayout.Location = New System.Drawing.Point(60, 291)
        Me.ComboBoxLayout.Name = "ComboBoxLayout"
        Me.ComboBoxLayout.Size = New System.Drawing.Size(50, 21)
        Me.ComboBoxLayout.TabIndex = 4
        '
        'LabelChannels
        '
        Me.LabelChannels.AutoSize = True
        Me.LabelChannels.Location = New System.Drawing.Point(120, 294)
        Me.LabelChannels.Name = "LabelChannels"
        Me.LabelChannels.Size = New System.Drawing.Size(100, 13)
        Me.LabelChannels.TabIndex = 5
        Me.LabelChannels.Text = ""
        '
        'CheckBoxForceLayout
        '
        Me.CheckBoxForceLayout.AutoSize = True
        Me.CheckBoxForceLayout.Location = New System.Drawing.Point(9, 320)
        Me.CheckBoxForceLayout.Name = "CheckBoxForceLayout"
        Me.CheckBoxForceLayout.Size = New System.Drawing.Size(90, 17)
        Me.CheckBoxForceLayout.TabIndex = 6
        Me.CheckBoxForceLayout.Text = "Force Layout"
        Me.CheckBoxForceLayout.UseVisualStyleBackColor = True
        '
        'CheckBoxFlacExport
        '
        Me.CheckBoxFlacExport.AutoSize = True
        Me.CheckBoxFlacExport.Location = New System.Drawing.Point(9, 343)
        Me.CheckBoxFlacExport.Name = "CheckBoxFlacExport"
        Me.CheckBoxFlacExport.Size = New System.Drawing.Size(95, 17)
        Me.CheckBoxFlacExport.TabIndex = 7
        Me.CheckBoxFlacExport.Text = "Export To Flac"
        Me.CheckBoxFlacExport.UseVisualStyleBackColor = True
        '
        'ButtonGroup
        '
        Me.ButtonGroup.AutoSize = True
        Me.ButtonGroup.Location = New System.Drawing.Point(230, 352)
        Me.ButtonGroup.Name = "ButtonGroup"
        Me.ButtonGroup.Size = New System.Drawing.Size(80, 31)
        Me.ButtonGroup.TabIndex = 8
        Me.ButtonGroup.Text = "Group Files"
        Me.ButtonGroup.UseVisualStyleBackColor = True
        '
        'ButtonMerge
        '
        Me.ButtonMerge.AutoSize = True
        Me.ButtonMerge.Location = New System.Drawing.Point(383, 352)
        Me.ButtonMerge.Name = "ButtonMerge"
        Me.ButtonMerge.Size = New System.Drawing.Size(60, 31)
        Me.ButtonMerge.TabIndex = 9
        Me.ButtonMerge.Text = "Merge"
        Me.ButtonMerge.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(454, 356)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 10
        Me.Cancel_Button.Text = "Return"
        '
        'AudioMerge
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(530, 390)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.ButtonMerge)
        Me.Controls.Add(Me.ButtonGroup)
        Me.Controls.Add(Me.CheckBoxFlacExport)
        Me.Controls.Add(Me.CheckBoxForceLayout)
        Me.Controls.Add(Me.LabelChannels)
        Me.Controls.Add(Me.ComboBoxLayout)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TreeViewAudio)
        Me.Controls.Add(Me.ClearAudioList)
        Me.Controls.Add(Me.SelectAudio)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AudioMerge"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Merge Mono-Wav/Flac to Wav or Flac"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SelectAudio As System.Windows.Forms.Button
    Friend WithEvents ClearAudioList As System.Windows.Forms.Button
    Friend WithEvents TreeViewAudio As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLayout As System.Windows.Forms.ComboBox
    Friend WithEvents LabelChannels As System.Windows.Forms.Label
    Friend WithEvents CheckBoxForceLayout As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFlacExport As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonGroup As System.Windows.Forms.Button
    Friend WithEvents ButtonMerge As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GetAudioDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
End Class

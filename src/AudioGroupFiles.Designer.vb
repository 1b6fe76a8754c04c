<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioGroupFiles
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AudioGroupFiles))
        Me.ButtonReturn = New System.Windows.Forms.Button()
        Me.ButtonGroupTo = New System.Windows.Forms.Button()
        Me.TreeViewGroupFiles = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TextBoxInputName = New System.Windows.Forms.TextBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonUnselectAll = New System.Windows.Forms.Button()
        Me.ButtonSelectAll = New System.Windows.Forms.Button()
        Me.ButtonCollapseAll = New System.Windows.Forms.Button()
        Me.ButtonExpandAll = New System.Windows.Forms.Button()
        Me.ButtonUngroup = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ButtonReturn
        '
        Me.ButtonReturn.AutoSize = True
        Me.ButtonReturn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonReturn.Location = New System.Drawing.Point(604, 361)
        Me.ButtonReturn.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonReturn.Name = "ButtonReturn"
        Me.ButtonReturn.Size = New System.Drawing.Size(89, 28)
        Me.ButtonReturn.TabIndex = 9
        Me.ButtonReturn.Text = "Next >>"
        '
        'ButtonGroupTo
        '
        Me.ButtonGroupTo.AutoSize = True
        Me.ButtonGroupTo.Location = New System.Drawing.Point(13, 13)
        Me.ButtonGroupTo.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonGroupTo.Name = "ButtonGroupTo"
        Me.ButtonGroupTo.Size = New System.Drawing.Size(96, 38)
        Me.ButtonGroupTo.TabIndex = 1
        Me.ButtonGroupTo.Text = "Group To"
        '
        'TreeViewGroupFiles
        '
        Me.TreeViewGroupFiles.ImageIndex = 0
        Me.TreeViewGroupFiles.ImageList = Me.ImageList1
        Me.TreeViewGroupFiles.Location = New System.Drawing.Point(13, 58)
        Me.TreeViewGroupFiles.Name = "TreeViewGroupFiles"
        Me.TreeViewGroupFiles.SelectedImageIndex = 0
        Me.TreeViewGroupFiles.Size = New System.Drawing.Size(681, 298)
        Me.TreeViewGroupFiles.TabIndex = 0
        Me.TreeViewGroupFiles.TabStop = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "music-beam.png")
        Me.ImageList1.Images.SetKeyName(1, "music--plus.png")
        '
        'TextBoxInputName
        '
        Me.TextBoxInputName.Location = New System.Drawing.Point(116, 21)
        Me.TextBoxInputName.Name = "TextBoxInputName"
        Me.TextBoxInputName.Size = New System.Drawing.Size(225, 22)
        Me.TextBoxInputName.TabIndex = 2
        '
        'ButtonOK
        '
        Me.ButtonOK.AutoSize = True
        Me.ButtonOK.Location = New System.Drawing.Point(348, 18)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(48, 28)
        Me.ButtonOK.TabIndex = 3
        Me.ButtonOK.Text = "Ok"
        '
        'ButtonUnselectAll
        '
        Me.ButtonUnselectAll.AutoSize = True
        Me.ButtonUnselectAll.Location = New System.Drawing.Point(101, 361)
        Me.ButtonUnselectAll.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonUnselectAll.Name = "ButtonUnselectAll"
        Me.ButtonUnselectAll.Size = New System.Drawing.Size(92, 28)
        Me.ButtonUnselectAll.TabIndex = 6
        Me.ButtonUnselectAll.Text = "Unselect All"
        Me.ButtonUnselectAll.UseVisualStyleBackColor = True
        '
        'ButtonSelectAll
        '
        Me.ButtonSelectAll.AutoSize = True
        Me.ButtonSelectAll.Location = New System.Drawing.Point(11, 361)
        Me.ButtonSelectAll.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonSelectAll.Name = "ButtonSelectAll"
        Me.ButtonSelectAll.Size = New System.Drawing.Size(84, 28)
        Me.ButtonSelectAll.TabIndex = 5
        Me.ButtonSelectAll.Text = "Select All"
        Me.ButtonSelectAll.UseVisualStyleBackColor = True
        '
        'ButtonCollapseAll
        '
        Me.ButtonCollapseAll.AutoSize = True
        Me.ButtonCollapseAll.Location = New System.Drawing.Point(349, 361)
        Me.ButtonCollapseAll.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonCollapseAll.Name = "ButtonCollapseAll"
        Me.ButtonCollapseAll.Size = New System.Drawing.Size(91, 28)
        Me.ButtonCollapseAll.TabIndex = 8
        Me.ButtonCollapseAll.Text = "Collapse All"
        Me.ButtonCollapseAll.UseVisualStyleBackColor = True
        '
        'ButtonExpandAll
        '
        Me.ButtonExpandAll.AutoSize = True
        Me.ButtonExpandAll.Location = New System.Drawing.Point(259, 361)
        Me.ButtonExpandAll.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonExpandAll.Name = "ButtonExpandAll"
        Me.ButtonExpandAll.Size = New System.Drawing.Size(84, 28)
        Me.ButtonExpandAll.TabIndex = 7
        Me.ButtonExpandAll.Text = "Expand All"
        Me.ButtonExpandAll.UseVisualStyleBackColor = True
        '
        'ButtonUngroup
        '
        Me.ButtonUngroup.AutoSize = True
        Me.ButtonUngroup.Location = New System.Drawing.Point(610, 18)
        Me.ButtonUngroup.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonUngroup.Name = "ButtonUngroup"
        Me.ButtonUngroup.Size = New System.Drawing.Size(84, 28)
        Me.ButtonUngroup.TabIndex = 4
        Me.ButtonUngroup.Text = "Ungroup"
        Me.ButtonUngroup.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AutoSize = True
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(507, 361)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(89, 28)
        Me.ButtonCancel.TabIndex = 0
        Me.ButtonCancel.Text = "Cancel"
        '
        'AudioGroupFiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(706, 405)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonUngroup)
        Me.Controls.Add(Me.ButtonCollapseAll)
        Me.Controls.Add(Me.ButtonExpandAll)
        Me.Controls.Add(Me.ButtonUnselectAll)
        Me.Controls.Add(Me.ButtonSelectAll)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.TextBoxInputName)
        Me.Controls.Add(Me.TreeViewGroupFiles)
        Me.Controls.Add(Me.ButtonGroupTo)
        Me.Controls.Add(Me.ButtonReturn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AudioGroupFiles"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Group Mono-Wav Files"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonReturn As System.Windows.Forms.Button
    Friend WithEvents ButtonGroupTo As System.Windows.Forms.Button
    Friend WithEvents TreeViewGroupFiles As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TextBoxInputName As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonUnselectAll As System.Windows.Forms.Button
    Friend WithEvents ButtonSelectAll As System.Windows.Forms.Button
    Friend WithEvents ButtonCollapseAll As System.Windows.Forms.Button
    Friend WithEvents ButtonExpandAll As System.Windows.Forms.Button
    Friend WithEvents ButtonUngroup As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class

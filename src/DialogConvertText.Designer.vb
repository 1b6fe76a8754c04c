<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogConvertText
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
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.TextBoxReport = New System.Windows.Forms.RichTextBox()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonUTF7 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonUTF8 = New System.Windows.Forms.Button()
        Me.ButtonUTF32 = New System.Windows.Forms.Button()
        Me.ButtonASCII = New System.Windows.Forms.Button()
        Me.ButtonUnicode = New System.Windows.Forms.Button()
        Me.ButtonNormal = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.AutoSize = True
        Me.OK_Button.Location = New System.Drawing.Point(571, 326)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(89, 28)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Return"
        '
        'TextBoxReport
        '
        Me.TextBoxReport.DetectUrls = False
        Me.TextBoxReport.Location = New System.Drawing.Point(23, 44)
        Me.TextBoxReport.Name = "TextBoxReport"
        Me.TextBoxReport.Size = New System.Drawing.Size(637, 275)
        Me.TextBoxReport.TabIndex = 8
        Me.TextBoxReport.TabStop = False
        Me.TextBoxReport.Text = ""
        '
        'ButtonSave
        '
        Me.ButtonSave.AutoSize = True
        Me.ButtonSave.Location = New System.Drawing.Point(23, 326)
        Me.ButtonSave.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(97, 28)
        Me.ButtonSave.TabIndex = 9
        Me.ButtonSave.Text = "Save To File"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'ButtonUTF7
        '
        Me.ButtonUTF7.AutoSize = True
        Me.ButtonUTF7.Location = New System.Drawing.Point(92, 11)
        Me.ButtonUTF7.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonUTF7.Name = "ButtonUTF7"
        Me.ButtonUTF7.Size = New System.Drawing.Size(70, 28)
        Me.ButtonUTF7.TabIndex = 2
        Me.ButtonUTF7.Text = "UTF7"
        Me.ButtonUTF7.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Read As:"
        '
        'ButtonUTF8
        '
        Me.ButtonUTF8.AutoSize = True
        Me.ButtonUTF8.Location = New System.Drawing.Point(168, 11)
        Me.ButtonUTF8.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonUTF8.Name = "ButtonUTF8"
        Me.ButtonUTF8.Size = New System.Drawing.Size(70, 28)
        Me.ButtonUTF8.TabIndex = 3
        Me.ButtonUTF8.Text = "UTF8"
        Me.ButtonUTF8.UseVisualStyleBackColor = True
        '
        'ButtonUTF32
        '
        Me.ButtonUTF32.AutoSize = True
        Me.ButtonUTF32.Location = New System.Drawing.Point(244, 11)
        Me.ButtonUTF32.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonUTF32.Name = "ButtonUTF32"
        Me.ButtonUTF32.Size = New System.Drawing.Size(70, 28)
        Me.ButtonUTF32.TabIndex = 4
        Me.ButtonUTF32.Text = "UTF32"
        Me.ButtonUTF32.UseVisualStyleBackColor = True
        '
        'ButtonASCII
        '
        Me.ButtonASCII.AutoSize = True
        Me.ButtonASCII.Location = New System.Drawing.Point(377, 11)
        Me.ButtonASCII.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonASCII.Name = "ButtonASCII"
        Me.ButtonASCII.Size = New System.Drawing.Size(70, 28)
        Me.ButtonASCII.TabIndex = 5
        Me.ButtonASCII.Text = "ASCII"
        Me.ButtonASCII.UseVisualStyleBackColor = True
        '
        'ButtonUnicode
        '
        Me.ButtonUnicode.AutoSize = True
        Me.ButtonUnicode.Location = New System.Drawing.Point(453, 11)
        Me.ButtonUnicode.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonUnicode.Name = "ButtonUnicode"
        Me.ButtonUnicode.Size = New System.Drawing.Size(70, 28)
        Me.ButtonUnicode.TabIndex = 6
        Me.ButtonUnicode.Text = "Unicode"
        Me.ButtonUnicode.UseVisualStyleBackColor = True
        '
        'ButtonNormal
        '
        Me.ButtonNormal.AutoSize = True
        Me.ButtonNormal.Location = New System.Drawing.Point(590, 11)
        Me.ButtonNormal.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonNormal.Name = "ButtonNormal"
        Me.ButtonNormal.Size = New System.Drawing.Size(70, 28)
        Me.ButtonNormal.TabIndex = 7
        Me.ButtonNormal.Text = "Normal"
        Me.ButtonNormal.UseVisualStyleBackColor = True
        '
        'DialogConvertText
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(682, 367)
        Me.Controls.Add(Me.ButtonNormal)
        Me.Controls.Add(Me.ButtonUnicode)
        Me.Controls.Add(Me.ButtonASCII)
        Me.Controls.Add(Me.ButtonUTF32)
        Me.Controls.Add(Me.ButtonUTF8)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonUTF7)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.TextBoxReport)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogConvertText"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Text Format Conversion"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents TextBoxReport As System.Windows.Forms.RichTextBox
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ButtonUTF7 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonUTF8 As System.Windows.Forms.Button
    Friend WithEvents ButtonUTF32 As System.Windows.Forms.Button
    Friend WithEvents ButtonASCII As System.Windows.Forms.Button
    Friend WithEvents ButtonUnicode As System.Windows.Forms.Button
    Friend WithEvents ButtonNormal As System.Windows.Forms.Button

End Class

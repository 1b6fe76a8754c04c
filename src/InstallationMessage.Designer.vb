<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InstallationMessage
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
        Me.LinkAviSynth = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.AutoSize = True
        Me.OK_Button.Location = New System.Drawing.Point(571, 326)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(89, 28)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'TextBoxReport
        '
        Me.TextBoxReport.DetectUrls = False
        Me.TextBoxReport.Location = New System.Drawing.Point(23, 14)
        Me.TextBoxReport.Name = "TextBoxReport"
        Me.TextBoxReport.ReadOnly = True
        Me.TextBoxReport.Size = New System.Drawing.Size(637, 291)
        Me.TextBoxReport.TabIndex = 2
        Me.TextBoxReport.TabStop = False
        Me.TextBoxReport.Text = ""
        '
        'LinkAviSynth
        '
        Me.LinkAviSynth.AutoSize = True
        Me.LinkAviSynth.LinkArea = New System.Windows.Forms.LinkArea(0, 0)
        Me.LinkAviSynth.Location = New System.Drawing.Point(20, 318)
        Me.LinkAviSynth.Name = "LinkAviSynth"
        Me.LinkAviSynth.Size = New System.Drawing.Size(0, 17)
        Me.LinkAviSynth.TabIndex = 1
        '
        'InstallationMessage
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(682, 367)
        Me.Controls.Add(Me.LinkAviSynth)
        Me.Controls.Add(Me.TextBoxReport)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InstallationMessage"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Installation Error"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents TextBoxReport As System.Windows.Forms.RichTextBox
    Friend WithEvents LinkAviSynth As System.Windows.Forms.LinkLabel

End Class

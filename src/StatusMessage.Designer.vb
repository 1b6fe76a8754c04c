<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StatusMessage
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
        Me.TextLabel1 = New System.Windows.Forms.Label()
        Me.TextLabel2 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'TextLabel1
        '
        Me.TextLabel1.AutoEllipsis = True
        Me.TextLabel1.Location = New System.Drawing.Point(12, 12)
        Me.TextLabel1.Name = "TextLabel1"
        Me.TextLabel1.Size = New System.Drawing.Size(476, 24)
        Me.TextLabel1.TabIndex = 0
        Me.TextLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextLabel2
        '
        Me.TextLabel2.AutoEllipsis = True
        Me.TextLabel2.Location = New System.Drawing.Point(12, 40)
        Me.TextLabel2.Name = "TextLabel2"
        Me.TextLabel2.Size = New System.Drawing.Size(476, 24)
        Me.TextLabel2.TabIndex = 1
        Me.TextLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StatusMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(500, 76)
        Me.Controls.Add(Me.TextLabel2)
        Me.Controls.Add(Me.TextLabel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StatusMessage"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Status Message"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TextLabel1 As System.Windows.Forms.Label
    Friend WithEvents TextLabel2 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppSettingsAAC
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
        Me.ButtonQaac = New System.Windows.Forms.Button()
        Me.TextBoxQaac = New System.Windows.Forms.TextBox()
        Me.ButtonQaacEmpty = New System.Windows.Forms.Button()
        Me.ButtonNero = New System.Windows.Forms.Button()
        Me.TextBoxNero = New System.Windows.Forms.TextBox()
        Me.ButtonNeroEmpty = New System.Windows.Forms.Button()
        Me.CheckBoxNeroAudioDecoder = New System.Windows.Forms.CheckBox()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(451, 102)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 7
        Me.Cancel_Button.Text = "Return"
        '
        'ButtonQaac
        '
        Me.ButtonQaac.Location = New System.Drawing.Point(11, 11)
        Me.ButtonQaac.Name = "ButtonQaac"
        Me.ButtonQaac.Size = New System.Drawing.Size(90, 23)
        Me.ButtonQaac.TabIndex = 0
        Me.ButtonQaac.Text = "Qaac"
        Me.ButtonQaac.UseVisualStyleBackColor = True
        '
        'TextBoxQaac
        '
        Me.TextBoxQaac.Location = New System.Drawing.Point(106, 13)
        Me.TextBoxQaac.Name = "TextBoxQaac"
        Me.TextBoxQaac.ReadOnly = True
        Me.TextBoxQaac.Size = New System.Drawing.Size(350, 20)
        Me.TextBoxQaac.TabIndex = 1
        Me.TextBoxQaac.TabStop = False
        '
        'ButtonQaacEmpty
        '
        Me.ButtonQaacEmpty.Location = New System.Drawing.Point(461, 11)
        Me.ButtonQaacEmpty.Name = "ButtonQaacEmpty"
        Me.ButtonQaacEmpty.Size = New System.Drawing.Size(57, 23)
        Me.ButtonQaacEmpty.TabIndex = 2
        Me.ButtonQaacEmpty.Text = "Empty"
        Me.ButtonQaacEmpty.UseVisualStyleBackColor = True
        '
        'ButtonNero
        '
        Me.ButtonNero.Location = New System.Drawing.Point(11, 42)
        Me.ButtonNero.Name = "ButtonNero"
        Me.ButtonNero.Size = New System.Drawing.Size(90, 23)
        Me.ButtonNero.TabIndex = 3
        Me.ButtonNero.Text = "Nero Decoder"
        Me.ButtonNero.UseVisualStyleBackColor = True
        '
        'TextBoxNero
        '
        Me.TextBoxNero.Location = New System.Drawing.Point(106, 44)
        Me.TextBoxNero.Name = "TextBoxNero"
        Me.TextBoxNero.ReadOnly = True
        Me.TextBoxNero.Size = New System.Drawing.Size(350, 20)
        Me.TextBoxNero.TabIndex = 4
        Me.TextBoxNero.TabStop = False
        '
        'ButtonNeroEmpty
        '
        Me.ButtonNeroEmpty.Location = New System.Drawing.Point(461, 42)
        Me.ButtonNeroEmpty.Name = "ButtonNeroEmpty"
        Me.ButtonNeroEmpty.Size = New System.Drawing.Size(57, 23)
        Me.ButtonNeroEmpty.TabIndex = 5
        Me.ButtonNeroEmpty.Text = "Empty"
        Me.ButtonNeroEmpty.UseVisualStyleBackColor = True
        '
        'CheckBoxNeroAudioDecoder
        '
        Me.CheckBoxNeroAudioDecoder.AutoSize = True
        Me.CheckBoxNeroAudioDecoder.Location = New System.Drawing.Point(106, 74)
        Me.CheckBoxNeroAudioDecoder.Name = "CheckBoxNeroAudioDecoder"
        Me.CheckBoxNeroAudioDecoder.Size = New System.Drawing.Size(380, 17)
        Me.CheckBoxNeroAudioDecoder.TabIndex = 6
        Me.CheckBoxNeroAudioDecoder.Text = "Nero Audio Decoder (Part of Nero 7) is installed (AAC in MKV/MKA files)"
        Me.CheckBoxNeroAudioDecoder.UseVisualStyleBackColor = True
        '
        'AppSettingsAAC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(529, 137)
        Me.Controls.Add(Me.CheckBoxNeroAudioDecoder)
        Me.Controls.Add(Me.ButtonNeroEmpty)
        Me.Controls.Add(Me.TextBoxNero)
        Me.Controls.Add(Me.ButtonNero)
        Me.Controls.Add(Me.ButtonQaacEmpty)
        Me.Controls.Add(Me.TextBoxQaac)
        Me.Controls.Add(Me.ButtonQaac)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppSettingsAAC"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "AAC/ALAC Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ButtonQaac As System.Windows.Forms.Button
    Friend WithEvents TextBoxQaac As System.Windows.Forms.TextBox
    Friend WithEvents ButtonQaacEmpty As System.Windows.Forms.Button
    Friend WithEvents ButtonNero As System.Windows.Forms.Button
    Friend WithEvents TextBoxNero As System.Windows.Forms.TextBox
    Friend WithEvents ButtonNeroEmpty As System.Windows.Forms.Button
    Friend WithEvents CheckBoxNeroAudioDecoder As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppSettingsSpecWeb
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppSettingsSpecWeb))
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonSpecWebSettings = New System.Windows.Forms.Button()
        Me.TextBoxSpecWeb = New System.Windows.Forms.TextBox()
        Me.ButtonSpecWeb = New System.Windows.Forms.Button()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonSpecWebEmpty = New System.Windows.Forms.Button()
        Me.ButtonSpecWebInfo = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBoxSpecWebShowConsole = New System.Windows.Forms.CheckBox()
        Me.TextBoxLabSWVersion = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(431, 77)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 0
        Me.Cancel_Button.Text = "Return"
        '
        'ButtonSpecWebSettings
        '
        Me.ButtonSpecWebSettings.AutoSize = True
        Me.ButtonSpecWebSettings.Location = New System.Drawing.Point(80, 55)
        Me.ButtonSpecWebSettings.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ButtonSpecWebSettings.Name = "ButtonSpecWebSettings"
        Me.ButtonSpecWebSettings.Size = New System.Drawing.Size(108, 23)
        Me.ButtonSpecWebSettings.TabIndex = 5
        Me.ButtonSpecWebSettings.Text = "SpecWeb Settings"
        Me.ButtonSpecWebSettings.UseVisualStyleBackColor = True
        '
        'TextBoxSpecWeb
        '
        Me.TextBoxSpecWeb.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBoxSpecWeb.Location = New System.Drawing.Point(80, 31)
        Me.TextBoxSpecWeb.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TextBoxSpecWeb.Name = "TextBoxSpecWeb"
        Me.TextBoxSpecWeb.ReadOnly = True
        Me.TextBoxSpecWeb.Size = New System.Drawing.Size(370, 20)
        Me.TextBoxSpecWeb.TabIndex = 2
        Me.TextBoxSpecWeb.TabStop = False
        '
        'ButtonSpecWeb
        '
        Me.ButtonSpecWeb.AutoSize = True
        Me.ButtonSpecWeb.Location = New System.Drawing.Point(11, 29)
        Me.ButtonSpecWeb.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ButtonSpecWeb.Name = "ButtonSpecWeb"
        Me.ButtonSpecWeb.Size = New System.Drawing.Size(65, 23)
        Me.ButtonSpecWeb.TabIndex = 1
        Me.ButtonSpecWeb.Text = "SpecWeb"
        Me.ButtonSpecWeb.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "trash-can.png")
        Me.ImageList1.Images.SetKeyName(1, "information.png")
        '
        'ButtonSpecWebEmpty
        '
        Me.ButtonSpecWebEmpty.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ButtonSpecWebEmpty.FlatAppearance.BorderSize = 0
        Me.ButtonSpecWebEmpty.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSpecWebEmpty.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonSpecWebEmpty.ImageIndex = 0
        Me.ButtonSpecWebEmpty.ImageList = Me.ImageList1
        Me.ButtonSpecWebEmpty.Location = New System.Drawing.Point(454, 30)
        Me.ButtonSpecWebEmpty.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ButtonSpecWebEmpty.Name = "ButtonSpecWebEmpty"
        Me.ButtonSpecWebEmpty.Size = New System.Drawing.Size(19, 20)
        Me.ButtonSpecWebEmpty.TabIndex = 3
        Me.ButtonSpecWebEmpty.UseVisualStyleBackColor = True
        '
        'ButtonSpecWebInfo
        '
        Me.ButtonSpecWebInfo.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ButtonSpecWebInfo.FlatAppearance.BorderSize = 0
        Me.ButtonSpecWebInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSpecWebInfo.ImageIndex = 1
        Me.ButtonSpecWebInfo.ImageList = Me.ImageList1
        Me.ButtonSpecWebInfo.Location = New System.Drawing.Point(477, 29)
        Me.ButtonSpecWebInfo.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ButtonSpecWebInfo.Name = "ButtonSpecWebInfo"
        Me.ButtonSpecWebInfo.Size = New System.Drawing.Size(21, 23)
        Me.ButtonSpecWebInfo.TabIndex = 4
        Me.ButtonSpecWebInfo.TabStop = False
        Me.ButtonSpecWebInfo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(253, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "SpecWeb can not be used for Commercial purposes"
        '
        'CheckBoxSpecWebShowConsole
        '
        Me.CheckBoxSpecWebShowConsole.AutoSize = True
        Me.CheckBoxSpecWebShowConsole.Location = New System.Drawing.Point(192, 59)
        Me.CheckBoxSpecWebShowConsole.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CheckBoxSpecWebShowConsole.Name = "CheckBoxSpecWebShowConsole"
        Me.CheckBoxSpecWebShowConsole.Size = New System.Drawing.Size(231, 17)
        Me.CheckBoxSpecWebShowConsole.TabIndex = 54
        Me.CheckBoxSpecWebShowConsole.TabStop = False
        Me.CheckBoxSpecWebShowConsole.Text = "Show SpecWeb Console when playing files"
        Me.CheckBoxSpecWebShowConsole.UseVisualStyleBackColor = True
        '
        'TextBoxLabSWVersion
        '
        Me.TextBoxLabSWVersion.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabSWVersion.Location = New System.Drawing.Point(345, 14)
        Me.TextBoxLabSWVersion.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabSWVersion.Name = "TextBoxLabSWVersion"
        Me.TextBoxLabSWVersion.ReadOnly = True
        Me.TextBoxLabSWVersion.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabSWVersion.TabIndex = 56
        Me.TextBoxLabSWVersion.TabStop = False
        Me.TextBoxLabSWVersion.Text = "Version:"
        Me.TextBoxLabSWVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AppSettingsSpecWeb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(509, 112)
        Me.Controls.Add(Me.CheckBoxSpecWebShowConsole)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonSpecWebInfo)
        Me.Controls.Add(Me.ButtonSpecWebEmpty)
        Me.Controls.Add(Me.ButtonSpecWebSettings)
        Me.Controls.Add(Me.TextBoxSpecWeb)
        Me.Controls.Add(Me.ButtonSpecWeb)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.TextBoxLabSWVersion)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppSettingsSpecWeb"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SpecWeb Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ButtonSpecWebSettings As System.Windows.Forms.Button
    Friend WithEvents TextBoxSpecWeb As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSpecWeb As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ButtonSpecWebEmpty As System.Windows.Forms.Button
    Friend WithEvents ButtonSpecWebInfo As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxSpecWebShowConsole As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxLabSWVersion As System.Windows.Forms.TextBox
End Class

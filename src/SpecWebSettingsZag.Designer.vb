<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpecWebSettingsZag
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpecWebSettingsZag))
        Me.GetAudioDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.BckgrdWorkerEac3to = New System.ComponentModel.BackgroundWorker()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonReturn = New System.Windows.Forms.Button()
        Me.TextBoxFLevel2 = New System.Windows.Forms.TextBox()
        Me.TrackBarR2FLevel = New System.Windows.Forms.TrackBar()
        Me.TextBoxFLevel = New System.Windows.Forms.TextBox()
        Me.TrackBarLFE2FLevel = New System.Windows.Forms.TrackBar()
        Me.RadioButtonManPeak = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAutoPeak = New System.Windows.Forms.RadioButton()
        Me.TextBoxLabR2FLevel = New System.Windows.Forms.TextBox()
        Me.TextBoxLabLFE2FLevel = New System.Windows.Forms.TextBox()
        Me.TextBoxLabC2FLevel = New System.Windows.Forms.TextBox()
        Me.TextBoxLabPeakLevel = New System.Windows.Forms.TextBox()
        Me.CheckBoxChannelAdj = New System.Windows.Forms.CheckBox()
        Me.LabelTemp17 = New System.Windows.Forms.Label()
        Me.TextBoxR2FLevel = New System.Windows.Forms.TextBox()
        Me.LabelTemp16 = New System.Windows.Forms.Label()
        Me.TextBoxLFE2FLevel = New System.Windows.Forms.TextBox()
        Me.LabelTemp15 = New System.Windows.Forms.Label()
        Me.TextBoxC2FLevel = New System.Windows.Forms.TextBox()
        Me.TrackBarC2FLevel = New System.Windows.Forms.TrackBar()
        Me.LabelTemp14 = New System.Windows.Forms.Label()
        Me.TextBoxPeakLevel = New System.Windows.Forms.TextBox()
        Me.CheckBoxNormOnly = New System.Windows.Forms.CheckBox()
        Me.TrackBarPeakLevel = New System.Windows.Forms.TrackBar()
        Me.LabelZag = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        CType(Me.TrackBarR2FLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarLFE2FLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarC2FLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarPeakLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "music--plus.png")
        Me.ImageList1.Images.SetKeyName(1, "music-beam.png")
        Me.ImageList1.Images.SetKeyName(2, "ok.png")
        Me.ImageList1.Images.SetKeyName(3, "notok.png")
        Me.ImageList1.Images.SetKeyName(4, "ch-fl.png")
        Me.ImageList1.Images.SetKeyName(5, "ch-fr.png")
        Me.ImageList1.Images.SetKeyName(6, "ch-fc.png")
        Me.ImageList1.Images.SetKeyName(7, "ch-lfe.png")
        Me.ImageList1.Images.SetKeyName(8, "ch-sl.png")
        Me.ImageList1.Images.SetKeyName(9, "ch-sr.png")
        Me.ImageList1.Images.SetKeyName(10, "ch-bc.png")
        Me.ImageList1.Images.SetKeyName(11, "ch-bl.png")
        Me.ImageList1.Images.SetKeyName(12, "ch-br.png")
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AutoSize = True
        Me.ButtonCancel.Location = New System.Drawing.Point(497, 330)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(67, 28)
        Me.ButtonCancel.TabIndex = 154
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonReturn
        '
        Me.ButtonReturn.AutoSize = True
        Me.ButtonReturn.Location = New System.Drawing.Point(425, 330)
        Me.ButtonReturn.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonReturn.Name = "ButtonReturn"
        Me.ButtonReturn.Size = New System.Drawing.Size(67, 28)
        Me.ButtonReturn.TabIndex = 157
        Me.ButtonReturn.Text = "Return"
        Me.ButtonReturn.UseVisualStyleBackColor = True
        '
        'TextBoxFLevel2
        '
        Me.TextBoxFLevel2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxFLevel2.Location = New System.Drawing.Point(349, 290)
        Me.TextBoxFLevel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxFLevel2.Name = "TextBoxFLevel2"
        Me.TextBoxFLevel2.ReadOnly = True
        Me.TextBoxFLevel2.Size = New System.Drawing.Size(109, 15)
        Me.TextBoxFLevel2.TabIndex = 250
        Me.TextBoxFLevel2.TabStop = False
        Me.TextBoxFLevel2.Text = "| Level Fronts"
        '
        'TrackBarR2FLevel
        '
        Me.TrackBarR2FLevel.Location = New System.Drawing.Point(175, 259)
        Me.TrackBarR2FLevel.Margin = New System.Windows.Forms.Padding(4)
        Me.TrackBarR2FLevel.Maximum = 60
        Me.TrackBarR2FLevel.Minimum = -180
        Me.TrackBarR2FLevel.Name = "TrackBarR2FLevel"
        Me.TrackBarR2FLevel.Size = New System.Drawing.Size(267, 56)
        Me.TrackBarR2FLevel.TabIndex = 240
        Me.TrackBarR2FLevel.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TextBoxFLevel
        '
        Me.TextBoxFLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxFLevel.Location = New System.Drawing.Point(349, 178)
        Me.TextBoxFLevel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxFLevel.Name = "TextBoxFLevel"
        Me.TextBoxFLevel.ReadOnly = True
        Me.TextBoxFLevel.Size = New System.Drawing.Size(109, 15)
        Me.TextBoxFLevel.TabIndex = 249
        Me.TextBoxFLevel.TabStop = False
        Me.TextBoxFLevel.Text = "| Level Fronts"
        '
        'TrackBarLFE2FLevel
        '
        Me.TrackBarLFE2FLevel.Location = New System.Drawing.Point(175, 228)
        Me.TrackBarLFE2FLevel.Margin = New System.Windows.Forms.Padding(4)
        Me.TrackBarLFE2FLevel.Maximum = 60
        Me.TrackBarLFE2FLevel.Minimum = -180
        Me.TrackBarLFE2FLevel.Name = "TrackBarLFE2FLevel"
        Me.TrackBarLFE2FLevel.Size = New System.Drawing.Size(267, 56)
        Me.TrackBarLFE2FLevel.TabIndex = 238
        Me.TrackBarLFE2FLevel.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'RadioButtonManPeak
        '
        Me.RadioButtonManPeak.AutoSize = True
        Me.RadioButtonManPeak.Location = New System.Drawing.Point(307, 49)
        Me.RadioButtonManPeak.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButtonManPeak.Name = "RadioButtonManPeak"
        Me.RadioButtonManPeak.Size = New System.Drawing.Size(184, 21)
        Me.RadioButtonManPeak.TabIndex = 248
        Me.RadioButtonManPeak.TabStop = True
        Me.RadioButtonManPeak.Text = "Set Peak Level Manually"
        Me.RadioButtonManPeak.UseVisualStyleBackColor = True
        '
        'RadioButtonAutoPeak
        '
        Me.RadioButtonAutoPeak.AutoSize = True
        Me.RadioButtonAutoPeak.Location = New System.Drawing.Point(51, 49)
        Me.RadioButtonAutoPeak.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButtonAutoPeak.Name = "RadioButtonAutoPeak"
        Me.RadioButtonAutoPeak.Size = New System.Drawing.Size(215, 21)
        Me.RadioButtonAutoPeak.TabIndex = 247
        Me.RadioButtonAutoPeak.TabStop = True
        Me.RadioButtonAutoPeak.Text = "Derive Peak Level From Input"
        Me.RadioButtonAutoPeak.UseVisualStyleBackColor = True
        '
        'TextBoxLabR2FLevel
        '
        Me.TextBoxLabR2FLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabR2FLevel.Location = New System.Drawing.Point(9, 259)
        Me.TextBoxLabR2FLevel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxLabR2FLevel.Name = "TextBoxLabR2FLevel"
        Me.TextBoxLabR2FLevel.ReadOnly = True
        Me.TextBoxLabR2FLevel.Size = New System.Drawing.Size(159, 15)
        Me.TextBoxLabR2FLevel.TabIndex = 246
        Me.TextBoxLabR2FLevel.TabStop = False
        Me.TextBoxLabR2FLevel.Text = "Rears to Fronts Level:"
        Me.TextBoxLabR2FLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabLFE2FLevel
        '
        Me.TextBoxLabLFE2FLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabLFE2FLevel.Location = New System.Drawing.Point(9, 228)
        Me.TextBoxLabLFE2FLevel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxLabLFE2FLevel.Name = "TextBoxLabLFE2FLevel"
        Me.TextBoxLabLFE2FLevel.ReadOnly = True
        Me.TextBoxLabLFE2FLevel.Size = New System.Drawing.Size(159, 15)
        Me.TextBoxLabLFE2FLevel.TabIndex = 245
        Me.TextBoxLabLFE2FLevel.TabStop = False
        Me.TextBoxLabLFE2FLevel.Text = "LFE to Fronts Level:"
        Me.TextBoxLabLFE2FLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabC2FLevel
        '
        Me.TextBoxLabC2FLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabC2FLevel.Location = New System.Drawing.Point(9, 198)
        Me.TextBoxLabC2FLevel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxLabC2FLevel.Name = "TextBoxLabC2FLevel"
        Me.TextBoxLabC2FLevel.ReadOnly = True
        Me.TextBoxLabC2FLevel.Size = New System.Drawing.Size(159, 15)
        Me.TextBoxLabC2FLevel.TabIndex = 244
        Me.TextBoxLabC2FLevel.TabStop = False
        Me.TextBoxLabC2FLevel.Text = "C to Fronts Level:"
        Me.TextBoxLabC2FLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabPeakLevel
        '
        Me.TextBoxLabPeakLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabPeakLevel.Location = New System.Drawing.Point(31, 77)
        Me.TextBoxLabPeakLevel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxLabPeakLevel.Name = "TextBoxLabPeakLevel"
        Me.TextBoxLabPeakLevel.ReadOnly = True
        Me.TextBoxLabPeakLevel.Size = New System.Drawing.Size(137, 15)
        Me.TextBoxLabPeakLevel.TabIndex = 243
        Me.TextBoxLabPeakLevel.TabStop = False
        Me.TextBoxLabPeakLevel.Text = "Peak Level:"
        Me.TextBoxLabPeakLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBoxChannelAdj
        '
        Me.CheckBoxChannelAdj.AutoSize = True
        Me.CheckBoxChannelAdj.Location = New System.Drawing.Point(51, 150)
        Me.CheckBoxChannelAdj.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxChannelAdj.Name = "CheckBoxChannelAdj"
        Me.CheckBoxChannelAdj.Size = New System.Drawing.Size(419, 21)
        Me.CheckBoxChannelAdj.TabIndex = 233
        Me.CheckBoxChannelAdj.Text = "Normalize To Peak Level With Following Channel Adjustments"
        Me.CheckBoxChannelAdj.UseVisualStyleBackColor = True
        '
        'LabelTemp17
        '
        Me.LabelTemp17.AutoSize = True
        Me.LabelTemp17.Location = New System.Drawing.Point(493, 259)
        Me.LabelTemp17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelTemp17.Name = "LabelTemp17"
        Me.LabelTemp17.Size = New System.Drawing.Size(25, 17)
        Me.LabelTemp17.TabIndex = 242
        Me.LabelTemp17.Text = "dB"
        '
        'TextBoxR2FLevel
        '
        Me.TextBoxR2FLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxR2FLevel.Location = New System.Drawing.Point(447, 259)
        Me.TextBoxR2FLevel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxR2FLevel.Name = "TextBoxR2FLevel"
        Me.TextBoxR2FLevel.ReadOnly = True
        Me.TextBoxR2FLevel.Size = New System.Drawing.Size(40, 15)
        Me.TextBoxR2FLevel.TabIndex = 241
        Me.TextBoxR2FLevel.TabStop = False
        Me.TextBoxR2FLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelTemp16
        '
        Me.LabelTemp16.AutoSize = True
        Me.LabelTemp16.Location = New System.Drawing.Point(493, 228)
        Me.LabelTemp16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelTemp16.Name = "LabelTemp16"
        Me.LabelTemp16.Size = New System.Drawing.Size(25, 17)
        Me.LabelTemp16.TabIndex = 239
        Me.LabelTemp16.Text = "dB"
        '
        'TextBoxLFE2FLevel
        '
        Me.TextBoxLFE2FLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLFE2FLevel.Location = New System.Drawing.Point(447, 228)
        Me.TextBoxLFE2FLevel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxLFE2FLevel.Name = "TextBoxLFE2FLevel"
        Me.TextBoxLFE2FLevel.ReadOnly = True
        Me.TextBoxLFE2FLevel.Size = New System.Drawing.Size(40, 15)
        Me.TextBoxLFE2FLevel.TabIndex = 237
        Me.TextBoxLFE2FLevel.TabStop = False
        Me.TextBoxLFE2FLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelTemp15
        '
        Me.LabelTemp15.AutoSize = True
        Me.LabelTemp15.Location = New System.Drawing.Point(493, 198)
        Me.LabelTemp15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelTemp15.Name = "LabelTemp15"
        Me.LabelTemp15.Size = New System.Drawing.Size(25, 17)
        Me.LabelTemp15.TabIndex = 236
        Me.LabelTemp15.Text = "dB"
        '
        'TextBoxC2FLevel
        '
        Me.TextBoxC2FLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxC2FLevel.Location = New System.Drawing.Point(447, 198)
        Me.TextBoxC2FLevel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxC2FLevel.Name = "TextBoxC2FLevel"
        Me.TextBoxC2FLevel.ReadOnly = True
        Me.TextBoxC2FLevel.Size = New System.Drawing.Size(40, 15)
        Me.TextBoxC2FLevel.TabIndex = 235
        Me.TextBoxC2FLevel.TabStop = False
        Me.TextBoxC2FLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TrackBarC2FLevel
        '
        Me.TrackBarC2FLevel.Location = New System.Drawing.Point(175, 198)
        Me.TrackBarC2FLevel.Margin = New System.Windows.Forms.Padding(4)
        Me.TrackBarC2FLevel.Maximum = 60
        Me.TrackBarC2FLevel.Minimum = -180
        Me.TrackBarC2FLevel.Name = "TrackBarC2FLevel"
        Me.TrackBarC2FLevel.Size = New System.Drawing.Size(267, 56)
        Me.TrackBarC2FLevel.TabIndex = 234
        Me.TrackBarC2FLevel.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'LabelTemp14
        '
        Me.LabelTemp14.AutoSize = True
        Me.LabelTemp14.Location = New System.Drawing.Point(489, 77)
        Me.LabelTemp14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelTemp14.Name = "LabelTemp14"
        Me.LabelTemp14.Size = New System.Drawing.Size(25, 17)
        Me.LabelTemp14.TabIndex = 232
        Me.LabelTemp14.Text = "dB"
        '
        'TextBoxPeakLevel
        '
        Me.TextBoxPeakLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxPeakLevel.Location = New System.Drawing.Point(448, 77)
        Me.TextBoxPeakLevel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxPeakLevel.Name = "TextBoxPeakLevel"
        Me.TextBoxPeakLevel.ReadOnly = True
        Me.TextBoxPeakLevel.Size = New System.Drawing.Size(35, 15)
        Me.TextBoxPeakLevel.TabIndex = 231
        Me.TextBoxPeakLevel.TabStop = False
        Me.TextBoxPeakLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBoxNormOnly
        '
        Me.CheckBoxNormOnly.AutoSize = True
        Me.CheckBoxNormOnly.Location = New System.Drawing.Point(51, 121)
        Me.CheckBoxNormOnly.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxNormOnly.Name = "CheckBoxNormOnly"
        Me.CheckBoxNormOnly.Size = New System.Drawing.Size(221, 21)
        Me.CheckBoxNormOnly.TabIndex = 229
        Me.CheckBoxNormOnly.Text = "Normalize To Peak Level Only"
        Me.CheckBoxNormOnly.UseVisualStyleBackColor = True
        '
        'TrackBarPeakLevel
        '
        Me.TrackBarPeakLevel.Location = New System.Drawing.Point(175, 77)
        Me.TrackBarPeakLevel.Margin = New System.Windows.Forms.Padding(4)
        Me.TrackBarPeakLevel.Maximum = 0
        Me.TrackBarPeakLevel.Minimum = -300
        Me.TrackBarPeakLevel.Name = "TrackBarPeakLevel"
        Me.TrackBarPeakLevel.Size = New System.Drawing.Size(267, 56)
        Me.TrackBarPeakLevel.TabIndex = 230
        Me.TrackBarPeakLevel.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'LabelZag
        '
        Me.LabelZag.AutoSize = True
        Me.LabelZag.Location = New System.Drawing.Point(31, 17)
        Me.LabelZag.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelZag.Name = "LabelZag"
        Me.LabelZag.Size = New System.Drawing.Size(305, 17)
        Me.LabelZag.TabIndex = 256
        Me.LabelZag.Text = "Automatic Gain Settings (Zag Post-Processing)"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(15, 24)
        Me.TextBox4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBox4.Multiline = True
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(545, 4)
        Me.TextBox4.TabIndex = 257
        Me.TextBox4.TabStop = False
        '
        'SpecWebSettingsZag
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(581, 376)
        Me.Controls.Add(Me.LabelZag)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.TextBoxFLevel2)
        Me.Controls.Add(Me.TrackBarR2FLevel)
        Me.Controls.Add(Me.TextBoxFLevel)
        Me.Controls.Add(Me.TrackBarLFE2FLevel)
        Me.Controls.Add(Me.RadioButtonManPeak)
        Me.Controls.Add(Me.RadioButtonAutoPeak)
        Me.Controls.Add(Me.TextBoxLabR2FLevel)
        Me.Controls.Add(Me.TextBoxLabLFE2FLevel)
        Me.Controls.Add(Me.TextBoxLabC2FLevel)
        Me.Controls.Add(Me.TextBoxLabPeakLevel)
        Me.Controls.Add(Me.CheckBoxChannelAdj)
        Me.Controls.Add(Me.LabelTemp17)
        Me.Controls.Add(Me.TextBoxR2FLevel)
        Me.Controls.Add(Me.LabelTemp16)
        Me.Controls.Add(Me.TextBoxLFE2FLevel)
        Me.Controls.Add(Me.LabelTemp15)
        Me.Controls.Add(Me.TextBoxC2FLevel)
        Me.Controls.Add(Me.TrackBarC2FLevel)
        Me.Controls.Add(Me.LabelTemp14)
        Me.Controls.Add(Me.TextBoxPeakLevel)
        Me.Controls.Add(Me.CheckBoxNormOnly)
        Me.Controls.Add(Me.TrackBarPeakLevel)
        Me.Controls.Add(Me.ButtonReturn)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SpecWebSettingsZag"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SpecWeb Zag Automatic Gain Settings"
        CType(Me.TrackBarR2FLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarLFE2FLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarC2FLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarPeakLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GetAudioDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents BckgrdWorkerEac3to As System.ComponentModel.BackgroundWorker
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonReturn As System.Windows.Forms.Button
    Friend WithEvents TextBoxFLevel2 As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarR2FLevel As System.Windows.Forms.TrackBar
    Friend WithEvents TextBoxFLevel As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarLFE2FLevel As System.Windows.Forms.TrackBar
    Friend WithEvents RadioButtonManPeak As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAutoPeak As System.Windows.Forms.RadioButton
    Friend WithEvents TextBoxLabR2FLevel As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabLFE2FLevel As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabC2FLevel As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabPeakLevel As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxChannelAdj As System.Windows.Forms.CheckBox
    Friend WithEvents LabelTemp17 As System.Windows.Forms.Label
    Friend WithEvents TextBoxR2FLevel As System.Windows.Forms.TextBox
    Friend WithEvents LabelTemp16 As System.Windows.Forms.Label
    Friend WithEvents TextBoxLFE2FLevel As System.Windows.Forms.TextBox
    Friend WithEvents LabelTemp15 As System.Windows.Forms.Label
    Friend WithEvents TextBoxC2FLevel As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarC2FLevel As System.Windows.Forms.TrackBar
    Friend WithEvents LabelTemp14 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPeakLevel As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxNormOnly As System.Windows.Forms.CheckBox
    Friend WithEvents TrackBarPeakLevel As System.Windows.Forms.TrackBar
    Friend WithEvents LabelZag As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
End Class

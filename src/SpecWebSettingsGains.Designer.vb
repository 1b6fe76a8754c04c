<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpecWebSettingsGains
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpecWebSettingsGains))
        Me.GetAudioDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.BckgrdWorkerEac3to = New System.ComponentModel.BackgroundWorker()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.TrackBarLFGain = New AudioMuxer.TrackBarNoFocus()
        Me.TextBoxLFGain = New System.Windows.Forms.TextBox()
        Me.TextBoxRFGain = New System.Windows.Forms.TextBox()
        Me.TrackBarRFGain = New AudioMuxer.TrackBarNoFocus()
        Me.TextBoxCGain = New System.Windows.Forms.TextBox()
        Me.TrackBarCGain = New AudioMuxer.TrackBarNoFocus()
        Me.TextBoxLFEGain = New System.Windows.Forms.TextBox()
        Me.TrackBarLFEGain = New AudioMuxer.TrackBarNoFocus()
        Me.TextBoxLSGain = New System.Windows.Forms.TextBox()
        Me.TrackBarLSGain = New AudioMuxer.TrackBarNoFocus()
        Me.TextBoxRSGain = New System.Windows.Forms.TextBox()
        Me.TrackBarRSGain = New AudioMuxer.TrackBarNoFocus()
        Me.LabelGain = New System.Windows.Forms.Label()
        Me.LabelTemp09 = New System.Windows.Forms.Label()
        Me.LabelTemp10 = New System.Windows.Forms.Label()
        Me.LabelTemp11 = New System.Windows.Forms.Label()
        Me.LabelTemp12 = New System.Windows.Forms.Label()
        Me.LabelTemp13 = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonReturn = New System.Windows.Forms.Button()
        Me.TextBoxLabLFGain = New System.Windows.Forms.TextBox()
        Me.TextBoxLabRFGain = New System.Windows.Forms.TextBox()
        Me.TextBoxLabCGain = New System.Windows.Forms.TextBox()
        Me.TextBoxLabLFEGain = New System.Windows.Forms.TextBox()
        Me.TextBoxLabLSGain = New System.Windows.Forms.TextBox()
        Me.TextBoxLabRSGain = New System.Windows.Forms.TextBox()
        Me.LabelTemp08 = New System.Windows.Forms.Label()
        CType(Me.TrackBarLFGain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarRFGain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarCGain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarLFEGain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarLSGain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarRSGain, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'TrackBarLFGain
        '
        Me.TrackBarLFGain.Location = New System.Drawing.Point(95, 37)
        Me.TrackBarLFGain.Maximum = 150
        Me.TrackBarLFGain.Minimum = -1100
        Me.TrackBarLFGain.Name = "TrackBarLFGain"
        Me.TrackBarLFGain.Size = New System.Drawing.Size(208, 45)
        Me.TrackBarLFGain.TabIndex = 8
        Me.TrackBarLFGain.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TextBoxLFGain
        '
        Me.TextBoxLFGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLFGain.Location = New System.Drawing.Point(308, 37)
        Me.TextBoxLFGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLFGain.Name = "TextBoxLFGain"
        Me.TextBoxLFGain.ReadOnly = True
        Me.TextBoxLFGain.Size = New System.Drawing.Size(30, 13)
        Me.TextBoxLFGain.TabIndex = 9
        Me.TextBoxLFGain.TabStop = False
        Me.TextBoxLFGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxRFGain
        '
        Me.TextBoxRFGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxRFGain.Location = New System.Drawing.Point(308, 62)
        Me.TextBoxRFGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxRFGain.Name = "TextBoxRFGain"
        Me.TextBoxRFGain.ReadOnly = True
        Me.TextBoxRFGain.Size = New System.Drawing.Size(30, 13)
        Me.TextBoxRFGain.TabIndex = 13
        Me.TextBoxRFGain.TabStop = False
        Me.TextBoxRFGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TrackBarRFGain
        '
        Me.TrackBarRFGain.Location = New System.Drawing.Point(95, 62)
        Me.TrackBarRFGain.Maximum = 150
        Me.TrackBarRFGain.Minimum = -1100
        Me.TrackBarRFGain.Name = "TrackBarRFGain"
        Me.TrackBarRFGain.Size = New System.Drawing.Size(208, 45)
        Me.TrackBarRFGain.TabIndex = 12
        Me.TrackBarRFGain.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TextBoxCGain
        '
        Me.TextBoxCGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxCGain.Location = New System.Drawing.Point(308, 87)
        Me.TextBoxCGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxCGain.Name = "TextBoxCGain"
        Me.TextBoxCGain.ReadOnly = True
        Me.TextBoxCGain.Size = New System.Drawing.Size(30, 13)
        Me.TextBoxCGain.TabIndex = 17
        Me.TextBoxCGain.TabStop = False
        Me.TextBoxCGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TrackBarCGain
        '
        Me.TrackBarCGain.Location = New System.Drawing.Point(95, 87)
        Me.TrackBarCGain.Maximum = 150
        Me.TrackBarCGain.Minimum = -1100
        Me.TrackBarCGain.Name = "TrackBarCGain"
        Me.TrackBarCGain.Size = New System.Drawing.Size(208, 45)
        Me.TrackBarCGain.TabIndex = 16
        Me.TrackBarCGain.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TextBoxLFEGain
        '
        Me.TextBoxLFEGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLFEGain.Location = New System.Drawing.Point(308, 112)
        Me.TextBoxLFEGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLFEGain.Name = "TextBoxLFEGain"
        Me.TextBoxLFEGain.ReadOnly = True
        Me.TextBoxLFEGain.Size = New System.Drawing.Size(30, 13)
        Me.TextBoxLFEGain.TabIndex = 21
        Me.TextBoxLFEGain.TabStop = False
        Me.TextBoxLFEGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TrackBarLFEGain
        '
        Me.TrackBarLFEGain.Location = New System.Drawing.Point(95, 112)
        Me.TrackBarLFEGain.Maximum = 150
        Me.TrackBarLFEGain.Minimum = -1100
        Me.TrackBarLFEGain.Name = "TrackBarLFEGain"
        Me.TrackBarLFEGain.Size = New System.Drawing.Size(208, 45)
        Me.TrackBarLFEGain.TabIndex = 20
        Me.TrackBarLFEGain.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TextBoxLSGain
        '
        Me.TextBoxLSGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLSGain.Location = New System.Drawing.Point(308, 137)
        Me.TextBoxLSGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLSGain.Name = "TextBoxLSGain"
        Me.TextBoxLSGain.ReadOnly = True
        Me.TextBoxLSGain.Size = New System.Drawing.Size(30, 13)
        Me.TextBoxLSGain.TabIndex = 25
        Me.TextBoxLSGain.TabStop = False
        Me.TextBoxLSGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TrackBarLSGain
        '
        Me.TrackBarLSGain.Location = New System.Drawing.Point(95, 137)
        Me.TrackBarLSGain.Maximum = 150
        Me.TrackBarLSGain.Minimum = -1100
        Me.TrackBarLSGain.Name = "TrackBarLSGain"
        Me.TrackBarLSGain.Size = New System.Drawing.Size(208, 45)
        Me.TrackBarLSGain.TabIndex = 24
        Me.TrackBarLSGain.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TextBoxRSGain
        '
        Me.TextBoxRSGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxRSGain.Location = New System.Drawing.Point(308, 162)
        Me.TextBoxRSGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxRSGain.Name = "TextBoxRSGain"
        Me.TextBoxRSGain.ReadOnly = True
        Me.TextBoxRSGain.Size = New System.Drawing.Size(30, 13)
        Me.TextBoxRSGain.TabIndex = 29
        Me.TextBoxRSGain.TabStop = False
        Me.TextBoxRSGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TrackBarRSGain
        '
        Me.TrackBarRSGain.Location = New System.Drawing.Point(95, 162)
        Me.TrackBarRSGain.Maximum = 150
        Me.TrackBarRSGain.Minimum = -1100
        Me.TrackBarRSGain.Name = "TrackBarRSGain"
        Me.TrackBarRSGain.Size = New System.Drawing.Size(208, 45)
        Me.TrackBarRSGain.TabIndex = 28
        Me.TrackBarRSGain.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'LabelGain
        '
        Me.LabelGain.AutoSize = True
        Me.LabelGain.Location = New System.Drawing.Point(12, 9)
        Me.LabelGain.Name = "LabelGain"
        Me.LabelGain.Size = New System.Drawing.Size(138, 13)
        Me.LabelGain.TabIndex = 3
        Me.LabelGain.Text = "Gain Settings (use carefully)"
        '
        'LabelTemp09
        '
        Me.LabelTemp09.AutoSize = True
        Me.LabelTemp09.Location = New System.Drawing.Point(343, 62)
        Me.LabelTemp09.Name = "LabelTemp09"
        Me.LabelTemp09.Size = New System.Drawing.Size(20, 13)
        Me.LabelTemp09.TabIndex = 14
        Me.LabelTemp09.Text = "dB"
        '
        'LabelTemp10
        '
        Me.LabelTemp10.AutoSize = True
        Me.LabelTemp10.Location = New System.Drawing.Point(343, 87)
        Me.LabelTemp10.Name = "LabelTemp10"
        Me.LabelTemp10.Size = New System.Drawing.Size(20, 13)
        Me.LabelTemp10.TabIndex = 18
        Me.LabelTemp10.Text = "dB"
        '
        'LabelTemp11
        '
        Me.LabelTemp11.AutoSize = True
        Me.LabelTemp11.Location = New System.Drawing.Point(343, 112)
        Me.LabelTemp11.Name = "LabelTemp11"
        Me.LabelTemp11.Size = New System.Drawing.Size(20, 13)
        Me.LabelTemp11.TabIndex = 22
        Me.LabelTemp11.Text = "dB"
        '
        'LabelTemp12
        '
        Me.LabelTemp12.AutoSize = True
        Me.LabelTemp12.Location = New System.Drawing.Point(343, 137)
        Me.LabelTemp12.Name = "LabelTemp12"
        Me.LabelTemp12.Size = New System.Drawing.Size(20, 13)
        Me.LabelTemp12.TabIndex = 26
        Me.LabelTemp12.Text = "dB"
        '
        'LabelTemp13
        '
        Me.LabelTemp13.AutoSize = True
        Me.LabelTemp13.Location = New System.Drawing.Point(343, 162)
        Me.LabelTemp13.Name = "LabelTemp13"
        Me.LabelTemp13.Size = New System.Drawing.Size(20, 13)
        Me.LabelTemp13.TabIndex = 30
        Me.LabelTemp13.Text = "dB"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AutoSize = True
        Me.ButtonCancel.Location = New System.Drawing.Point(325, 202)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(50, 23)
        Me.ButtonCancel.TabIndex = 154
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonReturn
        '
        Me.ButtonReturn.AutoSize = True
        Me.ButtonReturn.Location = New System.Drawing.Point(271, 202)
        Me.ButtonReturn.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonReturn.Name = "ButtonReturn"
        Me.ButtonReturn.Size = New System.Drawing.Size(50, 23)
        Me.ButtonReturn.TabIndex = 157
        Me.ButtonReturn.Text = "Return"
        Me.ButtonReturn.UseVisualStyleBackColor = True
        '
        'TextBoxLabLFGain
        '
        Me.TextBoxLabLFGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabLFGain.Location = New System.Drawing.Point(7, 37)
        Me.TextBoxLabLFGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabLFGain.Name = "TextBoxLabLFGain"
        Me.TextBoxLabLFGain.ReadOnly = True
        Me.TextBoxLabLFGain.Size = New System.Drawing.Size(83, 13)
        Me.TextBoxLabLFGain.TabIndex = 159
        Me.TextBoxLabLFGain.TabStop = False
        Me.TextBoxLabLFGain.Text = "LF Gain:"
        Me.TextBoxLabLFGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabRFGain
        '
        Me.TextBoxLabRFGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabRFGain.Location = New System.Drawing.Point(8, 62)
        Me.TextBoxLabRFGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabRFGain.Name = "TextBoxLabRFGain"
        Me.TextBoxLabRFGain.ReadOnly = True
        Me.TextBoxLabRFGain.Size = New System.Drawing.Size(82, 13)
        Me.TextBoxLabRFGain.TabIndex = 160
        Me.TextBoxLabRFGain.TabStop = False
        Me.TextBoxLabRFGain.Text = "RF Gain:"
        Me.TextBoxLabRFGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabCGain
        '
        Me.TextBoxLabCGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabCGain.Location = New System.Drawing.Point(8, 87)
        Me.TextBoxLabCGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabCGain.Name = "TextBoxLabCGain"
        Me.TextBoxLabCGain.ReadOnly = True
        Me.TextBoxLabCGain.Size = New System.Drawing.Size(82, 13)
        Me.TextBoxLabCGain.TabIndex = 161
        Me.TextBoxLabCGain.TabStop = False
        Me.TextBoxLabCGain.Text = "C Gain:"
        Me.TextBoxLabCGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabLFEGain
        '
        Me.TextBoxLabLFEGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabLFEGain.Location = New System.Drawing.Point(8, 112)
        Me.TextBoxLabLFEGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabLFEGain.Name = "TextBoxLabLFEGain"
        Me.TextBoxLabLFEGain.ReadOnly = True
        Me.TextBoxLabLFEGain.Size = New System.Drawing.Size(82, 13)
        Me.TextBoxLabLFEGain.TabIndex = 162
        Me.TextBoxLabLFEGain.TabStop = False
        Me.TextBoxLabLFEGain.Text = "LFE Gain:"
        Me.TextBoxLabLFEGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabLSGain
        '
        Me.TextBoxLabLSGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabLSGain.Location = New System.Drawing.Point(8, 137)
        Me.TextBoxLabLSGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabLSGain.Name = "TextBoxLabLSGain"
        Me.TextBoxLabLSGain.ReadOnly = True
        Me.TextBoxLabLSGain.Size = New System.Drawing.Size(82, 13)
        Me.TextBoxLabLSGain.TabIndex = 163
        Me.TextBoxLabLSGain.TabStop = False
        Me.TextBoxLabLSGain.Text = "LS Gain:"
        Me.TextBoxLabLSGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabRSGain
        '
        Me.TextBoxLabRSGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabRSGain.Location = New System.Drawing.Point(8, 162)
        Me.TextBoxLabRSGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabRSGain.Name = "TextBoxLabRSGain"
        Me.TextBoxLabRSGain.ReadOnly = True
        Me.TextBoxLabRSGain.Size = New System.Drawing.Size(82, 13)
        Me.TextBoxLabRSGain.TabIndex = 164
        Me.TextBoxLabRSGain.TabStop = False
        Me.TextBoxLabRSGain.Text = "RS Gain:"
        Me.TextBoxLabRSGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelTemp08
        '
        Me.LabelTemp08.AutoSize = True
        Me.LabelTemp08.Location = New System.Drawing.Point(343, 37)
        Me.LabelTemp08.Name = "LabelTemp08"
        Me.LabelTemp08.Size = New System.Drawing.Size(20, 13)
        Me.LabelTemp08.TabIndex = 10
        Me.LabelTemp08.Text = "dB"
        '
        'SpecWebSettingsGains
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(387, 238)
        Me.Controls.Add(Me.ButtonReturn)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.LabelGain)
        Me.Controls.Add(Me.TextBoxLabRSGain)
        Me.Controls.Add(Me.TextBoxLabLSGain)
        Me.Controls.Add(Me.TextBoxLabLFEGain)
        Me.Controls.Add(Me.TextBoxLabCGain)
        Me.Controls.Add(Me.TextBoxLabRFGain)
        Me.Controls.Add(Me.TextBoxLabLFGain)
        Me.Controls.Add(Me.LabelTemp13)
        Me.Controls.Add(Me.LabelTemp12)
        Me.Controls.Add(Me.LabelTemp11)
        Me.Controls.Add(Me.LabelTemp10)
        Me.Controls.Add(Me.LabelTemp09)
        Me.Controls.Add(Me.LabelTemp08)
        Me.Controls.Add(Me.TextBoxRSGain)
        Me.Controls.Add(Me.TrackBarRSGain)
        Me.Controls.Add(Me.TextBoxLSGain)
        Me.Controls.Add(Me.TrackBarLSGain)
        Me.Controls.Add(Me.TextBoxLFEGain)
        Me.Controls.Add(Me.TrackBarLFEGain)
        Me.Controls.Add(Me.TextBoxCGain)
        Me.Controls.Add(Me.TrackBarCGain)
        Me.Controls.Add(Me.TextBoxRFGain)
        Me.Controls.Add(Me.TrackBarRFGain)
        Me.Controls.Add(Me.TextBoxLFGain)
        Me.Controls.Add(Me.TrackBarLFGain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SpecWebSettingsGains"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SpecWeb Gain Settings"
        CType(Me.TrackBarLFGain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarRFGain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarCGain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarLFEGain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarLSGain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarRSGain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GetAudioDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents BckgrdWorkerEac3to As System.ComponentModel.BackgroundWorker
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents TrackBarLFGain As AudioMuxer.TrackBarNoFocus
    Friend WithEvents TextBoxLFGain As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxRFGain As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarRFGain As AudioMuxer.TrackBarNoFocus
    Friend WithEvents TextBoxCGain As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarCGain As AudioMuxer.TrackBarNoFocus
    Friend WithEvents TextBoxLFEGain As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarLFEGain As AudioMuxer.TrackBarNoFocus
    Friend WithEvents TextBoxLSGain As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarLSGain As AudioMuxer.TrackBarNoFocus
    Friend WithEvents TextBoxRSGain As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarRSGain As AudioMuxer.TrackBarNoFocus
    Friend WithEvents LabelGain As System.Windows.Forms.Label
    Friend WithEvents LabelTemp09 As System.Windows.Forms.Label
    Friend WithEvents LabelTemp10 As System.Windows.Forms.Label
    Friend WithEvents LabelTemp11 As System.Windows.Forms.Label
    Friend WithEvents LabelTemp12 As System.Windows.Forms.Label
    Friend WithEvents LabelTemp13 As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonReturn As System.Windows.Forms.Button
    Friend WithEvents TextBoxLabLFGain As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabRFGain As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabCGain As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabLFEGain As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabLSGain As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabRSGain As System.Windows.Forms.TextBox
    Friend WithEvents LabelTemp08 As System.Windows.Forms.Label
End Class

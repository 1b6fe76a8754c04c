<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpecWebSettingsSpeakers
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpecWebSettingsSpeakers))
        Me.GetAudioDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.BckgrdWorkerEac3to = New System.ComponentModel.BackgroundWorker()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.TrackBarLFSpeaker = New TrackBarNoFocus()
        Me.TextBoxLFSpeaker = New System.Windows.Forms.TextBox()
        Me.TextBoxRFSpeaker = New System.Windows.Forms.TextBox()
        Me.TrackBarRFSpeaker = New TrackBarNoFocus()
        Me.TextBoxCSpeaker = New System.Windows.Forms.TextBox()
        Me.TrackBarCSpeaker = New TrackBarNoFocus()
        Me.TextBoxLSSpeaker = New System.Windows.Forms.TextBox()
        Me.TrackBarLSSpeaker = New TrackBarNoFocus()
        Me.TextBoxRSSpeaker = New System.Windows.Forms.TextBox()
        Me.TrackBarRSSpeaker = New TrackBarNoFocus()
        Me.LabelTemp09 = New System.Windows.Forms.Label()
        Me.LabelTemp10 = New System.Windows.Forms.Label()
        Me.LabelTemp12 = New System.Windows.Forms.Label()
        Me.LabelTemp13 = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonReturn = New System.Windows.Forms.Button()
        Me.TextBoxLabLFGain = New System.Windows.Forms.TextBox()
        Me.TextBoxLabRFGain = New System.Windows.Forms.TextBox()
        Me.TextBoxLabCGain = New System.Windows.Forms.TextBox()
        Me.TextBoxLabLSGain = New System.Windows.Forms.TextBox()
        Me.TextBoxLabRSGain = New System.Windows.Forms.TextBox()
        Me.LabelTemp08 = New System.Windows.Forms.Label()
        Me.TextBoxLabPresets = New System.Windows.Forms.TextBox()
        Me.ComboBoxPresets = New System.Windows.Forms.ComboBox()
        Me.PictureBoxAngles = New System.Windows.Forms.PictureBox()
        CType(Me.TrackBarLFSpeaker, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarRFSpeaker, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarCSpeaker, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarLSSpeaker, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarRSSpeaker, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxAngles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GetAudioDialog
        '
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "ch-fl.png")
        Me.ImageList1.Images.SetKeyName(1, "ch-fr.png")
        Me.ImageList1.Images.SetKeyName(2, "ch-fc.png")
        Me.ImageList1.Images.SetKeyName(3, "ch-lfe.png")
        Me.ImageList1.Images.SetKeyName(4, "ch-sl.png")
        Me.ImageList1.Images.SetKeyName(5, "ch-sr.png")
        Me.ImageList1.Images.SetKeyName(6, "ch-bc.png")
        Me.ImageList1.Images.SetKeyName(7, "ch-bl.png")
        Me.ImageList1.Images.SetKeyName(8, "ch-br.png")
        '
        'BckgrdWorkerEac3to
        '
        '
        'SaveFileDialog
        '
        '
        'TrackBarLFSpeaker
        '
        Me.TrackBarLFSpeaker.Location = New System.Drawing.Point(95, 46)
        Me.TrackBarLFSpeaker.Maximum = 360
        Me.TrackBarLFSpeaker.Name = "TrackBarLFSpeaker"
        Me.TrackBarLFSpeaker.Size = New System.Drawing.Size(208, 45)
        Me.TrackBarLFSpeaker.TabIndex = 8
        Me.TrackBarLFSpeaker.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TextBoxLFSpeaker
        '
        Me.TextBoxLFSpeaker.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLFSpeaker.Location = New System.Drawing.Point(308, 46)
        Me.TextBoxLFSpeaker.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLFSpeaker.Name = "TextBoxLFSpeaker"
        Me.TextBoxLFSpeaker.ReadOnly = True
        Me.TextBoxLFSpeaker.Size = New System.Drawing.Size(30, 13)
        Me.TextBoxLFSpeaker.TabIndex = 9
        Me.TextBoxLFSpeaker.TabStop = False
        Me.TextBoxLFSpeaker.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxRFSpeaker
        '
        Me.TextBoxRFSpeaker.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxRFSpeaker.Location = New System.Drawing.Point(308, 71)
        Me.TextBoxRFSpeaker.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxRFSpeaker.Name = "TextBoxRFSpeaker"
        Me.TextBoxRFSpeaker.ReadOnly = True
        Me.TextBoxRFSpeaker.Size = New System.Drawing.Size(30, 13)
        Me.TextBoxRFSpeaker.TabIndex = 13
        Me.TextBoxRFSpeaker.TabStop = False
        Me.TextBoxRFSpeaker.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TrackBarRFSpeaker
        '
        Me.TrackBarRFSpeaker.Location = New System.Drawing.Point(95, 71)
        Me.TrackBarRFSpeaker.Maximum = 360
        Me.TrackBarRFSpeaker.Name = "TrackBarRFSpeaker"
        Me.TrackBarRFSpeaker.Size = New System.Drawing.Size(208, 45)
        Me.TrackBarRFSpeaker.TabIndex = 12
        Me.TrackBarRFSpeaker.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TextBoxCSpeaker
        '
        Me.TextBoxCSpeaker.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxCSpeaker.Location = New System.Drawing.Point(308, 96)
        Me.TextBoxCSpeaker.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxCSpeaker.Name = "TextBoxCSpeaker"
        Me.TextBoxCSpeaker.ReadOnly = True
        Me.TextBoxCSpeaker.Size = New System.Drawing.Size(30, 13)
        Me.TextBoxCSpeaker.TabIndex = 17
        Me.TextBoxCSpeaker.TabStop = False
        Me.TextBoxCSpeaker.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TrackBarCSpeaker
        '
        Me.TrackBarCSpeaker.Location = New System.Drawing.Point(95, 96)
        Me.TrackBarCSpeaker.Maximum = 360
        Me.TrackBarCSpeaker.Name = "TrackBarCSpeaker"
        Me.TrackBarCSpeaker.Size = New System.Drawing.Size(208, 45)
        Me.TrackBarCSpeaker.TabIndex = 16
        Me.TrackBarCSpeaker.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TextBoxLSSpeaker
        '
        Me.TextBoxLSSpeaker.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLSSpeaker.Location = New System.Drawing.Point(308, 122)
        Me.TextBoxLSSpeaker.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLSSpeaker.Name = "TextBoxLSSpeaker"
        Me.TextBoxLSSpeaker.ReadOnly = True
        Me.TextBoxLSSpeaker.Size = New System.Drawing.Size(30, 13)
        Me.TextBoxLSSpeaker.TabIndex = 25
        Me.TextBoxLSSpeaker.TabStop = False
        Me.TextBoxLSSpeaker.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TrackBarLSSpeaker
        '
        Me.TrackBarLSSpeaker.Location = New System.Drawing.Point(95, 122)
        Me.TrackBarLSSpeaker.Maximum = 360
        Me.TrackBarLSSpeaker.Name = "TrackBarLSSpeaker"
        Me.TrackBarLSSpeaker.Size = New System.Drawing.Size(208, 45)
        Me.TrackBarLSSpeaker.TabIndex = 24
        Me.TrackBarLSSpeaker.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TextBoxRSSpeaker
        '
        Me.TextBoxRSSpeaker.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxRSSpeaker.Location = New System.Drawing.Point(308, 147)
        Me.TextBoxRSSpeaker.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxRSSpeaker.Name = "TextBoxRSSpeaker"
        Me.TextBoxRSSpeaker.ReadOnly = True
        Me.TextBoxRSSpeaker.Size = New System.Drawing.Size(30, 13)
        Me.TextBoxRSSpeaker.TabIndex = 29
        Me.TextBoxRSSpeaker.TabStop = False
        Me.TextBoxRSSpeaker.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TrackBarRSSpeaker
        '
        Me.TrackBarRSSpeaker.Location = New System.Drawing.Point(95, 147)
        Me.TrackBarRSSpeaker.Maximum = 360
        Me.TrackBarRSSpeaker.Name = "TrackBarRSSpeaker"
        Me.TrackBarRSSpeaker.Size = New System.Drawing.Size(208, 45)
        Me.TrackBarRSSpeaker.TabIndex = 28
        Me.TrackBarRSSpeaker.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'LabelTemp09
        '
        Me.LabelTemp09.AutoSize = True
        Me.LabelTemp09.Location = New System.Drawing.Point(343, 71)
        Me.LabelTemp09.Name = "LabelTemp09"
        Me.LabelTemp09.Size = New System.Drawing.Size(45, 13)
        Me.LabelTemp09.TabIndex = 14
        Me.LabelTemp09.Text = "degrees"
        '
        'LabelTemp10
        '
        Me.LabelTemp10.AutoSize = True
        Me.LabelTemp10.Location = New System.Drawing.Point(343, 96)
        Me.LabelTemp10.Name = "LabelTemp10"
        Me.LabelTemp10.Size = New System.Drawing.Size(45, 13)
        Me.LabelTemp10.TabIndex = 18
        Me.LabelTemp10.Text = "degrees"
        '
        'LabelTemp12
        '
        Me.LabelTemp12.AutoSize = True
        Me.LabelTemp12.Location = New System.Drawing.Point(343, 122)
        Me.LabelTemp12.Name = "LabelTemp12"
        Me.LabelTemp12.Size = New System.Drawing.Size(45, 13)
        Me.LabelTemp12.TabIndex = 26
        Me.LabelTemp12.Text = "degrees"
        '
        'LabelTemp13
        '
        Me.LabelTemp13.AutoSize = True
        Me.LabelTemp13.Location = New System.Drawing.Point(343, 147)
        Me.LabelTemp13.Name = "LabelTemp13"
        Me.LabelTemp13.Size = New System.Drawing.Size(45, 13)
        Me.LabelTemp13.TabIndex = 30
        Me.LabelTemp13.Text = "degrees"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AutoSize = True
        Me.ButtonCancel.Location = New System.Drawing.Point(344, 184)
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
        Me.ButtonReturn.Location = New System.Drawing.Point(290, 184)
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
        Me.TextBoxLabLFGain.Location = New System.Drawing.Point(7, 46)
        Me.TextBoxLabLFGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabLFGain.Name = "TextBoxLabLFGain"
        Me.TextBoxLabLFGain.ReadOnly = True
        Me.TextBoxLabLFGain.Size = New System.Drawing.Size(83, 13)
        Me.TextBoxLabLFGain.TabIndex = 159
        Me.TextBoxLabLFGain.TabStop = False
        Me.TextBoxLabLFGain.Text = "LF Speaker:"
        Me.TextBoxLabLFGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabRFGain
        '
        Me.TextBoxLabRFGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabRFGain.Location = New System.Drawing.Point(8, 71)
        Me.TextBoxLabRFGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabRFGain.Name = "TextBoxLabRFGain"
        Me.TextBoxLabRFGain.ReadOnly = True
        Me.TextBoxLabRFGain.Size = New System.Drawing.Size(82, 13)
        Me.TextBoxLabRFGain.TabIndex = 160
        Me.TextBoxLabRFGain.TabStop = False
        Me.TextBoxLabRFGain.Text = "RF Speaker:"
        Me.TextBoxLabRFGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabCGain
        '
        Me.TextBoxLabCGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabCGain.Location = New System.Drawing.Point(8, 96)
        Me.TextBoxLabCGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabCGain.Name = "TextBoxLabCGain"
        Me.TextBoxLabCGain.ReadOnly = True
        Me.TextBoxLabCGain.Size = New System.Drawing.Size(82, 13)
        Me.TextBoxLabCGain.TabIndex = 161
        Me.TextBoxLabCGain.TabStop = False
        Me.TextBoxLabCGain.Text = "C Speaker:"
        Me.TextBoxLabCGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabLSGain
        '
        Me.TextBoxLabLSGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabLSGain.Location = New System.Drawing.Point(8, 122)
        Me.TextBoxLabLSGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabLSGain.Name = "TextBoxLabLSGain"
        Me.TextBoxLabLSGain.ReadOnly = True
        Me.TextBoxLabLSGain.Size = New System.Drawing.Size(82, 13)
        Me.TextBoxLabLSGain.TabIndex = 163
        Me.TextBoxLabLSGain.TabStop = False
        Me.TextBoxLabLSGain.Text = "LS Speaker:"
        Me.TextBoxLabLSGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabRSGain
        '
        Me.TextBoxLabRSGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabRSGain.Location = New System.Drawing.Point(8, 147)
        Me.TextBoxLabRSGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabRSGain.Name = "TextBoxLabRSGain"
        Me.TextBoxLabRSGain.ReadOnly = True
        Me.TextBoxLabRSGain.Size = New System.Drawing.Size(82, 13)
        Me.TextBoxLabRSGain.TabIndex = 164
        Me.TextBoxLabRSGain.TabStop = False
        Me.TextBoxLabRSGain.Text = "RS Speaker:"
        Me.TextBoxLabRSGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelTemp08
        '
        Me.LabelTemp08.AutoSize = True
        Me.LabelTemp08.Location = New System.Drawing.Point(343, 46)
        Me.LabelTemp08.Name = "LabelTemp08"
        Me.LabelTemp08.Size = New System.Drawing.Size(45, 13)
        Me.LabelTemp08.TabIndex = 10
        Me.LabelTemp08.Text = "degrees"
        '
        'TextBoxLabPresets
        '
        Me.TextBoxLabPresets.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabPresets.Location = New System.Drawing.Point(8, 16)
        Me.TextBoxLabPresets.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabPresets.Name = "TextBoxLabPresets"
        Me.TextBoxLabPresets.ReadOnly = True
        Me.TextBoxLabPresets.Size = New System.Drawing.Size(82, 13)
        Me.TextBoxLabPresets.TabIndex = 223
        Me.TextBoxLabPresets.TabStop = False
        Me.TextBoxLabPresets.Text = "Presets:"
        Me.TextBoxLabPresets.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ComboBoxPresets
        '
        Me.ComboBoxPresets.FormattingEnabled = True
        Me.ComboBoxPresets.Items.AddRange(New Object() {"ITU 5.1", "Square", "Custom"})
        Me.ComboBoxPresets.Location = New System.Drawing.Point(95, 13)
        Me.ComboBoxPresets.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxPresets.Name = "ComboBoxPresets"
        Me.ComboBoxPresets.Size = New System.Drawing.Size(88, 21)
        Me.ComboBoxPresets.TabIndex = 222
        '
        'PictureBoxAngles
        '
        Me.PictureBoxAngles.Location = New System.Drawing.Point(432, 17)
        Me.PictureBoxAngles.Name = "PictureBoxAngles"
        Me.PictureBoxAngles.Size = New System.Drawing.Size(190, 190)
        Me.PictureBoxAngles.TabIndex = 224
        Me.PictureBoxAngles.TabStop = False
        '
        'SpecWebSettingsSpeakers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(643, 218)
        Me.Controls.Add(Me.PictureBoxAngles)
        Me.Controls.Add(Me.TextBoxLabPresets)
        Me.Controls.Add(Me.ComboBoxPresets)
        Me.Controls.Add(Me.ButtonReturn)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.TextBoxLabRSGain)
        Me.Controls.Add(Me.TextBoxLabLSGain)
        Me.Controls.Add(Me.TextBoxLabCGain)
        Me.Controls.Add(Me.TextBoxLabRFGain)
        Me.Controls.Add(Me.TextBoxLabLFGain)
        Me.Controls.Add(Me.LabelTemp13)
        Me.Controls.Add(Me.LabelTemp12)
        Me.Controls.Add(Me.LabelTemp10)
        Me.Controls.Add(Me.LabelTemp09)
        Me.Controls.Add(Me.LabelTemp08)
        Me.Controls.Add(Me.TextBoxRSSpeaker)
        Me.Controls.Add(Me.TrackBarRSSpeaker)
        Me.Controls.Add(Me.TextBoxLSSpeaker)
        Me.Controls.Add(Me.TrackBarLSSpeaker)
        Me.Controls.Add(Me.TextBoxCSpeaker)
        Me.Controls.Add(Me.TrackBarCSpeaker)
        Me.Controls.Add(Me.TextBoxRFSpeaker)
        Me.Controls.Add(Me.TrackBarRFSpeaker)
        Me.Controls.Add(Me.TextBoxLFSpeaker)
        Me.Controls.Add(Me.TrackBarLFSpeaker)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SpecWebSettingsSpeakers"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Speaker Angle Settings"
        CType(Me.TrackBarLFSpeaker, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarRFSpeaker, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarCSpeaker, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarLSSpeaker, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarRSSpeaker, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxAngles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GetAudioDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents BckgrdWorkerEac3to As System.ComponentModel.BackgroundWorker
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents TrackBarLFSpeaker As TrackBarNoFocus
    Friend WithEvents TextBoxLFSpeaker As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxRFSpeaker As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarRFSpeaker As TrackBarNoFocus
    Friend WithEvents TextBoxCSpeaker As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarCSpeaker As TrackBarNoFocus
    Friend WithEvents TextBoxLSSpeaker As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarLSSpeaker As TrackBarNoFocus
    Friend WithEvents TextBoxRSSpeaker As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarRSSpeaker As TrackBarNoFocus
    Friend WithEvents LabelTemp09 As System.Windows.Forms.Label
    Friend WithEvents LabelTemp10 As System.Windows.Forms.Label
    Friend WithEvents LabelTemp12 As System.Windows.Forms.Label
    Friend WithEvents LabelTemp13 As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonReturn As System.Windows.Forms.Button
    Friend WithEvents TextBoxLabLFGain As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabRFGain As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabCGain As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabLSGain As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabRSGain As System.Windows.Forms.TextBox
    Friend WithEvents LabelTemp08 As System.Windows.Forms.Label
    Friend WithEvents TextBoxLabPresets As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxPresets As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBoxAngles As System.Windows.Forms.PictureBox
End Class

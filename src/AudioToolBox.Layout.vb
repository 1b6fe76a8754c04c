Imports System
Imports System.IO
Imports System.Text
Imports System.Environment
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.String
Imports System.Security.Permissions
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Windows.Forms.MessageBox
Partial Public Class AudioToolBox
    Inherits System.Windows.Forms.Form

#Region "Initialize Form"
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AudioToolBox))
        Me.SelectAudio = New System.Windows.Forms.Button()
        Me.GetAudioDialog = New System.Windows.Forms.OpenFileDialog()
        Me.TreeViewAudio = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonSpecWebInfo = New System.Windows.Forms.Button()
        Me.CheckBoxSpecWeb = New System.Windows.Forms.CheckBox()
        Me.ComboBoxSpecWebResample = New System.Windows.Forms.ComboBox()
        Me.ButtonSpecWebSettings = New System.Windows.Forms.Button()
        Me.CheckBoxSpecWebResample = New System.Windows.Forms.CheckBox()
        Me.CheckBoxArcsoft = New System.Windows.Forms.CheckBox()
        Me.ComboBoxQaacQuality = New System.Windows.Forms.ComboBox()
        Me.LabelQaacQuality = New System.Windows.Forms.Label()
        Me.ComboBoxQaacType = New System.Windows.Forms.ComboBox()
        Me.ComboBoxDTSHDSample = New System.Windows.Forms.ComboBox()
        Me.CheckBoxDTSHDResample = New System.Windows.Forms.CheckBox()
        Me.ButtonQaac = New System.Windows.Forms.Button()
        Me.ButtonDTSHD = New System.Windows.Forms.Button()
        Me.ComboBoxRemix = New System.Windows.Forms.ComboBox()
        Me.ButtonDTSWav = New System.Windows.Forms.Button()
        Me.ComboBoxWavType = New System.Windows.Forms.ComboBox()
        Me.CheckBoxWavBitDepth = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxFlacLevel = New System.Windows.Forms.ComboBox()
        Me.ComboBoxWavSample = New System.Windows.Forms.ComboBox()
        Me.ButtonFlac = New System.Windows.Forms.Button()
        Me.CheckBoxLibav = New System.Windows.Forms.CheckBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.ComboBoxWavBitDepth = New System.Windows.Forms.ComboBox()
        Me.ButtonMonoWavs = New System.Windows.Forms.Button()
        Me.LabelDTSkbps = New System.Windows.Forms.Label()
        Me.ComboBoxDTSkbps = New System.Windows.Forms.ComboBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.CheckBoxWavResample = New System.Windows.Forms.CheckBox()
        Me.ComboBoxResampling = New System.Windows.Forms.ComboBox()
        Me.ButtonWav = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBoxRemix = New System.Windows.Forms.CheckBox()
        Me.LabelAC3kbps = New System.Windows.Forms.Label()
        Me.ComboBoxAC3kbps = New System.Windows.Forms.ComboBox()
        Me.ButtonAC3 = New System.Windows.Forms.Button()
        Me.ButtonDTS = New System.Windows.Forms.Button()
        Me.RBSourceDirectory = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TextBoxDirectory = New System.Windows.Forms.TextBox()
        Me.RBSpecificDirectory = New System.Windows.Forms.RadioButton()
        Me.CheckBoxAddToList = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOverwrite = New System.Windows.Forms.CheckBox()
        Me.FolderBrowserForConversion = New System.Windows.Forms.FolderBrowserDialog()
        Me.AudioDelete = New System.Windows.Forms.Button()
        Me.ClearAudioList = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.ButtonCollapseAll = New System.Windows.Forms.Button()
        Me.ButtonExpandAll = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowLogReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SelectAudio
        '
        Me.SelectAudio.AutoSize = True
        Me.SelectAudio.Location = New System.Drawing.Point(13, 9)
        Me.SelectAudio.Margin = New System.Windows.Forms.Padding(2)
        Me.SelectAudio.Name = "SelectAudio"
        Me.SelectAudio.Size = New System.Drawing.Size(82, 31)
        Me.SelectAudio.TabIndex = 2
        Me.SelectAudio.Text = "Select Audio"
        Me.SelectAudio.UseVisualStyleBackColor = True
        '
        'TreeViewAudio
        '
        Me.TreeViewAudio.AllowDrop = True
        Me.TreeViewAudio.HideSelection = False
        Me.TreeViewAudio.ImageIndex = 0
        Me.TreeViewAudio.ImageList = Me.ImageList1
        Me.TreeViewAudio.Location = New System.Drawing.Point(13, 44)
        Me.TreeViewAudio.Margin = New System.Windows.Forms.Padding(2)
        Me.TreeViewAudio.Name = "TreeViewAudio"
        Me.TreeViewAudio.SelectedImageIndex = 0
        Me.TreeViewAudio.Size = New System.Drawing.Size(420, 432)
        Me.TreeViewAudio.TabIndex = 1
        Me.TreeViewAudio.TabStop = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "music-beam.png")
        Me.ImageList1.Images.SetKeyName(1, "balloon-sound.png")
        Me.ImageList1.Images.SetKeyName(2, "ok.png")
        Me.ImageList1.Images.SetKeyName(3, "notok.png")
        Me.ImageList1.Images.SetKeyName(4, "hourglass-select-remain.png")
        Me.ImageList1.Images.SetKeyName(5, "information.png")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonSpecWebInfo)
        Me.GroupBox1.Controls.Add(Me.CheckBoxSpecWeb)
        Me.GroupBox1.Controls.Add(Me.ComboBoxSpecWebResample)
        Me.GroupBox1.Controls.Add(Me.ButtonSpecWebSettings)
        Me.GroupBox1.Controls.Add(Me.CheckBoxSpecWebResample)
        Me.GroupBox1.Controls.Add(Me.CheckBoxArcsoft)
        Me.GroupBox1.Controls.Add(Me.ComboBoxQaacQuality)
        Me.GroupBox1.Controls.Add(Me.LabelQaacQuality)
        Me.GroupBox1.Controls.Add(Me.ComboBoxQaacType)
        Me.GroupBox1.Controls.Add(Me.ComboBoxDTSHDSample)
        Me.GroupBox1.Controls.Add(Me.CheckBoxDTSHDResample)
        Me.GroupBox1.Controls.Add(Me.ButtonQaac)
        Me.GroupBox1.Controls.Add(Me.ButtonDTSHD)
        Me.GroupBox1.Controls.Add(Me.ComboBoxRemix)
        Me.GroupBox1.Controls.Add(Me.ButtonDTSWav)
        Me.GroupBox1.Controls.Add(Me.ComboBoxWavType)
        Me.GroupBox1.Controls.Add(Me.CheckBoxWavBitDepth)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.ComboBoxFlacLevel)
        Me.GroupBox1.Controls.Add(Me.ComboBoxWavSample)
        Me.GroupBox1.Controls.Add(Me.ButtonFlac)
        Me.GroupBox1.Controls.Add(Me.CheckBoxLibav)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.ComboBoxWavBitDepth)
        Me.GroupBox1.Controls.Add(Me.ButtonMonoWavs)
        Me.GroupBox1.Controls.Add(Me.LabelDTSkbps)
        Me.GroupBox1.Controls.Add(Me.ComboBoxDTSkbps)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.CheckBoxWavResample)
        Me.GroupBox1.Controls.Add(Me.ComboBoxResampling)
        Me.GroupBox1.Controls.Add(Me.ButtonWav)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.CheckBoxRemix)
        Me.GroupBox1.Controls.Add(Me.LabelAC3kbps)
        Me.GroupBox1.Controls.Add(Me.ComboBoxAC3kbps)
        Me.GroupBox1.Controls.Add(Me.ButtonAC3)
        Me.GroupBox1.Controls.Add(Me.ButtonDTS)
        Me.GroupBox1.Location = New System.Drawing.Point(437, 37)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(265, 439)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Convert To :"
        '
        'ButtonSpecWebInfo
        '
        Me.ButtonSpecWebInfo.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ButtonSpecWebInfo.FlatAppearance.BorderSize = 0
        Me.ButtonSpecWebInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSpecWebInfo.ImageIndex = 5
        Me.ButtonSpecWebInfo.ImageList = Me.ImageList1
        Me.ButtonSpecWebInfo.Location = New System.Drawing.Point(26, 340)
        Me.ButtonSpecWebInfo.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonSpecWebInfo.Name = "ButtonSpecWebInfo"
        Me.ButtonSpecWebInfo.Size = New System.Drawing.Size(21, 23)
        Me.ButtonSpecWebInfo.TabIndex = 66
        Me.ButtonSpecWebInfo.TabStop = False
        Me.ButtonSpecWebInfo.UseVisualStyleBackColor = True
        '
        'CheckBoxSpecWeb
        '
        Me.CheckBoxSpecWeb.AutoSize = True
        Me.CheckBoxSpecWeb.Location = New System.Drawing.Point(12, 321)
        Me.CheckBoxSpecWeb.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxSpecWeb.Name = "CheckBoxSpecWeb"
        Me.CheckBoxSpecWeb.Size = New System.Drawing.Size(120, 17)
        Me.CheckBoxSpecWeb.TabIndex = 35
        Me.CheckBoxSpecWeb.Text = "SpecWeb Surround"
        Me.CheckBoxSpecWeb.UseVisualStyleBackColor = True
        '
        'ComboBoxSpecWebResample
        '
        Me.ComboBoxSpecWebResample.FormattingEnabled = True
        Me.ComboBoxSpecWebResample.Items.AddRange(New Object() {"44100", "48000", "88200", "96000", "176400", "192000"})
        Me.ComboBoxSpecWebResample.Location = New System.Drawing.Point(183, 344)
        Me.ComboBoxSpecWebResample.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxSpecWebResample.Name = "ComboBoxSpecWebResample"
        Me.ComboBoxSpecWebResample.Size = New System.Drawing.Size(68, 21)
        Me.ComboBoxSpecWebResample.TabIndex = 37
        '
        'ButtonSpecWebSettings
        '
        Me.ButtonSpecWebSettings.AutoSize = True
        Me.ButtonSpecWebSettings.Location = New System.Drawing.Point(143, 317)
        Me.ButtonSpecWebSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonSpecWebSettings.Name = "ButtonSpecWebSettings"
        Me.ButtonSpecWebSettings.Size = New System.Drawing.Size(108, 23)
        Me.ButtonSpecWebSettings.TabIndex = 39
        Me.ButtonSpecWebSettings.Text = "SpecWeb Settings"
        Me.ButtonSpecWebSettings.UseVisualStyleBackColor = True
        '
        'CheckBoxSpecWebResample
        '
        Me.CheckBoxSpecWebResample.AutoSize = True
        Me.CheckBoxSpecWebResample.Location = New System.Drawing.Point(51, 346)
        Me.CheckBoxSpecWebResample.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxSpecWebResample.Name = "CheckBoxSpecWebResample"
        Me.CheckBoxSpecWebResample.Size = New System.Drawing.Size(WavChannelMask_FRC, 17)
        Me.CheckBoxSpecWebResample.TabIndex = 36
        Me.CheckBoxSpecWebResample.Text = "Resample Source to :"
        Me.CheckBoxSpecWebResample.UseVisualStyleBackColor = True
        '
        'CheckBoxArcsoft
        '
        Me.CheckBoxArcsoft.AutoSize = True
        Me.CheckBoxArcsoft.Location = New System.Drawing.Point(12, 415)
        Me.CheckBoxArcsoft.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxArcsoft.Name = "CheckBoxArcsoft"
        Me.CheckBoxArcsoft.Size = New System.Drawing.Size(130, 17)
        Me.CheckBoxArcsoft.TabIndex = 34
        Me.CheckBoxArcsoft.Text = "ArcSoft DTS Decoder"
        Me.CheckBoxArcsoft.UseVisualStyleBackColor = True
        '
        'ComboBoxQaacQuality
        '
        Me.ComboBoxQaacQuality.FormattingEnabled = True
        Me.ComboBoxQaacQuality.Items.AddRange(New Object() {"Highest", "High", "Medium", "Low", "Lowest"})
        Me.ComboBoxQaacQuality.Location = New System.Drawing.Point(183, 259)
        Me.ComboBoxQaacQuality.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxQaacQuality.Name = "ComboBoxQaacQuality"
        Me.ComboBoxQaacQuality.Size = New System.Drawing.Size(68, 21)
        Me.ComboBoxQaacQuality.TabIndex = 28
        '
        'LabelQaacQuality
        '
        Me.LabelQaacQuality.AutoSize = True
        Me.LabelQaacQuality.Location = New System.Drawing.Point(94, 261)
        Me.LabelQaacQuality.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelQaacQuality.Name = "LabelQaacQuality"
        Me.LabelQaacQuality.Size = New System.Drawing.Size(66, 13)
        Me.LabelQaacQuality.TabIndex = 27
        Me.LabelQaacQuality.Text = "AAC Quality:"
        '
        'ComboBoxQaacType
        '
        Me.ComboBoxQaacType.FormattingEnabled = True
        Me.ComboBoxQaacType.Items.AddRange(New Object() {"AAC: Variable Bitrate (CVBR)", "AAC: Variable Bitrate (TVBR)", "AAC: Average Bitrate (ABR)", "AAC: Constant Bitrate (CBR)", "ALAC: Apple Lossless Audio"})
        Me.ComboBoxQaacType.Location = New System.Drawing.Point(94, 236)
        Me.ComboBoxQaacType.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxQaacType.Name = "ComboBoxQaacType"
        Me.ComboBoxQaacType.Size = New System.Drawing.Size(157, 21)
        Me.ComboBoxQaacType.TabIndex = 26
        '
        'ComboBoxDTSHDSample
        '
        Me.ComboBoxDTSHDSample.FormattingEnabled = True
        Me.ComboBoxDTSHDSample.Items.AddRange(New Object() {"44100", "48000", "96000", "192000"})
        Me.ComboBoxDTSHDSample.Location = New System.Drawing.Point(183, 93)
        Me.ComboBoxDTSHDSample.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxDTSHDSample.Name = "ComboBoxDTSHDSample"
        Me.ComboBoxDTSHDSample.Size = New System.Drawing.Size(68, 21)
        Me.ComboBoxDTSHDSample.TabIndex = 14
        '
        'CheckBoxDTSHDResample
        '
        Me.CheckBoxDTSHDResample.AutoSize = True
        Me.CheckBoxDTSHDResample.Location = New System.Drawing.Point(94, 95)
        Me.CheckBoxDTSHDResample.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDTSHDResample.Name = "CheckBoxDTSHDResample"
        Me.CheckBoxDTSHDResample.Size = New System.Drawing.Size(91, 17)
        Me.CheckBoxDTSHDResample.TabIndex = 13
        Me.CheckBoxDTSHDResample.Text = "Resample to :"
        Me.CheckBoxDTSHDResample.UseVisualStyleBackColor = True
        '
        'ButtonQaac
        '
        Me.ButtonQaac.AutoSize = True
        Me.ButtonQaac.Location = New System.Drawing.Point(12, 230)
        Me.ButtonQaac.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonQaac.Name = "ButtonQaac"
        Me.ButtonQaac.Size = New System.Drawing.Size(75, 31)
        Me.ButtonQaac.TabIndex = 25
        Me.ButtonQaac.Text = "Qaac"
        Me.ButtonQaac.UseVisualStyleBackColor = True
        '
        'ButtonDTSHD
        '
        Me.ButtonDTSHD.Location = New System.Drawing.Point(12, 87)
        Me.ButtonDTSHD.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonDTSHD.Name = "ButtonDTSHD"
        Me.ButtonDTSHD.Size = New System.Drawing.Size(75, 31)
        Me.ButtonDTSHD.TabIndex = 12
        Me.ButtonDTSHD.Text = "DTS-HD"
        Me.ButtonDTSHD.UseVisualStyleBackColor = True
        '
        'ComboBoxRemix
        '
        Me.ComboBoxRemix.FormattingEnabled = True
        Me.ComboBoxRemix.Items.AddRange(New Object() {"to Stereo", "to Stereo Dolby PLII", "to 5.1 Layout (remapping)", "from 6.1/7.1 to 5.1", "from 6.1 to 7.1"})
        Me.ComboBoxRemix.Location = New System.Drawing.Point(94, 292)
        Me.ComboBoxRemix.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxRemix.Name = "ComboBoxRemix"
        Me.ComboBoxRemix.Size = New System.Drawing.Size(157, 21)
        Me.ComboBoxRemix.TabIndex = 30
        '
        'ButtonDTSWav
        '
        Me.ButtonDTSWav.AutoSize = True
        Me.ButtonDTSWav.Location = New System.Drawing.Point(12, 53)
        Me.ButtonDTSWav.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonDTSWav.Name = "ButtonDTSWav"
        Me.ButtonDTSWav.Size = New System.Drawing.Size(75, 31)
        Me.ButtonDTSWav.TabIndex = 9
        Me.ButtonDTSWav.Text = "DTSWav"
        Me.ButtonDTSWav.UseVisualStyleBackColor = True
        '
        'ComboBoxWavType
        '
        Me.ComboBoxWavType.FormattingEnabled = True
        Me.ComboBoxWavType.Items.AddRange(New Object() {"Standard Wave Format", "Extensible Wave Format", "Extensible Wave64 Format"})
        Me.ComboBoxWavType.Location = New System.Drawing.Point(94, WavChannelMask_FRC)
        Me.ComboBoxWavType.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxWavType.Name = "ComboBoxWavType"
        Me.ComboBoxWavType.Size = New System.Drawing.Size(157, 21)
        Me.ComboBoxWavType.TabIndex = 16
        '
        'CheckBoxWavBitDepth
        '
        Me.CheckBoxWavBitDepth.AutoSize = True
        Me.CheckBoxWavBitDepth.Location = New System.Drawing.Point(94, 153)
        Me.CheckBoxWavBitDepth.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxWavBitDepth.Name = "CheckBoxWavBitDepth"
        Me.CheckBoxWavBitDepth.Size = New System.Drawing.Size(88, 17)
        Me.CheckBoxWavBitDepth.TabIndex = 17
        Me.CheckBoxWavBitDepth.Text = "Bit Depth to :"
        Me.CheckBoxWavBitDepth.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(94, 205)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Flac Level :"
        '
        'ComboBoxFlacLevel
        '
        Me.ComboBoxFlacLevel.FormattingEnabled = True
        Me.ComboBoxFlacLevel.Items.AddRange(New Object() {"8", "7", "6", "5", "4", "3", "2", "1", "0"})
        Me.ComboBoxFlacLevel.Location = New System.Drawing.Point(183, 202)
        Me.ComboBoxFlacLevel.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxFlacLevel.Name = "ComboBoxFlacLevel"
        Me.ComboBoxFlacLevel.Size = New System.Drawing.Size(31, 21)
        Me.ComboBoxFlacLevel.TabIndex = 24
        '
        'ComboBoxWavSample
        '
        Me.ComboBoxWavSample.FormattingEnabled = True
        Me.ComboBoxWavSample.Items.AddRange(New Object() {"44100", "48000", "88200", "96000", "176400", "192000"})
        Me.ComboBoxWavSample.Location = New System.Drawing.Point(183, 174)
        Me.ComboBoxWavSample.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxWavSample.Name = "ComboBoxWavSample"
        Me.ComboBoxWavSample.Size = New System.Drawing.Size(68, 21)
        Me.ComboBoxWavSample.TabIndex = 20
        '
        'ButtonFlac
        '
        Me.ButtonFlac.AutoSize = True
        Me.ButtonFlac.Location = New System.Drawing.Point(12, 196)
        Me.ButtonFlac.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonFlac.Name = "ButtonFlac"
        Me.ButtonFlac.Size = New System.Drawing.Size(75, 31)
        Me.ButtonFlac.TabIndex = 22
        Me.ButtonFlac.Text = "FLAC"
        Me.ButtonFlac.UseVisualStyleBackColor = True
        '
        'CheckBoxLibav
        '
        Me.CheckBoxLibav.AutoSize = True
        Me.CheckBoxLibav.Location = New System.Drawing.Point(12, 394)
        Me.CheckBoxLibav.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxLibav.Name = "CheckBoxLibav"
        Me.CheckBoxLibav.Size = New System.Drawing.Size(117, 17)
        Me.CheckBoxLibav.TabIndex = 33
        Me.CheckBoxLibav.Text = "libav DTS Decoder"
        Me.CheckBoxLibav.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(12, 122)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(240, 4)
        Me.TextBox2.TabIndex = 24
        Me.TextBox2.TabStop = False
        '
        'ComboBoxWavBitDepth
        '
        Me.ComboBoxWavBitDepth.FormattingEnabled = True
        Me.ComboBoxWavBitDepth.Items.AddRange(New Object() {"16", "24"})
        Me.ComboBoxWavBitDepth.Location = New System.Drawing.Point(183, 151)
        Me.ComboBoxWavBitDepth.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxWavBitDepth.Name = "ComboBoxWavBitDepth"
        Me.ComboBoxWavBitDepth.Size = New System.Drawing.Size(68, 21)
        Me.ComboBoxWavBitDepth.TabIndex = 18
        '
        'ButtonMonoWavs
        '
        Me.ButtonMonoWavs.AutoSize = True
        Me.ButtonMonoWavs.Location = New System.Drawing.Point(12, 162)
        Me.ButtonMonoWavs.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonMonoWavs.Name = "ButtonMonoWavs"
        Me.ButtonMonoWavs.Size = New System.Drawing.Size(75, 31)
        Me.ButtonMonoWavs.TabIndex = 21
        Me.ButtonMonoWavs.Text = "Mono Wavs"
        Me.ButtonMonoWavs.UseVisualStyleBackColor = True
        '
        'LabelDTSkbps
        '
        Me.LabelDTSkbps.AutoSize = True
        Me.LabelDTSkbps.Location = New System.Drawing.Point(224, 62)
        Me.LabelDTSkbps.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelDTSkbps.Name = "LabelDTSkbps"
        Me.LabelDTSkbps.Size = New System.Drawing.Size(30, 13)
        Me.LabelDTSkbps.TabIndex = 11
        Me.LabelDTSkbps.Text = "kbps"
        '
        'ComboBoxDTSkbps
        '
        Me.ComboBoxDTSkbps.FormattingEnabled = True
        Me.ComboBoxDTSkbps.Items.AddRange(New Object() {"768", "1536"})
        Me.ComboBoxDTSkbps.Location = New System.Drawing.Point(170, 59)
        Me.ComboBoxDTSkbps.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxDTSkbps.Name = "ComboBoxDTSkbps"
        Me.ComboBoxDTSkbps.Size = New System.Drawing.Size(50, 21)
        Me.ComboBoxDTSkbps.TabIndex = 11
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 284)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(240, 4)
        Me.TextBox1.TabIndex = 15
        Me.TextBox1.TabStop = False
        '
        'CheckBoxWavResample
        '
        Me.CheckBoxWavResample.AutoSize = True
        Me.CheckBoxWavResample.Location = New System.Drawing.Point(94, 176)
        Me.CheckBoxWavResample.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxWavResample.Name = "CheckBoxWavResample"
        Me.CheckBoxWavResample.Size = New System.Drawing.Size(91, 17)
        Me.CheckBoxWavResample.TabIndex = 19
        Me.CheckBoxWavResample.Text = "Resample to :"
        Me.CheckBoxWavResample.UseVisualStyleBackColor = True
        '
        'ComboBoxResampling
        '
        Me.ComboBoxResampling.FormattingEnabled = True
        Me.ComboBoxResampling.Items.AddRange(New Object() {"SSRC", "r8brain"})
        Me.ComboBoxResampling.Location = New System.Drawing.Point(122, 370)
        Me.ComboBoxResampling.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxResampling.Name = "ComboBoxResampling"
        Me.ComboBoxResampling.Size = New System.Drawing.Size(93, 21)
        Me.ComboBoxResampling.TabIndex = WavChannelMask_BR
        '
        'ButtonWav
        '
        Me.ButtonWav.AutoSize = True
        Me.ButtonWav.Location = New System.Drawing.Point(12, WavChannelMask_FRC)
        Me.ButtonWav.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonWav.Name = "ButtonWav"
        Me.ButtonWav.Size = New System.Drawing.Size(75, 31)
        Me.ButtonWav.TabIndex = 15
        Me.ButtonWav.Text = "Wav"
        Me.ButtonWav.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 373)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 13)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Resampling Method :"
        '
        'CheckBoxRemix
        '
        Me.CheckBoxRemix.AutoSize = True
        Me.CheckBoxRemix.Location = New System.Drawing.Point(12, 294)
        Me.CheckBoxRemix.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxRemix.Name = "CheckBoxRemix"
        Me.CheckBoxRemix.Size = New System.Drawing.Size(61, 17)
        Me.CheckBoxRemix.TabIndex = 29
        Me.CheckBoxRemix.Text = "Remix :"
        Me.CheckBoxRemix.UseVisualStyleBackColor = True
        '
        'LabelAC3kbps
        '
        Me.LabelAC3kbps.AutoSize = True
        Me.LabelAC3kbps.Location = New System.Drawing.Point(148, 28)
        Me.LabelAC3kbps.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelAC3kbps.Name = "LabelAC3kbps"
        Me.LabelAC3kbps.Size = New System.Drawing.Size(30, 13)
        Me.LabelAC3kbps.TabIndex = 8
        Me.LabelAC3kbps.Text = "kbps"
        '
        'ComboBoxAC3kbps
        '
        Me.ComboBoxAC3kbps.FormattingEnabled = True
        Me.ComboBoxAC3kbps.Items.AddRange(New Object() {"192", "256", "384", "448", "640"})
        Me.ComboBoxAC3kbps.Location = New System.Drawing.Point(94, 25)
        Me.ComboBoxAC3kbps.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxAC3kbps.Name = "ComboBoxAC3kbps"
        Me.ComboBoxAC3kbps.Size = New System.Drawing.Size(50, 21)
        Me.ComboBoxAC3kbps.TabIndex = 8
        '
        'ButtonAC3
        '
        Me.ButtonAC3.AutoSize = True
        Me.ButtonAC3.Location = New System.Drawing.Point(12, 19)
        Me.ButtonAC3.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonAC3.Name = "ButtonAC3"
        Me.ButtonAC3.Size = New System.Drawing.Size(75, 31)
        Me.ButtonAC3.TabIndex = 7
        Me.ButtonAC3.Text = "AC3"
        Me.ButtonAC3.UseVisualStyleBackColor = True
        '
        'ButtonDTS
        '
        Me.ButtonDTS.AutoSize = True
        Me.ButtonDTS.Location = New System.Drawing.Point(94, 53)
        Me.ButtonDTS.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonDTS.Name = "ButtonDTS"
        Me.ButtonDTS.Size = New System.Drawing.Size(72, 31)
        Me.ButtonDTS.TabIndex = 10
        Me.ButtonDTS.Text = "DTS"
        Me.ButtonDTS.UseVisualStyleBackColor = True
        '
        'RBSourceDirectory
        '
        Me.RBSourceDirectory.AutoSize = True
        Me.RBSourceDirectory.Location = New System.Drawing.Point(11, 23)
        Me.RBSourceDirectory.Margin = New System.Windows.Forms.Padding(2)
        Me.RBSourceDirectory.Name = "RBSourceDirectory"
        Me.RBSourceDirectory.Size = New System.Drawing.Size(103, 17)
        Me.RBSourceDirectory.TabIndex = 34
        Me.RBSourceDirectory.TabStop = True
        Me.RBSourceDirectory.Text = "Same as Source"
        Me.RBSourceDirectory.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TextBoxDirectory)
        Me.GroupBox2.Controls.Add(Me.RBSpecificDirectory)
        Me.GroupBox2.Controls.Add(Me.RBSourceDirectory)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 480)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(419, 73)
        Me.GroupBox2.TabIndex = 34
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Output Folder :"
        '
        'TextBoxDirectory
        '
        Me.TextBoxDirectory.Location = New System.Drawing.Point(131, 43)
        Me.TextBoxDirectory.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxDirectory.Name = "TextBoxDirectory"
        Me.TextBoxDirectory.ReadOnly = True
        Me.TextBoxDirectory.Size = New System.Drawing.Size(276, 20)
        Me.TextBoxDirectory.TabIndex = 36
        '
        'RBSpecificDirectory
        '
        Me.RBSpecificDirectory.AutoSize = True
        Me.RBSpecificDirectory.Location = New System.Drawing.Point(116, 23)
        Me.RBSpecificDirectory.Margin = New System.Windows.Forms.Padding(2)
        Me.RBSpecificDirectory.Name = "RBSpecificDirectory"
        Me.RBSpecificDirectory.Size = New System.Drawing.Size(108, 17)
        Me.RBSpecificDirectory.TabIndex = 35
        Me.RBSpecificDirectory.TabStop = True
        Me.RBSpecificDirectory.Text = "Specific Directory"
        Me.RBSpecificDirectory.UseVisualStyleBackColor = True
        '
        'CheckBoxAddToList
        '
        Me.CheckBoxAddToList.AutoSize = True
        Me.CheckBoxAddToList.Location = New System.Drawing.Point(437, 514)
        Me.CheckBoxAddToList.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxAddToList.Name = "CheckBoxAddToList"
        Me.CheckBoxAddToList.Size = New System.Drawing.Size(166, 17)
        Me.CheckBoxAddToList.TabIndex = 38
        Me.CheckBoxAddToList.Text = "Add To AudioMuxer Input List"
        Me.CheckBoxAddToList.UseVisualStyleBackColor = True
        '
        'CheckBoxOverwrite
        '
        Me.CheckBoxOverwrite.AutoSize = True
        Me.CheckBoxOverwrite.Location = New System.Drawing.Point(437, 493)
        Me.CheckBoxOverwrite.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxOverwrite.Name = "CheckBoxOverwrite"
        Me.CheckBoxOverwrite.Size = New System.Drawing.Size(171, 17)
        Me.CheckBoxOverwrite.TabIndex = 37
        Me.CheckBoxOverwrite.Text = "Ask To Overwrite Existing Files"
        Me.CheckBoxOverwrite.UseVisualStyleBackColor = True
        '
        'AudioDelete
        '
        Me.AudioDelete.AutoSize = True
        Me.AudioDelete.Location = New System.Drawing.Point(292, 17)
        Me.AudioDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.AudioDelete.Name = "AudioDelete"
        Me.AudioDelete.Size = New System.Drawing.Size(49, 23)
        Me.AudioDelete.TabIndex = 5
        Me.AudioDelete.Text = "Delete"
        Me.AudioDelete.UseVisualStyleBackColor = True
        '
        'ClearAudioList
        '
        Me.ClearAudioList.AutoSize = True
        Me.ClearAudioList.Location = New System.Drawing.Point(373, 17)
        Me.ClearAudioList.Margin = New System.Windows.Forms.Padding(2)
        Me.ClearAudioList.Name = "ClearAudioList"
        Me.ClearAudioList.Size = New System.Drawing.Size(60, 23)
        Me.ClearAudioList.TabIndex = 6
        Me.ClearAudioList.Text = "Clear List"
        Me.ClearAudioList.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(635, 530)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Return"
        '
        'ButtonCollapseAll
        '
        Me.ButtonCollapseAll.AutoSize = True
        Me.ButtonCollapseAll.Location = New System.Drawing.Point(186, 17)
        Me.ButtonCollapseAll.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonCollapseAll.Name = "ButtonCollapseAll"
        Me.ButtonCollapseAll.Size = New System.Drawing.Size(71, 23)
        Me.ButtonCollapseAll.TabIndex = 4
        Me.ButtonCollapseAll.Text = "Collapse All"
        Me.ButtonCollapseAll.UseVisualStyleBackColor = True
        '
        'ButtonExpandAll
        '
        Me.ButtonExpandAll.AutoSize = True
        Me.ButtonExpandAll.Location = New System.Drawing.Point(115, 17)
        Me.ButtonExpandAll.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonExpandAll.Name = "ButtonExpandAll"
        Me.ButtonExpandAll.Size = New System.Drawing.Size(67, 23)
        Me.ButtonExpandAll.TabIndex = 3
        Me.ButtonExpandAll.Text = "Expand All"
        Me.ButtonExpandAll.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowLogReportToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(165, 26)
        '
        'ShowLogReportToolStripMenuItem
        '
        Me.ShowLogReportToolStripMenuItem.Name = "ShowLogReportToolStripMenuItem"
        Me.ShowLogReportToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.ShowLogReportToolStripMenuItem.Text = "Show Log Report"
        '
        'AudioToolBox
        '
        Me.AccessibleDescription = "s"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(711, 565)
        Me.Controls.Add(Me.CheckBoxAddToList)
        Me.Controls.Add(Me.ButtonCollapseAll)
        Me.Controls.Add(Me.CheckBoxOverwrite)
        Me.Controls.Add(Me.ButtonExpandAll)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.AudioDelete)
        Me.Controls.Add(Me.ClearAudioList)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TreeViewAudio)
        Me.Controls.Add(Me.SelectAudio)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AudioToolBox"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Audio Conversion"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class

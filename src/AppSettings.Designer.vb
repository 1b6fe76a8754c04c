Partial Class AppSettings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppSettings))
        Me.ButtonDefault = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ComboBoxVideoDVD = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBoxOrientation = New System.Windows.Forms.ComboBox()
        Me.TextBoxFont = New System.Windows.Forms.TextBox()
        Me.ButtonFont = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.FontPicker = New System.Windows.Forms.FontDialog()
        Me.ColorPicker = New System.Windows.Forms.ColorDialog()
        Me.OutlineColorPicker = New System.Windows.Forms.PictureBox()
        Me.TextColorPicker = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ShowExample1 = New System.Windows.Forms.PictureBox()
        Me.BackColorPicker = New System.Windows.Forms.PictureBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CheckBoxReEncode = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ButtonSpecWebSet = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonSpecWeb = New System.Windows.Forms.Button()
        Me.CheckBoxDTSDecoderPriority = New System.Windows.Forms.CheckBox()
        Me.ButtonAACSet = New System.Windows.Forms.Button()
        Me.ButtonFreeDTSSet = New System.Windows.Forms.Button()
        Me.ButtonFreeDTS = New System.Windows.Forms.Button()
        Me.ButtonResampleInfo = New System.Windows.Forms.Button()
        Me.ComboBoxResampling = New System.Windows.Forms.ComboBox()
        Me.CheckBoxSurcodeEncoderProgress = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.CheckBoxDTSHDPriority = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDTSHDEncoder = New System.Windows.Forms.CheckBox()
        Me.ButtonAACSettings = New System.Windows.Forms.Button()
        Me.CheckBoxDTSCDEncoder = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDTSEncoder = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDTSDecoder = New System.Windows.Forms.CheckBox()
        Me.ButtonDTSTest = New System.Windows.Forms.Button()
        Me.CheckBoxFontAutoSize = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxDVDEncoderProgress = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDVDIso = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ButtonMKVOptions = New System.Windows.Forms.Button()
        Me.ComboBoxVideoOther = New System.Windows.Forms.ComboBox()
        Me.CheckBoxMKVIso = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMKVExport = New System.Windows.Forms.CheckBox()
        Me.ComboBoxMKVExport = New System.Windows.Forms.ComboBox()
        Me.CheckBoxMKVShortNames = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMKV4GB = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMKVWriteCD = New System.Windows.Forms.CheckBox()
        Me.ComboBoxQaacQuality = New System.Windows.Forms.ComboBox()
        Me.LabelQaacQuality = New System.Windows.Forms.Label()
        Me.ComboBoxQaacType = New System.Windows.Forms.ComboBox()
        Me.CheckBoxMKVReTag = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLoopPlayback = New System.Windows.Forms.CheckBox()
        Me.CheckBoxBlankVideo = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCreateThumbNail = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSplitFiles = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxOutputFormat = New System.Windows.Forms.ComboBox()
        Me.ComboBoxOutlineType = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CheckBoxAutoUpdate = New System.Windows.Forms.CheckBox()
        Me.ComboBoxSplitFilesMethod = New System.Windows.Forms.ComboBox()
        Me.ButtonTemplEdit = New System.Windows.Forms.Button()
        Me.ButtonTemplSave = New System.Windows.Forms.Button()
        Me.ButtonTemplLoad = New System.Windows.Forms.Button()
        Me.ListViewTemplate = New System.Windows.Forms.ListView()
        Me.Line = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ButtonTemplAdd = New System.Windows.Forms.Button()
        Me.ButtonTemplDelete = New System.Windows.Forms.Button()
        Me.OpenFileDialogTemplate = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialogTemplate = New System.Windows.Forms.SaveFileDialog()
        Me.ButtonTemplUp = New System.Windows.Forms.Button()
        Me.ButtonTemplDown = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ComboBoxAlignment = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBoxPx = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CheckBoxRounded = New System.Windows.Forms.CheckBox()
        Me.CheckBoxReflection = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ComboBoxThumbVertPos = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ComboBoxThumbHorPos = New System.Windows.Forms.ComboBox()
        Me.CheckBoxTemplateEnabled = New System.Windows.Forms.CheckBox()
        CType(Me.OutlineColorPicker, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextColorPicker, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ShowExample1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackColorPicker, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonDefault
        '
        Me.ButtonDefault.AutoSize = True
        Me.ButtonDefault.Location = New System.Drawing.Point(286, 535)
        Me.ButtonDefault.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonDefault.Name = "ButtonDefault"
        Me.ButtonDefault.Size = New System.Drawing.Size(51, 23)
        Me.ButtonDefault.TabIndex = 67
        Me.ButtonDefault.Text = "Default"
        Me.ButtonDefault.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        Me.ButtonSave.AutoSize = True
        Me.ButtonSave.Location = New System.Drawing.Point(400, 535)
        Me.ButtonSave.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(49, 23)
        Me.ButtonSave.TabIndex = 68
        Me.ButtonSave.Text = "Save"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'ComboBoxVideoDVD
        '
        Me.ComboBoxVideoDVD.FormattingEnabled = True
        Me.ComboBoxVideoDVD.Items.AddRange(New Object() {"NTSC (720x480) - 4:3", "NTSC (720x480) - 16:9", "PAL (720x576) - 4:3", "PAL (720x576) - 16:9"})
        Me.ComboBoxVideoDVD.Location = New System.Drawing.Point(10, 16)
        Me.ComboBoxVideoDVD.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxVideoDVD.Name = "ComboBoxVideoDVD"
        Me.ComboBoxVideoDVD.Size = New System.Drawing.Size(208, 21)
        Me.ComboBoxVideoDVD.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(288, 82)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Text Orientation :"
        '
        'ComboBoxOrientation
        '
        Me.ComboBoxOrientation.FormattingEnabled = True
        Me.ComboBoxOrientation.Items.AddRange(New Object() {"Top", "Center", "Bottom"})
        Me.ComboBoxOrientation.Location = New System.Drawing.Point(381, 80)
        Me.ComboBoxOrientation.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxOrientation.Name = "ComboBoxOrientation"
        Me.ComboBoxOrientation.Size = New System.Drawing.Size(67, 21)
        Me.ComboBoxOrientation.TabIndex = 8
        '
        'TextBoxFont
        '
        Me.TextBoxFont.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBoxFont.Location = New System.Drawing.Point(143, 267)
        Me.TextBoxFont.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxFont.Name = "TextBoxFont"
        Me.TextBoxFont.ReadOnly = True
        Me.TextBoxFont.Size = New System.Drawing.Size(124, 13)
        Me.TextBoxFont.TabIndex = 42
        Me.TextBoxFont.TabStop = False
        '
        'ButtonFont
        '
        Me.ButtonFont.AutoSize = True
        Me.ButtonFont.Location = New System.Drawing.Point(16, 262)
        Me.ButtonFont.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonFont.Name = "ButtonFont"
        Me.ButtonFont.Size = New System.Drawing.Size(49, 23)
        Me.ButtonFont.TabIndex = 48
        Me.ButtonFont.Text = "Font"
        Me.ButtonFont.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(305, 15)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = ": Slide Background Color"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AutoSize = True
        Me.ButtonCancel.Location = New System.Drawing.Point(454, 535)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(50, 23)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'OutlineColorPicker
        '
        Me.OutlineColorPicker.Location = New System.Drawing.Point(364, 36)
        Me.OutlineColorPicker.Margin = New System.Windows.Forms.Padding(2)
        Me.OutlineColorPicker.Name = "OutlineColorPicker"
        Me.OutlineColorPicker.Size = New System.Drawing.Size(15, 16)
        Me.OutlineColorPicker.TabIndex = 23
        Me.OutlineColorPicker.TabStop = False
        '
        'TextColorPicker
        '
        Me.TextColorPicker.Location = New System.Drawing.Point(345, 36)
        Me.TextColorPicker.Margin = New System.Windows.Forms.Padding(2)
        Me.TextColorPicker.Name = "TextColorPicker"
        Me.TextColorPicker.Size = New System.Drawing.Size(15, 16)
        Me.TextColorPicker.TabIndex = 22
        Me.TextColorPicker.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(385, 36)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = ": Text Outline Color"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(280, 36)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Text Color :"
        '
        'ShowExample1
        '
        Me.ShowExample1.Location = New System.Drawing.Point(27, 15)
        Me.ShowExample1.Margin = New System.Windows.Forms.Padding(2)
        Me.ShowExample1.Name = "ShowExample1"
        Me.ShowExample1.Size = New System.Drawing.Size(225, 126)
        Me.ShowExample1.TabIndex = 19
        Me.ShowExample1.TabStop = False
        '
        'BackColorPicker
        '
        Me.BackColorPicker.Location = New System.Drawing.Point(286, 15)
        Me.BackColorPicker.Margin = New System.Windows.Forms.Padding(2)
        Me.BackColorPicker.Name = "BackColorPicker"
        Me.BackColorPicker.Size = New System.Drawing.Size(15, 16)
        Me.BackColorPicker.TabIndex = 18
        Me.BackColorPicker.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 144)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 13)
        Me.Label6.TabIndex = 39
        Me.Label6.Text = "Template :"
        '
        'CheckBoxReEncode
        '
        Me.CheckBoxReEncode.AutoSize = True
        Me.CheckBoxReEncode.Location = New System.Drawing.Point(10, 39)
        Me.CheckBoxReEncode.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxReEncode.Name = "CheckBoxReEncode"
        Me.CheckBoxReEncode.Size = New System.Drawing.Size(142, 17)
        Me.CheckBoxReEncode.TabIndex = 19
        Me.CheckBoxReEncode.Text = "Encode Images to Video"
        Me.CheckBoxReEncode.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ButtonSpecWebSet)
        Me.GroupBox3.Controls.Add(Me.ButtonSpecWeb)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDTSDecoderPriority)
        Me.GroupBox3.Controls.Add(Me.ButtonAACSet)
        Me.GroupBox3.Controls.Add(Me.ButtonFreeDTSSet)
        Me.GroupBox3.Controls.Add(Me.ButtonFreeDTS)
        Me.GroupBox3.Controls.Add(Me.ButtonResampleInfo)
        Me.GroupBox3.Controls.Add(Me.ComboBoxResampling)
        Me.GroupBox3.Controls.Add(Me.CheckBoxSurcodeEncoderProgress)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDTSHDPriority)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDTSHDEncoder)
        Me.GroupBox3.Controls.Add(Me.ButtonAACSettings)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDTSCDEncoder)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDTSEncoder)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDTSDecoder)
        Me.GroupBox3.Controls.Add(Me.ButtonDTSTest)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 292)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(251, 222)
        Me.GroupBox3.TabIndex = 51
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Audio Settings..."
        '
        'ButtonSpecWebSet
        '
        Me.ButtonSpecWebSet.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ButtonSpecWebSet.FlatAppearance.BorderSize = 0
        Me.ButtonSpecWebSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSpecWebSet.ImageIndex = 4
        Me.ButtonSpecWebSet.ImageList = Me.ImageList1
        Me.ButtonSpecWebSet.Location = New System.Drawing.Point(221, 158)
        Me.ButtonSpecWebSet.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonSpecWebSet.Name = "ButtonSpecWebSet"
        Me.ButtonSpecWebSet.Size = New System.Drawing.Size(21, 23)
        Me.ButtonSpecWebSet.TabIndex = 68
        Me.ButtonSpecWebSet.TabStop = False
        Me.ButtonSpecWebSet.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "arrow-090.png")
        Me.ImageList1.Images.SetKeyName(1, "arrow-270.png")
        Me.ImageList1.Images.SetKeyName(2, "information.png")
        Me.ImageList1.Images.SetKeyName(3, "tick.png")
        Me.ImageList1.Images.SetKeyName(4, "tick-red.png")
        '
        'ButtonSpecWeb
        '
        Me.ButtonSpecWeb.AutoSize = True
        Me.ButtonSpecWeb.Location = New System.Drawing.Point(106, 158)
        Me.ButtonSpecWeb.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonSpecWeb.Name = "ButtonSpecWeb"
        Me.ButtonSpecWeb.Size = New System.Drawing.Size(111, 23)
        Me.ButtonSpecWeb.TabIndex = 67
        Me.ButtonSpecWeb.Text = "SpecWeb Settings"
        Me.ButtonSpecWeb.UseVisualStyleBackColor = True
        '
        'CheckBoxDTSDecoderPriority
        '
        Me.CheckBoxDTSDecoderPriority.AutoSize = True
        Me.CheckBoxDTSDecoderPriority.Location = New System.Drawing.Point(181, 44)
        Me.CheckBoxDTSDecoderPriority.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDTSDecoderPriority.Name = "CheckBoxDTSDecoderPriority"
        Me.CheckBoxDTSDecoderPriority.Size = New System.Drawing.Size(57, 17)
        Me.CheckBoxDTSDecoderPriority.TabIndex = 66
        Me.CheckBoxDTSDecoderPriority.TabStop = False
        Me.CheckBoxDTSDecoderPriority.Text = "Priority"
        Me.CheckBoxDTSDecoderPriority.UseVisualStyleBackColor = True
        '
        'ButtonAACSet
        '
        Me.ButtonAACSet.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ButtonAACSet.FlatAppearance.BorderSize = 0
        Me.ButtonAACSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAACSet.ImageIndex = 4
        Me.ButtonAACSet.ImageList = Me.ImageList1
        Me.ButtonAACSet.Location = New System.Drawing.Point(221, 132)
        Me.ButtonAACSet.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonAACSet.Name = "ButtonAACSet"
        Me.ButtonAACSet.Size = New System.Drawing.Size(21, 23)
        Me.ButtonAACSet.TabIndex = 62
        Me.ButtonAACSet.TabStop = False
        Me.ButtonAACSet.UseVisualStyleBackColor = True
        '
        'ButtonFreeDTSSet
        '
        Me.ButtonFreeDTSSet.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ButtonFreeDTSSet.FlatAppearance.BorderSize = 0
        Me.ButtonFreeDTSSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonFreeDTSSet.ImageIndex = 4
        Me.ButtonFreeDTSSet.ImageList = Me.ImageList1
        Me.ButtonFreeDTSSet.Location = New System.Drawing.Point(72, 131)
        Me.ButtonFreeDTSSet.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonFreeDTSSet.Name = "ButtonFreeDTSSet"
        Me.ButtonFreeDTSSet.Size = New System.Drawing.Size(21, 23)
        Me.ButtonFreeDTSSet.TabIndex = 60
        Me.ButtonFreeDTSSet.TabStop = False
        Me.ButtonFreeDTSSet.UseVisualStyleBackColor = True
        '
        'ButtonFreeDTS
        '
        Me.ButtonFreeDTS.AutoSize = True
        Me.ButtonFreeDTS.Location = New System.Drawing.Point(10, 131)
        Me.ButtonFreeDTS.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonFreeDTS.Name = "ButtonFreeDTS"
        Me.ButtonFreeDTS.Size = New System.Drawing.Size(59, 23)
        Me.ButtonFreeDTS.TabIndex = 59
        Me.ButtonFreeDTS.Text = "ffdcaenc"
        Me.ButtonFreeDTS.UseVisualStyleBackColor = True
        '
        'ButtonResampleInfo
        '
        Me.ButtonResampleInfo.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ButtonResampleInfo.FlatAppearance.BorderSize = 0
        Me.ButtonResampleInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonResampleInfo.ImageIndex = 2
        Me.ButtonResampleInfo.ImageList = Me.ImageList1
        Me.ButtonResampleInfo.Location = New System.Drawing.Point(221, 188)
        Me.ButtonResampleInfo.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonResampleInfo.Name = "ButtonResampleInfo"
        Me.ButtonResampleInfo.Size = New System.Drawing.Size(21, 23)
        Me.ButtonResampleInfo.TabIndex = 65
        Me.ButtonResampleInfo.TabStop = False
        Me.ButtonResampleInfo.UseVisualStyleBackColor = True
        '
        'ComboBoxResampling
        '
        Me.ComboBoxResampling.FormattingEnabled = True
        Me.ComboBoxResampling.Items.AddRange(New Object() {"SSRC", "r8brain"})
        Me.ComboBoxResampling.Location = New System.Drawing.Point(118, 190)
        Me.ComboBoxResampling.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxResampling.Name = "ComboBoxResampling"
        Me.ComboBoxResampling.Size = New System.Drawing.Size(99, 21)
        Me.ComboBoxResampling.TabIndex = 64
        '
        'CheckBoxSurcodeEncoderProgress
        '
        Me.CheckBoxSurcodeEncoderProgress.AutoSize = True
        Me.CheckBoxSurcodeEncoderProgress.Location = New System.Drawing.Point(80, 22)
        Me.CheckBoxSurcodeEncoderProgress.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxSurcodeEncoderProgress.Name = "CheckBoxSurcodeEncoderProgress"
        Me.CheckBoxSurcodeEncoderProgress.Size = New System.Drawing.Size(139, 17)
        Me.CheckBoxSurcodeEncoderProgress.TabIndex = 53
        Me.CheckBoxSurcodeEncoderProgress.TabStop = False
        Me.CheckBoxSurcodeEncoderProgress.Text = "Show Surcode Encoder"
        Me.CheckBoxSurcodeEncoderProgress.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(7, 193)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(107, 13)
        Me.Label13.TabIndex = 63
        Me.Label13.Text = "Resampling Method :"
        '
        'CheckBoxDTSHDPriority
        '
        Me.CheckBoxDTSHDPriority.AutoSize = True
        Me.CheckBoxDTSHDPriority.Location = New System.Drawing.Point(142, 105)
        Me.CheckBoxDTSHDPriority.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDTSHDPriority.Name = "CheckBoxDTSHDPriority"
        Me.CheckBoxDTSHDPriority.Size = New System.Drawing.Size(57, 17)
        Me.CheckBoxDTSHDPriority.TabIndex = 58
        Me.CheckBoxDTSHDPriority.TabStop = False
        Me.CheckBoxDTSHDPriority.Text = "Priority"
        Me.CheckBoxDTSHDPriority.UseVisualStyleBackColor = True
        '
        'CheckBoxDTSHDEncoder
        '
        Me.CheckBoxDTSHDEncoder.AutoSize = True
        Me.CheckBoxDTSHDEncoder.Enabled = False
        Me.CheckBoxDTSHDEncoder.Location = New System.Drawing.Point(31, 105)
        Me.CheckBoxDTSHDEncoder.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDTSHDEncoder.Name = "CheckBoxDTSHDEncoder"
        Me.CheckBoxDTSHDEncoder.Size = New System.Drawing.Size(107, 17)
        Me.CheckBoxDTSHDEncoder.TabIndex = 57
        Me.CheckBoxDTSHDEncoder.TabStop = False
        Me.CheckBoxDTSHDEncoder.Text = "DTSHD Encoder"
        Me.CheckBoxDTSHDEncoder.UseVisualStyleBackColor = True
        '
        'ButtonAACSettings
        '
        Me.ButtonAACSettings.AutoSize = True
        Me.ButtonAACSettings.Location = New System.Drawing.Point(106, 132)
        Me.ButtonAACSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonAACSettings.Name = "ButtonAACSettings"
        Me.ButtonAACSettings.Size = New System.Drawing.Size(111, 23)
        Me.ButtonAACSettings.TabIndex = 61
        Me.ButtonAACSettings.Text = "AAC/ALAC Settings"
        Me.ButtonAACSettings.UseVisualStyleBackColor = True
        '
        'CheckBoxDTSCDEncoder
        '
        Me.CheckBoxDTSCDEncoder.AutoSize = True
        Me.CheckBoxDTSCDEncoder.Enabled = False
        Me.CheckBoxDTSCDEncoder.Location = New System.Drawing.Point(31, 84)
        Me.CheckBoxDTSCDEncoder.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDTSCDEncoder.Name = "CheckBoxDTSCDEncoder"
        Me.CheckBoxDTSCDEncoder.Size = New System.Drawing.Size(153, 17)
        Me.CheckBoxDTSCDEncoder.TabIndex = 56
        Me.CheckBoxDTSCDEncoder.TabStop = False
        Me.CheckBoxDTSCDEncoder.Text = "SurCode DTS CD Encoder"
        Me.CheckBoxDTSCDEncoder.UseVisualStyleBackColor = True
        '
        'CheckBoxDTSEncoder
        '
        Me.CheckBoxDTSEncoder.AutoSize = True
        Me.CheckBoxDTSEncoder.Enabled = False
        Me.CheckBoxDTSEncoder.Location = New System.Drawing.Point(31, 64)
        Me.CheckBoxDTSEncoder.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDTSEncoder.Name = "CheckBoxDTSEncoder"
        Me.CheckBoxDTSEncoder.Size = New System.Drawing.Size(216, 17)
        Me.CheckBoxDTSEncoder.TabIndex = 55
        Me.CheckBoxDTSEncoder.TabStop = False
        Me.CheckBoxDTSEncoder.Text = "SurCode DTS DVD (+DTS CD) Encoder"
        Me.CheckBoxDTSEncoder.UseVisualStyleBackColor = True
        '
        'CheckBoxDTSDecoder
        '
        Me.CheckBoxDTSDecoder.AutoSize = True
        Me.CheckBoxDTSDecoder.Enabled = False
        Me.CheckBoxDTSDecoder.Location = New System.Drawing.Point(31, 44)
        Me.CheckBoxDTSDecoder.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDTSDecoder.Name = "CheckBoxDTSDecoder"
        Me.CheckBoxDTSDecoder.Size = New System.Drawing.Size(146, 17)
        Me.CheckBoxDTSDecoder.TabIndex = 54
        Me.CheckBoxDTSDecoder.TabStop = False
        Me.CheckBoxDTSDecoder.Text = "ArcSoft DTSHD Decoder"
        Me.CheckBoxDTSDecoder.UseVisualStyleBackColor = True
        '
        'ButtonDTSTest
        '
        Me.ButtonDTSTest.AutoSize = True
        Me.ButtonDTSTest.Location = New System.Drawing.Point(10, 19)
        Me.ButtonDTSTest.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonDTSTest.Name = "ButtonDTSTest"
        Me.ButtonDTSTest.Size = New System.Drawing.Size(66, 23)
        Me.ButtonDTSTest.TabIndex = 52
        Me.ButtonDTSTest.Text = "DTS Test"
        Me.ButtonDTSTest.UseVisualStyleBackColor = True
        '
        'CheckBoxFontAutoSize
        '
        Me.CheckBoxFontAutoSize.AutoSize = True
        Me.CheckBoxFontAutoSize.Location = New System.Drawing.Point(70, 266)
        Me.CheckBoxFontAutoSize.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxFontAutoSize.Name = "CheckBoxFontAutoSize"
        Me.CheckBoxFontAutoSize.Size = New System.Drawing.Size(71, 17)
        Me.CheckBoxFontAutoSize.TabIndex = 50
        Me.CheckBoxFontAutoSize.Text = "Auto-Size"
        Me.CheckBoxFontAutoSize.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBoxDVDEncoderProgress)
        Me.GroupBox1.Controls.Add(Me.CheckBoxDVDIso)
        Me.GroupBox1.Controls.Add(Me.ComboBoxVideoDVD)
        Me.GroupBox1.Controls.Add(Me.CheckBoxReEncode)
        Me.GroupBox1.Location = New System.Drawing.Point(286, 204)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(226, 85)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "DVD Default Settings..."
        '
        'CheckBoxDVDEncoderProgress
        '
        Me.CheckBoxDVDEncoderProgress.AutoSize = True
        Me.CheckBoxDVDEncoderProgress.Location = New System.Drawing.Point(27, 59)
        Me.CheckBoxDVDEncoderProgress.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDVDEncoderProgress.Name = "CheckBoxDVDEncoderProgress"
        Me.CheckBoxDVDEncoderProgress.Size = New System.Drawing.Size(140, 17)
        Me.CheckBoxDVDEncoderProgress.TabIndex = 21
        Me.CheckBoxDVDEncoderProgress.Text = "Show Encoder Progress"
        Me.CheckBoxDVDEncoderProgress.UseVisualStyleBackColor = True
        '
        'CheckBoxDVDIso
        '
        Me.CheckBoxDVDIso.AutoSize = True
        Me.CheckBoxDVDIso.Location = New System.Drawing.Point(158, 39)
        Me.CheckBoxDVDIso.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDVDIso.Name = "CheckBoxDVDIso"
        Me.CheckBoxDVDIso.Size = New System.Drawing.Size(44, 17)
        Me.CheckBoxDVDIso.TabIndex = 27
        Me.CheckBoxDVDIso.Text = "ISO"
        Me.CheckBoxDVDIso.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ButtonMKVOptions)
        Me.GroupBox2.Controls.Add(Me.ComboBoxVideoOther)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMKVIso)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMKVExport)
        Me.GroupBox2.Controls.Add(Me.ComboBoxMKVExport)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMKVShortNames)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMKV4GB)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMKVWriteCD)
        Me.GroupBox2.Controls.Add(Me.ComboBoxQaacQuality)
        Me.GroupBox2.Controls.Add(Me.LabelQaacQuality)
        Me.GroupBox2.Controls.Add(Me.ComboBoxQaacType)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMKVReTag)
        Me.GroupBox2.Controls.Add(Me.CheckBoxLoopPlayback)
        Me.GroupBox2.Location = New System.Drawing.Point(286, 292)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(226, 135)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "MKV Default Settings..."
        '
        'ButtonMKVOptions
        '
        Me.ButtonMKVOptions.AutoSize = True
        Me.ButtonMKVOptions.Location = New System.Drawing.Point(10, 39)
        Me.ButtonMKVOptions.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonMKVOptions.Name = "ButtonMKVOptions"
        Me.ButtonMKVOptions.Size = New System.Drawing.Size(109, 23)
        Me.ButtonMKVOptions.TabIndex = 23
        Me.ButtonMKVOptions.Text = "MKVMerge Options"
        Me.ButtonMKVOptions.UseVisualStyleBackColor = True
        '
        'ComboBoxVideoOther
        '
        Me.ComboBoxVideoOther.FormattingEnabled = True
        Me.ComboBoxVideoOther.Items.AddRange(New Object() {"NTSC (720x480) - 4:3", "NTSC (720x480) - 16:9", "PAL (720x576) - 4:3", "PAL (720x576) - 16:9", "HD 480p (720x480)", "HD 480p (720x480) - 16:9", "HD 720p (1280x720)", "HD 1080p (1920x1080)"})
        Me.ComboBoxVideoOther.Location = New System.Drawing.Point(10, 16)
        Me.ComboBoxVideoOther.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxVideoOther.Name = "ComboBoxVideoOther"
        Me.ComboBoxVideoOther.Size = New System.Drawing.Size(208, 21)
        Me.ComboBoxVideoOther.TabIndex = 22
        '
        'CheckBoxMKVIso
        '
        Me.CheckBoxMKVIso.AutoSize = True
        Me.CheckBoxMKVIso.Location = New System.Drawing.Point(158, 65)
        Me.CheckBoxMKVIso.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMKVIso.Name = "CheckBoxMKVIso"
        Me.CheckBoxMKVIso.Size = New System.Drawing.Size(44, 17)
        Me.CheckBoxMKVIso.TabIndex = 27
        Me.CheckBoxMKVIso.Text = "ISO"
        Me.CheckBoxMKVIso.UseVisualStyleBackColor = True
        '
        'CheckBoxMKVExport
        '
        Me.CheckBoxMKVExport.AutoSize = True
        Me.CheckBoxMKVExport.Location = New System.Drawing.Point(10, 65)
        Me.CheckBoxMKVExport.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMKVExport.Name = "CheckBoxMKVExport"
        Me.CheckBoxMKVExport.Size = New System.Drawing.Size(72, 17)
        Me.CheckBoxMKVExport.TabIndex = 25
        Me.CheckBoxMKVExport.Text = "Export To"
        Me.CheckBoxMKVExport.UseVisualStyleBackColor = True
        '
        'ComboBoxMKVExport
        '
        Me.ComboBoxMKVExport.FormattingEnabled = True
        Me.ComboBoxMKVExport.Location = New System.Drawing.Point(83, 63)
        Me.ComboBoxMKVExport.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxMKVExport.Name = "ComboBoxMKVExport"
        Me.ComboBoxMKVExport.Size = New System.Drawing.Size(72, 21)
        Me.ComboBoxMKVExport.TabIndex = 26
        '
        'CheckBoxMKVShortNames
        '
        Me.CheckBoxMKVShortNames.AutoSize = True
        Me.CheckBoxMKVShortNames.Location = New System.Drawing.Point(94, 86)
        Me.CheckBoxMKVShortNames.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMKVShortNames.Name = "CheckBoxMKVShortNames"
        Me.CheckBoxMKVShortNames.Size = New System.Drawing.Size(95, 17)
        Me.CheckBoxMKVShortNames.TabIndex = 29
        Me.CheckBoxMKVShortNames.Text = "8.3 File Format"
        Me.CheckBoxMKVShortNames.UseVisualStyleBackColor = True
        '
        'CheckBoxMKV4GB
        '
        Me.CheckBoxMKV4GB.AutoSize = True
        Me.CheckBoxMKV4GB.Location = New System.Drawing.Point(25, 86)
        Me.CheckBoxMKV4GB.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMKV4GB.Name = "CheckBoxMKV4GB"
        Me.CheckBoxMKV4GB.Size = New System.Drawing.Size(69, 17)
        Me.CheckBoxMKV4GB.TabIndex = 28
        Me.CheckBoxMKV4GB.Text = "4Gb Split"
        Me.CheckBoxMKV4GB.UseVisualStyleBackColor = True
        '
        'CheckBoxMKVWriteCD
        '
        Me.CheckBoxMKVWriteCD.AutoSize = True
        Me.CheckBoxMKVWriteCD.Location = New System.Drawing.Point(25, 86)
        Me.CheckBoxMKVWriteCD.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMKVWriteCD.Name = "CheckBoxMKVWriteCD"
        Me.CheckBoxMKVWriteCD.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxMKVWriteCD.TabIndex = 28
        Me.CheckBoxMKVWriteCD.Text = "Write to CD"
        Me.CheckBoxMKVWriteCD.UseVisualStyleBackColor = True
        '
        'ComboBoxQaacQuality
        '
        Me.ComboBoxQaacQuality.FormattingEnabled = True
        Me.ComboBoxQaacQuality.Items.AddRange(New Object() {"Highest", "High", "Medium", "Low", "Lowest"})
        Me.ComboBoxQaacQuality.Location = New System.Drawing.Point(116, 109)
        Me.ComboBoxQaacQuality.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxQaacQuality.Name = "ComboBoxQaacQuality"
        Me.ComboBoxQaacQuality.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxQaacQuality.TabIndex = 32
        '
        'LabelQaacQuality
        '
        Me.LabelQaacQuality.AutoSize = True
        Me.LabelQaacQuality.Location = New System.Drawing.Point(24, 111)
        Me.LabelQaacQuality.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelQaacQuality.Name = "LabelQaacQuality"
        Me.LabelQaacQuality.Size = New System.Drawing.Size(66, 13)
        Me.LabelQaacQuality.TabIndex = 31
        Me.LabelQaacQuality.Text = "AAC Quality:"
        '
        'ComboBoxQaacType
        '
        Me.ComboBoxQaacType.FormattingEnabled = True
        Me.ComboBoxQaacType.Items.AddRange(New Object() {"AAC: Variable Bitrate (CVBR)", "AAC: Variable Bitrate (TVBR)", "AAC: Average Bitrate (ABR)", "AAC: Constant Bitrate (CBR)", "ALAC: Apple Lossless Audio"})
        Me.ComboBoxQaacType.Location = New System.Drawing.Point(25, 86)
        Me.ComboBoxQaacType.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxQaacType.Name = "ComboBoxQaacType"
        Me.ComboBoxQaacType.Size = New System.Drawing.Size(193, 21)
        Me.ComboBoxQaacType.TabIndex = 30
        '
        'CheckBoxMKVReTag
        '
        Me.CheckBoxMKVReTag.AutoSize = True
        Me.CheckBoxMKVReTag.Location = New System.Drawing.Point(158, 65)
        Me.CheckBoxMKVReTag.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMKVReTag.Name = "CheckBoxMKVReTag"
        Me.CheckBoxMKVReTag.Size = New System.Drawing.Size(62, 17)
        Me.CheckBoxMKVReTag.TabIndex = 27
        Me.CheckBoxMKVReTag.Text = "Re-Tag"
        Me.CheckBoxMKVReTag.UseVisualStyleBackColor = True
        '
        'CheckBoxLoopPlayback
        '
        Me.CheckBoxLoopPlayback.AutoSize = True
        Me.CheckBoxLoopPlayback.Location = New System.Drawing.Point(25, 106)
        Me.CheckBoxLoopPlayback.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxLoopPlayback.Name = "CheckBoxLoopPlayback"
        Me.CheckBoxLoopPlayback.Size = New System.Drawing.Size(174, 17)
        Me.CheckBoxLoopPlayback.TabIndex = 31
        Me.CheckBoxLoopPlayback.Text = "Loop Playback AVCHD/Blu-ray"
        Me.CheckBoxLoopPlayback.UseVisualStyleBackColor = True
        '
        'CheckBoxBlankVideo
        '
        Me.CheckBoxBlankVideo.AutoSize = True
        Me.CheckBoxBlankVideo.Location = New System.Drawing.Point(286, 437)
        Me.CheckBoxBlankVideo.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxBlankVideo.Name = "CheckBoxBlankVideo"
        Me.CheckBoxBlankVideo.Size = New System.Drawing.Size(173, 17)
        Me.CheckBoxBlankVideo.TabIndex = 33
        Me.CheckBoxBlankVideo.Text = "Blank Video / Text As Subtitles"
        Me.CheckBoxBlankVideo.UseVisualStyleBackColor = True
        '
        'CheckBoxCreateThumbNail
        '
        Me.CheckBoxCreateThumbNail.AutoSize = True
        Me.CheckBoxCreateThumbNail.Location = New System.Drawing.Point(304, 478)
        Me.CheckBoxCreateThumbNail.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxCreateThumbNail.Name = "CheckBoxCreateThumbNail"
        Me.CheckBoxCreateThumbNail.Size = New System.Drawing.Size(88, 17)
        Me.CheckBoxCreateThumbNail.TabIndex = 36
        Me.CheckBoxCreateThumbNail.Text = "Save Images"
        Me.CheckBoxCreateThumbNail.UseVisualStyleBackColor = True
        '
        'CheckBoxSplitFiles
        '
        Me.CheckBoxSplitFiles.AutoSize = True
        Me.CheckBoxSplitFiles.Location = New System.Drawing.Point(286, 457)
        Me.CheckBoxSplitFiles.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxSplitFiles.Name = "CheckBoxSplitFiles"
        Me.CheckBoxSplitFiles.Size = New System.Drawing.Size(61, 17)
        Me.CheckBoxSplitFiles.TabIndex = 34
        Me.CheckBoxSplitFiles.Text = "Split By"
        Me.CheckBoxSplitFiles.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(284, 501)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(117, 13)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Default Output Format :"
        '
        'ComboBoxOutputFormat
        '
        Me.ComboBoxOutputFormat.FormattingEnabled = True
        Me.ComboBoxOutputFormat.Items.AddRange(New Object() {"DVD", "MKV"})
        Me.ComboBoxOutputFormat.Location = New System.Drawing.Point(406, 499)
        Me.ComboBoxOutputFormat.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxOutputFormat.Name = "ComboBoxOutputFormat"
        Me.ComboBoxOutputFormat.Size = New System.Drawing.Size(98, 21)
        Me.ComboBoxOutputFormat.TabIndex = 38
        '
        'ComboBoxOutlineType
        '
        Me.ComboBoxOutlineType.FormattingEnabled = True
        Me.ComboBoxOutlineType.Items.AddRange(New Object() {"Outline", "Shadow", "None"})
        Me.ComboBoxOutlineType.Location = New System.Drawing.Point(381, 57)
        Me.ComboBoxOutlineType.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxOutlineType.Name = "ComboBoxOutlineType"
        Me.ComboBoxOutlineType.Size = New System.Drawing.Size(67, 21)
        Me.ComboBoxOutlineType.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(280, 59)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Text Outline Style :"
        '
        'CheckBoxAutoUpdate
        '
        Me.CheckBoxAutoUpdate.AutoSize = True
        Me.CheckBoxAutoUpdate.Location = New System.Drawing.Point(17, 518)
        Me.CheckBoxAutoUpdate.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxAutoUpdate.Name = "CheckBoxAutoUpdate"
        Me.CheckBoxAutoUpdate.Size = New System.Drawing.Size(207, 17)
        Me.CheckBoxAutoUpdate.TabIndex = 66
        Me.CheckBoxAutoUpdate.Text = "Auto-Update (Internet access needed)"
        Me.CheckBoxAutoUpdate.UseVisualStyleBackColor = True
        '
        'ComboBoxSplitFilesMethod
        '
        Me.ComboBoxSplitFilesMethod.FormattingEnabled = True
        Me.ComboBoxSplitFilesMethod.Items.AddRange(New Object() {"Main Audio Track", "CUE Entries"})
        Me.ComboBoxSplitFilesMethod.Location = New System.Drawing.Point(349, 456)
        Me.ComboBoxSplitFilesMethod.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxSplitFilesMethod.Name = "ComboBoxSplitFilesMethod"
        Me.ComboBoxSplitFilesMethod.Size = New System.Drawing.Size(155, 21)
        Me.ComboBoxSplitFilesMethod.TabIndex = 35
        '
        'ButtonTemplEdit
        '
        Me.ButtonTemplEdit.AutoSize = True
        Me.ButtonTemplEdit.Location = New System.Drawing.Point(16, 184)
        Me.ButtonTemplEdit.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonTemplEdit.Name = "ButtonTemplEdit"
        Me.ButtonTemplEdit.Size = New System.Drawing.Size(49, 23)
        Me.ButtonTemplEdit.TabIndex = 45
        Me.ButtonTemplEdit.Text = "Edit"
        Me.ButtonTemplEdit.UseVisualStyleBackColor = True
        '
        'ButtonTemplSave
        '
        Me.ButtonTemplSave.AutoSize = True
        Me.ButtonTemplSave.Location = New System.Drawing.Point(219, 156)
        Me.ButtonTemplSave.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonTemplSave.Name = "ButtonTemplSave"
        Me.ButtonTemplSave.Size = New System.Drawing.Size(49, 23)
        Me.ButtonTemplSave.TabIndex = 44
        Me.ButtonTemplSave.Text = "Save"
        Me.ButtonTemplSave.UseVisualStyleBackColor = True
        '
        'ButtonTemplLoad
        '
        Me.ButtonTemplLoad.AutoSize = True
        Me.ButtonTemplLoad.Location = New System.Drawing.Point(166, 156)
        Me.ButtonTemplLoad.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonTemplLoad.Name = "ButtonTemplLoad"
        Me.ButtonTemplLoad.Size = New System.Drawing.Size(49, 23)
        Me.ButtonTemplLoad.TabIndex = 43
        Me.ButtonTemplLoad.Text = "Load"
        Me.ButtonTemplLoad.UseVisualStyleBackColor = True
        '
        'ListViewTemplate
        '
        Me.ListViewTemplate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListViewTemplate.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Line})
        Me.ListViewTemplate.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewTemplate.HideSelection = False
        Me.ListViewTemplate.Location = New System.Drawing.Point(70, 184)
        Me.ListViewTemplate.Margin = New System.Windows.Forms.Padding(2)
        Me.ListViewTemplate.MultiSelect = False
        Me.ListViewTemplate.Name = "ListViewTemplate"
        Me.ListViewTemplate.Size = New System.Drawing.Size(197, 75)
        Me.ListViewTemplate.TabIndex = 49
        Me.ListViewTemplate.TabStop = False
        Me.ListViewTemplate.UseCompatibleStateImageBehavior = False
        Me.ListViewTemplate.View = System.Windows.Forms.View.Details
        '
        'Line
        '
        Me.Line.Text = ""
        Me.Line.Width = 262
        '
        'ButtonTemplAdd
        '
        Me.ButtonTemplAdd.AutoSize = True
        Me.ButtonTemplAdd.Location = New System.Drawing.Point(16, 210)
        Me.ButtonTemplAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonTemplAdd.Name = "ButtonTemplAdd"
        Me.ButtonTemplAdd.Size = New System.Drawing.Size(49, 23)
        Me.ButtonTemplAdd.TabIndex = 46
        Me.ButtonTemplAdd.Text = "Add"
        Me.ButtonTemplAdd.UseVisualStyleBackColor = True
        '
        'ButtonTemplDelete
        '
        Me.ButtonTemplDelete.AutoSize = True
        Me.ButtonTemplDelete.Location = New System.Drawing.Point(16, 236)
        Me.ButtonTemplDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonTemplDelete.Name = "ButtonTemplDelete"
        Me.ButtonTemplDelete.Size = New System.Drawing.Size(49, 23)
        Me.ButtonTemplDelete.TabIndex = 47
        Me.ButtonTemplDelete.Text = "Delete"
        Me.ButtonTemplDelete.UseVisualStyleBackColor = True
        '
        'ButtonTemplUp
        '
        Me.ButtonTemplUp.ImageIndex = 0
        Me.ButtonTemplUp.ImageList = Me.ImageList1
        Me.ButtonTemplUp.Location = New System.Drawing.Point(94, 156)
        Me.ButtonTemplUp.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonTemplUp.Name = "ButtonTemplUp"
        Me.ButtonTemplUp.Size = New System.Drawing.Size(21, 23)
        Me.ButtonTemplUp.TabIndex = 41
        Me.ButtonTemplUp.UseVisualStyleBackColor = True
        '
        'ButtonTemplDown
        '
        Me.ButtonTemplDown.ImageIndex = 1
        Me.ButtonTemplDown.ImageList = Me.ImageList1
        Me.ButtonTemplDown.Location = New System.Drawing.Point(120, 156)
        Me.ButtonTemplDown.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonTemplDown.Name = "ButtonTemplDown"
        Me.ButtonTemplDown.Size = New System.Drawing.Size(21, 23)
        Me.ButtonTemplDown.TabIndex = 42
        Me.ButtonTemplDown.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(294, 105)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(83, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Text Alignment :"
        '
        'ComboBoxAlignment
        '
        Me.ComboBoxAlignment.FormattingEnabled = True
        Me.ComboBoxAlignment.Items.AddRange(New Object() {"Center", "Left", "Right"})
        Me.ComboBoxAlignment.Location = New System.Drawing.Point(381, 102)
        Me.ComboBoxAlignment.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxAlignment.Name = "ComboBoxAlignment"
        Me.ComboBoxAlignment.Size = New System.Drawing.Size(67, 21)
        Me.ComboBoxAlignment.TabIndex = 10
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 18)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(41, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Width :"
        '
        'TextBoxPx
        '
        Me.TextBoxPx.Location = New System.Drawing.Point(51, 16)
        Me.TextBoxPx.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxPx.Name = "TextBoxPx"
        Me.TextBoxPx.Size = New System.Drawing.Size(27, 20)
        Me.TextBoxPx.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(82, 19)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(19, 13)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Px"
        '
        'CheckBoxRounded
        '
        Me.CheckBoxRounded.AutoSize = True
        Me.CheckBoxRounded.Location = New System.Drawing.Point(110, 17)
        Me.CheckBoxRounded.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxRounded.Name = "CheckBoxRounded"
        Me.CheckBoxRounded.Size = New System.Drawing.Size(46, 17)
        Me.CheckBoxRounded.TabIndex = 14
        Me.CheckBoxRounded.Text = "Rnd"
        Me.CheckBoxRounded.UseVisualStyleBackColor = True
        '
        'CheckBoxReflection
        '
        Me.CheckBoxReflection.AutoSize = True
        Me.CheckBoxReflection.Location = New System.Drawing.Point(164, 17)
        Me.CheckBoxReflection.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxReflection.Name = "CheckBoxReflection"
        Me.CheckBoxReflection.Size = New System.Drawing.Size(45, 17)
        Me.CheckBoxReflection.TabIndex = 15
        Me.CheckBoxReflection.Text = "Refl"
        Me.CheckBoxReflection.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.ComboBoxThumbVertPos)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.ComboBoxThumbHorPos)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.CheckBoxReflection)
        Me.GroupBox4.Controls.Add(Me.TextBoxPx)
        Me.GroupBox4.Controls.Add(Me.CheckBoxRounded)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Location = New System.Drawing.Point(286, 131)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(226, 69)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Thumbnail Settings..."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(111, 41)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(32, 13)
        Me.Label12.TabIndex = 17
        Me.Label12.Text = "Vert :"
        '
        'ComboBoxThumbVertPos
        '
        Me.ComboBoxThumbVertPos.FormattingEnabled = True
        Me.ComboBoxThumbVertPos.Items.AddRange(New Object() {"Top", "Center", "Bottom"})
        Me.ComboBoxThumbVertPos.Location = New System.Drawing.Point(147, 38)
        Me.ComboBoxThumbVertPos.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxThumbVertPos.Name = "ComboBoxThumbVertPos"
        Me.ComboBoxThumbVertPos.Size = New System.Drawing.Size(60, 21)
        Me.ComboBoxThumbVertPos.TabIndex = 17
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 41)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(30, 13)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "Hor :"
        '
        'ComboBoxThumbHorPos
        '
        Me.ComboBoxThumbHorPos.FormattingEnabled = True
        Me.ComboBoxThumbHorPos.Items.AddRange(New Object() {"Left", "Center", "Right"})
        Me.ComboBoxThumbHorPos.Location = New System.Drawing.Point(41, 38)
        Me.ComboBoxThumbHorPos.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxThumbHorPos.Name = "ComboBoxThumbHorPos"
        Me.ComboBoxThumbHorPos.Size = New System.Drawing.Size(60, 21)
        Me.ComboBoxThumbHorPos.TabIndex = 16
        '
        'CheckBoxTemplateEnabled
        '
        Me.CheckBoxTemplateEnabled.AutoSize = True
        Me.CheckBoxTemplateEnabled.Location = New System.Drawing.Point(16, 160)
        Me.CheckBoxTemplateEnabled.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxTemplateEnabled.Name = "CheckBoxTemplateEnabled"
        Me.CheckBoxTemplateEnabled.Size = New System.Drawing.Size(65, 17)
        Me.CheckBoxTemplateEnabled.TabIndex = 40
        Me.CheckBoxTemplateEnabled.Text = "Enabled"
        Me.CheckBoxTemplateEnabled.UseVisualStyleBackColor = True
        '
        'AppSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(523, 565)
        Me.Controls.Add(Me.CheckBoxTemplateEnabled)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.ComboBoxAlignment)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.ButtonTemplDown)
        Me.Controls.Add(Me.ButtonTemplUp)
        Me.Controls.Add(Me.ButtonTemplDelete)
        Me.Controls.Add(Me.ButtonTemplAdd)
        Me.Controls.Add(Me.ListViewTemplate)
        Me.Controls.Add(Me.ButtonTemplLoad)
        Me.Controls.Add(Me.ButtonTemplSave)
        Me.Controls.Add(Me.ButtonTemplEdit)
        Me.Controls.Add(Me.ComboBoxSplitFilesMethod)
        Me.Controls.Add(Me.CheckBoxAutoUpdate)
        Me.Controls.Add(Me.CheckBoxBlankVideo)
        Me.Controls.Add(Me.CheckBoxCreateThumbNail)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.CheckBoxSplitFiles)
        Me.Controls.Add(Me.ComboBoxOutlineType)
        Me.Controls.Add(Me.ComboBoxOutputFormat)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CheckBoxFontAutoSize)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.ButtonDefault)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComboBoxOrientation)
        Me.Controls.Add(Me.TextBoxFont)
        Me.Controls.Add(Me.ButtonFont)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.OutlineColorPicker)
        Me.Controls.Add(Me.TextColorPicker)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ShowExample1)
        Me.Controls.Add(Me.BackColorPicker)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppSettings"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Application Settings"
        CType(Me.OutlineColorPicker, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextColorPicker, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ShowExample1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackColorPicker, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

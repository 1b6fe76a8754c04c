Partial Class SpecWebSettings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpecWebSettings))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.BckgrdWorkerEac3to = New System.ComponentModel.BackgroundWorker()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.TextBoxImageWidth = New System.Windows.Forms.TextBox()
        Me.TextBoxCenterWidth = New System.Windows.Forms.TextBox()
        Me.TextBoxFrontWidth = New System.Windows.Forms.TextBox()
        Me.ComboBoxArcTanMode = New System.Windows.Forms.ComboBox()
        Me.TextBoxAdjSpeaker = New System.Windows.Forms.TextBox()
        Me.LabelTemp01 = New System.Windows.Forms.Label()
        Me.TextBoxLSBlend = New System.Windows.Forms.TextBox()
        Me.TextBoxRSBlend = New System.Windows.Forms.TextBox()
        Me.LabelTemp02 = New System.Windows.Forms.Label()
        Me.LabelTemp03 = New System.Windows.Forms.Label()
        Me.LabelMethod = New System.Windows.Forms.Label()
        Me.ComboBoxMethod = New System.Windows.Forms.ComboBox()
        Me.LabelArcTan = New System.Windows.Forms.Label()
        Me.LabelSlice = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBoxStage1 = New System.Windows.Forms.TextBox()
        Me.LabelTemp04 = New System.Windows.Forms.Label()
        Me.LabelTemp05 = New System.Windows.Forms.Label()
        Me.TextBoxStage2 = New System.Windows.Forms.TextBox()
        Me.CheckBoxWrapRears = New System.Windows.Forms.CheckBox()
        Me.LabelTemp06 = New System.Windows.Forms.Label()
        Me.TextBoxStage3 = New System.Windows.Forms.TextBox()
        Me.TextBoxPreGain = New System.Windows.Forms.TextBox()
        Me.LabelGain = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.LabelTemp07 = New System.Windows.Forms.Label()
        Me.ButtonDefault = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonReturn = New System.Windows.Forms.Button()
        Me.TextBoxLabPregain = New System.Windows.Forms.TextBox()
        Me.TextBoxLabImageWidth = New System.Windows.Forms.TextBox()
        Me.TextBoxLabCenterWidth = New System.Windows.Forms.TextBox()
        Me.TextBoxLabFrontWidth = New System.Windows.Forms.TextBox()
        Me.TextBoxLabLSBlend = New System.Windows.Forms.TextBox()
        Me.TextBoxLabRSBlend = New System.Windows.Forms.TextBox()
        Me.TextBoxLabStage1 = New System.Windows.Forms.TextBox()
        Me.TextBoxLabStage2 = New System.Windows.Forms.TextBox()
        Me.TextBoxLabStage3 = New System.Windows.Forms.TextBox()
        Me.CheckBoxUseZag = New System.Windows.Forms.CheckBox()
        Me.TextBoxLabRearWidth = New System.Windows.Forms.TextBox()
        Me.TextBoxRearWidth = New System.Windows.Forms.TextBox()
        Me.PictureBoxRearWidth = New System.Windows.Forms.PictureBox()
        Me.CheckBoxMuteLFE = New System.Windows.Forms.CheckBox()
        Me.ButtonGainSettings = New System.Windows.Forms.Button()
        Me.TextBoxLabAdditGainSettings = New System.Windows.Forms.TextBox()
        Me.PictureBoxDonate = New System.Windows.Forms.PictureBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenSpecWebIniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenMainFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckBoxKeepResult = New System.Windows.Forms.CheckBox()
        Me.CheckBoxIniPerFile = New System.Windows.Forms.CheckBox()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CheckBoxVersioning = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAskIniOverwrite = New System.Windows.Forms.CheckBox()
        Me.ComboBoxPanMode = New System.Windows.Forms.ComboBox()
        Me.TextBoxLabAdjSpeaker = New System.Windows.Forms.TextBox()
        Me.TextBoxLabPanMode = New System.Windows.Forms.TextBox()
        Me.TextBoxLabArcTanMode = New System.Windows.Forms.TextBox()
        Me.ButtonSpeakerSettings = New System.Windows.Forms.Button()
        Me.TextBoxLabSpeakerSettings = New System.Windows.Forms.TextBox()
        Me.ButtonPlay = New System.Windows.Forms.Button()
        Me.ButtonZagGainSettings = New System.Windows.Forms.Button()
        Me.TextBoxLabZagGainSettings = New System.Windows.Forms.TextBox()
        Me.TextBoxLabRotation = New System.Windows.Forms.TextBox()
        Me.TextBoxRotation = New System.Windows.Forms.TextBox()
        Me.LabelTemp08 = New System.Windows.Forms.Label()
        Me.AudioList = New System.Windows.Forms.TreeView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonStopPlaying = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.ButtonSaveDefault = New System.Windows.Forms.Button()
        Me.ComboBoxOutputDevice = New System.Windows.Forms.ComboBox()
        Me.LabelOutputDevice = New System.Windows.Forms.Label()
        Me.CheckBoxUseVST = New System.Windows.Forms.CheckBox()
        Me.TextBoxLabCrossfade = New System.Windows.Forms.TextBox()
        Me.LabelTemp09 = New System.Windows.Forms.Label()
        Me.TextBoxCrossfade = New System.Windows.Forms.TextBox()
        Me.ComboBoxAmbientmode = New System.Windows.Forms.ComboBox()
        Me.CheckBoxKeepAll = New System.Windows.Forms.CheckBox()
        Me.TrackBarStage3 = New AudioMuxer.TrackBarNoFocus()
        Me.TrackBarStage2 = New AudioMuxer.TrackBarNoFocus()
        Me.TrackBarStage1 = New AudioMuxer.TrackBarNoFocus()
        Me.TrackBarRSBlend = New AudioMuxer.TrackBarNoFocus()
        Me.TrackBarLSBlend = New AudioMuxer.TrackBarNoFocus()
        Me.TrackBarAdjSpeaker = New AudioMuxer.TrackBarNoFocus()
        Me.TrackBarFrontWidth = New AudioMuxer.TrackBarNoFocus()
        Me.TrackBarCenterWidth = New AudioMuxer.TrackBarNoFocus()
        Me.TrackBarPreGain = New AudioMuxer.TrackBarNoFocus()
        Me.TrackBarImageWidth = New AudioMuxer.TrackBarNoFocus()
        Me.TrackBarRotation = New AudioMuxer.TrackBarNoFocus()
        Me.TrackBarCrossfade = New AudioMuxer.TrackBarNoFocus()
        CType(Me.PictureBoxRearWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxDonate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.TrackBarStage3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarStage2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarStage1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarRSBlend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarLSBlend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarAdjSpeaker, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarFrontWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarCenterWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarPreGain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarImageWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarCrossfade, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Donate2.png")
        Me.ImageList1.Images.SetKeyName(1, "Donate.png")
        '
        'TextBoxImageWidth
        '
        Me.TextBoxImageWidth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxImageWidth.Location = New System.Drawing.Point(754, 173)
        Me.TextBoxImageWidth.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxImageWidth.Name = "TextBoxImageWidth"
        Me.TextBoxImageWidth.ReadOnly = True
        Me.TextBoxImageWidth.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxImageWidth.TabIndex = 66
        Me.TextBoxImageWidth.TabStop = False
        Me.TextBoxImageWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxCenterWidth
        '
        Me.TextBoxCenterWidth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxCenterWidth.Location = New System.Drawing.Point(754, 198)
        Me.TextBoxCenterWidth.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxCenterWidth.Name = "TextBoxCenterWidth"
        Me.TextBoxCenterWidth.ReadOnly = True
        Me.TextBoxCenterWidth.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxCenterWidth.TabIndex = 69
        Me.TextBoxCenterWidth.TabStop = False
        Me.TextBoxCenterWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxFrontWidth
        '
        Me.TextBoxFrontWidth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxFrontWidth.Location = New System.Drawing.Point(754, 223)
        Me.TextBoxFrontWidth.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxFrontWidth.Name = "TextBoxFrontWidth"
        Me.TextBoxFrontWidth.ReadOnly = True
        Me.TextBoxFrontWidth.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxFrontWidth.TabIndex = 72
        Me.TextBoxFrontWidth.TabStop = False
        Me.TextBoxFrontWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ComboBoxArcTanMode
        '
        Me.ComboBoxArcTanMode.FormattingEnabled = True
        Me.ComboBoxArcTanMode.Items.AddRange(New Object() {"Sum", "Across", "Diagonal"})
        Me.ComboBoxArcTanMode.Location = New System.Drawing.Point(549, 297)
        Me.ComboBoxArcTanMode.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxArcTanMode.Name = "ComboBoxArcTanMode"
        Me.ComboBoxArcTanMode.Size = New System.Drawing.Size(88, 21)
        Me.ComboBoxArcTanMode.TabIndex = 29
        '
        'TextBoxAdjSpeaker
        '
        Me.TextBoxAdjSpeaker.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxAdjSpeaker.Location = New System.Drawing.Point(754, 328)
        Me.TextBoxAdjSpeaker.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxAdjSpeaker.Name = "TextBoxAdjSpeaker"
        Me.TextBoxAdjSpeaker.ReadOnly = True
        Me.TextBoxAdjSpeaker.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxAdjSpeaker.TabIndex = 32
        Me.TextBoxAdjSpeaker.TabStop = False
        Me.TextBoxAdjSpeaker.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelTemp01
        '
        Me.LabelTemp01.AutoSize = True
        Me.LabelTemp01.Location = New System.Drawing.Point(785, 328)
        Me.LabelTemp01.Name = "LabelTemp01"
        Me.LabelTemp01.Size = New System.Drawing.Size(15, 13)
        Me.LabelTemp01.TabIndex = 33
        Me.LabelTemp01.Text = "%"
        '
        'TextBoxLSBlend
        '
        Me.TextBoxLSBlend.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLSBlend.Location = New System.Drawing.Point(754, 353)
        Me.TextBoxLSBlend.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLSBlend.Name = "TextBoxLSBlend"
        Me.TextBoxLSBlend.ReadOnly = True
        Me.TextBoxLSBlend.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxLSBlend.TabIndex = 36
        Me.TextBoxLSBlend.TabStop = False
        Me.TextBoxLSBlend.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxRSBlend
        '
        Me.TextBoxRSBlend.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxRSBlend.Location = New System.Drawing.Point(754, 378)
        Me.TextBoxRSBlend.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxRSBlend.Name = "TextBoxRSBlend"
        Me.TextBoxRSBlend.ReadOnly = True
        Me.TextBoxRSBlend.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxRSBlend.TabIndex = 40
        Me.TextBoxRSBlend.TabStop = False
        Me.TextBoxRSBlend.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelTemp02
        '
        Me.LabelTemp02.AutoSize = True
        Me.LabelTemp02.Location = New System.Drawing.Point(785, 353)
        Me.LabelTemp02.Name = "LabelTemp02"
        Me.LabelTemp02.Size = New System.Drawing.Size(15, 13)
        Me.LabelTemp02.TabIndex = 37
        Me.LabelTemp02.Text = "%"
        '
        'LabelTemp03
        '
        Me.LabelTemp03.AutoSize = True
        Me.LabelTemp03.Location = New System.Drawing.Point(785, 378)
        Me.LabelTemp03.Name = "LabelTemp03"
        Me.LabelTemp03.Size = New System.Drawing.Size(15, 13)
        Me.LabelTemp03.TabIndex = 41
        Me.LabelTemp03.Text = "%"
        '
        'LabelMethod
        '
        Me.LabelMethod.AutoSize = True
        Me.LabelMethod.Location = New System.Drawing.Point(438, 39)
        Me.LabelMethod.Name = "LabelMethod"
        Me.LabelMethod.Size = New System.Drawing.Size(46, 13)
        Me.LabelMethod.TabIndex = 1
        Me.LabelMethod.Text = "Method:"
        '
        'ComboBoxMethod
        '
        Me.ComboBoxMethod.FormattingEnabled = True
        Me.ComboBoxMethod.Items.AddRange(New Object() {"Slice", "ArcTan", "ArcTan & Slice"})
        Me.ComboBoxMethod.Location = New System.Drawing.Point(489, 36)
        Me.ComboBoxMethod.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxMethod.Name = "ComboBoxMethod"
        Me.ComboBoxMethod.Size = New System.Drawing.Size(115, 21)
        Me.ComboBoxMethod.TabIndex = 2
        '
        'LabelArcTan
        '
        Me.LabelArcTan.AutoSize = True
        Me.LabelArcTan.Location = New System.Drawing.Point(451, 101)
        Me.LabelArcTan.Name = "LabelArcTan"
        Me.LabelArcTan.Size = New System.Drawing.Size(83, 13)
        Me.LabelArcTan.TabIndex = 12
        Me.LabelArcTan.Text = "ArcTan Settings"
        '
        'LabelSlice
        '
        Me.LabelSlice.AutoSize = True
        Me.LabelSlice.Location = New System.Drawing.Point(451, 403)
        Me.LabelSlice.Name = "LabelSlice"
        Me.LabelSlice.Size = New System.Drawing.Size(71, 13)
        Me.LabelSlice.TabIndex = 42
        Me.LabelSlice.Text = "Slice Settings"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(439, 409)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(400, 4)
        Me.TextBox1.TabIndex = 43
        Me.TextBox1.TabStop = False
        '
        'TextBoxStage1
        '
        Me.TextBoxStage1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxStage1.Location = New System.Drawing.Point(754, 428)
        Me.TextBoxStage1.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxStage1.Name = "TextBoxStage1"
        Me.TextBoxStage1.ReadOnly = True
        Me.TextBoxStage1.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxStage1.TabIndex = 46
        Me.TextBoxStage1.TabStop = False
        Me.TextBoxStage1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelTemp04
        '
        Me.LabelTemp04.AutoSize = True
        Me.LabelTemp04.Location = New System.Drawing.Point(785, 428)
        Me.LabelTemp04.Name = "LabelTemp04"
        Me.LabelTemp04.Size = New System.Drawing.Size(15, 13)
        Me.LabelTemp04.TabIndex = 47
        Me.LabelTemp04.Text = "%"
        '
        'LabelTemp05
        '
        Me.LabelTemp05.AutoSize = True
        Me.LabelTemp05.Location = New System.Drawing.Point(785, 453)
        Me.LabelTemp05.Name = "LabelTemp05"
        Me.LabelTemp05.Size = New System.Drawing.Size(15, 13)
        Me.LabelTemp05.TabIndex = 51
        Me.LabelTemp05.Text = "%"
        '
        'TextBoxStage2
        '
        Me.TextBoxStage2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxStage2.Location = New System.Drawing.Point(754, 453)
        Me.TextBoxStage2.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxStage2.Name = "TextBoxStage2"
        Me.TextBoxStage2.ReadOnly = True
        Me.TextBoxStage2.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxStage2.TabIndex = 50
        Me.TextBoxStage2.TabStop = False
        Me.TextBoxStage2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBoxWrapRears
        '
        Me.CheckBoxWrapRears.AutoSize = True
        Me.CheckBoxWrapRears.Location = New System.Drawing.Point(461, 478)
        Me.CheckBoxWrapRears.Name = "CheckBoxWrapRears"
        Me.CheckBoxWrapRears.Size = New System.Drawing.Size(83, 17)
        Me.CheckBoxWrapRears.TabIndex = 52
        Me.CheckBoxWrapRears.Text = "Wrap Rears"
        Me.CheckBoxWrapRears.UseVisualStyleBackColor = True
        '
        'LabelTemp06
        '
        Me.LabelTemp06.AutoSize = True
        Me.LabelTemp06.Location = New System.Drawing.Point(785, 503)
        Me.LabelTemp06.Name = "LabelTemp06"
        Me.LabelTemp06.Size = New System.Drawing.Size(15, 13)
        Me.LabelTemp06.TabIndex = 56
        Me.LabelTemp06.Text = "%"
        '
        'TextBoxStage3
        '
        Me.TextBoxStage3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxStage3.Location = New System.Drawing.Point(754, 503)
        Me.TextBoxStage3.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxStage3.Name = "TextBoxStage3"
        Me.TextBoxStage3.ReadOnly = True
        Me.TextBoxStage3.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxStage3.TabIndex = 55
        Me.TextBoxStage3.TabStop = False
        Me.TextBoxStage3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxPreGain
        '
        Me.TextBoxPreGain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxPreGain.Location = New System.Drawing.Point(776, 39)
        Me.TextBoxPreGain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxPreGain.Name = "TextBoxPreGain"
        Me.TextBoxPreGain.ReadOnly = True
        Me.TextBoxPreGain.Size = New System.Drawing.Size(30, 13)
        Me.TextBoxPreGain.TabIndex = 5
        Me.TextBoxPreGain.TabStop = False
        Me.TextBoxPreGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelGain
        '
        Me.LabelGain.AutoSize = True
        Me.LabelGain.Location = New System.Drawing.Point(451, 101)
        Me.LabelGain.Name = "LabelGain"
        Me.LabelGain.Size = New System.Drawing.Size(70, 13)
        Me.LabelGain.TabIndex = 3
        Me.LabelGain.Text = "Gain Settings"
        Me.LabelGain.Visible = False
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(439, 107)
        Me.TextBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Size = New System.Drawing.Size(400, 4)
        Me.TextBox3.TabIndex = 13
        Me.TextBox3.TabStop = False
        '
        'LabelTemp07
        '
        Me.LabelTemp07.AutoSize = True
        Me.LabelTemp07.Location = New System.Drawing.Point(811, 39)
        Me.LabelTemp07.Name = "LabelTemp07"
        Me.LabelTemp07.Size = New System.Drawing.Size(20, 13)
        Me.LabelTemp07.TabIndex = 6
        Me.LabelTemp07.Text = "dB"
        '
        'ButtonDefault
        '
        Me.ButtonDefault.AutoSize = True
        Me.ButtonDefault.Location = New System.Drawing.Point(499, 566)
        Me.ButtonDefault.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonDefault.Name = "ButtonDefault"
        Me.ButtonDefault.Size = New System.Drawing.Size(51, 23)
        Me.ButtonDefault.TabIndex = 57
        Me.ButtonDefault.Text = "Default"
        Me.ButtonDefault.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        Me.ButtonSave.AutoSize = True
        Me.ButtonSave.Location = New System.Drawing.Point(682, 566)
        Me.ButtonSave.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(49, 23)
        Me.ButtonSave.TabIndex = 59
        Me.ButtonSave.Text = "Save"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AutoSize = True
        Me.ButtonCancel.Location = New System.Drawing.Point(789, 566)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(50, 23)
        Me.ButtonCancel.TabIndex = 61
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonReturn
        '
        Me.ButtonReturn.AutoSize = True
        Me.ButtonReturn.Location = New System.Drawing.Point(735, 566)
        Me.ButtonReturn.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonReturn.Name = "ButtonReturn"
        Me.ButtonReturn.Size = New System.Drawing.Size(50, 23)
        Me.ButtonReturn.TabIndex = 60
        Me.ButtonReturn.Text = "Return"
        Me.ButtonReturn.UseVisualStyleBackColor = True
        '
        'TextBoxLabPregain
        '
        Me.TextBoxLabPregain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabPregain.Location = New System.Drawing.Point(610, 39)
        Me.TextBoxLabPregain.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabPregain.Name = "TextBoxLabPregain"
        Me.TextBoxLabPregain.ReadOnly = True
        Me.TextBoxLabPregain.Size = New System.Drawing.Size(59, 13)
        Me.TextBoxLabPregain.TabIndex = 158
        Me.TextBoxLabPregain.TabStop = False
        Me.TextBoxLabPregain.Text = "Pregain:"
        Me.TextBoxLabPregain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabImageWidth
        '
        Me.TextBoxLabImageWidth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabImageWidth.Location = New System.Drawing.Point(439, 173)
        Me.TextBoxLabImageWidth.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabImageWidth.Name = "TextBoxLabImageWidth"
        Me.TextBoxLabImageWidth.ReadOnly = True
        Me.TextBoxLabImageWidth.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabImageWidth.TabIndex = 20
        Me.TextBoxLabImageWidth.TabStop = False
        Me.TextBoxLabImageWidth.Text = "Image Width:"
        Me.TextBoxLabImageWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabCenterWidth
        '
        Me.TextBoxLabCenterWidth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabCenterWidth.Location = New System.Drawing.Point(439, 198)
        Me.TextBoxLabCenterWidth.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabCenterWidth.Name = "TextBoxLabCenterWidth"
        Me.TextBoxLabCenterWidth.ReadOnly = True
        Me.TextBoxLabCenterWidth.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabCenterWidth.TabIndex = 22
        Me.TextBoxLabCenterWidth.TabStop = False
        Me.TextBoxLabCenterWidth.Text = "Center Width:"
        Me.TextBoxLabCenterWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabFrontWidth
        '
        Me.TextBoxLabFrontWidth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabFrontWidth.Location = New System.Drawing.Point(439, 223)
        Me.TextBoxLabFrontWidth.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabFrontWidth.Name = "TextBoxLabFrontWidth"
        Me.TextBoxLabFrontWidth.ReadOnly = True
        Me.TextBoxLabFrontWidth.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabFrontWidth.TabIndex = 24
        Me.TextBoxLabFrontWidth.TabStop = False
        Me.TextBoxLabFrontWidth.Text = "Front Width:"
        Me.TextBoxLabFrontWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabLSBlend
        '
        Me.TextBoxLabLSBlend.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabLSBlend.Location = New System.Drawing.Point(439, 353)
        Me.TextBoxLabLSBlend.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabLSBlend.Name = "TextBoxLabLSBlend"
        Me.TextBoxLabLSBlend.ReadOnly = True
        Me.TextBoxLabLSBlend.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabLSBlend.TabIndex = 34
        Me.TextBoxLabLSBlend.TabStop = False
        Me.TextBoxLabLSBlend.Text = "LS Blend:"
        Me.TextBoxLabLSBlend.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabRSBlend
        '
        Me.TextBoxLabRSBlend.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabRSBlend.Location = New System.Drawing.Point(439, 378)
        Me.TextBoxLabRSBlend.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabRSBlend.Name = "TextBoxLabRSBlend"
        Me.TextBoxLabRSBlend.ReadOnly = True
        Me.TextBoxLabRSBlend.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabRSBlend.TabIndex = 38
        Me.TextBoxLabRSBlend.TabStop = False
        Me.TextBoxLabRSBlend.Text = "RS Blend:"
        Me.TextBoxLabRSBlend.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabStage1
        '
        Me.TextBoxLabStage1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabStage1.Location = New System.Drawing.Point(439, 428)
        Me.TextBoxLabStage1.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabStage1.Name = "TextBoxLabStage1"
        Me.TextBoxLabStage1.ReadOnly = True
        Me.TextBoxLabStage1.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabStage1.TabIndex = 44
        Me.TextBoxLabStage1.TabStop = False
        Me.TextBoxLabStage1.Text = "Stage 1 Humidity:"
        Me.TextBoxLabStage1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabStage2
        '
        Me.TextBoxLabStage2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabStage2.Location = New System.Drawing.Point(439, 453)
        Me.TextBoxLabStage2.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabStage2.Name = "TextBoxLabStage2"
        Me.TextBoxLabStage2.ReadOnly = True
        Me.TextBoxLabStage2.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabStage2.TabIndex = 48
        Me.TextBoxLabStage2.TabStop = False
        Me.TextBoxLabStage2.Text = "Stage 2 Humidity:"
        Me.TextBoxLabStage2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabStage3
        '
        Me.TextBoxLabStage3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabStage3.Location = New System.Drawing.Point(439, 503)
        Me.TextBoxLabStage3.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabStage3.Name = "TextBoxLabStage3"
        Me.TextBoxLabStage3.ReadOnly = True
        Me.TextBoxLabStage3.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabStage3.TabIndex = 53
        Me.TextBoxLabStage3.TabStop = False
        Me.TextBoxLabStage3.Text = "Stage 3 Humidity:"
        Me.TextBoxLabStage3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBoxUseZag
        '
        Me.CheckBoxUseZag.AutoSize = True
        Me.CheckBoxUseZag.Location = New System.Drawing.Point(11, 402)
        Me.CheckBoxUseZag.Name = "CheckBoxUseZag"
        Me.CheckBoxUseZag.Size = New System.Drawing.Size(148, 17)
        Me.CheckBoxUseZag.TabIndex = 70
        Me.CheckBoxUseZag.Text = "Use Automatic Gain (Zag)"
        Me.CheckBoxUseZag.UseVisualStyleBackColor = True
        '
        'TextBoxLabRearWidth
        '
        Me.TextBoxLabRearWidth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabRearWidth.Location = New System.Drawing.Point(439, 249)
        Me.TextBoxLabRearWidth.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabRearWidth.Name = "TextBoxLabRearWidth"
        Me.TextBoxLabRearWidth.ReadOnly = True
        Me.TextBoxLabRearWidth.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabRearWidth.TabIndex = 181
        Me.TextBoxLabRearWidth.TabStop = False
        Me.TextBoxLabRearWidth.Text = "Rear Width:"
        Me.TextBoxLabRearWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxRearWidth
        '
        Me.TextBoxRearWidth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxRearWidth.Location = New System.Drawing.Point(704, 249)
        Me.TextBoxRearWidth.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxRearWidth.Name = "TextBoxRearWidth"
        Me.TextBoxRearWidth.ReadOnly = True
        Me.TextBoxRearWidth.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxRearWidth.TabIndex = 182
        Me.TextBoxRearWidth.TabStop = False
        Me.TextBoxRearWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PictureBoxRearWidth
        '
        Me.PictureBoxRearWidth.Location = New System.Drawing.Point(549, 251)
        Me.PictureBoxRearWidth.Name = "PictureBoxRearWidth"
        Me.PictureBoxRearWidth.Size = New System.Drawing.Size(200, 11)
        Me.PictureBoxRearWidth.TabIndex = 183
        Me.PictureBoxRearWidth.TabStop = False
        '
        'CheckBoxMuteLFE
        '
        Me.CheckBoxMuteLFE.AutoSize = True
        Me.CheckBoxMuteLFE.Location = New System.Drawing.Point(11, 379)
        Me.CheckBoxMuteLFE.Name = "CheckBoxMuteLFE"
        Me.CheckBoxMuteLFE.Size = New System.Drawing.Size(72, 17)
        Me.CheckBoxMuteLFE.TabIndex = 67
        Me.CheckBoxMuteLFE.Text = "Mute LFE"
        Me.CheckBoxMuteLFE.UseVisualStyleBackColor = True
        '
        'ButtonGainSettings
        '
        Me.ButtonGainSettings.AutoSize = True
        Me.ButtonGainSettings.Location = New System.Drawing.Point(88, 375)
        Me.ButtonGainSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonGainSettings.Name = "ButtonGainSettings"
        Me.ButtonGainSettings.Size = New System.Drawing.Size(129, 23)
        Me.ButtonGainSettings.TabIndex = 68
        Me.ButtonGainSettings.Text = "Additional Gain Settings"
        Me.ButtonGainSettings.UseVisualStyleBackColor = True
        '
        'TextBoxLabAdditGainSettings
        '
        Me.TextBoxLabAdditGainSettings.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabAdditGainSettings.Location = New System.Drawing.Point(227, 380)
        Me.TextBoxLabAdditGainSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabAdditGainSettings.Name = "TextBoxLabAdditGainSettings"
        Me.TextBoxLabAdditGainSettings.ReadOnly = True
        Me.TextBoxLabAdditGainSettings.Size = New System.Drawing.Size(41, 13)
        Me.TextBoxLabAdditGainSettings.TabIndex = 69
        Me.TextBoxLabAdditGainSettings.TabStop = False
        Me.TextBoxLabAdditGainSettings.Text = "Not Set"
        '
        'PictureBoxDonate
        '
        Me.PictureBoxDonate.Location = New System.Drawing.Point(318, 564)
        Me.PictureBoxDonate.Name = "PictureBoxDonate"
        Me.PictureBoxDonate.Size = New System.Drawing.Size(113, 25)
        Me.PictureBoxDonate.TabIndex = 205
        Me.PictureBoxDonate.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(854, 24)
        Me.MenuStrip1.TabIndex = 207
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenSpecWebIniToolStripMenuItem, Me.OpenMainFileToolStripMenuItem, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenSpecWebIniToolStripMenuItem
        '
        Me.OpenSpecWebIniToolStripMenuItem.Name = "OpenSpecWebIniToolStripMenuItem"
        Me.OpenSpecWebIniToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.OpenSpecWebIniToolStripMenuItem.Text = "Load SpecWeb Ini..."
        '
        'OpenMainFileToolStripMenuItem
        '
        Me.OpenMainFileToolStripMenuItem.Name = "OpenMainFileToolStripMenuItem"
        Me.OpenMainFileToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.OpenMainFileToolStripMenuItem.Text = "Load Default SpecWeb Ini"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save As..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(206, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'CheckBoxKeepResult
        '
        Me.CheckBoxKeepResult.AutoSize = True
        Me.CheckBoxKeepResult.Location = New System.Drawing.Point(11, 486)
        Me.CheckBoxKeepResult.Name = "CheckBoxKeepResult"
        Me.CheckBoxKeepResult.Size = New System.Drawing.Size(254, 17)
        Me.CheckBoxKeepResult.TabIndex = 75
        Me.CheckBoxKeepResult.Text = "Keep multi-channel result file (*.SpecWeb.mch.*)"
        Me.CheckBoxKeepResult.UseVisualStyleBackColor = True
        '
        'CheckBoxIniPerFile
        '
        Me.CheckBoxIniPerFile.AutoSize = True
        Me.CheckBoxIniPerFile.Location = New System.Drawing.Point(11, 532)
        Me.CheckBoxIniPerFile.Name = "CheckBoxIniPerFile"
        Me.CheckBoxIniPerFile.Size = New System.Drawing.Size(339, 17)
        Me.CheckBoxIniPerFile.TabIndex = 78
        Me.CheckBoxIniPerFile.Text = "Store separate SpecWeb Ini file (*.ini) for each SpecWeb result file"
        Me.CheckBoxIniPerFile.UseVisualStyleBackColor = True
        '
        'CheckBoxVersioning
        '
        Me.CheckBoxVersioning.AutoSize = True
        Me.CheckBoxVersioning.Location = New System.Drawing.Point(277, 486)
        Me.CheckBoxVersioning.Name = "CheckBoxVersioning"
        Me.CheckBoxVersioning.Size = New System.Drawing.Size(75, 17)
        Me.CheckBoxVersioning.TabIndex = 76
        Me.CheckBoxVersioning.Text = "Versioning"
        Me.CheckBoxVersioning.UseVisualStyleBackColor = True
        '
        'CheckBoxAskIniOverwrite
        '
        Me.CheckBoxAskIniOverwrite.AutoSize = True
        Me.CheckBoxAskIniOverwrite.Location = New System.Drawing.Point(11, 554)
        Me.CheckBoxAskIniOverwrite.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxAskIniOverwrite.Name = "CheckBoxAskIniOverwrite"
        Me.CheckBoxAskIniOverwrite.Size = New System.Drawing.Size(185, 17)
        Me.CheckBoxAskIniOverwrite.TabIndex = 79
        Me.CheckBoxAskIniOverwrite.Text = "Ask To Overwrite Existing Ini Files"
        Me.CheckBoxAskIniOverwrite.UseVisualStyleBackColor = True
        '
        'ComboBoxPanMode
        '
        Me.ComboBoxPanMode.FormattingEnabled = True
        Me.ComboBoxPanMode.Items.AddRange(New Object() {"Constant Power Panning", "Constant Amplitude Panning"})
        Me.ComboBoxPanMode.Location = New System.Drawing.Point(549, 271)
        Me.ComboBoxPanMode.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxPanMode.Name = "ComboBoxPanMode"
        Me.ComboBoxPanMode.Size = New System.Drawing.Size(208, 21)
        Me.ComboBoxPanMode.TabIndex = 27
        '
        'TextBoxLabAdjSpeaker
        '
        Me.TextBoxLabAdjSpeaker.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabAdjSpeaker.Location = New System.Drawing.Point(439, 328)
        Me.TextBoxLabAdjSpeaker.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabAdjSpeaker.Name = "TextBoxLabAdjSpeaker"
        Me.TextBoxLabAdjSpeaker.ReadOnly = True
        Me.TextBoxLabAdjSpeaker.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabAdjSpeaker.TabIndex = 30
        Me.TextBoxLabAdjSpeaker.TabStop = False
        Me.TextBoxLabAdjSpeaker.Text = "Adjacent Speaker:"
        Me.TextBoxLabAdjSpeaker.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabPanMode
        '
        Me.TextBoxLabPanMode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabPanMode.Location = New System.Drawing.Point(439, 274)
        Me.TextBoxLabPanMode.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabPanMode.Name = "TextBoxLabPanMode"
        Me.TextBoxLabPanMode.ReadOnly = True
        Me.TextBoxLabPanMode.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabPanMode.TabIndex = 26
        Me.TextBoxLabPanMode.TabStop = False
        Me.TextBoxLabPanMode.Text = "Pan Mode:"
        Me.TextBoxLabPanMode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLabArcTanMode
        '
        Me.TextBoxLabArcTanMode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabArcTanMode.Location = New System.Drawing.Point(439, 302)
        Me.TextBoxLabArcTanMode.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabArcTanMode.Name = "TextBoxLabArcTanMode"
        Me.TextBoxLabArcTanMode.ReadOnly = True
        Me.TextBoxLabArcTanMode.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabArcTanMode.TabIndex = 28
        Me.TextBoxLabArcTanMode.TabStop = False
        Me.TextBoxLabArcTanMode.Text = "ArcTan Mode:"
        Me.TextBoxLabArcTanMode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ButtonSpeakerSettings
        '
        Me.ButtonSpeakerSettings.AutoSize = True
        Me.ButtonSpeakerSettings.Location = New System.Drawing.Point(549, 119)
        Me.ButtonSpeakerSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonSpeakerSettings.Name = "ButtonSpeakerSettings"
        Me.ButtonSpeakerSettings.Size = New System.Drawing.Size(129, 23)
        Me.ButtonSpeakerSettings.TabIndex = 14
        Me.ButtonSpeakerSettings.Text = "Speaker Angle Settings"
        Me.ButtonSpeakerSettings.UseVisualStyleBackColor = True
        '
        'TextBoxLabSpeakerSettings
        '
        Me.TextBoxLabSpeakerSettings.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabSpeakerSettings.Location = New System.Drawing.Point(688, 124)
        Me.TextBoxLabSpeakerSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabSpeakerSettings.Name = "TextBoxLabSpeakerSettings"
        Me.TextBoxLabSpeakerSettings.ReadOnly = True
        Me.TextBoxLabSpeakerSettings.Size = New System.Drawing.Size(41, 13)
        Me.TextBoxLabSpeakerSettings.TabIndex = 15
        Me.TextBoxLabSpeakerSettings.TabStop = False
        Me.TextBoxLabSpeakerSettings.Text = "ITU 5.1"
        '
        'ButtonPlay
        '
        Me.ButtonPlay.AutoSize = True
        Me.ButtonPlay.Location = New System.Drawing.Point(11, 34)
        Me.ButtonPlay.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonPlay.Name = "ButtonPlay"
        Me.ButtonPlay.Size = New System.Drawing.Size(65, 23)
        Me.ButtonPlay.TabIndex = 62
        Me.ButtonPlay.Text = "Play Song"
        Me.ButtonPlay.UseVisualStyleBackColor = True
        '
        'ButtonZagGainSettings
        '
        Me.ButtonZagGainSettings.AutoSize = True
        Me.ButtonZagGainSettings.Location = New System.Drawing.Point(28, 444)
        Me.ButtonZagGainSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonZagGainSettings.Name = "ButtonZagGainSettings"
        Me.ButtonZagGainSettings.Size = New System.Drawing.Size(152, 23)
        Me.ButtonZagGainSettings.TabIndex = 72
        Me.ButtonZagGainSettings.Text = "Zag Automatic Gain Settings"
        Me.ButtonZagGainSettings.UseVisualStyleBackColor = True
        '
        'TextBoxLabZagGainSettings
        '
        Me.TextBoxLabZagGainSettings.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabZagGainSettings.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBoxLabZagGainSettings.Location = New System.Drawing.Point(189, 444)
        Me.TextBoxLabZagGainSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabZagGainSettings.Multiline = True
        Me.TextBoxLabZagGainSettings.Name = "TextBoxLabZagGainSettings"
        Me.TextBoxLabZagGainSettings.ReadOnly = True
        Me.TextBoxLabZagGainSettings.Size = New System.Drawing.Size(242, 36)
        Me.TextBoxLabZagGainSettings.TabIndex = 73
        Me.TextBoxLabZagGainSettings.TabStop = False
        '
        'TextBoxLabRotation
        '
        Me.TextBoxLabRotation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabRotation.Location = New System.Drawing.Point(439, 148)
        Me.TextBoxLabRotation.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabRotation.Name = "TextBoxLabRotation"
        Me.TextBoxLabRotation.ReadOnly = True
        Me.TextBoxLabRotation.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabRotation.TabIndex = 16
        Me.TextBoxLabRotation.TabStop = False
        Me.TextBoxLabRotation.Text = "Rotation:"
        Me.TextBoxLabRotation.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxRotation
        '
        Me.TextBoxRotation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxRotation.Location = New System.Drawing.Point(754, 148)
        Me.TextBoxRotation.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxRotation.Name = "TextBoxRotation"
        Me.TextBoxRotation.ReadOnly = True
        Me.TextBoxRotation.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxRotation.TabIndex = 18
        Me.TextBoxRotation.TabStop = False
        Me.TextBoxRotation.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelTemp08
        '
        Me.LabelTemp08.AutoSize = True
        Me.LabelTemp08.Location = New System.Drawing.Point(785, 148)
        Me.LabelTemp08.Name = "LabelTemp08"
        Me.LabelTemp08.Size = New System.Drawing.Size(11, 13)
        Me.LabelTemp08.TabIndex = 19
        Me.LabelTemp08.Text = "°"
        '
        'AudioList
        '
        Me.AudioList.HideSelection = False
        Me.AudioList.ImageIndex = 0
        Me.AudioList.ImageList = Me.ImageList2
        Me.AudioList.Location = New System.Drawing.Point(11, 61)
        Me.AudioList.Margin = New System.Windows.Forms.Padding(2)
        Me.AudioList.Name = "AudioList"
        Me.AudioList.SelectedImageIndex = 0
        Me.AudioList.Size = New System.Drawing.Size(420, 310)
        Me.AudioList.TabIndex = 66
        Me.AudioList.TabStop = False
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "music-beam.png")
        Me.ImageList2.Images.SetKeyName(1, "specwebini.png")
        '
        'ButtonStopPlaying
        '
        Me.ButtonStopPlaying.AutoSize = True
        Me.ButtonStopPlaying.Location = New System.Drawing.Point(355, 34)
        Me.ButtonStopPlaying.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonStopPlaying.Name = "ButtonStopPlaying"
        Me.ButtonStopPlaying.Size = New System.Drawing.Size(76, 23)
        Me.ButtonStopPlaying.TabIndex = 65
        Me.ButtonStopPlaying.Text = "Stop Playing"
        Me.ButtonStopPlaying.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(11, 477)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(420, 4)
        Me.TextBox2.TabIndex = 74
        Me.TextBox2.TabStop = False
        '
        'ButtonSaveDefault
        '
        Me.ButtonSaveDefault.AutoSize = True
        Me.ButtonSaveDefault.Location = New System.Drawing.Point(569, 566)
        Me.ButtonSaveDefault.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonSaveDefault.Name = "ButtonSaveDefault"
        Me.ButtonSaveDefault.Size = New System.Drawing.Size(94, 23)
        Me.ButtonSaveDefault.TabIndex = 58
        Me.ButtonSaveDefault.Text = "Save As Default"
        Me.ButtonSaveDefault.UseVisualStyleBackColor = True
        '
        'ComboBoxOutputDevice
        '
        Me.ComboBoxOutputDevice.FormattingEnabled = True
        Me.ComboBoxOutputDevice.Items.AddRange(New Object() {"-1: default device", "0: No sound", "1: Speakers (2- USB2.0 High-Speed True HD Audio)", "2: Speakers (VB-Audio VoiceMeeter VAIO)", "3: Speakers (VB-Audio Hi-Fi Cable)", "4: Speakers / Headphones (Realtek High Definition Audio)", "5: SPDIF Out (2- USB2.0 High-Speed True HD Audio)", "6: Headphone (Realtek High Definition Audio)", "7: Speakers (XSplit Stream Audio Renderer)", "8: Speakers (VB-Audio Cable A)", "9: SAMSUNG (Intel(R) Display Audio)", "100: ASIO ASIO Allen and Heath Firewire", "101: ASIO ASIO Driver for C-Media USB Audio", "102: ASIO ASIO4ALL v2", "103: ASIO JackRouter", "104: ASIO M-Audio USB ASIO", "105: ASIO ASIO Saffire", "106: ASIO Voicemeeter Virtual ASIO"})
        Me.ComboBoxOutputDevice.Location = New System.Drawing.Point(165, 36)
        Me.ComboBoxOutputDevice.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxOutputDevice.Name = "ComboBoxOutputDevice"
        Me.ComboBoxOutputDevice.Size = New System.Drawing.Size(153, 21)
        Me.ComboBoxOutputDevice.TabIndex = 64
        '
        'LabelOutputDevice
        '
        Me.LabelOutputDevice.AutoSize = True
        Me.LabelOutputDevice.Location = New System.Drawing.Point(81, 39)
        Me.LabelOutputDevice.Name = "LabelOutputDevice"
        Me.LabelOutputDevice.Size = New System.Drawing.Size(79, 13)
        Me.LabelOutputDevice.TabIndex = 63
        Me.LabelOutputDevice.Text = "Output Device:"
        '
        'CheckBoxUseVST
        '
        Me.CheckBoxUseVST.AutoSize = True
        Me.CheckBoxUseVST.Location = New System.Drawing.Point(28, 422)
        Me.CheckBoxUseVST.Name = "CheckBoxUseVST"
        Me.CheckBoxUseVST.Size = New System.Drawing.Size(233, 17)
        Me.CheckBoxUseVST.TabIndex = 71
        Me.CheckBoxUseVST.Text = "Use 5.1 Master Limiter (Zag Pre-Processing)"
        Me.CheckBoxUseVST.UseVisualStyleBackColor = True
        '
        'TextBoxLabCrossfade
        '
        Me.TextBoxLabCrossfade.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxLabCrossfade.Location = New System.Drawing.Point(439, 74)
        Me.TextBoxLabCrossfade.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLabCrossfade.Name = "TextBoxLabCrossfade"
        Me.TextBoxLabCrossfade.ReadOnly = True
        Me.TextBoxLabCrossfade.Size = New System.Drawing.Size(105, 13)
        Me.TextBoxLabCrossfade.TabIndex = 7
        Me.TextBoxLabCrossfade.TabStop = False
        Me.TextBoxLabCrossfade.Text = "Ambiance Extraction:"
        Me.TextBoxLabCrossfade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelTemp09
        '
        Me.LabelTemp09.AutoSize = True
        Me.LabelTemp09.Location = New System.Drawing.Point(682, 74)
        Me.LabelTemp09.Name = "LabelTemp09"
        Me.LabelTemp09.Size = New System.Drawing.Size(15, 13)
        Me.LabelTemp09.TabIndex = 10
        Me.LabelTemp09.Text = "%"
        '
        'TextBoxCrossfade
        '
        Me.TextBoxCrossfade.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxCrossfade.Location = New System.Drawing.Point(651, 74)
        Me.TextBoxCrossfade.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxCrossfade.Name = "TextBoxCrossfade"
        Me.TextBoxCrossfade.ReadOnly = True
        Me.TextBoxCrossfade.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxCrossfade.TabIndex = 9
        Me.TextBoxCrossfade.TabStop = False
        Me.TextBoxCrossfade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ComboBoxAmbientmode
        '
        Me.ComboBoxAmbientmode.FormattingEnabled = True
        Me.ComboBoxAmbientmode.Items.AddRange(New Object() {"Crossfade", "Add"})
        Me.ComboBoxAmbientmode.Location = New System.Drawing.Point(708, 71)
        Me.ComboBoxAmbientmode.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxAmbientmode.Name = "ComboBoxAmbientmode"
        Me.ComboBoxAmbientmode.Size = New System.Drawing.Size(88, 21)
        Me.ComboBoxAmbientmode.TabIndex = 11
        '
        'CheckBoxKeepAll
        '
        Me.CheckBoxKeepAll.AutoSize = True
        Me.CheckBoxKeepAll.Location = New System.Drawing.Point(11, 509)
        Me.CheckBoxKeepAll.Name = "CheckBoxKeepAll"
        Me.CheckBoxKeepAll.Size = New System.Drawing.Size(248, 17)
        Me.CheckBoxKeepAll.TabIndex = 77
        Me.CheckBoxKeepAll.Text = "Keep all intermediary files created by SpecWeb"
        Me.CheckBoxKeepAll.UseVisualStyleBackColor = True
        '
        'TrackBarStage3
        '
        Me.TrackBarStage3.Location = New System.Drawing.Point(549, 503)
        Me.TrackBarStage3.Maximum = 100
        Me.TrackBarStage3.Name = "TrackBarStage3"
        Me.TrackBarStage3.Size = New System.Drawing.Size(200, 45)
        Me.TrackBarStage3.TabIndex = 54
        Me.TrackBarStage3.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackBarStage2
        '
        Me.TrackBarStage2.Location = New System.Drawing.Point(549, 453)
        Me.TrackBarStage2.Maximum = 100
        Me.TrackBarStage2.Name = "TrackBarStage2"
        Me.TrackBarStage2.Size = New System.Drawing.Size(200, 45)
        Me.TrackBarStage2.TabIndex = 49
        Me.TrackBarStage2.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackBarStage1
        '
        Me.TrackBarStage1.Location = New System.Drawing.Point(549, 428)
        Me.TrackBarStage1.Maximum = 100
        Me.TrackBarStage1.Name = "TrackBarStage1"
        Me.TrackBarStage1.Size = New System.Drawing.Size(200, 45)
        Me.TrackBarStage1.TabIndex = 45
        Me.TrackBarStage1.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackBarRSBlend
        '
        Me.TrackBarRSBlend.Location = New System.Drawing.Point(549, 378)
        Me.TrackBarRSBlend.Maximum = 100
        Me.TrackBarRSBlend.Name = "TrackBarRSBlend"
        Me.TrackBarRSBlend.Size = New System.Drawing.Size(200, 45)
        Me.TrackBarRSBlend.TabIndex = 39
        Me.TrackBarRSBlend.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackBarLSBlend
        '
        Me.TrackBarLSBlend.Location = New System.Drawing.Point(549, 353)
        Me.TrackBarLSBlend.Maximum = 100
        Me.TrackBarLSBlend.Name = "TrackBarLSBlend"
        Me.TrackBarLSBlend.Size = New System.Drawing.Size(200, 45)
        Me.TrackBarLSBlend.TabIndex = 35
        Me.TrackBarLSBlend.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackBarAdjSpeaker
        '
        Me.TrackBarAdjSpeaker.Location = New System.Drawing.Point(549, 328)
        Me.TrackBarAdjSpeaker.Maximum = 100
        Me.TrackBarAdjSpeaker.Name = "TrackBarAdjSpeaker"
        Me.TrackBarAdjSpeaker.Size = New System.Drawing.Size(200, 45)
        Me.TrackBarAdjSpeaker.TabIndex = 31
        Me.TrackBarAdjSpeaker.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackBarFrontWidth
        '
        Me.TrackBarFrontWidth.Location = New System.Drawing.Point(549, 223)
        Me.TrackBarFrontWidth.Maximum = 120
        Me.TrackBarFrontWidth.Name = "TrackBarFrontWidth"
        Me.TrackBarFrontWidth.Size = New System.Drawing.Size(200, 45)
        Me.TrackBarFrontWidth.TabIndex = 25
        Me.TrackBarFrontWidth.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackBarCenterWidth
        '
        Me.TrackBarCenterWidth.Location = New System.Drawing.Point(549, 198)
        Me.TrackBarCenterWidth.Maximum = 119
        Me.TrackBarCenterWidth.Name = "TrackBarCenterWidth"
        Me.TrackBarCenterWidth.Size = New System.Drawing.Size(200, 45)
        Me.TrackBarCenterWidth.TabIndex = 23
        Me.TrackBarCenterWidth.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackBarPreGain
        '
        Me.TrackBarPreGain.Location = New System.Drawing.Point(674, 39)
        Me.TrackBarPreGain.Maximum = 150
        Me.TrackBarPreGain.Minimum = -150
        Me.TrackBarPreGain.Name = "TrackBarPreGain"
        Me.TrackBarPreGain.Size = New System.Drawing.Size(97, 45)
        Me.TrackBarPreGain.TabIndex = 4
        Me.TrackBarPreGain.Tag = ""
        Me.TrackBarPreGain.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackBarImageWidth
        '
        Me.TrackBarImageWidth.Location = New System.Drawing.Point(549, 173)
        Me.TrackBarImageWidth.Maximum = 360
        Me.TrackBarImageWidth.Name = "TrackBarImageWidth"
        Me.TrackBarImageWidth.Size = New System.Drawing.Size(200, 45)
        Me.TrackBarImageWidth.TabIndex = 21
        Me.TrackBarImageWidth.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackBarRotation
        '
        Me.TrackBarRotation.Location = New System.Drawing.Point(549, 148)
        Me.TrackBarRotation.Maximum = 180
        Me.TrackBarRotation.Minimum = -180
        Me.TrackBarRotation.Name = "TrackBarRotation"
        Me.TrackBarRotation.Size = New System.Drawing.Size(200, 45)
        Me.TrackBarRotation.TabIndex = 17
        Me.TrackBarRotation.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackBarCrossfade
        '
        Me.TrackBarCrossfade.Location = New System.Drawing.Point(549, 74)
        Me.TrackBarCrossfade.Maximum = 100
        Me.TrackBarCrossfade.Name = "TrackBarCrossfade"
        Me.TrackBarCrossfade.Size = New System.Drawing.Size(97, 45)
        Me.TrackBarCrossfade.TabIndex = 8
        Me.TrackBarCrossfade.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'SpecWebSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(854, 602)
        Me.Controls.Add(Me.CheckBoxKeepAll)
        Me.Controls.Add(Me.ComboBoxAmbientmode)
        Me.Controls.Add(Me.TextBoxLabCrossfade)
        Me.Controls.Add(Me.LabelTemp09)
        Me.Controls.Add(Me.TextBoxCrossfade)
        Me.Controls.Add(Me.CheckBoxUseVST)
        Me.Controls.Add(Me.LabelOutputDevice)
        Me.Controls.Add(Me.ComboBoxOutputDevice)
        Me.Controls.Add(Me.ButtonSaveDefault)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.ButtonStopPlaying)
        Me.Controls.Add(Me.AudioList)
        Me.Controls.Add(Me.LabelTemp08)
        Me.Controls.Add(Me.TextBoxRotation)
        Me.Controls.Add(Me.TextBoxLabRotation)
        Me.Controls.Add(Me.TextBoxLabZagGainSettings)
        Me.Controls.Add(Me.ButtonZagGainSettings)
        Me.Controls.Add(Me.ButtonPlay)
        Me.Controls.Add(Me.TextBoxLabSpeakerSettings)
        Me.Controls.Add(Me.ButtonSpeakerSettings)
        Me.Controls.Add(Me.TextBoxLabArcTanMode)
        Me.Controls.Add(Me.TextBoxLabPanMode)
        Me.Controls.Add(Me.TextBoxLabAdjSpeaker)
        Me.Controls.Add(Me.ComboBoxPanMode)
        Me.Controls.Add(Me.CheckBoxAskIniOverwrite)
        Me.Controls.Add(Me.CheckBoxVersioning)
        Me.Controls.Add(Me.CheckBoxIniPerFile)
        Me.Controls.Add(Me.CheckBoxKeepResult)
        Me.Controls.Add(Me.PictureBoxDonate)
        Me.Controls.Add(Me.TextBoxLabAdditGainSettings)
        Me.Controls.Add(Me.ButtonGainSettings)
        Me.Controls.Add(Me.CheckBoxMuteLFE)
        Me.Controls.Add(Me.PictureBoxRearWidth)
        Me.Controls.Add(Me.TextBoxRearWidth)
        Me.Controls.Add(Me.TextBoxLabRearWidth)
        Me.Controls.Add(Me.ButtonReturn)
        Me.Controls.Add(Me.ButtonDefault)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.CheckBoxUseZag)
        Me.Controls.Add(Me.TextBoxLabStage3)
        Me.Controls.Add(Me.TextBoxLabStage2)
        Me.Controls.Add(Me.TextBoxLabStage1)
        Me.Controls.Add(Me.TextBoxLabRSBlend)
        Me.Controls.Add(Me.TextBoxLabLSBlend)
        Me.Controls.Add(Me.TextBoxLabFrontWidth)
        Me.Controls.Add(Me.TextBoxLabCenterWidth)
        Me.Controls.Add(Me.TextBoxLabImageWidth)
        Me.Controls.Add(Me.LabelTemp06)
        Me.Controls.Add(Me.TextBoxStage3)
        Me.Controls.Add(Me.TrackBarStage3)
        Me.Controls.Add(Me.CheckBoxWrapRears)
        Me.Controls.Add(Me.LabelTemp05)
        Me.Controls.Add(Me.TextBoxStage2)
        Me.Controls.Add(Me.TrackBarStage2)
        Me.Controls.Add(Me.LabelTemp04)
        Me.Controls.Add(Me.TextBoxStage1)
        Me.Controls.Add(Me.TrackBarStage1)
        Me.Controls.Add(Me.LabelSlice)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.LabelArcTan)
        Me.Controls.Add(Me.ComboBoxMethod)
        Me.Controls.Add(Me.LabelMethod)
        Me.Controls.Add(Me.LabelTemp03)
        Me.Controls.Add(Me.LabelTemp02)
        Me.Controls.Add(Me.TextBoxRSBlend)
        Me.Controls.Add(Me.TrackBarRSBlend)
        Me.Controls.Add(Me.TextBoxLSBlend)
        Me.Controls.Add(Me.TrackBarLSBlend)
        Me.Controls.Add(Me.LabelTemp01)
        Me.Controls.Add(Me.TextBoxAdjSpeaker)
        Me.Controls.Add(Me.TrackBarAdjSpeaker)
        Me.Controls.Add(Me.ComboBoxArcTanMode)
        Me.Controls.Add(Me.TextBoxFrontWidth)
        Me.Controls.Add(Me.TrackBarFrontWidth)
        Me.Controls.Add(Me.TextBoxCenterWidth)
        Me.Controls.Add(Me.TrackBarCenterWidth)
        Me.Controls.Add(Me.TextBoxImageWidth)
        Me.Controls.Add(Me.TextBoxLabPregain)
        Me.Controls.Add(Me.LabelTemp07)
        Me.Controls.Add(Me.TextBoxPreGain)
        Me.Controls.Add(Me.LabelGain)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.TrackBarPreGain)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.TrackBarImageWidth)
        Me.Controls.Add(Me.TrackBarRotation)
        Me.Controls.Add(Me.TrackBarCrossfade)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SpecWebSettings"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SpecWeb Settings"
        CType(Me.PictureBoxRearWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxDonate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.TrackBarStage3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarStage2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarStage1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarRSBlend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarLSBlend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarAdjSpeaker, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarFrontWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarCenterWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarPreGain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarImageWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarRotation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarCrossfade, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

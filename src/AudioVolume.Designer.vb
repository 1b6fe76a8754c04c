<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioVolume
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AudioVolume))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SelectAudio = New System.Windows.Forms.Button()
        Me.GetAudioDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonChangeVolume = New System.Windows.Forms.Button()
        Me.BckgrdWorkerEac3to = New System.ComponentModel.BackgroundWorker()
        Me.CheckBoxOverwrite = New System.Windows.Forms.CheckBox()
        Me.LabelNumToGroup = New System.Windows.Forms.Label()
        Me.DataGridViewStats = New System.Windows.Forms.DataGridView()
        Me.TypeId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Overall = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ch1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ch2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ch3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ch4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ch5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ch6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ch7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ch8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TextBoxFilename = New System.Windows.Forms.TextBox()
        Me.TextBoxSpecs = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.DataGridViewInput = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBoxNormalise = New System.Windows.Forms.CheckBox()
        Me.DataGridViewNormalise = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewResult = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonSaveResult = New System.Windows.Forms.Button()
        Me.ButtonSaveResultAs = New System.Windows.Forms.Button()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.DataGridViewMute = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.DataGridViewStats, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewNormalise, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewMute, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SelectAudio
        '
        Me.SelectAudio.AutoSize = True
        Me.SelectAudio.Location = New System.Drawing.Point(9, 9)
        Me.SelectAudio.Margin = New System.Windows.Forms.Padding(2)
        Me.SelectAudio.Name = "SelectAudio"
        Me.SelectAudio.Size = New System.Drawing.Size(97, 31)
        Me.SelectAudio.TabIndex = 1
        Me.SelectAudio.Text = "Select File"
        Me.SelectAudio.UseVisualStyleBackColor = True
        '
        'GetAudioDialog
        '
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "music-beam-noshadow.png")
        '
        'ButtonChangeVolume
        '
        Me.ButtonChangeVolume.AutoSize = True
        Me.ButtonChangeVolume.Location = New System.Drawing.Point(434, 271)
        Me.ButtonChangeVolume.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonChangeVolume.Name = "ButtonChangeVolume"
        Me.ButtonChangeVolume.Size = New System.Drawing.Size(92, 23)
        Me.ButtonChangeVolume.TabIndex = 10
        Me.ButtonChangeVolume.Text = "Change Volume"
        Me.ButtonChangeVolume.UseVisualStyleBackColor = True
        '
        'CheckBoxOverwrite
        '
        Me.CheckBoxOverwrite.AutoSize = True
        Me.CheckBoxOverwrite.Location = New System.Drawing.Point(89, 407)
        Me.CheckBoxOverwrite.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxOverwrite.Name = "CheckBoxOverwrite"
        Me.CheckBoxOverwrite.Size = New System.Drawing.Size(171, 17)
        Me.CheckBoxOverwrite.TabIndex = 14
        Me.CheckBoxOverwrite.Text = "Ask To Overwrite Existing Files"
        Me.CheckBoxOverwrite.UseVisualStyleBackColor = True
        '
        'LabelNumToGroup
        '
        Me.LabelNumToGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelNumToGroup.Location = New System.Drawing.Point(165, 331)
        Me.LabelNumToGroup.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelNumToGroup.Name = "LabelNumToGroup"
        Me.LabelNumToGroup.Size = New System.Drawing.Size(25, 18)
        Me.LabelNumToGroup.TabIndex = 30
        Me.LabelNumToGroup.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DataGridViewStats
        '
        Me.DataGridViewStats.AllowUserToAddRows = False
        Me.DataGridViewStats.AllowUserToDeleteRows = False
        Me.DataGridViewStats.AllowUserToResizeColumns = False
        Me.DataGridViewStats.AllowUserToResizeRows = False
        Me.DataGridViewStats.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridViewStats.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataGridViewStats.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridViewStats.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridViewStats.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridViewStats.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewStats.ColumnHeadersVisible = False
        Me.DataGridViewStats.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TypeId, Me.Overall, Me.Ch1, Me.Ch2, Me.Ch3, Me.Ch4, Me.Ch5, Me.Ch6, Me.Ch7, Me.Ch8})
        Me.DataGridViewStats.GridColor = System.Drawing.SystemColors.Control
        Me.DataGridViewStats.Location = New System.Drawing.Point(9, 87)
        Me.DataGridViewStats.Margin = New System.Windows.Forms.Padding(2)
        Me.DataGridViewStats.MultiSelect = False
        Me.DataGridViewStats.Name = "DataGridViewStats"
        Me.DataGridViewStats.ReadOnly = True
        Me.DataGridViewStats.RowHeadersVisible = False
        Me.DataGridViewStats.RowTemplate.Height = 24
        Me.DataGridViewStats.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewStats.ShowEditingIcon = False
        Me.DataGridViewStats.ShowRowErrors = False
        Me.DataGridViewStats.Size = New System.Drawing.Size(517, 75)
        Me.DataGridViewStats.TabIndex = 4
        '
        'TypeId
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.TypeId.DefaultCellStyle = DataGridViewCellStyle1
        Me.TypeId.FillWeight = 120.0!
        Me.TypeId.HeaderText = ""
        Me.TypeId.Name = "TypeId"
        Me.TypeId.ReadOnly = True
        '
        'Overall
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.Overall.DefaultCellStyle = DataGridViewCellStyle2
        Me.Overall.HeaderText = "Overall"
        Me.Overall.Name = "Overall"
        Me.Overall.ReadOnly = True
        '
        'Ch1
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.Ch1.DefaultCellStyle = DataGridViewCellStyle3
        Me.Ch1.HeaderText = "Ch1"
        Me.Ch1.Name = "Ch1"
        Me.Ch1.ReadOnly = True
        '
        'Ch2
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.Ch2.DefaultCellStyle = DataGridViewCellStyle4
        Me.Ch2.HeaderText = "Ch2"
        Me.Ch2.Name = "Ch2"
        Me.Ch2.ReadOnly = True
        '
        'Ch3
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.Ch3.DefaultCellStyle = DataGridViewCellStyle5
        Me.Ch3.HeaderText = "Ch3"
        Me.Ch3.Name = "Ch3"
        Me.Ch3.ReadOnly = True
        '
        'Ch4
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.Ch4.DefaultCellStyle = DataGridViewCellStyle6
        Me.Ch4.HeaderText = "Ch4"
        Me.Ch4.Name = "Ch4"
        Me.Ch4.ReadOnly = True
        '
        'Ch5
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.Ch5.DefaultCellStyle = DataGridViewCellStyle7
        Me.Ch5.HeaderText = "Ch5"
        Me.Ch5.Name = "Ch5"
        Me.Ch5.ReadOnly = True
        '
        'Ch6
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.Ch6.DefaultCellStyle = DataGridViewCellStyle8
        Me.Ch6.HeaderText = "Ch6"
        Me.Ch6.Name = "Ch6"
        Me.Ch6.ReadOnly = True
        '
        'Ch7
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.Ch7.DefaultCellStyle = DataGridViewCellStyle9
        Me.Ch7.HeaderText = "Ch7"
        Me.Ch7.Name = "Ch7"
        Me.Ch7.ReadOnly = True
        '
        'Ch8
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.Ch8.DefaultCellStyle = DataGridViewCellStyle10
        Me.Ch8.HeaderText = "Ch8"
        Me.Ch8.Name = "Ch8"
        Me.Ch8.ReadOnly = True
        '
        'TextBoxFilename
        '
        Me.TextBoxFilename.Location = New System.Drawing.Point(9, 44)
        Me.TextBoxFilename.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxFilename.Name = "TextBoxFilename"
        Me.TextBoxFilename.ReadOnly = True
        Me.TextBoxFilename.Size = New System.Drawing.Size(518, 20)
        Me.TextBoxFilename.TabIndex = 2
        Me.TextBoxFilename.TabStop = False
        '
        'TextBoxSpecs
        '
        Me.TextBoxSpecs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxSpecs.Location = New System.Drawing.Point(34, 68)
        Me.TextBoxSpecs.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxSpecs.Name = "TextBoxSpecs"
        Me.TextBoxSpecs.ReadOnly = True
        Me.TextBoxSpecs.Size = New System.Drawing.Size(491, 13)
        Me.TextBoxSpecs.TabIndex = 3
        Me.TextBoxSpecs.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(9, 67)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.TabIndex = 35
        Me.PictureBox1.TabStop = False
        '
        'DataGridViewInput
        '
        Me.DataGridViewInput.AllowUserToAddRows = False
        Me.DataGridViewInput.AllowUserToDeleteRows = False
        Me.DataGridViewInput.AllowUserToResizeColumns = False
        Me.DataGridViewInput.AllowUserToResizeRows = False
        Me.DataGridViewInput.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridViewInput.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataGridViewInput.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridViewInput.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridViewInput.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridViewInput.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewInput.ColumnHeadersVisible = False
        Me.DataGridViewInput.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10})
        Me.DataGridViewInput.GridColor = System.Drawing.SystemColors.Control
        Me.DataGridViewInput.Location = New System.Drawing.Point(9, 189)
        Me.DataGridViewInput.Margin = New System.Windows.Forms.Padding(2)
        Me.DataGridViewInput.MultiSelect = False
        Me.DataGridViewInput.Name = "DataGridViewInput"
        Me.DataGridViewInput.RowHeadersVisible = False
        Me.DataGridViewInput.RowTemplate.Height = 24
        Me.DataGridViewInput.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridViewInput.ShowEditingIcon = False
        Me.DataGridViewInput.ShowRowErrors = False
        Me.DataGridViewInput.Size = New System.Drawing.Size(517, 28)
        Me.DataGridViewInput.TabIndex = 6
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle11
        Me.DataGridViewTextBoxColumn1.FillWeight = 120.0!
        Me.DataGridViewTextBoxColumn1.HeaderText = ""
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle12
        Me.DataGridViewTextBoxColumn2.HeaderText = "Overall"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle13
        Me.DataGridViewTextBoxColumn3.HeaderText = "Ch1"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        '
        'DataGridViewTextBoxColumn4
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle14
        Me.DataGridViewTextBoxColumn4.HeaderText = "Ch2"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        '
        'DataGridViewTextBoxColumn5
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle15
        Me.DataGridViewTextBoxColumn5.HeaderText = "Ch3"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        '
        'DataGridViewTextBoxColumn6
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle16
        Me.DataGridViewTextBoxColumn6.HeaderText = "Ch4"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        '
        'DataGridViewTextBoxColumn7
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle17
        Me.DataGridViewTextBoxColumn7.HeaderText = "Ch5"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        '
        'DataGridViewTextBoxColumn8
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn8.DefaultCellStyle = DataGridViewCellStyle18
        Me.DataGridViewTextBoxColumn8.HeaderText = "Ch6"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        '
        'DataGridViewTextBoxColumn9
        '
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn9.DefaultCellStyle = DataGridViewCellStyle19
        Me.DataGridViewTextBoxColumn9.HeaderText = "Ch7"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        '
        'DataGridViewTextBoxColumn10
        '
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn10.DefaultCellStyle = DataGridViewCellStyle20
        Me.DataGridViewTextBoxColumn10.HeaderText = "Ch8"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 173)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Volume Change :"
        '
        'CheckBoxNormalise
        '
        Me.CheckBoxNormalise.AutoSize = True
        Me.CheckBoxNormalise.Location = New System.Drawing.Point(9, 275)
        Me.CheckBoxNormalise.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxNormalise.Name = "CheckBoxNormalise"
        Me.CheckBoxNormalise.Size = New System.Drawing.Size(116, 17)
        Me.CheckBoxNormalise.TabIndex = 8
        Me.CheckBoxNormalise.Text = "Normalize To (dB) :"
        Me.CheckBoxNormalise.UseVisualStyleBackColor = True
        '
        'DataGridViewNormalise
        '
        Me.DataGridViewNormalise.AllowUserToAddRows = False
        Me.DataGridViewNormalise.AllowUserToDeleteRows = False
        Me.DataGridViewNormalise.AllowUserToResizeColumns = False
        Me.DataGridViewNormalise.AllowUserToResizeRows = False
        Me.DataGridViewNormalise.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridViewNormalise.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataGridViewNormalise.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridViewNormalise.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridViewNormalise.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridViewNormalise.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewNormalise.ColumnHeadersVisible = False
        Me.DataGridViewNormalise.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn12})
        Me.DataGridViewNormalise.GridColor = System.Drawing.SystemColors.Control
        Me.DataGridViewNormalise.Location = New System.Drawing.Point(128, 271)
        Me.DataGridViewNormalise.Margin = New System.Windows.Forms.Padding(2)
        Me.DataGridViewNormalise.MultiSelect = False
        Me.DataGridViewNormalise.Name = "DataGridViewNormalise"
        Me.DataGridViewNormalise.RowHeadersVisible = False
        Me.DataGridViewNormalise.RowTemplate.Height = 24
        Me.DataGridViewNormalise.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridViewNormalise.ShowEditingIcon = False
        Me.DataGridViewNormalise.ShowRowErrors = False
        Me.DataGridViewNormalise.Size = New System.Drawing.Size(53, 24)
        Me.DataGridViewNormalise.TabIndex = 9
        '
        'DataGridViewTextBoxColumn12
        '
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn12.DefaultCellStyle = DataGridViewCellStyle21
        Me.DataGridViewTextBoxColumn12.HeaderText = "Overall"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        '
        'DataGridViewResult
        '
        Me.DataGridViewResult.AllowUserToAddRows = False
        Me.DataGridViewResult.AllowUserToDeleteRows = False
        Me.DataGridViewResult.AllowUserToResizeColumns = False
        Me.DataGridViewResult.AllowUserToResizeRows = False
        Me.DataGridViewResult.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridViewResult.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataGridViewResult.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridViewResult.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridViewResult.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridViewResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewResult.ColumnHeadersVisible = False
        Me.DataGridViewResult.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21})
        Me.DataGridViewResult.GridColor = System.Drawing.SystemColors.Control
        Me.DataGridViewResult.Location = New System.Drawing.Point(9, 319)
        Me.DataGridViewResult.Margin = New System.Windows.Forms.Padding(2)
        Me.DataGridViewResult.MultiSelect = False
        Me.DataGridViewResult.Name = "DataGridViewResult"
        Me.DataGridViewResult.ReadOnly = True
        Me.DataGridViewResult.RowHeadersVisible = False
        Me.DataGridViewResult.RowTemplate.Height = 24
        Me.DataGridViewResult.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewResult.ShowEditingIcon = False
        Me.DataGridViewResult.ShowRowErrors = False
        Me.DataGridViewResult.Size = New System.Drawing.Size(517, 75)
        Me.DataGridViewResult.TabIndex = 12
        '
        'DataGridViewTextBoxColumn11
        '
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.DataGridViewTextBoxColumn11.DefaultCellStyle = DataGridViewCellStyle22
        Me.DataGridViewTextBoxColumn11.FillWeight = 120.0!
        Me.DataGridViewTextBoxColumn11.HeaderText = ""
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        '
        'DataGridViewTextBoxColumn13
        '
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn13.DefaultCellStyle = DataGridViewCellStyle23
        Me.DataGridViewTextBoxColumn13.HeaderText = "Overall"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        '
        'DataGridViewTextBoxColumn14
        '
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn14.DefaultCellStyle = DataGridViewCellStyle24
        Me.DataGridViewTextBoxColumn14.HeaderText = "Ch1"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        '
        'DataGridViewTextBoxColumn15
        '
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn15.DefaultCellStyle = DataGridViewCellStyle25
        Me.DataGridViewTextBoxColumn15.HeaderText = "Ch2"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        '
        'DataGridViewTextBoxColumn16
        '
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn16.DefaultCellStyle = DataGridViewCellStyle26
        Me.DataGridViewTextBoxColumn16.HeaderText = "Ch3"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        '
        'DataGridViewTextBoxColumn17
        '
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn17.DefaultCellStyle = DataGridViewCellStyle27
        Me.DataGridViewTextBoxColumn17.HeaderText = "Ch4"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        '
        'DataGridViewTextBoxColumn18
        '
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn18.DefaultCellStyle = DataGridViewCellStyle28
        Me.DataGridViewTextBoxColumn18.HeaderText = "Ch5"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        '
        'DataGridViewTextBoxColumn19
        '
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn19.DefaultCellStyle = DataGridViewCellStyle29
        Me.DataGridViewTextBoxColumn19.HeaderText = "Ch6"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        '
        'DataGridViewTextBoxColumn20
        '
        DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn20.DefaultCellStyle = DataGridViewCellStyle30
        Me.DataGridViewTextBoxColumn20.HeaderText = "Ch7"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        '
        'DataGridViewTextBoxColumn21
        '
        DataGridViewCellStyle31.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn21.DefaultCellStyle = DataGridViewCellStyle31
        Me.DataGridViewTextBoxColumn21.HeaderText = "Ch8"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 302)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Result :"
        '
        'ButtonSaveResult
        '
        Me.ButtonSaveResult.AutoSize = True
        Me.ButtonSaveResult.Location = New System.Drawing.Point(9, 399)
        Me.ButtonSaveResult.Name = "ButtonSaveResult"
        Me.ButtonSaveResult.Size = New System.Drawing.Size(75, 31)
        Me.ButtonSaveResult.TabIndex = 13
        Me.ButtonSaveResult.Text = "Save Result"
        '
        'ButtonSaveResultAs
        '
        Me.ButtonSaveResultAs.AutoSize = True
        Me.ButtonSaveResultAs.Location = New System.Drawing.Point(358, 399)
        Me.ButtonSaveResultAs.Name = "ButtonSaveResultAs"
        Me.ButtonSaveResultAs.Size = New System.Drawing.Size(99, 31)
        Me.ButtonSaveResultAs.TabIndex = 15
        Me.ButtonSaveResultAs.Text = "Save Result As..."
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(460, 403)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 0
        Me.Cancel_Button.Text = "Quit"
        '
        'DataGridViewMute
        '
        Me.DataGridViewMute.AllowUserToAddRows = False
        Me.DataGridViewMute.AllowUserToDeleteRows = False
        Me.DataGridViewMute.AllowUserToResizeColumns = False
        Me.DataGridViewMute.AllowUserToResizeRows = False
        Me.DataGridViewMute.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridViewMute.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataGridViewMute.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridViewMute.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridViewMute.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridViewMute.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewMute.ColumnHeadersVisible = False
        Me.DataGridViewMute.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26, Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn31})
        Me.DataGridViewMute.GridColor = System.Drawing.SystemColors.Control
        Me.DataGridViewMute.Location = New System.Drawing.Point(9, 222)
        Me.DataGridViewMute.Margin = New System.Windows.Forms.Padding(2)
        Me.DataGridViewMute.MultiSelect = False
        Me.DataGridViewMute.Name = "DataGridViewMute"
        Me.DataGridViewMute.RowHeadersVisible = False
        Me.DataGridViewMute.RowTemplate.Height = 24
        Me.DataGridViewMute.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridViewMute.ShowEditingIcon = False
        Me.DataGridViewMute.ShowRowErrors = False
        Me.DataGridViewMute.Size = New System.Drawing.Size(517, 28)
        Me.DataGridViewMute.TabIndex = 7
        '
        'DataGridViewTextBoxColumn22
        '
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.DataGridViewTextBoxColumn22.DefaultCellStyle = DataGridViewCellStyle32
        Me.DataGridViewTextBoxColumn22.FillWeight = 120.0!
        Me.DataGridViewTextBoxColumn22.HeaderText = ""
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        '
        'DataGridViewTextBoxColumn23
        '
        DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn23.DefaultCellStyle = DataGridViewCellStyle33
        Me.DataGridViewTextBoxColumn23.HeaderText = "Overall"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        '
        'DataGridViewTextBoxColumn24
        '
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle34.NullValue = False
        Me.DataGridViewTextBoxColumn24.DefaultCellStyle = DataGridViewCellStyle34
        Me.DataGridViewTextBoxColumn24.HeaderText = "Ch1"
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewTextBoxColumn25
        '
        DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle35.NullValue = False
        Me.DataGridViewTextBoxColumn25.DefaultCellStyle = DataGridViewCellStyle35
        Me.DataGridViewTextBoxColumn25.HeaderText = "Ch2"
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewTextBoxColumn26
        '
        DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle36.NullValue = False
        Me.DataGridViewTextBoxColumn26.DefaultCellStyle = DataGridViewCellStyle36
        Me.DataGridViewTextBoxColumn26.HeaderText = "Ch3"
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewTextBoxColumn27
        '
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle37.NullValue = False
        Me.DataGridViewTextBoxColumn27.DefaultCellStyle = DataGridViewCellStyle37
        Me.DataGridViewTextBoxColumn27.HeaderText = "Ch4"
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewTextBoxColumn28
        '
        DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle38.NullValue = False
        Me.DataGridViewTextBoxColumn28.DefaultCellStyle = DataGridViewCellStyle38
        Me.DataGridViewTextBoxColumn28.HeaderText = "Ch5"
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewTextBoxColumn29
        '
        DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle39.NullValue = False
        Me.DataGridViewTextBoxColumn29.DefaultCellStyle = DataGridViewCellStyle39
        Me.DataGridViewTextBoxColumn29.HeaderText = "Ch6"
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewTextBoxColumn30
        '
        DataGridViewCellStyle40.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle40.NullValue = False
        Me.DataGridViewTextBoxColumn30.DefaultCellStyle = DataGridViewCellStyle40
        Me.DataGridViewTextBoxColumn30.HeaderText = "Ch7"
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewTextBoxColumn31
        '
        DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle41.NullValue = False
        Me.DataGridViewTextBoxColumn31.DefaultCellStyle = DataGridViewCellStyle41
        Me.DataGridViewTextBoxColumn31.HeaderText = "Ch8"
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'AudioVolume
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(535, 442)
        Me.Controls.Add(Me.DataGridViewMute)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.ButtonSaveResultAs)
        Me.Controls.Add(Me.ButtonSaveResult)
        Me.Controls.Add(Me.CheckBoxOverwrite)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DataGridViewResult)
        Me.Controls.Add(Me.DataGridViewNormalise)
        Me.Controls.Add(Me.CheckBoxNormalise)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataGridViewInput)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TextBoxSpecs)
        Me.Controls.Add(Me.TextBoxFilename)
        Me.Controls.Add(Me.DataGridViewStats)
        Me.Controls.Add(Me.LabelNumToGroup)
        Me.Controls.Add(Me.ButtonChangeVolume)
        Me.Controls.Add(Me.SelectAudio)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AudioVolume"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Change Volume Wav/Flac File"
        CType(Me.DataGridViewStats, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewNormalise, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewMute, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SelectAudio As System.Windows.Forms.Button
    Friend WithEvents GetAudioDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ButtonChangeVolume As System.Windows.Forms.Button
    Friend WithEvents BckgrdWorkerEac3to As System.ComponentModel.BackgroundWorker
    Friend WithEvents CheckBoxOverwrite As System.Windows.Forms.CheckBox
    Friend WithEvents LabelNumToGroup As System.Windows.Forms.Label
    Friend WithEvents DataGridViewStats As System.Windows.Forms.DataGridView
    Friend WithEvents TextBoxFilename As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSpecs As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents DataGridViewInput As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxNormalise As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewNormalise As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewResult As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonSaveResult As System.Windows.Forms.Button
    Friend WithEvents ButtonSaveResultAs As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents DataGridViewMute As System.Windows.Forms.DataGridView
    Friend WithEvents TypeId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Overall As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ch1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ch2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ch3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ch4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ch5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ch6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ch7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ch8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn25 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn27 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn28 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn30 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn31 As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class

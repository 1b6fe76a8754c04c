' Builds the main window's layout by declaring its controls and, in InitializeComponent, creating
' them, setting position, size, text and tab order, and nesting menu items and option controls.
' Layout is suspended on the form, menu strip, group box and context menu before controls are
' configured, and resumed afterwards, so everything is arranged in one pass.
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region "Designer"

    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SelectAudio As System.Windows.Forms.Button
    Friend WithEvents ClearAudioList As System.Windows.Forms.Button
    ''' <summary>
    ''' A ListBox despite its name; it accepts drops and is separate from ImageList1, which holds
    ''' icons.
    ''' </summary>
    Friend WithEvents ImageList As System.Windows.Forms.ListBox
    Friend WithEvents SelectImages As System.Windows.Forms.Button
    Friend WithEvents ClearImageList As System.Windows.Forms.Button
    Friend WithEvents AudioUp As System.Windows.Forms.Button
    Friend WithEvents AudioDown As System.Windows.Forms.Button
    Friend WithEvents ImageUp As System.Windows.Forms.Button
    Friend WithEvents ImageDown As System.Windows.Forms.Button
    Friend WithEvents RunMuxer As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents FolderBrowserDialogDVD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents PictureBoxImages1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' HideSelection is False, so the selected node stays highlighted after focus moves to the Up,
    ''' Down, Edit or Delete buttons.
    ''' </summary>
    Friend WithEvents AudioList As System.Windows.Forms.TreeView
    ''' <summary>
    ''' Icons come from the form's resource stream, with key names set for indexes 0 to 2. AudioList
    ''' uses index 0 for both normal and selected nodes.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents AudioDelete As System.Windows.Forms.Button
    Friend WithEvents ImageDelete As System.Windows.Forms.Button
    Friend WithEvents CUESplit As System.Windows.Forms.Button
    Friend WithEvents PictureBoxAudio1 As System.Windows.Forms.PictureBox
    Friend WithEvents AudioEdit As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents AudioConversionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The "Audio Conversion" entry inside the top-level "Tools" menu, which is
    ''' AudioConversionToolStripMenuItem.
    ''' </summary>
    Friend WithEvents AudioConversionToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtractAudioFromBlurayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtractAudioFromDVDVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents JoinWavFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MergeMonoWavsToWavOrFlacToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Shown as "Application" and holds Settings, Show Logfile and About; the menu titled "File" is
    ''' FileToolStripMenuItem1.
    ''' </summary>
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Holds the output options and RunMuxer. Some of its children overlap exactly: both video
    ''' combo boxes sit at (9, 46), and the MKV Export and Re-Encode check boxes sit at (9, 132).
    ''' </summary>
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxSplitFilesMethod As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxBlankVideo As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMKVShortNames As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMKVIso As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSplitFiles As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxCreateThumbNail As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxOutputFormat As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Its first four presets match ComboBoxVideoDVD's items in the same order, so indexes 0 to 3
    ''' mean the same preset in both.
    ''' </summary>
    Friend WithEvents ComboBoxVideoOther As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxMKVExport As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxMKVExport As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxReEncode As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDVDIso As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxVideoDVD As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxMKV4GB As System.Windows.Forms.CheckBox
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents CheckBoxSplitAudioInFiles As System.Windows.Forms.CheckBox
    Friend WithEvents LabelCopyright As System.Windows.Forms.Label
    Friend WithEvents CheckBoxRenameFiles As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Its text is aligned bottom-right, which puts it just above the right edge of AudioList.
    ''' </summary>
    Friend WithEvents LabelSize As System.Windows.Forms.Label
    Friend WithEvents CheckBoxReTag As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AudioMuxer))
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SelectAudio = New System.Windows.Forms.Button()
        Me.ClearAudioList = New System.Windows.Forms.Button()
        Me.ImageList = New System.Windows.Forms.ListBox()
        Me.SelectImages = New System.Windows.Forms.Button()
        Me.ClearImageList = New System.Windows.Forms.Button()
        Me.AudioUp = New System.Windows.Forms.Button()
        Me.AudioDown = New System.Windows.Forms.Button()
        Me.ImageUp = New System.Windows.Forms.Button()
        Me.ImageDown = New System.Windows.Forms.Button()
        Me.RunMuxer = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FolderBrowserDialogDVD = New System.Windows.Forms.FolderBrowserDialog()
        Me.PictureBoxImages1 = New System.Windows.Forms.PictureBox()
        Me.AudioList = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.AudioDelete = New System.Windows.Forms.Button()
        Me.ImageDelete = New System.Windows.Forms.Button()
        Me.CUESplit = New System.Windows.Forms.Button()
        Me.PictureBoxAudio1 = New System.Windows.Forms.PictureBox()
        Me.AudioEdit = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveProjectAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AudioConversionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AudioConversionToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConvertAC3DTSToSPDIFWavFlacToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExtractAudioFromBlurayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtractAudioFromDVDVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtractAudioFromMKVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.JoinWavFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MergeMonoWavsToWavOrFlacToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ChangeVolumeOfWavOrFlacFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ConvertFormatOfCueFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveLogfileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DebugLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ComboBoxSplitFilesMethod = New System.Windows.Forms.ComboBox()
        Me.CheckBoxBlankVideo = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMKVShortNames = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMKVIso = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSplitFiles = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCreateThumbNail = New System.Windows.Forms.CheckBox()
        Me.ComboBoxOutputFormat = New System.Windows.Forms.ComboBox()
        Me.ComboBoxVideoOther = New System.Windows.Forms.ComboBox()
        Me.ComboBoxMKVExport = New System.Windows.Forms.ComboBox()
        Me.CheckBoxMKVExport = New System.Windows.Forms.CheckBox()
        Me.CheckBoxReEncode = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDVDIso = New System.Windows.Forms.CheckBox()
        Me.LabelQaacQuality = New System.Windows.Forms.Label()
        Me.ComboBoxQaacQuality = New System.Windows.Forms.ComboBox()
        Me.CheckBoxMKVWriteCD = New System.Windows.Forms.CheckBox()
        Me.ComboBoxVideoDVD = New System.Windows.Forms.ComboBox()
        Me.CheckBoxMKVReTag = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMKV4GB = New System.Windows.Forms.CheckBox()
        Me.ComboBoxQaacType = New System.Windows.Forms.ComboBox()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.CheckBoxSplitAudioInFiles = New System.Windows.Forms.CheckBox()
        Me.LabelCopyright = New System.Windows.Forms.Label()
        Me.CheckBoxRenameFiles = New System.Windows.Forms.CheckBox()
        Me.LabelSize = New System.Windows.Forms.Label()
        Me.CheckBoxReTag = New System.Windows.Forms.CheckBox()
        Me.ButtonImageCopy = New System.Windows.Forms.Button()
        Me.CheckBoxBlur = New System.Windows.Forms.CheckBox()
        Me.TrackBarBlur = New System.Windows.Forms.TrackBar()
        Me.TextBoxBlur = New System.Windows.Forms.TextBox()
        Me.ButtonThumbnail = New System.Windows.Forms.Button()
        Me.ContextMenuStripThumbnail = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddOnDefaultBackgroundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToAllBeowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutoGenerateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxFlacLevel = New System.Windows.Forms.ComboBox()
        Me.CheckBoxFlacExport = New System.Windows.Forms.CheckBox()
        Me.ButtonCollapseAll = New System.Windows.Forms.Button()
        Me.ButtonExpandAll = New System.Windows.Forms.Button()
        Me.CheckBoxUseCurrentSplit = New System.Windows.Forms.CheckBox()
        CType(Me.PictureBoxImages1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxAudio1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.TrackBarBlur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripThumbnail.SuspendLayout()
        Me.SuspendLayout()
        Me.SelectAudio.AutoSize = True
        Me.SelectAudio.Location = New System.Drawing.Point(11, 36)
        Me.SelectAudio.Margin = New System.Windows.Forms.Padding(2)
        Me.SelectAudio.Name = "SelectAudio"
        Me.SelectAudio.Size = New System.Drawing.Size(82, 31)
        Me.SelectAudio.TabIndex = 0
        Me.SelectAudio.Text = "Select Audio"
        Me.SelectAudio.UseVisualStyleBackColor = True
        Me.ClearAudioList.AutoSize = True
        Me.ClearAudioList.Location = New System.Drawing.Point(455, 248)
        Me.ClearAudioList.Margin = New System.Windows.Forms.Padding(2)
        Me.ClearAudioList.Name = "ClearAudioList"
        Me.ClearAudioList.Size = New System.Drawing.Size(49, 23)
        Me.ClearAudioList.TabIndex = 10
        Me.ClearAudioList.Text = "Clear"
        Me.ClearAudioList.UseVisualStyleBackColor = True
        Me.ImageList.AllowDrop = True
        Me.ImageList.FormattingEnabled = True
        Me.ImageList.HorizontalScrollbar = True
        Me.ImageList.Location = New System.Drawing.Point(523, 72)
        Me.ImageList.Margin = New System.Windows.Forms.Padding(2)
        Me.ImageList.Name = "ImageList"
        Me.ImageList.Size = New System.Drawing.Size(417, 199)
        Me.ImageList.TabIndex = 8
        Me.ImageList.TabStop = False
        Me.SelectImages.AutoSize = True
        Me.SelectImages.Location = New System.Drawing.Point(523, 36)
        Me.SelectImages.Margin = New System.Windows.Forms.Padding(2)
        Me.SelectImages.Name = "SelectImages"
        Me.SelectImages.Size = New System.Drawing.Size(84, 31)
        Me.SelectImages.TabIndex = 4
        Me.SelectImages.Text = "Select Images"
        Me.SelectImages.UseVisualStyleBackColor = True
        Me.ClearImageList.AutoSize = True
        Me.ClearImageList.Location = New System.Drawing.Point(944, 248)
        Me.ClearImageList.Margin = New System.Windows.Forms.Padding(2)
        Me.ClearImageList.Name = "ClearImageList"
        Me.ClearImageList.Size = New System.Drawing.Size(49, 23)
        Me.ClearImageList.TabIndex = 15
        Me.ClearImageList.Text = "Clear"
        Me.ClearImageList.UseVisualStyleBackColor = True
        Me.AudioUp.AutoSize = True
        Me.AudioUp.Location = New System.Drawing.Point(455, 72)
        Me.AudioUp.Margin = New System.Windows.Forms.Padding(2)
        Me.AudioUp.Name = "AudioUp"
        Me.AudioUp.Size = New System.Drawing.Size(49, 23)
        Me.AudioUp.TabIndex = 6
        Me.AudioUp.Text = "Up"
        Me.AudioUp.UseVisualStyleBackColor = True
        Me.AudioDown.AutoSize = True
        Me.AudioDown.Location = New System.Drawing.Point(455, 99)
        Me.AudioDown.Margin = New System.Windows.Forms.Padding(2)
        Me.AudioDown.Name = "AudioDown"
        Me.AudioDown.Size = New System.Drawing.Size(49, 23)
        Me.AudioDown.TabIndex = 7
        Me.AudioDown.Text = "Down"
        Me.AudioDown.UseVisualStyleBackColor = True
        Me.ImageUp.AutoSize = True
        Me.ImageUp.Location = New System.Drawing.Point(944, 72)
        Me.ImageUp.Margin = New System.Windows.Forms.Padding(2)
        Me.ImageUp.Name = "ImageUp"
        Me.ImageUp.Size = New System.Drawing.Size(49, 23)
        Me.ImageUp.TabIndex = 11
        Me.ImageUp.Text = "Up"
        Me.ImageUp.UseVisualStyleBackColor = True
        Me.ImageDown.AutoSize = True
        Me.ImageDown.Location = New System.Drawing.Point(944, 99)
        Me.ImageDown.Margin = New System.Windows.Forms.Padding(2)
        Me.ImageDown.Name = "ImageDown"
        Me.ImageDown.Size = New System.Drawing.Size(49, 23)
        Me.ImageDown.TabIndex = 12
        Me.ImageDown.Text = "Down"
        Me.ImageDown.UseVisualStyleBackColor = True
        Me.RunMuxer.AutoSize = True
        Me.RunMuxer.Location = New System.Drawing.Point(9, 12)
        Me.RunMuxer.Margin = New System.Windows.Forms.Padding(2)
        Me.RunMuxer.Name = "RunMuxer"
        Me.RunMuxer.Size = New System.Drawing.Size(64, 31)
        Me.RunMuxer.TabIndex = 16
        Me.RunMuxer.Text = "Mux To"
        Me.RunMuxer.UseVisualStyleBackColor = True
        Me.PictureBoxImages1.Location = New System.Drawing.Point(523, 283)
        Me.PictureBoxImages1.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBoxImages1.Name = "PictureBoxImages1"
        Me.PictureBoxImages1.Size = New System.Drawing.Size(240, 135)
        Me.PictureBoxImages1.TabIndex = 12
        Me.PictureBoxImages1.TabStop = False
        Me.AudioList.AllowDrop = True
        Me.AudioList.HideSelection = False
        Me.AudioList.ImageIndex = 0
        Me.AudioList.ImageList = Me.ImageList1
        Me.AudioList.Location = New System.Drawing.Point(11, 72)
        Me.AudioList.Margin = New System.Windows.Forms.Padding(2)
        Me.AudioList.Name = "AudioList"
        Me.AudioList.SelectedImageIndex = 0
        Me.AudioList.Size = New System.Drawing.Size(440, 199)
        Me.AudioList.TabIndex = 2
        Me.AudioList.TabStop = False
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "music-beam.png")
        Me.ImageList1.Images.SetKeyName(1, "media-player.png")
        Me.ImageList1.Images.SetKeyName(2, "balloon-sound.png")
        Me.AudioDelete.AutoSize = True
        Me.AudioDelete.Location = New System.Drawing.Point(455, 208)
        Me.AudioDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.AudioDelete.Name = "AudioDelete"
        Me.AudioDelete.Size = New System.Drawing.Size(49, 23)
        Me.AudioDelete.TabIndex = 9
        Me.AudioDelete.Text = "Delete"
        Me.AudioDelete.UseVisualStyleBackColor = True
        Me.ImageDelete.AutoSize = True
        Me.ImageDelete.Location = New System.Drawing.Point(944, 208)
        Me.ImageDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.ImageDelete.Name = "ImageDelete"
        Me.ImageDelete.Size = New System.Drawing.Size(49, 23)
        Me.ImageDelete.TabIndex = 14
        Me.ImageDelete.Text = "Delete"
        Me.ImageDelete.UseVisualStyleBackColor = True
        Me.CUESplit.AutoSize = True
        Me.CUESplit.Location = New System.Drawing.Point(350, 277)
        Me.CUESplit.Margin = New System.Windows.Forms.Padding(2)
        Me.CUESplit.Name = "CUESplit"
        Me.CUESplit.Size = New System.Drawing.Size(101, 23)
        Me.CUESplit.TabIndex = 31
        Me.CUESplit.Text = "CUE Split"
        Me.CUESplit.UseVisualStyleBackColor = True
        Me.PictureBoxAudio1.Location = New System.Drawing.Point(11, 283)
        Me.PictureBoxAudio1.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBoxAudio1.Name = "PictureBoxAudio1"
        Me.PictureBoxAudio1.Size = New System.Drawing.Size(240, 135)
        Me.PictureBoxAudio1.TabIndex = 17
        Me.PictureBoxAudio1.TabStop = False
        Me.AudioEdit.AutoSize = True
        Me.AudioEdit.Location = New System.Drawing.Point(455, 125)
        Me.AudioEdit.Margin = New System.Windows.Forms.Padding(2)
        Me.AudioEdit.Name = "AudioEdit"
        Me.AudioEdit.Size = New System.Drawing.Size(49, 23)
        Me.AudioEdit.TabIndex = 8
        Me.AudioEdit.Text = "Edit"
        Me.AudioEdit.UseVisualStyleBackColor = True
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem1, Me.AudioConversionToolStripMenuItem, Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1001, 24)
        Me.MenuStrip1.TabIndex = 19
        Me.MenuStrip1.Text = "MenuStrip1"
        Me.FileToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadProjectToolStripMenuItem, Me.SaveProjectToolStripMenuItem, Me.SaveProjectAsToolStripMenuItem, Me.ClearProjectToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem1.Name = "FileToolStripMenuItem1"
        Me.FileToolStripMenuItem1.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem1.Text = "File"
        Me.LoadProjectToolStripMenuItem.Name = "LoadProjectToolStripMenuItem"
        Me.LoadProjectToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.LoadProjectToolStripMenuItem.Text = "Load Project..."
        Me.SaveProjectToolStripMenuItem.Name = "SaveProjectToolStripMenuItem"
        Me.SaveProjectToolStripMenuItem.ShortcutKeyDisplayString = "       Ctrl+S"
        Me.SaveProjectToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveProjectToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SaveProjectToolStripMenuItem.Text = "Save Project"
        Me.SaveProjectAsToolStripMenuItem.Name = "SaveProjectAsToolStripMenuItem"
        Me.SaveProjectAsToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SaveProjectAsToolStripMenuItem.Text = "Save Project As..."
        Me.ClearProjectToolStripMenuItem.Name = "ClearProjectToolStripMenuItem"
        Me.ClearProjectToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ClearProjectToolStripMenuItem.Text = "Clear Project"
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(196, 6)
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        Me.AudioConversionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AudioConversionToolStripMenuItem1, Me.ConvertAC3DTSToSPDIFWavFlacToolStripMenuItem, Me.ToolStripSeparator4, Me.ExtractAudioFromBlurayToolStripMenuItem, Me.ExtractAudioFromDVDVToolStripMenuItem, Me.ExtractAudioFromMKVToolStripMenuItem, Me.ToolStripSeparator5, Me.JoinWavFilesToolStripMenuItem, Me.MergeMonoWavsToWavOrFlacToolStripMenuItem, Me.ToolStripSeparator6, Me.ChangeVolumeOfWavOrFlacFileToolStripMenuItem, Me.ToolStripSeparator10, Me.ConvertFormatOfCueFileToolStripMenuItem})
        Me.AudioConversionToolStripMenuItem.Name = "AudioConversionToolStripMenuItem"
        Me.AudioConversionToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.AudioConversionToolStripMenuItem.Text = "Tools"
        Me.AudioConversionToolStripMenuItem1.Name = "AudioConversionToolStripMenuItem1"
        Me.AudioConversionToolStripMenuItem1.Size = New System.Drawing.Size(275, 22)
        Me.AudioConversionToolStripMenuItem1.Text = "Audio Conversion"
        Me.ConvertAC3DTSToSPDIFWavFlacToolStripMenuItem.Name = "ConvertAC3DTSToSPDIFWavFlacToolStripMenuItem"
        Me.ConvertAC3DTSToSPDIFWavFlacToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.ConvertAC3DTSToSPDIFWavFlacToolStripMenuItem.Text = "Convert AC3/DTS to SPDIF Wav/Flac"
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(272, 6)
        Me.ExtractAudioFromBlurayToolStripMenuItem.Name = "ExtractAudioFromBlurayToolStripMenuItem"
        Me.ExtractAudioFromBlurayToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.ExtractAudioFromBlurayToolStripMenuItem.Text = "Extract Audio From Blu-ray"
        Me.ExtractAudioFromDVDVToolStripMenuItem.Name = "ExtractAudioFromDVDVToolStripMenuItem"
        Me.ExtractAudioFromDVDVToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.ExtractAudioFromDVDVToolStripMenuItem.Text = "Extract Audio From DVD-Video"
        Me.ExtractAudioFromMKVToolStripMenuItem.Name = "ExtractAudioFromMKVToolStripMenuItem"
        Me.ExtractAudioFromMKVToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.ExtractAudioFromMKVToolStripMenuItem.Text = "Extract Audio From MKV/MKA File"
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(272, 6)
        Me.JoinWavFilesToolStripMenuItem.Name = "JoinWavFilesToolStripMenuItem"
        Me.JoinWavFilesToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.JoinWavFilesToolStripMenuItem.Text = "Join Wav or Flac Files"
        Me.MergeMonoWavsToWavOrFlacToolStripMenuItem.Name = "MergeMonoWavsToWavOrFlacToolStripMenuItem"
        Me.MergeMonoWavsToWavOrFlacToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.MergeMonoWavsToWavOrFlacToolStripMenuItem.Text = "Merge Mono-Wav/Flac to Wav or Flac"
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(272, 6)
        Me.ChangeVolumeOfWavOrFlacFileToolStripMenuItem.Name = "ChangeVolumeOfWavOrFlacFileToolStripMenuItem"
        Me.ChangeVolumeOfWavOrFlacFileToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.ChangeVolumeOfWavOrFlacFileToolStripMenuItem.Text = "Change Volume of Wav or Flac File"
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(272, 6)
        Me.ConvertFormatOfCueFileToolStripMenuItem.Name = "ConvertFormatOfCueFileToolStripMenuItem"
        Me.ConvertFormatOfCueFileToolStripMenuItem.Size = New System.Drawing.Size(275, 22)
        Me.ConvertFormatOfCueFileToolStripMenuItem.Text = "Convert Text Format of CUE File"
        Me.FileToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem, Me.ToolStripSeparator2, Me.SaveLogfileToolStripMenuItem, Me.ToolStripSeparator3, Me.AboutToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(80, 20)
        Me.FileToolStripMenuItem.Text = "Application"
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.SettingsToolStripMenuItem.Text = "Settings..."
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(139, 6)
        Me.SaveLogfileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DebugLogToolStripMenuItem})
        Me.SaveLogfileToolStripMenuItem.Name = "SaveLogfileToolStripMenuItem"
        Me.SaveLogfileToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.SaveLogfileToolStripMenuItem.Text = "Show Logfile"
        Me.DebugLogToolStripMenuItem.Name = "DebugLogToolStripMenuItem"
        Me.DebugLogToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.DebugLogToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.DebugLogToolStripMenuItem.Text = "Debug Log"
        Me.DebugLogToolStripMenuItem.Visible = False
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(139, 6)
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.AboutToolStripMenuItem.Text = "About..."
        Me.GroupBox2.Controls.Add(Me.ComboBoxSplitFilesMethod)
        Me.GroupBox2.Controls.Add(Me.CheckBoxBlankVideo)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMKVShortNames)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMKVIso)
        Me.GroupBox2.Controls.Add(Me.CheckBoxSplitFiles)
        Me.GroupBox2.Controls.Add(Me.CheckBoxCreateThumbNail)
        Me.GroupBox2.Controls.Add(Me.ComboBoxOutputFormat)
        Me.GroupBox2.Controls.Add(Me.ComboBoxVideoOther)
        Me.GroupBox2.Controls.Add(Me.ComboBoxMKVExport)
        Me.GroupBox2.Controls.Add(Me.RunMuxer)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMKVExport)
        Me.GroupBox2.Controls.Add(Me.CheckBoxReEncode)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDVDIso)
        Me.GroupBox2.Controls.Add(Me.LabelQaacQuality)
        Me.GroupBox2.Controls.Add(Me.ComboBoxQaacQuality)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMKVWriteCD)
        Me.GroupBox2.Controls.Add(Me.ComboBoxVideoDVD)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMKVReTag)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMKV4GB)
        Me.GroupBox2.Controls.Add(Me.ComboBoxQaacType)
        Me.GroupBox2.Location = New System.Drawing.Point(767, 275)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(225, 202)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        Me.ComboBoxSplitFilesMethod.FormattingEnabled = True
        Me.ComboBoxSplitFilesMethod.Items.AddRange(New Object() {"Main Audio Track", "CUE Entries"})
        Me.ComboBoxSplitFilesMethod.Location = New System.Drawing.Point(71, 88)
        Me.ComboBoxSplitFilesMethod.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxSplitFilesMethod.Name = "ComboBoxSplitFilesMethod"
        Me.ComboBoxSplitFilesMethod.Size = New System.Drawing.Size(145, 21)
        Me.ComboBoxSplitFilesMethod.TabIndex = 21
        Me.CheckBoxBlankVideo.AutoSize = True
        Me.CheckBoxBlankVideo.Location = New System.Drawing.Point(9, 69)
        Me.CheckBoxBlankVideo.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxBlankVideo.Name = "CheckBoxBlankVideo"
        Me.CheckBoxBlankVideo.Size = New System.Drawing.Size(173, 17)
        Me.CheckBoxBlankVideo.TabIndex = 19
        Me.CheckBoxBlankVideo.Text = "Blank Video / Text As Subtitles"
        Me.CheckBoxBlankVideo.UseVisualStyleBackColor = True
        Me.CheckBoxMKVShortNames.AutoSize = True
        Me.CheckBoxMKVShortNames.Location = New System.Drawing.Point(98, 153)
        Me.CheckBoxMKVShortNames.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMKVShortNames.Name = "CheckBoxMKVShortNames"
        Me.CheckBoxMKVShortNames.Size = New System.Drawing.Size(95, 17)
        Me.CheckBoxMKVShortNames.TabIndex = 27
        Me.CheckBoxMKVShortNames.Text = "8.3 File Format"
        Me.CheckBoxMKVShortNames.UseVisualStyleBackColor = True
        Me.CheckBoxMKVIso.AutoSize = True
        Me.CheckBoxMKVIso.Location = New System.Drawing.Point(157, 132)
        Me.CheckBoxMKVIso.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMKVIso.Name = "CheckBoxMKVIso"
        Me.CheckBoxMKVIso.Size = New System.Drawing.Size(44, 17)
        Me.CheckBoxMKVIso.TabIndex = 25
        Me.CheckBoxMKVIso.Text = "ISO"
        Me.CheckBoxMKVIso.UseVisualStyleBackColor = True
        Me.CheckBoxSplitFiles.AutoSize = True
        Me.CheckBoxSplitFiles.Location = New System.Drawing.Point(9, 89)
        Me.CheckBoxSplitFiles.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxSplitFiles.Name = "CheckBoxSplitFiles"
        Me.CheckBoxSplitFiles.Size = New System.Drawing.Size(61, 17)
        Me.CheckBoxSplitFiles.TabIndex = 20
        Me.CheckBoxSplitFiles.Text = "Split By"
        Me.CheckBoxSplitFiles.UseVisualStyleBackColor = True
        Me.CheckBoxCreateThumbNail.AutoSize = True
        Me.CheckBoxCreateThumbNail.Location = New System.Drawing.Point(27, 110)
        Me.CheckBoxCreateThumbNail.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxCreateThumbNail.Name = "CheckBoxCreateThumbNail"
        Me.CheckBoxCreateThumbNail.Size = New System.Drawing.Size(88, 17)
        Me.CheckBoxCreateThumbNail.TabIndex = 22
        Me.CheckBoxCreateThumbNail.Text = "Save Images"
        Me.CheckBoxCreateThumbNail.UseVisualStyleBackColor = True
        Me.ComboBoxOutputFormat.FormattingEnabled = True
        Me.ComboBoxOutputFormat.Items.AddRange(New Object() {"DVD", "MKV"})
        Me.ComboBoxOutputFormat.Location = New System.Drawing.Point(82, 19)
        Me.ComboBoxOutputFormat.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxOutputFormat.Name = "ComboBoxOutputFormat"
        Me.ComboBoxOutputFormat.Size = New System.Drawing.Size(61, 21)
        Me.ComboBoxOutputFormat.TabIndex = 17
        Me.ComboBoxVideoOther.FormattingEnabled = True
        Me.ComboBoxVideoOther.Items.AddRange(New Object() {"NTSC (720x480) - 4:3", "NTSC (720x480) - 16:9", "PAL (720x576) - 4:3", "PAL (720x576) - 16:9", "HD 480p (720x480)", "HD 480p (720x480) - 16:9", "HD 720p (1280x720)", "HD 1080p (1920x1080)"})
        Me.ComboBoxVideoOther.Location = New System.Drawing.Point(9, 46)
        Me.ComboBoxVideoOther.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxVideoOther.Name = "ComboBoxVideoOther"
        Me.ComboBoxVideoOther.Size = New System.Drawing.Size(207, 21)
        Me.ComboBoxVideoOther.TabIndex = 18
        Me.ComboBoxMKVExport.FormattingEnabled = True
        Me.ComboBoxMKVExport.Items.AddRange(New Object() {"AVCHD", "Blu-ray", "FLAC", "Wav", "CDWav", "DTSWav"})
        Me.ComboBoxMKVExport.Location = New System.Drawing.Point(82, 130)
        Me.ComboBoxMKVExport.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxMKVExport.Name = "ComboBoxMKVExport"
        Me.ComboBoxMKVExport.Size = New System.Drawing.Size(72, 21)
        Me.ComboBoxMKVExport.TabIndex = 24
        Me.CheckBoxMKVExport.AutoSize = True
        Me.CheckBoxMKVExport.Location = New System.Drawing.Point(9, 132)
        Me.CheckBoxMKVExport.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMKVExport.Name = "CheckBoxMKVExport"
        Me.CheckBoxMKVExport.Size = New System.Drawing.Size(72, 17)
        Me.CheckBoxMKVExport.TabIndex = 23
        Me.CheckBoxMKVExport.Text = "Export To"
        Me.CheckBoxMKVExport.UseVisualStyleBackColor = True
        Me.CheckBoxReEncode.AutoSize = True
        Me.CheckBoxReEncode.Location = New System.Drawing.Point(9, 132)
        Me.CheckBoxReEncode.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxReEncode.Name = "CheckBoxReEncode"
        Me.CheckBoxReEncode.Size = New System.Drawing.Size(142, 17)
        Me.CheckBoxReEncode.TabIndex = 21
        Me.CheckBoxReEncode.Text = "Encode Images to Video"
        Me.CheckBoxReEncode.UseVisualStyleBackColor = True
        Me.CheckBoxDVDIso.AutoSize = True
        Me.CheckBoxDVDIso.Location = New System.Drawing.Point(157, 132)
        Me.CheckBoxDVDIso.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDVDIso.Name = "CheckBoxDVDIso"
        Me.CheckBoxDVDIso.Size = New System.Drawing.Size(44, 17)
        Me.CheckBoxDVDIso.TabIndex = 25
        Me.CheckBoxDVDIso.Text = "ISO"
        Me.CheckBoxDVDIso.UseVisualStyleBackColor = True
        Me.LabelQaacQuality.AutoSize = True
        Me.LabelQaacQuality.Location = New System.Drawing.Point(27, 177)
        Me.LabelQaacQuality.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelQaacQuality.Name = "LabelQaacQuality"
        Me.LabelQaacQuality.Size = New System.Drawing.Size(66, 13)
        Me.LabelQaacQuality.TabIndex = 29
        Me.LabelQaacQuality.Text = "AAC Quality:"
        Me.ComboBoxQaacQuality.FormattingEnabled = True
        Me.ComboBoxQaacQuality.Items.AddRange(New Object() {"Highest", "High", "Medium", "Low", "Lowest"})
        Me.ComboBoxQaacQuality.Location = New System.Drawing.Point(118, 175)
        Me.ComboBoxQaacQuality.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxQaacQuality.Name = "ComboBoxQaacQuality"
        Me.ComboBoxQaacQuality.Size = New System.Drawing.Size(98, 21)
        Me.ComboBoxQaacQuality.TabIndex = 30
        Me.CheckBoxMKVWriteCD.AutoSize = True
        Me.CheckBoxMKVWriteCD.Location = New System.Drawing.Point(27, 152)
        Me.CheckBoxMKVWriteCD.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMKVWriteCD.Name = "CheckBoxMKVWriteCD"
        Me.CheckBoxMKVWriteCD.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxMKVWriteCD.TabIndex = 26
        Me.CheckBoxMKVWriteCD.Text = "Write to CD"
        Me.CheckBoxMKVWriteCD.UseVisualStyleBackColor = True
        Me.ComboBoxVideoDVD.FormattingEnabled = True
        Me.ComboBoxVideoDVD.Items.AddRange(New Object() {"NTSC (720x480) - 4:3", "NTSC (720x480) - 16:9", "PAL (720x576) - 4:3", "PAL (720x576) - 16:9"})
        Me.ComboBoxVideoDVD.Location = New System.Drawing.Point(9, 46)
        Me.ComboBoxVideoDVD.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxVideoDVD.Name = "ComboBoxVideoDVD"
        Me.ComboBoxVideoDVD.Size = New System.Drawing.Size(207, 21)
        Me.ComboBoxVideoDVD.TabIndex = 16
        Me.CheckBoxMKVReTag.AutoSize = True
        Me.CheckBoxMKVReTag.Location = New System.Drawing.Point(157, 132)
        Me.CheckBoxMKVReTag.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMKVReTag.Name = "CheckBoxMKVReTag"
        Me.CheckBoxMKVReTag.Size = New System.Drawing.Size(62, 17)
        Me.CheckBoxMKVReTag.TabIndex = 24
        Me.CheckBoxMKVReTag.Text = "Re-Tag"
        Me.CheckBoxMKVReTag.UseVisualStyleBackColor = True
        Me.CheckBoxMKV4GB.AutoSize = True
        Me.CheckBoxMKV4GB.Location = New System.Drawing.Point(27, 153)
        Me.CheckBoxMKV4GB.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMKV4GB.Name = "CheckBoxMKV4GB"
        Me.CheckBoxMKV4GB.Size = New System.Drawing.Size(69, 17)
        Me.CheckBoxMKV4GB.TabIndex = 26
        Me.CheckBoxMKV4GB.Text = "4Gb Split"
        Me.CheckBoxMKV4GB.UseVisualStyleBackColor = True
        Me.ComboBoxQaacType.FormattingEnabled = True
        Me.ComboBoxQaacType.Items.AddRange(New Object() {"AAC: Variable Bitrate (CVBR)", "AAC: Variable Bitrate (TVBR)", "AAC: Average Bitrate (ABR)", "AAC: Constant Bitrate (CBR)", "ALAC: Apple Lossless Audio"})
        Me.ComboBoxQaacType.Location = New System.Drawing.Point(27, 152)
        Me.ComboBoxQaacType.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxQaacType.Name = "ComboBoxQaacType"
        Me.ComboBoxQaacType.Size = New System.Drawing.Size(189, 21)
        Me.ComboBoxQaacType.TabIndex = 28
        Me.CheckBoxSplitAudioInFiles.AutoSize = True
        Me.CheckBoxSplitAudioInFiles.Location = New System.Drawing.Point(350, 303)
        Me.CheckBoxSplitAudioInFiles.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxSplitAudioInFiles.Name = "CheckBoxSplitAudioInFiles"
        Me.CheckBoxSplitAudioInFiles.Size = New System.Drawing.Size(82, 17)
        Me.CheckBoxSplitAudioInFiles.TabIndex = 32
        Me.CheckBoxSplitAudioInFiles.Text = "Split In Files"
        Me.CheckBoxSplitAudioInFiles.UseVisualStyleBackColor = True
        Me.LabelCopyright.AutoSize = True
        Me.LabelCopyright.Location = New System.Drawing.Point(9, 455)
        Me.LabelCopyright.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.Size = New System.Drawing.Size(39, 13)
        Me.LabelCopyright.TabIndex = 50
        Me.LabelCopyright.Text = "Label1"
        Me.CheckBoxRenameFiles.AutoSize = True
        Me.CheckBoxRenameFiles.Location = New System.Drawing.Point(366, 323)
        Me.CheckBoxRenameFiles.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxRenameFiles.Name = "CheckBoxRenameFiles"
        Me.CheckBoxRenameFiles.Size = New System.Drawing.Size(66, 17)
        Me.CheckBoxRenameFiles.TabIndex = 33
        Me.CheckBoxRenameFiles.Text = "Rename"
        Me.CheckBoxRenameFiles.UseVisualStyleBackColor = True
        Me.LabelSize.Location = New System.Drawing.Point(272, 49)
        Me.LabelSize.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelSize.Name = "LabelSize"
        Me.LabelSize.Size = New System.Drawing.Size(179, 21)
        Me.LabelSize.TabIndex = 3
        Me.LabelSize.Text = "LabelSize"
        Me.LabelSize.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CheckBoxReTag.AutoSize = True
        Me.CheckBoxReTag.Location = New System.Drawing.Point(350, 364)
        Me.CheckBoxReTag.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxReTag.Name = "CheckBoxReTag"
        Me.CheckBoxReTag.Size = New System.Drawing.Size(62, 17)
        Me.CheckBoxReTag.TabIndex = 25
        Me.CheckBoxReTag.Text = "Re-Tag"
        Me.CheckBoxReTag.UseVisualStyleBackColor = True
        Me.ButtonImageCopy.AutoSize = True
        Me.ButtonImageCopy.Location = New System.Drawing.Point(944, 125)
        Me.ButtonImageCopy.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonImageCopy.Name = "ButtonImageCopy"
        Me.ButtonImageCopy.Size = New System.Drawing.Size(49, 23)
        Me.ButtonImageCopy.TabIndex = 13
        Me.ButtonImageCopy.Text = "Copy"
        Me.ButtonImageCopy.UseVisualStyleBackColor = True
        Me.CheckBoxBlur.AutoSize = True
        Me.CheckBoxBlur.Location = New System.Drawing.Point(260, 401)
        Me.CheckBoxBlur.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxBlur.Name = "CheckBoxBlur"
        Me.CheckBoxBlur.Size = New System.Drawing.Size(44, 17)
        Me.CheckBoxBlur.TabIndex = 40
        Me.CheckBoxBlur.Text = "Blur"
        Me.CheckBoxBlur.UseVisualStyleBackColor = True
        Me.TrackBarBlur.Location = New System.Drawing.Point(256, 277)
        Me.TrackBarBlur.Margin = New System.Windows.Forms.Padding(2)
        Me.TrackBarBlur.Maximum = 300
        Me.TrackBarBlur.Minimum = 1
        Me.TrackBarBlur.Name = "TrackBarBlur"
        Me.TrackBarBlur.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.TrackBarBlur.Size = New System.Drawing.Size(45, 118)
        Me.TrackBarBlur.TabIndex = 39
        Me.TrackBarBlur.TabStop = False
        Me.TrackBarBlur.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackBarBlur.Value = 1
        Me.TextBoxBlur.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxBlur.Location = New System.Drawing.Point(306, 402)
        Me.TextBoxBlur.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxBlur.Name = "TextBoxBlur"
        Me.TextBoxBlur.ReadOnly = True
        Me.TextBoxBlur.Size = New System.Drawing.Size(26, 13)
        Me.TextBoxBlur.TabIndex = 32
        Me.TextBoxBlur.TabStop = False
        Me.ButtonThumbnail.AutoSize = True
        Me.ButtonThumbnail.ContextMenuStrip = Me.ContextMenuStripThumbnail
        Me.ButtonThumbnail.Location = New System.Drawing.Point(867, 44)
        Me.ButtonThumbnail.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonThumbnail.Name = "ButtonThumbnail"
        Me.ButtonThumbnail.Size = New System.Drawing.Size(75, 23)
        Me.ButtonThumbnail.TabIndex = 5
        Me.ButtonThumbnail.Text = "Thumbnail..."
        Me.ButtonThumbnail.UseVisualStyleBackColor = True
        Me.ContextMenuStripThumbnail.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.AddOnDefaultBackgroundToolStripMenuItem, Me.ToolStripSeparator7, Me.CopyToolStripMenuItem, Me.CopyToAllBeowToolStripMenuItem, Me.ToolStripSeparator8, Me.DeleteToolStripMenuItem, Me.ClearAllToolStripMenuItem, Me.ToolStripSeparator9, Me.AutoGenerateToolStripMenuItem})
        Me.ContextMenuStripThumbnail.Name = "ContextMenuStripThumbnail"
        Me.ContextMenuStripThumbnail.Size = New System.Drawing.Size(224, 176)
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.AddToolStripMenuItem.Text = "Add"
        Me.AddOnDefaultBackgroundToolStripMenuItem.Name = "AddOnDefaultBackgroundToolStripMenuItem"
        Me.AddOnDefaultBackgroundToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.AddOnDefaultBackgroundToolStripMenuItem.Text = "Add On Default Background"
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(220, 6)
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        Me.CopyToAllBeowToolStripMenuItem.Name = "CopyToAllBeowToolStripMenuItem"
        Me.CopyToAllBeowToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.CopyToAllBeowToolStripMenuItem.Text = "Copy To All Below"
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(220, 6)
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        Me.ClearAllToolStripMenuItem.Name = "ClearAllToolStripMenuItem"
        Me.ClearAllToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.ClearAllToolStripMenuItem.Text = "Clear All"
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(220, 6)
        Me.AutoGenerateToolStripMenuItem.Name = "AutoGenerateToolStripMenuItem"
        Me.AutoGenerateToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.AutoGenerateToolStripMenuItem.Text = "Auto Generate"
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(347, 404)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Flac Level :"
        Me.ComboBoxFlacLevel.FormattingEnabled = True
        Me.ComboBoxFlacLevel.Items.AddRange(New Object() {"8", "7", "6", "5", "4", "3", "2", "1", "0"})
        Me.ComboBoxFlacLevel.Location = New System.Drawing.Point(412, 402)
        Me.ComboBoxFlacLevel.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxFlacLevel.Name = "ComboBoxFlacLevel"
        Me.ComboBoxFlacLevel.Size = New System.Drawing.Size(31, 21)
        Me.ComboBoxFlacLevel.TabIndex = 38
        Me.CheckBoxFlacExport.AutoSize = True
        Me.CheckBoxFlacExport.Location = New System.Drawing.Point(350, 384)
        Me.CheckBoxFlacExport.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxFlacExport.Name = "CheckBoxFlacExport"
        Me.CheckBoxFlacExport.Size = New System.Drawing.Size(95, 17)
        Me.CheckBoxFlacExport.TabIndex = 36
        Me.CheckBoxFlacExport.Text = "Export To Flac"
        Me.CheckBoxFlacExport.UseVisualStyleBackColor = True
        Me.ButtonCollapseAll.AutoSize = True
        Me.ButtonCollapseAll.Location = New System.Drawing.Point(187, 44)
        Me.ButtonCollapseAll.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonCollapseAll.Name = "ButtonCollapseAll"
        Me.ButtonCollapseAll.Size = New System.Drawing.Size(71, 23)
        Me.ButtonCollapseAll.TabIndex = 2
        Me.ButtonCollapseAll.Text = "Collapse All"
        Me.ButtonCollapseAll.UseVisualStyleBackColor = True
        Me.ButtonExpandAll.AutoSize = True
        Me.ButtonExpandAll.Location = New System.Drawing.Point(116, 44)
        Me.ButtonExpandAll.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonExpandAll.Name = "ButtonExpandAll"
        Me.ButtonExpandAll.Size = New System.Drawing.Size(67, 23)
        Me.ButtonExpandAll.TabIndex = 1
        Me.ButtonExpandAll.Text = "Expand All"
        Me.ButtonExpandAll.UseVisualStyleBackColor = True
        Me.CheckBoxUseCurrentSplit.AutoSize = True
        Me.CheckBoxUseCurrentSplit.Location = New System.Drawing.Point(366, 344)
        Me.CheckBoxUseCurrentSplit.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxUseCurrentSplit.Name = "CheckBoxUseCurrentSplit"
        Me.CheckBoxUseCurrentSplit.Size = New System.Drawing.Size(82, 17)
        Me.CheckBoxUseCurrentSplit.TabIndex = 34
        Me.CheckBoxUseCurrentSplit.Text = "Use Current"
        Me.CheckBoxUseCurrentSplit.UseVisualStyleBackColor = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(1001, 488)
        Me.Controls.Add(Me.CheckBoxUseCurrentSplit)
        Me.Controls.Add(Me.ButtonCollapseAll)
        Me.Controls.Add(Me.ButtonExpandAll)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ComboBoxFlacLevel)
        Me.Controls.Add(Me.CheckBoxFlacExport)
        Me.Controls.Add(Me.TextBoxBlur)
        Me.Controls.Add(Me.TrackBarBlur)
        Me.Controls.Add(Me.CheckBoxBlur)
        Me.Controls.Add(Me.CheckBoxReTag)
        Me.Controls.Add(Me.ButtonThumbnail)
        Me.Controls.Add(Me.LabelSize)
        Me.Controls.Add(Me.ButtonImageCopy)
        Me.Controls.Add(Me.CheckBoxRenameFiles)
        Me.Controls.Add(Me.CheckBoxSplitAudioInFiles)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.LabelCopyright)
        Me.Controls.Add(Me.AudioEdit)
        Me.Controls.Add(Me.PictureBoxAudio1)
        Me.Controls.Add(Me.AudioDelete)
        Me.Controls.Add(Me.AudioList)
        Me.Controls.Add(Me.ImageDelete)
        Me.Controls.Add(Me.CUESplit)
        Me.Controls.Add(Me.PictureBoxImages1)
        Me.Controls.Add(Me.AudioDown)
        Me.Controls.Add(Me.AudioUp)
        Me.Controls.Add(Me.ImageDown)
        Me.Controls.Add(Me.ImageUp)
        Me.Controls.Add(Me.SelectImages)
        Me.Controls.Add(Me.ImageList)
        Me.Controls.Add(Me.ClearImageList)
        Me.Controls.Add(Me.ClearAudioList)
        Me.Controls.Add(Me.SelectAudio)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "AudioMuxer"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AudioMuxer"
        CType(Me.PictureBoxImages1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxAudio1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.TrackBarBlur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripThumbnail.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region

End Class

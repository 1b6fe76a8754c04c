' Sets up the audio conversion dialog and its input list. On load it centres itself over its owner
' or the primary screen. It then fills the option controls from glb values that outlive each
' opening, seeding them with defaults only on the first opening, and sets enable states and
' tooltips. Files picked in the open dialog go to AddAudioFiles, which asks GetMediaInfo for ten
' fields per file and turns the answer into one tree node per file with one child describing its
' audio. Files whose answer is an error or has too few fields are skipped and listed together in
' one warning. Every close of the form calls StopDTSHDEncoder.
Partial Public Class AudioToolBox
    Inherits System.Windows.Forms.Form

#Region "Form Events"
    Private Sub AudioToolBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont
        Dim FormX As Double
        Dim FormY As Double

        ' The form is centred on the owner when there is one, else on the primary screen's working
        ' area. For example, an owner at X 100 that is 800 wide, with a form 400 wide, gives FormX
        ' = 100 + 400 - 200 = 300. The screen branch uses only the working area's size, not its
        ' origin.
        If Not Me.Owner Is Nothing Then
            FormX = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            FormY = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        Else
            FormX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            FormY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        ' The centred coordinates pass through AudioMuxer.AdjustPositionOnScreen before they are
        ' applied, and the Double values are converted to integers when the Point is built.
        AudioMuxer.AdjustPositionOnScreen(FormX, FormY)
        Me.Location = New Point(FormX, FormY)
        Me.TreeViewAudio.ContextMenuStrip = Me.ContextMenuStrip1

        ' Default options the first time the Audio Conversion tool is opened
        If Not bFirstTimeLoaded Then
            ' The flag is set first, so this block runs only while it is still unset and later
            ' openings restore whatever the glb values hold. The qaac and resampling defaults are
            ' copied from AudioMuxer only here, so later changes there do not reach these saved
            ' values.
            bFirstTimeLoaded = True
            glbRBSourceDirectory = True
            glbTextBoxDirectory = ""
            glbCheckBoxOverwrite = True
            glbComboBoxAC3kbps = "448"
            glbComboBoxDTSkbps = "1536"
            glbComboBoxQaacType = AudioMuxer.glbQaacType
            glbComboBoxQaacQuality = AudioMuxer.glbQaacQuality
            glbResampling = AudioMuxer.glbResamplingMethod
            glbComboBoxWavBitDepth = "24"
            glbComboBoxWavSample = "48000"
            glbComboBoxDTSHDSample = "48000"
            glbComboBoxRemix = "to Stereo"
            glbWavType = 0
            glbComboBoxSpecWebResample = "48000"
        End If

        ' Options kept from the previous opening
        Me.TextBoxDirectory.Text = glbTextBoxDirectory
        ' Each control is loaded from its glb value. For the combo boxes the stored text is looked
        ' up with Items.IndexOf, and text that is not in the list gives -1, which leaves that box
        ' with no selection.
        Me.RBSourceDirectory.Checked = glbRBSourceDirectory
        Me.RBSpecificDirectory.Checked = glbRBSpecificDirectory
        Me.CheckBoxOverwrite.Checked = glbCheckBoxOverwrite
        Me.CheckBoxAddToList.Checked = glbCheckBoxAddToList
        Me.CheckBoxRemix.Checked = glbCheckBoxRemix
        Me.CheckBoxWavBitDepth.Checked = glbWavBitDepth
        Me.CheckBoxWavResample.Checked = glbWavResample
        Me.CheckBoxDTSHDResample.Checked = glbDTSHDResample
        Me.CheckBoxLibav.Checked = glbLibav
        Me.CheckBoxArcsoft.Checked = glbArcSoft
        Me.CheckBoxSpecWeb.Checked = glbCheckBoxSpecWeb
        Me.CheckBoxSpecWebResample.Checked = glbCheckBoxSpecWebResample
        Me.ComboBoxAC3kbps.SelectedIndex = Me.ComboBoxAC3kbps.Items.IndexOf(glbComboBoxAC3kbps)
        Me.ComboBoxDTSkbps.SelectedIndex = Me.ComboBoxDTSkbps.Items.IndexOf(glbComboBoxDTSkbps)
        Me.ComboBoxQaacType.SelectedIndex = Me.ComboBoxQaacType.Items.IndexOf(glbComboBoxQaacType)
        Me.ComboBoxQaacQuality.SelectedIndex = Me.ComboBoxQaacQuality.Items.IndexOf(glbComboBoxQaacQuality)
        Me.ComboBoxResampling.SelectedIndex = Me.ComboBoxResampling.Items.IndexOf(glbResampling)
        Me.ComboBoxWavBitDepth.SelectedIndex = Me.ComboBoxWavBitDepth.Items.IndexOf(glbComboBoxWavBitDepth)
        Me.ComboBoxWavSample.SelectedIndex = Me.ComboBoxWavSample.Items.IndexOf(glbComboBoxWavSample)
        Me.ComboBoxDTSHDSample.SelectedIndex = Me.ComboBoxDTSHDSample.Items.IndexOf(glbComboBoxDTSHDSample)
        Me.ComboBoxRemix.SelectedIndex = Me.ComboBoxRemix.Items.IndexOf(glbComboBoxRemix)
        ' The Wav type is kept as an index rather than as item text, so it is assigned without a
        ' lookup.
        Me.ComboBoxWavType.SelectedIndex = glbWavType
        Me.ComboBoxSpecWebResample.SelectedIndex = Me.ComboBoxSpecWebResample.Items.IndexOf(glbComboBoxSpecWebResample)
        ' The Flac level is read from AudioMuxer.glbFlacLevel on every opening, not from a value
        ' kept by this form.
        Me.ComboBoxFlacLevel.SelectedIndex = Me.ComboBoxFlacLevel.Items.IndexOf(AudioMuxer.glbFlacLevel)
        ' SpecWeb options only with SpecWeb Surround
        Me.ButtonSpecWebSettings.Enabled = Me.CheckBoxSpecWeb.Checked
        Me.CheckBoxSpecWebResample.Enabled = Me.CheckBoxSpecWeb.Checked
        Me.ComboBoxSpecWebResample.Enabled = Me.CheckBoxSpecWeb.Checked

        Me.ToolTip1.SetToolTip(Me.ButtonDTSWav, "DTS stream in a Wav file (44100Hz) to be burned on an audio CD")
        Me.ToolTip1.SetToolTip(Me.ButtonMonoWavs, "One mono Wav file per channel")
        Me.ToolTip1.SetToolTip(Me.CheckBoxLibav, "Decode DTS streams with the libav DTS Decoder")
        Me.ToolTip1.SetToolTip(Me.CheckBoxArcsoft, "Decode DTS streams with the ArcSoft DTS Decoder")
        Me.ToolTip1.SetToolTip(Me.ButtonSpecWebInfo, "SpecWeb converts stereo Flac or Wav files to 5.1 surround")
        Me.ToolTip1.SetToolTip(Me.CheckBoxAddToList, "Add the created files to the AudioMuxer input list")
    End Sub

    Private Sub AudioToolBox_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' This runs on every close, including a close through Cancel_Button, so whatever
        ' StopDTSHDEncoder stops is not left running once the dialog is gone.
        StopDTSHDEncoder()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' DialogResult is set before Close so that a caller that showed the form modally reads
        ' Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

#Region "Audio List"
    Private Sub SelectAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAudio.Click
        ' The shared dialog is reconfigured on each click so that settings from an earlier use do
        ' not carry over, and FileName is cleared so no earlier pick is preselected.
        With Me.GetAudioDialog
            .FileName = ""
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DereferenceLinks = True
            .Tag = False

            ' Same formats as the drag & drop of the list
            If AudioMuxer.glbQaacPath = "" Or AudioMuxer.glbNeroDecoderPath = "" Then
                ' This list is used when either the qaac path or the Nero decoder path is empty.
                ' It is the else branch's list without the aac, m4a and mp4 patterns.
                .Filter = "Compatible Audio Files (*.ac3, *.aif, *.cpt, *.dts, *.dtshd, *.flac, *.mka, *.mkv, *.mlp, *.mp3, *.mpg, *.ogg, *.thd, *.thd+ac3, *.w64, *.wav, *.wv)|" _
                        & "*.ac3;*.aif;*.cpt;*.dts;*.dtshd;*.flac;*.mka;*.mkv;*.mlp;*.mp3;*.mpg;*.ogg;*.thd;*.thd+ac3;*.w64;*.wav;*.wv"
            Else
                .Filter = "Compatible Audio Files (*.aac, *.ac3, *.aif, *.cpt, *.dts, *.dtshd, *.flac, *.m4a, *.mka, *.mkv, *.mlp, *.mp3, *.mp4, *.mpg, *.ogg, *.thd, *.thd+ac3, *.w64, *.wav, *.wv)|" _
                        & "*.aac;*.ac3;*.aif;*.cpt;*.dts;*.dtshd;*.flac;*.m4a;*.mka;*.mkv;*.mlp;*.mp3;*.mp4;*.mpg;*.ogg;*.thd;*.thd+ac3;*.w64;*.wav;*.wv"
            End If
            ' With Multiselect on, every chosen path reaches AddAudioFiles in a single call
            ' through FileNames.
            .Multiselect = True
            .RestoreDirectory = False
            .ShowHelp = True
            .ShowReadOnly = False
            .Title = "Select Audio files"
            .ValidateNames = True

            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                AddAudioFiles(.FileNames, "")
            End If
        End With
    End Sub

    ' Add a node per file: Text = file, Nodes(0) = info of its (first) audio stream
    ' Info: codec[ (+core)][ (NNbits)] | NNNNNHz | bitrate | NCh[ (channel positions)][ | ID n]
    Private Sub AddAudioFiles(ByVal files() As String, ByVal strArg As String)
        Dim strInfo As String
        Dim strFields() As String
        Dim strCodec As String
        Dim strErrorFiles As String = ""
        Dim NewNode As TreeNode = Nothing
        Dim AudioNode As TreeNode

        ' The wait cursor covers the whole loop because each file runs MediaInfo and blocks until
        ' it exits.
        Me.Cursor = Cursors.WaitCursor
        For Each strFile As String In files
            ' Values come back joined by " | " in the order asked for here: 0 format, 1 format
            ' profile, 2 codec info, 3 bit depth, 4 sample rate, 5 bit rate, 6 channels, 7 channel
            ' positions, 8 id, 9 general format.
            strInfo = GetMediaInfo(strFile, "format|formatprofile|codecinfo|bitdepth|samplerate|bitrate|channels|channelpositions|id|formatgeneral", False, False)
            strFields = Split(strInfo, " | ")
            ' An error string, or an answer with fewer than ten fields, skips the file. An empty
            ' answer splits into one empty field with upper bound 0, so it lands here too.
            If strInfo.StartsWith("<ERROR>") Or UBound(strFields) < 9 Then
                strErrorFiles = strErrorFiles & strFile & vbCrLf
            Else
                strCodec = strFields(0)
                ' PCM becomes "PCM-" plus the codec info when that is set. Unless the general
                ' format is Wave, the general format is also put in front; for example, an empty
                ' codec info in a Matroska file gives "Matroska - PCM".
                If strCodec = "PCM" Then
                    If strFields(2) <> "" Then strCodec = "PCM-" & strFields(2)
                    If strFields(9).ToLower <> "wave" Then
                        strCodec = strFields(9) & " - " & strCodec
                    End If
                ElseIf strCodec = "DTS" And strFields(1) <> "" Then
                    ' Only the part of the profile before the first " / " is kept; for example,
                    ' profile "MA / Core" gives "DTS-MA", and the Core check below then appends "
                    ' (+core)".
                    strCodec = "DTS-" & Split(strFields(1), " / ")(0)
                ElseIf strCodec = "Vorbis" Then
                    strCodec = "OGG - Vorbis"
                End If
                If strFields(1).Contains("Core") Or strFields(0).Contains(" / ") Then
                    strCodec = strCodec & " (+core)"
                End If
                If strFields(3) <> "" Then
                    strCodec = strCodec & " (" & strFields(3) & "bits)"
                End If
                ' Continuing the DTS example with bit depth 24, sample rate 48000, bit rate "1509
                ' kb/s", 6 channels, positions "3/2/0.1", general format Matroska and id 2, the
                ' child text ends as "DTS-MA (+core) (24bits) | 48000Hz | 1509 kb/s | 6Ch
                ' (3/2/0.1) | ID 2".
                strCodec = strCodec & " | " & strFields(4) & "Hz | " & strFields(5) & " | " & strFields(6) & "Ch"
                If strFields(7) <> "" Then
                    strCodec = strCodec & " (" & strFields(7) & ")"
                End If
                ' Stream number of a track in a MKV/MKA or MPG (ExtractAudioID)
                If strFields(9) = "Matroska" Or strFields(9) = "MPEG-PS" Then
                    strCodec = strCodec & " | ID " & strFields(8)
                End If

                ' The parent node's text is the file path and the description is its only child,
                ' which shows image 1 in both its normal and selected state.
                AudioNode = TreeViewAudio.Nodes.Add(strFile)
                AudioNode.Nodes.Add(strCodec)
                AudioNode.Nodes(0).ImageIndex = 1
                AudioNode.Nodes(0).SelectedImageIndex = 1
                ' Only the first file added in this call is remembered; it is selected and
                ' scrolled into view after the loop.
                If NewNode Is Nothing Then NewNode = AudioNode
            End If
        Next
        Me.Cursor = Cursors.Default

        If Not NewNode Is Nothing Then
            TreeViewAudio.SelectedNode = NewNode
            NewNode.EnsureVisible()
        End If
        TreeViewAudio.Focus()
        ' Failures are gathered and reported once, after all files have been processed, so one
        ' unreadable file does not stop the rest.
        If strErrorFiles <> "" Then
            MsgBox("No audio stream found in :" & vbCrLf & vbCrLf & strErrorFiles, MsgBoxStyle.Exclamation, "Error Message")
        End If
    End Sub
#End Region

End Class

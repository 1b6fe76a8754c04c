' Handles the controls of the audio conversion window. Each output button checks through shared
' AudioMuxer flags and paths that its encoder is available, then hands a target extension to
' PrepareAndRunToDoList. Where glbDTSEncoder is set, the DTS buttons first call IsSurCodeRunning.
' Checkbox and combo handlers copy control state into glb settings and keep exclusive options
' apart, ordering their assignments so that the change events they raise on each other settle
' without looping. TreeViewAudio holds one top node per input file, whose first child holds media
' info text. Its handlers accept dropped files, delete nodes, expand and collapse, show reports
' and prune the list for CheckBoxSpecWeb.
Imports System.IO
Imports System.Threading

Partial Public Class AudioToolBox
    Inherits System.Windows.Forms.Form

    'Is DTSEncoder already running!
    Private Function IsSurCodeRunning() As Boolean
        ' Test if the DTS Encoder is already running
        Dim p As Process
        ' Filled through the ByRef argument of GetWindowThreadProcessId.
        Dim processid As Integer
        Dim ptr As New IntPtr(0)

        ' Finds a top-level window by its exact title, whatever its class. Zero means none is
        ' open, so the encoder may start.
        ptr = AudioMuxer.FindWindow(Nothing, "DTS Encoder")
        If ptr <> 0 Then
            ' Yes tries to end every such process. No returns True, which the callers read as
            ' "still running", so they do not start.
            If MsgBox("An instance of the DTS Encoder is already running. Can this instance be terminated?" + vbCrLf + _
                       vbCrLf + "Press Yes to automatically end the DTS Encoder or No to return back to the Audio Conversion tool.", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                ' End all instance of DTS Encoder
                While ptr <> 0
                    ' Try to get the DTSencode PID. This happen when outil crash.
                    Try
                        ' Each pass ends the process that owns the window found, waits, then
                        ' searches again. The loop only ends once no window with that title
                        ' remains or a kill is refused.
                        AudioMuxer.GetWindowThreadProcessId(ptr, processid)
                        p = Process.GetProcessById(processid)
                        p.Kill()
                    Catch ex As System.ComponentModel.Win32Exception
                        ' it cannot be ended (e.g. access denied): back to the Audio Conversion tool
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error message")
                        Return True
                    Catch ex As Exception
                        ' do nothing
                    End Try
                    ' Other failures, such as the process exiting before GetProcessById, end up
                    ' here as well. The pause gives a killed process time to close its window
                    ' before the next search.
                    Thread.Sleep(100)
                    ptr = AudioMuxer.FindWindow(Nothing, "DTS Encoder")
                End While
                'we closed all instances of the windows, returning false to be able to start the surcode
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

    'Button Start DTS conversion
    Private Sub ButtonDTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDTS.Click
        ' Check if DTSEncoder has correct codec
        If AudioMuxer.glbDTSEncoder Then
            ' When glbDTSEncoder is set, a conversion starts only if no encoder window was open or
            ' all of them were ended. The glbFreeDTSPath fallback skips that check.
            If Not IsSurCodeRunning() Then
                PrepareAndRunToDoList(".dts")
            End If
        Else
            ' Try with FreeDTS
            If AudioMuxer.glbFreeDTSPath <> "" Then
                PrepareAndRunToDoList(".dts")
            Else
                MsgBox("Conversion cannot start since no compatible DTS Encoder (for DVD) was found.", MsgBoxStyle.Exclamation, "Error message")
            End If
        End If
    End Sub

    'Button start DTS to Wav conversion
    Private Sub ButtonDTSWav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDTSWav.Click
        ' Check if DTSEncoder has correct codec
        If AudioMuxer.glbDTSEncoder Or AudioMuxer.glbDTSCDEncoder Then
            ' Either glbDTSEncoder or glbDTSCDEncoder allows this output; ".dts.wav" is passed as
            ' a single target string.
            If Not IsSurCodeRunning() Then
                PrepareAndRunToDoList(".dts.wav")
            End If
        Else
            ' Try with FreeDTS
            If AudioMuxer.glbFreeDTSPath <> "" Then
                PrepareAndRunToDoList(".dts.wav")
            Else
                MsgBox("Conversion cannot start since no compatible DTS Encoder (for CD) was found.", MsgBoxStyle.Exclamation, "Error message")
            End If
        End If
    End Sub

    'Button start DTSHD conversion
    Private Sub ButtonDTSHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDTSHD.Click
        ' Check if DTSHDEncoder has correct codec
        If AudioMuxer.glbDTSHDEncoder Then
            ' Without glbDTSHDEncoder the click does nothing and shows no message.
            PrepareAndRunToDoList(".dtshd")
        End If
    End Sub

    'Button start AC3 output
    Private Sub ButtonAC3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAC3.Click
        ' This output needs no encoder check here.
        PrepareAndRunToDoList(".ac3")
    End Sub

    ' Start WAV conversions with chosen type
    Private Sub ButtonWav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWav.Click
        ' glbWavType is the WAV type combo's index, set further down. 0 or 1 gives ".wav"; any
        ' other index, including -1 for no selection, gives ".w64".
        If glbWavType = 0 Or glbWavType = 1 Then
            PrepareAndRunToDoList(".wav")
        Else
            PrepareAndRunToDoList(".w64")
        End If
    End Sub

    ' Start AAC conversions
    Private Sub ButtonAAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonQaac.Click
        ' Both a non-empty glbQaacPath and CheckQaacWorking are required before ".m4a" conversions
        ' start. An empty path does nothing.
        If AudioMuxer.glbQaacPath <> "" Then
            If CheckQaacWorking(AudioMuxer.glbQaacPath) Then
                PrepareAndRunToDoList(".m4a")
            End If
        End If
    End Sub

    ' Start Multiple Mono WAV conversions
    Private Sub ButtonMonoWavs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMonoWavs.Click
        PrepareAndRunToDoList(".wavs")
    End Sub

    ' Start FlAC conversions
    Private Sub ButtonFlac_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFlac.Click
        PrepareAndRunToDoList(".flac")
    End Sub

    'remove currently selected item from ToDo List but not if it's running in list
    Private Sub AudioDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudioDelete.Click
        ' Only top-level file nodes can be removed. With a child selected, the tree just receives
        ' focus.
        If TreeViewAudio.SelectedNode Is Nothing Then Exit Sub
        TreeViewAudio.Focus()
        If TreeViewAudio.SelectedNode.Parent Is Nothing Then
            Dim nodeindexselected As Integer = TreeViewAudio.SelectedNode.Index
            TreeViewAudio.Nodes(nodeindexselected).Remove()
            ' Keeps the selection at the same position. Removing index 2 of three nodes leaves
            ' two, so the index is clamped to 1, the new last node.
            If TreeViewAudio.Nodes.Count > 0 Then
                ' Select Previously selected node
                If nodeindexselected > (TreeViewAudio.Nodes.Count - 1) Then
                    nodeindexselected = TreeViewAudio.Nodes.Count - 1
                End If
                ' Drawing is suspended while the selection moves and the view scrolls, so the tree
                ' repaints once.
                TreeViewAudio.BeginUpdate()
                TreeViewAudio.SelectedNode = TreeViewAudio.Nodes(nodeindexselected)
                TreeViewAudio.SelectedNode.EnsureVisible()
                AudioMuxer.SendMessage(TreeViewAudio.Handle, &H114, 7, 0)
                TreeViewAudio.EndUpdate()
            End If
        End If
    End Sub

    ' Clear Audio List
    Private Sub ClearAudioList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAudioList.Click
        ' Removes every node, without confirmation.
        TreeViewAudio.Nodes.Clear()
    End Sub

    ' Checkbox Add To List
    Private Sub CheckBoxAddToList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAddToList.CheckedChanged
        ' Comparing with the glb value first stops a programmatic Checked change that already
        ' matches the stored value from being processed again. The plain checkbox handlers below
        ' follow the same pattern.
        If glbCheckBoxAddToList <> CheckBoxAddToList.Checked Then
            glbCheckBoxAddToList = CheckBoxAddToList.Checked
        End If
    End Sub

    ' Checkbox Remix
    Private Sub CheckBoxRemix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRemix.CheckedChanged
        If glbCheckBoxRemix <> CheckBoxRemix.Checked Then
            ' glbCheckBoxRemix is updated first. Unchecking CheckBoxSpecWeb then raises that box's
            ' own handler, which clears glbCheckBoxSpecWeb and its resample option, so the two
            ' options end up exclusive.
            glbCheckBoxRemix = CheckBoxRemix.Checked
            If glbCheckBoxRemix And glbCheckBoxSpecWeb Then
                CheckBoxSpecWeb.Checked = False
                CheckBoxSpecWebResample.Checked = False
            End If
        End If
    End Sub

    ' Checkbox Overwrite
    Private Sub CheckBoxOverwrite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxOverwrite.CheckedChanged
        If glbCheckBoxOverwrite <> CheckBoxOverwrite.Checked Then
            glbCheckBoxOverwrite = CheckBoxOverwrite.Checked
        End If
    End Sub

    ' Checkbox DTSHDResample pour DTS HD
    Private Sub CheckBoxDTSHDResample_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDTSHDResample.CheckedChanged
        If glbDTSHDResample <> CheckBoxDTSHDResample.Checked Then
            glbDTSHDResample = CheckBoxDTSHDResample.Checked
        End If
    End Sub

    ' Checkbox WavResample Pour Wav output file
    Private Sub CheckBoxWavResample_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxWavResample.CheckedChanged
        If glbWavResample <> CheckBoxWavResample.Checked Then
            glbWavResample = CheckBoxWavResample.Checked
        End If
    End Sub

    ' Checkbox Wav Bit Depth
    Private Sub CheckBoxWavBitDepth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxWavBitDepth.CheckedChanged
        If glbWavBitDepth <> CheckBoxWavBitDepth.Checked Then
            glbWavBitDepth = CheckBoxWavBitDepth.Checked
        End If
    End Sub

    ' Checkbox AAC libav
    Private Sub CheckBoxLibav_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLibav.CheckedChanged
        If glbLibav <> CheckBoxLibav.Checked Then
            ' Libav and Arcsoft are exclusive. The Arcsoft box is unchecked before glbLibav is
            ' updated, so its handler still sees glbLibav as False and does not uncheck Libav in
            ' return.
            If glbArcSoft And CheckBoxArcsoft.Checked Then
                CheckBoxArcsoft.Checked = False
            End If
            glbLibav = CheckBoxLibav.Checked
        End If
    End Sub

    ' Checkbox AAC Arcsoft
    Private Sub CheckBoxArcsoft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxArcsoft.CheckedChanged
        If glbArcSoft <> CheckBoxArcsoft.Checked Then
            ' Mirrors the Libav handler: glbArcSoft changes only after the Libav box is unchecked,
            ' which stops the two handlers from bouncing.
            If glbLibav And CheckBoxLibav.Checked Then
                CheckBoxLibav.Checked = False
            End If
            glbArcSoft = CheckBoxArcsoft.Checked
        End If
    End Sub

    ' Button Browse directory option 
    Private Sub TextBoxDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDirectory.Click
        With FolderBrowserForConversion
            ' bWhile turns True once a writable folder is chosen, and bCancel when the dialog is
            ' cancelled. Either ends the loop, so choosing an unwritable folder reopens the
            ' dialog.
            Dim bWhile As Boolean = False
            Dim bCancel As Boolean = False

            .ShowNewFolderButton = True
            .SelectedPath = TextBoxDirectory.Text
            .Description = "Select Folder to Store the Conversion"
            While Not bWhile And Not bCancel
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' The folder is checked before anything is stored, so glbTextBoxDirectory only
                    ' receives folders that pass DirectoryWritable.
                    If DirectoryWritable(.SelectedPath) Then
                        glbTextBoxDirectory = .SelectedPath
                        TextBoxDirectory.Text = glbTextBoxDirectory
                        If Not RBSpecificDirectory.Checked Then
                            ' The glb values are set before the radio buttons, so the
                            ' CheckedChanged raised on RBSourceDirectory finds them matching and
                            ' does not reopen this dialog.
                            glbRBSpecificDirectory = True
                            glbRBSourceDirectory = False
                            RBSpecificDirectory.Checked = glbRBSpecificDirectory
                            RBSourceDirectory.Checked = glbRBSourceDirectory
                        End If
                        RBSpecificDirectory.Focus()
                        bWhile = True
                        ' RBSourceDirectory_CheckedChanged reads this to tell a successful choice
                        ' from a cancel.
                        bDirWritable = True
                    Else
                        MsgBox("""" + .SelectedPath + """ appears not to be writable." + vbCrLf + "Please choose another output location.", MsgBoxStyle.Exclamation, "Error Message")
                    End If
                Else
                    bCancel = True
                End If
            End While
        End With
    End Sub

    ' Radio Button change directory 
    Private Sub RBSourceDirectory_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBSourceDirectory.CheckedChanged
        ' This event fires when RBSourceDirectory is checked and when it is unchecked. The dialog
        ' opens only when the specific-directory option has just become checked and differs from
        ' glbRBSpecificDirectory.
        If RBSpecificDirectory.Checked And Not RBSpecificDirectory.Checked = glbRBSpecificDirectory Then
            ' Reset first, so a True left over from an earlier choice cannot hide a cancel now.
            bDirWritable = False
            TextBoxDirectory_Click(sender, e)
            If Not bDirWritable Then
                ' A cancel or an unwritable choice returns to the source-directory option.
                RBSourceDirectory.Checked = True
                RBSpecificDirectory.Checked = False
            End If
        End If
        ' Runs in every case, so the glb pair always mirrors the final radio state.
        glbRBSourceDirectory = RBSourceDirectory.Checked
        glbRBSpecificDirectory = RBSpecificDirectory.Checked
    End Sub

    ' ComboBoxAC3kbps modification
    Private Sub ComboBoxAC3kbps_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxAC3kbps.SelectedValueChanged
        ' Stores the selected item object itself, or Nothing when no item is selected. The combo
        ' handlers below do the same.
        glbComboBoxAC3kbps = ComboBoxAC3kbps.SelectedItem
    End Sub

    ' ComboBoxDTSkbps modification
    Private Sub ComboBoxDTSkbps_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxDTSkbps.SelectedValueChanged
        glbComboBoxDTSkbps = ComboBoxDTSkbps.SelectedItem
    End Sub

    ' ComboBoxResampling modification
    Private Sub ComboBoxResampling_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxResampling.SelectedValueChanged
        glbResampling = ComboBoxResampling.SelectedItem
    End Sub

    ' ComboBoxDTSHDSample modification
    Private Sub ComboBoxDTSHDSample_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxDTSHDSample.SelectedIndexChanged
        glbComboBoxDTSHDSample = ComboBoxDTSHDSample.SelectedItem
    End Sub

    ' ComboBoxWavBitDepth modification
    Private Sub ComboBoxWavBitDepth_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxWavBitDepth.SelectedValueChanged
        glbComboBoxWavBitDepth = ComboBoxWavBitDepth.SelectedItem
    End Sub

    ' ComboBoxWavSample modification
    Private Sub ComboBoxWavSample_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxWavSample.SelectedIndexChanged
        glbComboBoxWavSample = ComboBoxWavSample.SelectedItem
    End Sub

    ' ComboboxRemix
    Private Sub ComboBoxRemix_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxRemix.SelectedIndexChanged
        glbComboBoxRemix = ComboBoxRemix.SelectedItem
    End Sub

    ' ComboboxFlacLevel
    Private Sub ComboBoxFlacLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxFlacLevel.SelectedIndexChanged
        ' Stored on the shared AudioMuxer field, whose default is "8".
        AudioMuxer.glbFlacLevel = ComboBoxFlacLevel.SelectedItem
    End Sub
    ' ComboboxWavetype
    Private Sub ComboBoxWavType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxWavType.SelectedIndexChanged
        ' Stores the index rather than the item; ButtonWav_Click compares it with 0 and 1.
        glbWavType = ComboBoxWavType.SelectedIndex
    End Sub

    ' Check if ALAC is requested to disable quality level
    Private Sub ComboBoxQaacType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxQaacType.SelectedIndexChanged
        glbComboBoxQaacType = ComboBoxQaacType.SelectedItem
        ' ALAC types disable the quality controls, and any other type enables them again.
        If glbComboBoxQaacType.StartsWith("ALAC") Then
            ComboBoxQaacQuality.Enabled = False
            LabelQaacQuality.Enabled = False
        Else
            ComboBoxQaacQuality.Enabled = True
            LabelQaacQuality.Enabled = True
        End If
    End Sub

    ' ComboBoxQaacQuality modification
    Private Sub ComboBoxQaacQuality_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxQaacQuality.SelectedIndexChanged
        glbComboBoxQaacQuality = ComboBoxQaacQuality.SelectedItem
    End Sub

    Private Sub TreeViewAudio_AfterCollapse(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewAudio.AfterCollapse
        ' Expanding or collapsing a node also selects it.
        TreeViewAudio.SelectedNode = e.Node
    End Sub

    Private Sub TreeViewAudio_AfterExpand(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewAudio.AfterExpand
        TreeViewAudio.SelectedNode = e.Node
    End Sub

    Private Sub ButtonExpandAll_Click(sender As Object, e As EventArgs) Handles ButtonExpandAll.Click
        Dim NodeIndexSelected As Integer
        ' On an empty tree nothing happens.
        If TreeViewAudio.Nodes.Count > 0 Then
            If TreeViewAudio.SelectedNode Is Nothing Then
                NodeIndexSelected = 0
            ElseIf TreeViewAudio.SelectedNode.Parent Is Nothing Then
                ' This is a category node
                NodeIndexSelected = TreeViewAudio.SelectedNode.Index
            Else
                ' This is a source node
                NodeIndexSelected = TreeViewAudio.SelectedNode.Parent.Index
            End If
            ' Whatever was selected, the selection lands on its top-level node, or on the first
            ' node when nothing was selected. Updates are suspended so that expanding every node
            ' repaints only once.
            TreeViewAudio.BeginUpdate()
            TreeViewAudio.ExpandAll()
            TreeViewAudio.SelectedNode = TreeViewAudio.Nodes(NodeIndexSelected)
            TreeViewAudio.SelectedNode.EnsureVisible()
            TreeViewAudio.Focus()
            TreeViewAudio.Refresh()
            TreeViewAudio.EndUpdate()
        End If
    End Sub

    Private Sub ButtonCollapseAll_Click(sender As Object, e As EventArgs) Handles ButtonCollapseAll.Click
        Dim NodeIndexSelected As Integer
        If TreeViewAudio.Nodes.Count > 0 Then
            If TreeViewAudio.SelectedNode Is Nothing Then
                NodeIndexSelected = 0
            ElseIf TreeViewAudio.SelectedNode.Parent Is Nothing Then
                ' This is a category node
                NodeIndexSelected = TreeViewAudio.SelectedNode.Index
            Else
                ' This is a source node
                NodeIndexSelected = TreeViewAudio.SelectedNode.Parent.Index
            End If
            TreeViewAudio.BeginUpdate()
            TreeViewAudio.CollapseAll()
            ' After collapsing, only top-level nodes are visible, so the selection moves to the
            ' file node that held it.
            TreeViewAudio.SelectedNode = TreeViewAudio.Nodes(NodeIndexSelected)
            TreeViewAudio.SelectedNode.EnsureVisible()
            TreeViewAudio.Focus()
            TreeViewAudio.Refresh()
            TreeViewAudio.EndUpdate()
        End If
    End Sub

    Private Sub TreeViewAudio_DoubleClick(sender As Object, e As EventArgs) Handles TreeViewAudio.DoubleClick
        ' Display Audio Information
        If TreeViewAudio.SelectedNode IsNot Nothing AndAlso TreeViewAudio.SelectedNode.ImageIndex = 5 Then
            ' LogReport is reused as a shared modal window, both for this detail text and for the
            ' log report. Only nodes with ImageIndex 5 open it.
            LogReport.Text = "Information Detail"
            LogReport.TextBoxReport.Text = TreeViewAudio.SelectedNode.Text
            LogReport.ShowDialog()
        End If
    End Sub

    Private Sub TreeViewAudio_DragDrop(sender As Object, e As DragEventArgs) Handles TreeViewAudio.DragDrop
        Dim t As String()
        ' Assign the file names to a string array, in 
        ' case the user has selected multiple files.
        t = CType(e.Data.GetData("FileDrop", False), String())
        ' DragDrop only fires when DragEnter set an effect other than None, so every path here has
        ' passed its extension check.
        AddAudioFiles(t, "")
    End Sub

    Private Sub TreeViewAudio_DragEnter(sender As Object, e As DragEventArgs) Handles TreeViewAudio.DragEnter
        ' Execute only if data object contains FileDrop data.
        Dim ext As String
        Dim okayFormat As Boolean
        Dim t As String()
        ' Handle FileDrop data.
        t = CType(e.Data.GetData("FileDrop", False), String())
        okayFormat = True

        ' t was read before this check and is only used when file-drop data is present.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' A single unsupported file rejects the whole drop, because okayFormat is never reset
            ' inside the loop.
            For index As Integer = 0 To t.Length - 1
                ext = t(index).ToLower
                ' Matching is done on the ending of the lower-cased full path. ".thd+ac3" needs
                ' its own test because it does not end with ".ac3".
                If Not (ext.EndsWith(".aac") Or ext.EndsWith(".ac3") Or ext.EndsWith(".aif") Or _
                    ext.EndsWith(".cpt") Or ext.EndsWith(".dts") Or ext.EndsWith(".dtshd") Or ext.EndsWith(".flac") Or _
                    ext.EndsWith(".m4a") Or ext.EndsWith(".mlp") Or ext.EndsWith(".mka") Or ext.EndsWith(".mkv") Or _
                    ext.EndsWith(".mp3") Or ext.EndsWith(".mp4") Or ext.EndsWith(".mpg") Or ext.EndsWith("ogg") Or _
                    ext.EndsWith(".thd") Or ext.EndsWith(".thd+ac3") Or ext.EndsWith(".wv") Or _
                    ext.EndsWith(".w64") Or ext.EndsWith(".wav")) Then
                    okayFormat = False
                End If

                ' .aac, .m4a and .mp4 files are also refused unless both glbQaacPath and
                ' glbNeroDecoderPath are set. For example, dropping a.wav together with b.m4a
                ' while glbNeroDecoderPath is empty gives None.
                If okayFormat And (AudioMuxer.glbQaacPath = "" Or AudioMuxer.glbNeroDecoderPath = "") And (ext.EndsWith(".aac") Or ext.EndsWith(".m4a") Or ext.EndsWith(".mp4")) Then
                    okayFormat = False
                End If
            Next index
            If okayFormat Then
                e.Effect = DragDropEffects.All
            Else
                e.Effect = DragDropEffects.None
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub ShowLogReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowLogReportToolStripMenuItem.Click
        Dim sreport As String = ""
        Dim indexsource As Integer
        Dim indexaudio As Integer
        ' On an empty tree no report is shown.
        If TreeViewAudio.Nodes.Count <= 0 Then Exit Sub
        For indexsource = 1 To TreeViewAudio.Nodes.Count
            ' The loops are 1-based, hence the -1 on each index. Each file node line starts with
            ' "==> ".
            sreport = sreport + "==> " + TreeViewAudio.Nodes(indexsource - 1).Text + ControlChars.NewLine
            If TreeViewAudio.Nodes(indexsource - 1).Nodes.Count > 0 Then
                For indexaudio = 1 To TreeViewAudio.Nodes(indexsource - 1).Nodes.Count
                    ' Each child line gets "> ", is trimmed and is followed by a blank line.
                    sreport = sreport + "> " + TreeViewAudio.Nodes(indexsource - 1).Nodes(indexaudio - 1).Text.Trim + ControlChars.NewLine + ControlChars.NewLine
                Next
            End If
        Next
        LogReport.Text = "Audio Conversion Log Report"
        LogReport.TextBoxReport.Text = sreport
        LogReport.ShowDialog()
    End Sub

    Private Sub ButtonSpecWebSettings_Click(sender As Object, e As EventArgs) Handles ButtonSpecWebSettings.Click
        ' Rebuilt on every click as the " | "-joined list of the eligible file node texts.
        AudioMuxer.glbArgumentString = ""
        For Indexsource As Integer = 1 To TreeViewAudio.Nodes.Count
            Dim extension As String = TreeViewAudio.Nodes(Indexsource - 1).Text.ToLower
            Dim MediaInfoString As String = TreeViewAudio.Nodes(Indexsource - 1).Nodes(0).Text
            ' Uses the same eligibility test as AllStereoInputFiles: a .flac, .wav or .w64 ending,
            ' and media info text that contains "(2/0/0)" and either "PCM" or "FLAC". Each file
            ' node must have a Nodes(0).
            If (extension.EndsWith(".flac") Or extension.EndsWith(".wav") Or extension.EndsWith(".w64")) AndAlso (MediaInfoString.Contains("(2/0/0)") And (MediaInfoString.Contains("PCM") Or MediaInfoString.Contains("FLAC"))) Then
                If AudioMuxer.glbArgumentString <> "" Then
                    AudioMuxer.glbArgumentString += " | "
                End If
                AudioMuxer.glbArgumentString += TreeViewAudio.Nodes(Indexsource - 1).Text
                ' The .ini file sits beside the audio file with the same base name; for example,
                ' "D:\m\a.flac" gives "D:\m\a.ini".
                Dim SpecWebIniFile As String = AudioMuxer.ReturnBaseFilename(TreeViewAudio.Nodes(Indexsource - 1).Text, True) + ".ini"
                ' An existing .ini file is kept. A missing one is written from the current shared
                ' glbSW settings.
                If Not File.Exists(SpecWebIniFile) Then
                    AudioMuxer.SaveSpecWebIniFile(SpecWebIniFile, AudioMuxer.glbSWMethod, AudioMuxer.glbSWPreGain, AudioMuxer.glbSWLFGain, AudioMuxer.glbSWRFGain, AudioMuxer.glbSWCGain, AudioMuxer.glbSWLFEGain, AudioMuxer.glbSWLSGain, AudioMuxer.glbSWRSGain, AudioMuxer.glbSWNormOnly, AudioMuxer.glbSWMatchLevel, AudioMuxer.glbSWPeakLevel, _
            AudioMuxer.glbSWC2FLevel, AudioMuxer.glbSWLFE2FLevel, AudioMuxer.glbSWR2FLevel, AudioMuxer.glbSWImageWidth, AudioMuxer.glbSWCenterWidth, AudioMuxer.glbSWFrontWidth, AudioMuxer.glbSWArcTanMode, AudioMuxer.glbSWAdjSpeaker, AudioMuxer.glbSWLSBlend, AudioMuxer.glbSWRSBlend, AudioMuxer.glbSWStage1, _
            AudioMuxer.glbSWStage2, AudioMuxer.glbSWStage3, AudioMuxer.glbSWWrapRears, AudioMuxer.glbSWUseZag, AudioMuxer.glbSWKeepResult, AudioMuxer.glbSWIniPerFile, AudioMuxer.glbSWVersioning, AudioMuxer.glbSWAskIniOverwrite, AudioMuxer.glbSWPanMode, AudioMuxer.glbSWRotation, AudioMuxer.glbSWLFSpeaker, _
            AudioMuxer.glbSWRFSpeaker, AudioMuxer.glbSWCSpeaker, AudioMuxer.glbSWLSSpeaker, AudioMuxer.glbSWRSSpeaker, AudioMuxer.glbSWUseVST, AudioMuxer.glbSWOutputDevice, AudioMuxer.glbSWCrossfade, AudioMuxer.glbSWAmbientmode, AudioMuxer.glbSWKeepAll)
                End If
            End If
        Next
        ' If there is no dedicated inifile set a default inifile if it exists
        If File.Exists(AudioMuxer.glbSpecWebDefaultIni) Then
            AudioMuxer.glbSpecWebIni = AudioMuxer.glbSpecWebDefaultIni
        Else
            AudioMuxer.glbSpecWebIni = ""
        End If
        ' A new dialog is created on each click. Forms shown with ShowDialog are not disposed when
        ' they close, hence the explicit Dispose.
        Dim SpecWebSettings As New SpecWebSettings
        SpecWebSettings.Owner = Me
        SpecWebSettings.ShowDialog()
        SpecWebSettings.Dispose()
    End Sub

    ''' <summary>
    ''' Returns True for an empty list and stops at the first node that fails the stereo .flac, .wav
    ''' or .w64 test.
    ''' </summary>
    Private Function AllStereoInputFiles() As Boolean
        Dim Indexsource As Integer = 1
        Dim Okay As Boolean = True
        While Indexsource <= TreeViewAudio.Nodes.Count And Okay
            Dim extension As String = TreeViewAudio.Nodes(Indexsource - 1).Text.ToLower
            Dim MediaInfoString As String = TreeViewAudio.Nodes(Indexsource - 1).Nodes(0).Text
            If extension.EndsWith(".flac") Or extension.EndsWith(".wav") Or extension.EndsWith(".w64") Then
                If MediaInfoString.Contains("(2/0/0)") And (MediaInfoString.Contains("PCM") Or MediaInfoString.Contains("FLAC")) Then
                    ' Do nothing
                Else
                    Okay = False
                End If
            Else
                ' Not a wav or flac file
                Okay = False
            End If
            Indexsource += 1
        End While
        Return Okay
    End Function

    Private Sub UpdateListToStereoFiles()
        Dim Indexsource As Integer = 1
        ' The index advances only past kept nodes, because Remove shifts the next node into the
        ' current position. For [a.wav ok, b.mp3, c.flac ok], a is kept, b is removed, and c, now
        ' second, is kept.
        While Indexsource <= TreeViewAudio.Nodes.Count
            Dim extension As String = TreeViewAudio.Nodes(Indexsource - 1).Text.ToLower
            Dim MediaInfoString As String = TreeViewAudio.Nodes(Indexsource - 1).Nodes(0).Text
            If extension.EndsWith(".flac") Or extension.EndsWith(".wav") Or extension.EndsWith(".w64") Then
                If MediaInfoString.Contains("(2/0/0)") And (MediaInfoString.Contains("PCM") Or MediaInfoString.Contains("FLAC")) Then
                    Indexsource += 1
                Else
                    TreeViewAudio.Nodes(Indexsource - 1).Remove()
                End If
            Else
                ' Not a wav or flac file
                TreeViewAudio.Nodes(Indexsource - 1).Remove()
            End If
        End While
    End Sub

    Private Sub CheckBoxSpecWeb_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSpecWeb.CheckedChanged
        If glbCheckBoxSpecWeb <> CheckBoxSpecWeb.Checked Then
            Dim bAcceptChange As Boolean = True
            ' Only switching on is checked; switching off is always accepted.
            If CheckBoxSpecWeb.Checked Then
                ' Check the input files of all node that they are all stereo files
                If Not AllStereoInputFiles() Then
                    If MsgBox("For SpecWeb all input files should be stereo Flac or Wav files. Do you want the non-compatible files to be deleted from the list?" + vbCrLf + _
                   vbCrLf + "Press Yes to automatically update the list or No to keep the list as it is and to return.", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                        UpdateListToStereoFiles()
                    Else
                        bAcceptChange = False
                    End If
                End If
            End If

            If bAcceptChange Then
                glbCheckBoxSpecWeb = CheckBoxSpecWeb.Checked
                ' Turning CheckBoxSpecWeb off also clears its resample box, and turning it on
                ' clears CheckBoxRemix, each through that box's own handler.
                If Not glbCheckBoxSpecWeb And glbCheckBoxSpecWebResample Then
                    CheckBoxSpecWebResample.Checked = False
                End If
                If glbCheckBoxSpecWeb And glbCheckBoxRemix Then
                    CheckBoxRemix.Checked = False
                End If
            Else
                ' This re-enters the handler. glbCheckBoxSpecWeb still matches, so the nested call
                ' only disables the related controls.
                CheckBoxSpecWeb.Checked = False
            End If
        End If
        ' Runs on every call, so the settings button and resample controls follow the box even
        ' when the glb value already matched.
        If CheckBoxSpecWeb.Checked Then
            ButtonSpecWebSettings.Enabled = True
            CheckBoxSpecWebResample.Enabled = True
            ComboBoxSpecWebResample.Enabled = True
        Else
            ButtonSpecWebSettings.Enabled = False
            CheckBoxSpecWebResample.Enabled = False
            ComboBoxSpecWebResample.Enabled = False
        End If
    End Sub

    Private Sub CheckBoxSpecWebResample_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSpecWebResample.CheckedChanged
        If glbCheckBoxSpecWebResample <> CheckBoxSpecWebResample.Checked Then
            glbCheckBoxSpecWebResample = CheckBoxSpecWebResample.Checked
            ' Ticking resample ticks CheckBoxSpecWeb through its handler, which may still ask to
            ' prune the non-stereo files first.
            If glbCheckBoxSpecWebResample And Not glbCheckBoxSpecWeb Then
                CheckBoxSpecWeb.Checked = True
            End If
        End If
    End Sub

    Private Sub ComboBoxSpecWebResample_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxSpecWebResample.SelectedIndexChanged
        glbComboBoxSpecWebResample = ComboBoxSpecWebResample.SelectedItem
    End Sub
End Class

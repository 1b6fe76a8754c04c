' Copies each control change on the options form into the form's tmp-prefixed working fields, and
' keeps related options consistent by setting other controls, whose own handlers then run in turn.
' Every checkbox handler first compares its field with the control and does nothing when they
' already match, so a control that was set to mirror its field starts no cascade. The template
' list view holds one template line per item. Each add, edit, delete or move rebuilds tmpTemplate
' through ConstructTemplate and then redraws the preview with CreateAndShowImage. Template files
' are written from the tmp fields by AudioMuxer.SaveParameterFile and read back by
' ReadParameterFile, after which UpdateForm refreshes the controls; modal child dialogs are
' followed by calls that refresh this form's summaries.
Imports System.IO
Imports System.Resources
Imports System.Drawing.Drawing2D

Partial Public Class AppSettings
    Inherits System.Windows.Forms.Form

    ' Local temporary settings

    ' String type variables
    ' Integer type variables
    ' Boolean type variables

#Region "CheckBox and ComboBox Controls"

    ''' <summary>
    ''' Unchecking the master MKV export option unchecks each dependent option that is currently on.
    ''' Setting those controls' Checked property fires their own handlers, which update the matching
    ''' fields. tmpMKVExport is updated before this cascade starts. Checking the master option again
    ''' does not restore the dependents.
    ''' </summary>
    Private Sub CheckBoxMKVExport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMKVExport.CheckedChanged
        ' The empty Then branch is the guard: when the field already equals the control, nothing
        ' changes and no cascade runs.
        If tmpMKVExport = CheckBoxMKVExport.Checked Then
        Else
            tmpMKVExport = CheckBoxMKVExport.Checked
            If tmpMKVExport = False Then
                If tmpMKVExportIso = True Then
                    CheckBoxMKVIso.Checked = False
                End If
                If tmpMKVExport4Gb = True Then
                    CheckBoxMKV4GB.Checked = False
                End If
                If tmpMKVExportShortNames = True Then
                    CheckBoxMKVShortNames.Checked = False
                End If
                If tmpMKVExportWriteCD = True Then
                    CheckBoxMKVWriteCD.Checked = False
                End If
                If tmpMKVExportReTag = True Then
                    CheckBoxMKVReTag.Checked = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turning ISO on forces the master export on. That runs CheckBoxMKVExport_CheckedChanged with
    ''' True, which clears nothing, so the handlers do not loop. Turning ISO off leaves the master
    ''' as it is.
    ''' </summary>
    Private Sub CheckBoxMKVIso_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMKVIso.CheckedChanged
        If tmpMKVExportIso = CheckBoxMKVIso.Checked Then
        Else
            tmpMKVExportIso = CheckBoxMKVIso.Checked
            If tmpMKVExportIso = True Then
                If tmpMKVExport = False Then
                    CheckBoxMKVExport.Checked = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rule as ISO: enabling this option switches the master MKV export on if it is off.
    ''' </summary>
    Private Sub CheckBox4GB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMKV4GB.CheckedChanged
        If tmpMKVExport4Gb = CheckBoxMKV4GB.Checked Then
        Else
            tmpMKVExport4Gb = CheckBoxMKV4GB.Checked
            If tmpMKVExport4Gb = True Then
                If tmpMKVExport = False Then
                    CheckBoxMKVExport.Checked = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a real change of the selected format updates tmpMKVExportFormat and passes the new
    ''' format to UpdateMKVExportForm. Reselecting the current item does nothing.
    ''' </summary>
    Private Sub ComboBoxMKVExport_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxMKVExport.SelectedIndexChanged
        If ComboBoxMKVExport.SelectedItem <> tmpMKVExportFormat Then
            tmpMKVExportFormat = ComboBoxMKVExport.SelectedItem
            UpdateMKVExportForm(tmpMKVExportFormat)
        End If
    End Sub

    ''' <summary>
    ''' Same dependency rule as ISO and 4GB: checking short names turns the master export on.
    ''' </summary>
    Private Sub CheckBoxShortNames_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMKVShortNames.CheckedChanged
        If tmpMKVExportShortNames = CheckBoxMKVShortNames.Checked Then
        Else
            tmpMKVExportShortNames = CheckBoxMKVShortNames.Checked
            If tmpMKVExportShortNames = True Then
                If tmpMKVExport = False Then
                    CheckBoxMKVExport.Checked = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A DVD ISO export needs re-encoding, so checking it also checks CheckBoxReEncode when
    ''' tmpEncode is False. Unchecking ISO leaves re-encoding untouched.
    ''' </summary>
    Private Sub CheckBoxDVDIso_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDVDIso.CheckedChanged
        If tmpDVDExportIso = CheckBoxDVDIso.Checked Then
        Else
            tmpDVDExportIso = CheckBoxDVDIso.Checked
            If tmpDVDExportIso = True Then
                If tmpEncode = False Then
                    CheckBoxReEncode.Checked = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any type whose text starts with "ALAC" disables the quality combo and its label, and every
    ''' other type enables them. tmpQaacQuality keeps its last value while the combo is disabled.
    ''' </summary>
    Private Sub ComboBoxQaacType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxQaacType.SelectedIndexChanged
        tmpQaacType = CType(ComboBoxQaacType.SelectedItem, String)
        If tmpQaacType.StartsWith("ALAC") = True Then
            ComboBoxQaacQuality.Enabled = False
            LabelQaacQuality.Enabled = False
        Else
            ComboBoxQaacQuality.Enabled = True
            LabelQaacQuality.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Stored on every selection without a change check, because no other control depends on it.
    ''' </summary>
    Private Sub ComboBoxQaacQuality_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxQaacQuality.SelectedIndexChanged
        tmpQaacQuality = CType(ComboBoxQaacQuality.SelectedItem, String)
    End Sub

    ''' <summary>
    ''' Same rule as DVD ISO: showing encoder progress turns re-encoding on if it is off.
    ''' </summary>
    Private Sub CheckBoxDVDEncoderProgress_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDVDEncoderProgress.CheckedChanged
        If tmpDVDEncoderProgress = CheckBoxDVDEncoderProgress.Checked Then
        Else
            tmpDVDEncoderProgress = CheckBoxDVDEncoderProgress.Checked
            If tmpDVDEncoderProgress = True Then
                If tmpEncode = False Then
                    CheckBoxReEncode.Checked = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only records the value; no other control or preview depends on it here.
    ''' </summary>
    Private Sub CheckBoxBlankVideo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxBlankVideo.CheckedChanged
        If tmpBlankVideo = CheckBoxBlankVideo.Checked Then
        Else
            tmpBlankVideo = CheckBoxBlankVideo.Checked
        End If
    End Sub

    Private Sub CheckBoxAutoUpdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAutoUpdate.CheckedChanged
        If tmpAutoUpdate = CheckBoxAutoUpdate.Checked Then
        Else
            tmpAutoUpdate = CheckBoxAutoUpdate.Checked
        End If
    End Sub

#End Region

#Region "Button Controls"

    ''' <summary>
    ''' ShowDialog blocks until the MKV settings dialog closes, and its result is ignored. A form
    ''' shown modally is not disposed when it closes, so Dispose is called explicitly.
    ''' </summary>
    Private Sub ButtonMKVChapter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMKVOptions.Click
        Dim dialog As New AppSettingsMKV
        dialog.Owner = Me
        dialog.ShowDialog()
        dialog.Dispose()
    End Sub

#End Region

#Region "Template ListView Controls"

    ''' <summary>
    ''' Joins the list items' texts with CRLF between lines and none at the end. For example, items
    ''' "A", "B" and "C" give "A" CRLF "B" CRLF "C". An empty list gives "" because the loop from 1
    ''' to 0 does not run. The loop counts from 1, so each item is read at index - 1.
    ''' </summary>
    Private Function ConstructTemplate() As String
        Dim tempStr As String = ""
        Dim templateLines = ListViewTemplate.Items.Count
        For index As Integer = 1 To templateLines
            If index <> 1 Then
                tempStr &= vbCrLf
            End If
            tempStr &= ListViewTemplate.Items(index - 1).Text
        Next
        Return tempStr
    End Function

    ''' <summary>
    ''' Edits the first selected template line in the InputTemplate dialog. The line and the fill
    ''' colour reach the dialog through AudioMuxer's shared glb strings, and the edited text comes
    ''' back the same way. With nothing selected, only focus returns to the list.
    ''' </summary>
    Private Sub ButtonTemplEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTemplEdit.Click
        If ListViewTemplate.SelectedIndices.Count > 0 Then
            ' The shared strings act as the dialog's input and output, so they must be set before
            ' ShowDialog.
            AudioMuxer.glbReturnString = ListViewTemplate.Items(ListViewTemplate.SelectedIndices(0)).Text
            AudioMuxer.glbArgumentString = tmpFillC
            Dim dialog As New InputTemplate
            dialog.Owner = Me
            ' On Cancel the item keeps its old text, but the template and preview are still
            ' rebuilt below.
            If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ListViewTemplate.Items(ListViewTemplate.SelectedIndices(0)).Text = AudioMuxer.glbReturnString
            End If
            dialog.Dispose()
            tmpTemplate = ConstructTemplate()
            Call CreateAndShowImage()
        End If
        ListViewTemplate.Focus()
    End Sub

    ''' <summary>
    ''' Keeps showing the save dialog until a writable file is chosen (flag) or the user cancels
    ''' (pasCount). For example, choosing an unwritable path shows a message and then reopens the
    ''' dialog.
    ''' </summary>
    Private Sub ButtonTemplSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTemplSave.Click
        Dim flag As Boolean = False
        Dim pasCount As Boolean = False
        With SaveFileDialogTemplate
            .AutoUpgradeEnabled = True
            .DefaultExt = ".template.txt"
            .FileName = "AudioMuxer.template.txt"
            .InitialDirectory = Environment.CurrentDirectory
            .Filter = "AudioMuxer Template Files (*.template.txt)|*.template.txt"
            .AddExtension = True
            .OverwritePrompt = True
            .Title = "Save As a AudioMuxer Template File"
            Do While Not flag And Not pasCount
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' AudioToolBox.FileAccessible decides whether the path can be written; only
                    ' then are the working values saved.
                    If AudioToolBox.FileAccessible(.FileName) Then
                        flag = True
                        ' The arguments must follow SaveParameterFile's parameter order exactly.
                        ' This list leaves out tmpBackground, tmpFill, tmpOutline and
                        ' tmpOutlineAsBrush, which the load call includes, so the two lists
                        ' differ.
                        AudioMuxer.SaveParameterFile(.FileName, tmpBackgroundC, tmpFillC, tmpOutlineC, tmpOutlineType, tmpFont, tmpOrientation, tmpTemplate, tmpVideoDVD, tmpVideoOther, tmpEncode, tmpFontAutoSize, tmpDefaultOutput, tmpSplitFiles, tmpThumbnails, tmpMKVExport, tmpMKVExportFormat, tmpMKVExportIso, tmpMKVExport4Gb, tmpMKVExportShortNames, tmpDVDExportIso, tmpDVDEncoderProgress, tmpBlankVideo, tmpAutoUpdate, tmpSplitFilesMethod, tmpAlignment, tmpThumbWidth, tmpThumbRounded, tmpThumbReflection, tmpThumbHorPos, tmpThumbVertPos, tmpLoopPlayback, tmpTemplateEnabled, tmpSurcodeEncoderProgress, tmpMKVExportWriteCD, tmpDTSHDPriority, tmpResamplingMethod, tmpQaacPath, tmpQaacType, tmpQaacQuality, tmpNeroDecoderPath, tmpNeroAudioDecoder, tmpMKVChapterFormat, tmpMKVExportReTag, tmpFreeDTSPath, tmpMKVCmdLine, tmpDTSDecoderPriority, tmpSpecWebPath, tmpSpecWebShowConsole)
                    Else
                        MsgBox("""" & .FileName & """ appears not to be writable." & vbCrLf & "Please choose another output location/name.", MsgBoxStyle.Exclamation, "Error Message")
                    End If
                Else
                    pasCount = True
                End If
            Loop
            ListViewTemplate.Focus()
        End With
    End Sub

    ''' <summary>
    ''' The dialog accepts only an existing file. After a successful pick, ReadParameterFile
    ''' receives the tmp fields and UpdateForm then brings the controls in line. Cancelling changes
    ''' nothing.
    ''' </summary>
    Private Sub ButtonTemplLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTemplLoad.Click
        With OpenFileDialogTemplate
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DereferenceLinks = True
            .Tag = False
            .Filter = "AudioMuxer Template Files (*.template.txt)|*.template.txt"
            .Multiselect = False
            .RestoreDirectory = False
            .ShowHelp = True
            .ShowReadOnly = False
            .Title = "Load a AudioMuxer Template File"
            .ValidateNames = True
            ' Clearing FileName stops the previous choice from appearing in the dialog.
            .FileName = ""
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Keep this order aligned with ReadParameterFile. It includes tmpBackground,
                ' tmpFill, tmpOutline and tmpOutlineAsBrush between the colour and outline values,
                ' unlike the save call.
                AudioMuxer.ReadParameterFile(.FileName, tmpBackgroundC, tmpBackground, tmpFillC, tmpFill, tmpOutlineC, tmpOutline, tmpOutlineAsBrush, tmpOutlineType, tmpFont, tmpOrientation, tmpTemplate, tmpVideoDVD, tmpVideoOther, tmpEncode, tmpFontAutoSize, tmpDefaultOutput, tmpSplitFiles, tmpThumbnails, tmpMKVExport, tmpMKVExportFormat, tmpMKVExportIso, tmpMKVExport4Gb, tmpMKVExportShortNames, tmpDVDExportIso, tmpDVDEncoderProgress, tmpBlankVideo, tmpAutoUpdate, tmpSplitFilesMethod, tmpAlignment, tmpThumbWidth, tmpThumbRounded, tmpThumbReflection, tmpThumbHorPos, tmpThumbVertPos, tmpLoopPlayback, tmpTemplateEnabled, tmpSurcodeEncoderProgress, tmpMKVExportWriteCD, tmpDTSHDPriority, tmpResamplingMethod, tmpQaacPath, tmpQaacType, tmpQaacQuality, tmpNeroDecoderPath, tmpNeroAudioDecoder, tmpMKVChapterFormat, tmpMKVExportReTag, tmpFreeDTSPath, tmpMKVCmdLine, tmpDTSDecoderPriority, tmpSpecWebPath, tmpSpecWebShowConsole)
                UpdateForm()
            End If
        End With
        ListViewTemplate.Focus()
    End Sub

    ''' <summary>
    ''' Opens the editor with empty text. On OK the new line goes directly after the first selected
    ''' item, or at the end when nothing is selected, and is then scrolled into view and selected.
    ''' The template is rebuilt even when the dialog is cancelled.
    ''' </summary>
    Private Sub ButtonTemplAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTemplAdd.Click
        AudioMuxer.glbReturnString = ""
        AudioMuxer.glbArgumentString = tmpFillC
        Dim dialog As New InputTemplate
        dialog.Owner = Me
        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If ListViewTemplate.SelectedIndices.Count > 0 Then
                ' With the selection at index 2, the new line goes to index 3. Items after the
                ' selection shift down while the selected item stays at 2, so SelectedIndices(0) +
                ' 1 still points to the new line in the next two calls.
                ListViewTemplate.Items.Insert(ListViewTemplate.SelectedIndices(0) + 1, AudioMuxer.glbReturnString)
                ListViewTemplate.EnsureVisible(ListViewTemplate.SelectedIndices(0) + 1)
                ListViewTemplate.Items(ListViewTemplate.SelectedIndices(0) + 1).Selected = True
            Else
                ' Inserting at Count appends, so the new line becomes index Count - 1 after the
                ' insert.
                ListViewTemplate.Items.Insert(ListViewTemplate.Items.Count, AudioMuxer.glbReturnString)
                ListViewTemplate.EnsureVisible(ListViewTemplate.Items.Count - 1)
                ListViewTemplate.Items(ListViewTemplate.Items.Count - 1).Selected = True
            End If
        End If
        dialog.Dispose()
        tmpTemplate = ConstructTemplate()
        Call CreateAndShowImage()
        ListViewTemplate.Focus()
    End Sub

    ''' <summary>
    ''' Removes the first selected line and selects the item that moves into its place. If the
    ''' deleted line was the last one, the new last item is selected instead. For example, with four
    ''' items, deleting index 3 leaves three, and 3 &gt; 2 selects index 2. Deleting the only line
    ''' leaves no selection and an empty template.
    ''' </summary>
    Private Sub ButtonTemplDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTemplDelete.Click
        If ListViewTemplate.SelectedIndices.Count > 0 Then
            ' The index is saved before removal, because removing the item drops it from
            ' SelectedIndices.
            Dim selectedItem As Integer = ListViewTemplate.SelectedIndices(0)
            ListViewTemplate.Items.RemoveAt(ListViewTemplate.SelectedIndices(0))
            If ListViewTemplate.Items.Count <> 0 Then
                If selectedItem > ListViewTemplate.Items.Count - 1 Then
                    ListViewTemplate.EnsureVisible(ListViewTemplate.Items.Count - 1)
                    ListViewTemplate.Items(ListViewTemplate.Items.Count - 1).Selected = True
                Else
                    ListViewTemplate.EnsureVisible(selectedItem)
                    ListViewTemplate.Items(selectedItem).Selected = True
                End If
            End If
            tmpTemplate = ConstructTemplate()
            Call CreateAndShowImage()
        End If
        ListViewTemplate.Focus()
    End Sub

    ''' <summary>
    ''' Moves a line up by swapping the texts of the two items rather than moving the items, then
    ''' selects the upper one. At index 0 nothing changes and the template is not rebuilt.
    ''' </summary>
    Private Sub ButtonTemplUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTemplUp.Click
        If ListViewTemplate.SelectedIndices.Count > 0 Then
            Dim selectedItem1 As Integer = ListViewTemplate.SelectedIndices(0)
            Dim selectedItem0 As Integer
            If selectedItem1 > 0 Then
                selectedItem0 = selectedItem1 - 1
                If selectedItem0 >= 0 Then
                    Dim tempText As String = ListViewTemplate.Items(selectedItem0).Text
                    ListViewTemplate.Items(selectedItem0).Text = ListViewTemplate.Items(selectedItem1).Text
                    ListViewTemplate.Items(selectedItem1).Text = tempText
                    ListViewTemplate.EnsureVisible(selectedItem0)
                    ListViewTemplate.Items(selectedItem0).Selected = True
                End If
                tmpTemplate = ConstructTemplate()
                Call CreateAndShowImage()
            End If
        End If
        ListViewTemplate.Focus()
    End Sub

    ''' <summary>
    ''' Moves a line down by swapping texts with the next item. The range check allows indices 0 to
    ''' Count - 2. For example, with three items and index 2 selected, 2 &lt; 2 fails and nothing
    ''' happens.
    ''' </summary>
    Private Sub ButtonTemplDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTemplDown.Click
        If ListViewTemplate.SelectedIndices.Count > 0 Then
            Dim selectedItem0 As Integer = ListViewTemplate.SelectedIndices(0)
            Dim selectedItem1 As Integer
            If selectedItem0 >= 0 And selectedItem0 < ListViewTemplate.Items.Count - 1 Then
                selectedItem1 = selectedItem0 + 1
                If selectedItem1 <= ListViewTemplate.Items.Count - 1 Then
                    Dim tempText As String = ListViewTemplate.Items(selectedItem1).Text
                    ListViewTemplate.Items(selectedItem1).Text = ListViewTemplate.Items(selectedItem0).Text
                    ListViewTemplate.Items(selectedItem0).Text = tempText
                    ListViewTemplate.EnsureVisible(selectedItem1)
                    ListViewTemplate.Items(selectedItem1).Selected = True
                End If
                tmpTemplate = ConstructTemplate()
                Call CreateAndShowImage()
            End If
        End If
        ListViewTemplate.Focus()
    End Sub

#End Region

#Region "Thumbnail TextBox Controls"

    ''' <summary>
    ''' Only Enter commits the width, so typing alone leaves tmpThumbWidth unchanged.
    ''' SuppressKeyPress keeps the Enter key from being processed further by the text box.
    ''' </summary>
    Private Sub TextBoxPx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxPx.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            Dim value As Integer
            If Integer.TryParse(TextBoxPx.Text, value) Then
                Select Case value
                    ' Widths from 1 to 900 are accepted and redraw the preview. Values outside
                    ' that range, such as 1200, or non-numbers such as "abc", restore the text
                    ' from the current tmpThumbWidth.
                    Case 1 To 900
                        tmpThumbWidth = value
                        Call CreateAndShowImage()
                    Case Else
                        ' Str puts a leading space before non-negative numbers, so Trim is needed
                        ' to show a clean value.
                        TextBoxPx.Text = Str(tmpThumbWidth).Trim
                End Select
            Else
                TextBoxPx.Text = Str(tmpThumbWidth).Trim
            End If
        End If
    End Sub

    Private Sub TextBoxPx_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxPx.TextChanged
        ' Resets the cursor to the default pointer on every text change.
        Cursor.Current = Cursors.Default
    End Sub

#End Region

#Region "Thumbnail CheckBox Controls"

    ''' <summary>
    ''' Rounded corners and reflection both change the thumbnail, so each change redraws the
    ''' preview.
    ''' </summary>
    Private Sub CheckBoxRounded_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRounded.CheckedChanged
        If tmpThumbRounded = CheckBoxRounded.Checked Then
        Else
            tmpThumbRounded = CheckBoxRounded.Checked
            Call CreateAndShowImage()
        End If
    End Sub

    Private Sub CheckBoxReflection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxReflection.CheckedChanged
        If tmpThumbReflection = CheckBoxReflection.Checked Then
        Else
            tmpThumbReflection = CheckBoxReflection.Checked
            Call CreateAndShowImage()
        End If
    End Sub

#End Region

#Region "Thumbnail Position ComboBox Controls"

    ''' <summary>
    ''' Only a changed position is stored and redrawn; selecting the current position again does
    ''' nothing.
    ''' </summary>
    Private Sub ComboBoxThumbHorPos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxThumbHorPos.SelectedIndexChanged
        If ComboBoxThumbHorPos.SelectedItem <> tmpThumbHorPos Then
            tmpThumbHorPos = CType(ComboBoxThumbHorPos.SelectedItem, String)
            Call CreateAndShowImage()
        End If
    End Sub

    Private Sub ComboBoxThumbVertPos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxThumbVertPos.SelectedIndexChanged
        If ComboBoxThumbVertPos.SelectedItem <> tmpThumbVertPos Then
            tmpThumbVertPos = CType(ComboBoxThumbVertPos.SelectedItem, String)
            Call CreateAndShowImage()
        End If
    End Sub

#End Region

#Region "Playback CheckBox Controls"

    ''' <summary>
    ''' Only records the value; the preview is not affected.
    ''' </summary>
    Private Sub CheckBoxLoopPlayback_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLoopPlayback.CheckedChanged
        If tmpLoopPlayback = CheckBoxLoopPlayback.Checked Then
        Else
            tmpLoopPlayback = CheckBoxLoopPlayback.Checked
        End If
    End Sub

#End Region

#Region "Template Checkbox Controls"

    ''' <summary>
    ''' Enabling or disabling the template changes what the preview shows, so the image is rebuilt.
    ''' </summary>
    Private Sub CheckBoxEnableTemplate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTemplateEnabled.CheckedChanged
        If tmpTemplateEnabled = CheckBoxTemplateEnabled.Checked Then
        Else
            tmpTemplateEnabled = CheckBoxTemplateEnabled.Checked
            Call CreateAndShowImage()
        End If
    End Sub

#End Region

#Region "Resampling ComboBox Controls"

    ''' <summary>
    ''' Compared with the field first, so reselecting the same method makes no change.
    ''' </summary>
    Private Sub ComboBoxResampling_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxResampling.SelectedIndexChanged
        If ComboBoxResampling.SelectedItem <> tmpResamplingMethod Then
            tmpResamplingMethod = CType(ComboBoxResampling.SelectedItem, String)
        End If
    End Sub

#End Region

#Region "Miscellaneous CheckBox Controls"

    ''' <summary>
    ''' Only records the value; no dependent controls.
    ''' </summary>
    Private Sub CheckBoxSurcodeEncoderProgress_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSurcodeEncoderProgress.CheckedChanged
        If tmpSurcodeEncoderProgress = CheckBoxSurcodeEncoderProgress.Checked Then
        Else
            tmpSurcodeEncoderProgress = CheckBoxSurcodeEncoderProgress.Checked
        End If
    End Sub

#End Region

#Region "Decoder CheckBox Controls"

    ''' <summary>
    ''' Only records the value; it does not interact with CheckBoxDTSDecoderPriority.
    ''' </summary>
    Private Sub CheckBoxDTSHDPriority_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDTSHDPriority.CheckedChanged
        If tmpDTSHDPriority = CheckBoxDTSHDPriority.Checked Then
        Else
            tmpDTSHDPriority = CheckBoxDTSHDPriority.Checked
        End If
    End Sub

    Private Sub CheckBoxDTSDecoderPriority_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDTSDecoderPriority.CheckedChanged
        If tmpDTSDecoderPriority = CheckBoxDTSDecoderPriority.Checked Then
        Else
            tmpDTSDecoderPriority = CheckBoxDTSDecoderPriority.Checked
        End If
    End Sub

#End Region

#Region "MKV Mux CheckBox Controls"

    ''' <summary>
    ''' Only records the value. Unlike ISO, 4GB and short names, checking it does not turn the
    ''' master export on, although unchecking the master clears it.
    ''' </summary>
    Private Sub CheckBoxMKVWriteCD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMKVWriteCD.CheckedChanged
        If tmpMKVExportWriteCD = CheckBoxMKVWriteCD.Checked Then
        Else
            tmpMKVExportWriteCD = CheckBoxMKVWriteCD.Checked
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rules as CheckBoxMKVWriteCD: it is cleared by the master export but does
    ''' not switch the master on.
    ''' </summary>
    Private Sub CheckBoxMKVReTag_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMKVReTag.CheckedChanged
        If tmpMKVExportReTag = CheckBoxMKVReTag.Checked Then
        Else
            tmpMKVExportReTag = CheckBoxMKVReTag.Checked
        End If
    End Sub

#End Region

#Region "Handler Buttons"

    ''' <summary>
    ''' After the AAC dialog closes, AACSettingsInfo refreshes its summary. MKVExportInfo also runs
    ''' when tmpQaacPath or tmpNeroDecoderPath now differs from the AudioMuxer global with the same
    ''' purpose. Or evaluates both comparisons.
    ''' </summary>
    Private Sub ButtonAACSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAACSettings.Click
        Dim dialog As New AppSettingsAAC
        dialog.Owner = Me
        dialog.ShowDialog()
        dialog.Dispose()
        AACSettingsInfo()
        If tmpQaacPath <> AudioMuxer.glbQaacPath Or tmpNeroDecoderPath <> AudioMuxer.glbNeroDecoderPath Then
            MKVExportInfo()
        End If
    End Sub

    ''' <summary>
    ''' The dialog is disposed before FreeDTSSettingsInfo refreshes the summary it feeds.
    ''' </summary>
    Private Sub ButtonFreeDTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFreeDTS.Click
        Dim dialog As New AppSettingsFreeDTS
        dialog.Owner = Me
        dialog.ShowDialog()
        dialog.Dispose()
        FreeDTSSettingsInfo()
    End Sub

    ''' <summary>
    ''' Shown and disposed in the same way as the other settings dialogs, then SpecWebSettingsInfo
    ''' refreshes the summary.
    ''' </summary>
    Private Sub ButtonSpecWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSpecWeb.Click
        Dim dialog As New AppSettingsSpecWeb
        dialog.Owner = Me
        dialog.ShowDialog()
        dialog.Dispose()
        SpecWebSettingsInfo()
    End Sub

#End Region

#Region "Link Controls"

    Private Sub ButtonResampleInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonResampleInfo.Click
        ' Process.Start passes the address to the shell, which opens it with the default handler.
        ' Nothing waits for the result.
        Process.Start("http://src.infinitewave.ca/")
    End Sub

#End Region

End Class

' Backs a settings form whose menu items, check boxes, buttons and tree view all read and write a
' shared set of tmpSW fields, which serve as the working copy of one SpecWeb ini file. Those
' fields are filled by ReadSpecWebIniFile and written by SaveSpecWebIniFile, and each call site
' passes them in the same order. Check-box and combo handlers mark the title bar as changed only
' while bHighlightChange is True and the active ini (glbSpecWebIni) is empty or the default one.
' Selecting a tree node first flushes pending edits, then loads that node's ini, then refreshes
' the controls with highlighting suppressed. The Play button launches the external executable from
' its own directory, and StopSpecWeb ends any running instance.
Partial Public Class SpecWebSettings
    Inherits System.Windows.Forms.Form

    'Declaration of all input variables to GUI

#Region "SpecWebSettings.CS"
#End Region 'END OF SpecWebSettings.CS

#Region "Form handlers"


    ''' <summary>
    ''' Opens the guide PDF that sits next to the configured executable with the shell's default
    ''' handler. The existence check is made first so that a missing file produces a message, while
    ''' a failure to launch a file that does exist is swallowed silently.
    ''' </summary>
    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles HelpToolStripMenuItem.Click

        If System.IO.File.Exists(AudioMuxer.ReturnDirectoryName(AudioMuxer.glbSpecWebPath) & "\SpecWebGuide.pdf") Then
            Try
                Process.Start(AudioMuxer.ReturnDirectoryName(AudioMuxer.glbSpecWebPath) & "\SpecWebGuide.pdf")
            Catch ex As Exception
                'file will automatically not be started
            End Try 'END OF Try Catch block
        Else
            MsgBox("The ""SpecWebGuide.pdf"" user guide can not be found in """ & _
                   AudioMuxer.ReturnDirectoryName(AudioMuxer.glbSpecWebPath) & """", MsgBoxStyle.Exclamation, "Error Message")
        End If 'END OF path of file is given

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ExitToolStripMenuItem.Click

        ' Reuses the button's Click handler, so the menu and the button always run the same logic.
        ButtonReturn.PerformClick()

    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles SaveToolStripMenuItem.Click

        ' Same reuse as Exit: the menu path and the Save button cannot drift apart.
        ButtonSave.PerformClick()

    End Sub

    ''' <summary>
    ''' Writes the current tmpSW working values to an ini file the user chooses. The loop shows the
    ''' dialog again until a writable file is picked (bFlagOK) or the user cancels (bFlagEnd).
    ''' </summary>
    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles SaveAsToolStripMenuItem.Click

        ' bFlagOK ends the loop as soon as a writable file is picked, even if the write itself
        ' then fails. A failed save therefore shows one error and returns instead of prompting
        ' again.
        Dim bFlagOK, bFlagEnd, bSuccess As Boolean
        bFlagOK = False : bFlagEnd = False : bSuccess = False

        With SaveFileDialog
            'Set save options
            .AutoUpgradeEnabled = True
            .DefaultExt = ".ini"
            .FileName = "Settings.SpecWeb.ini"
            ' Starts in the process's current directory, which ButtonPlay changes only briefly and
            ' then restores.
            .InitialDirectory = System.Environment.CurrentDirectory
            .Filter = "SpecWeb ini Files (*.ini)|*.ini"
            .AddExtension = True
            .OverwritePrompt = True
            .Title = "Save As a SpecWeb ini file"
            Do Until bFlagOK Or bFlagEnd
                If .ShowDialog() = DialogResult.OK Then
                    ' The writability check runs after the dialog's own overwrite prompt. An
                    ' unwritable choice shows a message, and the loop reopens the dialog.
                    If AudioToolBox.FileAccessible(.FileName) Then
                        bFlagOK = True
                        ' The argument order must match SaveSpecWebIniFile and the three
                        ' ReadSpecWebIniFile calls in this file. A new setting has to be added at
                        ' the same position in all four calls.
                        bSuccess = AudioMuxer.SaveSpecWebIniFile(.FileName, tmpSWMethod, tmpSWPreGain, tmpSWLFGain, tmpSWRFGain, tmpSWCGain, tmpSWLFEGain, tmpSWLSGain, tmpSWRSGain, _
                                                                 tmpSWNormOnly, tmpSWMatchLevel, tmpSWPeakLevel, tmpSWC2FLevel, tmpSWLFE2FLevel, tmpSWR2FLevel, _
                                                                 tmpSWImageWidth, tmpSWCenterWidth, tmpSWFrontWidth, tmpSWArcTanMode, tmpSWAdjSpeaker, tmpSWLSBlend, tmpSWRSBlend, _
                                                                 tmpSWStage1, tmpSWStage2, tmpSWStage3, tmpSWWrapRears, tmpSWUseZag, tmpSWKeepResult, tmpSWIniPerFile, tmpSWVersioning, tmpSWAskIniOverwrite, _
                                                                 tmpSWPanMode, tmpSWRotation, tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker, tmpSWUseVST, tmpSWOutputDevice, tmpSWCrossfade, tmpSWAmbientmode, tmpSWKeepAll)
                        If bSuccess Then
                            DisplayStatusOnScreen()
                        Else
                            ' The app-data prefix in the path is replaced with "..\AudioMuxer" for
                            ' display only. The file name used for saving is unchanged.
                            MsgBox("An error has occurred when saving the SpecWeb ini file """ & .FileName.Replace(AudioMuxer.glbAppDataPath, "..\AudioMuxer") & """", MsgBoxStyle.Exclamation, "Error Message")
                        End If 'END OF Ini file is saved succesfully
                    Else
                        MsgBox("""" & .FileName.Replace(AudioMuxer.glbAppDataPath, "..\AudioMuxer") & """ appears not to be writable." & vbCrLf & "Please choose another output location/name.", MsgBoxStyle.Exclamation, "Error Message")
                    End If 'END OF File can be used
                Else
                    ' Cancel or close ends the loop without writing anything.
                    bFlagEnd = True
                End If 'END OF File is selected by user (and selection has been accepted) 
            Loop 'END OF Dialog handler
        End With


    End Sub

    ''' <summary>
    ''' Loads a user-chosen ini into the tmpSW fields and refreshes the controls with UpdateForm.
    ''' Unlike tree selection, this path does not change glbSpecWebIni, bHighlightChange or
    ''' bIniFileToBeSaved.
    ''' </summary>
    Private Sub OpenSpecWebIniToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles OpenSpecWebIniToolStripMenuItem.Click

        Dim bSuccess As Boolean
        bSuccess = False

        With OpenFileDialog
            'Set open options
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DereferenceLinks = True
            .Tag = False
            .Filter = "SpecWeb ini Files (*.ini)|*.ini"
            .Multiselect = False
            .RestoreDirectory = False
            .ShowHelp = True
            .ShowReadOnly = False
            .Title = "Load a SpecWeb ini File"
            .ValidateNames = True
            ' Clearing the name keeps a previous selection from being offered again.
            .FileName = ""

            'Launch dialog box
            If .ShowDialog() = DialogResult.OK Then
                ' Same field order as the save call. Only the Boolean result decides whether the
                ' form is refreshed or an error is shown.
                bSuccess = AudioMuxer.ReadSpecWebIniFile(.FileName, tmpSWMethod, tmpSWPreGain, tmpSWLFGain, tmpSWRFGain, tmpSWCGain, tmpSWLFEGain, tmpSWLSGain, tmpSWRSGain, _
                                                         tmpSWNormOnly, tmpSWMatchLevel, tmpSWPeakLevel, tmpSWC2FLevel, tmpSWLFE2FLevel, tmpSWR2FLevel, _
                                                         tmpSWImageWidth, tmpSWCenterWidth, tmpSWFrontWidth, tmpSWArcTanMode, tmpSWAdjSpeaker, tmpSWLSBlend, tmpSWRSBlend, _
                                                         tmpSWStage1, tmpSWStage2, tmpSWStage3, tmpSWWrapRears, tmpSWUseZag, tmpSWKeepResult, tmpSWIniPerFile, tmpSWVersioning, tmpSWAskIniOverwrite, _
                                                         tmpSWPanMode, tmpSWRotation, tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker, tmpSWUseVST, tmpSWOutputDevice, tmpSWCrossfade, tmpSWAmbientmode, tmpSWKeepAll)

                If bSuccess Then
                    UpdateForm()
                Else
                    MsgBox("An error has occurred when loading the SpecWeb ini file """ & .FileName & """", MsgBoxStyle.Exclamation, "Error Message")
                End If 'END OF Ini file is present
            End If 'END OF File is selected by user
        End With 'END OF Dialog box Handler
    End Sub 'END OF Open SpecWebFile

    ''' <summary>
    ''' Reloads the default ini named by glbSpecWebDefaultIni. A missing file and a failed read
    ''' produce different messages, and both show only the file name, not the full path.
    ''' </summary>
    Private Sub OpenMainFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles OpenMainFileToolStripMenuItem.Click

        Dim bSuccess As Boolean
        bSuccess = False

        If System.IO.File.Exists(AudioMuxer.glbSpecWebDefaultIni) Then
            bSuccess = AudioMuxer.ReadSpecWebIniFile(AudioMuxer.glbSpecWebDefaultIni, tmpSWMethod, tmpSWPreGain, tmpSWLFGain, tmpSWRFGain, tmpSWCGain, tmpSWLFEGain, tmpSWLSGain, tmpSWRSGain, _
                                                         tmpSWNormOnly, tmpSWMatchLevel, tmpSWPeakLevel, tmpSWC2FLevel, tmpSWLFE2FLevel, tmpSWR2FLevel, _
                                                         tmpSWImageWidth, tmpSWCenterWidth, tmpSWFrontWidth, tmpSWArcTanMode, tmpSWAdjSpeaker, tmpSWLSBlend, tmpSWRSBlend, _
                                                         tmpSWStage1, tmpSWStage2, tmpSWStage3, tmpSWWrapRears, tmpSWUseZag, tmpSWKeepResult, tmpSWIniPerFile, tmpSWVersioning, tmpSWAskIniOverwrite, _
                                                         tmpSWPanMode, tmpSWRotation, tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker, tmpSWUseVST, tmpSWOutputDevice, tmpSWCrossfade, tmpSWAmbientmode, tmpSWKeepAll)

            If bSuccess Then
                UpdateForm()
            Else
                MsgBox("An error has occurred when loading the SpecWeb ini file """ & AudioMuxer.ReturnFilename(AudioMuxer.glbSpecWebDefaultIni) & """ from the ..\AudioMuxer\Encoding directory.", MsgBoxStyle.Exclamation, "Error Message")
            End If 'END OF Ini file is present
        Else
            MsgBox("The main SpecWeb ini file """ & AudioMuxer.ReturnFilename(AudioMuxer.glbSpecWebDefaultIni) & """ was not found in the ..\AudioMuxer\Encoding directory.", MsgBoxStyle.Exclamation, "Error Message")
        End If 'END OF Main ini file is present


    End Sub 'END OF Open Main SpecWebFile

#End Region 'END OF Form handlers

#Region "SpecWeb functions"

    ''' <summary>
    ''' Copies the check state into its field only when the two differ, so setting the box to the
    ''' value it already holds changes nothing. The title bar is marked only when highlighting is on
    ''' and no per-file ini is active. During tree loading, bHighlightChange is False, so loading
    ''' never counts as a user change.
    ''' </summary>
    Private Sub CheckBoxSWKeepResult_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CheckBoxKeepResult.CheckedChanged

        If tmpSWKeepResult <> CheckBoxKeepResult.Checked Then
            tmpSWKeepResult = CheckBoxKeepResult.Checked
            If bHighlightChange And (AudioMuxer.glbSpecWebIni = "" Or AudioMuxer.glbSpecWebIni = AudioMuxer.glbSpecWebDefaultIni) Then
                UpdateTitleBar(True)
            End If 'END OF Higlighting is true
        End If 'END OF Value has changed
    End Sub
    ''' <summary>
    ''' Same change-detect-and-mark pattern, applied to tmpSWKeepAll.
    ''' </summary>
    Private Sub CheckBoxKeepAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CheckBoxKeepAll.CheckedChanged

        If tmpSWKeepAll <> CheckBoxKeepAll.Checked Then
            tmpSWKeepAll = CheckBoxKeepAll.Checked
            If bHighlightChange And (AudioMuxer.glbSpecWebIni = "" Or AudioMuxer.glbSpecWebIni = AudioMuxer.glbSpecWebDefaultIni) Then
                UpdateTitleBar(True)
            End If 'END OF Higlighting is true
        End If 'END OF Value has changed
    End Sub

    ''' <summary>
    ''' Same pattern for tmpSWIniPerFile.
    ''' </summary>
    Private Sub CheckBoxSWIniPerFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CheckBoxIniPerFile.CheckedChanged

        If tmpSWIniPerFile <> CheckBoxIniPerFile.Checked Then
            tmpSWIniPerFile = CheckBoxIniPerFile.Checked
            If bHighlightChange And (AudioMuxer.glbSpecWebIni = "" Or AudioMuxer.glbSpecWebIni = AudioMuxer.glbSpecWebDefaultIni) Then
                UpdateTitleBar(True)
            End If 'END OF Higlighting is true
        End If 'END OF Value has changed

    End Sub
    ''' <summary>
    ''' Same pattern for tmpSWVersioning.
    ''' </summary>
    Private Sub CheckBoxVersioning_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CheckBoxVersioning.CheckedChanged

        If tmpSWVersioning <> CheckBoxVersioning.Checked Then
            tmpSWVersioning = CheckBoxVersioning.Checked
            If bHighlightChange And (AudioMuxer.glbSpecWebIni = "" Or AudioMuxer.glbSpecWebIni = AudioMuxer.glbSpecWebDefaultIni) Then
                UpdateTitleBar(True)
            End If 'END OF Higlighting is true
        End If 'END OF Value has changed

    End Sub

    ''' <summary>
    ''' Same pattern for tmpSWAskIniOverwrite.
    ''' </summary>
    Private Sub CheckBoxAskIniOverwrite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CheckBoxAskIniOverwrite.CheckedChanged

        If tmpSWAskIniOverwrite <> CheckBoxAskIniOverwrite.Checked Then
            tmpSWAskIniOverwrite = CheckBoxAskIniOverwrite.Checked
            If bHighlightChange And (AudioMuxer.glbSpecWebIni = "" Or AudioMuxer.glbSpecWebIni = AudioMuxer.glbSpecWebDefaultIni) Then
                UpdateTitleBar(True)
            End If 'END OF Higlighting is true
        End If 'END OF Value has changed

    End Sub

    ''' <summary>
    ''' Opens the post-install HTML page from the executable's directory, using the same
    ''' check-then-launch handling as the guide.
    ''' </summary>
    Private Sub PictureBoxDonate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles PictureBoxDonate.Click

        If System.IO.File.Exists(AudioMuxer.ReturnDirectoryName(AudioMuxer.glbSpecWebPath) & "\SpecWebPostInstall.html") Then
            Try
                Process.Start(AudioMuxer.ReturnDirectoryName(AudioMuxer.glbSpecWebPath) & "\SpecWebPostInstall.html")
            Catch ex As Exception
                'file will automatically not be started
            End Try 'END OF Try Catch block
        Else
            MsgBox("The donation information could not be retrieved from the SpecWeb directory """ & AudioMuxer.ReturnDirectoryName(AudioMuxer.glbSpecWebPath) & """", MsgBoxStyle.Exclamation, "Error Message")
        End If

    End Sub

    Private Sub PictureBoxDonate_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles PictureBoxDonate.MouseEnter

        ' Hover shows image index 1 and leaving restores index 0, so ImageList1 must hold at least
        ' two images.
        PictureBoxDonate.Image = ImageList1.Images(1)
    End Sub

    Private Sub PictureBoxDonate_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles PictureBoxDonate.MouseLeave

        PictureBoxDonate.Image = ImageList1.Images(0)

    End Sub


    ''' <summary>
    ''' bExternalChanges is cleared before the modal dialog opens, so a True value afterwards
    ''' reflects only changes made while it was open.
    ''' </summary>
    Private Sub ButtonSpeakerSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ButtonSpeakerSettings.Click

        'Initialisations
        bExternalChanges = False
        'Retrieve main form and show it at runtime    
        Dim SpecWebSettingsSpeakerForm As New SpecWebSettingsSpeakers
        SpecWebSettingsSpeakerForm.Owner = Me
        SpecWebSettingsSpeakerForm.ShowDialog()
        ' A form shown with ShowDialog is hidden rather than disposed when it closes, so it is
        ' disposed explicitly here.
        SpecWebSettingsSpeakerForm.Dispose()
        ' Runs whether or not anything changed, so the preset label is always refreshed. It may
        ' also ask about the center width.
        UpdatePresets()

        'Determine whether an update is needed
        If bExternalChanges Then
            UpdateTitleBar(True)
        End If 'END OF Update selection
    End Sub

    ''' <summary>
    ''' Ends every process whose name is "specweb". When none are running, UBound of the empty array
    ''' is -1 and the loop body never runs.
    ''' </summary>
    Private Sub StopSpecWeb()

        Dim processes As Process() = Process.GetProcessesByName("specweb")
        Dim i As Integer
        ' One Try wraps the whole loop, so an exception on one process leaves the loop, and the
        ' processes after it in the array are not ended.
        Try
            For i = 0 To UBound(processes)
                processes(i).Kill()
            Next
        Catch ex As Exception
            ' FAIL
        End Try

    End Sub

    Private Sub ButtonPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ButtonPlay.Click

        Dim cmdString As String
        ' Three checks run in order: the path is set, the file exists, and a node is selected. A
        ' failure is reported only through glbReturnString, with no message box.
        If AudioMuxer.glbSpecWebPath <> "" Then
            If System.IO.File.Exists(AudioMuxer.glbSpecWebPath) Then
                If AudioList.SelectedNode IsNot Nothing Then
                    ' Pending edits are flushed before launch so that they are on disk first.
                    SaveChangesIfNeeded()
                    Dim bSuccess As Boolean
                    Dim sNameOfCurrentAudioFile, sWindDirectory, sCurrDirectory As String
                    'Determine which is the base TrueHD file 
                    If AudioList.SelectedNode.Parent IsNot Nothing Then
                        sNameOfCurrentAudioFile = AudioList.Nodes(AudioList.SelectedNode.Parent.Index).Text
                    Else
                        sNameOfCurrentAudioFile = AudioList.Nodes(AudioList.SelectedNode.Index).Text
                    End If 'END OF Node is child item 
                    sWindDirectory = AudioMuxer.ReturnDirectoryName(AudioMuxer.glbSpecWebPath)
                    sCurrDirectory = System.Environment.CurrentDirectory
                    'Modify working directory
                    bSuccess = AudioToolBox.ChangeDirectory(sWindDirectory)
                    If bSuccess Then
                        ' For example, device 2 and file a.thd give the arguments -q -P2 "a.thd".
                        ' The quotes keep paths that contain spaces as one argument.
                        cmdString = "-q -P" & Val(tmpSWOutputDevice).ToString.Trim & " """ & sNameOfCurrentAudioFile & """"

                        AudioMuxer.DebugPrint("SpecWeb --> " & cmdString)
                        ' Any earlier instance is ended first, so only one plays at a time.
                        Call StopSpecWeb()
                        If Not AudioMuxer.glbSpecWebShowConsole Then
                            ' Wait is False, so Shell returns at once and the form stays
                            ' responsive. The console window stays hidden unless
                            ' glbSpecWebShowConsole is set.
                            Call Shell(AudioMuxer.ReturnFilename(AudioMuxer.glbSpecWebPath) & " " & cmdString, AppWinStyle.Hide, False, -1)
                        Else
                            Call Shell(AudioMuxer.ReturnFilename(AudioMuxer.glbSpecWebPath) & " " & cmdString, AppWinStyle.NormalFocus, False, -1)
                        End If 'END OF Window is shown
                        'Set directory back to original one
                        AudioToolBox.ChangeDirectory(sCurrDirectory)
                    End If 'END OF Change dir

                Else
                    AudioMuxer.glbReturnString = "ERROR: Nothing selected. Please select a track first"
                End If 'END OF Selection is made
            Else
                AudioMuxer.glbReturnString = "ERROR: """ & AudioMuxer.glbSpecWebPath & """ not found"
            End If 'END OF SpecWeb file is installed
        Else
            AudioMuxer.glbReturnString = "ERROR: Location of SpecWeb.exe not defined" & vbCrLf & _
              "Please complete the set-up using Application/Settings and click on the SpecWeb button"
        End If 'END OF Path is present 
    End Sub


    ''' <summary>
    ''' Follows the speaker dialog's pattern. UpdateZagPanel refreshes the summary text afterwards,
    ''' whether or not anything changed.
    ''' </summary>
    Private Sub ButtonZagGainSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ButtonZagGainSettings.Click

        'Initialisations
        bExternalChanges = False
        'Retrieve main form and show it at runtime    
        Dim SpecWebSettingsZagForm As New SpecWebSettingsZag
        SpecWebSettingsZagForm.Owner = Me
        SpecWebSettingsZagForm.ShowDialog()
        SpecWebSettingsZagForm.Dispose()
        UpdateZagPanel()

        'Determine whether an update is needed
        If bExternalChanges Then
            UpdateTitleBar(True)
        End If 'END OF Update selection
    End Sub

    Private Sub ButtonStopPlaying_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ButtonStopPlaying.Click

        ' Same termination as before a launch, without starting a new one.
        Call StopSpecWeb()
    End Sub


#End Region 'END OF SpecWeb functions

#Region "Treeview presets"
    ''' <summary>
    ''' Pending edits for the previous selection are flushed before the new node's ini is loaded
    ''' over the tmpSW fields.
    ''' </summary>
    Private Sub AudioList_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) _
    Handles AudioList.AfterSelect

        If AudioList.SelectedNode IsNot Nothing Then
            'Make sure the parameters changed afterwards will be used 
            SaveChangesIfNeeded()

            Dim sCurrFilename As String = ""
            Dim tmp As Boolean
            'Determine which is the base TrueHD file 
            If AudioList.SelectedNode.Parent IsNot Nothing Then
                ' A child node's text is the ini path itself.
                sCurrFilename = AudioList.SelectedNode.Text
            ElseIf AudioList.SelectedNode.Nodes.Count > 0 Then
                ' A top-level node uses its first child's ini. A top-level node without children
                ' leaves the name empty, so nothing is loaded and the previous values remain.
                sCurrFilename = AudioList.Nodes(AudioList.SelectedNode.Index).Nodes(0).Text
            End If 'END OF Node is a true HD file

            'Load SpecWeb File
            If System.IO.File.Exists(sCurrFilename) Then
                tmp = AudioMuxer.ReadSpecWebIniFile(sCurrFilename, tmpSWMethod, tmpSWPreGain, tmpSWLFGain, tmpSWRFGain, tmpSWCGain, tmpSWLFEGain, tmpSWLSGain, tmpSWRSGain, _
                                                    tmpSWNormOnly, tmpSWMatchLevel, tmpSWPeakLevel, tmpSWC2FLevel, tmpSWLFE2FLevel, tmpSWR2FLevel, _
                                                    tmpSWImageWidth, tmpSWCenterWidth, tmpSWFrontWidth, tmpSWArcTanMode, tmpSWAdjSpeaker, tmpSWLSBlend, tmpSWRSBlend, _
                                                    tmpSWStage1, tmpSWStage2, tmpSWStage3, tmpSWWrapRears, tmpSWUseZag, tmpSWKeepResult, tmpSWIniPerFile, tmpSWVersioning, tmpSWAskIniOverwrite, _
                                                    tmpSWPanMode, tmpSWRotation, tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker, tmpSWUseVST, tmpSWOutputDevice, tmpSWCrossfade, tmpSWAmbientmode, tmpSWKeepAll)

                If tmp Then
                    'Hand over settings to rest of the GUI
                    AudioMuxer.glbSpecWebIni = sCurrFilename
                    UpdateTextTitleBar()
                    ' Highlighting is off around UpdateForm so that control events raised by the
                    ' refresh are not taken as user edits. bIniFileToBeSaved is then cleared
                    ' because the form now matches the file.
                    bHighlightChange = False
                    UpdateForm()
                    bHighlightChange = True
                    bIniFileToBeSaved = False
                Else
                    MsgBox("An error has occurred when loading the SpecWeb ini file """ & sCurrFilename & """", MsgBoxStyle.Exclamation, "Error Message")
                End If
            End If
        End If
    End Sub
#End Region 'END OF Treeview presets

    Private Sub ComboBoxOutputDevice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ComboBoxOutputDevice.SelectedIndexChanged

        Dim sOutputDevice() As String
        Dim iDevice As Integer

        ' Items are expected to look like "3:Name". The part before the first colon is parsed, so
        ' "3:Name" gives device 3.
        sOutputDevice = Split(CStr(ComboBoxOutputDevice.SelectedItem), ":")
        ' A non-numeric prefix, or no selection (CStr gives an empty string), fails the parse and
        ' leaves tmpSWOutputDevice unchanged.
        If Integer.TryParse(sOutputDevice(0), iDevice) Then
            tmpSWOutputDevice = iDevice
            If bHighlightChange And (AudioMuxer.glbSpecWebIni = "" Or AudioMuxer.glbSpecWebIni = AudioMuxer.glbSpecWebDefaultIni) Then
                UpdateTitleBar(True)
            End If 'END OF Higlighting is true
        End If 'END OF Entry has changed

    End Sub
 
End Class

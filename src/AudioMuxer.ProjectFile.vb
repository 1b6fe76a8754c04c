' Manages the project file of the form: saving the current options and the audio and image lists,
' reading them back with media paths resolved, and showing the saved state in the title bar. The
' menu handlers run the order the code relies on: the load handler has ClearProject run first,
' ReadProjectFile fills the lists, then the project name is stored and the title refreshed.
' bProjectToBeSaved is the shared unsaved-changes flag; UpdateTitleBar sets it and
' AskToSaveProjectFile reads it when the form closes. Save and Save As mark the project clean only
' after SaveProjectFile returns True.
Imports System.IO

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region "Title Bar"
    ''' <summary>
    ''' True while the loaded project has unsaved changes; changed only through UpdateTitleBar.
    ''' </summary>
    Private bProjectToBeSaved As Boolean

    Private Sub UpdateTitleBar(ByVal bToBeSaved As Boolean, ByVal bRefresh As Boolean)
        'Update Title Bar with current project file and the mark of its unsaved changes
        If bRefresh Or bProjectToBeSaved <> bToBeSaved Then
            bProjectToBeSaved = bToBeSaved
            Text = glbFormLabel
            If glbNameOfProjectFile <> "" Then
                Text = Text & " - " & glbNameOfProjectFile
            End If
            ' The star is shown only for a named project; with label X and project
            ' C:\a.project.txt unsaved, the title becomes "X - C:\a.project.txt *".
            If bProjectToBeSaved And glbNameOfProjectFile <> "" Then
                Text = Text & " *"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prompts only when changes are pending; Yes saves to the current project name, No leaves the
    ''' file untouched, and the flag is not reset either way.
    ''' </summary>
    Private Sub AskToSaveProjectFile()
        If bProjectToBeSaved Then
            Beep()
            If MsgBox("The project """ & glbNameOfProjectFile & """ has been changed." & vbCrLf & _
                      "Do you want to save the changes?" & vbCrLf & vbCrLf & _
                      "Press Yes to save the project or No to discard the changes.", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                SaveProjectFile(glbNameOfProjectFile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a named project is checked, and the close always goes ahead whatever the answer.
    ''' </summary>
    Private Sub AudioMuxer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If glbNameOfProjectFile <> "" Then
            AskToSaveProjectFile()
        End If
    End Sub
#End Region

#Region "Project File"
    'Latin-1, one key=value per line as AudioMuxer.ini; a key per list entry:
    'glbAudioFile (followed by glbAudioInfo, glbAudioTags and its glbAudioChapter lines), glbImageFile
    Private Function SaveProjectFile(ByVal xProjectFile As String) As Boolean
        ' Values come from the shared fields and the check boxes rather than from arguments, so
        ' the form must reflect the current options before saving.
        Dim s As IO.StreamWriter

        Try
            ' Append is False, so saving always replaces the previous project file.
            s = New IO.StreamWriter(xProjectFile, False, glbLatin1Encoding)

            s.WriteLine("glbDefaultOutput=" & glbDefaultOutput)
            s.WriteLine("glbVideoDVD=" & glbVideoDVD)
            s.WriteLine("glbVideoOther=" & glbVideoOther)
            s.WriteLine("glbEncode=" & glbEncode)
            s.WriteLine("glbBlankVideo=" & glbBlankVideo)
            s.WriteLine("glbDVDExportIso=" & glbDVDExportIso)
            s.WriteLine("glbSplitFiles=" & glbSplitFiles)
            s.WriteLine("glbSplitFilesMethod=" & glbSplitFilesMethod)
            s.WriteLine("glbThumbnails=" & glbThumbnails)
            s.WriteLine("glbMKVExport=" & glbMKVExport)
            s.WriteLine("glbMKVExportFormat=" & glbMKVExportFormat)
            s.WriteLine("glbMKVExportIso=" & glbMKVExportIso)
            s.WriteLine("glbMKVExport4Gb=" & glbMKVExport4Gb)
            s.WriteLine("glbMKVExportShortNames=" & glbMKVExportShortNames)
            s.WriteLine("glbMKVExportWriteCD=" & glbMKVExportWriteCD)
            s.WriteLine("glbMKVExportReTag=" & glbMKVExportReTag)
            s.WriteLine("glbBlur=" & glbBlur)
            s.WriteLine("glbBlurValue=" & glbBlurValue)
            s.WriteLine("glbFlacLevel=" & glbFlacLevel)
            s.WriteLine("CheckBoxSplitAudioInFiles=" & CheckBoxSplitAudioInFiles.Checked)
            s.WriteLine("CheckBoxRenameFiles=" & CheckBoxRenameFiles.Checked)
            s.WriteLine("CheckBoxUseCurrentSplit=" & CheckBoxUseCurrentSplit.Checked)
            s.WriteLine("CheckBoxReTag=" & CheckBoxReTag.Checked)
            s.WriteLine("CheckBoxFlacExport=" & CheckBoxFlacExport.Checked)

            ' Each audio node is expected to hold its info text as child 0 and its tags as child
            ' 1, with the chapters as children of the tags node; this order is what
            ' ReadProjectFile rebuilds.
            For Each xNode As TreeNode In AudioList.Nodes
                s.WriteLine("glbAudioFile=" & xNode.Text)
                s.WriteLine("glbAudioInfo=" & xNode.Nodes(0).Text)
                s.WriteLine("glbAudioTags=" & xNode.Nodes(1).Text)
                For Each xChapter As TreeNode In xNode.Nodes(1).Nodes
                    s.WriteLine("glbAudioChapter=" & xChapter.Text)
                Next
            Next
            For Each xItem As Object In ImageList.Items
                s.WriteLine("glbImageFile=" & xItem)
            Next

            s.Close()
            Return True
        Catch ex As Exception
            ' Errors are shown to the user and reported as False, which keeps callers from marking
            ' the project as saved.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Message")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lines without an equals sign and unknown keys are skipped; the text before the first equals
    ''' sign is the trimmed key and everything after it is the untrimmed value.
    ''' </summary>
    Private Sub ReadProjectFile(ByVal xProjectFile As String)
        Dim Reader As StreamReader
        Dim Line, Key, Value, strFile, strMissing As String
        Dim strProjectDirectory As String = ReturnDirectoryName(xProjectFile)
        Dim bFound As Boolean
        Dim xNode As TreeNode = Nothing
        ' Audio nodes are collected here and added to AudioList only after the whole file has been
        ' read.
        Dim xNodes As New List(Of TreeNode)

        strMissing = ""
        Try
            Reader = New StreamReader(xProjectFile, glbLatin1Encoding)
            Line = Reader.ReadLine()
            While Line IsNot Nothing
                If InStr(Line, "=") > 0 Then
                    Key = Trim(Strings.Left(Line, InStr(Line, "=") - 1))
                    Value = Mid(Line, InStr(Line, "=") + 1)
                    Select Case Key
                        Case "glbAudioFile"
                            'media paths: as saved, else in the folder of the project
                            strFile = CheckFileExists(Value, strProjectDirectory)
                            If strFile = "" Then
                                strMissing = strMissing & Value & vbCrLf
                                xNode = Nothing
                            Else
                                xNode = New TreeNode(strFile)
                                xNodes.Add(xNode)
                            End If
                        ' Info and tags are added in file order and so become child 0 and child 1;
                        ' chapters rely on the tags node already being present as child 1.
                        Case "glbAudioInfo", "glbAudioTags"
                            If xNode IsNot Nothing Then xNode.Nodes.Add(Value)
                        Case "glbAudioChapter"
                            If xNode IsNot Nothing Then
                                xNode.Nodes(1).Nodes.Add(Value).ForeColor = Color.DarkBlue
                                xNode.Nodes(1).ForeColor = Color.DarkBlue
                            End If
                        Case "glbImageFile"
                            ' An image entry may hold several paths joined by " | "; DEFAULT parts
                            ' are kept as they are and each other part is resolved, so "a.jpg |
                            ' DEFAULT" with a.jpg in the project folder becomes that full path
                            ' followed by " | DEFAULT".
                            Dim strParts() As String = Split(Value, " | ")
                            bFound = True
                            For i As Integer = 0 To UBound(strParts)
                                If strParts(i) <> "DEFAULT" Then
                                    strFile = CheckFileExists(strParts(i), strProjectDirectory)
                                    If strFile = "" Then
                                        strMissing = strMissing & strParts(i) & vbCrLf
                                        bFound = False
                                    End If
                                    strParts(i) = strFile
                                End If
                            Next
                            ' If any part is missing, the whole entry is dropped, while every
                            ' missing part is still listed.
                            If bFound Then ImageList.Items.Add(Join(strParts, " | "))
                        Case "glbDefaultOutput" : glbDefaultOutput = Value
                        Case "glbVideoDVD" : glbVideoDVD = Value
                        Case "glbVideoOther" : glbVideoOther = Value
                        ' Only the exact text True sets a Boolean; any other value, including true
                        ' in lowercase, gives False.
                        Case "glbEncode" : glbEncode = (Value = "True")
                        Case "glbBlankVideo" : glbBlankVideo = (Value = "True")
                        Case "glbDVDExportIso" : glbDVDExportIso = (Value = "True")
                        Case "glbSplitFiles" : glbSplitFiles = (Value = "True")
                        Case "glbSplitFilesMethod" : glbSplitFilesMethod = Value
                        Case "glbThumbnails" : glbThumbnails = (Value = "True")
                        Case "glbMKVExport" : glbMKVExport = (Value = "True")
                        Case "glbMKVExportFormat" : glbMKVExportFormat = Value
                        Case "glbMKVExportIso" : glbMKVExportIso = (Value = "True")
                        Case "glbMKVExport4Gb" : glbMKVExport4Gb = (Value = "True")
                        Case "glbMKVExportShortNames" : glbMKVExportShortNames = (Value = "True")
                        Case "glbMKVExportWriteCD" : glbMKVExportWriteCD = (Value = "True")
                        Case "glbMKVExportReTag" : glbMKVExportReTag = (Value = "True")
                        Case "glbBlur" : glbBlur = (Value = "True")
                        ' Val reads the leading number, so "12px" gives 12 and a non-numeric value
                        ' gives 0.
                        Case "glbBlurValue" : glbBlurValue = CInt(Val(Value))
                        Case "glbFlacLevel" : glbFlacLevel = Value
                        Case "CheckBoxSplitAudioInFiles" : CheckBoxSplitAudioInFiles.Checked = (Value = "True")
                        Case "CheckBoxRenameFiles" : CheckBoxRenameFiles.Checked = (Value = "True")
                        Case "CheckBoxUseCurrentSplit" : CheckBoxUseCurrentSplit.Checked = (Value = "True")
                        Case "CheckBoxReTag" : CheckBoxReTag.Checked = (Value = "True")
                        Case "CheckBoxFlacExport" : CheckBoxFlacExport.Checked = (Value = "True")
                    End Select
                End If
                Line = Reader.ReadLine()
            End While
            Reader.Close()
        Catch ex As Exception
            ' A read error stops reading at that line, but everything read so far is still applied
            ' below.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Message")
        End Try

        'Show the options and the lists
        DeriveValues(glbDefaultOutput, glbVideoDVD, glbVideoOther, glbNTSCVideo, glbWideScreen, glbHDSize, glbBlankVideoFile, glbHD480WS)
        UpdateMainForm(glbDefaultOutput)
        ' IndexOf returns -1 when the stored level is not among the items, which leaves the combo
        ' box without a selection.
        ComboBoxFlacLevel.SelectedIndex = ComboBoxFlacLevel.Items.IndexOf(glbFlacLevel)
        AudioList.Nodes.AddRange(xNodes.ToArray)
        ' Each audio format is taken from the info text in child 0 of the node.
        For Each xNode In xNodes
            UpdateAudioListFormat(xNode.Nodes(0).Text)
        Next
        If AudioList.Nodes.Count > 0 Then
            AudioList.SelectedNode = AudioList.Nodes(0)
            LabelSize.Text = CalcSize(False)
        End If
        If ImageList.Items.Count > 0 Then
            ImageList.SelectedIndex = 0
            ShowImageThumb(ImageList.SelectedItem)
        End If
        If strMissing <> "" Then
            MsgBox("The following files of the project have not been found and are left out:" & vbCrLf & vbCrLf & strMissing, MsgBoxStyle.Exclamation, "Warning")
        End If
    End Sub

    Private Sub LoadProjectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadProjectToolStripMenuItem.Click
        ' The current project is cleared first, and nothing is loaded if ClearProject returns
        ' False.
        If Not ClearProject() Then Exit Sub
        With OpenFileDialog
            .FilterIndex = 1
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DereferenceLinks = True
            .Filter = "AudioMuxer Project Files (*.project.txt)|*.project.txt"
            .Multiselect = False
            .RestoreDirectory = False
            .ShowHelp = True
            .ShowReadOnly = False
            .Title = "Load a AudioMuxer Project File"
            .ValidateNames = True
            .FileName = ""
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ReadProjectFile(.FileName)
                glbNameOfProjectFile = .FileName
                ' The freshly loaded project counts as unchanged, and the refresh forces the title
                ' to show the new name.
                UpdateTitleBar(False, True)
                GenerateSlide(False)
                AudioList.Focus()
            End If
        End With
    End Sub

    Private Sub SaveProjectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveProjectToolStripMenuItem.Click
        ' A project that has never been named is routed to Save As; otherwise it is marked clean
        ' only if the write succeeded.
        If glbNameOfProjectFile = "" Then
            SaveProjectAsToolStripMenuItem_Click(sender, e)
        ElseIf SaveProjectFile(glbNameOfProjectFile) Then
            UpdateTitleBar(False, True)
        End If
    End Sub

    Private Sub SaveProjectAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveProjectAsToolStripMenuItem.Click
        Dim bDone As Boolean = False
        With SaveFileDialog
            .AutoUpgradeEnabled = True
            .DefaultExt = ".project.txt"
            If glbNameOfProjectFile <> "" Then
                .FileName = ReturnFilename(glbNameOfProjectFile)
                .InitialDirectory = ReturnDirectoryName(glbNameOfProjectFile)
            Else
                .FileName = "AudioMuxer.project.txt"
                .InitialDirectory = Environment.CurrentDirectory
            End If
            .Filter = "AudioMuxer Project Files (*.project.txt)|*.project.txt"
            .AddExtension = True
            .OverwritePrompt = True
            .Title = "Save As a AudioMuxer Project File"
            ' The dialog is shown again until the user picks a writable file or cancels.
            Do While Not bDone
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    If AudioToolBox.FileAccessible(.FileName) Then
                        ' bDone is set before saving, so a failed save also ends the loop; the
                        ' message comes from SaveProjectFile, and the project name stays
                        ' unchanged.
                        bDone = True
                        If SaveProjectFile(.FileName) Then
                            glbNameOfProjectFile = .FileName
                            UpdateTitleBar(False, True)
                        End If
                    Else
                        ' The name was rejected by FileAccessible, so the dialog reopens for
                        ' another choice.
                        MsgBox("""" & .FileName & """ appears not to be writable." & vbCrLf & "Please choose another output location/name.", MsgBoxStyle.Exclamation, "Error Message")
                    End If
                Else
                    bDone = True
                End If
            Loop
        End With
    End Sub
#End Region

End Class

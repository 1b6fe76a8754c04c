''' <summary>
''' Lets the user combine single audio files into named output WAV groups and split them again,
''' using a one-level tree view whose check boxes mark what to act on. On load, the top-level nodes
''' come from the CRLF-separated global file list, with image 0 marking single files and image 1
''' marking groups. Group To and then OK move the checked single files under a new group node, and
''' the group's name is recorded in glbNodesInList so names stay unique. Ungroup reverses this.
''' Return writes the tree back into the globals and closes the form.
''' </summary>
Public Class AudioGroupFiles
    Dim strTextBox As String = Nothing

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        ' Cancel closes the form without touching any of the globals, so the caller's file list
        ' stays as it was when the form opened.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub Return_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReturn.Click
        Dim i As Integer

        ' The list and count are rebuilt from scratch because ungrouped files may have returned to
        ' the top level. Group text is appended to glbNodesToAdd, which is not cleared here.
        glbListOfFilesToGroup = ""
        glbNumOfFilesToGroup = 0

        For i = 0 To TreeViewGroupFiles.Nodes.Count - 1
            If TreeViewGroupFiles.Nodes.Item(i).Nodes.Count > 0 Then
                'multi-named file
                glbNodesToAdd &= TreeViewGroupFiles.Nodes.Item(i).Text & " > "
                Dim j As Integer
                For j = 0 To TreeViewGroupFiles.Nodes.Item(i).Nodes.Count - 1
                    glbNodesToAdd &= TreeViewGroupFiles.Nodes.Item(i).Nodes.Item(j).Text & vbCrLf
                Next j
                glbNodesToAdd &= " < "

            Else
                'single-named file
                glbListOfFilesToGroup &= TreeViewGroupFiles.Nodes.Item(i).Text & vbCrLf
                glbNumOfFilesToGroup += 1
            End If
        Next i

        Me.Close()
    End Sub


    Private Sub AudioGroupFiles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont

        Dim intIndex As Integer

        Dim dblX2 As Double
        Dim dblY2 As Double
        If Not Me.Owner Is Nothing Then
            ' Centres the dialog on its owner, or on the primary screen's working area when there
            ' is no owner. For example, an owner at X=100 that is 800 wide and a dialog 400 wide
            ' gives X = 100 + 400 - 200 = 300.
            dblX2 = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            dblY2 = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        Else
            dblX2 = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            dblY2 = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AdjustPositionOnScreen(dblX2, dblY2)
        Dim h As New Point(CInt(dblX2), CInt(dblY2))
        Me.Location = h

        TextBoxInputName.Text = "Name of output Wav file"
        strTextBox = TextBoxInputName.Text

        ' The name box and OK button stay hidden until Group To accepts a selection. Return stays
        ' disabled until at least one group exists.
        TextBoxInputName.Visible = False
        ButtonOK.Visible = False
        ButtonReturn.Enabled = False

        TreeViewGroupFiles.Nodes.Clear()
        TreeViewGroupFiles.CheckBoxes = True

        Dim name() = Split(glbListOfFilesToGroup, vbCrLf)
        For intIndex = 0 To UBound(name)
            ' Split leaves an empty last element after the trailing CRLF, and empty entries are
            ' skipped so they don't become blank nodes.
            If name(intIndex) = "" Then
                'do nothing
            Else
                TreeViewGroupFiles.Nodes.Add(name(intIndex))
                Dim intCurrentNode As Integer = TreeViewGroupFiles.Nodes.Count - 1
                ' Image 0 marks a single file. The select-all buttons test for image 0, and
                ' ButtonOK looks for the first node whose image is not 1.
                TreeViewGroupFiles.Nodes.Item(intCurrentNode).ImageIndex = 0
                TreeViewGroupFiles.Nodes.Item(intCurrentNode).SelectedImageIndex = 0
            End If
        Next intIndex

    End Sub
    ''' <summary>
    ''' Counts checked top-level nodes only. When bToGroup is True it counts childless nodes, which
    ''' are the files that can be grouped. When False it counts nodes that have children, which are
    ''' the groups that can be ungrouped.
    ''' </summary>
    Private Function CheckedCount(ByVal bToGroup As Boolean) As Integer
        Dim intCheckedCount As Integer = 0

        Dim i As Integer
        For i = 0 To TreeViewGroupFiles.Nodes.Count - 1
            If TreeViewGroupFiles.Nodes.Item(i).Checked Then
                If bToGroup Then
                    If TreeViewGroupFiles.Nodes.Item(i).Nodes.Count <= 0 Then
                        intCheckedCount += 1
                    End If
                Else
                    If TreeViewGroupFiles.Nodes.Item(i).Nodes.Count > 0 Then
                        intCheckedCount += 1
                    End If
                End If
            End If
        Next i
        Return intCheckedCount
    End Function

    Private Sub ButtonGroupTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGroupTo.Click
        Dim intCheckedCount As Integer = CheckedCount(True)

        If intCheckedCount > 0 Then
            ' The limit is one more than glbNumMainChannels. For example, a value of 5 allows up
            ' to 6 files per group.
            If intCheckedCount <= glbNumMainChannels + 1 Then
                ButtonOK.Visible = True
                TextBoxInputName.Visible = True
                ' Selecting the existing text lets the user type straight over the previous or
                ' default name.
                TextBoxInputName.SelectAll()
                TextBoxInputName.Focus()
            Else
                MsgBox("Only a maximum of " & Trim(CStr(glbNumMainChannels + 1)) & " files (" & glbComboBoxLayout & ") can be selected to be grouped together.", MsgBoxStyle.Exclamation, "Error Message")
            End If
        Else
            MsgBox("No files selected to be grouped together.", MsgBoxStyle.Exclamation, "Error Message")
        End If
    End Sub
    Private Function FoundInList(ByVal strOutputFile As String) As Boolean
        Dim bFlag As Boolean = False
        Dim i As Integer

        ' The comparison ignores case, so "Mix.WAV" counts as a duplicate of "mix.wav". The empty
        ' element after the last CRLF is compared as well.
        Dim strListName() = Split(glbNodesInList, vbCrLf)
        i = 0
        Do While i <= UBound(strListName) And bFlag = False
            If strOutputFile.ToLower = strListName(i).ToLower Then
                bFlag = True
            Else
                i += 1
            End If
        Loop

        FoundInList = bFlag
    End Function

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim ThisNodeIndex As Integer
        Dim i, PreviousIndex As Integer

        Dim strOutputName As String = ""
        Dim bFoundImage1 As Boolean = False

        ' After invalid characters are removed, a name that is blank or only spaces is silently
        ' ignored and the form stays as it is.
        TextBoxInputName.Text = RemoveInvalidChars(TextBoxInputName.Text)
        If Not Trim(TextBoxInputName.Text) = "" Then

            ' ".wav" is added only when it is missing, ignoring case: "Mix" becomes "Mix.wav",
            ' while "Mix.WAV" is kept unchanged.
            If TextBoxInputName.Text.ToLower.EndsWith(".wav") Then
                strOutputName = TextBoxInputName.Text
            Else
                strOutputName = TextBoxInputName.Text & ".wav"
            End If

            If Not FoundInList(strOutputName) Then

                TreeViewGroupFiles.BeginUpdate()

                'find index of the first node that is not a group (ImageIndex<>1), if any
                i = 0
                ' The scan stops at the first node that is not a group. PreviousIndex becomes that
                ' position, or the node count if every node is a group. New groups are therefore
                ' placed ahead of the remaining single files.
                Do While (i <= TreeViewGroupFiles.Nodes.Count - 1) And (bFoundImage1 = False)
                    If TreeViewGroupFiles.Nodes.Item(i).ImageIndex = 1 Then
                        i += 1
                    Else
                        bFoundImage1 = True
                    End If
                Loop
                PreviousIndex = i

                ' Nodes.Add always appends at the end, so the new node is cloned, removed and
                ' re-inserted at PreviousIndex to move it into place.
                TreeViewGroupFiles.Nodes.Add(strOutputName)
                glbNodesInList &= strOutputName & vbCrLf ' save name in global
                ThisNodeIndex = TreeViewGroupFiles.Nodes.Count - 1 'index for the current node

                TreeViewGroupFiles.Nodes.Item(ThisNodeIndex).ImageIndex = 1
                TreeViewGroupFiles.Nodes.Item(ThisNodeIndex).SelectedImageIndex = 1
                ' The group starts unchecked so the move loop below does not treat it as one of
                ' the files to move.
                TreeViewGroupFiles.Nodes.Item(ThisNodeIndex).Checked = False

                Dim tmpTreeNode As TreeNode

                tmpTreeNode = CType(TreeViewGroupFiles.Nodes.Item(ThisNodeIndex).Clone, TreeNode)
                TreeViewGroupFiles.Nodes.Item(ThisNodeIndex).Remove()
                TreeViewGroupFiles.Nodes.Insert(PreviousIndex, tmpTreeNode)

                'move all the checked items into the ThisNode
                i = 0
                ' The scan checks every top-level node. All nodes before PreviousIndex have image
                ' 1, so removing single files at later positions does not shift the group's index.
                Do While i <= TreeViewGroupFiles.Nodes.Count - 1
                    If TreeViewGroupFiles.Nodes.Item(i).Checked Then
                        If TreeViewGroupFiles.Nodes.Item(i).Nodes.Count <= 0 Then
                            'unselect item
                            TreeViewGroupFiles.Nodes.Item(i).Checked = False

                            'copy node to ThisNode
                            tmpTreeNode = CType(TreeViewGroupFiles.Nodes.Item(i).Clone, TreeNode)
                            ' i is not advanced after a removal, because the next node slides into
                            ' position i.
                            TreeViewGroupFiles.Nodes.Item(i).Remove()
                            ' Moved files are unchecked clones, so checking the group later does
                            ' not carry file selections along with it.
                            TreeViewGroupFiles.Nodes.Item(PreviousIndex).Nodes.Add(tmpTreeNode)
                        Else
                            i += 1
                        End If
                    Else
                        i += 1
                    End If
                Loop

                'select output node
                TreeViewGroupFiles.Nodes.Item(PreviousIndex).Expand()
                TreeViewGroupFiles.SelectedNode = TreeViewGroupFiles.Nodes.Item(PreviousIndex)

                TreeViewGroupFiles.EndUpdate()
                TreeViewGroupFiles.Focus()
                TreeViewGroupFiles.Refresh()

                TextBoxInputName.Visible = False
                ButtonOK.Visible = False
                ' Return becomes available once at least one group exists.
                ButtonReturn.Enabled = True
            Else
                MsgBox("Output filename " & Chr(34) & strOutputName & Chr(34) & " is already in the list. Please choose another name.", MsgBoxStyle.Exclamation, "Error message")
                TextBoxInputName.SelectAll()
                TextBoxInputName.Focus()
            End If
        End If
    End Sub

    Private Sub ButtonUngroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUngroup.Click
        Dim bFoundMulti As Boolean = False

        Dim intCheckedCount As Integer = CheckedCount(False)
        If intCheckedCount > 0 Then
            Dim i As Integer = 0
            ' This pre-scan finds whether any checked node with children exists, and shows the
            ' message if none does.
            Do While (i <= TreeViewGroupFiles.Nodes.Count - 1) And bFoundMulti = False
                If TreeViewGroupFiles.Nodes.Item(i).Checked And TreeViewGroupFiles.Nodes.Item(i).Nodes.Count > 0 Then
                    bFoundMulti = True
                Else
                    i += 1
                End If
            Loop

            If bFoundMulti Then

                i = 0

                TreeViewGroupFiles.BeginUpdate()

                Do While i <= TreeViewGroupFiles.Nodes.Count - 1
                    If TreeViewGroupFiles.Nodes.Item(i).Checked And TreeViewGroupFiles.Nodes.Item(i).Nodes.Count > 0 Then
                        Dim j As Integer

                        ' The loop bounds are fixed when the loop starts, so it runs once per
                        ' original child. Each pass takes the current last child and inserts it
                        ' directly after the group. This keeps the original order: children A, B,
                        ' C are inserted as C, then B, then A, ending as A, B, C.
                        For j = 0 To TreeViewGroupFiles.Nodes.Item(i).Nodes.Count - 1
                            Dim intLastNodeIndex As Integer = TreeViewGroupFiles.Nodes.Item(i).Nodes.Count - 1

                            Dim tmpTreeNode As TreeNode
                            tmpTreeNode = CType(TreeViewGroupFiles.Nodes.Item(i).Nodes.Item(intLastNodeIndex).Clone, TreeNode)
                            TreeViewGroupFiles.Nodes.Insert(i + 1, tmpTreeNode)

                            TreeViewGroupFiles.Nodes.Item(i).Nodes.Item(intLastNodeIndex).Remove()
                        Next

                        'remove from list of names
                        Dim name() = Split(glbNodesInList, vbCrLf)
                        glbNodesInList = ""
                        For j = 0 To UBound(name)
                            If name(j).ToLower <> TreeViewGroupFiles.Nodes.Item(i).Text.ToLower Then
                                glbNodesInList &= name(j) & vbCrLf
                            End If
                        Next

                        ' After the group node is removed, its first former child moves into
                        ' position i. That child is then examined on the next pass instead of
                        ' being skipped.
                        TreeViewGroupFiles.Nodes.Item(i).Remove()
                    Else
                        i += 1
                    End If
                Loop

                TreeViewGroupFiles.EndUpdate()
                TreeViewGroupFiles.Focus()
                TreeViewGroupFiles.Refresh()

                ' Return is disabled again once no group names remain in the list.
                If Trim(glbNodesInList.Replace(vbCrLf, "")) = "" Then
                    ButtonReturn.Enabled = False
                End If
            Else
                MsgBox("No entries selected to ungroup.", MsgBoxStyle.Exclamation, "Error Message")
            End If
        Else
            MsgBox("No entries selected to ungroup.", MsgBoxStyle.Exclamation, "Error Message")
        End If
    End Sub


    Private Sub ButtonSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelectAll.Click
        Dim bFound As Boolean = False
        Dim intSelectedIndex As Integer
        ' Checking a node fires AfterCheck, which moves the selection to that node. The selection
        ' is saved here so it can be restored afterwards.
        Dim tnSelected As TreeNode = TreeViewGroupFiles.SelectedNode

        If Not TreeViewGroupFiles.SelectedNode Is Nothing Then
            intSelectedIndex = TreeViewGroupFiles.SelectedNode.Index
            bFound = True
        End If

        Dim i As Integer
        For i = 0 To TreeViewGroupFiles.Nodes.Count - 1
            ' Only image-0 top-level nodes are single files, so groups and the files inside them
            ' keep their check state. Without a prior selection, the first single file becomes the
            ' selection.
            If TreeViewGroupFiles.Nodes.Item(i).ImageIndex = 0 Then
                If Not bFound Then
                    intSelectedIndex = i
                    bFound = True
                End If
                TreeViewGroupFiles.Nodes.Item(i).Checked = True
            End If
        Next i

        If Not tnSelected Is Nothing Then
            TreeViewGroupFiles.SelectedNode = tnSelected
        ElseIf TreeViewGroupFiles.Nodes.Count > 0 Then
            ' When nothing was selected and no single file exists, intSelectedIndex is still 0, so
            ' the first node is selected.
            TreeViewGroupFiles.SelectedNode = TreeViewGroupFiles.Nodes.Item(intSelectedIndex)
        End If

        TreeViewGroupFiles.Focus()
        TreeViewGroupFiles.Refresh()

    End Sub

    Private Sub ButtonUnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUnselectAll.Click
        Dim bFound As Boolean = False
        Dim intSelectedIndex As Integer
        ' The node captured here is restored afterwards, as in ButtonSelectAll, because unchecking
        ' also moves the selection through AfterCheck.
        Dim tnSelected As TreeNode = TreeViewGroupFiles.SelectedNode

        If Not TreeViewGroupFiles.SelectedNode Is Nothing Then
            intSelectedIndex = TreeViewGroupFiles.SelectedNode.Index
            bFound = True
        End If


        Dim i As Integer
        For i = 0 To TreeViewGroupFiles.Nodes.Count - 1
            If TreeViewGroupFiles.Nodes.Item(i).ImageIndex = 0 Then
                If Not bFound Then
                    intSelectedIndex = i
                    bFound = True
                End If
                TreeViewGroupFiles.Nodes.Item(i).Checked = False
            End If
        Next i

        If Not tnSelected Is Nothing Then
            TreeViewGroupFiles.SelectedNode = tnSelected
        ElseIf TreeViewGroupFiles.Nodes.Count > 0 Then
            TreeViewGroupFiles.SelectedNode = TreeViewGroupFiles.Nodes.Item(intSelectedIndex)
        End If
        TreeViewGroupFiles.Focus()
        TreeViewGroupFiles.Refresh()

    End Sub

    Private Sub ButtonExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExpandAll.Click
        If TreeViewGroupFiles.Nodes.Count > 0 Then

            Dim intSelectedIndex As Integer
            ' A selected child is replaced by its parent group. The selection ends on a top-level
            ' node, which stays visible even after the tree collapses.
            If TreeViewGroupFiles.SelectedNode Is Nothing Then
                intSelectedIndex = 0
            ElseIf TreeViewGroupFiles.SelectedNode.Parent Is Nothing Then
                intSelectedIndex = TreeViewGroupFiles.SelectedNode.Index
            Else
                intSelectedIndex = TreeViewGroupFiles.SelectedNode.Parent.Index
            End If

            TreeViewGroupFiles.ExpandAll()
            TreeViewGroupFiles.SelectedNode = TreeViewGroupFiles.Nodes(intSelectedIndex)
            TreeViewGroupFiles.SelectedNode.EnsureVisible()

            TreeViewGroupFiles.Focus()
            TreeViewGroupFiles.Refresh()
        End If
    End Sub

    Private Sub ButtonCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCollapseAll.Click
        If TreeViewGroupFiles.Nodes.Count > 0 Then

            Dim intSelectedIndex As Integer
            ' Same logic as ButtonExpandAll. Here it keeps a selected child's group selected and
            ' visible after CollapseAll hides the children.
            If TreeViewGroupFiles.SelectedNode Is Nothing Then
                intSelectedIndex = 0
            ElseIf TreeViewGroupFiles.SelectedNode.Parent Is Nothing Then
                intSelectedIndex = TreeViewGroupFiles.SelectedNode.Index
            Else
                intSelectedIndex = TreeViewGroupFiles.SelectedNode.Parent.Index
            End If

            TreeViewGroupFiles.CollapseAll()
            TreeViewGroupFiles.SelectedNode = TreeViewGroupFiles.Nodes(intSelectedIndex)
            TreeViewGroupFiles.SelectedNode.EnsureVisible()

            TreeViewGroupFiles.Focus()
            TreeViewGroupFiles.Refresh()

        End If
    End Sub

    Private Sub TextBoxInputName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxInputName.TextChanged
        ' Restores the normal pointer whenever the output name is edited.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub TreeViewGroupFiles_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewGroupFiles.AfterCheck
        ' The selection follows each check-box change. This is why the select-all buttons restore
        ' the earlier selection afterwards.
        TreeViewGroupFiles.SelectedNode = e.Node
    End Sub

End Class

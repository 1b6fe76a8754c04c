' A dialog that previews and then performs renames for a block of consecutive entries in the
' AudioMuxer.AudioList tree. Each entry's pipe-separated metadata (from its second child node) is
' filtered by the tag checkboxes in MatchWithMask and turned into a folder and file name by
' AudioMuxer.DeriveDirectoryAndFilename using a mask of % codes. LoadList fills the preview list
' box, and ButtonRename_Click moves each file to the path at the same list position. Checkbox and
' mask choices live in shared fields, so they carry over to the next time the dialog is opened.
Imports System.Math
Imports System.IO

Public Class AudioRenameFiles

  ''' <summary>
  ''' Shared, so the default selections are applied only on the first open in the process; later
  ''' opens restore the previous choices from the glb fields.
  ''' </summary>
  Public Shared bFirstLoad As Boolean = True

  ''' <summary>
  ''' These flags mirror the checkboxes and are compared against them in the CheckedChanged
  ''' handlers, which makes assignments that change nothing into no-ops.
  ''' </summary>
  Public Shared glbRenameCreateFolder As Boolean
  Public Shared glbRenameArtist As Boolean
  Public Shared glbRenameAlbum As Boolean
  Public Shared glbRenameDate As Boolean
  Public Shared glbRenameGenre As Boolean
  Public Shared glbRenameComment As Boolean
  Public Shared glbRenameTitle As Boolean
  Public Shared glbRenameTrackNumber As Boolean
  Public Shared glbRenameFileName As Boolean
  Public Shared glbRenameMask As String

  Private ErrorMessage As New DialogErrorMessage

  Private strArtist, strAlbum, strTitle, strTrackNumber, strFileName As String
  ''' <summary>
  ''' Inclusive node range; list item k always corresponds to node iFromIdx + k, which
  ''' ButtonRename_Click relies on.
  ''' </summary>
  Private iFromIdx, iToIdx As Integer

  Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  ''' <summary>
  ''' Returns the metadata fields again in pipe-separated form, with unwanted tags blanked and the
  ''' trimmed source file name appended as a ninth field; the input needs at least eight fields.
  ''' </summary>
  Private Function MatchWithMask(ByVal strInput As String, ByVal IOFileInfo As FileInfo, ByVal bDiscardCreateFolder As Boolean) As String

    Dim i As Integer
    Dim astrMetaData() As String
    Dim astrCorrectedMetaData() As String
    Dim strFilename As String
    Dim strMatched As String

    astrCorrectedMetaData = Split(strInput, "|")

    For i = 0 To UBound(astrCorrectedMetaData)
      astrCorrectedMetaData(i) = Trim(astrCorrectedMetaData(i))
      ' Keeps only the part before the slash, so a track tag of "3/12" becomes "3".
      If (i = 7) Then ' Track Number
        astrMetaData = Split(astrCorrectedMetaData(i), "/")
        astrCorrectedMetaData(i) = astrMetaData(0)
      End If
    Next

    ' if "Create Folder" is checked then look only if every single metadata tag (artist and album tags in particular) has to be added to the new file name
    If (CheckBoxArtist.Checked = False) Then
      ' With bDiscardCreateFolder False, artist and album survive while Create Folder is checked
      ' even if their own boxes are not, so the directory name can still use them; with True, only
      ' their own checkboxes count.
      If bDiscardCreateFolder Then
        astrCorrectedMetaData(1) = ""
      Else
        If CheckBoxCreateFolder.Checked = False Then astrCorrectedMetaData(1) = ""
      End If
    End If

    If (CheckBoxAlbum.Checked = False) Then
      If bDiscardCreateFolder Then
        astrCorrectedMetaData(2) = ""
      Else
        If CheckBoxCreateFolder.Checked = False Then astrCorrectedMetaData(2) = ""
      End If
    End If

    ' check: date, genre, and comments are always manually added
    If (CheckBoxDate.Checked = False) Then
      ' Field 0 is never blanked, while fields 3 to 7 are cleared whenever their checkbox is off,
      ' whatever Create Folder says.
      astrCorrectedMetaData(3) = ""
    End If

    If (CheckBoxGenre.Checked = False) Then
      astrCorrectedMetaData(4) = ""
    End If

    If (CheckBoxComment.Checked = False) Then
      astrCorrectedMetaData(5) = ""
    End If

    ' this one is really optional
    If (CheckBoxTitle.Checked = False) Then
      astrCorrectedMetaData(6) = ""
    End If

    ' this one isn't automatically added if "create folder" is checked
    If (CheckBoxTrackNumber.Checked = False) Then
      astrCorrectedMetaData(7) = ""
    End If

    If (CheckBoxFilename.Checked = True) Then

      Dim iSplit As Integer

      strFilename = AudioMuxer.ReturnBaseFilename(IOFileInfo.FullName, False)
      ' InStrRev is 1-based; for "song.split2" it returns 5, so Remove(4, 11 - 5 + 1) leaves
      ' "song", dropping everything from the last ".split".
      iSplit = InStrRev(strFilename, ".split")

      If (iSplit > 0) Then
        strFilename = strFilename.Remove(iSplit - 1, Len(strFilename) - iSplit + 1)
      End If
    Else
      strFilename = ""
    End If

    strMatched = ""

    For i = 0 To 7
      ' The integer converts to Boolean as nonzero, so the separator goes before every field
      ' except the first.
      If (i) Then strMatched = strMatched & " | "
      strMatched = strMatched & astrCorrectedMetaData(i)
    Next

    ' The file name field is appended even when empty, so the result always has nine fields.
    strMatched = strMatched & " | " & strFilename

    Return (strMatched)

  End Function

  ''' <summary>
  ''' Puts " - " between tokens only when something non-blank is already present, so the first
  ''' selected token has no leading separator.
  ''' </summary>
  Private Function AddToMask(ByVal strSrc As String, ByVal bToBeAdded As Boolean, ByVal strToAdd As String) As String

    Dim strTemp As String

    strTemp = strSrc

    If (bToBeAdded = True) Then
      If Trim(strSrc) <> "" Then strTemp = strTemp & " - "
      strTemp = strTemp & strToAdd
    End If

    Return (strTemp)

  End Function

  ''' <summary>
  ''' Token order is fixed whatever order boxes were ticked in; artist, track number and title give
  ''' "%A - %N - %T". Create Folder adds no token.
  ''' </summary>
  Private Function CreateMask() As String

    Dim strTemp As String
    strTemp = ""

    strTemp = AddToMask(strTemp, CheckBoxArtist.Checked, "%A")
    strTemp = AddToMask(strTemp, CheckBoxAlbum.Checked, "%L")
    strTemp = AddToMask(strTemp, CheckBoxTrackNumber.Checked, "%N")
    strTemp = AddToMask(strTemp, CheckBoxTitle.Checked, "%T")
    strTemp = AddToMask(strTemp, CheckBoxDate.Checked, "%D")
    strTemp = AddToMask(strTemp, CheckBoxGenre.Checked, "%G")
    strTemp = AddToMask(strTemp, CheckBoxComment.Checked, "%C")
    strTemp = AddToMask(strTemp, CheckBoxFilename.Checked, "%F")

    Return (strTemp)

  End Function

  ''' <summary>
  ''' Rebuilds the whole preview from scratch, so it must be called after any change to the
  ''' checkboxes or the mask.
  ''' </summary>
  Private Sub LoadList()

    Dim IOFileInfo As FileInfo
    Dim i As Integer

    ' basically what this functions does is, it takes from the metadata the data in input the string, and tries to apply the "rename" mask to the filename

    Dim strTempDirectory As String = ""
    Dim strTempDirectoryAlt As String = ""
    Dim strTempFilename As String = ""

    ListBoxRenameFiles.Items.Clear()

    For i = iFromIdx To iToIdx

      ' The node text is the full path of the source file.
      IOFileInfo = New FileInfo(AudioMuxer.AudioList.Nodes(i).Text)

      ' The two variables are required to distinguish between the case the check box named "create folder" is checked or no
      AudioMuxer.DeriveDirectoryAndFilename(MatchWithMask(AudioMuxer.AudioList.Nodes(i).Nodes(1).Text, IOFileInfo, False), i + 1, strTempDirectory, strTempFilename, glbRenameMask)
      ' This second call overwrites strTempFilename, so the file name is built without folder-only
      ' artist/album values, while strTempDirectory comes from the first call, which kept them.
      AudioMuxer.DeriveDirectoryAndFilename(MatchWithMask(AudioMuxer.AudioList.Nodes(i).Nodes(1).Text, IOFileInfo, True), i + 1, strTempDirectoryAlt, strTempFilename, glbRenameMask)
      ' With Create Folder the new folder is nested under the source file's own directory;
      ' otherwise the file stays in its directory.
      If (CheckBoxCreateFolder.Checked = True) Then
        ListBoxRenameFiles.Items.Add(IOFileInfo.DirectoryName & "\" & strTempDirectory & "\" & strTempFilename & IOFileInfo.Extension)
      Else
        ListBoxRenameFiles.Items.Add(IOFileInfo.DirectoryName & "\" & strTempFilename & IOFileInfo.Extension)
      End If

    Next

  End Sub

  Private Sub AudioRenameFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.Font = SystemFonts.MessageBoxFont

    Dim iX, iY As Double

    ' Centres over the owner form when there is one, otherwise on the primary screen's working
    ' area, and passes the result to AdjustPositionOnScreen before applying it.
    If Me.Owner IsNot Nothing Then
      iX = Owner.Location.X + Owner.Width / 2 - Me.Width / 2
      iY = Owner.Location.Y + Owner.Height / 2 - Me.Height / 2
    Else
      iX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
      iY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
    End If

    AudioMuxer.AdjustPositionOnScreen(iX, iY)

    Me.Location = New Point(CInt(iX), CInt(iY))

    ' Defaults: create folder, track number and title on, everything else off.
    If (bFirstLoad) Then

      ' pre-selected options

      glbRenameCreateFolder = True
      glbRenameTrackNumber = True
      glbRenameTitle = True

      glbRenameFileName = False
      glbRenameArtist = False
      glbRenameAlbum = False
      glbRenameDate = False
      glbRenameGenre = False
      glbRenameComment = False

      glbRenameMask = ""

      bFirstLoad = False


    End If

    ' Load Checkbox

    CheckBoxCreateFolder.Checked = glbRenameCreateFolder
    ' Because each checkbox is set to its own flag value, the CheckedChanged handlers find no
    ' difference and return without rebuilding the list.
    CheckBoxTrackNumber.Checked = glbRenameTrackNumber

    CheckBoxFilename.Checked = glbRenameFileName
    CheckBoxArtist.Checked = glbRenameArtist
    CheckBoxAlbum.Checked = glbRenameAlbum
    CheckBoxDate.Checked = glbRenameDate
    CheckBoxGenre.Checked = glbRenameGenre
    CheckBoxComment.Checked = glbRenameComment

    CheckBoxTitle.Checked = glbRenameTitle

    iFromIdx = AudioMuxer.AudioList.SelectedNode.Index
    ' Covers glbNumOfFiles consecutive nodes starting at the selected one.
    iToIdx = iFromIdx + AudioMuxer.glbNumOfFiles - 1

    ' Setting the text box fires TextChanged, which finds the mask equal and skips the reload, so
    ' LoadList runs once here.
    glbRenameMask = CreateMask()
    TextBoxMask.Text = glbRenameMask

    LoadList()

  End Sub

  ''' <summary>
  ''' Works in two passes: first prepare target directories and clear existing target files, then
  ''' move each source to its target, collecting errors into one message.
  ''' </summary>
  Private Sub ButtonRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRename.Click

    Dim i As Integer
    Dim IOFileInfo As FileInfo
    Dim bAbort As Boolean = False
    Dim strMessage As String = ""

    i = 0
    ' The loop stops at the first directory that cannot be created.
    While i <= ListBoxRenameFiles.Items.Count - 1 And bAbort = False

      IOFileInfo = New FileInfo(CStr(ListBoxRenameFiles.Items(i)))

      If (Directory.Exists(IOFileInfo.DirectoryName) = False) Then

        Try

          Directory.CreateDirectory(IOFileInfo.DirectoryName)

        Catch ex As Exception

          bAbort = True

        End Try

      End If

      ' Deletes whatever is already at the target path, except when the target is the same file as
      ' the source (case-insensitive full-path comparison), so a file whose name does not change
      ' is not deleted.
      If bAbort = False And String.Compare(Path.GetFullPath(CStr(ListBoxRenameFiles.Items(i))), Path.GetFullPath(AudioMuxer.AudioList.Nodes(iFromIdx + i).Text), True) <> 0 Then AudioToolBox.DeleteFile(CStr(ListBoxRenameFiles.Items(i)))

      i = i + 1
    End While

    If bAbort = False Then

      ' This pass is a For loop, so a failure on one entry is recorded but the remaining entries
      ' are still attempted.
      For i = 0 To ListBoxRenameFiles.Items.Count - 1

        ' A target still present here, including one equal to its own source that was kept in the
        ' first pass, is reported and that file is left where it is.
        If File.Exists(CStr(ListBoxRenameFiles.Items(i))) = True Then

          bAbort = True
          strMessage = strMessage & "<" & ListBoxRenameFiles.Items(i) & "> already exists in the list." & vbCrLf & AudioMuxer.AudioList.Nodes(iFromIdx + i).Text & " not renamed." & vbCrLf & vbCrLf

        Else

          Try

            ' Overwrite is passed as True, although an existing target has already been ruled out
            ' by the check above.
            My.Computer.FileSystem.MoveFile(AudioMuxer.AudioList.Nodes(iFromIdx + i).Text, CStr(ListBoxRenameFiles.Items(i)), True)
            AudioMuxer.DebugPrint("Rename Files --> OK ; From: " & AudioMuxer.AudioList.Nodes(iFromIdx + i).Text & " ; To: " & ListBoxRenameFiles.Items(i))
            ' Updating the node keeps the tree pointing at the file's new location, so later
            ' operations use the new path.
            AudioMuxer.AudioList.Nodes(iFromIdx + i).Text = CStr(ListBoxRenameFiles.Items(i))

          Catch ex As Exception

            AudioMuxer.DebugPrint("Rename Files --> NOT OK ; From: " & AudioMuxer.AudioList.Nodes(iFromIdx + i).Text & " ; To: " & ListBoxRenameFiles.Items(i))

            strMessage = strMessage & "Error renaming <" & AudioMuxer.AudioList.Nodes(iFromIdx + i).Text & ">." & vbCrLf & vbCrLf
            bAbort = True

          End Try

        End If

      Next

    Else

      ' Reached only when the first pass aborted, so no file has been moved.
      strMessage = strMessage & "There was an error creating the target directories or deleting the target files."

    End If

    If bAbort Then

      ErrorMessage.TextBoxError.Text = strMessage
      Beep()
      ErrorMessage.ShowDialog()

    End If

    ' The dialog closes whether or not anything failed; errors are shown first in a modal box.
    Me.Close()

  End Sub

  Private Sub CheckBoxArtist_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxArtist.CheckedChanged

    ' Same pattern in every checkbox handler: store the new state, rebuild the mask from all
    ' boxes, which replaces any hand-typed mask, show it, then refresh the preview.
    If glbRenameArtist <> CheckBoxArtist.Checked Then
      glbRenameArtist = CheckBoxArtist.Checked
      glbRenameMask = CreateMask()
      TextBoxMask.Text = glbRenameMask
      LoadList()
    End If

  End Sub

  Private Sub CheckBoxAlbum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAlbum.CheckedChanged

    If glbRenameAlbum <> CheckBoxAlbum.Checked Then
      glbRenameAlbum = CheckBoxAlbum.Checked
      glbRenameMask = CreateMask()
      TextBoxMask.Text = glbRenameMask
      LoadList()
    End If

  End Sub

  Private Sub CheckBoxDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDate.CheckedChanged

    If glbRenameDate <> CheckBoxDate.Checked Then
      glbRenameDate = CheckBoxDate.Checked
      glbRenameMask = CreateMask()
      TextBoxMask.Text = glbRenameMask
      LoadList()
    End If

  End Sub

  Private Sub CheckBoxGenre_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxGenre.CheckedChanged

    If glbRenameGenre <> CheckBoxGenre.Checked Then
      glbRenameGenre = CheckBoxGenre.Checked
      glbRenameMask = CreateMask()
      TextBoxMask.Text = glbRenameMask
      LoadList()
    End If

  End Sub

  Private Sub CheckBoxComment_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxComment.CheckedChanged

    If glbRenameComment <> CheckBoxComment.Checked Then
      glbRenameComment = CheckBoxComment.Checked
      glbRenameMask = CreateMask()
      TextBoxMask.Text = glbRenameMask
      LoadList()
    End If

  End Sub

  Private Sub CheckBoxTrackNumber_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTrackNumber.CheckedChanged

    If glbRenameTrackNumber <> CheckBoxTrackNumber.Checked Then
      glbRenameTrackNumber = CheckBoxTrackNumber.Checked
      glbRenameMask = CreateMask()
      TextBoxMask.Text = glbRenameMask
      LoadList()
    End If

  End Sub

  Private Sub CheckBoxTitle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTitle.CheckedChanged

    If glbRenameTitle <> CheckBoxTitle.Checked Then
      glbRenameTitle = CheckBoxTitle.Checked
      glbRenameMask = CreateMask()
      TextBoxMask.Text = glbRenameMask
      LoadList()
    End If

  End Sub

  Private Sub CheckBoxCreateFolder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxCreateFolder.CheckedChanged

    ' Create Folder adds no mask token, so here only the preview changes, through MatchWithMask
    ' and the folder branch in LoadList.
    If glbRenameCreateFolder <> CheckBoxCreateFolder.Checked Then
      glbRenameCreateFolder = CheckBoxCreateFolder.Checked
      glbRenameMask = CreateMask()
      TextBoxMask.Text = glbRenameMask
      LoadList()
    End If

  End Sub

  Private Sub CheckBoxFilename_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFilename.CheckedChanged

    If glbRenameFileName <> CheckBoxFilename.Checked Then
      glbRenameFileName = CheckBoxFilename.Checked
      glbRenameMask = CreateMask()
      TextBoxMask.Text = glbRenameMask
      LoadList()
    End If

  End Sub

  ''' <summary>
  ''' Lets the user type a mask directly; when a handler sets the text, the mask already matches and
  ''' this skips the reload.
  ''' </summary>
  Private Sub TextBoxMask_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxMask.TextChanged

    Cursor.Current = Cursors.Default

    If glbRenameMask <> TextBoxMask.Text Then
      glbRenameMask = TextBoxMask.Text
      LoadList()
    End If

  End Sub

End Class

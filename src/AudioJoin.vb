Public Class AudioJoin
    Public Shared bFirstTimeSelectLoaded As Boolean = True
    Private ReadDirectory As String = ""

    Private Sub ShowMainForm()
        Me.Visible = True
        If glbWindowMinimized Then
            If Not Owner Is Nothing Then Owner.Visible = True
            glbWindowMinimized = False
        End If
    End Sub

    Private Sub SelectAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAudio.Click
        Dim strFiles() As String
        Dim strFile As String
        Dim strErrorFiles As String = ""

        With GetAudioDialog
            .FileName = ""
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "Compatible Audio Files (*.wav, *.w64, *.flac)|*.wav;*.w64;*.flac|Wav Files|*.wav;*.w64|Flac Files|*.flac"
            .Multiselect = True
            .RestoreDirectory = False
            If bFirstTimeSelectLoaded Then
                bFirstTimeSelectLoaded = False
            Else
                .InitialDirectory = ReadDirectory
            End If
            .Title = "Select Audio Files To Join"

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ReadDirectory = ReturnDirectoryName(.FileName)
                strFiles = .FileNames
                Array.Sort(strFiles)
                For Each strFile In strFiles
                    'The joining reads all files as Wav/W64 or decodes all of them, so Flac files can't be mixed with the others
                    If ListBoxAudio.Items.Count = 0 OrElse (ReturnExtension(strFile).ToLower = ".flac") = (ReturnExtension(ListBoxAudio.Items(0)).ToLower = ".flac") Then
                        ListBoxAudio.Items.Add(strFile)
                    Else
                        strErrorFiles = strErrorFiles & vbCrLf & strFile
                    End If
                Next
                If strErrorFiles <> "" Then
                    MsgBox("Only files of the same type can be joined. The following files have not been added:" & vbCrLf & strErrorFiles, MsgBoxStyle.Exclamation, "Error Message")
                End If
            End If
        End With
    End Sub

    Private Sub MoveSelectedFile(ByVal iStep As Integer)
        Dim i As Integer = ListBoxAudio.SelectedIndex
        Dim strTemp As String

        If i >= 0 And i + iStep >= 0 And i + iStep < ListBoxAudio.Items.Count Then
            strTemp = ListBoxAudio.Items(i)
            ListBoxAudio.Items.RemoveAt(i)
            ListBoxAudio.Items.Insert(i + iStep, strTemp)
            ListBoxAudio.SelectedIndex = i + iStep
        End If
    End Sub

    Private Sub AudioUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudioUp.Click
        MoveSelectedFile(-1)
    End Sub

    Private Sub AudioDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudioDown.Click
        MoveSelectedFile(1)
    End Sub

    Private Sub AudioDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudioDelete.Click
        If ListBoxAudio.SelectedIndex >= 0 Then
            ListBoxAudio.Items.RemoveAt(ListBoxAudio.SelectedIndex)
        End If
    End Sub

    Private Sub ClearAudioList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAudioList.Click
        ListBoxAudio.Items.Clear()
    End Sub

    Private Sub ButtonJoin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonJoin.Click
        Dim bLegit As Boolean = False
        Dim bCancel As Boolean = False
        Dim strList As String = ""
        Dim strFile As String

        If ListBoxAudio.Items.Count < 2 Then
            MsgBox("Please select first at least two files to join.", MsgBoxStyle.Information)
            Exit Sub
        End If

        With SaveFileDialog
            .DefaultExt = ".wav"
            .Filter = "Wav Files (*.wav)|*.wav|Wave64 Files (*.w64)|*.w64"
            .FileName = "Output"
            .InitialDirectory = ReadDirectory
            .RestoreDirectory = False
            .AddExtension = True
            .OverwritePrompt = True
            .Title = "Provide the Name of the Output File"

            Do Until bLegit Or bCancel
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If ListBoxAudio.Items.Contains(.FileName) Then
                        MsgBox("""" & .FileName & """ is one of the files to join." & vbCrLf & "Please choose another output location/name.", MsgBoxStyle.Exclamation, "Error Message")
                    ElseIf AudioToolBox.FileAccessible(.FileName) Then
                        bLegit = True
                    Else
                        MsgBox("""" & .FileName & """ appears not to be writable." & vbCrLf & "Please choose another output location/name.", MsgBoxStyle.Exclamation, "Error Message")
                    End If
                Else
                    bCancel = True
                End If
            Loop
            If bCancel Then Exit Sub

            glbNameOfOutputFile = .FileName
        End With

        For Each strFile In ListBoxAudio.Items
            strList = strList & strFile & vbCrLf
        Next
        My.Computer.FileSystem.WriteAllText(glbAppDataPath & "\Encoding\joinlist.txt", strList, False, glbUTF8Encoding)

        glbSuccess = True
        glbCancel = False
        glbDisplayText = glbNameOfOutputFile
        Dim frmJoin As New ProgressWavJoining
        frmJoin.Owner = Me
        frmJoin.ShowDialog()
        frmJoin.Dispose()
        ShowMainForm()

        If glbSuccess And Not glbCancel And System.IO.File.Exists(glbNameOfOutputFile) Then
            Dim frmMsg As New StatusMessage
            frmMsg.TextLabel1.Text = glbNameOfOutputFile
            frmMsg.TextLabel2.Text = "has been created"
            frmMsg.ShowDialog()
            frmMsg.Dispose()
        End If
    End Sub

    Private Sub AudioJoin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xPos As Double
        Dim yPos As Double

        Me.Font = SystemFonts.MessageBoxFont

        If Not Me.Owner Is Nothing Then
            xPos = Me.Owner.Location.X + Me.Owner.Width / 2 - (Me.Width / 2)
            yPos = Me.Owner.Location.Y + Me.Owner.Height / 2 - (Me.Height / 2)
        Else
            xPos = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            yPos = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AdjustPositionOnScreen(xPos, yPos)
        Me.Location = New Point(xPos, yPos)
    End Sub
End Class

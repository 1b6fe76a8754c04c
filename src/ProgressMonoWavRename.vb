''' <summary>
''' Renames mono WAV files whose names end in channel suffixes such as .BL, .SL or .BC to suffixes
''' such as .Lsr, .Lss, .Ls or .Cs on a BackgroundWorker, while a marquee bar runs. DoWork expects
''' glbArgumentString to hold a filename and a vbCrLf-separated list of WAV paths joined by " | ",
''' keeps that list in glbArrayMonoWavs, and renames each file on disk before updating its entry in
''' the list. The updated list is returned in glbReturnString. Load positions the form and clicks
''' the hidden start button, and RunWorkerCompleted closes the form without the cancel prompt.
''' </summary>
Public Class ProgressMonoWavRename
    Private strFormTitle As String
    ''' <summary>
    ''' Despite its prefix it is a private field; RenameMonoWavFile updates it in place, so later
    ''' FindMonoWavFile calls see the new names.
    ''' </summary>
    Private glbArrayMonoWavs() As String
    Private bClosedByBackGroundWorker As Boolean = False

    Private Sub DisplayText(ByVal strTemp As String)
        Dim iTemp As Integer = Len(strTemp)
        Dim bLongFilename As Boolean = False
        TextLabel.Text = strTemp
        ' truncate strTemp if too big
        Do While (TextLabel.Width > (Me.Width - 50))
            Dim i As Integer = InStr(strTemp, "\")
            If i > 0 Then
                strTemp = Trim(strTemp.Substring(i))
            Else
                strTemp = Trim(strTemp.Substring(1))
                bLongFilename = True
            End If
            TextLabel.Text = strTemp
        Loop
        ' add .. if path was truncated
        If Len(strTemp) <> iTemp Then
            If bLongFilename Then
                TextLabel.Text = ".." + strTemp
            Else
                TextLabel.Text = "..\" + strTemp
            End If
        End If
    End Sub

    Private Sub ProgressMonoWavRename_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' No child process runs here, so cancelling only sets glbCancel.
        If Not bClosedByBackGroundWorker Then
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                glbCancel = True
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ProgressMonoWavRename_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' reset the font in case it got messed up in the designer
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont()
        ' position the form
        Dim posX As Double
        Dim posY As Double

        If Me.Owner IsNot Nothing Then
            posX = (Me.Owner.Location.X + Me.Owner.Width / 2) - Me.Width / 2
            posY = (Me.Owner.Location.Y + Me.Owner.Height / 2) - Me.Height / 2
        Else
            posX = (Screen.PrimaryScreen.WorkingArea.Width / 2) - Me.Width / 2
            posY = (Screen.PrimaryScreen.WorkingArea.Height / 2) - Me.Height / 2
        End If

        AdjustPositionOnScreen(posX, posY)
        Me.Location = New Point(posX, posY)

        strFormTitle = Me.Text

        DisplayText(glbDisplayText)

        If glbWindowMinimized Then
            Me.WindowState = FormWindowState.Minimized
            Me.Text = "Working... "
        Else
            Me.WindowState = FormWindowState.Normal
            Me.Text = strFormTitle
        End If

        ' Marquee style is used because the renaming reports no measurable progress.
        ProgressBar1.Style = ProgressBarStyle.Marquee
        ProgressBar1.MarqueeAnimationSpeed = 50

        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        ' Start the asynchronous operation.
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' The target is deleted first and then overwritten; on failure the method logs and returns
    ''' without touching the array, so the list keeps the old name.
    ''' </summary>
    Private Sub RenameMonoWavFile(ByVal strOldName As String, ByVal strNewName As String)
        Dim bFileRenamed As Boolean = False
        Dim i As Integer

        Try
            DeleteFile(strNewName)
            My.Computer.FileSystem.MoveFile(strOldName, strNewName, True)
        Catch ex As Exception
            DebugPrint("Rename Mono Wav --> Error renaming """ & strOldName & """ to """ & strNewName & """")
            Exit Sub
        End Try
        i = 0
        ' Only the first entry equal to the old name is replaced.
        Do While i <= UBound(glbArrayMonoWavs) And Not bFileRenamed
            If glbArrayMonoWavs(i) = strOldName Then
                glbArrayMonoWavs(i) = strNewName
                bFileRenamed = True
            End If
            i += 1
        Loop
    End Sub

    Private Function FindMonoWavFile(ByVal strMonoWavToFind As String) As Boolean
        Dim bFileFound As Boolean = False
        Dim i As Integer = 0
        ' Compares whole paths, so entries must match strRoot plus a suffix exactly.
        Do While i <= UBound(glbArrayMonoWavs) And Not bFileFound
            If glbArrayMonoWavs(i) = strMonoWavToFind Then
                bFileFound = True
            End If
            i += 1
        Loop
        FindMonoWavFile = bFileFound
    End Function

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        If glbArgumentString <> "" Then
            Dim strComponents() As String = Split(glbArgumentString, " | ")

            ' Only exactly two parts are processed; otherwise glbReturnString is left unchanged.
            If UBound(strComponents) = 1 Then
                Dim strRoot As String = ReturnBaseFilename(strComponents(0), True)
                glbArrayMonoWavs = Split(strComponents(1), vbCrLf)

                '' order of renaming is IMPORTANT
                ' back left
                If (FindMonoWavFile(strRoot & ".BL.wav")) Then
                    If (FindMonoWavFile(strRoot & ".SL.wav")) Then
                        RenameMonoWavFile(strRoot & ".SL.wav", strRoot & ".Lss.wav")
                        RenameMonoWavFile(strRoot & ".BL.wav", strRoot & ".Lsr.wav")
                    Else
                        RenameMonoWavFile(strRoot & ".BL.wav", strRoot & ".Ls.wav")
                    End If
                End If
                ' back right 
                If (FindMonoWavFile(strRoot & ".BR.wav")) Then
                    If (FindMonoWavFile(strRoot & ".SR.wav")) Then
                        RenameMonoWavFile(strRoot & ".SR.wav", strRoot & ".Rss.wav")
                        RenameMonoWavFile(strRoot & ".BR.wav", strRoot & ".Rsr.wav")
                    Else
                        RenameMonoWavFile(strRoot & ".BR.wav", strRoot & ".Rs.wav")
                    End If
                End If
                ' surround left
                If (FindMonoWavFile(strRoot & ".SL.wav")) Then
                    RenameMonoWavFile(strRoot & ".SL.wav", strRoot & ".Ls.wav")
                End If
                ' surround right
                If (FindMonoWavFile(strRoot & ".SR.wav")) Then
                    RenameMonoWavFile(strRoot & ".SR.wav", strRoot & ".Rs.wav")
                End If
                ' surround center
                If (FindMonoWavFile(strRoot & ".BC.wav")) Then
                    RenameMonoWavFile(strRoot & ".BC.wav", strRoot & ".Cs.wav")
                End If

                ' rebuild GlbReturnString
                glbReturnString = ""
                ' Joined with line breaks so the returned list has the same layout as the list
                ' that was split.
                For i As Integer = 0 To UBound(glbArrayMonoWavs)
                    If i = 0 Then
                        glbReturnString = glbArrayMonoWavs(i)
                    Else
                        glbReturnString += vbNewLine & glbArrayMonoWavs(i)
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Set before Close so FormClosing skips the confirmation.
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Also hides and shows the owner's owner, so the whole chain of windows follows this form's
    ''' minimize and restore.
    ''' </summary>
    Private Sub ProgressMonoWavRename_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Owner IsNot Nothing Then
            If WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Owner.Visible = False
                If Owner.Owner IsNot Nothing Then
                    Owner.Owner.Visible = False
                End If
            ElseIf glbWindowMinimized And WindowState = FormWindowState.Normal Then
                glbWindowMinimized = False
                Owner.Visible = True
                If Owner.Owner IsNot Nothing Then
                    Owner.Owner.Visible = True
                End If
            End If
        End If
    End Sub
End Class

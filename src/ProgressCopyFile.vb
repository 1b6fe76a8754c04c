''' <summary>
''' Copies a batch of files on a background worker while a marquee progress window is shown. The
''' batch comes from glbArgumentString: one "source | destination" pair per CRLF-separated line,
''' each copied with overwrite. Load centres the window, shows glbDisplayText, applies the shared
''' minimized state and clicks the hidden start button to begin. The worker's completion sets a flag
''' and closes the form, so only closes by the user reach the cancel prompt, which sets glbCancel on
''' Yes. Resize hides the owner and its owner while minimized and shows them again on restore.
''' </summary>
Public Class ProgressCopyFile
    Dim strFormTitle As String
    Dim glbArrayMonoWavs() As String
    Dim bClosedByBackGroundWorker As Boolean = False

    ''' <summary>
    ''' Shortens text to the form width minus 50 pixels by dropping leading backslash segments, and
    ''' then single characters once no backslash is left. A trimmed result gets "..\" or ".." in
    ''' front; text that already fits is shown unchanged.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim strOldTemp As Integer = Len(strTemp)
        Dim bEllipsisAtBeginning As Boolean = False
        TextLabel.Text = strTemp
        While TextLabel.Width > (Me.Width - 50) ' 50 pixels reserved for "..\"
            Dim intPos As Integer = InStr(strTemp, "\")
            If intPos > 0 Then
                strTemp = strTemp.Substring(intPos).Trim
            Else
                strTemp = strTemp.Substring(1).Trim
                bEllipsisAtBeginning = True
            End If
            TextLabel.Text = strTemp
        End While
        If Len(strTemp) <> strOldTemp Then
            If bEllipsisAtBeginning Then
                TextLabel.Text = ".." + strTemp
            Else
                TextLabel.Text = "..\" + strTemp
            End If
        End If
    End Sub

    Private Sub ProgressCopyFile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The flag is false for any close the worker did not start, so the user must confirm; No
        ' sets e.Cancel and keeps the copy going.
        If bClosedByBackGroundWorker = False Then
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                glbCancel = True
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ProgressCopyFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont
        Dim dblX, dblY As Double

        If Me.Owner IsNot Nothing Then
            ' The position is worked out in Double from half the owner or screen size, then
            ' rounded by CInt once AdjustPositionOnScreen has been called.
            dblX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            dblY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            dblX = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            dblY = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        End If
        AdjustPositionOnScreen(dblX, dblY)
        Me.Location = New System.Drawing.Point(CInt(dblX), CInt(dblY))

        ' When glbWindowMinimized is set, the form opens minimized with "Saving... " as its title;
        ' otherwise the stored designer title is kept.
        strFormTitle = Me.Text
        DisplayText(glbDisplayText)
        If glbWindowMinimized Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
            Me.Text = "Saving... "
        Else
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
            Me.Text = strFormTitle
        End If
        ProgressBar1.Style = ProgressBarStyle.Marquee
        ProgressBar1.MarqueeAnimationSpeed = 50

        ' The start button is clickable only while visible, so it is shown, clicked to run the
        ' worker, then hidden again.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' An empty argument string copies nothing; the worker ends at once and RunWorkerCompleted
        ' closes the form.
        If glbArgumentString = "" Then
        Else
            Dim glbArrayFolderAndProfiles() As String = Split(glbArgumentString, vbCrLf)
            Dim i As Integer
            For i = 0 To UBound(glbArrayFolderAndProfiles)
                ' Splits on " | " with the surrounding spaces, so "C:\a.wav | D:\b.wav" gives
                ' source "C:\a.wav" and destination "D:\b.wav".
                Dim arrayFromTo() As String = Split(glbArrayFolderAndProfiles(i), " | ")
                Try
                    ' The third argument True overwrites an existing destination file.
                    My.Computer.FileSystem.CopyFile(arrayFromTo(0), arrayFromTo(1), True)
                Catch ex As Exception
                    ' A failed copy is logged and reported, then the loop goes on to the next
                    ' pair, so one error does not stop the batch.
                    DebugPrint("Saving File --> Error copying """ + arrayFromTo(0) + """ to """ + arrayFromTo(1) + """")
                    MsgBox(ex.Message, vbExclamation, "Error Message")
                End Try
            Next
        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Flag first, then Close, so the closing handler skips its confirmation.
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    Private Sub ProgressCopyFile_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.Owner IsNot Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If Me.Owner.Owner IsNot Nothing Then
                    Me.Owner.Owner.Visible = False
                End If
            ElseIf glbWindowMinimized And Me.WindowState = FormWindowState.Normal Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If Me.Owner.Owner IsNot Nothing Then
                    Me.Owner.Owner.Visible = True
                End If
            End If
        End If
    End Sub
End Class

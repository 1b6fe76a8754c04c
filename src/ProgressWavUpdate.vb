''' <summary>
''' Runs one file job on a BackgroundWorker behind a progress window and closes the window when the
''' job ends. On load it shows glbDisplayText shortened to fit, applies the shared minimized state
''' and clicks a hidden start button to launch the worker. The worker splits glbArgumentString on "
''' | ". Three parts means renaming split channel WAV files for the base name of the first part;
''' otherwise the first two parts go to AudioToolBox.ChangeWAVHeader. Minimizing hides the owner and
''' the owner's owner, and glbWindowMinimized carries that state to the next window.
''' </summary>
Public Class ProgressWavUpdate

    ''' <summary>
    ''' Designer title kept on load so a normal window can show it again while a minimized one shows
    ''' "Working... ".
    ''' </summary>
    Dim strFormTitle As String
    Dim bClosedByBackGroundWorker As Boolean = False

    ''' <summary>
    ''' Shortens the text until the label is no wider than the form minus 50 pixels. Each pass cuts
    ''' up to and including the first backslash; with none left it cuts one character. Example: an
    ''' over-wide "C:\a\b.wav" becomes "a\b.wav" and is shown as "..\a\b.wav".
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)

        ' The starting length tells whether anything was cut.
        Dim intLenght As Integer = Len(strTemp)
        Dim bUpFront As Boolean = False
        TextLabel.Text = strTemp

        While TextLabel.Width > Me.Width - 50 'Width Form = 526
            Dim intTemp As Integer = InStr(strTemp, "\")
            If intTemp > 0 Then
                strTemp = strTemp.Substring(intTemp).Trim
            Else
                strTemp = strTemp.Substring(1).Trim
                bUpFront = True
            End If
            TextLabel.Text = strTemp
        End While
        ' The prefix is added only after a cut: ".." once characters were cut mid-name (bUpFront
        ' stays set), "..\" when every cut was at a backslash.
        If Len(strTemp) <> intLenght Then
            If bUpFront Then
                TextLabel.Text = ".." & strTemp
            Else
                TextLabel.Text = "..\" & strTemp
            End If
        End If

    End Sub

    Private Sub ProgressWavUpdate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The worker sets this flag before closing, so only a user close asks. Yes sets glbCancel
        ' for the whole job. No keeps the window open.
        If bClosedByBackGroundWorker = False Then
            If MsgBox("Are you sure to cancel the complete process?", vbYesNo) = MsgBoxResult.Yes Then glbCancel = True Else e.Cancel = True
        End If
    End Sub

    Private Sub ProgressWavUpdate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        strFormTitle = Me.Text
        Call DisplayText(glbDisplayText)
        If glbWindowMinimized Then
            Me.WindowState = FormWindowState.Minimized
            Me.Text = "Working... "
        Else
            Me.WindowState = FormWindowState.Normal
            Me.Text = strFormTitle
        End If
        ' The worker reports no progress, so the bar only animates.
        Me.ProgressBar1.Style = ProgressBarStyle.Marquee
        Me.ProgressBar1.MarqueeAnimationSpeed = 50
        ' PerformClick only raises Click on a visible button, so the button is shown for the click
        ' and hidden again, starting the worker as soon as the form loads.
        Me.ButtonStart.Visible = True
        Me.ButtonStart.PerformClick()
        Me.ButtonStart.Visible = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        Me.BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim bOK As Boolean = False
        ' The separator includes its spaces, so "x.wav | a | b" gives three parts.
        Dim strArray() As String = Split(glbArgumentString, " | ")

        ' UBound 2 means exactly three parts. This branch uses only the first part.
        If UBound(strArray) = 2 Then 'Split Channel
            Dim strOnlyFilename As String = ReturnBaseFilename(strArray(0), True)

            ' With a base name of "movie", BL plus SL become Lsr and Lss; BL alone becomes Ls.
            ' Each target is deleted before the move, which also overwrites.
            If System.IO.File.Exists(strOnlyFilename & ".BL.wav") Then

                If System.IO.File.Exists(strOnlyFilename & ".SL.wav") Then
                    Try
                        AudioToolBox.DeleteFile(strOnlyFilename & ".Lss.wav")
                        My.Computer.FileSystem.MoveFile(strOnlyFilename & ".SL.wav", strOnlyFilename & ".Lss.wav", True)
                        AudioToolBox.DeleteFile(strOnlyFilename & ".Lsr.wav")
                        My.Computer.FileSystem.MoveFile(strOnlyFilename & ".BL.wav", strOnlyFilename & ".Lsr.wav", True)
                    Catch ex As Exception
                        ' Each rename has its own Try, so a failure shows a message and the later
                        ' renames still run.
                        MsgBox("An Error occurred during the renaming of the channel files: " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")

                    End Try
                Else
                    Try
                        AudioToolBox.DeleteFile(strOnlyFilename & ".Ls.wav")
                        My.Computer.FileSystem.MoveFile(strOnlyFilename & ".BL.wav", strOnlyFilename & ".Ls.wav", True)
                    Catch ex As Exception
                        MsgBox("An Error occurred during the renaming of the channel files: " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")

                    End Try
                End If
            End If

            ' Same rule for the right side: BR plus SR become Rsr and Rss; BR alone becomes Rs.
            If System.IO.File.Exists(strOnlyFilename & ".BR.wav") Then
                If System.IO.File.Exists(strOnlyFilename & ".SR.wav") Then
                    Try
                        AudioToolBox.DeleteFile(strOnlyFilename & ".Rss.wav")
                        My.Computer.FileSystem.MoveFile(strOnlyFilename & ".SR.wav", strOnlyFilename & ".Rss.wav", True)
                        AudioToolBox.DeleteFile(strOnlyFilename & ".Rsr.wav")
                        My.Computer.FileSystem.MoveFile(strOnlyFilename & ".BR.wav", strOnlyFilename & ".Rsr.wav", True)
                    Catch ex As Exception
                        MsgBox("An Error occurred during the renaming of the channel files: " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")

                    End Try
                Else
                    Try
                        AudioToolBox.DeleteFile(strOnlyFilename & ".Rs.wav")
                        My.Computer.FileSystem.MoveFile(strOnlyFilename & ".BR.wav", strOnlyFilename & ".Rs.wav", True)
                    Catch ex As Exception
                        MsgBox("An Error occurred during the renaming of the channel files: " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")

                    End Try
                End If
            End If

            ' SL is still here only if no BL existed or its earlier move failed, and then it
            ' becomes Ls.
            If System.IO.File.Exists(strOnlyFilename & ".SL.wav") Then
                Try
                    AudioToolBox.DeleteFile(strOnlyFilename & ".Ls.wav")
                    My.Computer.FileSystem.MoveFile(strOnlyFilename & ".SL.wav", strOnlyFilename & ".Ls.wav", True)
                Catch ex As Exception
                    MsgBox("An Error occurred during the renaming of the channel files: " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")

                End Try
            End If

            ' Likewise a remaining SR becomes Rs.
            If System.IO.File.Exists(strOnlyFilename & ".SR.wav") Then
                Try
                    AudioToolBox.DeleteFile(strOnlyFilename & ".Rs.wav")
                    My.Computer.FileSystem.MoveFile(strOnlyFilename & ".SR.wav", strOnlyFilename & ".Rs.wav", True)
                Catch ex As Exception
                    MsgBox("An Error occurred during the renaming of the channel files: " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")

                End Try
            End If
        Else
            ' A False result only shows a message; the window still closes through
            ' RunWorkerCompleted.
            bOK = AudioToolBox.ChangeWAVHeader(strArray(0), strArray(1))
            If Not bOK Then MsgBox("An Error occurred during the fixing of the WAV Header", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")
        End If

    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' This must be set before Close, or FormClosing would ask the cancel question.
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    Private Sub ProgressWavUpdate_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' On minimize the owner and its owner are hidden and the shared flag is set, so the next
        ' progress window opens minimized too.
        If Not Me.Owner Is Nothing Then 'If Owner gesetzt
            If WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = False
                End If
            ElseIf (glbWindowMinimized = True) And (WindowState = FormWindowState.Normal) Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = True
                End If
            End If
        End If
    End Sub
End Class

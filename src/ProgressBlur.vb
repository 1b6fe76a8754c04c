''' <summary>
''' Blurs the shared bitmap on a background worker while showing a marquee dialog. Load centres the
''' form, shows the text, and clicks a hidden start button to launch the worker. The worker replaces
''' glbBitmap with the StackBlur result for glbBlurValue. The completed handler reports any error,
''' marks the result as Abort, and closes the form.
''' </summary>
Public Class ProgressBlur

    ''' <summary>
    ''' Trims leading folders, then single characters, until the label fits within the form width
    ''' minus 50 pixels; ".." or "..\" marks the cut.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        Dim iTemp As Integer
        Dim sTemp As Integer
        Dim bStarted As Boolean

        iTemp = Len(strTemp)
        bStarted = False

        TextLabel.Text = strTemp
        Do While TextLabel.Width > Me.Width - 50
            sTemp = InStr(strTemp, "\")
            If sTemp > 0 Then
                strTemp = strTemp.Substring(sTemp).Trim
            Else
                strTemp = strTemp.Substring(1).Trim
                bStarted = True
            End If
            TextLabel.Text = strTemp
        Loop
        If Len(strTemp) <> iTemp Then
            If bStarted Then
                TextLabel.Text = ".." & strTemp
            Else
                TextLabel.Text = "..\" & strTemp
            End If
        End If
    End Sub

    Private Sub ProgressBlur_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim PosX, PosY As Double

        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        If Me.Owner IsNot Nothing Then
            PosX = (Me.Owner.Location.X + (Me.Owner.Width / 2)) - (Me.Width / 2)
            PosY = (Me.Owner.Location.Y + (Me.Owner.Height / 2)) - (Me.Height / 2)
        Else
            PosX = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            PosY = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        End If
        AdjustPositionOnScreen(PosX, PosY)
        Me.Location = New System.Drawing.Point(PosX, PosY)

        DisplayText(glbDisplayText)
        Me.ProgressBar1.Style = ProgressBarStyle.Marquee
        Me.ProgressBar1.MarqueeAnimationSpeed = 50

        ' The button is made visible so PerformClick can raise Click, which starts the blur as
        ' soon as the form loads.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()
        ButtonStart.Visible = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        ' The worker has no cancellation or progress reporting, hence the marquee style.
        BackgroundWorker1.WorkerSupportsCancellation = False
        BackgroundWorker1.WorkerReportsProgress = False
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Runs on a worker thread; glbBitmap is overwritten with the returned bitmap.
        glbBitmap = StackBlur(glbBitmap, glbBlurValue)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            MessageBox.Show(Me, e.Error.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Abort lets the caller tell a failed blur from a normal close.
            Me.DialogResult = DialogResult.Abort
        End If
        Me.Close()
    End Sub

End Class

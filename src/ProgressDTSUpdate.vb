''' <summary>
''' Shows a marquee progress dialog while a DTS header change runs on a BackgroundWorker, then
''' closes itself when that work ends. Load fits the shared display text to the window, restores the
''' shared minimized state and starts the worker through the hidden start button. RunWorkerCompleted
''' sets a flag before closing, so FormClosing asks for confirmation only when the user closes the
''' window. Minimizing hides the owner chain and records this in glbWindowMinimized, which the next
''' progress form reads on load.
''' </summary>
Public Class ProgressDTSWavUpdate

    Dim strFormTitle As String

    Private Sub DisplayText(ByVal strTemp As String)

        Dim intFullLen As Integer
        Dim strDot As Boolean = False

        intFullLen = Len(strTemp)

        TextLabel.Text = strTemp
        ' Each pass drops the leading text up to and including the first backslash (InStr is
        ' 1-based, so Substring(intPos) starts just after it). Without a backslash, one character
        ' is dropped per pass. The test relies on the label's width following its text.
        Do While TextLabel.Width > (Me.Width - 50)
            Dim intPos As Integer = InStr(strTemp, "\")

            If intPos > 0 Then
                strTemp = (strTemp.Substring(intPos)).Trim
            Else
                strTemp = (strTemp.Substring(1).Trim)
                strDot = True
            End If
            TextLabel.Text = strTemp
        Loop

        ' Any shortening adds a prefix: C:\Music\a.wav cut to Music\a.wav shows as ..\Music\a.wav,
        ' while a cut inside a name gets only "..".
        If (Len(strTemp) <> intFullLen) Then
            If strDot Then
                TextLabel.Text = ".." + strTemp
            Else
                TextLabel.Text = "..\" + strTemp
            End If
        End If
    End Sub

    Dim bClosedByBackGroundWorker As Boolean = False
    Private Sub ProgressDTSUpdate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only RunWorkerCompleted sets this flag, so the prompt appears only for a user-initiated
        ' close; answering No keeps the form open via e.Cancel.
        If bClosedByBackGroundWorker = False Then
            If MsgBox("Are you sure to cancel the complete process?", vbYesNo) = MsgBoxResult.Yes Then
                glbCancel = True
                Me.BackgroundWorker1.CancelAsync()
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ProgressDTSUpdate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strFormTitle = Me.Text

        DisplayText(glbDisplayText)

        If glbWindowMinimized Then
            Me.WindowState = FormWindowState.Minimized
            Me.Text = "Working... "
        Else
            Me.WindowState = FormWindowState.Normal
            Me.Text = strFormTitle
        End If
        Me.ProgressBar1.Style = ProgressBarStyle.Marquee
        Me.ProgressBar1.MarqueeAnimationSpeed = 50

        Me.ButtonStart.Visible = True
        ' PerformClick raises Click only on a visible, enabled button, so the button is shown just
        ' for this call.
        Me.ButtonStart.PerformClick()
        Me.ButtonStart.Visible = False

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        Me.BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        ' Expects "first | second". With fewer than two parts, strTemp(1) throws, and
        ' BackgroundWorker hands that exception to RunWorkerCompleted as e.Error.
        Dim strTemp() As String = Split(glbArgumentString, " | ")
        Dim bReturn As Boolean = AudioToolBox.ChangeDTSHeader(strTemp(0), strTemp(1))
        If bReturn = False Then
            glbSuccess = False
            MsgBox("An Error occurred during the fixing of the DTS Header", MsgBoxStyle.Exclamation, "Error Message")
        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        bClosedByBackGroundWorker = True

        If e.Error IsNot Nothing Then
            MsgBox("An Error occurred during the fixing of the DTS Header: " + e.Error.Message, MsgBoxStyle.Exclamation, "Error Message")
        End If

        Me.Close()
    End Sub

    Private Sub ProgressDTSUpdate_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If Not (Me.Owner Is Nothing) Then
            If (Me.WindowState = FormWindowState.Minimized) Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If Not (Me.Owner.Owner() Is Nothing) Then
                    Me.Owner.Owner.Visible = False
                End If
            ElseIf (glbWindowMinimized And Me.WindowState = FormWindowState.Normal) Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If Not (Me.Owner.Owner() Is Nothing) Then
                    Me.Owner.Owner.Visible = True
                End If
            End If
        End If

    End Sub
End Class

''' <summary>
''' Lets the user pick the Qaac and Nero AAC decoder executables and toggle the Nero audio decoder
''' option, editing the AppSettings tmp fields directly. Load centres the dialog on its owner, or on
''' the primary screen's working area, and copies those fields into the controls. The browse and
''' reset handlers write the field first and then copy it into the text box, so field and control
''' stay equal. A Qaac pick is kept only when AudioToolBox.CheckQaacWorking accepts it; otherwise
''' the stored path is emptied. Cancel closes without restoring earlier values.
''' </summary>
Public Class AppSettingsAAC

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub AppSettingsAAC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        Dim dblFormPositionX As Double
        Dim dblFormPositionY As Double

        If Me.Owner IsNot Nothing Then
            ' Centred on the owner: owner left 100, owner width 800 and dialog width 400 give 100
            ' + 400 - 200 = 300.
            dblFormPositionX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            dblFormPositionY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            dblFormPositionX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            dblFormPositionY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        ' The computed coordinates go through AdjustPositionOnScreen before use, and CInt then
        ' rounds them to whole pixels.
        AdjustPositionOnScreen(dblFormPositionX, dblFormPositionY)
        Me.Location = New System.Drawing.Point(CInt(dblFormPositionX), CInt(dblFormPositionY))

        Me.TextBoxQaac.Text = AppSettings.tmpQaacPath
        Me.TextBoxNero.Text = AppSettings.tmpNeroDecoderPath
        ' Setting Checked may raise CheckedChanged, whose handler only writes the same value back
        ' to the field.
        Me.CheckBoxNeroAudioDecoder.Checked = AppSettings.tmpNeroAudioDecoder
    End Sub

    ''' <summary>
    ''' Browse helper shared by both executables. It returns the chosen path, or an empty string
    ''' when the dialog is cancelled, which the callers treat as no change.
    ''' </summary>
    Private Function SelectExecutable(ByVal strFilter As String, ByVal strTitle As String, ByVal strCurrent As String) As String
        SelectExecutable = ""
        With OpenFileDialog
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DereferenceLinks = True
            .Filter = strFilter
            .Multiselect = False
            ' Starts in the folder of the current path when there is one, else in the process
            ' working directory.
            If strCurrent <> "" Then
                .InitialDirectory = ReturnDirectoryName(strCurrent)
            Else
                .InitialDirectory = Environment.CurrentDirectory
            End If
            .RestoreDirectory = False
            .Title = strTitle
            .ValidateNames = True
            ' Cleared so that a name left over from an earlier browse is not preselected.
            .FileName = ""
            If .ShowDialog = DialogResult.OK Then
                SelectExecutable = .FileName
            End If
        End With
    End Function

    Private Sub ButtonQaac_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonQaac.Click
        Dim strFile As String = SelectExecutable("Qaac executable file (qaac*.exe)|qaac*.exe", "Location of the Qaac executable file", Me.TextBoxQaac.Text)
        If strFile <> "" Then
            ' A selected Qaac that fails the check clears the stored path rather than keeping the
            ' previous one.
            If AudioToolBox.CheckQaacWorking(strFile) Then
                AppSettings.tmpQaacPath = strFile
            Else
                AppSettings.tmpQaacPath = ""
            End If
            Me.TextBoxQaac.Text = AppSettings.tmpQaacPath
        End If
    End Sub

    Private Sub ButtonNero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNero.Click
        Dim strFile As String = SelectExecutable("Nero AAC Decoder executable file (neroAacDec.exe)|neroAacDec.exe", "Location of the Nero AAC Decoder executable file", Me.TextBoxNero.Text)
        If strFile <> "" Then
            AppSettings.tmpNeroDecoderPath = strFile
            Me.TextBoxNero.Text = AppSettings.tmpNeroDecoderPath
        End If
    End Sub

    ''' <summary>
    ''' Asks before clearing a non-empty path. The parameter is ByRef, so the caller's setting
    ''' itself is emptied. It returns True only when the path was cleared, so callers refresh the
    ''' text box only then; an already empty path returns False without asking.
    ''' </summary>
    Private Function ResetValue(ByRef strToReset As String) As Boolean
        ResetValue = False
        If strToReset <> "" Then
            If MsgBox("Are you sure that the link to the executable file can be reset?", MsgBoxStyle.YesNo, "Message") = MsgBoxResult.Yes Then
                strToReset = ""
                ResetValue = True
            End If
        End If
    End Function

    Private Sub ButtonQaacEmpty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonQaacEmpty.Click
        If ResetValue(AppSettings.tmpQaacPath) Then
            Me.TextBoxQaac.Text = AppSettings.tmpQaacPath
        End If
    End Sub

    Private Sub ButtonNeroEmpty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNeroEmpty.Click
        If ResetValue(AppSettings.tmpNeroDecoderPath) Then
            Me.TextBoxNero.Text = AppSettings.tmpNeroDecoderPath
        End If
    End Sub

    Private Sub CheckBoxNeroAudioDecoder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxNeroAudioDecoder.CheckedChanged
        AppSettings.tmpNeroAudioDecoder = Me.CheckBoxNeroAudioDecoder.Checked
    End Sub
End Class

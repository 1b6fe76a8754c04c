''' <summary>
''' Lets the user pick the ffdcaenc encoder executable, kept in AppSettings.tmpFreeDTSPath, and
''' clear it again after a Yes/No prompt. A chosen file is stored only after the AppFreeDTSConfirm
''' dialog has been shown and the shared ConfirmUsage flag reads True once it closes; that flag is
''' the only link between the two dialogs. Load centres the form on its owner or the primary screen
''' and shows the current path.
''' </summary>
Public Class AppSettingsFreeDTS

    ''' <summary>
    ''' This class never assigns it; it is only read after the confirmation dialog has closed.
    ''' </summary>
    Public Shared ConfirmUsage As Boolean

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub AppSettingsFreeDTS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        Dim dblFormPositionX As Double
        Dim dblFormPositionY As Double

        If Me.Owner IsNot Nothing Then
            dblFormPositionX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            dblFormPositionY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            dblFormPositionX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            dblFormPositionY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AdjustPositionOnScreen(dblFormPositionX, dblFormPositionY)
        Me.Location = New System.Drawing.Point(CInt(dblFormPositionX), CInt(dblFormPositionY))

        Me.TextBoxFreeDTS.Text = AppSettings.tmpFreeDTSPath
    End Sub

    Private Sub ButtonFreeDTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFreeDTS.Click
        With OpenFileDialog
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DereferenceLinks = True
            .Filter = "ffdcaenc executable file (ffdcaenc*.exe)|ffdcaenc*.exe"
            .Multiselect = False
            ' Browsing starts in the folder of the current path, or in the process working
            ' directory when no path is set.
            If Me.TextBoxFreeDTS.Text <> "" Then
                .InitialDirectory = ReturnDirectoryName(Me.TextBoxFreeDTS.Text)
            Else
                .InitialDirectory = Environment.CurrentDirectory
            End If
            .RestoreDirectory = False
            .Title = "Location of the ffdcaenc executable file"
            .ValidateNames = True
            .FileName = ""
            If .ShowDialog = DialogResult.OK Then
                'The disclaimer has to be accepted before the encoder can be used
                Dim Confirm As New AppFreeDTSConfirm
                Confirm.Owner = Me
                Confirm.ShowDialog()
                ' Disposed right after ShowDialog; the answer survives in the shared ConfirmUsage
                ' field, not in the dialog.
                Confirm.Dispose()
                If ConfirmUsage Then
                    AppSettings.tmpFreeDTSPath = .FileName
                    Me.TextBoxFreeDTS.Text = AppSettings.tmpFreeDTSPath
                End If
            End If
        End With
    End Sub

    Private Sub ButtonFreeDTSEmpty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFreeDTSEmpty.Click
        ' An empty path has nothing to reset, so no prompt is shown.
        If AppSettings.tmpFreeDTSPath <> "" Then
            If MsgBox("Are you sure that the link to the executable file can be reset?", MsgBoxStyle.YesNo, "Message") = MsgBoxResult.Yes Then
                AppSettings.tmpFreeDTSPath = ""
                Me.TextBoxFreeDTS.Text = AppSettings.tmpFreeDTSPath
            End If
        End If
    End Sub
End Class

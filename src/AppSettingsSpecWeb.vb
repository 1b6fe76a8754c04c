''' <summary>
''' Dialog that stages the choice of an external executable's path and a console-visibility flag in
''' AppSettings.tmpSpecWebPath and AppSettings.tmpSpecWebShowConsole. On load, after a file is
''' browsed for and after a confirmed reset, the same rule runs: an empty path disables the settings
''' button and console checkbox and blanks the version box, while a non-empty path enables them and
''' shows the text from FormatSpecWebVersion. The settings button opens SpecWebSettings with the
''' global path temporarily replaced by the staged one. Cancel only closes the dialog and does not
''' touch the staged values.
''' </summary>
Public Class AppSettingsSpecWeb

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Builds the version label from RetrieveSpecWebVersion, which is given both counters starting
    ''' at zero, so if neither is filled in the result is "Version: Unknown".
    ''' </summary>
    Private Function FormatSpecWebVersion(ByVal strSpecWebPath As String) As String
        Dim intSWVersion, intSWRevision As Integer
        intSWRevision = 0
        intSWVersion = 0
        RetrieveSpecWebVersion(strSpecWebPath, intSWRevision, intSWVersion)
        ' A number is shown only when the major version is nonzero. For example, version 2 and
        ' revision 5 give "Version: 2.5", while version 0 and revision 3 fall to the last branch
        ' and read as unknown.
        If intSWRevision = 0 And intSWVersion = 0 Then
            FormatSpecWebVersion = "Version: Unknown"
        ElseIf intSWVersion <> 0 Then
            FormatSpecWebVersion = "Version: " & Trim(CStr(intSWVersion)) & "." & Trim(CStr(intSWRevision))
        Else
            FormatSpecWebVersion = "Version: Unknown"
        End If
    End Function
    Private Sub AppSettingsSpecWeb_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont

        Dim dblFormPositionX As Double
        Dim dblFormPositionY As Double

        ' Centres the dialog on its owner, or on the primary screen's working area when there is
        ' no owner. For example, an owner at X=100 with width 800 and a dialog 400 wide gives X =
        ' 100 + 400 - 200 = 300.
        If Me.Owner IsNot Nothing Then
            dblFormPositionX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            dblFormPositionY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            dblFormPositionX = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            dblFormPositionY = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        ' AdjustPositionOnScreen receives the coordinates while they are still doubles, before
        ' CInt rounds them into the Point.
        AdjustPositionOnScreen(dblFormPositionX, dblFormPositionY)
        Me.Location = New System.Drawing.Point(CInt(dblFormPositionX), CInt(dblFormPositionY))

        Me.TextBoxSpecWeb.Text = AppSettings.tmpSpecWebPath
        ' Setting Checked here can raise CheckedChanged, but that handler writes back only on a
        ' difference, so the staged flag is not altered.
        Me.CheckBoxSpecWebShowConsole.Checked = AppSettings.tmpSpecWebShowConsole
        If AppSettings.tmpSpecWebPath = "" Then
            'Text boxes
            Me.ButtonSpecWebSettings.Enabled = False
            Me.CheckBoxSpecWebShowConsole.Enabled = False
            Me.TextBoxLabSWVersion.Text = ""
        Else
            Me.ButtonSpecWebSettings.Enabled = True
            Me.CheckBoxSpecWebShowConsole.Enabled = True
            Me.TextBoxLabSWVersion.Text = FormatSpecWebVersion(AppSettings.tmpSpecWebPath)
        End If
    End Sub

    Private Sub ButtonSpecWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSpecWeb.Click
        With OpenFileDialog
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DereferenceLinks = True
            .Tag = False
            .Filter = "SpecWeb executable file (SpecWeb.exe)|SpecWeb.exe"
            .Multiselect = False
            ' Opens in the folder of the current path when one is set, otherwise in the process's
            ' current directory.
            If Me.TextBoxSpecWeb.Text <> "" Then
                .InitialDirectory = ReturnDirectoryName(Me.TextBoxSpecWeb.Text)
            Else
                .InitialDirectory = Environment.CurrentDirectory
            End If
            .RestoreDirectory = False
            .ShowHelp = True
            .ShowReadOnly = False
            .Title = "Location of the SpecWeb executable file"
            .ValidateNames = True
            .FileName = "SpecWeb.exe"
            If .ShowDialog = DialogResult.OK Then
                ' A selected file is kept only if SpecWebVersionOK accepts it. A rejected pick
                ' clears the staged path, even when a valid path was set before.
                If SpecWebVersionOK(.FileName) Then
                    AppSettings.tmpSpecWebPath = .FileName
                Else
                    AppSettings.tmpSpecWebPath = ""
                End If
                Me.TextBoxSpecWeb.Text = AppSettings.tmpSpecWebPath
                If AppSettings.tmpSpecWebPath = "" Then
                    'Text boxes
                    Me.ButtonSpecWebSettings.Enabled = False
                    Me.CheckBoxSpecWebShowConsole.Enabled = False
                    Me.TextBoxLabSWVersion.Text = ""
                Else
                    Me.ButtonSpecWebSettings.Enabled = True
                    Me.CheckBoxSpecWebShowConsole.Enabled = True
                    Me.TextBoxLabSWVersion.Text = FormatSpecWebVersion(AppSettings.tmpSpecWebPath)
                End If
            End If
        End With
    End Sub

    Private Sub ButtonSpecWeb_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSpecWeb.MouseHover
        ToolTip1.Active = False
        ToolTip1.SetToolTip(Me.ButtonSpecWeb, "Location of the SpecWeb executable file" & ControlChars.CrLf & "(To convert Stereo to Surround)")
        ToolTip1.Active = True
    End Sub
    Private Sub ButtonSpecWebSettings_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSpecWebSettings.MouseHover
        ToolTip1.Active = False
        ToolTip1.SetToolTip(Me.ButtonSpecWebSettings, "Settings of the SpecWeb Stereo to Surround Converter")
        ToolTip1.Active = True
    End Sub
    ''' <summary>
    ''' Clears the caller's string through ByRef after the user answers Yes. It returns False
    ''' without prompting when the string is already empty, and also returns False when the user
    ''' answers No.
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
    Private Sub ButtonSpecWebEmpty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSpecWebEmpty.Click
        ' The staged path is passed by reference, so a confirmed reset empties
        ' AppSettings.tmpSpecWebPath itself before the controls are refreshed.
        If ResetValue(AppSettings.tmpSpecWebPath) Then
            Me.TextBoxSpecWeb.Text = AppSettings.tmpSpecWebPath
            If AppSettings.tmpSpecWebPath = "" Then
                'Text boxes
                ButtonSpecWebSettings.Enabled = False
                Me.CheckBoxSpecWebShowConsole.Enabled = False
                Me.TextBoxLabSWVersion.Text = ""
            Else
                ButtonSpecWebSettings.Enabled = True
                Me.CheckBoxSpecWebShowConsole.Enabled = True
                Me.TextBoxLabSWVersion.Text = FormatSpecWebVersion(AppSettings.tmpSpecWebPath)
            End If
        End If
    End Sub

    Private Sub ButtonSpecWebInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSpecWebInfo.Click
        Process.Start("http://www.surroundbyus.com/sbu/viewtopic.php?f=8&t=913")
    End Sub

    Private Sub ButtonSpecWebSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSpecWebSettings.Click
        Dim SpecWebSettingsVar As SpecWebSettings
        Dim tmpPath As String
        ' Saves the global path and points it at the staged one, so SpecWebSettings works on the
        ' path chosen here rather than the committed one. It also clears the global argument
        ' string before the dialog opens.
        tmpPath = glbSpecWebPath
        glbSpecWebPath = AppSettings.tmpSpecWebPath
        glbArgumentString = ""
        SpecWebSettingsVar = New SpecWebSettings
        SpecWebSettingsVar.Owner = Me
        SpecWebSettingsVar.ShowDialog()
        SpecWebSettingsVar.Dispose()
        ' Restores the global path after the modal dialog has closed and been disposed, so the
        ' staged choice does not leak into the global setting.
        glbSpecWebPath = tmpPath
    End Sub

    Private Sub CheckBoxSpecWebShowConsole_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSpecWebShowConsole.CheckedChanged
        ' Copies the checkbox state into the staged flag only when the two differ.
        If AppSettings.tmpSpecWebShowConsole <> Me.CheckBoxSpecWebShowConsole.Checked Then
            AppSettings.tmpSpecWebShowConsole = Me.CheckBoxSpecWebShowConsole.Checked
        End If
    End Sub
End Class

''' <summary>
''' Shows a log text and can save it to a text file the user picks. The save handler keeps reopening
''' the save dialog until a writable location is chosen or the dialog is cancelled. On load the form
''' takes the message-box font and is placed with the same centre-then-adjust steps as the program's
''' other dialogs.
''' </summary>
Public Class DialogLogReport

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        Dim boolDone As Boolean = False
        Dim boolCancel As Boolean = False

        ' --- write the TextBoxReport.Text to the selected file
        With SaveFileDialog
            .AutoUpgradeEnabled = True
            .DefaultExt = ".txt"
            .FileName = "AudioMuxer.log.txt"
            .InitialDirectory = System.Environment.CurrentDirectory
            .Filter = "Text File (*.txt)|*.txt"
            .AddExtension = True
            .OverwritePrompt = True
            .Title = "Provide the Name of the Output Log File"

            ' boolDone is set before the write, so an exception while writing still ends the loop
            ' after its message. Only a path that fails FileAccessible reopens the dialog.
            While Not boolDone And Not boolCancel
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    If AudioToolBox.FileAccessible(.FileName) Then
                        boolDone = True
                        Try
                            ' The two Replace calls normalise line endings. CRLF first becomes LF,
                            ' then every LF becomes CRLF, so "a\r\nb\nc" ends up as "a\r\nb\r\nc"
                            ' without doubled returns. Append is False, so an existing file is
                            ' replaced.
                            My.Computer.FileSystem.WriteAllText(.FileName, TextBoxReport.Text.Replace(ControlChars.CrLf, ControlChars.Lf).Replace(ControlChars.Lf, ControlChars.CrLf), False, glbLatin1Encoding)
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Message")
                        End Try
                    Else
                        MsgBox("""" & .FileName & """ appears not to be writable." & ControlChars.CrLf _
                                       & "Please choose another output location/name.", _
                                       MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Error Message")
                    End If
                Else
                    boolCancel = True
                End If
            End While
        End With
    End Sub

    Private Sub DialogLogReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont
        Dim dblX As Double
        Dim dblY As Double

        ' Centres over the owner when there is one, otherwise over the primary screen's working
        ' area. AdjustPositionOnScreen may then correct the position before it is applied.
        If Me.Owner IsNot Nothing Then
            dblX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            dblY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            dblX = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width / 2 - (Me.Width / 2)
            dblY = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height / 2 - (Me.Height / 2)
        End If

        AdjustPositionOnScreen(dblX, dblY)
        Me.Location = New Point(CInt(dblX), CInt(dblY))
    End Sub

End Class

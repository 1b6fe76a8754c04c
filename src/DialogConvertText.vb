' Shows the current input file's text in a report box, lets the user reread that file under a
' chosen text encoding, and saves the box's contents to a new file. Each encoding button reloads
' glbNameOfInputFile from disk, so it replaces any edits made in the box. The save handler
' suggests a name based on the input file, then reopens the save dialog until a write succeeds or
' the user cancels. The load handler centres the form over its owner, or over the primary screen's
' working area if it has no owner.
Option Strict On
Option Explicit On

Imports System.IO.File
Public Class DialogConvertText

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonSave_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSave.Click
        Dim boolDone As Boolean = False
        Dim boolCancel As Boolean = False
        Dim strInitialFileName As String

        ' When the input file exists, the suggested name is its base name, then ".new", then
        ' whatever ReturnExtension returns. Otherwise a fixed name is used, and whether the input
        ' name ends in ".cue" picks which one.
        If IO.File.Exists(glbNameOfInputFile) Then
            strInitialFileName = ReturnBaseFilename(glbNameOfInputFile, False) & ".new" & ReturnExtension(glbNameOfInputFile)
        ElseIf glbNameOfInputFile.ToLower.EndsWith(".cue") Then
            strInitialFileName = "CueFile.new.cue"
        Else
            strInitialFileName = "CueFile.oggfmt.new.txt"
        End If

        ' --- write the TextBoxReport.Text to the selected file

        With SaveFileDialog
            .AutoUpgradeEnabled = True
            ' With AddExtension set, a name typed without an extension gets ".cue" or ".txt",
            ' matching the input file's type.
            If glbNameOfInputFile.ToLower.EndsWith(".cue") Then .DefaultExt = ".cue" Else .DefaultExt = ".txt"

            .FileName = strInitialFileName
            .InitialDirectory = System.Environment.CurrentDirectory
            .Filter = "CUE or OGG-format Chapter File (*.cue, *.txt)|*.cue;*.txt" _
                        & "|CUE File (*.cue)|*.cue" _
                        & "|OGG-format Chapter File (*.txt)|*.txt" 'only allow these
            .AddExtension = True
            .OverwritePrompt = True
            .Title = "Provide the Name of the Output CUE File"

            ' boolDone becomes True only when the write succeeds, and a failed write sets it back
            ' to False. Either failure reopens the dialog. Cancel sets boolCancel, which ends the
            ' loop without writing anything.
            While Not boolDone And Not boolCancel
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' A name that FileAccessible rejects is never written. The user sees a
                    ' warning, and the loop shows the dialog again.
                    If AudioToolBox.FileAccessible(.FileName) Then
                        Dim strOutputString As String
                        Dim theWriteException As Exception
                        boolDone = True
                        strOutputString = TextBoxReport.Text.ToString
                        ' Turning CRLF into LF first makes all line endings the same, so the
                        ' second step gives plain CRLF throughout. For example, "a CRLF b LF c"
                        ' becomes "a LF b LF c", then "a CRLF b CRLF c". Without the first step,
                        ' an existing CRLF would turn into CR CR LF.
                        strOutputString = strOutputString.Replace(ControlChars.CrLf, ControlChars.Lf).Replace(ControlChars.Lf, ControlChars.CrLf)
                        Try
                            ' False means overwrite, not append; OverwritePrompt has already
                            ' confirmed any replacement. The text is written with
                            ' glbLatin1Encoding, the same encoding ButtonNormal reads with.
                            My.Computer.FileSystem.WriteAllText(.FileName, strOutputString, False, glbLatin1Encoding)
                        Catch ex As Exception
                            theWriteException = ex
                            boolDone = False
                            MsgBox("""" & .FileName & """ could not be written." & ControlChars.CrLf _
                                       & theWriteException.Message & ControlChars.CrLf _
                                       & "Please choose another output location/name.", _
                                       MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Error Message")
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

    ''' <summary>
    ''' Rereads the input file as UTF-8. If the file no longer exists, the box keeps its current
    ''' text. The other encoding buttons below work the same way and differ only in the encoding.
    ''' </summary>
    Private Sub ButtonUTF8_Click(sender As Object, e As EventArgs) Handles ButtonUTF8.Click
        If IO.File.Exists(glbNameOfInputFile) Then
            TextBoxReport.ResetText()
            TextBoxReport.Text = My.Computer.FileSystem.ReadAllText(glbNameOfInputFile, System.Text.Encoding.UTF8)

        End If
    End Sub

    Private Sub ButtonUTF7_Click(sender As Object, e As EventArgs) Handles ButtonUTF7.Click
        If IO.File.Exists(glbNameOfInputFile) Then
            TextBoxReport.ResetText()
            TextBoxReport.Text = My.Computer.FileSystem.ReadAllText(glbNameOfInputFile, System.Text.Encoding.UTF7)

        End If
    End Sub

    Private Sub ButtonUTF32_Click(sender As Object, e As EventArgs) Handles ButtonUTF32.Click
        If IO.File.Exists(glbNameOfInputFile) Then
            TextBoxReport.ResetText()
            TextBoxReport.Text = My.Computer.FileSystem.ReadAllText(glbNameOfInputFile, System.Text.Encoding.UTF32)

        End If
    End Sub

    Private Sub ButtonASCII_Click(sender As Object, e As EventArgs) Handles ButtonASCII.Click
        If IO.File.Exists(glbNameOfInputFile) Then
            TextBoxReport.ResetText()
            TextBoxReport.Text = My.Computer.FileSystem.ReadAllText(glbNameOfInputFile, System.Text.Encoding.ASCII)

        End If
    End Sub

    Private Sub ButtonUnicode_Click(sender As Object, e As EventArgs) Handles ButtonUnicode.Click
        If IO.File.Exists(glbNameOfInputFile) Then
            TextBoxReport.ResetText()
            TextBoxReport.Text = My.Computer.FileSystem.ReadAllText(glbNameOfInputFile, System.Text.Encoding.Unicode)

        End If
    End Sub

    Private Sub ButtonNormal_Click(sender As Object, e As EventArgs) Handles ButtonNormal.Click
        If IO.File.Exists(glbNameOfInputFile) Then
            TextBoxReport.ResetText()
            TextBoxReport.Text = My.Computer.FileSystem.ReadAllText(glbNameOfInputFile, glbLatin1Encoding)

        End If
    End Sub

    Private Sub DialogConvertText_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' The font is set before the form's size is read for centring.
        Me.Font = System.Drawing.SystemFonts.MessageBoxFont
        Dim dblX As Double
        Dim dblY As Double

        If Me.Owner IsNot Nothing Then
            ' The / operator always gives floating-point results, so Doubles are used. For
            ' example, an owner at X=100 and width 800 with a 400-wide dialog gives
            ' 100+400-200=300.
            dblX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            dblY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            dblX = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width / 2 - (Me.Width / 2)
            dblY = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height / 2 - (Me.Height / 2)
        End If

        AdjustPositionOnScreen(dblX, dblY)
        ' CInt rounds to the nearest whole pixel for the values that were passed through
        ' AdjustPositionOnScreen.
        Me.Location = New Point(CInt(dblX), CInt(dblY))
    End Sub

End Class

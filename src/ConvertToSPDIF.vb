''' <summary>
''' Lets the user collect AC3/DTS files in a list and turns each one into an SPDIF .wav beside its
''' source, optionally followed by FLAC encoding and tagging. The work is handed to modal progress
''' forms through shared globals. glbArgumentString carries one quoted "source | target" pair per
''' line, and glbCancel and glbSuccess carry the outcome back. Success is judged afterwards by
''' whether each expected output file exists, which is why old .wav files are deleted before the
''' run. ShowMainForm makes visible again the windows that a minimized progress form hid.
''' </summary>
Public Class ConvertToSPDIF
    ''' <summary>
    ''' Shared by all instances. The first file dialog opened keeps the system's default folder, and
    ''' later ones start in ReadDirectory.
    ''' </summary>
    Public Shared bFirstTimeSelectLoaded As Boolean = True
    ''' <summary>
    ''' Folder of the last accepted selection, reused as the dialog's starting folder.
    ''' </summary>
    Private ReadDirectory As String = ""

    Private Sub ShowMainForm()
        Me.Visible = True
        ' Progress forms hide their owners when minimized and set glbWindowMinimized; this undoes
        ' that once the dialogs have closed.
        If glbWindowMinimized Then
            If Not Owner Is Nothing Then Owner.Visible = True
            glbWindowMinimized = False
        End If
    End Sub

    Private Sub SelectAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAudio.Click
        Dim strFile As String

        With GetAudioDialog
            .FileName = ""
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "AC3/DTS Files (*.ac3, *.dts)|*.ac3;*.dts|AC3 Files|*.ac3|DTS Files|*.dts"
            .Multiselect = True
            .RestoreDirectory = False
            If bFirstTimeSelectLoaded Then
                bFirstTimeSelectLoaded = False
            Else
                .InitialDirectory = ReadDirectory
            End If
            .Title = "Select AC3 or DTS Files"

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Only the folder of the first selected file is remembered, since a
                ' multi-selection in this dialog comes from one folder.
                ReadDirectory = ReturnDirectoryName(.FileName)
                For Each strFile In .FileNames
                    ' Duplicates are skipped by exact string match, so the list holds each path
                    ' once.
                    If Not ListBoxAudio.Items.Contains(strFile) Then ListBoxAudio.Items.Add(strFile)
                Next
            End If
        End With
    End Sub

    Private Sub ClearAudioList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAudioList.Click
        ListBoxAudio.Items.Clear()
    End Sub

    'AC3/DTS -> SPDIF Wav (ProgressSPDIF), then optionally -> Flac (ProgressFlac) tagged from the source (ProgressTagFlac)
    Private Sub ButtonConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonConvert.Click
        Dim strFile As String
        Dim strConverted As New List(Of String)
        Dim strErrorFiles As String = ""
        Dim strResult As String

        If ListBoxAudio.Items.Count = 0 Then
            MsgBox("Please select first the AC3 or DTS files to convert.", MsgBoxStyle.Information)
            Exit Sub
        End If

        strResult = ""
        For Each strFile In ListBoxAudio.Items
            ' Only targets that already exist are listed; the .flac ones are checked only when
            ' FLAC export is on.
            If IO.File.Exists(ReturnBaseFilename(strFile, True) & ".wav") Then strResult = strResult & vbCrLf & ReturnBaseFilename(strFile, True) & ".wav"
            If IO.File.Exists(ReturnBaseFilename(strFile, True) & ".flac") And CheckBoxFlacExport.Checked Then strResult = strResult & vbCrLf & ReturnBaseFilename(strFile, True) & ".flac"
        Next
        If strResult <> "" Then
            If MsgBox("The following files already exist and will be overwritten:" & vbCrLf & strResult & vbCrLf & vbCrLf & "Press Yes to continue or No to return.", MsgBoxStyle.YesNo, "Warning") <> MsgBoxResult.Yes Then Exit Sub
        End If

        glbCancel = False
        glbArgumentString = ""
        For Each strFile In ListBoxAudio.Items
            ' Removing any old .wav first means that a .wav found after the progress dialog closes
            ' was made by this run.
            AudioToolBox.DeleteFile(ReturnBaseFilename(strFile, True) & ".wav")
            ' Each queued file becomes one line: the quoted source, " | ", the quoted .wav target,
            ' then CRLF.
            glbArgumentString = glbArgumentString & """" & strFile & """ | """ & ReturnBaseFilename(strFile, True) & ".wav""" & vbCrLf
        Next
        glbDisplayText = ""
        Dim frmSPDIF As New ProgressSPDIF
        frmSPDIF.Owner = Me
        frmSPDIF.ShowDialog()
        frmSPDIF.Dispose()

        ' A file counts as converted only if its .wav now exists. The others are listed as errors,
        ' which are shown only if the user did not cancel.
        For Each strFile In ListBoxAudio.Items
            If IO.File.Exists(ReturnBaseFilename(strFile, True) & ".wav") Then
                strConverted.Add(strFile)
            Else
                strErrorFiles = strErrorFiles & vbCrLf & strFile
            End If
        Next

        ' FLAC runs only when at least one file converted and nothing was cancelled. Its argument
        ' lines pair each .wav with its .flac target.
        If CheckBoxFlacExport.Checked And strConverted.Count > 0 And Not glbCancel Then
            glbArgumentString = ""
            For Each strFile In strConverted
                glbArgumentString = glbArgumentString & """" & ReturnBaseFilename(strFile, True) & ".wav"" | """ & ReturnBaseFilename(strFile, True) & ".flac""" & vbCrLf
            Next
            ' glbSuccess is set before the dialog so that a false value afterwards belongs to this
            ' FLAC run.
            glbSuccess = True
            glbDisplayText = ""
            Dim frmFlac As New ProgressFlac
            frmFlac.Text = "Conversion In Progress..."
            frmFlac.Owner = Me
            frmFlac.ShowDialog()
            frmFlac.Dispose()
            If Not glbCancel And glbSuccess Then
                For Each strFile In strConverted
                    ' The intermediate .wav is deleted once FLAC succeeded, and then each file
                    ' gets its own modal tagging pass.
                    AudioToolBox.DeleteFile(ReturnBaseFilename(strFile, True) & ".wav")
                    Dim frmFlacTag As New ProgressTagFlac
                    glbShowProgress = False
                    glbTagFromFile = True
                    glbDisplayText = ""
                    glbNameOfCUEFile = ""
                    glbNameOfCoverFile = ""
                    ' With glbTagFromFile set, the source AC3/DTS path goes in glbArgumentString
                    ' and the new .flac in glbNameOfFilesToBeTagged. The CUE and cover names are
                    ' blanked so nothing from an earlier run is reused.
                    glbArgumentString = strFile
                    glbNameOfFilesToBeTagged = ReturnBaseFilename(strFile, True) & ".flac"
                    frmFlacTag.Text = "Tagging In Progress..."
                    frmFlacTag.Owner = Me
                    frmFlacTag.ShowDialog()
                    frmFlacTag.Dispose()
                Next
            Else
                ' Clearing the list suppresses the success message after a cancelled or failed
                ' FLAC step; the .wav files stay on disk.
                strConverted.Clear()
            End If
        End If
        ShowMainForm()

        If strErrorFiles <> "" And Not glbCancel Then
            MsgBox("The following files could not be converted:" & vbCrLf & strErrorFiles, MsgBoxStyle.Exclamation, "Error Message")
        End If
        If strConverted.Count > 0 Then
            If CheckBoxFlacExport.Checked Then
                strResult = ".flac"
            Else
                strResult = ".wav"
            End If
            Dim frmMsg As New StatusMessage
            If strConverted.Count = 1 Then
                frmMsg.TextLabel1.Text = ReturnBaseFilename(strConverted(0), True) & strResult
                frmMsg.TextLabel2.Text = "has been created"
            Else
                ' Example: three files with FLAC on give "3 SPDIF flac files have been created",
                ' because Mid drops the leading dot of ".flac".
                frmMsg.TextLabel1.Text = Trim(CStr(strConverted.Count)) & " SPDIF " & Mid(strResult, 2) & " files have been created"
                frmMsg.TextLabel2.Text = ""
            End If
            frmMsg.ShowDialog()
            frmMsg.Dispose()
        End If
    End Sub

    Private Sub ConvertToSPDIF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xPos As Double
        Dim yPos As Double

        Me.Font = SystemFonts.MessageBoxFont

        If Not Me.Owner Is Nothing Then
            ' Centres over the owner. For example, an owner at X=100 with width 800 and a form
            ' width of 400 gives x = 100 + 400 − 200 = 300. Without an owner, the primary screen's
            ' working area is used.
            xPos = Me.Owner.Location.X + Me.Owner.Width / 2 - (Me.Width / 2)
            yPos = Me.Owner.Location.Y + Me.Owner.Height / 2 - (Me.Height / 2)
        Else
            xPos = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            yPos = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        AdjustPositionOnScreen(xPos, yPos)
        ' New Point takes integers, so the Double coordinates are converted implicitly here.
        Me.Location = New Point(xPos, yPos)

        ToolTip1.SetToolTip(ButtonConvert, "The files created in this way are not standard audio files" & vbCrLf & "and therefore will not play on all software/hardware." & vbCrLf & "Turn down the volume in order not to damage your speakers" & vbCrLf & "while testing these files on your system!!")
        ToolTip1.ToolTipTitle = "Warning"
        ToolTip1.ToolTipIcon = ToolTipIcon.Warning
    End Sub
End Class

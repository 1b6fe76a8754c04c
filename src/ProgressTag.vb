''' <summary>
''' Tags FLAC files by running metaflac.exe on a background worker while this form shows progress
''' and the current file name. Load configures the bars and clicks a hidden start button, which
''' starts the worker. DoWork pairs each line of glbNameOfFilesToBeTagged with the matching line of
''' glbArgumentString, builds Tag.txt and Tag.jpg in the SoX folder, strips every tag from the
''' target and imports the new ones. The worker and ProgressChanged share the iProgressCounter and
''' ProcessId fields. A user close asks for confirmation, kills the running metaflac and sets
''' glbCancel, while a close from RunWorkerCompleted skips the prompt.
''' </summary>
Public Class ProgressTagFlac
    ''' <summary>
    ''' Percentage written by DoWork and read by ProgressChanged; ProgressChanged uses this field
    ''' instead of the event's ProgressPercentage.
    ''' </summary>
    Dim iProgressCounter As Integer = 0
    ''' <summary>
    ''' Percent per file: 100 divided by the number of files up to the last non-blank name.
    ''' </summary>
    Dim iProgressStep As Double = 0.0
    Dim iProgressTemp As Integer = 0
    Dim TotTrackLength As String = ""
    ''' <summary>
    ''' Id of the metaflac process currently running, set in RunInBackground so FormClosing can kill
    ''' it.
    ''' </summary>
    Dim ProcessId As Integer
    Dim strCurDir As String
    Dim strFormTitle As String
    ''' <summary>
    ''' Set only in RunWorkerCompleted so that its own Close does not trigger the cancel prompt.
    ''' </summary>
    Dim bClosedByBackGroundWorker As Boolean = False

    ' ThreadSafe. Can be called by any thread

    Private Delegate Sub DisplayTextDelegate(ByVal strTemp As String)

    ''' <summary>
    ''' Shortens a path from the left until the label is narrower than the form minus 50 pixels,
    ''' then marks the cut with a prefix. For example, "C:\Music\Album\track.flac" first loses
    ''' "C:\", then "Music\", and so on until it fits.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        If Me.InvokeRequired Then
            ' DoWork calls this from the worker thread, so the call is queued to the UI thread
            ' without waiting for it.
            Me.BeginInvoke(New DisplayTextDelegate(AddressOf DisplayText), {strTemp})
        Else ' No invoke required 
            Dim MyLen As Integer = Len(strTemp)
            Dim AddDots As Boolean = False
            Dim Temp As Integer

            TextLabel.Text = strTemp
            While TextLabel.Width > (Me.Width - 50)
                ' InStr is 1-based, so Substring(Temp) starts just after the first backslash.
                Temp = InStr(strTemp, "\")
                If Temp > 0 Then
                    strTemp = strTemp.Substring(Temp).Trim
                Else
                    strTemp = strTemp.Substring(1).Trim
                    AddDots = True
                End If
                TextLabel.Text = strTemp
            End While
            ' Comparing with the original length shows whether anything was cut and so whether a
            ' prefix is needed.
            If Len(strTemp) <> MyLen Then
                If AddDots Then
                    TextLabel.Text = ".." + strTemp
                Else
                    TextLabel.Text = "..\" + strTemp
                End If
            End If
        End If
    End Sub

    Private Sub ProgressTag_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only closes not started by the finished worker ask the user.
        If bClosedByBackGroundWorker = False Then
            If MsgBox("Are you sure to cancel the complete process?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Try
                    ' Any exception, for example when the process has already exited, is ignored
                    ' so that the cancel still goes ahead.
                    Dim myproc As Process = Process.GetProcessById(ProcessId)
                    myproc.Kill()
                Catch ex As Exception
                End Try
                ' DoWork checks glbCancel between files rather than CancellationPending, so the
                ' global is what ends the loop.
                glbCancel = True
                BackgroundWorker1.CancelAsync()
            Else
                ' Answering No keeps the form open and tagging continues.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ProgressTag_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Kept so ProgressChanged can restore the title when the window is no longer minimized.
        strFormTitle = Me.Text
        DisplayText(glbDisplayText)
        If glbWindowMinimized Then
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.WindowState = FormWindowState.Normal
        End If
        ProgressBar1.Maximum = 100
        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        ProgressBar1.Step = 1
        ProgressLabel.Text = "0%"
        ProgressBar2.MarqueeAnimationSpeed = 50

        ' A percentage bar with its label when progress is shown, otherwise a marquee bar.
        If glbShowProgress Then
            ProgressBar1.Visible = True
            ProgressBar2.Visible = False
            ProgressLabel.Visible = True
        Else
            ProgressBar1.Visible = False
            ProgressBar2.Visible = True
            ProgressLabel.Visible = False
        End If

        ' PerformClick raises Click only for a button that can be selected, so the button is shown
        ' just for the click and hidden again.
        ButtonStart.Visible = True
        ButtonStart.PerformClick()  ' Start the progress bar
        ButtonStart.Visible = False
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ' Clamp so rounding can never push the bar past its maximum.
        If iProgressCounter > ProgressBar1.Maximum Then
            iProgressCounter = ProgressBar1.Maximum
        End If

        If glbShowProgress Then
            ProgressBar1.Value = iProgressCounter
            ProgressLabel.Text = iProgressCounter & "%"
        End If

        ' While minimized, the title carries the percentage. Without the percentage bar, the label
        ' stays at "0%".
        If glbWindowMinimized Then
            Me.Text = "Tagging... " & ProgressLabel.Text
        Else
            Me.Text = strFormTitle
        End If

        ProgressBar1.Refresh()
    End Sub

    ''' <summary>
    ''' Gets stderr or stdout lines, depending on the bReDirectError setting, on a background thread
    ''' and appends each one to glbReturnString. The null line at the end of the stream adds only a
    ''' line break.
    ''' </summary>
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As DataReceivedEventArgs)
        glbReturnString += xout.Data + vbCrLf
    End Sub

    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Runs one executable with one output stream redirected and blocks the calling worker thread
    ''' until it exits, so metaflac calls run strictly one after another.
    ''' </summary>
    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        Dim p As New Process
        p.StartInfo.FileName = exe
        If args <> "" Then
            ' Some arguments for the executable
            p.StartInfo.Arguments = args
        End If
        ' Redirecting streams requires UseShellExecute to be False.
        p.StartInfo.UseShellExecute = False ' This must be set to false
        p.StartInfo.RedirectStandardError = bReDirectError
        p.StartInfo.RedirectStandardOutput = Not bReDirectError
        p.StartInfo.CreateNoWindow = True
        p.EnableRaisingEvents = True   ' Setting this property to true is foll. by the OnProcessExited Event

        AddHandler p.Exited, AddressOf OnProcessExited
        If bReDirectError Then
            AddHandler p.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler p.OutputDataReceived, AddressOf OnErrorReceived
        End If
        p.Start()
        ProcessId = p.Id    ' Needed in case the cancel button is pressed
        If bReDirectError Then
            ' Asynchronous reading can start only after Start, and it raises the handler added
            ' above.
            p.BeginErrorReadLine()
        Else
            p.BeginOutputReadLine()
        End If

        p.WaitForExit()
        p.Dispose()

    End Sub

    ''' <summary>
    ''' RunWorkerAsync throws if the worker is already busy. This handler is clicked once, from
    ''' Load.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles ButtonStart.Click
        ' Start the asynchronous operation.
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.WorkerReportsProgress = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, _
    ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim StrTmp As String
        Dim bTemp As Boolean
        Dim IFileNames As Integer
        Dim iMaxFiles As Integer
        Dim TagFile As IO.StreamReader
        Dim WriteTagFile As IO.StreamWriter
        Dim strAppPath As String
        Dim strTargetFile As String
        Dim strCoverFile As String
        Dim strCUEFile As String

        glbReturnString = ""
        strAppPath = glbAppDataPath & "\SoX"
        strCurDir = Environment.CurrentDirectory
        ' metaflac.exe and Tag.txt, Tagx.txt and Tag.jpg are named without paths, so the working
        ' directory must be the SoX folder. If the change fails, nothing is tagged.
        bTemp = AudioToolBox.ChangeDirectory(strAppPath)
        If bTemp = False Then
            Exit Sub
        End If
        Dim strInputFiles() As String = Split(glbNameOfFilesToBeTagged, vbCrLf)
        Dim strTagNames() As String = Split(glbArgumentString, vbCrLf)
        ' iMaxFiles becomes the index of the last non-blank name, so a trailing line break is
        ' ignored. For example, "a.flac" & vbCrLf & "b.flac" & vbCrLf splits into three entries,
        ' iMaxFiles is 1 and iProgressStep is 50.
        For IFileNames = 0 To UBound(strInputFiles)
            If Trim(strInputFiles(IFileNames)) <> "" Then
                iMaxFiles = IFileNames
            End If
        Next IFileNames
        iProgressStep = 100.0 / (iMaxFiles + 1)
        iProgressCounter = 0
        IFileNames = 0
        ' glbCancel is checked only between files, so after a cancel the current file's remaining
        ' metaflac calls still run, here in the SoX folder (the directory is changed back below).
        While IFileNames <= iMaxFiles And glbCancel = False
            ' A file with no matching tag line is skipped.
            If IFileNames <= UBound(strTagNames) Then
                ' Progress is reported before the file is processed. With four files, the first
                ' reports 25 and the last 100.
                iProgressCounter = Round((IFileNames + 1) * iProgressStep)
                BackgroundWorker1.ReportProgress(iProgressCounter)

                strTargetFile = Trim(strInputFiles(IFileNames))
                DisplayText(strTargetFile)
                strCoverFile = ""
                strCUEFile = ""
                ' Removing the previous file's leftovers ensures the import step only sees files
                ' made for this target.
                AudioToolBox.DeleteFile(strAppPath & "\Tag.jpg")
                AudioToolBox.DeleteFile(strAppPath & "\Tag.txt")

                ' A FLAC tag source gives its tags and picture straight to Tag.txt and Tag.jpg.
                ' glbArgumentString was already split into strTagNames, so reusing it here leaves
                ' the tag list intact.
                If glbTagFromFile = True And Trim(strTagNames(IFileNames)).ToLower.EndsWith(".flac") Then
                    'Flac source: take over its tags and picture
                    glbArgumentString = "--export-tags-to=Tag.txt --export-picture-to=Tag.jpg"
                    glbArgumentString = glbArgumentString & " " & Chr(34) & Trim(strTagNames(IFileNames)) & Chr(34)
                    ' Export tags to Tag.txt and picture to Tag.jpg
                    RunInBackground("metaflac.exe", True, glbArgumentString)
                Else
                    'Flac Tag
                    AudioToolBox.DeleteFile(strAppPath & "\Tagx.txt")
                    ' The target's own tags are exported first so that selected technical fields
                    ' survive the later --remove-all.
                    glbArgumentString = "--export-tags-to=Tagx.txt"
                    glbArgumentString = glbArgumentString & " " & Chr(34) & strTargetFile & Chr(34)
                    ' Export tags to Tagx.txt
                    RunInBackground("metaflac.exe", True, glbArgumentString)

                    ' Tag.txt is created fresh (append False) in Latin-1, the same encoding used
                    ' to read Tagx.txt.
                    WriteTagFile = New IO.StreamWriter(strAppPath & "\Tag.txt", False, glbLatin1Encoding)
                    If IO.File.Exists(strAppPath & "\Tagx.txt") = True Then
                        TagFile = New IO.StreamReader(strAppPath & "\Tagx.txt", glbLatin1Encoding)
                        StrTmp = TagFile.ReadLine
                        Do While Not StrTmp Is Nothing
                            ' Only these three fields are carried over from the target; every
                            ' other tag is replaced.
                            If StrTmp.StartsWith("WAVEFORMATEXTENSIBLE_CHANNEL_MASK=") Or _
                                StrTmp.StartsWith("VALID_BITS=") Or StrTmp.StartsWith("HDCD=") Then
                                WriteTagFile.WriteLine(StrTmp)
                            End If
                            StrTmp = TagFile.ReadLine
                        Loop
                        TagFile.Close()
                    End If

                    ' Fields: artist, album, date, genre, comment, title, track number, track artist
                    Dim strInfo() As String
                    If glbTagFromFile = True Then
                        'Other formats: tags, cover and chapters are read with MediaInfo
                        Dim sPerformer As String = "", sAlbum As String = "", sComment As String = "", sGenre As String = "", sDate As String = ""
                        Dim sTitle As String = "", sTrack As String = "", sTrackTotal As String = "", sDisc As String = "", sDiscTotal As String = ""
                        Dim sAlbumPerformer As String = ""
                        Dim bCover As Boolean
                        AudioToolBox.ReadTags(Trim(strTagNames(IFileNames)), sPerformer, sAlbum, sComment, sGenre, sDate, sTitle, sTrack, sTrackTotal, sDisc, sDiscTotal, _
                                              sAlbumPerformer, bCover, strCoverFile, strCUEFile, True, False, True)
                        ' With no album artist found, the performer stands in for it.
                        If sAlbumPerformer = "" Then sAlbumPerformer = sPerformer
                        ' Same order as a " | "-separated tag line: album artist, album, date,
                        ' genre, comment, title, track, performer.
                        strInfo = New String() {sAlbumPerformer, sAlbum, sDate, sGenre, sComment, sTitle, sTrack, sPerformer}
                    Else
                        strInfo = Split(strTagNames(IFileNames), " | ")
                        strCoverFile = glbNameOfCoverFile
                        ' The chapter text comes from a file named after glbNameOfCUEFile with
                        ' ".oggfmt.txt" appended.
                        If glbNameOfCUEFile <> "" Then strCUEFile = glbNameOfCUEFile & ".oggfmt.txt"
                    End If

                    ' A tag line without separators yields a single field, so album-level globals
                    ' are used, with the album as title and track 01.
                    If UBound(strInfo) = 0 Then
                        WriteTagFile.WriteLine("ARTIST=" & glbTagArtist)
                        WriteTagFile.WriteLine("ALBUM ARTIST=" & glbTagArtist)
                        WriteTagFile.WriteLine("ALBUM=" & glbTagAlbum)
                        WriteTagFile.WriteLine("COMMENT=" & glbTagComment)
                        WriteTagFile.WriteLine("TITLE=" & glbTagAlbum)
                        WriteTagFile.WriteLine("TRACKNUMBER=01")
                        WriteTagFile.WriteLine("GENRE=" & glbTagGenre)
                        WriteTagFile.WriteLine("DATE=" & glbTagDate)
                    Else
                        WriteTagFile.WriteLine("ARTIST=" & strInfo(7))
                        WriteTagFile.WriteLine("ALBUM ARTIST=" & strInfo(0))
                        WriteTagFile.WriteLine("ALBUM=" & strInfo(1))
                        WriteTagFile.WriteLine("DATE=" & strInfo(2))
                        WriteTagFile.WriteLine("GENRE=" & strInfo(3))
                        WriteTagFile.WriteLine("COMMENT=" & strInfo(4))
                        WriteTagFile.WriteLine("TITLE=" & strInfo(5))
                        WriteTagFile.WriteLine("TRACKNUMBER=" & strInfo(6))
                    End If

                    ' Chapters as CHAPTERnn= and CHAPTERnnNAME= lines
                    If strCUEFile <> "" AndAlso IO.File.Exists(strCUEFile) Then
                        TagFile = New IO.StreamReader(strCUEFile, glbLatin1Encoding)
                        StrTmp = TagFile.ReadLine
                        Do While Not StrTmp Is Nothing
                            If StrTmp.Trim <> "" Then WriteTagFile.WriteLine(StrTmp)
                            StrTmp = TagFile.ReadLine
                        Loop
                        TagFile.Close()
                    End If
                    ' Tag.txt must be closed before metaflac reads it.
                    WriteTagFile.Close()

                    If strCoverFile <> "" AndAlso IO.File.Exists(strCoverFile) Then
                        ' Overwrites any Tag.jpg so the import below uses this file's cover.
                        IO.File.Copy(strCoverFile, strAppPath & "\Tag.jpg", True)
                    End If
                End If
                ' Remove all tags
                glbArgumentString = "--remove-all" & " " & Chr(34) & strTargetFile & Chr(34)

                ' Every existing tag is stripped before import, so old values do not remain beside
                ' the new ones.
                RunInBackground("metaflac.exe", True, glbArgumentString)
                ' Restore tags

                glbArgumentString = ""
                ' Only files that exist are imported. If neither exists, the call holds just the
                ' file name.
                If IO.File.Exists(strAppPath & "\Tag.txt") = True Then
                    glbArgumentString += " --import-tags-from=Tag.txt"
                End If
                If IO.File.Exists(strAppPath & "\Tag.jpg") = True Then
                    glbArgumentString += " --import-picture-from=Tag.jpg"
                End If

                glbArgumentString = glbArgumentString & " " & Chr(34) & strTargetFile & Chr(34)

                RunInBackground("metaflac.exe", True, glbArgumentString)

            End If
            ' Advances even for skipped entries, so the loop always ends at iMaxFiles.
            IFileNames += 1
        End While
        ' Back to original directory
        AudioToolBox.ChangeDirectory(strCurDir)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Also reached after a cancel. The flag lets this Close pass FormClosing without a prompt.
        bClosedByBackGroundWorker = True
        Me.Close()

    End Sub

    Private Sub ProgressTag_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Tagging form is being Maximized or Minimized
        ' Owner is the MDI Frame so code below is quite generic
        If Not (Me.Owner Is Nothing) Then
            ' if minimized, do the following
            If Me.WindowState = FormWindowState.Minimized Then
                ' While minimized, the owner and its own owner are hidden as well.
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = False
                End If
            Else
                ' They are shown again only on a return to Normal after a minimize recorded here;
                ' maximizing does not show them.
                If glbWindowMinimized = True And Me.WindowState = FormWindowState.Normal Then
                    glbWindowMinimized = False
                    Me.Owner.Visible = True
                    If Not Me.Owner.Owner Is Nothing Then
                        Me.Owner.Owner.Visible = True
                    End If
                End If
            End If
        End If

    End Sub

End Class

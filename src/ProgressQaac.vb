' Runs the qaac command-line encoder over a batch of tasks on a BackgroundWorker thread while this
' form shows overall progress. Loading the form positions it, shows the display text and clicks
' the hidden start button, which starts the worker. DoWork splits glbArgumentString into task
' lines, builds each command line from DeriveQaacSettings and DeriveQaacTags, and runs qaac
' through RunInBackground, waiting for each process to end. Lines that the process writes to its
' redirected stream reach OnErrorReceived, which turns percentages into the shared counters and
' hands updates to the UI thread through UpdateProgress and DisplayText. When the worker
' completes, the form closes itself; a close by the user instead asks for confirmation, kills the
' running process, sets glbCancel and cancels the worker.
Imports System.Threading
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading.Thread
Imports System.Environment

Public Class ProgressQaac
    ''' <summary>
    ''' Overall percentage shown on the bar. It is written from the thread that delivers qaac's
    ''' output and read by UpdateProgress, which clamps it to the bar's Maximum.
    ''' </summary>
    Private iProgressCounter As Integer = 0
    ''' <summary>
    ''' Percentage points given to the current task; OnErrorReceived scales the task's own
    ''' percentage by this value.
    ''' </summary>
    Private iProgressStep As Integer = 0
    ''' <summary>
    ''' Percentage already finished by earlier tasks, the base onto which the current task's share
    ''' is added.
    ''' </summary>
    Private iProgressTemp As Integer = 0
    ''' <summary>
    ''' Exact share of 100 per task, kept as a Double so each task boundary is rounded from the
    ''' exact value and rounding errors don't build up, e.g. 3 tasks give 33.33.
    ''' </summary>
    Private iProgressFraction As Double = 0
    ''' <summary>
    ''' Id of the most recently started qaac process, set by RunInBackground so FormClosing can kill
    ''' it while the worker thread is blocked waiting on it.
    ''' </summary>
    Private ProcessId As Integer
    ''' <summary>
    ''' Working directory from before DoWork moved into qaac's folder; it is restored at the end of
    ''' DoWork and on a user cancel.
    ''' </summary>
    Private strCurDir As String
    ''' <summary>
    ''' Designer title saved at load so UpdateProgress can put it back after showing the percentage
    ''' in the title while minimized.
    ''' </summary>
    Private strFormTitle As String
    Private TotTrackLength As String = ""
    ''' <summary>
    ''' Set by RunWorkerCompleted just before it calls Close, so FormClosing can tell a finished
    ''' batch from a user closing the window.
    ''' </summary>
    Private bClosedByBackGroundWorker As Boolean = False

    ''' <summary>
    ''' Signature used to re-post DisplayText onto the UI thread.
    ''' </summary>
    Private Delegate Sub DisplayTextDelegate(ByVal strTemp As String)
    ''' <summary>
    ''' Shows a path in TextLabel, shortening it from the left until the label is narrower than the
    ''' form minus 50 pixels; the loop relies on the label's width following its text.
    ''' </summary>
    Private Sub DisplayText(ByVal strTemp As String)
        'You can't access controls directly from within the importfinished event handler
        'because it is executing on a different thread. This avoids a cross-threading exception
        If Me.InvokeRequired Then
            ' BeginInvoke queues the call on the UI thread and returns without waiting, so the
            ' worker thread is not held up by the UI.
            Me.BeginInvoke(New DisplayTextDelegate(AddressOf DisplayText), New Object() {strTemp})
            Exit Sub
        End If

        ' Original length, kept to detect afterwards whether anything was cut off.
        Dim i As Integer = Len(strTemp)
        Dim bRemovedFront As Boolean = False
        TextLabel.Text = strTemp
        ' Whole leading folders are dropped first, up to and including the first backslash; once
        ' none remain, one character at a time is removed. E.g. "C:\Music\Album\track.m4a" becomes
        ' "Music\Album\track.m4a", then "Album\track.m4a".
        Do While TextLabel.Width > Me.Width - 50
            Dim j = InStr(strTemp, "\")
            If j > 0 Then
                strTemp = strTemp.Substring(j).Trim
            Else
                strTemp = strTemp.Substring(1).Trim
                bRemovedFront = True
            End If
            TextLabel.Text = strTemp
        Loop
        ' The prefix marks the cut: "..\" when only whole folders were dropped, so the text still
        ' reads as a relative path, and ".." when characters of the last segment itself were
        ' removed.
        If Len(strTemp) <> i Then
            If bRemovedFront Then
                TextLabel.Text = ".." + strTemp
            Else
                TextLabel.Text = "..\" + strTemp
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs both when the user closes the window and when RunWorkerCompleted calls Close; the
    ''' confirmation is shown only in the first case.
    ''' </summary>
    Private Sub ProgressQaac_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'If the worker thread is active, ask the user if wants to cancel the background thread
        If bClosedByBackGroundWorker = False Then
            If MsgBox("Are you sure to cancel the complete process?", vbYesNo) = vbYes Then
                Try
                    'This try/catch section has been included as failsafe to ensure the qaac process is terminated
                    Dim procx As Process = Process.GetProcessById(ProcessId)
                    ' Wrapped in Try because the process may already have ended or no process may
                    ' have started yet, in which case GetProcessById throws; the error is ignored
                    ' and cancellation continues.
                    procx.Kill()
                Catch ex As Exception
                End Try
                'Set glbcancel to true so as to prevent the subsequent encoding tasks in Form1
                glbCancel = True
                'Reset default directory back to original as the ChangeDir may have changed it 
                ChangeDirectory(strCurDir)
                'And cancel the BackGroundWorker thread
                BackgroundWorker1.CancelAsync()
            Else
                ' Cancelling the close keeps the form open, and the worker carries on with the
                ' batch.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ProgressQaac_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.MessageBoxFont
        'Open form in center of screen
        Dim newLeft As Double
        Dim newTop As Double
        If Not Me.Owner Is Nothing Then
            ' Centers the form over its owner: owner left plus half the owner width minus half
            ' this form's width, e.g. X=100, owner width 800, form width 400 gives
            ' 100+400-200=300.
            newLeft = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            newTop = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            'olde routine if Me.Owner is null
            newLeft = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            newTop = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        End If
        AdjustPositionOnScreen(newLeft, newTop)
        ' The Double coordinates are converted to Integer implicitly when the Point is built.
        Me.Location = New System.Drawing.Point(newLeft, newTop)

        strFormTitle = Me.Text 'Retain in case of subsequent minimization/maximization

        ' A fixed display text is shown for the whole batch; when glbDisplayText is empty, DoWork
        ' shows each task's output file instead.
        DisplayText(glbDisplayText)

        'Detect previous closing state of the Processing form and set initial state
        If GlbWindowMinimized = True Then
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.WindowState = Windows.Forms.FormWindowState.Normal
        End If

        ' The bar runs from 0 to 100 because all the progress counters are whole percentages.
        ProgressBar1.Maximum = 100
        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        ProgressBar1.Step = 1
        ProgressLabel.Text = "0%"

        'The BackGroundWorker procedure is started by the "Click" event of the ButtonStart control, hence
        '"clicking" the button when the load/display event ocurs, thus starting the encoding!
        ButtonStart.Visible = True
        ' PerformClick has no effect unless the button is visible and enabled, so the button is
        ' shown just for the click and then hidden again.
        ButtonStart.PerformClick()
        ButtonStart.Visible = False
    End Sub

    'Here we update the progress bar's value by invoking the UpdateProgress() function
    Private Delegate Sub UpdateProgressDelegate()
    ''' <summary>
    ''' Called from the thread that delivers qaac's output lines, so it re-posts itself to the UI
    ''' thread before touching any control.
    ''' </summary>
    Private Sub UpdateProgress()
        'If the invokeRequired returns true, it means the update process was called not from this
        'UI thread, and in this case, use .BeginInvoke to create an async call 
        If Me.InvokeRequired Then
            Me.BeginInvoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {})
            Exit Sub
        End If
        ' Rounded task shares can push the counter past 100, and assigning a Value above Maximum
        ' to a ProgressBar throws, so the counter is clamped first.
        If iProgressCounter > ProgressBar1.Maximum Then
            iProgressCounter = ProgressBar1.Maximum
        End If
        ProgressBar1.Value = iProgressCounter
        ProgressLabel.Text = iProgressCounter & "%"
        ' While minimized, only the title is visible in the taskbar, so the percentage is shown
        ' there; otherwise the saved title is restored.
        If GlbWindowMinimized = True Then
            Me.Text = "Converting... " & ProgressLabel.Text
        Else
            Me.Text = strFormTitle
        End If
        Me.ProgressBar1.Refresh()
    End Sub

    'As per the progress bar's value, it outputs the percentage completed in number and through a label.
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As DataReceivedEventArgs)
        If Not String.IsNullOrEmpty(xout.Data) Then
            If xout.Data.StartsWith("[") Then
                Dim ProgressPosition As Integer = InStr(xout.Data, "%")
                If ProgressPosition = 0 Then
                    'do nothing
                Else
                    iProgressCounter = iProgressTemp + (Round(Val(Mid(xout.Data, 2, ProgressPosition - 2))) / 100) * iProgressStep
                    UpdateProgress()
                End If
            Else
                ' Any other non-empty line is collected in glbReturnString, which DoWork writes to
                ' the log when the batch ends.
                glbReturnString = glbReturnString + xout.Data + vbCrLf
                DebugPrint("Qaac --> " & xout.Data)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Left empty: RunInBackground learns that qaac has ended from WaitForExit, not from this
    ''' event.
    ''' </summary>
    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Starts exe with args, redirects exactly one of stderr or stdout to OnErrorReceived, and
    ''' blocks the calling worker thread until the process exits.
    ''' </summary>
    Private Sub RunInBackground(ByVal exe As String, ByVal bReDirectError As Boolean, ByVal args As String)
        'This runs in the backgroundworker1 thread
        'hook into the exited event to get a callback when the process is done
        'The redirectStandardError allows us to process the output of qaac
        '(remember to turn off redirectStandardError if you actually do not want to process output)
        Dim sevenZipProcess As New System.Diagnostics.Process
        sevenZipProcess.StartInfo.FileName = exe
        ' An empty argument string leaves Arguments unset.
        If args <> "" Then sevenZipProcess.StartInfo.Arguments = args
        ' Output can only be redirected when the process is started directly rather than through
        ' the shell.
        sevenZipProcess.StartInfo.UseShellExecute = False

        ' Exactly one stream is redirected: stderr when bReDirectError is True, stdout otherwise.
        ' DoWork always passes True.
        sevenZipProcess.StartInfo.RedirectStandardError = bReDirectError
        sevenZipProcess.StartInfo.RedirectStandardOutput = Not bReDirectError

        sevenZipProcess.StartInfo.CreateNoWindow = True
        ' The Exited event is only raised when EnableRaisingEvents is set.
        sevenZipProcess.EnableRaisingEvents = True
        AddHandler sevenZipProcess.Exited, AddressOf OnProcessExited
        If bReDirectError Then
            AddHandler sevenZipProcess.ErrorDataReceived, AddressOf OnErrorReceived
        Else
            AddHandler sevenZipProcess.OutputDataReceived, AddressOf OnErrorReceived
        End If

        sevenZipProcess.Start()
        ' The id is stored before waiting so FormClosing can find and kill the process while this
        ' thread is blocked.
        ProcessId = sevenZipProcess.Id
        If bReDirectError Then
            ' Asynchronous reading can only begin after Start; from then on, lines arrive on a
            ' thread-pool thread, which is why UpdateProgress marshals to the UI thread.
            sevenZipProcess.BeginErrorReadLine()
        Else
            sevenZipProcess.BeginOutputReadLine()
        End If
        ' The parameterless WaitForExit also waits for the redirected output to be fully handled,
        ' so every progress line is processed before DoWork moves the progress base on.
        sevenZipProcess.WaitForExit()
        sevenZipProcess.Dispose()

    End Sub

    ''' <summary>
    ''' Cancellation must be enabled before the worker runs, because CancelAsync throws on a worker
    ''' that does not support it.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        'This is the button that invokes the whole processing thread.
        'It is only clicked/enabled after the ProgressQaac form has loaded
        BackgroundWorker1.WorkerSupportsCancellation = True
        ' RunWorkerAsync throws if the worker is already busy; the button is clicked only from
        ' Load and is then hidden.
        BackgroundWorker1.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Applies the Windows command-line quoting rule: backslashes before a quote are doubled and
    ''' the quote becomes \", and trailing backslashes are doubled so they do not escape the closing
    ''' quote that the caller adds. E.g. a\"b becomes a\\\"b, and dir\ becomes dir\\.
    ''' </summary>
    Private Function EscapeQaacArgument(ByVal strValue As String) As String
        'Escape embedded quotes (and the backslashes before them) so the value stays a single argument
        Dim strResult As String = Regex.Replace(strValue, "(\\*)""", "$1$1\""")
        Return Regex.Replace(strResult, "(\\+)$", "$1$1")
    End Function

    ''' <summary>
    ''' Returns qaac tag options, each beginning with a space, from one of three sources: the file's
    ''' own tags when bTagFromFile is set, the batch globals when strInput is empty, or a " |
    ''' "-separated template line otherwise. Returns "" when no value is found.
    ''' </summary>
    Private Function DeriveQaacTags(bTagFromFile As Boolean, strInput As String) As String
        DeriveQaacTags = ""
        Dim Artist As String = ""
        Dim Album As String = ""
        Dim Comment As String = ""
        Dim Genre As String = ""
        Dim Year As String = ""

        Dim TitleMeta As String = ""
        Dim trackmeta As String = ""
        Dim totaltracksmeta As String = ""
        Dim diskmeta As String = ""
        Dim totaldisksmeta As String = ""
        Dim bandmeta As String = ""
        Dim hasArtwork As Boolean = False
        Dim artworkfilemeta As String = ""
        Dim chaptermeta As String = ""

        If bTagFromFile = True Then
            ' The locals are passed to ReadTags and tested afterwards; any that stay empty add no
            ' option.
            ReadTags(strInput, Artist, Album, Comment, Genre, Year, TitleMeta, _
                      trackmeta, totaltracksmeta, diskmeta, totaldisksmeta, bandmeta, hasArtwork, artworkfilemeta, chaptermeta, _
                      True, True, True)
            If Artist <> "" Then DeriveQaacTags = DeriveQaacTags & " --artist " & Chr(34) & EscapeQaacArgument(Artist) & Chr(34)
            If Album <> "" Then DeriveQaacTags = DeriveQaacTags & " --album " & Chr(34) & EscapeQaacArgument(Album) & Chr(34)
            If Comment <> "" Then DeriveQaacTags = DeriveQaacTags & " --comment " & Chr(34) & EscapeQaacArgument(Comment) & Chr(34)
            If Genre <> "" Then DeriveQaacTags = DeriveQaacTags & " --genre " & Chr(34) & EscapeQaacArgument(Genre) & Chr(34)
            If Year <> "" Then DeriveQaacTags = DeriveQaacTags & " --date " & Chr(34) & EscapeQaacArgument(Year) & Chr(34)
            If TitleMeta <> "" Then DeriveQaacTags = DeriveQaacTags & " --title " & Chr(34) & EscapeQaacArgument(TitleMeta) & Chr(34)
            ' Track and total go into one quoted value, e.g. track 3 of 12 gives --track "3/12"; a
            ' missing total gives just "3". Disk numbers follow the same pattern.
            If trackmeta <> "" Then
                DeriveQaacTags = DeriveQaacTags & " --track " & Chr(34) & EscapeQaacArgument(trackmeta)
                If totaltracksmeta <> "" Then DeriveQaacTags = DeriveQaacTags & "/" & EscapeQaacArgument(totaltracksmeta)
                DeriveQaacTags = DeriveQaacTags & Chr(34)
            End If
            If diskmeta <> "" Then
                DeriveQaacTags = DeriveQaacTags & " --disk " & Chr(34) & EscapeQaacArgument(diskmeta)
                If totaldisksmeta <> "" Then DeriveQaacTags = DeriveQaacTags & "/" & EscapeQaacArgument(totaldisksmeta)
                DeriveQaacTags = DeriveQaacTags & Chr(34)
            End If

            If bandmeta <> "" Then DeriveQaacTags = DeriveQaacTags & " --band " & Chr(34) & EscapeQaacArgument(bandmeta) & Chr(34)
            ' Artwork and chapter options are added only when the named file exists on disk.
            If hasArtwork = True Then
                If IO.File.Exists(artworkfilemeta) Then DeriveQaacTags = DeriveQaacTags & " --artwork " & Chr(34) & artworkfilemeta & Chr(34)
            End If

            If chaptermeta <> "" Then
                If IO.File.Exists(chaptermeta) Then DeriveQaacTags = DeriveQaacTags & " --chapter " & Chr(34) & chaptermeta & Chr(34)
            End If
        ElseIf strInput = "" Then 'if Batch tagging is set then use batch parameters
            'get the main form's batch tagging settings
            If glbTagArtist <> "" Then DeriveQaacTags = DeriveQaacTags & " --band " & Chr(34) & EscapeQaacArgument(glbTagArtist) & Chr(34)
            ' Together with the --band option built from glbTagArtist, these values come from the
            ' main form's batch settings and are the same for every task.
            If glbTagAlbum <> "" Then DeriveQaacTags = DeriveQaacTags & " --album " & Chr(34) & EscapeQaacArgument(glbTagAlbum) & Chr(34)
            If glbTagComment <> "" Then DeriveQaacTags = DeriveQaacTags & " --comment " & Chr(34) & EscapeQaacArgument(glbTagComment) & Chr(34)
            If glbTagGenre <> "" Then DeriveQaacTags = DeriveQaacTags & " --genre " & Chr(34) & EscapeQaacArgument(glbTagGenre) & Chr(34)
            If glbTagDate <> "" Then DeriveQaacTags = DeriveQaacTags & " --date " & Chr(34) & EscapeQaacArgument(glbTagDate) & Chr(34)

            ' Cover and CUE files are added only when they exist.
            If glbNameOfCoverFile <> "" Then
                If IO.File.Exists(glbNameOfCoverFile) Then DeriveQaacTags = DeriveQaacTags & " --artwork " & Chr(34) & glbNameOfCoverFile & Chr(34)
            End If

            If glbNameOfCUEFile <> "" Then
                If IO.File.Exists(glbNameOfCUEFile) Then DeriveQaacTags = DeriveQaacTags & " --chapter " & Chr(34) & glbNameOfCUEFile & Chr(34)
            End If
        Else
            'split the template entry into its components!
            'strInput & " | " & Artist & " | " & Album & " | " & Year & " | " & Genre & " | " & Comment &
            '          " | " & Title & " | " & Track & " | " & TrackArtist & Dirsep & Filename
            Dim strTemp() As String = Split(strInput, " | ")
            ' Fields are picked by their TagTemplateItems index; the template's Artist goes to
            ' --band and its TrackArtist goes to --artist.
            If strTemp(TagTemplateItems.Artist) <> "" Then DeriveQaacTags = DeriveQaacTags & " --band " & Chr(34) & EscapeQaacArgument(strTemp(TagTemplateItems.Artist)) & Chr(34)
            If strTemp(TagTemplateItems.Album) <> "" Then DeriveQaacTags = DeriveQaacTags & " --album " & Chr(34) & EscapeQaacArgument(strTemp(TagTemplateItems.Album)) & Chr(34)
            If strTemp(TagTemplateItems.Year) <> "" Then DeriveQaacTags = DeriveQaacTags & " --date " & Chr(34) & EscapeQaacArgument(strTemp(TagTemplateItems.Year)) & Chr(34)
            If strTemp(TagTemplateItems.Genre) <> "" Then DeriveQaacTags = DeriveQaacTags & " --genre " & Chr(34) & EscapeQaacArgument(strTemp(TagTemplateItems.Genre)) & Chr(34)
            If strTemp(TagTemplateItems.Comment) <> "" Then DeriveQaacTags = DeriveQaacTags & " --comment " & Chr(34) & EscapeQaacArgument(strTemp(TagTemplateItems.Comment)) & Chr(34)

            If strTemp(TagTemplateItems.Title) <> "" Then DeriveQaacTags = DeriveQaacTags & " --title " & Chr(34) & EscapeQaacArgument(strTemp(TagTemplateItems.Title)) & Chr(34)
            ' The track value is passed as written in the template, with no total added.
            If strTemp(TagTemplateItems.Track) <> "" Then DeriveQaacTags = DeriveQaacTags & " --track " & Chr(34) & EscapeQaacArgument(strTemp(TagTemplateItems.Track)) & Chr(34)
            If strTemp(TagTemplateItems.TrackArtist) <> "" Then DeriveQaacTags = DeriveQaacTags & " --artist " & Chr(34) & EscapeQaacArgument(strTemp(TagTemplateItems.TrackArtist)) & Chr(34)

            ' In this branch, only the cover file is taken from the globals; no chapter option is
            ' added.
            If glbNameOfCoverFile <> "" Then
                If IO.File.Exists(glbNameOfCoverFile) Then DeriveQaacTags = DeriveQaacTags & " --artwork " & Chr(34) & glbNameOfCoverFile & Chr(34)
            End If


        End If
    End Function

    ''' <summary>
    ''' Returns the encoder options followed by " --threading", or a message starting with "ERROR:",
    ''' which DoWork checks for. ALAC needs no media lookup. For AAC, the input's sample rate and
    ''' channel layout select a row of DTQaac, and the column named by QaacQuality supplies the
    ''' value for the mode option.
    ''' </summary>
    Private Function DeriveQaacSettings(ByVal strInputFile As String, ByVal QaacType As String, ByVal QaacQuality As String) As String
        'Output: Complete setting string to pass to QAAC
        'This set of input values assumes that "batch tagging from other tracks in the batch 
        '   has been pre-processed at the start of batch processing in the Form1_startencoding routine
        DeriveQaacSettings = ""
        Dim bReturnValue As Boolean = False
        Dim bOutputDbRows As Boolean = True
        Dim strHeAac As String = ""
        Dim drDB() As DataRow

        Dim iSamplingFreq As Integer
        Dim iCountChannels As Integer
        Dim strReturnValue As String = ""
        Dim strChannelFormat As String = ""

        If QaacType.StartsWith("ALAC") Then
            strHeAac = "-A"
            bReturnValue = True
        Else
            strReturnValue = GetMediaInfo(strInputFile, "samplerate|channels|channelpositions", False, False)
            ' An empty GetMediaInfo result or one starting with "<ERROR>" clears bOutputDbRows,
            ' which selects the "while retrieving information" message.
            If Not strReturnValue = "" And Not strReturnValue.StartsWith("<ERROR>") Then
                Dim strTemp() As String = Split(strReturnValue, " | ")
                iSamplingFreq = Val(strTemp(0))
                iCountChannels = Val(strTemp(1))
                ' Reported channel positions take priority through CheckCountChannels; otherwise
                ' the count maps to a layout, e.g. 6 gives "5.1". Counts outside 1 to 8 leave the
                ' layout empty.
                If strTemp(2) <> "" Then
                    strChannelFormat = CheckCountChannels(strTemp(2), False)
                ElseIf iCountChannels = 1 Then
                    strChannelFormat = "1.0"
                ElseIf iCountChannels = 2 Then
                    strChannelFormat = "2.0"
                ElseIf iCountChannels = 3 Then
                    strChannelFormat = "3.0"
                ElseIf iCountChannels = 4 Then
                    strChannelFormat = "4.0"
                ElseIf iCountChannels = 5 Then
                    strChannelFormat = "5.0"
                ElseIf iCountChannels = 6 Then
                    strChannelFormat = "5.1"
                ElseIf iCountChannels = 7 Then
                    strChannelFormat = "6.1"
                ElseIf iCountChannels = 8 Then
                    strChannelFormat = "7.1"
                End If
                ' When no row matches, bReturnValue stays False with bOutputDbRows True, giving
                ' e.g. ERROR: 384000Hz and 2.0 channel layout of "x" is not supported by Qaac.
                drDB = DTQaac.Select("SampleRate=" & iSamplingFreq & " and ChannelFormat='" & strChannelFormat & "'")
                If drDB.Count >= 1 Then

                    'drDB contains the encoder detail for the requested encoding
                    'extract the encoder values according to encoder format CLI and quality
                    ' CVBR,ABR,CBR,TVBR - hea-v/a/c
                    ' AAC - V
                    If QaacType.Contains("CVBR") Then
                        If drDB(0)("EncodingType") = "HE" Then strHeAac = "--he "
                        strHeAac = strHeAac & "-v" & drDB(0).Item(QaacQuality)
                    ElseIf QaacType.Contains("ABR") Then
                        If drDB(0)("EncodingType") = "HE" Then strHeAac = "--he "
                        strHeAac = strHeAac & "-a" & drDB(0).Item(QaacQuality)
                    ElseIf QaacType.Contains("CBR") Then
                        If drDB(0)("EncodingType") = "HE" Then strHeAac = "--he "
                        strHeAac = strHeAac & "-c" & drDB(0).Item(QaacQuality)
                    Else
                        If drDB(0)("EncodingType") = "HE" Then
                            strHeAac = "--he -v" & drDB(0).Item(QaacQuality)
                        Else
                            If QaacQuality = "Highest" Then
                                strHeAac = "-V127"
                            ElseIf QaacQuality = "High" Then
                                strHeAac = "-V91"
                            ElseIf QaacQuality = "Medium" Then
                                strHeAac = "-V63"
                            ElseIf QaacQuality = "Low" Then
                                strHeAac = "-V27"
                            ElseIf QaacQuality = "Lowest" Then
                                strHeAac = "-V0"
                            End If
                        End If
                    End If
                    bReturnValue = True
                End If
            Else
                bReturnValue = False
                bOutputDbRows = False
            End If
        End If

        If bReturnValue = True Then
            DeriveQaacSettings = strHeAac & " --threading"
        Else
            If bOutputDbRows Then
                DeriveQaacSettings = "ERROR: " & iSamplingFreq & "Hz and " & strChannelFormat & " channel layout" &
                " of " & Chr(34) & strInputFile & Chr(34) & " is not supported by Qaac"
            Else
                DeriveQaacSettings = "ERROR: While retrieving information from " & Chr(34) & strInputFile & Chr(34)
            End If
        End If

    End Function

    ''' <summary>
    ''' Runs on the worker thread. Each non-blank line of glbArgumentString is one task with " |
    ''' "-separated fields indexed by TaskAttributes; errors are gathered in glbReturnString and
    ''' written to the log at the end.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        'cmd line : qaac.exe [options] input.wav -o output.m4a
        glbReturnString = ""
        Dim Success As Boolean
        'Check to see qaac qaacpath is correctly defined and qaac.exe exists
        If glbQaacPath <> "" Then
            If IO.File.Exists(glbQaacPath) Then
                ' Called once, before any DeriveQaacSettings call in the loop.
                ReadQaacFormats()
                Dim Exepath As String = ReturnDirectoryName(glbQaacPath)
                strCurDir = System.Environment.CurrentDirectory
                ' Moves into qaac's folder so the bare file name later passed to RunInBackground
                ' is found there; if the move fails, the sub returns at once and nothing is
                ' logged.
                Success = ChangeDirectory(Exepath)
                If Not Success Then
                    Exit Sub
                End If

                ' The task lines are copied into an array here because glbArgumentString is
                ' overwritten with each task's command line inside the loop.
                Dim strArguments() As String = Split(glbArgumentString, vbCrLf)
                Dim strTagTemplate() As String = Nothing
                Dim intlastline As Integer
                Dim iCounter As Integer

                Dim strArray() As String

                'Fetch MetaData from Titles - These will be stored in the track's AudioTag
                'This assumes that the "batch tagging from other tracks in the batch 
                '   has been pre-processed at the start of batch processing in the Form1_startencoding routine
                Dim strOptions, strTags As String
                Dim bContinueLoop As Boolean = True
                ' Template lines are indexed by the same counter as the tasks, so template line i
                ' tags task i.
                If GlbTagFromFile = False And GlbTagFromList <> "" Then strTagTemplate = Split(glbTagFromList, vbCrLf)
                'Determine no of tracks to be processed
                For iCounter = 0 To UBound(strArguments)
                    If Trim(strArguments(iCounter)) <> "" Then intlastline = iCounter
                Next
                ' E.g. 3 tasks: fraction 33.33 and a first step of 33. After task 1, the base is
                ' 33 and the step is round(66.67)-33=34; after task 2, the base is 67 and the step
                ' is 100-67=33, so the shares add up to 100.
                iProgressFraction = 100 / (intlastline + 1)
                iProgressStep = CInt(Round(iProgressFraction))
                iProgressTemp = 0
                iProgressCounter = 0

                iCounter = 0
                ' glbCancel is set by FormClosing and checked only between tasks; the running qaac
                ' process itself is stopped by the kill there.
                Do While iCounter <= intlastline And Not glbCancel And bContinueLoop
                    strArray = Split(strArguments(iCounter), " | ")
                    ' Tags are read from the SourceForTags file when that field exists and is
                    ' non-empty, and from the input file otherwise; double quotes are removed
                    ' before use as a path.
                    Dim strTemp As String = strArray(TaskAttributes.InputFile).Replace(Chr(34), "")
                    If UBound(strArray) >= TaskAttributes.SourceForTags Then
                        If strArray(TaskAttributes.SourceForTags) <> "" Then strTemp = strArray(TaskAttributes.SourceForTags).Replace(Chr(34), "")
                    End If

                    ' Shows the task's output file only when no fixed display text was given for
                    ' the batch.
                    If glbDisplayText = "" Then DisplayText(strArray(TaskAttributes.OutputFile).Replace(Chr(34), ""))
                    If strArray(TaskAttributes.Process) = "ENCODE" Then
                        strOptions = DeriveQaacSettings(strArray(TaskAttributes.InputFile).Replace(Chr(34), ""), strArray(TaskAttributes.Encoder), strArray(TaskAttributes.Quality))
                        ' An "ERROR:" result is logged and the task is skipped, though the
                        ' progress base still moves past it.
                        If Not strOptions.StartsWith("ERROR:") Then
                            If glbTagFromFile = True Then
                                strTags = DeriveQaacTags(GlbTagFromFile, strTemp)
                            ElseIf glbTagFromList <> "" Then
                                strTags = DeriveQaacTags(glbTagFromFile, strTagTemplate(iCounter))
                            Else
                                strTags = DeriveQaacTags(glbTagFromFile, "")
                            End If

                            ' Builds the command line as options, tags, input file, then -o and
                            ' the output file. Input and output are passed exactly as stored in
                            ' the task line, including any quotes.
                            glbArgumentString = strOptions & " " & strTags & " " &
                                strArray(TaskAttributes.InputFile) & " -o " & strArray(TaskAttributes.OutputFile)
                            DebugPrint("Qaac --> " & glbArgumentString)
                            xStartWatch()
                            ' Blocks until qaac exits and all its output has been handled.
                            RunInBackground(ReturnFilename(glbQaacPath), True, glbArgumentString)
                            xStopWatch("Qaac")
                        Else
                            glbReturnString = glbReturnString + strOptions + vbCrLf
                        End If
                    Else
                        ' Any Process value other than "ENCODE" runs qaac with -D and the input
                        ' and output only, with no settings or tags.
                        glbArgumentString = "-D " & strArray(TaskAttributes.InputFile) & " -o " & strArray(TaskAttributes.OutputFile)
                        DebugPrint("Qaac --> " & glbArgumentString)
                        xStartWatch()
                        RunInBackground(ReturnFilename(glbQaacPath), True, glbArgumentString)
                        xStopWatch("Qaac")
                    End If
                    iCounter = iCounter + 1
                    ' Moves the base to the rounded boundary after this task and gives the next
                    ' task the gap up to the following boundary.
                    iProgressTemp = Round(iCounter * iProgressFraction)
                    iProgressStep = Round((iCounter + 1) * iProgressFraction) - iProgressTemp
                Loop
                'Reset default directory back to original as the ChangeDir may have changed it 
                ChangeDirectory(strCurDir)

            Else
                glbReturnString = "ERROR: " & Chr(34) & glbQaacPath & Chr(34) & " not found"
            End If
        Else
            glbReturnString = "ERROR: Location of qaac.exe not defined" + vbCrLf +
                "Please complete the set-up using Application/Settings and click on the AAC/ALAC Settings button"
        End If

        'Output results in logfile - when GlbReturnstring is not empty
        If glbReturnString.Trim <> "" Then
            ' The log is overwritten on each run and written only when something was collected; it
            ' uses glbLatin1Encoding.
            Dim swLogFile As New StreamWriter(glbAppDataPath & "\Encoding\qaac.log", False, glbLatin1Encoding)
            swLogFile.WriteLine(glbReturnString)
            swLogFile.Close()
        End If


    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork returns; the flag is set before Close so FormClosing
    ''' skips the confirmation.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        bClosedByBackGroundWorker = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Minimizing this window also hides its owner and the owner's owner, and restoring it to
    ''' Normal shows them again. glbWindowMinimized records the state for UpdateProgress and the
    ''' next load; nothing happens when the form has no owner.
    ''' </summary>
    Private Sub ProgressQaac_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        If Not Me.Owner Is Nothing Then
            If Me.WindowState = FormWindowState.Minimized Then
                glbWindowMinimized = True
                Me.Owner.Visible = False
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = False
                End If

            ElseIf glbWindowMinimized And Me.WindowState = FormWindowState.Normal Then
                glbWindowMinimized = False
                Me.Owner.Visible = True
                If Not Me.Owner.Owner Is Nothing Then
                    Me.Owner.Owner.Visible = True
                End If
            End If
        End If
    End Sub

End Class

' Provides file and directory access probes, works out target and interim file names for a
' conversion, and drives three multichannel encoders: ExecuteFreeDTS, ExecuteSurcodeDTS and
' ExecuteDTSHD. Each encoder path starts by calling ParseEac3toLog for a CRLF-separated list of
' per-channel wav files. It then passes work to a modal progress form through shared AudioMuxer
' fields such as glbArgumentString, glbDisplayText, glbReturnString and glbCancel, and reads the
' result back from those fields once the dialog closes. ExecuteSurcodeDTS must save the encoder's
' registry options with ReadRegSurcode before InitRegSurcode overwrites them, and restore them
' with ResetRegSurcode afterwards. Every path retries deleting its channel files once encoding
' ends.
Imports System.Threading
Imports System.Math
Imports System.Text
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Permissions

Partial Public Class AudioToolBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only if a probe file with a fixed name can be opened exclusively for read and
    ''' write inside the directory and then deleted again. Any exception, such as a missing
    ''' directory or denied access, yields False.
    ''' </summary>
    Public Function DirectoryWritable(ByVal DirectoryToCheck As String) As Boolean
        Dim FS As IO.FileStream

        Try
            ' OpenOrCreate opens the probe if it already exists, so an existing file with that
            ' name is also deleted at the end.
            FS = New IO.FileStream(DirectoryToCheck & "\" & "audiomuxer.tmp.audiomuxer.txt", FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
            FS.Close()
            ' The result is the deletion result, so a directory that allows creating a file but
            ' not deleting it reports False.
            DirectoryWritable = DeleteFile(DirectoryToCheck & "\" & "audiomuxer.tmp.audiomuxer.txt")
        Catch ex As Exception
            DirectoryWritable = False
        End Try

    End Function

    ''' <summary>
    ''' Shared helper that returns False when the directory does not exist or ChDir throws.
    ''' </summary>
    Public Shared Function ChangeDirectory(ByVal DirectoryName As String) As Boolean

        If IO.Directory.Exists(DirectoryName) Then
            Try
                ' ChDir changes the process-wide current directory, so every later relative path
                ' in the program resolves against it.
                ChDir(DirectoryName)
                ChangeDirectory = True
            Catch ex As Exception
                ChangeDirectory = False
            End Try
        Else
            ChangeDirectory = False
        End If
    End Function
    ''' <summary>
    ''' Checks whether a file can be opened exclusively for read and write. A file created only by
    ''' this probe is deleted again, while an existing file is left untouched.
    ''' </summary>
    Public Function FileAccessible(ByVal FileToCheck As String) As Boolean
        Dim FS As IO.FileStream
        Dim FExists As Boolean
        Dim bolRetVal As Boolean


        Try
            ' Existence is recorded before opening, because OpenOrCreate makes the file exist
            ' whether or not it did before.
            If IO.File.Exists(FileToCheck) Then
                FExists = True
            Else
                FExists = False
            End If
            FS = New IO.FileStream(FileToCheck, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
            FS.Close()
            bolRetVal = True
            If Not FExists Then
                ' The deletion result is ignored, so True is returned even if the probe file
                ' cannot be removed.
                DeleteFile(FileToCheck)
            End If
        Catch ex As Exception
            bolRetVal = False
        End Try
        FileAccessible = bolRetVal
    End Function
    ''' <summary>
    ''' Blocks the calling thread until the file can be opened exclusively, retrying in a tight loop
    ''' with no pause between attempts. A file that does not exist returns at once.
    ''' </summary>
    Public Sub GetExclusiveAccess(ByVal FileToCheck As String)
        Dim FS As IO.FileStream
        Dim bolRetVal As Boolean

        bolRetVal = False

        If File.Exists(FileToCheck) Then
            While Not bolRetVal
                Try
                    FS = New FileStream(FileToCheck, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                    FS.Close()
                    bolRetVal = True
                Catch ex As Exception
                End Try
            End While
        End If

    End Sub

    ''' <summary>
    ''' Computes the final target path and the interim path a converter writes first, returning both
    ''' through ByRef. For sources whose first child tree node names one of the listed formats, it
    ''' also appends .wav to SrcFile and sets bConvertFirstToWav and SrcFormat, so the caller
    ''' converts to that wav first.
    ''' </summary>
    Private Sub DeriveTgtFile(ByVal NodeIdx As Integer, ByVal TgtExtension As String, ByRef DeriveTgtFile As String, ByRef DeriveTmpTgtFile As String, _
    ByRef SrcFile As String, ByRef SrcExtension As String, ByRef bConvertFirstToWav As Boolean, ByRef SrcFormat As String)
        Dim i As Integer

        ' Lowercased so the same-extension test below matches only when TgtExtension is also given
        ' in lower case.
        SrcExtension = AudioMuxer.ReturnExtension(SrcFile).ToLower

        bConvertFirstToWav = False
        SrcFormat = ""
        ' The first child of the source's tree node describes its format, and only its leading
        ' text is tested.
        Dim MyText As String = TreeViewAudio.Nodes(NodeIdx).Nodes(0).Text

        If MyText.StartsWith("WavPack") Or _
        MyText.StartsWith("OGG") Or _
        MyText.StartsWith("AIFF") Or _
        MyText.StartsWith("AAC") Or _
         MyText.StartsWith("ALAC") Then
            ' SrcFile is ByRef, so the caller now holds the name of the intermediate wav, not the
            ' original source.
            SrcFile = SrcFile & ".wav"
            bConvertFirstToWav = True
            If MyText.StartsWith("WavPack") Then
                SrcFormat = "WavPack"
            ElseIf MyText.StartsWith("OGG") Then
                SrcFormat = "OGG"
            ElseIf MyText.StartsWith("AIFF") Then
                SrcFormat = "AIFF"
            ElseIf MyText.StartsWith("AAC") Then
                SrcFormat = "AAC"
            ElseIf MyText.StartsWith("ALAC") Then
                SrcFormat = "ALAC"
            End If
        End If

        If RBSpecificDirectory.Checked Then
            ' Only the file name of the source is kept and joined to the user-chosen output
            ' directory.
            DeriveTgtFile = TextBoxDirectory.Text & "\" & AudioMuxer.ReturnFilename(SrcFile)
        Else
            DeriveTgtFile = SrcFile
        End If

        'Check if we are transcoding from wv to wav. In this case, remove the .wav tmp extension from the target file name
        If bConvertFirstToWav Then
            ' The appended .wav is stripped here, and the unconditional call below strips the
            ' source's own extension, so the target is built from the original base name.
            DeriveTgtFile = AudioMuxer.ReturnBaseFilename(DeriveTgtFile, True)
        End If
        DeriveTgtFile = AudioMuxer.ReturnBaseFilename(DeriveTgtFile, True)

        ' Appending .new prevents the target from replacing the source when both would share
        ' extension and directory. Without a specific directory they always share a directory.
        If SrcExtension = TgtExtension Then
            If Not RBSpecificDirectory.Checked Then
                DeriveTgtFile = DeriveTgtFile & ".new"
            ElseIf AudioMuxer.ReturnDirectoryName(SrcFile) = AudioMuxer.ReturnDirectoryName(DeriveTgtFile) Then
                DeriveTgtFile = DeriveTgtFile & ".new"
            End If
        End If

        If CheckBoxSpecWeb.Checked And AudioMuxer.glbSWVersioning Then
            i = 1
            ' Finds the first unused version number. If X.v001.flac and X.v002.flac exist, i stops
            ' at 3 and the suffix becomes .v003, and Format pads 1 to 001.
            While File.Exists(DeriveTgtFile & ".v" & Format(i, "00#") & TgtExtension)
                i = i + 1
            End While
            DeriveTgtFile = DeriveTgtFile & ".v" & Format(i, "00#")
        End If
        ' Captured before the extension is added, so the interim name below can get its own
        ' suffix.
        DeriveTmpTgtFile = DeriveTgtFile 'Return value to be used for m4a interim file.
        DeriveTgtFile = DeriveTgtFile & TgtExtension


        ' And binds tighter than Or, so .dtshd always takes the .wavs branch, while .dts and
        ' .dts.wav do so only when an encoder flag or glbFreeDTSPath is set.
        If (AudioMuxer.glbDTSEncoder Or AudioMuxer.glbDTSCDEncoder Or AudioMuxer.glbFreeDTSPath <> "") And (TgtExtension = ".dts" Or TgtExtension = ".dts.wav") Or (TgtExtension = ".dtshd") Then
            DeriveTmpTgtFile = DeriveTmpTgtFile & ".wavs"
        ElseIf (TgtExtension = ".flac" And AudioMuxer.glbFlacLevel <> "8") Or (TgtExtension = ".m4a") Then
            DeriveTmpTgtFile = DeriveTmpTgtFile & ".tmp.wav"
        Else
            DeriveTmpTgtFile = DeriveTmpTgtFile & TgtExtension
        End If
    End Sub

 #Region "DTSMA"
    ''' <summary>
    ''' FileSystemWatcher callback used by ExecuteSurcodeDTS to find the encoder's log file. It
    ''' strips trailing "txt" from the changed path and accepts the file when the remaining prefix
    ''' matches the same-length start of glbSurcodeOutputFile. For example, D:\out\movie.txt strips
    ''' to the 13 characters D:\out\movie., which match the first 13 of the output D:\out\movie.dts.
    ''' </summary>
    Public Sub FSWGeneralHandler(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs)
        Dim i As Integer
        Dim strfile As String

        'Exit once a log file has been found
        If AudioMuxer.glbSurcodeLogFile <> "" Then
            ' Once a log has been recorded, later events are ignored, so the first match wins. The
            ' handler runs on watcher threads and writes the shared field.
            Exit Sub
        End If

        If e.ChangeType = IO.WatcherChangeTypes.Changed And e.FullPath.EndsWith("txt") Then
            strfile = e.FullPath
            i = Len(strfile)
            ' Repeats while the name still ends in "txt", so a name ending in "txttxt" loses both,
            ' and i ends as the remaining length.
            While strfile.EndsWith("txt") And i > 0
                i = Len(strfile) - 3
                strfile = Mid(strfile, 1, i)
            End While

            ' An output name shorter than the stripped prefix can never match, which keeps Mid
            ' within the output string.
            If Len(AudioMuxer.glbSurcodeOutputFile) >= i Then
                If Mid(AudioMuxer.glbSurcodeOutputFile, 1, i) = Mid(e.FullPath, 1, i) Then
                    AudioMuxer.glbSurcodeLogFile = e.FullPath
                    AudioMuxer.DebugPrint("Surcode Log = " & e.FullPath)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Encodes the channel wav files listed by ParseEac3toLog through the ProgressFreeDTS dialog
    ''' and returns True only if the dialog was not cancelled and glbReturnString contains "Done.".
    ''' An empty log skips all work and returns False.
    ''' </summary>
    Public Function ExecuteFreeDTS(ByVal strOutputType As String, ByVal strDataRate As String, ByVal strOutputFile As String) As Boolean
        Dim i As Integer
        Dim ii As Integer
        Dim strInputFiles(5) As String
        Dim strEac3toLog As String = ""
        Dim strEac3toSplit() As String
        Dim bolRetVal As Boolean

        'Init return value
        bolRetVal = False
        ParseEac3toLog(strEac3toLog)

        If strEac3toLog <> "" Then
            'try to find channel names in eac3to log.
            strEac3toSplit = Split(strEac3toLog, vbCrLf)
            'Try to find 6 channel input streams
            If UBound(strEac3toSplit) >= 0 Then

                'Flush Input stream array
                For i = 0 To UBound(strInputFiles)
                    strInputFiles(i) = ""
                Next

                ' Each line is sorted by suffix into six slots: 0 L, 1 R, 2 C, 3 LFE, 4 SL or BL,
                ' 5 SR or BR. A later line with the same suffix replaces an earlier one.
                For i = 0 To UBound(strEac3toSplit)
                    If strEac3toSplit(i).ToLower.EndsWith(".l.wav") Then
                        strInputFiles(0) = strEac3toSplit(i)
                    ElseIf strEac3toSplit(i).ToLower.EndsWith(".r.wav") Then
                        strInputFiles(1) = strEac3toSplit(i)
                    ElseIf strEac3toSplit(i).ToLower.EndsWith(".c.wav") Then
                        strInputFiles(2) = strEac3toSplit(i)
                    ElseIf strEac3toSplit(i).ToLower.EndsWith(".lfe.wav") Then
                        strInputFiles(3) = strEac3toSplit(i)
                    ElseIf strEac3toSplit(i).ToLower.EndsWith(".sl.wav") Or strEac3toSplit(i).ToLower.EndsWith(".bl.wav") Then
                        strInputFiles(4) = strEac3toSplit(i)
                    ElseIf strEac3toSplit(i).ToLower.EndsWith(".sr.wav") Or strEac3toSplit(i).ToLower.EndsWith(".br.wav") Then
                        strInputFiles(5) = strEac3toSplit(i)
                    End If

                Next

                'Correct for the more common detected names. Map 6channels to L/R/C/Sl/Sr/lfe
                If strInputFiles(2) = "" Then
                    ' When no centre file exists and exactly one of L or R was found, that single
                    ' file moves into the centre slot and its own slot is cleared.
                    If strInputFiles(0) <> "" And strInputFiles(1) = "" Then
                        strInputFiles(2) = strInputFiles(0)
                        strInputFiles(0) = ""
                    ElseIf strInputFiles(0) = "" And strInputFiles(1) <> "" Then
                        strInputFiles(2) = strInputFiles(1)
                        strInputFiles(1) = ""
                    End If
                End If
                Dim myPFDTS As New ProgressFreeDTS

                AudioMuxer.glbDisplayText = strOutputFile

                AudioMuxer.glbArgumentString = ""
                For i = 0 To 5
                    ' Builds "slot0 | slot1 | … | slot5 | output | type | rate". Empty slots still
                    ' contribute their separator, so the dialog can rely on fixed positions.
                    AudioMuxer.glbArgumentString = AudioMuxer.glbArgumentString & strInputFiles(i) & " | "
                Next
                AudioMuxer.glbArgumentString = AudioMuxer.glbArgumentString & strOutputFile & " | " & strOutputType & " | " & strDataRate
                myPFDTS.Text = "Updating File..."
                myPFDTS.Owner = Me
                myPFDTS.ShowDialog()
                myPFDTS.Dispose()


                'Extract the DTS raw stream out of the *.dts.wav
                If Not AudioMuxer.glbCancel And AudioMuxer.glbReturnString.Contains("Done.") Then
                    bolRetVal = True
                    ' The .dts.wav output is passed through ProgressWavAddHeader via
                    ' glbArgumentString before the channel files are removed.
                    If strOutputType = ".dts.wav" Then
                        AudioMuxer.glbArgumentString = strOutputFile
                        Dim myPFAWH As New ProgressWavAddHeader

                        myPFAWH.Owner = Me
                        myPFAWH.ShowDialog()
                        myPFAWH.Dispose()
                    End If
                End If


                For i = 0 To UBound(strEac3toSplit)
                    ii = 0
                    ' Or evaluates both sides, so DeleteFile runs on every pass. That gives up to
                    ' 11 attempts per file with ten 500 ms sleeps, about five seconds, before
                    ' moving on. The loop runs whether or not encoding succeeded.
                    While Not (DeleteFile(strEac3toSplit(i)) Or ii >= 10)
                        ii = ii + 1
                        'If we find that deletion failed, sleep for 1/2 second
                        'We need a lot of time to delete the file and its shadow, whereas there can be up to 10 attempts
                        AudioMuxer.DebugPrint("ffdcaenc --> " & strEac3toSplit(i) & " blocked. Deleting file attempt " & Trim(ii))
                        Thread.Sleep(500)
                    End While
                Next
            End If
        End If
        ExecuteFreeDTS = bolRetVal
    End Function
    ''' <summary>
    ''' Runs the registry-configured encoder on the channel files from ParseEac3toLog. It saves the
    ''' encoder's registry options, writes the job into them, and watches the output folders for the
    ''' log the encoder writes. It then shows ProgressSurcode, removes the log and restores the
    ''' saved options. The result is True only when the dialog closed without glbCancel being set.
    ''' </summary>
    Public Function ExecuteSurcodeDTS(ByVal strOutputType As String, ByVal strDataRate As String, ByVal strOutputFile As String) As Boolean
        Dim fswChangeEvents As New FileSystemWatcher
        Dim fswFileEvents As New FileSystemWatcher
        Dim bolExtFileEvents As Boolean
        Dim bolRetVal As Boolean
        Dim bolExitSC As Boolean
        Dim i As Integer
        Dim ii As Integer
        Dim strSurcodeReg(15) As String
        Dim strInputFiles(5) As String
        Dim strEac3toLog As String
        Dim strEac3toSplit() As String

        'Init flag for the second watcher
        bolExtFileEvents = False

        'Flush Surcode Array
        For i = 0 To UBound(strSurcodeReg)
            strSurcodeReg(i) = ""
        Next
        strEac3toLog = ""
        bolExitSC = False
        ParseEac3toLog(strEac3toLog)

        ' Unlike ExecuteFreeDTS, no lone-channel-to-centre remapping is done, so slots are passed
        ' to InitRegSurcode exactly as found.
        If strEac3toLog <> "" Then
            'try to find channel names in eac3to log.
            strEac3toSplit = Split(strEac3toLog, vbCrLf)
            'Try to find 6 channel input streams
            If UBound(strEac3toSplit) >= 0 Then

                'Flush Input stream array
                For i = 0 To UBound(strInputFiles)
                    strInputFiles(i) = ""
                Next

                For i = 0 To UBound(strEac3toSplit)
                    If strEac3toSplit(i).ToLower.EndsWith(".l.wav") Then
                        strInputFiles(0) = strEac3toSplit(i)
                    ElseIf strEac3toSplit(i).ToLower.EndsWith(".r.wav") Then
                        strInputFiles(1) = strEac3toSplit(i)
                    ElseIf strEac3toSplit(i).ToLower.EndsWith(".c.wav") Then
                        strInputFiles(2) = strEac3toSplit(i)
                    ElseIf strEac3toSplit(i).ToLower.EndsWith(".lfe.wav") Then
                        strInputFiles(3) = strEac3toSplit(i)
                    ElseIf strEac3toSplit(i).ToLower.EndsWith(".sl.wav") Or strEac3toSplit(i).ToLower.EndsWith(".bl.wav") Then
                        strInputFiles(4) = strEac3toSplit(i)
                    ElseIf strEac3toSplit(i).ToLower.EndsWith(".sr.wav") Or strEac3toSplit(i).ToLower.EndsWith(".br.wav") Then
                        strInputFiles(5) = strEac3toSplit(i)
                    End If

                Next


                'Read Registry
                bolRetVal = ReadRegSurcode(strSurcodeReg)
                ' If the options key cannot be read, nothing is written, glbCancel is set and the
                ' user is told to start the encoder once so the key exists.
                If bolRetVal Then

                    'Change Registry
                    bolRetVal = InitRegSurcode(strOutputType, strDataRate, strOutputFile, strInputFiles)
                    If bolRetVal Then
                        ' A failed deletion of an old output skips the conversion but still
                        ' restores the saved registry values below.
                        bolRetVal = DeleteFile(strOutputFile)
                        If bolRetVal Then
                            ' FSWGeneralHandler compares change events against this output name
                            ' and records the matching log here, so both fields must be set before
                            ' the watchers are enabled.
                            AudioMuxer.glbSurcodeOutputFile = strOutputFile
                            AudioMuxer.glbSurcodeLogFile = ""
                            With fswChangeEvents
                                .Path = My.Forms.AudioMuxer.ReturnRootDirectoryName(strOutputFile)
                                .IncludeSubdirectories = True
                                .NotifyFilter = IO.NotifyFilters.FileName Or _
                                    IO.NotifyFilters.DirectoryName Or _
                                    IO.NotifyFilters.LastWrite

                                ' Add event handlers.
                                AddHandler .Changed, AddressOf FSWGeneralHandler
                                .EnableRaisingEvents = True
                            End With

                            ' A second watcher on the output's own directory is created only when
                            ' that directory differs from the value returned by
                            ' ReturnRootDirectoryName.
                            If My.Forms.AudioMuxer.ReturnRootDirectoryName(strOutputFile) <> AudioMuxer.ReturnDirectoryName(strOutputFile) Then
                                With fswFileEvents
                                    .Path = AudioMuxer.ReturnDirectoryName(strOutputFile)
                                    .IncludeSubdirectories = True
                                    .NotifyFilter = IO.NotifyFilters.FileName Or _
                                        IO.NotifyFilters.DirectoryName Or _
                                        IO.NotifyFilters.LastWrite
                                    ' Add event handlers.
                                    AddHandler .Changed, AddressOf FSWGeneralHandler
                                    .EnableRaisingEvents = True
                                End With
                                bolExtFileEvents = True
                            End If

                            Dim myPrSC As New ProgressSurcode

                            AudioMuxer.glbDisplayText = strOutputFile
                            myPrSC.Text = "Surcode Conversion In Progress..."
                            myPrSC.Owner = Me
                            myPrSC.ShowDialog()
                            myPrSC.Dispose()
                            If Not AudioMuxer.glbCancel Then
                                bolExitSC = True
                            End If

                            ' Watchers are switched off before the log field is read and cleared,
                            ' so no late event sets it again afterwards.
                            fswChangeEvents.EnableRaisingEvents = False
                            If bolExtFileEvents Then
                                fswFileEvents.EnableRaisingEvents = False
                            End If
                            If AudioMuxer.glbSurcodeLogFile <> "" Then
                                DeleteFile(AudioMuxer.glbSurcodeLogFile)
                                AudioMuxer.glbSurcodeLogFile = ""
                            End If
                        End If
                        'reset registry
                        bolRetVal = ResetRegSurcode(strSurcodeReg)
                    End If
                Else
                    AudioMuxer.glbCancel = True
                    MsgBox("Please run """ & AudioMuxer.glbDTSEncoderPath & """ a first time such that all necessary registry entries will be created properly.", MsgBoxStyle.Exclamation, "Error Message")
                End If
                For i = 0 To UBound(strEac3toSplit)
                    ii = 0
                    ' Same cleanup as in ExecuteFreeDTS: up to 11 delete attempts per listed file
                    ' with 500 ms pauses.
                    While Not (DeleteFile(strEac3toSplit(i)) Or ii >= 10)
                        ii = ii + 1
                        'If we find that deletion failed, sleep for 1/2 second
                        'We need a lot of time to delete the file and its shadow, whereas there can be up to 10 attempts
                        AudioMuxer.DebugPrint("Surcode --> " & strEac3toSplit(i) & " blocked. Deleting file attempt " & Trim(ii))
                        Thread.Sleep(500)
                    End While
                Next
            End If
        End If
        ExecuteSurcodeDTS = bolExitSC
    End Function
    ''' <summary>
    ''' Acts only when this program started the encoder window, as recorded in glbAMStartedDTSHD. It
    ''' finds the window by its title, asks the user, and kills the owning process on Yes. Any
    ''' failure while killing is ignored.
    ''' </summary>
    Public Sub StopDTSHDEncoder()
        Dim pA As Process
        Dim pID As Integer
        Dim hwnd As IntPtr = New IntPtr(0)

        'Force program termination after exit (DTSHD Application)
        If AudioMuxer.glbAMStartedDTSHD Then
            hwnd = AudioMuxer.FindWindow(vbNullString, "DTS-HD Master Audio Suite Encoder")
            If hwnd <> 0 Then
                If MsgBox("Do you want to terminate the DTS-HD Master Audio Suite Encoder?" & vbCrLf & vbCrLf & "Press Yes to terminate the DTS-HD Encoder or No to keep it running.", MsgBoxStyle.YesNo, "Information") = MsgBoxResult.Yes Then
                    Try
                        AudioMuxer.GetWindowThreadProcessId(hwnd, pID)
                        pA = Process.GetProcessById(pID)
                        pA.Kill()
                    Catch ex As Exception

                    End Try
                End If
            End If
            ' The flag is cleared whether or not the window was found or the user chose to keep it
            ' running.
            AudioMuxer.glbAMStartedDTSHD = False
        End If
    End Sub
    ''' <summary>
    ''' Two-stage conversion. ProgressMonoWavRename receives "input | log" and returns a new file
    ''' list in glbReturnString, which becomes the argument for ProgressDTSMA. On success the output
    ''' name is read from glbNameOfDTSHDFile into the ByRef strOutputfile. A cancel at either stage
    ''' returns False.
    ''' </summary>
    Public Function ExecuteDTSHD(ByVal strInputFile As String, ByRef strOutputfile As String) As Boolean
        Dim i As Integer
        Dim ii As Integer
        Dim strEac3toLog As String = ""
        Dim strEac3toSplit() As String
        Dim bolRetVal As Boolean

        'Init return value
        bolRetVal = False

        ParseEac3toLog(strEac3toLog)

        If strEac3toLog <> "" Then
            Dim myPFMWR As New ProgressMonoWavRename
            AudioMuxer.glbDisplayText = ""
            AudioMuxer.glbArgumentString = strInputFile & " | " & strEac3toLog
            ' Cleared so a list left by an earlier dialog cannot be passed on if the rename dialog
            ' sets nothing.
            AudioMuxer.glbReturnString = ""
            myPFMWR.Text = "Updating Mono-Wav Files..."
            myPFMWR.Owner = Me
            myPFMWR.ShowDialog()
            myPFMWR.Dispose()

            If Not AudioMuxer.glbCancel Then
                Dim myPrDTSMA As New ProgressDTSMA
                ' Reset so strOutputfile only receives a name set during this run.
                AudioMuxer.glbNameOfDTSHDFile = ""
                AudioMuxer.glbArgumentString = AudioMuxer.glbReturnString
                AudioMuxer.glbDisplayText = ""
                myPrDTSMA.Text = "Conversion In Progress..."
                myPrDTSMA.Owner = Me
                myPrDTSMA.ShowDialog()
                myPrDTSMA.Dispose()

                If Not AudioMuxer.glbCancel Then
                    strOutputfile = AudioMuxer.glbNameOfDTSHDFile
                    bolRetVal = True
                End If


                'try to delete the remaining tmp-files
                strEac3toSplit = Split(AudioMuxer.glbReturnString, vbCrLf)

                For i = 0 To UBound(strEac3toSplit)
                    If Trim(strEac3toSplit(i)) <> "" Then
                        ii = 0
                        While Not (DeleteFile(strEac3toSplit(i)) Or ii >= 10)
                            ii = ii + 1
                            'If we find that deletion failed, sleep for 1/2 second
                            'We need a lot of time to delete the file and its shadow, whereas there can be up to 10 attempts
                            AudioMuxer.DebugPrint("DTSMA --> " & strEac3toSplit(i) & " blocked. Deleting file attempt " & Trim(ii))
                            Thread.Sleep(500)
                        End While
                    End If
                Next

            End If

        End If
        ExecuteDTSHD = bolRetVal
    End Function
#End Region

    ''' <summary>
    ''' Saves the encoder's current option values into SurcodeReg so ResetRegSurcode can restore
    ''' them. Fixed slot layout: 0 output location, 3 and 4 LFE settings, 8–14 WAVEFILE1–7, 15 wave
    ''' location. Slots 1, 2 and 5–7 are read only with glbDTSEncoder, blanked with glbDTSCDEncoder,
    ''' and left unchanged when neither is set. The caller's array needs at least 16 entries.
    ''' </summary>
    Public Function ReadRegSurcode(ByRef SurcodeReg() As String) As Boolean
        Dim newRegKey As Microsoft.Win32.RegistryKey = _
        Registry.CurrentUser.OpenSubKey("Software\Minnetonka Audio Software\" & AudioMuxer.glbDTSEncoderOptions & "\OPTIONS", True)
        Dim bolRetVal As Boolean

        bolRetVal = False

        If Not newRegKey Is Nothing Then
            Try
                SurcodeReg(0) = CType(newRegKey.GetValue("AC3FILELOCATION", ""), String)
                ' Numeric values are kept as trimmed strings, and the second argument is used when
                ' the value is missing.
                SurcodeReg(3) = newRegKey.GetValue("LFE CHANNEL ON", "1").ToString.Trim
                SurcodeReg(4) = newRegKey.GetValue("LFE FILTER", "1").ToString.Trim
                SurcodeReg(8) = CType(newRegKey.GetValue("WAVEFILE1", ""), String)
                SurcodeReg(9) = CType(newRegKey.GetValue("WAVEFILE2", ""), String)
                SurcodeReg(10) = CType(newRegKey.GetValue("WAVEFILE3", ""), String)
                SurcodeReg(11) = CType(newRegKey.GetValue("WAVEFILE4", ""), String)
                SurcodeReg(12) = CType(newRegKey.GetValue("WAVEFILE5", ""), String)
                SurcodeReg(13) = CType(newRegKey.GetValue("WAVEFILE6", ""), String)
                SurcodeReg(14) = CType(newRegKey.GetValue("WAVEFILE7", ""), String)
                SurcodeReg(15) = CType(newRegKey.GetValue("WAVEFILELOCATION", ""), String)
                If AudioMuxer.glbDTSEncoder Then
                    SurcodeReg(1) = newRegKey.GetValue("BITLENGTH", "16").ToString.Trim
                    SurcodeReg(2) = newRegKey.GetValue("DTS BITRATE INDEX", "1").ToString.Trim
                    SurcodeReg(5) = newRegKey.GetValue("PAD ZEROS", "1").ToString.Trim
                    SurcodeReg(6) = newRegKey.GetValue("SAMPLING RATE", "0").ToString.Trim
                    SurcodeReg(7) = newRegKey.GetValue("SURROUND DOWNMIX", "0").ToString.Trim
                ElseIf AudioMuxer.glbDTSCDEncoder Then
                    SurcodeReg(1) = ""
                    SurcodeReg(2) = ""
                    SurcodeReg(5) = ""
                    SurcodeReg(6) = ""
                    SurcodeReg(7) = ""

                End If
                ' A read that throws skips this Close and the True result, so the caller treats
                ' the options as unavailable.
                newRegKey.Close()
                bolRetVal = True
            Catch ex As Exception
            End Try
        End If
        Return bolRetVal
    End Function
    ''' <summary>
    ''' Writes back the values saved by ReadRegSurcode using the same slot layout. Numeric slots go
    ''' through Val, so an empty string is written as 0.
    ''' </summary>
    Public Function ResetRegSurcode(ByVal SurcodeReg() As String) As Boolean
        Dim newRegKey As Microsoft.Win32.RegistryKey = _
        Registry.CurrentUser.OpenSubKey("Software\Minnetonka Audio Software\" & AudioMuxer.glbDTSEncoderOptions & "\OPTIONS", True)
        Dim bolRetVal As Boolean

        bolRetVal = False

        If Not newRegKey Is Nothing Then
            Try
                newRegKey.SetValue("AC3FILELOCATION", SurcodeReg(0), RegistryValueKind.String)
                newRegKey.SetValue("LFE CHANNEL ON", Val(SurcodeReg(3)), RegistryValueKind.DWord)
                newRegKey.SetValue("LFE FILTER", Val(SurcodeReg(4)), RegistryValueKind.DWord)
                newRegKey.SetValue("WAVEFILE1", SurcodeReg(8), RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILE2", SurcodeReg(9), RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILE3", SurcodeReg(10), RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILE4", SurcodeReg(11), RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILE5", SurcodeReg(12), RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILE6", SurcodeReg(13), RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILE7", SurcodeReg(14), RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILELOCATION", SurcodeReg(15), RegistryValueKind.String)
                ' Only the glbDTSEncoder variant writes slots 1, 2 and 5–7, matching the slots
                ' that ReadRegSurcode filled in that case.
                If AudioMuxer.glbDTSEncoder Then
                    newRegKey.SetValue("BITLENGTH", Val(SurcodeReg(1)), RegistryValueKind.DWord)
                    newRegKey.SetValue("DTS BITRATE INDEX", Val(SurcodeReg(2)), RegistryValueKind.DWord)
                    newRegKey.SetValue("PAD ZEROS", Val(SurcodeReg(5)), RegistryValueKind.DWord)
                    newRegKey.SetValue("SAMPLING RATE", Val(SurcodeReg(6)), RegistryValueKind.DWord)
                    newRegKey.SetValue("SURROUND DOWNMIX", Val(SurcodeReg(7)), RegistryValueKind.DWord)
                End If
                newRegKey.Close()
                bolRetVal = True
            Catch ex As Exception
            End Try
        End If
        Return bolRetVal
    End Function

    ''' <summary>
    ''' Writes one encoding job into the encoder's registry options: the output path and folder,
    ''' then the six channel files in this order: WAVEFILE1 L, 2 R, 3 slot 4, 4 slot 5, 5 C, 6 LFE.
    ''' Returns False if the key is missing or any write throws.
    ''' </summary>
    Public Function InitRegSurcode(ByVal strOutputType As String, ByVal strDataRate As String, ByVal strOutputFile As String, ByVal strInputFiles() As String) As Boolean
        Dim newRegKey As Microsoft.Win32.RegistryKey = _
                Registry.CurrentUser.OpenSubKey("Software\Minnetonka Audio Software\" & AudioMuxer.glbDTSEncoderOptions & "\OPTIONS", True)
        Dim bolRetVal As Boolean

        bolRetVal = False

        If Not newRegKey Is Nothing Then
            Try
                ' A trailing backslash is added to the output directory for this location value.
                newRegKey.SetValue("AC3FILELOCATION", AudioMuxer.ReturnDirectoryName(strOutputFile) & "\", RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILE7", strOutputFile, RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILELOCATION", "", RegistryValueKind.String)
                newRegKey.SetValue("LFE CHANNEL ON", 1, RegistryValueKind.DWord)
                newRegKey.SetValue("LFE FILTER", 1, RegistryValueKind.DWord)
                newRegKey.SetValue("WAVEFILE1", strInputFiles(0), RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILE2", strInputFiles(1), RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILE3", strInputFiles(4), RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILE4", strInputFiles(5), RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILE5", strInputFiles(2), RegistryValueKind.String)
                newRegKey.SetValue("WAVEFILE6", strInputFiles(3), RegistryValueKind.String)
                If AudioMuxer.glbDTSEncoder Then
                    newRegKey.SetValue("BITLENGTH", 16, RegistryValueKind.DWord)
                    ' For .dts.wav the bitrate index is 0 and the sampling rate 1. For .dts the
                    ' sampling rate is 0 and the bitrate index is 1 when strDataRate is "1536",
                    ' for example, and 2 for any other rate such as "768". Any other output type
                    ' leaves both as they were.
                    If strOutputType = ".dts.wav" Then
                        newRegKey.SetValue("DTS BITRATE INDEX", 0, RegistryValueKind.DWord)
                        newRegKey.SetValue("SAMPLING RATE", 1, RegistryValueKind.DWord)
                    ElseIf strOutputType = ".dts" Then
                        newRegKey.SetValue("SAMPLING RATE", 0, RegistryValueKind.DWord)
                        If strDataRate = "1536" Then
                            newRegKey.SetValue("DTS BITRATE INDEX", 1, RegistryValueKind.DWord)
                        Else
                            newRegKey.SetValue("DTS BITRATE INDEX", 2, RegistryValueKind.DWord)
                        End If
                    End If
                    newRegKey.SetValue("PAD ZEROS", 1, RegistryValueKind.DWord)
                    newRegKey.SetValue("SURROUND DOWNMIX", 0, RegistryValueKind.DWord)
                End If
                newRegKey.Close()
                bolRetVal = True
            Catch ex As Exception
            End Try
        End If
        Return bolRetVal
    End Function
End Class

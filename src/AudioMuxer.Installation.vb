' Checks that the helper tools and avisynth.dll are installed and removes files that earlier
' builds left behind. It also asks for the latest published release, detects the DTS encoders and
' decoder in the registry, and parses the formats reported by the encoder at glbQaacPath. Finally
' it keeps the output-format controls of the main form in step with the shared glb settings.
' Results travel through module-level glb variables rather than return values, so order matters.
' CheckDTS and the settings file must fill the encoder flags and tool paths before MKVExportInfo
' decides which export formats to offer. UpdateMainForm always calls MKVExportInfo before
' UpdateMKVExportForm for non-DVD outputs.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

Partial Public Class AudioMuxer
    Inherits Form

    ''' <summary>
    ''' Reports whether avisynth.dll is in the system folder or in its 32-bit counterpart. A missing
    ''' library makes CheckInstallation fail, and AudioMuxer_Load then closes the form.
    ''' </summary>
    Private Function AviSynthDLLFound() As Boolean

        'Used for AviSynth in > Windows XP

        Dim blnResult As Boolean = False

        Dim strSystemFolder As String

        ' The path is lower-cased so the Replace below matches "system32" however the folder name
        ' is capitalised.
        strSystemFolder = Environment.GetFolderPath(Environment.SpecialFolder.System).ToLower & "\avisynth.dll"

        ' Both locations are tested, e.g. c:\windows\system32\avisynth.dll and
        ' c:\windows\syswow64\avisynth.dll, and a hit in either counts as found.
        If File.Exists(strSystemFolder) Or File.Exists(strSystemFolder.Replace("system32", "syswow64")) Then
            blnResult = True
        End If

        AviSynthDLLFound = blnResult

    End Function

    ''' <summary>
    ''' Returns True only when every check passes. strResult collects one line per problem and is
    ''' shown by AudioMuxer_Load, which looks for the word AviSynth in it to decide whether to offer
    ''' the download link.
    ''' </summary>
    Private Function CheckInstallation(ByRef strResult As String) As Boolean

        'strResult starts as an empty string

        Dim blnResult As Boolean = True

        ' Cleared here so the ByRef argument never carries text from the caller into the report.
        strResult = ""

        ' The library check runs first, so its message heads the report.
        If Not AviSynthDLLFound() Then
            blnResult = False
            strResult &= "-<AviSynth.DLL> not found in System folder. Download AviSynth from link above and re-install it." & vbCrLf
        End If

        ' Every check receives the same report string and flag, so a missing file adds its own
        ' line and the flag stays False once any check has failed. Later checks still run, which
        ' gives a complete list rather than only the first problem.
        CheckFileInstallation("\Eac3to\eac3to.exe", strResult, blnResult)
        CheckFileInstallation("\Eac3to\oggdec.exe", strResult, blnResult)
        CheckFileInstallation("\Eac3to\spdifer.exe", strResult, blnResult)
        CheckFileInstallation("\Encoding\HCenc_023.exe", strResult, blnResult)
        CheckFileInstallation("\Encoding\x264.exe", strResult, blnResult)
        CheckFileInstallation("\Encoding\7z.dll", strResult, blnResult)
        CheckFileInstallation("\Encoding\7z.exe", strResult, blnResult)
        CheckFileInstallation("\Encoding\BlankVideo.rar", strResult, blnResult)
        CheckFileInstallation("\MediaInfo\MediaInfo.exe", strResult, blnResult)
        CheckFileInstallation("\Muxing\BatchMux.exe", strResult, blnResult)
        CheckFileInstallation("\Muxing\mkvmerge.exe", strResult, blnResult)
        CheckFileInstallation("\Muxing\mkvextract.exe", strResult, blnResult)
        CheckFileInstallation("\Muxing\MuxMan.exe", strResult, blnResult)
        CheckFileInstallation("\Muxing\MuxMan.Palette.txt", strResult, blnResult)
        CheckFileInstallation("\Muxing\tsMuxeR.exe", strResult, blnResult)
        CheckFileInstallation("\SoX\metaflac.exe", strResult, blnResult)
        CheckFileInstallation("\SoX\sox.exe", strResult, blnResult)

        ' The full report is logged only on failure.
        If Not blnResult Then DebugPrint("Info --> " & strResult)

        ' The return value is fixed before the cleanup, so the deletions below never change the
        ' outcome.
        CheckInstallation = blnResult

        'Delete unused files
        If My.Application.Info.Version >= New Version("0.9.4.8") Then
            ' Each batch is gated by comparing the running build's version with a fixed threshold
            ' as Version objects, so parts compare numerically. Any build at or above a threshold
            ' attempts these deletions on every start.
            DeleteFile(glbAppDataPath & "\Eac3to\avutil-49.dll")
            DeleteFile(glbAppDataPath & "\Eac3to\avutil-50.dll")
            DeleteFile(glbAppDataPath & "\Eac3to\avcodec.dll")
            DeleteFile(glbAppDataPath & "\Eac3to\legal stuff\ffmpeg\compiling\dca.patch")
            DeleteFile(glbAppDataPath & "\Eac3to\legal stuff\ffmpeg\compiling\mlp_parser.c")
            DeleteFile(glbAppDataPath & "\Eac3to\legal stuff\ffmpeg\compiling\mlp_parser.h")
            DeleteFile(glbAppDataPath & "\Eac3to\legal stuff\ffmpeg\compiling\mlpdec.c")
            DeleteFile(glbAppDataPath & "\Eac3to\legal stuff\ffmpeg\compiling\mlpdec.patch")
        End If

        If My.Application.Info.Version >= New Version("0.9.4.9") Then
            DeleteFile(glbAppDataPath & "\Eac3to\aften.exe")
            DeleteFile(glbAppDataPath & "\Muxing\libiconv-2.dll")
            DeleteFile(glbAppDataPath & "\Muxing\libintl-8.dll")
            DeleteFile(glbAppDataPath & "\Muxing\magic1.dll")
            DeleteFile(glbAppDataPath & "\Muxing\regex2.dll")
            DeleteFile(glbAppDataPath & "\Muxing\zlib1.dll")
            DeleteFile(glbAppDataPath & "\MediaInfo\CustomView.txt")
            DeleteFile(glbAppDataPath & "\MediaInfo\CustomView2.txt")
            DeleteFile(glbAppDataPath & "\SoX\cyggomp-1.dll")
            DeleteFile(glbAppDataPath & "\SoX\cygwin1.dll")
        End If

        If My.Application.Info.Version >= New Version("0.9.6.2") Then
            DeleteFile(glbAppDataPath & "\MediaInfo\MediaInfo.dll")
        End If

    End Function

    ''' <summary>
    ''' Starts the given file through the shell, so it is opened by its file association. It returns
    ''' at once, without waiting for the process or reading its exit code.
    ''' </summary>
    Private Sub UpdateInBackground(ByVal exe As String)

        Dim proProcess As New Process
        proProcess.StartInfo.FileName = exe
        proProcess.StartInfo.UseShellExecute = True
        proProcess.Start()

    End Sub

    ''' <summary>
    ''' Asks the ProgressCheckVersion dialog for the latest published version and compares it with
    ''' the running build. If the user agrees, it downloads the setup program through the
    ''' ProgressDownload dialog. Both dialogs exchange data with this method only through glb
    ''' variables. Any exception is caught and ignored, so a failed check never stops the caller.
    ''' </summary>
    Private Sub CheckNewVersion()

        Dim blnUpdate As Boolean = False

        Dim webClient As New System.Net.WebClient
        ' Accepts only four single-digit parts, such as 0.9.7.1. A reply with a two-digit part
        ' fails the match and is ignored.
        Dim strCompareString As String = "^[0-9]{1}.[0-9]{1}.[0-9]{1}.[0-9]{1}$"
        Dim arrSplit() As String
        Dim strForceInstall, strDisplayVersion, strVersionInfo As String

        Try

            ' Cleared before the check dialog opens; the download branch below later sets it to
            ' the installer name.
            glbDisplayText = ""
            With New ProgressCheckVersion
                .Owner = Me
                .ShowDialog()
                .Dispose()
            End With

            ' glbReturnString is read after the dialog has closed. When it is empty, nothing
            ' further happens.
            If glbReturnString <> "" Then

                arrSplit = Split(glbReturnString, " | ")
                strVersionInfo = arrSplit(0).Trim
                If Regex.IsMatch(strVersionInfo, strCompareString) Then

                    strForceInstall = ""
                    ' Only exactly two parts count as forced; a reply with three or more parts
                    ' does not.
                    If UBound(arrSplit) = 1 Then strForceInstall = "forced"

                    strDisplayVersion = strVersionInfo

                    If strForceInstall <> "" And strVersionInfo <= My.Application.Info.Version.ToString Then
                        strDisplayVersion = strVersionInfo & " (Forced Install)"
                    End If

                    ' A forced release is offered even when it is older or equal; otherwise only a
                    ' newer release is offered.
                    If strVersionInfo > My.Application.Info.Version.ToString Or strForceInstall = "forced" Then
                        If MsgBox("Do you want to download and install the new AudioMuxer version " & strDisplayVersion & "?" & vbCrLf & vbCrLf & "[Please note that the .Net Framework v4 (Client Profile) is a prerequisite]", vbYesNo) = MsgBoxResult.Yes Then

                            glbNameOfOutputFile = "AudioMuxer_" & strVersionInfo & "_Setup.exe"
                            glbArgumentString = My.Computer.FileSystem.SpecialDirectories.Temp.ToString & "\" & glbNameOfOutputFile
                            glbDisplayText = glbNameOfOutputFile

                            With New ProgressDownload
                                .Owner = Me
                                .ShowDialog()
                                .Dispose()
                            End With

                        End If
                    End If

                End If

            End If


        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Rebuilds the export-format list from scratch, so repeated calls never duplicate entries,
    ''' then re-selects the saved format. The two optional entries appear only when a matching
    ''' encoder was detected by CheckDTS or its path was set in the settings.
    ''' </summary>
    Private Sub MKVExportInfo()

        CheckBoxMKVExport.Checked = glbMKVExport

        ComboBoxMKVExport.Items.Clear()
        ComboBoxMKVExport.Items.Add("AVCHD")
        ComboBoxMKVExport.Items.Add("Blu-ray")
        ComboBoxMKVExport.Items.Add("FLAC")
        ComboBoxMKVExport.Items.Add("Wav")
        ComboBoxMKVExport.Items.Add("CDWav")
        ' Any of the three DTS encoder flags, or a non-empty glbFreeDTSPath, is enough to offer
        ' DTSWav.
        If glbDTSEncoder Or glbDTSCDEncoder Or glbDTSHDEncoder Or glbFreeDTSPath <> "" Then
            ComboBoxMKVExport.Items.Add("DTSWav")
        End If
        ' AAC/ALAC needs both the encoder path and the decoder path to be set.
        If glbQaacPath <> "" And glbNeroDecoderPath <> "" Then
            ComboBoxMKVExport.Items.Add("AAC/ALAC")
        End If

        ' Assigning SelectedIndex raises ComboBoxMKVExport_SelectedIndexChanged, which copies the
        ' item into glbMKVExportFormat only if it differs.
        ComboBoxMKVExport.SelectedIndex = ComboBoxMKVExport.Items.IndexOf(glbMKVExportFormat)
        ' A saved format that is no longer offered gives index -1, e.g. DTSWav once no DTS encoder
        ' is detected. The setting then changes to AVCHD, which is always in the list, and that
        ' item is selected.
        If ComboBoxMKVExport.SelectedIndex < 0 Then
            glbMKVExportFormat = "AVCHD"
            ComboBoxMKVExport.SelectedIndex = ComboBoxMKVExport.Items.IndexOf(glbMKVExportFormat)
        End If


    End Sub

    ''' <summary>
    ''' Shows only the options that apply to the chosen export format. AVCHD and Blu-ray get the
    ''' ISO, 4 GB and short-name boxes; every other format gets the re-tag box. CDWav and DTSWav add
    ''' the write-CD box, and AAC/ALAC adds the type and quality controls. It only toggles
    ''' visibility: checked states and glb values are left as they are.
    ''' </summary>
    Private Sub UpdateMKVExportForm(ByVal strMKVExportFormat As String)

        If strMKVExportFormat = "AVCHD" Or strMKVExportFormat = "Blu-ray" Then
            ' The ISO option stays hidden, even for disc formats, while glbImgBurnPath is empty.
            If glbImgBurnPath = "" Then
                CheckBoxMKVIso.Visible = False
            Else
                CheckBoxMKVIso.Visible = True
            End If
            CheckBoxMKV4GB.Visible = True
            CheckBoxMKVShortNames.Visible = True
            CheckBoxMKVWriteCD.Visible = False
            CheckBoxMKVReTag.Visible = False
            ComboBoxQaacType.Visible = False
            ComboBoxQaacQuality.Visible = False
            LabelQaacQuality.Visible = False
        Else
            CheckBoxMKVIso.Visible = False
            CheckBoxMKV4GB.Visible = False
            CheckBoxMKVShortNames.Visible = False
            CheckBoxMKVReTag.Visible = True
            If strMKVExportFormat = "CDWav" Or strMKVExportFormat = "DTSWav" Then
                CheckBoxMKVWriteCD.Visible = True
            Else
                CheckBoxMKVWriteCD.Visible = False
            End If
            If strMKVExportFormat = "AAC/ALAC" Then
                ComboBoxQaacType.Visible = True
                ComboBoxQaacQuality.Visible = True
                LabelQaacQuality.Visible = True
            Else
                ComboBoxQaacType.Visible = False
                ComboBoxQaacQuality.Visible = False
                LabelQaacQuality.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Pushes the glb settings into the main form's controls and switches between the DVD layout
    ''' and the layout for every other output. xPreviousValue is the output that was in force before
    ''' the change; when it equals the current one, no video choice is carried across. Selecting
    ''' list items here raises the combo boxes' change handlers, which write any differing selection
    ''' back into the glb variables.
    ''' </summary>
    Public Sub UpdateMainForm(ByVal xPreviousValue As String)

        CheckBoxBlur.Checked = glbBlur
        TrackBarBlur.Value = glbBlurValue
        TextBoxBlur.Text = glbBlurValue.ToString.Trim

        ' At load this re-selects the value already in glbDefaultOutput.
        ' ComboBoxOutputFormat_SelectedIndexChanged therefore sees no difference and does not
        ' re-enter this method.
        ComboBoxOutputFormat.SelectedIndex = ComboBoxOutputFormat.Items.IndexOf(glbDefaultOutput)

        Dim intIndex As Integer

        If glbDefaultOutput = "DVD" Then

            ' Coming from another output, the video choice made there is carried into the DVD list
            ' when that list contains it, and ComboBoxVideoDVD_SelectedIndexChanged then stores it
            ' as glbVideoDVD. Otherwise the stored DVD choice is restored.
            If xPreviousValue <> "DVD" Then
                intIndex = ComboBoxVideoDVD.Items.IndexOf(glbVideoOther)
                If intIndex = -1 Then
                    ComboBoxVideoDVD.SelectedIndex = ComboBoxVideoDVD.Items.IndexOf(glbVideoDVD)
                Else
                    ComboBoxVideoDVD.SelectedIndex = ComboBoxVideoDVD.Items.IndexOf(glbVideoOther)
                End If
            Else
                ComboBoxVideoDVD.SelectedIndex = ComboBoxVideoDVD.Items.IndexOf(glbVideoDVD)
            End If

            CheckBoxBlankVideo.Checked = glbBlankVideo
            CheckBoxSplitFiles.Checked = glbSplitFiles
            ' IndexOf returns -1 for a value that is not in the list, which leaves the box with no
            ' selection.
            ComboBoxSplitFilesMethod.SelectedIndex = ComboBoxSplitFilesMethod.Items.IndexOf(glbSplitFilesMethod)
            CheckBoxCreateThumbNail.Checked = glbThumbnails
            CheckBoxReEncode.Checked = glbEncode
            CheckBoxDVDIso.Checked = glbDVDExportIso

            ComboBoxVideoDVD.Visible = True
            CheckBoxReEncode.Visible = True
            ' The DVD ISO option depends on glbImgBurnPath, like the MKV ISO option in
            ' UpdateMKVExportForm.
            If glbImgBurnPath = "" Then
                CheckBoxDVDIso.Visible = False
            Else
                CheckBoxDVDIso.Visible = True
            End If
            ' Every MKV export control is hidden in the DVD layout, including the quality controls
            ' that UpdateMKVExportForm may have shown.
            ComboBoxVideoOther.Visible = False
            CheckBoxBlankVideo.Visible = True
            CheckBoxSplitFiles.Visible = True
            CheckBoxCreateThumbNail.Visible = True
            CheckBoxMKVExport.Visible = False
            CheckBoxMKVIso.Visible = False
            CheckBoxMKV4GB.Visible = False
            CheckBoxMKVShortNames.Visible = False
            CheckBoxMKVWriteCD.Visible = False
            CheckBoxMKVReTag.Visible = False
            ComboBoxMKVExport.Visible = False
            ComboBoxQaacType.Visible = False
            ComboBoxQaacQuality.Visible = False
            LabelQaacQuality.Visible = False


        Else

            ' Mirror of the DVD case: leaving DVD carries glbVideoDVD into this list if present,
            ' and ComboBoxVideoOther_SelectedIndexChanged then records it in glbVideoOther.
            If xPreviousValue = "DVD" Then
                intIndex = ComboBoxVideoOther.Items.IndexOf(glbVideoDVD)
                If intIndex = -1 Then
                    ComboBoxVideoOther.SelectedIndex = ComboBoxVideoOther.Items.IndexOf(glbVideoOther)
                Else
                    ComboBoxVideoOther.SelectedIndex = ComboBoxVideoOther.Items.IndexOf(glbVideoDVD)
                End If
            Else
                ComboBoxVideoOther.SelectedIndex = ComboBoxVideoOther.Items.IndexOf(glbVideoOther)
            End If

            CheckBoxBlankVideo.Checked = glbBlankVideo
            CheckBoxSplitFiles.Checked = glbSplitFiles
            ComboBoxSplitFilesMethod.SelectedIndex = ComboBoxSplitFilesMethod.Items.IndexOf(glbSplitFilesMethod)
            CheckBoxCreateThumbNail.Checked = glbThumbnails
            ' Checked states are set here, before MKVExportInfo and UpdateMKVExportForm run, so
            ' those two only rebuild the list and decide visibility.
            CheckBoxMKVIso.Checked = glbMKVExportIso
            CheckBoxMKV4GB.Checked = glbMKVExport4Gb
            CheckBoxMKVShortNames.Checked = glbMKVExportShortNames
            CheckBoxMKVWriteCD.Checked = glbMKVExportWriteCD
            CheckBoxMKVReTag.Checked = glbMKVExportReTag
            ComboBoxQaacType.SelectedIndex = ComboBoxQaacType.Items.IndexOf(glbQaacType)
            ComboBoxQaacQuality.SelectedIndex = ComboBoxQaacQuality.Items.IndexOf(glbQaacQuality)

            ComboBoxVideoOther.Visible = True
            CheckBoxBlankVideo.Visible = True
            CheckBoxSplitFiles.Visible = True
            CheckBoxCreateThumbNail.Visible = True
            ComboBoxVideoDVD.Visible = False
            CheckBoxReEncode.Visible = False
            CheckBoxDVDIso.Visible = False
            CheckBoxMKVExport.Visible = True
            ComboBoxMKVExport.Visible = True
            ' MKVExportInfo must run first because it can replace an unavailable
            ' glbMKVExportFormat with AVCHD. UpdateMKVExportForm then lays out the controls for
            ' the corrected value.
            MKVExportInfo()
            UpdateMKVExportForm(glbMKVExportFormat)

        End If

    End Sub

    ''' <summary>
    ''' Follows two levels of registry entries under HKEY_CLASSES_ROOT, below the prefix in strPath
    ''' ("Wow6432Node\" or ""), to find the decoder DLL. Step one finds the Instance subkey of the
    ''' fixed CLSID whose FriendlyName is "DirectShow Filters" and takes its name as a CLSID. Step
    ''' two finds the subkey with the decoder's FriendlyName under that CLSID's Instance key. Its
    ''' InprocServer32 default value is the DLL path. Returns True and sets RegKeyDTSHDBinary only
    ''' when every step succeeds.
    ''' </summary>
    Public Function CheckDTSHDDecoder(ByVal strPath As String, ByRef RegKeyDTSHDBinary As String) As Boolean

        Dim RegKey1, RegKey2, strCheck, strName As String
        Dim rk As Microsoft.Win32.RegistryKey
        RegKey1 = ""
        RegKey2 = ""
        RegKeyDTSHDBinary = ""
        CheckDTSHDDecoder = False

        'When Tracktor installed, for WOW6432Node you always need to run install two times.
        'For some reason this only happens on 64 bit systems?

        strCheck = strPath & "CLSID\{DA4E3DA0-D07D-11d0-BD50-00A0C911CE86}"
        ' An empty value name reads the key's default value. Nothing means the key is absent under
        ' this prefix, and the method returns False.
        strName = Registry.GetValue("HKEY_CLASSES_ROOT\" & strCheck, "", Nothing)
        If strName IsNot Nothing Then

            'Normal DTSHD decoder found
            rk = Registry.ClassesRoot.OpenSubKey(strCheck & "\Instance", False)
            ' The subkey names are themselves CLSIDs. The first one whose FriendlyName matches
            ' wins, and the search stops there.
            For Each sbk As String In rk.GetSubKeyNames()
                strName = sbk
                Using sk As RegistryKey = rk.OpenSubKey(strName)
                    strCheck = sk.GetValue("FriendlyName", Nothing)
                End Using
                If strCheck IsNot Nothing Then
                    If strCheck = "DirectShow Filters" Then
                        RegKey1 = strName
                        Exit For
                    End If
                End If
            Next
            rk.Close()

            ' Without a match in step one there is nothing to follow, so the result stays False
            ' and the binary path stays empty.
            If RegKey1 <> "" Then
                'Main decoder found, now look for real DTSHD binary
                strCheck = strPath & "CLSID\" & RegKey1
                strName = Registry.GetValue("HKEY_CLASSES_ROOT\" & strCheck, "", Nothing)
                If strName IsNot Nothing Then
                    rk = Registry.ClassesRoot.OpenSubKey(strCheck & "\Instance", False)
                    For Each sbk As String In rk.GetSubKeyNames()
                        strName = sbk
                        Using sk As RegistryKey = rk.OpenSubKey(strName)
                            strCheck = sk.GetValue("FriendlyName", Nothing)
                        End Using
                        If strCheck IsNot Nothing Then
                            If strCheck = "ArcSoft Audio Decoder HD" Then
                                RegKey2 = strName
                                Exit For
                            End If
                        End If
                    Next
                    rk.Close()

                    If RegKey2 <> "" Then
                        ' The default value of InprocServer32 holds the full DLL path, which
                        ' CheckDTS reduces to its folder.
                        strCheck = strPath & "CLSID\" & RegKey2 & "\InprocServer32"
                        strName = Registry.GetValue("HKEY_CLASSES_ROOT\" & strCheck, "", Nothing)
                        If strName IsNot Nothing Then
                            RegKeyDTSHDBinary = strName
                            CheckDTSHDDecoder = True
                        End If
                    End If

                End If
            End If

        End If

    End Function


    ''' <summary>
    ''' Fills the glb flags, paths and versions for three kinds of DTS tools. The HD encoder comes
    ''' from its uninstall entry, the HD decoder from its filter registration, and the older
    ''' encoders from their vendor keys. Each lookup tries both the 32-bit registry view and the
    ''' native one. AudioMuxer_Load calls this before the debug log and UpdateMainForm read the
    ''' flags.
    ''' </summary>
    Public Sub CheckDTS()

        Dim RegKeyDTSHDBinary, RegKey, RegLocation As String
        Dim blnFoundDTSHD As Boolean
        RegKeyDTSHDBinary = ""
        blnFoundDTSHD = False

        'Retrieve DTS HD Encoder install path from Registry
        RegKey = "HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\{DB16AC17-3AF9-4ADB-B8E2-596FDA2FCBA6}"
        ' Registry.GetValue returns Nothing when the key or value is missing, and that triggers
        ' the retry in the native view.
        RegLocation = Registry.GetValue(RegKey, "WindowsInstaller", Nothing)

        If RegLocation Is Nothing Then
            RegKey = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{DB16AC17-3AF9-4ADB-B8E2-596FDA2FCBA6}"
            RegLocation = Registry.GetValue(RegKey, "WindowsInstaller", Nothing)
        End If

        If RegLocation IsNot Nothing Then
            ' Only an entry whose WindowsInstaller value is 1 is used, and its InstallLocation is
            ' then read as the folder.
            If Val(RegLocation) = 1 Then
                glbDTSHDEncoderVersion = Registry.GetValue(RegKey, "DisplayVersion", Nothing)
                glbDTSHDEncoderPath = Registry.GetValue(RegKey, "InstallLocation", Nothing)
                If glbDTSHDEncoderPath IsNot Nothing Then
                    ' InstallLocation is joined to the file name without a separator, so it is
                    ' expected to end with a backslash. The fixed fallback paths below are stored
                    ' with one for the same reason.
                    If File.Exists(glbDTSHDEncoderPath & "dtshd.exe") Then
                        glbDTSHDEncoder = True
                    Else
                        'Check default path, else give up
                        If File.Exists("C:\Program Files (x86)\DTS\MAS-SAS\dtshd.exe") Then
                            glbDTSHDEncoderPath = "C:\Program Files (x86)\DTS\MAS-SAS\"
                            glbDTSHDEncoder = True
                        ElseIf File.Exists("C:\Program Files\DTS\MAS-SAS\dtshd.exe") Then
                            glbDTSHDEncoderPath = "C:\Program Files\DTS\MAS-SAS\"
                            glbDTSHDEncoder = True
                        End If
                    End If
                End If
            End If
        End If

        'Check DTS Decoder (DTSHD/DTSHDMA)
        glbDTSDecoder = False
        ' The 32-bit view is tried first, and the native location only when that finds nothing. A
        ' failed call leaves RegKeyDTSHDBinary empty.
        blnFoundDTSHD = CheckDTSHDDecoder("Wow6432Node\", RegKeyDTSHDBinary)
        If Not blnFoundDTSHD Then
            'If not found in Wow6432Node, check other location, can be different between Win XP and Win 7
            blnFoundDTSHD = CheckDTSHDDecoder("", RegKeyDTSHDBinary)
        End If

        If blnFoundDTSHD Then
            ' The decoder counts only if both companion DLLs sit in the same folder as the
            ' registered binary.
            RegKey = ReturnDirectoryName(RegKeyDTSHDBinary)
            If File.Exists(RegKey & "\dtsdecoderdll.dll") And File.Exists(RegKey & "\checkactivate.dll") Then
                glbDTSDecoder = True
                Dim myFileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(RegKey & "\dtsdecoderdll.dll")
                glbDTSDecoderVersion = myFileVersionInfo.FileVersion.Replace(", ", ".")
            End If
        End If

        'Check DTS Encoder (DTS-ES/DTS 96/24)
        glbDTSEncoder = False
        ' Both encoder flags and the path are reset, so a failed search leaves them False and
        ' empty.
        glbDTSCDEncoder = False
        glbDTSEncoderPath = ""
        RegKey = "HKEY_LOCAL_MACHINE\SOFTWARE\Minnetonka Audio Software\SurCode DVD-DTS"
        RegLocation = Registry.GetValue(RegKey, "Home", Nothing)

        If RegLocation Is Nothing Then
            RegKey = "HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Minnetonka Audio Software\SurCode DVD-DTS"
            RegLocation = Registry.GetValue(RegKey, "Home", Nothing)
        End If

        ' Three product keys are tried in order, each in both views. Once a key is found, later
        ' products are not tried, even if that product's executable is missing.
        If RegLocation IsNot Nothing Then
            If File.Exists(RegLocation & "\surcodedvd.exe") Then
                glbDTSEncoder = True
                glbDTSEncoderPath = RegLocation & "\surcodedvd.exe"
                ' glbDTSEncoderOptions records which product was found, and WriteGeneralDebugInfo
                ' echoes it.
                glbDTSEncoderOptions = "SurCode DVD-DTS"
                Dim myFileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(RegLocation & "\surcodedvd.exe")
                glbDTSEncoderVersion = myFileVersionInfo.FileVersion
            End If
        Else

            'Also happens in triplicate for 64bit systems.....
            RegKey = "HKEY_LOCAL_MACHINE\SOFTWARE\Minnetonka Audio Software\SurCode DVD DTS"
            RegLocation = Registry.GetValue(RegKey, "Home", Nothing)

            If RegLocation Is Nothing Then
                RegKey = "HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Minnetonka Audio Software\SurCode DVD DTS"
                RegLocation = Registry.GetValue(RegKey, "Home", Nothing)
            End If

            If RegLocation IsNot Nothing Then
                If File.Exists(RegLocation & "\surcodedvd.exe") Then
                    glbDTSEncoder = True
                    glbDTSEncoderPath = RegLocation & "\surcodedvd.exe"
                    glbDTSEncoderOptions = "Surcode DTS"
                    Dim myFileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(RegLocation & "\surcodedvd.exe")
                    glbDTSEncoderVersion = myFileVersionInfo.FileVersion
                End If
            Else
                RegKey = "HKEY_LOCAL_MACHINE\SOFTWARE\Minnetonka Audio Software\SurCode CD Pro DTS"
                RegLocation = Registry.GetValue(RegKey, "Home", Nothing)
                If RegLocation Is Nothing Then
                    RegKey = "HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Minnetonka Audio Software\SurCode CD Pro DTS"
                    RegLocation = Registry.GetValue(RegKey, "Home", Nothing)
                End If
                If RegLocation IsNot Nothing Then
                    ' This product sets glbDTSCDEncoder rather than glbDTSEncoder, and its version
                    ' goes to glbDTSCDEncoderVersion.
                    If File.Exists(RegLocation & "\surcodedts.exe") Then
                        glbDTSCDEncoder = True
                        glbDTSEncoderPath = RegLocation & "\surcodedts.exe"
                        glbDTSEncoderOptions = "SurCode CD Pro DTS"
                        Dim myFileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(RegLocation & "\surcodedts.exe")
                        glbDTSCDEncoderVersion = myFileVersionInfo.FileVersion
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the DTQaac table of sample rates, channel layouts and bitrates by running the encoder
    ''' at glbQaacPath with --formats and parsing its output. Nothing happens when the path is
    ''' unset, the file is missing or the table already has rows.
    ''' </summary>
    Public Shared Sub ReadQaacFormats()

        If glbQaacPath <> "" AndAlso File.Exists(glbQaacPath) AndAlso DTQaac.Rows.Count <= 0 Then

            'Example = Qaac --formats > formats.tmp.log

            'Sample rate, channel format, coding type:    -- [[lowest bitrate,] lower bitrate,] medium bitrate[, higher bitrate[, highest bitrate]]
            '16000Hz, Mono, AAC-LC                    -- 16, 24, 32
            '24000Hz, Mono, HE-AAC                    -- 24, 32, 40
            '32000Hz, Stereo, AAC-LC                  -- 64, 80, 128, 192, 320
            '44100Hz, Stereo, AAC-LC                  -- 64, 96, 128, 192, 320
            '48000Hz, Stereo, AAC-LC                  -- 64, 96, 128, 192, 320

            Dim bnlResult, blnAdd As Boolean
            Dim row As DataRow
            Dim intRow, intSubRow, intBitRates, intCount, intOffset As Integer
            Dim arrSplit1, arrSplit2, arrSplit3 As String()
            Dim strCurrentPath, strResult As String

            ' The working directory moves to the encoder's folder because the command calls the
            ' encoder by bare name and the log is read back by relative path. The previous
            ' directory is saved so it can be restored at the end.
            Dim strPath As String = ReturnDirectoryName(glbQaacPath)
            strCurrentPath = Environment.CurrentDirectory

            bnlResult = ChangeDirectory(strPath)
            ' If the folder cannot be entered, the method stops before anything runs.
            If Not bnlResult Then Exit Sub

            ' A stale log from an earlier run is removed so it cannot be mistaken for fresh
            ' output.
            DeleteFile(strPath & "\formats.tmp.log")

            Dim strCommand As String
            strCommand = "cmd.exe /c Qaac --formats > formats.tmp.log"
            strResult = ""
            ' The True argument makes Shell wait for cmd.exe to exit, so the redirected output is
            ' complete before it is read.
            Shell(strCommand, AppWinStyle.Hide, True)

            If File.Exists(strPath & "\formats.tmp.log") Then

                Try
                    ' A read failure is treated like empty output, and then no columns or rows are
                    ' added.
                    strResult = My.Computer.FileSystem.ReadAllText("formats.tmp.log", glbUTF8Encoding)
                    DeleteFile(strPath & "\formats.tmp.log")
                Catch ex As Exception
                    strResult = ""
                End Try

                If strResult <> "" Then

                    ' Column order matters because the parser below fills each row by index 0 to
                    ' 7.
                    DTQaac.Columns.Add("SampleRate", GetType(Integer))
                    DTQaac.Columns.Add("ChannelFormat", GetType(String))
                    DTQaac.Columns.Add("EncodingType", GetType(String))
                    DTQaac.Columns.Add("Lowest", GetType(Integer))
                    DTQaac.Columns.Add("Low", GetType(Integer))
                    DTQaac.Columns.Add("Medium", GetType(Integer))
                    DTQaac.Columns.Add("High", GetType(Integer))
                    DTQaac.Columns.Add("Highest", GetType(Integer))

                    arrSplit1 = Split(strResult, vbCrLf)
                    For intRow = 0 To UBound(arrSplit1)

                        ' Only lines containing " -- " carry data. The part before it holds the
                        ' format tokens and the part after it the bitrate list.
                        arrSplit2 = Split(arrSplit1(intRow), " -- ")
                        If UBound(arrSplit2) >= 1 Then

                            row = DTQaac.NewRow

                            blnAdd = True
                            For intSubRow = 0 To UBound(arrSplit2)
                                If intSubRow = 0 Then
                                    ' The format part is split on single spaces. Token 0 becomes
                                    ' the encoding type, token 1 without "Hz" the sample rate, and
                                    ' token 2 the channel format, with Mono and Stereo rewritten
                                    ' as 1.0 and 2.0. A line beginning with a space yields an
                                    ' empty token 0 and is skipped.
                                    arrSplit3 = Split(arrSplit2(intSubRow), " ")
                                    If UBound(arrSplit3) >= 2 Then
                                        row.Item(0) = Val(arrSplit3(1).Replace("Hz", ""))
                                        row.Item(1) = arrSplit3(2)
                                        If row.Item(1) = "Mono" Then
                                            row.Item(1) = "1.0"
                                        ElseIf row.Item(1) = "Stereo" Then
                                            row.Item(1) = "2.0"
                                        End If
                                        row.Item(2) = arrSplit3(0)
                                        If row.Item(2) = "" Then
                                            blnAdd = False
                                        End If
                                    End If
                                ElseIf intSubRow = 1 Then
                                    ' The bitrates are comma-separated, and Val skips their
                                    ' leading spaces. The first becomes Lowest, and three more are
                                    ' taken at about a quarter, half and three quarters of the
                                    ' list, capped at the last index.
                                    arrSplit3 = Split(arrSplit2(intSubRow), ",")
                                    intBitRates = UBound(arrSplit3) + 1
                                    row.Item(3) = Round(Val(arrSplit3(0)))
                                    For intCount = 1 To 3
                                        intOffset = Math.Min(CInt(Round(intCount * 0.25 * intBitRates)), intBitRates - 1)
                                        row.Item(3 + intCount) = Round(Val(arrSplit3(intOffset)))
                                    Next
                                    ' Highest is always stored as 0.
                                    row.Item(7) = 0
                                End If
                            Next

                            If blnAdd Then
                                DTQaac.Rows.Add(row)
                            End If

                        End If

                    Next

                End If

            End If

            ' Restores the directory saved on entry, so the rest of the application keeps its
            ' previous working directory.
            ChangeDirectory(strCurrentPath)

        End If

    End Sub

End Class

' Prepares the main window when it loads and reacts to its option controls. AudioMuxer_Load
' positions the form and sets the shared encodings, stopping if CheckInstallation fails. It then
' loads defaults, the saved settings file, registry-detected tools and the SpecWeb settings into
' glb variables. It may run the update check and finally calls UpdateMainForm. The change handlers
' copy a control into its glb variable and call UpdateTitleBar only when the value really changed,
' so handlers that set each other's check boxes do not loop.
Option Explicit On
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Drawing.Imaging
Imports System.Drawing
Imports CustomExtensions

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads VersionInfo.ini from the folder of strSpecWebPath and returns the version on its
    ''' "current = major.minor" line. Keys and values are trimmed and lower-cased, so "Current =
    ''' 1.5" gives major 1, minor 5. Lines without exactly one "=" are ignored, as are values that
    ''' are not two integers. A later valid line overrides an earlier one.
    ''' </summary>
    Public Shared Sub RetrieveSpecWebVersion(ByVal strSpecWebPath As String, ByRef iMinor As Integer, ByRef iMajor As Integer)
        Dim strTxt As String
        Dim strTemp() As String
        iMajor = 0
        iMinor = 0
        Dim strTemp2() As String
        Dim iTempMinor As Integer
        Dim iTempMajor As Integer
        If strSpecWebPath <> "" Then
            If File.Exists(ReturnDirectoryName(strSpecWebPath) & "\VersionInfo.ini") Then
                Dim r As New StreamReader(ReturnDirectoryName(strSpecWebPath) & "\VersionInfo.ini", glbLatin1Encoding)
                ' Reading stops when ReadLine returns Nothing at the end of the file.
                strTxt = r.ReadLine
                Do Until strTxt Is Nothing
                    strTxt = strTxt.ToLower.Trim
                    strTemp = Split(strTxt, "=")
                    If UBound(strTemp) = 1 Then
                        For i = 0 To UBound(strTemp)
                            strTemp(i) = Trim(strTemp(i))
                        Next
                        If strTemp(0) = "current" Then
                            strTemp2 = Split(strTemp(1), ".")
                            If UBound(strTemp2) = 1 Then
                                ' Both parts must parse; otherwise the values from any earlier
                                ' valid line are kept.
                                If Integer.TryParse(strTemp2(0), iTempMajor) And Integer.TryParse(strTemp2(1), iTempMinor) Then
                                    iMajor = iTempMajor
                                    iMinor = iTempMinor
                                End If
                            End If
                        End If
                    End If
                    strTxt = r.ReadLine
                Loop
                r.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Compares the version read from VersionInfo.ini with the required 1.5 and warns the user when
    ''' it cannot be read or is too low.
    ''' </summary>
    Public Shared Function SpecWebVersionOK(ByVal strSpecWebPath As String) As Boolean
        ' Function returns True if version ok or False otherwise.
        ' Display warning message if version iNeeded and wrong versions found
        Dim iFoundMinor As Integer
        Dim iMinorNeeded As Integer
        Dim iFoundMajor As Integer
        Dim iMajorNeeded As Integer
        Dim bVersionOK As Boolean
        bVersionOK = False
        iFoundMajor = 0
        iFoundMinor = 0
        RetrieveSpecWebVersion(strSpecWebPath, iFoundMinor, iFoundMajor)
        ' RetrieveSpecWebVersion leaves both values at 0 for an empty path, a missing file or no
        ' valid line, and that case is reported as unreadable.
        If iFoundMinor = 0 And iFoundMajor = 0 Then
            MsgBox("SpecWeb version cannot be retrieved." & vbCrLf &
                       "SpecWeb functionalities have been disabled." & vbCrLf &
                       vbCrLf & "Please check the installation or re-install SpecWeb.", MsgBoxStyle.Exclamation, "Error Message")
        Else
            iMajorNeeded = 1
            iMinorNeeded = 5
            ' In order to help v5.01 to be used with everything below but not with v6
            If iMinorNeeded < 10 Then
                ' Minors below 10 are multiplied by ten so a single digit reads like a tenth. With
                ' 1.5 needing 50: 1.45 gives 45 and fails, 1.51 gives 51 and passes, and 1.6 gives
                ' 60 and passes.
                iMinorNeeded = iMinorNeeded * 10
            End If
            If iFoundMinor < 10 Then
                iFoundMinor = iFoundMinor * 10
            End If
            ' A higher major always passes, whatever its minor, e.g. 2.0.
            If ((iFoundMajor = iMajorNeeded) And (iFoundMinor >= iMinorNeeded)) Or (iFoundMajor > iMajorNeeded) Then
                bVersionOK = True
            End If
            ' false  --> display messages
            If Not bVersionOK Then
                ' A major of 0 with a non-zero minor ends up here, and the found version is only
                ' shown when the major is non-zero.
                If iFoundMajor <> 0 Then
                    MsgBox("SpecWeb version not compatible." & vbCrLf &
                               "SpecWeb functionalities have been disabled." & vbCrLf &
                               vbCrLf & "Version Found: " & Trim(iFoundMajor) & "." & Trim(iFoundMinor) & vbCrLf &
                               "Version Needed: " & Trim(1) & "." & Trim(5), MsgBoxStyle.Exclamation, "Error Message")
                Else
                    MsgBox("SpecWeb version not compatible." & vbCrLf &
                              "SpecWeb functionalities have been disabled." & vbCrLf &
                              vbCrLf & "Version Needed: " & Trim(1) & "." & Trim(5), MsgBoxStyle.Exclamation, "Error Message")
                End If
            End If
        End If
        SpecWebVersionOK = bVersionOK
    End Function
    ''' <summary>
    ''' Logs the window title, the OS version and the tool paths and versions found at load.
    ''' AudioMuxer_Load calls it after CheckDTS, so the DTS lines reflect the detection.
    ''' </summary>
    Private Sub WriteGeneralDebugInfo()
        DebugPrint("Info --> " & glbFormLabel)
        DebugPrint("Info --> " & Environment.OSVersion.VersionString)
        DebugPrint("Info --> Imgburn: " & glbImgBurnPath)
        If glbDTSHDEncoder Then
            DebugPrint("Info --> DTSHD Encoder Found: " & glbDTSHDEncoderPath & " ; Version: " & glbDTSHDEncoderVersion)
        End If
        If glbDTSDecoder Then
            DebugPrint("Info --> DTSHD Decoder Found: ArcSoft Audio Decoder HD " & glbDTSDecoderVersion)
        End If
        If glbDTSEncoder Or glbDTSCDEncoder Then
            DebugPrint("Info --> DTS Encoder Found: " & glbDTSEncoderOptions & " ; Path: " & glbDTSEncoderPath & " ; Version: " & glbDTSEncoderVersion)
        End If
    End Sub
    ''' <summary>
    ''' Runs the startup steps in an order the later ones depend on. The data path is set before
    ''' CheckInstallation, and defaults come before ReadParameterFile. Derived values and DTS
    ''' detection follow the settings file, and UpdateMainForm runs last, once every glb value is in
    ''' place.
    ''' </summary>
    Private Sub AudioMuxer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bln As Boolean
        Dim strImgPath As String
        Dim strVersionInfo As String = ""
        Dim strIniFile As String = ""
        ' Set the font to match that of the OS. Fix issue where "AudioMuxer" is not in "Comic Sans MS" on WindowsSeven
        Me.Font = SystemFonts.MessageBoxFont
        ' Open in centre of caller window
        Dim dblTop As Double
        Dim dblLeft As Double
        If Owner IsNot Nothing Then
            ' Centres on the owner if there is one, otherwise on the primary screen's working
            ' area. For example, an owner at X 100 and 800 wide with a form 400 wide gives a left
            ' edge of 100 + 400 - 200 = 300. AdjustPositionOnScreen receives the point before it
            ' is applied.
            dblLeft = Owner.Location.X + (Owner.Width / 2) - (Me.Width / 2)
            dblTop = Owner.Location.Y + (Owner.Height / 2) - (Me.Height / 2)
        Else
            dblLeft = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            dblTop = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        End If
        AdjustPositionOnScreen(dblLeft, dblTop)
        Me.Location = New Point(CInt(dblLeft), CInt(dblTop))
        ' Initialise a few global variables
        glbUSLocale = New System.Globalization.CultureInfo("en-us")
        glbTimerInterval = glbDefaultTimerInterval
        ' Code page 28591 is ISO-8859-1. It is used for the log files and the SpecWeb version
        ' file.
        glbLatin1Encoding = Encoding.GetEncoding(28591)
        glbUTF8Encoding = Encoding.UTF8
        LabelCopyright.Text = My.Application.Info.Copyright
        ' The product name and version form both the window title and the first debug line.
        glbFormLabel = My.Application.Info.ProductName & " " & My.Application.Info.Version.ToString()
        Me.Text = glbFormLabel
        ' The application-data folder must be set before CheckInstallation, whose cleanup deletes
        ' files beneath it.
        glbAppDataPath = Environment.GetFolderPath _
           (Environment.SpecialFolder.ApplicationData) & "\" & "AudioMuxer"
        ' On failure the report is shown in a modal dialog and the form closes, so none of the
        ' remaining setup runs.
        If CheckInstallation(strVersionInfo) = False Then
            If strVersionInfo.Contains("AviSynth") Then
                InstallationMessage.LinkAviSynth.Text = "Download AviSynth"
                ' The link area starts at character 0 and spans 8 characters, which covers the
                ' word "Download" in the label text.
                InstallationMessage.LinkAviSynth.Links.Add(0, 8, "http://downloads.sourceforge.net/project/avisynth2/AviSynth%202.5/AviSynth%202.5.8/Avisynth_258.exe?use_mirror=ovh")
            Else
                InstallationMessage.LinkAviSynth.Text = ""
            End If
            InstallationMessage.TextBoxReport.Text = "AudioMuxer is not installed correctly." & vbCrLf & vbCrLf & strVersionInfo & vbCrLf & "AudioMuxer will now exit."
            Beep()
            InstallationMessage.ShowDialog()
            Me.Close()
        Else
            ' Get encoder
            jpegCodec = GetEncoderInfo("image/jpeg")
            ToolTip1.SetToolTip(ButtonThumbnail, "Right-click button to display all menu options")
            glbBlur = False
            glbDTSDecoder = False
            ' Defaults are assigned first, so ReadParameterFile, which receives the same
            ' variables, starts from known values.
            AppDefaultValues(glbBackgroundC, glbBackground, glbFillC, glbFill, glbOutlineC, glbOutline, glbOutlineAsBrush, glbOutlineType, glbFont, glbOrientation, glbTemplate, glbVideoDVD,
                 glbVideoOther, glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, glbHDSize, glbDefaultOutput, glbSplitFiles,
                 glbThumbnails, glbMKVExport, glbMKVExportFormat, glbMKVExportIso, glbMKVExport4Gb, glbMKVExportShortNames, glbDVDExportIso, glbDVDEncoderProgress, glbBlankVideo, glbBlankVideoFile, glbAutoUpdate,
                 glbSplitFilesMethod, glbAlignment, glbThumbWidth, glbThumbRounded, glbThumbReflection,
                 glbThumbHorPos, glbThumbVertPos, glbLoopPlayback, glbTemplateEnabled, glbSurcodeEncoderProgress,
                 glbMKVExportWriteCD, glbDTSHDPriority, glbResamplingMethod, glbQaacType, glbQaacQuality, glbMKVChapterFormat, glbMKVExportReTag, glbMKVCmdLine, glbHD480WS, glbDTSDecoderPriority, glbSpecWebShowConsole)
            SpecWebDefaultValues(glbSWMethod, glbSWPreGain, glbSWLFGain, glbSWRFGain, glbSWCGain, glbSWLFEGain, glbSWLSGain, glbSWRSGain, glbSWNormOnly, glbSWMatchLevel,
                   glbSWPeakLevel, glbSWC2FLevel, glbSWLFE2FLevel, glbSWR2FLevel, glbSWImageWidth, glbSWCenterWidth, glbSWFrontWidth, glbSWArcTanMode, glbSWAdjSpeaker,
                   glbSWLSBlend, glbSWRSBlend, glbSWStage1, glbSWStage2, glbSWStage3, glbSWWrapRears, glbSWUseZag, glbSWKeepResult, glbSWIniPerFile, glbSWVersioning,
                   glbSWAskIniOverwrite, glbSWPanMode, glbSWRotation, glbSWLFSpeaker, glbSWRFSpeaker, glbSWCSpeaker, glbSWLSSpeaker, glbSWRSSpeaker, glbSWUseVST, glbSWOutputDevice, glbSWCrossfade, glbSWAmbientmode, glbSWKeepAll)
            glbImgBurnPath = ""
            ' The burning tool is looked up under the current user's key, and its folder is kept
            ' only if ImgBurn.exe is there. An empty glbImgBurnPath later hides both ISO options.
            strImgPath = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ImgBurn", "InstallDirectory", Nothing)
            If Not strImgPath Is Nothing Then
                If File.Exists(strImgPath & "\ImgBurn.exe") Then
                    glbImgBurnPath = strImgPath
                End If
            End If
            If glbImgBurnPath = "" Then
                MsgBox("ImgBurn.exe not found." & vbCrLf & "Download and install ImgBurn from http://www.imgburn.com in order to use the ISO functionality of AudioMuxer.", MsgBoxStyle.Information, "Warning")
            End If
            ' The result is kept in bln and reported after CheckDTS has run; bln is then reused
            ' for the SpecWeb ini read.
            bln = ReadParameterFile(glbAppDataPath & "\AudioMuxer.ini", glbBackgroundC, glbBackground, glbFillC, glbFill, glbOutlineC, glbOutline, glbOutlineAsBrush, glbOutlineType, glbFont, glbOrientation, glbTemplate, glbVideoDVD,
                                    glbVideoOther, glbEncode, glbFontAutoSize, glbDefaultOutput, glbSplitFiles,
                                    glbThumbnails, glbMKVExport, glbMKVExportFormat, glbMKVExportIso, glbMKVExport4Gb, glbMKVExportShortNames, glbDVDExportIso, glbDVDEncoderProgress, glbBlankVideo, glbAutoUpdate,
                                    glbSplitFilesMethod, glbAlignment, glbThumbWidth, glbThumbRounded, glbThumbReflection,
                                    glbThumbHorPos, glbThumbVertPos, glbLoopPlayback, glbTemplateEnabled, glbSurcodeEncoderProgress,
                                    glbMKVExportWriteCD, glbDTSHDPriority, glbResamplingMethod, glbQaacPath, glbQaacType, glbQaacQuality, glbNeroDecoderPath, glbNeroAudioDecoder, glbMKVChapterFormat, glbMKVExportReTag, glbFreeDTSPath, glbMKVCmdLine, glbDTSDecoderPriority, glbSpecWebPath, glbSpecWebShowConsole)
            ' Derive values
            DeriveValues(glbDefaultOutput, glbVideoDVD, glbVideoOther, glbNTSCVideo, glbWideScreen, glbHDSize, glbBlankVideoFile, glbHD480WS)
            ' CheckDTS runs after the settings file is read and before the debug log and
            ' UpdateMainForm, which read its flags.
            CheckDTS()
            If bln = False Then
                MsgBox("Error reading AudioMuxer.ini file." & vbCrLf & "Some application settings have not been updated to the latest saved version.", MsgBoxStyle.Information, "Warning")
            End If
            ' The SpecWeb ini in the application-data folder takes precedence over the one in the
            ' SpecWeb program folder.
            glbSpecWebDefaultIni = glbAppDataPath & "\Encoding\SpecWeb.ini"
            If glbSpecWebPath <> "" Then
                glbSpecWebIni = ""
                strIniFile = ""
                ' First check Default ini path
                If File.Exists(glbSpecWebDefaultIni) Then
                    strIniFile = glbSpecWebDefaultIni
                ElseIf File.Exists(ReturnDirectoryName(glbSpecWebPath) & "\SpecWeb.ini") Then
                    strIniFile = ReturnDirectoryName(glbSpecWebPath) & "\SpecWeb.ini"
                End If
                If strIniFile <> "" Then
                    bln = ReadSpecWebIniFile(strIniFile, glbSWMethod, glbSWPreGain, glbSWLFGain, glbSWRFGain, glbSWCGain, glbSWLFEGain, glbSWLSGain, glbSWRSGain, glbSWNormOnly, glbSWMatchLevel,
                   glbSWPeakLevel, glbSWC2FLevel, glbSWLFE2FLevel, glbSWR2FLevel, glbSWImageWidth, glbSWCenterWidth, glbSWFrontWidth, glbSWArcTanMode, glbSWAdjSpeaker,
                   glbSWLSBlend, glbSWRSBlend, glbSWStage1, glbSWStage2, glbSWStage3, glbSWWrapRears, glbSWUseZag, glbSWKeepResult, glbSWIniPerFile, glbSWVersioning,
                   glbSWAskIniOverwrite, glbSWPanMode, glbSWRotation, glbSWLFSpeaker, glbSWRFSpeaker, glbSWCSpeaker, glbSWLSSpeaker, glbSWRSSpeaker, glbSWUseVST, glbSWOutputDevice, glbSWCrossfade, glbSWAmbientmode, glbSWKeepAll)
                    ' glbSpecWebIni is set only when the default file was the one read and the
                    ' read succeeded. Otherwise it stays empty, even though settings may have been
                    ' loaded from the program folder.
                    If bln And File.Exists(glbSpecWebDefaultIni) Then
                        ' File exists in Default directory --> Use that one
                        glbSpecWebIni = glbSpecWebDefaultIni
                    End If
                End If
            End If
            If glbDebugMode Then
                WriteGeneralDebugInfo()
            End If
            ' If glbNewVersionDownloaded is set after the check, the form closes straight away.
            If glbAutoUpdate Then
                CheckNewVersion()
                If glbNewVersionDownloaded Then
                    Me.Close()
                End If
            End If
            ' The split, rename and FLAC export boxes start unchecked on every start instead of
            ' being restored from glb values.
            LabelSize.Text = ""
            CheckBoxSplitAudioInFiles.Checked = False
            CheckBoxRenameFiles.Checked = False
            CheckBoxSplitAudioInFiles.Checked = False
            CheckBoxFlacExport.Checked = False
            ' Selecting the level raises ComboBoxFlacLevel_SelectedIndexChanged, which stores it
            ' and calls UpdateTitleBar.
            ComboBoxFlacLevel.SelectedIndex = ComboBoxFlacLevel.Items.IndexOf(glbFlacLevel)
            ' Passing the current output as the previous value means no video choice is carried
            ' between the DVD and other lists at startup.
            UpdateMainForm(glbDefaultOutput)
            ' Hide panels
            PictureBoxImages1.Hide()
            PictureBoxAudio1.Hide()
        End If
    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The About box opens modally with this form as owner and is disposed once it closes; the tool
    ''' menu handlers below follow the same pattern.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim frmAbout As New AboutBox
        frmAbout.Owner = Me
        frmAbout.ShowDialog()
        frmAbout.Dispose()
    End Sub
    ''' <summary>
    ''' The guard skips selections that already match, such as those UpdateMainForm makes when
    ''' restoring the saved choice. Otherwise glbVideoDVD changes first, so DeriveValues sees it
    ''' before GenerateSlide redraws the preview.
    ''' </summary>
    Private Sub ComboBoxVideoDVD_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxVideoDVD.SelectedIndexChanged
        ' Update Preview Panel
        If ComboBoxVideoDVD.SelectedItem <> glbVideoDVD Then
            ' No need to change this HD size variable
            UpdateTitleBar(True, False)
            glbVideoDVD = ComboBoxVideoDVD.SelectedItem
            DeriveValues(glbDefaultOutput, glbVideoDVD, glbVideoOther, glbNTSCVideo, glbWideScreen, glbHDSize, glbBlankVideoFile, glbHD480WS)
            GenerateSlide(False)
        End If
    End Sub
    ''' <summary>
    ''' Same flow for the non-DVD list: DeriveValues needs the new glbVideoOther before
    ''' GenerateSlide redraws.
    ''' </summary>
    Private Sub ComboBoxVideoOther_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxVideoOther.SelectedIndexChanged
        ' Update Preview Panel
        If ComboBoxVideoOther.SelectedItem <> glbVideoOther Then
            UpdateTitleBar(True, False)
            glbVideoOther = ComboBoxVideoOther.SelectedItem
            DeriveValues(glbDefaultOutput, glbVideoDVD, glbVideoOther, glbNTSCVideo, glbWideScreen, glbHDSize, glbBlankVideoFile, glbHD480WS)
            GenerateSlide(False)
        End If
    End Sub
    Private Sub CheckBoxReEncode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxReEncode.CheckedChanged
        ' The warning tooltip is set only when the box is being cleared. ToolTip1 is deactivated
        ' while its text is replaced and reactivated afterwards.
        If glbEncode <> CheckBoxReEncode.Checked Then
            If CheckBoxReEncode.Checked = False Then
                ToolTip1.Active = False
                ToolTip1.SetToolTip(CheckBoxReEncode, "Deselecting this option will create a DVD which is" & vbCrLf & "not compliant with the DVD-Video standard." & _
                vbCrLf & "Please check first whether it plays on your equipment.")
                ToolTip1.Active = True
            End If
            glbEncode = CheckBoxReEncode.Checked
            UpdateTitleBar(True, False)
        End If
    End Sub
    ''' <summary>
    ''' Applies the same warning text on every hover, so the tooltip carries it whether or not the
    ''' box has been cleared.
    ''' </summary>
    Private Sub CheckBoxReEncode_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxReEncode.MouseHover
        ToolTip1.Active = False
        ToolTip1.SetToolTip(CheckBoxReEncode, "Deselecting this option will create a DVD which is" & vbCrLf & "not compliant with the DVD-Video standard." & _
                vbCrLf & "Please check first whether it plays on your equipment.")
        ToolTip1.Active = True
    End Sub
    ''' <summary>
    ''' The old output is saved before glbDefaultOutput changes because UpdateMainForm needs it to
    ''' decide whether to carry the video choice across. DeriveValues then uses the new output
    ''' before the preview is redrawn.
    ''' </summary>
    Private Sub ComboBoxOutputFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxOutputFormat.SelectedIndexChanged
        ' Need to update Preview Panel (modify height and width labels if neeeded)
        If ComboBoxOutputFormat.SelectedItem <> glbDefaultOutput Then
            UpdateTitleBar(True, False)
            Dim strOldOutput As String = glbDefaultOutput
            glbDefaultOutput = ComboBoxOutputFormat.SelectedItem
            UpdateMainForm(strOldOutput)
            DeriveValues(glbDefaultOutput, glbVideoDVD, glbVideoOther, glbNTSCVideo, glbWideScreen, glbHDSize, glbBlankVideoFile, glbHD480WS)
            GenerateSlide(False)
        End If
    End Sub
    ''' <summary>
    ''' The same pattern recurs in the handlers below. The glb value changes and UpdateTitleBar is
    ''' called only when the control differs, so assigning a control its current value does nothing.
    ''' </summary>
    Private Sub CheckBoxSplitFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSplitFiles.CheckedChanged
        If glbSplitFiles <> CheckBoxSplitFiles.Checked Then
            glbSplitFiles = CheckBoxSplitFiles.Checked
            UpdateTitleBar(True, False)
        End If
    End Sub
    Private Sub ComboBoxSplitFilesMethod_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSplitFilesMethod.SelectedIndexChanged
        If ComboBoxSplitFilesMethod.SelectedItem <> glbSplitFilesMethod Then
            glbSplitFilesMethod = ComboBoxSplitFilesMethod.SelectedItem
            UpdateTitleBar(True, False)
        End If
    End Sub
    Private Sub CheckBoxCreateThumbNail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxCreateThumbNail.CheckedChanged
        If glbThumbnails <> CheckBoxCreateThumbNail.Checked Then
            glbThumbnails = CheckBoxCreateThumbNail.Checked
            UpdateTitleBar(True, False)
        End If
    End Sub
    ''' <summary>
    ''' Unchecking the main export box clears each sub-option that is on, and their own handlers
    ''' then update the matching glb flags and the title bar.
    ''' </summary>
    Private Sub CheckBoxMKVExport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMKVExport.CheckedChanged
        If glbMKVExport <> CheckBoxMKVExport.Checked Then
            glbMKVExport = CheckBoxMKVExport.Checked
            If Not glbMKVExport Then
                If glbMKVExportIso Then
                    CheckBoxMKVIso.Checked = False
                End If
                If glbMKVExport4Gb Then
                    CheckBoxMKV4GB.Checked = False
                End If
                If glbMKVExportShortNames Then
                    CheckBoxMKVShortNames.Checked = False
                End If
                If glbMKVExportWriteCD Then
                    CheckBoxMKVWriteCD.Checked = False
                End If
                If glbMKVExportReTag Then
                    CheckBoxMKVReTag.Checked = False
                End If
            End If
            UpdateTitleBar(True, False)
        End If
    End Sub
    Private Sub CheckBoxMKVIso_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMKVIso.CheckedChanged
        If glbMKVExportIso <> CheckBoxMKVIso.Checked Then
            glbMKVExportIso = CheckBoxMKVIso.Checked
            ' Turning on a sub-option forces the main export box on, and its handler sets
            ' glbMKVExport. The compare-before-assign guards stop these cross-updates from
            ' looping.
            If glbMKVExportIso And Not glbMKVExport Then
                CheckBoxMKVExport.Checked = True
            End If
            UpdateTitleBar(True, False)
        End If
    End Sub
    Private Sub CheckBox4GB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMKV4GB.CheckedChanged
        If glbMKVExport4Gb <> CheckBoxMKV4GB.Checked Then
            glbMKVExport4Gb = CheckBoxMKV4GB.Checked
            If glbMKVExport4Gb And Not glbMKVExport Then
                CheckBoxMKVExport.Checked = True
            End If
            UpdateTitleBar(True, False)
        End If
    End Sub
    ''' <summary>
    ''' Selections made by MKVExportInfo already match glbMKVExportFormat, so the guard skips them.
    ''' Only a different choice lays out the options again.
    ''' </summary>
    Private Sub ComboBoxMKVExport_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxMKVExport.SelectedIndexChanged
        ' No need to Update Preview Panel
        If ComboBoxMKVExport.SelectedItem <> glbMKVExportFormat Then
            glbMKVExportFormat = ComboBoxMKVExport.SelectedItem
            UpdateMKVExportForm(glbMKVExportFormat)
            UpdateTitleBar(True, False)
        End If
    End Sub
    Private Sub CheckBoxShortNames_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMKVShortNames.CheckedChanged
        If glbMKVExportShortNames <> CheckBoxMKVShortNames.Checked Then
            glbMKVExportShortNames = CheckBoxMKVShortNames.Checked
            If glbMKVExportShortNames And Not glbMKVExport Then
                CheckBoxMKVExport.Checked = True
            End If
            UpdateTitleBar(True, False)
        End If
    End Sub
    Private Sub CheckBoxMKVWriteCD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMKVWriteCD.CheckedChanged
        If glbMKVExportWriteCD <> CheckBoxMKVWriteCD.Checked Then
            glbMKVExportWriteCD = CheckBoxMKVWriteCD.Checked
            UpdateTitleBar(True, False)
        End If
    End Sub
    Private Sub CheckBoxMKVReTag_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxMKVReTag.CheckedChanged
        If glbMKVExportReTag <> CheckBoxMKVReTag.Checked Then
            glbMKVExportReTag = CheckBoxMKVReTag.Checked
            UpdateTitleBar(True, False)
        End If
    End Sub
    ''' <summary>
    ''' Any type starting with "ALAC" disables the quality box and its label; every other type
    ''' enables them.
    ''' </summary>
    Private Sub ComboBoxQaacType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxQaacType.SelectedIndexChanged
        glbQaacType = ComboBoxQaacType.SelectedItem
        If glbQaacType.StartsWith("ALAC") Then
            ComboBoxQaacQuality.Enabled = False
            LabelQaacQuality.Enabled = False
        Else
            ComboBoxQaacQuality.Enabled = True
            LabelQaacQuality.Enabled = True
        End If
    End Sub
    Private Sub ComboBoxQaacQuality_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxQaacQuality.SelectedIndexChanged
        glbQaacQuality = ComboBoxQaacQuality.SelectedItem
    End Sub
    Private Sub CheckBoxDVDIso_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDVDIso.CheckedChanged
        If glbDVDExportIso <> CheckBoxDVDIso.Checked Then
            glbDVDExportIso = CheckBoxDVDIso.Checked
            UpdateTitleBar(True, False)
        End If
    End Sub
    Private Sub CheckBoxBlankVideo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxBlankVideo.CheckedChanged
        If glbBlankVideo <> CheckBoxBlankVideo.Checked Then
            glbBlankVideo = CheckBoxBlankVideo.Checked
            UpdateTitleBar(True, False)
        End If
    End Sub
    ''' <summary>
    ''' Checking rename also turns on audio splitting, while unchecking it changes nothing else.
    ''' </summary>
    Private Sub CheckBoxRenameFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRenameFiles.CheckedChanged
        If CheckBoxRenameFiles.Checked Then
            If Not CheckBoxSplitAudioInFiles.Checked Then
                CheckBoxSplitAudioInFiles.Checked = True
            End If
            UpdateTitleBar(True, False)
        End If
    End Sub
    ''' <summary>
    ''' Checking this also turns on audio splitting, in the same way as the rename option.
    ''' </summary>
    Private Sub CheckBoxUseCurrentSplit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxUseCurrentSplit.CheckedChanged
        If CheckBoxUseCurrentSplit.Checked Then
            If Not CheckBoxSplitAudioInFiles.Checked Then
                CheckBoxSplitAudioInFiles.Checked = True
            End If
            UpdateTitleBar(True, False)
        End If
    End Sub
    ''' <summary>
    ''' Unchecking splitting clears both dependent options, the reverse of the two handlers above.
    ''' Those handlers act only on checking, so no loop follows.
    ''' </summary>
    Private Sub CheckBoxSplitAudioInFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSplitAudioInFiles.CheckedChanged
        If Not CheckBoxSplitAudioInFiles.Checked Then
            If CheckBoxRenameFiles.Checked Then
                CheckBoxRenameFiles.Checked = False
            End If
            If CheckBoxUseCurrentSplit.Checked Then
                CheckBoxUseCurrentSplit.Checked = False
            End If
            UpdateTitleBar(True, False)
        End If
    End Sub
    ''' <summary>
    ''' Unlike the guarded handlers, this one stores the level and updates the title bar on every
    ''' change, including the selection made at load.
    ''' </summary>
    Private Sub ComboBoxFlacLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxFlacLevel.SelectedIndexChanged
        glbFlacLevel = ComboBoxFlacLevel.SelectedItem
        UpdateTitleBar(True, False)
    End Sub
    ''' <summary>
    ''' Turning FLAC export on also turns re-tagging on. Turning it off leaves re-tagging and the
    ''' title bar as they are.
    ''' </summary>
    Private Sub CheckBoxFlacExport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFlacExport.CheckedChanged
        If CheckBoxFlacExport.Checked Then
            If Not CheckBoxReTag.Checked Then
                CheckBoxReTag.Checked = True
            End If
            UpdateTitleBar(True, False)
        End If
    End Sub
#Region "Audio Tools Menu Items"
#Region "Individual Tools"
    ''' <summary>
    ''' Each tool opens as a modal dialog owned by this form and is disposed as soon as it closes,
    ''' so every opening starts from a new instance.
    ''' </summary>
    Private Sub AudioConversionToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudioConversionToolStripMenuItem1.Click
        Dim frmAudioTool As New AudioToolBox
        frmAudioTool.Owner = Me
        frmAudioTool.ShowDialog()
        frmAudioTool.Dispose()
    End Sub
    Private Sub ExtractAudioFromBlurayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtractAudioFromBlurayToolStripMenuItem.Click
        Dim frmAudioBD As New AudioBD
        frmAudioBD.Owner = Me
        frmAudioBD.ShowDialog()
        frmAudioBD.Dispose()
    End Sub
    Private Sub JoinWavFilesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JoinWavFilesToolStripMenuItem.Click
        Dim frmAudioJoin As New AudioJoin
        frmAudioJoin.Owner = Me
        frmAudioJoin.ShowDialog()
        frmAudioJoin.Dispose()
    End Sub
    Private Sub MergeMonoWavsToWavOrFlacToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MergeMonoWavsToWavOrFlacToolStripMenuItem.Click
        Dim frmAudioMerger As New AudioMerge
        frmAudioMerger.Owner = Me
        frmAudioMerger.ShowDialog()
        frmAudioMerger.Dispose()
    End Sub
    Private Sub ExtractAudioFromDVDVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtractAudioFromDVDVToolStripMenuItem.Click
        Dim frmAudioDVDV As New AudioDVDV
        frmAudioDVDV.Owner = Me
        frmAudioDVDV.ShowDialog()
        frmAudioDVDV.Dispose()
    End Sub
    Private Sub ExtractAudioFromMKVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtractAudioFromMKVToolStripMenuItem.Click
        Dim frmAudioMKV As New AudioMKV
        frmAudioMKV.Owner = Me
        frmAudioMKV.ShowDialog()
        frmAudioMKV.Dispose()
    End Sub
    Private Sub ChangeVolumeOfWavOrFlacFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeVolumeOfWavOrFlacFileToolStripMenuItem.Click
        Dim frmAudioVolume As New AudioVolume
        frmAudioVolume.Owner = Me
        frmAudioVolume.ShowDialog()
        frmAudioVolume.Dispose()
    End Sub

    ''' <summary>
    ''' Appends one "last write time -- name" line to strSortFile for a file under the
    ''' application-data folder. strFilename must start with a backslash because it is joined to
    ''' glbAppDataPath directly. A missing file adds nothing, and errors while reading the timestamp
    ''' are ignored.
    ''' </summary>
    Private Sub FindLogFile(ByVal strFilename As String, ByRef strSortFile As String)
        Dim objFileInfo As IO.FileInfo
        If System.IO.File.Exists(glbAppDataPath & strFilename) Then
            Try
                objFileInfo = New IO.FileInfo(glbAppDataPath & strFilename)
                strSortFile &= Trim(objFileInfo.LastWriteTime) & " -- " & strFilename & vbCrLf
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns the file's text, read as ISO-8859-1, under a "*** name -- last write time" header
    ''' and a blank line, for a file under the application-data folder. An empty string comes back
    ''' when the file is missing or cannot be read.
    ''' </summary>
    Private Function ReadLogFile(ByVal strFilename As String) As String
        Dim strText As String = ""
        Dim strReturn As String
        Dim objFileInfo As IO.FileInfo

        If System.IO.File.Exists(glbAppDataPath & strFilename) Then
            Try
                strReturn = My.Computer.FileSystem.ReadAllText(glbAppDataPath & strFilename, glbLatin1Encoding)
                objFileInfo = New IO.FileInfo(glbAppDataPath & strFilename)
                strText = "*** " & strFilename & " -- " & Trim(objFileInfo.LastWriteTime) & vbCrLf & vbCrLf & strReturn & vbCrLf
            Catch ex As Exception
            End Try
        End If
        Return strText
    End Function


#End Region
#End Region
End Class

' Settings window built as a Windows Forms form, with the control fields maintained by the
' designer. Public Shared tmp fields exist once per process, so their values are shared by every
' instance and stay readable after a form closes. The private tmp fields are separate for each
' form instance. The constructor runs InitializeComponent, and Dispose releases the component
' container before the base form cleans up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AppSettings
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means any Handles-clause handler in this class is attached when a control is
    ''' assigned to the field and detached from the old control when the field is reassigned.
    ''' </summary>
    Friend WithEvents CheckBoxReflection As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxThumbVertPos As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxThumbHorPos As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxLoopPlayback As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTemplateEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDTSCDEncoder As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSurcodeEncoderProgress As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDTSHDEncoder As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDTSHDPriority As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMKVWriteCD As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonAACSettings As System.Windows.Forms.Button
    Friend WithEvents ComboBoxResampling As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ButtonResampleInfo As System.Windows.Forms.Button
    Friend WithEvents ComboBoxQaacQuality As System.Windows.Forms.ComboBox
    Friend WithEvents LabelQaacQuality As System.Windows.Forms.Label
    Friend WithEvents ComboBoxQaacType As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonMKVOptions As System.Windows.Forms.Button
    Friend WithEvents CheckBoxMKVReTag As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonFreeDTS As System.Windows.Forms.Button
    Friend WithEvents ButtonAACSet As System.Windows.Forms.Button
    Friend WithEvents ButtonFreeDTSSet As System.Windows.Forms.Button
    Friend WithEvents CheckBoxDTSDecoderPriority As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonSpecWebSet As System.Windows.Forms.Button
    Friend WithEvents ButtonSpecWeb As System.Windows.Forms.Button

    ''' <summary>
    ''' Being Shared, one assignment here is seen by every AppSettings instance and by other code in
    ''' the program without needing a form reference.
    ''' </summary>
    Public Shared tmpQaacPath As String
    Public Shared tmpNeroDecoderPath As String
    Public Shared tmpFreeDTSPath As String
    Public Shared tmpSpecWebPath As String
    Public Shared tmpMKVChapterFormat As String
    Public Shared tmpMKVCmdLine As String
    Public Shared tmpSpecWebShowConsole As Boolean
    Public Shared tmpNeroAudioDecoder As Boolean
    ''' <summary>
    ''' Field initializers run after the base Form constructor and before the body of New, so each
    ''' form gets its own ViewImage before InitializeComponent runs.
    ''' </summary>
    Dim ShowImage As New ViewImage
    ''' <summary>
    ''' Until assigned, these per-instance fields hold language defaults: Nothing for strings,
    ''' brushes, fonts and the Color's empty value, False for Booleans, 0 for Integers.
    ''' </summary>
    Private tmpOutline As Color
    Private tmpBackground, tmpFill, tmpOutlineAsBrush As Brush
    Private tmpBackgroundC, tmpFillC, tmpOutlineC As String
    Private tmpFont As Font
    Private tmpOrientation, tmpVideoDVD, tmpVideoOther, tmpDefaultOutput As String
    Private tmpEncode, tmpSplitFiles, tmpThumbnails, tmpWideScreen, tmpAutoUpdate, tmpThumbRounded, tmpThumbReflection As Boolean
    Private tmpHD480WS, tmpMKVExport, tmpMKVExportIso, tmpMKVExport4Gb, tmpMKVExportShortNames, tmpBlankVideo As Boolean
    Private tmpNTSCVideo, tmpFontAutoSize, tmpTemplateEnabled As Boolean
    Private tmpTemplate, tmpOutlineType, tmpMKVExportFormat, tmpBlankVideoFile, tmpSplitFilesMethod, tmpAlignment As String
    Private tmpThumbWidth As Integer
    Private tmpThumbHorPos, tmpThumbVertPos, tmpResamplingMethod, tmpQaacType, tmpQaacQuality As String
    Private tmpDVDExportIso, tmpDVDEncoderProgress, tmpLoopPlayback, tmpSurcodeEncoderProgress, tmpMKVExportWriteCD, tmpDTSHDPriority As Boolean
    Private tmpMKVExportReTag, tmpDTSDecoderPriority As Boolean
    Private tmpHDSize As Integer

    ''' <summary>
    ''' The constructor runs InitializeComponent first, as designer-built forms do, so the controls
    ''' exist before any other setup.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the container throws.
        Try
            ' components may be Nothing, and disposing is False on the finalizer path, where other
            ' managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class

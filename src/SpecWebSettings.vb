' Settings window for the AudioMuxer program. It is a Windows Forms form class split across
' partial files. This part declares its controls, the pending setting values and the disposal
' logic. The controls are declared WithEvents so event handlers can attach to them with Handles
' clauses. The instance fields hold one form's working copy of its values, while the Shared fields
' are a single set visible to other code through the class name.
Imports System.ComponentModel
Imports System.Media
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SpecWebSettings
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A WithEvents field is Nothing until it is assigned, so these controls only exist after
    ''' InitializeComponent has run in the constructor.
    ''' </summary>
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CheckBoxVersioning As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAskIniOverwrite As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxPanMode As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxLabAdjSpeaker As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabPanMode As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabArcTanMode As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSpeakerSettings As System.Windows.Forms.Button
    Friend WithEvents TextBoxLabSpeakerSettings As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarImageWidth As AudioMuxer.TrackBarNoFocus
    Friend WithEvents ButtonPlay As System.Windows.Forms.Button
    Friend WithEvents ButtonZagGainSettings As System.Windows.Forms.Button
    Friend WithEvents TextBoxLabZagGainSettings As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLabRotation As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarRotation As AudioMuxer.TrackBarNoFocus
    Friend WithEvents TextBoxRotation As System.Windows.Forms.TextBox
    Friend WithEvents LabelTemp08 As System.Windows.Forms.Label
    Friend WithEvents AudioList As System.Windows.Forms.TreeView
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ButtonStopPlaying As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSaveDefault As System.Windows.Forms.Button
    Friend WithEvents ComboBoxOutputDevice As System.Windows.Forms.ComboBox
    Friend WithEvents LabelOutputDevice As System.Windows.Forms.Label
    Friend WithEvents CheckBoxUseVST As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxLabCrossfade As System.Windows.Forms.TextBox
    Friend WithEvents LabelTemp09 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCrossfade As System.Windows.Forms.TextBox
    Friend WithEvents TrackBarCrossfade As AudioMuxer.TrackBarNoFocus
    Friend WithEvents ComboBoxAmbientmode As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxKeepAll As System.Windows.Forms.CheckBox

#Region "Variables"

    ''' <summary>
    ''' Instance working values, one set per form object. Strings hold the selections for the
    ''' method, pan, arc-tangent and ambient modes, Integers hold levels and positions, and Booleans
    ''' hold option flags.
    ''' </summary>
    Private tmpSWMethod As String
    Private tmpSWArcTanMode As String
    Private tmpSWPanMode As String
    Private tmpSWAmbientmode As String
    Private tmpSWPreGain As Integer
    Private tmpSWImageWidth As Integer
    Private tmpSWCenterWidth As Integer
    Private tmpSWFrontWidth As Integer
    Private tmpSWRotation As Integer
    Private tmpSWAdjSpeaker As Integer
    Private tmpSWLSBlend As Integer
    Private tmpSWRSBlend As Integer
    Private tmpSWStage1 As Integer
    Private tmpSWStage2 As Integer
    Private tmpSWStage3 As Integer
    Private tmpSWUseZag As Boolean
    Private tmpSWWrapRears As Boolean
    Private tmpSWUseVST As Boolean
    Private tmpSWKeepResult As Boolean
    Private tmpSWIniPerFile As Boolean
    Private tmpSWVersioning As Boolean
    Private tmpSWAskIniOverwrite As Boolean
    Private tmpSWKeepAll As Boolean
    Private tmpSWOutputDevice As Integer
    Private bIniFileToBeSaved As Boolean
    Private bHighlightChange As Boolean
    ''' <summary>
    ''' Shared fields have one copy for the whole program, not one per form. Other code can read or
    ''' set them through SpecWebSettings without a form reference, and the values outlive any single
    ''' form instance.
    ''' </summary>
    Public Shared bExternalChanges As Boolean
    Public Shared tmpSWNormOnly As Boolean
    Public Shared tmpSWChannelAdj As Boolean
    Public Shared tmpSWMatchLevel As Boolean
    Public Shared tmpSWPeakLevel As Integer
    Public Shared tmpSWC2FLevel As Integer
    Public Shared tmpSWLFE2FLevel As Integer
    Public Shared tmpSWR2FLevel As Integer
    Public Shared tmpSWLFGain As Integer
    Public Shared tmpSWRFGain As Integer
    Public Shared tmpSWCGain As Integer
    Public Shared tmpSWLFEGain As Integer
    Public Shared tmpSWLSGain As Integer
    Public Shared tmpSWRSGain As Integer
    Public Shared tmpSWLFSpeaker As Integer
    Public Shared tmpSWRFSpeaker As Integer
    Public Shared tmpSWCSpeaker As Integer
    Public Shared tmpSWLSSpeaker As Integer
    Public Shared tmpSWRSSpeaker As Integer
    Public Shared tmpSWCrossfade As Integer
#End Region

    ''' <summary>
    ''' InitializeComponent must be the first call so every control field is created before any
    ''' other member uses it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even when disposing the component container throws,
        ' so the form's own resources are still released.
        Try
            ' Managed components are released only when disposing is True, meaning Dispose was
            ' called in code rather than from a finalizer. The Nothing check covers the case where
            ' no component container was ever assigned.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class

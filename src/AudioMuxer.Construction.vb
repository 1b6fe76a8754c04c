Option Explicit On
Option Strict On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region "Designer"
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'A slider that neither takes nor shows the focus
    Public Class TrackBarNoFocus
        Inherits System.Windows.Forms.TrackBar

        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.Selectable, False)
        End Sub

        Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
            Get
                Return False
            End Get
        End Property
    End Class
#End Region

End Class

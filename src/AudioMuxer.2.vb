Option Explicit On
Option Strict On

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region "Designer"
#End Region

End Class

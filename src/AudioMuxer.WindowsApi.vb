' Declares the shared state that the partial AudioMuxer class and the other forms read and write
' instead of passing parameters: the glbSoX task parts, the glbSW settings, encoder paths and
' versions, colours, mono-file grouping, user-interface values and the DTQaac table. Every field
' is Shared, so it exists once for the whole program and a value written by one form is what the
' next reader sees. Two enums name zero-based field positions in "|"-separated lines. The API
' region declares user32 functions for finding, positioning, repainting and messaging windows,
' plus MakeDWord for packing two 16-bit values into one parameter.
Imports System.Runtime.InteropServices

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region "Global Variables"

    '   SoX task, joined into glbArgumentString before ProgressSoX
    Public Shared glbSoXInputOptions As String
    Public Shared glbSoXInputFile As String
    Public Shared glbSoXOutputOptions As String
    Public Shared glbSoXOutputFile As String
    Public Shared glbSoXOutputExtraOptions As String
    Public Shared glbSoXAMOptions As String

    '   SpecWeb settings (defaults set by SpecWebDefaultValues)
    Public Shared glbSpecWebIni As String = ""
    ''' <summary>
    ''' Fields without an initializer start as Nothing, 0 or False until the defaults are set. The
    ''' tool box passes all of them to SaveSpecWebIniFile when it writes a missing .ini file.
    ''' </summary>
    Public Shared glbSWMethod As String
    Public Shared glbSWArcTanMode As String
    Public Shared glbSWPanMode As String
    Public Shared glbSWAmbientmode As String
    Public Shared glbSWPreGain As Integer
    Public Shared glbSWLFGain As Integer
    Public Shared glbSWRFGain As Integer
    Public Shared glbSWCGain As Integer
    Public Shared glbSWLFEGain As Integer
    Public Shared glbSWLSGain As Integer
    Public Shared glbSWRSGain As Integer
    Public Shared glbSWPeakLevel As Integer
    Public Shared glbSWC2FLevel As Integer
    Public Shared glbSWLFE2FLevel As Integer
    Public Shared glbSWR2FLevel As Integer
    Public Shared glbSWImageWidth As Integer
    Public Shared glbSWCenterWidth As Integer
    Public Shared glbSWFrontWidth As Integer
    Public Shared glbSWAdjSpeaker As Integer
    Public Shared glbSWLSBlend As Integer
    Public Shared glbSWRSBlend As Integer
    Public Shared glbSWStage1 As Integer
    Public Shared glbSWStage2 As Integer
    Public Shared glbSWStage3 As Integer
    Public Shared glbSWRotation As Integer
    Public Shared glbSWLFSpeaker As Integer
    Public Shared glbSWRFSpeaker As Integer
    Public Shared glbSWCSpeaker As Integer
    Public Shared glbSWLSSpeaker As Integer
    Public Shared glbSWRSSpeaker As Integer
    Public Shared glbSWOutputDevice As Integer
    Public Shared glbSWCrossfade As Integer
    ''' <summary>
    ''' These Boolean options stay False until they are set.
    ''' </summary>
    Public Shared glbSWNormOnly As Boolean
    Public Shared glbSWMatchLevel As Boolean
    Public Shared glbSWUseZag As Boolean
    Public Shared glbSWWrapRears As Boolean
    Public Shared glbSWKeepResult As Boolean
    Public Shared glbSWIniPerFile As Boolean
    Public Shared glbSWVersioning As Boolean
    Public Shared glbSWAskIniOverwrite As Boolean
    Public Shared glbSWUseVST As Boolean
    Public Shared glbSWKeepAll As Boolean

    '   DTS encoders and decoders, ImgBurn
    Public Shared glbDTSHDEncoderPath As String
    Public Shared glbDTSHDEncoderVersion As String
    Public Shared glbDTSDecoderVersion As String
    Public Shared glbDTSEncoderPath As String
    Public Shared glbDTSEncoderOptions As String
    Public Shared glbDTSEncoderVersion As String
    Public Shared glbDTSCDEncoderVersion As String
    ''' <summary>
    ''' Starts as "" while the other path strings in this group start as Nothing. VB string
    ''' comparison treats both as equal to "".
    ''' </summary>
    Public Shared glbImgBurnPath As String = ""
    Public Shared glbAMStartedDTSHD As Boolean = False
    Public Shared glbNameOfDTSHDFile As String
    Public Shared glbSurcodeOutputFile As String
    Public Shared glbSurcodeLogFile As String = ""

    '   Colours as "#RRGGBB"
    Public Shared glbBackgroundC As String
    Public Shared glbFillC As String
    Public Shared glbOutlineC As String

    '   Grouping and merging of mono files
    Public Shared glbListOfFilesToGroup As String = ""
    Public Shared glbNumOfFilesToGroup As Integer = 0
    Public Shared glbNodesInList As String = ""
    Public Shared glbNodesToAdd As String = ""
    Public Shared glbNumMainChannels As Integer
    Public Shared glbComboBoxLayout As String
    Public Shared glbcheckboxForceLayout As Boolean = False
    Public Shared glbCheckboxFlacExport As Boolean = False

    '   User interface
    Public Shared glbFlacLevel As String = "8"
    Public Shared glbShowProcess As Boolean = True
    ''' <summary>
    ''' The constant keeps the default value so that glbTimerInterval, which can change while the
    ''' program runs, can be reset to it.
    ''' </summary>
    Public Const glbDefaultTimerInterval As Integer = 1500
    Public Shared glbTimerInterval As Integer = glbDefaultTimerInterval
    Public Shared glbFormLabel As String
    Public Shared glbNewVersionDownloaded As Boolean = False

    '   Qaac formats (filled by ReadQaacFormats)
    Public Shared DTQaac As New System.Data.DataTable

#End Region

#Region "Enums"
    'Fields of a tag template line: Artist | Album | Year | Genre | Comment | Title | Track | TrackArtist
    Public Enum TagTemplateItems
        ''' <summary>
        ''' Each value is the array index of its field after a template line is split, starting with
        ''' Artist at 0.
        ''' </summary>
        Artist = 0
        Album = 1
        Year = 2
        Genre = 3
        Comment = 4
        Title = 5
        Track = 6
        ''' <summary>
        ''' With eight fields, TrackArtist is the last index.
        ''' </summary>
        TrackArtist = 7
    End Enum

    'Fields of a task line: "in" | "out" | ENCODE or DECODE | type | quality [| source for tags]
    Public Enum TaskAttributes
        ''' <summary>
        ''' Each value indexes the array produced by splitting a task line.
        ''' </summary>
        InputFile = 0
        OutputFile = 1
        Process = 2
        Encoder = 3
        Quality = 4
        ''' <summary>
        ''' Only usable when the optional last field is present; a line without it has no index 5.
        ''' </summary>
        SourceForTags = 5
    End Enum
#End Region

#Region "Windows API"
    ''' <summary>
    ''' These are the standard insert-after handles for SetWindowPos. IntPtr cannot be a Const, so
    ''' they are Shared ReadOnly.
    ''' </summary>
    Public Shared ReadOnly HWND_TOP As New IntPtr(0)
    Public Shared ReadOnly HWND_TOPMOST As New IntPtr(-1)
    Public Shared ReadOnly HWND_NOTOPMOST As New IntPtr(-2)
    ''' <summary>
    ''' Standard left-button messages, for use with SendMessage.
    ''' </summary>
    Public Const WM_LBUTTONDOWN As Integer = &H201
    Public Const WM_LBUTTONUP As Integer = &H202

    ''' <summary>
    ''' The "A" entry point takes ANSI strings, which matches the default string marshalling of
    ''' DllImport here. A Nothing class name matches any class, and the result is zero when no
    ''' window matches.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="FindWindowA")> _
    Public Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    ''' <summary>
    ''' Searches the children of hwndParent that come after hwndChildAfter, with the same ANSI
    ''' strings.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="FindWindowExA")> _
    Public Shared Function FindWindowEx(ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr
    End Function

    ''' <summary>
    ''' Sends synchronously: the call returns only after the target window has processed the
    ''' message.
    ''' </summary>
    <DllImport("user32.dll")> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' hWndInsertAfter takes a window handle or one of the HWND_ values above.
    ''' </summary>
    <DllImport("user32.dll")> _
    Public Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
    End Function

    <DllImport("user32.dll")> _
    Public Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    End Function

    <DllImport("user32.dll")> _
    Public Shared Function UpdateWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' A zero lpRect marks the whole client area for repainting.
    ''' </summary>
    <DllImport("user32.dll")> _
    Public Shared Function InvalidateRect(ByVal hWnd As IntPtr, ByVal lpRect As IntPtr, ByVal bErase As Boolean) As Boolean
    End Function

    <DllImport("user32.dll")> _
    Public Shared Function IsWindowEnabled(ByVal hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' The process id comes back through the ByRef argument. The return value is the thread id,
    ''' which is 0 for an invalid window.
    ''' </summary>
    <DllImport("user32.dll")> _
    Public Shared Function GetWindowThreadProcessId(ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    End Function

    ''' <summary>
    ''' Fills lpRect with the window's bounds in screen coordinates.
    ''' </summary>
    <DllImport("user32.dll")> _
    Public Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    End Function

    ''' <summary>
    ''' hi fills the upper 16 bits and lo is masked to the lower 16. MakeDWord(10, 20) is 20 × 65536
    ''' + 10 = 1310730, and MakeDWord(-1, 2) keeps only 65535 of lo, giving 196607.
    ''' </summary>
    Public Shared Function MakeDWord(ByVal lo As Integer, ByVal hi As Integer) As Integer
        Return (hi << 16) Or (lo And &HFFFF)
    End Function
#End Region

End Class

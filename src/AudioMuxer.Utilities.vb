' Gathers helpers that the rest of the AudioMuxer form shares. A debug log appends timestamped
' lines to a file only while glbDebugMode is set. A single shared stopwatch is timed by paired
' xStartWatch and xStopWatch calls, and a second start simply restarts it. Path helpers cut
' strings at the last "\" or "/", using the 1-based positions from InStr and InStrRev, where 0
' means not found. Time helpers convert between hh:mm:ss.fff strings, seconds, frame counts and
' CUE times; they parse through ConvertTimeToSec and mostly format through DblTimeToStringTime. A
' few form helpers clamp window positions, collect messages about missing installed files and show
' the main window again.
Imports System.IO

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region "Debug Log"
    ''' <summary>
    ''' Every DebugPrint call locks this one object, so only one thread appends to the log at a
    ''' time.
    ''' </summary>
    Private Shared DebugLock As New Object
    ''' <summary>
    ''' There is one stopwatch for the whole program, so timings cannot overlap or nest: each
    ''' xStartWatch resets it.
    ''' </summary>
    Private Shared DebugWatch As New Stopwatch

    Public Shared Sub DebugPrint(ByVal strText As String)
        'Append a line to \Encoding\debug.log while the Debug Log is on (also called from output threads)
        If glbDebugMode Then
            SyncLock DebugLock
                Try
                    ' Appends one line (third argument True) with a timestamp to the second. Any
                    ' write failure is swallowed, so logging never interrupts the caller.
                    My.Computer.FileSystem.WriteAllText(glbAppDataPath & "\Encoding\debug.log", Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & strText & vbCrLf, True, glbLatin1Encoding)
                Catch ex As Exception
                End Try
            End SyncLock
        End If
    End Sub

    Public Shared Sub xStartWatch()
        ' Restart zeroes and starts the shared watch. Pair each call with one xStopWatch.
        DebugWatch.Restart()
    End Sub

    Public Shared Sub xStopWatch(ByVal strTool As String)
        DebugWatch.Stop()
        ' Logs through DebugPrint, so nothing is written unless debug mode is on. Elapsed prints
        ' as a TimeSpan, for example 00:00:02.5000000.
        DebugPrint(strTool & " --> Time elapsed: " & DebugWatch.Elapsed.ToString)
    End Sub
#End Region

#Region "Path Functions"
    'Paths are built with "\"; Mono gives "/" in the paths of dialogs and drag & drop, so both separate.
    Private Shared Function LastSeparator(ByVal strPath As String) As Integer
        ' Both InStrRev calls return a 1-based position or 0, so the larger one is the later
        ' separator. For "C:\a/b.wav" the result is 5, and it is 0 when neither separator occurs.
        Return Math.Max(InStrRev(strPath, "\"), InStrRev(strPath, "/"))
    End Function

    Public Shared Function ReturnFilename(ByVal strPath As String) As String
        ' For "C:\x\song.flac" the separator is at 5, and Mid from 6 gives "song.flac". With no
        ' separator, Mid from 1 returns the whole string.
        Return Mid(strPath, LastSeparator(strPath) + 1)
    End Function

    Public Shared Function ReturnDirectoryName(ByVal strPath As String) As String
        Dim iSep As Integer = LastSeparator(strPath)
        If iSep = 0 Then Return ""
        ' The separator itself is dropped: "C:\x\song.flac" gives "C:\x" and "C:\song.flac" gives
        ' "C:".
        Return Strings.Left(strPath, iSep - 1)
    End Function

    Public Shared Function ReturnRootDirectoryName(ByVal strPath As String) As String
        Dim iSep As Integer = InStr(strPath, "\")
        ' Takes whichever separator kind comes first. When neither exists, iSep ends at 0 and Left
        ' returns "".
        If iSep = 0 OrElse (InStr(strPath, "/") > 0 And InStr(strPath, "/") < iSep) Then iSep = InStr(strPath, "/")
        ' The separator is kept, so "C:\x\y.wav" gives "C:\".
        Return Strings.Left(strPath, iSep)
    End Function

    Public Shared Function ReturnExtension(ByVal strPath As String) As String
        Dim iDot As Integer = InStrRev(strPath, ".")
        ' A dot at or before the last separator belongs to a directory name, so "C:\my.dir\file"
        ' has no extension. A missing dot (position 0) also lands here.
        If iDot <= LastSeparator(strPath) Then Return ""
        ' The result includes the dot and only the last extension: "a\b.tar.gz" gives ".gz".
        Return Mid(strPath, iDot)
    End Function

    Public Shared Function ReturnBaseFilename(ByVal strPath As String, ByVal bKeepDirectory As Boolean) As String
        'Drops the last extension; False drops the directory too
        Dim strBase As String = Strings.Left(strPath, Len(strPath) - Len(ReturnExtension(strPath)))
        If bKeepDirectory Then Return strBase
        ' "C:\x\song.flac" gives "C:\x\song" when the directory is kept and "song" otherwise.
        Return ReturnFilename(strBase)
    End Function
#End Region

#Region "Time Functions"
    'Times are hh:mm:ss.fff
    Public Shared Function ConvertTimeToSec(ByVal s As String) As Double
        Dim dSeconds As Double = 0
        For Each strPart As String In Split(Trim(s), ":")
            ' Each part multiplies the running total by 60 before adding, so "01:02:03.500" gives
            ' 1, then 62, then 3723.5. Val reads only the leading number of a part and gives 0 for
            ' text, so an empty string yields 0.
            dSeconds = dSeconds * 60 + Val(strPart)
        Next
        Return dSeconds
    End Function

    Public Shared Function DblTimeToStringTime(ByVal dSeconds As Double, ByVal iFraction As Integer, ByVal cSep As Char, ByVal iDecimals As Integer) As String
        ' Rounds once to whole units of 1/iFraction, so the fraction field can never show
        ' iFraction itself. iFraction must be nonzero, or the integer divisions throw.
        Dim lngUnits As Long = CLng(Round(dSeconds * iFraction))
        Dim lngSeconds As Long = lngUnits \ iFraction
        ' For 3723.5 s with 1000 and 3 decimals: 3723500 units and 3723 s, giving "01:02:03.500".
        ' Hours do not wrap at 24.
        Return Format(lngSeconds \ 3600, "00") & ":" & Format((lngSeconds \ 60) Mod 60, "00") & ":" & Format(lngSeconds Mod 60, "00") & _
               cSep & Format(lngUnits Mod iFraction, New String("0"c, iDecimals))
    End Function

    Function TimeCalc(ByVal t1 As String, ByVal t2 As String, ByVal strOp As String) As String
        'Adds or subtracts two times; a negative result gives 00:00:00.000
        Dim dMilliSeconds As Double
        ' Any strOp other than "-" falls through to addition.
        If strOp = "-" Then
            dMilliSeconds = Round((ConvertTimeToSec(t1) - ConvertTimeToSec(t2)) * 1000)
        Else
            dMilliSeconds = Round((ConvertTimeToSec(t1) + ConvertTimeToSec(t2)) * 1000)
        End If
        ' For example, "00:00:05.000" minus "00:00:07.250" gives -2250 ms, which becomes 0.
        If dMilliSeconds < 0 Then dMilliSeconds = 0
        Return DblTimeToStringTime(dMilliSeconds / 1000, 1000, "."c, 3)
    End Function

    Function ValidTimeFormat(ByVal s As String) As Boolean
        ' The pattern is anchored: exactly two hour digits, minutes and seconds 00–59 and three
        ' millisecond digits, with no surrounding spaces.
        Return System.Text.RegularExpressions.Regex.IsMatch(s, "^[0-9]{2}:[0-5][0-9]:[0-5][0-9]\.[0-9]{3}$")
    End Function

    Function ConvertToFS(ByVal strTime As String, ByVal dFPS As Double, ByVal bFrameCount As Boolean) As String
        'True: number of frames; False: hh:mm:ss:ff
        Dim lngFrames As Long = CLng(Round(ConvertTimeToSec(strTime) * dFPS))
        ' The frame count is rounded: "00:00:01.500" at 25 fps is 37.5 frames, giving 38.
        If bFrameCount Then Return CStr(lngFrames)
        ' The frame field uses the rounded rate, so 23.976 fps counts frames 0–23. A rate below
        ' 0.5 rounds to 0 and makes the divisions throw.
        Dim iFPS As Integer = CInt(Round(dFPS))
        Dim lngSeconds As Long = lngFrames \ iFPS
        ' Continuing the example, 38 frames at 25 give 1 s and frame 13: "00:00:01:13".
        Return Format(lngSeconds \ 3600, "00") & ":" & Format((lngSeconds \ 60) Mod 60, "00") & ":" & Format(lngSeconds Mod 60, "00") & ":" & Format(lngFrames Mod iFPS, "00")
    End Function

    ''' <summary>
    ''' Non-numeric text counts as 0. Unlike TimeCalc the difference is not clamped, so "100" minus
    ''' "250" gives "-150".
    ''' </summary>
    Function TimeCalcFS(ByVal a As String, ByVal b As String, ByVal strOp As String) As String
        'Adds or subtracts two numbers of frames
        If strOp = "-" Then Return CStr(Val(a) - Val(b))
        Return CStr(Val(a) + Val(b))
    End Function

    ''' <summary>
    ''' "38" frames at 25 fps is 1.52 s, giving "00:00:01.520". dFPS must be nonzero, because the
    ''' resulting infinity cannot be converted to Long.
    ''' </summary>
    Function ConvertFSToTime(ByVal strFrames As String, ByVal dFPS As Double, ByVal iMode As Integer) As String
        'Number of frames to hh:mm:ss.fff (mode 0)
        Return DblTimeToStringTime(Val(strFrames) / dFPS, 1000, "."c, 3)
    End Function

    Function ConvertToCueTime(ByVal s As String) As String
        'hh:mm:ss:ff (75 fps) to the CUE format mm:ss:ff
        Dim strParts() As String = Split(s, ":")
        ' Hours are folded into minutes, so "01:02:03:45" becomes "62:03:45". The input needs at
        ' least four parts, and seconds and frames are copied unchanged.
        Return Format(Val(strParts(0)) * 60 + Val(strParts(1)), "00") & ":" & strParts(2) & ":" & strParts(3)
    End Function

    ''' <summary>
    ''' 44100 × 4 is 176400 bytes per second. At 10 s that is 1764000 / 4096 = 430.66, returned as
    ''' "431".
    ''' </summary>
    Function ConvertTimeToSyncWords(ByVal s As String) As String
        'Index of the DTS frame (every 4096 bytes of the 44.1 kHz 16-bit stereo carrier) at a time
        Return CStr(Round(ConvertTimeToSec(s) * 44100 * 4 / 4096))
    End Function
#End Region

#Region "Form Functions"
    Public Shared Sub AdjustPositionOnScreen(ByRef dLeft As Double, ByRef dTop As Double)
        'Keeps the position inside the working area of the screen
        Dim rctArea As Rectangle = Screen.PrimaryScreen.WorkingArea
        ' Only the top-left corner is clamped, to between the area's left edge and one pixel
        ' inside its right edge. With a 0–1920 area, 2500 becomes 1919 and -40 becomes 0. The
        ' window can still reach past the right or bottom edge, and only the primary screen is
        ' considered.
        dLeft = Math.Max(rctArea.Left, Math.Min(dLeft, rctArea.Right - 1))
        dTop = Math.Max(rctArea.Top, Math.Min(dTop, rctArea.Bottom - 1))
    End Sub

    Private Sub CheckFileInstallation(ByVal strRelPath As String, ByRef strResult As String, ByRef blnResult As Boolean)
        ' This only ever clears blnResult, so the caller starts it at True and calls once per
        ' required file. strRelPath should begin with "\", because it is appended straight to
        ' glbAppDataPath; for example "\Encoding\tool.exe" reports the directory "\Encoding".
        If Not File.Exists(glbAppDataPath & strRelPath) Then
            blnResult = False
            strResult &= "-<" & ReturnFilename(strRelPath) & "> not found in " & glbAppDataPath & ReturnDirectoryName(strRelPath) & ". Re-install AudioMuxer." & vbCrLf
        End If
    End Sub

    Private Sub ShowMainForm()
        Me.Visible = True
        ' The owner is shown again, and the flag cleared, only when the minimized flag was set, so
        ' a second call leaves the owner alone.
        If AudioMuxer.glbWindowMinimized Then
            If Not Owner Is Nothing Then Owner.Visible = True
            AudioMuxer.glbWindowMinimized = False
        End If
    End Sub
#End Region

End Class

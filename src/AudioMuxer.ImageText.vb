' Part of the main form that picks audio files and builds per-track images and text.
' CreateImageText fills a template's %tag% placeholders and produces lines of the form
' "text|size|colour". DeriveTemplateAttrib and ConvertImageTextToSRTLine read that same "|"
' layout: the first turns a line into drawing parameters for DrawText, and the second keeps only
' the text for a subtitle entry. ResizeImage fits a source picture onto a fixed-size canvas, using
' the shared background brush and recording the picture's original size in glbImgDimensions.
' ResizeWhenNoEncode and SaveAs4bppBMP write finished bitmaps to disk as BMP files.
#Region " Imports "

Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.IO
Imports System.Environment
Imports System.Globalization
Imports AudioMuxer.clsUtils
Imports AudioMuxer.clsMP4Box
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Net.NetworkInformation
Imports AudioMuxer.My.Resources
Imports System.Media
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

#End Region


Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region " Variables "
    ''' <summary>
    ''' Fill brush used by ResizeImage for media canvases and for the "DEFAULT" image case; it must
    ''' be assigned before ResizeImage runs with ForMedia set or with a "DEFAULT" source.
    ''' </summary>
    Public Shared glbBackground As Brush

    ''' <summary>
    ''' Culture used to format the image file size in glbImgDimensions, so the decimal separator
    ''' does not depend on the user's regional settings.
    ''' </summary>
    Public Shared glbUSLocale As Globalization.CultureInfo

    ''' <summary>
    ''' Folder of the last accepted file selection; it is read from Environment.CurrentDirectory
    ''' right after the dialog closes.
    ''' </summary>
    Private AudioDirectory As String

    ''' <summary>
    ''' Remembers the filter entry last chosen in the audio dialog, so the next dialog opens on the
    ''' same file type.
    ''' </summary>
    Private glbAudioFileTypeIndex As Integer

    ''' <summary>
    ''' Written by ResizeImage each time a source image loads, as text giving the original width,
    ''' height and file size in KB.
    ''' </summary>
    Public Shared glbImgDimensions As String
    ''' <summary>
    ''' This path and glbNeroDecoderPath must both be non-empty before the AAC/M4A/MP4 entries
    ''' appear in the audio file filter.
    ''' </summary>
    Public Shared glbQaacPath As String
    Public Shared glbNeroDecoderPath As String

#End Region

#Region " Control Events "

    ''' <summary>
    ''' Shows a multi-select file dialog, passes the chosen files to AddAudioFilesToList, then
    ''' focuses the list and scrolls the selected node into view.
    ''' </summary>
    Private Sub SelectAudio_Click(ByVal sender As Object, _
                              ByVal e As System.EventArgs) _
                              Handles SelectAudio.Click

        Dim qAddedToList As Boolean

        With OpenFileDialog
            'populate properties
            .FilterIndex = glbAudioFileTypeIndex

            .FileName = ""
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DereferenceLinks = True

            .Tag = False

            Dim strFilter As String

            ' Uses the shorter filter when either decoder path is empty; `Or` evaluates both
            ' comparisons, which is harmless for plain string checks.
            If glbQaacPath = "" Or glbNeroDecoderPath = "" Then
                strFilter = "Compatible Audio Files (*.ac3, *.cpt, *.dts, *.dtshd, *.flac, *.mp3, *.thd, *.thd+ac3, *.wav)|" _
                            & "*.ac3;*.dts;*.cpt;*.dtshd;*.wav;*.mp3;*.flac;*.thd;*.thd+ac3" _
                            & "|AC3 Files (*.ac3)|*.ac3|DTS Files (*.cpt, *.dts)|*.dts;*.cpt|" _
                            & "DTSHD Files (*.dts, *.dtshd)|*.dts;*.dtshd|" _
                            & "DTSWav Files (*.wav)|*.wav|" _
                            & "Flac Files (*.flac)|*.flac|MP3 Files (*.mp3)|*.mp3|" _
                            & "TrueHD Files (*.thd, *.thd+ac3)|*.thd+ac3;*.thd|" _
                            & "Wav Files (*.wav)|*.wav"
            Else
                ' Extended filter with an extra AAC/ALAC group; because the group is second here,
                ' the same stored FilterIndex can select a different file type than it would in
                ' the short filter.
                strFilter = "Compatible Audio Files (*.aac, *.ac3, *.cpt, *.dts, *.dtshd, *.flac, *.m4a, *.mp3, *.mp4, *.thd, *.thd+ac3, *.wav)|" _
                            & "*.ac3;*.thd;*.thd+ac3;*.dts;*.cpt;*.dtshd;*.wav;*.mp3;*.flac;*.aac;*.mp4;*.m4a;*.thd;*.thd+ac3" _
                            & "|AAC/ALAC Files (*.aac, *.m4a, *.mp4)|*.aac;*.mp4;*.m4a|" _
                            & "AC3 Files (*.ac3)|*.ac3|DTS Files (*.cpt, *.dts)|*.dts;*.cpt|" _
                            & "DTSHD Files (*.dts, *.dtshd)|*.dts;*.dtshd|" _
                            & "DTSWav Files (*.wav)|*.wav|" _
                            & "Flac Files (*.flac)|*.flac|MP3 Files (*.mp3)|*.mp3|" _
                            & "TrueHD Files (*.thd, *.thd+ac3)|*.thd+ac3;*.thd|" _
                            & "Wav Files (*.wav)|*.wav"
            End If

            .Filter = strFilter

            .Multiselect = True
            ' With RestoreDirectory off, the process working directory stays at the folder the
            ' user browsed to, and the AudioDirectory assignment below relies on that.
            .RestoreDirectory = False
            .ShowHelp = True
            .ShowReadOnly = False
            .Title = "Select Audio files"
            .ValidateNames = True

            If .ShowDialog() = DialogResult.OK Then
                'save current directory selection
                glbAudioFileTypeIndex = .FilterIndex

                AudioDirectory = CurrentDirectory

                ' The second argument is passed as False for a dialog selection; the result is
                ' stored but not used further in this handler.
                qAddedToList = AddAudioFilesToList(.FileNames, False)

                'force focus
                AudioList.Focus()

                'automatically place cursor on first newly added entry
                If AudioList.SelectedNode IsNot Nothing Then
                    With AudioList.SelectedNode
                        .EnsureVisible()
                    End With

                    ' Sends a fixed window message to the tree control's handle after
                    ' EnsureVisible; the argument values are used as they stand.
                    SendMessage(AudioList.Handle, 276, CType(7, IntPtr), CType(0, IntPtr))
                End If
            End If
        End With

    End Sub

#End Region

#Region " Functions "
    ''' <summary>
    ''' Builds a subtitle text block from image text by keeping only the part before the first "|"
    ''' on each line. Empty text parts are skipped, and each kept line ends with CrLf. For example,
    ''' "Song|80%|Red" &amp; CrLf &amp; "|50%" becomes "Song" &amp; CrLf. If no text survives, the
    ''' result is a single CrLf, never an empty string.
    ''' </summary>
    Public Function ConvertImageTextToSRTLine(ByVal strImageText As String) As String

        Dim i As Integer
        Dim lines() As String
        Dim lineParts() As String
        Dim strTemp As String = ""


        lines = Split(strImageText, vbCrLf)

        For i = 0 To UBound(lines)
            ' Split always returns at least one element, so lineParts(0) exists even for an empty
            ' line.
            lineParts = Split(lines(i), "|")

            If lineParts(0) <> "" Then
                strTemp &= lineParts(0) & vbCrLf
            End If
        Next i


        If strTemp <> "" Then
            ConvertImageTextToSRTLine = strTemp
        Else
            ConvertImageTextToSRTLine = vbCrLf
        End If

    End Function

    ''' <summary>
    ''' Removes % signs and drops everything before the first kept character and after the last one,
    ''' whether that is spaces or %tag% content. Spaces and characters inside a tag are held in
    ''' strBuffer and only written out once a later kept character arrives. For example, "%artist%
    ''' Live %x%" gives "Live". A lone unmatched % switches removal mode on until the next %.
    ''' </summary>
    Public Function ResolveRemainingTags(ByVal strWithTags As Object) As String

        Dim intIndex As Integer
        Dim chrRead As Char
        Dim strCleanedUp As String = ""
        Dim strBuffer As String = ""
        Dim QReplaceSpace As Boolean = False
        Dim QRemove As Boolean = False

        'loop for all characters and ascertain whether they are inside text to retain
        'or inside %% to remove
        For intIndex = 1 To Len(strWithTags)
            ' Mid is 1-based, which is why the loop runs from 1 to Len rather than from 0.
            chrRead = CChar(Mid(strWithTags, intIndex, 1))

            If chrRead <> "%" Then
                'check if we are at the end of %tag%
                If Not QRemove Then
                    'check if we are in a space
                    If chrRead <> " " Then
                        'add buffer if needed
                        If QReplaceSpace Then
                            strCleanedUp &= strBuffer
                        End If

                        'keep character
                        strCleanedUp &= chrRead
                        strBuffer = ""
                        QReplaceSpace = True
                    Else
                        strBuffer &= chrRead
                    End If
                Else
                    'accumulate for buffering
                    strBuffer &= chrRead
                End If
            Else
                'check if we are at the end of a %tag%
                If Not QRemove Then
                    'start tag - just change flag
                    QRemove = True
                Else
                    'end tag - so turn flag off
                    QRemove = False
                End If
            End If
        Next intIndex

        ' Trim is applied at the end, although leading and trailing buffered content has already
        ' been dropped by the buffering logic.
        ResolveRemainingTags = strCleanedUp.Trim

    End Function

    ''' <summary>
    ''' Expands a display template for the track at position iIndex in the CrLf-separated strTracks
    ''' list. It first replaces the relative-title tags, then the fixed metadata tags, then turns
    ''' %cr% into line breaks. Each resulting line is cleaned, and anything after "|" is kept
    ''' verbatim as size and colour attributes. When the template is disabled, it returns an empty
    ''' string.
    ''' </summary>
    Public Function CreateImageText(ByVal strArtist As String, ByVal strAlbum As String, _
                                    ByVal strDate As String, ByVal strGenre As String, _
                                    ByVal strComment As String, ByVal strTitle As String, _
                                    ByVal strTrackNumber As String, _
                                    ByVal strTemplate As String, ByVal strTracks As String, _
                                    ByVal iIndex As Integer, ByVal xTemplateEnabled As Boolean) As String

        Dim i As Integer
        Dim iTrackPosition As Integer
        Dim strTag As String = ""
        Dim strImageText As String = ""

        Dim strCleanedUpString As String

        Dim lines() As String
        Dim strTitles() As String
        Dim astrLineParts() As String

        If xTemplateEnabled Then
            strTitles = Split(strTracks, vbCrLf)

            If strTemplate.Contains("%titleprev") Then
                ' Walks backwards from the track just before the current one. The distance iIndex
                ' - i becomes a two-digit tag number, so with iIndex = 3, i = 2 replaces
                ' %titleprev01% with titles(2), and i = 0 replaces %titleprev03% with titles(0).
                For i = iIndex - 1 To 0 Step -1
                    iTrackPosition = iIndex - i
                    ' Format "0#" always gives at least two digits, so tags must be written as
                    ' %titleprev01%, not %titleprev1%.
                    strTag = "%titleprev" & Format(iTrackPosition, "0#") & "%"

                    ' iIndex must be within the bounds of strTitles, otherwise strTitles(i) throws
                    ' here or in the titlenext loop.
                    strTemplate = strTemplate.Replace(strTag, strTitles(i))
                Next i
            End If

            If strTemplate.Contains("%titlenext") Then
                ' Same scheme looking forward: with iIndex = 3, i = 4 fills %titlenext01%. A tag
                ' that points past the last track is left in place and later stripped by
                ' ResolveRemainingTags.
                For i = iIndex + 1 To UBound(strTitles)
                    iTrackPosition = i - iIndex
                    strTag = "%titlenext" & Format(iTrackPosition, "0#") & "%"

                    strTemplate = strTemplate.Replace(strTag, strTitles(i))
                Next i
            End If

            ' These exact-match replacements run after the relative tags. "%title%" cannot match
            ' inside "%titleprev01%" because it needs the closing % right after "title".
            strTemplate = strTemplate.Replace("%artist%", strArtist)
            strTemplate = strTemplate.Replace("%album%", strAlbum)

            strTemplate = strTemplate.Replace("%date%", strDate)
            strTemplate = strTemplate.Replace("%genre%", strGenre)
            strTemplate = strTemplate.Replace("%comment%", strComment)

            strTemplate = strTemplate.Replace("%tracknumber%", strTrackNumber)
            strTemplate = strTemplate.Replace("%title%", strTitle)

            ' %cr% is expanded before the split so that it creates separate lines, each with its
            ' own "|" attributes.
            strTemplate = strTemplate.Replace("%cr%", vbCrLf)

            lines = Split(strTemplate, vbCrLf)

            strTemplate = ""

            For i = 0 To UBound(lines)
                astrLineParts = Split(lines(i), "|")

                ' Only the text part is passed through tag cleanup; size and colour fields after
                ' "|" must keep their literal % signs, for example "80%".
                strCleanedUpString = ResolveRemainingTags(astrLineParts(0).Trim)


                ' The first line is assigned without a leading CrLf, so the line count stays the
                ' same as in the expanded template.
                If i = 0 Then
                    strTemplate = strCleanedUpString
                Else
                    strTemplate &= vbCrLf & strCleanedUpString
                End If


                For intTagIndex = 1 To UBound(astrLineParts)
                    strTemplate &= "|" & astrLineParts(intTagIndex)
                Next
            Next i

            CreateImageText = strTemplate
        Else
            CreateImageText = ""
        End If

    End Function


    ''' <summary>
    ''' Returns a new tgtWidth x tgtHeight 32-bit canvas with the image from the first " | " field
    ''' of strSrcImage drawn centred on it. The canvas is filled first, with glbBackground for media
    ''' use or fully transparent otherwise. A missing file or any load or draw error leaves just
    ''' that fill. The caller owns, and must dispose, the returned bitmap.
    ''' </summary>
    Public Function ResizeImage(ByVal strSrcImage As String, _
                            ByVal tgtWidth As Integer, _
                            ByVal tgtHeight As Integer, _
                            ByVal PropResize As Boolean, ByVal ForMedia As Boolean, _
                            ByVal xWidescreen As Boolean) As Bitmap

        Dim qSuccess As Boolean

        Dim graphic As Bitmap
        Dim image As Bitmap
        Dim thumb As Bitmap

        Dim gGraphic As Graphics

        Dim iOffsetY As Integer
        Dim iOffsetX As Integer

        Dim dScaleX As Double
        Dim dScaleY As Double
        Dim dScale As Double
        Dim dImageSizeKB As Double

        Dim iResizedWidth As Integer
        Dim iResizedHeigth As Integer

        Dim tgtThumb() As String

        Dim FileHandle As FileInfo

        graphic = New Bitmap(tgtWidth, tgtHeight, PixelFormat.Format32bppArgb)

        gGraphic = Graphics.FromImage(graphic)

        If ForMedia Then
            gGraphic.FillRectangle(glbBackground, _
                                    0, 0, _
                                    graphic.Width, graphic.Height)
        Else
            ' Alpha 0 makes the non-media canvas transparent, so only the picture pixels end up
            ' visible.
            gGraphic.FillRectangle(New SolidBrush(Color.FromArgb(0, 0, 0, 0)), _
                        0, 0, _
                        graphic.Width, graphic.Height)
        End If

        ' Only the text before the first " | " is used as the file path; the rest of the string is
        ' ignored here.
        tgtThumb = Split(strSrcImage, " | ")

        If tgtThumb(0) <> "DEFAULT" Then
            If Not File.Exists(tgtThumb(0)) Then
                qSuccess = False
            Else
                Try
                    'populate thumbnail properties
                    FileHandle = New FileInfo(tgtThumb(0))

                    dImageSizeKB = CDbl(FileHandle.Length / 1024)

                    ' Replacing backslashes with the platform separator lets Windows-style paths
                    ' open where a different separator is used.
                    image = New Bitmap(tgtThumb(0).Replace("\"c, Path.DirectorySeparatorChar))

                    glbImgDimensions = "(Size Original" & " - W: " & Trim(Str(image.Width)) _
                                        & " x H: " & Trim(Str(image.Height)) _
                                        & " -- " & dImageSizeKB.ToString("0.00", glbUSLocale) & " KB)"

                    'resample as necessary
                    If PropResize Then
                        ' `/` on Integers gives a Double in VB, so the scale factors are
                        ' fractional, for example 640 / 1000 = 0.64.
                        dScaleX = CDbl(tgtWidth / image.Width)
                        dScaleY = CDbl(tgtHeight / image.Height)

                        If ForMedia Then
                            ' For widescreen media with a landscape source, width scaling is tried
                            ' first. If that leaves the picture shorter than the target, height
                            ' scaling is used instead. For example, a 1000x500 source on 640x480
                            ' gives 0.64 * 500 = 320 < 480, so the scale becomes 0.96 and the
                            ' result is 960x480, which overflows the width.
                            If xWidescreen Then
                                If image.Width > image.Height Then
                                    'compare both and determine max scaling factor if not oversized
                                    dScale = dScaleX
                                    If (dScale * image.Height) < tgtHeight Then
                                        dScale = dScaleY
                                    End If
                                Else
                                    dScale = dScaleY
                                End If

                            Else
                                dScale = dScaleY
                            End If
                        Else
                            'bring to height
                            If dScaleY < dScaleX Then
                                dScale = dScaleY
                            Else
                                dScale = dScaleX
                            End If
                        End If

                        ' Capping the scale at 1 means small pictures are never enlarged, only
                        ' centred at their own size.
                        If dScale > 1 Then
                            dScale = 1
                        End If

                        iResizedWidth = CInt(dScale * image.Width)
                        iResizedHeigth = CInt(dScale * image.Height)
                    Else
                        'force resize to THUMBWIDTH*THUMBHEIGTH
                        iResizedWidth = tgtWidth
                        iResizedHeigth = tgtHeight
                    End If

                    thumb = New Bitmap(iResizedWidth, iResizedHeigth, PixelFormat.Format32bppArgb)

                    With Graphics.FromImage(thumb)

                        .TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                        .SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                        .PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                        .InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                        .DrawImage(image, New Rectangle(0, 0, iResizedWidth, iResizedHeigth), _
                                                        New Rectangle(0, 0, image.Width, image.Height), _
                                                        GraphicsUnit.Pixel)
                    End With

                    ' A negative offset means the resized picture is larger than the canvas on
                    ' that axis.
                    iOffsetX = graphic.Width - thumb.Width
                    iOffsetY = graphic.Height - thumb.Height

                    Dim iPosX, iPosY As Integer

                    'center horizontally (X)
                    iPosX = CInt(Math.Abs(Int(iOffsetX / 2)))

                    'center vertically (Y)
                    iPosY = CInt(Math.Abs(Int(iOffsetY / 2)))

                    ' When an axis overflows, the picture is placed at 0 on that axis, so the
                    ' overflow is cut from the right or bottom. In the 960x480 example, the
                    ' picture starts at x = 0 and its rightmost 320 pixels fall outside the
                    ' canvas.
                    If iOffsetX >= 0 Then
                        If iOffsetY >= 0 Then
                            gGraphic.DrawImage(thumb, New Point(iPosX, iPosY))
                        Else
                            gGraphic.DrawImage(thumb, New Point(iPosX, 0))
                        End If
                    Else
                        If iOffsetY >= 0 Then
                            gGraphic.DrawImage(thumb, New Point(0, iPosY))
                        Else
                            ' When both axes overflow, a source region offset by half the overflow
                            ' is drawn into the full canvas rectangle.
                            gGraphic.DrawImage(thumb, New Rectangle(0, 0, graphic.Width, graphic.Height), _
                                                    New Rectangle(iPosX, iPosY, graphic.Width + iPosX, graphic.Height + iPosY), _
                                                    GraphicsUnit.Pixel)
                        End If
                    End If

                    image.Dispose()
                    thumb.Dispose()
                Catch ex As Exception

                End Try
            End If
        Else
            ' "DEFAULT" means no picture: the canvas is refilled with the background brush, even
            ' when ForMedia is False and it had been made transparent.
            gGraphic.FillRectangle(glbBackground, _
                            0, 0, _
                            graphic.Width, graphic.Height)
        End If

        ResizeImage = graphic

    End Function

    ''' <summary>
    ''' Stretches srcBMP to exactly iWidth x iHeigth, ignoring aspect ratio, and saves it as a
    ''' 24-bit BMP. SaveAs4bppBMP reads its source at three bytes per pixel, so it needs 24-bit
    ''' input like this. Any save error is swallowed without notice.
    ''' </summary>
    Public Sub ResizeWhenNoEncode(ByVal srcBMP As Bitmap, ByVal iWidth As Integer, ByVal iHeigth As Integer, _
                                  ByVal strFilename As String)

        'used primarily for ChapterDesigner

        Dim bMapOut As Bitmap

        bMapOut = New Bitmap(iWidth, iHeigth, PixelFormat.Format24bppRgb)

        With Graphics.FromImage(bMapOut)
            .TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            .SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            .PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            .InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            'rescale image

            .DrawImage(srcBMP, New Rectangle(0, 0, bMapOut.Width, bMapOut.Height), New Rectangle(0, 0, srcBMP.Width, srcBMP.Height), GraphicsUnit.Pixel)

            Try
                'save resized image as Bmp image
                bMapOut.Save(strFilename.Replace("\"c, Path.DirectorySeparatorChar), ImageFormat.Bmp)

            Catch ex As Exception

            End Try

            ' Disposes only the Graphics object; bMapOut is left to the garbage collector after
            ' the save.
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Builds the text as a GraphicsPath, shrinking the font when auto-size is on until it fits the
    ''' width and height limits, then paints it in the chosen outline style. The final size,
    ''' position and font size are returned through the ByRef arguments so the caller can lay out
    ''' other elements. Empty text is measured as "A" so the caller still gets a line height, but
    ''' nothing is drawn.
    ''' </summary>
    Public Sub DrawText(ByVal TextToDraw As String, _
                        ByRef gGraphics As Graphics, _
                        ByRef TextWidth As Integer, ByRef TextHeight As Integer, ByRef TextFontSize As Integer, _
                        ByRef TextPosX As Integer, ByRef TextPosY As Integer, _
                        ByVal iPointX As Integer, ByVal iPointY As Integer, _
                        ByVal xOutline As Color, ByVal vAlign As StringAlignment, ByVal hAlign As StringAlignment, _
                        ByVal xFont As Font, ByVal xFontAutoSize As Boolean, _
                        ByVal iSafeAreaPerc As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer, _
                        ByVal xOutlineAsBrush As Brush, ByVal xOutlineType As String, ByVal xFill As Brush, _
                        ByVal iFontSize As Integer, _
                        ByVal xThumbPresent As Boolean, ByVal xThumbOnSamePos As Boolean, ByVal xThumbWidth As Integer)

        Dim Point As New Point(iPointX, iPointY)
        ' The shadow path is the same text shifted 2 pixels right and down.
        Dim PointShadow As New Point(iPointX + 2, iPointY + 2)

        Dim tGraphicsPath As Drawing2D.GraphicsPath
        Dim tShadowGraphicsPath As Drawing2D.GraphicsPath
        Dim strfrmt As New StringFormat

        Dim xPen As Pen
        Dim xThickPen As Pen

        Dim iMaxAdmissableFontWidth As Integer
        Dim iEstimSafeAreaHorizPixels As Integer

        Dim bEmptyText As Boolean = False

        tGraphicsPath = New Drawing2D.GraphicsPath
        tShadowGraphicsPath = New Drawing2D.GraphicsPath

        xPen = New Pen(xOutline, 1)
        xPen.Alignment = Drawing2D.PenAlignment.Outset

        xThickPen = New Pen(xOutlineAsBrush, 1)
        xThickPen.Alignment = Drawing2D.PenAlignment.Outset


        ' StringFormat.Alignment sets horizontal placement and LineAlignment sets vertical
        ' placement; here they receive vAlign and hAlign respectively.
        strfrmt.Alignment = vAlign
        strfrmt.LineAlignment = hAlign

        If TextToDraw = "" Then
            TextToDraw = "A"
            bEmptyText = True
        End If

        tGraphicsPath.AddString(TextToDraw, xFont.FontFamily, CInt(xFont.Style), iFontSize, Point, strfrmt)
        tShadowGraphicsPath.AddString(TextToDraw, xFont.FontFamily, CInt(xFont.Style), iFontSize, PointShadow, strfrmt)

        'tweaking calculation of safe area
        iEstimSafeAreaHorizPixels = CInt(iSafeAreaPerc / 100 * iWidth)

        ' With a thumbnail beside the text, the allowed width also loses three margins and the
        ' thumbnail width: 720 - 216 - 100 = 404 for a 100-pixel thumbnail. Without a thumbnail,
        ' it is 720 - 72 = 648.
        If xThumbPresent And xThumbOnSamePos Then
            'as thumbnail is top-aligned, and drawn on the top-right corner of text safe area, the 
            'relevant calcultion will be : 3 x iEstimSafeAreaHorizPixels + xThumbWidth
            iMaxAdmissableFontWidth = iWidth - (3 * iEstimSafeAreaHorizPixels) - xThumbWidth
        Else
            iMaxAdmissableFontWidth = iWidth - iEstimSafeAreaHorizPixels
        End If

        ' The height limit is (100 - iSafeAreaPerc)% of iHeight, for example 432 of 480 pixels at
        ' 10%. The font shrinks by one point per pass and stops at size 1 even if the text still
        ' does not fit.
        Do While xFontAutoSize And ((tGraphicsPath.GetBounds.Width > iMaxAdmissableFontWidth) Or (tGraphicsPath.GetBounds.Height > (100 - iSafeAreaPerc) / 100 * iHeight)) And (iFontSize > 1)
            'repetitively shrink font until bounds are okay
            tGraphicsPath.Reset()
            tShadowGraphicsPath.Reset()

            iFontSize = iFontSize - 1

            tGraphicsPath.AddString(TextToDraw, xFont.FontFamily, CInt(xFont.Style), iFontSize, Point, strfrmt)
            tShadowGraphicsPath.AddString(TextToDraw, xFont.FontFamily, CInt(xFont.Style), iFontSize, PointShadow, strfrmt)
        Loop

        ' The reported bounds come from the path without the 2-pixel shadow offset.
        TextHeight = CInt(tGraphicsPath.GetBounds.Height)
        TextWidth = CInt(tGraphicsPath.GetBounds.Width)
        TextFontSize = iFontSize

        TextPosX = CInt(tGraphicsPath.GetBounds.Location.X)
        TextPosY = CInt(tGraphicsPath.GetBounds.Location.Y)

        If Not bEmptyText Then
            ' "Outline" fills the text and strokes it with a 1-pixel pen. "Shadow" paints the
            ' offset copy first so it sits behind. "Subtitle" combines a stroked shadow with an
            ' outlined main text. Any other value gives a plain fill.
            Select Case xOutlineType
                Case "Outline"
                    gGraphics.FillPath(xFill, tGraphicsPath)
                    gGraphics.DrawPath(xPen, tGraphicsPath)
                Case "Shadow"
                    gGraphics.FillPath(xOutlineAsBrush, tShadowGraphicsPath)
                    gGraphics.FillPath(xFill, tGraphicsPath)
                Case "Subtitle"
                    gGraphics.FillPath(xOutlineAsBrush, tShadowGraphicsPath)
                    gGraphics.DrawPath(xThickPen, tShadowGraphicsPath)
                    gGraphics.FillPath(xFill, tGraphicsPath)
                    gGraphics.DrawPath(xPen, tGraphicsPath)
                Case Else
                    gGraphics.FillPath(xFill, tGraphicsPath)
            End Select
        End If

    End Sub


    ''' <summary>
    ''' Parses a "text|size%|colour" line into drawing parameters. The base font size is the font's
    ''' size times MultFactor, truncated. A size field scales that by a percentage, so 20 * 1.5 = 30
    ''' and "80%" gives Int(30 * 0.8) = 24. An unparsable size leaves the base size unchanged.
    ''' </summary>
    Public Sub DeriveTemplateAttrib(ByVal strToParse As String, ByRef strToDraw As String, ByRef iFontSize As Integer, _
                                    ByRef xFill As Brush, _
                                    ByVal xFont As Font, ByVal MultFactor As Single)

        Dim pctSize As Double
        Dim lineparts() As String

        lineparts = Split(strToParse, "|")

        strToDraw = lineparts(0).Trim

        iFontSize = CInt(Int(xFont.Size * MultFactor))

        If UBound(lineparts) > 0 Then
            If Double.TryParse(lineparts(1).Trim.Replace("%", ""), pctSize) Then
                iFontSize = CInt(Int(iFontSize * (pctSize / 100)))
            End If

            ' A colour is applied only when there are exactly three fields and the third is not
            ' "default". Otherwise the caller's brush in xFill is kept.
            If UBound(lineparts) = 2 Then
                If lineparts(2) <> "default" Then
                    xFill = ConvertToBrush(lineparts(2).Trim)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Maps a VB RGB value (red + green * 256 + blue * 65536) to an index in the four-entry palette
    ''' set up in SaveAs4bppBMP. 255 is pure red, 16711680 pure blue and 0 black; any colour not
    ''' listed falls back to index 0, white.
    ''' </summary>
    Public Function DeriveColorIndex(ByVal iColor As Integer) As Byte
        'replicates imagemagick bitmap colormap

        Select Case iColor
            Case 16777215   'White
                DeriveColorIndex = 0
            Case 255    'Red
                DeriveColorIndex = 1
            Case 16711680   'Blue
                DeriveColorIndex = 2
            Case 0
                DeriveColorIndex = 3
            Case Else
                DeriveColorIndex = 0
        End Select

    End Function

    Public Sub SaveAs4bppBMP(ByVal strFilename As String, ByVal SrcBMP As Bitmap)
        'http://stackoverflow.com/questions/18135963/how-to-set-individual-bits-of-a-byte-subrange-of-that-byte-in-a-bitarray-c-sh
        'http://msdn2.microsoft.com/en-us/library/system.collections.bitarray.and(vs.71).aspx
        'http://msdn2.microsoft.com/en-us/library/system.collections.bitarray.or(vs.71).aspx
        'http://msdn2.microsoft.com/en-us/library/system.collections.bitarray.xor(vs.71).aspx

        ' or alternatively used bitabler version:
        'http://www.vbforums.com/showthread.php?129269-High-Performance-***(or)-cula-and-***-cula-(xor)-cula-BitArrays

        Dim target As Bitmap
        Dim targetLock As BitmapData

        Dim sourceLock As BitmapData

        Dim targetOffset As Integer

        Dim x, y As Integer

        Dim iColorTgt1, iColorTgt2 As Byte

        Dim targetbyte, xTempByte As Byte

        Dim colorPallette As ColorPalette

        ' Converts a bitmap to a 4-bit indexed BMP that uses only white, red, blue and black, in
        ' that palette order, matching DeriveColorIndex. Each pair of source pixels is packed into
        ' one byte, left pixel in the high nibble.
        target = New Bitmap(SrcBMP.Width, SrcBMP.Height, PixelFormat.Format4bppIndexed)

        ' Palette returns a copy, so it must be edited and then assigned back for the entries to
        ' take effect.
        colorPallette = target.Palette

        colorPallette.Entries(0) = Color.White
        colorPallette.Entries(1) = Color.Red
        colorPallette.Entries(2) = Color.Blue
        colorPallette.Entries(3) = Color.Black

        target.Palette = colorPallette

        sourceLock = SrcBMP.LockBits(New Rectangle(0, 0, SrcBMP.Width, SrcBMP.Height), _
                                     ImageLockMode.ReadOnly, _
                                     SrcBMP.PixelFormat)

        targetLock = target.LockBits(New Rectangle(0, 0, target.Width, target.Height), _
                                    ImageLockMode.WriteOnly, _
                                    target.PixelFormat)

        For y = 0 To SrcBMP.Height - 1

            x = 0
            Do While x < SrcBMP.Width
                'read one byte (2 pixels)
                targetOffset = CInt(y * sourceLock.Stride + x * 3)

                iColorTgt1 = DeriveColorIndex(RGB(Marshal.ReadByte(sourceLock.Scan0, targetOffset + 2), _
                                                Marshal.ReadByte(sourceLock.Scan0, targetOffset + 1), _
                                                Marshal.ReadByte(sourceLock.Scan0, targetOffset)))
                x += 1

                targetOffset = CInt(y * sourceLock.Stride + x * 3)
                iColorTgt2 = DeriveColorIndex(RGB(Marshal.ReadByte(sourceLock.Scan0, targetOffset + 2), _
                                                Marshal.ReadByte(sourceLock.Scan0, targetOffset + 1), _
                                                Marshal.ReadByte(sourceLock.Scan0, targetOffset)))

                ' First pixel in the high nibble: indices 1 (red) and 3 (black) pack to 0x13.
                targetbyte = CByte(iColorTgt1 << 4 Or iColorTgt2)

                'write the packed byte at targetOffset and advance by 2 pixels
                targetOffset = CInt(y * targetLock.Stride + (x - 1) / 2)
                Marshal.WriteByte(targetLock.Scan0, targetOffset, targetbyte)
                x += 1
            Loop
        Next 'y
        ' Both bitmaps must be unlocked before saving; any save error is then swallowed without
        ' notice.
        SrcBMP.UnlockBits(sourceLock)

        target.UnlockBits(targetLock)

        Try
            'save image as Bmp image
            target.Save(strFilename.Replace("\"c, Path.DirectorySeparatorChar), ImageFormat.Bmp)

        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class

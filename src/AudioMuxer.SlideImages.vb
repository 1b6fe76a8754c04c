' Renders one text slide for an audio track into a bitmap and prepares the side files used for
' muxing. CreateBMPImages picks a frame size from the SD or HD settings and builds a canvas from a
' background brush or from a resized, optionally blurred, background picture that is cached on
' disk. It then draws the text rows outward from the chosen anchor, places an optional thumbnail,
' and saves a BMP; for DVD it also saves a subtitle bitmap. InitialiseMuxFile opens the shared
' StreamWriter fields and writes their first lines, calling InitialiseDVDSubFile, whose color
' entries match the subtitle drawing colors. GenerateTrackInfo folds each track's tags into shared
' album values, and shared glb fields carry state between calls and to the blur dialog.
Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These shared flags are read by InitialiseMuxFile and InitialiseDVDSubFile, not passed to
    ''' them, so they must be set before those run. CreateBMPImages ignores them and uses its own
    ''' xNTSCVideo and xWideScreen arguments instead.
    ''' </summary>
    Public Shared glbWideScreen As Boolean
    Public Shared glbNTSCVideo As Boolean

    ''' <summary>
    ''' Writers for the muxing side files. InitialiseMuxFile opens all of them together, overwriting
    ''' any earlier contents, and other members of the class write to them afterwards.
    ''' </summary>
    Private oMuxBatch As StreamWriter
    Private oFramesFile As StreamWriter
    Private oChaptersMKV As StreamWriter
    Private oMuxBatchMKV As StreamWriter
    Private oQpFile As StreamWriter
    Private oChapterFrameFile As StreamWriter
    Private oSubtitleFile As StreamWriter
    Private oSubtitleFileDVD As StreamWriter
    ''' <summary>
    ''' Root folder that holds the Encoding and Muxing subfolders used here. It must be set before
    ''' any method in this class builds a path from it.
    ''' </summary>
    Public Shared glbAppDataPath As String
    ''' <summary>
    ''' glbBitmap and glbDisplayText are how CreateBMPImages hands the resized background and its
    ''' file name to the ProgressBlur dialog. The blurred result comes back through glbBitmap.
    ''' </summary>
    Public Shared glbBitmap As Bitmap
    ''' <summary>
    ''' Both must be assigned before InitialiseMuxFile runs. The SRT writer uses the UTF-8 encoding
    ''' and every other writer uses the Latin-1 one.
    ''' </summary>
    Public Shared glbLatin1Encoding, glbUTF8Encoding As System.Text.Encoding

    Public Shared glbNameOfOutputFile As String
    Public Shared glbDisplayText As String
    ''' <summary>
    ''' GenerateTrackInfo builds this as one time string per track, joined by CRLF, in the same
    ''' order as the lines in glbTagTracks.
    ''' </summary>
    Public Shared glbTrackTimes As String
    ''' <summary>
    ''' Path of the background picture currently cached in Encoding\TmpThumbBack.bmp. It is set to
    ''' "" after a failed save, so no later call can match the cache.
    ''' </summary>
    Public Shared glbNameOfImageFile As String


    ''' <summary>
    ''' Builds one slide and writes it to strFilename. strSrcImage is "background | thumbnail",
    ''' where each part is a path or "DEFAULT". strTextToPrint holds CRLF-separated rows, and a row
    ''' counts as blank when its first "|" field is blank. Orientation, alignment and thumbnail
    ''' positions are compared exactly with "Top", "Center", "Bottom", "Left" and "Right"; any other
    ''' spelling leaves that coordinate at 0. Exceptions while loading the background or saving
    ''' images are swallowed.
    ''' </summary>
    Public Sub CreateBMPImages(ByVal strFilename As String, ByVal strTextToPrint As String, ByVal strSrcImage As String, _
                               ByVal xOutline As Color, ByVal xOutlineAsBrush As Brush, ByVal xOutlineType As String, _
                               ByVal xBackground As Brush, ByVal xFill As Brush, _
                               ByVal xFont As Font, ByVal xOrientation As String, ByVal xNTSCVideo As Boolean, ByVal xWideScreen As Boolean, _
                               ByVal xEncode As Boolean, ByVal xFontAutoSize As Boolean, ByVal xForDVD As Boolean, _
                               ByVal xHDSize As Integer, ByVal xAlignment As String, _
                               ByVal xThumbWidth As Integer, ByVal xThumbHorPos As String, ByVal xThumbVertPos As String, _
                               ByVal xThumbRounded As Boolean, ByVal xThumbReflection As Boolean, _
                               ByVal xBlur As Boolean, ByVal xBlurValue As Integer, ByVal xForceGeneration As Boolean, _
                               ByVal xUpdateImageFilename As Boolean, ByVal xHD480WS As Boolean)

        Dim bHDBackImageAvailable As Boolean
        Dim oTextImage, oSubImage, oSavedBackImage, oPrevTextImage As System.Drawing.Bitmap
        Dim bSmallImage, bTempImage As Boolean
        Dim oBackImage, oSubGraph, oEmptyGraphics As System.Drawing.Graphics
        Dim align As StringAlignment
        Dim iCountTextRows As Integer, iCountRow As Integer, iNoOfRows As Integer
        Dim i As Integer, iShift As Integer
        Dim xFontsize As Integer
        Dim xMargin As Integer
        Dim i_Ver_Y_pos As Integer, i_Hor_X_pos As Integer, iVerMargin As Integer
        Dim i_Top_Y_pos As Integer
        Dim i_Bottom_Y_pos As Integer
        Dim xFirstRowVerPos As Integer, xLastRowVerPos As Integer
        Dim iCenterVerPos As Integer, iCenterRowHeight As Integer
        Dim i_Text_Left_X_pos As Integer
        Dim i_Text_Block_Height As Integer, i_Text_Rows_Height As Integer
        Dim i_SrcWidth As Integer, i_SrcHeight As Integer, iSubImageHeight As Integer
        Dim avDisplayLines() As String
        Dim avDisplayItems() As String
        Dim xTemplateText As String
        Dim iNoOfLSpaces As Integer

        i_Text_Block_Height = 0
        xTemplateText = ""
        bSmallImage = False
        bTempImage = False
        bHDBackImageAvailable = False

        ' SD sizes are computed in square pixels from the height. NTSC 480 gives 853 wide (16:9)
        ' or 640 (4:3), and PAL 576 gives 1024 or 768. The 720 set first is always replaced.
        If xHDSize = 0 Then
            i_SrcWidth = 720
            If xNTSCVideo Then
                i_SrcHeight = 480
            Else
                i_SrcHeight = 576
            End If
            If xWideScreen Then
                i_SrcWidth = VB.Int(i_SrcHeight / 9 * 16)
            Else
                i_SrcWidth = VB.Int(i_SrcHeight / 3 * 4)
            End If
        Else
            ' The HD height is used as given. A height of 480 is 853 wide only with xHD480WS and
            ' 720 wide otherwise, 720 is 1280 wide, and every other height, such as 1080, gets
            ' 1920.
            i_SrcHeight = xHDSize
            If xHDSize = 480 Then
                If xHD480WS Then
                    i_SrcWidth = VB.Int(i_SrcHeight / 9 * 16)
                Else
                    i_SrcWidth = 720
                End If
            ElseIf xHDSize = 720 Then
                i_SrcWidth = 1280
            Else
                i_SrcWidth = 1920
            End If


        End If
        ' Margins are 5 percent of each dimension: 1280x720 gives a 64 px side margin and a 36 px
        ' top and bottom margin. The side margin also serves as the left text position.
        xMargin = 5
        i_Text_Left_X_pos = CInt(xMargin / 100 * i_SrcWidth)
        iVerMargin = CInt(xMargin / 100 * i_SrcHeight)

        ' Part 0 is the background and part 1 the thumbnail. Part 1 exists only when the " | "
        ' separator appears, and the thumbnail code below runs only in that case.
        Dim avImageParts() As String = Split(strSrcImage, " | ")
        Dim oThumbImage, oReflectionThumb As System.Drawing.Bitmap
        Dim xRowFill As System.Drawing.Brush
        Dim xAlign As StringAlignment
        Dim NewDialog As ProgressBlur
        Dim xThumbHeight As Integer
        Dim xHorPosThumbnail As Integer, xVerPosThumbnail As Integer
        Dim xBmp As System.Drawing.Bitmap

        If UBound(avImageParts) > 0 Then
            bTempImage = True
            If avImageParts(1) <> "DEFAULT" Then
                If File.Exists(avImageParts(1)) Then
                    ' The source is opened only to read its size. The height keeps the aspect
                    ' ratio at xThumbWidth, so 600x400 at width 150 gives Int(400*0.25)=100, and
                    ' it is at least 1 so the bitmap can be created.
                    xBmp = New Bitmap(avImageParts(1))
                    xThumbHeight = VB.Int(xBmp.Height * (xThumbWidth / xBmp.Width))
                    If xThumbHeight = 0 Then xThumbHeight = 1
                    xBmp.Dispose()
                    TransformToRoundedCorners(ResizeImage(avImageParts(1), xThumbWidth, xThumbHeight, True, True, xWideScreen), xThumbRounded, xThumbReflection, oThumbImage, oReflectionThumb)
                Else
                    ' A missing thumbnail file becomes a placeholder filled with the background
                    ' brush, with width 1.6 times the height: 150 wide gives 93 high.
                    xThumbHeight = VB.Int(xThumbWidth / 1.6)
                    If xThumbHeight = 0 Then xThumbHeight = 1
                    xBmp = New Bitmap(xThumbWidth, xThumbHeight, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                    oEmptyGraphics = System.Drawing.Graphics.FromImage(xBmp)
                    oEmptyGraphics.FillRectangle(xBackground, New Rectangle(0, 0, xThumbWidth, xThumbHeight))
                    oEmptyGraphics.Dispose()
                    TransformToRoundedCorners(xBmp, xThumbRounded, xThumbReflection, oThumbImage, oReflectionThumb)
                    xBmp.Dispose()
                End If
            Else
                ' "DEFAULT" gives the same 1.6-ratio placeholder, but filled GhostWhite instead of
                ' the background brush.
                xThumbHeight = VB.Int(xThumbWidth / 1.6)
                If xThumbHeight = 0 Then xThumbHeight = 1
                xBmp = New Bitmap(xThumbWidth, xThumbHeight, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                oEmptyGraphics = System.Drawing.Graphics.FromImage(xBmp)
                oEmptyGraphics.FillRectangle(System.Drawing.Brushes.GhostWhite, New Rectangle(0, 0, xThumbWidth, xThumbHeight))
                oEmptyGraphics.Dispose()
                TransformToRoundedCorners(xBmp, xThumbRounded, xThumbReflection, oThumbImage, oReflectionThumb)
                xBmp.Dispose()
            End If

            ' bSmallImage marks a thumbnail in the text's own vertical band at its left or right
            ' side. Such a thumbnail is drawn after the text and lined up with the text block, and
            ' the text is shifted to make room. Any other thumbnail is drawn first at its fixed
            ' position, under the text.
            If xThumbVertPos = xOrientation AndAlso xThumbHorPos <> "Center" Then
                bSmallImage = True
            End If
        End If

        ' For centered text with a side thumbnail, the center moves away from the thumbnail by
        ' half of (margin + thumbnail width). At 1280 wide with a 64 px margin and a 150 px
        ' thumbnail on the left: 640+107=747, capped at 1280-64.
        If xAlignment = "Center" Then
            i_Hor_X_pos = VB.Int(i_SrcWidth / 2)
            If i_Hor_X_pos = 0 Then i_Hor_X_pos = 1
            If bTempImage And bSmallImage Then
                If xThumbHorPos = "Left" Then
                    i_Hor_X_pos = i_Hor_X_pos + VB.Int((i_Text_Left_X_pos + xThumbWidth) / 2)
                    i_Hor_X_pos = Math.Min(i_Hor_X_pos, i_SrcWidth - i_Text_Left_X_pos)
                ElseIf xThumbHorPos = "Right" Then
                    i_Hor_X_pos = i_Hor_X_pos - VB.Int((i_Text_Left_X_pos + xThumbWidth) / 2)
                    i_Hor_X_pos = Math.Max(i_Hor_X_pos, i_Text_Left_X_pos)
                End If
            End If
            xAlign = StringAlignment.Center
        ElseIf xAlignment = "Right" Then
            i_Hor_X_pos = i_Text_Left_X_pos
            If bTempImage And bSmallImage Then
                If xThumbHorPos = xAlignment Then
                    i_Hor_X_pos = i_Text_Left_X_pos * 2 + xThumbWidth
                End If
            End If
            i_Hor_X_pos = i_SrcWidth - i_Hor_X_pos
            i_Hor_X_pos = Math.Max(i_Hor_X_pos, i_Text_Left_X_pos)
            xAlign = StringAlignment.Far
        ElseIf xAlignment = "Left" Then
            i_Hor_X_pos = i_Text_Left_X_pos
            If bTempImage And bSmallImage Then
                If xThumbHorPos = xAlignment Then
                    i_Hor_X_pos = i_Text_Left_X_pos * 2 + xThumbWidth
                    i_Hor_X_pos = Math.Min(i_Hor_X_pos, i_SrcWidth - i_Text_Left_X_pos)
                End If
            End If
            xAlign = StringAlignment.Near
        End If

        ' The vertical anchor is the middle, the bottom margin line or the top margin line. The
        ' matching line alignment (Center, Far, Near) is passed to DrawText together with that y
        ' value.
        If xOrientation = "Center" Then
            i_Ver_Y_pos = VB.Int(i_SrcHeight / 2)
            If i_Ver_Y_pos = 0 Then i_Ver_Y_pos = 1
            align = StringAlignment.Center
        ElseIf xOrientation = "Bottom" Then
            i_Ver_Y_pos = i_SrcHeight - iVerMargin
            align = StringAlignment.Far
        ElseIf xOrientation = "Top" Then
            i_Ver_Y_pos = iVerMargin
            align = StringAlignment.Near
        End If
        i_Top_Y_pos = 0
        i_Bottom_Y_pos = 0
        xHorPosThumbnail = 0
        xVerPosThumbnail = 0
        ' Fixed thumbnail position, used as is when bSmallImage is off; with bSmallImage the
        ' vertical value is recomputed after the text is drawn. Center and right positions are
        ' clamped to the margins, e.g. right at 1280-64-150=1066.
        If bTempImage = True Then
            If xThumbHorPos = "Left" Then
                xHorPosThumbnail = i_Text_Left_X_pos
            ElseIf xThumbHorPos = "Center" Then
                xHorPosThumbnail = VB.Int(i_SrcWidth / 2) - VB.Int(xThumbWidth / 2)
                xHorPosThumbnail = Math.Max(xHorPosThumbnail, i_Text_Left_X_pos)
            ElseIf xThumbHorPos = "Right" Then
                xHorPosThumbnail = i_SrcWidth - i_Text_Left_X_pos - xThumbWidth
                xHorPosThumbnail = Math.Max(xHorPosThumbnail, i_Text_Left_X_pos)
            End If
            If xThumbVertPos = "Top" Then
                xVerPosThumbnail = iVerMargin
            ElseIf xThumbVertPos = "Center" Then
                xVerPosThumbnail = VB.Int(i_SrcHeight / 2) - VB.Int(xThumbHeight / 2)
                xVerPosThumbnail = Math.Max(xVerPosThumbnail, iVerMargin)
            ElseIf xThumbVertPos = "Bottom" Then
                xVerPosThumbnail = i_SrcHeight - iVerMargin - xThumbHeight
                xVerPosThumbnail = Math.Max(xVerPosThumbnail, iVerMargin)
            End If
        End If
        ' The canvas is always the computed frame size in 32-bit ARGB. It is filled with the
        ' background brush first, so a missing or failed background picture still leaves a full
        ' frame.
        oTextImage = New Bitmap(i_SrcWidth, i_SrcHeight, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        oBackImage = Graphics.FromImage(oTextImage)
        oBackImage.FillRectangle(xBackground, New Rectangle(0, 0, i_SrcWidth, i_SrcHeight))

        If avImageParts(0) <> "DEFAULT" Then
            If File.Exists(avImageParts(0)) Then
                Try
                    ' The cached background is reused only when it came from the same file,
                    ' regeneration is not forced, and its size equals the frame size. A size
                    ' mismatch falls through to a fresh resize.
                    If glbNameOfImageFile = avImageParts(0) And Not xForceGeneration AndAlso File.Exists(glbAppDataPath & "\Encoding\TmpThumbBack.bmp") Then
                        oSavedBackImage = New Bitmap((glbAppDataPath & "\Encoding\TmpThumbBack.bmp").Replace("\"c, Path.DirectorySeparatorChar))
                        If oSavedBackImage.Width = i_SrcWidth And oSavedBackImage.Height = i_SrcHeight Then
                            oBackImage.DrawImage(oSavedBackImage, New Point(0, 0))
                            bHDBackImageAvailable = True
                        End If
                        oSavedBackImage.Dispose()
                    End If
                    ' oTextImage is about to be replaced by the resized picture. The original
                    ' canvas is kept in oPrevTextImage and disposed once the Graphics object has
                    ' moved to the new bitmap.
                    If Not bHDBackImageAvailable Then
                        oPrevTextImage = oTextImage
                        oTextImage = ResizeImage(avImageParts(0), i_SrcWidth, i_SrcHeight, True, True, xWideScreen)
                        ' The blur runs in the modal ProgressBlur dialog. A copy of the resized
                        ' picture goes out in glbBitmap, and the result is copied back from
                        ' glbBitmap after the dialog closes.
                        If xBlur Then
                            glbDisplayText = avImageParts(0)
                            glbBitmap = New Bitmap(oTextImage)
                            NewDialog = New ProgressBlur
                            My.Forms.ProgressBlur.Owner = Me
                            My.Forms.ProgressBlur.ShowDialog()
                            My.Forms.ProgressBlur.Dispose()
                            oTextImage.Dispose()
                            oTextImage = New Bitmap(glbBitmap)
                        End If
                    End If
                    ' The Graphics object is rebuilt in both paths: after a resize it must draw on
                    ' the new bitmap, and after a cache hit it simply starts again on the same
                    ' one.
                    oBackImage.Dispose()
                    oBackImage = Graphics.FromImage(oTextImage)
                    If oPrevTextImage IsNot Nothing Then oPrevTextImage.Dispose()
                Catch ex As Exception
                End Try
            End If
        End If
        Try
            ' The cache is written before any text or thumbnail is drawn, so TmpThumbBack.bmp
            ' holds only the background. It is skipped when the cache was just reused, and a
            ' failed save clears glbNameOfImageFile so the old cache is not matched later.
            If Not bHDBackImageAvailable And xUpdateImageFilename Then
                oTextImage.Save((glbAppDataPath & "\Encoding\TmpThumbBack.bmp").Replace("\"c, Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Bmp)
                glbNameOfImageFile = avImageParts(0)
            End If
        Catch ex As Exception
            glbNameOfImageFile = ""
        End Try

        ' These quality settings apply to all text and thumbnails drawn through oBackImage below.
        oBackImage.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        oBackImage.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        oBackImage.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        oBackImage.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic


        xFontsize = xFont.Size
        ' A thumbnail that is not beside the text is drawn now, under the text. Its reflection
        ' goes 2 px below it.
        If bTempImage And Not bSmallImage Then
            oBackImage.DrawImage(oThumbImage, New Point(xHorPosThumbnail, xVerPosThumbnail))
            If xThumbReflection Then
                oBackImage.DrawImage(oReflectionThumb, New Point(xHorPosThumbnail, xVerPosThumbnail + oThumbImage.Height + 2))
            End If
        End If
        ' iNoOfRows holds the index of the last row, not the count. Trailing blank rows are
        ' dropped from the end; with two or more rows that are all blank it ends at -1 and no row
        ' is drawn. Leading blank rows are removed by shifting the array up one place at a time,
        ' stopping when row 0 has text or only one row remains.
        avDisplayLines = Split(strTextToPrint, vbCrLf)
        iNoOfRows = UBound(avDisplayLines)
        If iNoOfRows > 0 Then
            For i = UBound(avDisplayLines) To 0 Step -1
                avDisplayItems = Split(avDisplayLines(i), "|")
                If Trim(avDisplayItems(0)) <> "" Then Exit For
                iNoOfRows = i - 1
            Next
            avDisplayItems = Split(avDisplayLines(0), "|")
            Do While Trim(avDisplayItems(0)) = "" And iNoOfRows > 0
                For i = 1 To iNoOfRows
                    avDisplayLines(i - 1) = avDisplayLines(i)
                Next
                iNoOfRows = iNoOfRows - 1
                avDisplayItems = Split(avDisplayLines(0), "|")
            Loop
        End If
        ' Bottom-anchored text is drawn from the last row upward. Each row moves the anchor up by
        ' the value left in i_Text_Block_Height after DrawText. The extents of the first and last
        ' rows are recorded for placing a side thumbnail.
        If xOrientation = "Bottom" Then
            For iCountTextRows = iNoOfRows To 0 Step -1
                xRowFill = xFill
                DeriveTemplateAttrib(avDisplayLines(iCountTextRows), xTemplateText, xFontsize, xRowFill, xFont, 1)
                DrawText(xTemplateText, oBackImage, iNoOfLSpaces, i_Text_Rows_Height, i_Text_Block_Height, i_Top_Y_pos, i_Bottom_Y_pos, _
                         i_Hor_X_pos, i_Ver_Y_pos, _
                         xOutline, xAlign, align, xFont, xFontAutoSize, xMargin, i_SrcWidth, i_SrcHeight, xOutlineAsBrush, xOutlineType, _
                         xRowFill, xFontsize, bTempImage, bSmallImage, xThumbWidth)
                i_Ver_Y_pos = i_Ver_Y_pos - i_Text_Block_Height
                If iCountTextRows = iNoOfRows Then
                    xLastRowVerPos = i_Bottom_Y_pos + i_Text_Block_Height
                End If
                If iCountTextRows = 0 Then
                    xFirstRowVerPos = i_Bottom_Y_pos
                End If
            Next
        ElseIf xOrientation = "Top" Then
            ' Top-anchored text is drawn from the first row downward with the same step.
            For iCountTextRows = 0 To iNoOfRows
                xRowFill = xFill
                DeriveTemplateAttrib(avDisplayLines(iCountTextRows), xTemplateText, xFontsize, xRowFill, xFont, 1)
                DrawText(xTemplateText, oBackImage, iNoOfLSpaces, i_Text_Rows_Height, i_Text_Block_Height, i_Top_Y_pos, i_Bottom_Y_pos, _
                         i_Hor_X_pos, i_Ver_Y_pos, _
                         xOutline, xAlign, align, xFont, xFontAutoSize, xMargin, i_SrcWidth, i_SrcHeight, xOutlineAsBrush, xOutlineType, _
                         xRowFill, xFontsize, bTempImage, bSmallImage, xThumbWidth)
                i_Ver_Y_pos = i_Ver_Y_pos + i_Text_Block_Height
                If iCountTextRows = 0 Then
                    xFirstRowVerPos = i_Bottom_Y_pos
                End If
                If iCountTextRows = iNoOfRows Then
                    xLastRowVerPos = i_Bottom_Y_pos + i_Text_Block_Height
                End If
            Next
        ElseIf xOrientation = "Center" Then
            ' Centered text starts at the middle row, index Int(last/2). With rows 0..4, rows 2, 3
            ' and 4 go down from the center, then rows 1 and 0 go up. With rows 0..3 the downward
            ' pass starts at row 1.
            iCenterVerPos = i_Ver_Y_pos
            iCountRow = Math.Max(VB.Int(iNoOfRows / 2), 0)

            For iCountTextRows = iCountRow To iNoOfRows
                xRowFill = xFill
                DeriveTemplateAttrib(avDisplayLines(iCountTextRows), xTemplateText, xFontsize, xRowFill, xFont, 1)
                DrawText(xTemplateText, oBackImage, iNoOfLSpaces, i_Text_Rows_Height, i_Text_Block_Height, i_Top_Y_pos, i_Bottom_Y_pos, _
                         i_Hor_X_pos, i_Ver_Y_pos, _
                         xOutline, xAlign, align, xFont, xFontAutoSize, xMargin, i_SrcWidth, i_SrcHeight, xOutlineAsBrush, xOutlineType, _
                         xRowFill, xFontsize, bTempImage, bSmallImage, xThumbWidth)
                i_Ver_Y_pos = i_Ver_Y_pos + i_Text_Block_Height
                If iCountTextRows = iCountRow Then
                    iCenterRowHeight = i_Text_Block_Height
                    If iCountTextRows = 0 Then
                        xFirstRowVerPos = i_Bottom_Y_pos
                    End If
                End If
                If iCountTextRows = iNoOfRows Then
                    xLastRowVerPos = i_Bottom_Y_pos + i_Text_Block_Height
                End If
            Next
            ' The upward pass starts one middle-row height above the center, so it begins above
            ' the middle row.
            If iCountRow - 1 >= 0 Then
                i_Ver_Y_pos = iCenterVerPos - iCenterRowHeight
                For iCountTextRows = iCountRow - 1 To 0 Step -1
                    xRowFill = xFill
                    DeriveTemplateAttrib(avDisplayLines(iCountTextRows), xTemplateText, xFontsize, xRowFill, xFont, 1)
                    DrawText(xTemplateText, oBackImage, iNoOfLSpaces, i_Text_Rows_Height, i_Text_Block_Height, i_Top_Y_pos, i_Bottom_Y_pos, _
                             i_Hor_X_pos, i_Ver_Y_pos, _
                             xOutline, xAlign, align, xFont, xFontAutoSize, xMargin, i_SrcWidth, i_SrcHeight, xOutlineAsBrush, xOutlineType, _
                             xRowFill, xFontsize, bTempImage, bSmallImage, xThumbWidth)
                    i_Ver_Y_pos = i_Ver_Y_pos - i_Text_Block_Height
                    If iCountTextRows = 0 Then
                        xFirstRowVerPos = i_Bottom_Y_pos
                    End If
                Next
            End If
        End If

        ' A side thumbnail is lined up with the text block. At Bottom, its bottom meets the last
        ' row and, if the block is taller, it moves up by half the excess: rows spanning 500..680
        ' with a 100 px thumbnail give 680-100-40=540. Top mirrors this from the first row, and
        ' Center uses the block midpoint minus half the thumbnail height.
        If bTempImage Then
            If bSmallImage Then
                If xOrientation = "Bottom" Then
                    xVerPosThumbnail = xLastRowVerPos - xThumbHeight
                    If xLastRowVerPos - xFirstRowVerPos - xThumbHeight > 0 Then
                        xVerPosThumbnail = xVerPosThumbnail - VB.Int((xLastRowVerPos - xFirstRowVerPos - xThumbHeight) / 2)
                    End If
                ElseIf xOrientation = "Top" Then
                    xVerPosThumbnail = xFirstRowVerPos
                    If xLastRowVerPos - xFirstRowVerPos - xThumbHeight > 0 Then
                        xVerPosThumbnail = xVerPosThumbnail + VB.Int((xLastRowVerPos - xFirstRowVerPos - xThumbHeight) / 2)
                    End If
                ElseIf xOrientation = "Center" Then
                    xVerPosThumbnail = xFirstRowVerPos + VB.Int((xLastRowVerPos - xFirstRowVerPos) / 2) - VB.Int(xThumbHeight / 2)
                End If
                oBackImage.DrawImage(oThumbImage, New Point(xHorPosThumbnail, xVerPosThumbnail))
                If xThumbReflection Then
                    oBackImage.DrawImage(oReflectionThumb, New Point(xHorPosThumbnail, xVerPosThumbnail + oThumbImage.Height + 2))
                End If
            End If
        End If
        ' SD DVD output that is not re-encoded goes through ResizeWhenNoEncode at 720x480 or
        ' 720x576. Otherwise the image is saved as BMP at the frame size, and save errors are
        ' ignored.
        If xHDSize = 0 Then
            If Not xEncode And xForDVD Then
                If xNTSCVideo Then
                    ResizeWhenNoEncode(oTextImage, 720, 480, strFilename)
                Else
                    ResizeWhenNoEncode(oTextImage, 720, 576, strFilename)
                End If
            Else
                Try
                    oTextImage.Save(strFilename.Replace("\"c, Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Bmp)
                Catch ex As Exception
                End Try
                ' The DVD subtitle picture is drawn from the same rows with blank rows removed.
                ' After each shift, i is stepped back so the row moved into position i is checked
                ' as well.
                If xForDVD Then
                    align = StringAlignment.Far
                    xAlign = StringAlignment.Center
                    For i = 0 To iNoOfRows
                        If avDisplayLines(i).Trim = "" Then
                            For iShift = i + 1 To iNoOfRows
                                avDisplayLines(iShift - 1) = avDisplayLines(iShift)
                            Next
                            iNoOfRows = iNoOfRows - 1
                            If i <= iNoOfRows Then i = i - 1
                        End If
                    Next
                    ' The subtitle bitmap is 720 wide and 478 (NTSC) or 573 (PAL) rows high, which
                    ' fits the Pixel_Area ranges 0..477 and 0..572 written by
                    ' InitialiseDVDSubFile.
                    If xNTSCVideo Then
                        iSubImageHeight = i_SrcHeight - 2
                    Else
                        iSubImageHeight = i_SrcHeight - 3
                    End If
                    oSubImage = New Bitmap(720, iSubImageHeight, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    oSubGraph = System.Drawing.Graphics.FromImage(oSubImage)
                    oSubGraph.FillRectangle(System.Drawing.Brushes.White, New Rectangle(0, 0, 720, iSubImageHeight))
                    oSubGraph.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                    oSubGraph.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                    ' Subtitle rows are centered on x=360 and stacked upward from 91 percent of
                    ' the height (100 minus 1.8 times the 5 percent margin). For NTSC, 0.91*478
                    ' rounds to 435.
                    i_Hor_X_pos = 360
                    i_Ver_Y_pos = CInt((100 - (xMargin * 1.8)) / 100 * iSubImageHeight)
                    xRowFill = xFill
                    For i = iNoOfRows To 0 Step -1
                        ' The subtitle pass hands DeriveTemplateAttrib 0.9 where the frame rows
                        ' use 1. It draws only in black, blue and red on white, and passes False
                        ' for both thumbnail flags, so no room is kept for a thumbnail.
                        DeriveTemplateAttrib(avDisplayLines(i), xTemplateText, xFontsize, xRowFill, xFont, 0.9F)
                        DrawText(xTemplateText, oSubGraph, iNoOfLSpaces, i_Text_Rows_Height, i_Text_Block_Height, i_Top_Y_pos, i_Bottom_Y_pos, i_Hor_X_pos, i_Ver_Y_pos, _
                                 Color.Black, xAlign, align, xFont, xFontAutoSize, xMargin, 720, iSubImageHeight, Brushes.Blue, "Subtitle", Brushes.Red, xFontsize, False, False, xThumbWidth)
                        i_Ver_Y_pos = i_Ver_Y_pos - i_Text_Block_Height
                    Next
                    ' The subtitle file name replaces the last four characters of strFilename, so
                    ' "Track01.bmp" becomes "Track01.sub.bmp".
                    SaveAs4bppBMP(Mid(strFilename, 1, Len(strFilename) - 4) & ".sub.bmp", oSubImage)
                    oSubGraph.Dispose()
                    oSubImage.Dispose()
                End If
            End If
        Else
            Try
                oTextImage.Save(strFilename.Replace("\"c, Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Bmp)
            Catch ex As Exception
            End Try
        End If
        oBackImage.Dispose()
        oTextImage.Dispose()
        ' The thumbnail bitmaps may be Nothing, for example when strSrcImage had no thumbnail
        ' part, hence the checks.
        If oThumbImage IsNot Nothing Then oThumbImage.Dispose()
        If oReflectionThumb IsNot Nothing Then oReflectionThumb.Dispose()
    End Sub

    ''' <summary>
    ''' Converts a 12-character "hh:mm:ss.fff" time to SRT form by keeping the first 8 characters
    ''' and the 3 after the ninth: "00:01:23.456" becomes "00:01:23,456". Any other length returns
    ''' "".
    ''' </summary>
    Private Function CreateSRTTimeFormat(ByVal xtime As String) As String
        If Len(xtime) = 12 Then
            CreateSRTTimeFormat = Mid(xtime, 1, 8) & "," & Mid(xtime, 10, 3)
        Else
            CreateSRTTimeFormat = ""
        End If
    End Function


    ''' <summary>
    ''' Writes the header of the DVD subtitle script, so InitialiseMuxFile must have opened
    ''' oSubtitleFileDVD first. The TV type and the pixel areas follow the shared glbNTSCVideo flag,
    ''' not a per-image setting.
    ''' </summary>
    Private Sub InitialiseDVDSubFile()

        oSubtitleFileDVD.WriteLine("st_format" & vbTab & "2")
        If glbNTSCVideo Then
            oSubtitleFileDVD.WriteLine("TV_Type" & vbTab & "NTSC")
        Else
            oSubtitleFileDVD.WriteLine("TV_Type" & vbTab & "PAL")
        End If

        oSubtitleFileDVD.WriteLine("Tape_Type" & vbTab & "NON_DROP")
        oSubtitleFileDVD.WriteLine("Display_Start" & vbTab & "non_forced")

        If glbNTSCVideo Then
            oSubtitleFileDVD.WriteLine("Pixel_Area" & vbTab & "(0 477)")
            oSubtitleFileDVD.WriteLine("Display_Area" & vbTab & "(0 2 719 479)")
        Else
            oSubtitleFileDVD.WriteLine("Pixel_Area" & vbTab & "(0 572)")
            oSubtitleFileDVD.WriteLine("Display_Area" & vbTab & "(0 2 719 574)")
        End If
        ' These RGB values are white, blue, red and black, the colors CreateBMPImages uses to draw
        ' the subtitle bitmap.
        oSubtitleFileDVD.WriteLine("BG" & vbTab & "(255 255 255 - - -)")
        oSubtitleFileDVD.WriteLine("PA" & vbTab & "(0 0 255 - - -)")
        oSubtitleFileDVD.WriteLine("E1" & vbTab & "(255 0 0 - - -)")
        oSubtitleFileDVD.WriteLine("E2" & vbTab & "(0 0 0 - - -)")
        oSubtitleFileDVD.WriteLine("Directory" & vbTab & glbAppDataPath & "\Encoding\")
        oSubtitleFileDVD.WriteLine("Color" & vbTab & "(10 4 2 1)")
        oSubtitleFileDVD.WriteLine("Contrast" & vbTab & "(12 15 9 0)")
        ' Column header for the subtitle entries written after it.
        oSubtitleFileDVD.WriteLine("SP_NUMBER" & vbTab & "START" & vbTab & "END" & vbTab & "FILE_NAME")

    End Sub

    ''' <summary>
    ''' Folds one track's tags into shared album values. The first call must pass bFirstToBeWritten
    ''' True; it is then cleared so later calls merge. A differing artist becomes "Various Artists",
    ''' and a differing album, date, genre or comment becomes "". Neither ever returns to a track
    ''' value, so artists A, A, B end as "Various Artists".
    ''' </summary>
    Private Sub GenerateTrackInfo(ByRef bFirstToBeWritten As Boolean, ByVal strArtist As String, ByVal strAlbum As String, _
                                  ByVal strDate As String, ByVal strGenre As String, ByVal strComment As String, _
                                  ByVal strTitle As String, ByVal strTitleArtist As String, ByVal strTime As String)


        ' "%cr%" markers are removed from every text tag before comparing, so "A%cr%" and "A"
        ' count as the same artist.
        strArtist = Replace(strArtist, "%cr%", "")
        strAlbum = Replace(strAlbum, "%cr%", "")
        strDate = Replace(strDate, "%cr%", "")
        strGenre = Replace(strGenre, "%cr%", "")
        strComment = Replace(strComment, "%cr%", "")
        strTitle = Replace(strTitle, "%cr%", "")
        strTitleArtist = Replace(strTitleArtist, "%cr%", "")
        If bFirstToBeWritten Then
            glbTagArtist = strArtist
            glbTagAlbum = strAlbum
            glbTagDate = strDate
            glbTagGenre = strGenre
            glbTagComment = strComment
            ' glbTagTracks gets one line per track, written as "title | title artist" when a title
            ' artist is given, kept in step with glbTrackTimes.
            glbTagTracks = strTitle
            If strTitleArtist <> "" Then
                glbTagTracks = glbTagTracks & " | " & strTitleArtist
            End If
            glbTrackTimes = strTime
            bFirstToBeWritten = False
        Else
            If strArtist <> glbTagArtist Then
                glbTagArtist = "Various Artists"
            End If
            If strAlbum <> glbTagAlbum Then
                glbTagAlbum = ""
            End If
            If strDate <> glbTagDate Then
                glbTagDate = ""
            End If
            If strGenre <> glbTagGenre Then
                glbTagGenre = ""
            End If
            If strComment <> glbTagComment Then
                glbTagComment = ""
            End If
            glbTagTracks = glbTagTracks & vbCrLf & strTitle
            If strTitleArtist <> "" Then
                glbTagTracks = glbTagTracks & " | " & strTitleArtist
            End If
            glbTrackTimes = glbTrackTimes & vbCrLf & strTime
        End If

    End Sub

    ''' <summary>
    ''' Opens every mux side file under Encoding, overwriting earlier ones, and writes their first
    ''' lines. It must run before anything writes to these writers, and after glbAppDataPath and
    ''' both encodings are set.
    ''' </summary>
    Private Sub InitialiseMuxFile(ByVal xOutLocation As String, ByVal xOutFile As String, ByVal xOutType As String)

        Dim strMKVOutputLocation As String

        ' For DVD output the MKV batch writes to a temporary Encoding\TempMKV.mkv rather than to
        ' the output location.
        If xOutType = "DVD" Then
            strMKVOutputLocation = glbAppDataPath & "\Encoding\TempMKV.mkv"
        Else
            strMKVOutputLocation = xOutLocation
        End If
        glbNameOfOutputFile = xOutFile
        oMuxBatch = New StreamWriter(glbAppDataPath & "\Encoding\MuxManBatch.txt", False, glbLatin1Encoding)
        oChaptersMKV = New StreamWriter(glbAppDataPath & "\Encoding\chaptersMKV.txt", False, glbLatin1Encoding)
        oMuxBatchMKV = New StreamWriter(glbAppDataPath & "\Encoding\MKVBatch.txt", False, glbLatin1Encoding)
        oFramesFile = New StreamWriter(glbAppDataPath & "\Encoding\EncFrames.txt", False, glbLatin1Encoding)
        oQpFile = New StreamWriter(glbAppDataPath & "\Encoding\EncQpFile.txt", False, glbLatin1Encoding)
        oChapterFrameFile = New StreamWriter(glbAppDataPath & "\Encoding\EncChFile.txt", False, glbLatin1Encoding)
        oSubtitleFile = New StreamWriter(glbAppDataPath & "\Encoding\SubFile.srt", False, glbUTF8Encoding)
        oSubtitleFileDVD = New StreamWriter(glbAppDataPath & "\Encoding\SubFileDVD.sst", False, glbLatin1Encoding)

        InitialiseDVDSubFile()


        ' The DVD batch gets the output folder and the Muxing folder paths for its log, project
        ' and palette files.
        oMuxBatch.WriteLine("-d """ & xOutLocation & """")
        oMuxBatch.WriteLine("-muxman """ & glbAppDataPath & "\Muxing""")
        oMuxBatch.WriteLine("-l """ & glbAppDataPath & "\Muxing\BatchMux.log""")
        oMuxBatch.WriteLine("-mxp """ & glbAppDataPath & "\Muxing\BatchMux.mxp""")
        oMuxBatch.WriteLine("-palette """ & glbAppDataPath & "\Muxing\MuxMan.Palette.txt""")

        oMuxBatchMKV.WriteLine("""-o"" """ & strMKVOutputLocation & """ ""--default-language"" ""eng""")


        oChaptersMKV.WriteLine("CHAPTER01=00:00:00.000")
        oQpFile.WriteLine("0 I -1")

        ' The video mode comes from the shared glbWideScreen flag: "PS_LB" for widescreen, "4:3"
        ' otherwise.
        If glbWideScreen Then
            oMuxBatch.WriteLine("-vidmode PS_LB")
        Else
            oMuxBatch.WriteLine("-vidmode 4:3")
        End If
    End Sub

End Class

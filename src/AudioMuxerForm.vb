' Builds cover-art thumbnails with rounded corners and an optional blurred, fading reflection, by
' working directly on locked 32bpp pixel buffers. TransformToRoundedCorners drives the process. It
' draws a white shape from RoundedCorners onto a black mask, and ApplyMask turns that mask into
' the alpha channel of a copy of the source. For the reflection, the source is flipped and then
' blurred with StackBlur. A second mask then limits it to the top quarter with a gray-to-black
' gradient, so the reflection fades out downward.
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports Microsoft.Win32
Imports System.ComponentModel


Partial Public Class AudioMuxer
    Inherits Form

#Region "Methods for Cover Art"

    ''' <summary>
    ''' Two-pass stack blur. A horizontal pass writes each row's blurred channels into the integer
    ''' arrays, and a vertical pass reads those arrays and writes bytes into a new 32bpp bitmap.
    ''' Each output is a triangle-weighted average over 2*iBlurFactor+1 samples. Samples beyond the
    ''' image edges repeat the edge pixel.
    ''' </summary>
    Public Shared Function StackBlur(ByVal SrcBMP As Bitmap, ByVal iBlurFactor As Integer) As Bitmap
        Dim w As Integer = SrcBMP.Width - 1
        Dim h As Integer = SrcBMP.Height - 1
        ' vmin is sized for the longer side so the same array can cache clamped column indices in
        ' the first pass and row offsets in the second.
        Dim wm As Integer = Math.Max(w, h)
        Dim wh As Integer = (SrcBMP.Width * SrcBMP.Height) - 1
        Dim iDiv As Integer = iBlurFactor * 2 + 1
        Dim r(wh) As Integer, g(wh) As Integer, b(wh) As Integer, a(wh) As Integer
        Dim vmin(wm) As Integer
        ' divsum = (iBlurFactor+1)^2, which is the total of the triangle weights. For iBlurFactor
        ' 5: iDiv 11, weights 1,2,3,4,5,6,5,4,3,2,1, sum 36.
        Dim divsum As Integer = (iDiv + 1) >> 1
        divsum *= divsum
        ' dv replaces division with a table lookup, dv(s) = s \ divsum. Its size of 256*divsum+1
        ' covers the largest weighted sum, 255*divsum.
        Dim dv(256 * divsum) As Integer
        Dim x, y, i, p, yp, yi As Integer
        Dim rsum, gsum, bsum, asum As Integer
        For x = 0 To dv.Length - 1
            dv(x) = CInt(Int(x / divsum))
        Next
        ' Circular buffer holding the window's iDiv samples, with the four bytes of each pixel in
        ' memory order. Arrays r, g, b and a hold bytes 0 to 3 in that order, and the output
        ' writes them back in the same order, so the channels pass through unchanged.
        Dim stack(iDiv - 1, 3) As Integer
        Dim stackpointer As Integer
        Dim stacksart As Integer
        Dim rbs As Integer
        Dim routsum, goutsum, boutsum, aoutsum As Integer
        Dim rinsum, ginsum, binsum, ainsum As Integer
        Dim MP As Integer
        Dim ghi As Integer
        Dim juv As Integer
        Const MP32v As Integer = 4
        Dim MP32w As Integer
        Dim Xw, Xh As Integer
        Xw = SrcBMP.Width
        Xh = SrcBMP.Height
        Dim DstBMP As New Bitmap(Xw, Xh, PixelFormat.Format32bppArgb)
        Dim bmData As BitmapData = SrcBMP.LockBits(New Rectangle(0, 0, SrcBMP.Width, SrcBMP.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        Dim bmDStData As BitmapData = DstBMP.LockBits(New Rectangle(0, 0, DstBMP.Width, DstBMP.Height), ImageLockMode.ReadWrite, DstBMP.PixelFormat)
        ' The source stride is also used for destination offsets in the second pass. Both bitmaps
        ' are 32bpp with the same width.
        MP = bmData.Stride
        For y = 0 To h
            rinsum = 0 : ginsum = 0 : binsum = 0 : ainsum = 0
            routsum = 0 : goutsum = 0 : boutsum = 0 : aoutsum = 0
            rsum = 0 : gsum = 0 : bsum = 0 : asum = 0
            ' Primes the window centred on x = 0, clamping negative positions to pixel 0. The left
            ' half plus the centre go into the out-sums, and the right half into the in-sums. The
            ' sliding step needs this split to peel off one triangle layer per move.
            For i = -iBlurFactor To iBlurFactor
                p = y * MP + Math.Min(w, Math.Max(i, 0)) * MP32v
                stack(i + iBlurFactor, 0) = Marshal.ReadByte(bmData.Scan0, p)
                stack(i + iBlurFactor, 1) = Marshal.ReadByte(bmData.Scan0, p + 1)
                stack(i + iBlurFactor, 2) = Marshal.ReadByte(bmData.Scan0, p + 2)
                stack(i + iBlurFactor, 3) = Marshal.ReadByte(bmData.Scan0, p + 3)
                rbs = iBlurFactor + 1 - Math.Abs(i)
                rsum += stack(i + iBlurFactor, 0) * rbs
                gsum += stack(i + iBlurFactor, 1) * rbs
                bsum += stack(i + iBlurFactor, 2) * rbs
                asum += stack(i + iBlurFactor, 3) * rbs

                If i > 0 Then
                    rinsum += stack(i + iBlurFactor, 0)
                    ginsum += stack(i + iBlurFactor, 1)
                    binsum += stack(i + iBlurFactor, 2)
                    ainsum += stack(i + iBlurFactor, 3)
                Else
                    routsum += stack(i + iBlurFactor, 0)
                    goutsum += stack(i + iBlurFactor, 1)
                    boutsum += stack(i + iBlurFactor, 2)
                    aoutsum += stack(i + iBlurFactor, 3)
                End If
            Next
            stackpointer = iBlurFactor
            For x = 0 To w
                ' Linear index into the channel arrays here, then reused below as a byte offset
                ' into the source buffer.
                MP32w = (y * SrcBMP.Width) + x
                r(MP32w) = dv(rsum)
                g(MP32w) = dv(gsum)
                b(MP32w) = dv(bsum)
                a(MP32w) = dv(asum)
                ' Sliding one pixel right: subtracting the out-sum lowers every left-side weight
                ' by one. The oldest sample then leaves the out-sum.
                rsum -= routsum
                gsum -= goutsum
                bsum -= boutsum
                asum -= aoutsum
                stacksart = stackpointer - iBlurFactor + iDiv
                ghi = stacksart Mod iDiv
                routsum -= stack(ghi, 0)
                goutsum -= stack(ghi, 1)
                boutsum -= stack(ghi, 2)
                aoutsum -= stack(ghi, 3)

                ' The clamped incoming column x+iBlurFactor+1 depends only on x, so it is computed
                ' on the first row only and reused for every later row.
                If y = 0 Then
                    vmin(x) = Math.Min(x + iBlurFactor + 1, w)
                End If
                MP32w = y * MP + vmin(x) * MP32v
                stack(ghi, 0) = Marshal.ReadByte(bmData.Scan0, MP32w)
                stack(ghi, 1) = Marshal.ReadByte(bmData.Scan0, MP32w + 1)
                stack(ghi, 2) = Marshal.ReadByte(bmData.Scan0, MP32w + 2)
                stack(ghi, 3) = Marshal.ReadByte(bmData.Scan0, MP32w + 3)
                rinsum += stack(ghi, 0)
                ginsum += stack(ghi, 1)
                binsum += stack(ghi, 2)
                ainsum += stack(ghi, 3)
                rsum += rinsum
                gsum += ginsum
                bsum += binsum
                asum += ainsum
                ' After advancing, the sample now at the centre moves from the in-sum to the
                ' out-sum, which keeps the split ready for the next step.
                stackpointer = (stackpointer + 1) Mod iDiv
                ghi = stackpointer Mod iDiv
                routsum += stack(ghi, 0)
                goutsum += stack(ghi, 1)
                boutsum += stack(ghi, 2)
                aoutsum += stack(ghi, 3)
                rinsum -= stack(ghi, 0)
                ginsum -= stack(ghi, 1)
                binsum -= stack(ghi, 2)
                ainsum -= stack(ghi, 3)
            Next
        Next
        For x = 0 To w
            rinsum = 0 : ginsum = 0 : binsum = 0 : ainsum = 0
            routsum = 0 : goutsum = 0 : boutsum = 0 : aoutsum = 0
            rsum = 0 : gsum = 0 : bsum = 0 : asum = 0
            ' yp starts iBlurFactor rows above the top. Math.Max(0, yp) makes those positions
            ' repeat row 0.
            yp = -iBlurFactor * SrcBMP.Width
            For i = -iBlurFactor To iBlurFactor
                yi = Math.Max(0, yp) + x
                stack(i + iBlurFactor, 0) = r(yi)
                stack(i + iBlurFactor, 1) = g(yi)
                stack(i + iBlurFactor, 2) = b(yi)
                stack(i + iBlurFactor, 3) = a(yi)
                rbs = iBlurFactor + 1 - Math.Abs(i)
                rsum += r(yi) * rbs
                gsum += g(yi) * rbs
                bsum += b(yi) * rbs
                asum += a(yi) * rbs
                If i > 0 Then
                    rinsum += stack(i + iBlurFactor, 0)
                    ginsum += stack(i + iBlurFactor, 1)
                    binsum += stack(i + iBlurFactor, 2)
                    ainsum += stack(i + iBlurFactor, 3)
                Else
                    routsum += stack(i + iBlurFactor, 0)
                    goutsum += stack(i + iBlurFactor, 1)
                    boutsum += stack(i + iBlurFactor, 2)
                    aoutsum += stack(i + iBlurFactor, 3)
                End If
                ' Stops advancing once row h is reached, so small images repeat their last row.
                ' For 3 rows (h = 2) and iBlurFactor 5, i = -5 to 0 read row 0, i = 1 reads row 1,
                ' and i = 2 to 5 read row 2.
                If i < h Then
                    yp += SrcBMP.Width
                End If
            Next
            stackpointer = iBlurFactor
            For y = 0 To h
                MP32w = y * MP + x * MP32v
                ' Output values are sum \ divsum of weighted 0 to 255 samples, so they always fit
                ' in a byte.
                Marshal.WriteByte(bmDStData.Scan0, MP32w, CByte(dv(rsum)))
                Marshal.WriteByte(bmDStData.Scan0, MP32w + 1, CByte(dv(gsum)))
                Marshal.WriteByte(bmDStData.Scan0, MP32w + 2, CByte(dv(bsum)))
                Marshal.WriteByte(bmDStData.Scan0, MP32w + 3, CByte(dv(asum)))
                rsum -= routsum
                gsum -= goutsum
                bsum -= boutsum
                asum -= aoutsum
                stacksart = stackpointer - iBlurFactor + iDiv
                ghi = stacksart Mod iDiv
                routsum -= stack(ghi, 0)
                goutsum -= stack(ghi, 1)
                boutsum -= stack(ghi, 2)
                aoutsum -= stack(ghi, 3)
                If x = 0 Then
                    ' vmin is overwritten with row offsets (row times width), as the first pass is
                    ' complete and no longer needs the column indices.
                    vmin(y) = Math.Min(y + iBlurFactor + 1, h) * SrcBMP.Width
                End If
                juv = x + vmin(y)
                stack(ghi, 0) = r(juv)
                stack(ghi, 1) = g(juv)
                stack(ghi, 2) = b(juv)
                stack(ghi, 3) = a(juv)
                rinsum += stack(ghi, 0)
                ginsum += stack(ghi, 1)
                binsum += stack(ghi, 2)
                ainsum += stack(ghi, 3)
                rsum += rinsum
                gsum += ginsum
                bsum += binsum
                asum += ainsum
                stackpointer = (stackpointer + 1) Mod iDiv
                ghi = stackpointer
                routsum += stack(ghi, 0)
                goutsum += stack(ghi, 1)
                boutsum += stack(ghi, 2)
                aoutsum += stack(ghi, 3)
                rinsum -= stack(ghi, 0)
                ginsum -= stack(ghi, 1)
                binsum -= stack(ghi, 2)
                ainsum -= stack(ghi, 3)
            Next
        Next
        SrcBMP.UnlockBits(bmData)
        DstBMP.UnlockBits(bmDStData)
        Return DstBMP
    End Function

    ''' <summary>
    ''' Traces a closed figure for the mask. radius is the side of each arc's bounding square, and a
    ''' radius of 0 skips the arcs to give square corners. With reflection, only the top corners are
    ''' rounded and the shape ends at a quarter of the height. The reflection is the flipped image,
    ''' so its top is the original's rounded bottom.
    ''' </summary>
    Private Function RoundedCorners(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal radius As Integer, ByVal reflection As Boolean) As Drawing2D.GraphicsPath
        Dim rr As New Drawing2D.GraphicsPath()
        ' Integer quarter height, for example 200 gives 50.
        Dim xRefl As Integer = CInt(Int(height / 4))

        If radius > 0 Then rr.AddArc(x, y, radius, radius, 180, 90) 'upper left corner
        rr.AddLine(x + radius, y, x + width - radius, y) 'upper line
        If radius > 0 Then rr.AddArc(x + width - radius, y, radius, radius, 270, 90) 'upper right corner
        If Not reflection Then
            rr.AddLine(x + width, y + radius, x + width, y + height - radius) 'right line
            If radius > 0 Then rr.AddArc(x + width - radius, y + height - radius, radius, radius, 0, 90) 'lower right corner
            rr.AddLine(x + width - radius, y + height, x + radius, y + height) 'lower line
            If radius > 0 Then rr.AddArc(x, y + height - radius, radius, radius, 90, 90) 'lower left corner
            rr.AddLine(x, y + height - radius, x, y + radius) 'left line
        Else
            rr.AddLine(x + width, y + radius, x + width, y + xRefl) 'right line
            rr.AddLine(x + width, y + xRefl, x, y + xRefl) 'lower line
            rr.AddLine(x, y + xRefl, x, y + radius) 'left line
        End If
        rr.CloseFigure()
        Return rr
    End Function

    ''' <summary>
    ''' Copies byte 0 of each mask pixel into byte 3 (alpha) of a copy of the source. The mask is
    ''' gray-scale, so white gives alpha 255 and black gives 0. Offsets use the mask's stride and 4
    ''' bytes per pixel for both buffers, so the mask must match the source in size and layout.
    ''' </summary>
    Private Function ApplyMask(ByVal SrcBMP As Bitmap, ByVal MaskBMP As Bitmap) As Bitmap
        Dim x As Integer
        Dim c1 As Integer
        Dim MsBMD As BitmapData
        Dim ResBMD As BitmapData
        Const c2 As Integer = 0
        Const c3 As Integer = 3
        Dim ResultBMP As New Bitmap(SrcBMP)
        MsBMD = MaskBMP.LockBits(New Rectangle(0, 0, MaskBMP.Width, MaskBMP.Height), ImageLockMode.ReadOnly, MaskBMP.PixelFormat)
        ResBMD = ResultBMP.LockBits(New Rectangle(0, 0, ResultBMP.Width, ResultBMP.Height), ImageLockMode.WriteOnly, ResultBMP.PixelFormat)
        For y As Integer = 0 To SrcBMP.Height - 1
            For x = 0 To SrcBMP.Width - 1
                c1 = (y * MsBMD.Stride) + (x * 4)
                Marshal.WriteByte(ResBMD.Scan0, c1 + c3, Marshal.ReadByte(MsBMD.Scan0, c1 + c2))
            Next
        Next
        MaskBMP.UnlockBits(MsBMD)
        ResultBMP.UnlockBits(ResBMD)
        Return ResultBMP
    End Function

    ''' <summary>
    ''' Both results are returned through ByRef parameters. When xThumbReflection is off, ReflSrcBMP
    ''' stays a new blank bitmap.
    ''' </summary>
    Private Sub TransformToRoundedCorners(ByVal SrcBMP As Bitmap, ByVal xThumbRounded As Boolean, ByVal xThumbReflection As Boolean, ByRef ResultBMP As Bitmap, ByRef ReflSrcBMP As Bitmap)
        Dim MaskBMP As New Bitmap(SrcBMP.Width, SrcBMP.Height, PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(MaskBMP)
        Dim rr As New Drawing2D.GraphicsPath()
        Dim rad As Integer
        Dim xRefl As Integer
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        ' Black marks fully transparent areas. The path filled in white below marks the opaque
        ' area.
        g.FillRectangle(Brushes.Black, New Rectangle(0, 0, MaskBMP.Width, MaskBMP.Height))
        If xThumbRounded Then
            ' Corner size is a quarter of the shorter side, for example 200x150 gives 37.
            rad = CInt(Int(Math.Min(MaskBMP.Width, MaskBMP.Height) / 4))
        Else
            rad = 0
        End If
        rr.Dispose()
        rr = RoundedCorners(0, 0, MaskBMP.Width, MaskBMP.Height, rad, False)
        g.FillPath(Brushes.White, rr)
        ResultBMP = New Bitmap(SrcBMP.Width, SrcBMP.Height, PixelFormat.Format32bppArgb)
        ResultBMP = ApplyMask(SrcBMP, MaskBMP)
        ReflSrcBMP = New Bitmap(SrcBMP.Width, SrcBMP.Height, PixelFormat.Format32bppArgb)
        If xThumbReflection Then
            ' RotateFlip changes the caller's bitmap in place, so it stays flipped after this
            ' call.
            SrcBMP.RotateFlip(RotateFlipType.RotateNoneFlipY)
            ' SrcBMP now refers to the blurred copy, which is disposed once ReflSrcBMP has been
            ' built from it.
            SrcBMP = AudioMuxer.StackBlur(SrcBMP, 5)
            g.FillRectangle(Brushes.Black, New Rectangle(0, 0, MaskBMP.Width, MaskBMP.Height))
            rr.Dispose()
            rr = RoundedCorners(0, 0, MaskBMP.Width, MaskBMP.Height, rad, True)
            xRefl = CInt(Int(MaskBMP.Height / 4))
            ' Images under 4 pixels tall would give a zero-height gradient rectangle, which
            ' LinearGradientBrush rejects.
            If xRefl = 0 Then xRefl = 1
            ' Over the top xRefl rows, the gradient fades from LightGray (alpha 211 after
            ' ApplyMask) to black (alpha 0). The reflection therefore starts partly opaque and
            ' disappears toward the bottom.
            Dim gBrush As New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, MaskBMP.Width, xRefl), Color.LightGray, Color.Black, Drawing2D.LinearGradientMode.Vertical)
            g.FillPath(gBrush, rr)
            gBrush.Dispose()
            ReflSrcBMP = ApplyMask(SrcBMP, MaskBMP)
            SrcBMP.Dispose()
        End If
        rr.Dispose()
        g.Dispose()
        MaskBMP.Dispose()
    End Sub

#End Region

End Class

' Edits the five speaker angles LF, RF, C, LS and RS for SpecWebSettings on private copies, and
' draws them as a polar diagram. On load the angles are copied from SpecWebSettings. UpdateForm
' then builds the background canvas, pushes the values into the trackbars, text boxes and preset
' box, and overlays the speakers. Each trackbar change updates its field, its text box, the
' diagram and the preset selection. The preset box writes fixed angles back into the trackbars, so
' the two kinds of handlers call into each other. Only ButtonReturn copies the fields back to
' SpecWebSettings.
Imports System.Math
Imports System.Drawing.Drawing2D


Public Class SpecWebSettingsSpeakers

    ''' <summary>
    ''' Working copies of the five angles in degrees. They are read from SpecWebSettings on load and
    ''' written back only by ButtonReturn, and they are what the trackbar handlers, UpdatePresets
    ''' and the drawing code use.
    ''' </summary>
    Dim tmpSWLFSpeaker As Integer
    Dim tmpSWRFSpeaker As Integer
    Dim tmpSWCSpeaker As Integer
    Dim tmpSWLSSpeaker As Integer
    Dim tmpSWRSSpeaker As Integer
    ''' <summary>
    ''' Background canvas without speakers. ShowSpeakerAngle copies it on every redraw, so it must
    ''' exist before any trackbar handler runs and must stay undisposed while later redraws copy it.
    ''' </summary>
    Dim SpeakerBitmap As System.Drawing.Bitmap
    ''' <summary>
    ''' False while UpdateForm loads the stored values, so the ValueChanged events those assignments
    ''' raise do not set SpecWebSettings.bExternalChanges.
    ''' </summary>
    Dim bHighlightChange As Boolean

#Region " Show Mainwindow on start "

    ''' <summary>
    ''' Brings this form and its owner back into view when the global minimized flag is set, then
    ''' clears the flag so a second call does nothing.
    ''' </summary>
    Private Sub ShowMainForm()

        If glbWindowMinimized Then
            Me.Visible = True

            If Me.Owner IsNot Nothing Then
                Me.Owner.Visible = True
            End If

            glbWindowMinimized = False
        End If

    End Sub

#End Region

#Region " Select Preset "

    ''' <summary>
    ''' Selects the entry whose five fixed angles match the current fields exactly, and "Custom"
    ''' otherwise. Setting SelectedIndex raises ComboBoxPresets_SelectedIndexChanged. IndexOf
    ''' returns -1 for text not in the list, which clears the selection.
    ''' </summary>
    Private Sub UpdatePresets()

        If tmpSWLFSpeaker = 30 And tmpSWRFSpeaker = 330 And tmpSWCSpeaker = 0 And tmpSWLSSpeaker = 110 And tmpSWRSSpeaker = 250 Then
            ComboBoxPresets.SelectedIndex = ComboBoxPresets.Items.IndexOf("ITU 5.1")
        ElseIf tmpSWLFSpeaker = 45 And tmpSWRFSpeaker = 315 And tmpSWCSpeaker = 0 And tmpSWLSSpeaker = 135 And tmpSWRSSpeaker = 225 Then
            ComboBoxPresets.SelectedIndex = ComboBoxPresets.Items.IndexOf("Square")
        Else
            ComboBoxPresets.SelectedIndex = ComboBoxPresets.Items.IndexOf("Custom")
        End If

    End Sub

#End Region

#Region " Draw speaker angles using GDI "

    ''' <summary>
    ''' Example: 0 gives 270, whose sine is -1, so with the screen's Y axis pointing down the line
    ''' points straight up. 30 gives 240, up and to the left. 330 gives -60, corrected below to 300,
    ''' up and to the right.
    ''' </summary>
    Private Function RecalcAngle(ByVal iAngle As Integer) As Integer

        Dim iNewAngle As Integer

        ' THIS FUNCTION RECALCULATES THE TRACKBAR INDEX TO
        ' AN AUDIO AMUXER POLAR COORDINATE (90 -> 0 -> 360 -> -90). IF IT IS SMALLER THAN 0 (WEST), IT IS CONVERTED TO THE CIRCLE PART OF NORTH (+360)

        iNewAngle = 270 - iAngle

        ' Only angles above 270 go negative here, e.g. 359 gives -89 and becomes 271.
        If iNewAngle < 0 Then
            iNewAngle = iNewAngle + 360
        End If

        Return iNewAngle

    End Function

    ''' <summary>
    ''' Example: 330 gives "30°" and 250 gives "110°", so mirrored left and right speakers show the
    ''' same label. 180 itself is kept as "180°".
    ''' </summary>
    Private Function DeriveRealAngle(ByVal iAngle As Integer) As String

        Dim strAngle As String

        ' ANGLES ABOVE 180 ARE SHOWN AS THEIR DISTANCE TO 360

        If iAngle > 180 Then
            strAngle = Val(360 - iAngle).ToString.Trim
        Else
            strAngle = iAngle.ToString.Trim
        End If

        strAngle = strAngle & "°"

        Return strAngle

    End Function

    ''' <summary>
    ''' Draws one speaker along the direction RecalcAngle gives for iAngle: a line from the centre
    ''' to the rim, the icon at 75% of the radius and the label at 50%. The Double coordinates are
    ''' narrowed to whole pixels when each Point is built.
    ''' </summary>
    Private Sub ShowSpeakerInfo(ByRef g1 As System.Drawing.Graphics, ByVal xImage As Image, ByVal pCenter As System.Drawing.Point, ByVal xRadius As Double, ByVal iAngle As Integer)

        ' ------------------------------
        ' DRAW ACTUAL SPEAKER INFORMATION
        ' ------------------------------

        Dim myPen As Pen
        Dim corner As Double
        Dim tx, ty As Double
        Dim p1, p2, p3 As System.Drawing.Point
        Dim r1 As System.Drawing.Rectangle

        ' Setup the pens.
        myPen = New Pen(SystemColors.ControlLightLight, 1)

        ' Calculate the radian for the angle (gradient)
        corner = PI * RecalcAngle(iAngle) / 180

        ' Calculate the end point of the line.
        tx = pCenter.X + xRadius * Cos(corner)
        ty = pCenter.Y + xRadius * Sin(corner)

        ' LINES
        p1 = New Point(tx, ty)

        ' Draw line
        g1.DrawLine(myPen, pCenter, p1)

        ' SPEAKER ICON
        tx = pCenter.X + xRadius * 0.75 * Cos(corner)
        ' DrawImage puts the icon's top-left corner on this point, so the icon extends right and
        ' down from the line rather than being centred on it.
        ty = pCenter.Y + xRadius * 0.75 * Sin(corner)

        ' Determine the point of the picture.
        p2 = New Point(tx, ty)

        ' Draw speaker icon
        g1.DrawImage(xImage, p2)

        ' TEXT

        ' Position the text.
        tx = pCenter.X + xRadius * 0.5 * Cos(corner)
        ty = pCenter.Y + xRadius * 0.5 * Sin(corner)

        ' Determine the point of the text.
        p3 = New Point(tx, ty)
        ' Draw the label.
        g1.DrawString(DeriveRealAngle(iAngle), SystemFonts.MessageBoxFont, SystemBrushes.ControlDark, p3)

        ' SMALL DOT
        ' Show a small dot at the exact coordinate
        r1 = New Rectangle(p3, New Size(1, 1))
        ' A 1x1 red arc marks the exact anchor of the label, which is the label's top-left corner.
        g1.DrawArc(Pens.Red, r1, 0, 360)
        myPen.Dispose()


    End Sub

#Region " Show Speaker Angles "

    ''' <summary>
    ''' Redraws on a fresh copy of SpeakerBitmap, so earlier speaker positions never build up on the
    ''' canvas. ShowSpeakerCanvas must have run first, or there is nothing to copy; UpdateForm makes
    ''' sure of this on load.
    ''' </summary>
    Private Sub ShowSpeakerAngle(ByVal xFL As Integer, ByVal xFR As Integer, ByVal xC As Integer, ByVal xLS As Integer, ByVal xRS As Integer)

        Dim bmp As Bitmap
        Dim g1 As Graphics

        bmp = New Bitmap(SpeakerBitmap)
        g1 = Graphics.FromImage(bmp)
        g1.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        g1.SmoothingMode = SmoothingMode.HighQuality
        g1.PixelOffsetMode = PixelOffsetMode.HighQuality
        g1.InterpolationMode = InterpolationMode.HighQualityBicubic

        ' Use the image width to generate the image for all speakers
        Dim dSize As Integer = bmp.Width
        Dim pCenter As Point
        ' The canvas is square, so half its width is both the radius and each centre coordinate;
        ' for a 200-pixel canvas the centre is (100, 100) and the icons sit 75 pixels out.
        Dim dRadius As Double = dSize / 2

        ' Determine the points of the center.
        pCenter = New Point(dRadius, dRadius)

        ' Draw each speaker.
        ShowSpeakerInfo(g1, ImageList1.Images(0), pCenter, dRadius, xFL)
        ShowSpeakerInfo(g1, ImageList1.Images(1), pCenter, dRadius, xFR)
        ShowSpeakerInfo(g1, ImageList1.Images(2), pCenter, dRadius, xC)
        ShowSpeakerInfo(g1, ImageList1.Images(4), pCenter, dRadius, xLS)
        ShowSpeakerInfo(g1, ImageList1.Images(5), pCenter, dRadius, xRS)

        Dim oldImage As Image = PictureBoxAngles.Image
        PictureBoxAngles.Image = bmp
        ' The previous overlay is disposed once it is off screen, but SpeakerBitmap is kept
        ' because every later redraw copies from it.
        If oldImage IsNot Nothing AndAlso oldImage IsNot SpeakerBitmap Then oldImage.Dispose()

        g1.Dispose()

    End Sub

#End Region

#Region " Show Speaker Canvas "


    ''' <summary>
    ''' Builds SpeakerBitmap as a filled disc with 72 tick marks, one every 5 degrees, running from
    ''' 75% to 100% of the radius, plus three rings. It is shown on its own until ShowSpeakerAngle
    ''' replaces it with an overlay.
    ''' </summary>
    Private Sub ShowSpeakerCanvas()

        ' ------------------------------
        ' DRAW SPEAKER ANGLES
        ' ------------------------------

        Dim g1 As Graphics
        Dim i As Integer
        ' Taking the shorter side keeps the whole disc inside PictureBoxAngles whatever the box's
        ' proportions.
        Dim dSize As Integer = Min(PictureBoxAngles.Width, PictureBoxAngles.Height)
        Dim dRadius As Double = dSize / 2
        Dim pOuter As Point
        Dim pInner75 As Point
        Dim pInner50 As Point
        Dim pInner25 As Point
        Dim pCenter As Point
        Dim myPen As Pen
        Dim box25, box50, box75 As Rectangle
        Dim corner As Double
        Dim OuterX, OuterY, Inner75X, Inner75Y As Double
        Dim p1, p2 As Point

        ' Make a square Bitmap that fits the picture box.
        SpeakerBitmap = New Bitmap(dSize, dSize, Imaging.PixelFormat.Format32bppArgb)

        ' Get a Graphics object to draw on the Bitmap.
        g1 = Graphics.FromImage(SpeakerBitmap)
        g1.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        g1.SmoothingMode = SmoothingMode.HighQuality
        g1.PixelOffsetMode = PixelOffsetMode.HighQuality
        g1.InterpolationMode = InterpolationMode.HighQualityBicubic

        ' Setup the pens.
        myPen = New Pen(SystemColors.ControlLightLight, 1)

        ' Fill background circle
        g1.FillEllipse(SystemBrushes.ControlLight, New Rectangle(0, 0, dSize, dSize))

        ' Determine the points of the center.
        pCenter = New Point(dRadius, dRadius)

        ' Draw speaker angle lines
        For i = 0 To 359 Step 5
            ' LINES

            ' Calculate the radian for the angle (gradient)
            corner = PI * i / 180

            ' Calculate the end points of the line.
            OuterX = pCenter.X + dRadius * Cos(corner)
            OuterY = pCenter.Y + dRadius * Sin(corner)

            Inner75X = pCenter.X + dRadius * 0.75 * Cos(corner)
            Inner75Y = pCenter.Y + dRadius * 0.75 * Sin(corner)

            ' Determine the points of the lines between 100% and 75% radius
            pOuter = New Point(OuterX, OuterY)
            pInner75 = New Point(Inner75X, Inner75Y)

            ' Draw line
            g1.DrawLine(myPen, pInner75, pOuter)
        Next i

        ' SPEAKER ANGLE CIRCLES
        ' Draw the circles at 75%, 50% and 25% radius
        box25 = New Rectangle(pCenter, New Size(1, 1))
        ' A 1x1 rectangle at the centre inflated by r on each side becomes 2r+1 wide. For dSize
        ' 200 this box25 spans 151 pixels, the ring at 75% of the radius; box50 and box75 below
        ' give the 50% and 25% rings.
        box25.Inflate(dSize * 0.75 / 2, dSize * 0.75 / 2)
        g1.DrawArc(myPen, box25, 0, 360)

        box50 = New Rectangle(pCenter, New Size(1, 1))
        box50.Inflate(dSize * 0.5 / 2, dSize * 0.5 / 2)
        g1.DrawArc(myPen, box50, 0, 360)

        box75 = New Rectangle(pCenter, New Size(1, 1))
        box75.Inflate(dSize * 0.25 / 2, dSize * 0.25 / 2)
        g1.DrawArc(myPen, box75, 0, 360)

        ' Show the results.
        PictureBoxAngles.Image = SpeakerBitmap

        myPen.Dispose()

        g1.Dispose()

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' The canvas is built before the trackbars are set because each assignment can raise
    ''' ValueChanged, which calls ShowSpeakerAngle and copies SpeakerBitmap.
    ''' </summary>
    Private Sub UpdateForm()

        ShowSpeakerCanvas()

        TrackBarLFSpeaker.Value = tmpSWLFSpeaker
        TrackBarRFSpeaker.Value = tmpSWRFSpeaker
        TrackBarCSpeaker.Value = tmpSWCSpeaker
        TrackBarLSSpeaker.Value = tmpSWLSSpeaker
        TrackBarRSSpeaker.Value = tmpSWRSSpeaker

        ' ShowTextBoxValue takes the text ByRef. Passing a property this way makes Visual Basic
        ' write the result back to the Text property after the call.
        ShowTextBoxValue(TextBoxLFSpeaker.Text, tmpSWLFSpeaker, 1)
        ShowTextBoxValue(TextBoxRFSpeaker.Text, tmpSWRFSpeaker, 1)
        ShowTextBoxValue(TextBoxCSpeaker.Text, tmpSWCSpeaker, 1)
        ShowTextBoxValue(TextBoxLSSpeaker.Text, tmpSWLSSpeaker, 1)
        ShowTextBoxValue(TextBoxRSSpeaker.Text, tmpSWRSSpeaker, 1)

        ' These repeat the handlers' work so the preset box and diagram are current even when no
        ' trackbar value actually changed.
        UpdatePresets()

        ShowSpeakerAngle(tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker)

    End Sub


    Private Sub SpecWebSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim ownerX As New Double
        Dim ownerY As New Double

        Me.Font = SystemFonts.MessageBoxFont

        ' Position dialog
        If Me.Owner IsNot Nothing Then
            ' Centres the dialog on its owner. Example: an owner at X 100 and 800 wide with a
            ' 400-wide dialog gives 100 + 400 - 200 = 300.
            ownerX = Me.Owner.Location.X + (Me.Owner.Width / 2) - (Me.Width / 2)
            ownerY = Me.Owner.Location.Y + (Me.Owner.Height / 2) - (Me.Height / 2)
        Else
            ownerX = Screen.PrimaryScreen.WorkingArea.Width / 2 - (Me.Width / 2)
            ownerY = Screen.PrimaryScreen.WorkingArea.Height / 2 - (Me.Height / 2)
        End If

        ' The computed position is passed to AdjustPositionOnScreen before it is applied to
        ' Location.
        AdjustPositionOnScreen(ownerX, ownerY)

        Me.Location = New Point(ownerX, ownerY)

        ' Copy value to temp variables, so they won't be updated directly
        tmpSWLFSpeaker = SpecWebSettings.tmpSWLFSpeaker
        tmpSWRFSpeaker = SpecWebSettings.tmpSWRFSpeaker
        tmpSWCSpeaker = SpecWebSettings.tmpSWCSpeaker
        tmpSWLSSpeaker = SpecWebSettings.tmpSWLSSpeaker
        tmpSWRSSpeaker = SpecWebSettings.tmpSWRSSpeaker


        bHighlightChange = False
        UpdateForm()
        ' From here on, every trackbar or preset change counts as a user edit.
        bHighlightChange = True

    End Sub

    ''' <summary>
    ''' iDivider scales the stored value for display. Every call here passes 1, so the text is the
    ''' angle itself, e.g. 110 shows as "110".
    ''' </summary>
    Private Sub ShowTextBoxValue(ByRef strTextBoxText As String, ByVal iValue As Integer, ByVal iDivider As Integer)

        strTextBoxText = Val(iValue / iDivider).ToString.Trim

    End Sub

#Region " Speaker selection tabs "

    ''' <summary>
    ''' All five trackbar handlers follow the same order: store the value, refresh the text box,
    ''' redraw every speaker, then reselect the preset so the box shows "Custom" once the angles
    ''' leave a preset.
    ''' </summary>
    Private Sub TrackBarLFSpeaker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarLFSpeaker.ValueChanged

        ' LF SPEAKER
        tmpSWLFSpeaker = TrackBarLFSpeaker.Value
        ShowTextBoxValue(TextBoxLFSpeaker.Text, tmpSWLFSpeaker, 1)
        ShowSpeakerAngle(tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker)
        UpdatePresets()

        ' The change flag is raised on SpecWebSettings at once, before the user picks Return or
        ' Cancel.
        If bHighlightChange Then SpecWebSettings.bExternalChanges = True

    End Sub

    Private Sub TrackBarRFSpeaker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarRFSpeaker.ValueChanged

        ' RF SPEAKER
        tmpSWRFSpeaker = TrackBarRFSpeaker.Value
        ShowTextBoxValue(TextBoxRFSpeaker.Text, tmpSWRFSpeaker, 1)
        ShowSpeakerAngle(tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker)
        UpdatePresets()

        If bHighlightChange Then SpecWebSettings.bExternalChanges = True

    End Sub

    Private Sub TrackBarCSpeaker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarCSpeaker.ValueChanged

        ' C SPEAKER
        tmpSWCSpeaker = TrackBarCSpeaker.Value
        ShowTextBoxValue(TextBoxCSpeaker.Text, tmpSWCSpeaker, 1)
        ShowSpeakerAngle(tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker)
        UpdatePresets()

        If bHighlightChange Then SpecWebSettings.bExternalChanges = True

    End Sub

    Private Sub TrackBarLSSpeaker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarLSSpeaker.ValueChanged

        ' LS SPEAKER
        tmpSWLSSpeaker = TrackBarLSSpeaker.Value
        ShowTextBoxValue(TextBoxLSSpeaker.Text, tmpSWLSSpeaker, 1)
        ShowSpeakerAngle(tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker)
        UpdatePresets()

        If bHighlightChange Then SpecWebSettings.bExternalChanges = True

    End Sub

    Private Sub TrackBarRSSpeaker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarRSSpeaker.ValueChanged

        ' RS SPEAKER
        tmpSWRSSpeaker = TrackBarRSSpeaker.Value
        ShowTextBoxValue(TextBoxRSSpeaker.Text, tmpSWRSSpeaker, 1)
        ShowSpeakerAngle(tmpSWLFSpeaker, tmpSWRFSpeaker, tmpSWCSpeaker, tmpSWLSSpeaker, tmpSWRSSpeaker)
        UpdatePresets()

        If bHighlightChange Then SpecWebSettings.bExternalChanges = True

    End Sub

#End Region


    ''' <summary>
    ''' Closes without copying, so SpecWebSettings keeps the angles it had before the dialog opened,
    ''' though bExternalChanges may already be set.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The working copies become the stored values only here.
    ''' </summary>
    Private Sub ButtonReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReturn.Click

        ' Copy temp variables back to original variables
        SpecWebSettings.tmpSWLFSpeaker = tmpSWLFSpeaker
        SpecWebSettings.tmpSWRFSpeaker = tmpSWRFSpeaker
        SpecWebSettings.tmpSWCSpeaker = tmpSWCSpeaker
        SpecWebSettings.tmpSWLSSpeaker = tmpSWLSSpeaker
        SpecWebSettings.tmpSWRSSpeaker = tmpSWRSSpeaker

        Me.Close()

    End Sub

    ''' <summary>
    ''' A preset sets the five trackbars one at a time, and each change runs its handler. Part-way
    ''' through, the angles match no preset, so UpdatePresets selects "Custom" and this handler
    ''' re-enters without setting anything. Once the last changed trackbar is set, the angles match
    ''' again and the preset is reselected. Selecting "Custom" leaves the angles as they are.
    ''' </summary>
    Private Sub ComboBoxPresets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxPresets.SelectedIndexChanged

        If ComboBoxPresets.SelectedItem = "ITU 5.1" Then
            TrackBarLFSpeaker.Value = 30
            TrackBarRFSpeaker.Value = 330
            TrackBarCSpeaker.Value = 0
            TrackBarLSSpeaker.Value = 110
            TrackBarRSSpeaker.Value = 250
        ElseIf ComboBoxPresets.SelectedItem = "Square" Then
            TrackBarLFSpeaker.Value = 45
            TrackBarRFSpeaker.Value = 315
            TrackBarCSpeaker.Value = 0
            TrackBarLSSpeaker.Value = 135
            TrackBarRSSpeaker.Value = 225
        End If

        ' Even selecting "Custom" marks a change once loading is done.
        If bHighlightChange Then SpecWebSettings.bExternalChanges = True

    End Sub

End Class

' Builds the command batches, chapter list, frame lists and subtitle lines that mux the audio
' tracks and their caption images into disc and MKV output. CreateMuxFiles is called once per
' audio item in AudioList, from iIndexStart to iIndexLast. It carries running state between calls
' through its ByRef arguments: frame totals, counters, the track order and the append order.
' FinaliseMuxFile then writes the closing options from that state, and CloseMuxFiles closes every
' writer. Most settings come from the shared glb fields, so they must be set before the first
' call.
Imports System.IO
Imports System.IO.Directory

Imports System.IO.Path
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Partial Public Class AudioMuxer
    Inherits System.Windows.Forms.Form

#Region "Header"
    ' Globals
    ' ============
    Public Shared glbOutline As Color
    ''' <summary>
    ''' Shared so the image drawing code and the mux steps read the same style settings without
    ''' passing them around.
    ''' </summary>
    Public Shared glbFill As Brush
    Public Shared glbOutlineAsBrush As Brush
    Public Shared glbFont As Font
    Public Shared glbOrientation, glbTemplate, glbOutlineType As String
    Public Shared glbBlankVideoFile As String
    Public Shared glbAlignment As String
    Public Shared glbThumbHorPos, glbThumbVertPos As String
    Public Shared glbThumbWidth As Int32
    Public Shared glbEncode As Boolean
    Public Shared glbFontAutoSize As Boolean
    Public Shared glbTemplateEnabled As Boolean
    Public Shared glbBlur As Boolean
    Public Shared glbThumbRounded As Boolean
    Public Shared glbThumbReflection As Boolean
    Public Shared glbHD480WS, glbBlankVideo As Boolean

    Public Shared glbHDSize As Int32
    '-----------------------------------------------------------------------------
    Private Const strMKVDefaultAudio As String = " ""X"" ""-D"" ""-S"" ""-T"" ""--no-global-tags"" ""--no-chapters"" "
    ''' <summary>
    ''' Uses the same "X" replacement, so an ID of 0 gives "--compression" "0:none" for that audio
    ''' track.
    ''' </summary>
    Private Const strMKVDefaultAudioCompr As String = " ""--compression"" ""X:none"" "

    ''' <summary>
    ''' Template that CreateImageText uses for chapter names, where glbTemplate is used for the
    ''' image text.
    ''' </summary>
    Public Shared glbMKVChapterFormat As String
    ''' <summary>
    ''' Counts the audio inputs written so far and is never reset here. Appended files are numbered
    ''' from it, while the first audio file is written as 1, so the two agree only if it is 0 before
    ''' the first CreateMuxFiles call.
    ''' </summary>
    Public Shared glbAudioFiles As Int32
    ''' <summary>
    ''' Set only by FinaliseMuxFile. It stays "" unless the blank-video path computes the total
    ''' running time.
    ''' </summary>
    Public Shared glbAudioDuration As String
    ''' <summary>
    ''' Default blur strength used unless changed elsewhere. CreateMuxFiles passes it with glbBlur
    ''' to every CreateBMPImages call.
    ''' </summary>
    Public Shared glbBlurValue As Int32 = 1
    Public Shared glbAACPlus As Boolean
    ''' <summary>
    ''' Extra user options; when not blank, FinaliseMuxFile turns them into a line with
    ''' CreateMKVCmdLine.
    ''' </summary>
    Public Shared glbMKVCmdLine As String

#End Region

#Region "Routines common to PList"

    ''' <summary>
    ''' Writes every mux, chapter, frame and subtitle line for the audio item at 1-based position
    ''' iIndex, and renders its bitmap images. An item with child nodes under Nodes(1) gets one
    ''' chapter and one image per child; otherwise the item itself is one chapter and one image.
    ''' bFirst, strSum, strTimeSum, iCounter and iImagePosition must keep their values between
    ''' calls, because each call continues the running totals of the one before.
    ''' </summary>
    Private Sub CreateMuxFiles(ByVal iIndex As Int32, ByVal iIndexStart As Int32, ByVal iIndexLast As Int32, _
                                                       ByVal IFPS As Double, ByRef bFirst As Boolean, ByRef bVideoLineWritten As Boolean, _
                                                       ByRef iCounter As Int32, ByRef iImagePosition As Int32, ByRef strSum As String, _
                                                       ByRef SRTLineCount As Long, ByVal xOutType As String, _
                                                       ByRef xTrackOrder As String, ByRef xAppendOrder As String, _
                                                       ByRef xPreviousTrack As String, ByRef strTimeSum As String)

        ' Holds one child node's fields when building the combined info text; xaGen holds the
        ' fields of the entry being written.
        Dim xaGen2() As String
        Dim xaGen() As String
        Dim bFirstTrack, bBlur As Boolean
        Dim xTagInfo, xMKVDefaultAudio, xMKVAudioDelay, xChapterNoImage As String
        Dim iCounter2, i, iNode As Int32
        Dim saLineVals() As String
        Dim xFSHexa As String
        Dim TxtImageFile, xLastLineTime, xFramesHexa As String
        Dim xMKVChapter, xInfo, strTimeSinceStart, xImageText As String

        ' VB names are not case-sensitive, so xinfo and xInfo are the same variable.
        xinfo = ""

        ' Keeps the caller's first-item flag, because bFirst is cleared further down but
        ' GenerateTrackInfo still needs the original value.
        bFirstTrack = bFirst
        xMKVChapter = ""
        ' The caller's blur setting is saved here and restored at the end of this method. Any
        ' setting it changes from here on must be restored the same way.
        If glbBlankVideo Then
            ' Don't use blur if Blank Video
            bBlur = glbBlur
            glbBlur = False
        End If

        xChapterNoImage = ""
        ' Nodes(1) of the audio node holds the item's pipe-separated fields. Index 0 is the
        ' duration, 1 the chapter name, 2 to 5 go to CreateImageText, and the no-child path also
        ' reads 6 and 7.
        saLineVals = Split(AudioList.Nodes(iIndex - 1).Nodes(1).Text, "|")
        ' Remove any trailing spaces since some images
        ' have been seen to have different splits at differnt times
        For iCounter2 = 0 To UBound(saLineVals)
            saLineVals(iCounter2) = Trim(saLineVals(iCounter2))
        Next
        ' Does Playlist ProgInfo
        If AudioList.Nodes(iIndex - 1).Nodes(1).Nodes.Count <> 0 Then
            xinfo = ""
            ' Joins column 1 of every child with CRLF, so each entry's image can show the text of
            ' all entries in this item.
            For i = 0 To AudioList.Nodes(iIndex - 1).Nodes(1).Nodes.Count - 1
                xaGen2 = Split(AudioList.Nodes(iIndex - 1).Nodes(1).Nodes(i).Text, "|")
                ' Replace separator char [|] with \r\n if there is subtitle text
                ' in the second column
                If i = 0 Then
                Else
                    xinfo = xinfo & vbCrLf
                End If
                xinfo = xinfo & xaGen2(1).Trim
            Next
            ' iCounter numbers chapters and image files across all calls; iImagePosition picks
            ' which picture in ImageList this entry uses.
            For iNode = 1 To AudioList.Nodes(iIndex - 1).Nodes(1).Nodes.Count
                iCounter = iCounter + 1
                iImagePosition = iImagePosition + 1
                ' Reset for each entry so a chapter name set by the previous entry does not carry
                ' over.
                xChapterNoImage = saLineVals(1)
                xaGen = Split(AudioList.Nodes(iIndex - 1).Nodes(1).Nodes(iNode - 1).Text, "|")
                ' Remove leading and trailing spaces to avoid runtime image file errors due to
                ' such spaces in the file names
                For iCounter2 = 0 To UBound(xaGen)
                    xaGen(iCounter2) = Trim(xaGen(iCounter2))
                    ' Replace Chapter Information with Program Information
                    If iCounter2 = 3 Then
                        ' Don't rewrite the Chapter name
                        If xaGen(3) = "" Then
                        Else
                            xChapterNoImage = xaGen(3)
                        End If
                    End If
                Next

                ' The first entry of the whole run sets the totals directly. strTimeSinceStart is
                ' 0, so its subtitle starts at the beginning.
                If bFirst = True Then
                    strTimeSum = xaGen(0)
                    xFSHexa = ConvertToFS(strTimeSum, IFPS, True)
                    strSum = xFSHexa
                    strTimeSinceStart = 0
                    xLastLineTime = strSum
                    bFirst = False
                Else
                    ' Adds the entry's duration to the running time, converts the total to a frame
                    ' count, and takes the difference from the previous frame total. For example,
                    ' Val("250") - Val("100") gives "150" as this entry's frame length. The old
                    ' total becomes this entry's start, and TimeCalcFS with "+" moves strSum on by
                    ' that length. Working from the running total keeps rounding in each entry
                    ' from adding up.
                    strTimeSum = TimeCalc(strTimeSum, xaGen(0), "+")
                    xFSHexa = ConvertToFS(strTimeSum, IFPS, True)
                    xFSHexa = Trim(Val(xFSHexa) - Val(strSum))
                    strTimeSinceStart = strSum
                    strSum = TimeCalcFS(strSum, xFSHexa, "+")
                    xLastLineTime = strSum
                End If

                ' Index iNode - 1 tells CreateImageText which child entry this is; the final True
                ' is passed in place of glbTemplateEnabled.
                xMKVChapter = CreateImageText(xChapterNoImage, _
                                saLineVals(2), saLineVals(3), saLineVals(4), saLineVals(5), _
                                xaGen(1), xaGen(2), glbMKVChapterFormat, xInfo, iNode - 1, True)
                ' Chapter names are written one per line in the chapter file, so line breaks
                ' become spaces.
                xMKVChapter = Replace(xMKVChapter, vbCrLf, " ")
                ' Check & Add Image File to Batch File


                TxtImageFile = glbAppDataPath & "\Encoding\TmpImage" & Format(iCounter, "0##") & ".bmp"
                ' True for every entry except the last entry of the last audio item. Only entries
                ' followed by another one write a next chapter start time, a forced frame and
                ' track info here.
                If Not (iIndex = iIndexLast) Or Not (iNode = AudioList.Nodes(iIndex - 1).Nodes(1).Nodes.Count) Then

                    ' The next chapter's start time is this entry's cumulative end time, written
                    ' under counter + 1.
                    oChaptersMKV.WriteLine("CHAPTER" & CreateStrCounter(iCounter) & "NAME=" & xMKVChapter)
                    oChaptersMKV.WriteLine("CHAPTER" & CreateStrCounter(iCounter + 1) & "=" & strTimeSum)
                    ' Marks the frame just before the next chapter as type I, so a chapter
                    ' boundary lands on that frame; oChapterFrameFile gets the same frame number.
                    oQpFile.WriteLine(Trim(Val(strSum) - 1) & " I -1")
                    oChapterFrameFile.WriteLine(Trim(Val(strSum) - 1))
                    GenerateTrackInfo(bFirstTrack, _
                        saLineVals(1), saLineVals(2), saLineVals(3), saLineVals(4), saLineVals(5), xaGen(1), xChapterNoImage, xaGen(0))
                End If

                ' Builds the text drawn on the image, using the user template only when
                ' glbTemplateEnabled is set.
                xImageText = CreateImageText(xChapterNoImage, _
                    saLineVals(2), saLineVals(3), saLineVals(4), saLineVals(5), _
                    xaGen(1), xaGen(2), glbTemplate, xInfo, _
                    iNode - 1, glbTemplateEnabled)

                ' Generates SRT Subtitle file if Blank Background used as we are
                ' using the Target file as a video even if a Blank target file is used
                If glbBlankVideo Then
                    CreateSRTLines(strTimeSinceStart, xLastLineTime, xImageText, _
                        IFPS, SRTLineCount, xOutType)

                End If


                ' Picks the picture for this entry: "DEFAULT" when ImageList is empty, the last
                ' picture once entries outnumber the pictures, or otherwise the picture at
                ' iImagePosition - 1. For example, with 3 pictures, entries 4, 5 and so on reuse
                ' the third.
                If ImageList.Items.Count <= 0 Then
                    CreateBMPImages(TxtImageFile, xImageText, "DEFAULT", glbOutline, glbOutlineAsBrush, glbOutlineType, glbBackground, glbFill, _
                            glbFont, glbOrientation, _
                            glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, True, glbHDSize, glbAlignment, glbThumbWidth, glbThumbHorPos, glbThumbVertPos, glbThumbRounded, glbThumbReflection, _
                            glbBlur, glbBlurValue, False, True, _
                            glbHD480WS)
                ElseIf iImagePosition > ImageList.Items.Count Then

                    CreateBMPImages(TxtImageFile, xImageText, ImageList.Items.Item(ImageList.Items.Count - 1), glbOutline, glbOutlineAsBrush, glbOutlineType, glbBackground, glbFill, _
                        glbFont, glbOrientation, _
                        glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, True, glbHDSize, glbAlignment, glbThumbWidth, glbThumbHorPos, glbThumbVertPos, glbThumbRounded, glbThumbReflection, _
                            glbBlur, glbBlurValue, False, True, _
                            glbHD480WS)

                Else
                    CreateBMPImages(TxtImageFile, xImageText, ImageList.Items.Item(iImagePosition - 1), glbOutline, glbOutlineAsBrush, glbOutlineType, glbBackground, glbFill, _
                        glbFont, glbOrientation, _
                        glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, True, glbHDSize, glbAlignment, glbThumbWidth, glbThumbHorPos, glbThumbVertPos, glbThumbRounded, glbThumbReflection, _
                            glbBlur, glbBlurValue, False, True, _
                            glbHD480WS)

                End If


                ' Blank video needs only one video line for the whole run. bVideoLineWritten, kept
                ' by the caller, stops the line from being repeated.
                If glbBlankVideo Then
                    If bVideoLineWritten = False Then
                        oMuxBatch.WriteLine("-v """ & glbAppDataPath & "\Encoding\TempMPG.m2v""")
                        oMuxBatch.WriteLine("-vduration DEFAULT")
                        ' When glbHDSize is nonzero, the MKV video line also sets a 24000/1001 fps
                        ' frame duration.
                        If glbHDSize = 0 Then
                            oMuxBatchMKV.WriteLine("""--forced-track"" ""0:no"" ""--compression"" ""0:none"" ""-d"" ""0"" ""-A"" ""-S"" ""-T"" ""--no-global-tags"" ""--no-chapters"" """ & glbAppDataPath & "\Encoding\" & glbBlankVideoFile & """")
                        Else
                            oMuxBatchMKV.WriteLine("""--forced-track"" ""0:no"" ""--default-duration"" ""0:24000/1001fps"" ""--compression"" ""0:none"" ""-d"" ""0"" ""-A"" ""-S"" ""-T"" ""--no-global-tags"" ""--no-chapters"" """ & glbAppDataPath & "\Encoding\" & glbBlankVideoFile & """")
                        End If
                        bVideoLineWritten = True
                    End If
                Else
                    ' The first image either starts the still-image list or, when encoding, names
                    ' one pre-encoded video file.
                    If iCounter = 1 Then
                        If glbEncode = False Then
                            oMuxBatch.WriteLine("-v """ & TxtImageFile & """")
                            ' The first image's duration comes from its own length, xaGen(0), not
                            ' the running total.
                            oMuxBatch.WriteLine("-vduration " & ConvertToFS(xaGen(0), IFPS, False))
                        Else
                            oMuxBatch.WriteLine("-v """ & glbAppDataPath & "\Encoding\EncVid.m2v""")
                            ' For the first entry xFSHexa is its own frame count. Setting
                            ' bVideoLineWritten makes every later entry only add its frame count
                            ' to oFramesFile.
                            oFramesFile.WriteLine(xFSHexa)
                            ' Split first image file information for 1st vKeyFrame and add it for MKV
                            If glbHDSize = 0 Then
                                oMuxBatchMKV.WriteLine("""--forced-track"" ""0:no"" ""--compression"" ""0:none"" ""-d"" ""0"" ""-A"" ""-S"" ""-T"" ""--no-global-tags"" ""--no-chapters"" """ & glbAppDataPath & "\Encoding\EncVid.m2v""")
                            Else
                                ' When glbHDSize is nonzero, the encoded video is the .h264 file,
                                ' not the .m2v one.
                                oMuxBatchMKV.WriteLine("""--forced-track"" ""0:no"" ""--default-duration"" ""0:24000/1001fps"" ""--compression"" ""0:none"" ""-d"" ""0"" ""-A"" ""-S"" ""-T"" ""--no-global-tags"" ""--no-chapters"" """ & glbAppDataPath & "\Encoding\EncVid.h264""")
                            End If

                            bVideoLineWritten = True
                        End If
                    Else
                        If bVideoLineWritten = False Then
                            ' Without encoding, each later image becomes its own numbered video
                            ' input, e.g. "-v_2".
                            oMuxBatch.WriteLine("-v_" & Trim(iCounter) & " """ & TxtImageFile & """")
                            ' only add duration on last file
                            If iIndex = iIndexLast And iNode = AudioList.Nodes(iIndex - 1).Nodes(1).Nodes.Count Then

                                oMuxBatch.WriteLine("-vduration_" & Trim(iCounter) & " DEFAULT")

                            Else

                                oMuxBatch.WriteLine("-vduration_" & Trim(iCounter) & " " & ConvertToFS(xaGen(0), IFPS, False))

                            End If
                        Else
                            ' In encode mode the video line is already written, so only this
                            ' entry's frame length is recorded.
                            oFramesFile.WriteLine(xFSHexa)
                        End If

                    End If
                End If
            Next
            If iIndex = iIndexLast Then
                oChaptersMKV.WriteLine("CHAPTER" & CreateStrCounter(iCounter) & "NAME=" & xMKVChapter)
                GenerateTrackInfo(bFirstTrack, _
                    saLineVals(1), saLineVals(2), saLineVals(3), saLineVals(4), saLineVals(5), xaGen(1), xChapterNoImage, xaGen(0))
            End If
            ' Audio Section


            glbAudioFiles = glbAudioFiles + 1

            ' The track ID is read from the item's Nodes(0) text and put into every "X" of the MKV
            ' templates.
            xTagInfo = ExtractAudioID(AudioList.Nodes(iIndex - 1).Nodes(0).Text, True)

            xMKVDefaultAudio = strMKVDefaultAudio.Replace("X", xTagInfo)
            xMKVAudioDelay = strMKVDefaultAudioCompr.Replace("X", xTagInfo)

            ' With AAC+ set, each MKV audio input gets the SBR flag for track 0.
            If glbAACPlus Then
                xFramesHexa = """--aac-is-sbr"" ""0:1"" "
            Else
                xFramesHexa = ""
            End If

            ' The first audio item starts the disc audio track and sets the MKV track order
            ' "0:0,1:ID", video being file 0 and this audio file 1.
            If iIndex = iIndexStart Then
                oMuxBatch.WriteLine("-a1 """ & Trim(AudioList.Nodes.Item(iIndex - 1).Text) & """")
                oMuxBatch.WriteLine("-a1lang en")
                oMuxBatch.WriteLine("-a1ext 1")
                oMuxBatchMKV.WriteLine(xFramesHexa & """--forced-track"" """ & xTagInfo & ":no""" _
                                                                         & xMKVAudioDelay & """-a""" & xMKVDefaultAudio _
                                                                         & """" & Trim(AudioList.Nodes.Item(iIndex - 1).Text) & """")
                'CreateTrackInfo
                xTrackOrder = "0:0,1:" & xTagInfo
                xPreviousTrack = "1:" & xTagInfo
            Else
                ' Later items are appended: the disc batch numbers them by iIndex, and the MKV
                ' line puts "+" in front of the file name.
                oMuxBatch.WriteLine("-a1_" & Trim(Str(iIndex)) & " """ & Trim(AudioList.Nodes.Item(iIndex - 1).Text) & """")
                oMuxBatchMKV.WriteLine(xFramesHexa & """-a""" & xMKVDefaultAudio & """+" _
                                        & Trim(AudioList.Nodes.Item(iIndex - 1).Text) & """")
                'CreateTrackInfo
                If xAppendOrder <> "" Then
                    xAppendOrder = xAppendOrder & ","
                End If
                ' Each append entry links "file:track" to the file before it. For example, with ID
                ' 0 and glbAudioFiles 2, the entry is "2:0:1:0".
                xAppendOrder = xAppendOrder & Trim(glbAudioFiles) & ":" & xTagInfo & ":" _
                               & xPreviousTrack
                xPreviousTrack = Trim(glbAudioFiles) & ":" & xTagInfo
            End If

        Else
            ' Without child nodes, the whole audio item is one chapter and one image.
            iCounter = iCounter + 1
            iImagePosition = iImagePosition + 1
            xChapterNoImage = saLineVals(1)
            xinfo = ""
            ' Joins the text of every audio item in the list, not only this one, so each image can
            ' show the full track list.
            For i = 0 To AudioList.Nodes.Count - 1
                xaGen2 = Split(AudioList.Nodes(i).Nodes(1).Text, "|")
                ' Replace separator char [|] with \r\n if there is subtitle text
                ' in the second column
                If i = 0 Then
                Else
                    xinfo = xinfo & vbCrLf
                End If
                ' Rows with at least 7 fields take their text from column 6; shorter rows use
                ' column 2.
                If UBound(xaGen2) > 5 Then
                    xinfo = xinfo & xaGen2(6).Trim
                Else
                    xinfo = xinfo & xaGen2(2).Trim
                End If
            Next
            ' Same frame arithmetic as the child-entry path, using the item's own duration from
            ' saLineVals(0).
            If bFirst = True Then
                strTimeSum = saLineVals(0)
                xFSHexa = ConvertToFS(strTimeSum, IFPS, True)
                strSum = xFSHexa
                strTimeSinceStart = 0
                xLastLineTime = strSum
                bFirst = False
            Else
                strTimeSum = TimeCalc(strTimeSum, saLineVals(0), "+")
                xFSHexa = ConvertToFS(strTimeSum, IFPS, True)
                xFSHexa = Trim(Val(xFSHexa) - Val(strSum))
                strTimeSinceStart = strSum
                strSum = TimeCalcFS(strSum, xFSHexa, "+")
                xLastLineTime = strSum
            End If


            ' Passes iIndex - 1 as the entry index, so CreateImageText sees this item's place in
            ' the whole list.
            xMKVChapter = CreateImageText(saLineVals(1), _
                           saLineVals(2), saLineVals(3), saLineVals(4), saLineVals(5), _
                           saLineVals(6), saLineVals(7), glbMKVChapterFormat, xinfo, iIndex - 1, True)
            xMKVChapter = Replace(xMKVChapter, vbCrLf, " ")

            ' Here each call has one chapter, so only the last audio item skips the next chapter
            ' start time.
            If Not iIndex = iIndexLast Then
                oChaptersMKV.WriteLine("CHAPTER" & CreateStrCounter(iCounter) & "NAME=" & xMKVChapter)
                oChaptersMKV.WriteLine("CHAPTER" & CreateStrCounter(iCounter + 1) & "=" & strTimeSum)
                oQpFile.WriteLine(Trim(Val(strSum) - 1) & " I -1")
                oChapterFrameFile.WriteLine(Trim(Val(strSum) - 1))
                GenerateTrackInfo(bFirstTrack, _
                    saLineVals(1), saLineVals(2), saLineVals(3), saLineVals(4), saLineVals(5), saLineVals(6), xChapterNoImage, saLineVals(0))
            End If
            TxtImageFile = glbAppDataPath & "\Encoding\TmpImage" & Format(iCounter, "0##") & ".bmp"
            xImageText = CreateImageText(saLineVals(1), _
                 saLineVals(2), saLineVals(3), saLineVals(4), saLineVals(5), _
                 saLineVals(6), saLineVals(7), glbTemplate, xInfo, _
                 iIndex - 1, glbTemplateEnabled)
            If glbBlankVideo = True Then
                CreateSRTLines(strTimeSinceStart, xLastLineTime, xImageText, _
               IFPS, SRTLineCount, xOutType)
            End If

            ' Picks the picture as in the child-entry path, with iImagePosition going up once per
            ' audio item.
            If ImageList.Items.Count <= 0 Then
                CreateBMPImages(TxtImageFile, xImageText, "DEFAULT", glbOutline, glbOutlineAsBrush, glbOutlineType, glbBackground, glbFill, _
                        glbFont, glbOrientation, _
                        glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, True, glbHDSize, glbAlignment, glbThumbWidth, glbThumbHorPos, _
                        glbThumbVertPos, glbThumbRounded, glbThumbReflection, _
                        glbBlur, glbBlurValue, False, True, _
                        glbHD480WS)

            ElseIf iImagePosition > ImageList.Items.Count Then

                CreateBMPImages(TxtImageFile, xImageText, ImageList.Items.Item(ImageList.Items.Count - 1), glbOutline, glbOutlineAsBrush, glbOutlineType, glbBackground, glbFill, _
                    glbFont, glbOrientation, _
                    glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, True, glbHDSize, glbAlignment, glbThumbWidth, _
                    glbThumbHorPos, glbThumbVertPos, glbThumbRounded, glbThumbReflection, _
                        glbBlur, glbBlurValue, False, _
                        True, glbHD480WS)

            Else

                CreateBMPImages(TxtImageFile, xImageText, ImageList.Items.Item(iImagePosition - 1), glbOutline, glbOutlineAsBrush, glbOutlineType, glbBackground, glbFill, _
                    glbFont, glbOrientation, _
                    glbNTSCVideo, glbWideScreen, glbEncode, glbFontAutoSize, True, glbHDSize, glbAlignment, glbThumbWidth, _
                    glbThumbHorPos, glbThumbVertPos, glbThumbRounded, glbThumbReflection, _
                        glbBlur, glbBlurValue, False, True, _
                            glbHD480WS)

            End If

            If glbBlankVideo Then
                If bVideoLineWritten = False Then
                    oMuxBatch.WriteLine("-v """ & glbAppDataPath & "\Encoding\TempMPG.m2v""")
                    oMuxBatch.WriteLine("-vduration DEFAULT")
                    If glbHDSize = 0 Then
                        oMuxBatchMKV.WriteLine("""--forced-track"" ""0:no"" ""--compression"" ""0:none"" ""-d"" ""0"" ""-A"" ""-S"" ""-T"" ""--no-global-tags"" ""--no-chapters"" """ & glbAppDataPath & "\Encoding\" & glbBlankVideoFile & """")
                    Else
                        oMuxBatchMKV.WriteLine("""--forced-track"" ""0:no"" ""--default-duration"" ""0:24000/1001fps"" ""--compression"" ""0:none"" ""-d"" ""0"" ""-A"" ""-S"" ""-T"" ""--no-global-tags"" ""--no-chapters"" """ & glbAppDataPath & "\Encoding\" & glbBlankVideoFile & """")
                    End If
                    bVideoLineWritten = True
                End If
            Else
                If iCounter = 1 Then
                    If glbEncode = False Then
                        oMuxBatch.WriteLine("-v """ & TxtImageFile & """")
                        oMuxBatch.WriteLine("-vduration " & ConvertToFS(saLineVals(0), IFPS, False))
                    Else
                        oMuxBatch.WriteLine("-v """ & glbAppDataPath & "\Encoding\EncVid.m2v""")
                        oFramesFile.WriteLine(xFSHexa)
                        ' Split first image file information for 1st vKeyFrame and add it for MKV
                        If glbHDSize = 0 Then
                            oMuxBatchMKV.WriteLine("""--forced-track"" ""0:no"" ""--compression"" ""0:none"" ""-d"" ""0"" ""-A"" ""-S"" ""-T"" ""--no-global-tags"" ""--no-chapters"" """ & glbAppDataPath & "\Encoding\EncVid.m2v""")
                        Else
                            oMuxBatchMKV.WriteLine("""--forced-track"" ""0:no"" ""--default-duration"" ""0:24000/1001fps"" ""--compression"" ""0:none"" ""-d"" ""0"" ""-A"" ""-S"" ""-T"" ""--no-global-tags"" ""--no-chapters"" """ & glbAppDataPath & "\Encoding\EncVid.h264""")
                        End If

                        bVideoLineWritten = True
                    End If
                Else
                    If bVideoLineWritten = False Then
                        oMuxBatch.WriteLine("-v_" & Trim(Str(iCounter)) & " """ & TxtImageFile & """")
                        ' only add duration on last file
                        If iIndex = iIndexLast Then

                            oMuxBatch.WriteLine("-vduration_" & Trim(Str(iCounter)) & " DEFAULT")

                        Else

                            oMuxBatch.WriteLine("-vduration_" & Trim(Str(iCounter)) & " " & ConvertToFS(saLineVals(0), IFPS, False))

                        End If
                    Else
                        oFramesFile.WriteLine(xFSHexa)
                    End If

                End If
            End If
            If iIndex = iIndexLast Then
                oChaptersMKV.WriteLine("CHAPTER" & CreateStrCounter(iCounter) & "NAME=" & xMKVChapter)
                GenerateTrackInfo(bFirstTrack, _
                    saLineVals(1), saLineVals(2), saLineVals(3), saLineVals(4), saLineVals(5), saLineVals(6), xChapterNoImage, saLineVals(0))
            End If


            ' Audio lines are built exactly as in the child-entry path above, so a change to the
            ' output format must be made in both places.
            glbAudioFiles = glbAudioFiles + 1

            xTagInfo = ExtractAudioID(AudioList.Nodes(iIndex - 1).Nodes(0).Text, True)

            xMKVDefaultAudio = strMKVDefaultAudio.Replace("X", xTagInfo)
            xMKVAudioDelay = strMKVDefaultAudioCompr.Replace("X", xTagInfo)
            xFramesHexa = ""
            If glbAACPlus Then
                xFramesHexa = """--aac-is-sbr"" ""0:1"" "
            Else
                xFramesHexa = ""
            End If
            If iIndex = iIndexStart Then
                oMuxBatch.WriteLine("-a1 """ & Trim(AudioList.Nodes.Item(iIndex - 1).Text) & """")
                oMuxBatch.WriteLine("-a1lang en")
                oMuxBatch.WriteLine("-a1ext 1")
                oMuxBatchMKV.WriteLine(xFramesHexa & """--forced-track"" """ & xTagInfo & ":no""" _
                                       & xMKVAudioDelay _
                                                                   & """-a""" & xMKVDefaultAudio _
                                                                         & """" & Trim(AudioList.Nodes.Item(iIndex - 1).Text) & """")
                'CreateTrackInfo

                xTrackOrder = "0:0,1:" & xTagInfo
                xPreviousTrack = "1:" & xTagInfo
            Else
                oMuxBatch.WriteLine("-a1_" & Trim(Str(iIndex)) & " """ & Trim(AudioList.Nodes.Item(iIndex - 1).Text) & """")
                oMuxBatchMKV.WriteLine(xFramesHexa & """-a""" & xMKVDefaultAudio & """+" _
                                         & Trim(AudioList.Nodes.Item(iIndex - 1).Text) & """")
                'CreateTrackInfo
                If xAppendOrder <> "" Then
                    xAppendOrder = xAppendOrder & ","
                End If
                xAppendOrder = xAppendOrder & Trim(glbAudioFiles) & ":" & xTagInfo & ":" _
                               & xPreviousTrack
                xPreviousTrack = Trim(glbAudioFiles) & ":" & xTagInfo
            End If
        End If
        ' Audio Section above

        If glbBlankVideo Then
            ' Reinstate blur value back to what it was before we temporarily disabled it
            ' for the compile of the image strips
            glbBlur = bBlur
        End If
    End Sub

    ''' <summary>
    ''' Writes the closing options after the last CreateMuxFiles call, using the final frame total,
    ''' chapter counter, track order and append order it left behind.
    ''' </summary>
    Private Sub FinaliseMuxFile(ByVal iCounter As Int32, ByVal iIndexStart As Int32, ByVal iIndexLast As Int32, ByVal IFPS As Double, ByVal strSum As String, ByVal xTrackOrder As String, ByVal xAppendOrder As String)
        ' global Variable
        glbAudioDuration = ""
        If glbBlankVideo Then
            ' The blank-video subtitles go into MKV as a UTF-8 SRT track. The output is split at
            ' the total time from strSum, so the video does not run past the audio.
            oMuxBatchMKV.WriteLine("""--forced-track"" ""0:no"" ""-s"" ""0"" ""-D"" ""-A"" ""-T"" ""--no-global-tags"" ""--no-chapters"" """ & glbAppDataPath & "\Encoding\SubFile.srt"" ""--sub-charset"" ""0:UTF-8""")
            glbAudioDuration = ConvertFSToTime(strSum, IFPS, 0)
            oMuxBatchMKV.WriteLine("""--split"" ""timecodes:" & glbAudioDuration & """")
            oMuxBatch.WriteLine("-s1 """ & glbAppDataPath & "\Encoding\SubFileDVD.sst""")
            oMuxBatch.WriteLine("-s1lang en")
            oMuxBatch.WriteLine("-s1ext 1")
            ' The disc subtitle display mode depends on widescreen: WIDE_LB when set, LB_PAN
            ' otherwise.
            If glbWideScreen = True Then
                oMuxBatch.WriteLine("-s1dmode WIDE_LB")
            Else
                oMuxBatch.WriteLine("-s1dmode LB_PAN")
            End If
        End If
        oMuxBatchMKV.WriteLine("""--track-order"" """ & xTrackOrder & """")
        ' With more than one chapter, cell, program and chapter breaks all read the same frame
        ' file.
        If iCounter > 1 Then
            oMuxBatch.WriteLine("-cellfr """ & glbAppDataPath & "\Encoding\EncChFile.txt""")
            oMuxBatch.WriteLine("-progfr """ & glbAppDataPath & "\Encoding\EncChFile.txt""")
            oMuxBatch.WriteLine("-chapfr """ & glbAppDataPath & "\Encoding\EncChFile.txt""")
        End If
        ' only add if appending
        If iIndexLast > iIndexStart Then
            oMuxBatchMKV.WriteLine("""--append-to"" """ & xAppendOrder & """")
        End If
        oMuxBatchMKV.WriteLine("""--chapters"" """ & glbAppDataPath & "\Encoding\chaptersMKV.txt""")
        ' User options are written last, after all options built here.
        If Not glbMKVCmdLine = "" Then
            oMuxBatchMKV.WriteLine(CreateMKVCmdLine(glbMKVCmdLine))
        End If


    End Sub
    ''' <summary>
    ''' Closes all eight writers, which also flushes them, so it must run after FinaliseMuxFile.
    ''' Every writer is closed without a check, so each must have been opened even if it got no
    ''' lines in this run.
    ''' </summary>
    Private Sub CloseMuxFiles()
        oMuxBatch.Close()
        oMuxBatchMKV.Close()
        oChaptersMKV.Close()
        oFramesFile.Close()
        oQpFile.Close()
        oChapterFrameFile.Close()
        oSubtitleFile.Close()
        oSubtitleFileDVD.Close()
    End Sub
#End Region


End Class

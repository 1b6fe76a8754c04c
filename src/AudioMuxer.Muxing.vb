' Drives a muxing run of the audio list into DVD or MKV output. StartMuxingOperation picks a frame
' rate, then either builds one mux file from every list entry or, in split mode, handles entries
' one at a time. Each pass runs InitialiseMuxFile, CreateMuxFiles, FinaliseMuxFile, CloseMuxFiles
' and EncodeIfNeeded, then MuxFilesTogether. MuxFilesTogether shows modal progress dialogs and
' reads their outcome afterwards from the shared glbCancel and glbReturnString fields. A single
' run reports through message boxes, while a split run appends to glbStatusReport, which is shown
' once at the end.
Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class AudioMuxer
	Inherits Form

	''' <summary>
	''' Checked against "CUE Entries" by StartMuxingOperation, which may switch it to "Main Audio
	''' Track" for one run and restores the starting value afterwards.
	''' </summary>
	Public Shared glbSplitFilesMethod As String
	Public Shared glbSplitFiles As Boolean
	Public Shared glbThumbnails As Boolean
	Public Shared glbMKVExport As Boolean
	Public Shared glbDVDExportIso As Boolean
	''' <summary>
	''' Compared as text with glbAudioDuration, so the two only order correctly when both use this
	''' zero-padded HH:MM:SS.mmm layout; for example, "05:12:00.000" sorts above it.
	''' </summary>
	Public Const glbMaxAudioDurationBlankVideo As String = "05:00:00.000"
	''' <summary>
	''' Marker text that must appear in glbReturnString after the second blank-video preparation
	''' step for that step to count as successful.
	''' </summary>
	Public Const glbEac3toOK As String = "eac3to processing took"
	Public Shared jpegCodec As ImageCodecInfo
	Dim ErrorMessage As New DialogErrorMessage
	Dim StatusReport As New DialogStatusReport
	''' <summary>
	''' Read after each modal progress dialog closes; blank text means no error was reported, and
	''' any other text is shown or logged as the error.
	''' </summary>
	Public Shared glbReturnString As String
	''' <summary>
	''' Holds the messages for each file in split mode, each followed by a blank line, and is copied
	''' into the status report dialog at the end of the run.
	''' </summary>
	Public Shared glbStatusReport As String
	Public Shared glbNameOfExportDirectory As String
	Public Shared glbArgumentString As String
	Public Shared glbCancel As Boolean
	Public Shared glbSuccess As Boolean
	Public Shared glbShowProgress As Boolean
	''' <summary>
	''' Paths separated by newlines, cleared before a CUE split list is built and deleted one by one
	''' in RemoveSplitList.
	''' </summary>
	Public Shared glbFilesToDelete As String
	''' <summary>
	''' Held False by PrepareSplitList while it appends temporary nodes, and set back to True
	''' afterwards.
	''' </summary>
	Public Shared glbUpdateAudioTotal As Boolean = True

	''' <summary>
	''' Produces the final output for one run. DVD output with blank video first runs two
	''' preparation dialogs, and only continues if the second one's output contains glbEac3toOK. The
	''' muxing dialog follows, and then the result is reported. xOutFile is only used for messages,
	''' thumbnails and the split-mode VOB move.
	''' </summary>
	Private Sub MuxFilesTogether(ByVal xOutLocation As String, ByVal xOutFile As String, ByVal xOutType As String)
		Dim strBaseFilename As String
		Dim strExtension As String
		Dim strMessage As String
		Dim EAC3toOK As Boolean
		Dim MPEGFileName As String
		Dim MKVVideoName As String
		Dim strSeparator As String
		Dim dlgProgressMerging As ProgressMerging
		Dim dlgProgressAudio As ProgressAudio
		Dim dlgProgressMuxing As ProgressMuxing
		Dim ex As Exception

		strMessage = ""
		EAC3toOK = False
		' The separator adds a second newline between message parts only in single mode, so a
		' message box reads "DVD created in "X"." followed by a blank line and then the export
		' text, while status report entries stay compact.
		If glbSplitFiles Then
			strSeparator = ""
		Else
			strSeparator = vbNewLine
		End If

		If xOutType = "DVD" Then
			If glbBlankVideo Then
				' Blank video goes through temporary files under the Encoding folder: the merge
				' step targets TempMKV.mkv, which is then turned into TempMPG.m2v.
				MKVVideoName = glbAppDataPath & "\Encoding\TempMKV.mkv"
				MPEGFileName = glbAppDataPath & "\Encoding\TempMPG.m2v"

				dlgProgressMerging = New ProgressMerging
				glbDisplayText = glbNameOfOutputFile
				dlgProgressMerging.Text = "Preparation Step 1..."
				dlgProgressMerging.Owner = Me
				dlgProgressMerging.ShowDialog()
				dlgProgressMerging.Dispose()

				strBaseFilename = ReturnBaseFilename(MKVVideoName, True)
				strExtension = ReturnExtension(MKVVideoName)
				If Not glbCancel Then
					If Trim(glbReturnString) = "" Then
						' If the merge left a "-001" split piece, that piece replaces the expected
						' file and the "-002" piece is discarded, so later steps always find the
						' fixed name.
						If File.Exists(strBaseFilename & "-001" & strExtension) Then
							AudioToolBox.DeleteFile(MKVVideoName)
							My.Computer.FileSystem.MoveFile(strBaseFilename & "-001" & strExtension, MKVVideoName, True)
							AudioToolBox.DeleteFile(strBaseFilename & "-002" & strExtension)
						End If

						dlgProgressAudio = New ProgressAudio
						glbShowProgress = True
						' Quoted source, track selector "1:", quoted target and a progress switch;
						' for example, "C:\A\TempMKV.mkv" 1: "C:\A\TempMPG.m2v" -progressnumbers.
						glbArgumentString = """" & MKVVideoName & """ 1: " & """" & MPEGFileName & """" & " -progressnumbers"
						dlgProgressAudio.Text = "Preparation Step 2..."
						glbDisplayText = glbNameOfOutputFile
						dlgProgressAudio.Owner = Me
						dlgProgressAudio.ShowDialog()
						dlgProgressAudio.Dispose()

						' The temporary MKV is removed whatever the outcome. The m2v is kept only
						' when the step was not cancelled and the success marker was found.
						AudioToolBox.DeleteLogFile(MPEGFileName)
						AudioToolBox.DeleteFile(MKVVideoName)

						If Not glbCancel And glbReturnString.Contains(glbEac3toOK) Then
							EAC3toOK = True
						Else
							AudioToolBox.DeleteFile(MPEGFileName)
						End If
					End If
				Else
					' On cancel, any split pieces left by the merge step are removed.
					AudioToolBox.DeleteFile(strBaseFilename & "-001" & strExtension)
					AudioToolBox.DeleteFile(strBaseFilename & "-002" & strExtension)
				End If
			Else
				' Without blank video there is no preparation, so muxing proceeds straight away.
				EAC3toOK = True
			End If

			If EAC3toOK Then
				dlgProgressMuxing = New ProgressMuxing
				glbDisplayText = glbNameOfOutputFile
				dlgProgressMuxing.Owner = Me
				dlgProgressMuxing.ShowDialog()
				dlgProgressMuxing.Dispose()

				If Not glbCancel Then
					If glbReturnString = "" Then
						' An empty result from the muxing dialog is still checked with
						' CheckSubError, so a subtitle problem can surface as error text.
						glbReturnString = CheckSubError()
					End If

					If Not glbSplitFiles Then
						If Trim(glbReturnString) <> "" Then
							ShowMainForm()
							ErrorMessage.TextBoxError.Text = glbReturnString
							ErrorMessage.ShowDialog()
						Else
							If glbBlankVideo Then
								' ForceDVDSubtitle runs only after a clean blank-video mux, and
								' before the optional ISO export.
								ForceDVDSubtitle(xOutLocation)
							End If

							If glbDVDExportIso Then
								' ExportDVD can append text to strMessage through its ByRef
								' argument; that text is placed after the "created" line.
								ExportDVD(xOutLocation, xOutFile, strMessage)
							End If
							If strMessage = "" Then
								strMessage = "DVD created in """ & xOutLocation & """."
							Else
								strMessage = "DVD created in """ & xOutLocation & """." & vbNewLine & strSeparator & strMessage
							End If
							ShowMainForm()

							MsgBox(strMessage, MsgBoxStyle.OKOnly + MsgBoxStyle.Information)
						End If
					Else
						If Trim(glbReturnString) <> "" Then
							glbStatusReport = glbStatusReport & glbReturnString & vbNewLine & vbNewLine
						Else
							' In split mode the DVD title file is moved onto the per-entry .mpg
							' name; if it is missing, only an error line is logged.
							If File.Exists(xOutLocation & "\VTS_01_1.VOB") Then
								If glbDVDExportIso Then
									ExportDVD(xOutLocation, xOutFile, strMessage)
								End If

								If glbThumbnails Then
									SaveAsJpeg(xOutFile, glbAppDataPath & "\Encoding\TmpImage001.bmp", 80)
								End If

								Try
									AudioToolBox.DeleteFile(xOutFile)

									' The move overwrites the target, which was deleted just
									' before. A failure in either step is turned into an error
									' message rather than ending the run.
									My.Computer.FileSystem.MoveFile(xOutLocation & "\VTS_01_1.VOB", xOutFile, True)

									If strMessage = "" Then
										strMessage = "<MPG File> """ & xOutFile & """ created."
									Else
										strMessage = "<MPG File> """ & xOutFile & """ created." & vbNewLine & strSeparator & strMessage
									End If
								Catch ex
									If strMessage = "" Then
										strMessage = "Error creating File """ & xOutFile & """."
									Else
										strMessage = "Error creating File """ & xOutFile & """." & vbNewLine & strSeparator & strMessage
									End If
								End Try

								glbStatusReport = glbStatusReport & strMessage & vbNewLine & vbNewLine
							Else
								glbStatusReport = glbStatusReport & "Error: DVD-Video File not found." & vbNewLine & vbNewLine
							End If
						End If
					End If
				End If
			Else
				' Reached when blank-video preparation was cancelled or did not report success.
				strMessage = "Operation cancelled or Error has occurred."
				If glbSplitFiles = False Then
					ShowMainForm()
					MsgBox(strMessage, MsgBoxStyle.OKOnly + MsgBoxStyle.Information)
				Else
					glbStatusReport = glbStatusReport & strMessage & vbNewLine & vbNewLine
				End If
			End If
		Else
			' MKV path: one merge dialog writes glbNameOfOutputFile directly, and no separate
			' muxing dialog follows.
			dlgProgressMerging = New ProgressMerging
			glbDisplayText = glbNameOfOutputFile
			dlgProgressMerging.Owner = Me
			dlgProgressMerging.ShowDialog()
			dlgProgressMerging.Dispose()

			strBaseFilename = ReturnBaseFilename(glbNameOfOutputFile, True)
			strExtension = ReturnExtension(glbNameOfOutputFile)

			If Not glbCancel Then
				' The "-001" piece replaces the output only for blank video with no reported
				' error; otherwise any pieces are left in place.
				If Trim(glbReturnString) = "" And glbBlankVideo Then
					If File.Exists(strBaseFilename & "-001" & strExtension) Then
						AudioToolBox.DeleteFile(glbNameOfOutputFile)
						My.Computer.FileSystem.MoveFile(strBaseFilename & "-001" & strExtension, glbNameOfOutputFile, True)
						AudioToolBox.DeleteFile(strBaseFilename & "-002" & strExtension)
					End If
				End If

				If Not glbSplitFiles Then
					If Trim(glbReturnString) <> "" Then
						ShowMainForm()
						ErrorMessage.TextBoxError.Text = glbReturnString
						ErrorMessage.ShowDialog()
					Else
						If glbThumbnails Then
							' The thumbnail is written beside xOutFile from a fixed temporary
							' bitmap, at quality 80.
							SaveAsJpeg(xOutFile, glbAppDataPath & "\Encoding\TmpImage001.bmp", 80)
						End If

						If glbMKVExport Then
							ExportMKV(strMessage)
						End If
						If strMessage = "" Then
							strMessage = "MKV File """ & xOutFile & """ created."
						Else
							strMessage = "MKV File """ & xOutFile & """ created." & vbNewLine & strSeparator & strMessage
						End If
						ShowMainForm()

						MsgBox(strMessage, MsgBoxStyle.OKOnly + MsgBoxStyle.Information)
					End If
				Else
					If Trim(glbReturnString) <> "" Then
						glbStatusReport = glbStatusReport & glbReturnString & vbNewLine & vbNewLine
					Else
						If glbThumbnails Then
							SaveAsJpeg(xOutFile, glbAppDataPath & "\Encoding\TmpImage001.bmp", 80)
						End If

						If glbMKVExport Then
							ExportMKV(strMessage)
						End If
						If strMessage = "" Then
							strMessage = "<MKV File> """ & xOutFile & """ created."
						Else
							strMessage = "<MKV File> """ & xOutFile & """ created." & vbNewLine & strSeparator & strMessage
						End If
						glbStatusReport = glbStatusReport & strMessage & vbNewLine & vbNewLine
					End If
				End If
			Else
				' Cancelled MKV run: only the split pieces are removed, and no message is shown or
				' logged.
				AudioToolBox.DeleteFile(strBaseFilename & "-001" & strExtension)
				AudioToolBox.DeleteFile(strBaseFilename & "-002" & strExtension)
			End If
		End If
	End Sub

	''' <summary>
	''' Removes every character that a Windows path or file name cannot contain; for example,
	''' "AC/DC: Live?" becomes "ACDC Live".
	''' </summary>
	Public Shared Function RemoveInvalidChars(ByVal strInput As String) As String
		Dim strInvalidChars() As Char
		Dim strInvalidChar As Char

		'Retrieve invalid characters
		strInvalidChars = New Char() {"\"c, "/"c, ":"c, "*"c, "?"c, "<"c, ">"c, "|"c, """"c}

		For Each strInvalidChar In strInvalidChars
			strInput = strInput.Replace(strInvalidChar, "")
		Next
		Return strInput
	End Function

	''' <summary>
	''' Splits a "|"-separated node text into trimmed, path-cleaned fields. Fields 1 and 2 give the
	''' subfolder, and fields 6 and 7 or a mask give the file name. Element 0 is never used. The
	''' caller must supply at least three fields.
	''' </summary>
	Public Shared Sub DeriveDirectoryAndFilename(ByVal strInput As String, ByVal iIndex As Integer, ByRef strSubDirectory As String, ByRef strFileName As String, ByVal strMask As String)
		Dim sInput() As String
		Dim i As Integer
		Dim K As Integer
		Dim cSelection As Char
		Dim cReference As Char

		sInput = Split(strInput, "|")

		K = UBound(sInput)
		For I = 0 To K
			sInput(I) = Trim(sInput(I))
			sInput(I) = RemoveInvalidChars(sInput(I))
		Next I

		' Subfolder choice: "f1 - f2" when both fields are set, otherwise whichever one is set,
		' and "Unknown" when neither is.
		If sInput(1) <> "" Then
			If sInput(2) <> "" Then
				strSubDirectory = sInput(1) & " - " & sInput(2)
			Else
				strSubDirectory = sInput(1)
			End If
		Else
			If sInput(2) <> "" Then
				strSubDirectory = sInput(2)
			Else
				strSubDirectory = "Unknown"
			End If
		End If

		If strMask = "" Then
			' Without a mask and with at least eight fields, the name is "f7 - f6", f7, f6 or
			' "Track NN"; with fewer fields it repeats the subfolder name.
			If UBound(sInput) >= 7 Then
				If sInput(7) <> "" Then
					If sInput(6) <> "" Then
						strFileName = sInput(7) & " - " & sInput(6)
					Else
						strFileName = sInput(7)
					End If
				Else
					If sInput(6) <> "" Then
						strFileName = sInput(6)
					Else
						' "0#" pads to two digits, so index 3 gives "Track 03".
						strFileName = "Track " & Format(iIndex, "0#")
					End If
				End If
			Else
				strFileName = strSubDirectory
			End If
		Else
			' Mask expansion: %A, %L, %D, %G, %C, %T, %N and %F (case-insensitive) insert fields 1
			' to 8, and a field beyond the last one present adds nothing. For example, mask "%N.
			' %T" with f7="05" and f6="Song" gives "05. Song".
			strFileName = ""
			I = 1
			While I <= Len(strMask)
				cSelection = Mid(strMask, I, 1)
				If cSelection = "%" Then
					If I + 1 <= Len(strMask) Then
						cReference = Mid(strMask, I + 1, 1)
						If Char.ToUpperInvariant(cReference) = "A" Then
							If K >= 1 Then
								strFileName = strFileName & sInput(1)
							End If
						ElseIf Char.ToUpperInvariant(cReference) = "L" Then
							If K >= 2 Then
								strFileName = strFileName & sInput(2)
							End If
						ElseIf Char.ToUpperInvariant(cReference) = "D" Then
							If K >= 3 Then
								strFileName = strFileName & sInput(3)
							End If
						ElseIf Char.ToUpperInvariant(cReference) = "G" Then
							If K >= 4 Then
								strFileName = strFileName & sInput(4)
							End If
						ElseIf Char.ToUpperInvariant(cReference) = "C" Then
							If K >= 5 Then
								strFileName = strFileName & sInput(5)
							End If
						ElseIf Char.ToUpperInvariant(cReference) = "T" Then
							If K >= 6 Then
								strFileName = strFileName & sInput(6)
							End If
						ElseIf Char.ToUpperInvariant(cReference) = "N" Then
							If K >= 7 Then
								strFileName = strFileName & sInput(7)
							End If
						ElseIf Char.ToUpperInvariant(cReference) = "F" Then
							If K >= 8 Then
								strFileName = strFileName & sInput(8)
							End If
						Else
							' An unknown code such as "%X" is copied literally, and both
							' characters are consumed.
							strFileName = strFileName & cSelection & cReference
						End If
						I = I + 1
					Else
						' A "%" at the very end of the mask is kept as an ordinary character.
						strFileName = strFileName & cSelection
					End If
				Else
					strFileName = strFileName & cSelection
				End If
				I = I + 1
			End While
		End If
	End Sub

	''' <summary>
	''' Builds the output path for list entry iIndex (1-based, hence the -1 node index). It creates
	''' the subfolder when needed, returns the path through xOutputFile and logs a start line to
	''' glbStatusReport.
	''' </summary>
	Private Sub DeriveNameOutputFile(ByVal iIndex As Integer, ByVal xOutLocation As String, ByVal xOutType As String, ByRef xOutputFile As String)
		Dim strSubDirectory As String
		Dim strOutputFileNameOnly As String
		Dim ex As Exception

		strSubDirectory = ""
		strOutputFileNameOnly = ""

		DeriveDirectoryAndFilename(AudioList.Nodes.Item(iIndex - 1).Nodes.Item(1).Text, iIndex, strSubDirectory, strOutputFileNameOnly, "")

		If xOutType = "DVD" Then
			strOutputFileNameOnly = strOutputFileNameOnly & ".mpg"

			' For DVD the last nine characters of the location are dropped before the subfolder is
			' added; for example, a 20-character location keeps its first 11.
			xOutLocation = Mid(xOutLocation, 1, Len(xOutLocation) - 9)
		Else
			strOutputFileNameOnly = strOutputFileNameOnly & ".mkv"
		End If
		If Directory.Exists(xOutLocation & "\" & strSubDirectory) = False Then
			'create directory
			Try
				' A failed folder creation is ignored here; a later write to that path is where
				' the problem would appear.
				Directory.CreateDirectory(xOutLocation & "\" & strSubDirectory)
			Catch ex
			End Try
		End If

		xOutputFile = xOutLocation & "\" & strSubDirectory & "\" & strOutputFileNameOnly

		'Remember and show filename
		glbStatusReport = glbStatusReport & "*** Muxing of " & xOutputFile & " started..." & vbNewLine & "(source: " & Trim(AudioList.Nodes.Item(iIndex - 1).Text) & ")" & vbNewLine
	End Sub

	''' <summary>
	''' Saves the image at strSrcImage as a JPEG named after ReturnBaseFilename(strFilename) plus
	''' ".jpg", using the shared jpegCodec and the given quality (80 in the calls in this file).
	''' Errors while saving are swallowed, but loading the bitmap happens outside the Try.
	''' </summary>
	Public Sub SaveAsJpeg(ByVal strFilename As String, ByVal strSrcImage As String, ByVal QualityValue As Long)
		Dim mParams As EncoderParameters
		Dim mParam As EncoderParameter

		' Quality is passed as a Long because that EncoderParameter overload is the one GDI+
		' expects for the JPEG quality value.
		mParam = New EncoderParameter(Encoder.Quality, QualityValue)

		mParams = New EncoderParameters(1)

		mParams.Param(0) = mParam

		strFilename = ReturnBaseFilename(strFilename, True) & ".jpg"
		Dim BMP As Bitmap 'declare new bitmap called BMP
		BMP = New Bitmap(strSrcImage.Replace("\"c, Path.DirectorySeparatorChar))
		Try
			BMP.Save(strFilename.Replace("\"c, Path.DirectorySeparatorChar), jpegCodec, mParams)
			BMP.Dispose()
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Returns the first installed GDI+ encoder whose MIME type matches exactly, for example
	''' "image/jpeg", or Nothing if none matches.
	''' </summary>
	Private Function GetEncoderInfo(ByVal mimeType As String) As ImageCodecInfo
		Dim J As Integer
		Dim encoders() As ImageCodecInfo

		encoders = ImageCodecInfo.GetImageEncoders()
		For J = 0 To encoders.Length - 1
			If encoders(J).MimeType = mimeType Then
				Return encoders(J)
			End If
		Next J
		Return Nothing
	End Function

	''' <summary>
	''' True as soon as any entry's second child node has more than one child. The loop stops at the
	''' first hit, and an empty list gives False.
	''' </summary>
	Private Function CUEEntryFound() As Boolean
		Dim I As Integer

		I = 0
		CUEEntryFound = False
		Do While I <= AudioList.Nodes.Count - 1 And CUEEntryFound = False
			If AudioList.Nodes.Item(I).Nodes.Item(1).Nodes.Count > 1 Then
				CUEEntryFound = True
			End If
			I = I + 1
		Loop
	End Function

	''' <summary>
	''' Appends a temporary flat copy of the list after the original entries. Entries with children
	''' under child 1 go through SplitFile, and the others are copied with their two child nodes.
	''' Returns the 1-based first and last indexes of the appended block.
	''' </summary>
	Private Sub PrepareSplitList(ByRef iStartIdx As Integer, ByRef iLastIndex As Integer)
		Dim I As Integer
		Dim iNewIndex As Integer

		glbUpdateAudioTotal = False

		iStartIdx = AudioList.Nodes.Count

		For I = 0 To (iStartIdx - 1)
			If AudioList.Nodes.Item(I).Nodes.Item(1).Nodes.Count > 0 Then
				SplitFile(I, True, False, False, False, False)
			Else
				AudioList.Nodes.Add(AudioList.Nodes.Item(I).Text)
				iNewIndex = AudioList.Nodes.Count - 1
				AudioList.Nodes.Item(iNewIndex).Nodes.Add(AudioList.Nodes.Item(I).Nodes.Item(0).Text)
				AudioList.Nodes.Item(iNewIndex).Nodes.Add(AudioList.Nodes.Item(I).Nodes.Item(1).Text)
			End If
		Next I

		glbUpdateAudioTotal = True

		' The original count plus one is the 1-based index of the first appended node; for
		' example, 3 originals and 5 added give 4 to 8.
		iStartIdx = iStartIdx + 1
		iLastIndex = AudioList.Nodes.Count
	End Sub

	''' <summary>
	''' Undoes PrepareSplitList and deletes the listed leftover files.
	''' </summary>
	Private Sub RemoveSplitList(ByVal iStartIdx As Integer, ByVal iLastIndex As Integer)
		Dim i As Integer
		Dim sFiles() As String

		' The node at iStartIdx-1 is removed once per index in the range; later nodes shift down
		' each time, so indexes 4 to 8 remove the five appended nodes at position 3.
		For I = iStartIdx To iLastIndex
			AudioList.Nodes.Item(iStartIdx - 1).Remove()
		Next I

		sFiles = Split(glbFilesToDelete, vbNewLine)

		For I = 0 To UBound(sFiles)
			If Trim(sFiles(I)) <> "" Then
				AudioToolBox.DeleteFile(sFiles(I))
			End If
		Next I

	End Sub

	''' <summary>
	''' Entry point of a muxing run. Single mode gathers entries 1 to Count into one mux file. Split
	''' mode handles each entry, or each CUE-derived entry, separately, logging to the status
	''' report. Limits on duration and chapter points are checked before encoding and muxing.
	''' </summary>
	Private Sub StartMuxingOperation(ByVal xOutLocation As String, ByVal xOutType As String)
		Dim bCreateMuxFile As Boolean
		Dim bAppendToEnd As Boolean
		Dim EAC3toOK As Boolean
		Dim bCancel As Boolean

		Dim iTotalNumberOfChapterPoints As Integer
		Dim iMaxLengthOfIdentifier As Integer

		Dim oFileTime As Long
		Dim frameRate As Double
		Dim i, j, k As Integer
		Dim iSplitStartIdx As Integer
		Dim strVideoFile As String
		Dim strMessage As String
		Dim strEACOutput As String
		Dim strAudioDuration As String
		Dim strLastFileTime As String
		Dim strAllTagCharacteristics As String
		Dim strStartDirectory As String
		Dim strCurrentOutputLocation As String
		Dim strFile As String
		Dim ex As Exception

		strVideoFile = ""
		strMessage = ""
		strEACOutput = ""
		strAllTagCharacteristics = ""
		strCurrentOutputLocation = ""
		iMaxLengthOfIdentifier = 0
		iTotalNumberOfChapterPoints = 0
		oFileTime = 0

		' 30000/1001 for NTSC and 25 for PAL when glbHDSize is 0, and 24000/1001 for every HD
		' size.
		If glbHDSize = 0 Then
			If glbNTSCVideo Then
				frameRate = 29.97002997002997
			Else
				frameRate = 25
			End If
		Else
			frameRate = 23.976023976023978
		End If

		' These flags are reset here because the dialogs and helpers only ever set them, and
		' earlier runs would otherwise leak through.
		glbCancel = False
		glbSuccess = True
		glbNameOfImageFile = ""

		bCreateMuxFile = True
		bAppendToEnd = False
		iTotalNumberOfChapterPoints = 0
		iMaxLengthOfIdentifier = 0

		k = 1
		j = AudioList.Nodes.Count

		If Not glbSplitFiles Then
			'Initialise output file
			InitialiseMuxFile(xOutLocation, xOutLocation, xOutType)

			glbAudioFiles = 0
			strAudioDuration = ""
			strEACOutput = ""
			strVideoFile = ""

			glbTagArtist = ""
			glbTagAlbum = ""
			glbTagComment = ""
			glbTagGenre = ""
			glbTagDate = ""
			glbTagTracks = ""
			glbTrackTimes = ""

			'All required files added at this point
			For I = k To j
				' Every entry is appended to the same mux file; the chapter count and the
				' identifier width build up through the ByRef arguments.
				CreateMuxFiles(I, k, j, frameRate, bCreateMuxFile, bAppendToEnd, iTotalNumberOfChapterPoints, _
				iMaxLengthOfIdentifier, strVideoFile, oFileTime, xOutType, strAudioDuration, strEACOutput, _
				strLastFileTime, strAllTagCharacteristics)
			Next I
			'Finalise the muxer file
			FinaliseMuxFile(iTotalNumberOfChapterPoints, k, j, frameRate, strVideoFile, strAudioDuration, strEACOutput)

			CloseMuxFiles()

			'Addition - Start
			EAC3toOK = True
			If glbBlankVideo And Not glbAudioDuration = "" Then
				' Answering Yes cancels the run silently, while No carries on past the blank-video
				' limit.
				If glbAudioDuration > glbMaxAudioDurationBlankVideo Then
					If MsgBox("Total Audio Duration is above maximum of """ & glbMaxAudioDurationBlankVideo & """ for Blank Video." & vbNewLine & "Deselect the ""Blank Video""Option, and restart the process." & vbNewLine & vbNewLine & "Select Yes to Cancel or No to continue with creating a non-compliant output.", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
						EAC3toOK = False
					End If
				End If
			End If
			'Addition - End

			If EAC3toOK Then
				' Chapter limits: above 99 for DVD or above 999 for MKV, processing stops with a
				' message.
				If xOutType = "DVD" And iTotalNumberOfChapterPoints > 99 Then
					MsgBox("More than 99 Chapter Points found for DVD." & vbNewLine & "Processing will be cancelled.", vbExclamation, "Error Message")
				ElseIf xOutType <> "DVD" And iTotalNumberOfChapterPoints > 999 Then
					MsgBox("More than 999 Chapter Points found for MKV." & vbNewLine & "Processing will be cancelled.", vbExclamation, "Error Message")
				Else
					' EncodeIfNeeded returns error text; only a blank result with no cancel allows
					' muxing.
					strMessage = EncodeIfNeeded(xOutType, iTotalNumberOfChapterPoints)

					If Len(Trim(strMessage)) = 0 And Not glbCancel Then
						MuxFilesTogether(xOutLocation, xOutLocation, xOutType)
					Else
						ShowMainForm()
						MsgBox("An Error has occurred during Video Encoding" & vbNewLine & "or Process Cancelled on request.", vbExclamation, "Error Message")
					End If
				End If
			End If
		Else
			'Split files
			'Loop through list of audio files
			'Delete all entries in StatusReport
			glbStatusReport = ""
			i = 1
			strStartDirectory = glbSplitFilesMethod
			If glbSplitFilesMethod = "CUE Entries" Then
				' When no entry has more than one CUE child, the run falls back to one file per
				' main entry; the method is restored after the loop.
				If CUEEntryFound() Then
					glbFilesToDelete = ""
					'Prepare list
					PrepareSplitList(i, j)
					' The loop then starts at the first appended node, so only the temporary
					' entries are processed.
					iSplitStartIdx = i
				Else
					glbSplitFilesMethod = "Main Audio Track"
				End If
			End If

			' Cancellation is checked between entries only; the entry in progress always finishes
			' its steps.
			Do While I <= j And Not glbCancel
				bCreateMuxFile = True
				bAppendToEnd = False
				iTotalNumberOfChapterPoints = 0
				oFileTime = 0

				DeriveNameOutputFile(I, xOutLocation, xOutType, strCurrentOutputLocation)

				If xOutType = "DVD" Then
					'Initialise output file
					InitialiseMuxFile(xOutLocation, strCurrentOutputLocation, xOutType)

					' In split DVD mode the shared DVD working folder is deleted before each entry
					' so that the previous entry's files cannot be picked up.
					If Directory.Exists(xOutLocation) Then
						bCancel = False
						My.Forms.AudioToolBox.DeleteDirectoryRecursive(xOutLocation, bCancel)
					End If
				Else
					InitialiseMuxFile(strCurrentOutputLocation, strCurrentOutputLocation, xOutType)
				End If
				glbAudioFiles = 0
				strAudioDuration = ""
				strEACOutput = ""
				strVideoFile = ""

				glbTagArtist = ""
				glbTagAlbum = ""
				glbTagComment = ""
				glbTagGenre = ""
				glbTagDate = ""
				glbTagTracks = ""
				glbTrackTimes = ""


				'All required files added at this point
				CreateMuxFiles(I, I, I, frameRate, bCreateMuxFile, bAppendToEnd, iTotalNumberOfChapterPoints, _
				iMaxLengthOfIdentifier, strVideoFile, oFileTime, xOutType, strAudioDuration, strEACOutput, _
				strLastFileTime, strAllTagCharacteristics)

				'Finalise the muxer file
				FinaliseMuxFile(iTotalNumberOfChapterPoints, I, I, frameRate, strVideoFile, strAudioDuration, strEACOutput)

				CloseMuxFiles()

				'Addition - Start
				If glbBlankVideo And Not glbAudioDuration = "" And glbAudioDuration > glbMaxAudioDurationBlankVideo Then
					glbStatusReport = glbStatusReport & "Total Audio Duration is above maximum of """ & glbMaxAudioDurationBlankVideo & """ for Blank Video. Deselect the ""Blank Video""Option, and restart the process."
				ElseIf xOutType = "DVD" And iTotalNumberOfChapterPoints > 99 Then
					glbStatusReport = glbStatusReport & "More than 99 Chapter Points found for DVD. Processing has been cancelled."
				ElseIf xOutType <> "DVD" And iTotalNumberOfChapterPoints > 999 Then
					glbStatusReport = glbStatusReport & "More than 999 Chapter Points found for MKV. Processing has been cancelled."
				Else
					strMessage = EncodeIfNeeded(xOutType, iTotalNumberOfChapterPoints)

					If Len(Trim(strMessage)) = 0 And Not glbCancel Then
						MuxFilesTogether(xOutLocation, strCurrentOutputLocation, xOutType)
					Else
						glbStatusReport = glbStatusReport & "An Error has occurred during Video Encoding or Process Cancelled on request" & vbNewLine & vbNewLine
					End If
				End If

				I = I + 1
			Loop

			' Checked after a possible fallback switch, so the temporary list is removed only when
			' it was actually built.
			If glbSplitFilesMethod = "CUE Entries" Then
				RemoveSplitList(iSplitStartIdx, j)
			End If

			glbSplitFilesMethod = strStartDirectory

			StatusReport.TextBoxReport.Text = glbStatusReport
			'Addition - Start
			If xOutType = "DVD" Then
				' The DVD working folder is emptied and removed after a split run; failures are
				' ignored.
				Try
					For Each strFile In Directory.GetFiles(xOutLocation)
						AudioToolBox.DeleteFile(strFile)
					Next

					My.Forms.AudioToolBox.DeleteDirectory(xOutLocation)
				Catch ex
				End Try
			Else
				If glbSplitFiles And Directory.Exists(glbNameOfExportDirectory) Then
					bCancel = False
					My.Forms.AudioToolBox.DeleteDirectoryRecursive(glbNameOfExportDirectory, bCancel)
				End If
			End If
			'Addition - End
			ShowMainForm()
			Beep()
			StatusReport.ShowDialog()
		End If
	End Sub

	''' <summary>
	''' Asks before deleting an existing StartDirectory and retries failed deletes until they
	''' succeed or the user cancels. Callers must pass both flags as False for the loop to run.
	''' Answering No leaves both flags unchanged, and a missing folder sets bLoopCanBeEnded.
	''' </summary>
	Private Sub RemoveDirectory(ByVal StartDirectory As String, ByRef bLoopCanBeEnded As Boolean, ByRef bOperationCancelled As Boolean)
		Dim bCancel As Boolean

		bCancel = False

		If Directory.Exists(StartDirectory) Then
			If MsgBox("""" & StartDirectory & """ already exists." & vbNewLine & "Press Yes to delete it or No to return.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
				While Not bLoopCanBeEnded And Not bOperationCancelled
					bCancel = False

					My.Forms.AudioToolBox.DeleteDirectoryRecursive(StartDirectory, bCancel)

					If bCancel Then
						' DeleteDirectoryRecursive reports failure through its ByRef flag;
						' anything other than Retry ends the loop as cancelled.
						If MsgBox("An error occurred when deleting files from """ & StartDirectory & """.", MsgBoxStyle.RetryCancel) <> MsgBoxResult.Retry Then
							bOperationCancelled = True
						End If
					Else
						bLoopCanBeEnded = True
					End If
				End While
			End If
		Else
			bLoopCanBeEnded = True
		End If
	End Sub

End Class

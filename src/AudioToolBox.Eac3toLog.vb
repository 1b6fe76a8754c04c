' Reads the log files that external audio tools leave under glbAppDataPath and turns them into
' tree-view feedback and follow-up work. ParseEac3toLog pulls the quoted output paths from the
' eac3to log's file-creation block and returns them, newline-separated, through its ByRef
' argument. UpdateAfterRun attaches each log found as a child of TreeViewAudio.SelectedNode,
' decides success from marker strings, appends "target|source" lines to NodesToAddToList and sets
' icons. It then moves the selection to the next visible node, so SelectedNode must be set before
' it is called.
Partial Public Class AudioToolBox
    Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' strListOfFiles is cleared first, so a missing or unreadable log, or one without "Writing
  ''' WAVs...", yields an empty string. For the line Creating file "D:\out\1.wav", pos1 is 15 and
  ''' pos2 is 28, and Mid(line, 16, 12) returns D:\out\1.wav.
  ''' </summary>
  Public Sub ParseEac3toLog(ByRef strListOfFiles As String)
    'Parses the Eac3to.log and creates a List of converted files

    Dim i As Integer
    Dim j As Integer
    Dim pos1 As Integer
    Dim pos2 As Integer
    Dim boolWriteWaves As Boolean = False
    Dim boolCreatingFileEndReached As Boolean = False
    Dim boolFirstNode As Boolean = True
    Dim strLog As String

    strListOfFiles = ""

    If System.IO.File.Exists(glbAppDataPath & "\Eac3to\log.txt") Then
      Dim sr As System.IO.StreamReader

      Try
        sr = New System.IO.StreamReader(glbAppDataPath & "\Eac3to\log.txt", glbLatin1Encoding)
        strLog = sr.ReadToEnd
        ' NUL characters are removed so the Contains and Split calls below see plain text; a read
        ' failure is treated as an empty log.
        strLog = strLog.Replace(ChrW(0), "")
        sr.Close()
      Catch ex As Exception
        strLog = ""
      End Try

      If strLog <> "" Then
        ' Lines are split on vbNewLine, so the parsing assumes CR+LF line endings.
        Dim arrLines() As String = Split(strLog, vbNewLine, , CompareMethod.Binary)

        'skip all lines until line "Writing WAVs..." is reached
        i = 0
        ' Setting boolWriteWaves ends this loop, so only the first "Writing WAVs..." section of
        ' the log is used.
        Do While i <= UBound(arrLines) And Not boolWriteWaves
          If arrLines(i).Contains("Writing WAVs...") Then
            boolWriteWaves = True

            'skip all lines until first line that contains "Creating file" is reached
            j = i + 1
            ' Skips ahead to the first "Creating file " line; if none follows, j passes the end
            ' and the collecting loop below does not run.
            Do Until j > UBound(arrLines)
              If arrLines(j).Contains("Creating file ") Then Exit Do
              j = j + 1
            Loop

            ' Collects consecutive "Creating file " lines; the first line without that text ends
            ' the block.
            Do Until j > UBound(arrLines) Or boolCreatingFileEndReached
              If arrLines(j).Contains("Creating file ") Then
                pos1 = InStr(arrLines(j), """")
                ' InStrRev takes the last quote on the line, so the whole path between the outer
                ' quotes is kept even if text follows it.
                pos2 = InStrRev(arrLines(j), """")
                If pos1 > 0 And pos2 > 0 Then
                  ' boolFirstNode keeps a leading newline out of the result, so the list is joined
                  ' with vbNewLine only between entries.
                  If boolFirstNode Then
                    strListOfFiles = Trim(Mid(arrLines(j), pos1 + 1, pos2 - (pos1 + 1)))
                    boolFirstNode = False
                  Else
                    strListOfFiles = strListOfFiles + vbNewLine + Trim(Mid(arrLines(j), pos1 + 1, pos2 - (pos1 + 1)))
                  End If
                End If
              Else
                boolCreatingFileEndReached = True
              End If
              j = j + 1
            Loop
          End If
          i = i + 1
        Loop
      End If
    End If
  End Sub

  ''' <summary>
  ''' Run after a conversion, with the current item as TreeViewAudio.SelectedNode. Each log file
  ''' present is added as a child node with icon 5, and its text is checked for a completion marker.
  ''' DTSEncoding suppresses the success handling and the move to the next node.
  ''' </summary>
  Private Sub UpdateAfterRun(ByVal DTSEncoding As Boolean, ByVal bConvertFirstToWav As Boolean)
    Dim NewSelectedNode As TreeNode

    Dim bJump2NextNode As Boolean = False
    Dim bError As Boolean
    Dim bSoxSuccess As Boolean
    Dim bQaacSuccess As Boolean
    Dim bNeroSuccess As Boolean
    Dim bMKVExtractSuccess As Boolean
    Dim bffdcaencSuccess As Boolean
    Dim bSpecWebSuccess As Boolean
    Dim strNewFileToConvert As String = ""

    Dim strEac3toLog As String
    Dim strSoxLog As String
    Dim strQaacLog As String
    Dim strNeroLog As String
    Dim strMKVExtractLog As String
    Dim strFFDCAEncLog As String
    Dim strSpecWebLog As String
    Dim srtmp As System.IO.StreamReader

    strEac3toLog = ""
    strSoxLog = ""
    strQaacLog = ""
    strNeroLog = ""
    strMKVExtractLog = ""
    strFFDCAEncLog = ""
    strSpecWebLog = ""

    ' bError starts True and is cleared when eac3to fails, so True means eac3to succeeded. Each
    ' success flag starts True, so a tool whose log is absent never counts as a failure.
    bError = True
    bQaacSuccess = True
    bNeroSuccess = True
    bMKVExtractSuccess = True
    bffdcaencSuccess = True
    bSoxSuccess = True
    bSpecWebSuccess = True

    If System.IO.File.Exists(glbAppDataPath & "\Eac3to\log.txt") Then
      Try
        srtmp = New System.IO.StreamReader(glbAppDataPath & "\Eac3to\log.txt", glbLatin1Encoding)
        strEac3toLog = srtmp.ReadToEnd
        strEac3toLog = strEac3toLog.Replace(ChrW(0), "")
        srtmp.Close()
      Catch ex As Exception
        strEac3toLog = ""
      End Try

      TreeViewAudio.SelectedNode.Nodes.Add("Eac3to LOG --> " & vbNewLine & strEac3toLog)
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).ImageIndex = 5
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).SelectedImageIndex = 5

      ' The eac3to run counts as successful only if its log contains "eac3to processing took".
      If Not strEac3toLog.Contains("eac3to processing took") Then bError = False
    End If

    If System.IO.File.Exists(glbAppDataPath & "\SoX\sox.log") Then
      Try
        srtmp = New System.IO.StreamReader(glbAppDataPath & "\SoX\sox.log", glbLatin1Encoding)
        strSoxLog = srtmp.ReadToEnd
        strSoxLog = strSoxLog.Replace(ChrW(0), "")
        srtmp.Close()
      Catch ex As Exception
        strSoxLog = ""
      End Try

      TreeViewAudio.SelectedNode.Nodes.Add("Sox LOG --> " & vbNewLine & strSoxLog)
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).ImageIndex = 5
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).SelectedImageIndex = 5

      If Not strSoxLog.Contains("Done.") Then bSoxSuccess = False
    End If

    If System.IO.File.Exists(glbAppDataPath & "\Encoding\qaac.log") Then
      Try
        srtmp = New System.IO.StreamReader(glbAppDataPath & "\Encoding\qaac.log", glbLatin1Encoding)
        strQaacLog = srtmp.ReadToEnd
        strQaacLog = strQaacLog.Replace(ChrW(0), "")
        srtmp.Close()
      Catch ex As Exception
        strQaacLog = ""
      End Try

      TreeViewAudio.SelectedNode.Nodes.Add("Qaac LOG --> " & vbNewLine & strQaacLog)
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).ImageIndex = 5
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).SelectedImageIndex = 5

      If Not strQaacLog.Contains("samples processed in") Then bQaacSuccess = False
    End If

    If System.IO.File.Exists(glbAppDataPath & "\Encoding\nero.log") Then
      Try
        srtmp = New System.IO.StreamReader(glbAppDataPath & "\Encoding\nero.log", glbLatin1Encoding)
        strNeroLog = srtmp.ReadToEnd
        strNeroLog = strNeroLog.Replace(ChrW(0), "")
        srtmp.Close()
      Catch ex As Exception
        strNeroLog = ""
      End Try

      TreeViewAudio.SelectedNode.Nodes.Add("Nero AAC Decoder LOG --> " & vbNewLine & strNeroLog)
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).ImageIndex = 5
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).SelectedImageIndex = 5
      ' No marker is checked here: the presence of nero.log alone marks the run as failed, and
      ' mkvextract.log below is treated the same way.
      bNeroSuccess = False
    End If

    If System.IO.File.Exists(glbAppDataPath & "\Encoding\mkvextract.log") Then
      Try
        srtmp = New System.IO.StreamReader(glbAppDataPath & "\Encoding\mkvextract.log", glbLatin1Encoding)
        strMKVExtractLog = srtmp.ReadToEnd
        strMKVExtractLog = strMKVExtractLog.Replace(ChrW(0), "")
        srtmp.Close()
      Catch ex As Exception
        strMKVExtractLog = ""
      End Try

      TreeViewAudio.SelectedNode.Nodes.Add("MKVExtract LOG --> " & vbNewLine & strMKVExtractLog)
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).ImageIndex = 5
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).SelectedImageIndex = 5
      bMKVExtractSuccess = False
    End If

    If System.IO.File.Exists(glbAppDataPath & "\Encoding\freedts.log") Then
      Try
        srtmp = New System.IO.StreamReader(glbAppDataPath & "\Encoding\freedts.log", glbLatin1Encoding)
        strFFDCAEncLog = srtmp.ReadToEnd
        strFFDCAEncLog = strFFDCAEncLog.Replace(ChrW(0), "")
        srtmp.Close()
      Catch ex As Exception
        strFFDCAEncLog = ""
      End Try

      TreeViewAudio.SelectedNode.Nodes.Add("ffdcaenc LOG --> " & vbNewLine & strFFDCAEncLog)
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).ImageIndex = 5
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).SelectedImageIndex = 5

      If Not strFFDCAEncLog.Contains("Done.") Then bffdcaencSuccess = False
    End If

    If System.IO.File.Exists(glbAppDataPath & "\Encoding\specweb.log") Then
      Try
        srtmp = New System.IO.StreamReader(glbAppDataPath & "\Encoding\specweb.log", glbLatin1Encoding)
        strSpecWebLog = srtmp.ReadToEnd
        strSpecWebLog = strSpecWebLog.Replace(ChrW(0), "")
        srtmp.Close()
      Catch ex As Exception
        strSpecWebLog = ""
      End Try

      TreeViewAudio.SelectedNode.Nodes.Add("SpecWeb LOG --> " & vbNewLine & strSpecWebLog)
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).ImageIndex = 5
      TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).SelectedImageIndex = 5

      If Not strSpecWebLog.Contains("Successfully completed") Then bSpecWebSuccess = False
    End If

    ' All seven flags must still be True for the run to count as a success.
    If bError And bQaacSuccess And bNeroSuccess And bMKVExtractSuccess And bffdcaencSuccess And bSoxSuccess And bSpecWebSuccess Then
      ' When DTSEncoding is True, a successful run changes nothing, and the failure icons below
      ' are still applied.
      If Not DTSEncoding Then
        ' The second target takes precedence whenever it is non-empty.
        If TargetFileToBeCreated2 <> "" Then
          strNewFileToConvert = TargetFileToBeCreated2
        Else
          strNewFileToConvert = TargetFileToBeCreated1
        End If

        ' A ".wavs" target adds no entry to NodesToAddToList, so no follow-up item is queued for
        ' it.
        If Not strNewFileToConvert.EndsWith(".wavs") Then
          If bConvertFirstToWav Then
            ' Each queued entry is one line in the form "target|source". When the file was first
            ' converted to WAV, the source is passed through ReturnBaseFilename with True instead
            ' of being used as the raw path.
            NodesToAddToList = NodesToAddToList + strNewFileToConvert + "|" + ReturnBaseFilename(SourceFileToBeConverted, True) + vbNewLine
          Else
            NodesToAddToList = NodesToAddToList + strNewFileToConvert + "|" + SourceFileToBeConverted + vbNewLine
          End If

          TreeViewAudio.SelectedNode.Nodes.Add(strNewFileToConvert & " created")
        Else
          'IN THIS CASE A NEW NODE WON'T BE CREATED; THE LIST OF MONO-WAVS IS STORED IN A FILE THAT HAS SAME NAME
          'AS THE AUDIOFILE BEING EXTRACTED, ONLY WITH EXTENSION ".wavs"
          TreeViewAudio.SelectedNode.Nodes.Add(strNewFileToConvert & " mono-wavs created")
        End If

        ' Icon 2 on both the new child and the selected node marks success; icon 3, set in the
        ' Else branch, marks failure.
        TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).ImageIndex = 2
        TreeViewAudio.SelectedNode.Nodes(TreeViewAudio.SelectedNode.Nodes.Count - 1).SelectedImageIndex = 2
        TreeViewAudio.SelectedNode.ImageIndex = 2
        TreeViewAudio.SelectedNode.SelectedImageIndex = 2
      End If
    Else
      TreeViewAudio.SelectedNode.ImageIndex = 3
      TreeViewAudio.SelectedNode.SelectedImageIndex = 3
      ' The hint is chosen from the eac3to log text, and the ArcSoft message is checked first. For
      ' the dcadec error, the suggested decoder depends on glbDTSDecoder; other failures show no
      ' message.
      If strEac3toLog.Contains("The ArcSoft DTS Decoder reported an error while decoding.") Then
        MsgBox("The ArcSoft DTS Decoder reported a problem with the file """ & TreeViewAudio.SelectedNode.Text & """." & vbNewLine & vbNewLine & "Try to run the conversion again with the libav DTS Decoder option enabled.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Warning")
      ElseIf strEac3toLog.Contains("The libDcaDec DTS Decoder reported the error") Then
        If glbDTSDecoder Then
          MsgBox("The dcadec DTS Decoder reported a problem with the file """ & TreeViewAudio.SelectedNode.Text & """." & vbNewLine & vbNewLine & "Try to run the conversion again with the ArcSoft DTS Decoder option enabled.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Warning")
        Else
          MsgBox("The dcadec DTS Decoder reported a problem with the file """ & TreeViewAudio.SelectedNode.Text & """." & vbNewLine & vbNewLine & "Try to run the conversion again with the libav DTS Decoder option enabled.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Warning")
        End If
      End If
    End If

    If Not DTSEncoding Then
      ' Walks the selection forward through NextVisibleNode, passing over nodes whose selected
      ' icon is 3. The first other node gets selected icon 4 and the loop stops. If no such node
      ' exists, the selection ends on the last visible node.
      Do Until TreeViewAudio.SelectedNode.NextVisibleNode Is Nothing Or bJump2NextNode
        'Keep moving Selected node in order to set the decoding as sucessful 
        'Exit while the next listed node's selected icon is different than ImageIndex 3 (conversion failed)
        'BUT beware of bJump2NextNode variable. It is set to true in 1 particular case
        NewSelectedNode = TreeViewAudio.SelectedNode.NextVisibleNode
        TreeViewAudio.SelectedNode = NewSelectedNode
        If TreeViewAudio.SelectedNode.SelectedImageIndex <> 3 Then
          TreeViewAudio.SelectedNode.SelectedImageIndex = 4
          ' Refresh repaints the tree at once so the new icon shows without waiting for the form's
          ' next paint.
          TreeViewAudio.Refresh()
          bJump2NextNode = True
        End If
      Loop
    End If

  End Sub
End Class

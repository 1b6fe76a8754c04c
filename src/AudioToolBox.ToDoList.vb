' Builds and runs a batch of audio conversion jobs for the streams listed in TreeViewAudio. A
' first pass asks the user about overwrites, core extraction and decoder choice, and encodes each
' stream as one text command line. The lines are joined with CRLF into StrListOfCommands, and a
' line may carry a second ' | ' segment for a follow-up encode. A second pass splits that text
' back into fields and drives a chain of modal progress dialogs, passing their inputs through
' shared glb* globals (glbArgumentString, glbDisplayText, glbShowProgress) and reading their
' outcome from glbReturnString, glbSuccess and glbCancel. The two passes communicate only through
' that text, so the separators ' > ', ' < ' and ' | ' and the field positions written in the first
' pass must match the indexes read in the second.
Imports System.IO
Imports AudioMuxer.AudioMuxer

Partial Public Class AudioToolBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TgtExtension is compared with the literals '.wav', '.w64', '.wavs', '.flac', '.m4a', '.ac3',
    ''' '.dts', '.dts.wav' and '.dtshd'. Any other value reaches the command with no target-specific
    ''' parameters and falls through to the generic conversion branch of the processing block.
    ''' </summary>
    Private Sub PrepareAndRunToDoList(ByVal TgtExtension As String)
        ' Locals declared without initializers start as False, 0 or Nothing under VB rules. Many
        ' of them are reassigned at the top of the per-stream or per-command loop before they are
        ' read.
        Dim BoolOverwrite As Boolean, BoolExtractCore As Boolean, BoolDTSCore As Boolean, BoolDoubleCh7 As Boolean, BoolForceCh6 As Boolean, _
        BoolMKA As Boolean, BoolTemp As Boolean, BoolToDoTempProcessing As Boolean, BoolWavFixCreate As Boolean, BoolIsMCH As Boolean, _
        BoolWav64Remove As Boolean, BoolFirstCommand As Boolean, _
        VarOuterCounter As Integer, VarInnerCounter As Integer, VarExtractTrackID As Integer, _
        SWResultInputFileIniFile As StreamWriter, _
        StrNameOfFileToBeConverted As String, StrNameOfTargetFile As String, StrTargetExtension As String, StrNameOfCommand As String, _
        StrExtractTemp As String, StrNeroTemp As String, StrNeroTempExtension As String, StrAudioStreamString As String, StrListOfCommands As String, _
        StrConversionFrom As String, StrNeroTempFile As String, StrFormat As String, StrFormatNowav64 As String, _
        StrTempFileToBeConverted As String, StrNameOfTempFileToBeConverted As String, StrTempAudio As String
        ' These arrays hold Split results in the processing block. InputFiles holds the command
        ' lines, InputFilesWithTargets the ' | ' segments of one line,
        ' InputFilesWithTargetsAndFormatSpec the ' < ' fields of the first segment,
        ' InputFilesWithSecondTargets the ' < ' fields of the second segment, and InputMonoWavs
        ' the mono WAV list. InputFiles is reused at the end for the names added to the muxer
        ' list.
        Dim InputFiles() As String, InputFilesWithTargets() As String, InputFilesWithTargetsAndFormatSpec() As String, _
        InputFilesWithSecondTargets() As String, InputMonoWavs() As String
        Dim StrAudioTempStreamID As String = "", StrMLPChanLayout As String = "", StrSpecWebTempFile As String = ""
        ' BoolShowSelectedDTSCore, BoolIsMLPCh18or19 and BoolToDoSpecWeb are not reset inside the
        ' stream loop. The 7.x decoder question is therefore asked at most once per run, and its
        ' answer applies to every later matching stream.
        Dim BoolReturned As Boolean = False, BoolContinueEvaluate As Boolean = True, BoolShowSelectedDTSCore As Boolean = True, BoolIsMLPCh18or19 As Boolean = False
        ' BoolSuccess is the result of the current command only. glbSuccess is part of the
        ' processing loop condition, so a False there stops the remaining commands, while a False
        ' BoolSuccess does not.
        Dim BoolToDoSpecWeb As Boolean = False, BoolTempConversion As Boolean = False, BoolSuccess As Boolean = True

        ' With no streams in the tree, nothing is built or run and no prompt appears.
        If TreeViewAudio.Nodes.Count > 0 Then
            ' BoolFirstCommand keeps the first line from getting a leading CRLF, so the later
            ' Split does not produce an empty first entry.
            StrListOfCommands = ""
            BoolFirstCommand = True
            ' The loop below selects each top-level node in turn and uses SelectedNode as the
            ' current stream. The selection highlight stays hidden until that walk ends.
            TreeViewAudio.HideSelection = True
            'START WARNING CHECK
            'If SpecWeb is used for a WAV, W64, M4A or FLAC target then offer to keep its 24-bit output
            If CheckBoxSpecWeb.Checked = True And glbWavBitDepth = False And (TgtExtension = ".wav" Or TgtExtension = ".w64" Or TgtExtension = ".m4a" Or TgtExtension = ".wavs" Or TgtExtension = ".flac") Then
                'If an input file is not 24 bits then set BoolContinueEvaluate to False
                VarOuterCounter = 1
                ' The scan stops at the first stream whose description, the text of its first
                ' child node, lacks '(24bits)'. For example, with three streams where the second
                ' is 16-bit, the loop ends after the second one with BoolContinueEvaluate False,
                ' and the question below is asked once.
                Do While VarOuterCounter <= TreeViewAudio.Nodes.Count And BoolContinueEvaluate
                    If TreeViewAudio.Nodes.Item(VarOuterCounter - 1).Nodes(0).Text.Contains("(24bits)") = False Then
                        BoolContinueEvaluate = False
                    End If
                    VarOuterCounter += 1
                Loop
                If BoolContinueEvaluate = False Then
                    ' Yes changes only the two UI controls. The builder below reads
                    ' ComboBoxWavBitDepth.SelectedItem for the '-down' value and glbWavBitDepth
                    ' for whether to add it at all.
                    If MsgBox("The SpecWeb Stereo to Surround converter will produce 24-bit output files." & Chr(13) & Chr(10) & "Do you want to preserve the 24 bits in the final result?" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Press Yes to keep the 24 bits and to set the 'Bit Depth to' parameter in the user interface accordingly or No to align the final result to the bit depth of the source file.", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                        CheckBoxWavBitDepth.Checked = True
                        ComboBoxWavBitDepth.SelectedItem = "24"
                    End If
                End If
            End If
            'END WARNING CHECK
            'START MAIN CODE BLOCK
            'Evaluate every selected audio stream
            For VarOuterCounter = 1 To TreeViewAudio.Nodes.Count
                ' Selecting the node makes SelectedNode the handle used for reading this stream
                ' and for setting its status image later.
                TreeViewAudio.SelectedNode = TreeViewAudio.Nodes(VarOuterCounter - 1)
                ' This description text is what every later Contains test inspects, such as '1Ch',
                ' '2Ch', '(16bits)', '(+core)', 'DTS-MA', '(3/2/2', the three PCM variants and
                ' 'Wave64'.
                StrAudioStreamString = TreeViewAudio.SelectedNode.Nodes(0).Text
                StrNeroTemp = "" : StrNameOfFileToBeConverted = "" : StrNameOfTargetFile = "" : StrNeroTempExtension = "" : StrMLPChanLayout = ""
                ' StrNameOfCommand is the parent node's text, which the command line quotes as the
                ' source field. Clearing these values before DeriveTgtFile means no name,
                ' extension or extract flag from the previous stream carries into this one.
                StrTargetExtension = TgtExtension : StrNameOfCommand = TreeViewAudio.SelectedNode.Text : BoolExtractCore = False : StrExtractTemp = ""
                'DeriveTgtFile updates the variable StrNameOfFileToBeConverted
                DeriveTgtFile(VarOuterCounter - 1, StrTargetExtension, StrNameOfFileToBeConverted, StrNameOfTargetFile, StrNameOfCommand, StrNeroTempExtension, BoolExtractCore, StrExtractTemp)
                ' BoolToDoTempProcessing decides whether the overwrite prompt applies. With
                ' SpecWeb on, a mono ('1Ch') stream skips the existence check and goes straight to
                ' building its command.
                BoolToDoTempProcessing = True
                If CheckBoxSpecWeb.Checked = True Then
                    If StrAudioStreamString.Contains("1Ch") = True Then
                        BoolToDoTempProcessing = False
                    End If
                End If
                'When Overwrite is not enabled then always overwrite
                BoolOverwrite = False
                'When Overwrite is enabled then only evaluate existence when BoolToDoTempProcessing
                If BoolToDoTempProcessing = True And CheckBoxOverwrite.Checked = True Then
                    ' Existence is tested on StrNameOfFileToBeConverted, not on
                    ' StrNameOfTargetFile. Answering No leaves BoolOverwrite False, so the stream
                    ' gets no command and its node shows image 3.
                    If System.IO.File.Exists(StrNameOfFileToBeConverted) = True Then
                        If MsgBox("File """ & StrNameOfFileToBeConverted & """ already exists." & vbNewLine & "Press Yes to overwrite the file or No to keep it.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            BoolOverwrite = True
                        End If
                    Else
                        BoolOverwrite = True
                    End If
                Else
                    ' When the Overwrite checkbox is off, or for a SpecWeb mono stream, the
                    ' command is built without asking.
                    BoolOverwrite = True
                End If
                ' The prompts below appear only for streams that will actually get a command.
                If BoolOverwrite = True Then
                    BoolWav64Remove = False
                    ' VB's And binds tighter than Or, so BoolExtractCore alone satisfies this
                    ' test. Otherwise StrNeroTempExtension must be '.wav', the description must
                    ' name one of the three PCM variants, and it must not mention 'Wave64'.
                    If BoolExtractCore = True Or StrNeroTempExtension = ".wav" And (StrAudioStreamString.Contains("PCM-Microsoft") = True Or StrAudioStreamString.Contains("PCM-Extensible") = True Or StrAudioStreamString.Contains("PCM-IEEE") = True) And Not StrAudioStreamString.Contains("Wave64") = True Then
                        ' BoolWav64Remove is set only when no bit-depth change, resampling or
                        ' remix is requested. For a '.flac' or '.m4a' target it drops the
                        ' intermediate file and the ' | ' segment. For '.m4a', and for '.flac' at
                        ' a level other than '8', it also drops '-progressnumbers', and that
                        ' absence routes the command into the direct FLAC or ProgressQaac branch
                        ' later.
                        If glbWavBitDepth = False And glbWavResample = False And CheckBoxRemix.Checked = False Then
                            BoolWav64Remove = True
                        End If
                    End If
                    ' BoolDTSCore is reset for every stream. True gives the command ' -core' as
                    ' its only conversion parameter, followed only by
                    ' '-simple'/'-progressnumbers', and adds no second encoder segment.
                    BoolDTSCore = False
                    ' This case covers a '.dts' target from a '.dts', '.cpt' or '.dtshd' source. A
                    ' stream marked '(+core)' is asked about extracting just the core, and any
                    ' other stream is asked about converting only to a compatible format; Yes in
                    ' either case sets BoolDTSCore.
                    If (StrNeroTempExtension = ".dts" Or StrNeroTempExtension = ".cpt" Or StrNeroTempExtension = ".dtshd") And StrTargetExtension = ".dts" Then
                        If StrAudioStreamString.Contains("(+core)") = True Then
                            If MsgBox("Extract only the Core stream from """ & StrNameOfCommand & """ or also to run the file through the DTS Encoder?" & Chr(13) & Chr(10) & "Press Yes to extract only the Core stream.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                BoolDTSCore = True
                            End If
                        ElseIf MsgBox("Convert only """ & StrNameOfCommand & """ to a DTS compatible format or also to run the file through the DTS Encoder?" & Chr(13) & Chr(10) & "Press Yes to convert only to a DTS compatible format.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            BoolDTSCore = True
                        End If
                    ElseIf (StrNeroTempExtension = ".ac3" Or StrNeroTempExtension = ".thd+ac3") And StrTargetExtension = ".ac3" Then
                        If StrAudioStreamString.Contains("(+core)") = True Then
                            If MsgBox("Extract only the Core stream from """ & StrNameOfCommand & """ or also to run the file through the AC3 Encoder?" & Chr(13) & Chr(10) & "Press Yes to extract only the Core stream.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                BoolDTSCore = True
                            End If
                        End If
                    End If
                End If
                If BoolOverwrite = True Then
                    ' ExtractAudioID's result becomes a prefix for the output path. '0' gives no
                    ' prefix, and any other value gets a colon, e.g. '3' becomes '3:', so the
                    ' output field reads 3:"out.wav".
                    StrAudioTempStreamID = My.Forms.AudioMuxer.ExtractAudioID(StrAudioStreamString, False)
                    If StrAudioTempStreamID = "0" Then
                        StrAudioTempStreamID = ""
                    Else
                        StrAudioTempStreamID = StrAudioTempStreamID & ":"
                    End If
                    ' The line starts with a header holding the target extension and
                    ' BoolExtractCore as text, e.g. '.flac > False'. The processing block reads it
                    ' back as ConversionTo and BoolMKA.
                    StrNeroTemp = StrTargetExtension & " > " & BoolExtractCore.ToString
                    If BoolExtractCore = True Then
                        'When extracting Audio just to be renamed to Audio - the (nero) input file component must be dropped
                        StrNeroTemp = StrNeroTemp & " > " & StrExtractTemp & " > " & StrAudioTempStreamID
                        ' With BoolExtractCore, StrExtractTemp and the stream ID go into the
                        ' header instead, e.g. '.wav > True > OGG > 2:'. Clearing the ID keeps it
                        ' off the output path.
                        StrAudioTempStreamID = ""
                    End If
                    ' ' < ' separates the header, the quoted source, the optional ID plus quoted
                    ' output, and the parameter tail. Parameters are appended with a leading
                    ' space, so the tail field starts with a space after Split; this is why later
                    ' tests look for ' -double7' and ' -force6'.
                    StrNeroTemp = StrNeroTemp & " < "
                    If BoolDTSCore = False Then
                        If StrNeroTempExtension = ".mlp" Then
                            'Evaluate extracting specific channels or not
                            VarExtractTrackID = ExtractChanFromMLP(StrNameOfCommand)
                            ' ExtractChanFromMLP's result picks a channel order. 18 or 19 gives
                            ' one layout string, 20 gives another, and any other value adds none.
                            If VarExtractTrackID = 18 Or VarExtractTrackID = 19 Then
                                StrMLPChanLayout = "-0,1,4,2,3"
                            ElseIf VarExtractTrackID = 20 Then
                                StrMLPChanLayout = "-0,1,4,5,2,3"
                            End If
                        End If
                        'Specify a command
                        If (StrTargetExtension = ".dts" And (glbDTSEncoder = True Or glbFreeDTSPath <> "")) Or (StrTargetExtension = ".dts.wav" And (glbDTSEncoder = True Or glbDTSCDEncoder = True Or glbFreeDTSPath <> "")) Or StrTargetExtension = ".dtshd" _
                        Or (StrTargetExtension = ".flac" And (glbFlacLevel <> "8" And BoolWav64Remove = False)) Or (StrTargetExtension = ".m4a" And BoolWav64Remove = False) Then
                            ' This branch covers '.dts' or '.dts.wav' with an encoder configured,
                            ' '.dtshd', and '.flac' or '.m4a' that need an intermediate file. Here
                            ' the first step writes StrNameOfTargetFile, and a second ' | '
                            ' segment added further down turns that file into
                            ' StrNameOfFileToBeConverted.
                            StrNeroTemp = StrNeroTemp & """" & StrNameOfCommand & """ < " & StrAudioTempStreamID & """" & StrNameOfTargetFile & """ < "
                        Else
                            ' For other targets the first step writes StrNameOfFileToBeConverted
                            ' directly, and no second segment follows unless the target is
                            ' '.wavs'.
                            StrNeroTemp = StrNeroTemp & """" & StrNameOfCommand & """ < " & StrAudioTempStreamID & """" & StrNameOfFileToBeConverted & """ < "
                        End If
                    Else
                        ' In the core-only path the output is StrNameOfFileToBeConverted and no
                        ' second segment is added.
                        StrNeroTemp = StrNeroTemp & """" & StrNameOfCommand & """ < " & StrAudioTempStreamID & """" & StrNameOfFileToBeConverted & """ < "
                    End If
                    'Add MLP-specific Parameters to the command
                    If Not BoolDTSCore = True Then
                        ' The MLP channel order is appended ahead of every other parameter, with
                        ' its own leading space.
                        If Not StrMLPChanLayout = "" Then
                            StrNeroTemp = StrNeroTemp & " " & StrMLPChanLayout
                        End If
                        ' A 7.x DTS-MA stream ('(3/2/2' in the description) with glbArcSoft set
                        ' triggers a one-time question. Yes sets BoolIsMLPCh18or19, which further
                        ' down switches such streams to '-dcadec' instead of '-arcsoft'.
                        If StrAudioStreamString.Contains("DTS-MA") = True And StrAudioStreamString.Contains("(3/2/2") = True Then
                            If glbArcSoft = True Then
                                'Show Warning?
                                If BoolShowSelectedDTSCore = True Then
                                    If MsgBox("The ArcSoft DTS Decoder has some decoding issues with some specific 7.x DTS streams. Therefore, it's advised to use the dcadec DTS Decoder for these streams." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Press Yes to switch to the dcadec DTS Decoder or No to continue with the ArcSoft DTS Decoder for all 7.x DTS streams in the list.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                        BoolIsMLPCh18or19 = True
                                    End If
                                    BoolShowSelectedDTSCore = False
                                End If
                            End If
                        End If
                        'Add DTS-specific Parameters to the command
                        If StrTargetExtension = ".dts" Then
                            ' In this non-core branch, '.dts' gets '-down6 -resampleto48000
                            ' -down24' and '.dts.wav' gets the same with 44100. Each is followed
                            ' by '-r8brain' when glbResampling is 'r8brain'.
                            StrNeroTemp = StrNeroTemp & " -down6 -resampleto48000 -down24"
                            If glbResampling = "r8brain" Then
                                StrNeroTemp = StrNeroTemp & " -r8brain"
                            End If
                        ElseIf StrTargetExtension = ".dts.wav" Then
                            StrNeroTemp = StrNeroTemp & " -down6 -resampleto44100 -down24"
                            If glbResampling = "r8brain" Then
                                StrNeroTemp = StrNeroTemp & " -r8brain"
                            End If
                        ElseIf StrTargetExtension = ".dtshd" Then
                            ' '.dtshd' is resampled only when glbDTSHDResample is set, to the rate
                            ' in glbComboBoxDTSHDSample.
                            If glbDTSHDResample = True Then
                                StrNeroTemp = StrNeroTemp & " -resampleto" & glbComboBoxDTSHDSample
                                If glbResampling = "r8brain" Then
                                    StrNeroTemp = StrNeroTemp & " -r8brain"
                                End If
                            End If
                        ElseIf StrTargetExtension = ".ac3" Then
                            ' The AC3 bitrate comes from the combo as a flag, so a selected item
                            ' '640' gives ' -640', followed by the same fixed downmix, rate and
                            ' depth flags as '.dts'.
                            StrNeroTemp = StrNeroTemp & " -" & ComboBoxAC3kbps.SelectedItem & " -down6 -resampleto48000 -down24"
                            If glbResampling = "r8brain" Then
                                StrNeroTemp = StrNeroTemp & " -r8brain"
                            End If
                        ElseIf StrTargetExtension = ".wav" Or StrTargetExtension = ".w64" Or StrTargetExtension = ".wavs" Or StrTargetExtension = ".flac" Or StrTargetExtension = ".m4a" Then
                            'Add Resampling Parameters
                            If glbWavResample = True Then
                                ' For '.wav', '.w64', '.wavs', '.flac' and '.m4a', the rate comes
                                ' from glbComboBoxWavSample, so '48000' gives ' -resampleto48000'.
                                StrNeroTemp = StrNeroTemp & " -resampleto" & glbComboBoxWavSample
                                If glbResampling = "r8brain" Then
                                    StrNeroTemp = StrNeroTemp & " -r8brain"
                                End If
                            End If
                            'Add Bit Depth Parameters
                            If glbWavBitDepth = True Then
                                ' A chosen bit depth is appended from the combo. Without one, a
                                ' source described as '(16bits)' gets '-down16' so the output
                                ' stays 16-bit, and any other source gets no bit-depth flag.
                                StrNeroTemp = StrNeroTemp & " -down" & ComboBoxWavBitDepth.SelectedItem
                            ElseIf StrAudioStreamString.Contains("(16bits)") = True Then
                                StrNeroTemp = StrNeroTemp & " -down16"
                            End If
                        End If
                        ' Remix index 0 adds '-downStereo' and index 1 adds '-downDpl', both
                        ' skipped for sources already described as 2Ch or 1Ch. Index 2 adds
                        ' '-force6' unconditionally, and index 3 adds '-down6' for '(3/2/1.1)' or
                        ' '(3/2/2.1)' sources. Index 4 adds '-double7' for '(3/2/1.1)' sources,
                        ' except for '.ac3', '.dts' and '.dts.wav' targets.
                        If CheckBoxRemix.Checked = True Then
                            If ComboBoxRemix.SelectedIndex = 0 Then
                                If Not (StrAudioStreamString.Contains("2Ch") Or StrAudioStreamString.Contains("1Ch")) Then
                                    StrNeroTemp = StrNeroTemp & " -downStereo"
                                End If
                            ElseIf ComboBoxRemix.SelectedIndex = 1 Then
                                If Not (StrAudioStreamString.Contains("2Ch") Or StrAudioStreamString.Contains("1Ch")) Then
                                    StrNeroTemp = StrNeroTemp & " -downDpl"
                                End If
                            ElseIf ComboBoxRemix.SelectedIndex = 2 Then
                                ' '-force6' and '-double7' are not passed on to the converter. The
                                ' generic processing branch strips them and applies the channel
                                ' change itself through a temporary WAV and
                                ' ConvertToChannelLayout.
                                StrNeroTemp = StrNeroTemp & " -force6"
                            ElseIf ComboBoxRemix.SelectedIndex = 3 Then
                                If StrAudioStreamString.Contains("(3/2/1.1)") Or StrAudioStreamString.Contains("(3/2/2.1)") Then
                                    StrNeroTemp = StrNeroTemp & " -down6"
                                End If
                            ElseIf ComboBoxRemix.SelectedIndex = 4 Then
                                If StrAudioStreamString.Contains("(3/2/1.1)") And Not StrTargetExtension = ".ac3" And Not StrTargetExtension = ".dts" And Not StrTargetExtension = ".dts.wav" Then
                                    StrNeroTemp = StrNeroTemp & " -double7"
                                End If
                            End If
                        End If
                        ' Core-only streams never reach this line, so a list made only of
                        ' core-only streams runs without the SpecWeb step. Once any other stream
                        ' sets the flag, the processing block runs that step for every command
                        ' that gets that far, including commands built before it was set.
                        If CheckBoxSpecWeb.Checked = True Then BoolToDoSpecWeb = True
                        ' For DTS sources, glbLibav takes precedence over glbArcSoft. With neither
                        ' set, no decoder flag is added.
                        If StrAudioStreamString.Contains("DTS") = True Then
                            If glbLibav = True Then
                                StrNeroTemp = StrNeroTemp & " -libav"
                            ElseIf glbArcSoft = True Then
                                If StrAudioStreamString.Contains("DTS-MA") = True And StrAudioStreamString.Contains("(3/2/2") = True And BoolIsMLPCh18or19 = True Then
                                    StrNeroTemp = StrNeroTemp & " -dcadec"
                                Else
                                    StrNeroTemp = StrNeroTemp & " -arcsoft"
                                End If
                            End If
                        End If
                    Else
                        StrNeroTemp = StrNeroTemp & " -core"
                    End If
                    'Append Simple Parameters to the command (the Wav64 removal for FLAC and M4A takes precedence over the -simple parameter for WAV data)
                    If Not (StrTargetExtension = ".flac" And BoolWav64Remove = True) And Not (StrTargetExtension = ".m4a" And BoolWav64Remove = True) Then
                        ' '-simple' is added for '.wav' and '.wavs' targets when glbWavType is 0.
                        If glbWavType = 0 And (StrTargetExtension = ".wav" Or StrTargetExtension = ".wavs") Then
                            StrNeroTemp = StrNeroTemp & " -simple"
                        End If
                        ' '-progressnumbers' is added here to every command except '.flac' and
                        ' '.m4a' with BoolWav64Remove. The ElseIf below restores it for '.flac' at
                        ' level '8'.
                        StrNeroTemp = StrNeroTemp & " -progressnumbers"
                    ElseIf StrTargetExtension = ".flac" And glbFlacLevel = "8" Then
                        StrNeroTemp = StrNeroTemp & " -progressnumbers"
                    End If
                    'Store command string
                    If BoolFirstCommand = True Then
                        StrListOfCommands = StrNeroTemp
                        BoolFirstCommand = False
                    Else
                        StrListOfCommands = StrListOfCommands & Chr(13) & Chr(10) & StrNeroTemp
                    End If
                    ' The second segment is appended to the same line with ' | ', so one line
                    ' still means one stream. Its two quoted names are the first step's output and
                    ' the final file.
                    If BoolDTSCore = False Then
                        If StrTargetExtension = ".dts" And (glbDTSEncoder = True Or glbFreeDTSPath <> "") Then
                            StrNeroTemp = """" & StrNameOfTargetFile & """ < """ & StrNameOfFileToBeConverted & """"
                            StrListOfCommands = StrListOfCommands & " | " & StrNeroTemp
                        ElseIf StrTargetExtension = ".dts.wav" And (glbDTSEncoder = True Or glbDTSCDEncoder = True Or glbFreeDTSPath <> "") Then
                            StrNeroTemp = """" & StrNameOfTargetFile & """ < """ & StrNameOfFileToBeConverted & """"
                            StrListOfCommands = StrListOfCommands & " | " & StrNeroTemp
                        ElseIf StrTargetExtension = ".dtshd" Then
                            StrNeroTemp = """" & StrNameOfTargetFile & """ < """ & StrNameOfFileToBeConverted & """"
                            StrListOfCommands = StrListOfCommands & " | " & StrNeroTemp
                        ElseIf StrTargetExtension = ".wavs" Then
                            ' For '.wavs' both names are StrNameOfFileToBeConverted and a third
                            ' field follows. The segment makes the line multi-channel, so the
                            ' processing block takes its '.wavs' branch and uses that name as the
                            ' final output.
                            StrNeroTemp = """" & StrNameOfFileToBeConverted & """ < """ & StrNameOfFileToBeConverted & """ < " & "-progressnumbers"
                            StrListOfCommands = StrListOfCommands & " | " & StrNeroTemp
                        ElseIf (StrTargetExtension = ".flac" And (glbFlacLevel <> "8" And BoolWav64Remove = False)) Or (StrTargetExtension = ".m4a" And BoolWav64Remove = False) Then
                            StrNeroTemp = """" & StrNameOfTargetFile & """ < """ & StrNameOfFileToBeConverted & """"
                            StrListOfCommands = StrListOfCommands & " | " & StrNeroTemp
                        End If
                    End If
                    ' Image 0 marks a stream that got a command. Image 3 in the Else branch marks
                    ' a skipped stream, and the processing block relies on it to step over such
                    ' streams.
                    TreeViewAudio.SelectedNode.ImageIndex = 0
                    TreeViewAudio.SelectedNode.SelectedImageIndex = 0
                Else
                    TreeViewAudio.SelectedNode.ImageIndex = 3
                    TreeViewAudio.SelectedNode.SelectedImageIndex = 3
                End If
            Next 'VarOuterCounter
            ' The selection highlight is shown again only after every stream has been evaluated.
            TreeViewAudio.HideSelection = False
            'END MAIN CODE BLOCK
            'START PROCESSING BLOCK
            If StrListOfCommands <> "" Then
                'Collapse Nodes
                TreeViewAudio.CollapseAll()
                'Goto first Audio Stream
                TreeViewAudio.SelectedNode = TreeViewAudio.Nodes(0)
                ' After CollapseAll only top-level nodes are visible, so NextVisibleNode walks the
                ' streams. The loop ends because a non-empty StrListOfCommands means at least one
                ' node was given image 0.
                Do While TreeViewAudio.SelectedNode.SelectedImageIndex = 3
                    TreeViewAudio.SelectedNode = TreeViewAudio.SelectedNode.NextVisibleNode
                Loop
                ' Image 4 marks the stream currently being processed.
                TreeViewAudio.SelectedNode.SelectedImageIndex = 4 'Set Refresh Image
                TreeViewAudio.Refresh()
                'Reset glbCancel and glbSuccess
                glbCancel = False : glbSuccess = True
                'Clean Global List of Monowav Files and Add Files To List Arrays
                NodesToAddToList = "" : TargetFileToBeCreated1 = "" : TargetFileToBeCreated2 = "" : SourceFileToBeConverted = ""
                'Get the list of commands
                InputFiles = Split(StrListOfCommands, Chr(13) & Chr(10))
                ' VarOuterCounter is reused here as a zero-based index into InputFiles.
                VarOuterCounter = 0
                ' The run stops before the next command once the user cancels or a dialog leaves
                ' glbSuccess False. A failure held only in BoolSuccess lets the next command run.
                Do While VarOuterCounter <= UBound(InputFiles) And glbCancel = False And glbSuccess = True
                    'Delete Result Status Files from an earlier run
                    DeleteFile(glbAppDataPath & "\Eac3to\log.txt")
                    DeleteFile(glbAppDataPath & "\SoX\sox.log")
                    DeleteFile(glbAppDataPath & "\Encoding\qaac.log")
                    DeleteFile(glbAppDataPath & "\Encoding\nero.log")
                    DeleteFile(glbAppDataPath & "\Encoding\mkvextract.log")
                    DeleteFile(glbAppDataPath & "\Encoding\freedts.log")
                    DeleteFile(glbAppDataPath & "\Encoding\specweb.log")
                    'TargetFileToBeCreated2 Scenario (=> Downmix or extract StereoDownmix)
                    InputFilesWithTargets = Split(InputFiles(VarOuterCounter), " | ")
                    If UBound(InputFilesWithTargets) > 0 Then
                        BoolIsMCH = True
                    Else
                        BoolIsMCH = False
                    End If
                    ' Split on ' < ' gives field 0 the header, field 1 the quoted source, field 2
                    ' the optional 'N:' plus the quoted output, and field 3 the parameter tail.
                    ' Field 3 may be empty but is always present, because the builder ends the
                    ' output field with ' < '. For example, '.wav > False < "a.mkv" < 2:"a.wav" <
                    ' -down16 -progressnumbers' yields those four fields.
                    InputFilesWithTargetsAndFormatSpec = Split(InputFilesWithTargets(0), " < ")
                    'ConversionTo => target extension > BoolMKA > format > track ID
                    ConversionTo = Split(InputFilesWithTargetsAndFormatSpec(0), " > ")(0)
                    ' The header's 'True' or 'False' text converts implicitly to Boolean. True
                    ' means the extract path, where header fields 2 and 3 hold StrExtractTemp and
                    ' the stream ID.
                    BoolMKA = Split(InputFilesWithTargetsAndFormatSpec(0), " > ")(1)
                    If BoolMKA = True Then
                        StrNeroTempExtension = Split(InputFilesWithTargetsAndFormatSpec(0), " > ")(2)
                        StrAudioTempStreamID = Split(InputFilesWithTargetsAndFormatSpec(0), " > ")(3)
                        StrAudioTempStreamID = StrAudioTempStreamID.Replace(":", "")
                        ' The ID is turned from its 'N:' form into a number one lower, e.g. '3:'
                        ' becomes '3' and then '2'. The AAC branch below adds one back to rebuild
                        ' '3:'.
                        StrAudioTempStreamID = Trim(CStr(Val(StrAudioTempStreamID) - 1))
                    Else
                        StrNeroTempExtension = ""
                        StrAudioTempStreamID = ""
                    End If
                    'ConversionFrom to source file in the (temp) working directory
                    SourceFileToBeConverted = InputFilesWithTargetsAndFormatSpec(1).Replace("""", "")
                    ' glbNameOfInputFile keeps this first value even after SourceFileToBeConverted
                    ' is switched to a SpecWeb '.tmp.wav'. Tagging and the container cleanup
                    ' therefore read the global.
                    glbNameOfInputFile = SourceFileToBeConverted
                    ' This strips a leading stream ID. For 2:"out.wav", InStr finds the quote at
                    ' position 3, Substring(2) keeps "out.wav", and the quotes are removed. With
                    ' no prefix the quote is at position 1, and only the quotes are removed.
                    VarInnerCounter = InStr(InputFilesWithTargetsAndFormatSpec(2), """")
                    If VarInnerCounter > 1 Then
                        TargetFileToBeCreated1 = InputFilesWithTargetsAndFormatSpec(2).Substring(VarInnerCounter - 1).Replace("""", "")
                    Else
                        TargetFileToBeCreated1 = InputFilesWithTargetsAndFormatSpec(2).Replace("""", "")
                    End If
                    'TargetFileToBeCreated2 from InputFilesWithTargets(1), when existing
                    TargetFileToBeCreated2 = ""
                    If BoolIsMCH = True Then
                        InputFilesWithSecondTargets = Split(InputFilesWithTargets(1), " < ")
                        ' Field 1 of the second segment is the final file. Field 0, the first
                        ' step's output, is read again later from InputFilesWithSecondTargets.
                        TargetFileToBeCreated2 = InputFilesWithSecondTargets(1).Replace("""", "")
                    End If
                    'Set an output file name to be used for pre/post-conversion tasks
                    If TargetFileToBeCreated2 = "" Then
                        ' glbNameOfOutputFile is the command's final file. It is used for display,
                        ' tagging, the SpecWeb temp name and the post-processing steps.
                        glbNameOfOutputFile = TargetFileToBeCreated1
                    Else
                        glbNameOfOutputFile = TargetFileToBeCreated2
                    End If
                    ' These are reset per command so that the previous command's result cannot
                    ' mark this one as failed or extracted.
                    glbReturnString = ""
                    BoolSuccess = True
                    BoolReturned = False
                    If BoolMKA = True Then
                        ' StrFormatNowav64 starts as the source name and becomes the name of the
                        ' extracted stream when extraction is needed.
                        StrFormatNowav64 = SourceFileToBeConverted
                        ' Extraction runs only when the source name ends in '.mka.wav' or
                        ' '.mkv.wav'. OGG, ALAC and WavPack get '.ogg', '.m4a' or '.wv' appended
                        ' to ReturnBaseFilename's result. AAC turns extraction off because it is
                        ' decoded straight from the container below, and any other type, such as
                        ' AIFF, is extracted under the bare ReturnBaseFilename result.
                        If SourceFileToBeConverted.ToLower.EndsWith(".mka.wav") Or SourceFileToBeConverted.ToLower.EndsWith(".mkv.wav") Then
                            BoolReturned = True
                            StrFormatNowav64 = ReturnBaseFilename(SourceFileToBeConverted, True)
                            If StrNeroTempExtension = "OGG" Then
                                StrFormatNowav64 = StrFormatNowav64 & ".ogg"
                            ElseIf StrNeroTempExtension = "AAC" Then
                                BoolReturned = False
                            ElseIf StrNeroTempExtension = "ALAC" Then
                                StrFormatNowav64 = StrFormatNowav64 & ".m4a"
                            ElseIf StrNeroTempExtension = "WavPack" Then
                                StrFormatNowav64 = StrFormatNowav64 & ".wv"
                            End If
                            If BoolReturned = True Then
                                Dim _ProgressExtract As New ProgressExtract
                                ' The argument holds 'tracks', the container name as
                                ' ReturnBaseFilename gives it, then the decremented track ID
                                ' joined to the quoted name of the extracted file.
                                glbArgumentString = "tracks """ & ReturnBaseFilename(SourceFileToBeConverted, True) & """ " & StrAudioTempStreamID & ":""" & StrFormatNowav64 & """"
                                glbDisplayText = ReturnBaseFilename(SourceFileToBeConverted, True) 'Not Used in AM_SHOW mode
                                _ProgressExtract.Text = "Extraction In Progress..."
                                'Show ProgressExtract Dialog
                                _ProgressExtract.Owner = Me
                                _ProgressExtract.ShowDialog()
                                _ProgressExtract.Dispose()
                                ' A non-empty glbReturnString after an uncancelled extraction
                                ' counts as failure, and its text is saved to the extraction log.
                                ' A cancel leaves BoolSuccess True, but the glbCancel checks stop
                                ' the later steps.
                                If glbCancel = False And glbReturnString <> "" Then
                                    BoolSuccess = False
                                    SWResultInputFileIniFile = New StreamWriter(glbAppDataPath & "\Encoding\mkvextract.log", False, glbLatin1Encoding)
                                    SWResultInputFileIniFile.WriteLine(glbReturnString)
                                    SWResultInputFileIniFile.Close()
                                End If
                            End If
                        End If
                        If BoolReturned = True Then
                            ' StrTempFileToBeConverted is what the decoder reads. It is the
                            ' extracted stream, or the ReturnBaseFilename result for AAC.
                            StrTempFileToBeConverted = StrFormatNowav64 'extracted file
                        Else
                            StrTempFileToBeConverted = ReturnBaseFilename(SourceFileToBeConverted, True)
                        End If
                        If BoolSuccess = True And glbCancel = False Then
                            'ConversionTo Scenario MKA/MKV Demuxing & Confirming
                            If StrNeroTempExtension = "WavPack" Or StrNeroTempExtension = "AIFF" Then
                                ' WavPack and AIFF are decoded by ProgressSoX from the extracted
                                ' file into SourceFileToBeConverted, the path that the conversion
                                ' command names as its source.
                                Dim _ProgressSoX As New ProgressSoX
                                'Create Input and Output Strings
                                'Create InputOptions
                                glbSoXInputOptions = ""
                                'Create Input
                                glbSoXInputFile = """" & StrTempFileToBeConverted & """"
                                'Create Output Options
                                glbSoXOutputOptions = ""
                                'Create Output 
                                glbSoXOutputFile = """" & SourceFileToBeConverted & """"
                                'Create Output Extra Options
                                glbSoXOutputExtraOptions = ""
                                'Create AudioMuxer Options
                                glbSoXAMOptions = ""
                                ' ProgressSoX receives six fields separated by ' | ' in a fixed
                                ' order. Empty fields still keep their separators so the positions
                                ' stay aligned.
                                glbArgumentString = glbSoXInputOptions & " | " & glbSoXInputFile & " | " & glbSoXOutputOptions & " | " & glbSoXOutputFile & " | " & glbSoXOutputExtraOptions & " | " & glbSoXAMOptions
                                glbDisplayText = ""
                                _ProgressSoX.Text = "Conversion In Progress..."
                                'Show ProgressSoX Dialog
                                _ProgressSoX.Owner = Me
                                _ProgressSoX.ShowDialog()
                                _ProgressSoX.Dispose()
                                ' ProgressSoX success is read from glbSuccess, unlike the other
                                ' decoders here, whose results are read from glbReturnString.
                                If glbSuccess = False Then
                                    BoolSuccess = False
                                End If
                            ElseIf StrNeroTempExtension = "AAC" Then
                                ' For AAC inside a container, ProgressAudio decodes directly when
                                ' glbNeroAudioDecoder is set; otherwise an explanation is logged
                                ' and the command fails. An AAC source not named '.mka.wav' or
                                ' '.mkv.wav' goes through ProgressAACDecoder.
                                If SourceFileToBeConverted.ToLower.EndsWith(".mka.wav") Or SourceFileToBeConverted.ToLower.EndsWith(".mkv.wav") Then
                                    'The WAV-to-AAC Conversion task simply does not exist
                                    If glbNeroAudioDecoder = True Then
                                        Dim _ProgressAudio As New ProgressAudio
                                        'Use Progress Dialog to Show Conversion In Progress
                                        glbShowProgress = True
                                        glbDisplayText = StrTempFileToBeConverted
                                        ' Adding one undoes the decrement made when the header was
                                        ' parsed, so '2' becomes '3' and the output field reads
                                        ' 3:"out.wav".
                                        glbArgumentString = """" & StrTempFileToBeConverted & """ " & Trim(CStr(Val(StrAudioTempStreamID) + 1)) & ":""" & SourceFileToBeConverted & """ -progressnumbers"
                                        _ProgressAudio.Text = "Conversion In Progress..."
                                        'Show ProgressAudio Dialog
                                        _ProgressAudio.Owner = Me
                                        _ProgressAudio.ShowDialog()
                                        _ProgressAudio.Dispose()
                                        DeleteLogFile(SourceFileToBeConverted)
                                        ' ProgressAudio results are judged by whether
                                        ' glbReturnString contains the converter's completion
                                        ' phrase. A cancel also counts as failure.
                                        If glbCancel = True Or glbReturnString.Contains("eac3to processing took") = False Then
                                            BoolSuccess = False
                                        End If
                                    Else
                                        'Log that the Nero AAC Decoder must be installed
                                        BoolSuccess = False
                                        ' Without the decoder, a fixed explanation is written to
                                        ' the decoder log, so the user can read why the command
                                        ' failed.
                                        SWResultInputFileIniFile = New StreamWriter(glbAppDataPath & "\Encoding\nero.log", False, glbLatin1Encoding)
                                        SWResultInputFileIniFile.WriteLine("ERROR: In order to properly decode the AAC stream in a Matroska file (MKV, MKA) you will need to")
                                        SWResultInputFileIniFile.WriteLine("have the Nero Audio Decoder installed (Part of Nero 7).")
                                        SWResultInputFileIniFile.WriteLine("Go to Application/Settings and then click the AAC/ALAC Settings button for the option to check for")
                                        SWResultInputFileIniFile.WriteLine("the presence of the Nero Audio Decoder.")
                                        SWResultInputFileIniFile.Close()
                                    End If
                                Else
                                    Dim _ProgressAACDecoder As New ProgressAACDecoder
                                    'Use Progress Dialog for faad execution
                                    'Change faad argument string
                                    glbArgumentString = """" & StrTempFileToBeConverted & """ | """ & SourceFileToBeConverted & """"
                                    glbDisplayText = StrTempFileToBeConverted
                                    _ProgressAACDecoder.Text = "Conversion In Progress..."
                                    'Show ProgressAACDecoder Dialog
                                    _ProgressAACDecoder.Owner = Me
                                    _ProgressAACDecoder.ShowDialog()
                                    _ProgressAACDecoder.Dispose()
                                    ' ProgressAACDecoder reports failure as any non-empty
                                    ' glbReturnString.
                                    If glbReturnString <> "" Then
                                        BoolSuccess = False
                                    End If
                                End If
                            ElseIf StrNeroTempExtension = "ALAC" Then
                                Dim _ProgressQaac As New ProgressQaac
                                'Use Progress Dialog to Show Conversion In Progress
                                'Change qaac argument string
                                glbArgumentString = """" & StrTempFileToBeConverted & """ | """ & SourceFileToBeConverted & """ | DECODE"
                                glbDisplayText = StrTempFileToBeConverted
                                _ProgressQaac.Text = "Conversion In Progress..."
                                'Show ProgressQaac Dialog
                                _ProgressQaac.Owner = Me
                                _ProgressQaac.ShowDialog()
                                _ProgressQaac.Dispose()
                                ' ProgressQaac decoding counts as successful only when
                                ' glbReturnString contains 'samples processed in'.
                                If glbReturnString.Contains("samples processed in") = False Then
                                    BoolSuccess = False
                                End If
                            ElseIf StrNeroTempExtension = "OGG" Then
                                Dim _ProgressOgg As New ProgressOgg
                                'Use Progress Dialog to Show Conversion In Progress
                                'Change argument string
                                glbArgumentString = "-w """ & SourceFileToBeConverted & """ """ & StrTempFileToBeConverted & """"
                                ' The argument puts SourceFileToBeConverted after '-w' and the
                                ' extracted file last. No result is read from ProgressOgg, so
                                ' BoolSuccess keeps its value.
                                glbDisplayText = StrTempFileToBeConverted
                                _ProgressOgg.Text = "Conversion In Progress..."
                                'Show ProgressOgg Dialog
                                _ProgressOgg.Owner = Me
                                _ProgressOgg.ShowDialog()
                                _ProgressOgg.Dispose()
                            End If
                        End If
                        ' The extracted intermediate is removed whether or not decoding succeeded.
                        ' Nothing is removed when no extraction ran.
                        If BoolReturned = True Then DeleteFile(StrTempFileToBeConverted)
                    End If
                    If BoolSuccess = True And glbCancel = False Then
                        'SpecWeb Variables
                        If BoolToDoSpecWeb = True Then
                            ' StrFormat asks GetMediaInfo for channels, format and general format.
                            ' The tests below treat a leading '2' as a stereo source.
                            BoolTempConversion = False : BoolWavFixCreate = False : StrFormat = GetMediaInfo(SourceFileToBeConverted, "channels|format|formatgeneral", False, False)
                            'SpecWeb Resample Conversion
                            glbArgumentString = ""
                            ' With resampling on, a '.tmp.wav' copy at glbComboBoxSpecWebResample
                            ' is made, downmixed to stereo unless the source is already stereo.
                            ' Without resampling, a copy is made only for non-stereo sources or
                            ' sources that are neither PCM nor FLAC. A stereo PCM or FLAC source
                            ' goes to the SpecWeb step unchanged.
                            If glbCheckBoxSpecWebResample = True Then
                                glbArgumentString = """" & SourceFileToBeConverted & """ """ & SourceFileToBeConverted & ".tmp.wav" & """ -resampleto" & glbComboBoxSpecWebResample & " -progressnumbers"
                                If StrFormat.StartsWith("2") = False Then
                                    glbArgumentString = glbArgumentString & " -downStereo"
                                End If
                            ElseIf StrFormat.StartsWith("2") = False Or (StrFormat.Contains("PCM") = False And StrFormat.Contains("FLAC") = False) Then
                                'If the input file for downmix is not containing PCM or FLAC then it needs to be converted to WAV first
                                glbArgumentString = """" & SourceFileToBeConverted & """ """ & SourceFileToBeConverted & ".tmp.wav"" -progressnumbers -downStereo"
                            End If
                            If glbArgumentString <> "" Then
                                Dim _ProgressAudio As New ProgressAudio
                                'Use Progress Dialog to Show Conversion In Progress
                                glbShowProgress = True
                                glbDisplayText = TargetFileToBeCreated1
                                _ProgressAudio.Text = "Conversion In Progress..."
                                'Show Progress Dialog
                                _ProgressAudio.Owner = Me
                                _ProgressAudio.ShowDialog()
                                _ProgressAudio.Dispose()
                                DeleteLogFile(SourceFileToBeConverted & ".tmp.wav")
                                If glbCancel = False And glbReturnString.Contains("eac3to processing took") = True Then
                                    ' On success the copy replaces SourceFileToBeConverted for the
                                    ' rest of the command, and BoolTempConversion marks it for
                                    ' deletion at the end. A failure ends the command.
                                    SourceFileToBeConverted = SourceFileToBeConverted & ".tmp.wav"
                                    BoolTempConversion = True
                                Else
                                    BoolSuccess = False
                                End If
                            End If
                            'SpecWeb conversion
                            If BoolSuccess = True Then
                                ' The SpecWeb output is named from the final file's
                                ' ReturnBaseFilename result plus '.SpecWeb.mch' and the extension
                                ' ReturnExtension gives for the current source.
                                StrSpecWebTempFile = ReturnBaseFilename(glbNameOfOutputFile, True) & ".SpecWeb.mch" & ReturnExtension(SourceFileToBeConverted)
                                Dim _ProgressSpecWeb As New ProgressSpecWeb
                                'Display the SpecWeb Temp File in the AudioMuxer window
                                glbShowProgress = True
                                glbDisplayText = StrSpecWebTempFile
                                glbArgumentString = """" & SourceFileToBeConverted & """ | """ & StrSpecWebTempFile & """"
                                'Show ProgressSpecWeb Dialog
                                _ProgressSpecWeb.Owner = Me
                                _ProgressSpecWeb.ShowDialog()
                                _ProgressSpecWeb.Dispose()
                                ' SpecWeb success requires 'Successfully completed' in
                                ' glbReturnString and no cancel, and either outcome is written to
                                ' BoolSuccess.
                                If glbCancel = False And glbReturnString.Contains("Successfully completed") = True Then
                                    BoolSuccess = True
                                Else
                                    BoolSuccess = False
                                End If
                            End If
                        End If
                        If BoolSuccess = True Then
                            'Car FLAC#1 Fix
                            If ConversionTo = ".flac" And BoolIsMCH = False And InputFilesWithTargetsAndFormatSpec(3).Contains("-progressnumbers") = False Then
                                ' This is the direct FLAC path: a single segment and no
                                ' '-progressnumbers', which comes from BoolWav64Remove at a level
                                ' other than '8'. The source goes straight to ProgressFlac without
                                ' a converter pass, after an optional header repair. The two
                                ' values are reset because an earlier command may have set them.
                                BoolWavFixCreate = False : StrTempFileToBeConverted = ""
                                'Scan invalid RIFF ChunkSize WAV Header
                                If WavStructureError(SourceFileToBeConverted) = True Then
                                    'Fix invalid RIFF ChunkSize WAV Header
                                    StrTempFileToBeConverted = ReturnBaseFilename(SourceFileToBeConverted, True) & ".fixed" & ReturnExtension(SourceFileToBeConverted)
                                    ' When WavStructureError reports a bad header, ProgressAudio
                                    ' rewrites the input into a '.fixed' copy named after the
                                    ' source. The input is the SpecWeb output if SpecWeb ran, and
                                    ' the copy then feeds the encoder.
                                    Dim _ProgressAudio As New ProgressAudio
                                    'Use Progress Dialog to Show Conversion In Progress
                                    glbShowProgress = True
                                    glbDisplayText = TargetFileToBeCreated1 'Not Used in AM_SHOW mode
                                    If BoolToDoSpecWeb = True Then
                                        glbArgumentString = """" & StrSpecWebTempFile & """ """ & StrTempFileToBeConverted & """ -progressnumbers"
                                    Else
                                        glbArgumentString = """" & SourceFileToBeConverted & """ """ & StrTempFileToBeConverted & """ -progressnumbers"
                                    End If
                                    _ProgressAudio.Text = "Conversion In Progress..."
                                    'Show ProgressAudio Dialog
                                    _ProgressAudio.Owner = Me
                                    _ProgressAudio.ShowDialog()
                                    _ProgressAudio.Dispose()
                                    DeleteLogFile(StrTempFileToBeConverted)
                                    If glbCancel = False And glbReturnString.Contains("eac3to processing took") Then
                                        BoolWavFixCreate = True
                                    Else
                                        BoolSuccess = False
                                    End If
                                End If
                                'Implement Flac(Arg)#1 Solution
                                If BoolSuccess = True And glbCancel = False Then
                                    Dim _ProgressFlac As New ProgressFlac
                                    'Use Progress Dialog to Show Conversion In Progress
                                    glbDisplayText = "" 'Not Used in AM_SHOW mode
                                    ' The encoder input is chosen in this order: the '.fixed'
                                    ' copy, then the SpecWeb output, then the quoted source field.
                                    ' The output is field 2 as written.
                                    If BoolWavFixCreate = True Then
                                        glbArgumentString = """" & StrTempFileToBeConverted & """ | " & InputFilesWithTargetsAndFormatSpec(2)
                                    Else
                                        If BoolToDoSpecWeb = True Then
                                            glbArgumentString = """" & StrSpecWebTempFile & """ | " & InputFilesWithTargetsAndFormatSpec(2)
                                        Else
                                            glbArgumentString = InputFilesWithTargetsAndFormatSpec(1) & " | " & InputFilesWithTargetsAndFormatSpec(2)
                                        End If
                                    End If
                                    _ProgressFlac.Text = "Conversion In Progress..."
                                    'Show ProgressFlac Dialog
                                    _ProgressFlac.Owner = Me
                                    _ProgressFlac.ShowDialog()
                                    _ProgressFlac.Dispose()
                                    ' Tagging reads the original input, which is
                                    ' glbNameOfInputFile when SpecWeb may have replaced the
                                    ' source, and for container sources its ReturnBaseFilename
                                    ' result. The final file is tagged only when that input's
                                    ' format is one of the listed compressed formats.
                                    If glbCancel = False And glbSuccess = True Then
                                        If BoolToDoSpecWeb = True Then
                                            StrNameOfTempFileToBeConverted = glbNameOfInputFile
                                        Else
                                            StrNameOfTempFileToBeConverted = SourceFileToBeConverted
                                        End If
                                        If BoolMKA = True Then
                                            StrNeroTempFile = ReturnBaseFilename(StrNameOfTempFileToBeConverted, True)
                                        Else
                                            StrNeroTempFile = StrNameOfTempFileToBeConverted
                                        End If
                                        StrFormat = GetMediaInfo(StrNeroTempFile, "format", False, False)
                                        'Allow MKA/MKV-tagging
                                        If StrFormat = "AAC" Or StrFormat = "ALAC" Or StrFormat = "FLAC" Or StrFormat = "MPEG Audio" Or StrFormat = "Vorbis" Then
                                            Dim _ProgressTagFlac As New ProgressTagFlac
                                            'Use Progress Dialog to Show Conversion In Progress
                                            glbShowProgress = False : glbTagFromFile = True : glbDisplayText = "" : glbNameOfCUEFile = "" : glbNameOfCoverFile = ""
                                            glbArgumentString = StrNeroTempFile
                                            glbNameOfFilesToBeTagged = glbNameOfOutputFile
                                            _ProgressTagFlac.Text = "Tagging In Progress..."
                                            'Show ProgressTagFlac Dialog
                                            _ProgressTagFlac.Owner = Me
                                            _ProgressTagFlac.ShowDialog()
                                            _ProgressTagFlac.Dispose()
                                        End If
                                    End If
                                    ' The '.fixed' copy is removed once encoding has been
                                    ' attempted.
                                    If BoolWavFixCreate = True Then
                                        DeleteFile(StrTempFileToBeConverted)
                                    End If
                                End If
                            ElseIf ConversionTo = ".m4a" And BoolIsMCH = False And InputFilesWithTargetsAndFormatSpec(3).Contains("-progressnumbers") = False Then
                                ' This is the direct ProgressQaac path for '.m4a'. The quoted
                                ' source and output fields go in with 'ENCODE',
                                ' glbComboBoxQaacType and glbComboBoxQaacQuality. For container
                                ' sources, the ReturnBaseFilename result of the original input is
                                ' appended as a further field.
                                Dim _ProgressQaac As New ProgressQaac
                                'Use Progress Dialog to Show Conversion In Progress
                                glbDisplayText = glbNameOfOutputFile
                                glbTagFromFile = True : glbNameOfCUEFile = "" : glbNameOfCoverFile = "" : glbTagFromList = ""
                                glbArgumentString = InputFilesWithTargetsAndFormatSpec(1) & " | " & InputFilesWithTargetsAndFormatSpec(2) & " | " & "ENCODE" & " | " & glbComboBoxQaacType & " | " & glbComboBoxQaacQuality
                                If BoolToDoSpecWeb = True Then
                                    StrNameOfTempFileToBeConverted = glbNameOfInputFile
                                Else
                                    StrNameOfTempFileToBeConverted = SourceFileToBeConverted
                                End If
                                'Append the source file after <ConversionFrom> if the input file is a Matroska file
                                If BoolMKA = True Then
                                    glbArgumentString = glbArgumentString & " | " & ReturnBaseFilename(StrNameOfTempFileToBeConverted, True)
                                End If
                                _ProgressQaac.Text = "Conversion In Progress..."
                                'Show ProgressQaac Dialog
                                _ProgressQaac.Owner = Me
                                _ProgressQaac.ShowDialog()
                                _ProgressQaac.Dispose()
                            Else
                                ' This is the generic path. '-double7' and '-force6' are removed
                                ' from the tail and handled here instead: the converter writes to
                                ' the output name plus '.tmp.wav', keeping any 'N:' prefix, so
                                ' 2:"out.flac" becomes 2:"out.flac.tmp.wav".
                                If InputFilesWithTargetsAndFormatSpec(3).Contains(" -double7") Or InputFilesWithTargetsAndFormatSpec(3).Contains(" -force6") Then
                                    If InputFilesWithTargetsAndFormatSpec(3).Contains(" -double7") Then
                                        BoolDoubleCh7 = True : BoolForceCh6 = False
                                    Else
                                        BoolDoubleCh7 = False : BoolForceCh6 = True
                                    End If
                                    InputFilesWithTargetsAndFormatSpec(3) = InputFilesWithTargetsAndFormatSpec(3).Replace(" -double7", "").Replace(" -force6", "")
                                    VarInnerCounter = InStr(InputFilesWithTargetsAndFormatSpec(2), """")
                                    If VarInnerCounter > 1 Then
                                        StrTempFileToBeConverted = Mid(InputFilesWithTargetsAndFormatSpec(2), 1, VarInnerCounter - 1) & """" & InputFilesWithTargetsAndFormatSpec(2).Substring(VarInnerCounter - 1).Replace("""", "") & ".tmp.wav"""
                                    Else
                                        StrTempFileToBeConverted = """" & InputFilesWithTargetsAndFormatSpec(2).Replace("""", "") & ".tmp.wav"""
                                    End If
                                Else
                                    ' Without those flags the converter writes straight to field
                                    ' 2.
                                    BoolDoubleCh7 = False : BoolForceCh6 = False : StrTempFileToBeConverted = InputFilesWithTargetsAndFormatSpec(2)
                                End If
                                'Use Progress Dialog to Show Conversion In Progress
                                glbShowProgress = True
                                ' '.dtshd' commands display the input name, and all other targets
                                ' display the final output name.
                                If Not ConversionTo = ".dtshd" Then
                                    glbDisplayText = glbNameOfOutputFile
                                Else
                                    glbDisplayText = glbNameOfInputFile
                                End If
                                If BoolToDoSpecWeb = True Then
                                    ' With SpecWeb the converter reads the SpecWeb output instead
                                    ' of the source field. The tail, now free of the remix flags,
                                    ' follows the output.
                                    glbArgumentString = """" & StrSpecWebTempFile & """ " & StrTempFileToBeConverted & " " & InputFilesWithTargetsAndFormatSpec(3)
                                Else
                                    glbArgumentString = InputFilesWithTargetsAndFormatSpec(1) & " " & StrTempFileToBeConverted & " " & InputFilesWithTargetsAndFormatSpec(3)
                                End If
                                Dim _ProgressAudio As New ProgressAudio
                                _ProgressAudio.Text = "Conversion In Progress..."
                                'Show ProgressAudio Dialog
                                _ProgressAudio.Owner = Me
                                _ProgressAudio.ShowDialog()
                                _ProgressAudio.Dispose()
                                If glbCancel = True Or glbReturnString.Contains("eac3to processing took") = False Then
                                    BoolSuccess = False
                                End If
                                ' The temp name is reduced to a plain path by dropping an 'N:'
                                ' prefix and the quotes, so 2:"out.flac.tmp.wav" becomes
                                ' out.flac.tmp.wav. Without remix flags this is just the final
                                ' output path.
                                VarInnerCounter = InStr(StrTempFileToBeConverted, """")
                                If VarInnerCounter > 1 Then StrTempFileToBeConverted = StrTempFileToBeConverted.Substring(VarInnerCounter - 1)
                                StrTempFileToBeConverted = StrTempFileToBeConverted.Replace("""", "")
                                DeleteLogFile(StrTempFileToBeConverted)
                                If BoolSuccess = True And (BoolDoubleCh7 = True Or BoolForceCh6 = True) Then
                                    ' StrConversionFrom is the final output as a plain path, taken
                                    ' from field 2 in the same way.
                                    VarInnerCounter = InStr(InputFilesWithTargetsAndFormatSpec(2), """")
                                    If VarInnerCounter > 1 Then
                                        StrConversionFrom = InputFilesWithTargetsAndFormatSpec(2).Substring(VarInnerCounter - 1)
                                    Else
                                        StrConversionFrom = InputFilesWithTargetsAndFormatSpec(2)
                                    End If
                                    StrConversionFrom = StrConversionFrom.Replace("""", "")
                                    'Build the channel layout for the double 7 channel or the forced 5.1 channel setup
                                    If BoolDoubleCh7 = True Then
                                        ' '-double7' uses this fixed layout string, while
                                        ' '-force6' has Construct5dot1ChannelLayout build one from
                                        ' the temp file.
                                        StrTempAudio = "1 2 3 4 5p-3 5p-3 6 7"
                                    Else
                                        StrTempAudio = Construct5dot1ChannelLayout(StrTempFileToBeConverted)
                                    End If
                                    ' For a WAV final output, ConvertToChannelLayout writes from
                                    ' the temp file straight to it. For other formats it rewrites
                                    ' the temp file in place ('.tmp.wav', AM_OVERWRITEINPUTFILE),
                                    ' and a second ProgressAudio pass converts that file to the
                                    ' final format.
                                    If InputFilesWithTargetsAndFormatSpec(2).EndsWith(".wav""") = True Then
                                        If ConversionTo <> ".dtshd" Then
                                            BoolSuccess = ConvertToChannelLayout(StrTempFileToBeConverted, StrConversionFrom, False, StrTempAudio, "AM_NOSHOW", "Conversion In Progress...", glbNameOfOutputFile)
                                        Else
                                            BoolSuccess = ConvertToChannelLayout(StrTempFileToBeConverted, StrConversionFrom, False, StrTempAudio, "AM_NOSHOW", "Conversion In Progress...", glbNameOfInputFile)
                                        End If
                                        ' UpdateChanMaskInHeader is applied to whichever file now
                                        ' holds the reordered WAV data. That is the final output
                                        ' in this WAV case and the temp file in the other case.
                                        If BoolForceCh6 = True Then
                                            UpdateChanMaskInHeader(StrConversionFrom, 1551)
                                        End If
                                    Else
                                        If ConversionTo <> ".dtshd" Then
                                            BoolSuccess = ConvertToChannelLayout(StrTempFileToBeConverted, ".tmp.wav", True, StrTempAudio, "AM_OVERWRITEINPUTFILE AM_NOSHOW", "Conversion In Progress...", glbNameOfOutputFile)
                                        Else
                                            BoolSuccess = ConvertToChannelLayout(StrTempFileToBeConverted, ".tmp.wav", True, StrTempAudio, "AM_OVERWRITEINPUTFILE AM_NOSHOW", "Conversion In Progress...", glbNameOfInputFile)
                                        End If
                                        If BoolForceCh6 = True Then
                                            UpdateChanMaskInHeader(StrTempFileToBeConverted, 1551)
                                        End If
                                        'Convert WAV to the target format
                                        If BoolSuccess = True Then
                                            glbShowProgress = True
                                            If Not ConversionTo = ".dtshd" Then
                                                glbDisplayText = glbNameOfOutputFile
                                            Else
                                                glbDisplayText = glbNameOfInputFile
                                            End If
                                            glbArgumentString = """" & StrTempFileToBeConverted & """ """ & StrConversionFrom & """ -progressnumbers"
                                            Dim _ProgressAudio2 As New ProgressAudio
                                            _ProgressAudio2.Text = "Conversion In Progress..."
                                            'Show ProgressAudio Dialog
                                            _ProgressAudio2.Owner = Me
                                            _ProgressAudio2.ShowDialog()
                                            _ProgressAudio2.Dispose()
                                            If glbCancel = True Or glbReturnString.Contains("eac3to processing took") = False Then
                                                BoolSuccess = False
                                            End If
                                            DeleteLogFile(StrConversionFrom)
                                        End If
                                    End If
                                End If
                                ' The temp file is deleted even when a step failed. Without remix
                                ' flags nothing is deleted here, since the temp name is then the
                                ' final output.
                                If BoolDoubleCh7 = True Or BoolForceCh6 = True Then
                                    DeleteFile(StrTempFileToBeConverted)
                                End If
                            End If
                        End If
                    End If
                    ' Post-processing runs only while the run is not cancelled and glbSuccess
                    ' holds. Multi-segment commands go to their target's branch, and
                    ' single-segment '.wav' or '.flac' commands go to the bit-depth upgrade.
                    If glbCancel = False And glbSuccess = True Then
                        'Execute when process is Multi Channel Output
                        If BoolIsMCH = True And BoolSuccess = True Then
                            If ConversionTo = ".wavs" Then
                                'Update WavList from SourceFileToBeConverted
                                ParseEac3toLog(glbListOfMonoWavs)
                                ' An empty mono WAV list skips this branch. Otherwise the list,
                                ' split on CRLF, is converted to 24 bits when UpsampleNeeded
                                ' reports that its first file needs it, and ProgressMonoWavRename
                                ' then receives TargetFileToBeCreated1 and the list.
                                If glbListOfMonoWavs <> "" Then
                                    'Bit depth conversion when 24 bits is selected
                                    If glbWavBitDepth = True And ComboBoxWavBitDepth.SelectedItem = "24" Then
                                        InputMonoWavs = Split(glbListOfMonoWavs, Chr(13) & Chr(10))
                                        ' UBound of a Split result is at least 0, so the first
                                        ' entry exists. Only that entry is tested for the whole
                                        ' list.
                                        If UBound(InputMonoWavs) >= 0 Then
                                            If UpsampleNeeded(InputMonoWavs(0), ComboBoxWavBitDepth.SelectedItem) = True Then
                                                'Convert to specific format
                                                ConvertTo24bit(glbListOfMonoWavs, ".tmp.wav", glbWavType, "AM_OVERWRITEINPUTFILE AM_NOSHOW", "Updating Mono-Wav Files...", glbNameOfOutputFile)
                                            End If
                                        End If
                                    End If
                                    If glbCancel = False And glbSuccess = True Then
                                        Dim _ProgressMonoWavRename As New ProgressMonoWavRename
                                        'Use Progress Dialog to Show Conversion In Progress
                                        glbDisplayText = glbNameOfOutputFile 'Not Used in AM_SHOW mode
                                        glbArgumentString = TargetFileToBeCreated1 & " | " & glbListOfMonoWavs
                                        _ProgressMonoWavRename.Text = "Updating Mono-Wav Files..."
                                        'Show ProgressMonoWavRename Dialog
                                        _ProgressMonoWavRename.Owner = Me
                                        _ProgressMonoWavRename.ShowDialog()
                                        _ProgressMonoWavRename.Dispose()
                                    End If
                                End If
                            ElseIf ConversionTo = ".flac" Then
                                ' In multi-channel FLAC, the first step's output gets
                                ' UpdateValidBitsInHeader and is then encoded by ProgressFlac to
                                ' the final file. '-b 24' is inserted before the output when 24
                                ' bits is selected, and the intermediate is deleted afterwards
                                ' whatever the result.
                                UpdateValidBitsInHeader(InputFilesWithSecondTargets(0).Replace("""", ""))
                                Dim _ProgressFlac As New ProgressFlac
                                'Use Progress Dialog to Show Conversion In Progress
                                glbDisplayText = "" 'Not Used in AM_SHOW mode
                                'Adapt Target File in the argument
                                If glbWavBitDepth = True And ComboBoxWavBitDepth.SelectedItem = "24" Then
                                    glbArgumentString = InputFilesWithSecondTargets(0) & " | -b " & ComboBoxWavBitDepth.SelectedItem & " " & InputFilesWithSecondTargets(1)
                                Else
                                    glbArgumentString = InputFilesWithSecondTargets(0) & " | " & InputFilesWithSecondTargets(1)
                                End If
                                _ProgressFlac.Text = "Updating File..."
                                'Show ProgressFlac Dialog
                                _ProgressFlac.Owner = Me
                                _ProgressFlac.ShowDialog()
                                _ProgressFlac.Dispose()
                                'Delete the temp file
                                DeleteFile(TargetFileToBeCreated1)
                                ' Tagging follows the same rules as in the direct FLAC path.
                                If glbCancel = False And glbSuccess = True Then
                                    If BoolToDoSpecWeb = True Then
                                        StrNameOfTempFileToBeConverted = glbNameOfInputFile
                                    Else
                                        StrNameOfTempFileToBeConverted = SourceFileToBeConverted
                                    End If
                                    If BoolMKA = True Then
                                        StrNeroTempFile = ReturnBaseFilename(StrNameOfTempFileToBeConverted, True)
                                    Else
                                        StrNeroTempFile = StrNameOfTempFileToBeConverted
                                    End If
                                    StrFormat = GetMediaInfo(StrNeroTempFile, "format", False, False)
                                    'Allow MKA/MKV-tagging
                                    If StrFormat = "AAC" Or StrFormat = "ALAC" Or StrFormat = "FLAC" Or StrFormat = "MPEG Audio" Or StrFormat = "Vorbis" Then
                                        Dim _ProgressTagFlac As New ProgressTagFlac
                                        'Use Progress Dialog to Show Conversion In Progress
                                        glbShowProgress = False : glbTagFromFile = True : glbDisplayText = "" : glbNameOfCUEFile = "" : glbNameOfCoverFile = ""
                                        glbArgumentString = StrNeroTempFile
                                        glbNameOfFilesToBeTagged = glbNameOfOutputFile
                                        _ProgressTagFlac.Text = "Tagging In Progress..."
                                        'Show ProgressTagFlac Dialog
                                        _ProgressTagFlac.Owner = Me
                                        _ProgressTagFlac.ShowDialog()
                                        _ProgressTagFlac.Dispose()
                                    End If
                                End If
                            ElseIf ConversionTo = ".dtshd" Then
                                'Special conversion task for dtshd output
                                Me.Visible = False
                                ' The form and its owner are hidden while ExecuteDTSHD runs, then
                                ' shown and repainted with InvalidateRect and UpdateWindow.
                                ' Toggling topmost on and then off brings the form forward without
                                ' leaving it pinned above other windows.
                                If Me.Owner IsNot Nothing Then Me.Owner.Visible = False
                                ExecuteDTSHD(TargetFileToBeCreated1, TargetFileToBeCreated2)
                                Me.Visible = True
                                InvalidateRect(Me.Handle, Nothing, True)
                                UpdateWindow(Me.Handle)
                                If Me.Owner IsNot Nothing Then
                                    Me.Owner.Visible = True
                                    InvalidateRect(Me.Owner.Handle, Nothing, True)
                                    UpdateWindow(Me.Owner.Handle)
                                End If
                                ShowWindow(Me.Handle, 1)
                                SetWindowPos(Me.Handle, My.Forms.AudioMuxer.HWND_TOPMOST, 0, 0, 0, 0, 3)
                                SetWindowPos(Me.Handle, My.Forms.AudioMuxer.HWND_NOTOPMOST, 0, 0, 0, 0, 3)
                                Me.Activate()
                            ElseIf ConversionTo = ".dts.wav" Or ConversionTo = ".dts" Then
                                ' glbDTSEncoder or glbDTSCDEncoder routes to ExecuteSurcodeDTS,
                                ' and otherwise glbFreeDTSPath routes to ExecuteFreeDTS. The
                                ' builder adds a second segment for these targets only when one of
                                ' those is configured.
                                If glbDTSEncoder = True Or glbDTSCDEncoder = True Then
                                    ExecuteSurcodeDTS(ConversionTo, glbComboBoxDTSkbps, glbNameOfOutputFile)
                                ElseIf glbFreeDTSPath <> "" Then
                                    ExecuteFreeDTS(ConversionTo, glbComboBoxDTSkbps, glbNameOfOutputFile)
                                End If
                            ElseIf ConversionTo = ".m4a" Then
                                Dim _ProgressQaac As New ProgressQaac
                                'Use Progress Dialog to Show Conversion In Progress
                                glbDisplayText = glbNameOfOutputFile
                                glbTagFromFile = True : glbNameOfCUEFile = "" : glbNameOfCoverFile = "" : glbTagFromList = ""
                                ' In multi-channel M4A, ProgressQaac encodes the first step's
                                ' output to the final file and receives the original input as an
                                ' extra field: glbNameOfInputFile if SpecWeb may have replaced the
                                ' source, and the ReturnBaseFilename result for containers. The
                                ' intermediate is deleted afterwards.
                                glbArgumentString = InputFilesWithSecondTargets(0) & " | " & InputFilesWithSecondTargets(1) & " | " & "ENCODE" & " | " & glbComboBoxQaacType & " | " & glbComboBoxQaacQuality
                                'Append the source file after <ConversionFrom>
                                If BoolToDoSpecWeb = True Then
                                    StrNameOfTempFileToBeConverted = glbNameOfInputFile
                                Else
                                    StrNameOfTempFileToBeConverted = SourceFileToBeConverted
                                End If
                                If BoolMKA = True Then
                                    glbArgumentString = glbArgumentString & " | " & ReturnBaseFilename(StrNameOfTempFileToBeConverted, True)
                                Else
                                    glbArgumentString = glbArgumentString & " | " & StrNameOfTempFileToBeConverted
                                End If
                                _ProgressQaac.Text = "Updating File..."
                                'Show ProgressQaac Dialog
                                _ProgressQaac.Owner = Me
                                _ProgressQaac.ShowDialog()
                                _ProgressQaac.Dispose()
                                'Delete the temp file
                                DeleteFile(TargetFileToBeCreated1)
                            End If
                            'Execute for UI-Format Output
                        ElseIf ConversionTo = ".wav" Or ConversionTo = ".flac" Then
                            ' This branch handles single-segment '.wav' or '.flac' with 24 bits
                            ' selected, and acts only when UpsampleNeeded reports that the output
                            ' needs it. A WAV is then converted in place by ConvertTo24bit. A FLAC
                            ' is re-encoded with '-b 24' to the output name plus '.tmp.flac',
                            ' which replaces the output only when ProgressFlac reports success;
                            ' exceptions from that delete or move are caught and ignored.
                            If glbWavBitDepth = True And ComboBoxWavBitDepth.SelectedItem = "24" Then
                                If UpsampleNeeded(glbNameOfOutputFile, ComboBoxWavBitDepth.SelectedItem) = True Then
                                    UpdateValidBitsInHeader(glbNameOfOutputFile)
                                    If ConversionTo = ".wav" Then
                                        'Convert to 24-bits
                                        ConvertTo24bit(glbNameOfOutputFile, ".tmp.wav", glbWavType, "AM_OVERWRITEINPUTFILE AM_NOSHOW", "Updating File...", glbNameOfOutputFile)
                                    Else
                                        Dim _ProgressFlac As New ProgressFlac
                                        'Use Progress Dialog to Show Conversion In Progress
                                        glbDisplayText = glbNameOfOutputFile 'Not Used in AM_SHOW mode
                                        glbArgumentString = """" & glbNameOfOutputFile & """ | -b " & ComboBoxWavBitDepth.SelectedItem & " " & """" & glbNameOfOutputFile & ".tmp.flac" & """"
                                        _ProgressFlac.Text = "Updating File..."
                                        'Show ProgressFlac Dialog
                                        _ProgressFlac.Owner = Me
                                        _ProgressFlac.ShowDialog()
                                        _ProgressFlac.Dispose()
                                        'Finalize
                                        If glbCancel = False And glbSuccess = True Then
                                            Try
                                                DeleteFile(glbNameOfOutputFile)
                                                My.Computer.FileSystem.MoveFile(glbNameOfOutputFile & ".tmp.flac", glbNameOfOutputFile, True)
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' UpdateAfterRun is called for every uncancelled command, even when
                        ' BoolSuccess is False. It receives True only for multi-channel '.dts'
                        ' with glbDTSEncoder.
                        If glbCancel = False Then
                            If ConversionTo = ".flac" And BoolIsMCH = False And InputFilesWithTargetsAndFormatSpec(3).Contains("-progressnumbers") = False Then
                                'Process complete FLAC-ripping task
                                UpdateAfterRun(False, BoolMKA)
                            ElseIf ConversionTo = ".m4a" And BoolIsMCH = False And InputFilesWithTargetsAndFormatSpec(3).Contains("-progressnumbers") = False Then
                                'Process complete qaac-encoding task
                                UpdateAfterRun(False, BoolMKA)
                            Else
                                If BoolIsMCH = True And glbDTSEncoder = True And ConversionTo = ".dts" Then
                                    'Process complete Surcode DTS-encoding task
                                    UpdateAfterRun(True, BoolMKA)
                                Else
                                    'Process complete others
                                    UpdateAfterRun(False, BoolMKA)
                                End If
                            End If
                            ' In that same case the encoded file is passed through ProgressAudio
                            ' into the output name plus '.dts', which replaces the output on
                            ' success. UpdateAfterRun is then called a second time with False.
                            If BoolIsMCH = True And glbDTSEncoder = True And ConversionTo = ".dts" Then
                                Dim _ProgressAudio As New ProgressAudio
                                'Use Progress Dialog to Show Conversion In Progress
                                glbShowProgress = True
                                glbDisplayText = glbNameOfOutputFile
                                glbArgumentString = """" & glbNameOfOutputFile & """ """ & glbNameOfOutputFile & ".dts""  -progressnumbers"
                                _ProgressAudio.Text = "Updating File..."
                                'Show ProgressAudio Dialog
                                _ProgressAudio.Owner = Me
                                _ProgressAudio.ShowDialog()
                                _ProgressAudio.Dispose()
                                If glbCancel = False And glbReturnString.Contains("eac3to processing took") = True Then
                                    'Rename the .dts file to the correct name
                                    Try
                                        DeleteFile(glbNameOfOutputFile)
                                        My.Computer.FileSystem.MoveFile(glbNameOfOutputFile & ".dts", glbNameOfOutputFile, True)
                                        UpdateAfterRun(False, BoolMKA)
                                    Catch ex As Exception
                                    End Try
                                End If
                                ' The log for that '.dts' pass is removed whether or not the pass
                                ' succeeded.
                                DeleteLogFile(glbNameOfOutputFile & ".dts")
                            End If
                        End If
                    End If
                    'Clean up the temp file extracted from the Matroska file
                    If BoolMKA = True Then DeleteFile(glbNameOfInputFile)
                    ' Like the container temp removal just above, this cleanup runs even after a
                    ' failure or cancel. The SpecWeb output is removed unless glbSWKeepResult is
                    ' set, and the settings are saved beside the final file when glbSWIniPerFile
                    ' is set.
                    If BoolToDoSpecWeb = True Then
                        'Cleanup when SpecWeb is used
                        If glbSWKeepResult = False Then DeleteFile(StrSpecWebTempFile)
                        'SaveSpecWebIniFile
                        If glbSWIniPerFile = True Then
                            ' The .ini name is the final output's ReturnBaseFilename result plus
                            ' '.ini'. The glbSW settings are passed positionally, so their order
                            ' must match SaveSpecWebIniFile's parameter list.
                            My.Forms.AudioMuxer.SaveSpecWebIniFile(ReturnBaseFilename(glbNameOfOutputFile, True) & ".ini", glbSWMethod, glbSWPreGain, glbSWLFGain, glbSWRFGain, glbSWCGain, glbSWLFEGain, glbSWLSGain, glbSWRSGain, glbSWNormOnly, glbSWMatchLevel,
                            glbSWPeakLevel, glbSWC2FLevel, glbSWLFE2FLevel, glbSWR2FLevel, glbSWImageWidth, glbSWCenterWidth, glbSWFrontWidth, glbSWArcTanMode, glbSWAdjSpeaker, glbSWLSBlend, glbSWRSBlend, glbSWStage1, glbSWStage2, glbSWStage3,
                            glbSWWrapRears, glbSWUseZag, glbSWKeepResult, glbSWIniPerFile, glbSWVersioning, glbSWAskIniOverwrite, glbSWPanMode, glbSWRotation, glbSWLFSpeaker, glbSWRFSpeaker, glbSWCSpeaker, glbSWLSSpeaker, glbSWRSSpeaker, glbSWUseVST,
                            glbSWOutputDevice, glbSWCrossfade, glbSWAmbientmode, glbSWKeepAll)
                        End If
                        ' SourceFileToBeConverted names the '.tmp.wav' copy here, since it was
                        ' switched to that copy when the copy was made.
                        If BoolTempConversion = True Then
                            DeleteFile(SourceFileToBeConverted)
                        End If
                    End If
                    VarOuterCounter += 1
                Loop
                ' ShowMainForm runs once after the loop, whether the loop finished or stopped
                ' early.
                ShowMainForm()
                'Set Icon according the glbCancel value
                If glbCancel = True Then
                    ' On cancel, the currently selected node is marked with image 3.
                    TreeViewAudio.SelectedNode.ImageIndex = 3
                    TreeViewAudio.SelectedNode.SelectedImageIndex = 3
                    TreeViewAudio.Refresh()
                End If
                'Return Focus to TreeView
                TreeViewAudio.Focus()
                ' When Add to List is ticked and the run was not cancelled, the names in
                ' NodesToAddToList, which was cleared at the start of the run, are split on CRLF
                ' and passed to AddAudioFilesToList. A status message appears only when that call
                ' returns True.
                If glbCancel = False And CheckBoxAddToList.Checked = True Then
                    If NodesToAddToList <> "" Then
                        InputFiles = Split(NodesToAddToList, Chr(13) & Chr(10))
                        BoolTemp = My.Forms.AudioMuxer.AddAudioFilesToList(InputFiles, True)
                        If BoolTemp = True Then
                            Dim _StatusMessage As New StatusMessage
                            _StatusMessage.TextLabel1.Text = "AudioMuxer input list has been updated"
                            _StatusMessage.TextLabel2.Text = ""
                            'Show FormStatusMessage Dialog
                            _StatusMessage.ShowDialog()
                            'Clean up FormStatusMessage
                            _StatusMessage.Dispose()
                            'Return Focus to TreeView
                            TreeViewAudio.Focus()
                        End If
                    End If
                End If
            End If
            'END PROCESSING BLOCK
        End If
    End Sub
End Class

Public NotInheritable Class AboutBox

    Private Sub AboutBox1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Child controls that do not set their own font inherit this ambient font, so the dialog's
        ' text follows the system message-box font.
        Me.Font = SystemFonts.MessageBoxFont

        'Calculate position of form in relationship to parent
        Dim LeftPos As Double
        Dim TopPos As Double

        ' Set the Location property so that the About Box is centered 
        If Not Me.Owner Is Nothing Then
            ' Center relative to the parent form.
            LeftPos = Me.Owner.Location.X + Me.Owner.Width / 2 - Me.Width / 2
            TopPos = Me.Owner.Location.Y + Me.Owner.Height / 2 - Me.Height / 2
        Else
            ' Center relative to the desktop.
            LeftPos = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            TopPos = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
        End If
        'Set position of form
        AdjustPositionOnScreen(LeftPos, TopPos)
        Me.Location = New System.Drawing.Point(CInt(LeftPos), CInt(TopPos))

        ' Set the title of the form.
        Dim applicationTitle As String
        ' Falls back to the assembly name without its extension when the assembly has no Title
        ' attribute.
        If My.Application.Info.Title <> "" Then
            applicationTitle = My.Application.Info.Title
        Else
            applicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", applicationTitle)

        'Set Hosting homepage link - restrict to specific part only, in case link changes in the future
        Me.LinkLabelHosting.Text = "AudioMuxer is hosted by www.muxhosts.example"
        ' Only the 20 characters starting at index 24 are clickable, which is the host name after
        ' "AudioMuxer is hosted by ".
        Me.LinkLabelHosting.Links.Add(24, 20, "https://www.muxhosts.example")

        'Set links in LinkLabelInfo
        Me.LinkLabelInfo.Text = "Download - User Guide - Changelog - Forum"
        ' The ranges match the label text exactly: "Download" is 0–7, "User Guide" starts at 11
        ' after " - ", "Changelog" at 24 and "Forum" at 36. Changing the text means recomputing
        ' these start positions and lengths.
        Me.LinkLabelInfo.Links.Add(0, 8, "https://www.muxhosts.example/forum/viewtopic.php?f=7&t=135")
        Me.LinkLabelInfo.Links.Add(11, 10, "https://www.muxhosts.example/pub/audiomuxer/AudioMuxer_User_Guide_Public.pdf")
        Me.LinkLabelInfo.Links.Add(24, 9, "https://www.muxhosts.example/pub/audiomuxer/Changelog.txt")
        Me.LinkLabelInfo.Links.Add(36, 5, "https://www.muxhosts.example/forum/viewtopic.php?f=11&t=136")

        ' Initialize all of the text displayed on the About Box.
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        ' Each line is appended to whatever text the text box already holds, and each ends with a
        ' CRLF.
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "AudioMuxer is a tool that generates a DVD, MPG or MKV files from a selection of MP3, Flac, (multi-channel) Wav, LPCM, DTSWav, DTS, DTS Master Audio, DTS Hi-Res, AC3, TrueHD, AAC, ALAC audio tracks." & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "MKV files can be exported to Flac, AAC, ALAC, Wav, Wav for CD, DTSWav for CD, AVCHD or Blu-ray, and an ISO file can be created from the DVD, AVCHD or Blu-ray structure. Wav or DTSWav for CD can also be burned directly to CD." & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "Audio tracks can be split with a CUE sheet and images can be selected that will be shown during playback. These images can be encoded in a NTSC/PAL or HD 480p/720p/1080p video format." & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "A toolbox is available to convert MP3, AAC, ALAC, Flac, Ogg, (multi-channel) Wav, Wv, LPCM, DTSWav, DTS, DTS Master Audio, DTS Hi-Res, AC3, TrueHD, MLP audio files to AC3, DTS, DTSHD, AAC, ALAC, LPCM/Mono-wav or Flac files. There is also the possibility to read a Blu-ray playlist, a DVD-Video IFO file or an MKV/MKA file and to extract the (HD) audio from it. An option to join Wav/Flac files, to merge mono-Wav/Flac files and to change the volume of a Wav/Flac file is also available.  And finally, AC3/DTS files can be converted to SPDIF Wav/Flac to facilitate the streaming of these audio files over the SPDIF connection of a PC and also to be able to tag them accordingly." & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "AudioMuxer is written in Microsoft Visual Studio 2010 (.Net Framework v4 Client Profile is needed for it to run) and it uses the following software:" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- AviSynth 2.5.8, copyright (c) AviSynth development team at SoundForge.net" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- MediaInfo 0.7.92.1, copyright (c) MediaArea.net SARL" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- HCenc 0.23, copyright (c) encoder42" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- x264 r1339, copyright (c) x264 development team at VideoLan.org" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- Muxman Demo version 0.16.6, copyright (c) SoundWare Associates" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- BatchMux 1.3, copyright (c) Mux Author" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- mkvmerge & mkvextract 9.8.0, copyright (c) Peter Sample" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- Eac3to 3.31, copyright (c) Lukas Demo" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- OggDec 1.9.7, copyright (c) Tom Placeholder" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- spdifer 1.63b, copyright (c) Ivan Testov <ivan@mail.example>" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- SoX v14.4.1, copyright (c) Sam Stub and SoX Contributors" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- metaflac 1.2.1, copyright (c) Ben Fictive" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- tsMuxeR 1.10.6, copyright (c) SmartLabs LLC" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- ImgBurn, copyright (c) LIGHTNING UK!" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- Inno Setup 5.5.9, copyright (c) Carl Invent" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- ISTool 5.3.0.1, copyright (c) Erik Madeup" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- 7-Zip 4.65, copyright (c) Oleg Sampler" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- Fugue Icons, copyright (c) Kenji Imagined" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "- Stack Blur Algorithm, copyright (c) Marco Fakename <marco@blur.example>" & vbCrLf
        Me.TextBoxDescription.Text = Me.TextBoxDescription.Text & "Many thanks to the author(s) and copyright owner(s) for their great software." & vbCrLf

        ' Make the application title Bold in the TextBox
        Dim keywordIndex As Integer = TextBoxDescription.Find(applicationTitle)
        While keywordIndex <> -1
            TextBoxDescription.SelectionStart = keywordIndex
            ' Colours and bolds a fixed 10 characters from each match, whatever the length of the
            ' title being searched for.
            TextBoxDescription.SelectionLength = 10
            TextBoxDescription.SelectionColor = Color.FromArgb(255, 102, 0)
            TextBoxDescription.SelectionFont = New Font(SystemFonts.DefaultFont, FontStyle.Bold)
            ' Restarting one character past the previous match moves on to the next occurrence;
            ' the loop ends when Find returns -1.
            keywordIndex = TextBoxDescription.Find(applicationTitle, keywordIndex + 1, RichTextBoxFinds.None)
        End While
        ' Reset cursor
        TextBoxDescription.SelectionStart = 0
        TextBoxDescription.SelectionLength = 0
        TextBoxDescription.Select()
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    Private Sub LinkLabelDownload_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelInfo.LinkClicked
        ' Resetting Visited keeps the link drawn in its normal colour after it has been clicked.
        LinkLabelInfo.Links(LinkLabelInfo.Links.IndexOf(e.Link)).Visited = False
        ' LinkData holds the URL given when the range was added; Process.Start passes it to the
        ' shell, which opens it with the default handler.
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub

    Private Sub LinkLabelHosting_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelHosting.LinkClicked
        ' Works the same way as the info-label handler, but for the single hosting link.
        LinkLabelHosting.Links(LinkLabelHosting.Links.IndexOf(e.Link)).Visited = False
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub

End Class

' Stands in for ImgBurn.exe (the folder of the registry value HKEY_CURRENT_USER\Software\ImgBurn\InstallDirectory),
' with genisoimage:
'   ImgBurn /MODE BUILD /BUILDINPUTMODE STANDARD /BUILDOUTPUTMODE IMAGEFILE /SRC "folder" /DEST "image.iso"
'           /FILESYSTEM "ISO9660 + UDF" /UDFREVISION "1.02|2.50" /VOLUMELABEL "label" /ROOTFOLDER YES|NO
'           /START /CLOSE /NOIMAGEDETAILS
'       ROOTFOLDER YES: the folder's contents at the root of the image; NO: the folder itself in the root (a VIDEO_TS
'       folder then makes a DVD-Video image). UDF is written as genisoimage writes it (1.02).
'   ImgBurn /MODE WRITE /SRC "x.cue" ...       there is no disc writer here: it says so on stderr and fails.
Module ImgBurnStandIn

    Public Function ImgBurn(ByVal args As List(Of String)) As Integer
        Dim options As New Dictionary(Of String, String)
        Dim valued() As String = {"MODE", "BUILDINPUTMODE", "BUILDOUTPUTMODE", "SRC", "DEST", "FILESYSTEM", "UDFREVISION", "VOLUMELABEL", "ROOTFOLDER"}
        For i As Integer = 0 To args.Count - 1
            Dim strKey As String = args(i).TrimStart("/"c).ToUpperInvariant()
            If valued.Contains(strKey) And i < args.Count - 1 Then
                options(strKey) = args(i + 1)
                i += 1
            Else
                options(strKey) = ""
            End If
        Next

        Dim strMode As String = If(options.ContainsKey("MODE"), options("MODE").ToUpperInvariant(), "")
        If strMode = "WRITE" Then
            Console.Error.WriteLine("ImgBurn: no disc writer found; """ & If(options.ContainsKey("SRC"), options("SRC"), "") & """ was not written.")
            Return 1
        ElseIf strMode <> "BUILD" Or Not options.ContainsKey("SRC") Or Not options.ContainsKey("DEST") Then
            Console.Error.WriteLine("ImgBurn: only /MODE BUILD with /SRC and /DEST (and /MODE WRITE) are known here.")
            Return 1
        End If

        Dim strSource As String = FixPath(options("SRC")).TrimEnd("/"c)
        Dim strDest As String = FixPath(options("DEST"))
        If Not Directory.Exists(strSource) Then
            Console.Error.WriteLine("ImgBurn: source folder """ & strSource & """ not found.")
            Return 1
        End If
        Dim lstArgs As New List(Of String) From {"-quiet", "-f", "-J", "-r", "-V", If(options.ContainsKey("VOLUMELABEL"), options("VOLUMELABEL"), "IMGBURN")}
        If If(options.ContainsKey("FILESYSTEM"), options("FILESYSTEM"), "").ToUpperInvariant().Contains("UDF") Then lstArgs.Add("-udf")
        lstArgs.AddRange({"-o", strDest})

        Dim strRoot As String = strSource
        Dim strTemp As String = ""
        If If(options.ContainsKey("ROOTFOLDER"), options("ROOTFOLDER"), "NO").ToUpperInvariant() <> "YES" Then
            ' a root folder of our own that holds (a hard-linked copy of) the source folder: genisoimage -dvd-video
            ' takes neither a VIDEO_TS that is a symbolic link nor a root folder whose path has "VIDEO_TS" in it
            strTemp = Path.Combine(Path.GetDirectoryName(strDest), "ImgBurn.stand-in")
            RunInherit("rm", {"-rf", strTemp})
            Directory.CreateDirectory(strTemp)
            RunInherit("sh", {"-c", "cp -rl ""$1"" ""$2"" 2>/dev/null || cp -r ""$1"" ""$2""", "sh", Path.GetFullPath(strSource), Path.Combine(strTemp, Path.GetFileName(strSource))})
            strRoot = strTemp
            If Path.GetFileName(strSource).ToUpperInvariant() = "VIDEO_TS" Then lstArgs.Insert(0, "-dvd-video")
        End If
        lstArgs.Add(strRoot)
        If File.Exists(strDest) Then File.Delete(strDest)
        Dim rc As Integer = RunInherit("genisoimage", lstArgs)
        If strTemp <> "" Then RunInherit("rm", {"-rf", strTemp})
        If rc <> 0 And File.Exists(strDest) Then File.Delete(strDest)   ' as ImgBurn, no image when the build failed
        Return rc
    End Function

End Module

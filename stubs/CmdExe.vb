' Stands in for cmd.exe (in the qaac folder, where the program runs "cmd.exe /c Qaac --formats > formats.tmp.log"):
'   cmd.exe /c <program> [arguments] [> file | >> file]
' The command goes to sh, as on Windows with the working folder searched first; a program of the working folder that is
' a managed .exe (a stand-in) is started through mono, since sh can't start it by itself.
Module CmdExeStandIn

    Public Function Cmd(ByVal args As List(Of String)) As Integer
        Dim iStart As Integer = args.FindIndex(Function(a) a.ToLowerInvariant() = "/c" Or a.ToLowerInvariant() = "/k")
        If iStart < 0 Or iStart >= args.Count - 1 Then
            Console.Error.WriteLine("cmd.exe stand-in: only ""cmd.exe /c <command>"" is known here.")
            Return 1
        End If
        Dim lstWords As New List(Of String)
        For Each strWord As String In args.Skip(iStart + 1)
            If {">", ">>", "<", "|", "&&", "||", "2>", "2>&1"}.Contains(strWord) Then
                lstWords.Add(strWord)
            Else
                lstWords.Add("'" & FixPathArg(strWord).Replace("'", "'\''") & "'")
            End If
        Next
        Dim strProgram As String = args(iStart + 1)
        For Each strCandidate As String In {strProgram, strProgram & ".exe"}
            Dim strFile As String = Path.Combine(Environment.CurrentDirectory, strCandidate)
            If File.Exists(strFile) AndAlso IsManagedExe(strFile) Then
                lstWords(0) = "mono '" & strFile.Replace("'", "'\''") & "'"
                Exit For
            End If
        Next
        Return RunInherit("sh", {"-c", "PATH=""$PWD:$PATH""; " & String.Join(" ", lstWords)})
    End Function

    Private Function IsManagedExe(ByVal strFile As String) As Boolean
        Dim bytStart(1) As Byte
        Using fs As New FileStream(strFile, FileMode.Open, FileAccess.Read)
            If fs.Read(bytStart, 0, 2) < 2 Then Return False
        End Using
        Return bytStart(0) = Asc("M") And bytStart(1) = Asc("Z")
    End Function

End Module

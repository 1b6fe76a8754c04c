' Start: the install check, the ini and the title
Public Class StartTests

    ''' <summary>
    ''' The main window must be visible after Load, carry the title with its version, and no closed
    ''' message box may report the missing tool.
    ''' </summary>
    <Fact>
    Public Sub StartPassesInstallCheckAndShowsProductAndVersion()
        Dim m = MainWindow()
        Assert.True(Run(Function() m.Visible))
        Assert.Equal("AudioMuxer 0.9.6.2", Run(Function() m.Text))
        Assert.DoesNotContain(Closed, Function(s) s.Contains("ImgBurn.exe not found"))
    End Sub

    <Fact>
    Public Sub InstallCheckNamesEachMissingTool()
        Dim m = MainWindow()
        Dim mkvextract = Path.Combine(AppData, "Muxing", "mkvextract.exe")
        ' The tool is moved aside and moved back in the Finally, so later tests still find it.
        File.Move(mkvextract, mkvextract & ".away")
        Try
            Dim report As String = ""
            ' The report goes in the argument array so its new value can be read back from args(0)
            ' after Invoke.
            Dim args As Object() = {report}
            Assert.False(CBool(Run(Function() CallPrivateByRef(m, "CheckInstallation", args))))
            Assert.Contains("mkvextract.exe", CStr(args(0)))
            Assert.DoesNotContain("sox.exe", CStr(args(0)))
        Finally
            File.Move(mkvextract & ".away", mkvextract)
        End Try
    End Sub

    ''' <summary>
    ''' Looks only at non-public instance methods and hands the caller's array to Invoke, so a ByRef
    ''' parameter's new value lands in args.
    ''' </summary>
    Private Shared Function CallPrivateByRef(ByVal target As Object, ByVal name As String, ByVal args As Object()) As Object
        Return target.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, args)
    End Function

End Class

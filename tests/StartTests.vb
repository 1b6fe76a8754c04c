' J01 Start: the install check, the ini and the title
Public Class StartTests

    <Fact>
    Public Sub StartPassesInstallCheckAndShowsProductAndVersion()
        Dim m = MainWindow()
        Assert.True(Run(Function() m.Visible))
        Assert.Equal("AudioMuxer 0.9.6.2", Run(Function() m.Text))
        Assert.DoesNotContain(Closed, Function(s) s.Contains("ImgBurn.exe not found"))
    End Sub

End Class

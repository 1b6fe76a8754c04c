Module Pending
    Public Function Spdifer(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
    Public Function SevenZip(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
    Public Function HCenc(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
    Public Function X264(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
    Public Function BatchMux(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
    Public Function MuxMan(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
    Public Function TsMuxeR(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
    Public Function ImgBurn(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
    Public Function Qaac(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
    Public Function NeroAacDec(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
    Public Function FfdcaEnc(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
    Public Function SpecWeb(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
    Public Function Cmd(ByVal args As List(Of String)) As Integer
        Return 1
    End Function
End Module

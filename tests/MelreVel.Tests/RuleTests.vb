''' <summary>
''' Checks the parsing and formatting helpers, and that saved sites and patterns survive a write and
''' a read.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub ExtractParamName_SplitsAtFirstEqualSign()
        ' The name before the first equal sign comes back trimmed, and the trimmed rest stays in
        ' s. A line with no equal sign gives the whole line as the name and leaves s empty.
        Dim s As String = " Password = a=b "
        Assert.Equal("Password", ExtractParamName(s))
        Assert.Equal("a=b", s)
        s = "FTP INFO"
        Assert.Equal("FTP INFO", ExtractParamName(s))
        Assert.Equal("", s)
    End Sub

    <Fact>
    Public Sub ExtractInteger_ClampsToBounds()
        ' Out-of-range values are clamped to the bounds; text that is not a number gives the lower
        ' bound.
        Assert.Equal(0, ExtractInteger("-250", 0, 10000))
        Assert.Equal(10000, ExtractInteger("25000", 0, 10000))
        Assert.Equal(2, ExtractInteger("abc", 2, 9))
        Assert.Equal(640, ExtractInteger("640", 0, 10000))
    End Sub

    <Fact>
    Public Sub FormatSeconds_CountsHoursPastTwelveAndDays()
        ' Hours keep counting past 12 and past 24 instead of wrapping.
        Assert.Equal("01:30:00", FormatSeconds(5400))
        Assert.Equal("13:00:00", FormatSeconds(13 * 3600))
        Assert.Equal("26:00:05", FormatSeconds(26 * 3600 + 5))
    End Sub

    <Fact>
    Public Sub GetPath_NameWithoutFolderOrRoot()
        Assert.Equal("", GetPath("a.txt"))
        Assert.Equal("/", GetPath("/"))
    End Sub

    <Fact>
    Public Sub FtpInfo_ValueWithEqualSignSurvivesSaveAndLoad()
        Dim f As Form_Main = StartClean()
        ' A password with several equal signs must come back whole, because the line is split only
        ' at the first one.
        FtpInfo = New FtpInfo_Struct() {New FtpInfo_Struct With {.FTP_Folder = "ftp://h/www.x.example/", .UserName = "u", .Password = "p=q==", .AutoHttpPath = True}}
        Save_FtpInfo()
        FtpInfo = New FtpInfo_Struct() {}
        Load_FtpInfo()
        Assert.Single(FtpInfo)
        Assert.Equal("p=q==", FtpInfo(0).Password)
        Assert.True(FtpInfo(0).AutoHttpPath)
        f.Close()
    End Sub

    <Fact>
    Public Sub RegExp_CustomPatternKeptAcrossClose()
        Dim f As Form_Main = StartClean()
        ' A ninth pattern added to the shared array must be written on close and read back on the
        ' next start.
        ReDim Preserve RegExp(8)
        RegExp(8) = "(?<name>.+)=(?<size>\d+)"
        f.Close()

        f = Start()
        Assert.Equal(9, RegExp.Length)
        Assert.Equal("(?<name>.+)=(?<size>\d+)", RegExp(8))
        f.Close()
    End Sub

End Class

''' <summary>Program 6000 from its start: the terminal's HTCTRL row, the title, the worker.</summary>
Public Class StartupTests

    Public Sub New()
        Clear("HTCTRL", "HTTITLE", "PICSUSER")
        Exec("INSERT INTO PICSUSER (EmplCode, EmplName) VALUES (@p0, @p1)", "012345", "TARO")
    End Sub

    <Fact>
    Public Sub NewTerminalGetsCountry001AndLogsIn()
        Exec("INSERT INTO HTTITLE (Country, PrgID, Title) VALUES (@p0, @p1, @p2)", "001", "6000", "CARTON CHECK")
        Assert.Equal(0, Run("RENREVAN.exe", "HT01", Scan("J012345"), Scan("OCSHUTDOWN")))
        Assert.Equal("001", Value("SELECT Country FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
        Assert.Equal("6000", Value("SELECT ExeName FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
    End Sub

    <Fact>
    Public Sub MissingTitleShowsItsMessageAndEnds()
        Assert.Equal(0, Run("RENREVAN.exe", "HT02", "{F1}"))
        Assert.Equal("001", Value("SELECT Country FROM HTCTRL WHERE HTNumber = @p0", "HT02"))
        Assert.Null(Value("SELECT EmplCode FROM HTCTRL WHERE EmplCode <> ''"))
    End Sub

End Class

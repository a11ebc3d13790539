''' <summary>Program 6000 from its start: the terminal's HTCTRL row, the title; F2 on the badge screen ends.</summary>
Public Class StartupTests

    Public Sub New()
        Carton.Reset()
    End Sub

    <Fact>
    Public Sub TerminalRowIsInsertedOrSetToCountry001()
        ' HT03 already has a row with Country 000 and HT01 has none. After one run each, both rows
        ' must read Country 001 and ExeName 6000.
        Exec("INSERT INTO HTCTRL (HTNumber, Country, EmplCode) VALUES (@p0, @p1, @p2)", "HT03", "000", "012345")
        Assert.Equal(0, Run("RENREVAN.exe", "HT01", "{F2}"))
        Assert.Equal(0, Run("RENREVAN.exe", "HT03", "{F2}"))
        For Each t In {"HT01", "HT03"}
            Assert.Equal("001", Value("SELECT Country FROM HTCTRL WHERE HTNumber = @p0", t))
            Assert.Equal("6000", Value("SELECT ExeName FROM HTCTRL WHERE HTNumber = @p0", t))
        Next
    End Sub

    <Fact>
    Public Sub MissingTitleShowsItsMessageAndEnds()
        Clear("HTTITLE")
        ' With no title the row for HT02 is still made with Country 001, but ExeName stays empty.
        ' F1 is pressed after the message and the exit code is 0.
        Assert.Equal(0, Run("RENREVAN.exe", "HT02", "{F1}"))
        Assert.Equal("001", Value("SELECT Country FROM HTCTRL WHERE HTNumber = @p0", "HT02"))
        Assert.Equal("", Value("SELECT ExeName FROM HTCTRL WHERE HTNumber = @p0", "HT02"))
    End Sub

End Class

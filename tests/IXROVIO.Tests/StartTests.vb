''' <summary>frm2000: the terminal's HTCTRL row read or made with country 001, the title, ExeName, the worker.</summary>
Public Class StartTests

    <Fact>
    Public Sub TerminalRowIsReadOrInsertedAndExeNameWritten()
        ' HT03 starts with Country 000 and HT09 has no HTCTRL row at all. After one run each, both
        ' must read Country 001 and ExeName 2000, so the run corrects an existing row as well as
        ' creating a new one.
        Load({"HTCTRL|HTNumber=HT03|Country=000"})
        Assert.Equal(0, Run("IXROVIO.exe", "HT03", "{F2}"))
        Assert.Equal(0, Run("IXROVIO.exe", "HT09", "{F2}"))
        For Each t In {"HT03", "HT09"}
            Assert.Equal("001", Field("HTCTRL", "@HTNumber = " & t, "Country"))
            Assert.Equal("2000", Field("HTCTRL", "@HTNumber = " & t, "ExeName"))
        Next
    End Sub

    <Fact>
    Public Sub MissingTitleShowsItsMessageAndEnds()
        Load({}, "HTTITLE")
        Assert.Equal(0, Run("IXROVIO.exe", Terminal, "{F1}"))
        Assert.Equal("", Field("HTCTRL", "@HTNumber = HT01", "ExeName"))
    End Sub

    <Fact>
    Public Sub WorkerNameComesFromPicsUser()
        Load({})
        ' fGetEmplName reads the pics database, so that is opened first. It returns 0 and fills
        ' strUserName, which is padded and so compared after RTrim, for a known code, and -2 for
        ' an unknown one.
        gclsDB.fOpenDB("pics")
        Dim f As New frm2000
        Assert.Equal(0, [Call](f, "fGetEmplName", "100002"))
        Assert.Equal("Hanako", RTrim(gstrctKDHT.strUserName))
        Assert.Equal(-2, [Call](f, "fGetEmplName", "999999"))
    End Sub

End Class

''' <summary>The badge on frm2005 and the location tag on frm2010.</summary>
Public Class ScanTests

    <Fact>
    Public Sub BadgeStoresTheWorkerOnTheTerminal()
        Load({})
        Assert.Equal(0, Run("IXROVIO.exe", Terminal, Scan("J100002"), Scan("OCSHUTDOWN")))
        Assert.Equal("100002", Field("HTCTRL", "@HTNumber = HT01", "EmplCode"))
        Assert.Equal("", Field("HTCTRL", "@HTNumber = HT01", "ExeName"))       'sFinishApp
    End Sub

    <Fact>
    Public Sub WrongBadgesAreRefusedAndMenuBackEnds()
        Load({})
        ' a bad check character, a short badge, another prefix, an unknown worker
        Assert.Equal(0, Run("IXROVIO.exe", Terminal, "*J100002A", Scan("J12345"), Scan("X100002"), Scan("J999999"), Scan("OCMENUBACK")))
        Assert.Equal("100001", Field("HTCTRL", "@HTNumber = HT01", "EmplCode"))
        Assert.Equal(2, Logged("2E05"))
        Assert.Equal("", Field("HTCTRL", "@HTNumber = HT01", "ExeName"))
    End Sub

    <Fact>
    Public Sub LocationTagOpensPutAwayAndMenuBackReturnsToLogin()
        Load({})
        ' a short tag and an unknown branch are refused; OCMENUBACK goes back to the badge, OCCANCEL on
        ' frm2015 back to the tag, OCSHUTDOWN ends
        Assert.Equal(0, Run("IXROVIO.exe", Terminal, Scan("J100001"), Scan("TABC1234"), Scan("TXYZL0001"), Scan("OCMENUBACK"),
                            Scan("J100002"), Scan("TABCL0001"), Scan("OCCANCEL"), Scan("OCSHUTDOWN")))
        Assert.Equal(1, Logged("2E15"))
        Assert.Equal(0, Logged("2E30"))
        Assert.Equal("100002", Field("HTCTRL", "@HTNumber = HT01", "EmplCode"))
        Assert.Equal("", Field("HTCTRL", "@HTNumber = HT01", "ExeName"))
    End Sub

End Class

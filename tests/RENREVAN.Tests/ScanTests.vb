''' <summary>Log in by badge (frm6005), and leaving through OCMENUBACK (sFinishApp).</summary>
Public Class ScanTests

    Public Sub New()
        Carton.Reset()
    End Sub

    <Fact>
    Public Sub BadgeLogsInAndMenuBackEnds()
        ' SearchKey G01 is set first so the test can check that leaving clears it along with
        ' ExeName while EmplCode stays.
        Exec("INSERT INTO HTCTRL (HTNumber, Country, SearchKey) VALUES (@p0, @p1, @p2)", "HT01", "001", "G01")
        Assert.Equal(0, Run("RENREVAN.exe", "HT01", Scan("J012345"), Scan("OCMENUBACK"), Scan("OCMENUBACK")))
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
        Assert.Equal("", Value("SELECT ExeName FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
        Assert.Equal("", Value("SELECT SearchKey FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
    End Sub

    <Fact>
    Public Sub WrongBadgesAreRefused()
        Carton.InProcess()
        Exec("INSERT INTO HTCTRL (HTNumber, Country) VALUES (@p0, @p1)", "HT01", "001")
        Using f As New ScanForm
            ' A six-character badge gives NOT7, a non-J lead gives NotJBarcode and an unknown
            ' worker gives NOTEXIST. None of them writes EmplCode.
            Expect(f, "J01234", ScanForm.M6005_STATUS.NOT7)
            Expect(f, "K012345", ScanForm.M6005_STATUS.NotJBarcode)
            Expect(f, "J999999", ScanForm.M6005_STATUS.NOTEXIST)
        End Using
        Assert.Equal("", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
    End Sub

    <Fact>
    Public Sub CheckCharacterIsMod43AndTakenOff()
        ' With Scan's table, J is 19 and the digits 0 to 5 add 15, so the sum is 34 and character
        ' 34 is "Y". fCheckCode accepts the string and strips the "*" and the "Y".
        Dim s As String = "*J012345Y"
        Assert.True(fCheckCode(s))
        Assert.Equal("J012345", s)
        ' A wrong check character, a single character and an empty string are all refused, and s
        ' comes back unchanged.
        For Each bad In {"*J012345X", "A", ""}
            s = bad
            Assert.False(fCheckCode(s))
            Assert.Equal(bad, s)
        Next
    End Sub

End Class

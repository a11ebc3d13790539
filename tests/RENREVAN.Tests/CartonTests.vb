''' <summary>A carton label (frm6010): its parts go back to "to pick" (PickFlag 5) and are counted.</summary>
Public Class CartonTests

    Public Sub New()
        ' Each test starts with emptied tables, the worker TARO and the title of program 6000.
        Carton.Reset()
    End Sub

    Private Sub Parts(ByVal n As Integer)
        For i As Integer = 1 To n
            ' For i below 10 the code is 13 characters: part "900000000"&i, CL "AB" and Z "C". For
            ' i = 1 this gives "9000000001ABC", plan serial "000001" and serial "000101".
            Part("900000000" & i & "AB" & "C", "00000" & i, "00010" & i)
        Next
    End Sub

    <Fact>
    Public Sub CartonScanDemotesItsParts()
        Parts(6)
        ' All six packages of the scanned carton must end with PickFlag 5.
        Assert.Equal(0, Run("RENREVAN.exe", "HT01", Scan("J012345"), Scan(Label), "{F2}"))
        Assert.Equal("6", Value("SELECT COUNT(*) FROM PACKCJ WHERE PickFlag = '5'"))
    End Sub

    <Fact>
    Public Sub F2GoesBackToTheBadgeScreen()
        ' F2 after the badge, then OCMENUBACK, ends the program and leaves ExeName empty.
        Assert.Equal(0, Run("RENREVAN.exe", "HT01", Scan("J012345"), "{F2}", Scan("OCMENUBACK")))
        Assert.Equal("", Value("SELECT ExeName FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
    End Sub

    <Fact>
    Public Sub LabelIsSplitAndUnderSixPackagesGoToTheList()
        ' InProcess sets the globals the forms read, so CartonForm can run inside the test
        ' process.
        Carton.InProcess()
        Parts(5)
        Using f As New CartonForm
            ' With five packages the label leaves status RETRY2 and fills gstrctPPDisp. The
            ' 25-character key splits into fields of 4, 3, 3, 3, 7 and 5 characters, and
            ' strCrtnFrom takes the carton number too.
            Expect(f, Label, CartonForm.M6010_STATUS.RETRY2)
        End Using
        With gstrctPPDisp
            Assert.Equal({"A001", "MSC", "PNT", "TRM", "0000001", "00007", "00007"},
                         { .strAlratra, .strMsc, .strPNT, .strTRM, .strCaseNo, .strCrtnNo, .strCrtnFrom})
            Assert.Equal(5, .intNumOfPkg)
            ' The first part's quantity is 10, from Part's default "00010".
            Assert.Equal(10, .fGetQty("9000000001ABC", 0))
        End With
        Assert.Equal({"9000000001-A", "AB", "C", "000101"},
                     {gastrctPPDispPart(0).strPartNoDisp, gastrctPPDispPart(0).strCL, gastrctPPDispPart(0).strZ, gastrctPPDispPart(0).strSerial})
        Assert.Equal("5", Flag("000005"))
        Part("9000000006ABC", "000006", "000106")
        Using f As New CartonForm
            ' A sixth package changes the result to RETRY1, which is the six-package boundary this
            ' test checks.
            Expect(f, Label, CartonForm.M6010_STATUS.RETRY1)
        End Using
    End Sub

    <Fact>
    Public Sub OtherScansAreTakenAsCoded()
        Carton.InProcess()
        Using f As New CartonForm
            ' The same case with carton 00099 has no PACKCJ rows, so the scan gives NOTEXIST.
            Expect(f, "C" & Left(Key, 20) & "00099", CartonForm.M6010_STATUS.NOTEXIST)
            Expect(f, "X123", CartonForm.M6010_STATUS.NOTCODE)
            Expect(f, "OCMENUBACK", CartonForm.M6010_STATUS.MENUBACK)
            Expect(f, "OCSHUTDOWN", CartonForm.M6010_STATUS.SHUTDOWN)
        End Using
    End Sub

End Class

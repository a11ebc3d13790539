''' <summary>
''' Parts scanned one at a time (frm6015), then the last five from a list (frm6020); a part
''' scan sets PickFlag 7, the last one goes back to the carton screen.
''' </summary>
Public Class PartTests

    ' Part 5678912340 + CL AB + Z C reads on its label as 1234567890 (fBackDispItem).
    Private Const Code As String = "5678912340ABC"
    ''' <summary>
    ''' The part label without a serial is 19 characters. Tests add a six-character serial to it to
    ''' name one package: PLabel &amp; "000103" means serial 000103, which is plan 000003.
    ''' </summary>
    Private Const PLabel As String = "P1234567890ABC00001"

    Public Sub New()
        Carton.Reset()
        ' Three packages of the same part, with plan serials 000001 to 000003 and serials 000101
        ' to 000103.
        Part(Code, "000001", "000101")
        Part(Code, "000002", "000102")
        Part(Code, "000003", "000103")
    End Sub

    Private Sub Others(ByVal n As Integer)
        For i As Integer = 1 To n
            ' The other parts have plan serials "00010"&i and serials "00020"&i. They add packages
            ' to the carton without matching PLabel.
            Part("900000000" & i & "XYZ", "00010" & i, "00020" & i)
        Next
    End Sub

    <Fact>
    Public Sub PartsAreScannedOneAtATime()
        Others(4)
        ' From the flags below: the scan with serial 000103 takes plan 000003, and the scan
        ' without a serial takes 000001, so 000002 stays at 5.
        Assert.Equal(0, Run("RENREVAN.exe", "HT01", Scan("J012345"), Scan(Label), Scan(PLabel & "000103"), Scan(PLabel), "{F2}"))
        Assert.Equal({"7", "5", "7"}, {Flag("000001"), Flag("000002"), Flag("000003")})
    End Sub

    <Fact>
    Public Sub LastPartsAreListedAndTheLastGoesBackToCartons()
        ' A package with quantity 00000 is added. In the run, OCZEROOK comes between the part
        ' scans and is among the inputs that leave every row at PickFlag 7.
        Part("9000000001XYZ", "000101", "000201", "00000", "?????")
        Assert.Equal(0, Run("RENREVAN.exe", "HT01", Scan("J012345"), Scan(Label), Scan(PLabel & "000102"), Scan(PLabel),
                            Scan("OCZEROOK"), Scan(PLabel), Scan("OCSHUTDOWN")))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKCJ WHERE PickFlag <> '7'"))
    End Sub

    <Fact>
    Public Sub PartScanIsMatchedCountedOrRefused()
        Carton.InProcess()
        Others(4)
        Using f As New CartonForm
            ' The carton scan fills the globals that the next screen reads. Only that global state
            ' carries over after the form is disposed.
            Input(f, Label)
        End Using
        Using f As New PackageDisplayForm
            ' The first scan of serial 000102 is DONE, and the same scan again gives WSCAN.
            Expect(f, PLabel & "000102", PackageDisplayForm.M6015_STATUS.DONE)
            Expect(f, PLabel & "000102", PackageDisplayForm.M6015_STATUS.WSCAN)
            Expect(f, "P9999999999ZZZ00001", PackageDisplayForm.M6015_STATUS.NOTEXIST)
            ' On this screen a short label and OCMENUBACK both give NOTCD.
            Expect(f, "P1234", PackageDisplayForm.M6015_STATUS.NOTCD)
            Expect(f, "OCMENUBACK", PackageDisplayForm.M6015_STATUS.NOTCD)
        End Using
        Assert.Equal({"5", "7", "5"}, {Flag("000001"), Flag("000002"), Flag("000003")})
        ' For Code, an argument of 1 gives 1 package and 10 pieces. An argument of 0 gives 3
        ' packages and 30 pieces, at 10 per package.
        Assert.Equal({1, 3, 10, 30}, {gstrctPPDisp.fGetPkg(Code, 1), gstrctPPDisp.fGetPkg(Code, 0),
                                      gstrctPPDisp.fGetQty(Code, 1), gstrctPPDisp.fGetQty(Code, 0)})
        ' Part's default location "A1030" comes back as "A1" and "030".
        Assert.Equal({"A1", "030", "AB", "C"}, {gstrctPPDispPart.strLocation1, gstrctPPDispPart.strLocation2,
                                                gstrctPPDispPart.strCL, gstrctPPDispPart.strZ})
    End Sub

    <Fact>
    Public Sub ListTakesZeroAndRefusesARepeat()
        Carton.InProcess()
        Part("9000000001XYZ", "000101", "000201", "00000", "?????")
        Using f As New CartonForm
            Input(f, Label)
        End Using
        Using f As New frm6020
            ' Serial 000101 is the Code package with plan 000001. OCZEROOK then takes the
            ' zero-quantity package, plan 000101. Both end at 7 and the others stay at 5.
            Expect(f, PLabel & "000101", frm6020.M6020_STATUS.DONE)
            Expect(f, PLabel & "000101", frm6020.M6020_STATUS.WSCAN)
            Expect(f, "OCZEROOK", frm6020.M6020_STATUS.DONE)
        End Using
        Assert.Equal({"7", "5", "5", "7"}, {Flag("000001"), Flag("000002"), Flag("000003"), Flag("000101")})
    End Sub

End Class

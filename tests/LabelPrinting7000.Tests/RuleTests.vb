''' <summary>The rules and refusals the jobs rest on, screen by screen, in-process.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Every rule test runs the screens in this process as HT14 and worker 012345, on freshly reset
    ''' data.
    ''' </summary>
    Public Sub New()
        Carton.Reset()
        InProcess()
    End Sub

    <Fact>
    Public Sub BadgeMustBeJAndSixCharactersOfAKnownWorker()
        ' The scans share one screen and each must still return 0. A K prefix gives NOTJ, five
        ' digits give NOT7, an unknown worker gives NOTEXIST, and OCMENUBACK gives MENUBACK.
        Using f As New UserLoginForm
            Expect(f, "K012345", UserLoginForm.M7005_STATUS.NOTJ)
            Expect(f, "J01234", UserLoginForm.M7005_STATUS.NOT7)
            Expect(f, "J999999", UserLoginForm.M7005_STATUS.NOTEXIST)
            Expect(f, "OCMENUBACK", UserLoginForm.M7005_STATUS.MENUBACK)
        End Using
    End Sub

    <Fact>
    Public Sub PrinterScanMustBeOpAndTwelveDigits()
        Using f As New StatusForm
            ' Twelve digits are not enough on their own: 999999999999 is refused as NOTCD. Eleven
            ' digits and a badge scan are refused the same way.
            Expect(f, "OP999999999999", StatusForm.M7013_STATUS.NOTCD)
            Expect(f, "OP19216800101", StatusForm.M7013_STATUS.NOTCD)
            Expect(f, "J012345", StatusForm.M7013_STATUS.NOTCD)
            Expect(f, "OCMENUBACK", StatusForm.M7013_STATUS.MENUBACK)
        End Using
    End Sub

    <Fact>
    Public Sub CartonScanNeedsAnUnstartedCarton()
        Using f As New PackingScreenForm
            ' The code with its last character dropped gives NOTI, and an unknown carton gives
            ' NOTEXIST. The same carton scanned a second time also gives NOTEXIST, because it is
            ' no longer unstarted.
            Expect(f, "I" & Left(Code, 24), PackingScreenForm.M7014_STATUS.NOTI)
            Expect(f, "IMSC0001PNTTRM001010100009", PackingScreenForm.M7014_STATUS.NOTEXIST)
            Expect(f, "I" & Code, PackingScreenForm.M7014_STATUS.DONE)
            Expect(f, "I" & Code, PackingScreenForm.M7014_STATUS.NOTEXIST)
        End Using
    End Sub

    <Fact>
    Public Sub PartWithoutFreeStockStopsTheCarton()
        ' S00002 at status 7 is not free stock. The start cannot reserve it, so fProcInput returns
        ' -1 instead of 0.
        Exec("UPDATE STOCK SET ZaikoStatus = '7' WHERE SerialNo = 'S00002'")
        Using f As New PackingScreenForm
            Assert.Equal(-1, CInt(Invoke(f, "fProcInput", "I" & Code)))
        End Using
    End Sub

    <Fact>
    Public Sub PartLabelMustMatchItemQuantityAndSerial()
        ' A second row of the same part, with lot S00003, follows the first. Part2 gives NONG,
        ' quantity 00009 gives QTYNG, and 24 characters give NOTCD. Once S00001 is packed, a
        ' search from index 0 shows the S00003 row, and the same label again gives DSCAN.
        Plan("912345678901A", "T00003", "00010", "S00003", "A0103")
        StartCarton()
        Using f As New PackCartonScanForm
            Expect(f, Part2, PackCartonScanForm.M7025_STATUS.NONG)
            Expect(f, "P912345678901A00009S00001", PackCartonScanForm.M7025_STATUS.QTYNG)
            Expect(f, Left(Part1, 24), PackCartonScanForm.M7025_STATUS.NOTCD)
            Expect(f, Part1, PackCartonScanForm.M7025_STATUS.DONE)
        End Using
        gstrctCALNOREX.intIndex = 0 : fSrchPackCP4Ohmono(2)
        Assert.Equal("S00003", gstrctPPDispPart.strSerial)
        Using f As New PackCartonScanForm
            Expect(f, Part1, PackCartonScanForm.M7025_STATUS.DSCAN)
        End Using
    End Sub

    ''' <summary>A location label of the shown shelf and OCNEXTLCTN lead to the stock search (10), OCNOTPACK to the not-pack check (12).</summary>
    <Fact>
    Public Sub LocationAndOperatorCodesChooseTheNextScreen()
        StartCarton()
        Using f As New PackCartonScanForm
            ' A0102 is not the shown shelf A0101, so that location label gives NOTT.
            Expect(f, "T000A0102", PackCartonScanForm.M7025_STATUS.NOTT)
            Expect(f, "T000A0101", PackCartonScanForm.M7025_STATUS.SEARCH)
            Expect(f, "OCNEXTLCTN", PackCartonScanForm.M7025_STATUS.SEARCH)
            Expect(f, "OCNOTPACK", PackCartonScanForm.M7025_STATUS.NOTPACK)
            Expect(f, "OCALLCAN", PackCartonScanForm.M7025_STATUS.ALLCANCEL)
            Expect(f, "OCZEROOK", PackCartonScanForm.M7025_STATUS.ZEROOK)
        End Using
    End Sub

    <Fact>
    Public Sub MaterialInfoCodeIsTakenWithoutADbError()
        StartCarton()
        Using f As New PackCartonScanForm
            Expect(f, "OCMTLINFO", PackCartonScanForm.M7025_STATUS.INIT)
        End Using
    End Sub

    <Fact>
    Public Sub PackingTagMustBeThePartAndNotOverTheQuantity()
        StartCarton()
        Using f As New PackingScanForm
            Expect(f, "A123459876543210", PackingScanForm.M7027_STATUS.NOTCD)
            ' Ten tags counted equals the first part's quantity 00010, so one more tag of that
            ' part is an over-scan.
            gstrctOMData.intNumOfTagScanned = 10
            Expect(f, "A123459123456789", PackingScanForm.M7027_STATUS.GHOVRSCAN)
        End Using
    End Sub

    <Fact>
    Public Sub CheckFormClosedWithoutAChoiceOpensAgain()
        ' Status 12 is set first. Closing CheckForm without a choice must leave it at 12, so the
        ' screen opens again.
        gintStatus = 12
        Using f As New CheckForm
            f.Show() : f.Close()
        End Using
        Assert.Equal(12, gintStatus)
    End Sub

    <Fact>
    Public Sub MissingTitleEndsTheProgram()
        ' With HTTITLE empty, the program ends after F1 and leaves HT14's ExeName empty.
        Clear("HTTITLE")
        Assert.Equal(0, Run("LabelPrinting7000.exe", "HT14", "{F1}"))
        Assert.Equal("", Value("SELECT ExeName FROM HTCTRL WHERE HTNumber = @p0", "HT14"))
    End Sub

End Class

''' <summary>The checks and branches the jobs of program 2000 rest on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' xUnit makes a new instance for each fact, so every test starts from Pack.Reset's rows:
    ''' worker 123456 TARO, program 2000's title, section C0001/A/S01 and the two parts in PARTM.
    ''' </summary>
    Public Sub New()
        Pack.Reset()
    End Sub

    <Fact>
    Public Sub CountryOf000BecomesDefaultAndWrongBadgeIsRefused()
        ' HT02 starts with country '000'; the expected '001' means its Country was rewritten, and
        ' no employee code was stored because neither badge is taken.
        Exec("INSERT INTO HTCTRL (HTNumber, Country) VALUES ('HT02', '000')")
        ' J12345 has only six characters and J999999 is not in PICSUSER, so both scans are refused
        ' before F2 ends the run with exit code 0.
        Assert.Equal(0, Run("ELVINEX.exe", "HT02", Scan("J12345"), "{F1}", Scan("J999999"), "{F1}", "{F2}"))
        Assert.Equal("001", Value("SELECT CONCAT(Country, EmplCode) FROM HTCTRL WHERE HTNumber = 'HT02'"))
    End Sub

    <Fact>
    Public Sub BadgeAndSectionScansAreChecked()
        InProcess()
        ' InProcess only sets globals, so the terminal's HTCTRL row is inserted here with just its
        ' number.
        Exec("INSERT INTO HTCTRL (HTNumber) VALUES ('HT01')")
        Using f As New frm2005
            ' The badge checks run in this order: seven characters (J12345 has six), a leading J
            ' (K123456), then a PICSUSER row (J999999 has none); Badge J123456 matches worker
            ' 123456.
            Expect(f, "J12345", frm2005.M2005_STATUS.NOT7)
            Expect(f, "K123456", frm2005.M2005_STATUS.NOTJ)
            Expect(f, "J999999", frm2005.M2005_STATUS.NOTEXIST)
            Expect(f, "OCMENUBACK", frm2005.M2005_STATUS.MENUBACK)
            Expect(f, Badge, frm2005.M2005_STATUS.DONE)
        End Using
        Using f As New frm2010
            ' A section scan must start with G and name a SECTION row; GC0001AS02 asks for section
            ' S02, which Reset never inserts.
            Expect(f, "HC0001AS01", frm2010.M2010_STATUS.NOTG)
            Expect(f, "GC0001AS02", frm2010.M2010_STATUS.NOTEXIST)
            Expect(f, "OCMENUBACK", frm2010.M2010_STATUS.MENUBACK)
            Expect(f, Sect, frm2010.M2010_STATUS.DONE)
        End Using
        ' A DONE section scan copies the SECTION row's center, branch and name into
        ' gstrctCALNOREX.
        Assert.Equal({"C0001", "B01", "SECTION ONE"}, {gstrctCALNOREX.strCenterCode, gstrctCALNOREX.strBhk, gstrctCALNOREX.strSectionName})
        Using f As New frm2015
            Expect(f, "OCMENUBACK", frm2015.M2015_STATUS.MENUBACK)
            Expect(f, "P1", frm2015.M2015_STATUS.NOTCD)
        End Using
    End Sub

    <Fact>
    Public Sub PartLabelIsCheckedAndControlCodesRoute()
        Parts() : InProcess()
        Using f As New frm2020
            Press(f, Keys.Return)
        End Using
        Using f As New frm2025
            ' A label is item id, 13-character part, 5-digit quantity and serial: the other part,
            ' quantity 00011, no quantity or serial, and serial S00009 each fail one check.
            Expect(f, "P9000000002AB100010S00001", frm2025.M2025_STATUS.NONG)
            Expect(f, "P9000000001AB100011S00001", frm2025.M2025_STATUS.QTYNG)
            Expect(f, "P9000000001AB1", frm2025.M2025_STATUS.NOTCD)
            Expect(f, "P9000000001AB100010S00009", frm2025.M2025_STATUS.SRLNG)
            Expect(f, "OCNEXTLCTN", frm2025.M2025_STATUS.SEARCH)
            Expect(f, "OCNOTPACK", frm2025.M2025_STATUS.NOTPACK)
            Expect(f, "OCALLCAN", frm2025.M2025_STATUS.ALLCANCEL)
            Expect(f, "OCZEROOK", frm2025.M2025_STATUS.ZEROOK)
        End Using
        ' Both rows still hold PickFlag 1, the value Part inserted.
        Assert.Equal("11", Value("SELECT GROUP_CONCAT(PickFlag SEPARATOR '') FROM PACKCP"))
    End Sub

    <Fact>
    Public Sub MaterialInfoCodeIsTakenWithoutADbError()
        InProcess()
        Using f As New frm2025
            Expect(f, "OCMTLINFO", frm2025.M2025_STATUS.INIT)
        End Using
    End Sub

    <Fact>
    Public Sub FunctionKeysSortThePartsAgain()
        ' The pair argument sets PairLctn apart from the stock location: part 1 is at B0101 with
        ' pair A0201, part 2 at A0102 with pair B0202.
        Part("9000000001AB1", "B0101", "S00001", pair:="A0201")
        Part("9000000002AB1", "A0102", "S00002", pair:="B0202")
        InProcess()
        Using f As New frm2025
            Press(f, Keys.F1)
            Assert.Equal("9000000002AB1", gstrctPPDispPart.strItemInCode)
            Press(f, Keys.F3)
            Assert.Equal("9000000001AB1", gstrctPPDispPart.strItemInCode)
        End Using
        ' After F3, SortLctn1 holds each row's pair location and SortLctn2 its stock location.
        Assert.Equal("A0201B0101,B0202A0102", Value("SELECT GROUP_CONCAT(SortLctn1, SortLctn2 ORDER BY SortLctn1) FROM PACKCP"))
    End Sub

    <Fact>
    Public Sub PrinterCodeMustBeTwelveDigits()
        InProcess()
        Using f As New PackLabelScanForm
            ' Ten digits, a letter among the digits or a prefix other than OP give NOTCD, and so
            ' does 999999999999 on this screen.
            Expect(f, "OP999999999999", PackLabelScanForm.M2060_STATUS.NOTCD)
            Expect(f, "OP1921680010", PackLabelScanForm.M2060_STATUS.NOTCD)
        End Using
        Using f As New ScanInputForm
            Expect(f, "OP19216800101A", ScanInputForm.M2E85_STATUS.NOTCD)
            Expect(f, "XP192168001010", ScanInputForm.M2E85_STATUS.NOTCD)
        End Using
    End Sub

    <Fact>
    Public Sub TagScreenClosedWithoutAChoiceOpensAgain()
        ' Closing frm2055 without a choice must leave gintStatus at the value it had, here 9.
        gintStatus = 9
        Using f As New frm2055
            f.Show() : f.Close()
        End Using
        Assert.Equal(9, gintStatus)
    End Sub

End Class

Imports System.IO

''' <summary>One test per job of program 2000: from its start where the job can end there, else through the screen's own code.</summary>
Public Class JobTests

    Public Sub New()
        Pack.Reset()
    End Sub

    <Fact>
    Public Sub Job1StartAddsTheTerminalRow()
        Assert.Equal(0, Run("ELVINEX.exe", "HT03", "{F2}"))
        Assert.Equal("0012000", Value("SELECT CONCAT(Country, ExeName) FROM HTCTRL WHERE HTNumber = 'HT03'"))
    End Sub

    <Fact>
    Public Sub Job2BadgeLogsIn()
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), "{F2}"))
        Assert.Equal("123456", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = 'HT01'"))
    End Sub

    <Fact>
    Public Sub Job3SectionIsChosen()
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{F2}"))
        Assert.Equal("AS01", Value("SELECT CONCAT(SectionID, Section) FROM HTCTRL WHERE HTNumber = 'HT01'"))
    End Sub

    <Fact>
    Public Sub Job4PackInstructionIsBuilt()
        Plan() : InProcess()
        Exec("INSERT INTO HTCTRL (HTNumber) VALUES ('HT01')")
        Using f As New frm2015
            Assert.Equal(6, Press(f, Keys.Return))
        End Using
        Assert.Equal("A0101S00001,A0102S00002", Value("SELECT GROUP_CONCAT(StockLctn, PlanSerial ORDER BY StockLctn) FROM PACKCP WHERE ItemGr = @p0", Group))
        Assert.Equal(Group, Value("SELECT SearchKey FROM HTCTRL"))
    End Sub

    <Fact>
    Public Sub Job5CartonShowsItsFirstPart()
        Parts() : InProcess()
        Using f As New frm2020
            Assert.Equal(7, Press(f, Keys.Return))
        End Using
        Assert.Equal({"9000000001AB1", "A0", "101", "S00001"}, {gstrctPPDispPart.strItemInCode, gstrctPPDispPart.strLocation1,
                                                             gstrctPPDispPart.strLocation2, gstrctPPDispPart.strSerial})
    End Sub

    <Fact>
    Public Sub Job6PartsArePickedThenPrinted()
        Parts() : InProcess()
        Using f As New frm2020
            Press(f, Keys.Return)
        End Using
        Using f As New frm2025
            Expect(f, "P9000000001AB100010S00001", frm2025.M2025_STATUS.DONE)
            Assert.Equal("9000000002AB1", gstrctPPDispPart.strItemInCode)
            Expect(f, "P9000000002AB100010S00002", frm2025.M2025_STATUS.PRINT)
        End Using
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKCP"))
        Assert.Equal("S000017,S000027", Value("SELECT GROUP_CONCAT(PlanSerial, PickFlag ORDER BY PlanSerial) FROM PACKCJ"))
        Assert.Equal("77", Value("SELECT GROUP_CONCAT(ZaikoStatus SEPARATOR '') FROM STOCK"))
    End Sub

    <Fact>
    Public Sub Job7DeliveryScreenTakesOnlyTheShownDeliveryPart()
        Parts() : InProcess()
        Using f As New frm2020
            Press(f, Keys.Return)
        End Using
        Using f As New DeliveryScanForm
            Expect(f, "D9000000002AB100010S00001", DeliveryScanForm.M2027_STATUS.NONG)
            Expect(f, "P9000000001AB100010S00001", DeliveryScanForm.M2027_STATUS.NOTCD)
            Expect(f, "OCNEXTLCTN", DeliveryScanForm.M2027_STATUS.SEARCH)
            Expect(f, "OCALLCAN", DeliveryScanForm.M2027_STATUS.ALLCANCEL)
        End Using
    End Sub

    <Fact>
    Public Sub Job7DeliveryLabelPacksThePartThenLabelsArePrinted()
        Delivery()
        Dim dir As String = EmptyLabelDir()
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("D9000000001AB100010D00001"),
                            Scan("OP192168001010"), Scan("OCSHUTDOWN")))
        Assert.Equal({"109000000001AB100010S00001A0101"}, File.ReadAllLines(dir & "192168001010HT01.DAT").Select(Function(l) Left(l, 31)))
        Assert.Equal({"700010", "0", "7"}, {Value("SELECT CONCAT(PickFlag, PackQtyJ) FROM PACKCJ"), Value("SELECT COUNT(*) FROM PACKCP"),
                                        Value("SELECT GROUP_CONCAT(ZaikoStatus ORDER BY SerialNo DESC SEPARATOR '') FROM STOCK")})
        Assert.Equal("000011", Value("SELECT Qty FROM LOCATION WHERE Location = 'D0101'"))
    End Sub

    <Fact>
    Public Sub Job7HoldFreesTheDeliveryLotAndGoesToLabels()
        Delivery()
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", "{F2}", "{Return}", "{F2}"))
        Assert.Equal("P0?????", Value("SELECT CONCAT(ItemInID, PickFlag, StockLctn) FROM PACKCP"))
        Assert.Equal("33", Value("SELECT GROUP_CONCAT(ZaikoStatus SEPARATOR '') FROM STOCK"))
    End Sub

    <Fact>
    Public Sub Job8CartonDoneThenPackagesAreScannedAgain()
        Job6PartsArePickedThenPrinted()
        Using f As New CartonLabelForm2
            Assert.Equal(12, Press(f, Keys.Return))
        End Using
        Using f As New PackingForm
            Expect(f, "P9000000001AB100010S00001", PackingForm.M2045_STATUS.DONE)
            Expect(f, "P9000000002AB100010S00002", PackingForm.M2045_STATUS.PRINT)
        End Using
    End Sub

    <Fact>
    Public Sub Job9LabelsAreWrittenForThePrinter()
        Job6PartsArePickedThenPrinted()
        Dim dir As String = EmptyLabelDir()
        gstrctDelvLabelData.initialize() : gstrctDelvLabelData.strItemCode = "9000000001AB1" : gstrctDelvLabelData.strPQty = "00010"
        Using f As New PackLabelScanForm
            Expect(f, "OP192168001010", PackLabelScanForm.M2060_STATUS.DONE)
        End Using
        Assert.StartsWith("109000000001AB100010", File.ReadAllText(dir & "192168001010HT01.DAT"))
        Using f As New ScanInputForm
            Expect(f, "OP192168001011", ScanInputForm.M2E85_STATUS.DONE)
        End Using
        Assert.Equal({"B0MSC0001PNTTRMLOT010100001", "53MSC0001PNTTRMLOT010100001"},
                     File.ReadAllLines(dir & "192168001011HT01.DAT").Select(Function(l) Left(l, 27).Replace(" ", "")))
    End Sub

    <Fact>
    Public Sub Job10ConfirmAndNoticeScreens()
        Parts() : InProcess()
        Using f As New frm2020
            Press(f, Keys.Return)
        End Using
        Exec("INSERT INTO PACKAP (ItemGr, ItemCode, ItemInCode, PlanSerial) SELECT ItemGr, ItemCode, ItemInCode, PlanSerial FROM PACKCP")
        Using f As New StockSearchForm
            Assert.Equal(7, Press(f, Keys.F1))
            Assert.Equal(15, Press(f, Keys.Return))
        End Using
        Using f As New CartonLabelForm3
            Assert.Equal(7, Press(f, Keys.F1))
            Assert.Equal(19, Press(f, Keys.Return))
        End Using
        Assert.Equal("?????0,?????0", Value("SELECT GROUP_CONCAT(StockLctn, PickFlag) FROM PACKCP"))
        Assert.Equal("33", Value("SELECT GROUP_CONCAT(ZaikoStatus SEPARATOR '') FROM STOCK"))
        Using f As New ReturnConfirmForm
            Assert.Equal(4, Press(f, Keys.Return))
        End Using
        Using f As New UserInfoForm
            Assert.Equal(24, Press(f, Keys.F2))
        End Using
        Using f As New CartonLabelForm
            Assert.Equal(-1, Press(f, Keys.Return))
        End Using
    End Sub

End Class

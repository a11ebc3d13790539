Imports System.IO

''' <summary>One test per job of program 2000: from its start where the job can end there, else through the screen's own code.</summary>
Public Class JobTests

    Public Sub New()
        ' Each test starts from Pack.Reset's rows, so results of one test never reach another.
        Pack.Reset()
    End Sub

    <Fact>
    Public Sub StartAddsTheTerminalRow()
        Assert.Equal(0, Run("ELVINEX.exe", "HT03", "{F2}"))
        ' CONCAT gives Country "001" followed by ExeName "2000".
        Assert.Equal("0012000", Value("SELECT CONCAT(Country, ExeName) FROM HTCTRL WHERE HTNumber = 'HT03'"))
    End Sub

    <Fact>
    Public Sub BadgeLogsIn()
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), "{F2}"))
        Assert.Equal("123456", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = 'HT01'"))
    End Sub

    <Fact>
    Public Sub SectionIsChosen()
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{F2}"))
        Assert.Equal("AS01", Value("SELECT CONCAT(SectionID, Section) FROM HTCTRL WHERE HTNumber = 'HT01'"))
    End Sub

    <Fact>
    Public Sub PackInstructionIsBuilt()
        Plan() : InProcess()
        ' Screens driven without Run are created in Using blocks so each form is disposed after
        ' its keys. Press returns the number the screen ends with, and 6 is the one expected from
        ' frm2015's Enter.
        Using f As New frm2015
            Assert.Equal(6, Press(f, Keys.Return))
        End Using
        ' One PACKCP row per plan line, each StockLctn followed by its PlanSerial: A0101 with
        ' S00001 and A0102 with S00002. SearchKey is set to the same Group.
        Assert.Equal("A0101S00001,A0102S00002", Value("SELECT GROUP_CONCAT(StockLctn, PlanSerial ORDER BY StockLctn) FROM PACKCP WHERE ItemGr = @p0", Group))
        Assert.Equal(Group, Value("SELECT SearchKey FROM HTCTRL"))
    End Sub

    ''' <summary>A section left locked (SECTION.Access L): the pack instruction is built all the same and unlocks it at its end.</summary>
    <Fact>
    Public Sub LockedSectionIsPackedAndUnlocked()
        Plan()
        Exec("UPDATE SECTION SET Access = 'L'")
        ' The run goes through the pack screen and cancels with OCALLCAN; even so, the section
        ' that started as "L" must end as "F".
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("OCALLCAN"), "{Return}", Scan("OCSHUTDOWN")))
        Assert.Equal("F", Value("SELECT Access FROM SECTION"))
    End Sub

    <Fact>
    Public Sub CartonShowsItsFirstPart()
        Parts() : InProcess()
        Using f As New frm2020
            Assert.Equal(7, Press(f, Keys.Return))
        End Using
        ' The shown part is the first plan line: location A0101 is held split as "A0" and "101",
        ' with serial S00001.
        Assert.Equal({"9000000001AB1", "A0", "101", "S00001"}, {gstrctPPDispPart.strItemInCode, gstrctPPDispPart.strLocation1,
                                                             gstrctPPDispPart.strLocation2, gstrctPPDispPart.strSerial})
    End Sub

    <Fact>
    Public Sub PartsArePickedThenPrinted()
        Parts() : InProcess()
        Using f As New frm2020
            Press(f, Keys.Return)
        End Using
        Using f As New frm2025
            ' The label is "P", item 9000000001AB1, "00010" and serial S00001. The first part
            ' gives DONE and shows the second, whose label gives PRINT.
            Expect(f, "P9000000001AB100010S00001", frm2025.M2025_STATUS.DONE)
            Assert.Equal("9000000002AB1", gstrctPPDispPart.strItemInCode)
            Expect(f, "P9000000002AB100010S00002", frm2025.M2025_STATUS.PRINT)
        End Using
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKCP"))
        ' Each PlanSerial is followed by PickFlag "7". PACKCP is emptied, and both STOCK rows take
        ' status 7.
        Assert.Equal("S000017,S000027", Value("SELECT GROUP_CONCAT(PlanSerial, PickFlag ORDER BY PlanSerial) FROM PACKCJ"))
        Assert.Equal("77", Value("SELECT GROUP_CONCAT(ZaikoStatus SEPARATOR '') FROM STOCK"))
    End Sub

    <Fact>
    Public Sub DeliveryScreenTakesOnlyTheShownDeliveryPart()
        Parts() : InProcess()
        Using f As New frm2020
            Press(f, Keys.Return)
        End Using
        Using f As New DeliveryScanForm
            ' The delivery label names part 2 while part 1 is shown, so it gives NONG; a P label
            ' gives NOTCD. Every Expect acts on the same form.
            Expect(f, "D9000000002AB100010S00001", DeliveryScanForm.M2027_STATUS.NONG)
            Expect(f, "P9000000001AB100010S00001", DeliveryScanForm.M2027_STATUS.NOTCD)
            Expect(f, "OCNEXTLCTN", DeliveryScanForm.M2027_STATUS.SEARCH)
            Expect(f, "OCALLCAN", DeliveryScanForm.M2027_STATUS.ALLCANCEL)
        End Using
    End Sub

    <Fact>
    Public Sub DeliveryLabelPacksThePartThenLabelsArePrinted()
        Delivery()
        Dim dir As String = EmptyLabelDir()
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("D9000000001AB100010D00001"),
                            Scan("OP192168001010"), Scan("OCSHUTDOWN")))
        ' The first 31 characters are "10", item 9000000001AB1, "00010", S00001 and location
        ' A0101, so the label carries the plan serial and not the scanned D00001.
        Assert.Equal({"109000000001AB100010S00001A0101"}, File.ReadAllLines(dir & "192168001010HT01.DAT").Select(Function(l) Left(l, 31)))
        ' PickFlag "7" followed by PackQtyJ "00010", no PACKCP rows left, and the one STOCK row at
        ' status 7.
        Assert.Equal({"700010", "0", "7"}, {Value("SELECT CONCAT(PickFlag, PackQtyJ) FROM PACKCJ"), Value("SELECT COUNT(*) FROM PACKCP"),
                                        Value("SELECT GROUP_CONCAT(ZaikoStatus ORDER BY SerialNo DESC SEPARATOR '') FROM STOCK")})
        Assert.Equal("000011", Value("SELECT Qty FROM LOCATION WHERE Location = 'D0101'"))
    End Sub

    ''' <summary>A carton of a part moved by delivery (its D lot of 10) and a plain part: the pack instruction adds the D row and keeps both parts' lots.</summary>
    <Fact>
    Public Sub DeliveryPartBesideAPlainPartGetsItsDRow()
        Plan()
        ' Part 1 becomes a delivery part with a D0101 lot of 10 at stock status 3.
        Exec("UPDATE PARTM SET LabelKB = 'D' WHERE ItemCode = '9000000001AB1'")
        Exec("INSERT INTO STOCK (PicsType, Cstmid, CstmCode, CenterCode, Bhk, Location, SerialNo, Itemid, ItemCode, Qty, ZaikoStatus) " &
             "VALUES ('P1', 'C', 'CST01', 'C0001', 'B01', 'D0101', 'D00001', 'D', '9000000001AB1', '00010', '3')")
        InProcess()
        Using f As New frm2015
            Press(f, Keys.Return)
        End Using
        ' Ordered by ItemInID then ItemInCode: the added D row at D0101 comes first, then both P
        ' rows at A0101 and A0102, each with PackQtyP "00010".
        Assert.Equal("D0101D00010,A0101P00010,A0102P00010", Value("SELECT GROUP_CONCAT(StockLctn, ItemInID, PackQtyP ORDER BY ItemInID, ItemInCode) FROM PACKCP"))
    End Sub

    <Fact>
    Public Sub HoldFreesTheDeliveryLotAndGoesToLabels()
        Delivery()
        ' F2 on the delivery part, Enter and F2 put the hold in place.
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", "{F2}", "{Return}", "{F2}"))
        ' The part is left as ItemInID "P" with PickFlag "0" and StockLctn "?????", and both STOCK
        ' rows are back at status 3.
        Assert.Equal("P0?????", Value("SELECT CONCAT(ItemInID, PickFlag, StockLctn) FROM PACKCP"))
        Assert.Equal("33", Value("SELECT GROUP_CONCAT(ZaikoStatus SEPARATOR '') FROM STOCK"))
    End Sub

    <Fact>
    Public Sub CartonDoneThenPackagesAreScannedAgain()
        ' Runs the previous test's steps first, so the carton is already picked and printed.
        PartsArePickedThenPrinted()
        Using f As New CartonLabelForm2
            Assert.Equal(12, Press(f, Keys.Return))
        End Using
        Using f As New PackingForm
            Expect(f, "P9000000001AB100010S00001", PackingForm.M2045_STATUS.DONE)
            Expect(f, "P9000000002AB100010S00002", PackingForm.M2045_STATUS.PRINT)
        End Using
    End Sub

    <Fact>
    Public Sub LabelsAreWrittenForThePrinter()
        PartsArePickedThenPrinted()
        Dim dir As String = EmptyLabelDir()
        ' initialize runs before the two fields are set, so the label screen reads only this item
        ' and quantity.
        gstrctDelvLabelData.initialize() : gstrctDelvLabelData.strItemCode = "9000000001AB1" : gstrctDelvLabelData.strPQty = "00010"
        Using f As New PackLabelScanForm
            Expect(f, "OP192168001010", PackLabelScanForm.M2060_STATUS.DONE)
        End Using
        Assert.StartsWith("109000000001AB100010", File.ReadAllText(dir & "192168001010HT01.DAT"))
        Using f As New ScanInputForm
            Expect(f, "OP192168001011", ScanInputForm.M2E85_STATUS.DONE)
        End Using
        ' The first 27 characters of each line are compared with spaces removed, so padding inside
        ' the fields doesn't matter.
        Assert.Equal({"B0MSC0001PNTTRMLOT010100001", "53MSC0001PNTTRMLOT010100001"},
                     File.ReadAllLines(dir & "192168001011HT01.DAT").Select(Function(l) Left(l, 27).Replace(" ", "")))
    End Sub

    <Fact>
    Public Sub ConfirmAndNoticeScreens()
        InProcess()
        Using f As New StockSearchForm
            ' Each screen is given one key and must end with the number shown: 7, 7 and 24.
            Assert.Equal(7, Press(f, Keys.F1))
        End Using
        Using f As New CartonLabelForm3
            Assert.Equal(7, Press(f, Keys.F1))
        End Using
        Using f As New UserInfoForm
            Assert.Equal(24, Press(f, Keys.F2))
        End Using
    End Sub

    ''' <summary>The carton's last part opens frm2050 (a short printer code refused), its label file, frm2055 (a wrong tag refused), then the next pack (frm2015).</summary>
    <Fact>
    Public Sub CartonLabelIsPrintedAndItsTagChecked()
        Plan()
        Dim dir As String = EmptyLabelDir()
        ' The printer code "OP1921680010" has only ten digits and is refused before F1. The tag
        ' Left(Carton, 24) & "2" differs from the carton in its last character and is refused
        ' before F1, then the right tag ends the check.
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("P9000000001AB100010S00001"),
                            Scan("P9000000002AB100010S00002"), Scan("OP1921680010"), "{F1}", Scan("OP192168001010"), Scan("C" & Left(Carton, 24) & "2"), "{F1}",
                            Scan("C" & Carton), Scan("OCSHUTDOWN")))
        ' Each label line starts with a two-character code followed by the 25-character Carton.
        Assert.Equal({"B0" & Carton, "53" & Carton}, File.ReadAllLines(dir & "192168001010HT01.DAT").Select(Function(l) Left(l, 27)))
        Assert.Equal("", Value("SELECT SearchKey FROM HTCTRL"))
    End Sub

    ''' <summary>OCALLCAN opens frm2E55; Enter deletes the group's rows and the next pack starts.</summary>
    <Fact>
    Public Sub CancelAllDeletesTheGroup()
        Plan()
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("P9000000001AB100010S00001"),
                            Scan("OCALLCAN"), "{Return}", Scan("OCSHUTDOWN")))
        ' Enter on the cancel screen must delete every PACKCP and PACKCJ row.
        Assert.Equal("0,0", Value("SELECT CONCAT((SELECT COUNT(*) FROM PACKCP), ',', (SELECT COUNT(*) FROM PACKCJ))"))
    End Sub

    ''' <summary>OCZEROOK opens frm2E65; Enter writes an empty row and frees the stock, the next part follows, then frm2050 (F2 ends).</summary>
    <Fact>
    Public Sub ZeroPickFreesTheStock()
        Plan()
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("OCZEROOK"), "{Return}",
                            Scan("P9000000002AB100010S00002"), "{F2}"))
        ' The zero pick writes a row with StockLctn "?????" and PackQtyJ "00000", then the second
        ' part is picked as A0102 with "00010". S00001's stock goes back to status 3.
        Assert.Equal("?????00000,A010200010", Value("SELECT GROUP_CONCAT(StockLctn, PackQtyJ ORDER BY StockLctn) FROM PACKCJ"))
        Assert.Equal("3", Value("SELECT ZaikoStatus FROM STOCK WHERE SerialNo = 'S00001'"))
    End Sub

    ''' <summary>A carton of seven after a refused label: CartonLabelForm2 opens frm2040 until fewer than six are left, then PackingForm.</summary>
    <Fact>
    Public Sub SixOrMorePackagesAreScannedAgainOnFrm2040()
        Plan("9000000001,9000000002,9000000003,9000000004,9000000005,9000000006,9000000007")
        ' Part i's label is "P900000000" & i & "AB100010S0000" & i, for example
        ' P9000000003AB100010S00003 for i = 3. The query runs again each time it is concatenated,
        ' giving the same seven labels both times.
        Dim labels = Enumerable.Range(1, 7).Select(Function(i) Scan("P900000000" & i & "AB100010S0000" & i))
        ' The first scan has "00011" where the labels have "00010", so it is refused and F1
        ' follows. Then all seven are scanned, Enter pressed, and all seven scanned again.
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", {Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("P9000000001AB100011S00001"), "{F1}"}.
                            Concat(labels).Concat({"{Return}"}).Concat(labels).Concat({"{F2}"}).ToArray()))
        Assert.Equal("7777777", Value("SELECT GROUP_CONCAT(PickFlag SEPARATOR '') FROM PACKCJ"))
    End Sub

    ''' <summary>OCNOTPACK, then CartonLabelForm3's Enter opens frm2E80, which writes the not-packed label.</summary>
    <Fact>
    Public Sub NotPackedLabelIsPrinted()
        Plan()
        Dim dir As String = EmptyLabelDir()
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("OCNOTPACK"), "{Return}",
                            Scan("OP192168001012"), "{F2}"))
        ' A single "B1" line for the carton.
        Assert.Equal({"B1" & Carton}, File.ReadAllLines(dir & "192168001012HT01.DAT").Select(Function(l) Left(l, 27)))
        ' Both PACKCP rows stay unpicked: StockLctn "?????" and PickFlag "0".
        Assert.Equal("?????0,?????0", Value("SELECT GROUP_CONCAT(StockLctn, PickFlag) FROM PACKCP"))
    End Sub

    ''' <summary>OCNEXTLCTN with no other lot opens frm2E75; its Enter leaves the part at ????? and shows the next one.</summary>
    <Fact>
    Public Sub NextLocationWithNoOtherLot()
        Plan()
        ' Adds a PACKAP row of the same group and carton for part 1 with PlanSerial S00001.
        Exec("INSERT INTO PACKAP (ItemGr, ItemCode, ItemInCode, PlanSerial) VALUES (@p0, @p1, '9000000001AB1', 'S00001')", Group, Carton)
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("OCNEXTLCTN"), "{Return}", "{Return}",
                            Scan("P9000000002AB100010S00002"), Scan("OCZEROOK"), "{Return}", "{F2}"))
        ' Part 1 ends at "?????" with "00000", the same result as the zero pick above.
        Assert.Equal("?????00000,A010200010", Value("SELECT GROUP_CONCAT(StockLctn, PackQtyJ ORDER BY StockLctn) FROM PACKCJ"))
    End Sub

    ''' <summary>A group of two cartons: the next carton first shows its label screen (CartonLabelForm, Enter); once both are packed frm2050 writes the labels of both, frm2055 takes both tags.</summary>
    <Fact>
    Public Sub BothCartonsOfTheGroupArePrintedAndChecked()
        Plan(cartons:=2)
        Dim dir As String = EmptyLabelDir()
        ' The second carton's parts have serials S00011 and S00012. Its tag is Left(Carton, 24) &
        ' "2", and it is scanned after the first carton's tag.
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("P9000000001AB100010S00001"),
                            Scan("P9000000002AB100010S00002"), "{Return}", Scan("P9000000001AB100010S00011"), Scan("P9000000002AB100010S00012"),
                            Scan("OP192168001010"), Scan("C" & Carton), Scan("C" & Left(Carton, 24) & "2"), Scan("OCSHUTDOWN")))
        ' Four lines in carton order, a "B0" then a "53" line for each carton.
        Assert.Equal({"B0" & Carton, "53" & Carton, "B0" & Left(Carton, 24) & "2", "53" & Left(Carton, 24) & "2"},
                     File.ReadAllLines(dir & "192168001010HT01.DAT").Select(Function(l) Left(l, 27)))
        Assert.Equal("", Value("SELECT SearchKey FROM HTCTRL"))
    End Sub

    ''' <summary>A plan whose carton is already in PACKCP: ReturnConfirmForm, then the pack screen again.</summary>
    <Fact>
    Public Sub PackedPlanShowsTheReturnScreen()
        Plan()
        Exec("INSERT INTO PACKCP (ItemGr, ItemCode) VALUES (@p0, @p1)", Group, Carton)
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("OCSHUTDOWN")))
        ' The one PACKCP row put in beforehand is still the only one after the run.
        Assert.Equal("1", Value("SELECT COUNT(*) FROM PACKCP"))
    End Sub

    ''' <summary>A terminal stopped at the print of a packed carton resumes there (route 13): frm2050 prints its label.</summary>
    <Fact>
    Public Sub ResumeOfAPackedCartonGoesToItsPrint()
        Plan()
        Dim dir As String = EmptyLabelDir()
        ' This run's result is not checked; it only stops the terminal with F2 at the print of the
        ' packed carton.
        Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("P9000000001AB100010S00001"), Scan("P9000000002AB100010S00002"), "{F2}")
        ' The second run starts with no badge or section scan, and the first input is taken as the
        ' printer scan.
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan("OP192168001010"), Scan("C" & Carton), Scan("OCSHUTDOWN")))
        Assert.True(File.Exists(dir & "192168001010HT01.DAT"))
    End Sub

End Class

Imports System.IO

''' <summary>Program 7000, one test per job: from its start as a worker runs it, or the screen's own code in-process.</summary>
Public Class JobTests

    Private Const Exe As String = "LabelPrinting7000.exe"

    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so this runs before every test. Each test
    ''' therefore starts from Carton.Reset's seeded rows, with HT14 as the only HTCTRL row, and
    ''' without the FTP and DATA folders.
    ''' </summary>
    Public Sub New()
        Carton.Reset()
    End Sub

    <Fact>
    Public Sub NewTerminalStartsWithCountry001()
        ' HT15 has no HTCTRL row after Reset. Starting the program on it with only F2 must create
        ' that row with Country 001 and ExeName 7000.
        Assert.Equal(0, Run(Exe, "HT15", "{F2}"))
        Assert.Equal("001", Value("SELECT Country FROM HTCTRL WHERE HTNumber = 'HT15'"))
        Assert.Equal("7000", Value("SELECT ExeName FROM HTCTRL WHERE HTNumber = 'HT15'"))
    End Sub

    <Fact>
    Public Sub BadgeLogsIn()
        ' The badge J012345 signs the worker in, and two OCMENUBACK scans leave. HT14's EmplCode
        ' must then hold the badge's six characters after the J.
        Assert.Equal(0, Run(Exe, "HT14", Scan("J012345"), Scan("OCMENUBACK"), Scan("OCMENUBACK")))
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = 'HT14'"))
    End Sub

    <Fact>
    Public Sub PrinterPcIsTakenFromTheOpScan()
        ' The in-process half checks that StatusForm keeps the 12 digits after OP in
        ' gstrctCALNOREX.strIPAddress. The same scan then goes through the real program, and
        ' OCSHUTDOWN must leave HT14's ExeName empty.
        InProcess()
        Using f As New StatusForm
            Expect(f, "OP192168001010", StatusForm.M7013_STATUS.DONE)
        End Using
        Assert.Equal("192168001010", gstrctCALNOREX.strIPAddress)
        Assert.Equal(0, Run(Exe, "HT14", Scan("J012345"), Scan("OP192168001010"), Scan("OCSHUTDOWN")))
        Assert.Equal("", Value("SELECT ExeName FROM HTCTRL WHERE HTNumber = 'HT14'"))
    End Sub

    <Fact>
    Public Sub CartonReservesStockAndSetsThePlan()
        InProcess()
        StartCarton()
        ' StartCarton reserves both lots. Each PACKCP row goes to PickFlag 1, with its stock row's
        ' location as StockLctn and its serial as PlanSerial. Both stock rows move from status 3
        ' to 5.
        Assert.Equal({"1", "A0101", "S00001"}, {Row("PickFlag", "912345678901A"), Row("StockLctn", "912345678901A"), Row("PlanSerial", "912345678901A")})
        Assert.Equal({"1", "A0102", "S00002"}, {Row("PickFlag", "987654321002B"), Row("StockLctn", "987654321002B"), Row("PlanSerial", "987654321002B")})
        Assert.Equal({"5", "5"}, {Stock("S00001"), Stock("S00002")})
        ' No WHERE is needed, because Reset leaves HT14 as the only HTCTRL row. SearchKey holds
        ' the carton code while the carton is open.
        Assert.Equal(Code, Value("SELECT SearchKey FROM HTCTRL"))
    End Sub

    <Fact>
    Public Sub PartsListLeadsToTheFirstPart()
        InProcess()
        StartCarton()
        ' The screen is made by name through Screen7000. Enter on it must set gintStatus 6 and
        ' load gstrctPPDispPart with the first part and its reserved shelf A0101.
        Using f = Screen7000("PackageDisplayForm")
            Press(f, Keys.Return)
        End Using
        Assert.Equal(6, gintStatus)
        Assert.Equal({"912345678901A", "A0101"}, {gstrctPPDispPart.strItemInCode, gstrctPPDispPart.strLocation})
    End Sub

    <Fact>
    Public Sub PartLabelIsCheckedIntoTheCarton()
        InProcess()
        StartCarton()
        Using f As New PackCartonScanForm
            ' Part1 carries the first part's number, its planned quantity 00010 and its reserved
            ' serial S00001, so the scan is taken. The row then becomes PickFlag 3 with SerialNo,
            ' PackQtyJ and the worker's UserNo written.
            Expect(f, Part1, PackCartonScanForm.M7025_STATUS.DONE)
        End Using
        Assert.Equal({"3", "S00001", "00010", "012345"}, {Row("PickFlag", "912345678901A"), Row("SerialNo", "912345678901A"),
                     Row("PackQtyJ", "912345678901A"), Row("UserNo", "912345678901A")})
    End Sub

    <Fact>
    Public Sub PackingTagsAreLoggedThenTheNextPartComes()
        InProcess()
        StartCarton()
        Using f As New PackCartonScanForm
            Expect(f, Part1, PackCartonScanForm.M7025_STATUS.DONE)
        End Using
        Using f As New PackingScanForm
            ' The scanned tag's digits 123459123456789 must appear at the end of the one line in
            ' DATA/HT14SCAN.LOG. Activate hooks the screen to the scanner before Enter. Enter then
            ' brings up the second part under gintStatus 6.
            Expect(f, "A123459123456789", PackingScanForm.M7027_STATUS.DONE)
            Activate(f)
            Press(f, Keys.Return)
        End Using
        Assert.Equal(6, gintStatus)
        Assert.Equal("987654321002B", gstrctPPDispPart.strItemInCode)
        Assert.EndsWith("123459123456789", File.ReadAllLines(Path.Combine(Dir, "DATA", "HT14SCAN.LOG")).Single())
    End Sub

    ''' <summary>A carton from its label to its end as a worker does it: the carton's label request is written for the printer PC.</summary>
    <Fact>
    Public Sub PackedCartonPrintsItsLabel()
        ' A whole carton runs in one process. For each part it scans the part label, then the tag,
        ' then presses Enter. The file for the printer PC is named from the OP digits plus HT14,
        ' and holds one line: C0, the carton code, padding, then PACKCP. RTrim drops the trailing
        ' spaces. SearchKey emptied shows the carton was released.
        Assert.Equal(0, Run(Exe, "HT14", Scan("J012345"), Scan("OP192168001010"), Scan("I" & Code), "{Return}", Scan(Part1),
                            Scan("A123459123456789"), "{Return}", Scan(Part2), Scan("A123459876543210"), "{Return}", Scan("OCSHUTDOWN")))
        Assert.Equal({"C0MSC0001PNTTRM001010100001     PACKCP"},
                     File.ReadAllLines(Path.Combine(Dir, "FTP", "192168001010HT14.DAT")).Select(Function(l) RTrim(l)))
        Assert.Equal("", Value("SELECT SearchKey FROM HTCTRL"))
        ' A label that cannot be written (its file's name is taken by a folder): the screen stays, and F2 leaves the carton's key held.
        Reset()
        ' A folder with the label file's name makes the write fail, so the screen stays. The extra
        ' Enter lands on it again, and F2 leaves. Run's result is not asserted, and SearchKey
        ' still holding Code shows the carton stays held.
        Directory.CreateDirectory(Path.Combine(Dir, "FTP", "192168001010HT14.DAT"))
        Run(Exe, "HT14", Scan("J012345"), Scan("OP192168001010"), Scan("I" & Code), "{Return}", Scan(Part1),
            Scan("A123459123456789"), "{Return}", Scan(Part2), Scan("A123459876543210"), "{Return}", "{Return}", "{F2}")
        Assert.Equal(Code, Value("SELECT SearchKey FROM HTCTRL"))
    End Sub

    <Fact>
    Public Sub CancelDropsTheCarton()
        ' OCALLCAN right after the carton starts must leave PACKCP with no rows at all.
        Assert.Equal(0, Run(Exe, "HT14", Scan("J012345"), Scan("OP192168001010"), Scan("I" & Code), "{Return}",
                            Scan("OCALLCAN"), "{Return}", Scan("OCSHUTDOWN")))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKCP"))
        Reset()
        InProcess()
        StartCarton()
        ' The trigger makes every PACKCP delete raise an error, so fPicsAllCancel must return -1.
        ' The Finally drops it even when the assert fails, so later tests on the same database can
        ' still delete.
        Exec("CREATE TRIGGER KeepCP BEFORE DELETE ON PACKCP FOR EACH ROW SIGNAL SQLSTATE '45000'")
        Try
            Using f As New CancelPackForm
                Assert.Equal(-1, CInt(Invoke(f, "fPicsAllCancel")))
            End Using
        Finally
            Exec("DROP TRIGGER KeepCP")
        End Try
    End Sub

    <Fact>
    Public Sub ZeroPickMovesThePartWithNoQuantity()
        InProcess()
        StartCarton()
        ' Enter on PartLabelForm zero-picks the shown part. It writes a PACKCJ row with PickFlag
        ' 7, quantity 00000 and StockLctn ?????, removes the PACKCP row (Row gives Nothing) and
        ' frees S00001 back to status 3.
        Using f As New PartLabelForm
            Press(f, Keys.Return)
        End Using
        Assert.Equal(6, gintStatus)
        Assert.Equal({"7", "00000", "?????"}, {Value("SELECT PickFlag FROM PACKCJ"), Value("SELECT PackQtyJ FROM PACKCJ"), Value("SELECT StockLctn FROM PACKCJ")})
        Assert.Equal({Nothing, "3"}, {Row("PickFlag", "912345678901A"), Stock("S00001")})
        ' A stock update that fails makes the zero pick fail.
        Reset()
        InProcess()
        StartCarton()
        ' Any STOCK update now raises an error, so freeing the lot fails and fZeroPicked must
        ' return -1. The trigger is dropped in Finally.
        Exec("CREATE TRIGGER KeepStock BEFORE UPDATE ON STOCK FOR EACH ROW SIGNAL SQLSTATE '45000'")
        Try
            Using f As New PartLabelForm
                Assert.Equal(-1, CInt(Invoke(f, "fZeroPicked")))
            End Using
        Finally
            Exec("DROP TRIGGER KeepStock")
        End Try
    End Sub

    ''' <summary>Zero pick of the last part of carton 00001 (its group goes on to carton 00002): the carton's label follows.</summary>
    <Fact>
    Public Sub ZeroPickOfTheCartonsLastPartGoesOnToItsLabel()
        ' The last five characters of the group become 00002. The second part's code becomes
        ' Left(Code, 20) & "00002", so MSC0001PNTTRM001010100001 turns into
        ' MSC0001PNTTRM001010100002. That leaves 912345678901A as carton 00001's only part, so
        ' OCZEROOK on it ends the carton and writes its C0 line.
        Exec("UPDATE PACKCP SET ItemGr = @p0", Left(Gr, 25) & "00002")
        Exec("UPDATE PACKCP SET ItemCode = @p0 WHERE ItemInCode = '987654321002B'", Left(Code, 20) & "00002")
        Assert.Equal(0, Run(Exe, "HT14", Scan("J012345"), Scan("OP192168001010"), Scan("I" & Code), "{Return}", Scan("OCZEROOK"), "{Return}", Scan("OCSHUTDOWN")))
        Assert.Equal("7", Value("SELECT PickFlag FROM PACKCJ WHERE ItemInCode = '912345678901A'"))
        Assert.Equal({"C0MSC0001PNTTRM001010100001     PACKCP"},
                     File.ReadAllLines(Path.Combine(Dir, "FTP", "192168001010HT14.DAT")).Select(Function(l) RTrim(l)))
    End Sub

    ''' <summary>Next location (ExportWindow): another lot of the part is reserved, and the part packs with that lot's serial.</summary>
    <Fact>
    Public Sub NextLocationPacksAnotherLot()
        ' Only the first part remains. A second free lot, S00003 at A0103, is added, and PlanAP
        ' adds the PACKAP row holding S00001 at A0101 that the stock search reads. After
        ' OCNEXTLCTN the part packs from S00003, S00001 ends at status E and S00003 at 5.
        Exec("DELETE FROM PACKCP WHERE ItemInCode = '987654321002B'")
        Lot("912345678901A", "00010", "S00003", "A0103")
        PlanAP()
        Assert.Equal(0, Run(Exe, "HT14", Scan("J012345"), Scan("OP192168001010"), Scan("I" & Code), "{Return}", Scan("OCNEXTLCTN"), "{Return}",
                            Scan("P912345678901A00010S00003"), Scan("A123459123456789"), "{Return}", Scan("OCSHUTDOWN")))
        Assert.Equal({"3", "A0103", "S00003"}, {Row("PickFlag", "912345678901A"), Row("StockLctn", "912345678901A"), Row("SerialNo", "912345678901A")})
        Assert.Equal({"E", "5"}, {Stock("S00001"), Stock("S00003")})
    End Sub

    ''' <summary>Next location without another lot: PickConfirmForm's Enter sets the part aside (?????), the next part follows, then the part comes back.</summary>
    <Fact>
    Public Sub NextLocationWithoutStockSetsThePartAside()
        ' Here there is no other lot to find. After OCNEXTLCTN, the second Enter sets the first
        ' part aside, and the second part packs with S00002. OCZEROOK then zero-picks the first
        ' part when it comes back, leaving PairLctn ????? on its PACKCJ row.
        PlanAP()
        Assert.Equal(0, Run(Exe, "HT14", Scan("J012345"), Scan("OP192168001010"), Scan("I" & Code), "{Return}", Scan("OCNEXTLCTN"), "{Return}", "{Return}",
                            Scan(Part2), Scan("A123459876543210"), "{Return}", Scan("OCZEROOK"), "{Return}", Scan("OCSHUTDOWN")))
        Assert.Equal({"3", "S00002"}, {Row("PickFlag", "987654321002B"), Row("SerialNo", "987654321002B")})
        Assert.Equal("?????", Value("SELECT PairLctn FROM PACKCJ WHERE ItemInCode = '912345678901A'"))
    End Sub

    ''' <summary>Not-pack (CheckForm): the group's rows are reset and their stock freed, then LabelPrintForm2 writes the not-packed label.</summary>
    <Fact>
    Public Sub NotPackResetsTheCartonAndPrintsItsLabel()
        ' OCNOTPACK puts both rows back to PickFlag 0 with StockLctn ?????. It frees both lots to
        ' status 3 and writes a C1 line instead of C0.
        Assert.Equal(0, Run(Exe, "HT14", Scan("J012345"), Scan("OP192168001010"), Scan("I" & Code), "{Return}", Scan("OCNOTPACK"), "{Return}", Scan("OCSHUTDOWN")))
        Assert.Equal({"0", "?????", "0", "?????"}, {Row("PickFlag", "912345678901A"), Row("StockLctn", "912345678901A"),
                     Row("PickFlag", "987654321002B"), Row("StockLctn", "987654321002B")})
        Assert.Equal({"3", "3"}, {Stock("S00001"), Stock("S00002")})
        Assert.Equal({"C1MSC0001PNTTRM001010100001     PACKCP"},
                     File.ReadAllLines(Path.Combine(Dir, "FTP", "192168001010HT14.DAT")).Select(Function(l) RTrim(l)))
        ' Carton 00002 of the group, whose packed carton 00001 comes first in PACKCP.
        Reset()
        ' 911111111111A is planned as a third row. The UPDATE puts every row in group ...00002 and
        ' makes that row a packed (PickFlag 3) part of carton 00001. The two others become
        ' unpacked parts of carton 00002. The not-pack of carton 00002 must then name carton 00002
        ' in its C1 line, not the carton that comes first.
        Plan("911111111111A", "T00003", "00001", "S00003", "A0103")
        Exec("UPDATE PACKCP SET ItemGr = @p0, ItemCode = IF(ItemInCode = '911111111111A', @p1, @p2), PickFlag = IF(ItemInCode = '911111111111A', '3', '0')",
             Left(Gr, 25) & "00002", Code, Left(Code, 20) & "00002")
        Assert.Equal(0, Run(Exe, "HT14", Scan("J012345"), Scan("OP192168001010"), Scan("I" & Left(Code, 20) & "00002"), "{Return}", Scan("OCNOTPACK"), "{Return}", Scan("OCSHUTDOWN")))
        Assert.Equal({"C1MSC0001PNTTRM001010100002     PACKCP"},
                     File.ReadAllLines(Path.Combine(Dir, "FTP", "192168001010HT14.DAT")).Select(Function(l) RTrim(l)))
    End Sub

End Class

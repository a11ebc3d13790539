Imports BTClientLib
''' <summary>The refusals and error paths the jobs check, and the rules of the pallet rows they rest on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Same as Label except the case ends in "G102", which matches the second plan row
    ''' CartonScreenCommandsAndPalletLabels adds with Seq "02".
    ''' </summary>
    Private ReadOnly Label2 As String = Scan("AMSC0001P01T01L01G10220260101L1")

    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub MissingTitleShowsItsMessageAndEnds()
        ' With no HTTITLE row for program 1000, F1 is enough to end, and no badge is ever
        ' recorded.
        Clear("HTTITLE")
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", "{F1}"))
        Assert.Equal("", Value("SELECT EmplCode FROM HTCTRL"))
    End Sub

    <Fact>
    Public Sub BadBadgesAreLoggedOrRefused()
        Dim before = Logged("KDPL1E05")
        ' Five badge inputs: an X prefix, five digits, an unknown worker, a raw string not passed
        ' through Scan, and the valid badge. The log must grow by exactly two KDPL1E05 lines and
        ' only the last badge logs in.
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Scan("X012345"), Scan("J12345"), Scan("J999999"), "*J012345Z", Badge, Shutdown))
        Assert.Equal(before + 2, Logged("KDPL1E05"))
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL"))
    End Sub

    <Fact>
    Public Sub BadSectionAddressAsksForThePrinterAndBadScansAreLogged()
        ' "10.0.1" has three parts, so the section asks for a printer; "OP999999999999", MenuBack
        ' and "X1" together must add two log lines.
        Exec("UPDATE SECTION SET Hinmei = '10.0.1'")
        Dim before = Logged("KDPL1E10") + Logged("KDPL1E")
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Scan("OP999999999999"), MenuBack, Scan("X1"), Shutdown))
        Assert.Equal(before + 2, Logged("KDPL1E10") + Logged("KDPL1E"))
        Assert.Equal("10.0.1", Value("SELECT Hinmei FROM SECTION"))
        Assert.Equal("", Value("SELECT Section FROM HTCTRL"))
    End Sub

    <Fact>
    Public Sub PalletScanRefusesOtherCodesAndPalletsBeingPrinted()
        ' Plan flag "P" makes the pallet label a refusal, so the flag must stay "P"; two of the
        ' three scans are logged as KDPL1E15.
        Reset("P")
        Dim before = Logged("KDPL1E15")
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Scan("X1"), Scan("A123"), Label, Shutdown))
        Assert.Equal(before + 2, Logged("KDPL1E15"))
        Assert.Equal("P", Value("SELECT Flag FROM PLAN"))
    End Sub

    <Fact>
    Public Sub FullSectionTakesNoNewPallet()
        ' Seq "000006" leaves the section full: the label starts no pallet, so the flag stays "0"
        ' and PACKAP stays empty, unlike the "000001" a normal start gives.
        Exec("UPDATE SECTION SET Seq = '000006'")
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, Shutdown))
        Assert.Equal("0", Value("SELECT Flag FROM PLAN"))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKAP"))
    End Sub

    <Fact>
    Public Sub PartsThatDifferFromThePlanAreRefused()
        ' PACKPLAN's BunkatuJ no longer equals the "00001" of the SPM part row. One KDPL1E17 line
        ' must be logged and no rows written.
        Exec("UPDATE PACKPLAN SET BunkatuJ = '00002'")
        Dim before = Logged("KDPL1E17")
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, Shutdown))
        Assert.Equal(before + 1, Logged("KDPL1E17"))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKAP"))
    End Sub

    <Fact>
    Public Sub CartonScreenCommandsAndPalletLabels()
        Reset("3")
        Cartons()
        ' A second pallet at flag "3" (PackSeq 000008, CheckQty 0001) with its own carton row, so
        ' Label2 scanned from the carton screen finds another pallet.
        Exec("INSERT INTO PLAN (PicsType, CstmId, CstmCode, Kukuri, Line, Msc, Pnt, Trm, Lot, Gr, Seq, PackSeq, CheckQty, Flag) " &
             "VALUES ('01', '1', 'CUST0001', '20260101', 'L1', 'MSC0001', 'P01', 'T01', 'L01', 'G1', '02', '000008', '0001', '3')")
        Exec("INSERT INTO PACKAP (Flag, PaletteID, ItemGr, ItemID, ItemCode) VALUES ('1', 'A', 'MSC0001P01T01L01G10220260101', 'C', 'MSC0001P01T01L01G10200001')")
        Dim before = Logged("KDPL1E30")
        ' OCZANINFO, OCRESET, "X1" and Label2 twice must together write SHOW_LIST, RESUME_HANDY,
        ' CHANGE_PALETTE and ERACE_HT, log one KDPL1E30 line and empty SearchKey.
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, Scan("OCZANINFO"), Scan("OCRESET"), Scan("X1"),
                            Label2, Label2, Shutdown))
        Assert.Equal(before + 1, Logged("KDPL1E30"))
        Dim cmds = Commands()
        For Each c In {"SHOW_LIST", "RESUME_HANDY", "CHANGE_PALETTE", "ERACE_HT"}
            Assert.Contains(c, cmds)
        Next
        Assert.Equal("", Value("SELECT SearchKey FROM HTCTRL"))
    End Sub

    <Fact>
    Public Sub UnknownCartonOfTheCaseIsNotFound()
        Reset("3")
        Cartons()
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, Carton("00009"), Scan("OCRESET"), MenuBack, Shutdown))
        Assert.Contains("CANNOT_PALETTE", Commands())
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKAJ"))
    End Sub

    <Fact>
    Public Sub WrongLabelInTheCheckWaitsForReset()
        Reset("4")
        Exec("INSERT INTO PACKAJ (Flag, PaletteID, ItemGr, ItemID, ItemCode, ItemInID, ItemInCode, SerialNo) VALUES ('7', 'A', @p0, 'C', @p1, 'P', '900000000101A', '000001')",
             CaseNo & "20260101", CaseNo & "00000")
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, "{Return}", Scan("OP192168001010"),
                            Scan("CMSC0001P01T01L01G10200001"), Scan("X1"), Scan("OCRESET"),
                            Label, Scan("AMSC0001P01T01L01G101"), Part, Shutdown))
        Assert.Equal("", Value("SELECT SearchKey FROM HTCTRL"))
    End Sub

    <Fact>
    Public Sub DoubleScanCheckFindsRecordedCartonsAndParts()
        UseTestDb()
        Exec("INSERT INTO PACKAJ (Flag, PaletteID, ItemGr, ItemID, ItemCode, ItemInID, ItemInCode, SerialNo, TempSerial) VALUES " &
             "('7', 'A', @p0, 'C', @p1, '', '', '', ''), ('7', 'A', @p0, 'C', @p2, 'P', '900000000101A', '000001', '000001')",
             CaseNo & "20260101", CaseNo & "00001", CaseNo & "00000")
        Dim keys = {"PaletteID", "ItemGr", "ItemInID", "ItemInCode", "ItemCode", "ItemID", "SerialNo", "TempSerial"}
        ' Values line up with keys and are padded to column width: ItemGr is CaseNo & "20260101"
        ' (28 characters) plus two spaces, and ItemCode is 25 characters plus five.
        Dim carton = Function(no As String) New String() {"A", CaseNo & "20260101  ", " ", Space(30), CaseNo & no & Space(5), "C", Space(6), Space(6)}
        Dim part = Function(serial As String) New String() {"A", CaseNo & "20260101  ", "P", "900000000101A".PadRight(30), CaseNo & "00000" & Space(5), " ", serial, Space(6)}
        ' 1 means a matching PACKAJ row is found, 0 means none. -1 is the carton case; S1 also
        ' compares the part's serial, so "000009" is not found.
        Assert.Equal(1, fSearchPackAJ(keys, carton("00001"), -1))
        Assert.Equal(0, fSearchPackAJ(keys, carton("00002"), -1))
        Assert.Equal(1, fSearchPackAJ(keys, part("000001"), SCAN_TYPE.S1))
        Assert.Equal(0, fSearchPackAJ(keys, part("000009"), SCAN_TYPE.S1))
        ' With S2, a blank serial still finds the recorded part row.
        Assert.Equal(1, fSearchPackAJ(keys, part(Space(6)), SCAN_TYPE.S2))
    End Sub

    <Fact>
    Public Sub RecordingMovesOnlyTheKeyedRow()
        UseTestDb()
        For Each serial In {"000001", "000002"}
            Exec("INSERT INTO PACKAP (Flag, PaletteID, ItemGr, ItemID, ItemCode, ItemInID, ItemInCode, TempSerial) VALUES ('1', 'A', @p0, 'B', @p1, 'P', 'X', @p2)",
                 CaseNo & "20260101", CaseNo & "00000", serial)
        Next
        ' The recorded row takes UserNo from gstrctKDHT, as the last assertion shows with
        ' "012345".
        gstrctKDHT.strUserNo = "012345"
        Dim row = BtrieveDbClient.Query("SELECT * FROM PACKAP WHERE TempSerial = '000002'")(0)
        ' fRowKey builds the key of the "000002" row only. fUpdProc2 must move just that row to
        ' PACKAJ, copying its TempSerial into SerialNo, and leave the "000001" row in PACKAP.
        Assert.Equal(1, fUpdProc2(fRowKey(row), SCAN_TYPE.S2))
        Assert.Equal("000001", Value("SELECT TempSerial FROM PACKAP"))
        Assert.Equal("7 000002 000002 012345", Value("SELECT CONCAT_WS(' ', Flag, SerialNo, TempSerial, UserNo) FROM PACKAJ"))
    End Sub

    <Fact>
    Public Sub PrinterScanBecomesADottedAddress()
        Dim ip = "192168001010"
        ' ip is passed ByRef and rewritten. The 12 digits split into groups of three and lose
        ' leading zeros: 192 168 001 010 becomes 192.168.1.10.
        Assert.Equal(0, fEditIPAddress(ip))
        Assert.Equal("192.168.1.10", ip)
        ip = "1921680010XX"
        ' Non-digits in the scan make the result -1.
        Assert.Equal(-1, fEditIPAddress(ip))
    End Sub

    <Fact>
    Public Sub UnknownWorkerIsNotADatabaseError()
        UseTestDb()
        ' An unknown worker returns -2 and a known one 0.
        Assert.Equal(-2, fGetEmplName("999999"))
        Assert.Equal(0, fGetEmplName("012345"))
    End Sub

End Class

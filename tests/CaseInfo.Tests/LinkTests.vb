''' <summary>Link mode (APLINK.INI [Main] CreateAP=ON beside the program): pallets whose rows the packing program built.</summary>
Public Class LinkTests
    Implements IDisposable

    Public Sub New()
        LinkMode("ON")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        LinkMode("OFF")
    End Sub

    ''' <summary>
    ''' A pallet built by the pack instruction (PLAN 3, rows of section "????????"): the first scan takes it, the next goes
    ''' to its cartons, and its cartons and part (the serial of its pack) complete it.
    ''' </summary>
    <Fact>
    Public Sub LinkedPalletIsTakenResumedAndCompleted()
        Reset("3")
        Exec("UPDATE PLAN SET CheckQty = '0003'")
        Exec("INSERT INTO PACKAP (Flag, PaletteID, ItemGr, ItemID, ItemCode, ItemInID, ItemInCode, BunkatuJ, SerialNo, TempSerial, CarryOutSection) VALUES " &
             "('1', 'A', @p0, 'C', @p1, '', '', '', '', '', '????????'), ('1', 'A', @p0, 'C', @p2, '', '', '', '', '', '????????'), " &
             "('1', 'A', @p0, 'B', @p3, 'P', '900000000101A', '00001', '000001', '000001', '????????')",
             CaseNo & "20260101", CaseNo & "00001", CaseNo & "00002", CaseNo & "00000")
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, MenuBack, Label, Carton("00001"), Carton("00002"), Part, Shutdown))
        Assert.Equal("3", Value("SELECT COUNT(*) FROM PACKAJ WHERE Flag = '7' AND CarryOutSection = 'SEC01'"))
        Assert.Equal("40003", Value("SELECT CONCAT(Flag, CheckQty) FROM PLAN"))
        Assert.Contains("COMPLEATE_PAL", Commands())
    End Sub

    ''' <summary>
    ''' The end of the label check hands the packing program's results of the pallet (PACKCJ as 013's fMakePackCJ writes
    ''' it from the carton's PACKCP row) to its plan lines.
    ''' </summary>
    <Fact>
    Public Sub LabelCheckClearsThePackResults()
        Reset("4")
        Clear("PACKCJ", "STOCK")
        Exec("INSERT INTO PACKAJ (Flag, PaletteID, ItemGr, ItemID, ItemCode, ItemInID, ItemInCode, ProductDate, Shift, Line) VALUES " &
             "('7', 'A', @p0, 'B', @p1, 'P', '900000000101A', '20260101', 'A', 'L1'), ('7', 'A', @p0, 'C', @p1, '', '', '20260101', 'A', 'L1')",
             CaseNo & "20260101", CaseNo & "00001")
        UseTestDb()
        gstrctKDHT.strUserNo = "012345"
        LabelPrinting.modPublicCALNOREX.tmpStrCP = New List(Of Dictionary(Of String, String)) From {New Dictionary(Of String, String) From {
            {"PicsType", "01"}, {"Cstmid", "1"}, {"CstmCode", "CUST0001"}, {"CenterCode", "C0001"}, {"ProductDate", "20260101"}, {"Shift", "A"},
            {"Line", "L1"}, {"ItemID", "B"}, {"ItemCode", CaseNo & "00001"}, {"ItemInID", "P"}, {"ItemInCode", "900000000101A"},
            {"StockLctn", "LOC01"}, {"TempSerial", "000001"}, {"BunkatuJ", "00001"}}}
        LabelPrinting.modPublicCALNOREX.tmpStrSTOCK = New List(Of Dictionary(Of String, String)) From {New Dictionary(Of String, String) From {{"SerialNo", "S00009"}}}
        Assert.Equal(0, LabelPrinting.modPublic025.fMakePackCJ("", ""))
        Dim scanned As String = Value("SELECT ScanDate FROM PACKCJ")
        Exec("INSERT INTO STOCK (PicsType, Cstmid, CstmCode, CenterCode, Bhk, Itemid, ItemCode, SerialNo, ZaikoStatus) " &
             "VALUES ('01', '1', 'CUST0001', 'C0001', '', 'P', '900000000101A', 'S00009', '7')")
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, "{Return}", Scan("OP192168001010"),
                            Label, Scan("AMSC0001P01T01L01G101"), Carton("00001"), Shutdown))
        Assert.Equal("0", Value("SELECT (SELECT COUNT(*) FROM PACKCJ) + (SELECT COUNT(*) FROM STOCK)"))
        Assert.Equal("30:" & scanned & ":LOC01:S00009:012345", Value("SELECT CONCAT_WS(':', Status, PickDate, PickLctn1, SerialNo, PalEmp) FROM PACKPLAN"))
        Assert.Equal("", Value("SELECT SearchKey FROM HTCTRL"))
    End Sub

End Class

''' <summary>P labels of both kinds of part: with a SUBSPM row (PACKAP ItemID B) and without (ItemID C).</summary>
Public Class PartKindTests

    ''' <summary>
    ''' The second part's code, BunkatuJ "00001" and TempSerial "000002" match the PACKPLAN row New
    ''' adds. The code of Unknown is in no PACKPLAN row.
    ''' </summary>
    Private ReadOnly Part2 As String = Scan("P900000000201A00001000002")
    Private ReadOnly Unknown As String = Scan("P999999999901A00001000009")

    ''' <summary>The pallet of Reset with a second part that has no SUBSPM row.</summary>
    Public Sub New()
        Reset()
        ' This SPM row has no SUBSPM counterpart, unlike Reset's part row.
        Exec("INSERT INTO SPM (YYYYMMDD, PicsType, CstmId, CstmCode, Msc, Pnt, Trm, Gr, CartonFrom, CartonTo, PartNo, PartID, PartCL, PartZnc, CenterCode, CartonTume, Location) " &
             "VALUES ('20260101', '01', '1', 'CUST0001', 'MSC0001', 'P01', 'T01', 'G1', '00000', '00000', '9000000002', 'P2', '01', 'A', 'C0001', '00001', 'LOC01')")
        Exec("INSERT INTO PACKPLAN (PicsType, Cstmid, CstmCode, CenterCode, Date, Line, Alratra, CaseNo, CartonNo, ItemID, ItemCode, SerialNo, TempSerial, PartID, CItemCode, BunkatuJ) " &
             "VALUES ('01', '1', 'CUST0001', 'C0001', '20260101A', 'L1', 'MSC0001P01T01', 'L01G101', '00000', 'P', '900000000201A', 'S00002', '000002', 'P2', '900000000201A', '00001')")
    End Sub

    <Fact>
    Public Sub PartsOfBothKindsCompleteThePalletAPartTwiceIsADoubleScanAndAnUnknownPartIsNotFound()
        ' Unknown must give CANNOT_PALETTE and wait for OCRESET. Part scanned twice must give
        ' ERROR_DOUBLESCAN, and Part2 still completes the pallet.
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, MenuBack, Label, Unknown, Scan("OCRESET"),
                            Carton("00001"), Carton("00002"), Part, Part, Part2, Shutdown))
        ' Rows are ordered by ItemInCode, so the first is 900000000101A (with a SUBSPM row, ItemID
        ' B) and the second 900000000201A (without one, ItemID C).
        Assert.Equal("B C", Value("SELECT GROUP_CONCAT(ItemID ORDER BY ItemInCode SEPARATOR ' ') FROM PACKAJ WHERE ItemInID = 'P' AND Flag = '7'"))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKAP"))
        Assert.Equal("4", Value("SELECT Flag FROM PLAN"))
        Assert.Contains("ERROR_DOUBLESCAN", Commands())
        Assert.Contains("CANNOT_PALETTE", Commands())
    End Sub

    <Fact>
    Public Sub PartsOfBothKindsAreCheckedAndAnUnknownPartIsNot()
        Reset("4")
        ' Both parts are already recorded as Flag 7, so the label check after printing has rows to
        ' compare against.
        Exec("INSERT INTO PACKAJ (Flag, PaletteID, ItemGr, ItemID, ItemCode, ItemInID, ItemInCode, SerialNo) VALUES " &
             "('7', 'A', @p0, 'B', @p1, 'P', '900000000101A', '000001'), ('7', 'A', @p0, 'C', @p1, 'P', '900000000201A', '000002')",
             CaseNo & "20260101", CaseNo & "00000")
        ' Unknown is refused until OCRESET; then Label, both parts and the case label end the
        ' check and empty SearchKey.
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, "{Return}", Scan("OP192168001010"),
                            Unknown, Scan("OCRESET"), Label, Part, Part2, Scan("AMSC0001P01T01L01G101"), Shutdown))
        Assert.Equal("", Value("SELECT SearchKey FROM HTCTRL"))
    End Sub

End Class

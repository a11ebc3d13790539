Imports System.IO

''' <summary>Re-count and rescan, carton labels and their check, stock search, plan skip, not-pack, cancel, zero pick, part labels.</summary>
Public Class LabelTests

    ''' <summary>
    ''' Each instance gets its own temporary file. The exact-array and Assert.Single checks rely on
    ''' each label write replacing the file's content rather than appending to it.
    ''' </summary>
    Private ReadOnly mstrFile As String = Path.GetTempFileName()

    ''' <summary>
    ''' xUnit creates a fresh instance for every test, so each test starts from the reset group with
    ''' carton 1 scanned (its stock reserved) and the pack plan searched from index 0.
    ''' </summary>
    Public Sub New()
        Group.Reset()
        Group.InProcess()
        ScanCarton1()
        gstrctCALNOREX.intIndex = 0 : fSearchPackCP(2)
    End Sub

    ''' <summary>
    ''' Part1 leaves the screen at DONE. Part2 is carton 1's second and last part, so it moves the
    ''' screen on to PRINT.
    ''' </summary>
    Private Sub PackCarton1()
        Using f As New CartonPackForm
            Expect(f, Part1, CartonPackForm.M5025_STATUS.DONE)
            Expect(f, Part2, CartonPackForm.M5025_STATUS.PRINT)
        End Using
    End Sub

    ''' <summary>
    ''' fMakeLabelData must return 0 before the file is read. The mode selects every carton of the
    ''' group (gLABEL_FLAG_DEFAULT) or only the carton in gstrctPPDisp.strCrtnNo (gLABEL_FLAG_ONE).
    ''' </summary>
    Private Function Label(ByVal mode As Integer) As String()
        Assert.Equal(0, fMakeLabelData(Gr, mstrFile, mode))
        Return File.ReadAllLines(mstrFile)
    End Function

    ''' <summary>Each carton gives 64-column lines: packed "C0" (contents) + "50" (carton), not packed "C1".</summary>
    <Fact>
    Public Sub LabelFileHasOneLinePerLabel()
        PackCarton1()
        ' A line is a two-character code, the 25-character carton number, five spaces and PACKCJ:
        ' 2 + 25 + 5 + 6 = 38 characters, padded to 64. RTrim drops that padding before the
        ' comparison.
        Dim body1 As String = Crtn1 & Space(5) & "PACKCJ", body2 As String = Crtn2 & Space(5) & "PACKCJ"
        Assert.Equal({"C0" & body1, "50" & body1, "C1" & body2}, Label(gLABEL_FLAG_DEFAULT).Select(Function(l) RTrim(l)))
        Assert.All(File.ReadAllLines(mstrFile), Sub(l) Assert.Equal(64, l.Length))
        gstrctPPDisp.strCrtnNo = "00002"
        Assert.Equal({"C1" & body2}, Label(gLABEL_FLAG_ONE).Select(Function(l) RTrim(l)))
        ' With ItemID switched from C to B in both tables, the codes become B0, 53 and B1. The
        ' first character follows ItemID, and the packed carton line changes from 50 to 53.
        Exec("UPDATE PACKCJ SET ItemID = 'B'") : Exec("UPDATE PACKCP SET ItemID = 'B'")
        Assert.Equal({"B0", "53", "B1"}, Label(gLABEL_FLAG_DEFAULT).Select(Function(l) Left(l, 2)))
    End Sub

    ''' <summary>When the carton's last part is packed, its PACKPLAN rows get Status 30 and the pick data.</summary>
    <Fact>
    Public Sub LastPartSetsPackPlanDone()
        ' Both PACKPLAN rows start at Status 20. Packing carton 1 must raise them to 30, with
        ' PickLctn1 set to the reserved location (A0101, A0201) and PickEmp set to the worker from
        ' InProcess. The ordered GROUP_CONCAT lists part 1 first.
        For Each p In {"PART000001AAZ", "PART000002BBZ"}
            Exec("INSERT INTO PACKPLAN (PicsType, Cstmid, CstmCode, CenterCode, Date, Line, Alratra, CaseNo, CartonNo, ItemID, ItemCode, Status) " &
                 "VALUES ('P1', 'C', 'CST00001', 'CT001', '2026120 1', 'L1', 'ABCDEFGHIJKLM', '1234567', '00001', 'P', @p0, '20')", p)
        Next
        PackCarton1()
        Assert.Equal("30:A0101:012345,30:A0201:012345", Value("SELECT GROUP_CONCAT(CONCAT(Status, ':', PickLctn1, ':', PickEmp) ORDER BY ItemCode) FROM PACKPLAN"))
    End Sub

    ''' <summary>
    ''' Every code here ends at NOTCD. Twelve digits after OP are not enough on their own, as the
    ''' first code shows; eleven digits, or eleven plus a letter, are refused too. LabelPrintForm
    ''' refuses the first code in the same way.
    ''' </summary>
    <Fact>
    Public Sub PrinterCodeMustBeOPAnd12Digits()
        Using f As New PrintCountForm
            Expect(f, "OP999999999999", PrintCountForm.M5050_STATUS.NOTCD)
            Expect(f, "OP19216800101", PrintCountForm.M5050_STATUS.NOTCD)
            Expect(f, "OP19216800101A", PrintCountForm.M5050_STATUS.NOTCD)
        End Using
        Using f As New LabelPrintForm
            Expect(f, "OP999999999999", LabelPrintForm.M5E80_STATUS.NOTCD)
        End Using
    End Sub

    ''' <summary>Every printed carton label is scanned once; the last one clears the search key.</summary>
    <Fact>
    Public Sub PrintedLabelsAreCheckedOnce()
        fInitItemCode(gstrctChkItemCode, gLABEL_FLAG_DEFAULT)
        Using f As New CaseScanForm
            Expect(f, "C" & Crtn1, CaseScanForm.M5055_STATUS.DONE)
            Expect(f, "C" & Crtn1, CaseScanForm.M5055_STATUS.DBLSCN)
            Expect(f, "C" & Crtn1.Replace("A", "Z"), CaseScanForm.M5055_STATUS.NOTCD)
            Expect(f, "X" & Crtn2, CaseScanForm.M5055_STATUS.NOTCD)
            Expect(f, "I" & Crtn2, CaseScanForm.M5055_STATUS.ALLOK)
        End Using
        ' In one-carton mode for carton 1, carton 2's label is refused and carton 1's alone
        ' completes the check.
        gstrctPPDisp.strCrtnNo = "00001"
        fInitItemCode(gstrctChkItemCode, gLABEL_FLAG_ONE)
        Using f As New CaseScanForm
            Expect(f, "C" & Crtn2, CaseScanForm.M5055_STATUS.NOTCD)
            Expect(f, "C" & Crtn1, CaseScanForm.M5055_STATUS.ALLOK)
        End Using
    End Sub

    ''' <summary>Re-count: the carton's packed rows go back to 5, rescans mark them 7 again.</summary>
    <Fact>
    Public Sub RecountAndRescan()
        ' Enter on CartonDisplayForm, with carton 1 and two items, sets gintStatus to 8 and
        ' returns both packed PACKCJ rows to PickFlag 5.
        PackCarton1()
        gstrctPPDisp.strCrtnNo = "00001" : gstrctPPDisp.intNumOfItem = 2
        Using f As New CartonDisplayForm
            Press(f, Keys.Return)
        End Using
        Assert.Equal(8, gintStatus)
        Assert.Equal("2", Value("SELECT COUNT(*) FROM PACKCJ WHERE PickFlag = '5'"))
        ' An unknown part (PART09) gives NOTEXIST, the first rescan of Part1 gives DONE and a
        ' repeat gives DSCAN. The row with serial 000123 is then back at 7.
        Using f As New CartonScanForm2
            Expect(f, "P0000PART09AAZ00010000123", CartonScanForm2.M5045_STATUS.NOTEXIST)
            Expect(f, Part1, CartonScanForm2.M5045_STATUS.DONE)
            Expect(f, Part1, CartonScanForm2.M5045_STATUS.DSCAN)
        End Using
        Assert.Equal("7", Value("SELECT PickFlag FROM PACKCJ WHERE PlanSerial = '000123'"))
        ' Screen5040 answers RETRY for Part2, yet the row with serial 000200 must still end at
        ' PickFlag 7.
        Using f As New Screen5040
            Expect(f, Part2, Screen5040.M5040_STATUS.RETRY)
        End Using
        Assert.Equal("7", Value("SELECT PickFlag FROM PACKCJ WHERE PlanSerial = '000200'"))
    End Sub

    ''' <summary>Next location: the part's stock goes to E and a free row elsewhere is reserved; without one, the plan line is skipped.</summary>
    <Fact>
    Public Sub StockSearchAndPlanSkip()
        ' PACKAP gets carton 1's PACKCP rows as pallet A. fSearchStock then marks part 1's stock
        ' 000123 E, reserves 000124 (status 5) and moves the plan row to A0102/000124.
        Exec("INSERT INTO PACKAP (PaletteID, ItemGr, ItemID, ItemCode, ItemInID, ItemInCode, TempSerial, PlanSerial, PicsType, Cstmid, " &
             "CstmCode, CenterCode, Bhk, StockLctn, BunkatuJ) SELECT 'A', ItemGr, ItemID, ItemCode, ItemInID, ItemInCode, TempSerial, " &
             "PlanSerial, PicsType, Cstmid, CstmCode, CenterCode, Bhk, StockLctn, BunkatuJ FROM PACKCP WHERE ItemCode = @p0", Crtn1)
        Assert.Equal(0, fSearchStock())
        Assert.Equal({"E", "5"}, {Status("000123"), Status("000124")})
        Assert.Equal({"A0102", "000124"}, {Value("SELECT StockLctn FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'"),
                                          Value("SELECT PlanSerial FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'")})
        ' With PACKAP now pointing at A0102/000124, no free row is left for part 1, so
        ' fSearchStock gives -2. fInvalidatePKCP then returns the plan line to PickFlag 0 and
        ' location ?????.
        Exec("UPDATE PACKAP SET StockLctn = 'A0102', PlanSerial = '000124' WHERE ItemInCode = 'PART000001AAZ'")
        Assert.Equal(-2, fSearchStock())
        Assert.Equal(0, fInvalidatePKCP())
        Assert.Equal({"0", "?????"}, {Value("SELECT PickFlag FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'"),
                                     Value("SELECT StockLctn FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'")})
    End Sub

    ''' <summary>Not-pack frees the carton's stock and plan rows, then the label says "not packed".</summary>
    <Fact>
    Public Sub NotPackFreesTheCarton()
        ' Only part 1 is packed before fNotPack. Its stock 000123 ends at 7, while unpacked part
        ' 2's 000200 returns to 3 and its plan row to PickFlag 0 and ?????. Carton 1's single
        ' label then reads C1.
        Using f As New CartonPackForm
            Expect(f, Part1, CartonPackForm.M5025_STATUS.DONE)
        End Using
        Assert.Equal(0, CInt(fNotPack()))
        Assert.Equal({"7", "3"}, {Status("000123"), Status("000200")})
        Assert.Equal({"0", "?????"}, {Value("SELECT PickFlag FROM PACKCP WHERE ItemInCode = 'PART000002BBZ'"),
                                     Value("SELECT StockLctn FROM PACKCP WHERE ItemInCode = 'PART000002BBZ'")})
        Assert.Equal({"C1" & Crtn1 & Space(5) & "PACKCJ"}, Label(gLABEL_FLAG_ONE).Select(Function(l) RTrim(l)))
    End Sub

    <Fact>
    Public Sub CancelDeletesTheGroup()
        Using f As New CartonPackForm
            Expect(f, Part1, CartonPackForm.M5025_STATUS.DONE)
        End Using
        ' The trigger makes every PACKCP delete fail, so fPicsAllCancel gives -1 and PACKCJ must
        ' keep its row count. The Finally drops the trigger even when the assertion fails, so
        ' later tests on the same database are not blocked.
        Dim rows = Value("SELECT COUNT(*) FROM PACKCJ")
        Exec("CREATE TRIGGER KeepCP BEFORE DELETE ON PACKCP FOR EACH ROW SIGNAL SQLSTATE '45000'")
        Try
            Assert.Equal(-1, CInt(fPicsAllCancel()))
        Finally
            Exec("DROP TRIGGER KeepCP")
        End Try
        Assert.Equal(rows, Value("SELECT COUNT(*) FROM PACKCJ"))
        ' With the trigger gone, Enter on MainForm sets gintStatus to 2 and empties both PACKCP
        ' and PACKCJ.
        Using f As New MainForm
            Press(f, Keys.Return)
        End Using
        Assert.Equal(2, gintStatus)
        Assert.Equal({"0", "0"}, {Value("SELECT COUNT(*) FROM PACKCP"), Value("SELECT COUNT(*) FROM PACKCJ")})
    End Sub

    ''' <summary>Zero pick: the part is recorded packed with no quantity and its stock is freed.</summary>
    <Fact>
    Public Sub ZeroPickRecordsNoQuantity()
        ' fZeroPicked writes a PACKCJ row at PickFlag 7 with quantity 00000 and location ?????,
        ' and it returns stock 000123 to free status 3.
        Using f As New PickPackForm
            Assert.Equal(0, CInt(Invoke(f, "fZeroPicked")))
        End Using
        Assert.Equal({"7", "00000", "?????"}, {Value("SELECT PickFlag FROM PACKCJ"), Value("SELECT PackQtyJ FROM PACKCJ"),
                                              Value("SELECT StockLctn FROM PACKCJ")})
        Assert.Equal("3", Status("000123"))
        ' A stock update that fails makes the zero pick fail.
        Group.Reset() : Group.InProcess() : ScanCarton1()
        gstrctCALNOREX.intIndex = 0 : fSearchPackCP(2)
        Exec("CREATE TRIGGER KeepStock BEFORE UPDATE ON STOCK FOR EACH ROW SIGNAL SQLSTATE '45000'")
        Try
            Using f As New PickPackForm
                Assert.Equal(-1, CInt(Invoke(f, "fZeroPicked")))
            End Using
        Finally
            Exec("DROP TRIGGER KeepStock")
        End Try
    End Sub

    ''' <summary>Parts label "10" and, where there is a delivery location, the delivery label "20".</summary>
    <Fact>
    Public Sub PartsAndDeliveryLabels()
        ' Line "10" joins, with no separators: the item code, P quantity, serial, location, the
        ' two packing fields, carton type, line, strYYYYMMDDS, pack sequence, Alratra and case.
        ' Line "20" ends after the D location; its blank packing fields vanish under RTrim.
        With gstrctDelvLabelData
            .initialize()
            .strItemCode = "PART000001AAZ" : .strPQty = "00004" : .strPSerial = "000777" : .strPLoctn = "B0102" : .strPHosoYou = "01"
            .strPHosoZai = "ZA1" : .strPCartonType = "CT1" : .strKasoLine = "L1" : .strYYYYMMDDS = "202612011" : .strPackSeq = "000002"
            .strAlratra = "ABCDEFGHIJKLM" : .strCase = "1234567"
            .strDQty = "00002" : .strDSerial = "000501" : .strDLoctn = "B0101" : .strDHosoYou = "  " : .strDHosoZai = "   " : .strDCartonType = "   "
        End With
        Using f As New PackLabelForm
            Assert.Equal(0, f.fMakeLabelData3(mstrFile))
        End Using
        Assert.Equal({"10PART000001AAZ00004000777B010201ZA1CT1L1202612011000002ABCDEFGHIJKLM1234567",
                      "20PART000001AAZ00002000501B0101"}, File.ReadAllLines(mstrFile).Select(Function(l) RTrim(l)))
        ' Once the delivery location is empty, only the parts line "10" is written.
        gstrctDelvLabelData.strDLoctn = ""
        Using f As New PackLabelForm
            Assert.Equal(0, f.fMakeLabelData3(mstrFile))
        End Using
        Assert.Single(File.ReadAllLines(mstrFile))
    End Sub

End Class

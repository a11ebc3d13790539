Imports System.IO

''' <summary>Start and log-in, carton scan and stock reservation, first parts, carton packing, resume, delivery packing.</summary>
Public Class PackingTests

    ''' <summary>
    ''' The program writes label files under an FTP folder in this directory, where LabelFile reads
    ''' them. Deleting that folder in the constructor means each test reads only the labels it
    ''' produced.
    ''' </summary>
    Private ReadOnly mstrDir As String = AppDomain.CurrentDomain.BaseDirectory

    Public Sub New()
        Group.Reset()
        If Directory.Exists(Path.Combine(mstrDir, "FTP")) Then Directory.Delete(Path.Combine(mstrDir, "FTP"), True)
    End Sub

    ''' <summary>
    ''' Reset gives HT02 no HTCTRL row, so after log-in the run must have created one with country
    ''' 001 and the worker's code.
    ''' </summary>
    <Fact>
    Public Sub NewTerminalLogsInAndShutsDown()
        Assert.Equal(0, Run("LabelPrinting.exe", "HT02", Scan("J012345"), Scan("OCSHUTDOWN")))
        Assert.Equal("001", Value("SELECT Country FROM HTCTRL WHERE HTNumber = 'HT02'"))
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = 'HT02'"))
    End Sub

    ''' <summary>
    ''' Reset gives HT01 no EmplCode. An unknown badge, followed by F1 and OCMENUBACK, must end the
    ''' run without storing one.
    ''' </summary>
    <Fact>
    Public Sub UnknownWorkerIsRefusedAndMenuBackEnds()
        Assert.Equal(0, Run("LabelPrinting.exe", "HT01", Scan("J999999"), "{F1}", Scan("OCMENUBACK")))
        Assert.Equal("", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = 'HT01'"))
    End Sub

    ''' <summary>The whole of carton 1 as a worker does it, with the label print and check that follow.</summary>
    <Fact>
    Public Sub CartonIsReservedPackedPrintedAndChecked()
        ' Only the reserved stock (000123, 000200) goes to 7; the spare 000124 and carton 2's
        ' 000300 stay at 3. A0101's stored 000010 becomes 000009. The label file holds only carton
        ' 1's C0 and 50 lines, and the check clears SearchKey.
        Assert.Equal(0, Run("LabelPrinting.exe", "HT01", Scan("J012345"), Scan("I" & Crtn1), "{Return}",
                            Scan(Part1), Scan(Part2), Scan("OP192168001010"), Scan("C" & Crtn1), Scan("OCSHUTDOWN")))
        Assert.Equal("2", Value("SELECT COUNT(*) FROM PACKCJ WHERE ItemCode = @p0 AND PickFlag = '7'", Crtn1))
        Assert.Equal({"7", "3", "7", "3"}, {Status("000123"), Status("000124"), Status("000200"), Status("000300")})
        Assert.Equal("000009", Value("SELECT Qty FROM LOCATION WHERE Location = 'A0101'"))
        Assert.Equal({"C0" & Crtn1 & "     PACKCJ", "50" & Crtn1 & "     PACKCJ"}, LabelFile(mstrDir).Select(Function(l) RTrim(l)))
        Assert.Equal("", Value("SELECT SearchKey FROM HTCTRL WHERE HTNumber = 'HT01'"))
    End Sub

    <Fact>
    Public Sub StoppedTerminalResumesItsCarton()
        ' Part 1 is packed in-process and the worker is stored in HTCTRL. The restarted run takes
        ' Part2 with no badge scan, then finishes, leaving carton 1 with no PACKCP rows and two
        ' label lines.
        Group.InProcess()
        ScanCarton1()
        gstrctCALNOREX.intIndex = 0 : fSearchPackCP(2)
        Using f As New CartonPackForm
            Expect(f, Part1, CartonPackForm.M5025_STATUS.DONE)
        End Using
        Exec("UPDATE HTCTRL SET EmplCode = '012345'")
        Assert.Equal(0, Run("LabelPrinting.exe", "HT01", Scan(Part2), Scan("OP192168001010"), Scan("C" & Crtn1), Scan("OCSHUTDOWN")))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKCP WHERE ItemCode = @p0", Crtn1))
        Assert.Equal(2, LabelFile(mstrDir).Length)
    End Sub

    ''' <summary>A resume counts the group's parts (its item-in codes), not its cartons.</summary>
    <Fact>
    Public Sub ResumeCountsTheGroupsParts()
        ' fMakeRecovery runs with the section set. The count is 3, for PART01, PART02 and PART03
        ' across both cartons, not 2 for the cartons.
        Group.InProcess()
        gstrctCALNOREX.strSectionID = "1" : gstrctCALNOREX.strSection = "SEC00001"
        Assert.Equal(0, fMakeRecovery(Gr))
        Assert.Equal(3, gstrctPPDisp.intNumOfItem)
    End Sub

    ''' <summary>The carton's plan rows get a location and serial; only one of two equal stock rows is reserved.</summary>
    <Fact>
    Public Sub CartonScanReservesOneStockRowPerPlanRow()
        ' Part 1 has two equal free rows (A0101 and A0102, 10 pieces each), but only 000123 goes
        ' to 5. SearchKey holds carton 1, and the group code yields Alratra, case and the carton
        ' range 00001 to 00002.
        Group.InProcess()
        ScanCarton1()
        Assert.Equal({"1", "A0101", "000123"}, {Value("SELECT PickFlag FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'"),
                     Value("SELECT StockLctn FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'"), Value("SELECT PlanSerial FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'")})
        Assert.Equal({"5", "3", "5", "3"}, {Status("000123"), Status("000124"), Status("000200"), Status("000300")})
        Assert.Equal(Crtn1, Value("SELECT SearchKey FROM HTCTRL"))
        Assert.Equal({Gr, "ABCDEFGHIJKLM", "1234567", "00001", "00002"},
                     {gstrctCALNOREX.strItemGr, gstrctPPDisp.strAlratra, gstrctPPDisp.strCaseNo, gstrctPPDisp.strCrtnFrom, gstrctPPDisp.strCrtnTo})
        Using f As New CartonScanForm
            ' A 24-character carton number gives NOTI, and a number that matches no plan gives
            ' NOTEXIST.
            Expect(f, "I" & Left(Crtn1, 24), CartonScanForm.M5010_STATUS.NOTI)
            Expect(f, "I" & Crtn2.Replace("A", "Z"), CartonScanForm.M5010_STATUS.NOTEXIST)
            Expect(f, "OCMENUBACK", CartonScanForm.M5010_STATUS.MENUBACK)
        End Using
    End Sub

    ''' <summary>Part labels are checked before anything is written; control codes lead to their screens.</summary>
    <Fact>
    Public Sub PackingChecksLabelsAndControlCodes()
        Group.InProcess()
        ScanCarton1()
        gstrctCALNOREX.intIndex = 0 : fSearchPackCP(2)
        Using f As New CartonPackForm
            ' The errors come in this order: wrong part NONG, 9 instead of 10 pieces QTYNG,
            ' unknown serial SRLNG, and unreserved serial 000124 LOCNG. The tag of another part's
            ' location gives NOTT. The final check that PACKCJ is empty shows that no scan here
            ' wrote a packed row.
            Expect(f, "P0000PART02AAZ00010000123", CartonPackForm.M5025_STATUS.NONG)
            Expect(f, "P0000PART01AAZ00009000123", CartonPackForm.M5025_STATUS.QTYNG)
            Expect(f, "P0000PART01AAZ00010000999", CartonPackForm.M5025_STATUS.SRLNG)
            Expect(f, "P0000PART01AAZ00010000124", CartonPackForm.M5025_STATUS.LOCNG)
            Expect(f, "TXXXA0201", CartonPackForm.M5025_STATUS.NOTT)
            Expect(f, "TXXXA0101", CartonPackForm.M5025_STATUS.SEARCH)
            Expect(f, "OCNEXTLCTN", CartonPackForm.M5025_STATUS.SEARCH)
            Expect(f, "OCNOTPACK", CartonPackForm.M5025_STATUS.NOTPACK)
            Expect(f, "OCALLCAN", CartonPackForm.M5025_STATUS.ALLCANCEL)
            Expect(f, "OCZEROOK", CartonPackForm.M5025_STATUS.ZEROOK)
        End Using
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKCJ"))
    End Sub

    <Fact>
    Public Sub MaterialInfoCodeIsTakenWithoutADbError()
        Group.InProcess()
        Using f As New CartonPackForm
            ' OCMTLINFO must leave both packing screens at INIT.
            Expect(f, "OCMTLINFO", CartonPackForm.M5025_STATUS.INIT)
        End Using
        Using f As New PackingForm
            Expect(f, "OCMTLINFO", PackingForm.M5027_STATUS.INIT)
        End Using
    End Sub

    <Fact>
    Public Sub F1ToF4ResortTheCarton()
        Group.InProcess()
        ScanCarton1()
        Using f As New CartonPackForm
            ' F2 moves A0101 into SortLctn2 and fills SortLctn1 with ??. F1 puts A0101 back in
            ' SortLctn1 and empties SortLctn2.
            Press(f, Keys.F2)
            Assert.Equal({"??", "A0101"}, {Value("SELECT SortLctn1 FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'"),
                                          Value("SELECT SortLctn2 FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'")})
            Press(f, Keys.F1)
            Assert.Equal({"A0101", ""}, {Value("SELECT SortLctn1 FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'"),
                                        Value("SELECT SortLctn2 FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'")})
        End Using
    End Sub

    ''' <summary>A carton with a delivery (D) row goes to delivery packing, where its D labels are checked.</summary>
    <Fact>
    Public Sub DeliveryCartonGoesToDeliveryPacking()
        Group.InProcess()
        Group.Delivery()
        ' After Group.Delivery, part 1 has a D row. Enter gives gintStatus 5 and shows that D row
        ' at A0101. A wrong part or a bare D label gives NONG, and the location tag gives SEARCH.
        ScanCarton1()
        Using f As New PackageDisplayForm
            Press(f, Keys.Return)
        End Using
        Assert.Equal(5, gintStatus)
        Assert.Equal({"D", "A0101", "PART000001AAZ"}, {gstrctPPDispPart.strItemInID, gstrctPPDispPart.strLocation, gstrctPPDispPart.strItemInCode})
        Using f As New PackingForm
            Expect(f, "D0000PART02AAZ00010000123", PackingForm.M5027_STATUS.NONG)
            Expect(f, "DXXX", PackingForm.M5027_STATUS.NONG)
            Expect(f, "TXXXA0101", PackingForm.M5027_STATUS.SEARCH)
        End Using
    End Sub

    ''' <summary>A D label that completes the location makes the PACKCJ row and leads to the parts/delivery label; then the carton goes on.</summary>
    <Fact>
    Public Sub DeliveryScanLeadsToPartsAndDeliveryLabel()
        Group.Delivery()
        Assert.Equal(0, Run("LabelPrinting.exe", "HT01", Scan("J012345"), Scan("I" & Crtn1), "{Return}", Scan("D0000PART01AAZ00010000123"),
                            Scan("OP192168001011"), Scan(Part2), Scan("OP192168001010"), Scan("C" & Crtn1), Scan("OCSHUTDOWN")))
        ' Left(l, 31) covers 2 + 13 + 5 + 6 + 5 characters, ending with the location. The parts
        ' label carries the part row 000124/A0102 and the delivery label carries 000123/A0101.
        Assert.Equal({"10PART000001AAZ00010000124A0102", "20PART000001AAZ00010000123A0101"}, LabelFile(mstrDir, "192168001011").Select(Function(l) Left(l, 31)))
        Assert.Equal({"7", "7"}, {Value("SELECT PickFlag FROM PACKCJ WHERE ItemInCode = 'PART000001AAZ'"), Status("000124")})
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKCP WHERE ItemCode = @p0", Crtn1))
    End Sub

    ''' <summary>F2 on delivery packing, confirmed with Enter: the moved stock is freed and carton packing follows (here cancelled).</summary>
    <Fact>
    Public Sub F2MarksDeliveryItemNotPackable()
        Group.Delivery()
        ' F2 and Enter free the moved stock 000123 back to status 3, and the carton packing that
        ' follows is cancelled with OCALLCAN.
        Assert.Equal(0, Run("LabelPrinting.exe", "HT01", Scan("J012345"), Scan("I" & Crtn1), "{Return}", "{F2}", "{Return}", Scan("OCALLCAN"), "{Return}", Scan("OCSHUTDOWN")))
        Assert.Equal("3", Status("000123"))
    End Sub

End Class

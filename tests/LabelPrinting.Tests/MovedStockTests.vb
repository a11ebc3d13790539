''' <summary>
''' Carton scan: a part whose PARTM code is D also gets its moved stock (STOCK Itemid D). Delivery packing and its resume
''' on that stock, one D label a stock row.
''' </summary>
Public Class MovedStockTests

    ''' <summary>Part 1 of carton 1 is moved (PARTM D).</summary>
    Public Sub New()
        Group.Reset()
        Group.InProcess()
        Exec("UPDATE PARTM SET LabelKB = 'D' WHERE ItemCode = 'PART000001AAZ'")
    End Sub

    ''' <summary>Stock row 000123 (4 pieces) becomes moved stock; with more, 000125 (6 pieces, A0103) too.</summary>
    Private Sub MovedStock(ByVal more As Boolean)
        If more Then Group.Stock("A0103", "000125", "PART000001AAZ", "00006")
        Exec("UPDATE STOCK SET Itemid = 'D' WHERE SerialNo IN ('000123', '000125')")
        Exec("UPDATE STOCK SET Qty = '00004' WHERE SerialNo = '000123'")
    End Sub

    ''' <summary>The part row gets 000124, moved stock is reserved up to its 10 pieces (one D row each), and packing goes to delivery packing.</summary>
    <Fact>
    Public Sub MovedStockGetsDRowsAndDeliveryPacking()
        MovedStock(True)
        ScanCarton1()
        Assert.Equal({"D A0101 000123 00004", "D A0103 000125 00006"},
                     {Value("SELECT CONCAT_WS(' ', PickFlag, StockLctn, PlanSerial, BunkatuJ) FROM PACKCP WHERE ItemInID = 'D' AND PlanSerial = '000123'"),
                      Value("SELECT CONCAT_WS(' ', PickFlag, StockLctn, PlanSerial, BunkatuJ) FROM PACKCP WHERE ItemInID = 'D' AND PlanSerial = '000125'")})
        Assert.Equal({"5", "5", "5", "5"}, {Status("000123"), Status("000125"), Status("000124"), Status("000200")})
        Using f As New PackageDisplayForm
            Press(f, Keys.Return)
        End Using
        Assert.Equal(5, gintStatus)
        Assert.Equal("D", gstrctPPDispPart.strItemInID)
    End Sub

    ''' <summary>Too little moved stock: no D row, and the part row and its stock are freed (fNotPackForDelv).</summary>
    <Fact>
    Public Sub TooLittleMovedStockFreesThePart()
        MovedStock(False)
        ScanCarton1()
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKCP WHERE ItemInID = 'D'"))
        Assert.Equal({"0", "?????"}, {Value("SELECT PickFlag FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'"),
                                     Value("SELECT StockLctn FROM PACKCP WHERE ItemInCode = 'PART000001AAZ'")})
        Assert.Equal({"3", "5"}, {Status("000124"), Status("000200")})
    End Sub

    ''' <summary>From the start: each D label adds to the part's packed count; the last completes the part and the carton goes on.</summary>
    <Fact>
    Public Sub MovedStockOnTwoRowsIsPackedLabelByLabel()
        MovedStock(True)
        Assert.Equal(0, Run("LabelPrinting.exe", "HT01", Scan("J012345"), Scan("I" & Crtn1), "{Return}", Scan("D0000PART01AAZ00004000123"),
                            Scan("D0000PART01AAZ00006000125"), Scan("OP192168001011"), Scan(Part2), Scan("OP192168001010"), Scan("C" & Crtn1), Scan("OCSHUTDOWN")))
        Assert.Equal("7", Value("SELECT GROUP_CONCAT(PickFlag) FROM PACKCJ WHERE ItemInCode = 'PART000001AAZ'"))
        Assert.Equal({"0", "0,0"}, {Value("SELECT COUNT(*) FROM STOCK WHERE SerialNo IN ('000123', '000125')"),
                                   Value("SELECT GROUP_CONCAT(AkiKB) FROM LOCATION WHERE Location IN ('A0101', 'A0103')")})
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKCP WHERE ItemCode = @p0", Crtn1))
    End Sub

    ''' <summary>Stopped after the first D label: the restart resumes delivery packing, and the second label completes the part.</summary>
    <Fact>
    Public Sub StoppedTerminalResumesDeliveryPacking()
        MovedStock(True)
        ScanCarton1()
        Using f As New PackageDisplayForm
            Press(f, Keys.Return)
        End Using
        Using f As New PackingForm
            Expect(f, "D0000PART01AAZ00004000123", PackingForm.M5027_STATUS.DONE)
        End Using
        Exec("UPDATE HTCTRL SET EmplCode = '012345'")
        Assert.Equal(0, Run("LabelPrinting.exe", "HT01", Scan("D0000PART01AAZ00006000125"), Scan("OP192168001011"), Scan(Part2),
                            Scan("OP192168001010"), Scan("C" & Crtn1), Scan("OCSHUTDOWN")))
        Assert.Equal("7", Value("SELECT GROUP_CONCAT(PickFlag) FROM PACKCJ WHERE ItemInCode = 'PART000001AAZ'"))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKCP WHERE ItemCode = @p0", Crtn1))
    End Sub

End Class

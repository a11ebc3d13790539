''' <summary>Issue 6, job 3: a part whose PARTM code is D also gets its moved stock (STOCK Itemid D) at the carton scan.</summary>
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

End Class

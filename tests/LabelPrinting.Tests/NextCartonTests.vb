''' <summary>From the start: the next carton's label screen after the parts label, and zero pick of a part that got no stock.</summary>
Public Class NextCartonTests

    Public Sub New()
        Group.Reset()
    End Sub

    ''' <summary>
    ''' Carton 1 holds only a delivery part; carton 2 is reserved. After the parts label the carton label screen of
    ''' carton 2 shows (closed with Enter), then carton 2 is packed.
    ''' </summary>
    <Fact>
    Public Sub PartsLabelLeadsToNextCartonLabel()
        Group.Delivery()
        Exec("UPDATE PACKCP SET PickFlag = '0', StockLctn = '?????', PlanSerial = '000009' WHERE TempSerial = '000009'")
        Exec("UPDATE PACKCP SET ItemCode = @p0, PickFlag = '1', StockLctn = 'A0201', PlanSerial = '000200' WHERE ItemInCode = 'PART000002BBZ'", Crtn2)
        Exec("UPDATE PACKCP SET PickFlag = '1', StockLctn = 'A0301', PlanSerial = '000300' WHERE ItemInCode = 'PART000003CCZ'")
        Exec("UPDATE STOCK SET ZaikoStatus = '5' WHERE SerialNo IN ('000200', '000300')")
        Assert.Equal(0, Run("LabelPrinting.exe", "HT01", Scan("J012345"), Scan("I" & Crtn1), "{Return}", Scan("D0000PART01AAZ00010000123"),
                            Scan("OP192168001011"), "{Return}", Scan(Part2), Scan("P0000PART03CCZ00003000300"), Scan("OP192168001010"),
                            Scan("C" & Crtn2), Scan("OCSHUTDOWN")))
        Assert.Equal("2", Value("SELECT COUNT(*) FROM PACKCJ WHERE ItemCode = @p0 AND PickFlag = '7'", Crtn2))
        Assert.Equal({"7", "7"}, {Status("000200"), Status("000300")})
    End Sub

    ''' <summary>Zero pick as the first packing of the run, on a part left at "?????": a PACKCJ row with no quantity.</summary>
    <Fact>
    Public Sub ZeroPickOfPartWithoutStock()
        Exec("DELETE FROM STOCK WHERE SerialNo = '000300'")
        Assert.Equal(0, Run("LabelPrinting.exe", "HT01", Scan("J012345"), Scan("I" & Crtn2), "{Return}", Scan("OCZEROOK"), "{Return}",
                            Scan("OP192168001010"), Scan("C" & Crtn2), Scan("OCSHUTDOWN")))
        Assert.Equal({"7", "00000", "?????"}, {Value("SELECT PickFlag FROM PACKCJ WHERE ItemCode = @p0", Crtn2),
                     Value("SELECT PackQtyJ FROM PACKCJ WHERE ItemCode = @p0", Crtn2), Value("SELECT StockLctn FROM PACKCJ WHERE ItemCode = @p0", Crtn2)})
    End Sub

End Class

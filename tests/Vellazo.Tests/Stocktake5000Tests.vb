''' <summary>Screen 5015 (006): stock-take of one location.</summary>
Public Class Stocktake5000Tests

    Public Sub New()
        Stock.Reset()
    End Sub

    ''' <summary>
    ''' A 25-character part label ending in serial 000001. Its item part is written the way the
    ''' program reads it, not as the stored code.
    ''' </summary>
    Private Const Part1 As String = "P6789123450AB100010000001"

    <Fact>
    Public Sub CountedPartsAreFoundAndTheTagFinishesTheLocation()
        ' The arguments are the terminal, the center and the location. After one part scan and the
        ' closing tag, serial 000001 stays 3, the unscanned 000002 and 000003 become 7, and 000004
        ' (status M) is left alone.
        Assert.Equal(0, Run("VELLAZO5000.exe", "HT04 C0001 A01L0001", Scan(Part1), Scan("TA01L0001")))
        Assert.Equal({"3", "7", "7", "M"}, {Status("000001"), Status("000002"), Status("000003"), Status("000004")})
        Assert.Equal("000002", Value("SELECT Qty FROM LOCATION WHERE Location = @p0", "L0001"))
        Assert.Equal("1234567890AB1", Value("SELECT ItemCode FROM LOCATION WHERE Location = @p0", "L0001"))
    End Sub

    <Fact>
    Public Sub NothingFoundIsConfirmedTwiceWithEnter()
        ' The tag alone, confirmed with two Returns, must leave the location's Qty at 000001.
        Assert.Equal(0, Run("VELLAZO5000.exe", "HT04 C0001 A01L0001", Scan("TA01L0001"), "{Return}", "{Return}"))
        Assert.Equal("000001", Value("SELECT Qty FROM LOCATION WHERE Location = @p0", "L0001"))
    End Sub

    <Fact>
    Public Sub PartAtAnotherLocationIsMovedHere()
        Item("000005", "P", "1234567890AB1", "3", "L0002")
        InProcess()
        ' The location being counted is set directly, with its count at zero.
        gstrctS5000.strCenterCode = "C0001" : gstrctS5000.strBhk = "A01" : gstrctS5000.strLocation = "L0001" : gstrctS5000.lngCntnumber = 0
        Using f As New frm5015
            Assert.Equal(0, Input(f, "P6789123450AB100010000005"))
            ' The same label is scanned twice, yet the stock moves to L0001 and lngCntnumber ends
            ' at 1.
            Assert.Equal(0, Input(f, "P6789123450AB100010000005"))
        End Using
        Assert.Equal("L0001", Value("SELECT Location FROM STOCK WHERE SerialNo = @p0", "000005"))
        Assert.Equal(1L, gstrctS5000.lngCntnumber)
    End Sub

End Class

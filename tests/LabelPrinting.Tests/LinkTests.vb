''' <summary>Link mode (APLINK.INI [Main] CreateAP=ON beside the program): the carton-label print marks the pallet rows.</summary>
Public Class LinkTests
    Implements IDisposable

    Public Sub New()
        Group.Reset()
        LinkMode("ON")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        LinkMode("OFF")
    End Sub

    ''' <summary>The pallet rows of carton 1's parts (as the linked pack instruction leaves them) get the packed serial and location.</summary>
    <Fact>
    Public Sub CartonLabelPrintMarksItsPalletRows()
        Exec("UPDATE PACKCP SET ItemID = 'B'")
        Exec("INSERT INTO PACKAP (Flag, PaletteID, ItemGr, ItemID, ItemCode, ItemInID, ItemInCode, TempSerial) VALUES " &
             "('0', 'A', @p0, 'B', @p1, 'P', 'PART000001AAZ', '000001'), ('0', 'A', @p0, 'B', @p1, 'P', 'PART000002BBZ', '000002')",
             Left(Gr, 20) & "20261201", Crtn1)
        Assert.Equal(0, Run("LabelPrinting.exe", "HT01", Scan("J012345"), Scan("I" & Crtn1), "{Return}",
                            Scan(Part1), Scan(Part2), Scan("OP192168001010"), Scan("C" & Crtn1), Scan("OCSHUTDOWN")))
        Assert.Equal("1000123A0101,1000200A0201", Value("SELECT GROUP_CONCAT(Flag, SerialNo, StockLctn ORDER BY ItemInCode) FROM PACKAP"))
    End Sub

End Class

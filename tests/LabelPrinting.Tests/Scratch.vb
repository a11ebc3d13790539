Public Class Scratch
    <Fact>
    Public Sub Dbg()
        Group.Reset()
        Group.InProcess()
        Exec("UPDATE PACKCP SET ItemInID = 'D', PickFlag = 'D', StockLctn = 'A0101', PlanSerial = '000123' WHERE ItemInCode = 'PART000001AAZ'")
        Plan(Crtn1, "PART000001AAZ", "000009", "00010")
        Exec("UPDATE PACKCP SET PickFlag = '1', StockLctn = 'A0102', PlanSerial = '000124' WHERE TempSerial = '000009'")
        Exec("UPDATE STOCK SET Itemid = 'D', ZaikoStatus = '5' WHERE SerialNo = '000123'")
        ScanCarton1()
        Using f As New PackageDisplayForm
            Press(f, Keys.Return)
        End Using
        Console.WriteLine("DISP0 [" & gstrctPPDispPart.strItemCode & "][" & gstrctPPDispPart.strItemInCode & "][" & gstrctPPDispPart.strSerial & "][" & gstrctPPDispPart.strLocation & "]")
        Using f As New PackingForm
            Dim r = Invoke(f, "fProcInput", "D0000PART01AAZ00010000123")
            Console.WriteLine("RESULT " & CStr(r) & " " & CStr(f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).First(Function(x) x.Name.EndsWith("status")).GetValue(f)))
        End Using
        Console.WriteLine("DISP [" & gstrctPPDispPart.strItemCode & "][" & gstrctPPDispPart.strItemInCode & "][" & gstrctPPDispPart.strSerial & "]")
        Console.WriteLine("OPEN " & fOpenPackCP("PACKCPKEY07", "UPD_KEY01", {"ItemCode", "ItemInCode", "PlanSerial"}, {gstrctPPDispPart.strItemCode, gstrctPPDispPart.strItemInCode, gstrctPPDispPart.strSerial}, True))
        Dim s As String = ""
        Console.WriteLine("CJ2 " & fMakePackCJ2("UPD_KEY01", s))
        Console.WriteLine("CJ " & Value("SELECT COUNT(*) FROM PACKCJ"))
        Assert.True(False)
    End Sub
End Class

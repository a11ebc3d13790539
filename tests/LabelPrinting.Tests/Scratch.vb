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
        Console.WriteLine("BEFORE " & Value("SELECT GROUP_CONCAT(CONCAT(ItemInID,':',ItemInCode,':',PickFlag,':',PlanSerial,':',TempSerial)) FROM PACKCP") & " / " & Value("SELECT GROUP_CONCAT(CONCAT(SerialNo,':',ZaikoStatus)) FROM STOCK"))
        Console.WriteLine("INP [" & gstrctPPDispPart.strItemInCode & "][" & gstrctPPDisp.strCrtnNo & "] " & fItemNotPack(gstrctPPDispPart.strItemInCode))
        Console.WriteLine("AFTER " & Value("SELECT GROUP_CONCAT(CONCAT(ItemInID,':',ItemInCode,':',PickFlag,':',PlanSerial,':',TempSerial)) FROM PACKCP") & " / " & Value("SELECT GROUP_CONCAT(CONCAT(SerialNo,':',ZaikoStatus)) FROM STOCK"))
        gstrctCALNOREX.intIndex = 0
        Console.WriteLine("SP " & CStr(fSearchPackCP(0)) & " CD " & fCheckDelivery(0) & " CK " & fCheckPackCP(gstrctCALNOREX.strItemGr, "0"))
        Console.WriteLine("DISP [" & gstrctPPDispPart.strItemCode & "][" & gstrctPPDispPart.strItemInCode & "][" & gstrctPPDispPart.strSerial & "][" & gstrctPPDispPart.strLocation & "][" & gstrctPPDisp.strCrtnNo & "]")
        Using f As New CartonPackForm
            Console.WriteLine("P2 " & CStr(Invoke(f, "fProcInput", Part2)) & " " & CStr(f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).First(Function(x) x.Name.EndsWith("status")).GetValue(f)))
        End Using
        Assert.True(False)
    End Sub
End Class

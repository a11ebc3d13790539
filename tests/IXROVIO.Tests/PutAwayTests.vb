''' <summary>frm2015: part labels checked against STOCK and counted; the location tag again writes them.</summary>
Public Class PutAwayTests

    <Fact>
    Public Sub LocationTagAgainWritesStockAndPackPlan()
        ' Only 000001 has a PACKPLAN row (status 10); 000003 is a Z row, and the run scans tag
        ' L0001, the three labels, then the same tag again.
        Load({Stock("000001", "0", "L0001"), Stock("000002", "0", "L0001"), Stock("000003", "0", "L0001", "Z"),
              "PACKPLAN|Status=10|PicsType=P1|Cstmid=A|CstmCode=C0001|Bhk=ABC|ItemID=P|ItemCode=12345ABCDXY01|TempSerial=000001|SerialNo=S00001|Alratra=AL1|CaseNo=C1"})
        ' 000002 has no PACKPLAN row, and another P label follows it
        Assert.Equal(0, Run("IXROVIO.exe", Terminal, Scan("J100001"), Scan("TABCL0001"), Scan(Label("000002")), Scan(Label("000001")),
                            Scan(Label("000003", "Z")), Scan("TABCL0001"), Scan("OCSHUTDOWN")))
        ' Each scanned serial, including 000002 without a plan row and the Z row, ends in status 3
        ' stamped with today, a four-character time and worker 100001.
        For Each s In {"000001", "000002", "000003"}
            Assert.Equal("3", Field("STOCK", "@SerialNo = " & s, "ZaikoStatus"))
            Assert.Equal(Now.ToString("yyyyMMdd"), Field("STOCK", "@SerialNo = " & s, "StockDate"))
            Assert.Equal(4, Field("STOCK", "@SerialNo = " & s, "StockTime").Length)
            Assert.Equal("100001", Field("STOCK", "@SerialNo = " & s, "StockEmp"))
        Next
        ' The plan row of 000001 moves from status 10 to 20 and takes the location and worker.
        Assert.Equal("20", Field("PACKPLAN", "@TempSerial = 000001", "Status"))
        Assert.Equal("L0001", Field("PACKPLAN", "@TempSerial = 000001", "StockLctn"))
        Assert.Equal("100001", Field("PACKPLAN", "@TempSerial = 000001", "StockEmp"))
    End Sub

    <Fact>
    Public Sub LabelsAreCheckedAgainstStockAndCounted()
        Load({Stock("000001", "0", "L0001"), Stock("000002", "0", "L0001"), Stock("000003", "3", "L0001"), Stock("000004", "5", "L0001"),
              Stock("000005", "7", "L0001"), Stock("000006", "0", "L0002"), Stock("000007", "0", "L0001", "Z")})
        ' The screen is driven in-process, so the globals a run would set are filled by hand and
        ' its log goes to HTERRLOG.TXT for Logged.
        gclsDB.fOpenDB("pics")
        gstrctKDHT.initialize() : gstrctP2000.initialize()
        gstrctPicsIni.strOutput_RALRINOR = "HTERRLOG.TXT"
        gstrctKDHT.strPackType = "P1" : gstrctKDHT.strCstmid = "A" : gstrctKDHT.strCstmCode = "C0001"
        gstrctP2000.strBhk = "ABC" : gstrctP2000.strCenterCode = "C01" : gstrctP2000.strLctnStart = "L0001"
        Dim f As New frm2015
        ' scan, then the status the screen is left in (frm2015.M2015_STATUS)
        For Each c In {({Label("000009"), 13}), ({Label("000003"), 7}), ({Label("000004"), 8}), ({Label("000005"), 6}),
                       ({Label("000006"), 5}), ({"PABC", 4}), ({Label("000001", "Q"), 4}), ({"TABCL0002", 10}),
                       ({Label("000001"), 14}), ({Label("000001"), 11})}
            ' Traced from the rows: 000009 has no STOCK row (13), statuses 3, 5 and 7 give 7, 8
            ' and 6, L0002 gives 5, PABC and a Q label give 4, tag L0002 gives 10, and 000001
            ' gives 14 then 11 when repeated.
            [Call](f, "btScanLib_OnScan", Scan(CStr(c(0))))
            Assert.Equal(CInt(c(1)), f.mint2015status)
        Next
        ' Only the first 000001 is counted; its repeat adds nothing.
        Assert.Equal(1, f.mintCnt)
        Assert.Equal(3, f.mintTotal)        'P and Z rows of the part at L0001 in status 0
        For Each m In {"2E38", "2E39", "2E37", "2E35", "2E32"}
            Assert.Equal(1, Logged(m))
        Next
        Assert.Equal(2, Logged("2E30"))
        ' No second tag scan is sent, so counting alone leaves 000001's STOCK status at 0.
        Assert.Equal("0", Field("STOCK", "@SerialNo = 000001", "ZaikoStatus"))
    End Sub

End Class

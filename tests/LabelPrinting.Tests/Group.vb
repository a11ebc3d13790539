Imports System.IO
Imports System.Reflection

''' <summary>
''' A group of program 5000 in the test database: cartons 1 and 2 of ALRATRA ABCDEFGHIJKLM, case 1234567. Carton 1
''' holds PART000001AAZ (10 pieces, stock A0101 and A0102) and PART000002BBZ (5, A0201); carton 2 PART000003CCZ (3, A0301).
''' Each part has its SPM row (carton type K01), which a resume reads, and the center its section.
''' </summary>
Module Group

    Public Const Gr As String = "ABCDEFGHIJKLM12345670000100002"
    Public Const Crtn1 As String = "ABCDEFGHIJKLM123456700001"
    Public Const Crtn2 As String = "ABCDEFGHIJKLM123456700002"
    ''' <summary>P labels: the part as printed (fBackDispItem turns 0000PART01 into PART000001), CL, Z, qty, serial.</summary>
    Public Const Part1 As String = "P0000PART01AAZ00010000123"
    Public Const Part2 As String = "P0000PART02BBZ00005000200"

    Public Sub Reset()
        Clear("HTCTRL", "HTTITLE", "PICSUSER", "PACKCP", "PACKCJ", "PACKAP", "STOCK", "LOCATION", "PARTM", "PACKPLAN", "SPM", "SECTION")
        Exec("INSERT INTO SECTION (CenterCode, SectionID, Section, Bhk) VALUES ('CT001', '1', 'SEC00001', 'B01')")
        Exec("INSERT INTO PICSUSER (EmplCode, EmplName) VALUES ('012345', 'TARO')")
        Exec("INSERT INTO HTTITLE (Country, PrgID, Title) VALUES ('001', '5000', 'LABEL')")
        Exec("INSERT INTO HTCTRL (HTNumber, Country, PackType, Cstmid, CstmCode) VALUES ('HT01', '001', 'P1', 'C', 'CST00001')")
        Plan(Crtn1, "PART000001AAZ", "000001", "00010")
        Plan(Crtn1, "PART000002BBZ", "000002", "00005")
        Plan(Crtn2, "PART000003CCZ", "000003", "00003")
        Stock("A0101", "000123", "PART000001AAZ", "00010")
        Stock("A0102", "000124", "PART000001AAZ", "00010")
        Stock("A0201", "000200", "PART000002BBZ", "00005")
        Stock("A0301", "000300", "PART000003CCZ", "00003")
    End Sub

    ''' <summary>A plan row of PACKCP, to pack (PickFlag 0, no location yet).</summary>
    Public Sub Plan(ByVal code As String, ByVal part As String, ByVal temp As String, ByVal qty As String)
        Exec("INSERT INTO PACKCP (PicsType, Cstmid, CstmCode, PickFlag, WKSumDate, ProductDate, Shift, Line, PackNo, ItemID, " &
             "ItemGr, ItemCode, ItemInID, ItemInCode, ItemInCodeDisp, PackQtyP, BunkatuJ, CenterCode, Bhk, StockLctn, PairLctn, " &
             "TempSerial, PartID) VALUES ('P1', 'C', 'CST00001', '0', '20261201', '2026120', '1', 'L1', '000001', 'C', @p0, @p1, " &
             "'P', @p2, @p3, @p4, @p4, 'CT001', 'B01', '?????', '?????', @p5, '1')", Gr, code, part, Left(part, 10), qty, temp)
        Exec("INSERT IGNORE INTO PARTM (PicsType, Cstmid, CstmCode, Bhk, Itemid, ItemCode, LabelKB) VALUES ('P1', 'C', 'CST00001', 'B01', 'P', @p0, 'P')", part)
        Exec("INSERT IGNORE INTO SPM (PicsType, CstmId, CstmCode, Msc, Pnt, Trm, Gr, PartNo, PartCL, PartZnc, PartID, CartonType) " &
             "VALUES ('P1', 'C', 'CST00001', 'ABCDEFG', 'HIJ', 'KLM', '45', @p0, @p1, @p2, '1', 'K01')", Left(part, 10), Mid(part, 11, 2), Mid(part, 13, 1))
    End Sub

    ''' <summary>Part 1 of carton 1 becomes a delivery part: moved stock (D row, A0101) and its part row (A0102).</summary>
    Public Sub Delivery()
        Exec("UPDATE PACKCP SET ItemInID = 'D', PickFlag = 'D', StockLctn = 'A0101', PlanSerial = '000123' WHERE ItemInCode = 'PART000001AAZ'")
        Plan(Crtn1, "PART000001AAZ", "000009", "00010")
        Exec("UPDATE PACKCP SET PickFlag = '1', StockLctn = 'A0102', PlanSerial = '000124' WHERE TempSerial = '000009'")
        Exec("UPDATE STOCK SET Itemid = 'D', ZaikoStatus = '5' WHERE SerialNo = '000123'")
    End Sub

    ''' <summary>A free stock row (status 3) and its location.</summary>
    Public Sub Stock(ByVal lctn As String, ByVal serial As String, ByVal part As String, ByVal qty As String)
        Exec("INSERT INTO STOCK (PicsType, Cstmid, CstmCode, CenterCode, Bhk, Location, SerialNo, Itemid, ItemCode, Qty, ZaikoStatus) " &
             "VALUES ('P1', 'C', 'CST00001', 'CT001', 'B01', @p0, @p1, 'P', @p2, @p3, '3')", lctn, serial, part, qty)
        Exec("INSERT INTO LOCATION (CenterCode, Bhk, Location, Product, Qty, AkiKB) VALUES ('CT001', 'B01', @p0, '202612', @p1, '1')",
             lctn, "0" & qty)
    End Sub

    Public Function Status(ByVal serial As String) As String
        Return Value("SELECT ZaikoStatus FROM STOCK WHERE SerialNo = @p0", serial)
    End Function

    ''' <summary>The code as terminal HT01 of worker 012345, in this process, against the test database.</summary>
    Public Sub InProcess()
        UseTestDb()
        gstrctKDHT.initialize()
        gstrctKDHT.strHdNo = "HT01" : gstrctKDHT.strPrgID = "5000" : gstrctKDHT.strUserNo = "012345"
        gstrctKDHT.strPackType = "P1" : gstrctKDHT.strCstmid = "C" : gstrctKDHT.strCstmCode = "CST00001"
    End Sub

    ''' <summary>Calls a screen's own private method, e.g. fProcInput with a scan whose check character is taken off.</summary>
    Public Function Invoke(ByVal form As Form, ByVal name As String, ParamArray args() As Object) As Object
        Return form.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).Invoke(form, args)
    End Function

    ''' <summary>The scan is taken (fProcInput gives 0) and leaves the screen's status (mint5xxxstatus) at status.</summary>
    Public Sub Expect(ByVal form As Form, ByVal data As String, ByVal status As Integer)
        Assert.Equal(0, CInt(Invoke(form, "fProcInput", data)))
        Assert.Equal(status, CInt(form.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).
                                  First(Function(x) x.Name.EndsWith("status")).GetValue(form)))
    End Sub

    ''' <summary>Presses a key on the screen (its KeyDown handler).</summary>
    Public Sub Press(ByVal form As Form, ByVal key As Keys)
        Dim m = form.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(x) x.Name.EndsWith("_KeyDown"))
        m.Invoke(form, {form, New KeyEventArgs(key)})
    End Sub

    ''' <summary>Scans the carton label of carton 1 on CartonScanForm: its stock is reserved.</summary>
    Public Sub ScanCarton1()
        Using f As New CartonScanForm
            Expect(f, "I" & Crtn1, CartonScanForm.M5010_STATUS.DONE)
        End Using
    End Sub

    ''' <summary>The label file written beside the program for printer 192.168.001.010 and terminal HT01.</summary>
    Public Function LabelFile(ByVal dir As String, Optional ByVal printer As String = "192168001010") As String()
        Return File.ReadAllLines(Path.Combine(dir, "FTP", printer & "HT01.DAT"))
    End Function

End Module

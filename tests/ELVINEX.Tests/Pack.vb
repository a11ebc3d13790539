Imports System.IO
Imports System.Reflection

''' <summary>A carton of program 2000 in the test database, and a screen's own input and key steps.</summary>
Module Pack

    ''' <summary>Group MSC0001+PNT+TRM, case LOT0101, carton 00001 (ItemGr), and its carton code (PACKCP.ItemCode).</summary>
    Public Const Group As String = "MSC0001PNTTRMLOT01010000100001"
    Public Const Carton As String = "MSC0001PNTTRMLOT010100001"
    Public Const Badge As String = "J123456"
    Public Const Sect As String = "GC0001AS01"

    ''' <summary>Empties the tables, puts the worker TARO, the title of program 2000, the section and its parts.</summary>
    Public Sub Reset()
        Clear("HTCTRL", "HTTITLE", "PICSUSER", "SECTION", "PARTM", "STOCK", "PACKCP", "PACKCJ", "PACKAP", "LOCATION", "PACKPLAN", "TRANS", "PLAN", "SPM", "SUBSPM")
        Exec("INSERT INTO PICSUSER (EmplCode, EmplName) VALUES ('123456', 'TARO')")
        Exec("INSERT INTO HTTITLE (Country, PrgID, Title) VALUES ('001', '2000', 'ELVINEX PACK')")
        Exec("INSERT INTO SECTION (CenterCode, SectionID, Section, Name, Bhk) VALUES ('C0001', 'A', 'S01', 'SECTION ONE', 'B01')")
        Exec("INSERT INTO PARTM VALUES ('P1','C','CST01','B01','P','9000000001AB1','P'), ('P1','C','CST01','B01','P','9000000002AB1','P')")
    End Sub

    ''' <summary>One package of the carton as fMakePackCP leaves it: part (10 + CL + Z), its location and plan serial, 10 pieces.</summary>
    Public Sub Part(ByVal code As String, ByVal lctn As String, ByVal serial As String, Optional ByVal id As String = "P",
                    Optional ByVal pair As String = Nothing)
        Exec("INSERT INTO PACKCP (HandyNo, PicsType, Cstmid, CstmCode, PickFlag, ItemID, ItemGr, ItemCode, ItemCodeDisp, ItemInID, " &
             "ItemInCode, ItemInCodeDisp, PackQtyP, PackQtyJ, CaseQty, CenterCode, Bhk, SortLctn1, DisplayLctn, PairLctn, StockLctn, " &
             "PlanSerial, PartID, BunkatuJ) VALUES ('HT01', 'P1', 'C', 'CST01', '1', 'Z', @p0, @p1, @p1, @p2, @p3, @p4, '00010', '00000', " &
             "'00001', 'C0001', 'B01', @p5, @p5, @p7, @p5, @p6, 'P1', '00010')", Group, Carton, id, code, Left(code, 5) & "-" & Mid(code, 6), lctn, serial,
             If(pair, lctn))
        Exec("INSERT INTO STOCK (PicsType, Cstmid, CstmCode, CenterCode, Bhk, Location, SerialNo, Itemid, ItemCode, Qty, ZaikoStatus) " &
             "VALUES ('P1', 'C', 'CST01', 'C0001', 'B01', @p0, @p1, @p2, @p3, '00010', '5')", lctn, serial, id, code)
    End Sub

    ''' <summary>The two packages of carton 00001.</summary>
    Public Sub Parts()
        Part("9000000001AB1", "A0101", "S00001")
        Part("9000000002AB1", "A0102", "S00002")
    End Sub

    ''' <summary>
    ''' The section's plan as the host leaves it for fMakePackCP, and the terminal's row (HTCTRL PackType, Cstmid and CstmCode,
    ''' which frm2015 needs): the parts in each carton from 00001, in stock (status 3) at A0c0n with serial S000(c-1)n.
    ''' </summary>
    Public Sub Plan(Optional ByVal parts As String = "9000000001,9000000002", Optional ByVal cartons As Integer = 1)
        Dim last As String = CStr(cartons).PadLeft(5, "0"c)
        Exec("UPDATE SECTION SET Hinmei = 'MSC0001PNTTRMLOT0101', YYYYMMDD = '20240101', YYYYMMDDS = '202401011', CartonFrom = '00001', " &
             "CartonTo = @p0, Line = 'L1', OffDate = '0101', OffTime = '0800', Seq = 'PK0001'", last)
        Exec("INSERT INTO TRANS VALUES ('20240101', 'A', 'S01', 'A', 'MSC000101', '', @p0, 'Z')", "MSC00010100001" & last)
        Exec("INSERT INTO HTCTRL (HTNumber, Country, PackType, Cstmid, CstmCode) VALUES ('HT01', '001', 'P1', 'C', 'CST01')")
        Exec("INSERT INTO PLAN (PicsType, CstmId, CstmCode, Line, Msc, Pnt, Trm, Lot, Gr, Seq, YYYYMMDD, YYYYMMDDS, OffDate, OffTime, PackSeq, " &
             "CenterCode) VALUES ('P1', 'C', 'CST01', 'L1', 'MSC0001', 'PNT', 'TRM', 'LOT', '01', '01', '20240101', '202401011', '0101', '0800', 'PK0001', 'C0001')")
        For Each p In parts.Split(","c)
            For Each t In {"SPM", "SUBSPM"}
                Exec("INSERT INTO " & t & " (YYYYMMDD, PicsType, CstmId, CstmCode, Msc, Pnt, Trm, Gr, CartonFrom, CartonTo, PartNo, PartID, PartCL, " &
                     "PartZnc, CenterCode, CartonTume, CartonType) VALUES ('20240101', 'P1', 'C', 'CST01', 'MSC0001', 'PNT', 'TRM', '01', '00001', " &
                     "@p1, @p0, 'P1', 'AB', '1', 'C0001', '00010', 'T01')", p, last)
            Next
            Exec("INSERT IGNORE INTO PARTM VALUES ('P1', 'C', 'CST01', 'B01', 'P', @p0, 'P')", p & "AB1")
            For c As Integer = 1 To cartons
                Exec("INSERT INTO PACKPLAN (PicsType, Cstmid, CstmCode, CenterCode, Date, Line, Alratra, CaseNo, CartonNo, ItemID, ItemCode, Bhk, " &
                     "Product, Tume, CaseType, PartID, BunkatuJ) VALUES ('P1', 'C', 'CST01', 'C0001', '202401011', 'L1', 'MSC0001PNTTRM', 'LOT0101', " &
                     "@p1, 'P', @p0, 'B01', '20240101', '00010', 'T01', 'P1', '00010')", p & "AB1", CStr(c).PadLeft(5, "0"c))
                Exec("INSERT INTO STOCK (PicsType, Cstmid, CstmCode, CenterCode, Bhk, Location, SerialNo, Itemid, ItemCode, Qty, ZaikoStatus, CartonType) " &
                     "VALUES ('P1', 'C', 'CST01', 'C0001', 'B01', @p0, @p1, 'P', @p2, '00010', '3', 'T01')", "A0" & c & "0" & Right(p, 1),
                     "S000" & (c - 1) & Right(p, 1), p & "AB1")
            Next
        Next
    End Sub

    ''' <summary>The plan of carton 00001 with its one part moved by delivery (PARTM D): its D lot D00001 of 10 in stock at D0101.</summary>
    Public Sub Delivery()
        Plan("9000000001")
        Exec("UPDATE PARTM SET LabelKB = 'D' WHERE ItemCode = '9000000001AB1'")
        Exec("INSERT INTO STOCK (PicsType, Cstmid, CstmCode, CenterCode, Bhk, Location, SerialNo, Itemid, ItemCode, Qty, ZaikoStatus) " &
             "VALUES ('P1', 'C', 'CST01', 'C0001', 'B01', 'D0101', 'D00001', 'D', '9000000001AB1', '00010', '3')")
        Exec("INSERT INTO LOCATION (CenterCode, Bhk, Location, Product, Qty) VALUES ('C0001', 'B01', 'D0101', '202401', '00012')")
    End Sub

    ''' <summary>The program's label folder (FTP/ beside it), emptied.</summary>
    Public Function EmptyLabelDir() As String
        Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FTP") & "/"
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Return dir
    End Function

    ''' <summary>Points the program's code at the test database as terminal HT01 of worker 123456 on the carton's section.</summary>
    Public Sub InProcess()
        UseTestDb()
        gstrctKDHT.initialize()
        gstrctKDHT.strHdNo = "HT01" : gstrctKDHT.strPrgID = "2000" : gstrctKDHT.strUserNo = "123456"
        gstrctKDHT.strPackType = "P1" : gstrctKDHT.strCstmid = "C" : gstrctKDHT.strCstmCode = "CST01"
        gstrctCALNOREX.initialize()
        gstrctCALNOREX.strItemGr = Group : gstrctCALNOREX.strCenterCode = "C0001" : gstrctCALNOREX.strBhk = "B01"
        gstrctCALNOREX.strSectionID = "A" : gstrctCALNOREX.strSection = "S01"
        gstrctPPDisp.initialize()
        gstrctPPDisp.strCrtnNo = "00001" : gstrctPPDisp.strCrtnFrom = "00001" : gstrctPPDisp.strCrtnTo = "00001"
        gstrctPPDisp.strAlratra = "MSC0001PNTTRM" : gstrctPPDisp.strCaseNo = "LOT0101"
        gstrctPPDispPart.initialize()
    End Sub

    ''' <summary>Calls the screen's own fProcInput with a scan whose check character is already taken off.</summary>
    Public Function Input(ByVal form As Form, ByVal data As String) As Integer
        Return CInt(form.GetType().GetMethod("fProcInput", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {data}))
    End Function

    ''' <summary>The scan is taken (fProcInput gives 0) and leaves the screen's status (mint20x0status) at status.</summary>
    Public Sub Expect(ByVal form As Form, ByVal data As String, ByVal status As Integer)
        Assert.Equal(0, Input(form, data))
        Assert.Equal(status, form.GetType().GetFields().First(Function(x) x.Name.EndsWith("status")).GetValue(form))
    End Sub

    ''' <summary>Presses a key on the screen (its own KeyDown handler) and gives the status it leaves.</summary>
    Public Function Press(ByVal form As Form, ByVal key As Keys) As Integer
        gintStatus = -1
        For Each m In form.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(x) x.Name.EndsWith("_Activated") OrElse x.Name.EndsWith("_KeyDown")).OrderBy(Function(x) x.Name.EndsWith("_KeyDown"))
            m.Invoke(form, {form, If(m.Name.EndsWith("_KeyDown"), New KeyEventArgs(key), EventArgs.Empty)})
        Next
        Return gintStatus
    End Function

End Module

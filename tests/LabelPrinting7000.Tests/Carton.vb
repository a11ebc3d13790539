Imports System.IO
Imports System.Reflection

''' <summary>
''' Carton 00001 of program 7000 in the test database (case 0010101 of MSC0001PNTTRM): part 912345678901A (10 pieces,
''' stock S00001 at A0101) and part 987654321002B (5, S00002 at A0102), both still to pick.
''' </summary>
Module Carton

    Public Const Gr As String = "MSC0001PNTTRM00101010000100001"
    Public Const Code As String = "MSC0001PNTTRM001010100001"
    ''' <summary>P labels: part as printed, CL, Z, qty, serial.</summary>
    Public Const Part1 As String = "P912345678901A00010S00001"
    Public Const Part2 As String = "P987654321002B00005S00002"
    Public ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory

    Public Sub Reset()
        Clear("HTCTRL", "HTTITLE", "PICSUSER", "PACKCP", "PACKCJ", "PACKAP", "STOCK", "LOCATION")
        Exec("INSERT INTO PICSUSER (EmplCode, EmplName) VALUES ('012345', 'TARO')")
        Exec("INSERT INTO HTTITLE (Country, PrgID, Title) VALUES ('001', '7000', 'PACKING')")
        Exec("INSERT INTO HTCTRL (HTNumber, Country) VALUES ('HT14', '001')")
        Plan("912345678901A", "T00001", "00010", "S00001", "A0101")
        Plan("987654321002B", "T00002", "00005", "S00002", "A0102")
        For Each d In {"FTP", "DATA"}
            If Directory.Exists(Path.Combine(Dir, d)) Then Directory.Delete(Path.Combine(Dir, d), True)
        Next
    End Sub

    ''' <summary>A PACKCP row to pick (PickFlag 0) and its free stock row (status 3).</summary>
    Public Sub Plan(ByVal part As String, ByVal temp As String, ByVal qty As String, ByVal serial As String, ByVal lctn As String)
        Exec("INSERT INTO PACKCP (PicsType, Cstmid, CstmCode, PickFlag, ItemID, ItemGr, ItemCode, ItemInID, ItemInCode, " &
             "ItemInCodeDisp, PackQtyP, BunkatuJ, CenterCode, Bhk, TempSerial, Line) VALUES ('P1', '1', 'CST00001', '0', 'C', " &
             "@p0, @p1, 'P', @p2, @p3, @p4, @p4, 'C0001', 'B01', @p5, 'L1')", Gr, Code, part, Left(part, 10) & " " & Mid(part, 11), qty, temp)
        Lot(part, qty, serial, lctn)
    End Sub

    ''' <summary>A free stock row (status 3) of the part.</summary>
    Public Sub Lot(ByVal part As String, ByVal qty As String, ByVal serial As String, ByVal lctn As String)
        Exec("INSERT INTO STOCK (PicsType, Cstmid, CstmCode, CenterCode, Bhk, Location, SerialNo, Itemid, ItemCode, Qty, ZaikoStatus) " &
             "VALUES ('P1', '1', 'CST00001', 'C0001', 'B01', @p0, @p1, 'P', @p2, @p3, '3')", lctn, serial, part, qty)
    End Sub

    ''' <summary>The group's PACKAP row of part 912345678901A as the carton's start reserves it (S00001 at A0101): the stock search reads it.</summary>
    Public Sub PlanAP()
        Exec("INSERT INTO PACKAP (PaletteID, ItemGr, ItemID, ItemCode, ItemInID, ItemInCode, TempSerial, PlanSerial, PicsType, Cstmid, " &
             "CstmCode, CenterCode, Bhk, StockLctn, BunkatuJ) SELECT 'A', ItemGr, ItemID, ItemCode, ItemInID, ItemInCode, TempSerial, " &
             "'S00001', PicsType, Cstmid, CstmCode, CenterCode, Bhk, 'A0101', BunkatuJ FROM PACKCP WHERE ItemInCode = '912345678901A'")
    End Sub

    Public Function Row(ByVal column As String, ByVal part As String) As String
        Return Value("SELECT " & column & " FROM PACKCP WHERE ItemInCode = @p0", part)
    End Function

    Public Function Stock(ByVal serial As String) As String
        Return Value("SELECT ZaikoStatus FROM STOCK WHERE SerialNo = @p0", serial)
    End Function

    ''' <summary>The code as terminal HT14 of worker 012345, in this process, against the test database.</summary>
    Public Sub InProcess()
        UseTestDb()
        gstrctKDHT.initialize()
        gstrctKDHT.strHdNo = "HT14" : gstrctKDHT.strPrgID = "7000" : gstrctKDHT.strUserNo = "012345"
        gstrctOMData.initialize()
    End Sub

    ''' <summary>Calls a screen's own method, e.g. fProcInput with a scan whose check character is taken off.</summary>
    Public Function Invoke(ByVal form As Form, ByVal name As String, ParamArray args() As Object) As Object
        Return form.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).Invoke(form, args)
    End Function

    ''' <summary>The scan is taken (fProcInput gives 0) and leaves the screen's status (mint7xxxstatus) at status.</summary>
    Public Sub Expect(ByVal form As Form, ByVal data As String, ByVal status As Integer)
        Assert.Equal(0, CInt(Invoke(form, "fProcInput", data)))
        Assert.Equal(status, CInt(form.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).
                                  First(Function(x) x.Name.EndsWith("status")).GetValue(form)))
    End Sub

    ''' <summary>Attaches the screen to the scanner, as its Activated handler does.</summary>
    Public Sub Activate(ByVal form As Form)
        Dim m = form.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(x) x.Name.EndsWith("_Activated"))
        m.Invoke(form, {form, EventArgs.Empty})
    End Sub

    ''' <summary>Presses a key on the screen (its KeyDown handler).</summary>
    Public Sub Press(ByVal form As Form, ByVal key As Keys)
        Dim m = form.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(x) x.Name.EndsWith("_KeyDown"))
        m.Invoke(form, {form, New KeyEventArgs(key)})
    End Sub

    ''' <summary>A screen of program 7000 whose name 007 also uses (PackageDisplayForm, LabelPrintForm2).</summary>
    Public Function Screen7000(ByVal name As String) As Form
        Return CType(Activator.CreateInstance(GetType(PickConfirmForm).Assembly.GetType("LabelPrinting." & name)), Form)
    End Function

    ''' <summary>Starts the carton on PackingScreenForm (stock reserved) and shows its first part.</summary>
    Public Sub StartCarton()
        Using f As New PackingScreenForm
            Expect(f, "I" & Code, PackingScreenForm.M7014_STATUS.DONE)
        End Using
        gstrctCALNOREX.intIndex = 0
        Assert.Equal(0, fSrchPackCP4Ohmono(2))
    End Sub

End Module

Imports System.Reflection

''' <summary>A carton of program 6000 in the test database, its labels, and a screen's own input step.</summary>
Module Carton

    ''' <summary>The carton key: Alratra A001, Msc MSC, Pnt PNT, Trm TRM, case 0000001, carton 00007.</summary>
    Public Const Key As String = "A001MSCPNTTRM000000100007"
    Public Const Label As String = "C" & Key

    ''' <summary>Empties the tables, puts the worker TARO (J012345) and the title of program 6000.</summary>
    Public Sub Reset()
        Clear("HTCTRL", "HTTITLE", "PICSUSER", "PACKCJ")
        Exec("INSERT INTO PICSUSER (EmplCode, EmplName) VALUES (@p0, @p1)", "012345", "TARO")
        Exec("INSERT INTO HTTITLE (Country, PrgID, Title) VALUES (@p0, @p1, @p2)", "001", "6000", "CARTON CHECK")
    End Sub

    ''' <summary>One package of the carton: its part (10 + CL 2 + Z 1), plan serial, serial, quantity, location.</summary>
    Public Sub Part(ByVal code As String, ByVal plan As String, ByVal serial As String,
                    Optional ByVal qty As String = "00010", Optional ByVal lctn As String = "A1030")
        Exec("INSERT INTO PACKCJ (ItemCode, ItemInCode, PlanSerial, SerialNo, PickFlag, PackQtyJ, StockLctn, ItemInCodeDisp, ItemInID) " &
             "VALUES (@p0, @p1, @p2, @p3, '0', @p4, @p5, @p6, '1')", Key, code, plan, serial, qty, lctn, Left(code, 10) & "-" & Mid(code, 11, 2))
    End Sub

    Public Function Flag(ByVal plan As String) As String
        Return Value("SELECT PickFlag FROM PACKCJ WHERE PlanSerial = @p0", plan)
    End Function

    ''' <summary>Calls the screen's own fProcInput with a scan whose check character is already taken off.</summary>
    Public Function Input(ByVal form As Form, ByVal data As String) As Integer
        Return CInt(form.GetType().GetMethod("fProcInput", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {data}))
    End Function

    ''' <summary>The scan is taken (fProcInput gives 0) and leaves the screen's status (mint60x0status) at status.</summary>
    Public Sub Expect(ByVal form As Form, ByVal data As String, ByVal status As Integer)
        Assert.Equal(0, Input(form, data))
        Assert.Equal(status, form.GetType().GetFields().First(Function(x) x.Name.EndsWith("status")).GetValue(form))
    End Sub

    ''' <summary>Points the program's code at the test database as terminal HT01 of worker 012345.</summary>
    Public Sub InProcess()
        UseTestDb()
        gstrctKDHT.initialize()
        gstrctKDHT.strHdNo = "HT01" : gstrctKDHT.strPrgID = "6000" : gstrctKDHT.strUserNo = "012345"
    End Sub

End Module

Imports System.Reflection

''' <summary>A location A01-L0001 with stock of the terminal HT04's customer, and a screen's own input step.</summary>
Module Stock

    Public Sub Reset()
        ' All six tables are emptied, so every test starts from the same location and stock.
        Clear("HTCTRL", "HTTITLE", "PICSUSER", "RL2RL", "STOCK", "LOCATION")
        ' One statement adds two HTTITLE rows, for programs 3000 and 5000, reusing @p0 and @p2.
        ' Both programs get the title "STOCK".
        Exec("INSERT INTO HTTITLE (Country, PrgID, Title) VALUES (@p0, @p1, @p2), (@p0, @p3, @p2)", "001", "3000", "STOCK", "5000")
        Exec("INSERT INTO PICSUSER (EmplCode, EmplName) VALUES (@p0, @p1)", "012345", "TARO")
        ' RL2RL links Bhk A01 to center C0001, the same pair the LOCATION and STOCK rows use.
        Exec("INSERT INTO RL2RL (Bhk, CenterCode) VALUES (@p0, @p1)", "A01", "C0001")
        ' HT04 starts at Country 000 so the start-up tests can check that it is changed to 001.
        ' Its pack type and customer match every STOCK row.
        Exec("INSERT INTO HTCTRL (HTNumber, Country, PackType, Cstmid, CstmCode) VALUES (@p0, @p1, @p2, @p3, @p4)", "HT04", "000", "01", "1", "CUST0001")
        ' The location starts with quantity 000000, and the stock-take tests read this Qty
        ' afterwards.
        Exec("INSERT INTO LOCATION (CenterCode, Bhk, Location, Product, Qty) VALUES (@p0, @p1, @p2, @p3, @p4)", "C0001", "A01", "L0001", "200603", "000000")
        ' The four serials have statuses 3, 3, 5 and M. The first two share item 1234567890AB1.
        Item("000001", "P", "1234567890AB1", "3")
        Item("000002", "P", "1234567890AB1", "3")
        Item("000003", "Z", "99999999990X2", "5")
        Item("000004", "P", "1111111111AA1", "M")
    End Sub

    Public Sub Item(ByVal serial As String, ByVal id As String, ByVal code As String, ByVal status As String, Optional ByVal lctn As String = "L0001")
        ' Every row has the same customer, center and Bhk as HT04. Only the serial, item, status
        ' and location change, and the location defaults to L0001.
        Exec("INSERT INTO STOCK (PicsType, Cstmid, CstmCode, CenterCode, Bhk, Location, SerialNo, Itemid, ItemCode, ZaikoStatus) " &
             "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)", "01", "1", "CUST0001", "C0001", "A01", lctn, serial, id, code, status)
    End Sub

    Public Function Status(ByVal serial As String) As String
        Return Value("SELECT ZaikoStatus FROM STOCK WHERE SerialNo = @p0", serial)
    End Function

    ''' <summary>Points the program's code at the test database as terminal HT04 of the stock's customer.</summary>
    Public Sub InProcess()
        UseTestDb()
        gstrctKDHT.initialize()
        ' These globals repeat HT04's HTCTRL row, so in-process searches match the STOCK rows made
        ' by Item.
        gstrctKDHT.strHdNo = "HT04" : gstrctKDHT.strPackType = "01" : gstrctKDHT.strCstmid = "1" : gstrctKDHT.strCstmCode = "CUST0001"
    End Sub

    ''' <summary>Calls the screen's own fProcInput with a scan whose check character is taken off.</summary>
    Public Function Input(ByVal form As Form, ByVal data As String) As Integer
        ' fProcInput is private, so it is found by reflection. Its Integer result comes back
        ' through CInt.
        Return CInt(form.GetType().GetMethod("fProcInput", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {data}))
    End Function

    Public Function State(ByVal form As Form) As Integer
        ' GetFields without flags returns public fields, instance or Shared. The first one whose
        ' name ends in "status" is read and turned into Integer, so tests compare it with CInt of
        ' the enum.
        Return CInt(form.GetType().GetFields().First(Function(x) x.Name.EndsWith("status")).GetValue(form))
    End Function

End Module

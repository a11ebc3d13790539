Imports System.IO
Imports System.Reflection

''' <summary>
''' Program 2000's data for a test: btload makes the dictionary and data files anew in ./pics, where the
''' program's PICS.INI points, and the rows are read back through the program's own clsDBAccess.
''' </summary>
Public Module Pics

    Public Const Terminal As String = "HT01"
    Public Const Part As String = "ABCD12345XY01"       'on the label; STOCK.ItemCode is 12345ABCDXY01

    Private ReadOnly Base As String() = {
        "HTCTRL|HTNumber=HT01|Country=001|EmplCode=100001|PackType=P1|Cstmid=A|CstmCode=C0001",
        "HTTITLE|Country=001|PrgID=2000|Title=Put away",
        "PICSUSER|EmplCode=100001|EmplName=Taro",
        "PICSUSER|EmplCode=100002|EmplName=Hanako",
        "RL2RL|Bhk=ABC|CenterCode=C01"}

    ''' <summary>Loads the base rows (less those of the tables left out) and these rows; empties the input log.</summary>
    Public Sub Load(ByVal rows As String(), ParamArray without() As String)
        File.WriteAllLines("rows.txt", Base.Where(Function(r) Not without.Contains(r.Split("|"c)(0))).Concat(rows))
        Using p = Process.Start(New ProcessStartInfo("./btload", "btrieve.def pics rows.txt") With {.UseShellExecute = False})
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
        File.Delete("HTERRLOG.TXT")
    End Sub

    ''' <summary>A STOCK row of the test part at branch ABC.</summary>
    Public Function Stock(ByVal serial As String, ByVal status As String, ByVal location As String, Optional ByVal item As String = "P") As String
        Return "STOCK|PicsType=P1|Cstmid=A|CstmCode=C0001|CenterCode=C01|Bhk=ABC|Location=" & location &
               "|Itemid=" & item & "|ItemCode=12345ABCDXY01|SerialNo=" & serial & "|ZaikoStatus=" & status
    End Function

    ''' <summary>A part label (25 characters): item id, part, five fillers, serial.</summary>
    Public Function Label(ByVal serial As String, Optional ByVal item As String = "P") As String
        Return item & Part & "00000" & serial
    End Function

    ''' <summary>A field of the first row the search condition finds, trimmed, or Nothing.</summary>
    Public Function Field(ByVal table As String, ByVal where As String, ByVal name As String) As String
        Dim db As New clsDBAccess
        db.fOpenDB("pics")
        Try
            If db.fGetData(table, table & If(table = "PACKPLAN", "KEY07", "KEY00"), where, "T") <= 0 Then Return Nothing
            Return RTrim(CStr(db.Extended("T").Item(name)))
        Finally
            db.fCloseRecord("T")
        End Try
    End Function

    ''' <summary>The input log's lines with this message number.</summary>
    Public Function Logged(ByVal msg As String) As Integer
        If Not File.Exists("HTERRLOG.TXT") Then Return 0
        Return File.ReadAllLines("HTERRLOG.TXT").Count(Function(l) l.Contains("RALRINOR" & msg))
    End Function

    ''' <summary>Calls a screen's own private routine, as its events do.</summary>
    Public Function [Call](ByVal form As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return form.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Function

End Module

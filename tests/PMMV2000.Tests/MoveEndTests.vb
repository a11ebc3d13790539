Imports System.Reflection

''' <summary>PMMV2000: moves M1 (two items) and M2 (one item) printed (MoveStat 30) on terminal HT01, worker 012345.</summary>
Public Class MoveEndTests

    ''' <summary>
    ''' Each move number is 13 characters long. The constructor cuts every item string at character
    ''' 13 to get the move number back.
    ''' </summary>
    Private Const M1 As String = "0120250101001"
    Private Const M2 As String = "0120250101002"

    Public Sub New()
        ' The tables are cleared before the inserts, so each test starts from the same three MOVEJ
        ' rows. The constructor runs again for each test.
        Clear("HTCTRL", "HTTITLE", "PICSUSER", "MOVEJ")
        Exec("INSERT INTO HTCTRL (HTNumber, Country) VALUES (@p0, @p1)", "HT01", "001")
        Exec("INSERT INTO HTTITLE (Country, PrgID, Title) VALUES (@p0, @p1, @p2)", "001", "PMMV2000", "MOVE END")
        Exec("INSERT INTO PICSUSER (EmplCode, EmplName) VALUES (@p0, @p1)", "012345", "TARO")
        ' Each string is a move number followed by a one-letter ItemId: "P" and "C" for M1, and
        ' only "P" for M2.
        For Each item In {M1 & "P", M1 & "C", M2 & "P"}
            ' Substring(0, 13) gives MoveNo and Substring(13) gives ItemId. ItemCode keeps the
            ' whole string, which is how the second test finds M1's "C" row again.
            Exec("INSERT INTO MOVEJ (MoveNo, ItemId, ItemCode, MoveStat) VALUES (@p0, @p1, @p2, @p3)", item.Substring(0, 13), item.Substring(13), item, "30")
        Next
        sStart("PMMV2000")
    End Sub

    ''' <summary>
    ''' GROUP_CONCAT joins MoveStat and MoveEEmp for each item and puts commas between the items.
    ''' "C" sorts before "P", so M1 reads C first. An ended pair reads "50012345,50012345". An item
    ''' left alone shows only "30", as the tests expect.
    ''' </summary>
    Private Function Moved(ByVal moveNo As String) As String
        Return Value("SELECT GROUP_CONCAT(MoveStat, MoveEEmp ORDER BY ItemId) FROM MOVEJ WHERE MoveNo = @p0", moveNo)
    End Function

    ' Opens frmPMMV2010 for the status as the start's loop does (its Load), then hands it the scans.
    Private Shared Sub Screen(ByVal status As G_ENUM_STATUS, ParamArray scans() As String)
        ' The form's Load handler, its scanner field and its scan handler are private instance
        ' members, so they are reached only through these flags.
        Const ANY As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim frm As New frmPMMV2010
        ' The global status is set before Load runs, so Load sees the step being tested.
        gintStatus = status
        ' frm_Load is called as a Windows Forms Load event: the form is the sender and the
        ' arguments are empty.
        GetType(frmPMMV2010).GetMethod("frm_Load", ANY).Invoke(frm, {frm, EventArgs.Empty})
        ' The scanner instance is put into the form after Load, so every OnScan call below uses
        ' this instance.
        GetType(frmPMMV2010).GetField("btScanLib", ANY).SetValue(frm, BtScan2.BtScanLib.getInstance())
        For Each s In scans
            ' Each scan goes through Scan first, so it carries the "*" and the check character as
            ' a real read does. The scans are handled one call at a time, in order.
            GetType(frmPMMV2010).GetMethod("btScanLib_OnScan", ANY).Invoke(frm, {Scan(s)})
        Next
    End Sub

    <Fact>
    Public Sub ScanningAMoveNumberEndsEveryItemOfThatMove()
        ' The program gets badge J012345, then move label "K" & M1, then the F2 key, and must exit
        ' with code 0.
        Assert.Equal(0, Run("PMMV2000.exe", "HT01", Scan("J012345"), Scan("K" & M1), "{F2}"))
        ' Both of M1's items end with status 50 and worker 012345.
        Assert.Equal("50012345,50012345", Moved(M1))
        ' DISTINCT folds the two items' end dates into one row. That row must be today's date in
        ' yyyyMMdd.
        Assert.Equal(Date.Today.ToString("yyyyMMdd"), Value("SELECT DISTINCT MoveEDate FROM MOVEJ WHERE MoveNo = @p0", M1))
        ' M2 was not scanned, so its only item stays at 30.
        Assert.Equal("30", Moved(M2))
    End Sub

    <Fact>
    Public Sub EachEndedMoveCountsOnceAndWrongOrEndedScansAreIgnored()
        ' The worker is set directly, so ended rows are written with employer 012345.
        gstructHtData.Initialize(G_ENUM_STATUS.NAME)
        gstructHtData.Employer = "012345"
        Screen(G_ENUM_STATUS.MOVE_FROM, "K" & M1)
        Assert.Equal(G_ENUM_STATUS.MOVE_END, gintStatus)
        ' One of M1's items is put back to 30 before the second screen.
        Exec("UPDATE MOVEJ SET MoveStat = '30' WHERE ItemCode = @p0", M1 & "C")
        ' The "X" scan has the wrong lead character. The second M1 scan comes after M1 was already
        ' counted. TotalScan must end at 2: one for M1 on the first screen and one for M2.
        Screen(G_ENUM_STATUS.MOVE_END, "X" & M2, "K" & M1, "K" & M2)
        Assert.Equal(G_ENUM_STATUS.MOVE_END, gintStatus)
        Assert.Equal(2, gstructHtData.TotalScan)
        Assert.Equal("50012345", Moved(M2))
    End Sub

    <Theory>
    <InlineData("K0120250101009")>
    <InlineData("K0120")>
    Public Sub UnknownOrShortMoveNumberEndsTheProgram(ByVal code As String)
        ' One case is a 14-character label whose move number has no rows; the other is too short.
        ' Both are followed by Return, the program exits with 0, and M1 stays "30,30".
        Assert.Equal(0, Run("PMMV2000.exe", "HT01", Scan("J012345"), Scan(code), "{Return}"))
        Assert.Equal("30,30", Moved(M1))
    End Sub

End Class

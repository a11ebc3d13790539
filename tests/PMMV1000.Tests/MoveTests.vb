Imports System.IO
Imports System.Reflection

''' <summary>
''' PMMV1000: the start from the command line, then each screen through its own Load and scan handler, on
''' terminal HT01, worker 012345 and the move group 000000000A -> 000000000B (group 01, Bhk B01).
''' </summary>
Public Class MoveTests

    Private Const PART As String = "P987654321001Z00005000001"
    Private Const CASE_ As String = "AMSC1234PNTTRM0010102"
    Private Const CARTON As String = "CMSC1234PNTTRM001010200003"
    ''' <summary>
    ''' Today's date as yyyyMMdd is the middle of every move number and the MoveDate of MOVESEQ
    ''' rows. With group 01 and sequence 005, a move number is "01", then this date, then "005".
    ''' </summary>
    Private ReadOnly mstrToday As String = Date.Today.ToString("yyyyMMdd")

    ''' <summary>
    ''' Every table the screens touch is emptied and reseeded before each test. VANPJ knows case
    ''' 0010102, and PACKCJ knows the carton's code. The terminal is set in both strHdNo and
    ''' PPHT_STR, and the shared data is reset to the NAME status.
    ''' </summary>
    Public Sub New()
        Clear("HTCTRL", "HTTITLE", "PICSUSER", "MOVEGR", "MOVEJ", "MOVESEQ", "PACKPLAN", "VANPJ", "PACKCJ")
        Exec("INSERT INTO HTCTRL (HTNumber, Country) VALUES (@p0, @p1)", "HT01", "001")
        Exec("INSERT INTO HTTITLE (Country, PrgID, Title) VALUES (@p0, @p1, @p2)", "001", "PMMV1000", "MOVE")
        Exec("INSERT INTO PICSUSER (EmplCode, EmplName) VALUES (@p0, @p1)", "012345", "TARO")
        Exec("INSERT INTO MOVEGR (MoveFrom, MoveTo, GrNo, BhkFrom) VALUES (@p0, @p1, @p2, @p3)", "000000000A", "000000000B", "01", "B01")
        Exec("INSERT INTO PACKPLAN (Bhk, ItemID, ItemCode, TempSerial, PartName) VALUES (@p0, @p1, @p2, @p3, @p4)", "B01", "P", "987654321001Z", "000001", "BOLT")
        Exec("INSERT INTO VANPJ (CaseNo, Alratra, Kukuri) VALUES (@p0, @p1, @p2)", "0010102", "MSC1234PNTTRM", "20250104")
        Exec("INSERT INTO PACKCJ (ItemCode, ProductDate) VALUES (@p0, @p1)", "MSC1234PNTTRM001010200003", "20250105")
        sStart("PMMV1000")
        strHdNo = "HT01"
        clsPublicHT.PPHT_STR.strHdNo = "HT01"
        gstructHtData.Initialize(G_ENUM_STATUS.NAME)
    End Sub

    ' Opens the screen for the status as the start's loop does (its Load), then hands it the scans (raw if given with *).
    Private Shared Sub Screen(ByVal status As G_ENUM_STATUS, ByVal frm As Form, ParamArray scans() As String)
        ' gintStatus is set before Load so the screen opens under the status given. Each field of
        ' type BtScanLib is then set to getInstance()'s result before the scans are passed in one
        ' by one.
        Const ANY As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        gintStatus = status
        frm.GetType().GetMethod("frm_Load", ANY).Invoke(frm, {frm, EventArgs.Empty})
        For Each f In frm.GetType().GetFields(ANY).Where(Function(x) x.FieldType Is GetType(BtScan2.BtScanLib))
            f.SetValue(frm, BtScan2.BtScanLib.getInstance())
        Next
        For Each s In scans
            ' A scan starting with * is handed over exactly as written, star included. Any other
            ' scan goes through Scan first.
            frm.GetType().GetMethod("btScanLib_OnScan", ANY).Invoke(frm, {If(s.StartsWith("*"), s, Scan(s))})
        Next
    End Sub

    ' The worker and the move places of the start of a move.
    Private Shared Sub Signed()
        ' Signed fills in what sign-in and the two place scans would have stored. This lets the
        ' item screens run on their own.
        gstructHtData.Employer = "012345"
        gstructHtData.MoveFrom = "000000000A" : gstructHtData.MoveTo = "000000000B"
        gstructHtData.GrNo = "01" : gstructHtData.Bhk = "B01"
    End Sub

    <Fact>
    Public Sub StartUpTurnsCountry000Into001AndSignsTheWorkerIn()
        ' HT01's Country is set to 000, which the start must turn into 001 while also writing the
        ' signed-in worker.
        Exec("UPDATE HTCTRL SET Country = @p0", "000")
        Assert.Equal(0, Run("PMMV1000.exe", "HT01", Scan("J012345"), "{F2}"))
        Assert.Equal("001", Value("SELECT Country FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
    End Sub

    <Fact>
    Public Sub StartUpRegistersANewTerminalWithCountry001()
        Assert.Equal(0, Run("PMMV1000.exe", "HT02", Scan("J012345"), "{F2}"))
        Assert.Equal("001", Value("SELECT Country FROM HTCTRL WHERE HTNumber = @p0", "HT02"))
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT02"))
    End Sub

    <Fact>
    Public Sub StartUpWithoutTitleEndsBeforeSignIn()
        Clear("HTTITLE")
        Assert.Equal(0, Run("PMMV1000.exe", "HT01", Scan("J012345"), "{Return}"))
        Assert.Equal("", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
    End Sub

    <Fact>
    Public Sub SignInWritesTheWorkerToTheTerminal()
        Screen(G_ENUM_STATUS.NAME, New frmPMMV1005, "J012345")
        Assert.Equal(G_ENUM_STATUS.MOVE_FROM, gintStatus)
        Assert.Equal("TARO", clsPublicHT.PPHT_STR.strUserName)
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
    End Sub

    <Fact>
    Public Sub SignInRefusesUnknownShortAndMisreadCards()
        ' The unknown worker, the five-digit badge and the raw J012345X are all refused. The
        ' status stays NAME, and no EmplCode is written.
        Screen(G_ENUM_STATUS.NAME, New frmPMMV1005, "J999999", "J01234", "*J012345X")
        Assert.Equal(G_ENUM_STATUS.NAME, gintStatus)
        Assert.Equal("", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT01"))
    End Sub

    <Fact>
    Public Sub DestinationIsCheckedAgainstTheMoveGroups()
        ' X000000000A and the nine-character H00000000A come before H000000000A, and the screen
        ' ends at MOVE_TO. An unknown destination C, or the source A again, sends it back to
        ' MOVE_FROM. Only A to B matches the MOVEGR row, giving ITEM_FIRST with GrNo 01 and Bhk
        ' B01.
        Screen(G_ENUM_STATUS.MOVE_FROM, New frmPMMV1010, "X000000000A", "H00000000A", "H000000000A")
        Assert.Equal(G_ENUM_STATUS.MOVE_TO, gintStatus)
        Screen(G_ENUM_STATUS.MOVE_TO, New frmPMMV1010, "H000000000C")
        Assert.Equal(G_ENUM_STATUS.MOVE_FROM, gintStatus)
        Screen(G_ENUM_STATUS.MOVE_FROM, New frmPMMV1010, "H000000000A")
        Screen(G_ENUM_STATUS.MOVE_TO, New frmPMMV1010, "H000000000A")
        Assert.Equal(G_ENUM_STATUS.MOVE_FROM, gintStatus)
        Screen(G_ENUM_STATUS.MOVE_FROM, New frmPMMV1010, "H000000000A")
        Screen(G_ENUM_STATUS.MOVE_TO, New frmPMMV1010, "H000000000B")
        Assert.Equal(G_ENUM_STATUS.ITEM_FIRST, gintStatus)
        Assert.Equal("01B01", gstructHtData.GrNo & gstructHtData.Bhk)
    End Sub

    <Fact>
    Public Sub ItemsAreCountedOnceEach()
        Signed()
        ' The second PART, OCOTHER and the case 0010199 (which VANPJ lacks) add nothing. Only
        ' part, case and carton are counted (P A C, count 3), and nothing reaches MOVEJ before
        ' finishing.
        Screen(G_ENUM_STATUS.ITEM_FIRST, New frmPMMV1015, "OCOK", PART)
        Screen(G_ENUM_STATUS.ITEM_SCAN, New frmPMMV1015, PART, "OCOTHER", CASE_)
        Screen(G_ENUM_STATUS.ITEM_SCAN, New frmPMMV1015, "AMSC1234PNTTRM0010199", CARTON)
        Assert.Equal(G_ENUM_STATUS.ITEM_SCAN, gintStatus)
        Assert.Equal("P A C", String.Join(" ", gstructHtData.SUB_ITEM.Select(Function(i) i.ItemId)))
        Assert.Equal(3, gstructHtData.ITEM_COUNT)
        Assert.Equal(0, CInt(Value("SELECT COUNT(*) FROM MOVEJ")))
    End Sub

    <Fact>
    Public Sub FinishingWritesTheItemsUnderTheNextMoveNumber()
        ' MOVESEQ already holds 004 for group 01 today, so finishing takes 005. Both items go into
        ' MOVEJ under that move number with MoveStat 30. The part's name BOLT comes from PACKPLAN.
        Exec("INSERT INTO MOVESEQ (GrNo, MoveDate, Seq) VALUES (@p0, @p1, @p2)", "01", mstrToday, "004")
        Signed()
        Screen(G_ENUM_STATUS.ITEM_FIRST, New frmPMMV1015, PART)
        Screen(G_ENUM_STATUS.ITEM_SCAN, New frmPMMV1015, CARTON)
        Screen(G_ENUM_STATUS.ITEM_SCAN, New frmPMMV1015, "OCOK")
        Assert.Equal(G_ENUM_STATUS.IP_SCAN, gintStatus)
        Assert.Equal("01" & mstrToday & "005", gstructHtData.MoveNo)
        Assert.Equal("005", Value("SELECT Seq FROM MOVESEQ WHERE GrNo = @p0 AND MoveDate = @p1", "01", mstrToday))
        Assert.Equal("2", Value("SELECT COUNT(*) FROM MOVEJ WHERE MoveNo = @p0 AND MoveStat = @p1 AND Employer = @p2 " &
                                "AND MoveFrom = @p3 AND MoveTo = @p4 AND GrNo = @p5", gstructHtData.MoveNo, "30", "012345", "000000000A", "000000000B", "01"))
        Assert.Equal("BOLT", Value("SELECT PartName FROM MOVEJ WHERE ItemId = @p0", "P"))
    End Sub

    <Fact>
    Public Sub MoveNumbersCountUpPerGroupAndDay()
        gstructHtData.GrNo = "01"
        ' With no MOVESEQ row, the first Run gives 001 and the second gives 002. Both count on the
        ' same single row.
        Dim seq As New clsGetSeq With {.Set_GrNo = "01"}
        Assert.True(seq.Run())
        Assert.Equal("01" & mstrToday & "001", seq.Get_MoveNo)
        Assert.True(seq.Run())
        Assert.Equal("01" & mstrToday & "002", seq.Get_MoveNo)
        Assert.Equal("1", Value("SELECT COUNT(*) FROM MOVESEQ"))
    End Sub

    <Fact>
    Public Sub PrintRequestIsWrittenUnderFtp()
        ' The FTP folder under the current directory is cleared so Single finds the one request.
        ' The 11-digit OP scan and the OX scan do not lead to a file. The accepted scan's file
        ' name starts with the 12 digits, HT01 padded by four spaces and today's date. Its text is
        ' MV followed by the move number.
        Dim dir As String = Path.Combine(Environment.CurrentDirectory, "FTP")
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        gstructHtData.Initialize(G_ENUM_STATUS.ITEM_FIRST)
        gstructHtData.MoveNo = "0120250101001"
        Screen(G_ENUM_STATUS.IP_SCAN, New frmPMMV1020, "OP19216800001", "OX192168000010", "OP192168000010")
        Assert.Equal(G_ENUM_STATUS.ITEM_FIRST, gintStatus)
        Dim file As String = Directory.GetFiles(dir).Single()
        Assert.StartsWith("192168000010HT01    " & mstrToday, Path.GetFileName(file))
        Assert.Equal("MV0120250101001", IO.File.ReadAllText(file).Trim())
    End Sub

End Class

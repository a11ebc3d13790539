' Resolves this terminal's settings into the gstrctKDHT globals at startup. frm1000_Load calls
' fGetCountry, then fGetTitle, then fGetEmplName. The order matters because fGetTitle keys on the
' strCountry and fGetEmplName on the strUserNo that fGetCountry sets, and fGetCountry also reads
' the terminal number everything else is keyed on. fGetCountry creates or repairs the terminal's
' HTCTRL row, and fGetTitle records the program ID there. The form ends by setting gintStatus to 1
' to continue or to CLOSE to stop.
Imports System.Runtime.InteropServices

Public Class StartupForm

    ''' <summary>
    ''' Ansi sequential layout embeds the three strings as fixed inline buffers of 17, 17 and 4097
    ''' characters, giving native code a fixed-size block.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
    Public Structure MWA_STARTUP
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=17)> _
        Public term_dev As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=17)> _
        Public proc_dev As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=4097)> _
        Public proc_path As String
    End Structure

    ''' <summary>
    ''' Rows from the most recent query, shared by the three lookup functions; each overwrites it
    ''' and reads only the first row.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    ''' <summary>
    ''' Each DB failure shows the DB Error box and closes with CLOSE. A missing title (-2) instead
    ''' shows E1E03 and leaves the handler without setting gintStatus or closing the form.
    ''' </summary>
    Private Sub frm1000_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '**************************************************************
        '  Form Load
        '--------------------------------------------------------------
        '  Parameters      : None
        '  Returns         : None
        '--------------------------------------------------------------
        '  Reference Module: resolution.VGAtoQVGA
        '                    modPublic.sErrLog
        '**************************************************************

        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Dim wRtnCd As Integer

        Try

            ' fGetCountry returns only 0 or -1, and -1 means an exception was logged.
            wRtnCd = fGetCountry()

            If wRtnCd <> 0 Then
                MessageBox.Show("Push 1        to return", "DB Error", _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                MessageBoxDefaultButton.Button1)

                gintStatus = M0000_STATUS.CLOSE
                Me.Close()
                Exit Sub
            End If

            ' Must come after fGetCountry, because the title lookup is keyed on the strCountry it
            ' sets.
            wRtnCd = fGetTitle()

            If wRtnCd = -2 Then
                fFnc_WrpMsg("E", _
                               G_CONST_MID_E1E03, _
                               "ND", _
                               1)
                Exit Sub

            ElseIf wRtnCd <> 0 Then
                MessageBox.Show("Push 1        to return", "DB Error", _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                MessageBoxDefaultButton.Button1)
                gintStatus = M0000_STATUS.CLOSE
                Me.Close()
                Exit Sub
            End If

            ' strUserNo is assigned only when HTCTRL held a country other than 000. A newly
            ' inserted or repaired row leaves it as it was, so the name lookup runs only if
            ' something already set it.
            If gstrctKDHT.strUserNo IsNot Nothing Then
                wRtnCd = fGetEmplName(gstrctKDHT.strUserNo)

                ' Found (0) and not found (-2) both continue with status 1; not found just leaves
                ' strUserName unchanged.
                If wRtnCd = 0 Then
                    gintStatus = 1
                    Me.Close()
                ElseIf wRtnCd = -1 Then
                    MessageBox.Show("Push 1        to return", "DB Error", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                    MessageBoxDefaultButton.Button1)
                    gintStatus = M0000_STATUS.CLOSE
                    Me.Close()
                    Exit Sub
                ElseIf wRtnCd = -2 Then
                    gintStatus = 1
                    Me.Close()
                End If
            Else
                ' With no user number there is nothing to look up, so startup continues directly.
                gintStatus = 1
                Me.Close()

            End If
        Catch ex As Exception
            gintStatus = M0000_STATUS.CLOSE
            sErrLog(gAppName, "frm1000_Load", ex.ToString)
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Empty, and frm1000_Load does not call it.
    ''' </summary>
    Sub sMain()

        '**************************************************************
        '  Main 
        '--------------------------------------------------------------
        '  Parameters      : None
        '  Returns         : None
        '**************************************************************

    End Sub

    ''' <summary>
    ''' Same quote doubling as in ScanInputForm, e.g. a'b becomes a''b inside the literals built
    ''' below.
    ''' </summary>
    Private Function fSqlText(ByVal pstrValue As String) As String

        '**************************************************************
        '  Quote a value for a SQL string literal
        '**************************************************************
        Return Replace(pstrValue, "'", "''")

    End Function

    ''' <summary>
    ''' Loads this terminal's HTCTRL row into gstrctKDHT and makes sure the row carries a usable
    ''' country. A stored code other than 000 after padding is accepted as is. A 000 code is changed
    ''' to 001 by UPDATE, and a missing row is created with 001 by INSERT. All three cases return 0;
    ''' -1 only follows a logged exception.
    ''' </summary>
    Private Function fGetCountry() As Integer

        '**************************************************************
        '  Get Country from HTCTRL
        '--------------------------------------------------------------
        '  Parameters      : None
        '  Returns         : 0            - Success
        '                    Negative     - Bt Error
        '--------------------------------------------------------------
        '  Reference       : sErrLog
        '                    None
        '--------------------------------------------------------------
        '  Reference Mode  : Subroutine
        ' --------------------------------------------------------------
        '  Called Module   : None
        '**************************************************************

        Dim wRtnCd As Integer
        Dim wstrMsg As String
        Dim wstrctStartup As MWA_STARTUP
        wstrctStartup = New MWA_STARTUP
        Dim querysql, querycond As String
        Dim wstrTerm As String
        Dim ff(0) As String
        Dim vv(0) As String
        fGetCountry = -1
        Try
            ' The terminal number (term_dev) comes from the command line. It is the HTCTRL
            ' key for every later query and update in this form.
            gstrctKDHT.strHdNo = Command().Trim()

            ' Command() yields the whole argument text as one string, so any extra arguments would
            ' become part of the HTNumber key.
            querycond = ""
            querycond = "HTNumber = '" & fSqlText(gstrctKDHT.strHdNo) & "'"
            tmpStr = dbClient.Query("SELECT * FROM HTCTRL WHERE " & querycond)

            Dim row As New Dictionary(Of String, String)

            Dim wstrCountry As String
            Dim wstrEmpl As String
            Dim wstrUserNo As String
            Dim wstrCstmid As String
            Dim wstrCstmCode As String
            Dim wstrSectionID As String
            Dim wstrSection As String
            Dim wstrPackType As String
            Dim wstrS6030 As String
            Dim wstrSearchKey As String
            ' Every field starts empty, so a column missing from the row yields a blank global
            ' rather than Nothing.
            wstrCountry = ""
            wstrEmpl = ""
            wstrSectionID = ""
            wstrSection = ""
            wstrCstmid = ""
            wstrCstmCode = ""
            wstrPackType = ""
            wstrS6030 = ""
            wstrSearchKey = ""

            Dim rowVal As String
            If tmpStr.Count > 0 Then
                row = tmpStr(0)

                rowVal = Nothing
                ' Each present column is right-trimmed and echoed to the console; absent columns
                ' keep their empty default.
                If row.TryGetValue("Country", rowVal) Then
                    wstrCountry = RTrim(rowVal)
                    Console.WriteLine("RESULT: {0}", rowVal)
                End If
                If row.TryGetValue("EmplCode", rowVal) Then
                    wstrEmpl = RTrim(rowVal)
                    Console.WriteLine("RESULT: {0}", rowVal)
                End If
                If row.TryGetValue("SectionID", rowVal) Then
                    wstrSectionID = RTrim(rowVal)
                    Console.WriteLine("RESULT: {0}", rowVal)
                End If
                If row.TryGetValue("Section", rowVal) Then
                    wstrSection = RTrim(rowVal)
                    Console.WriteLine("RESULT: {0}", rowVal)
                End If
                If row.TryGetValue("Cstmid", rowVal) Then
                    wstrCstmid = RTrim(rowVal)
                    Console.WriteLine("RESULT: {0}", rowVal)
                End If
                If row.TryGetValue("CstmCode", rowVal) Then
                    wstrCstmCode = RTrim(rowVal)
                    Console.WriteLine("RESULT: {0}", rowVal)
                End If
                If row.TryGetValue("PackType", rowVal) Then
                    wstrPackType = RTrim(rowVal)
                    Console.WriteLine("RESULT: {0}", rowVal)
                End If
                If row.TryGetValue("S6030", rowVal) Then
                    wstrS6030 = RTrim(rowVal)
                    Console.WriteLine("RESULT: {0}", rowVal)
                End If
                If row.TryGetValue("SearchKey", rowVal) Then
                    wstrSearchKey = RTrim(rowVal)
                    Console.WriteLine("RESULT: {0}", rowVal)
                End If

                ' The country goes through fstrZeroput with width 3 before it is compared with
                ' 000.
                wstrTerm = fstrZeroput(3, wstrCountry)
                wstrUserNo = wstrEmpl
                ' Section, customer and pack-type globals are set on both the accepted and the
                ' repaired path.
                gstrctKDHT.strSectionID = wstrSectionID
                gstrctKDHT.strSection = wstrSection
                gstrctKDHT.strCstmid = wstrCstmid
                gstrctKDHT.strCstmCode = wstrCstmCode
                gstrctKDHT.strPackType = wstrPackType

                ' A real country is used as configured: strCountry and strUserNo come from the row
                ' and nothing is written back.
                If wstrTerm <> "000" Then
                    gstrctKDHT.strCountry = wstrTerm
                    gstrctKDHT.strUserNo = wstrUserNo
                    fGetCountry = 0
                    Exit Function
                ElseIf wstrTerm = "000" Then
                    ' wstrMsg selects the write below: 0 updates the existing row, 1 inserts a new
                    ' one.
                    wstrTerm = "001"
                    wstrMsg = "0"
                End If
            Else
                wstrTerm = "001"
                wstrMsg = "1"
            End If

            ' Both fallback paths end with 001, which fGetTitle then uses as its country key.
            gstrctKDHT.strCountry = "001"

            Select Case wstrMsg
                Case "0"
                    ff(0) = "HTNumber"
                    vv(0) = gstrctKDHT.strHdNo

                    querycond = ""
                    querycond = ff(0) & " = '" & fSqlText(vv(0)) & "'"

                    querysql = "UPDATE HTCTRL SET " & _
                                    "Country='" & fSqlText(gstrctKDHT.strCountry) & "' " & _
                                    "WHERE " & querycond
                    ' Example: a row whose country pads to 000 is rewritten to 001, and its
                    ' EmplCode is not copied into strUserNo on this path.
                    affected_rows = dbClient.Execute(querysql)

                Case "1"
                    ' Only HTNumber and Country are supplied; other HTCTRL columns take whatever
                    ' the table defines.
                    querysql = "INSERT INTO HTCTRL (HTNumber,Country) " & _
                                   "VALUES ('" & fSqlText(gstrctKDHT.strHdNo) & "','" & fSqlText(gstrctKDHT.strCountry) & "')"
                    affected_rows = dbClient.Execute(querysql)

            End Select

            fGetCountry = 0

        Catch ex As Exception
            sErrLog(gAppName, "fGetCountry", ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Looks up the title for the current country and program ID and stores it in strTitle. It then
    ''' writes the program ID into this terminal's HTCTRL ExeName. No HTTITLE row returns -2 before
    ''' any update is made.
    ''' </summary>
    Private Function fGetTitle() As Integer

        '**************************************************************
        '  Get Title from HTTITLE
        '--------------------------------------------------------------
        '  Parameters      : None
        '  Returns         : 0            - Success
        '                    -1           - DB Error
        '                    -2           - Not Found
        '--------------------------------------------------------------
        '  Reference       : sErrLog
        '--------------------------------------------------------------
        '  Reference Mode  : Subroutine
        ' --------------------------------------------------------------
        '  Called Module   : None
        '**************************************************************

        Dim wRtnCd As Integer
        Dim wstrSelect As String

        Dim ff(0) As String
        Dim vv(0) As String
        Dim updatequery As String

        fGetTitle = -1

        Try
            Dim querycond As String
            querycond = ""
            ' strPrgID is not set anywhere in this form, so it must already hold the program ID
            ' before Load runs.
            querycond = "Country = '" & fSqlText(gstrctKDHT.strCountry) & "'"
            querycond = querycond & " and PrgID = '" & fSqlText(gstrctKDHT.strPrgID) & "'"

            tmpStr = dbClient.Query("SELECT * FROM HTTITLE WHERE " & querycond)

            Dim row As New Dictionary(Of String, String)
            Dim wstrTitle As String
            wstrTitle = ""

            Dim rowVal As String
            If tmpStr.Count > 0 Then
                row = tmpStr(0)

                rowVal = Nothing
                ' A row without a Title column still succeeds, leaving strTitle empty.
                If row.TryGetValue("Title", rowVal) Then
                    wstrTitle = RTrim(rowVal)
                End If

                gstrctKDHT.strTitle = wstrTitle



            Else
                fGetTitle = -2
                Exit Function
            End If

            ff(0) = "HTNumber"
            vv(0) = gstrctKDHT.strHdNo

            querycond = ""
            querycond = ff(0) & " = '" & fSqlText(vv(0)) & "'"

            updatequery = "UPDATE HTCTRL SET " & _
                        "ExeName='" & fSqlText(gstrctKDHT.strPrgID) & "' " & _
                        "WHERE " & querycond

            ' The affected row count is not tested; 0 is returned once the statement runs without
            ' an exception.
            affected_rows = dbClient.Execute(updatequery)
            fGetTitle = 0

        Catch ex As Exception
            sErrLog(gAppName, "fGetTitle", ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Fetches the name for pstrUserNo from the first matching PICSUSER row into strUserName.
    ''' Returns 0 when found and -2 when no row exists, leaving strUserName untouched. Returns -1
    ''' when an exception was logged.
    ''' </summary>
    Private Function fGetEmplName(ByVal pstrUserNo As String) As Integer

        '**************************************************************
        '  Get EmplName from PICSUSER
        '--------------------------------------------------------------
        '  Parameters      : pstrUserNo   - User No
        '  Returns         : 0            - Success
        '                    -1           - DB Error
        '                    -2           - Not Found
        '--------------------------------------------------------------
        '  Reference       : sErrLog
        '                    None
        '--------------------------------------------------------------
        '  Reference Mode  : Subroutine
        ' --------------------------------------------------------------
        '  Called Module   : None
        '**************************************************************

        Dim wRtnCd As Integer
        Dim wstrSelect As String

        fGetEmplName = -1

        Try

            Dim querycond As String
            querycond = ""
            querycond = "EmplCode = '" & fSqlText(pstrUserNo) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & querycond)

            Dim row As New Dictionary(Of String, String)
            Dim wstrEmplName As String
            wstrEmplName = ""

            Dim rowVal As String


            If tmpStr.Count > 0 Then
                row = tmpStr(0)

                rowVal = Nothing
                If row.TryGetValue("EmplName", rowVal) Then
                    wstrEmplName = RTrim(rowVal)
                End If


                gstrctKDHT.strUserName = wstrEmplName

            Else
                fGetEmplName = -2
                Exit Function
            End If

            fGetEmplName = 0

        Catch ex As Exception
            sErrLog(gAppName, "fGetEmplName", ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' When Load stops on the missing-title message without closing, these keys decide the outcome.
    ''' Enter continues with status 1, F2 quits with CLOSE, and other keys do nothing.
    ''' </summary>
    Private Sub frm1000_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        '**************************************************************
        '  Event routine for Key down
        '--------------------------------------------------------------
        '  Parameters  : None
        '  Returns     : None
        '--------------------------------------------------------------
        '  Reference Module: None
        '**************************************************************
        Select Case e.KeyCode.ToString

            Case Keys.Enter.ToString
                gintStatus = 1
                Me.Close()

            Case Keys.F1.ToString

            Case Keys.F2.ToString
                gintStatus = M0000_STATUS.CLOSE
                Me.Close()

            Case Else

        End Select
    End Sub
End Class

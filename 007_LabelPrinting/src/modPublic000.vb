' Reads this terminal's settings and rebuilds the packing display state from database rows. Every
' function builds a WHERE clause by string concatenation, runs it through dbClient.Query or
' dbClient.Execute, and copies trimmed column values into the global structures gstrctKDHT,
' gstrctKDPL, gstrctCALNOREX and gstrctPPDisp. fGetTitle reads the country that fGetCountry
' stores, and fMakeRecovery starts from the search key that fGetCountry stores. The recovery
' functions put their PACKCP rows in tmpStr_PKCPRE1 before they call fGetKasoLine or
' fGetCartonType, because those helpers read only that list. Results are 0 for success, -1 for
' failure or a caught exception (logged through sErrLog), and -2 in some functions when a lookup
' row is missing.
Option Strict On
Option Explicit On

Imports btLibDefNet.BTRV
Imports btLibDefNet.ENCODE
Imports btSysLibNet.System

Module modPublic000

    ''' <summary>
    ''' Scratch result list shared by every query in the module. Each dbClient.Query call replaces
    ''' it, so a value must be copied out before the next query runs.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    ''' <summary>
    ''' Holds the PACKCP rows of the current recovery. It stays stable while fGetKasoLine and
    ''' fGetCartonType overwrite tmpStr, and those helpers read only its first row.
    ''' </summary>
    Public tmpStr_PKCPRE1 As List(Of Dictionary(Of String, String))

    ''' <summary>
    ''' Keeps a distinct, insertion-ordered list of item-in codes. After the first insert, intIndex
    ''' is the count of stored codes. It is -1 until then, not 0.
    ''' </summary>
    Public Structure ITEMINCODE_STR
        Public astrItemInCode() As String
        Public intIndex As Integer
        ''' <summary>
        ''' Must run before first use. ProcItem treats intIndex = -1 as "no array yet" and allocates
        ''' on that case only.
        ''' </summary>
        Public Sub initialize()
            Erase astrItemInCode
            intIndex = -1
        End Sub
        ''' <summary>
        ''' Adds a code unless it is already present. For example, ProcItem("A"), ProcItem("B"),
        ''' ProcItem("A") leaves {"A","B"} with intIndex 2. The comparison is exact, so codes that
        ''' differ only in trailing spaces count as different; callers pass RTrim'd values.
        ''' </summary>
        Public Sub ProcItem(ByVal strItemInCode As String)
            If intIndex = -1 Then
                ReDim astrItemInCode(0)
                astrItemInCode(0) = strItemInCode
                intIndex = 1
            Else
                Dim i As Integer
                ' Linear scan over the intIndex stored codes. Cost grows with the number of
                ' distinct codes, which suits short lists such as one carton's parts.
                For i = 0 To intIndex - 1
                    If astrItemInCode(i) = strItemInCode Then
                        Exit Sub
                    End If
                Next
                ' Grows the array by exactly one slot, keeping earlier entries, so the upper bound
                ' always equals intIndex - 1 after the increment below.
                ReDim Preserve astrItemInCode(intIndex)
                astrItemInCode(intIndex) = strItemInCode
                intIndex = intIndex + 1
            End If
        End Sub

    End Structure

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a SQL string literal. For example, ab'c
    ''' becomes ab''c. Every quoted value in this module's SQL passes through it, while table and
    ''' column names are literal text.
    ''' </summary>
    Private Function fSqlText(ByVal pstrValue As String) As String
        Return Replace(pstrValue, "'", "''")
    End Function

    ''' <summary>
    ''' Reads the HTCTRL row for this terminal (gstrctKDHT.strHdNo) and copies its section,
    ''' customer, pack type and search key fields into gstrctKDHT, gstrctKDPL and gstrctCALNOREX. When the stored
    ''' country is "000", or no row exists, the country falls back to "001" and is written back.
    ''' </summary>
    Public Function fGetCountry() As Integer

        Dim strMode As String
        Dim str_sql As String
        Dim strCountry As String
        Dim strUpdateKey() As String = New String(0) {}
        Dim strUpdateData() As String = New String(0) {}
        ' The default result is -1. Any exception skips every later assignment, so the caller sees
        ' -1 and the error is logged.
        fGetCountry = -1

        Try
            '------ CALNOREX Get Country
            Dim _UserNo As String
            Dim keyword_ As String = ""
            Dim _country As String = ""

            ' Looks up the terminal by its HTNumber. Only the first returned row is used.
            keyword_ = "HTNumber = '" + fSqlText(gstrctKDHT.strHdNo) + "'"
            tmpStr = dbClient.Query("SELECT * FROM HTCTRL WHERE " & keyword_)

            Dim _rec As New Dictionary(Of String, String)()

            Dim _EmplCode As String = ""
            Dim _sectionid As String = ""
            Dim _section As String = ""
            Dim _cstmid As String = ""
            Dim _cstmcode As String = ""
            Dim _PackType As String = ""
            Dim _s6030 As String = ""
            Dim _SearchKey As String = ""

            ' The copied fields are written to the globals before the country test, so they are
            ' set on the "000" fallback path too. They are not set when no row exists.
            If tmpStr.Count > 0 Then
                _rec = tmpStr.Item(0)

                Dim columnValue As String

                ' Each found column is echoed raw (untrimmed) to the console, then trimmed. A
                ' column missing from the row leaves its variable at "".
                If _rec.TryGetValue("Country", columnValue) Then
                    _country = RTrim(columnValue)
                    Console.WriteLine("RESULT: {0}", columnValue)
                End If

                If _rec.TryGetValue("EmplCode", columnValue) Then
                    _EmplCode = RTrim(columnValue)
                    Console.WriteLine("RESULT: {0}", columnValue)
                End If

                If _rec.TryGetValue("SectionID", columnValue) Then
                    _sectionid = RTrim(columnValue)
                    Console.WriteLine("RESULT: {0}", columnValue)
                End If

                If _rec.TryGetValue("Section", columnValue) Then
                    _section = RTrim(columnValue)
                    Console.WriteLine("RESULT: {0}", columnValue)
                End If

                If _rec.TryGetValue("Cstmid", columnValue) Then
                    _cstmid = RTrim(columnValue)
                    Console.WriteLine("RESULT: {0}", columnValue)
                End If

                If _rec.TryGetValue("CstmCode", columnValue) Then
                    _cstmcode = RTrim(columnValue)
                    Console.WriteLine("RESULT: {0}", columnValue)
                End If

                If _rec.TryGetValue("PackType", columnValue) Then
                    _PackType = RTrim(columnValue)
                    Console.WriteLine("RESULT: {0}", columnValue)
                End If

                If _rec.TryGetValue("S6030", columnValue) Then
                    _s6030 = RTrim(columnValue)
                    Console.WriteLine("RESULT: {0}", columnValue)
                End If

                If _rec.TryGetValue("SearchKey", columnValue) Then
                    _SearchKey = RTrim(columnValue)
                    Console.WriteLine("RESULT: {0}", columnValue)
                End If

                ' The stored country passes through fstrZeroput with width 3 before the comparison
                ' with "000" below.
                strCountry = fstrZeroput(3, _country)
                _UserNo = _EmplCode

                gstrctKDHT.strSectionID = _sectionid
                gstrctKDHT.strSection = _section
                gstrctKDHT.strCstmid = _cstmid
                gstrctKDHT.strCstmCode = _cstmcode
                gstrctKDHT.strPackType = _PackType
                gstrctKDHT.strS6030 = _s6030

                gstrctKDPL.strSectionID = RTrim(_sectionid)
                gstrctKDPL.strSection = RTrim(_section)
                gstrctCALNOREX.strSearchKey = RTrim(_SearchKey)

                ' A real country ends the function here with user number and country set, and the
                ' database is not written. strUserNo is set only on this path.
                If strCountry <> "000" Then
                    gstrctKDHT.strCountry = strCountry
                    gstrctKDHT.strUserNo = _UserNo
                    fGetCountry = 0
                    Exit Function
                End If

                ' Mode "0" means a row exists but holds "000", so the row is updated rather than
                ' inserted.
                If strCountry = "000" Then
                    strCountry = "001"
                    strMode = "0"
                End If
            Else
                ' Mode "1" means no HTCTRL row exists for this terminal, so one is inserted.
                strCountry = "001"
                strMode = "1"
            End If

            '---------------------------
            gstrctKDHT.strCountry = "001" ' 2018_0912_IT_mod

            ' Only modes "0" and "1" reach here, since every other path returned earlier. The
            ' write result in affected_rows is not checked before returning 0.
            Select Case strMode
                Case "0"
                    strUpdateKey(0) = "HTNumber"
                    strUpdateData(0) = gstrctKDHT.strHdNo
                    keyword_ = ""
                    keyword_ = strUpdateKey(0) + " = '" + fSqlText(strUpdateData(0)) + "'"
                    str_sql = "UPDATE HTCTRL SET Country='" + fSqlText(gstrctKDHT.strCountry) + "' WHERE " & keyword_
                    affected_rows = dbClient.Execute(str_sql)
                Case "1"
                    ' The new row carries only HTNumber and Country. The other columns read above
                    ' keep whatever the table gives them.
                    str_sql = "INSERT INTO HTCTRL (HTNumber,Country) VALUES ('" + fSqlText(gstrctKDHT.strHdNo) + "','" + fSqlText(gstrctKDHT.strCountry) + "')"
                    affected_rows = dbClient.Execute(str_sql)
            End Select
            '-----------------------------

            fGetCountry = 0

        Catch ex As Exception
            ' The exception text is logged under the function name and the result stays -1.
            sErrLog(gAppName, "fGetCountry", ex.ToString)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Looks up the screen title for the current country and program ID, stores it in
    ''' gstrctKDHT.strTitle, and then records the program ID as ExeName on this terminal's HTCTRL
    ''' row. Returns -2 without touching HTCTRL when no title row exists.
    ''' </summary>
    Public Function fGetTitle() As Integer

        Dim strUpdateKey() As String = New String(0) {}
        Dim strUpdateData() As String = New String(0) {}

        fGetTitle = -1
        Try
            Dim keyword_ As String = ""
            Dim str_sql As String
            Dim _title As String = ""

            '----- Get Title & program name of order
            keyword_ = "Country = '" + fSqlText(gstrctKDHT.strCountry) + "'"
            ' The country must already be set, typically by fGetCountry, or the lookup matches no
            ' HTTITLE row.
            keyword_ = keyword_ & " and PrgID = '" & fSqlText(gstrctKDHT.strPrgID) & "'"
            tmpStr = dbClient.Query("SELECT * FROM HTTITLE WHERE " & keyword_)

            Dim _rec As New Dictionary(Of String, String)()

            ' Only the first matching row is read. A row without a Title column sets the title to
            ' "".
            If tmpStr.Count > 0 Then
                _rec = tmpStr.Item(0)
                Dim columnValue As String
                If _rec.TryGetValue("Title", columnValue) Then
                    _title = RTrim(columnValue)
                End If

                gstrctKDHT.strTitle = _title
            Else
                fGetTitle = -2
                Exit Function
            End If

            '---- Updt HTCTRL --> Exe file name
            strUpdateKey(0) = "HTNumber"
            ' The ExeName update runs only after the title was found, so a -2 result leaves HTCTRL
            ' unchanged.
            strUpdateData(0) = gstrctKDHT.strHdNo
            keyword_ = ""
            keyword_ = strUpdateKey(0) + " = '" + fSqlText(strUpdateData(0)) + "'"

            str_sql = "UPDATE HTCTRL SET ExeName='" + fSqlText(gstrctKDHT.strPrgID) + "' WHERE " & keyword_
            affected_rows = dbClient.Execute(str_sql)

            fGetTitle = 0
        Catch ex As Exception
            sErrLog(gAppName, "fGetTitle", ex.ToString)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Looks up the employee name for the given user code in PICSUSER and stores it in
    ''' gstrctKDHT.strUserName. Returns -2 and leaves the name unchanged when the code is unknown.
    ''' </summary>
    Public Function fGetEmplName(ByVal pstrUserNo As String) As Integer

        fGetEmplName = -1

        Try
            Dim keyword_ As String = ""
            Dim _username As String = ""

            keyword_ = "EmplCode = '" + fSqlText(pstrUserNo) + "'"
            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & keyword_)

            Dim _rec As New Dictionary(Of String, String)()

            If tmpStr.Count > 0 Then
                _rec = tmpStr.Item(0)
                Dim columnValue As String
                If _rec.TryGetValue("EmplName", columnValue) Then
                    _username = RTrim(columnValue)
                End If

                gstrctKDHT.strUserName = _username
            Else
                ' On -2, gstrctKDHT.strUserName keeps its previous value, so callers must check
                ' the result before showing it.
                fGetEmplName = -2
                Exit Function
            End If


            fGetEmplName = 0
        Catch ex As Exception
            sErrLog(gAppName, "fGetEmplName", ex.ToString)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the display state for the carton whose ItemGr equals gstrctCALNOREX.strSearchKey,
    ''' as programs 2000 and 3000 save it (fUpdateHTCTRL), or the group handed in (fMakeRecovery2).
    ''' PACKCP rows count as packages. PACKCJ rows count as packages and as scanned. The section
    ''' name comes last, from SECTION. A carton whose parts are all packed is rebuilt from PACKCJ alone.
    ''' Returns -1 if neither table has matching rows, or with the state partly filled if the line,
    ''' carton type or section lookup fails.
    ''' </summary>
    Public Function fMakeRecovery(Optional ByVal pstrItemGr As String = Nothing) As Integer

        Dim strKeySearch(6) As String
        Dim strKeyValue(6) As String
        Dim udtItemInCode As ITEMINCODE_STR
        Dim _gr As String = ""
        Dim _date As String = ""
        Dim _seq As String = ""
        Dim _centercode As String = ""
        Dim _bhk As String = ""
        Dim _itemcode As String = ""
        Dim _location As String = ""
        Dim _itemincode As String = ""
        Dim _bunkatu As String = ""
        Dim _switch As Integer = 0
        Dim bFirstFlag As Boolean
        Dim _no1 As Integer
        Dim _kaso_line As String
        Dim _carton_type As String
        Dim _rec As New Dictionary(Of String, String)()

        ' The result stays -1 on every early exit. Only the final line after the section lookup
        ' sets 0.
        fMakeRecovery = -1

        ' Starts the distinct item-in code list empty (intIndex = -1) for this recovery.
        udtItemInCode.initialize()

        Try
            Dim keyword_ As String = ""

            '' Search key
            strKeySearch(0) = "ItemGr"
            ' PACKCP and PACKCJ are both queried on these seven columns. ItemGr selects the
            ' carton, and the other six must equal the space-filled values set below.
            strKeySearch(1) = "ItemCode"
            strKeySearch(2) = "SortLctn1"
            strKeySearch(3) = "SortLctn2"
            strKeySearch(4) = "SortLctn3"
            strKeySearch(5) = "ItemInCode"
            strKeySearch(6) = "TempSerial"

            ' The group passed in overrides the stored search key. Both the search key and the
            ' group passed from fMakeRecovery2 are RTrim'd, which the trimmed comparison in the
            ' loop relies on.
            strKeyValue(0) = gstrctCALNOREX.strSearchKey
            If pstrItemGr IsNot Nothing Then
                strKeyValue(0) = pstrItemGr
            End If
            ' Space widths are 30, 5, 5, 5, 30 and 6. Only rows whose other key columns hold
            ' exactly these space values match.
            strKeyValue(1) = Space(30)
            strKeyValue(2) = Space(5)
            strKeyValue(3) = Space(5)
            strKeyValue(4) = Space(5)
            strKeyValue(5) = Space(30)
            strKeyValue(6) = Space(6)

            keyword_ = ""

            keyword_ = strKeySearch(0) + " = '" + fSqlText(strKeyValue(0)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(1) + " = '" + fSqlText(strKeyValue(1)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(2) + " = '" + fSqlText(strKeyValue(2)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(3) + " = '" + fSqlText(strKeyValue(3)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(4) + " = '" + fSqlText(strKeyValue(4)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(5) + " = '" + fSqlText(strKeyValue(5)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(6) + " = '" + fSqlText(strKeyValue(6)) + "'"

            ' The PACKCP rows returned here are still to be packed. Their count feeds intNumOfPkg
            ' but not intNumOfScanned.
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & keyword_)

            ' The loop below walks this alias, not tmpStr, because fGetKasoLine and fGetCartonType
            ' replace tmpStr with their own query results partway through.
            tmpStr_PKCPRE1 = tmpStr

            Dim columnValue As String

            If tmpStr.Count > 0 Then

                ' Runs over the rows by index, starting from _switch = 0, and ends after the last
                ' row or at the first row whose group differs.
                Do While True

                    _rec = tmpStr_PKCPRE1.Item(_switch)

                    If _rec.TryGetValue("ItemGr", columnValue) Then
                        _gr = RTrim(columnValue)
                    End If

                    If _rec.TryGetValue("WKSumDate", columnValue) Then
                        _date = RTrim(columnValue)
                    End If

                    If _rec.TryGetValue("PackNo", columnValue) Then
                        _seq = RTrim(columnValue)
                    End If

                    If _rec.TryGetValue("CenterCode", columnValue) Then
                        _centercode = RTrim(columnValue)
                    End If

                    If _rec.TryGetValue("Bhk", columnValue) Then
                        _bhk = RTrim(columnValue)
                    End If

                    If _rec.TryGetValue("ItemCode", columnValue) Then
                        _itemcode = RTrim(columnValue)
                    End If

                    If _rec.TryGetValue("StockLctn", columnValue) Then
                        _location = RTrim(columnValue)
                    End If

                    If _rec.TryGetValue("ItemInCode", columnValue) Then
                        _itemincode = RTrim(columnValue)
                    End If

                    If _rec.TryGetValue("BunkatuJ", columnValue) Then
                        _bunkatu = RTrim(columnValue)
                    End If

                    If _rec.TryGetValue("PackNo", columnValue) Then
                        _seq = RTrim(columnValue)
                    End If

                    If _rec.TryGetValue("PackNo", columnValue) Then
                        _seq = RTrim(columnValue)
                    End If

                    ' _gr is trimmed, so a key with trailing spaces would never match and the
                    ' function would return -1 on the first row.
                    If strKeyValue(0) = RTrim(_gr) Then
                        ' The header fields come from the first matching row only. Later rows only
                        ' add item counts.
                        If Not bFirstFlag Then
                            gstrctAlratraCase.YYYYMMDD = RTrim(_date)
                            gstrctCALNOREX.strItemGr = RTrim(_gr)
                            ' ItemGr layout by position: 1-13 Alratra (1-7 Msc, 8-10 PNT, 11-13 TRM),
                            ' 14-20 case number, 21-25 first carton, 26-30 last carton. Mid past
                            ' the end of the string yields an empty string.
                            gstrctPPDisp.strAlratra = Mid(RTrim(_gr), 1, 13)
                            gstrctPPDisp.strMsc = Mid(RTrim(_gr), 1, 7)
                            gstrctPPDisp.strPNT = Mid(RTrim(_gr), 8, 3)
                            gstrctPPDisp.strTRM = Mid(RTrim(_gr), 11, 3)
                            gstrctPPDisp.strCaseNo = Mid(RTrim(_gr), 14, 7)
                            gstrctPPDisp.strCrtnFrom = Mid(RTrim(_gr), 21, 5)
                            gstrctPPDisp.strCrtnTo = Mid(RTrim(_gr), 26, 5)
                            gstrctPPDisp.strCrtnNo = Mid(RTrim(_gr), 21, 5)
                            gstrctPPDisp.strSeq = RTrim(_seq)
                            ' The carton count comes from ItemGr positions 21-25 and 26-30. For
                            ' example, "00003" and "00007" give 7 - 3 + 1 = 5. If ItemGr is
                            ' shorter than 26 characters, strCrtnTo is "" and CLng throws, so the
                            ' exception is logged and the result is -1.
                            gstrctPPDisp.intNumOfCase = CInt(CLng(gstrctPPDisp.strCrtnTo) - CLng(gstrctPPDisp.strCrtnFrom) + 1)
                            gstrctCALNOREX.strCenterCode = RTrim(_centercode)
                            gstrctCALNOREX.strBhk = RTrim(_bhk)

                            ' _no1 chains the two lookups. fGetCartonType runs only when
                            ' fGetKasoLine returned 0, and any nonzero result stops the recovery
                            ' below.
                            If _no1 = 0 Then
                                _no1 = fGetKasoLine("PKCPRE1", _kaso_line)
                            End If
                            gstrctPPDisp.strLine = _kaso_line

                            If _no1 = 0 Then
                                _no1 = fGetCartonType("PKCPRE1", _carton_type)
                            End If

                            If _no1 = 0 Then
                                gstrctPPDisp.strCrtnType = _carton_type
                            End If

                            ' An early exit here happens before the first row's counts are added,
                            ' so the line may be set but the quantities and item count are not.
                            If _no1 <> 0 Then
                                Exit Function
                            End If
                        End If

                        ' The per-item key is ItemCode positions 21-25, then the stock location,
                        ' then the item-in code, all trimmed. fSetQty and fSetPkg accumulate under
                        ' that key, with the third argument 0 here and 1 for scanned rows.
                        gstrctPPDisp.strItemCode = RTrim(_itemcode)
                        gstrctPPDisp.intNumOfPkg += 1
                        gstrctPPDisp.fSetQty(Mid(RTrim(_itemcode), 21, 5) & RTrim(_location) & RTrim(_itemincode), RTrim(_bunkatu), 0)
                        gstrctPPDisp.fSetPkg(Mid(RTrim(_itemcode), 21, 5) & RTrim(_location) & RTrim(_itemincode), 1, 0)
                        ' Item-in codes go in here; the PACKCJ loop adds item-in codes to the same
                        ' distinct set.
                        udtItemInCode.ProcItem(RTrim(_itemincode))
                        bFirstFlag = True
                    Else
                        ' A different group after matching rows ends the scan but keeps them. A
                        ' different group on the very first row returns -1.
                        If bFirstFlag Then
                            Exit Do
                        Else
                            Exit Function
                        End If
                    End If

                    _switch = _switch + 1

                    ' Compares after the increment, so the last index read is Count - 1 and the
                    ' list is never read past its end.
                    If tmpStr_PKCPRE1.Count = _switch Then
                        Exit Do
                    End If

                Loop

            End If

            keyword_ = ""

            keyword_ = strKeySearch(0) + " = '" + fSqlText(strKeyValue(0)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(1) + " = '" + fSqlText(strKeyValue(1)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(2) + " = '" + fSqlText(strKeyValue(2)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(3) + " = '" + fSqlText(strKeyValue(3)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(4) + " = '" + fSqlText(strKeyValue(4)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(5) + " = '" + fSqlText(strKeyValue(5)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(6) + " = '" + fSqlText(strKeyValue(6)) + "'"

            ' PACKCJ is queried with the same seven key values, so it finds the packed rows of the
            ' same carton.
            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & keyword_)
            ' Resets the row index, which still points past the end of the PACKCP rows.
            _switch = 0

            Dim _rec2 As New Dictionary(Of String, String)()

            If tmpStr.Count > 0 Then

                Do While True

                    _rec2 = tmpStr.Item(_switch)

                    If _rec2.TryGetValue("ItemGr", columnValue) Then
                        _gr = RTrim(columnValue)
                    End If

                    If _rec2.TryGetValue("WKSumDate", columnValue) Then
                        _date = RTrim(columnValue)
                    End If

                    If _rec2.TryGetValue("PackNo", columnValue) Then
                        _seq = RTrim(columnValue)
                    End If

                    If _rec2.TryGetValue("CenterCode", columnValue) Then
                        _centercode = RTrim(columnValue)
                    End If

                    If _rec2.TryGetValue("Bhk", columnValue) Then
                        _bhk = RTrim(columnValue)
                    End If

                    If _rec2.TryGetValue("ItemCode", columnValue) Then
                        _itemcode = RTrim(columnValue)
                    End If

                    If _rec2.TryGetValue("StockLctn", columnValue) Then
                        _location = RTrim(columnValue)
                    End If

                    If _rec2.TryGetValue("ItemInCode", columnValue) Then
                        _itemincode = RTrim(columnValue)
                    End If

                    If _rec2.TryGetValue("BunkatuJ", columnValue) Then
                        _bunkatu = RTrim(columnValue)
                    End If

                    If _rec2.TryGetValue("PackNo", columnValue) Then
                        _seq = RTrim(columnValue)
                    End If

                    If _rec2.TryGetValue("PackNo", columnValue) Then
                        _seq = RTrim(columnValue)
                    End If

                    ' Any non-matching PACKCJ row ends the scan at once, whether or not earlier
                    ' rows matched.
                    If strKeyValue(0) = RTrim(_gr) Then
                        gstrctPPDisp.strItemCode = RTrim(_itemcode)
                        gstrctPPDisp.intNumOfPkg += 1
                        gstrctPPDisp.fSetQty(Mid(RTrim(_itemcode), 21, 5) & RTrim(_location) & RTrim(_itemincode), RTrim(_bunkatu), 0)
                        gstrctPPDisp.fSetPkg(Mid(RTrim(_itemcode), 21, 5) & RTrim(_location) & RTrim(_itemincode), 1, 0)

                        ' PACKCJ rows add to both sides: once as packages (third argument 0,
                        ' above) and once as scanned (third argument 1). So intNumOfPkg counts
                        ' PACKCP and PACKCJ rows together.
                        gstrctPPDisp.intNumOfScanned += 1
                        gstrctPPDisp.fSetQty(Mid(RTrim(_itemcode), 21, 5) & RTrim(_location) & RTrim(_itemincode), RTrim(_bunkatu), 1)
                        gstrctPPDisp.fSetPkg(Mid(RTrim(_itemcode), 21, 5) & RTrim(_location) & RTrim(_itemincode), 1, 1)

                        ' This is set for every matching PACKCJ row, so after any packed row the
                        ' part display is unlocked.
                        gstrctPPDispPart.bLocked = False
                        udtItemInCode.ProcItem(RTrim(_itemincode))

                        ' bFirstFlag is never set in this loop. When PACKCP gave no rows, this
                        ' block runs for every matching PACKCJ row and the last row's values
                        ' remain. The date, line and carton type are not set on that path.
                        If Not bFirstFlag Then
                            gstrctCALNOREX.strItemGr = RTrim(_gr)
                            gstrctCALNOREX.strCenterCode = RTrim(_centercode)
                            gstrctCALNOREX.strBhk = RTrim(_bhk)
                            gstrctPPDisp.strAlratra = Mid(RTrim(_gr), 1, 13)
                            gstrctPPDisp.strMsc = Mid(RTrim(_gr), 1, 7)
                            gstrctPPDisp.strPNT = Mid(RTrim(_gr), 8, 3)
                            gstrctPPDisp.strTRM = Mid(RTrim(_gr), 11, 3)
                            gstrctPPDisp.strCaseNo = Mid(RTrim(_gr), 14, 7)
                            gstrctPPDisp.strCrtnFrom = Mid(RTrim(_gr), 21, 5)
                            gstrctPPDisp.strCrtnTo = Mid(RTrim(_gr), 26, 5)
                            gstrctPPDisp.strCrtnNo = Mid(RTrim(_gr), 21, 5)
                            gstrctPPDisp.intNumOfCase = CInt(CLng(gstrctPPDisp.strCrtnTo) - CLng(gstrctPPDisp.strCrtnFrom) + 1)
                            gstrctPPDisp.strSeq = RTrim(_seq)
                        End If

                    Else
                        Exit Do
                    End If

                    _switch = _switch + 1

                    If tmpStr.Count = _switch Then
                        Exit Do
                    End If

                Loop

            ElseIf Not bFirstFlag Then
                ' Neither PACKCP nor PACKCJ holds the group: -1 before any display state is changed.
                Exit Function
            End If

            ' The count of distinct item-in codes across both tables. When neither loop added a
            ' code, which happens if the first PACKCJ row's group differs, intIndex is still -1
            ' and that value is stored.
            gstrctPPDisp.intNumOfItem = udtItemInCode.intIndex

            Dim strKey(2) As String
            Dim strData(2) As String
            Dim _Section_Name As String

            strKey(0) = "CenterCode"
            strKey(1) = "SectionID"
            strKey(2) = "Section"

            ' SectionID and Section must already be set on gstrctCALNOREX. The center code comes from
            ' the first matching PACKCP row.
            strData(0) = gstrctCALNOREX.strCenterCode
            strData(1) = gstrctCALNOREX.strSectionID
            strData(2) = gstrctCALNOREX.strSection

            keyword_ = ""
            keyword_ = strKey(0) + " = '" + fSqlText(strData(0)) + "'"
            keyword_ = keyword_ + " and " + strKey(1) + " = '" + fSqlText(strData(1)) + "'"
            keyword_ = keyword_ + " and " + strKey(2) + " = '" + fSqlText(strData(2)) + "'"

            ' Only the first SECTION row is used. A row without SectionName sets the name to "".
            tmpStr = dbClient.Query("SELECT * FROM SECTION WHERE " & keyword_)


            Dim _rec3 As New Dictionary(Of String, String)()

            _Section_Name = ""

            If tmpStr.Count > 0 Then
                _rec3 = tmpStr.Item(0)

                If _rec3.TryGetValue("SectionName", columnValue) Then
                    _Section_Name = RTrim(columnValue)
                End If

                gstrctCALNOREX.strSectionName = RTrim(_Section_Name)
            Else
                ' On a missing section, the name becomes a single space and the result stays -1,
                ' although the counts above are already filled in.
                gstrctCALNOREX.strSectionName = " "
                Exit Function
            End If


            fMakeRecovery = 0
        Catch ex As Exception
            sErrLog(gAppName, "fMakeRecovery", ex.ToString)
        Finally
        End Try

    End Function


    Public Function fMakeRecovery2() As Integer
        ' Program 5000 saves the carton's ItemCode as its search key. The carton's rows still to
        ' pack (PACKCP) give its group, ItemGr, from which fMakeRecovery rebuilds the carton.
        Dim strKeys() As String = {"ItemCode", "ItemInCode", "PlanSerial"}
        ' The two trailing keys must equal blanks of widths 30 and 6, so only rows with blank
        ' ItemInCode and PlanSerial are found.
        Dim strVals() As String = {gstrctCALNOREX.strSearchKey, Space(30), Space(6)}
        fMakeRecovery2 = -1
        Try
            fOpenPackCP("", "", strKeys, strVals)
            ' tmpStrCP is read as the rows fOpenPackCP just loaded. No row returns -1 without
            ' calling fMakeRecovery.
            If tmpStrCP.Count = 0 Then
                Exit Function
            End If
            ' Only the first row's group is used. If that row lacks an ItemGr column, the
            ' dictionary indexer throws KeyNotFoundException, and the catch logs it and returns
            ' -1.
            fMakeRecovery2 = fMakeRecovery(RTrim(tmpStrCP(0)("ItemGr")))
        Catch ex As Exception
            sErrLog(gAppName, "fMakeRecovery2", ex.ToString)
        End Try
    End Function

    Public Function fMakeRecovery4Ohmono() As Integer


    End Function

    Public Function fMakeRecovery4Ohmono2() As Integer


    End Function


    ''' <summary>
    ''' Rebuilds the display for the group in gstrctCALNOREX.strItemGr from PACKCP alone: header
    ''' fields from the first row, then quantities from PackQtyP and PackQtyJ for every row, then
    ''' the section name. The group must already be stored, for example by fMakeRecovery.
    ''' </summary>
    Public Function fMakeRecovery4Deliv() As Integer
        Dim strKeySearch(6) As String
        Dim strKeyValue(6) As String
        Dim _gr As String = ""
        Dim _date As String = ""
        Dim _seq As String = ""
        Dim _centercode As String = ""
        Dim _itemid As String = ""
        Dim _bhk As String = ""
        Dim _sortlctn3 As String = ""
        Dim _itemcode As String = ""
        Dim _location As String = ""
        Dim _itemincode As String = ""
        Dim _bunkatu As String = ""
        Dim _PackQtyP As String = ""
        Dim _PackQtyJ As String = ""

        Dim _switch As Integer = 0
        Dim bFirstFlag As Boolean
        Dim _no1 As Integer = -1
        Dim _kasono As Integer = -1
        Dim _kaso_line As String

        Dim KEY1 As String
        Dim SECNO As String

        bFirstFlag = False

        KEY1 = "KEYCP1"
        SECNO = "KEYSEC1"
        fMakeRecovery4Deliv = -1


        strKeySearch(0) = "ItemGr"
        strKeySearch(1) = "ItemCode"
        strKeySearch(2) = "SortLctn1"
        strKeySearch(3) = "SortLctn2"
        strKeySearch(4) = "SortLctn3"
        strKeySearch(5) = "ItemInCode"
        strKeySearch(6) = "TempSerial"

        ' The group comes from the stored ItemGr, not the search key, and the other six key values
        ' are the same blank widths that fMakeRecovery uses.
        strKeyValue(0) = gstrctCALNOREX.strItemGr
        strKeyValue(1) = Space(30)
        strKeyValue(2) = Space(5)
        strKeyValue(3) = Space(5)
        strKeyValue(4) = Space(5)
        strKeyValue(5) = Space(30)
        strKeyValue(6) = Space(6)

        Try
            Dim keyword_ As String = ""

            keyword_ = ""
            keyword_ = strKeySearch(0) + " = '" + fSqlText(strKeyValue(0)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(1) + " = '" + fSqlText(strKeyValue(1)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(2) + " = '" + fSqlText(strKeyValue(2)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(3) + " = '" + fSqlText(strKeyValue(3)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(4) + " = '" + fSqlText(strKeyValue(4)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(5) + " = '" + fSqlText(strKeyValue(5)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(6) + " = '" + fSqlText(strKeyValue(6)) + "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & keyword_)

            ' As in fMakeRecovery, the loop reads this alias because fGetKasoLine overwrites
            ' tmpStr.
            tmpStr_PKCPRE1 = tmpStr

            Dim _rec4 As New Dictionary(Of String, String)()

            Dim columnValue As String

            If tmpStr.Count > 0 Then
                _switch = 0
                Do While True
                    _rec4 = tmpStr_PKCPRE1.Item(_switch)

                    If _rec4.TryGetValue("ItemGr", columnValue) Then
                        _gr = RTrim(columnValue)
                    End If

                    If _rec4.TryGetValue("WKSumDate", columnValue) Then
                        _date = RTrim(columnValue)
                    End If

                    If _rec4.TryGetValue("PackNo", columnValue) Then
                        _seq = RTrim(columnValue)
                    End If

                    If _rec4.TryGetValue("CenterCode", columnValue) Then
                        _centercode = RTrim(columnValue)
                    End If

                    If _rec4.TryGetValue("ItemInID", columnValue) Then
                        _itemid = RTrim(columnValue)
                    End If
                    If _rec4.TryGetValue("Bhk", columnValue) Then
                        _bhk = RTrim(columnValue)
                    End If
                    If _rec4.TryGetValue("SortLctn3", columnValue) Then
                        _sortlctn3 = RTrim(columnValue)
                    End If

                    If _rec4.TryGetValue("ItemCode", columnValue) Then
                        _itemcode = RTrim(columnValue)
                    End If

                    If _rec4.TryGetValue("StockLctn", columnValue) Then
                        _location = RTrim(columnValue)
                    End If

                    If _rec4.TryGetValue("ItemInCode", columnValue) Then
                        _itemincode = RTrim(columnValue)
                    End If

                    If _rec4.TryGetValue("BunkatuJ", columnValue) Then
                        _bunkatu = RTrim(columnValue)
                    End If

                    If _rec4.TryGetValue("PackQtyP", columnValue) Then
                        _PackQtyP = RTrim(columnValue)
                    End If

                    If _rec4.TryGetValue("PackQtyJ", columnValue) Then
                        _PackQtyJ = RTrim(columnValue)
                    End If

                    ' Header fields, including the carton count from positions 21-25 and 26-30,
                    ' are taken from the first matching row only.
                    If RTrim(_gr) = strKeyValue(0) Then
                        If Not bFirstFlag Then
                            gstrctAlratraCase.YYYYMMDD = RTrim(_date)
                            gstrctCALNOREX.strItemGr = RTrim(_gr)
                            gstrctPPDisp.strAlratra = Mid(RTrim(_gr), 1, 13)
                            gstrctPPDisp.strMsc = Mid(RTrim(_gr), 1, 7)
                            gstrctPPDisp.strPNT = Mid(RTrim(_gr), 8, 3)
                            gstrctPPDisp.strTRM = Mid(RTrim(_gr), 11, 3)
                            gstrctPPDisp.strCaseNo = Mid(RTrim(_gr), 14, 7)
                            gstrctPPDisp.strCrtnFrom = Mid(RTrim(_gr), 21, 5)
                            gstrctPPDisp.strCrtnTo = Mid(RTrim(_gr), 26, 5)
                            gstrctPPDisp.strCrtnNo = Mid(RTrim(_gr), 21, 5)
                            gstrctPPDisp.strSeq = RTrim(_seq)
                            gstrctPPDisp.intNumOfCase = CInt(CLng(gstrctPPDisp.strCrtnTo) - CLng(gstrctPPDisp.strCrtnFrom) + 1)
                            gstrctCALNOREX.strCenterCode = RTrim(_centercode)
                            gstrctCALNOREX.strBhk = RTrim(_bhk)

                            ' A failed line lookup ends the function with -1 before any quantity
                            ' is set. The carton type is not looked up on this path.
                            If fGetKasoLine(KEY1, _kaso_line) = 0 Then
                                gstrctPPDisp.strLine = _kaso_line
                            Else
                                Exit Function
                            End If
                        End If

                        gstrctPPDisp.strItemCode = RTrim(_itemcode)
                        gstrctPPDisp.intNumOfPkg += 1
                        ' Mode 2 stores the row's PackQtyP under the same carton, location and
                        ' item-in key that fMakeRecovery uses. Val turns an empty or non-numeric
                        ' quantity into 0.
                        gstrctPPDisp.fSetQty2(Mid(RTrim(_itemcode), 21, 5) & RTrim(_location) & RTrim(_itemincode), RTrim(_PackQtyP), 2)
                        ' The packed count is kept per carton and part (PackingForm): the highest
                        ' running total that the part's scanned lots hold.
                        gstrctPPDisp.fSetQty2(Mid(RTrim(_itemcode), 21, 5) & RTrim(_itemincode), CStr(Math.Max(gstrctPPDisp.fGetQty(Mid(RTrim(_itemcode), 21, 5) & RTrim(_itemincode), 2), CInt(Val(_PackQtyJ)))), 1)

                        bFirstFlag = True
                        ' Set on every matching row, so once a row has matched, any later exit
                        ' returns 0.
                        fMakeRecovery4Deliv = 0

                    Else
                        ' A mismatched first row returns -1. A mismatch after earlier matches
                        ' returns 0, because the result was already set, and the section lookup is
                        ' skipped.
                        Exit Function
                    End If
                    _switch = _switch + 1

                    If tmpStr_PKCPRE1.Count = _switch Then
                        Exit Do
                    End If
                Loop
            Else
                ' No PACKCP rows returns -1 with no display fields touched.
                fMakeRecovery4Deliv = -1
                Exit Function
            End If

            Dim KEY6(2) As String
            Dim HDREC6(2) As String
            Dim _Section_Name As String

            KEY6(0) = "CenterCode"
            KEY6(1) = "SectionID"
            KEY6(2) = "Section"

            ' The center code comes from the first matching PACKCP row. SectionID and Section must
            ' already be on gstrctCALNOREX.
            HDREC6(0) = gstrctCALNOREX.strCenterCode
            HDREC6(1) = gstrctCALNOREX.strSectionID
            HDREC6(2) = gstrctCALNOREX.strSection

            keyword_ = ""
            keyword_ = KEY6(0) + " = '" + fSqlText(HDREC6(0)) + "'"
            keyword_ = keyword_ + " and " + KEY6(1) + " = '" + fSqlText(HDREC6(1)) + "'"
            keyword_ = keyword_ + " and " + KEY6(2) + " = '" + fSqlText(HDREC6(2)) + "'"

            tmpStr = dbClient.Query("SELECT * FROM SECTION WHERE " & keyword_)


            Dim _rec6 As New Dictionary(Of String, String)()

            _Section_Name = ""

            If tmpStr.Count > 0 Then
                _rec6 = tmpStr.Item(0)

                If _rec6.TryGetValue("SectionName", columnValue) Then
                    _Section_Name = RTrim(columnValue)
                End If

                gstrctCALNOREX.strSectionName = RTrim(_Section_Name)
            Else
                ' Unlike fMakeRecovery, a missing section leaves strSectionName unchanged.
                fMakeRecovery4Deliv = -1
                Exit Function
            End If


            fMakeRecovery4Deliv = 0
        Catch ex As Exception
            sErrLog(gAppName, "fMakeRecovery4Deliv", ex.ToString)
        Finally
        End Try

    End Function



    ''' <summary>
    ''' Finds the line for the current carton from the PLAN row that matches the first PACKCP row in
    ''' tmpStr_PKCPRE1, and writes it to pstrKasoLine padded to two characters. tmpStr_PKCPRE1 must
    ''' be set before the call.
    ''' </summary>
    Public Function fGetKasoLine(ByVal wstrDBName As String, ByRef pstrKasoLine As String) As Integer
        Dim strKeySearch(10) As String
        Dim strKeyValue(10) As String
        Dim _type As String = ""
        Dim _cstmid As String = ""
        Dim _cstmcode As String = ""
        Dim _line As String = ""
        Dim _date As String = ""
        Dim _shift As String = ""
        Dim _itemcode As String = ""

        Try
            fGetKasoLine = -1

            Dim _rec5 As New Dictionary(Of String, String)()
            Dim columnValue As String

            ' Only the first PACKCP row is read. It supplies type, customer, line, production
            ' date, shift and item code for the PLAN key.
            If tmpStr_PKCPRE1.Count > 0 Then
                _rec5 = tmpStr_PKCPRE1.Item(0)

                If _rec5.TryGetValue("PicsType", columnValue) Then
                    _type = RTrim(columnValue)
                End If

                If _rec5.TryGetValue("Cstmid", columnValue) Then
                    _cstmid = RTrim(columnValue)
                End If

                If _rec5.TryGetValue("CstmCode", columnValue) Then
                    _cstmcode = RTrim(columnValue)
                End If

                If _rec5.TryGetValue("Line", columnValue) Then
                    _line = RTrim(columnValue)
                End If

                If _rec5.TryGetValue("ProductDate", columnValue) Then
                    _date = RTrim(columnValue)
                End If

                If _rec5.TryGetValue("Shift", columnValue) Then
                    _shift = RTrim(columnValue)
                End If

                If _rec5.TryGetValue("ItemCode", columnValue) Then
                    _itemcode = RTrim(columnValue)
                End If
            End If

            strKeySearch(0) = "PicsType"
            strKeySearch(1) = "CstmId"
            strKeySearch(2) = "CstmCode"
            strKeySearch(3) = "Line"
            strKeySearch(4) = "YYYYMMDDS"
            strKeySearch(5) = "Msc"
            strKeySearch(6) = "Pnt"
            strKeySearch(7) = "Trm"
            strKeySearch(8) = "Lot"
            strKeySearch(9) = "Gr"
            strKeySearch(10) = "Seq"

            strKeyValue(0) = _type
            strKeyValue(1) = _cstmid
            strKeyValue(2) = _cstmcode
            strKeyValue(3) = _line
            ' The date column is ProductDate and Shift joined with no separator.
            strKeyValue(4) = _date + _shift
            ' ItemCode is split by position: 1-7 Msc, 8-10 Pnt, 11-13 Trm, 14-16 Lot, 17-18 Gr and
            ' 19-20 Seq. A shorter code gives "" for the parts past its end.
            strKeyValue(5) = Mid(_itemcode, 1, 7)
            strKeyValue(6) = Mid(_itemcode, 8, 3)
            strKeyValue(7) = Mid(_itemcode, 11, 3)
            strKeyValue(8) = Mid(_itemcode, 14, 3)
            strKeyValue(9) = Mid(_itemcode, 17, 2)
            strKeyValue(10) = Mid(_itemcode, 19, 2)

            Dim keyword_ As String = ""

            keyword_ = ""
            keyword_ = strKeySearch(0) + " = '" + fSqlText(strKeyValue(0)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(1) + " = '" + fSqlText(strKeyValue(1)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(2) + " = '" + fSqlText(strKeyValue(2)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(3) + " = '" + fSqlText(strKeyValue(3)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(4) + " = '" + fSqlText(strKeyValue(4)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(5) + " = '" + fSqlText(strKeyValue(5)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(6) + " = '" + fSqlText(strKeyValue(6)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(7) + " = '" + fSqlText(strKeyValue(7)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(8) + " = '" + fSqlText(strKeyValue(8)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(9) + " = '" + fSqlText(strKeyValue(9)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(10) + " = '" + fSqlText(strKeyValue(10)) + "'"

            ' This replaces tmpStr, which is why the recovery loops walk tmpStr_PKCPRE1 instead.
            tmpStr = dbClient.Query("SELECT * FROM PLAN WHERE " & keyword_)

            Dim _rec6 As New Dictionary(Of String, String)()
            Dim _KasoLine As String = ""

            If tmpStr.Count > 0 Then
                _rec6 = tmpStr.Item(0)

                If _rec6.TryGetValue("KasoLine", columnValue) Then
                    _KasoLine = RTrim(columnValue)
                End If

                ' Pads to two characters. For example, a line "A" becomes "A " and "12" stays
                ' "12". Only the first PLAN row is used.
                pstrKasoLine = RTrim(_KasoLine).PadRight(2)


            End If

            ' Returns 0 even when PLAN has no match. pstrKasoLine then keeps whatever the caller
            ' passed in.
            fGetKasoLine = 0
        Catch ex As Exception
            sErrLog(gAppName, "fGetKasoLine", ex.ToString)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Finds the carton type in SPM for the part on the first PACKCP row in tmpStr_PKCPRE1. Returns
    ''' -1 with pstrCartonType unchanged when no SPM row matches.
    ''' </summary>
    Public Function fGetCartonType(ByVal wstrDBName As String, _
                            ByRef pstrCartonType As String) As Integer
        Dim strKeySearch(11) As String
        Dim strKeyValue(11) As String
        Dim _year As String = ""
        Dim _pics_type As String = ""
        Dim _cstmid As String = ""
        Dim _cstmcode As String = ""
        Dim _Item_Code As String = ""
        Dim _Iteminc As String = ""
        Dim _partid As String = ""


        Try

            fGetCartonType = -1

            Dim _rec5 As New Dictionary(Of String, String)()
            Dim columnValue As String

            ' Reads the first PACKCP row only. An empty list leaves every key part at "".
            If tmpStr_PKCPRE1.Count > 0 Then
                _rec5 = tmpStr_PKCPRE1.Item(0)

                If _rec5.TryGetValue("PicsType", columnValue) Then
                    _pics_type = RTrim(columnValue)
                End If

                If _rec5.TryGetValue("Cstmid", columnValue) Then
                    _cstmid = RTrim(columnValue)
                End If

                If _rec5.TryGetValue("CstmCode", columnValue) Then
                    _cstmcode = RTrim(columnValue)
                End If

                If _rec5.TryGetValue("ItemInCode", columnValue) Then
                    _Iteminc = RTrim(columnValue)
                End If

                If _rec5.TryGetValue("PartID", columnValue) Then
                    _partid = RTrim(columnValue)
                End If

                If _rec5.TryGetValue("ItemCode", columnValue) Then
                    _Item_Code = RTrim(columnValue)
                End If

            End If

            strKeySearch(0) = "YYYYMMDD"
            strKeySearch(1) = "PicsType"
            strKeySearch(2) = "CstmId"
            strKeySearch(3) = "CstmCode"
            strKeySearch(4) = "Msc"
            strKeySearch(5) = "Pnt"
            strKeySearch(6) = "Trm"
            strKeySearch(7) = "Gr"
            strKeySearch(8) = "PartNo"
            strKeySearch(9) = "PartCL"
            strKeySearch(10) = "PartZnc"
            strKeySearch(11) = "PartID"

            strKeyValue(0) = RTrim(_year)
            strKeyValue(1) = RTrim(_pics_type)
            strKeyValue(2) = RTrim(_cstmid)
            strKeyValue(3) = RTrim(_cstmcode)
            ' ItemCode positions 1-7, 8-10, 11-13 and 17-18 give Msc, Pnt, Trm and Gr. Each part
            ' is trimmed, unlike the PLAN key in fGetKasoLine.
            strKeyValue(4) = RTrim(Mid(_Item_Code, 1, 7))
            strKeyValue(5) = RTrim(Mid(_Item_Code, 8, 3))
            strKeyValue(6) = RTrim(Mid(_Item_Code, 11, 3))
            strKeyValue(7) = RTrim(Mid(_Item_Code, 17, 2))
            ' The item-in code splits into PartNo (1-10), PartCL (11-12) and PartZnc (13), each
            ' trimmed.
            strKeyValue(8) = RTrim(Mid(_Iteminc, 1, 10))
            strKeyValue(9) = RTrim(Mid(_Iteminc, 11, 2))
            strKeyValue(10) = RTrim(Mid(_Iteminc, 13, 1))
            strKeyValue(11) = RTrim(_partid)


            Dim keyword_ As String = ""

            keyword_ = ""
            keyword_ = strKeySearch(0) + " = '" + fSqlText(strKeyValue(0)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(1) + " = '" + fSqlText(strKeyValue(1)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(2) + " = '" + fSqlText(strKeyValue(2)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(3) + " = '" + fSqlText(strKeyValue(3)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(4) + " = '" + fSqlText(strKeyValue(4)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(5) + " = '" + fSqlText(strKeyValue(5)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(6) + " = '" + fSqlText(strKeyValue(6)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(7) + " = '" + fSqlText(strKeyValue(7)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(8) + " = '" + fSqlText(strKeyValue(8)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(9) + " = '" + fSqlText(strKeyValue(9)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(10) + " = '" + fSqlText(strKeyValue(10)) + "'"
            keyword_ = keyword_ + " and " + strKeySearch(11) + " = '" + fSqlText(strKeyValue(11)) + "'"

            ' Only the first SPM row is used, and a row without CartonType gives "".
            tmpStr = dbClient.Query("SELECT * FROM SPM WHERE " & keyword_)

            Dim _rec7 As New Dictionary(Of String, String)()
            Dim _Carton_Type As String = ""

            If tmpStr.Count > 0 Then
                _rec7 = tmpStr.Item(0)

                If _rec7.TryGetValue("CartonType", columnValue) Then
                    _Carton_Type = RTrim(columnValue)
                End If

                pstrCartonType = RTrim(_Carton_Type)
            Else
                ' No SPM row leaves the result at -1, so fMakeRecovery stops before setting
                ' strCrtnType.
                Exit Function
            End If


            fGetCartonType = 0
        Catch ex As Exception
            sErrLog(gAppName, "fGetCartonType", ex.ToString)
        Finally
        End Try

    End Function


End Module

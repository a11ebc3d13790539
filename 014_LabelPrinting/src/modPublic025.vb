Imports BTClientLib

''' <summary>
''' Holds the data steps of one pack scan: it checks STOCK, finds the next PACKCP part and copies it
''' into the global display records, writes the picked row to PACKCJ, then updates PACKCP, STOCK,
''' LOCATION and PACKPLAN. The functions take their inputs from the first rows cached in tmpStrCP,
''' tmpStrSTOCK and tmpStrCJ and from the global records, so the order in which callers run them
''' decides which rows they key on. Most functions start their result at -1, set 0 only after every
''' step passes, and log exceptions through sErrLog instead of rethrowing them.
''' </summary>
Module modPublic025
    ''' <summary>
    ''' All reads go through Query, which returns a list of rows as dictionaries keyed by column
    ''' name. All writes go through Execute, whose returned row count the callers compare with zero
    ''' to decide failure.
    ''' </summary>
    Private dbClient As BtrieveDbClient 'データベースへのアクセッサ
    ''' <summary>
    ''' Every Query in this module replaces this list, so it only ever holds the latest result. A
    ''' function that walks it must finish reading before it calls another function here that
    ''' queries. Rows are read with TryGetValue, so a column missing from a row leaves the receiving
    ''' variable as it was.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String)) '処理中の読込データ
    ''' <summary>
    ''' Set by each Execute. Every caller compares it with zero: fUpdatePackPlan2 only logs a zero
    ''' and carries on, while the other callers stop with -1.
    ''' </summary>
    Private affected_rows As Integer  'DML操作後の影響を受けた行数

    'SQL文字列リテラル用に単一引用符を二重化する
    Private Function fSqlLiteral(ByVal pstrValue As String) As String
        ' Doubles each single quote so the value can sit inside a '...' SQL literal; for example
        ' ab'c becomes ab''c. Nothing is first turned into an empty string, so the result is never
        ' Nothing.
        Return If(pstrValue, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Looks up the STOCK row for one serial number of the current PicsType, Cstmid, CstmCode,
    ''' CenterCode, Bhk and inner item, and classifies it. It returns 0 when the row passes every
    ''' check, 1 when ZaikoStatus is 7 and pintFlag is not 2, 2 when the status is none of 3, 4, 5
    ''' or 7, 3 when Location differs from gstrctPPDispPart.strLocation, 4 when no row matches all
    ''' eight keys, and -1 on an exception.
    ''' </summary>
    Public Function fCheckStock(ByVal pstrSerial As String, Optional ByVal pintFlag As Integer = 0) As Integer
        Dim intRtn As Integer
        ' strField and strSearch are index-paired: strField(i) names the column that strSearch(i)
        ' must match. The same order is used both for the WHERE clause and for the check on the
        ' returned row.
        Dim strField(7) As String       'フィールド名配列
        Dim strSearch(7) As String      '検索値配列
        Dim strWhere As String          'Where文字列

        ' -1 survives only when an exception occurs, because each path through the checks below
        ' sets 0 or one of 1 to 4.
        intRtn = -1

        ' The keys come from global records filled before the scan. gstrctPPDispPart.strItemInID
        ' and strItemInCode are set by fSearchPackCP or fSrchPackCP4Ohmono, so one of those must
        ' have run for the current part.
        strField(0) = "PicsType"
        strSearch(0) = gstrctKDHT.strPackType
        strField(1) = "Cstmid"
        strSearch(1) = gstrctKDHT.strCstmid
        strField(2) = "CstmCode"
        strSearch(2) = gstrctKDHT.strCstmCode
        strField(3) = "CenterCode"
        strSearch(3) = gstrctCALNOREX.strCenterCode
        strField(4) = "Bhk"
        strSearch(4) = gstrctCALNOREX.strBhk
        strField(5) = "Itemid"
        strSearch(5) = gstrctPPDispPart.strItemInID
        strField(6) = "ItemCode"
        strSearch(6) = gstrctPPDispPart.strItemInCode
        strField(7) = "SerialNo"
        strSearch(7) = pstrSerial

        Try
            strWhere = ""
            '検索文字列作成
            strWhere = strField(0) & " = '" & fSqlLiteral(strSearch(0)) & "' and "
            strWhere = strWhere & strField(1) & " = '" & fSqlLiteral(strSearch(1)) & "' and "
            strWhere = strWhere & strField(2) & " = '" & fSqlLiteral(strSearch(2)) & "' and "
            strWhere = strWhere & strField(3) & " = '" & fSqlLiteral(strSearch(3)) & "' and "
            strWhere = strWhere & strField(4) & " = '" & fSqlLiteral(strSearch(4)) & "' and "
            strWhere = strWhere & strField(5) & " = '" & fSqlLiteral(strSearch(5)) & "' and "
            strWhere = strWhere & strField(6) & " = '" & fSqlLiteral(strSearch(6)) & "' and "
            strWhere = strWhere & strField(7) & " = '" & fSqlLiteral(strSearch(7)) & "'"
            ' Only the first returned row is examined; any further rows are ignored.
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strWhere)

            Dim dt As New Dictionary(Of String, String)
            ' With no rows, dt stays empty, every TryGetValue fails and the fields stay Nothing.
            ' RTrim turns Nothing into an empty string, so the key check below fails for any
            ' non-blank search value and 4 is returned.
            If tmpStr.Count > 0 Then dt = tmpStr(0)
            ' strWk is shared by all the TryGetValue calls; each call assigns its field only when
            ' that column exists in the row.
            Dim strWk As String = Nothing
            Dim strPicsType As String = Nothing
            Dim strCstmid As String = Nothing
            Dim strCstmCode As String = Nothing
            Dim strCenterCode As String = Nothing
            Dim strBhk As String = Nothing
            Dim strLocation As String = Nothing
            Dim strItemid As String = Nothing
            Dim strItemCode As String = Nothing
            Dim strZaikoStatus As String = Nothing
            Dim strSerialNo As String = Nothing

            If dt.TryGetValue("PicsType", strWk) = True Then strPicsType = RTrim(strWk)
            If dt.TryGetValue("Cstmid", strWk) = True Then strCstmid = RTrim(strWk)
            If dt.TryGetValue("CstmCode", strWk) = True Then strCstmCode = RTrim(strWk)
            If dt.TryGetValue("CenterCode", strWk) = True Then strCenterCode = RTrim(strWk)
            If dt.TryGetValue("Bhk", strWk) = True Then strBhk = RTrim(strWk)
            If dt.TryGetValue("Location", strWk) = True Then strLocation = RTrim(strWk)
            If dt.TryGetValue("Itemid", strWk) = True Then strItemid = RTrim(strWk)
            If dt.TryGetValue("ItemCode", strWk) = True Then strItemCode = RTrim(strWk)
            If dt.TryGetValue("ZaikoStatus", strWk) = True Then strZaikoStatus = RTrim(strWk)
            If dt.TryGetValue("SerialNo", strWk) = True Then strSerialNo = RTrim(strWk)

            ' Both sides are right-trimmed, so padding from fixed-width columns does not prevent a
            ' match. All eight keys must agree, or the row counts as not found and the result is
            ' 4.
            If RTrim(strSearch(0)) = RTrim(strPicsType) And
                RTrim(strSearch(1)) = RTrim(strCstmid) And
                RTrim(strSearch(2)) = RTrim(strCstmCode) And
                RTrim(strSearch(3)) = RTrim(strCenterCode) And
                RTrim(strSearch(4)) = RTrim(strBhk) And
                RTrim(strSearch(5)) = RTrim(strItemid) And
                RTrim(strSearch(6)) = RTrim(strItemCode) And
                RTrim(strSearch(7)) = RTrim(strSerialNo) Then

                ' Status 7 is tested first, and only when pintFlag is not 2. Example: status 7
                ' with pintFlag 0 gives 1, while the same row with pintFlag 2 falls through both
                ' tests to the location check.
                If "7" = RTrim(strZaikoStatus) And Not pintFlag = 2 Then
                    intRtn = 1  '登録済み
                    Exit Try
                ElseIf "3" <> RTrim(strZaikoStatus) And _
                       "4" <> RTrim(strZaikoStatus) And _
                       "5" <> RTrim(strZaikoStatus) And _
                       "7" <> RTrim(strZaikoStatus) Or _
                       "7" = RTrim(strZaikoStatus) And Not pintFlag = 2 Then
                    ' And binds tighter than Or, so the condition above reads (not 3, 4, 5 or 7)
                    ' Or (7 And pintFlag not 2). The second half was already taken by the first
                    ' branch, so 2 here means a status outside 3, 4, 5 and 7. Example: status 1
                    ' gives 2, while status 4 goes on to the location check.
                    intRtn = 2  '在庫ステータスエラー
                    Exit Try
                Else
                    ' Reached for status 3, 4 or 5, or for 7 when pintFlag is 2.
                    ' gstrctPPDispPart.strLocation is compared untrimmed against the trimmed
                    ' stored Location. Example: a stored 'A1023 ' trims to 'A1023' and matches a
                    ' strLocation of 'A1023'.
                    If gstrctPPDispPart.strLocation <> RTrim(strLocation) Then '登録ロケーション
                        intRtn = 3  'ロケーションエラー
                        Exit Try
                    End If
                End If
            Else
                intRtn = 4  'データなし(在庫エラー)
                Exit Try
            End If

            ' Reached only when no check above exited; every failing branch leaves through Exit
            ' Try with its code already set.
            intRtn = 0
        Catch ex As Exception
            ' An exception leaves intRtn at -1, which callers can tell apart from the check
            ' results 1 to 4.
            sErrLog(gAppName, "fCheckStock", ex.ToString)
        End Try

        fCheckStock = intRtn
    End Function

    ''' <summary>
    ''' Tells whether pstrSerial already appears as SerialNo on a PACKCP row of the current group
    ''' whose ItemInCode equals gstrctPPDispPart.strItemInCode. It returns 1 when it does, 0 when
    ''' the run of such rows ends without it, and -1 when the query returns no rows or throws.
    ''' pstrSerial is untyped and is compared with the right-trimmed SerialNo, so it should be
    ''' passed without trailing blanks.
    ''' </summary>
    Public Function fCheckDScan(ByVal pstrSerial) As Integer
        Dim intRtn As Integer
        Dim strField(6) As String   'フィールド名配列
        Dim strSearch(6) As String  '検索値配列
        Dim strWhere As String      'Where文字列

        intRtn = -1

        Try
            strField(0) = "ItemGr"            '商品群コード（７０桁）
            strField(1) = "ItemCode"          '商品コード（３０桁）
            strField(2) = "SortLctn1"         '仕分ロケーション１
            strField(3) = "SortLctn2"         '仕分ロケーション２
            strField(4) = "SortLctn3"         '仕分ロケーション３
            strField(5) = "ItemInCode"        '内数量コード（３０桁）
            strField(6) = "TempSerial"        '仮シリアルＮＯ

            strSearch(0) = gstrctCALNOREX.strItemGr
            ' ItemGr is the only non-blank key in this query. The loop below decides by its own
            ' comparisons which returned rows belong to the group and item.
            strSearch(1) = Space(30)
            strSearch(2) = Space(5)
            strSearch(3) = Space(5)
            strSearch(4) = Space(5)
            strSearch(5) = Space(30)
            strSearch(6) = Space(6)

            strWhere = ""
            strWhere = strField(0) & " = '" & strSearch(0) & "'"
            strWhere = strWhere & " and " & strField(1) & " = '" & strSearch(1) & "'"
            strWhere = strWhere & " and " & strField(2) & " = '" & strSearch(2) & "'"
            strWhere = strWhere & " and " & strField(3) & " = '" & strSearch(3) & "'"
            strWhere = strWhere & " and " & strField(4) & " = '" & strSearch(4) & "'"
            strWhere = strWhere & " and " & strField(5) & " = '" & strSearch(5) & "'"
            strWhere = strWhere & " and " & strField(6) & " = '" & strSearch(6) & "'"
            ' The result replaces whatever tmpStr held from the previous query.
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWhere)

            Dim dt As New Dictionary(Of String, String)
            Dim valueItemGr As String = ""          '商品群コード（７０桁）
            Dim valueItemCode As String = ""        '商品コード（３０桁）
            Dim valueItemInCode As String = ""      '内数量コード（３０桁）
            Dim valueSerialNo As String = ""
            Dim intCount As Integer = 0
            'DBから読み込んだtmpStr配列の中身を順番にチェックしていく
            If tmpStr.Count > 0 Then
                Do
                    ' The walk stops at the first row whose ItemGr or ItemInCode differs, so only
                    ' the leading run of matching rows is searched. A matching row that comes
                    ' after a different one is never reached.
                    dt = tmpStr(intCount)                   'PACKCPテーブルの読込データを格納(TmpStr(intCount)にはPACKCP内１レコードの情報が格納されている）
                    Dim strWk As String = Nothing
                    If dt.TryGetValue("ItemGr", strWk) = True Then valueItemGr = RTrim(strWk)
                    If dt.TryGetValue("ItemInCode", strWk) = True Then valueItemInCode = RTrim(strWk)
                    If dt.TryGetValue("SerialNo", strWk) = True Then valueSerialNo = RTrim(strWk)

                    ' strSearch(0) is compared untrimmed, so gstrctCALNOREX.strItemGr must carry
                    ' no trailing blanks for any row to match.
                    If strSearch(0) = RTrim(valueItemGr) And _
                        gstrctPPDispPart.strItemInCode = RTrim(valueItemInCode) Then
                        ' A row in the run whose serial differs does not end the walk; only a row
                        ' outside the group or inner item does.
                        If pstrSerial = valueSerialNo Then
                            intRtn = 1  'OK
                            Exit Try
                        End If
                    Else
                        Exit Do
                    End If
                    intCount = intCount + 1
                Loop While intCount <> tmpStr.Count
            Else
                ' When the query returns no rows, the result is -1, the same code as an exception.
                Exit Try
            End If

            ' The run of matching rows ended without the serial.
            intRtn = 0
        Catch ex As Exception
            sErrLog(gAppName, "fCheckDScan", ex.ToString)
        End Try

        fCheckDScan = intRtn
    End Function

    ''' <summary>
    ''' Finds the PACKCP row at position gstrctCALNOREX.intIndex among the rows of the current
    ''' carton and copies it into gstrctPPDisp and gstrctPPDispPart. If the carton has too few rows,
    ''' it steps to the neighbouring carton in pintDirection, within the range held in ItemGr
    ''' characters 21 to 30, and retries. Failing that, it re-queries by group and takes the first
    ''' row. It returns 0 when a row is loaded, -2 when the group search finds none, and -1 when the
    ''' first query returns no rows or on an exception. Declared without As, so the result is an
    ''' Object.
    ''' </summary>
    Public Function fSearchPackCP(Optional ByVal pintDirection As Integer = 0)
        Dim intSn As Integer
        Dim blFound As Boolean
        Dim strField(6) As String       'フィールド名配列
        Dim strSearch(6) As String      '検索値配列
        Dim strWhere As String          'Where文字列
        ' The carton number on entry. It is compared at the end with the carton of the loaded row,
        ' to raise bNextCarton when the search moved to another carton.
        Dim strCrtnNo As String = gstrctPPDisp.strCrtnNo
        Dim strZaikoNo As String
        Dim strStockLctn As String
        Dim strItemID As String                    '商品ID
        Dim strItemInCodeDisp As String
        Dim intCount As Integer

        ' Preset so that each Exit Function and the Catch path return -1 unless a later line sets
        ' 0 or -2.
        fSearchPackCP = -1

        strField(0) = "ItemGr"            '商品群コード（７０桁）
        strField(1) = "ItemCode"          '商品コード（３０桁）
        strField(2) = "SortLctn1"         '仕分ロケーション１
        strField(3) = "SortLctn2"         '仕分ロケーション２
        strField(4) = "SortLctn3"         '仕分ロケーション３
        strField(5) = "ItemInCode"        '内数量コード（３０桁）
        strField(6) = "TempSerial"        '仮シリアルＮＯ

        blFound = False

        Try
            ' Each pass queries the carton named by gstrctPPDisp.strCrtnNo, which the neighbour
            ' step at the end of the pass may change before the next pass.
            Do While Not blFound
                strSearch(0) = gstrctCALNOREX.strItemGr
                ' A carton's ItemCode is the first 20 characters of ItemGr followed by the
                ' 5-character carton number. Example: with strCrtnNo '00002', the key is ItemGr's
                ' first 20 characters plus '00002', 25 characters in all.
                strSearch(1) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
                strSearch(2) = Space(5)
                strSearch(3) = Space(5)
                strSearch(4) = Space(5)
                strSearch(5) = Space(30)
                strSearch(6) = Space(6)
                strWhere = ""
                strWhere = strField(0) & " = '" & strSearch(0) & "'"
                strWhere = strWhere & " and " & strField(1) & " = '" & strSearch(1) & "'"
                strWhere = strWhere & " and " & strField(2) & " = '" & strSearch(2) & "'"
                strWhere = strWhere & " and " & strField(3) & " = '" & strSearch(3) & "'"
                strWhere = strWhere & " and " & strField(4) & " = '" & strSearch(4) & "'"
                strWhere = strWhere & " and " & strField(5) & " = '" & strSearch(5) & "'"
                strWhere = strWhere & " and " & strField(6) & " = '" & strSearch(6) & "'"
                ' Overwrites tmpStr; the walk below finishes reading it before anything else in
                ' this function queries.
                tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWhere)
                Dim dt1 As New Dictionary(Of String, String)
                Dim wk_itmGr As String = ""          '商品群コード（７０桁）
                Dim wk_itmC As String = ""           '商品コード（３０桁）
                Dim wk_StockLctn As String = ""
                Dim wk_ItemID As String = ""
                Dim wk_ItemInID As String = ""       '内数量ID
                Dim wk_ItemInCode As String = ""     '内数量コード（３０桁）
                Dim wk_ItemInCodeDisp As String = ""
                Dim wk_PlanSerial As String = ""
                Dim wk_BunkatuJ As String = ""
                Dim rc As Integer = 0
                ' intCount counts only rows of this carton, so intIndex is a position within the
                ' carton, with 0 for its first row.
                intCount = 0
                If tmpStr.Count > 0 Then
                    ' Walks the leading run of rows whose ItemGr and ItemCode equal the key. The
                    ' first other row ends the walk, and so does the end of the list.
                    Do While Not blFound
                        dt1 = tmpStr(rc)                   'PACKCPテーブルの読込データを格納
                        Dim wk As String = Nothing
                        If dt1.TryGetValue("ItemGr", wk) = True Then wk_itmGr = RTrim(wk)
                        If dt1.TryGetValue("ItemCode", wk) = True Then wk_itmC = RTrim(wk)
                        If dt1.TryGetValue("StockLctn", wk) = True Then wk_StockLctn = RTrim(wk)
                        If dt1.TryGetValue("ItemID", wk) = True Then wk_ItemID = RTrim(wk)
                        If dt1.TryGetValue("ItemInID", wk) = True Then wk_ItemInID = RTrim(wk)
                        If dt1.TryGetValue("ItemInCode", wk) = True Then wk_ItemInCode = RTrim(wk)
                        If dt1.TryGetValue("ItemInCodeDisp", wk) = True Then wk_ItemInCodeDisp = RTrim(wk)
                        If dt1.TryGetValue("PlanSerial", wk) = True Then wk_PlanSerial = RTrim(wk)
                        If dt1.TryGetValue("BunkatuJ", wk) = True Then wk_BunkatuJ = RTrim(wk)
                        If (strSearch(0) = RTrim(wk_itmGr)) And (strSearch(1) = RTrim(wk_itmC)) Then
                            ' Example: with intIndex 2, the first two matching rows only raise
                            ' intCount to 1 and then 2, and the third matching row is loaded. If
                            ' the carton has only two rows, nothing is loaded and the neighbour
                            ' step below runs.
                            If intCount = gstrctCALNOREX.intIndex Then
                                gstrctPPDisp.strItemCode = RTrim(wk_itmC)
                                ' The carton number is characters 21 to 25 of the trimmed
                                ' ItemCode, the reverse of how the key was built above.
                                gstrctPPDisp.strCrtnNo = Mid(RTrim(wk_itmC), 21, 5)
                                strZaikoNo = wk_StockLctn
                                strStockLctn = strZaikoNo.PadRight(5, " ")
                                ' This is the value that fCheckStock compares with STOCK.Location
                                ' before returning 3.
                                gstrctPPDispPart.strLocation = RTrim(wk_StockLctn)       '登録ロケーション
                                ' The location is split into its first two characters and the
                                ' rest. Example: 'A1023' gives strLocation1 'A1' and strLocation2
                                ' '023'.
                                gstrctPPDispPart.strLocation1 = RTrim(Mid(wk_StockLctn, 1, 2))  '登録ロケーション１
                                gstrctPPDispPart.strLocation2 = RTrim(Mid(wk_StockLctn, 3)) '登録ロケーション２
                                gstrctPPDispPart.strID = RTrim(wk_ItemID)            'ITEMID
                                gstrctPPDispPart.strItemCode = RTrim(wk_itmC)        'アイテムコード
                                gstrctPPDispPart.strItemInID = RTrim(wk_ItemInID)    'アイテムインＩＤ
                                gstrctPPDispPart.strItemInCode = RTrim(wk_ItemInCode)  'アイテムインコード
                                strStockLctn = strStockLctn + gstrctPPDispPart.strItemInCode
                                strItemInCodeDisp = RTrim(wk_ItemInCodeDisp)         'アイテムインコード表示
                                ' Only the first 12 characters of ItemInCodeDisp are kept for
                                ' display.
                                gstrctPPDispPart.strPartNoDisp = Mid(strItemInCodeDisp, 1, 12)   '形態コード１２桁（前端１２桁）
                                ' These are fixed positions inside ItemInCode: characters 11 and
                                ' 12 go to strCL and character 13 to strZ. Example: for an
                                ' ItemInCode starting '0123456789XYZ', strCL is 'XY' and strZ is
                                ' 'Z'.
                                gstrctPPDispPart.strCL = RTrim(Mid(wk_ItemInCode, 11, 2))      'ＣーＬ
                                gstrctPPDispPart.strZ = RTrim(Mid(wk_ItemInCode, 13, 1))       'Ｚ
                                ' The plan's PlanSerial; fMakePackCJ uses it as SerialNo when
                                ' intZeroFlg is none of 0, 1 or 3.
                                gstrctPPDispPart.strSerial = RTrim(wk_PlanSerial)      'シリアルＮＯ
                                ' BunkatuJ is the same quantity that fMakePackCJ and fUpdatePackCP
                                ' write as PackQtyJ in their non-zero modes.
                                gstrctPPDispPart.strPackQty = RTrim(wk_BunkatuJ)    '包装数量
                                blFound = True
                            End If
                            intCount = intCount + 1
                        Else
                            Exit Do
                        End If
                        rc = rc + 1
                        ' The walk ends at the last row when the whole list belongs to the carton.
                        If tmpStr.Count = rc Then Exit Do
                    Loop
                Else
                    fSearchPackCP = -1
                    ' Returns -1 at once when the current carton has no rows, without trying a
                    ' neighbouring carton or the group search below.
                    Exit Function
                End If

                '隣接棚を探す時の処理
                If Not blFound Then
                    ' Carton numbers are compared as strings, which orders them correctly only
                    ' because they are 5-digit and zero-padded. Going forward stops at the upper
                    ' bound in ItemGr characters 26 to 30; going backward stops at the lower bound
                    ' in characters 21 to 25. Example: with bounds 00001 and 00003 and current
                    ' carton 00002, going forward gives 00003 and a retry; at 00003 the test fails
                    ' and the loop ends.
                    If pintDirection = G_CONST_DIR_GOFORWARD And gstrctPPDisp.strCrtnNo < Mid(gstrctCALNOREX.strItemGr, 26, 5) Then
                        ' CInt drops the padding and PadLeft restores it, so '00009' plus 1 gives
                        ' '00010'. A non-numeric carton number throws and ends in the Catch with
                        ' -1.
                        gstrctPPDisp.strCrtnNo = CStr(CInt(gstrctPPDisp.strCrtnNo) + 1).PadLeft(5, "0")
                        ' intIndex is a position within one carton, so it restarts at 0 for the
                        ' new carton.
                        gstrctCALNOREX.intIndex = 0
                    ElseIf pintDirection = G_CONST_DIR_GOBACKWARD And gstrctPPDisp.strCrtnNo > Mid(gstrctCALNOREX.strItemGr, 21, 5) Then
                        gstrctPPDisp.strCrtnNo = CStr(CInt(gstrctPPDisp.strCrtnNo) - 1).PadLeft(5, "0")
                        gstrctCALNOREX.intIndex = 0
                    Else
                        ' Either no neighbour remains or no direction was given; the index is
                        ' reset and the group search below takes over.
                        gstrctCALNOREX.intIndex = 0
                        Exit Do
                    End If
                Else
                    Exit Do
                End If

            Loop

            If blFound Then
                If gstrctPPDisp.strCrtnNo <> strCrtnNo Then
                    ' bNextCarton is only ever set to True in this module, never cleared, so a
                    ' caller that reads it after a search must reset it before the search.
                    gstrctPPDispPart.bNextCarton = True
                End If
                fSearchPackCP = 0
                Exit Function
            End If

            '----------
            '棚移動を判定や処理しても該当箇所が見つからなかった場合は
            '商品群単位で再検索する。
            '----------
            '検索条件
            strSearch(0) = gstrctCALNOREX.strItemGr
            ' pintDirection 2 keeps the search on the current carton, which after the stepping
            ' above may differ from the carton on entry, by putting its ItemCode into the key and
            ' the match. Any other value leaves ItemCode blank and accepts any row of the group.
            If pintDirection = 2 Then
                strSearch(1) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
            Else
                strSearch(1) = Space(30)
            End If

            strSearch(2) = Space(5)
            strSearch(3) = Space(5)
            strSearch(4) = Space(5)
            strSearch(5) = Space(30)
            strSearch(6) = Space(6)
            ' The fallback always loads a fresh position, so intIndex returns to 0.
            gstrctCALNOREX.intIndex = 0

            '検索条件式を作成
            For intSn = 1 To 7
                If intSn = 1 Then
                    strWhere = strField(intSn - 1) & " = '" & strSearch(intSn - 1) & "'"
                Else
                    strWhere = strWhere & " and " & strField(intSn - 1) & " = '" & strSearch(intSn - 1) & "'"
                End If
            Next
            'DBから読み込んだtmpStr配列の中身を順番にチェックしていく
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWhere)
            Dim dt2 As New Dictionary(Of String, String)
            Dim strItmGr As String = ""          '商品群コード（７０桁）
            Dim strItmC As String = ""           '商品コード（３０桁）
            Dim strStkLctn As String = ""
            Dim strItmID As String = ""
            Dim strItmInID As String = ""
            Dim strItmInC As String = ""         '内数量コード（３０桁）
            Dim strItmInCDisp As String = ""
            Dim strPlanSerial As String = ""
            Dim strBunkatuJ As String = ""
            Dim rc2 As Integer = 0
            If tmpStr.Count > 0 Then
                ' Only the first row can be loaded here: it either matches and sets blFound, which
                ' ends the loop, or fails the test and exits. Later rows are never examined.
                Do While Not blFound
                    dt2 = tmpStr(rc2)                   'PACKCPテーブルの読込データを格納
                    Dim wk2 As String = Nothing
                    If dt2.TryGetValue("ItemGr", wk2) = True Then strItmGr = RTrim(wk2)
                    If dt2.TryGetValue("ItemCode", wk2) = True Then strItmC = RTrim(wk2)
                    If dt2.TryGetValue("StockLctn", wk2) = True Then strStkLctn = RTrim(wk2)
                    If dt2.TryGetValue("ItemID", wk2) = True Then strItmID = RTrim(wk2)
                    If dt2.TryGetValue("ItemInID", wk2) = True Then strItmInID = RTrim(wk2)
                    If dt2.TryGetValue("ItemInCode", wk2) = True Then strItmInC = RTrim(wk2)
                    If dt2.TryGetValue("ItemInCodeDisp", wk2) = True Then strItmInCDisp = RTrim(wk2)
                    If dt2.TryGetValue("PlanSerial", wk2) = True Then strPlanSerial = RTrim(wk2)
                    If dt2.TryGetValue("BunkatuJ", wk2) = True Then strBunkatuJ = RTrim(wk2)

                    ' And binds tighter than Or. With pintDirection other than 2, a matching
                    ' ItemGr is enough; with 2, both ItemGr and ItemCode must match.
                    If (Not pintDirection = 2 And strSearch(0) = RTrim(strItmGr)) Or
                        strSearch(0) = RTrim(strItmGr) And strSearch(1) = RTrim(strItmC) Then
                        gstrctPPDisp.strItemCode = RTrim(strItmC)
                        gstrctPPDisp.strCrtnNo = Mid(RTrim(strItmC), 21, 5)
                        strItemID = strItmID
                        strZaikoNo = strStkLctn
                        strStockLctn = strZaikoNo.PadRight(5, " ")
                        gstrctPPDispPart.strLocation = RTrim(strStkLctn)       '登録ロケーション
                        gstrctPPDispPart.strLocation1 = RTrim(Mid(strStkLctn, 1, 2))  '登録ロケーション１
                        gstrctPPDispPart.strLocation2 = RTrim(Mid(strStkLctn, 3)) '登録ロケーション２
                        gstrctPPDispPart.strID = RTrim(strItmID)            'ITEMID
                        gstrctPPDispPart.strItemCode = RTrim(strItmC)        'アイテムコード
                        gstrctPPDispPart.strItemInID = RTrim(strItmInID)    'アイテムインＩＤ
                        gstrctPPDispPart.strItemInCode = RTrim(strItmInC)  'アイテムインコード
                        strStockLctn = strStockLctn + gstrctPPDispPart.strItemInCode 'ロケーション＋内数量コード
                        strItemInCodeDisp = RTrim(strItmInCDisp)         'アイテムインコード表示
                        gstrctPPDispPart.strPartNoDisp = Mid(strItemInCodeDisp, 1, 12)   '形態コード１２桁（前端１２桁）
                        gstrctPPDispPart.strCL = RTrim(Mid(strItmInC, 11, 2))      'ＣーＬ
                        gstrctPPDispPart.strZ = RTrim(Mid(strItmInC, 13, 1))       'Ｚ
                        gstrctPPDispPart.strSerial = RTrim(strPlanSerial)      'シリアルＮＯ
                        gstrctPPDispPart.strPackQty = RTrim(strBunkatuJ)    '包装数量
                        blFound = True
                    Else
                        Exit Do
                    End If
                    rc2 = rc2 + 1
                    If tmpStr.Count = rc2 Then Exit Do
                Loop
            End If

            If blFound Then
                If gstrctPPDisp.strCrtnNo <> strCrtnNo Then
                    gstrctPPDispPart.bNextCarton = True
                End If
                fSearchPackCP = 0
            Else
                ' -2 is the "nothing found" answer, kept apart from the -1 returned for an empty
                ' carton or an exception.
                fSearchPackCP = -2
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fSearchPackCP", ex.ToString)
        End Try
    End Function

    '***************************************************************
    '機能: PACKCJファイル作成(KEY03)を行う
    '引数: pstrKey  =  KEY名
    '      pstrKey2 =  キー名2
    '      intZeroFlg = 0:通常の品出処理 1:数量ゼロの品出処理
    '戻値: 0        =  正常
    '      -1       =  異常
    '***************************************************************
    Public Function fMakePackCJ(ByVal pstrKey As String, pstrKey2 As String, Optional ByVal intZeroFlg As Integer = 0) As Integer
        Dim intRtn As Integer
        Dim strField(53) As String     'フィールド名を格納する配列
        Dim strData(53) As String      '値を格納する配列
        Dim strPickFlag As String
        Dim strPackQtyJ As String
        Dim strScanDate As String
        Dim strScanUserNo As String
        Dim strScanTime As String
        Dim strSerial As String
        Dim strCJStockLctn As String
        intRtn = -1

        Try
            'コントロールデータから変数へ値をセットする
            Dim dt_PACKCP As New Dictionary(Of String, String)
            Dim strBunkatuJ As String = ""             '分割数量
            Dim strStockLctn As String = ""             'ロケーション
            Dim strPlanSerial As String = ""            '計画シリアルNo.
            Dim strTempSerial As String = ""            '仮シリアルNo.
            Dim strHandyNo As String = ""               'ＨＴナンバー
            Dim strPicsType As String = ""              'データタイプ
            Dim strCstmid As String = ""                '得意先コード（数字１２桁）
            Dim strCstmCode As String = ""              '得意先コード
            Dim strTrSectionId As String = ""           '事業部コード（数字１０桁）
            Dim strTrSection As String = ""             '事業部コード
            Dim strWKSumDate As String = ""             '集計日
            Dim strProduct_Date As String = ""          'Product date
            Dim strShift As String = ""                 'シフト
            Dim strLine As String = ""                  'ライン
            Dim strPackNo As String = ""                'パック番号
            Dim strItemID As String = ""                '進度品番ID（数字１０桁）
            Dim strItemGr As String = ""                '商品群
            Dim strItemCodeP As String = ""             'アイテムコード（３０桁）
            Dim strItemMCode As String = ""             'マルイチコード（３０桁）
            Dim strItemCodeDisp As String = ""          'アイテムコード表示
            Dim strItemInID As String = ""              'アイテムインID
            Dim strItemInCode As String = ""            'アイテムインコード
            Dim strItemInCodeDisp As String = ""        'アイテムインコード表示
            Dim strPackQtyP As String = ""              '入数
            Dim strCaseQty As String = ""               'ケース内数量
            Dim strCenterCode As String = ""            'センターコード
            Dim strBhk As String = ""                   'Bhk
            Dim strSortLctn1 As String = ""             '仕分ロケーション１
            Dim strSortLctn2 As String = ""             '仕分ロケーション２
            Dim strSortLctn3 As String = ""             '仕分ロケーション３
            Dim strDisplayLctn As String = ""
            Dim strPairLctn As String = ""              'ロケーション２
            Dim strPartID As String = ""                '形態商品ＩＤ
            Dim strHosoYou As String = ""               '補想容量
            Dim strHosoTan As String = ""               '品種単位
            Dim strHosoZai As String = ""               '補想材料
            Dim strInz As String = ""                   '品名ＲＥＮ
            Dim strSetDaisu As String = ""              'セット台数
            Dim strPalLctn As String = ""               'パレットロケーション
            Dim strOffDate As String = ""               'PartOFF日
            Dim strOffTime As String = ""               'PartOFF時間
            Dim st6030 As String = ""
            Dim strPartName As String = ""              '品名（３０桁）
            Dim strSQLCmd As String = ""

            ' Nothing is written when tmpStrCP is empty; the function then goes straight to
            ' returning 0.
            If tmpStrCP.Count > 0 Then
                dt_PACKCP = tmpStrCP(0)
                Dim strWk As String = Nothing
                If dt_PACKCP.TryGetValue("BunkatuJ", strWk) = True Then strBunkatuJ = RTrim(strWk)
                If dt_PACKCP.TryGetValue("StockLctn", strWk) = True Then strStockLctn = RTrim(strWk)
                If dt_PACKCP.TryGetValue("PlanSerial", strWk) = True Then strPlanSerial = RTrim(strWk)
                If dt_PACKCP.TryGetValue("TempSerial", strWk) = True Then strTempSerial = RTrim(strWk)
                If dt_PACKCP.TryGetValue("HandyNo", strWk) = True Then strHandyNo = RTrim(strWk)
                If dt_PACKCP.TryGetValue("PicsType", strWk) = True Then strPicsType = RTrim(strWk)
                If dt_PACKCP.TryGetValue("Cstmid", strWk) = True Then strCstmid = RTrim(strWk)
                If dt_PACKCP.TryGetValue("CstmCode", strWk) = True Then strCstmCode = RTrim(strWk)
                If dt_PACKCP.TryGetValue("TrSectionId", strWk) = True Then strTrSectionId = RTrim(strWk)
                If dt_PACKCP.TryGetValue("TrSection", strWk) = True Then strTrSection = RTrim(strWk)
                If dt_PACKCP.TryGetValue("WKSumDate", strWk) = True Then strWKSumDate = RTrim(strWk)
                If dt_PACKCP.TryGetValue("ProductDate", strWk) = True Then strProduct_Date = RTrim(strWk)
                If dt_PACKCP.TryGetValue("Shift", strWk) = True Then strShift = RTrim(strWk)
                If dt_PACKCP.TryGetValue("Line", strWk) = True Then strLine = RTrim(strWk)
                If dt_PACKCP.TryGetValue("PackNo", strWk) = True Then strPackNo = RTrim(strWk)
                If dt_PACKCP.TryGetValue("ItemID", strWk) = True Then strItemID = RTrim(strWk)
                If dt_PACKCP.TryGetValue("ItemGr", strWk) = True Then strItemGr = RTrim(strWk)
                If dt_PACKCP.TryGetValue("ItemCode", strWk) = True Then strItemCodeP = RTrim(strWk)
                If dt_PACKCP.TryGetValue("ItemMCode", strWk) = True Then strItemMCode = RTrim(strWk)
                If dt_PACKCP.TryGetValue("ItemInID", strWk) = True Then strItemInID = RTrim(strWk)
                If dt_PACKCP.TryGetValue("ItemInCode", strWk) = True Then strItemInCode = RTrim(strWk)
                If dt_PACKCP.TryGetValue("PackQtyP", strWk) = True Then strPackQtyP = RTrim(strWk)
                If dt_PACKCP.TryGetValue("CaseQty", strWk) = True Then strCaseQty = RTrim(strWk)
                If dt_PACKCP.TryGetValue("CenterCode", strWk) = True Then strCenterCode = RTrim(strWk)
                If dt_PACKCP.TryGetValue("Bhk", strWk) = True Then strBhk = RTrim(strWk)
                If dt_PACKCP.TryGetValue("SortLctn1", strWk) = True Then strSortLctn1 = RTrim(strWk)
                If dt_PACKCP.TryGetValue("SortLctn2", strWk) = True Then strSortLctn2 = RTrim(strWk)
                If dt_PACKCP.TryGetValue("SortLctn3", strWk) = True Then strSortLctn3 = RTrim(strWk)
                If dt_PACKCP.TryGetValue("PairLctn", strWk) = True Then strPairLctn = RTrim(strWk)
                If dt_PACKCP.TryGetValue("DisplayLctn", strWk) = True Then strDisplayLctn = RTrim(strWk)
                If dt_PACKCP.TryGetValue("PlanSerial", strWk) = True Then strPlanSerial = RTrim(strWk)
                If dt_PACKCP.TryGetValue("TempSerial", strWk) = True Then strTempSerial = RTrim(strWk)
                If dt_PACKCP.TryGetValue("PartID", strWk) = True Then strPartID = RTrim(strWk)
                If dt_PACKCP.TryGetValue("HosoYou", strWk) = True Then strHosoYou = RTrim(strWk)
                If dt_PACKCP.TryGetValue("HosoTan", strWk) = True Then strHosoTan = RTrim(strWk)
                If dt_PACKCP.TryGetValue("HosoZai", strWk) = True Then strHosoZai = RTrim(strWk)
                If dt_PACKCP.TryGetValue("Inz", strWk) = True Then strInz = RTrim(strWk)
                If dt_PACKCP.TryGetValue("SetDaisu", strWk) = True Then strSetDaisu = RTrim(strWk)
                If dt_PACKCP.TryGetValue("PalLctn", strWk) = True Then strPalLctn = RTrim(strWk)
                If dt_PACKCP.TryGetValue("OffDate", strWk) = True Then strOffDate = RTrim(strWk)
                If dt_PACKCP.TryGetValue("OffTime", strWk) = True Then strOffTime = RTrim(strWk)
                If dt_PACKCP.TryGetValue("S6030", strWk) = True Then st6030 = RTrim(strWk)
                If dt_PACKCP.TryGetValue("PartName", strWk) = True Then strPartName = RTrim(strWk)
                If dt_PACKCP.TryGetValue("ItemCodeDisp", strWk) = True Then strItemCodeDisp = RTrim(strWk)
                If dt_PACKCP.TryGetValue("ItemInCodeDisp", strWk) = True Then strItemInCodeDisp = RTrim(strWk)

                Dim strSerialNo As String = ""
                ' SerialNo of the stock row, used by mode 0; it stays empty when tmpStrSTOCK has
                ' no row.
                If tmpStrSTOCK.Count > 0 Then
                    ' dt_PACKCP is reused for the STOCK row, since the PACKCP values were already
                    ' copied out above.
                    dt_PACKCP = tmpStrSTOCK(0)
                    strWk = Nothing
                    strSerialNo = ""
                    If dt_PACKCP.TryGetValue("SerialNo", strWk) = True Then strSerialNo = RTrim(strWk)
                End If

                ' intZeroFlg 0 copies the split quantity, the stock serial and the stock location.
                ' Modes 1 and 3 write quantity 00000 and location ?????; mode 3 reuses PlanSerial,
                ' and mode 1 takes a new number from fGetNewSerialNo(TempSerial) padded to 6
                ' digits, so '42' becomes '000042'. Any other value, such as 2 or 4, copies the
                ' quantity and location but takes the serial from gstrctPPDispPart.strSerial.
                ' PickFlag is 7 in every mode.
                If intZeroFlg = 0 Then
                    strPackQtyJ = strBunkatuJ
                    strSerial = strSerialNo
                    strPickFlag = "7"
                    strCJStockLctn = strStockLctn
                ElseIf intZeroFlg = 1 Or intZeroFlg = 3 Then
                    strPackQtyJ = "00000"
                    If intZeroFlg = 3 Then
                        strSerial = strPlanSerial
                    Else
                        strSerial = fGetNewSerialNo(strTempSerial).PadLeft(6, "0")
                    End If
                    strPickFlag = "7"
                    strCJStockLctn = "?????"
                Else
                    strPackQtyJ = strBunkatuJ
                    strSerial = gstrctPPDispPart.strSerial
                    strPickFlag = "7"
                    strCJStockLctn = strStockLctn
                End If
                ' Date and time are fetched once for ScanDate and ScanTime. StartDate to EndTime
                ' below call the helpers again, so those values can fall on a later second.
                strScanDate = fgetDefaultDate("")
                strScanTime = fgetDefaultTime("")
                strScanUserNo = gstrctKDHT.strUserNo
                '各フィールドにデータをセット

                strField(0) = "HandyNo"
                ' strField(i) and strData(i) must stay aligned, because the INSERT below pairs
                ' them by index from 0 to 53.
                strData(0) = strHandyNo & Space(1)        '端末Ｎｏ
                strField(1) = "PicsType"
                strData(1) = strPicsType & Space(1)       'データタイプ
                strField(2) = "Cstmid"
                strData(2) = strCstmid & Space(1)        '得意先コード（数字１２桁）
                strField(3) = "CstmCode"
                strData(3) = strCstmCode & Space(1)      '得意先コード
                strField(4) = "TrSectionId"
                strData(4) = strTrSectionId & Space(1)      '事業部コード（数字１０桁）
                strField(5) = "TrSection"
                strData(5) = strTrSection & Space(1)   '事業部コード
                strField(6) = "PickFlag"
                strData(6) = strPickFlag & Space(1)    'ひろい区分
                strField(7) = "WKSumDate"
                strData(7) = strWKSumDate & Space(1) '集計日
                strField(8) = "ProductDate"
                strData(8) = strProduct_Date & Space(1) 'Product date
                strField(9) = "Shift"
                strData(9) = strShift & Space(1)    'シフト
                strField(10) = "Line"
                strData(10) = strLine & Space(1)    'ライン
                strField(11) = "PackNo"
                strData(11) = strPackNo & Space(1) 'パック番号
                strField(12) = "ItemID"
                strData(12) = strItemID & Space(1) '進度品番ＩＤ(数字１０桁）
                strField(13) = "ItemGr"
                strData(13) = strItemGr & Space(1) 'Item Group
                strField(14) = "ItemCode"
                strData(14) = strItemCodeP & Space(1) '進度品番コード
                strField(15) = "ItemMCode"
                strData(15) = strItemMCode & Space(1) 'マルイチコード
                strField(16) = "ItemCodeDisp"
                strData(16) = strItemCodeDisp & Space(1) '進度品番表示
                strField(17) = "ItemInID"
                strData(17) = strItemInID & Space(1)  'アイテムインＩＤ(数字１０桁）
                strField(18) = "ItemInCode"
                strData(18) = strItemInCode & Space(1) 'アイテムインコード
                strField(19) = "ItemInCodeDisp"
                strData(19) = strItemInCodeDisp & Space(1)  'アイテムインコード表示
                strField(20) = "PackQtyP"
                strData(20) = strPackQtyP & Space(1)  '入数
                strField(21) = "PackQtyJ"
                strData(21) = strPackQtyJ & Space(1)    '収容数
                strField(22) = "CaseQty"
                strData(22) = strCaseQty & Space(1)   '1ケース内数量
                strField(23) = "CenterCode"
                strData(23) = strCenterCode & Space(1)    'センターコード
                strField(24) = "Bhk"
                strData(24) = strBhk & Space(1)   '建屋
                strField(25) = "SortLctn1"
                strData(25) = strSortLctn1 & Space(1)      '先出ロケーション1
                strField(26) = "SortLctn2"
                strData(26) = strSortLctn2 & Space(1)      '先出ロケーション2
                strField(27) = "SortLctn3"
                strData(27) = strSortLctn3 & Space(1)      '先出ロケーション3
                strField(28) = "DisplayLctn"
                strData(28) = strDisplayLctn & Space(1)
                strField(29) = "PairLctn"
                strData(29) = strPairLctn & Space(1)
                strField(30) = "StockLctn"
                ' StockLctn holds ????? in modes 1 and 3, the same marker that fUpdatePackCP
                ' writes to PACKCP in those modes.
                strData(30) = strCJStockLctn & Space(1)
                ' Comparing the Integer with the string '1' converts the string to a number. Only
                ' mode 1 also writes the new serial into PlanSerial; every other mode keeps the
                ' plan's PlanSerial, so in mode 1 PlanSerial and SerialNo are equal.
                If intZeroFlg = "1" Then
                    strField(31) = "PlanSerial"
                    strData(31) = strSerial & Space(1)     'シリアルNO　紐づけNO
                Else
                    strField(31) = "PlanSerial"
                    strData(31) = strPlanSerial & Space(1)     'シリアルNO　紐づけNO
                End If
                strField(32) = "SerialNo"
                strData(32) = strSerial & Space(1)     'シリアルNO
                strField(33) = "TempSerial"
                strData(33) = strTempSerial & Space(1)     '仮シリアルNO
                strField(34) = "ScanDate"
                strData(34) = strScanDate & Space(1)      'ひろい日
                strField(35) = "ScanTime"
                strData(35) = strScanTime & Space(1)      'ひろい時間
                strField(36) = "UserNo"
                strData(36) = strScanUserNo & Space(1)       'ひろい担当
                strField(37) = "StartDate"
                strData(37) = fgetDefaultDate("") & Space(1)        'スタートDATE
                strField(38) = "StartTime"
                strData(38) = fgetDefaultTime("") & Space(1)      'スタートTIME
                strField(39) = "EndDate"
                strData(39) = fgetDefaultDate("") & Space(1)        'エンドDATE
                strField(40) = "EndTime"
                strData(40) = fgetDefaultTime("") & Space(1)      'エンドTIME
                strField(41) = "PartID"
                strData(41) = strPartID & Space(1)   '形態商品ＩＤ
                strField(42) = "HosoYou"
                strData(42) = strHosoYou & Space(1)   '補想容量
                strField(43) = "HosoTan"
                strData(43) = strHosoTan & Space(1)   '品種単位
                strField(44) = "HosoZai"
                strData(44) = strHosoZai & Space(1)   '補想材料
                strField(45) = "Inz"
                strData(45) = strInz & Space(1)   '品名ＲＥＮ
                strField(46) = "SetDaisu"
                strData(46) = strSetDaisu & Space(1)   'セット台数
                strField(47) = "PalLctn"
                strData(47) = strPalLctn & Space(1)   'パレットロケーション
                strField(48) = "OffDate"
                strData(48) = strOffDate & Space(1)   'PartOFF日
                strField(49) = "OffTime"
                strData(49) = strOffTime & Space(1)   'PartOFF時間
                strField(50) = "S6030"
                strData(50) = st6030 & Space(1)
                strField(51) = "PartName"
                strData(51) = strPartName & Space(1)   '品名
                strField(52) = "BunkatuJ"
                strData(52) = strBunkatuJ & Space(1)    '分割数量
                strField(53) = "Filler"
                ' The filler is 107 spaces, without the extra trailing space the other values
                ' carry.
                strData(53) = Space(107)   'フィラー

                'INSERT文作成
                strSQLCmd = "INSERT INTO PACKCJ ("
                ' The column list and the VALUES list are built over the same index range. Adding
                ' a field means enlarging both arrays and both loop bounds together. TrimEnd
                ' removes only the last comma of the column list.
                For intCount As Integer = 0 To 53
                    strSQLCmd = strSQLCmd & strField(intCount) & ","
                Next
                strSQLCmd = strSQLCmd.TrimEnd(","c) & " ) VALUES ("
                For intCount As Integer = 0 To 53
                    If intCount <> 53 Then
                        strSQLCmd = strSQLCmd & "'" & strData(intCount) & "'" & ","
                    Else
                        strSQLCmd = strSQLCmd & "'" & strData(intCount) & "'"
                    End If
                Next
                strSQLCmd = strSQLCmd & ")"
                ' When zero rows are inserted, the failure is logged and -1 is returned.
                affected_rows = dbClient.Execute(strSQLCmd)
                If affected_rows = 0 Then
                    sErrLog(gAppName, "fMakePackCJ", "Error")
                    Exit Try
                End If
            End If

            ' Also reached when tmpStrCP is empty, so a 0 here does not by itself mean a row was
            ' inserted.
            intRtn = 0
        Catch ex As Exception
            sErrLog(gAppName, "fMakePackCJ", ex.ToString)
        End Try

        fMakePackCJ = intRtn
    End Function

    ''' <summary>
    ''' Moves ZaikoStatus of the stock rows after a pick, choosing the target status from intZeroFlg
    ''' and from the current statuses read through fGetStockStatus. The PACKCJ or PACKCP PlanSerial
    ''' and the STOCK SerialNo decide whether the picked stock is the planned one. When they are
    ''' equal, only the STOCK row is changed; otherwise the STOCK row named by the plan may be set
    ''' to 3 first. It returns the fUpdStock or fFreeZaikoStatus result, or -1 when a lookup fails
    ''' or a status fits no branch.
    ''' </summary>
    Public Function fUpdateStock(ByVal pstrKey As String, ByVal pstrKey2 As String, ByVal intZeroFlg As Integer, Optional ByVal pbTranSw As Boolean = True)
        Dim intRtn As Integer
        Dim strPlanSerial As String
        Dim strSerialNo As String
        Dim dt_PACKCx As New Dictionary(Of String, String)
        Dim strStatus As String
        Dim strStatus2 As String

        ' Each Exit Function below returns this -1.
        fUpdateStock = -1  '初期値
        strPlanSerial = ""
        strSerialNo = ""

        ' With pbTranSw False, neither serial is read; both stay empty and therefore equal, so the
        ' default mode takes the same-serial path.
        If pbTranSw = True Then
            ' The key names pick the source of PlanSerial: the first PACKCJ row for KEY03 and
            ' UPD_KEY03, and the first PACKCP row for KEY01. Any other key leaves it empty.
            If pstrKey = "KEY03" OrElse pstrKey = "UPD_KEY03" Then
                If tmpStrCJ.Count > 0 Then
                    dt_PACKCx = tmpStrCJ(0)
                    Dim strWk As String = Nothing
                    If dt_PACKCx.TryGetValue("PlanSerial", strWk) = True Then strPlanSerial = strWk
                End If
            ElseIf pstrKey = "KEY01" Then
                If tmpStrCP.Count > 0 Then
                    dt_PACKCx = tmpStrCP(0)
                    Dim strWk As String = Nothing
                    If dt_PACKCx.TryGetValue("PlanSerial", strWk) = True Then strPlanSerial = strWk
                End If
            End If

            ' SerialNo comes from the first STOCK row; with tmpStrSTOCK empty it stays empty.
            If tmpStrSTOCK.Count > 0 Then
                dt_PACKCx = tmpStrSTOCK(0)
                Dim strWk As String = Nothing
                If dt_PACKCx.TryGetValue("SerialNo", strWk) = True Then strSerialNo = strWk
            End If

        End If
        intRtn = -1
        ' strStatus and strStatus2 first hold the two serials, for the comparison in the default
        ' branch. fGetStockStatus later overwrites them ByRef with ZaikoStatus values.
        strStatus = strPlanSerial
        strStatus2 = strSerialNo
        ' Mode 4: a STOCK row at 5 or 3 goes to 7; any other status returns -1 without a write.
        If intZeroFlg = 4 Then
            ' A failed lookup exits with the preset -1 before any update runs.
            If fGetStockStatus(strStatus, pstrKey2, 2) <> 0 Then
                Exit Function
            End If
            If strStatus = "5" OrElse strStatus = "3" Then
                ' pintFlag 2 keys the update on the STOCK row's own fields, matching the lookup
                ' just made.
                intRtn = fUpdStock(pstrKey2, "7", 2)
            Else
                intRtn = -1
            End If

        ElseIf intZeroFlg = 1 Then   'ゼロならば出庫＋仮置き 出庫＋返しの処理
            ' Mode 1: a row at 5 goes to 3. Any other status, including the '-1' marker for no
            ' match, is handed to fFreeZaikoStatus with 0.
            If fGetStockStatus(strStatus, pstrKey2, 2) <> 0 Then
                Exit Function
            End If
            If strStatus = "5" Then
                intRtn = fUpdStock(pstrKey2, "3", 2)
            Else
                intRtn = fFreeZaikoStatus(pstrKey2, 0)
            End If

        ElseIf intZeroFlg = 2 Then   '半ロケ品出し  出庫
            ' Mode 2: a row at 5 goes to 7 and a row at 7 goes to fFreeZaikoStatus with 1; any
            ' other status leaves intRtn at -1.
            If fGetStockStatus(strStatus, pstrKey2, 2) <> 0 Then
                Exit Function
            End If
            If strStatus = "5" Then
                intRtn = fUpdStock(pstrKey2, "7", 2)
            ElseIf strStatus = "7" Then
                intRtn = fFreeZaikoStatus(pstrKey2, 1)
            End If

        Else
            ' PlanSerial and SerialNo are compared untrimmed, so differences in padding make them
            ' unequal. Example: when both are '000123', this path runs and only the STOCK row
            ' changes.
            If strStatus = strStatus2 Then    '当日品
                If fGetStockStatus(strStatus, pstrKey2, 2) <> 0 Then
                    Exit Function
                End If
                ' When the status is 3, fFreeZaikoStatus runs first, and the 3 then also passes
                ' the test below, so the fUpdStock result that follows becomes the return value.
                If strStatus = "3" Then
                    ' 一旦置場所　と　品出し場所が同じ場合　仮置きを拾い　戻し在庫を返す
                    intRtn = fFreeZaikoStatus(pstrKey2, 0)
                End If
                '通常出荷
                If strStatus = "5" OrElse strStatus = "3" Then
                    ' A status of 5, or of 3 after the step above, is moved to 7.
                    intRtn = fUpdStock(pstrKey2, "7", 2)
                Else
                    'エラー
                    intRtn = -1
                End If
            Else
                ' The serials differ: strStatus2 becomes the STOCK row's status (flag 2), and
                ' strStatus the status of the STOCK row named by the plan's ItemInID, ItemInCode
                ' and PlanSerial (flag 1).
                If fGetStockStatus(strStatus2, pstrKey2, 2) <> 0 Then
                    Exit Function
                End If
                If fGetStockStatus(strStatus, pstrKey, 1) <> 0 Then
                    Exit Function
                End If
                ' Plan-side 5 with stock 3: the plan-side row is set to 3, and only if that
                ' succeeds is the stock row set to 7. Plan-side 5 with stock 5: the stock row goes
                ' to 7. Plan-side 3 or 7 with stock 3: fFreeZaikoStatus, then 7; with stock 5: 7.
                ' Any other pair gives -1.
                Select Case strStatus
                    Case "5"    '出庫
                        If strStatus2 = "3" Then
                            '先取　当日取り　置き場に返し当日取りを拾う
                            intRtn = fUpdStock(pstrKey, "3", 1)
                            If intRtn = 0 Then  '置き場更新が成功した場合
                                intRtn = fUpdStock(pstrKey2, "7", 2)  '出荷
                            End If
                        ElseIf strStatus2 = "5" Then
                            intRtn = fUpdStock(pstrKey2, "7", 2)
                        Else
                            intRtn = -1
                        End If

                    Case "3", "7"       '当日取り・返し
                        If strStatus2 = "3" Then
                            intRtn = fFreeZaikoStatus(pstrKey2, 0)
                            If intRtn = 0 Then
                                intRtn = fUpdStock(pstrKey2, "7", 2)
                            End If
                        ElseIf strStatus2 = "5" Then
                            intRtn = fUpdStock(pstrKey2, "7", 2)
                        Else
                            intRtn = -1
                        End If

                    Case Else
                        intRtn = -1

                End Select
            End If
        End If

        fUpdateStock = intRtn

    End Function

    '指定された在庫ステータスを返す
    Public Function fGetStockStatus(ByRef strStatus As String, ByVal pstrKey As String, ByVal pintFlag As Integer) As Integer
        Dim intRtn As Integer
        Dim dt_PACKCx As Dictionary(Of String, String)
        Dim strField(7) As String   'フィールド名配列
        Dim strSearch(7) As String  '検索値配列
        Dim strWhere As String      'Where文字列
        ' '-1' is the "no status" marker. In fUpdateStock it falls into the error branches, except
        ' in mode 1, where any status other than 5 goes to fFreeZaikoStatus.
        strStatus = "-1"
        intRtn = -1
        dt_PACKCx = New Dictionary(Of String, String)

        If tmpStrCP.Count > 0 Then
            ' The If operator evaluates only the chosen operand, so tmpStrSTOCK(0) is read only
            ' when pintFlag is not 1.
            dt_PACKCx = If(pintFlag = 1, tmpStrCP(0), tmpStrSTOCK(0))
            Dim strWk As String = Nothing
            Dim strPicsType As String = ""
            Dim strCstmid As String = ""
            Dim strCstmCode As String = ""
            Dim strCenterCode As String = ""
            Dim strBhk As String = ""
            Dim strIteInID As String = ""
            Dim strItemInCode As String = ""
            Dim strPlanSerial As String = ""
            Dim strItemID As String = ""
            Dim strItemCode As String = ""
            Dim strSerialNo As String = ""
            If dt_PACKCx.TryGetValue("PicsType", strWk) = True Then strPicsType = strWk
            If dt_PACKCx.TryGetValue("Cstmid", strWk) = True Then strCstmid = strWk
            If dt_PACKCx.TryGetValue("CstmCode", strWk) = True Then strCstmCode = strWk
            If dt_PACKCx.TryGetValue("CenterCode", strWk) = True Then strCenterCode = strWk
            If dt_PACKCx.TryGetValue("Bhk", strWk) = True Then strBhk = strWk
            If dt_PACKCx.TryGetValue("ItemInID", strWk) = True Then strIteInID = strWk
            If dt_PACKCx.TryGetValue("ItemInCode", strWk) = True Then strItemInCode = strWk
            If dt_PACKCx.TryGetValue("PlanSerial", strWk) = True Then strPlanSerial = strWk
            If dt_PACKCx.TryGetValue("Itemid", strWk) = True Then strItemID = strWk
            If dt_PACKCx.TryGetValue("ItemCode", strWk) = True Then strItemCode = strWk
            If dt_PACKCx.TryGetValue("SerialNo", strWk) = True Then strSerialNo = strWk

            strField(0) = "PicsType"
            strSearch(0) = RTrim(strPicsType)
            strField(1) = "Cstmid"
            strSearch(1) = RTrim(strCstmid)
            strField(2) = "CstmCode"
            strSearch(2) = RTrim(strCstmCode)
            strField(3) = "CenterCode"
            strSearch(3) = RTrim(strCenterCode)
            strField(4) = "Bhk"
            strSearch(4) = RTrim(strBhk)
            ' The plan row carries the inner item as ItemInID and ItemInCode and the serial as
            ' PlanSerial; they are mapped onto STOCK's Itemid, ItemCode and SerialNo columns.
            If pintFlag = 1 Then
                strField(5) = "Itemid"
                strSearch(5) = RTrim(strIteInID)
                strField(6) = "ItemCode"
                strSearch(6) = RTrim(strItemInCode)
                strField(7) = "SerialNo"
                strSearch(7) = RTrim(strPlanSerial)
            Else
                strField(5) = "Itemid"
                strSearch(5) = RTrim(strItemID)
                strField(6) = "ItemCode"
                strSearch(6) = RTrim(strItemCode)
                strField(7) = "SerialNo"
                strSearch(7) = RTrim(strSerialNo)
            End If
        End If

        Try
            strWhere = ""
            strWhere = strField(0) & " = '" & strSearch(0) & "'"
            strWhere = strWhere & " and " & strField(1) & " = '" & strSearch(1) & "'"
            strWhere = strWhere & " and " & strField(2) & " = '" & strSearch(2) & "'"
            strWhere = strWhere & " and " & strField(3) & " = '" & strSearch(3) & "'"
            strWhere = strWhere & " and " & strField(4) & " = '" & strSearch(4) & "'"
            strWhere = strWhere & " and " & strField(5) & " = '" & strSearch(5) & "'"
            strWhere = strWhere & " and " & strField(6) & " = '" & strSearch(6) & "'"
            strWhere = strWhere & " and " & strField(7) & " = '" & strSearch(7) & "'"
            ' Overwrites tmpStr; fUpdateStock, the caller here, keeps its own values in local
            ' variables and does not read tmpStr.
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strWhere)
            'DBから読み込んだtmpStr配列の中身をチェックする
            Dim dt As New Dictionary(Of String, String)
            If tmpStr.Count > 0 Then

                dt = tmpStr(0)                   'STOCKテーブルの読込データを格納

                Dim wk As String = Nothing
                Dim valuePicsType As String = Nothing
                Dim valueCstmid As String = Nothing
                Dim valueCstmCode As String = Nothing
                Dim valueCenterCode As String = Nothing
                Dim valueBhk As String = Nothing
                Dim valueLocation As String = Nothing
                Dim valueItemid As String = Nothing
                Dim valueItemCode As String = Nothing
                Dim valueZaikoStatus As String = Nothing
                Dim valueSerialNo As String = Nothing

                If dt.TryGetValue("PicsType", wk) = True Then valuePicsType = RTrim(wk)
                If dt.TryGetValue("Cstmid", wk) = True Then valueCstmid = RTrim(wk)
                If dt.TryGetValue("CstmCode", wk) = True Then valueCstmCode = RTrim(wk)
                If dt.TryGetValue("CenterCode", wk) = True Then valueCenterCode = RTrim(wk)
                If dt.TryGetValue("Bhk", wk) = True Then valueBhk = RTrim(wk)
                If dt.TryGetValue("Location", wk) = True Then valueLocation = RTrim(wk)
                If dt.TryGetValue("Itemid", wk) = True Then valueItemid = RTrim(wk)
                If dt.TryGetValue("ItemCode", wk) = True Then valueItemCode = RTrim(wk)
                If dt.TryGetValue("ZaikoStatus", wk) = True Then valueZaikoStatus = RTrim(wk)
                If dt.TryGetValue("SerialNo", wk) = True Then valueSerialNo = RTrim(wk)
                ' Only the first returned row is checked, and all eight keys must match its
                ' trimmed values. Otherwise strStatus stays '-1' while the function still returns
                ' 0.
                If strSearch(0) = RTrim(valuePicsType) And
                    strSearch(1) = RTrim(valueCstmid) And
                    strSearch(2) = RTrim(valueCstmCode) And
                    strSearch(3) = RTrim(valueCenterCode) And
                    strSearch(4) = RTrim(valueBhk) And
                    strSearch(5) = RTrim(valueItemid) And
                    strSearch(6) = RTrim(valueItemCode) And
                    strSearch(7) = RTrim(valueSerialNo) Then
                    strStatus = RTrim(valueZaikoStatus)
                End If
            Else
                ' With no rows, the result is -1 and strStatus stays '-1'.
                Exit Try
            End If
            intRtn = 0
        Catch ex As Exception
            sErrLog(gAppName, "fGetStockStatus", ex.ToString)
        End Try

        fGetStockStatus = intRtn
    End Function

    ''' <summary>
    ''' Sets ZaikoStatus to Status on one STOCK row, keyed exactly as fGetStockStatus keys it for
    ''' the same pintFlag, so a status read with a given flag is written back with that flag. It
    ''' returns 0 when at least one row changes, and -1 when none does or on an exception.
    ''' </summary>
    Public Function fUpdStock(ByVal pstrKey As String, ByVal Status As String, ByVal pintFlag As Integer) As Integer
        Dim intRtn As Integer
        Dim dt_PACKCX As Dictionary(Of String, String)
        Dim strField(7) As String   'フィールド名配列
        Dim strSearch(7) As String  '検索値配列
        Dim strWhere As String      'Where文字列
        intRtn = -1
        dt_PACKCX = New Dictionary(Of String, String)

        If tmpStrCP.Count > 0 Then
            dt_PACKCX = If(pintFlag = 1, tmpStrCP(0), tmpStrSTOCK(0))
            Dim strWk As String = Nothing
            Dim strPicsType As String = ""
            Dim strCstmid As String = ""
            Dim strCstmCode As String = ""
            Dim strCenterCode As String = ""
            Dim strBhk As String = ""
            Dim strIteInID As String = ""
            Dim strItemInCode As String = ""
            Dim strPlanSerial As String = ""
            Dim strItemID As String = ""
            Dim strItemCode As String = ""
            Dim strSerialNo As String = ""
            If dt_PACKCX.TryGetValue("PicsType", strWk) = True Then strPicsType = strWk
            If dt_PACKCX.TryGetValue("Cstmid", strWk) = True Then strCstmid = strWk
            If dt_PACKCX.TryGetValue("CstmCode", strWk) = True Then strCstmCode = strWk
            If dt_PACKCX.TryGetValue("CenterCode", strWk) = True Then strCenterCode = strWk
            If dt_PACKCX.TryGetValue("Bhk", strWk) = True Then strBhk = strWk
            If dt_PACKCX.TryGetValue("ItemInID", strWk) = True Then strIteInID = strWk
            If dt_PACKCX.TryGetValue("ItemInCode", strWk) = True Then strItemInCode = strWk
            If dt_PACKCX.TryGetValue("PlanSerial", strWk) = True Then strPlanSerial = strWk
            If dt_PACKCX.TryGetValue("Itemid", strWk) = True Then strItemID = strWk
            If dt_PACKCX.TryGetValue("ItemCode", strWk) = True Then strItemCode = strWk
            If dt_PACKCX.TryGetValue("SerialNo", strWk) = True Then strSerialNo = strWk

            strField(0) = "PicsType"
            strSearch(0) = RTrim(strPicsType)          'データタイプ
            strField(1) = "Cstmid"
            strSearch(1) = RTrim(strCstmid) '得意先コード（数字１２桁）
            strField(2) = "CstmCode"
            strSearch(2) = RTrim(strCstmCode)        '得意先コード
            strField(3) = "CenterCode"
            strSearch(3) = RTrim(strCenterCode)       'センターコード
            strField(4) = "Bhk"
            strSearch(4) = RTrim(strBhk)        '建屋
            If pintFlag = 1 Then
                strField(5) = "Itemid"
                strSearch(5) = RTrim(strIteInID)    '進度品番ＩＤ
                strField(6) = "ItemCode"
                strSearch(6) = RTrim(strItemInCode)
                strField(7) = "SerialNo"             'シリアルNO
                strSearch(7) = RTrim(strPlanSerial)
            Else
                strField(5) = "Itemid"
                strSearch(5) = RTrim(strItemID)    '進度品番ＩＤ
                strField(6) = "ItemCode"
                strSearch(6) = RTrim(strItemCode)
                strField(7) = "SerialNo"             'シリアルNO
                strSearch(7) = RTrim(strSerialNo)
            End If
        End If

        Try

            strWhere = ""
            ' The key values were right-trimmed when the arrays were filled, so the WHERE text
            ' carries no padding from the cached row.
            strWhere = strField(0) & " = '" & strSearch(0) & "' and "
            strWhere = strWhere & strField(1) & " = '" & strSearch(1) & "' and "
            strWhere = strWhere & strField(2) & " = '" & strSearch(2) & "' and "
            strWhere = strWhere & strField(3) & " = '" & strSearch(3) & "' and "
            strWhere = strWhere & strField(4) & " = '" & strSearch(4) & "' and "
            strWhere = strWhere & strField(5) & " = '" & strSearch(5) & "' and "
            strWhere = strWhere & strField(6) & " = '" & strSearch(6) & "' and "
            strWhere = strWhere & strField(7) & " = '" & strSearch(7) & "'"
            ' Status is written as given, so the caller passes the exact code to store;
            ' fUpdateStock passes '3' or '7'.
            affected_rows = dbClient.Execute("UPDATE STOCK SET ZaikoStatus='" & Status & "' WHERE " & strWhere)
            If affected_rows = 0 Then
                Exit Try
            End If
            intRtn = 0
        Catch ex As Exception
            sErrLog(gAppName, "fUpdStock", ex.ToString)
        End Try

        fUpdStock = intRtn
    End Function

    ''' <summary>
    ''' Takes pintMovedQty off the LOCATION quantity at the stock row's place. The place
    ''' (CenterCode, Bhk, Location) comes from the first STOCK row, and the product value from the
    ''' first six characters of ProductDate in the first PACKCJ or PACKCP row, chosen by pstrKey.
    ''' The first row of the place whose Product is 999999 or equals that value is updated, and the
    ''' quantity never drops below zero. Returns 0 when a row is updated, and -1 when none
    ''' qualifies, none changes, or an exception occurs.
    ''' </summary>
    Public Function fUpdateLocation(ByVal pstrKey As String, ByVal pstrKey2 As String, ByVal pintMovedQty As Integer, Optional ByVal pbTranSw As Boolean = True, Optional ByVal pstrKeepLctn As String = "", Optional ByVal pbKeepKbn As Boolean = False) As Integer
        Dim intQty As Integer
        Dim strProduct As String
        Dim intRtn As Integer
        Dim strSQL As String        'SQL文
        Dim intLocationFlag As Integer
        Dim strField(9) As String     'フィールド名を格納する配列
        Dim strField2(3) As String
        Dim strSearch(9) As String     'フィールド検索値を格納する配列
        Dim strSearch2(3) As String
        Dim strQty As String
        Dim strWhere As String
        Dim intCount As Integer

        intRtn = -1

        Try
            Dim dt_LOCATION As New Dictionary(Of String, String)

            If tmpStrSTOCK.Count > 0 Then
                dt_LOCATION = tmpStrSTOCK(0)
                Dim wk As String = Nothing
                Dim strCenterCode As String = Nothing
                Dim strBhk As String = Nothing
                Dim strLocation As String = Nothing
                If dt_LOCATION.TryGetValue("CenterCode", wk) = True Then strCenterCode = RTrim(wk)
                If dt_LOCATION.TryGetValue("Bhk", wk) = True Then strBhk = RTrim(wk)
                If dt_LOCATION.TryGetValue("Location", wk) = True Then strLocation = RTrim(wk)

                strField2(0) = "CenterCode"
                strSearch2(0) = RTrim(strCenterCode)
                strField2(1) = "Bhk"
                strSearch2(1) = RTrim(strBhk)
                strField2(2) = "Location"
                strSearch2(2) = RTrim(strLocation)
                strField2(3) = "Product"
                ' Product starts as six blanks for the lookup. Once a row is chosen, it is
                ' replaced by that row's Product, so the UPDATE hits exactly that row.
                strSearch2(3) = Space(6)
            End If
            If pstrKey = "KEY03" OrElse pstrKey = "UPD_KEY03" Then
                If tmpStrCJ.Count > 0 Then
                    dt_LOCATION = tmpStrCJ(0)
                    Dim wk As String = Nothing
                    Dim strProduct_Date As String = Nothing
                    If dt_LOCATION.TryGetValue("ProductDate", wk) = True Then strProduct_Date = RTrim(wk)
                    ' Only the first six characters of ProductDate are compared with
                    ' LOCATION.Product. Example: a ProductDate of '12345678' gives '123456'.
                    strProduct = Mid(RTrim(strProduct_Date), 1, 6)
                End If
            ElseIf pstrKey = "KEY01" Then
                If tmpStrCP.Count > 0 Then
                    dt_LOCATION = tmpStrCP(0)
                    Dim wk As String = Nothing
                    Dim strProduct_Date As String = Nothing
                    If dt_LOCATION.TryGetValue("ProductDate", wk) = True Then strProduct_Date = RTrim(wk)
                    strProduct = Mid(RTrim(strProduct_Date), 1, 6)
                End If
            End If

            intLocationFlag = 0
            strWhere = ""
            strWhere = strField2(0) & " = '" & strSearch2(0) & "' and "
            strWhere = strWhere & strField2(1) & " = '" & strSearch2(1) & "' and "
            strWhere = strWhere & strField2(2) & " = '" & strSearch2(2) & "' and "
            strWhere = strWhere & strField2(3) & " = '" & strSearch2(3) & "'"
            ' Overwrites tmpStr with the rows of the place; the walk below reads only this result.
            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strWhere)

            dt_LOCATION = New Dictionary(Of String, String)
            intCount = 0

            ' Walks rows while CenterCode, Bhk and Location match. The first row whose Product is
            ' 999999 (flag 1) or equals strProduct (flag 2) is taken, whichever comes first in the
            ' list.
            If tmpStr.Count > 0 Then
                Do
                    dt_LOCATION = tmpStr(intCount)
                    Dim wk1 As String = Nothing
                    Dim valueCenterCode As String = Nothing
                    Dim valueBhk As String = Nothing
                    Dim valueLocation As String = Nothing
                    Dim valueProduct As String = Nothing
                    Dim valueQty As String = Nothing
                    If dt_LOCATION.TryGetValue("CenterCode", wk1) = True Then valueCenterCode = RTrim(wk1)
                    If dt_LOCATION.TryGetValue("Bhk", wk1) = True Then valueBhk = RTrim(wk1)
                    If dt_LOCATION.TryGetValue("Location", wk1) = True Then valueLocation = RTrim(wk1)
                    If dt_LOCATION.TryGetValue("Product", wk1) = True Then valueProduct = RTrim(wk1)
                    If dt_LOCATION.TryGetValue("Qty", wk1) = True Then valueQty = RTrim(wk1)
                    '棚代表在庫、当該日付ロケーション在庫のどちらか当該在庫があればTrue
                    If strSearch2(0) = RTrim(valueCenterCode) And
                        strSearch2(1) = RTrim(valueBhk) And
                        strSearch2(2) = RTrim(valueLocation) Then
                        If "999999" = RTrim(valueProduct) Then
                            '棚代表在庫
                            intLocationFlag = 1
                            ' CInt on a non-numeric Qty throws, which ends in the Catch with -1.
                            intQty = CInt(RTrim(valueQty))
                            strSearch2(3) = RTrim(valueProduct)
                            Exit Do
                        ElseIf strProduct = RTrim(valueProduct) Then
                            '当日品の場合
                            intLocationFlag = 2
                            intQty = CInt(RTrim(valueQty))
                            strSearch2(3) = RTrim(valueProduct)
                            Exit Do
                        End If

                    Else
                        ' The first row of another place ends the walk. A row of the same place
                        ' with any other Product is passed over.
                        Exit Do
                    End If

                    intCount = intCount + 1
                Loop While tmpStr.Count <> intCount
            Else
                Exit Try
            End If

            ' The quantity is clamped at zero and then padded to six digits. Example: Qty 5 with
            ' pintMovedQty 1 gives '000004'; Qty 0 with 1 gives '000000'.
            If (intQty - pintMovedQty) < 0 Then
                strQty = 0
            Else
                strQty = CStr(intQty - pintMovedQty)
            End If

            ' PadLeft to six digits, so '4' becomes '000004' and the clamped 0 becomes '000000'.
            strQty = strQty.PadLeft(6, "0")

            strWhere = ""
            strWhere = strField2(0) & " = '" & strSearch2(0) & "' and "
            strWhere = strWhere & strField2(1) & " = '" & strSearch2(1) & "' and "
            strWhere = strWhere & strField2(2) & " = '" & strSearch2(2) & "' and "
            strWhere = strWhere & strField2(3) & " = '" & strSearch2(3) & "'"

            ' AkiKB is changed only when a 999999 row reaches zero: it becomes '1' when pbKeepKbn
            ' is True or a pstrKeepLctn is given, and '0' otherwise. A product-dated row, or a
            ' nonzero quantity, updates Qty alone.
            If intLocationFlag = 1 And strQty = "000000" Then
                If pbKeepKbn Then '数量０で保留区分有り
                    strSQL = "UPDATE LOCATION SET Qty='" & strQty & "' , AkiKB='1' WHERE " & strWhere
                Else
                    If pstrKeepLctn = "" Then '保留ロケーションをセットしていない場合
                        strSQL = "UPDATE LOCATION SET Qty='" & strQty & "' , AkiKB='0' WHERE " & strWhere
                    Else
                        strSQL = "UPDATE LOCATION SET Qty='" & strQty & "' , AkiKB='1' WHERE " & strWhere
                    End If
                End If
            ElseIf intLocationFlag <> 0 Then
                strSQL = "UPDATE LOCATION SET Qty='" & strQty & "' WHERE " & strWhere
            Else
                ' intLocationFlag 0 means no row of the place qualified, so nothing is written and
                ' -1 is returned.
                Exit Try
            End If

            ' A zero count, for example when the row changed after it was read, leaves -1.
            affected_rows = dbClient.Execute(strSQL)
            If affected_rows = 0 Then
                Exit Try
            End If

            intRtn = 0
        Catch ex As Exception
            sErrLog(gAppName, "fUpdateLocation", ex.ToString)
        End Try

        fUpdateLocation = intRtn
    End Function

    '計画ファイルへのデータ書き込み・取り出しフラッグ更新・在庫更新を行う関数
    Public Function fUpdProc(ByVal pstrKey As String, pstrKey2 As String, Optional ByVal intZeroFlg As Integer = 0) As Integer
        Dim intRtn As Integer  'リターン値を受ける
        Dim strField(2) As String
        Dim strSearch(2) As String
        Dim strWhere As String
        Dim strItemCode As String
        Dim strItemInCode As String
        Dim strPlanSerial As String
        Dim dt As Dictionary(Of String, String)

        fUpdProc = -1

        Try
            ' The PACKCJ insert comes first. The PACKCP delete below runs only if the insert
            ' returned 0, so a plan row is removed only after its PACKCJ copy is written.
            intRtn = fMakePackCJ(pstrKey, pstrKey2, intZeroFlg)

            '作成された計画から該当データをDelete
            dt = New Dictionary(Of String, String)
            strItemCode = ""
            strItemInCode = ""
            strPlanSerial = ""
            ' When tmpStrCP is empty, both the delete and the check on the insert result are
            ' skipped.
            If tmpStrCP.Count > 0 Then
                dt = tmpStrCP(0)
                Dim wk As String = Nothing
                If dt.TryGetValue("ItemCode", wk) = True Then strItemCode = RTrim(wk)
                If dt.TryGetValue("ItemInCode", wk) = True Then strItemInCode = RTrim(wk)
                If dt.TryGetValue("PlanSerial", wk) = True Then strPlanSerial = RTrim(wk)

                ' The delete key is ItemCode, ItemInCode and PlanSerial of the plan row; the same
                ' arrays then serve as the key for the PACKCJ open below.
                strField(0) = "ItemCode"
                strSearch(0) = strItemCode
                strField(1) = "ItemInCode"
                strSearch(1) = strItemInCode
                strField(2) = "PlanSerial"
                strSearch(2) = strPlanSerial

                strWhere = ""
                strWhere = strField(0) & " = '" & strSearch(0) & "'"
                strWhere = strWhere & " and " & strField(1) & " = '" & strSearch(1) & "'"
                strWhere = strWhere & " and " & strField(2) & " = '" & strSearch(2) & "'"
                If intRtn = 0 Then
                    ' fDeletePackCP receives the WHERE text built here.
                    intRtn = fDeletePackCP(pstrKey, strWhere)
                End If
                If intRtn <> 0 Then
                    Exit Try
                End If
            End If

            If intZeroFlg = 1 Then strSearch(2) = Space(6) ' the result row got a new serial (fMakePackCJ)
            ' fUpdateStock and fUpdateLocation below are called with UPD_KEY03 and read the first
            ' tmpStrCJ row, so this open runs before them.
            intRtn = fOpenPackCJ("PACKCJKEY06", "UPD_KEY03", strField, strSearch)
            If intRtn <> 0 Then
                Exit Try
            End If

            If intZeroFlg <> 3 Then
                ' pbTranSw keeps its default of True, so the serials are read from the first
                ' tmpStrCJ and tmpStrSTOCK rows.
                intRtn = fUpdateStock("UPD_KEY03", pstrKey2, intZeroFlg)
                If intRtn <> 0 Then Exit Try
            End If
            '在庫を０数量にした場合以外はロケーション在庫を更新
            If intZeroFlg <> 1 And intZeroFlg <> 3 Then
                ' Takes one unit off the LOCATION quantity at the place.
                intRtn = fUpdateLocation("UPD_KEY03", pstrKey2, 1)
            End If

            ' Returned once the steps above have not exited.
            fUpdProc = 0
        Catch ex As Exception
            sErrLog(gAppName, "fUpdProc", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Marks the PACKCP row as picked through fUpdatePackCP, then formats the first tmpStrCP row
    ''' into pstrData with fGetGHData. fUpdatePackCP writes only to the database and leaves tmpStrCP
    ''' as it is, so the text shows the cached values unless the list is reloaded. Returns -1 if the
    ''' update fails or throws, otherwise 0.
    ''' </summary>
    Public Function fUpdProc2(ByVal pstrKey As String, pstrKey2 As String, ByRef pstrData As String, Optional ByVal intZeroFlg As Integer = 0) As Integer

        fUpdProc2 = -1

        Try
            '計画書き込み
            If fUpdatePackCP(pstrKey, pstrKey2, intZeroFlg) <> 0 Then
                ' A failed PACKCP update leaves pstrData unchanged.
                Exit Try
            End If
            'Hand_Disp作成
            fGetGHData(pstrKey, pstrData)

            fUpdProc2 = 0
        Catch ex As Exception
            sErrLog(gAppName, "fUpdProc2", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Writes the pick result onto the PACKCP row named by ItemCode, ItemInCode and PlanSerial of
    ''' the first tmpStrCP row, setting PickFlag 3 with the scan date, time and user. intZeroOK 0
    ''' and 2 store the STOCK SerialNo and the split quantity. Modes 1 and 3 store quantity 000000
    ''' and ????? as both locations; mode 3 keeps PlanSerial as SerialNo, and mode 1 gives the row a
    ''' new serial in both SerialNo and PlanSerial. Returns 0 when a row changes, otherwise -1 after
    ''' logging.
    ''' </summary>
    Public Function fUpdatePackCP(ByVal pstrKey As String, pstrKey2 As String, Optional ByVal intZeroOK As Integer = 0) As Integer
        Dim strSQL As String
        Dim strTempSerialNo As String
        Dim strWhere As String
        Dim intRtn As Integer
        Dim dt As Dictionary(Of String, String)
        Dim strField(2) As String
        Dim strSearch(2) As String
        Dim strBunkatuJ As String
        Dim strItemCode As String
        Dim strItemInCode As String
        Dim strPlanSerial As String
        Dim strSerialNo As String
        Dim strTempSerial As String
        Dim strWk As String

        intRtn = -1
        dt = New Dictionary(Of String, String)
        strItemCode = ""
        strItemInCode = ""
        strPlanSerial = ""
        strTempSerial = ""
        strBunkatuJ = ""
        strSerialNo = ""

        If tmpStrCP.Count > 0 Then
            dt = tmpStrCP(0)
            strWk = Nothing
            If dt.TryGetValue("ItemCode", strWk) = True Then strItemCode = RTrim(strWk)
            If dt.TryGetValue("ItemInCode", strWk) = True Then strItemInCode = RTrim(strWk)
            If dt.TryGetValue("PlanSerial", strWk) = True Then strPlanSerial = RTrim(strWk)
            If dt.TryGetValue("TempSerial", strWk) = True Then strTempSerial = RTrim(strWk)
            If dt.TryGetValue("BunkatuJ", strWk) = True Then strBunkatuJ = RTrim(strWk)

            strField(0) = "ItemCode"
            strSearch(0) = strItemCode
            strField(1) = "ItemInCode"
            strSearch(1) = strItemInCode
            strField(2) = "PlanSerial"
            strSearch(2) = strPlanSerial

            ' TempSerial is the input to fGetNewSerialNo in mode 1.
            strTempSerialNo = strTempSerial
            strWhere = ""
            strWhere = strField(0) & " = '" & strSearch(0) & "'"
            strWhere = strWhere & " and " & strField(1) & " = '" & strSearch(1) & "'"
            strWhere = strWhere & " and " & strField(2) & " = '" & strSearch(2) & "'"
        End If

        Try

            Dim dt2 As New Dictionary(Of String, String)
            strSerialNo = ""
            ' SerialNo from the first STOCK row, written by modes 0 and 2; it stays empty when
            ' tmpStrSTOCK has no row.
            If tmpStrSTOCK.Count > 0 Then
                dt2 = tmpStrSTOCK(0)
                Dim wk2 As String = Nothing
                If dt2.TryGetValue("SerialNo", wk2) = True Then strSerialNo = RTrim(wk2)
            End If

            If intZeroOK = 0 Or intZeroOK = 2 Then
                'UPDATE処理
                strSQL = "UPDATE PACKCP SET PickFlag='3' , SerialNo='" & strSerialNo & "' , " & _
                         "PackQtyJ='" & strBunkatuJ & "' , " & _
                         "ScanDate='" & fgetDefaultDate("") & "' , " & _
                         "ScanTime='" & fgetDefaultTime("") & "' , " & _
                         "UserNo='" & gstrctKDHT.strUserNo & "' " & _
                         "WHERE " & strWhere
            ElseIf intZeroOK = 1 Or intZeroOK = 3 Then
                ' The new number is padded to six digits, so '42' becomes '000042', and it is
                ' written to both SerialNo and PlanSerial. PlanSerial is one of this row's key
                ' fields, so a lookup keyed by the old PlanSerial no longer matches the row.
                Dim strNewSerial As String
                '20181023 追加
                If intZeroOK = 1 Then
                    'まだPACKCJ作成前なので、新規シリアルNOを採番する
                    strNewSerial = fGetNewSerialNo(strTempSerialNo).PadLeft(6, "0")
                    strSQL = "UPDATE PACKCP SET PickFlag='3' , SerialNo='" & strNewSerial & "' , " & _
                             "PlanSerial='" & strNewSerial & "' , " & _
                             "PackQtyJ='000000' , " & _
                             "PairLctn='?????' , " & _
                             "StockLctn='?????' , " & _
                             "ScanDate='" & fgetDefaultDate("") & "' , " & _
                             "ScanTime='" & fgetDefaultTime("") & "' , " & _
                             "UserNo='" & gstrctKDHT.strUserNo & "' " & _
                             "WHERE " & strWhere
                Else
                    ' Mode 3 keeps PlanSerial and copies it into SerialNo.
                    strSQL = "UPDATE PACKCP SET PickFlag='3' , SerialNo='" & strPlanSerial & "' , " & _
                             "PackQtyJ='000000' , " & _
                             "PairLctn='?????' , " & _
                             "StockLctn='?????' , " & _
                             "ScanDate='" & fgetDefaultDate("") & "' , " & _
                             "ScanTime='" & fgetDefaultTime("") & "' , " & _
                             "UserNo='" & gstrctKDHT.strUserNo & "' " & _
                             "WHERE " & strWhere
                End If
            End If

            'Update処理を実行
            affected_rows = dbClient.Execute(strSQL)
            ' Zero rows changed, including when the key no longer matches, is logged and returns
            ' -1.
            If affected_rows = 0 Then
                sErrLog(gAppName, "fUpdatePackCP", "Error")
                Exit Try
            End If

            intRtn = 0
        Catch ex As Exception
            sErrLog(gAppName, "fUpdatePackCP", ex.ToString)
        End Try
        fUpdatePackCP = intRtn

    End Function

    ''' <summary>
    ''' Marks PACKPLAN rows as picked for every PACKCJ and PACKCP row of the current group. It opens
    ''' PACKCJ by ItemGr through fOpenPackCJ, then walks tmpStrCJ and after it tmpStrCP, passing
    ''' each leading row of the group to fUpdatePackPlan2. Returns 0 when both walks finish, and -1
    ''' when the open returns anything but 0 (9 included), when fUpdatePackPlan2 fails, or on an
    ''' exception. Declared without As, so the result is an Object.
    ''' </summary>
    Public Function fUpdatePackPlan()
        Dim intRtn As Integer
        Dim strField(2) As String     'フィールド名を格納する配列
        Dim strReadField(6) As String     'フィールド名を格納する配列
        Dim strSearch(2) As String    '検索キー
        Dim strReadSearch(6) As String         '検索条件

        fUpdatePackPlan = -1

        Try
            strReadField(0) = "ItemGr"
            strReadField(1) = "ItemCode"
            strReadField(2) = "SortLctn1"
            strReadField(3) = "SortLctn2"
            strReadField(4) = "SortLctn3"
            strReadField(5) = "ItemInCode"
            strReadField(6) = "TempSerial"
            ' The group is right-trimmed here, and the rows below are compared after RTrim, so
            ' padding on either side does not prevent a match.
            strReadSearch(0) = RTrim(gstrctCALNOREX.strItemGr)
            strReadSearch(1) = Space(30)
            strReadSearch(2) = Space(5)
            strReadSearch(3) = Space(5)
            strReadSearch(4) = Space(5)
            strReadSearch(5) = Space(30)
            strReadSearch(6) = Space(6)
            intRtn = fOpenPackCJ("PACKCJKEY03", "UPD_PKPLN", strReadField, strReadSearch)
            ' 9 ends with -1 just as any other nonzero code does; it is tested on its own only to
            ' mark the no-data case.
            If intRtn = 9 Then
                'データなし
                Exit Try
            End If

            If intRtn <> 0 Then
                Exit Try
            End If
            ' Always true at this point, since every nonzero code has already left through Exit
            ' Try.
            If intRtn = 0 Then       'PACKCJキー３オープンで「DB接続良し」かつ「データ良し」の時
                Dim intCount As Integer
                Dim strghaisoGs As String
                Dim refdt2 As New Dictionary(Of String, String)
                strghaisoGs = ""
                intCount = 0
                ' Each list is walked from its first row while ItemGr equals the group, stopping
                ' at the first row of another group; rows after it are not visited.
                If tmpStrCJ.Count > 0 Then
                    Do

                        refdt2 = tmpStrCJ(intCount)                   '読込データを格納
                        Dim wk2 As String = Nothing
                        If refdt2.TryGetValue("ItemGr", wk2) = True Then strghaisoGs = RTrim(wk2)
                        If strReadSearch(0) = RTrim(strghaisoGs) Then
                            '展開商品群の検索は作業内容なしで検索　資材準備完了を含める　7 5 3 0
                            If fUpdatePackPlan2("UPD_PKPLN", refdt2) <> 0 Then
                                Exit Try
                            End If

                        Else
                            Exit Do
                        End If
                        intCount = intCount + 1

                    Loop While tmpStrCJ.Count <> intCount
                End If

                ' The PACKCP walk starts again from its own first row, with fresh variables.
                refdt2 = New Dictionary(Of String, String)
                strghaisoGs = ""
                intCount = 0
                If tmpStrCP.Count > 0 Then
                    Do
                        refdt2 = tmpStrCP(intCount)
                        Dim wk2 As String = Nothing
                        ' ItemGr is kept untrimmed here, but the comparison below trims it, as in
                        ' the PACKCJ walk.
                        If refdt2.TryGetValue("ItemGr", wk2) = True Then strghaisoGs = wk2

                        If strReadSearch(0) = RTrim(strghaisoGs) Then
                            '展開商品群の検索は作業内容なしで検索　資材準備完了を含める　引数７５３０
                            If fUpdatePackPlan2("UPD_PKPLN", refdt2) <> 0 Then
                                Exit Try
                            End If
                        Else
                            Exit Do
                        End If
                        intCount = intCount + 1
                    Loop While tmpStrCP.Count <> intCount
                End If
            End If

            fUpdatePackPlan = 0
        Catch ex As Exception
            sErrLog(gAppName, "fUpdatePackPlan", ex.ToString)
        End Try
    End Function

    '***************************************************************
    '機能: 計画から該当データにStatus=30を立てる
    '引数: pstrKey     =  固有KEY名
    '戻値: 0           =  正常
    '      -1          =  異常
    '***************************************************************
    Public Function fUpdatePackPlan2(ByVal pstrKey As String, ByVal pdicRow As Dictionary(Of String, String)) As Integer
        Dim intRtn As Integer
        Dim strReadField(12) As String     'フィールド名を格納する配列
        Dim strReadSearch(12) As String    'フィールド検索値を格納する配列
        Dim strWhere As String
        Dim lngCounter As Integer
        Dim strProduct_Date As String          'Product date
        Dim strShift As String                 'シフト
        Dim strLine As String                  'ライン
        Dim strItemCode As String              '進度品番コード（３０桁）
        Dim strItemInID As String              'アイテムインID
        Dim strItemInCode As String            'アイテムインコード
        Dim strScanDate As String              'ひろい日
        Dim strScanTime As String              'ひろい時間
        Dim strStockLctn As String         '棚番
        Dim strSerialNo As String          'シリアルNO
        Dim strItemID As String                '進度品番ID

        intRtn = -1

        Try
            Dim dt1 As New Dictionary(Of String, String)

            strProduct_Date = ""
            strShift = ""
            strLine = ""
            strItemCode = ""
            strItemInID = ""
            strItemInCode = ""
            strScanDate = ""
            strScanTime = ""
            strStockLctn = ""
            strSerialNo = ""
            strItemID = ""
            ' Requires tmpStrCP to hold at least one row; otherwise pdicRow is not read and the
            ' key arrays stay unset.
            If tmpStrCP.Count > 0 Then
                dt1 = pdicRow
                Dim wk2 As String = Nothing
                If dt1.TryGetValue("ProductDate", wk2) = True Then strProduct_Date = RTrim(wk2)
                If dt1.TryGetValue("Shift", wk2) = True Then strShift = RTrim(wk2)
                If dt1.TryGetValue("Line", wk2) = True Then strLine = RTrim(wk2)
                If dt1.TryGetValue("ItemCode", wk2) = True Then strItemCode = RTrim(wk2)
                If dt1.TryGetValue("ItemInID", wk2) = True Then strItemInID = RTrim(wk2)
                If dt1.TryGetValue("ItemInCode", wk2) = True Then strItemInCode = RTrim(wk2)
                If dt1.TryGetValue("ScanDate", wk2) = True Then strScanDate = RTrim(wk2)
                If dt1.TryGetValue("ScanTime", wk2) = True Then strScanTime = RTrim(wk2)
                If dt1.TryGetValue("StockLctn", wk2) = True Then strStockLctn = RTrim(wk2)
                If dt1.TryGetValue("SerialNo", wk2) = True Then strSerialNo = RTrim(wk2)
                If dt1.TryGetValue("ItemID", wk2) = True Then strItemID = RTrim(wk2)

                strReadField(0) = "PicsType"
                strReadSearch(0) = gstrctKDHT.strPackType          'データタイプ
                strReadField(1) = "Cstmid"
                strReadSearch(1) = gstrctKDHT.strCstmid '得意先コード（数字１２桁）
                strReadField(2) = "CstmCode"
                strReadSearch(2) = gstrctKDHT.strCstmCode        '得意先コード
                strReadField(3) = "CenterCode"
                strReadSearch(3) = gstrctCALNOREX.strCenterCode       'センターコード
                strReadField(4) = "Date"
                ' Date is the product date padded to 8 characters followed by the shift padded to
                ' 1. Example: ProductDate '1234567' and Shift 'A' give '1234567 A'.
                strReadSearch(4) = RTrim(strProduct_Date).PadRight(8, " ") & RTrim(strShift).PadRight(1, " ")   '日付＋シフト
                strReadField(5) = "Line"
                strReadSearch(5) = RTrim(strLine)             'Line
                strReadField(6) = "Alratra"
                strReadSearch(6) = gstrctPPDisp.strAlratra        'ALRATRA
                strReadField(7) = "CaseNo"
                strReadSearch(7) = gstrctPPDisp.strCaseNo         'ケースNO
                ' Only rows whose ItemID is 'C' key by carton, taken from characters 21 to 25 of
                ' ItemCode; any other ItemID uses '00000'.
                If RTrim(strItemID) = "C" Then
                    strReadField(8) = "CartonNo"
                    strReadSearch(8) = Mid(RTrim(strItemCode), 21, 5)             'カートンNO
                Else
                    strReadField(8) = "CartonNo"
                    strReadSearch(8) = "00000"             'カートンNO
                End If

                ' PACKPLAN's ItemID and ItemCode are matched with the inner item of pdicRow, its
                ' ItemInID and ItemInCode.
                strReadField(9) = "ItemID"
                strReadSearch(9) = RTrim(strItemInID)              'ITEMID
                strReadField(10) = "ItemCode"
                strReadSearch(10) = RTrim(strItemInCode)
                strReadField(11) = "SerialNo"
                ' Serial and temporary serial are blank for the lookup. Each matching PACKPLAN
                ' row's own values replace them before that row's UPDATE.
                strReadSearch(11) = Space(6)         'シリアルNO
                strReadField(12) = "TempSerial"
                strReadSearch(12) = Space(6)         '仮シリアルNO
            End If

            strWhere = ""
            strWhere = strReadField(0) & " = '" & strReadSearch(0) & "'"
            strWhere = strWhere & " and " & strReadField(1) & " = '" & strReadSearch(1) & "'"
            strWhere = strWhere & " and " & strReadField(2) & " = '" & strReadSearch(2) & "'"
            strWhere = strWhere & " and " & strReadField(3) & " = '" & strReadSearch(3) & "'"
            strWhere = strWhere & " and " & strReadField(4) & " = '" & strReadSearch(4) & "'"
            strWhere = strWhere & " and " & strReadField(5) & " = '" & strReadSearch(5) & "'"
            strWhere = strWhere & " and " & strReadField(6) & " = '" & strReadSearch(6) & "'"
            strWhere = strWhere & " and " & strReadField(7) & " = '" & strReadSearch(7) & "'"
            strWhere = strWhere & " and " & strReadField(8) & " = '" & strReadSearch(8) & "'"
            strWhere = strWhere & " and " & strReadField(9) & " = '" & strReadSearch(9) & "'"
            strWhere = strWhere & " and " & strReadField(10) & " = '" & strReadSearch(10) & "'"
            strWhere = strWhere & " and " & strReadField(11) & " = '" & strReadSearch(11) & "'"
            strWhere = strWhere & " and " & strReadField(12) & " = '" & strReadSearch(12) & "'"

            ' Overwrites tmpStr; fUpdatePackPlan's walks read tmpStrCJ and tmpStrCP, which this
            ' does not touch.
            tmpStr = dbClient.Query("SELECT * FROM PACKPLAN WHERE " & strWhere)
            dt1 = New Dictionary(Of String, String)

            Dim strPicsType As String = ""            'データタイプ
            Dim strCstmid As String = ""              '得意先コード（数字１２桁）
            Dim strCstmCode As String = ""              '得意先コード
            Dim strCenterCode As String = ""              'センターコード
            Dim strDate As String = ""                 '日付＋シフト
            strLine = ""                 'Line
            Dim strAlratra As String = ""                         'ALRATRA
            Dim strCaseNo As String = ""                           'ケースNO
            Dim strCartonNo As String = ""                        'カートンNO
            ' strItemID, strItemCode, strSerialNo and strLine are reused from here on for the
            ' PACKPLAN row's values; the pdicRow values are already in the key.
            strItemID = ""
            strItemCode = ""
            Dim strStatus As String = ""                        'ステータス
            strSerialNo = ""          'シリアルNO
            Dim strTempSerialNo As String = ""
            lngCounter = 0

            If tmpStr.Count > 0 Then
                dt1 = tmpStr(0)
                Dim wk3 As String = Nothing
                If dt1.TryGetValue("PicsType", wk3) = True Then strPicsType = wk3
                If dt1.TryGetValue("Cstmid", wk3) = True Then strCstmid = wk3
                If dt1.TryGetValue("CstmCode", wk3) = True Then strCstmCode = wk3
                If dt1.TryGetValue("CenterCode", wk3) = True Then strCenterCode = wk3
                If dt1.TryGetValue("Date", wk3) = True Then strDate = wk3
                If dt1.TryGetValue("Line", wk3) = True Then strLine = wk3
                If dt1.TryGetValue("Alratra", wk3) = True Then strAlratra = wk3
                If dt1.TryGetValue("CaseNo", wk3) = True Then strCaseNo = wk3
                If dt1.TryGetValue("CartonNo", wk3) = True Then strCartonNo = wk3
                If dt1.TryGetValue("ItemID", wk3) = True Then strItemID = wk3
                If dt1.TryGetValue("ItemCode", wk3) = True Then strItemCode = wk3

                ' Only the first returned row is checked against the eleven keys. If it matches,
                ' every returned row is then processed without a key check of its own.
                If strReadSearch(0) = RTrim(strPicsType) And
                strReadSearch(1) = RTrim(strCstmid) And
                strReadSearch(2) = RTrim(strCstmCode) And
                strReadSearch(3) = RTrim(strCenterCode) And
                strReadSearch(4) = RTrim(strDate) And
                strReadSearch(5) = RTrim(strLine) And
                strReadSearch(6) = RTrim(strAlratra) And
                strReadSearch(7) = RTrim(strCaseNo) And
                strReadSearch(8) = RTrim(strCartonNo) And
                strReadSearch(9) = RTrim(strItemID) And
                strReadSearch(10) = RTrim(strItemCode) Then
                    ' The loop starts again from row 0, so the first row, already key-checked, is
                    ' also processed.
                    Do
                        dt1 = tmpStr(lngCounter)
                        If dt1.TryGetValue("Status", wk3) = True Then strStatus = wk3                         'ステータス
                        If dt1.TryGetValue("SerialNo", wk3) = True Then strSerialNo = wk3                         'シリアルNO
                        If dt1.TryGetValue("TempSerial", wk3) = True Then strTempSerialNo = wk3                         '仮シリアルNO

                        ' This is a string comparison: '25' and '3' sort below '30', while '4' and
                        ' '30' do not. The test orders codes correctly only when they share the
                        ' same width.
                        If RTrim(strStatus) < "30" Then
                            ' The row's own SerialNo and TempSerial complete the key, so that only
                            ' this PACKPLAN row is updated.
                            strReadSearch(11) = RTrim(strSerialNo)
                            strReadSearch(12) = RTrim(strTempSerialNo)
                            strWhere = ""
                            strWhere = strReadField(0) & " = '" & strReadSearch(0) & "'"
                            strWhere = strWhere & " and " & strReadField(1) & " = '" & strReadSearch(1) & "'"
                            strWhere = strWhere & " and " & strReadField(2) & " = '" & strReadSearch(2) & "'"
                            strWhere = strWhere & " and " & strReadField(3) & " = '" & strReadSearch(3) & "'"
                            strWhere = strWhere & " and " & strReadField(4) & " = '" & strReadSearch(4) & "'"
                            strWhere = strWhere & " and " & strReadField(5) & " = '" & strReadSearch(5) & "'"
                            strWhere = strWhere & " and " & strReadField(6) & " = '" & strReadSearch(6) & "'"
                            strWhere = strWhere & " and " & strReadField(7) & " = '" & strReadSearch(7) & "'"
                            strWhere = strWhere & " and " & strReadField(8) & " = '" & strReadSearch(8) & "'"
                            strWhere = strWhere & " and " & strReadField(9) & " = '" & strReadSearch(9) & "'"
                            strWhere = strWhere & " and " & strReadField(10) & " = '" & strReadSearch(10) & "'"
                            strWhere = strWhere & " and " & strReadField(11) & " = '" & strReadSearch(11) & "'"
                            strWhere = strWhere & " and " & strReadField(12) & " = '" & strReadSearch(12) & "'"

                            ' PickDate, PickTime and PickLctn1 come from pdicRow. SerialNo is set
                            ' from strSerialNo, which at this point holds the PACKPLAN row's own
                            ' value read above.
                            affected_rows = dbClient.Execute("UPDATE PACKPLAN SET Status='30' , " & _
                                                                "PickDate='" & strScanDate & "' , " & _
                                                                "PickTime='" & strScanTime & "' , " & _
                                                                "PickEmp='" & gstrctKDHT.strUserNo & "' , " & _
                                                                "PickLctn1='" & strStockLctn & "' , " & _
                                                                "SerialNo='" & strSerialNo & "' " & _
                                                                "WHERE " & strWhere)
                            ' A miss is logged, but the loop goes on with the next row and the
                            ' function still returns 0.
                            If affected_rows = 0 Then
                                sErrLog(gAppName, "fUpdatePackPlan2", "Error")
                            End If
                        End If
                        'レコード移動
                        lngCounter = lngCounter + 1
                    Loop While tmpStr.Count <> lngCounter
                End If
            End If

            intRtn = 0
        Catch ex As Exception
            sErrLog(gAppName, "fUpDatePackPlan2", ex.ToString)
        End Try

        fUpdatePackPlan2 = intRtn
    End Function

    ''' <summary>
    ''' Rewrites SortLctn1 to SortLctn3 on each PACKCP row of the current group, from the stock and
    ''' pair locations chosen by pstrInput. Each row is updated through its full seven-field key as
    ''' read before the change. Returns 0 after the run of group rows, and -1 when the query returns
    ''' none, an UPDATE changes nothing, or an exception occurs; errors are logged under the name
    ''' fSortPKCP. Declared without As, so the result is an Object.
    ''' </summary>
    Public Function SortPackCarton(ByVal pstrInput As String)
        Dim intRtn As Integer
        Dim strField(6) As String   'フィールド名配列
        Dim strSearch(6) As String  '検索値配列
        Dim strSrt1 As String = ""   '変更値
        Dim strSrt2 As String = ""   '変更値
        Dim strSrt3 As String = ""   '変更値
        Dim strWhere As String      'Where文字列

        'ピッキングプランの内容をソートする時に使用
        SortPackCarton = -1

        Try
            strField(0) = "ItemGr"            '商品群コード（７０桁）
            strField(1) = "ItemCode"          '商品コード（３０桁）
            strField(2) = "SortLctn1"         '仕分ロケーション１
            strField(3) = "SortLctn2"         '仕分ロケーション２
            strField(4) = "SortLctn3"         '仕分ロケーション３
            strField(5) = "ItemInCode"        '内数量コード（３０桁）
            strField(6) = "TempSerial"        '仮シリアルＮＯ

            strSearch(0) = gstrctCALNOREX.strItemGr
            strSearch(1) = Space(30)
            strSearch(2) = Space(5)
            strSearch(3) = Space(5)
            strSearch(4) = Space(5)
            strSearch(5) = Space(30)
            strSearch(6) = Space(6)

            strWhere = ""
            strWhere = strField(0) & " = '" & strSearch(0) & "'"
            strWhere = strWhere & " and " & strField(1) & " = '" & strSearch(1) & "'"
            strWhere = strWhere & " and " & strField(2) & " = '" & strSearch(2) & "'"
            strWhere = strWhere & " and " & strField(3) & " = '" & strSearch(3) & "'"
            strWhere = strWhere & " and " & strField(4) & " = '" & strSearch(4) & "'"
            strWhere = strWhere & " and " & strField(5) & " = '" & strSearch(5) & "'"
            strWhere = strWhere & " and " & strField(6) & " = '" & strSearch(6) & "'"

            ' Overwrites tmpStr; the walk below reads it while the UPDATEs run, and Execute does
            ' not change it.
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWhere)

            Dim dt As New Dictionary(Of String, String)
            Dim valueItemGr As String = ""          '商品群コード（７０桁）
            Dim valueItemCode As String = ""        '商品コード（３０桁）
            Dim valueSortLctn1 As String = ""       '仕分ロケーション１
            Dim valueSortLctn2 As String = ""       '仕分ロケーション２
            Dim valueSortLctn3 As String = ""       '仕分ロケーション３
            Dim valueItemInCode As String = ""      '内数量コード（３０桁）
            Dim valueTempSerialNO As String = ""    '仮シリアルNO
            Dim valueStockLctn As String = ""       'StockLctn
            Dim valuePairLctn As String = ""        'PairLctn
            Dim intCount As Integer = 0
            Dim strWk As String = Nothing

            If tmpStr.Count > 0 Then
                Do
                    dt = tmpStr(intCount)
                    If dt.TryGetValue("ItemGr", strWk) = True Then valueItemGr = RTrim(strWk)
                    If dt.TryGetValue("ItemCode", strWk) = True Then valueItemCode = RTrim(strWk)
                    If dt.TryGetValue("SortLctn1", strWk) = True Then valueSortLctn1 = RTrim(strWk)
                    If dt.TryGetValue("SortLctn2", strWk) = True Then valueSortLctn2 = RTrim(strWk)
                    If dt.TryGetValue("SortLctn3", strWk) = True Then valueSortLctn3 = RTrim(strWk)
                    If dt.TryGetValue("ItemInCode", strWk) = True Then valueItemInCode = RTrim(strWk)
                    If dt.TryGetValue("TempSerial", strWk) = True Then valueTempSerialNO = RTrim(strWk)
                    If dt.TryGetValue("StockLctn", strWk) = True Then valueStockLctn = RTrim(strWk)
                    If dt.TryGetValue("PairLctn", strWk) = True Then valuePairLctn = RTrim(strWk)
                    ' A row of another group ends the walk; rows after it keep their old sort
                    ' values.
                    If strSearch(0) = RTrim(valueItemGr) Then
                        ' The key is rebuilt from the row's current values, including the SortLctn
                        ' fields that this UPDATE then changes. Because tmpStr holds the rows as
                        ' first read, the walk continues over those rows regardless of the new
                        ' values.
                        strSearch(1) = RTrim(valueItemCode)
                        strSearch(2) = RTrim(valueSortLctn1)
                        strSearch(3) = RTrim(valueSortLctn2)
                        strSearch(4) = RTrim(valueSortLctn3)
                        strSearch(5) = RTrim(valueItemInCode)
                        strSearch(6) = RTrim(valueTempSerialNO)

                        ' Example with StockLctn 'A1023' and PairLctn 'B2011': ascend gives
                        ' 'A1023' followed by blanks; descend gives 'B2', 'A1023', blanks; pair
                        ' ascend gives 'B2011', 'A1023', blanks; pair descend gives 'B2', 'B2011',
                        ' 'A1023'. A pstrInput that matches no case reuses the previous row's
                        ' values, or empty strings for the first row.
                        Select Case pstrInput
                            Case G_CONST_SORT_ASCEND '品番ではなく棚の昇順にして在庫ごとの取り残しが無いように
                                strSrt1 = RTrim(valueStockLctn)
                                strSrt2 = Space(5)
                                strSrt3 = Space(6)
                            Case G_CONST_SORT_DESCEND
                                strSrt1 = RTrim(Mid(valuePairLctn, 1, 2))
                                strSrt2 = RTrim(valueStockLctn)
                                strSrt3 = Space(6)
                            Case G_CONST_SORT_PASCEND
                                strSrt1 = RTrim(valuePairLctn)
                                strSrt2 = RTrim(valueStockLctn)
                                strSrt3 = Space(6)
                            Case G_CONST_SORT_PDESCEND
                                strSrt1 = RTrim(Mid(valuePairLctn, 1, 2))
                                strSrt2 = RTrim(valuePairLctn)
                                strSrt3 = valueStockLctn
                        End Select

                        strWhere = ""
                        strWhere = strField(0) & " = '" & strSearch(0) & "'"
                        strWhere = strWhere & " and " & strField(1) & " = '" & strSearch(1) & "'"
                        strWhere = strWhere & " and " & strField(2) & " = '" & strSearch(2) & "'"
                        strWhere = strWhere & " and " & strField(3) & " = '" & strSearch(3) & "'"
                        strWhere = strWhere & " and " & strField(4) & " = '" & strSearch(4) & "'"
                        strWhere = strWhere & " and " & strField(5) & " = '" & strSearch(5) & "'"
                        strWhere = strWhere & " and " & strField(6) & " = '" & strSearch(6) & "'"
                        affected_rows = dbClient.Execute("UPDATE PACKCP SET SortLctn1='" & strSrt1 & "' , " & _
                                                            "SortLctn2='" & strSrt2 & "' , " & _
                                                            "SortLctn3='" & strSrt3 & "' WHERE " & strWhere)
                        ' The first row that fails to update stops the walk with -1; rows already
                        ' updated stay changed.
                        If affected_rows = 0 Then
                            Exit Try
                        End If
                    Else
                        Exit Do
                    End If

                    intCount = intCount + 1
                Loop While (tmpStr.Count <> intCount)
            Else
                Exit Try
            End If

            SortPackCarton = 0
        Catch ex As Exception
            sErrLog(gAppName, "fSortPKCP", ex.ToString)
        End Try
    End Function

    ''' <summary>PackingScanForm's name for the next-part search: -2 none left, 0 found.</summary>
    Public Function fSrchPackCP4Selvelin(Optional ByVal pintDirection As Integer = 0) As Integer
        ' Returns exactly what fSrchPackCP4Ohmono returns, including -1 on an exception.
        Return fSrchPackCP4Ohmono(pintDirection)
    End Function

    ''' <summary>
    ''' Finds the next PACKCP part to pick much as fSearchPackCP does, but only rows whose PickFlag
    ''' is 0 or 1 are counted or loaded. It first searches the current carton at position
    ''' gstrctCALNOREX.intIndex, stepping to a neighbouring carton in pintDirection when nothing is
    ''' found, then falls back to a group-wide query. Returns 0 when a row is copied into
    ''' gstrctPPDisp and gstrctPPDispPart, -2 when none is found or the group query returns no rows,
    ''' and -1 on an exception.
    ''' </summary>
    Public Function fSrchPackCP4Ohmono(Optional ByVal pintDirection As Integer = 0) As Integer
        Dim intCount As Integer
        Dim blFound As Boolean
        Dim intRtn As Integer
        Dim strItemInCodeDisp As String
        Dim strField(6) As String       'フィールド名配列
        Dim strSearch(6) As String      '検索値配列
        Dim strStockLctn As String
        ' The carton number on entry, compared at the end to raise bNextCarton.
        Dim strCrtnNo As String = gstrctPPDisp.strCrtnNo
        Dim strWhere As String          'Where文字列
        Dim strZaikoNo As String

        fSrchPackCP4Ohmono = -1

        strField(0) = "ItemGr"            '商品群コード（７０桁）
        strField(1) = "ItemCode"          '商品コード（３０桁）
        strField(2) = "SortLctn1"         '仕分ロケーション１
        strField(3) = "SortLctn2"         '仕分ロケーション２
        strField(4) = "SortLctn3"         '仕分ロケーション３
        strField(5) = "ItemInCode"        '内数量コード（３０桁）
        strField(6) = "TempSerial"        '仮シリアルＮＯ

        blFound = False

        Try
            strSearch(0) = gstrctCALNOREX.strItemGr
            strSearch(1) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
            strSearch(2) = Space(5)
            strSearch(3) = Space(5)
            strSearch(4) = Space(5)
            strSearch(5) = Space(30)
            strSearch(6) = Space(6)
            strWhere = ""
            strWhere = strField(0) & " = '" & strSearch(0) & "'"
            strWhere = strWhere & " and " & strField(1) & " = '" & strSearch(1) & "'"
            strWhere = strWhere & " and " & strField(2) & " = '" & strSearch(2) & "'"
            strWhere = strWhere & " and " & strField(3) & " = '" & strSearch(3) & "'"
            strWhere = strWhere & " and " & strField(4) & " = '" & strSearch(4) & "'"
            strWhere = strWhere & " and " & strField(5) & " = '" & strSearch(5) & "'"
            strWhere = strWhere & " and " & strField(6) & " = '" & strSearch(6) & "'"
            ' Read once for the carton on entry. The neighbour stepping below changes only the
            ' carton number and intIndex; the next query is the group search.
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWhere)

            Dim dt1 As New Dictionary(Of String, String)
            Dim wk_itmGr As String = ""          '商品群コード（７０桁）
            Dim wk_itmC As String = ""        '商品コード（３０桁）
            Dim wk_PickFlag As String = ""
            Dim wk_StockLctn As String = ""
            Dim wk_ItemID As String = ""
            Dim wk_ItemInID As String = ""
            Dim wk_ItemInC As String = ""    '内数量コード（３０桁）
            Dim wk_ItemInCodeDisp As String = ""
            Dim wk_PlanSerial As String = ""
            Dim wk_BunkatuJ As String = ""
            Dim rc As Integer = 0
            ' With no rows for the carton, the neighbour step is skipped and the group search runs
            ' directly.
            If tmpStr.Count > 0 Then
                Do While Not blFound
                    Do
                        dt1 = tmpStr(rc)                   'PACKCPテーブルの読込データを格納
                        Dim wk As String = Nothing
                        If dt1.TryGetValue("ItemGr", wk) = True Then wk_itmGr = RTrim(wk)
                        If dt1.TryGetValue("ItemCode", wk) = True Then wk_itmC = RTrim(wk)
                        If dt1.TryGetValue("PickFlag", wk) = True Then wk_PickFlag = RTrim(wk)
                        If dt1.TryGetValue("StockLctn", wk) = True Then wk_StockLctn = RTrim(wk)
                        If dt1.TryGetValue("ItemID", wk) = True Then wk_ItemID = RTrim(wk)
                        If dt1.TryGetValue("ItemInID", wk) = True Then wk_ItemInID = RTrim(wk)
                        If dt1.TryGetValue("ItemInCode", wk) = True Then wk_ItemInC = RTrim(wk)
                        If dt1.TryGetValue("ItemInCodeDisp", wk) = True Then wk_ItemInCodeDisp = RTrim(wk)
                        If dt1.TryGetValue("PlanSerial", wk) = True Then wk_PlanSerial = RTrim(wk)
                        If dt1.TryGetValue("BunkatuJ", wk) = True Then wk_BunkatuJ = RTrim(wk)

                        If (strSearch(0) = RTrim(wk_itmGr)) And (strSearch(1) = RTrim(wk_itmC)) Then
                            ' Rows with any other PickFlag are skipped and do not advance
                            ' intCount, so intIndex counts only rows still to be picked. Example:
                            ' flags 3, 0, 1 with intIndex 1 load the third row.
                            If RTrim(wk_PickFlag) = "1" Or RTrim(wk_PickFlag) = "0" Then
                                '同一棚内の品番一覧から該当の物を取り出す
                                If intCount = gstrctCALNOREX.intIndex Then
                                    gstrctPPDisp.strItemCode = RTrim(wk_itmC)
                                    gstrctPPDisp.strCrtnNo = Mid(RTrim(wk_itmC), 21, 5)
                                    strZaikoNo = wk_StockLctn
                                    strStockLctn = strZaikoNo.PadRight(5, " ")
                                    gstrctPPDispPart.strLocation = RTrim(wk_StockLctn)       '登録ロケーション
                                    gstrctPPDispPart.strLocation1 = RTrim(Mid(wk_StockLctn, 1, 2))  '登録ロケーション１
                                    gstrctPPDispPart.strLocation2 = RTrim(Mid(wk_StockLctn, 3)) '登録ロケーション２
                                    gstrctPPDispPart.strID = RTrim(wk_ItemID)            'ITEMID
                                    gstrctPPDispPart.strItemCode = RTrim(wk_itmC)        'アイテムコード
                                    gstrctPPDispPart.strItemInID = RTrim(wk_ItemInID)    'アイテムインＩＤ
                                    gstrctPPDispPart.strItemInCode = RTrim(wk_ItemInC)  'アイテムインコード
                                    strStockLctn = strStockLctn + gstrctPPDispPart.strItemInCode
                                    strItemInCodeDisp = RTrim(wk_ItemInCodeDisp)         'アイテムインコード表示
                                    gstrctPPDispPart.strPartNoDisp = Mid(strItemInCodeDisp, 1, 12)   '形態コード１２桁（前端１２桁）
                                    gstrctPPDispPart.strCL = RTrim(Mid(wk_ItemInC, 11, 2))      'ＣーＬ
                                    gstrctPPDispPart.strZ = RTrim(Mid(wk_ItemInC, 13, 1))       'Ｚ
                                    gstrctPPDispPart.strSerial = RTrim(wk_PlanSerial)      'シリアルＮＯ
                                    gstrctPPDispPart.strPackQty = RTrim(wk_BunkatuJ)    '包装数量
                                    blFound = True
                                End If
                                intCount = intCount + 1
                            End If
                        Else
                            Exit Do
                        End If
                        rc = rc + 1
                    Loop While tmpStr.Count <> rc

                    '隣接棚を探す時の処理
                    If Not blFound Then
                        ' Uses the same carton range and string ordering as fSearchPackCP. The
                        ' Exit Do in the Else branch leaves the outer loop, since the inner loop
                        ' has already ended.
                        If pintDirection = G_CONST_DIR_GOFORWARD And gstrctPPDisp.strCrtnNo < Mid(gstrctCALNOREX.strItemGr, 26, 5) Then
                            gstrctPPDisp.strCrtnNo = CStr(CInt(gstrctPPDisp.strCrtnNo) + 1).PadLeft(5, "0")
                            gstrctCALNOREX.intIndex = 0
                        ElseIf pintDirection = G_CONST_DIR_GOBACKWARD And gstrctPPDisp.strCrtnNo > Mid(gstrctCALNOREX.strItemGr, 21, 5) Then
                            gstrctPPDisp.strCrtnNo = CStr(CInt(gstrctPPDisp.strCrtnNo) - 1).PadLeft(5, "0")
                            gstrctCALNOREX.intIndex = 0
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Loop
            End If
            ' A hit in the first search returns here and skips the group search.
            If blFound Then
                If gstrctPPDisp.strCrtnNo <> strCrtnNo Then
                    gstrctPPDispPart.bNextCarton = True
                End If
                fSrchPackCP4Ohmono = 0
                Exit Function
            End If

            '----------
            '棚移動を判定や処理しても該当箇所が見つからなかった場合は
            '商品群単位で再検索する。
            '----------
            '検索条件
            strSearch(0) = gstrctCALNOREX.strItemGr
            ' As in fSearchPackCP, pintDirection 2 limits the group query to the carton left by
            ' the stepping; any other value accepts every row of the group.
            If pintDirection = 2 Then
                strSearch(1) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
            Else
                strSearch(1) = Space(30)
            End If
            strSearch(2) = Space(5)
            strSearch(3) = Space(5)
            strSearch(4) = Space(5)
            strSearch(5) = Space(30)
            strSearch(6) = Space(6)

            '検索条件式を作成
            strWhere = ""
            strWhere = strField(0) & " = '" & strSearch(0) & "'"
            strWhere = strWhere & " and " & strField(1) & " = '" & strSearch(1) & "'"
            strWhere = strWhere & " and " & strField(2) & " = '" & strSearch(2) & "'"
            strWhere = strWhere & " and " & strField(3) & " = '" & strSearch(3) & "'"
            strWhere = strWhere & " and " & strField(4) & " = '" & strSearch(4) & "'"
            strWhere = strWhere & " and " & strField(5) & " = '" & strSearch(5) & "'"
            strWhere = strWhere & " and " & strField(6) & " = '" & strSearch(6) & "'"

            'DBから読み込んだtmpStr配列の中身を順番にチェックしていく
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWhere)
            ' All working values are cleared, so nothing from the first search carries into the
            ' group search.
            dt1 = New Dictionary(Of String, String)
            wk_itmGr = ""
            wk_itmC = ""
            wk_PickFlag = ""
            wk_StockLctn = ""
            wk_ItemID = ""
            wk_itmC = ""
            wk_ItemInID = ""
            wk_ItemInC = ""
            wk_ItemInCodeDisp = ""
            wk_PlanSerial = ""
            wk_BunkatuJ = ""
            rc = 0
            If tmpStr.Count > 0 Then
                Do While Not blFound
                    Do
                        dt1 = tmpStr(rc)
                        Dim wk2 As String = Nothing
                        If dt1.TryGetValue("ItemGr", wk2) = True Then wk_itmGr = RTrim(wk2)
                        If dt1.TryGetValue("ItemCode", wk2) = True Then wk_itmC = RTrim(wk2)
                        If dt1.TryGetValue("PickFlag", wk2) = True Then wk_PickFlag = RTrim(wk2)
                        If dt1.TryGetValue("StockLctn", wk2) = True Then wk_StockLctn = RTrim(wk2)
                        If dt1.TryGetValue("ItemID", wk2) = True Then wk_ItemID = RTrim(wk2)
                        If dt1.TryGetValue("ItemCode", wk2) = True Then wk_itmC = RTrim(wk2)
                        If dt1.TryGetValue("ItemInID", wk2) = True Then wk_ItemInID = RTrim(wk2)
                        If dt1.TryGetValue("ItemInCode", wk2) = True Then wk_ItemInC = RTrim(wk2)
                        If dt1.TryGetValue("ItemInCodeDisp", wk2) = True Then wk_ItemInCodeDisp = RTrim(wk2)
                        If dt1.TryGetValue("PlanSerial", wk2) = True Then wk_PlanSerial = RTrim(wk2)
                        If dt1.TryGetValue("BunkatuJ", wk2) = True Then wk_BunkatuJ = RTrim(wk2)

                        ' Unlike the first search, this inner loop does not stop when a row is
                        ' loaded. Each row in the leading run whose PickFlag is 0 or 1 overwrites
                        ' the globals, so the last such row is the one that remains.
                        If (Not pintDirection = 2 And strSearch(0) = RTrim(wk_itmGr)) Or _
                            strSearch(0) = RTrim(wk_itmGr) And strSearch(1) = RTrim(wk_itmC) Then

                            '未移動・一部移動の品番から取り出す
                            If wk_PickFlag = "1" Or wk_PickFlag = "0" Then
                                gstrctPPDisp.strItemCode = RTrim(wk_itmC)
                                gstrctPPDisp.strCrtnNo = Mid(RTrim(wk_itmC), 21, 5)
                                strZaikoNo = wk_StockLctn
                                strStockLctn = strZaikoNo.PadRight(5, " ")
                                gstrctPPDispPart.strLocation = RTrim(wk_StockLctn)       '登録ロケーション
                                gstrctPPDispPart.strLocation1 = RTrim(Mid(wk_StockLctn, 1, 2))  '登録ロケーション１
                                gstrctPPDispPart.strLocation2 = RTrim(Mid(wk_StockLctn, 3)) '登録ロケーション２
                                gstrctPPDispPart.strID = RTrim(wk_ItemID)            'ITEMID
                                gstrctPPDispPart.strItemCode = RTrim(wk_itmC)        'アイテムコード
                                gstrctPPDispPart.strItemInID = RTrim(wk_ItemInID)    'アイテムインＩＤ
                                gstrctPPDispPart.strItemInCode = RTrim(wk_ItemInC)  'アイテムインコード
                                strStockLctn = strStockLctn + gstrctPPDispPart.strItemInCode 'ロケーション＋内数量コード
                                strItemInCodeDisp = RTrim(wk_ItemInCodeDisp)         'アイテムインコード表示
                                gstrctPPDispPart.strPartNoDisp = Mid(strItemInCodeDisp, 1, 12)   '形態コード１２桁（前端１２桁）
                                gstrctPPDispPart.strCL = RTrim(Mid(wk_ItemInC, 11, 2))      'ＣーＬ
                                gstrctPPDispPart.strZ = RTrim(Mid(wk_ItemInC, 13, 1))       'Ｚ
                                gstrctPPDispPart.strSerial = RTrim(wk_PlanSerial)      'シリアルＮＯ
                                gstrctPPDispPart.strPackQty = RTrim(wk_BunkatuJ)    '包装数量
                                blFound = True
                            End If
                        Else
                            Exit Do
                        End If
                        rc = rc + 1
                    Loop While tmpStr.Count <> rc
                    ' A pass that loads nothing ends the search; otherwise blFound ends the outer
                    ' loop, so the loop runs at most once.
                    If Not blFound Then Exit Do
                Loop

                If blFound Then
                    If gstrctPPDisp.strCrtnNo <> strCrtnNo Then
                        gstrctPPDispPart.bNextCarton = True
                    End If
                    fSrchPackCP4Ohmono = 0
                Else
                    ' -2 means no row of the group, or of the carton when pintDirection is 2, is
                    ' open for picking.
                    fSrchPackCP4Ohmono = -2
                End If
            Else
                'データがない場合
                ' The carton has no PACKCP row left (its last part was zero-picked into PACKCJ):
                ' nothing is left to pick, as when every row is picked.
                fSrchPackCP4Ohmono = -2
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fSrchPackCP4ohMono", ex.ToString)

        End Try
    End Function

    ''' <summary>
    ''' Formats the first tmpStrCP row into one fixed-width text record in pstrData. Each field is
    ''' right-trimmed and padded to its width, and 102 blanks end the record. With tmpStrCP empty,
    ''' pstrData is left unchanged and 0 is still returned; -1 follows only an exception.
    ''' </summary>
    Public Function fGetGHData(ByVal pstrKey As String, ByRef pstrData As String) As Integer
        'pstrData 関数差込用変数

        Dim intRtn As Integer
        Dim strField(2) As String
        Dim strSearch(2) As String

        intRtn = -1

        Dim pstrHandyNo As String
        Dim pstrPicsType As String
        Dim pstrCstmid As String
        Dim pstrCstmCode As String
        Dim pstrTrSectionId As String
        Dim pstrTrSection As String
        Dim pstrPickFlag As String
        Dim pstrWKSumDate As String
        Dim pstrProduct_Date As String
        Dim pstrShift As String
        Dim pstrLine As String
        Dim pstrPackNo As String
        Dim pstrItemID As String
        Dim pstrItemGr As String
        Dim pstrItemCode As String
        Dim pstrItemMCode As String
        Dim pstrItemCodeDisp As String
        Dim pstrItemInID As String
        Dim pstrItemInCode As String
        Dim pstrItemInCodeDisp As String
        Dim pstrPackQtyP As String
        Dim pstrPackQtyJ As String
        Dim pstrCaseQty As String
        Dim pstrCenterCode As String
        Dim pstrBhk As String
        Dim pstrSortLctn1 As String
        Dim pstrSortLctn2 As String
        Dim pstrSortLctn3 As String
        Dim pstrDisplayLctn As String
        Dim pstrPairLctn As String
        Dim pstrStockLctn As String
        Dim pstrPlanSerial As String
        Dim pstrSerialNo As String
        Dim pstrTempSerial As String
        Dim pstrScanDate As String
        Dim pstrScanTime As String
        Dim pstrUserNo As String
        Dim pstrStartDate As String
        Dim pstrStartTime As String
        Dim pstrEndDate As String
        Dim pstrEndTime As String
        Dim pstrPartID As String
        Dim pstrHosoYou As String
        Dim pstrHosoTan As String
        Dim pstrHosoZai As String
        Dim pstrInz As String
        Dim strSetDaisu As String
        Dim pstrPalLctn As String
        Dim pstrOffDate As String
        Dim pstrOffTime As String
        Dim p6030 As String
        Dim pstrPartName As String
        Dim pBunkatuJ As String

        Try
            Dim dt1 As New Dictionary(Of String, String)

            pstrHandyNo = ""
            pstrPicsType = ""
            pstrCstmid = ""
            pstrCstmCode = ""
            pstrTrSectionId = ""
            pstrTrSection = ""
            pstrPickFlag = ""
            pstrWKSumDate = ""
            pstrProduct_Date = ""
            pstrShift = ""
            pstrLine = ""
            pstrPackNo = ""
            pstrItemID = ""
            pstrItemGr = ""
            pstrItemCode = ""
            pstrItemMCode = ""
            pstrItemCodeDisp = ""
            pstrItemInID = ""
            pstrItemInCode = ""
            pstrItemInCodeDisp = ""
            pstrPackQtyP = ""
            pstrPackQtyJ = ""
            pstrCaseQty = ""
            pstrCenterCode = ""
            pstrBhk = ""
            pstrSortLctn1 = ""
            pstrSortLctn2 = ""
            pstrSortLctn3 = ""
            pstrDisplayLctn = ""
            pstrPairLctn = ""
            pstrStockLctn = ""
            pstrPlanSerial = ""
            pstrSerialNo = ""
            pstrTempSerial = ""
            pstrScanDate = ""
            pstrScanTime = ""
            pstrUserNo = ""
            pstrStartDate = ""
            pstrStartTime = ""
            pstrEndDate = ""
            pstrEndTime = ""
            pstrPartID = ""
            pstrHosoYou = ""
            pstrHosoTan = ""
            pstrHosoZai = ""
            pstrInz = ""
            strSetDaisu = ""
            pstrPalLctn = ""
            pstrOffDate = ""
            pstrOffTime = ""
            p6030 = ""
            pstrPartName = ""
            pBunkatuJ = ""

            If tmpStrCP.Count > 0 Then
                dt1 = tmpStrCP(0)
                Dim wk2 As String = Nothing
                If dt1.TryGetValue("HandyNo", wk2) = True Then pstrHandyNo = RTrim(wk2)
                If dt1.TryGetValue("PicsType", wk2) = True Then pstrPicsType = RTrim(wk2)
                If dt1.TryGetValue("Cstmid", wk2) = True Then pstrCstmid = RTrim(wk2)
                If dt1.TryGetValue("CstmCode", wk2) = True Then pstrCstmCode = RTrim(wk2)
                If dt1.TryGetValue("TrSectionId", wk2) = True Then pstrTrSectionId = RTrim(wk2)
                If dt1.TryGetValue("TrSection", wk2) = True Then pstrTrSection = RTrim(wk2)
                If dt1.TryGetValue("PickFlag", wk2) = True Then pstrPickFlag = RTrim(wk2)
                If dt1.TryGetValue("WKSumDate", wk2) = True Then pstrWKSumDate = RTrim(wk2)
                If dt1.TryGetValue("ProductDate", wk2) = True Then pstrProduct_Date = RTrim(wk2)
                If dt1.TryGetValue("Shift", wk2) = True Then pstrShift = RTrim(wk2)
                If dt1.TryGetValue("Line", wk2) = True Then pstrLine = RTrim(wk2)
                If dt1.TryGetValue("PackNo", wk2) = True Then pstrPackNo = RTrim(wk2)
                If dt1.TryGetValue("ItemID", wk2) = True Then pstrItemID = RTrim(wk2)
                If dt1.TryGetValue("ItemGr", wk2) = True Then pstrItemGr = RTrim(wk2)
                If dt1.TryGetValue("ItemCode", wk2) = True Then pstrItemCode = RTrim(wk2)
                If dt1.TryGetValue("ItemMCode", wk2) = True Then pstrItemMCode = RTrim(wk2)
                If dt1.TryGetValue("ItemCodeDisp", wk2) = True Then pstrItemCodeDisp = RTrim(wk2)
                If dt1.TryGetValue("ItemInID", wk2) = True Then pstrItemInID = RTrim(wk2)
                If dt1.TryGetValue("ItemInCode", wk2) = True Then pstrItemInCode = RTrim(wk2)
                If dt1.TryGetValue("ItemInCodeDisp", wk2) = True Then pstrItemInCodeDisp = RTrim(wk2)
                If dt1.TryGetValue("PackQtyP", wk2) = True Then pstrPackQtyP = RTrim(wk2)
                If dt1.TryGetValue("PackQtyJ", wk2) = True Then pstrPackQtyJ = RTrim(wk2)
                If dt1.TryGetValue("CaseQty", wk2) = True Then pstrCaseQty = RTrim(wk2)
                If dt1.TryGetValue("CenterCode", wk2) = True Then pstrCenterCode = RTrim(wk2)
                If dt1.TryGetValue("Bhk", wk2) = True Then pstrBhk = RTrim(wk2)
                If dt1.TryGetValue("SortLctn1", wk2) = True Then pstrSortLctn1 = RTrim(wk2)
                If dt1.TryGetValue("SortLctn2", wk2) = True Then pstrSortLctn2 = RTrim(wk2)
                If dt1.TryGetValue("SortLctn3", wk2) = True Then pstrSortLctn3 = RTrim(wk2)
                If dt1.TryGetValue("DisplayLctn", wk2) = True Then pstrDisplayLctn = RTrim(wk2)
                If dt1.TryGetValue("PairLctn", wk2) = True Then pstrPairLctn = RTrim(wk2)
                If dt1.TryGetValue("StockLctn", wk2) = True Then pstrStockLctn = RTrim(wk2)
                If dt1.TryGetValue("PlanSerial", wk2) = True Then pstrPlanSerial = RTrim(wk2)
                If dt1.TryGetValue("SerialNo", wk2) = True Then pstrSerialNo = RTrim(wk2)
                If dt1.TryGetValue("TempSerial", wk2) = True Then pstrTempSerial = RTrim(wk2)
                If dt1.TryGetValue("ScanDate", wk2) = True Then pstrScanDate = RTrim(wk2)
                If dt1.TryGetValue("ScanTime", wk2) = True Then pstrScanTime = RTrim(wk2)
                If dt1.TryGetValue("UserNo", wk2) = True Then pstrUserNo = RTrim(wk2)
                If dt1.TryGetValue("StartDate", wk2) = True Then pstrStartDate = RTrim(wk2)
                If dt1.TryGetValue("StartTime", wk2) = True Then pstrStartTime = RTrim(wk2)
                If dt1.TryGetValue("EndDate", wk2) = True Then pstrEndDate = RTrim(wk2)
                If dt1.TryGetValue("EndTime", wk2) = True Then pstrEndTime = RTrim(wk2)
                If dt1.TryGetValue("PartID", wk2) = True Then pstrPartID = RTrim(wk2)
                If dt1.TryGetValue("HosoYou", wk2) = True Then pstrHosoYou = RTrim(wk2)
                If dt1.TryGetValue("HosoTan", wk2) = True Then pstrHosoTan = RTrim(wk2)
                If dt1.TryGetValue("HosoZai", wk2) = True Then pstrHosoZai = RTrim(wk2)
                If dt1.TryGetValue("Inz", wk2) = True Then pstrInz = RTrim(wk2)
                If dt1.TryGetValue("SetDaisu", wk2) = True Then strSetDaisu = RTrim(wk2)
                If dt1.TryGetValue("PalLctn", wk2) = True Then pstrPalLctn = RTrim(wk2)
                If dt1.TryGetValue("OffDate", wk2) = True Then pstrOffDate = RTrim(wk2)
                If dt1.TryGetValue("OffTime", wk2) = True Then pstrOffTime = RTrim(wk2)
                If dt1.TryGetValue("S6030", wk2) = True Then p6030 = RTrim(wk2)
                If dt1.TryGetValue("PartName", wk2) = True Then pstrPartName = RTrim(wk2)
                If dt1.TryGetValue("BunkatuJ", wk2) = True Then pBunkatuJ = RTrim(wk2)

                ' PadRight only pads and never cuts, so a value longer than its width pushes every
                ' later field along. Example: a 12-character Cstmid against width 1 adds 11
                ' characters and shifts all later positions.
                pstrData = pstrHandyNo.PadRight(8, " ") & pstrPicsType.PadRight(2, " ") & pstrCstmid.PadRight(1, " ") & _
                            pstrCstmCode.PadRight(8, " ") & pstrTrSectionId.PadRight(1, " ") & _
                            pstrTrSection.PadRight(8, " ") & pstrPickFlag.PadRight(1, " ")
                pstrData = pstrData & pstrWKSumDate.PadRight(8, " ") & pstrProduct_Date.PadRight(8, " ") & pstrShift.PadRight(1, " ") & _
                            pstrLine.PadRight(2, " ") & pstrPackNo.PadRight(6, " ") & pstrItemID.PadRight(1, " ") & _
                            pstrItemGr.PadRight(30, " ") & pstrItemCode.PadRight(30, " ")
                pstrData = pstrData & pstrItemMCode.PadRight(10, " ") & pstrItemCodeDisp.PadRight(30, " ") & pstrItemInID.PadRight(1, " ") & _
                            pstrItemInCode.PadRight(30, " ") & pstrItemInCodeDisp.PadRight(30, " ")
                pstrData = pstrData & pstrPackQtyP.PadRight(5, " ") & pstrPackQtyJ.PadRight(5, " ") & pstrCaseQty.PadRight(5, " ") & _
                            pstrCenterCode.PadRight(5, " ") & pstrBhk.PadRight(3, " ") & _
                            pstrSortLctn1.PadRight(5, " ") & pstrSortLctn2.PadRight(5, " ") & pstrSortLctn3.PadRight(5, " ")
                pstrData = pstrData & pstrDisplayLctn.PadRight(5, " ") & pstrPairLctn.PadRight(5, " ") & pstrStockLctn.PadRight(5, " ") & pstrPlanSerial.PadRight(6, " ") & _
                            pstrSerialNo.PadRight(6, " ") & pstrTempSerial.PadRight(6, " ")
                pstrData = pstrData & pstrScanDate.PadRight(8, " ") & pstrScanTime.PadRight(6, " ") & pstrUserNo.PadRight(6, " ") & _
                            pstrStartDate.PadRight(8, " ") & pstrStartTime.PadRight(6, " ") & pstrEndDate.PadRight(8, " ") & pstrEndTime.PadRight(6, " ")
                pstrData = pstrData & pstrPartID.PadRight(2, " ") & pstrHosoYou.PadRight(2, " ") & pstrHosoTan.PadRight(5, " ") & _
                            pstrHosoZai.PadRight(3, " ") & pstrInz.PadRight(5, " ") & strSetDaisu.PadRight(3, " ")
                ' With no value over its width, the groups add 29, 86, 101, 38, 33, 48, 20 and 157
                ' characters, this last group being 7+4+4+5+30+5+102, for a record of 512
                ' characters.
                pstrData = pstrData & pstrPalLctn.PadRight(7, " ") & pstrOffDate.PadRight(4, " ") & pstrOffTime.PadRight(4, " ") & p6030.PadRight(5, " ") & pstrPartName.PadRight(30, " ") & pBunkatuJ.PadRight(5, " ") & Space(102)
            End If

            intRtn = 0
        Catch ex As Exception
            sErrLog(gAppName, "fGetGHData", ex.ToString)
        End Try

        fGetGHData = intRtn
    End Function

    ''' <summary>
    ''' Checks the rows of the current carton, keyed by the group prefix plus
    ''' gstrctPPDisp.strCrtnNo, for an inner item marked D. Returns 1 when a row's ItemInID is D or,
    ''' with pintCheck 1, when fSearchPartM gives strHinsyu D for the row's ItemInCode. Returns 0
    ''' when the leading run of carton rows has none, or when the query returns no rows. Returns -1
    ''' on an exception, or when fSearchPartM returns anything but 1.
    ''' </summary>
    Public Function fCheckDelivery(Optional ByVal pintCheck As Integer = 0) As Integer
        'データの存在チェック
        Dim strField(6) As String   'フィールド名配列
        Dim strSearch(6) As String  '検索値配列
        Dim strWhere As String      'Where文字列
        Dim intRecCount As Integer
        intRecCount = -1
        fCheckDelivery = -1

        strField(0) = "ItemGr"            '商品群コード（７０桁）
        strField(1) = "ItemCode"          '商品コード（３０桁）
        strField(2) = "SortLctn1"         '仕分ロケーション１
        strField(3) = "SortLctn2"         '仕分ロケーション２
        strField(4) = "SortLctn3"         '仕分ロケーション３
        strField(5) = "ItemInCode"        '内数量コード（３０桁）
        strField(6) = "TempSerial"        '仮シリアルＮＯ
        strSearch(0) = gstrctCALNOREX.strItemGr
        ' The same carton key as fSearchPackCP uses: the first 20 characters of ItemGr plus the
        ' 5-character carton number.
        strSearch(1) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
        strSearch(2) = Space(5)
        strSearch(3) = Space(5)
        strSearch(4) = Space(5)
        strSearch(5) = Space(30)
        strSearch(6) = Space(6)


        Try

            strWhere = ""
            strWhere = strField(0) & " = '" & strSearch(0) & "'"
            strWhere = strWhere & " and " & strField(1) & " = '" & strSearch(1) & "'"
            strWhere = strWhere & " and " & strField(2) & " = '" & strSearch(2) & "'"
            strWhere = strWhere & " and " & strField(3) & " = '" & strSearch(3) & "'"
            strWhere = strWhere & " and " & strField(4) & " = '" & strSearch(4) & "'"
            strWhere = strWhere & " and " & strField(5) & " = '" & strSearch(5) & "'"
            strWhere = strWhere & " and " & strField(6) & " = '" & strSearch(6) & "'"
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWhere)

            Dim dt As New Dictionary(Of String, String)
            Dim valueItemGr As String = ""       '商品群コード（７０桁）
            Dim valueItemCode As String = ""     '商品コード（３０桁）
            Dim valueItemInID As String = ""    'アイテムインＩＤ
            Dim valueItemInCode As String = ""   '内数量コード（３０桁）
            Dim intCount As Integer
            Dim strHinsyu As String

            intCount = 0
            If tmpStr.Count > 0 Then
                Do
                    dt = tmpStr(intCount)
                    Dim strWk As String = Nothing
                    If dt.TryGetValue("ItemGr", strWk) = True Then valueItemGr = RTrim(strWk)
                    If dt.TryGetValue("ItemCode", strWk) = True Then valueItemCode = RTrim(strWk)
                    If dt.TryGetValue("ItemInID", strWk) = True Then valueItemInID = RTrim(strWk)
                    If dt.TryGetValue("ItemInCode", strWk) = True Then valueItemInCode = RTrim(strWk)
                    ' AndAlso stops at the first mismatch; the first row outside the carton ends
                    ' the check with 0.
                    If RTrim(valueItemGr) = strSearch(0) AndAlso RTrim(valueItemCode) = strSearch(1) Then
                        '路線ダイレクトは処理なし
                        If RTrim(valueItemInID) = "D" Then
                            fCheckDelivery = 1
                            Exit Try
                        Else
                            If pintCheck = 1 Then
                                ' Looked up by gstrctCALNOREX.strBhk and the trimmed ItemInCode.
                                ' Any result other than 1 leaves the initial -1.
                                If fSearchPartM(gstrctCALNOREX.strBhk, RTrim(valueItemInCode), strHinsyu) <> 1 Then
                                    Exit Try
                                Else
                                    If strHinsyu = "D" Then
                                        fCheckDelivery = 1
                                        Exit Try
                                    End If
                                End If
                            End If
                        End If
                    Else
                        fCheckDelivery = 0
                        Exit Try
                    End If
                    intCount = intCount + 1
                Loop While tmpStr.Count <> intCount
            End If
            ' Reached after every carton row was checked without finding a D, and also when the
            ' query returned no rows.
            fCheckDelivery = 0

        Catch ex As Exception
            fCheckDelivery = -1
            sErrLog(gAppName, "fCheckDelivery", ex.ToString)
        Finally
        End Try
    End Function

    Public Function fUpdateStock2(ByVal pstrKey As String, ByVal pstrKey2 As String) As Integer

    End Function
End Module

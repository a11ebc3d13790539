''' <summary>
''' Moves packing records between stock locations, resets or cancels picks for an item group, and
''' changes stock statuses, all by building quoted SQL WHERE clauses and sending them through
''' dbClient. The same updates keep the quantity and package counts in gstrctPPDisp in step with the
''' tables. fSearchStock calls fResetStock first and then SetPackCp, and only after both succeed
''' does it write the new location into gstrctPPDispPart, because SetPackCp still looks up the row
''' by the old values. The functions share the module-level tmpStr, tmpStr1 and affected_rows, and
''' read the global gstrctPPDispPart, gstrctPPDisp and gstrctCALNOREX. The status functions preset
''' -1 and return 0 for success, -1 for failure and -2 when nothing qualifies; those with a Try
''' block log exceptions through sErrLog.
''' </summary>
Module modPublicE

    ''' <summary>
    ''' Each dbClient.Query call in this module returns a list of rows, each a dictionary keyed by
    ''' column name. Values are right-trimmed after they are read. Each dbClient.Execute call
    ''' returns a count that the callers test against zero.
    ''' </summary>
    Private dbClient As BTClientLib.BtrieveDbClient
    ''' <summary>
    ''' Shared result buffer for every query in this module; each new query replaces it. A loop over
    ''' tmpStr must not run another query into it, so fNotPack puts its inner STOCK query into
    ''' tmpStr1 while the outer PACKCP rows stay here.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Holds the count from the most recent Execute. Callers test only for zero, so any nonzero
    ''' count, including more than one row changed by a single UPDATE, counts as success.
    ''' </summary>
    Private affected_rows As Integer
    ''' <summary>
    ''' Read only by fNotPack, and only its first row, tmpStr1(0), is used.
    ''' </summary>
    Private tmpStr1 As List(Of Dictionary(Of String, String))

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal, e.g. AB'C becomes
    ''' AB''C. Every WHERE in this module quotes values this way, numeric columns included.
    ''' </summary>
    Private Function fSqlLiteral(ByVal pstrValue As String) As String
        'SQL文字列リテラル内の単引用符を二重にする
        Return Replace(pstrValue, "'", "''")
    End Function

    ''' <summary>
    ''' Finds status-3 stock at another location, moves the packing record to it, and then updates
    ''' the display part. If SetPackCp fails, the STOCK status change made by fResetStock stays in
    ''' place.
    ''' </summary>
    Public Function fSearchStock() As Integer
        Const gSubName As String = "fSearchStock"
        '機能：室内在庫を検索
        '返り:0  : Success
        '    :-1 : Failed
        '    :-2 : データが見つからない

        Dim rtn As Integer

        ' Preset to -1 so every early Exit Function below reports failure without assigning the
        ' result again.
        fSearchStock = -1

        '室内在庫検索と未ステータス解除
        Dim strLocation As String = ""
        Dim strSerial As String = ""
        ' fResetStock returns the new stock location and serial through these ByRef strings.
        rtn = fResetStock(strLocation, strSerial)
        ' A -1 from fResetStock covers several cases: no PACKAP row, no matching stock, or a
        ' failed update. It is passed on unchanged, and only -2 is turned into its own result.
        If rtn = -1 Then    'エラー
            Exit Function
        ElseIf rtn = -2 Then    '対象なし
            fSearchStock = -2
            Exit Function
        Else
            'Pkcpを移動
            rtn = SetPackCp(strLocation, strSerial)
            ' On failure gstrctPPDispPart is not touched, so it still shows the old location and
            ' serial, while the STOCK statuses that fResetStock changed stay as they are.
            If rtn = -1 Then Exit Function
        End If

        ' The display part is changed only after both fResetStock and SetPackCp succeed. SetPackCp
        ' still needs the old location and serial held here, so this block must stay after that
        ' call.
        With gstrctPPDispPart
            .strLocation = strLocation
            ' The location is split into a 2-character and a 3-character part, e.g. "AB123" gives
            ' "AB" and "123".
            .strLocation1 = Mid(strLocation, 1, 2)  'ロケーション
            .strLocation2 = Mid(strLocation, 3, 3)  'ロケーション
            .strSerial = strSerial
            ' bLocked is set to True here and nowhere else in this module, so only a fully
            ' successful search sets it.
            .bLocked = True
        End With

        ' 0 is returned only once the display part holds the new location, its two-part split and
        ' the new serial.
        fSearchStock = 0

    End Function

    ''' <summary>
    ''' Three steps in order. First, read the PACKAP row for the current item. Second, set matching
    ''' blank-quantity stock in status 3, 4 or 5 to "E". Third, choose the first status-3 stock row
    ''' at a different location and set it to 5.
    ''' </summary>
    Public Function fResetStock(ByRef pstrLocation As String, _
                                ByRef pstrSerial As String) As Integer
        Const gSubName As String = "fResetStock"
        '返り値 : 0      --> Success
        '        -1      --> Failed
        '        -2      --> データが見つからない
        Dim strFieldName(2), strFieldValue(2) As String
        'COM-EGの商品を破棄する
        Dim strFieldStock0(9), strFieldStock0Value(9) As String
        '通常の商品で有り得ないステータスのものを未にする
        Dim strFieldStock2(12), strFieldStock2Value(12) As String

        ' Preset to -1 so each Exit Function before the final branch reports failure. Only the end
        ' of the function sets 0 or -2.
        fResetStock = -1

        Try

            ' The PACKAP key is taken from the current display part: item code, inner code and
            ' plan serial. After the query, the same three values are compared with the returned
            ' row to confirm the match.
            strFieldName(0) = "ItemCode"
            strFieldValue(0) = gstrctPPDispPart.strItemCode
            strFieldName(1) = "ItemInCode"
            strFieldValue(1) = gstrctPPDispPart.strItemInCode
            strFieldName(2) = "PlanSerial"
            strFieldValue(2) = gstrctPPDispPart.strSerial

            Dim strWHERE, strQuery As String

            strWHERE = ""
            ' The display values are quoted as they are, while the later check trims only the row
            ' side. Display values therefore need to be stored without trailing spaces, or the
            ' confirming comparison fails and -1 is returned.
            strWHERE = strFieldName(0) & " = '" & fSqlLiteral(strFieldValue(0)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(1) & " = '" & fSqlLiteral(strFieldValue(1)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(2) & " = '" & fSqlLiteral(strFieldValue(2)) & "'"


            Dim tmpRow As Dictionary(Of String, String)
            tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " & strWHERE)
            tmpRow = New Dictionary(Of String, String)

            '変数に格納
            Dim strItemCode As String = ""
            Dim strItemInCode As String = ""
            Dim strPlanSerial As String = ""
            Dim strPicsType As String = ""
            Dim strCustmid As String = ""
            Dim strCstmCode As String = ""
            Dim strCenterCode As String = ""
            Dim strBhk As String = ""
            Dim strLctn As String = ""
            Dim strItemInID As String = ""
            Dim strBunkatuJ As String = ""
            Dim strItemMCode As String = ""

            Dim lstrLocation As String
            Dim lstrBunkatuJ As String

            Dim strNewLocation, strNewSerial, strNewStockDate, strNewStockTime As String

            ' No PACKAP row returns -1; only the final "nothing at another location" case returns
            ' -2.
            If tmpStr.Count > 0 Then

                tmpRow = tmpStr(0)
                Dim tmp As String = Nothing

                ' If a column is missing from the row, the variable keeps its empty default
                ' instead of raising an error. An absent key column then shows up as an empty
                ' string that fails the equality check below.
                If tmpRow.TryGetValue("ItemCode", tmp) = True Then
                    strItemCode = RTrim(tmp)
                End If

                If tmpRow.TryGetValue("ItemInCode", tmp) = True Then
                    strItemInCode = RTrim(tmp)
                End If

                If tmpRow.TryGetValue("PlanSerial", tmp) = True Then
                    strPlanSerial = RTrim(tmp)
                End If

                If tmpRow.TryGetValue("PicsType", tmp) = True Then
                    strPicsType = RTrim(tmp)
                End If

                If tmpRow.TryGetValue("Cstmid", tmp) = True Then
                    strCustmid = RTrim(tmp)
                End If

                If tmpRow.TryGetValue("CstmCode", tmp) = True Then
                    strCstmCode = RTrim(tmp)
                End If

                If tmpRow.TryGetValue("CenterCode", tmp) = True Then
                    strCenterCode = RTrim(tmp)
                End If

                If tmpRow.TryGetValue("Bhk", tmp) = True Then
                    strBhk = RTrim(tmp)
                End If

                ' StockLctn is the packing record's current location. It becomes the Location in
                ' the first STOCK search and also lstrLocation, the place the second search must
                ' skip.
                If tmpRow.TryGetValue("StockLctn", tmp) = True Then
                    strLctn = RTrim(tmp)
                End If

                If tmpRow.TryGetValue("ItemInID", tmp) = True Then
                    strItemInID = RTrim(tmp)
                End If

                If tmpRow.TryGetValue("ItemInCode", tmp) = True Then
                    strItemInCode = RTrim(tmp)
                End If

                If tmpRow.TryGetValue("StockLctn", tmp) = True Then
                    strLctn = RTrim(tmp)
                End If

                If tmpRow.TryGetValue("BunkatuJ", tmp) = True Then
                    strBunkatuJ = RTrim(tmp)
                End If

                If tmpRow.TryGetValue("ItemMCode", tmp) = True Then
                    strItemMCode = RTrim(tmp)
                End If

                ' Only the first PACKAP row is checked. Unless its trimmed keys equal the
                ' display-part values exactly, the function returns -1, not -2.
                If strFieldValue(0) = RTrim(strItemCode) _
                And strFieldValue(1) = RTrim(strItemInCode) _
                And strFieldValue(2) = RTrim(strPlanSerial) Then

                    ' In the first STOCK key, PACKAP's StockLctn goes to Location, ItemInID to
                    ' Itemid and ItemInCode to ItemCode. The column names are put into
                    ' strFieldStock0 only after this confirming block.
                    strFieldStock0Value(0) = RTrim(strPicsType)
                    strFieldStock0Value(1) = RTrim(strCustmid)
                    strFieldStock0Value(2) = RTrim(strCstmCode)
                    strFieldStock0Value(3) = RTrim(strCenterCode)
                    strFieldStock0Value(4) = RTrim(strBhk)

                    strFieldStock0Value(5) = RTrim(strLctn)
                    strFieldStock0Value(6) = RTrim(strItemInID)
                    strFieldStock0Value(7) = RTrim(strItemInCode)

                    '空欄数値をリセット
                    strFieldStock0Value(8) = Space(5)
                    ' Qty and SerialNo start as 5 and 6 spaces, the blank padded width of each
                    ' column. The first search therefore asks for stock rows whose quantity and
                    ' serial are blank.
                    strFieldStock0Value(9) = Space(6)

                    ' Kept apart from the search arrays so it survives the loops. The second
                    ' search compares each candidate's Location with it.
                    lstrLocation = RTrim(strLctn)
                    lstrBunkatuJ = RTrim(strBunkatuJ)

                    strFieldStock2Value(0) = RTrim(strPicsType)
                    strFieldStock2Value(1) = RTrim(strCustmid)
                    strFieldStock2Value(2) = RTrim(strCstmCode)
                    strFieldStock2Value(3) = RTrim(strCenterCode)
                    strFieldStock2Value(4) = RTrim(strBhk)

                    strFieldStock2Value(5) = RTrim(strItemInID)
                    strFieldStock2Value(6) = RTrim(strItemInCode)
                    ' The second search takes only status-3 rows. BunkatuJ is matched against the
                    ' Qty column and ItemMCode against CartonType.
                    strFieldStock2Value(7) = "3"

                    strFieldStock2Value(8) = RTrim(strBunkatuJ)
                    strFieldStock2Value(9) = RTrim(strItemMCode)
                    ' Date, time and serial start blank for the search and are filled in from the
                    ' row that is chosen.
                    strFieldStock2Value(10) = Space(8)
                    strFieldStock2Value(11) = Space(4)
                    strFieldStock2Value(12) = Space(6)
                Else
                    Exit Function
                End If
            Else
                Exit Function
            End If

            ' Names and values must line up index for index: PicsType to Bhk at 0 to 4, Location
            ' at 5, Itemid at 6, ItemCode at 7, Qty at 8 and SerialNo at 9. If one index is moved,
            ' the WHERE pairs a column with the wrong value.
            strFieldStock0(0) = "PicsType"
            strFieldStock0(1) = "Cstmid"
            strFieldStock0(2) = "CstmCode"
            strFieldStock0(3) = "CenterCode"
            strFieldStock0(4) = "Bhk"

            strFieldStock0(5) = "Location"
            strFieldStock0(6) = "Itemid"
            strFieldStock0(7) = "ItemCode"

            strFieldStock0(8) = "Qty"
            strFieldStock0(9) = "SerialNo"

            strWHERE = ""
            strWHERE = strFieldStock0(0) & " = '" & fSqlLiteral(strFieldStock0Value(0)) & "'"

            strWHERE = strWHERE & " and " & strFieldStock0(1) & " = '" & fSqlLiteral(strFieldStock0Value(1)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock0(2) & " = '" & fSqlLiteral(strFieldStock0Value(2)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock0(3) & " = '" & fSqlLiteral(strFieldStock0Value(3)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock0(4) & " = '" & fSqlLiteral(strFieldStock0Value(4)) & "'"

            strWHERE = strWHERE & " and " & strFieldStock0(5) & " = '" & fSqlLiteral(strFieldStock0Value(5)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock0(6) & " = '" & fSqlLiteral(strFieldStock0Value(6)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock0(7) & " = '" & fSqlLiteral(strFieldStock0Value(7)) & "'"

            strWHERE = strWHERE & " and " & strFieldStock0(8) & " = '" & fSqlLiteral(strFieldStock0Value(8)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock0(9) & " = '" & fSqlLiteral(strFieldStock0Value(9)) & "'"


            ' Lists candidate STOCK rows at the packing location. The loop below sets the status
            ' 3, 4 or 5 rows to E one at a time, each with its own UPDATE.
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strWHERE)
            tmpRow = New Dictionary(Of String, String)

            strPicsType = ""
            strCustmid = ""
            strCstmCode = ""
            strCenterCode = ""
            strBhk = ""
            strLctn = ""
            strItemInID = ""
            strItemCode = ""

            Dim strQty As String = ""
            Dim strStockQty As String = ""
            Dim strSerialNo As String = ""
            Dim strZaikoStatus As String = ""

            ' i walks tmpStr from 0. The loop test Count <> i ends it after the last row, so a
            ' one-row result runs the body exactly once.
            Dim i As Integer = 0
            Dim blnCalled As Boolean = False

            ' The Do body reads tmpStr(i) before the loop test, so this Count check is what keeps
            ' an empty result from throwing. An empty result here returns -1.
            If tmpStr.Count > 0 Then

                Do
                    tmpRow = tmpStr(i)
                    Dim tmp1 As String = Nothing

                    If tmpRow.TryGetValue("PicsType", tmp1) = True Then
                        strPicsType = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("Cstmid", tmp1) = True Then
                        strCustmid = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("CstmCode", tmp1) = True Then
                        strCstmCode = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("CenterCode", tmp1) = True Then
                        strCenterCode = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("Bhk", tmp1) = True Then
                        strBhk = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("Location", tmp1) = True Then
                        strLctn = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("Itemid", tmp1) = True Then
                        strItemInID = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("ItemCode", tmp1) = True Then
                        strItemCode = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("Qty", tmp1) = True Then
                        strStockQty = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("SerialNo", tmp1) = True Then
                        strSerialNo = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("ZaikoStatus", tmp1) = True Then
                        strZaikoStatus = RTrim(tmp1)
                    End If


                    ' Scanning stops at the first row whose trimmed key fields differ; later rows
                    ' are not examined.
                    If strFieldStock0Value(0) = RTrim(strPicsType) _
                    And strFieldStock0Value(1) = RTrim(strCustmid) _
                    And strFieldStock0Value(2) = RTrim(strCstmCode) _
                    And strFieldStock0Value(3) = RTrim(strCenterCode) _
                    And strFieldStock0Value(4) = RTrim(strBhk) _
                    And strFieldStock0Value(5) = RTrim(strLctn) _
                    And strFieldStock0Value(6) = RTrim(strItemInID) _
                    And strFieldStock0Value(7) = RTrim(strItemCode) Then

                        '余剰が見つかるまで行う
                        strFieldStock0Value(8) = RTrim(strQty)
                        ' Once a row matches, its own serial replaces the blank search value. The
                        ' UPDATE below then targets that row's serial instead of blank.
                        strFieldStock0Value(9) = RTrim(strSerialNo)

                        ' Only statuses 3, 4 and 5 are set to "E"; matching rows with any other
                        ' status are left unchanged.
                        If RTrim(strZaikoStatus) = "3" Or
                           RTrim(strZaikoStatus) = "4" Or
                           RTrim(strZaikoStatus) = "5" Then


                            ' strWHERE is rebuilt from scratch with the same ten fields. The
                            ' search clause it held is no longer needed, because tmpStr already
                            ' holds the rows.
                            strWHERE = ""
                            strWHERE = strFieldStock0(0) & " = '" & fSqlLiteral(strFieldStock0Value(0)) & "'"

                            strWHERE = strWHERE & " and " & strFieldStock0(1) & " = '" & fSqlLiteral(strFieldStock0Value(1)) & "'"

                            strWHERE = strWHERE & " and " & strFieldStock0(2) & " = '" & fSqlLiteral(strFieldStock0Value(2)) & "'"

                            strWHERE = strWHERE & " and " & strFieldStock0(3) & " = '" & fSqlLiteral(strFieldStock0Value(3)) & "'"
                            strWHERE = strWHERE & " and " & strFieldStock0(4) & " = '" & fSqlLiteral(strFieldStock0Value(4)) & "'"

                            strWHERE = strWHERE & " and " & strFieldStock0(5) & " = '" & fSqlLiteral(strFieldStock0Value(5)) & "'"
                            strWHERE = strWHERE & " and " & strFieldStock0(6) & " = '" & fSqlLiteral(strFieldStock0Value(6)) & "'"
                            strWHERE = strWHERE & " and " & strFieldStock0(7) & " = '" & fSqlLiteral(strFieldStock0Value(7)) & "'"

                            strWHERE = strWHERE & " and " & strFieldStock0(8) & " = '" & fSqlLiteral(strFieldStock0Value(8)) & "'"
                            strWHERE = strWHERE & " and " & strFieldStock0(9) & " = '" & fSqlLiteral(strFieldStock0Value(9)) & "'"
                            strQuery = "UPDATE STOCK SET ZaikoStatus='E' WHERE " & strWHERE
                            ' affected_rows is module-level and is overwritten by every Execute in
                            ' this module.
                            affected_rows = dbClient.Execute(strQuery)

                            ' A zero-row update returns -1 partway through; rows already set to
                            ' "E" in earlier passes stay changed.
                            If affected_rows = 0 Then
                                Exit Function
                            End If
                        End If

                    Else

                        '該当データ無し
                        Exit Do

                    End If

                    ' The index moves on after matched rows, whatever their status. Only a key
                    ' mismatch or the end of the list stops the scan.
                    i = i + 1
                Loop While (tmpStr.Count <> i)

            Else

                '該当データ無し
                Exit Function

            End If



            ' The second search leaves out Location, so it spans every location. It adds
            ' ZaikoStatus, Qty, CartonType, StockDate, StockTime and SerialNo.
            strFieldStock2(0) = "PicsType"
            strFieldStock2(1) = "Cstmid"
            strFieldStock2(2) = "CstmCode"
            strFieldStock2(3) = "CenterCode"
            strFieldStock2(4) = "Bhk"

            strFieldStock2(5) = "Itemid"
            strFieldStock2(6) = "ItemCode"
            strFieldStock2(7) = "ZaikoStatus"

            strFieldStock2(8) = "Qty"
            strFieldStock2(9) = "CartonType"
            strFieldStock2(10) = "StockDate"
            strFieldStock2(11) = "StockTime"
            strFieldStock2(12) = "SerialNo"

            strWHERE = ""
            strWHERE = strFieldStock2(0) & " = '" & fSqlLiteral(strFieldStock2Value(0)) & "'"

            strWHERE = strWHERE & " and " & strFieldStock2(1) & " = '" & fSqlLiteral(strFieldStock2Value(1)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock2(2) & " = '" & fSqlLiteral(strFieldStock2Value(2)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock2(3) & " = '" & fSqlLiteral(strFieldStock2Value(3)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock2(4) & " = '" & fSqlLiteral(strFieldStock2Value(4)) & "'"

            strWHERE = strWHERE & " and " & strFieldStock2(5) & " = '" & fSqlLiteral(strFieldStock2Value(5)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock2(6) & " = '" & fSqlLiteral(strFieldStock2Value(6)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock2(7) & " = '" & fSqlLiteral(strFieldStock2Value(7)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock2(8) & " = '" & fSqlLiteral(strFieldStock2Value(8)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock2(9) & " = '" & fSqlLiteral(strFieldStock2Value(9)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock2(10) & " = '" & fSqlLiteral(strFieldStock2Value(10)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock2(11) & " = '" & fSqlLiteral(strFieldStock2Value(11)) & "'"
            strWHERE = strWHERE & " and " & strFieldStock2(12) & " = '" & fSqlLiteral(strFieldStock2Value(12)) & "'"

            ' tmpStr can be overwritten here because every update from the first loop has already
            ' been executed and none of its rows are needed again.
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strWHERE)
            tmpRow = New Dictionary(Of String, String)

            strPicsType = ""
            strCustmid = ""
            strCstmCode = ""
            strCenterCode = ""
            strBhk = ""
            strLctn = ""
            strItemInID = ""
            strItemCode = ""
            strQty = ""
            strSerialNo = ""
            strZaikoStatus = ""

            Dim strCartonType As String = ""
            Dim strStockDate As String = ""
            Dim strStockTime As String = ""

            ' Both are reset because the first loop left i at the end of the earlier result.
            ' blnCalled decides between 0 and -2 after this loop.
            i = 0
            blnCalled = False

            ' If this query is empty, the loop is skipped with blnCalled still False, so the
            ' function returns -2. An empty first search returned -1 instead.
            If tmpStr.Count > 0 Then

                Do
                    tmpRow = tmpStr(i)
                    Dim tmp1 As String = Nothing

                    If tmpRow.TryGetValue("PicsType", tmp1) = True Then
                        strPicsType = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("Cstmid", tmp1) = True Then
                        strCustmid = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("CstmCode", tmp1) = True Then
                        strCstmCode = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("CenterCode", tmp1) = True Then
                        strCenterCode = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("Bhk", tmp1) = True Then
                        strBhk = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("Location", tmp1) = True Then
                        strLctn = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("Itemid", tmp1) = True Then
                        strItemInID = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("ItemCode", tmp1) = True Then
                        strItemCode = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("Qty", tmp1) = True Then
                        strStockQty = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("SerialNo", tmp1) = True Then
                        strSerialNo = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("ZaikoStatus", tmp1) = True Then
                        strZaikoStatus = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("CartonType", tmp1) = True Then
                        strCartonType = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("StockDate", tmp1) = True Then
                        strStockDate = RTrim(tmp1)
                    End If

                    If tmpRow.TryGetValue("StockTime", tmp1) = True Then
                        strStockTime = RTrim(tmp1)
                    End If

                    ' Date, time and serial are left out of this comparison because they were
                    ' blank in the query. The loop stops at the first row that fails these ten
                    ' fields, which gives -2 unless an earlier row already qualified.
                    If strFieldStock2Value(0) = RTrim(strPicsType) _
                    And strFieldStock2Value(1) = RTrim(strCustmid) _
                    And strFieldStock2Value(2) = RTrim(strCstmCode) _
                    And strFieldStock2Value(3) = RTrim(strCenterCode) _
                    And strFieldStock2Value(4) = RTrim(strBhk) _
                    And strFieldStock2Value(5) = RTrim(strItemInID) _
                    And strFieldStock2Value(6) = RTrim(strItemCode) _
                    And strFieldStock2Value(7) = RTrim(strZaikoStatus) _
                    And strFieldStock2Value(8) = RTrim(strStockQty) _
                    And strFieldStock2Value(9) = RTrim(strCartonType) Then

                        '余剰が見つかるまで行う
                        strFieldStock2Value(10) = RTrim(strStockDate)
                        strFieldStock2Value(11) = RTrim(strStockTime)
                        strFieldStock2Value(12) = RTrim(strSerialNo)

                        '引当ロケーションと室内在庫のロケーションが一致していれば、引き続き探す
                        '一致せず、ステータスが3であれば、抜ける
                        If Not (lstrLocation = RTrim(strLctn)) And RTrim(strZaikoStatus) = "3" Then
                            ' Example: if lstrLocation is "AB123", a status-3 row at "AB123" is
                            ' passed over and scanning goes on. The next status-3 row at "CD456"
                            ' is taken, and its location, serial, date and time are kept for the
                            ' update and for the ByRef results.
                            strNewLocation = RTrim(strLctn)
                            strNewSerial = RTrim(strSerialNo)
                            strNewStockDate = RTrim(strStockDate)
                            strNewStockTime = RTrim(strStockTime)
                            blnCalled = True
                            Exit Do
                        End If
                    Else
                        '該当データ無し
                        Exit Do
                    End If


                    i = i + 1
                Loop While (tmpStr.Count <> i)

            End If


            ' blnCalled is set only when a status-3 row at another location was found; otherwise
            ' the result is -2 and no update is made.
            If blnCalled = True Then

                ' The search used blank date, time and serial. The UPDATE swaps in the chosen
                ' row's own values so that it changes only that stock row to status 5.
                strFieldStock2Value(10) = strNewStockDate
                strFieldStock2Value(11) = strNewStockTime
                strFieldStock2Value(12) = strNewSerial

                strWHERE = ""
                strWHERE = strFieldStock2(0) & " = '" & fSqlLiteral(strFieldStock2Value(0)) & "'"

                strWHERE = strWHERE & " and " & strFieldStock2(1) & " = '" & fSqlLiteral(strFieldStock2Value(1)) & "'"
                strWHERE = strWHERE & " and " & strFieldStock2(2) & " = '" & fSqlLiteral(strFieldStock2Value(2)) & "'"
                strWHERE = strWHERE & " and " & strFieldStock2(3) & " = '" & fSqlLiteral(strFieldStock2Value(3)) & "'"
                strWHERE = strWHERE & " and " & strFieldStock2(4) & " = '" & fSqlLiteral(strFieldStock2Value(4)) & "'"

                strWHERE = strWHERE & " and " & strFieldStock2(5) & " = '" & fSqlLiteral(strFieldStock2Value(5)) & "'"
                strWHERE = strWHERE & " and " & strFieldStock2(6) & " = '" & fSqlLiteral(strFieldStock2Value(6)) & "'"
                strWHERE = strWHERE & " and " & strFieldStock2(7) & " = '" & fSqlLiteral(strFieldStock2Value(7)) & "'"
                strWHERE = strWHERE & " and " & strFieldStock2(8) & " = '" & fSqlLiteral(strFieldStock2Value(8)) & "'"

                strWHERE = strWHERE & " and " & strFieldStock2(9) & " = '" & fSqlLiteral(strFieldStock2Value(9)) & "'"
                strWHERE = strWHERE & " and " & strFieldStock2(10) & " = '" & fSqlLiteral(strFieldStock2Value(10)) & "'"
                strWHERE = strWHERE & " and " & strFieldStock2(11) & " = '" & fSqlLiteral(strFieldStock2Value(11)) & "'"
                strWHERE = strWHERE & " and " & strFieldStock2(12) & " = '" & fSqlLiteral(strFieldStock2Value(12)) & "'"
                strQuery = "UPDATE STOCK SET ZaikoStatus='5' WHERE " & strWHERE
                affected_rows = dbClient.Execute(strQuery)

                ' If no row changes to 5, the ByRef outputs keep whatever the caller passed in and
                ' -1 is returned.
                If affected_rows = 0 Then
                    Exit Function
                End If

                '室内在庫 Return Value
                pstrLocation = strNewLocation
                pstrSerial = strNewSerial
                ' 0 is set only after both ByRef outputs hold the chosen row's trimmed location
                ' and serial, which fSearchStock then copies into the display part.
                fResetStock = 0
            Else
                fResetStock = -2
            End If

        Catch ex As Exception

            ' A logged exception returns the preset -1. Updates that ran before the throw are not
            ' undone.
            sErrLog(gAppName, gSubName, ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Points the current PACKCP row at the new location and serial, then shifts its quantity and
    ''' one package from the old display key to the new one.
    ''' </summary>
    Public Function SetPackCp(ByVal pstrLocation As String, ByVal pstrSerial As String) As Integer
        Const gSubName As String = "SetPackCp"
        '返り値 : 0      --> Success
        '        -1      --> Failed

        Dim strQuery As String
        Dim strFieldName(2), strFieldValue(2) As String
        Dim strLocation As String

        Try

            ' Set inside the Try, so an exception in the display updates after a successful PACKCP
            ' update still returns -1, although the table row has already moved.
            SetPackCp = -1

            '変更前pkロケーション
            strFieldName(0) = "ItemCode"
            strFieldValue(0) = gstrctPPDispPart.strItemCode
            strFieldName(1) = "ItemInCode"
            strFieldValue(1) = gstrctPPDispPart.strItemInCode
            strFieldName(2) = "PlanSerial"
            strFieldValue(2) = gstrctPPDispPart.strSerial
            ' Taken before any change is made. The old location builds the display key whose
            ' counts are reduced.
            strLocation = gstrctPPDispPart.strLocation

            '過去PKデータを更新
            Dim strWHERE As String
            strWHERE = ""
            strWHERE = strFieldName(0) & " = '" & fSqlLiteral(strFieldValue(0)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(1) & " = '" & fSqlLiteral(strFieldValue(1)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(2) & " = '" & fSqlLiteral(strFieldValue(2)) & "'"
            ' The WHERE uses the old item, inner-code and serial keys taken from gstrctPPDispPart,
            ' and the SET writes the new location and serial. Callers must call this before
            ' overwriting gstrctPPDispPart.strLocation and strSerial, or the row is not found and
            ' the display counts are moved from the wrong key.
            strQuery = "UPDATE PACKCP SET StockLctn='" & fSqlLiteral(pstrLocation) & "' , " & "PlanSerial='" & fSqlLiteral(pstrSerial) & "' WHERE " & strWHERE
            affected_rows = dbClient.Execute(strQuery)
            ' A zero count returns -1 before any display count changes.
            If affected_rows = 0 Then
                Exit Function
            End If

            '室内在庫更新
            '変更前の在庫
            gstrctPPDisp.fSetQty(gstrctPPDisp.strCrtnNo & strLocation & gstrctPPDispPart.strItemInCode, CStr(-CInt(gstrctPPDispPart.strPackQty)), 0)
            ' The display key joins carton number, location and inner code with no separator:
            ' "C01", "AB123" and "X9" give "C01AB123X9". The package count at the old key drops by
            ' one here and rises by one at the new key below.
            gstrctPPDisp.fSetPkg(gstrctPPDisp.strCrtnNo & strLocation & gstrctPPDispPart.strItemInCode, -1, 0)

            '変更後の在庫
            gstrctPPDisp.fSetQty(gstrctPPDisp.strCrtnNo & pstrLocation & gstrctPPDispPart.strItemInCode, CStr(CInt(gstrctPPDispPart.strPackQty)), 0)
            ' The old key is reduced before the new key is raised. An exception between the two,
            ' such as CInt failing on a non-numeric strPackQty, leaves the old key reduced with no
            ' matching increase.
            gstrctPPDisp.fSetPkg(gstrctPPDisp.strCrtnNo & pstrLocation & gstrctPPDispPart.strItemInCode, 1, 0)

            ' Reached only after the table update and all four display changes have finished.
            SetPackCp = 0

        Catch ex As Exception

            sErrLog(gAppName, gSubName, ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Declared without As, so the result is an Object holding the Integer code. Resets every
    ''' PACKCP row of the current item group, then restores or frees the linked stock status.
    ''' </summary>
    Public Function fNotPack()
        Const gSubName As String = "fNotPack"
        '返り値 : 0      --> Success
        '        -1      --> Failed
        '        -2      --> 在庫ステータス解除対象なし
        Dim strFieldName(6), strFieldValue(6) As String
        Dim strFieldStock0(7), strFieldStock0Value(7) As String
        Dim intRet As Integer
        Dim strQuery As String
        ' -1 also stands for "no other code set yet", and the end of the function relies on that
        ' to tell success from a recorded -2.
        fNotPack = -1

        Try

            ' The group is searched with all other key fields blank, at their padded widths of 30,
            ' 5, 5, 5, 30 and 6 spaces.
            strFieldName(0) = "ItemGr"
            strFieldValue(0) = gstrctCALNOREX.strItemGr
            strFieldName(1) = "ItemCode"
            strFieldValue(1) = Space(30)
            strFieldName(2) = "SortLctn1"
            strFieldValue(2) = Space(5)
            strFieldName(3) = "SortLctn2"
            strFieldValue(3) = Space(5)
            strFieldName(4) = "SortLctn3"
            strFieldValue(4) = Space(5)
            strFieldName(5) = "ItemInCode"
            strFieldValue(5) = Space(30)
            strFieldName(6) = "TempSerial"
            strFieldValue(6) = Space(6)

            Dim strWHERE As String
            strWHERE = ""
            strWHERE = strFieldName(0) & " = '" & fSqlLiteral(strFieldValue(0)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(1) & " = '" & fSqlLiteral(strFieldValue(1)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(2) & " = '" & fSqlLiteral(strFieldValue(2)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(3) & " = '" & fSqlLiteral(strFieldValue(3)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(4) & " = '" & fSqlLiteral(strFieldValue(4)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(5) & " = '" & fSqlLiteral(strFieldValue(5)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(6) & " = '" & fSqlLiteral(strFieldValue(6)) & "'"


            Dim tmpRow As Dictionary(Of String, String)
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWHERE)
            tmpRow = New Dictionary(Of String, String)


            Dim strItemGr As String = ""
            Dim strItemCode As String = ""
            Dim strSortLctn1 As String = ""
            Dim strSortLctn2 As String = ""
            Dim strSortLctn3 As String = ""
            Dim strItemInCode As String = ""
            Dim strTempSerial As String = ""

            Dim strPicsType As String = ""
            Dim strCustmid As String = ""
            Dim strCstmCode As String = ""
            Dim strCenterCode As String = ""
            Dim strBhk As String = ""


            Dim strItemInID As String = ""
            Dim strPlanSerial As String = ""

            ' The loop takes one PACKCP row per pass. An empty result returns -1 from the Else
            ' branch at the bottom.
            Dim i As Integer = 0

            If tmpStr.Count > 0 Then

                Do

                    tmpRow = tmpStr(i)
                    Dim tmp As String = Nothing

                    ' The variables live outside the loop, so a column missing from a row keeps
                    ' the value from the previous row, or from the STOCK row read later in that
                    ' pass, instead of becoming empty.
                    If tmpRow.TryGetValue("ItemGr", tmp) = True Then
                        strItemGr = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("ItemCode", tmp) = True Then
                        strItemCode = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("SortLctn1", tmp) = True Then
                        strSortLctn1 = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("SortLctn2", tmp) = True Then
                        strSortLctn2 = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("SortLctn3", tmp) = True Then
                        strSortLctn3 = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("ItemInCode", tmp) = True Then
                        strItemInCode = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("TempSerial", tmp) = True Then
                        strTempSerial = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("PicsType", tmp) = True Then
                        strPicsType = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("Cstmid", tmp) = True Then
                        strCustmid = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("CstmCode", tmp) = True Then
                        strCstmCode = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("CenterCode", tmp) = True Then
                        strCenterCode = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("Bhk", tmp) = True Then
                        strBhk = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("ItemInID", tmp) = True Then
                        strItemInID = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("ItemInCode", tmp) = True Then
                        strItemInCode = RTrim(tmp)
                    End If

                    If tmpRow.TryGetValue("PlanSerial", tmp) = True Then
                        strPlanSerial = RTrim(tmp)
                    End If


                    ' Rows are processed until the first row from another group. The WHERE values
                    ' are replaced with this row's keys so that the UPDATE touches only this row.
                    If strFieldValue(0) = RTrim(strItemGr) Then

                        'Fieldセットしてあるパレット単位で商品がなくなるまで行う。
                        strFieldValue(1) = RTrim(strItemCode)
                        strFieldValue(2) = RTrim(strSortLctn1)
                        strFieldValue(3) = RTrim(strSortLctn2)
                        strFieldValue(4) = RTrim(strSortLctn3)
                        strFieldValue(5) = RTrim(strItemInCode)
                        ' strFieldValue(0), the group, is left as it is, so the group test at the
                        ' top of the next pass still compares against the original group.
                        strFieldValue(6) = RTrim(strTempSerial)

                        strWHERE = ""
                        strWHERE = strFieldName(0) & " = '" & fSqlLiteral(strFieldValue(0)) & "'"
                        strWHERE = strWHERE & " and " & strFieldName(1) & " = '" & fSqlLiteral(strFieldValue(1)) & "'"
                        strWHERE = strWHERE & " and " & strFieldName(2) & " = '" & fSqlLiteral(strFieldValue(2)) & "'"
                        strWHERE = strWHERE & " and " & strFieldName(3) & " = '" & fSqlLiteral(strFieldValue(3)) & "'"
                        strWHERE = strWHERE & " and " & strFieldName(4) & " = '" & fSqlLiteral(strFieldValue(4)) & "'"
                        strWHERE = strWHERE & " and " & strFieldName(5) & " = '" & fSqlLiteral(strFieldValue(5)) & "'"
                        strWHERE = strWHERE & " and " & strFieldName(6) & " = '" & fSqlLiteral(strFieldValue(6)) & "'"
                        ' Resets the pick: PickFlag goes to 0, the pair and stock locations take
                        ' the ????? marker, and PlanSerial takes a new number from TempSerial,
                        ' left-padded with zeros to 6 characters, e.g. "57" gives "000057".
                        ' PadLeft does not shorten a value that is already 6 or more characters
                        ' long.
                        strQuery = "UPDATE PACKCP SET PickFlag='0' , PairLctn='?????' , StockLctn='?????' , PlanSerial='" & fSqlLiteral(fGetNewSerialNo(strTempSerial).PadLeft(6, "0"c)) & "' WHERE " & strWHERE

                        affected_rows = dbClient.Execute(strQuery)

                        ' A zero count stops at this row. Earlier rows of the group are already
                        ' reset and their STOCK statuses changed, and later rows are not touched.
                        If affected_rows = 0 Then
                            Exit Function
                        End If


                        ' Assigned again on every pass with the same names. Here STOCK is keyed by
                        ' eight fields, with no Location or status among them.
                        strFieldStock0(0) = "PicsType"
                        strFieldStock0(1) = "Cstmid"
                        strFieldStock0(2) = "CstmCode"
                        strFieldStock0(3) = "CenterCode"
                        strFieldStock0(4) = "Bhk"

                        strFieldStock0(5) = "Itemid"
                        strFieldStock0(6) = "ItemCode"
                        strFieldStock0(7) = "SerialNo"



                        strFieldStock0Value(0) = RTrim(strPicsType)
                        strFieldStock0Value(1) = RTrim(strCustmid)
                        strFieldStock0Value(2) = RTrim(strCstmCode)
                        strFieldStock0Value(3) = RTrim(strCenterCode)
                        strFieldStock0Value(4) = RTrim(strBhk)

                        ' PACKCP and STOCK use different column names for the same keys: ItemInID
                        ' is searched as Itemid, ItemInCode as ItemCode, and PlanSerial as
                        ' SerialNo.
                        strFieldStock0Value(5) = RTrim(strItemInID)
                        strFieldStock0Value(6) = RTrim(strItemInCode)
                        ' This is the PlanSerial read from the PACKCP row before the UPDATE above
                        ' rewrote it, so the STOCK lookup uses the pre-reset serial.
                        strFieldStock0Value(7) = RTrim(strPlanSerial)

                        strWHERE = ""
                        strWHERE = strFieldStock0(0) & " = '" & fSqlLiteral(strFieldStock0Value(0)) & "'"
                        strWHERE = strWHERE & " and " & strFieldStock0(1) & " = '" & fSqlLiteral(strFieldStock0Value(1)) & "'"
                        strWHERE = strWHERE & " and " & strFieldStock0(2) & " = '" & fSqlLiteral(strFieldStock0Value(2)) & "'"
                        strWHERE = strWHERE & " and " & strFieldStock0(3) & " = '" & fSqlLiteral(strFieldStock0Value(3)) & "'"
                        strWHERE = strWHERE & " and " & strFieldStock0(4) & " = '" & fSqlLiteral(strFieldStock0Value(4)) & "'"
                        strWHERE = strWHERE & " and " & strFieldStock0(5) & " = '" & fSqlLiteral(strFieldStock0Value(5)) & "'"
                        strWHERE = strWHERE & " and " & strFieldStock0(6) & " = '" & fSqlLiteral(strFieldStock0Value(6)) & "'"
                        strWHERE = strWHERE & " and " & strFieldStock0(7) & " = '" & fSqlLiteral(strFieldStock0Value(7)) & "'"


                        ' Only the first returned row, tmpStr1(0), is examined, even when several
                        ' STOCK rows share this key.
                        tmpStr1 = dbClient.Query("SELECT * FROM STOCK WHERE " & strWHERE)


                        ' No STOCK row for a PACKCP row returns -1, leaving the PACKCP rows
                        ' already reset.
                        If tmpStr1.Count > 0 Then

                            tmpRow = tmpStr1(0)
                            tmp = Nothing

                            Dim strItemid As String = Nothing
                            Dim strSerialNo As String = Nothing
                            Dim strZaikoStatus As String = Nothing


                            ' These reads replace the PACKCP values in the shared variables with
                            ' STOCK values, then compare them with the key built above before any
                            ' status is changed.
                            If tmpRow.TryGetValue("PicsType", tmp) = True Then
                                strPicsType = RTrim(tmp)
                            End If

                            If tmpRow.TryGetValue("Cstmid", tmp) = True Then
                                strCustmid = RTrim(tmp)
                            End If

                            If tmpRow.TryGetValue("CstmCode", tmp) = True Then
                                strCstmCode = RTrim(tmp)
                            End If

                            If tmpRow.TryGetValue("CenterCode", tmp) = True Then
                                strCenterCode = RTrim(tmp)
                            End If

                            If tmpRow.TryGetValue("Bhk", tmp) = True Then
                                strBhk = RTrim(tmp)
                            End If

                            If tmpRow.TryGetValue("Itemid", tmp) = True Then
                                strItemid = RTrim(tmp)
                            End If

                            If tmpRow.TryGetValue("ItemCode", tmp) = True Then
                                strItemCode = RTrim(tmp)
                            End If

                            If tmpRow.TryGetValue("SerialNo", tmp) = True Then
                                strSerialNo = RTrim(tmp)
                            End If


                            If tmpRow.TryGetValue("ZaikoStatus", tmp) = True Then
                                strZaikoStatus = RTrim(tmp)
                            End If


                            ' If the trimmed keys differ, the STOCK row is passed over without
                            ' comment and the loop moves on, leaving that row's status as it was.
                            If strFieldStock0Value(0) = RTrim(strPicsType) _
                            And strFieldStock0Value(1) = RTrim(strCustmid) _
                            And strFieldStock0Value(2) = RTrim(strCstmCode) _
                            And strFieldStock0Value(3) = RTrim(strCenterCode) _
                            And strFieldStock0Value(4) = RTrim(strBhk) _
                            And strFieldStock0Value(5) = RTrim(strItemid) _
                            And strFieldStock0Value(6) = RTrim(strItemCode) _
                            And strFieldStock0Value(7) = RTrim(strSerialNo) Then

                                '該当データを見つけた時
                                If RTrim(strZaikoStatus) = "5" Then
                                    ' The WHERE rebuilds the same eight-field key; the status
                                    ' check above limits this update to rows found in status 5.
                                    strWHERE = ""
                                    strWHERE = strFieldStock0(0) & " = '" & fSqlLiteral(strFieldStock0Value(0)) & "'"
                                    strWHERE = strWHERE & " and " & strFieldStock0(1) & " = '" & fSqlLiteral(strFieldStock0Value(1)) & "'"
                                    strWHERE = strWHERE & " and " & strFieldStock0(2) & " = '" & fSqlLiteral(strFieldStock0Value(2)) & "'"
                                    strWHERE = strWHERE & " and " & strFieldStock0(3) & " = '" & fSqlLiteral(strFieldStock0Value(3)) & "'"
                                    strWHERE = strWHERE & " and " & strFieldStock0(4) & " = '" & fSqlLiteral(strFieldStock0Value(4)) & "'"
                                    strWHERE = strWHERE & " and " & strFieldStock0(5) & " = '" & fSqlLiteral(strFieldStock0Value(5)) & "'"
                                    strWHERE = strWHERE & " and " & strFieldStock0(6) & " = '" & fSqlLiteral(strFieldStock0Value(6)) & "'"
                                    strWHERE = strWHERE & " and " & strFieldStock0(7) & " = '" & fSqlLiteral(strFieldStock0Value(7)) & "'"
                                    strQuery = "UPDATE STOCK SET ZaikoStatus='3' WHERE " & strWHERE
                                    affected_rows = dbClient.Execute(strQuery)
                                    If affected_rows = 0 Then
                                        Exit Function
                                    End If
                                ElseIf strZaikoStatus = "7" Then
                                    ' Status 7 is passed to fFreeZaikoStatus. A -2 from it is only
                                    ' recorded and the loop continues, so later PACKCP rows are
                                    ' still reset. Statuses other than 5 and 7 leave the STOCK row
                                    ' unchanged.
                                    intRet = fFreeZaikoStatus("STOCK1", 0) '-1:Error, -2:None
                                    If intRet = -1 Then
                                        Exit Function
                                    ElseIf intRet = -2 Then
                                        fNotPack = -2
                                    End If
                                End If
                            End If
                        Else
                            '該当データ無し
                            Exit Function
                        End If

                    Else
                        '該当しない場合は抜ける
                        Exit Do
                    End If
                    ' The index advances only after this row's PACKCP reset and STOCK handling are
                    ' complete.
                    i = i + 1
                Loop While (tmpStr.Count <> i)

            Else
                '該当データ無し
                Exit Function
            End If

            ' -1 means nothing set another code, so success becomes 0. A -2 set by
            ' fFreeZaikoStatus survives to the caller, and so does a -2 set before a later early
            ' exit.
            If fNotPack = -1 Then
                fNotPack = 0
            End If

        Catch ex As Exception

            ' A logged exception returns the last code set, either -1 or -2 if a status-7 row had
            ' already reported nothing to free. Rows already reset stay reset.
            sErrLog(gAppName, gSubName, ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Deletes the current item group's PACKCP rows and then its PACKCJ rows. Declared without As,
    ''' so the result is an Object.
    ''' </summary>
    Public Function fPicsAllCancel()
        Const gSubName As String = "fPicsAllCancel"
        '返り値 : 0      --> Success
        '        -1      --> Failed
        Dim strFieldName(6), strFieldValue(6) As String
        Dim intRet As Integer
        fPicsAllCancel = -1

        strFieldName(0) = "ItemGr"
        ' This is the same seven-field group key as in fNotPack. strWHERE is not rebuilt
        ' afterwards, so the PACKCP step and the PACKCJ step both use this one clause.
        strFieldValue(0) = gstrctCALNOREX.strItemGr
        strFieldName(1) = "ItemCode"
        strFieldValue(1) = Space(30)
        strFieldName(2) = "SortLctn1"
        strFieldValue(2) = Space(5)
        strFieldName(3) = "SortLctn2"
        strFieldValue(3) = Space(5)
        strFieldName(4) = "SortLctn3"
        strFieldValue(4) = Space(5)
        strFieldName(5) = "ItemInCode"
        strFieldValue(5) = Space(30)
        strFieldName(6) = "TempSerial"
        strFieldValue(6) = Space(6)

        Try

            Dim strWHERE As String
            strWHERE = ""
            strWHERE = strFieldName(0) & " = '" & fSqlLiteral(strFieldValue(0)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(1) & " = '" & fSqlLiteral(strFieldValue(1)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(2) & " = '" & fSqlLiteral(strFieldValue(2)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(3) & " = '" & fSqlLiteral(strFieldValue(3)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(4) & " = '" & fSqlLiteral(strFieldValue(4)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(5) & " = '" & fSqlLiteral(strFieldValue(5)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(6) & " = '" & fSqlLiteral(strFieldValue(6)) & "'"

            Dim tmpRow As Dictionary(Of String, String)
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWHERE)
            tmpRow = New Dictionary(Of String, String)

            Dim strItemGr As String = ""
            Dim i As Integer = 0
            ' If there are no PACKCP rows, the delete loop is skipped and the function still goes
            ' on to PACKCJ. fNotPack, by contrast, returns -1 on an empty result.
            If tmpStr.Count > 0 Then

                Do
                    tmpRow = tmpStr(i)
                    Dim tmp As String = Nothing

                    If tmpRow.TryGetValue("ItemGr", tmp) = True Then
                        strItemGr = RTrim(tmp)
                    End If

                    If strFieldValue(0) = RTrim(strItemGr) Then


                        ' Each matching row calls fDeletePackCP with the same group-wide WHERE. A
                        ' failed delete returns -1 before PACKCJ is touched.
                        intRet = fDeletePackCP("DEL01", strWHERE)
                        ' Any nonzero result returns -1, including one from a second or later
                        ' call. The PACKCJ loop below accepts later failures, but this loop does
                        ' not.
                        If intRet <> 0 Then Exit Function

                    Else
                        '該当しない場合は抜ける
                        Exit Do
                    End If
                    ' The loop test uses the Count of the list read before the deletes, so it runs
                    ' once per row returned, even after the first call has removed them all.
                    i = i + 1
                Loop While (tmpStr.Count <> i)


            End If


            ' The PACKCP WHERE is reused for PACKCJ, so both tables must carry the ItemGr,
            ' ItemCode, SortLctn1-3, ItemInCode and TempSerial columns.
            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & strWHERE)
            tmpRow = New Dictionary(Of String, String)

            strItemGr = ""
            i = 0
            ' If there are no PACKCJ rows, the function still returns 0, as long as the PACKCP
            ' step did not fail.
            If tmpStr.Count > 0 Then

                Do
                    tmpRow = tmpStr(i)
                    Dim tmp As String = Nothing

                    If tmpRow.TryGetValue("ItemGr", tmp) = True Then
                        strItemGr = RTrim(tmp)
                    End If

                    If strFieldValue(0) = RTrim(strItemGr) Then


                        intRet = fDeletePackCJ("DEL02", strWHERE)
                        ' The first call deletes the whole group, so only its -1 is a failure: later
                        ' calls find no row.
                        If intRet <> 0 AndAlso i = 0 Then Exit Function

                    Else
                        '該当しない場合は抜ける
                        Exit Do
                    End If
                    i = i + 1
                Loop While (tmpStr.Count <> i)


            End If

            ' Reached when no delete failed, including when neither table held rows for the
            ' group.
            fPicsAllCancel = 0

        Catch ex As Exception

            ' A logged exception returns -1. Rows already deleted from PACKCP or PACKCJ stay
            ' deleted.
            sErrLog(gAppName, gSubName, ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Marks the current part as picked with zero: PACKCP is updated through fUpdProc and the
    ''' display count is raised by the PackQtyJ from the PACKCP row. Declared without As, so the
    ''' result is an Object.
    ''' </summary>
    Public Function fZeroPicked()
        Const gSubName As String = "fZeroPicked"
        '返り値 : 0      --> Success
        '        -1      --> Failed
        Dim strFieldName(2), strFieldValue(2) As String
        Dim strFieldPICS0(7), strFieldPICS0Value(7) As String
        Dim intRet As Integer
        Dim strLocation As String
        Dim strKey As String
        ' Preset to -1. The display counters are changed only on the path that goes on to return
        ' 0.
        fZeroPicked = -1

        Try

            ' The PACKCP key is the current part's item code, inner code and plan serial, the same
            ' three fields that SetPackCp and fInvalidatePKCP use in their WHERE clauses.
            strFieldName(0) = "ItemCode"
            strFieldValue(0) = gstrctPPDispPart.strItemCode
            strFieldName(1) = "ItemInCode"
            strFieldValue(1) = gstrctPPDispPart.strItemInCode
            strFieldName(2) = "PlanSerial"
            strFieldValue(2) = gstrctPPDispPart.strSerial

            ' The name UPD01 given here is the same name later passed to fUpdProc as its first
            ' argument, in both branches.
            intRet = fOpenPackCP("PACKCPKEY06", "UPD01", strFieldName, strFieldValue, False)

            '該当データ無し
            If intRet <> 0 Then
                Exit Function
            End If

            'Pkロケーションが初期値の時
            If gstrctPPDispPart.strLocation = "?????" Then '割り込み更新

                '該当データ無し
                If fUpdProc("UPD01", "UPD02", 3) <> 0 Then
                    ' For a part still at the ????? placeholder, no STOCK record is opened before
                    ' fUpdProc, and mode 3 is passed instead of the mode 1 used in the other
                    ' branch.
                    Exit Function
                End If

            Else

                Dim strPicsType As String = ""
                Dim strCustmid As String = ""
                Dim strCstmCode As String = ""
                Dim strCenterCode As String = ""
                Dim strBhk As String = ""

                Dim strItemInID As String = ""
                Dim strItemInCode As String = ""
                Dim strSerial As String = ""


                Dim tmpRowCP As Dictionary(Of String, String)
                tmpRowCP = New Dictionary(Of String, String)

                ' If tmpStrCP is empty, the STOCK open and fUpdProc are skipped, and the check
                ' below then returns -1.
                If tmpStrCP.Count > 0 Then

                    ' Only the first row of tmpStrCP is used to build the STOCK key.
                    tmpRowCP = tmpStrCP(0)
                    Dim tmp As String = Nothing

                    If tmpRowCP.TryGetValue("PicsType", tmp) = True Then
                        strPicsType = RTrim(tmp)
                    End If

                    If tmpRowCP.TryGetValue("Cstmid", tmp) = True Then
                        strCustmid = RTrim(tmp)
                    End If

                    If tmpRowCP.TryGetValue("CstmCode", tmp) = True Then
                        strCstmCode = RTrim(tmp)
                    End If

                    If tmpRowCP.TryGetValue("CenterCode", tmp) = True Then
                        strCenterCode = RTrim(tmp)
                    End If

                    If tmpRowCP.TryGetValue("Bhk", tmp) = True Then
                        strBhk = RTrim(tmp)
                    End If

                    If tmpRowCP.TryGetValue("ItemInID", tmp) = True Then
                        strItemInID = RTrim(tmp)
                    End If

                    If tmpRowCP.TryGetValue("ItemInCode", tmp) = True Then
                        strItemInCode = RTrim(tmp)
                    End If

                    If tmpRowCP.TryGetValue("PlanSerial", tmp) = True Then
                        strSerial = RTrim(tmp)
                    End If

                    ' Names and values are filled in side by side, so each index of strFieldPICS0
                    ' names the column for the same index of strFieldPICS0Value.
                    strFieldPICS0(0) = "PicsType"
                    strFieldPICS0Value(0) = RTrim(strPicsType)
                    strFieldPICS0(1) = "Cstmid"
                    strFieldPICS0Value(1) = RTrim(strCustmid)
                    strFieldPICS0(2) = "CstmCode"
                    strFieldPICS0Value(2) = RTrim(strCstmCode)
                    strFieldPICS0(3) = "CenterCode"
                    strFieldPICS0Value(3) = RTrim(strCenterCode)
                    strFieldPICS0(4) = "Bhk"
                    strFieldPICS0Value(4) = RTrim(strBhk)

                    strFieldPICS0(5) = "Itemid"
                    strFieldPICS0Value(5) = RTrim(strItemInID)
                    strFieldPICS0(6) = "ItemCode"
                    strFieldPICS0Value(6) = RTrim(strItemInCode)
                    strFieldPICS0(7) = "SerialNo"
                    strFieldPICS0Value(7) = RTrim(strSerial)

                    ' Same column mapping as in fNotPack: ItemInID goes to Itemid, ItemInCode to
                    ' ItemCode, and PlanSerial to SerialNo. A nonzero result returns -1 before any
                    ' PACKCP update is made.
                    intRet = fOpenStock("STOCKKEY00", "UPD02", strFieldPICS0, strFieldPICS0Value, 0)

                    If intRet <> 0 Then
                        Exit Function
                    End If

                    'Pkcp Lctn初期化(UPD01)
                    If fUpdProc("UPD01", "UPD02", 1) <> 0 Then
                        ' Mode 1 is used for a part that has a real location, and only after the
                        ' STOCK open under UPD02 has succeeded.
                        Exit Function
                    End If

                End If
            End If

            Dim tmpRow As Dictionary(Of String, String)
            tmpRow = New Dictionary(Of String, String)

            strLocation = ""
            Dim strCpItemInCode As String = ""
            Dim strPackQtyJ As String = ""

            '変更後の在庫
            If tmpStrCP.Count > 0 Then

                ' tmpStrCP is read again after fUpdProc. StockLctn and ItemInCode are kept
                ' untrimmed here and trimmed only when the key is built.
                tmpRow = tmpStrCP(0)
                Dim tmp As String = Nothing

                If tmpRow.TryGetValue("StockLctn", tmp) = True Then
                    strLocation = tmp
                End If

                If tmpRow.TryGetValue("ItemInCode", tmp) = True Then
                    strCpItemInCode = tmp
                End If

                If tmpRow.TryGetValue("PackQtyJ", tmp) = True Then
                    strPackQtyJ = tmp
                End If

                ' Example: carton "C01", StockLctn "AB123  " and ItemInCode "X9   " give the key
                ' "C01AB123X9". These calls pass 1 as the third argument where SetPackCp passes 0,
                ' and the quantity added is the PackQtyJ text as read.
                strKey = gstrctPPDisp.strCrtnNo & RTrim(strLocation) & RTrim(strCpItemInCode)
                gstrctPPDisp.fSetQty(strKey, strPackQtyJ, 1)
                gstrctPPDisp.fSetPkg(strKey, 1, 1)
                ' Counts one scan per successful call; an early exit leaves the count unchanged.
                gstrctPPDisp.intNumOfScanned = gstrctPPDisp.intNumOfScanned + 1
            Else

                ' An empty tmpStrCP ends here with -1 and no display change, even if fUpdProc
                ' already ran for a placeholder location.
                Exit Function
            End If



            fZeroPicked = 0

        Catch ex As Exception

            ' A logged exception returns -1. Neither the PACKCP change nor the scan count is
            ' rolled back.
            sErrLog(gAppName, gSubName, ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Clears the current PACKCP row back to the "?????" placeholder location with a new serial,
    ''' and moves its displayed quantity and package to the placeholder key.
    ''' </summary>
    Public Function fInvalidatePKCP() As Integer
        Const gSubName As String = "fInvalidatePKCP"
        '返り値 : 0      --> Success
        '        -1      --> Failed

        Dim strQuery As String
        Dim strFieldName(2), strFieldValue(2) As String
        Dim strLocation As String

        Try

            ' Set inside the Try, so a failure in the display updates after the PACKCP change
            ' still returns -1.
            fInvalidatePKCP = -1

            '変更前pkロケーション
            strFieldName(0) = "ItemCode"
            strFieldValue(0) = gstrctPPDispPart.strItemCode
            strFieldName(1) = "ItemInCode"
            strFieldValue(1) = gstrctPPDispPart.strItemInCode
            strFieldName(2) = "PlanSerial"
            strFieldValue(2) = gstrctPPDispPart.strSerial
            ' Taken before the update, because the old location is the source key for the display
            ' counts.
            strLocation = gstrctPPDispPart.strLocation

            '過去PKデータをクリア
            Dim strWHERE As String
            strWHERE = ""
            strWHERE = strFieldName(0) & " = '" & fSqlLiteral(strFieldValue(0)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(1) & " = '" & fSqlLiteral(strFieldValue(1)) & "'"
            strWHERE = strWHERE & " and " & strFieldName(2) & " = '" & fSqlLiteral(strFieldValue(2)) & "'"
            ' The new PlanSerial is derived from the current serial in the display part and
            ' zero-padded to 6 characters, as in fNotPack.
            strQuery = "UPDATE PACKCP SET PickFlag='0' , PairLctn='?????' , StockLctn='?????' , " & "PlanSerial='" & fSqlLiteral(fGetNewSerialNo(strFieldValue(2)).PadLeft(6, "0"c)) & "' WHERE " & strWHERE
            ' The new serial is written only to PACKCP. gstrctPPDispPart keeps the old serial and
            ' location, because nothing in this function writes them back.
            affected_rows = dbClient.Execute(strQuery)
            If affected_rows = 0 Then
                ' Zero affected rows returns -1 before any display count changes.
                Exit Function
            End If

            '室内在庫更新
            '変更前の在庫
            gstrctPPDisp.fSetQty(gstrctPPDisp.strCrtnNo & strLocation & gstrctPPDispPart.strItemInCode, CStr(-CInt(gstrctPPDispPart.strPackQty)), 0)
            ' The old key loses the quantity and one package, for example at "C01AB123X9". The new
            ' key uses ????? as its location, so the same amounts are added at "C01?????X9".
            gstrctPPDisp.fSetPkg(gstrctPPDisp.strCrtnNo & strLocation & gstrctPPDispPart.strItemInCode, -1, 0)

            '変更後の在庫
            gstrctPPDisp.fSetQty(gstrctPPDisp.strCrtnNo & "?????" & gstrctPPDispPart.strItemInCode, CStr(CInt(gstrctPPDispPart.strPackQty)), 0)
            gstrctPPDisp.fSetPkg(gstrctPPDisp.strCrtnNo & "?????" & gstrctPPDispPart.strItemInCode, 1, 0)


            ' Returned only after the PACKCP reset and all four display changes have completed.
            fInvalidatePKCP = 0

        Catch ex As Exception

            ' A logged exception returns -1 and leaves in place any display change already made.
            sErrLog(gAppName, gSubName, ex.ToString)

        End Try

    End Function

    Public Function fResetSection()

    End Function

End Module

''' <summary>
''' Reads and writes the stock, packing-instruction, location and pack-plan tables for a packing and
''' picking flow, sending SQL text built from parallel field-name and value arrays through dbClient.
''' Most functions take their keys from shared globals (gstrctKDHT, gstrctCALNOREX, gstrctPPDisp,
''' gstrctPPDispPart) or from the first row of tmpStrCP, tmpStrSTOCK and tmpStrCJ, which must
''' already hold the current records, and several write what they find back into those globals.
''' fUpdProc drives the write path in order: fMakePackCJ inserts a PACKCJ row, fDeletePackCP is
''' called for the source PACKCP row, fUpdateStock moves STOCK statuses through fGetStockStatus and
''' fUpdStock, and fUpdateLocation lowers a LOCATION quantity. Most functions return 0 on success
''' and -1 on failure, logging caught exceptions through sErrLog.
''' </summary>
Module modPublic025

    ''' <summary>
    ''' Shared by every function in the module: Query returns rows as a list of field-name-to-value
    ''' dictionaries, and Execute returns the number of rows it touched, which the writers below
    ''' test against zero.
    ''' </summary>
    Private dbClient As BTClientLib.BtrieveDbClient

    ''' <summary>
    ''' Scratch result list that every Query call in this module replaces, so rows read from it must
    ''' be used before the next query runs; tmpStrCP, tmpStrSTOCK and tmpStrCJ are separate lists
    ''' and are not assigned anywhere in this module.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count from the most recent Execute; the functions that test it treat zero after an
    ''' INSERT or UPDATE as a failed write.
    ''' </summary>
    Private affected_rows As Integer = 0

    ''' <summary>
    ''' Looks up the STOCK row for the given serial under the pack type, customer, center, Bhk and
    ''' item held in the global structures, then grades it. Only the first returned row is read, and
    ''' all eight key columns are compared again after trimming, so a missing row ends in 4. The
    ''' tests run in order: status 7 (unless pintFlag is 2) gives 1, any status outside 3, 4, 5 and
    ''' 7 gives 2, and a location differing from gstrctPPDispPart.strLocation gives 3. Example:
    ''' status "5" at the expected location gives 0.
    ''' </summary>
    Public Function fCheckStock(ByVal pstrSerial As String, Optional ByVal pintFlag As Integer = 0) As Integer

        '----------------------------------------------------------------------
        '　機能：シリアル存在チェック
        '
        '　引数：pstrSerial(I)  :シリアル
        '
        ' 戻り値   0:正常
        '　　　　-1:エラー
        '　　　　 1:在庫状態7
        '　　　　 2:在庫状態不正
        '　　　　 3:置き場所不一致
        '　　　　 4:作業対象データなし
        '----------------------------------------------------------------------
        Dim CheckName(7) As String
        ' Both arrays have upper bound 7, so each holds eight slots; index N of CheckName and
        ' index N of CheckValue form one column-equals-value term.
        Dim CheckValue(7) As String
        ' Default result: the Catch block assigns no other value, so an exception leaves -1 in
        ' place.
        fCheckStock = -1

        '在庫状態チェック(KE20)
        CheckName(0) = "PicsType"
        ' The key values come from globals that must be set before this call: strPackType is
        ' matched against the PicsType column, and only the serial comes from the argument.
        CheckValue(0) = gstrctKDHT.strPackType
        CheckName(1) = "Cstmid"
        CheckValue(1) = gstrctKDHT.strCstmid
        CheckName(2) = "CstmCode"
        CheckValue(2) = gstrctKDHT.strCstmCode
        CheckName(3) = "CenterCode"
        CheckValue(3) = gstrctCALNOREX.strCenterCode
        CheckName(4) = "Bhk"
        CheckValue(4) = gstrctCALNOREX.strBhk
        CheckName(5) = "Itemid"
        CheckValue(5) = gstrctPPDispPart.strItemInID
        CheckName(6) = "ItemCode"
        CheckValue(6) = gstrctPPDispPart.strItemInCode
        CheckName(7) = "SerialNo"
        CheckValue(7) = pstrSerial

        Try
            Dim sSQL As String
            sSQL = ""
            ' Each value passes through fQuoteLiteral, so an embedded apostrophe is doubled and
            ' stays inside its quoted literal; the terms are joined with " and ", and the last
            ' term has no trailing joiner.
            sSQL = CheckName(0) & " = '" & fQuoteLiteral(CheckValue(0)) & "' and "
            sSQL = sSQL & CheckName(1) & " = '" & fQuoteLiteral(CheckValue(1)) & "' and "
            sSQL = sSQL & CheckName(2) & " = '" & fQuoteLiteral(CheckValue(2)) & "' and "
            sSQL = sSQL & CheckName(3) & " = '" & fQuoteLiteral(CheckValue(3)) & "' and "
            sSQL = sSQL & CheckName(4) & " = '" & fQuoteLiteral(CheckValue(4)) & "' and "
            sSQL = sSQL & CheckName(5) & " = '" & fQuoteLiteral(CheckValue(5)) & "' and "
            sSQL = sSQL & CheckName(6) & " = '" & fQuoteLiteral(CheckValue(6)) & "' and "
            sSQL = sSQL & CheckName(7) & " = '" & fQuoteLiteral(CheckValue(7)) & "'"

            ' The query can return several rows, but only the first is examined below.
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & sSQL)

            Dim fieldStr As New Dictionary(Of String, String)
            Dim str As String
            Dim strPicsType As String
            Dim strCstmid As String
            Dim strCstmCode As String
            Dim strCenterCode As String
            Dim strBhk As String
            Dim strLocation As String
            Dim strItemID As String
            Dim strItemCode As String
            Dim strZaikoStatus As String
            Dim strSerialNo As String

            str = Nothing
            strPicsType = Nothing
            strCstmid = Nothing
            strCstmCode = Nothing
            strCenterCode = Nothing
            strBhk = Nothing
            strLocation = Nothing
            strItemID = Nothing
            strItemCode = Nothing
            strZaikoStatus = Nothing
            strSerialNo = Nothing

            ' With no rows, or a Nothing result, fieldStr stays an empty dictionary, every
            ' TryGetValue misses and the locals stay Nothing; RTrim turns Nothing into an empty
            ' string, so the key comparison fails and the result is 4 unless every check value is
            ' itself empty.
            If tmpStr IsNot Nothing AndAlso tmpStr.Count > 0 Then
                fieldStr = tmpStr(0)
            End If

            '主キー
            If fieldStr.TryGetValue("PicsType", str) Then
                ' Each field is right-trimmed on read so trailing padding in the stored value
                ' cannot break the equality tests below.
                strPicsType = RTrim(str)
            End If
            '取引先
            If fieldStr.TryGetValue("Cstmid", str) Then
                strCstmid = RTrim(str)
            End If
            '取引先コード
            If fieldStr.TryGetValue("CstmCode", str) Then
                strCstmCode = RTrim(str)
            End If
            'センターコード
            If fieldStr.TryGetValue("CenterCode", str) Then
                strCenterCode = RTrim(str)
            End If
            '番組区分
            If fieldStr.TryGetValue("Bhk", str) Then
                strBhk = RTrim(str)
            End If
            '置き場所
            If fieldStr.TryGetValue("Location", str) Then
                strLocation = RTrim(str)
            End If
            '品名ID
            If fieldStr.TryGetValue("Itemid", str) Then
                strItemID = RTrim(str)
            End If
            '品名コード
            If fieldStr.TryGetValue("ItemCode", str) Then
                strItemCode = RTrim(str)
            End If
            '在庫状態
            If fieldStr.TryGetValue("ZaikoStatus", str) Then
                strZaikoStatus = RTrim(str)
            End If
            'シリアルNo
            If fieldStr.TryGetValue("SerialNo", str) Then
                strSerialNo = RTrim(str)
            End If

            ' The non-short-circuit And evaluates all eight comparisons, and both sides are
            ' trimmed, so the globals may carry trailing spaces. A mismatch on any key column is
            ' the only route to result 4.
            If RTrim(CheckValue(0)) = RTrim(strPicsType) And RTrim(CheckValue(1)) = RTrim(strCstmid) _
               And RTrim(CheckValue(2)) = RTrim(strCstmCode) And RTrim(CheckValue(3)) = RTrim(strCenterCode) _
                And RTrim(CheckValue(4)) = RTrim(strBhk) And RTrim(CheckValue(5)) = RTrim(strItemID) _
               And RTrim(CheckValue(6)) = RTrim(strItemCode) And RTrim(CheckValue(7)) = RTrim(strSerialNo) Then

                ' Order matters: status 7 is caught first unless pintFlag is 2. Example: status
                ' "2" fails the first test, meets the test for a status outside 3, 4, 5 and 7, and
                ' gives 2; status "4" passes both tests and falls through to the location check,
                ' as does status "7" when pintFlag is 2.
                If "7" = RTrim(strZaikoStatus) And pintFlag <> 2 Then
                    fCheckStock = 1
                    Exit Function
                ElseIf ("3" <> RTrim(strZaikoStatus) And "4" <> RTrim(strZaikoStatus) And "5" <> RTrim(strZaikoStatus) And "7" <> RTrim(strZaikoStatus)) _
                  Or ("7" = RTrim(strZaikoStatus) And pintFlag <> 2) Then
                    fCheckStock = 2
                    Exit Function
                ElseIf gstrctPPDispPart.strLocation <> RTrim(strLocation) Then
                    fCheckStock = 3
                    Exit Function
                End If
            Else
                fCheckStock = 4
                Exit Function
            End If

            ' Reached only when every key matches, the status is 3, 4 or 5 (or 7 with pintFlag 2),
            ' and the location agrees.
            fCheckStock = 0
        Catch ex As Exception
            '   エラーログ
            Call sErrLog(gAppName, _
                         "fCheckStock", ex.ToString)
            ' The exception text is logged and the function returns the -1 set at entry.
            Exit Try
        End Try
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal: ab'c becomes
    ''' ab''c. Nothing is returned unchanged, and concatenating Nothing adds no characters to the
    ''' statement.
    ''' </summary>
    Private Function fQuoteLiteral(ByVal pstrValue As String) As String
        If pstrValue Is Nothing Then
            Return pstrValue
        End If
        Return pstrValue.Replace("'", "''")
    End Function

    Public Function fCheckDScan(ByVal pstrSerial) As Integer
        '----------------------------------------------------------------------
        '　機能：移動作業ファイル存在チェック
        '
        '　引数：pstrSerial 【I】シリアル
        '----------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Selects the PACKCP row for the current item group and carton and loads it into gstrctPPDisp
    ''' and gstrctPPDispPart. The outer loop queries one carton at a time and picks the matching row
    ''' whose position among the matches equals gstrctCALNOREX.intIndex. When no row qualifies, it
    ''' steps the carton number forward or backward within the range held in the item group code and
    ''' tries again. If stepping cannot continue, a second query takes the first row of the item
    ''' group. Returns 0 when a row is found, -2 when the fallback finds none, and -1 on an empty
    ''' carton query or an exception.
    ''' </summary>
    Public Function fSearchPackCP(Optional ByVal pintDirection As Integer = 0)
        '----------------------------------------------------------------------
        '　機能：次レコードローカル定義ファイル検索
        '
        '　引数：pintDirection 【I】…検索方向
        '
        '　戻り値：0:正常
        '　　　　　-1:抽出時エラー
        '　　　　　-2:検索対象データ無し
        '----------------------------------------------------------------------
        Dim SearchName(6) As String
        Dim SearchValue(6) As String
        Dim str As String
        Dim strCtnNo As String
        Dim intCnt As Integer
        Dim strSQL As String
        Dim strDispCode As String

        fSearchPackCP = -1
        ' Carton number at entry, kept so the end of the function can tell whether a different
        ' carton was loaded.
        strCtnNo = gstrctPPDisp.strCrtnNo

        '検索条件セット
        SearchName(0) = "ItemGr"    '品目群コード
        SearchName(1) = "ItemCode"  '品番
        SearchName(2) = "SortLctn1"
        SearchName(3) = "SortLctn2"
        SearchName(4) = "SortLctn3"
        SearchName(5) = "ItemInCode"
        SearchName(6) = "TempSerial"
        ' Set once a row has been copied into the globals; it ends both the row scan and the
        ' carton-stepping loop.
        Dim FoundFlg As Boolean = False
        Try

            ' Each pass rebuilds the filter from the current gstrctPPDisp.strCrtnNo, which the
            ' stepping code further down changes between passes.
            Do While FoundFlg = False
                SearchValue(0) = gstrctCALNOREX.strItemGr
                ' ItemCode is the first 20 characters of the item group code followed by the
                ' carton number: a 20-character prefix plus "00003" gives a 25-character key. The
                ' remaining key columns are blank strings of 5, 30 and 6 spaces.
                SearchValue(1) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
                SearchValue(2) = Space(5)
                SearchValue(3) = Space(5)
                SearchValue(4) = Space(5)
                SearchValue(5) = Space(30)
                SearchValue(6) = Space(6)

                strSQL = ""
                strSQL = SearchName(0) & " = '" & SearchValue(0) & "'"
                strSQL = strSQL & " and " & SearchName(1) & " = '" & SearchValue(1) & "'"
                strSQL = strSQL & " and " & SearchName(2) & " = '" & SearchValue(2) & "'"
                strSQL = strSQL & " and " & SearchName(3) & " = '" & SearchValue(3) & "'"
                strSQL = strSQL & " and " & SearchName(4) & " = '" & SearchValue(4) & "'"
                strSQL = strSQL & " and " & SearchName(5) & " = '" & SearchValue(5) & "'"
                strSQL = strSQL & " and " & SearchName(6) & " = '" & SearchValue(6) & "'"

                ' Each pass replaces tmpStr with the rows for the carton now being tried.
                tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSQL)

                Dim fieldStr As New Dictionary(Of String, String)
                Dim strItemGr As String
                Dim strItemCode As String
                Dim strStockLctn As String
                Dim strItemID As String
                Dim strItemInID As String
                Dim strItemInCode As String
                Dim strItemInCodeDisp As String
                Dim strPlanSerial As String
                Dim strBunkatuJ As String

                strItemGr = ""
                strItemCode = ""
                strStockLctn = ""
                strItemID = ""
                strItemInID = ""
                strItemInCode = ""
                strItemInCodeDisp = ""
                strPlanSerial = ""
                strBunkatuJ = ""

                ' i walks the result rows; intCnt counts only the rows matching both item group
                ' and ItemCode, and is compared with the requested index.
                Dim i As Integer = 0
                intCnt = 0
                ' An empty result for the current carton ends the whole function with -1 straight
                ' away; the carton is not stepped in that case.
                If tmpStr.Count > 0 Then
                    Do While FoundFlg = False
                        fieldStr = tmpStr(i)
                        Dim str1 As String = Nothing

                        '品目群コード
                        If fieldStr.TryGetValue("ItemGr", str1) Then
                            strItemGr = RTrim(str1)
                        End If
                        '品目コード
                        If fieldStr.TryGetValue("ItemCode", str1) Then
                            strItemCode = RTrim(str1)
                        End If
                        '置き場ロケーション１
                        If fieldStr.TryGetValue("StockLctn", str1) Then
                            strStockLctn = RTrim(str1)
                        End If
                        '品名ID
                        If fieldStr.TryGetValue("ItemID", str1) Then
                            strItemID = RTrim(str1)
                        End If
                        '品名インコードID
                        If fieldStr.TryGetValue("ItemInID", str1) Then
                            strItemInID = RTrim(str1)
                        End If
                        '品名インコード
                        If fieldStr.TryGetValue("ItemInCode", str1) Then
                            strItemInCode = RTrim(str1)
                        End If
                        '品名インコード表示用
                        If fieldStr.TryGetValue("ItemInCodeDisp", str1) Then
                            strItemInCodeDisp = RTrim(str1)
                        End If
                        '予定シリアル
                        If fieldStr.TryGetValue("PlanSerial", str1) Then
                            strPlanSerial = RTrim(str1)
                        End If
                        '備考2(分割数)
                        If fieldStr.TryGetValue("BunkatuJ", str1) Then
                            strBunkatuJ = RTrim(str1)
                        End If

                        ' Scanning stops at the first row that lacks the filter's item group or
                        ' ItemCode, so rows beyond it are never examined.
                        If SearchValue(0) = RTrim(strItemGr) And SearchValue(1) = RTrim(strItemCode) Then
                            ' intIndex is a 0-based position among the matching rows. Example:
                            ' with intIndex 2, the first two matches only raise intCnt and the
                            ' third one is loaded.
                            If intCnt = gstrctCALNOREX.intIndex Then
                                gstrctPPDisp.strItemCode = RTrim(strItemCode)
                                ' Characters 21 to 25 of the trimmed ItemCode are the carton part,
                                ' the same place where the filter appended strCrtnNo, so the
                                ' global carton number follows the row actually loaded.
                                gstrctPPDisp.strCrtnNo = Mid(RTrim(strItemCode), 21, 5)
                                strDispCode = strStockLctn
                                str = strDispCode.PadRight(5, " ")

                                gstrctPPDispPart.strLocation = RTrim(strStockLctn)
                                ' The stock location is split after its second character: "A1203"
                                ' gives Location1 "A1" and Location2 "203"; a location shorter
                                ' than three characters leaves Location2 empty.
                                gstrctPPDispPart.strLocation1 = RTrim(Mid(strStockLctn, 1, 2))
                                gstrctPPDispPart.strLocation2 = RTrim(Mid(strStockLctn, 3))


                                gstrctPPDispPart.strID = RTrim(strItemID)
                                gstrctPPDispPart.strItemCode = RTrim(strItemCode)
                                gstrctPPDispPart.strItemInID = RTrim(strItemInID)
                                gstrctPPDispPart.strItemInCode = RTrim(strItemInCode)
                                str = str & gstrctPPDispPart.strItemInCode

                                strItemInCodeDisp = RTrim(strItemInCodeDisp)
                                ' PartNoDisp keeps at most the first 12 characters of the display
                                ' code; CL takes characters 11-12 and Z takes character 13 of
                                ' ItemInCode, each trimmed, so a shorter code gives empty strings.
                                gstrctPPDispPart.strPartNoDisp = Mid(strItemInCodeDisp, 1, 12)
                                gstrctPPDispPart.strCL = RTrim(Mid(strItemInCode, 11, 2))
                                gstrctPPDispPart.strZ = RTrim(Mid(strItemInCode, 13, 1))
                                gstrctPPDispPart.strSerial = RTrim(strPlanSerial)
                                ' The row's BunkatuJ value becomes the pack quantity held for the
                                ' displayed part.
                                gstrctPPDispPart.strPackQty = RTrim(strBunkatuJ)
                                FoundFlg = True
                            End If
                            ' Counted for every matching row, including the one just loaded; after
                            ' a load, the While test ends the scan.
                            intCnt = intCnt + 1
                        Else
                            Exit Do
                        End If

                        i = i + 1
                        ' Ends the scan at the last row, so having fewer than intIndex+1 matches
                        ' leaves FoundFlg False.
                        If i = tmpStr.Count Then
                            Exit Do
                        End If
                    Loop
                Else
                    fSearchPackCP = -1
                    Exit Function
                End If

                If FoundFlg = False Then
                    ' Forward stepping is allowed while the carton is below characters 26-30 of
                    ' the item group code, and backward stepping while it is above characters
                    ' 21-25. Both comparisons are on text, which follows numeric order only for
                    ' zero-padded numbers of equal length.
                    If pintDirection = G_CONST_DIR_GOFORWARD And _
                    gstrctPPDisp.strCrtnNo < Mid(gstrctCALNOREX.strItemGr, 26, 5) Then
                        ' Steps the carton as a number and pads it back to five digits: "00009"
                        ' becomes 10 and then "00010". The index restarts at 0 so the next carton
                        ' is read from its first matching row.
                        gstrctPPDisp.strCrtnNo = CStr(CInt(gstrctPPDisp.strCrtnNo) + 1).PadLeft(5, "0")
                        gstrctCALNOREX.intIndex = 0
                    ElseIf pintDirection = G_CONST_DIR_GOBACKWARD And _
                    gstrctPPDisp.strCrtnNo > Mid(gstrctCALNOREX.strItemGr, 21, 5) Then
                        gstrctPPDisp.strCrtnNo = CStr(CInt(gstrctPPDisp.strCrtnNo) - 1).PadLeft(5, "0")
                        gstrctCALNOREX.intIndex = 0
                    Else
                        ' No step is possible, or the direction is neither constant, so the index
                        ' is cleared and the loop ends with FoundFlg False, which leads to the
                        ' fallback query.
                        gstrctCALNOREX.intIndex = 0
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop

            If FoundFlg = True Then
                ' In this module bNextCarton is only ever set to True and never cleared, so it
                ' reports a carton change since whoever last reset it.
                If gstrctPPDisp.strCrtnNo <> strCtnNo Then
                    gstrctPPDispPart.bNextCarton = True
                End If
                fSearchPackCP = 0
                Exit Try
            End If

            SearchValue(0) = gstrctCALNOREX.strItemGr
            ' Direction value 2 keeps the fallback on the current carton's ItemCode; any other
            ' value blanks ItemCode so the query runs on the item group alone.
            If pintDirection = 2 Then
                SearchValue(1) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
            Else
                SearchValue(1) = Space(30)
            End If

            SearchValue(2) = Space(5)
            SearchValue(3) = Space(5)
            SearchValue(4) = Space(5)
            SearchValue(5) = Space(30)
            SearchValue(6) = Space(6)

            ' The index is cleared so the next call starts again from the first matching row.
            gstrctCALNOREX.intIndex = 0

            ' Builds the same clause as the hand-written chain above: the loop variable i maps to
            ' array index i-1, and only the first term lacks the " and " prefix.
            For i As Integer = 1 To 7
                If i = 1 Then
                    strSQL = SearchName(i - 1) & " = '" & SearchValue(i - 1) & "'"
                Else
                    strSQL = strSQL & " and " & SearchName(i - 1) & " = '" & SearchValue(i - 1) & "'"
                End If
            Next

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSQL)

            Dim fieldStr2 As Dictionary(Of String, String)
            Dim strItemGr2 As String
            Dim strItemCode2 As String
            Dim strStockLctn2 As String
            Dim strItemID2 As String
            Dim strItemInID2 As String
            Dim strItemInCode2 As String
            Dim strItemInCodeDisp2 As String
            Dim strPlanSerial2 As String
            Dim strBunkatuJ2 As String
            Dim intCnt2 As Integer

            fieldStr2 = New Dictionary(Of String, String)
            strItemGr2 = ""
            strItemCode2 = ""
            strStockLctn2 = ""
            strItemID2 = ""
            strItemInID2 = ""
            strItemInCode2 = ""
            strItemInCodeDisp2 = ""
            strPlanSerial2 = ""
            strBunkatuJ2 = ""
            intCnt2 = 0

            ' An empty fallback result skips the scan and leads to -2.
            If tmpStr.Count > 0 Then
                Do While FoundFlg = False
                    fieldStr2 = tmpStr(intCnt2)
                    Dim str2 As String = Nothing

                    '品目群コード
                    If fieldStr2.TryGetValue("ItemGr", str2) Then
                        strItemGr2 = RTrim(str2)
                    End If
                    '品目コード
                    If fieldStr2.TryGetValue("ItemCode", str2) Then
                        strItemCode2 = RTrim(str2)
                    End If
                    '置き場ロケーション１
                    If fieldStr2.TryGetValue("StockLctn", str2) Then
                        strStockLctn2 = RTrim(str2)
                    End If
                    '品名ID
                    If fieldStr2.TryGetValue("ItemID", str2) Then
                        strItemID2 = RTrim(str2)
                    End If
                    '品名インコードID
                    If fieldStr2.TryGetValue("ItemInID", str2) Then
                        strItemInID2 = RTrim(str2)
                    End If
                    '品名インコード
                    If fieldStr2.TryGetValue("ItemInCode", str2) Then
                        strItemInCode2 = RTrim(str2)
                    End If
                    '品名インコード表示用
                    If fieldStr2.TryGetValue("ItemInCodeDisp", str2) Then
                        strItemInCodeDisp2 = RTrim(str2)
                    End If
                    '予定シリアル
                    If fieldStr2.TryGetValue("PlanSerial", str2) Then
                        strPlanSerial2 = RTrim(str2)
                    End If
                    '備考2(分割数)
                    If fieldStr2.TryGetValue("BunkatuJ", str2) Then
                        strBunkatuJ2 = RTrim(str2)
                    End If


                    ' For a direction other than 2, any row with the same item group qualifies;
                    ' for 2, the ItemCode must match as well. Only the first row can qualify,
                    ' because a mismatch exits the loop and a match sets FoundFlg, which ends it.
                    If (pintDirection <> 2 And SearchValue(0) = RTrim(strItemGr2)) _
                       Or (SearchValue(0) = RTrim(strItemGr2) And SearchValue(1) = RTrim(strItemCode2)) Then
                        gstrctPPDisp.strItemCode = RTrim(strItemCode2)
                        gstrctPPDisp.strCrtnNo = Mid(RTrim(strItemCode2), 21, 5)
                        strDispCode = strStockLctn2
                        str = strDispCode.PadRight(5, " ")


                        gstrctPPDispPart.strLocation = RTrim(strStockLctn2)
                        gstrctPPDispPart.strLocation1 = RTrim(Mid(strStockLctn2, 1, 2))
                        gstrctPPDispPart.strLocation2 = RTrim(Mid(strStockLctn2, 3))

                        gstrctPPDispPart.strID = RTrim(strItemID2)
                        gstrctPPDispPart.strItemCode = RTrim(strItemCode2)
                        gstrctPPDispPart.strItemInID = RTrim(strItemInID2)
                        gstrctPPDispPart.strItemInCode = RTrim(strItemInCode2)
                        str = str & gstrctPPDispPart.strItemInCode

                        strItemInCodeDisp2 = RTrim(strItemInCodeDisp2)
                        gstrctPPDispPart.strPartNoDisp = Mid(strItemInCodeDisp2, 1, 12)
                        gstrctPPDispPart.strCL = RTrim(Mid(strItemInCode2, 11, 2))
                        gstrctPPDispPart.strZ = RTrim(Mid(strItemInCode2, 13, 1))
                        gstrctPPDispPart.strSerial = RTrim(strPlanSerial2)
                        gstrctPPDispPart.strPackQty = RTrim(strBunkatuJ2)
                        FoundFlg = True
                    Else
                        Exit Do
                    End If

                    intCnt2 = intCnt2 + 1
                    If intCnt2 = tmpStr.Count Then
                        Exit Do
                    End If
                Loop
            End If

            If FoundFlg = True Then
                ' The same carton-change check as on the main path, made against the carton saved
                ' at entry.
                If gstrctPPDisp.strCrtnNo <> strCtnNo Then
                    gstrctPPDispPart.bNextCarton = True
                End If
                fSearchPackCP = 0
            Else
                ' Neither the carton search nor the fallback gave a row; intIndex has been cleared
                ' and strCrtnNo may have been stepped, while the other display fields keep their
                ' earlier values.
                fSearchPackCP = -2
            End If

        Catch ex As Exception
            '   エラーログ
            Call sErrLog(gAppName, _
                         "fSearchPackCP", ex.ToString)
            ' Logged and returned as the -1 set at entry.
            Exit Try
        End Try
    End Function

    ''' <summary>
    ''' Inserts one PACKCJ row built from the first row of tmpStrCP, taking the quantity from the
    ''' SerialNo field of the first tmpStrSTOCK row. intZeroFlg picks the variable fields: 0 copies
    ''' the row's own pack number, stock quantity and location; 1 and 3 mark missing stock with
    ''' PackQtyJ "00000" and location "?????"; any other value uses gstrctPPDispPart.strSerial.
    ''' Every value except Filler gets one trailing space before quoting. Returns 0 when a row is
    ''' written and -1 on zero affected rows or an exception; with tmpStrCP empty, nothing is
    ''' written and 0 is still returned.
    ''' </summary>
    Public Function fMakePackCJ(ByVal pstrKey As String, ByVal pstrKey2 As String, Optional ByVal intZeroFlg As Integer = 0) As Integer

        '----------------------------------------------------------------------
        '　機能：梱包指示データ登録
        '
        '　戻り値   0:正常終了
        '　　　　-1:エラー
        '----------------------------------------------------------------------
        Dim uFldVal(53) As String
        Dim uFldNam(53) As String
        ' Stays -1 unless execution reaches the end of the Try block.
        fMakePackCJ = -1
        Dim strPickFlg As String
        Dim strPackNonyuryo As String
        Dim strScanDate As String
        Dim strUserNo As String
        Dim strScanTime As String
        Dim strSerialNoP As String
        Dim strStotckLctn2 As String
        Try
            Dim dicRtn As New Dictionary(Of String, String)
            Dim strPackNo As String = ""
            Dim strStockLctn As String = ""
            Dim strPlanSerial As String = ""
            Dim strTempSerial As String = ""
            Dim strHandyNo As String = ""
            Dim strPicsType As String = ""
            Dim strCstmid As String = ""
            Dim strCstmCode As String = ""
            Dim strTrSectionId As String = ""
            Dim strTrSection As String = ""
            Dim strWKSumDate As String = ""
            Dim strProductDate As String = ""
            Dim strShift As String = ""
            Dim strLine As String = ""
            Dim strShelfNo As String = ""
            Dim strItemId As String = ""
            Dim strItemGr As String = ""
            Dim strItemCode As String = ""
            Dim strItemMCode As String = ""
            Dim strItemInID As String = ""
            Dim strItemInCode As String = ""
            Dim strPQtyP As String = ""
            Dim strQtyS As String = ""
            Dim strCenterCode As String = ""
            Dim strBhk As String = ""
            Dim strSortLctn1 As String = ""
            Dim strSortLctn2 As String = ""
            Dim strSortLctn3 As String = ""
            Dim strPairLctn As String = ""
            Dim strDispLctn As String = ""
            Dim strPartID As String = ""
            Dim strHosoYou As String = ""
            Dim strHosoTan As String = ""
            Dim strHosoZai As String = ""
            Dim strInz As String = ""
            Dim strSetDaisu As String = ""
            Dim strPalLctn As String = ""
            Dim strOffDate As String = ""
            Dim strOffTime As String = ""
            Dim strS6030 As String = ""
            Dim strPartName As String = ""
            Dim strItemCodeDisp As String = ""
            Dim strItemInCodeDisp As String = ""
            Dim sSQL As String = ""


            ' The caller must have filled tmpStrCP; its first row is the packing instruction being
            ' converted, and an empty list skips both the read and the insert.
            If tmpStrCP.Count > 0 Then
                dicRtn = tmpStrCP(0)
                Dim o As String = Nothing

                '荷造り№
                If dicRtn.TryGetValue("BunkatuJ", o) Then
                    ' The BunkatuJ column is read into strPackNo and later written both to
                    ' PackQtyJ and to BunkatuJ, while the PackNo column goes into strShelfNo; the
                    ' local names do not follow the column names.
                    strPackNo = RTrim(o)
                End If
                '置き場ロケーション１
                If dicRtn.TryGetValue("StockLctn", o) Then
                    strStockLctn = RTrim(o)
                End If
                '予定シリアル№
                If dicRtn.TryGetValue("PlanSerial", o) Then
                    strPlanSerial = RTrim(o)
                End If
                '一時シリアル№
                If dicRtn.TryGetValue("TempSerial", o) Then
                    strTempSerial = RTrim(o)
                End If
                '端末№
                If dicRtn.TryGetValue("HandyNo", o) Then
                    strHandyNo = RTrim(o)
                End If
                '主キー
                If dicRtn.TryGetValue("PicsType", o) Then
                    strPicsType = RTrim(o)
                End If
                '取引先
                If dicRtn.TryGetValue("Cstmid", o) Then
                    strCstmid = RTrim(o)
                End If
                '取引先コード
                If dicRtn.TryGetValue("CstmCode", o) Then
                    strCstmCode = RTrim(o)
                End If
                '取引先区分№
                If dicRtn.TryGetValue("TrSectionId", o) Then
                    strTrSectionId = RTrim(o)
                End If
                '取引先区分コード
                If dicRtn.TryGetValue("TrSection", o) Then
                    strTrSection = RTrim(o)
                End If
                '週集計日
                If dicRtn.TryGetValue("WKSumDate", o) Then
                    strWKSumDate = RTrim(o)
                End If
                '生産日
                If dicRtn.TryGetValue("ProductDate", o) Then
                    strProductDate = RTrim(o)
                End If
                'シフト
                If dicRtn.TryGetValue("Shift", o) Then
                    strShift = RTrim(o)
                End If
                'ライン
                If dicRtn.TryGetValue("Line", o) Then
                    strLine = RTrim(o)
                End If
                '棚№
                If dicRtn.TryGetValue("PackNo", o) Then
                    strShelfNo = RTrim(o)
                End If
                '品名ID
                If dicRtn.TryGetValue("ItemID", o) Then
                    strItemId = RTrim(o)
                End If
                '品目群コード
                If dicRtn.TryGetValue("ItemGr", o) Then
                    strItemGr = RTrim(o)
                End If
                '品目コード
                If dicRtn.TryGetValue("ItemCode", o) Then
                    strItemCode = RTrim(o)
                End If
                '品目コード予備
                If dicRtn.TryGetValue("ItemMCode", o) Then
                    strItemMCode = RTrim(o)
                End If
                '品名インコードID
                If dicRtn.TryGetValue("ItemInID", o) Then
                    strItemInID = RTrim(o)
                End If
                '品名インコード
                If dicRtn.TryGetValue("ItemInCode", o) Then
                    strItemInCode = RTrim(o)
                End If
                '梱包数量（梱包）
                If dicRtn.TryGetValue("PackQtyP", o) Then
                    strPQtyP = RTrim(o)
                End If
                'カートン詰める
                If dicRtn.TryGetValue("CaseQty", o) Then
                    strQtyS = RTrim(o)
                End If
                If dicRtn.TryGetValue("CenterCode", o) Then
                    strCenterCode = RTrim(o)
                End If
                'bhk
                If dicRtn.TryGetValue("Bhk", o) Then
                    strBhk = RTrim(o)
                End If
                'ソートロケーション１
                If dicRtn.TryGetValue("SortLctn1", o) Then
                    strSortLctn1 = RTrim(o)
                End If
                'ソートロケーション２
                If dicRtn.TryGetValue("SortLctn2", o) Then
                    strSortLctn2 = RTrim(o)
                End If
                'ソートロケーション３
                If dicRtn.TryGetValue("SortLctn3", o) Then
                    strSortLctn3 = RTrim(o)
                End If
                '組み合わせ置き場
                If dicRtn.TryGetValue("PairLctn", o) Then
                    strPairLctn = RTrim(o)
                End If
                '表示ロケーション
                If dicRtn.TryGetValue("DisplayLctn", o) Then
                    strDispLctn = RTrim(o)
                End If
                '予定シリアル№
                If dicRtn.TryGetValue("PlanSerial", o) Then
                    strPlanSerial = RTrim(o)
                End If
                '一時シリアル№
                If dicRtn.TryGetValue("TempSerial", o) Then
                    strTempSerial = RTrim(o)
                End If
                '部品№
                If dicRtn.TryGetValue("PartID", o) Then
                    strPartID = RTrim(o)
                End If
                '補充有りフラグ
                If dicRtn.TryGetValue("HosoYou", o) Then
                    strHosoYou = RTrim(o)
                End If
                '補充単数
                If dicRtn.TryGetValue("HosoTan", o) Then
                    strHosoTan = RTrim(o)
                End If
                '補充在庫数
                If dicRtn.TryGetValue("HosoZai", o) Then
                    strHosoZai = RTrim(o)
                End If
                'イン数
                If dicRtn.TryGetValue("Inz", o) Then
                    strInz = RTrim(o)
                End If
                'セット台数
                If dicRtn.TryGetValue("SetDaisu", o) Then
                    strSetDaisu = RTrim(o)
                End If
                'パレットロケーション
                If dicRtn.TryGetValue("PalLctn", o) Then
                    strPalLctn = RTrim(o)
                End If
                'オフデート
                If dicRtn.TryGetValue("OffDate", o) Then
                    strOffDate = RTrim(o)
                End If
                'オフタイム
                If dicRtn.TryGetValue("OffTime", o) Then
                    strOffTime = RTrim(o)
                End If
                'S6030
                If dicRtn.TryGetValue("S6030", o) Then
                    strS6030 = RTrim(o)
                End If
                '部品名
                If dicRtn.TryGetValue("PartName", o) Then
                    strPartName = RTrim(o)
                End If
                '品番
                If dicRtn.TryGetValue("ItemCodeDisp", o) Then
                    strItemCodeDisp = RTrim(o)
                End If
                '品目コード表示用
                If dicRtn.TryGetValue("ItemInCodeDisp", o) Then
                    strItemInCodeDisp = RTrim(o)
                End If


                'ロケーションクラスのSerialNoは、梱包使用数量が設定されている
                Dim strQty As String = ""
                ' With tmpStrSTOCK empty, strQty stays empty, and intZeroFlg 0 then writes a blank
                ' SerialNo.
                If tmpStrSTOCK.Count > 0 Then
                    dicRtn = tmpStrSTOCK(0)
                    o = Nothing
                    strQty = ""
                    '個数
                    If dicRtn.TryGetValue("SerialNo", o) Then
                        strQty = RTrim(o)
                    End If
                End If

                ' 0 is the normal case. Flags 1 and 3 share the no-stock values and differ only in
                ' the serial: 3 reuses the planned serial, and 1 takes fGetNewSerialNo's result
                ' for the temp serial and left-pads it with zeros to six characters, so "42"
                ' becomes "000042".
                Select Case intZeroFlg
                    Case 0
                        '正常時
                        strPackNonyuryo = strPackNo
                        strSerialNoP = strQty
                        ' PickFlag is "7" on every branch of this Select, so the flag decides only
                        ' the quantity, serial and location fields.
                        strPickFlg = "7"
                        strStotckLctn2 = strStockLctn

                    Case 1, 3
                        '在庫無
                        strPackNonyuryo = "00000"
                        If intZeroFlg = 3 Then
                            strSerialNoP = strPlanSerial
                        Else
                            strSerialNoP = fGetNewSerialNo(strTempSerial).PadLeft(6, "0")
                        End If

                        strPickFlg = "7"
                        ' With no stock, the placeholder "?????" is written into StockLctn.
                        strStotckLctn2 = "?????"

                    Case Else
                        'その他遅れ
                        strPackNonyuryo = strPackNo
                        ' Any other flag takes the serial from the part currently held in
                        ' gstrctPPDispPart rather than from the stock row.
                        strSerialNoP = gstrctPPDispPart.strSerial
                        strPickFlg = "7"
                        strStotckLctn2 = strStockLctn
                End Select


                '読込日と読込時間
                strScanDate = fgetDefaultDate("")
                ' StartDate, StartTime, EndDate and EndTime below call fgetDefaultDate and
                ' fgetDefaultTime again, so those fields come from separate calls and not from
                ' these two variables.
                strScanTime = fgetDefaultTime("")


                'ユーザーナンバーをセット
                strUserNo = gstrctKDHT.strUserNo

                'フィールド名を作る
                uFldNam(0) = "HandyNo"       '端末№
                ' uFldNam and uFldVal are parallel: slot N names a column and holds its value, 54
                ' slots from 0 to 53, and the INSERT lists them in this order.
                uFldVal(0) = strHandyNo & " "
                uFldNam(1) = "PicsType"      '主キー
                uFldVal(1) = strPicsType & " "
                uFldNam(2) = "Cstmid"        '取引先
                uFldVal(2) = strCstmid & " "
                uFldNam(3) = "CstmCode"      '取引先コード
                uFldVal(3) = strCstmCode & " "
                uFldNam(4) = "TrSectionId"   '取引先区分№
                uFldVal(4) = strTrSectionId & " "
                uFldNam(5) = "TrSection"     '取引先区分コード
                uFldVal(5) = strTrSection & " "
                uFldNam(6) = "PickFlag"      'ピックフラグ
                uFldVal(6) = strPickFlg & " "
                uFldNam(7) = "WKSumDate"     '週集計日
                uFldVal(7) = strWKSumDate & " "
                uFldNam(8) = "ProductDate"   '生産日
                uFldVal(8) = strProductDate & " "
                uFldNam(9) = "Shift"         'シフト
                uFldVal(9) = strShift & " "
                uFldNam(10) = "Line"         'ライン
                uFldVal(10) = strLine & " "
                uFldNam(11) = "PackNo"       '棚№
                uFldVal(11) = strShelfNo & " "
                uFldNam(12) = "ItemID"       '品名ID
                uFldVal(12) = strItemId & " "
                uFldNam(13) = "ItemGr"       '品目群コード
                uFldVal(13) = strItemGr & " "
                uFldNam(14) = "ItemCode"     '品目コード
                uFldVal(14) = strItemCode & " "
                uFldNam(15) = "ItemMCode"    '品目コード予備
                uFldVal(15) = strItemMCode & " "

                uFldNam(16) = "ItemCodeDisp"        '品番
                uFldVal(16) = strItemCodeDisp & " "

                uFldNam(17) = "ItemInID"     '品名インコードID
                uFldVal(17) = strItemInID & " "
                uFldNam(18) = "ItemInCode"   '品名インコード
                uFldVal(18) = strItemInCode & " "
                uFldNam(19) = "ItemInCodeDisp"    '品目コード表示用
                uFldVal(19) = strItemInCodeDisp & " "
                uFldNam(20) = "PackQtyP"     '梱包数量（梱包）
                uFldVal(20) = strPQtyP & " "

                uFldNam(21) = "PackQtyJ"           '梱包数量（その他）
                uFldVal(21) = strPackNonyuryo & " "

                uFldNam(22) = "CaseQty"      'カートン詰める
                uFldVal(22) = strQtyS & " "
                uFldNam(23) = "CenterCode"   'センターコード
                uFldVal(23) = strCenterCode & " "
                uFldNam(24) = "Bhk"          'bhk
                uFldVal(24) = strBhk & " "
                uFldNam(25) = "SortLctn1"    'ソートロケーション１
                uFldVal(25) = strSortLctn1 & " "
                uFldNam(26) = "SortLctn2"    'ソートロケーション２
                uFldVal(26) = strSortLctn2 & " "
                uFldNam(27) = "SortLctn3"    'ソートロケーション３
                uFldVal(27) = strSortLctn3 & " "
                uFldNam(28) = "DisplayLctn"  '表示ロケーション
                uFldVal(28) = strDispLctn & " "
                uFldNam(29) = "PairLctn"     '組み合わせ置き場
                uFldVal(29) = strPairLctn & " "
                uFldNam(30) = "StockLctn"    '置き場ロケーション１
                uFldVal(30) = strStotckLctn2 & " "
                ' Only intZeroFlg 1 writes the newly obtained serial into PlanSerial; flag 3 and
                ' the other flags keep the instruction's own planned serial.
                If intZeroFlg = "1" Then
                    uFldNam(31) = "PlanSerial"   '予定シリアル№
                    uFldVal(31) = strSerialNoP & " "
                Else
                    uFldNam(31) = "PlanSerial"   '予定シリアル№
                    uFldVal(31) = strPlanSerial & " "
                End If

                ' SerialNo carries the value chosen by intZeroFlg above: the stock quantity for 0,
                ' the new or planned serial for 1 and 3, and the displayed part's serial
                ' otherwise.
                uFldNam(32) = "SerialNo"         '品名ロケシリアル
                uFldVal(32) = strSerialNoP & " "
                uFldNam(33) = "TempSerial"   '一時シリアル№
                uFldVal(33) = strTempSerial & " "
                uFldNam(34) = "ScanDate"     '読込日
                uFldVal(34) = strScanDate & " "
                uFldNam(35) = "ScanTime"     '読込時間
                uFldVal(35) = strScanTime & " "
                uFldNam(36) = "UserNo"       '担当者№
                uFldVal(36) = strUserNo & " "
                uFldNam(37) = "StartDate"    '作業開始日付
                uFldVal(37) = fgetDefaultDate("") & " "
                uFldNam(38) = "StartTime"    '作業開始時間
                uFldVal(38) = fgetDefaultTime("") & " "
                uFldNam(39) = "EndDate"      '作業終了日付
                uFldVal(39) = fgetDefaultDate("") & " "
                uFldNam(40) = "EndTime"      '作業終了時間
                uFldVal(40) = fgetDefaultTime("") & " "
                uFldNam(41) = "PartID"       '部品№
                uFldVal(41) = strPartID & " "
                uFldNam(42) = "HosoYou"      '補充有りフラグ
                uFldVal(42) = strHosoYou & " "
                uFldNam(43) = "HosoTan"      '補充単数
                uFldVal(43) = strHosoTan & " "
                uFldNam(44) = "HosoZai"      '補充在庫数
                uFldVal(44) = strHosoZai & " "
                uFldNam(45) = "Inz"          'イン数
                uFldVal(45) = strInz & " "
                uFldNam(46) = "SetDaisu"     'セット台数
                uFldVal(46) = strSetDaisu & " "
                uFldNam(47) = "PalLctn"      'パレットロケーション
                uFldVal(47) = strPalLctn & " "
                uFldNam(48) = "OffDate"      'オフデート
                uFldVal(48) = strOffDate & " "
                uFldNam(49) = "OffTime"      'オフタイム
                uFldVal(49) = strOffTime & " "
                uFldNam(50) = "S6030"        'S6030
                uFldVal(50) = strS6030 & " "
                uFldNam(51) = "PartName"     '部品名
                uFldVal(51) = strPartName & " "
                uFldNam(52) = "BunkatuJ"     '分割数
                uFldVal(52) = strPackNo & " "
                uFldNam(53) = "Filler"        '予備
                ' Filler is the only value without a trailing space: it is exactly 107 spaces.
                uFldVal(53) = Space(107)

                '   コマンド構文
                sSQL = "INSERT INTO PACKCJ ("
                ' Column list: each name is followed by a comma, then the trailing comma is
                ' trimmed before " ) VALUES (" is appended.
                For i As Integer = 0 To 53
                    sSQL = sSQL & uFldNam(i) & ","
                Next i
                sSQL = sSQL.TrimEnd(","c) & " ) VALUES ("

                ' Each value is wrapped in single quotes and separated by commas, with no comma
                ' after the last, giving INSERT INTO PACKCJ (HandyNo,PicsType,...,Filler ) VALUES
                ' ('..','..',...,'...').
                For i As Integer = 0 To 53
                    If i <> 53 Then
                        sSQL = sSQL & "'" & uFldVal(i) & "',"
                    Else
                        sSQL = sSQL & "'" & uFldVal(i) & "'"
                    End If
                Next i
                sSQL = sSQL & ")"

                affected_rows = dbClient.Execute(sSQL)
                ' Zero affected rows is logged with the text "Error" and leaves the result at -1.
                If affected_rows = 0 Then
                    Call sErrLog(gAppName, "fMakePackCJ", "Error")
                    Exit Try
                End If
            End If

            ' Reached after a successful insert, and also when tmpStrCP had no rows.
            fMakePackCJ = 0
        Catch ex As Exception
            '   エラーログ
            Call sErrLog(gAppName, _
                         "fMakePackCJ", ex.ToString)
            Exit Try
        End Try

    End Function

    ''' <summary>
    ''' Moves the ZaikoStatus of the STOCK rows involved in a packing step, choosing the moves from
    ''' intZeroFlg and from the statuses read through fGetStockStatus. The planned serial comes from
    ''' the first tmpStrCJ row for KEY03 or UPD_KEY03, or from the first tmpStrCP row for KEY01, and
    ''' the actual serial comes from the first tmpStrSTOCK row. Comparing the two decides whether
    ''' instruction and stock refer to the same serial. Returns the code of the last step run, with
    ''' 0 meaning success; this function has no Try block of its own.
    ''' </summary>
    Public Function fUpdateStock(ByVal pstrKey As String, ByVal pstrKey2 As String, _
                                 ByVal intZeroFlg As Integer, Optional ByVal pbTranSw As Boolean = True)

        '----------------------------------------------------------------------
        '　機能：在庫データ更新
        '
        '　備考：出荷作業TBLの選択
        '
        '　引数：pstrKey    【I】     レコードキー
        '　　　  Status　　【I】     更新する在庫状態
        '　戻り値：   0:正常終了
        '　　　　　　-1:エラー
        '　　　　　　-2:データ無し
        '----------------------------------------------------------------------

        Dim strStatus As String
        ' Paths that leave through Exit Function return this -1; all other paths return intRtn.
        fUpdateStock = -1

        '在庫状態チェック
        '状態:
        '   007:移動
        '        在庫移動
        '        品名ロケで見てないのに、在庫を動かされている。（ヘルプ？）バーコードラベルを印字し、2重梱包（KE06：ピックフラグのみ更新、KE21：在庫状態を7に更新）
        '    029:戻
        '        KE21は3に更新、KE20で5に更新
        '        KE22で再度3に戻すときは、ファイルをコピー（品目OR？？？）
        '    120:出荷
        '        KE21：在庫状態を7に更新、KE20で5に更新
        'その他遅れ
        '        KE21：在庫状態を7に更新、KE20で5に更新
        Dim strPlanSerial As String
        Dim strSerialNo As String
        Dim dicStock As New Dictionary(Of String, String)
        strPlanSerial = ""
        strSerialNo = ""

        ' With pbTranSw False, both serials stay empty and compare equal, so for flags other than
        ' 1, 2 and 4 the same-serial path is taken.
        If pbTranSw Then
            If pstrKey = "KEY03" OrElse pstrKey = "UPD_KEY03" Then
                If tmpStrCJ.Count > 0 Then
                    dicStock = tmpStrCJ(0)
                    Dim o As String = Nothing

                    '予定シリアル№
                    If dicStock.TryGetValue("PlanSerial", o) Then
                        ' The serials are kept untrimmed, so trailing spaces count when the two
                        ' are compared below.
                        strPlanSerial = o
                    End If
                End If
            ElseIf pstrKey = "KEY01" Then
                If tmpStrCP.Count > 0 Then
                    dicStock = tmpStrCP(0)
                    Dim o As String = Nothing

                    '予定シリアル№
                    If dicStock.TryGetValue("PlanSerial", o) Then
                        strPlanSerial = o
                    End If
                End If
            End If

            '品名ロケーション
            If tmpStrSTOCK.Count > 0 Then
                dicStock = tmpStrSTOCK(0)
                Dim o As String = Nothing

                'シリアルNo
                If dicStock.TryGetValue("SerialNo", o) Then
                    strSerialNo = o
                End If
            End If
        End If
        Dim intRtn As Integer
        intRtn = -1

        Dim strCodeKEY03 As String
        Dim strCodeKEY02 As String
        ' KEY03 holds the instruction's planned serial and KEY02 the stock row's serial; equality
        ' selects the same-serial branch.
        strCodeKEY03 = strPlanSerial
        strCodeKEY02 = strSerialNo

        ' Flag 4: a stock status of 5 or 3 is moved to 7; any other status, including the "-1"
        ' that fGetStockStatus leaves when no row matches, returns -1.
        If intZeroFlg = 4 Then
            '不足指示が取り消された場合

            '在庫状態チェック（処理中のキーの在庫データを参照)
            intRtn = fGetStockStatus(strStatus, pstrKey2, 2)
            ' A failed status read returns at once with the -1 set at entry.
            If intRtn <> 0 Then
                Exit Function
            End If

            '在庫状態にて分岐
            If strStatus = "5" OrElse strStatus = "3" Then
                'ST20レコードの在庫状態を"7"にする
                intRtn = fUpdStock(pstrKey2, "7", 2)
            Else
                intRtn = -1
            End If
        ElseIf intZeroFlg = 1 Then
            '在庫無しの場合

            '在庫状態チェック（処理中のキーの在庫データを参照)
            intRtn = fGetStockStatus(strStatus, pstrKey2, 2)
            ' In the no-stock case, status 5 is put back to 3; any other status goes to
            ' fFreeZaikoStatus with mode 0, and that call's code becomes the result.
            If intRtn <> 0 Then
                Exit Function
            End If

            '在庫状態にて分岐
            If strStatus = "5" Then
                '在庫状態が「5：出」の場合は、在庫状態を「3：有」に戻す
                intRtn = fUpdStock(pstrKey2, "3", 2)
            Else

                'ロケーション更新
                intRtn = fFreeZaikoStatus(pstrKey2, 0)
            End If
        ElseIf intZeroFlg = 2 Then

            '在庫状態チェック（処理中のキーの在庫データを参照)
            intRtn = fGetStockStatus(strStatus, pstrKey2, 2)
            ' Flag 2: status 5 becomes 7, and status 7 goes to fFreeZaikoStatus with mode 1. Any
            ' other status writes nothing, and the 0 from the status read is returned.
            If intRtn <> 0 Then
                Exit Function
            End If

            '在庫状態にて分岐
            If strStatus = "5" Then
                'ST20レコードの在庫状態を"7"にする
                intRtn = fUpdStock(pstrKey2, "7", 2)
            ElseIf strStatus = "7" Then
                'ロケーション更新
                intRtn = fFreeZaikoStatus(pstrKey2, 1)
            End If
        Else
            '不足指示でない場合
            '　・予定シリアルNoと品名ロケーションのシリアルNoが同じ場合、品名ロケーションの在庫状態にてST20レコードの在庫状態を更新
            '　　在庫状態「3：有」の場合
            '　　　→移動指示が取り消されたケース
            '　　　　・ST20レコードの在庫状態を「7」に更新
            '　　　　・ロケーションマスタを2重梱包にする
            '　　在庫状態「5：出」の場合
            '　　　→引当において在庫を3にして、それをもう一度ピック指示したケース
            '　　　　・ST20レコードの在庫状態を「7」に更新
            '　・予定シリアルNoと品名ロケーションのシリアルNoが違う場合は下記
            '　　DB更新:在庫状態チェック（品名ロケと梱包先の両方）
            '　　更新する在庫状態
            '　　　梱包先:下3桁　在庫状態＝3　品名ロケ在庫状態＝5
            '　　　品名ロケ:下3桁　在庫状態＝7　梱包先在庫状態＝3
            '　　　　上記以外はエラー
            If strCodeKEY03 = strCodeKEY02 Then
                '在庫状態チェック（処理中のキーの在庫データを参照)
                intRtn = fGetStockStatus(strStatus, pstrKey2, 2)
                ' Same serial: status 3 is first passed to fFreeZaikoStatus with mode 0, then
                ' statuses 3 and 5 are set to 7. The fFreeZaikoStatus code is replaced by the
                ' fUpdStock result, so only the status write decides the outcome; any other status
                ' returns -1.
                If intRtn <> 0 Then
                    Exit Function
                End If

                '在庫状態にて分岐
                If strStatus = "3" Then
                    'ロケーション更新
                    intRtn = fFreeZaikoStatus(pstrKey2, 0)
                End If
                If strStatus = "5" OrElse strStatus = "3" Then
                    'ST20レコードの在庫状態を"7"にする
                    intRtn = fUpdStock(pstrKey2, "7", 2)
                Else
                    intRtn = -1
                End If

            Else

                ' Different serials: the stock row's status is read first (pintFlag 2, keys from
                ' tmpStrSTOCK), then the status of the row addressed by the instruction's
                ' ItemInID, ItemInCode and PlanSerial (pintFlag 1, keys from tmpStrCP).
                Dim strStatus_P2 As String
                '在庫状態チェック
                intRtn = fGetStockStatus(strStatus_P2, pstrKey2, 2) '梱包先が実在庫キー
                If intRtn <> 0 Then
                    Exit Function
                End If

                intRtn = fGetStockStatus(strStatus, pstrKey, 1) '品名ロケが実在庫キー
                If intRtn <> 0 Then
                    Exit Function
                End If

                '在庫状態にて分岐(処理中のキーの在庫状態)
                Select Case strStatus
                    ' Instruction row at 5 with stock row at 3: the instruction row goes back to
                    ' 3, and only if that succeeds is the stock row set to 7. With the stock row
                    ' at 5, only the stock row moves to 7. Example: status pairs (5, 3) lead to
                    ' two writes, (5, 5) to one, and (5, 7) to -1.
                    Case "5"
                        '品名ロケーションの在庫状態が5ならば
                        If strStatus_P2 = "3" Then
                            'ロケーション更新
                            intRtn = fUpdStock(pstrKey, "3", 1)
                            'ST20レコードの在庫状態を"7"にする
                            If intRtn = 0 Then intRtn = fUpdStock(pstrKey2, "7", 2)
                        ElseIf strStatus_P2 = "5" Then
                            'ST20レコードの在庫状態を"7"にする
                            intRtn = fUpdStock(pstrKey2, "7", 2)
                        Else
                            '上記以外はエラー
                            intRtn = -1
                        End If
                    ' Instruction row at 3 or 7 with stock row at 3: fFreeZaikoStatus runs first,
                    ' and the stock row becomes 7 only when it returns 0. With the stock row at 5,
                    ' the stock row becomes 7 directly; anything else is -1.
                    Case "3", "7"
                        If strStatus_P2 = "3" Then
                            'ロケーション更新
                            intRtn = fFreeZaikoStatus(pstrKey2, 0)
                            'ST20レコードの在庫状態を"7"にする
                            If intRtn = 0 Then intRtn = fUpdStock(pstrKey2, "7", 2)
                        ElseIf strStatus_P2 = "5" Then
                            'ST20レコードの在庫状態を"7"にする
                            intRtn = fUpdStock(pstrKey2, "7", 2)
                        Else
                            '上記以外はエラー
                            intRtn = -1
                        End If
                    ' Instruction statuses other than 3, 5 and 7 are errors, including the "-1"
                    ' left when no row matched.
                    Case Else
                        '上記以外はエラー
                        intRtn = -1
                End Select
            End If
        End If

        ' The caller receives the code of the last check or write attempted.
        fUpdateStock = intRtn

    End Function


    ''' <summary>
    ''' Reads the ZaikoStatus of one STOCK row whose keys come from a row already in memory.
    ''' pintFlag 1 uses the first tmpStrCP row, with its ItemInID, ItemInCode and PlanSerial used as
    ''' Itemid, ItemCode and SerialNo; any other value uses the first tmpStrSTOCK row's own Itemid,
    ''' ItemCode and SerialNo. The first five keys, PicsType to Bhk, come from the same row either
    ''' way. When the row found does not match every key, strStatus stays "-1" while the function
    ''' still returns 0; -1 comes only from an empty result or an exception.
    ''' </summary>
    Public Function fGetStockStatus(ByRef strStatus As String, ByVal pstrKey As String, _
                                    ByVal pintFlag As Integer) As Integer

        '----------------------------------------------------------------------
        '　機能：在庫状態データの在庫状態を返す
        '
        '　引数：strStatus：   【O】　在庫状態
        '　　　  pstrKey：    【I】    レコードキー
        '　　　　pintFlag:1:品名ロケーション
        '　　　　　　　　2：上記以外
        '　戻り値：   0:正常終了
        '　　　　　　-1:エラー
        '----------------------------------------------------------------------
        Dim SearchName(7) As String
        Dim SearchValue(7) As String
        ' Sentinel status kept when no matching row is confirmed; the callers' branches treat it
        ' as an unexpected status.
        strStatus = "-1"
        fGetStockStatus = -1

        Dim dicRtn As New Dictionary(Of String, String)
        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strItemInID As String
        Dim strItemInCode As String
        Dim strPlanSerial As String
        Dim strItemID As String
        Dim strItemCode As String
        Dim strSerialNo As String

        ' For pintFlag other than 1, both lists must hold a row: tmpStrCP gates the block and
        ' tmpStrSTOCK supplies the values.
        If tmpStrCP.Count > 0 Then
            dicRtn = If(pintFlag = 1, tmpStrCP(0), tmpStrSTOCK(0))
            Dim o As String = Nothing
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strCenterCode = ""
            strBhk = ""
            strItemInID = ""
            strItemInCode = ""
            strPlanSerial = ""
            strItemID = ""
            strItemCode = ""
            strSerialNo = ""

            '主キー
            If dicRtn.TryGetValue("PicsType", o) Then
                strPicsType = o
            End If
            '取引先
            If dicRtn.TryGetValue("Cstmid", o) Then
                strCstmid = o
            End If
            '取引先コード
            If dicRtn.TryGetValue("CstmCode", o) Then
                strCstmCode = o
            End If
            'センターコード
            If dicRtn.TryGetValue("CenterCode", o) Then
                strCenterCode = o
            End If
            '番組区分
            If dicRtn.TryGetValue("Bhk", o) Then
                strBhk = o
            End If
            '品名インコードID
            If dicRtn.TryGetValue("ItemInID", o) Then
                strItemInID = o
            End If
            '品名インコード
            If dicRtn.TryGetValue("ItemInCode", o) Then
                strItemInCode = o
            End If
            '予定シリアルNo
            If dicRtn.TryGetValue("PlanSerial", o) Then
                strPlanSerial = o
            End If
            '品名ID
            If dicRtn.TryGetValue("Itemid", o) Then
                strItemID = o
            End If
            '品番
            If dicRtn.TryGetValue("ItemCode", o) Then
                strItemCode = o
            End If
            'シリアルNo
            If dicRtn.TryGetValue("SerialNo", o) Then
                strSerialNo = o
            End If
            '検索条件セット
            '主キー
            SearchName(0) = "PicsType"
            SearchValue(0) = RTrim(strPicsType)
            '取引先
            SearchName(1) = "Cstmid"
            SearchValue(1) = RTrim(strCstmid)
            '取引先コード
            SearchName(2) = "CstmCode"
            SearchValue(2) = RTrim(strCstmCode)
            'センターコード
            SearchName(3) = "CenterCode"
            SearchValue(3) = RTrim(strCenterCode)
            '番組区分
            SearchName(4) = "Bhk"
            SearchValue(4) = RTrim(strBhk)
            ' The flag changes only where the last three values come from; the column names stay
            ' Itemid, ItemCode and SerialNo in both cases.
            If pintFlag = 1 Then
                '品名ID（品名ロケーション）
                SearchName(5) = "Itemid"
                SearchValue(5) = RTrim(strItemInID)
                '品目コード（品名ロケーション）
                SearchName(6) = "ItemCode"
                SearchValue(6) = RTrim(strItemInCode)
                'シリアルNo（品名ロケーション）
                SearchName(7) = "SerialNo"
                SearchValue(7) = RTrim(strPlanSerial)
            Else
                '品名ID
                SearchName(5) = "Itemid"
                SearchValue(5) = RTrim(strItemID)
                '品目コード
                SearchName(6) = "ItemCode"
                SearchValue(6) = RTrim(strItemCode)
                'シリアルNo
                SearchName(7) = "SerialNo"
                SearchValue(7) = RTrim(strSerialNo)
            End If
        End If
        Try
            Dim strSQL As String
            strSQL = ""
            strSQL = SearchName(0) & " = '" & SearchValue(0) & "'"
            strSQL = strSQL & " and " & SearchName(1) & " = '" & SearchValue(1) & "'"
            strSQL = strSQL & " and " & SearchName(2) & " = '" & SearchValue(2) & "'"
            strSQL = strSQL & " and " & SearchName(3) & " = '" & SearchValue(3) & "'"
            strSQL = strSQL & " and " & SearchName(4) & " = '" & SearchValue(4) & "'"
            strSQL = strSQL & " and " & SearchName(5) & " = '" & SearchValue(5) & "'"
            strSQL = strSQL & " and " & SearchName(6) & " = '" & SearchValue(6) & "'"
            strSQL = strSQL & " and " & SearchName(7) & " = '" & SearchValue(7) & "'"

            ' The filter values are already trimmed; the first returned row is checked against
            ' them again below.
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strSQL)

            Dim dicRtn2 As New Dictionary(Of String, String)
            Dim str2 As String
            Dim strPicsType2 As String
            Dim strCstmid2 As String
            Dim strCstmCode2 As String
            Dim strCenterCode2 As String
            Dim strBhk2 As String
            Dim strLocation As String
            Dim strItemID2 As String
            Dim strItemCode2 As String
            Dim strZaikoStatus As String
            Dim strSerialNo2 As String

            If tmpStr.Count > 0 Then
                dicRtn2 = tmpStr(0)

                str2 = Nothing
                strPicsType2 = Nothing
                strCstmid2 = Nothing
                strCstmCode2 = Nothing
                strCenterCode2 = Nothing
                strBhk2 = Nothing
                strLocation = Nothing
                strItemID2 = Nothing
                strItemCode2 = Nothing
                strZaikoStatus = Nothing
                strSerialNo2 = Nothing

                '主キー
                If dicRtn2.TryGetValue("PicsType", str2) Then
                    strPicsType2 = RTrim(str2)
                End If
                '取引先
                If dicRtn2.TryGetValue("Cstmid", str2) Then
                    strCstmid2 = RTrim(str2)
                End If
                '取引先コード
                If dicRtn2.TryGetValue("CstmCode", str2) Then
                    strCstmCode2 = RTrim(str2)
                End If
                'センターコード
                If dicRtn2.TryGetValue("CenterCode", str2) Then
                    strCenterCode2 = RTrim(str2)
                End If
                '番組区分
                If dicRtn2.TryGetValue("Bhk", str2) Then
                    strBhk2 = RTrim(str2)
                End If
                '置き場所
                If dicRtn2.TryGetValue("Location", str2) Then
                    strLocation = RTrim(str2)
                End If
                '品名ID
                If dicRtn2.TryGetValue("Itemid", str2) Then
                    strItemID2 = RTrim(str2)
                End If
                '品名コード
                If dicRtn2.TryGetValue("ItemCode", str2) Then
                    strItemCode2 = RTrim(str2)
                End If
                '在庫状態
                If dicRtn2.TryGetValue("ZaikoStatus", str2) Then
                    strZaikoStatus = RTrim(str2)
                End If
                'シリアルNo
                If dicRtn2.TryGetValue("SerialNo", str2) Then
                    strSerialNo2 = RTrim(str2)
                End If

                ' The status is copied out only when all eight keys equal the trimmed row values;
                ' otherwise strStatus keeps "-1" while the function still reaches 0.
                If SearchValue(0) = RTrim(strPicsType2) And SearchValue(1) = RTrim(strCstmid2) _
                   And SearchValue(2) = RTrim(strCstmCode2) And SearchValue(3) = RTrim(strCenterCode2) _
                    And SearchValue(4) = RTrim(strBhk2) And SearchValue(5) = RTrim(strItemID2) _
                   And SearchValue(6) = RTrim(strItemCode2) And SearchValue(7) = RTrim(strSerialNo2) Then
                    '在庫状態
                    strStatus = RTrim(strZaikoStatus)
                End If
            Else
                ' No rows: the Try block is left before the result is set, so -1 is returned.
                Exit Try
            End If

            fGetStockStatus = 0
        Catch ex As Exception
            '   エラーログ
            Call sErrLog(gAppName, _
                         "fGetStockStatus", ex.ToString)
            ' The exception is logged and -1 is returned.
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Sets ZaikoStatus to Status on the STOCK row addressed the same way as in fGetStockStatus:
    ''' pintFlag 1 takes the keys from the first tmpStrCP row, using its ItemInID, ItemInCode and
    ''' PlanSerial, and any other value takes them from the first tmpStrSTOCK row. Status is written
    ''' exactly as given. Returns 0 when at least one row changed, and -1 when none did or an
    ''' exception occurred. Example: fUpdStock(key, "7", 2) sets the row named by tmpStrSTOCK(0) to
    ''' 7.
    ''' </summary>
    Public Function fUpdStock(ByVal pstrKey As String, ByVal Status As String, ByVal pintFlag As Integer) As Integer

        '----------------------------------------------------------------------
        '　機能：在庫状態データ更新
        '
        '　引数：Status       【I】     更新する在庫状態
        '　　　  pstrKey：    【I】    レコードキー
        '　　　　pintFlag:1:品名ロケーション
        '　　　　　　　　2：上記以外
        '　戻り値：   0:正常終了
        '　　　　　　-1:エラー
        '----------------------------------------------------------------------
        Dim SearchName(7) As String
        Dim SearchValue(7) As String
        fUpdStock = -1

        Dim dicRtn As New Dictionary(Of String, String)
        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strItemInID As String
        Dim strItemInCode As String
        Dim strPlanSerial As String
        Dim strItemID As String
        Dim strItemCode As String
        Dim strSerialNo As String

        If tmpStrCP.Count > 0 Then
            ' The same precondition as fGetStockStatus applies: tmpStrCP must be non-empty even
            ' when the keys come from tmpStrSTOCK.
            dicRtn = If(pintFlag = 1, tmpStrCP(0), tmpStrSTOCK(0))
            Dim o As String = Nothing
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strCenterCode = ""
            strBhk = ""
            strItemInID = ""
            strItemInCode = ""
            strPlanSerial = ""
            strItemID = ""
            strItemCode = ""
            strSerialNo = ""

            '主キー
            If dicRtn.TryGetValue("PicsType", o) Then
                strPicsType = o
            End If
            '取引先
            If dicRtn.TryGetValue("Cstmid", o) Then
                strCstmid = o
            End If
            '取引先コード
            If dicRtn.TryGetValue("CstmCode", o) Then
                strCstmCode = o
            End If
            'センターコード
            If dicRtn.TryGetValue("CenterCode", o) Then
                strCenterCode = o
            End If
            '番組区分
            If dicRtn.TryGetValue("Bhk", o) Then
                strBhk = o
            End If
            '品名インコードID
            If dicRtn.TryGetValue("ItemInID", o) Then
                strItemInID = o
            End If
            '品名インコード
            If dicRtn.TryGetValue("ItemInCode", o) Then
                strItemInCode = o
            End If
            '予定シリアルNo
            If dicRtn.TryGetValue("PlanSerial", o) Then
                strPlanSerial = o
            End If
            '品名ID
            If dicRtn.TryGetValue("Itemid", o) Then
                strItemID = o
            End If
            '品番
            If dicRtn.TryGetValue("ItemCode", o) Then
                strItemCode = o
            End If
            'シリアルNo
            If dicRtn.TryGetValue("SerialNo", o) Then
                strSerialNo = o
            End If
            '検索条件セット
            '主キー
            SearchName(0) = "PicsType"
            SearchValue(0) = RTrim(strPicsType)
            '取引先
            SearchName(1) = "Cstmid"
            SearchValue(1) = RTrim(strCstmid)
            '取引先コード
            SearchName(2) = "CstmCode"
            SearchValue(2) = RTrim(strCstmCode)
            'センターコード
            SearchName(3) = "CenterCode"
            SearchValue(3) = RTrim(strCenterCode)
            '番組区分
            SearchName(4) = "Bhk"
            SearchValue(4) = RTrim(strBhk)
            If pintFlag = 1 Then
                '品名ID（品名ロケーション）
                SearchName(5) = "Itemid"
                SearchValue(5) = RTrim(strItemInID)
                '品目コード（品名ロケーション）
                SearchName(6) = "ItemCode"
                SearchValue(6) = RTrim(strItemInCode)
                'シリアルNo（品名ロケーション）
                SearchName(7) = "SerialNo"
                SearchValue(7) = RTrim(strPlanSerial)
            Else
                '品名ID
                SearchName(5) = "Itemid"
                SearchValue(5) = RTrim(strItemID)
                '品目コード
                SearchName(6) = "ItemCode"
                SearchValue(6) = RTrim(strItemCode)
                'シリアルNo
                SearchName(7) = "SerialNo"
                SearchValue(7) = RTrim(strSerialNo)
            End If

        End If

        Try
            Dim strSQL As String
            strSQL = ""
            strSQL = SearchName(0) & " = '" & SearchValue(0) & "' and "
            strSQL = strSQL & SearchName(1) & " = '" & SearchValue(1) & "' and "
            strSQL = strSQL & SearchName(2) & " = '" & SearchValue(2) & "' and "
            strSQL = strSQL & SearchName(3) & " = '" & SearchValue(3) & "' and "
            strSQL = strSQL & SearchName(4) & " = '" & SearchValue(4) & "' and "
            strSQL = strSQL & SearchName(5) & " = '" & SearchValue(5) & "' and "
            strSQL = strSQL & SearchName(6) & " = '" & SearchValue(6) & "' and "
            strSQL = strSQL & SearchName(7) & " = '" & SearchValue(7) & "'"


            ' Every key term is required, so the update touches only rows matching all eight
            ' trimmed values.
            affected_rows = dbClient.Execute("UPDATE STOCK SET ZaikoStatus='" & Status & "' WHERE " & strSQL)
            ' No row changed: the result stays -1, and no log entry is written.
            If affected_rows = 0 Then
                Exit Try
            End If

            fUpdStock = 0
        Catch ex As Exception
            '   エラーログ
            Call sErrLog(gAppName, _
                         "fUpdStock", ex.ToString)
            Exit Try
        End Try
    End Function

    ''' <summary>
    ''' Lowers the quantity on a LOCATION row by pintMovedQty, with zero as the floor. The center
    ''' code, Bhk and location come from the first tmpStrSTOCK row. The row updated is the first
    ''' returned one whose Product is "999999" or equals the first six characters of the production
    ''' date, which is read from the first tmpStrCJ row (KEY03, UPD_KEY03) or the first tmpStrCP row
    ''' (KEY01). When a "999999" row drops to zero, AkiKB is written too. Returns 0 when the update
    ''' changed a row, and -1 otherwise.
    ''' </summary>
    Public Function fUpdateLocation(ByVal pstrKey As String, ByVal pstrKey2 As String, _
                                    ByVal pintMovedQty As Integer, Optional ByVal pbTranSw As Boolean = True, _
                                    Optional ByVal pstrKeepLctn As String = "", _
                                    Optional ByVal pbKeepKbn As Boolean = False) As Integer
        '----------------------------------------------------------------------
        '　機能：ロケーションマスタ関連のデータを読み込む必要がある
        '　　　：ロケーション更新（不足指示の在庫数量増加、移動指示非取消時の在庫数量減算)
        '
        '　引数：pstrKey        【I】     レコードキー
        '　　　　pintMovedQty　 【I】     不足を補正する数
        '　　　　pbTranSw       【I】     トランレコードのRead
        '　　　　pstrKeepLctn   【I】     品名ロケーション
        '　　　　pbKeepKbn      【I】     在庫キープ区分ON
        '
        '　戻り値：　　　  0:正常終了
        '　　　　　       -1:エラー
        '----------------------------------------------------------------------

        Dim strSQL As String
        Dim SearchName2(3) As String
        Dim SearchValue2(3) As String
        fUpdateLocation = -1

        Dim strQty As String
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strLocation As String
        Dim strDate As String
        Dim intFlg As Integer
        Dim intCount As Integer
        Dim intStockQty As Integer

        Try
            Dim dicRtn As New Dictionary(Of String, String)

            If tmpStrSTOCK.Count > 0 Then
                '在庫一覧
                dicRtn = tmpStrSTOCK(0)
                Dim o As String = Nothing

                strCenterCode = Nothing
                strBhk = Nothing
                strLocation = Nothing

                'センターコード
                If dicRtn.TryGetValue("CenterCode", o) Then
                    strCenterCode = RTrim(o)
                End If
                '番組区分
                If dicRtn.TryGetValue("Bhk", o) Then
                    strBhk = RTrim(o)
                End If
                '置き場所
                If dicRtn.TryGetValue("Location", o) Then
                    strLocation = RTrim(o)
                End If

                '検索情報をセット
                'センターコード
                SearchName2(0) = "CenterCode"
                SearchValue2(0) = RTrim(strCenterCode)
                '番組区分
                SearchName2(1) = "Bhk"
                SearchValue2(1) = RTrim(strBhk)
                '置き場所
                SearchName2(2) = "Location"
                SearchValue2(2) = RTrim(strLocation)
                '品名
                SearchName2(3) = "Product"
                ' Product starts as six spaces for the query and is replaced by the found row's
                ' Product before the update, so the UPDATE addresses that row.
                SearchValue2(3) = Space(6)

            End If

            If pstrKey = "KEY03" OrElse pstrKey = "UPD_KEY03" Then
                '出荷（カートン）
                If tmpStrCJ.Count > 0 Then
                    '梱包指示
                    dicRtn = tmpStrCJ(0)
                    Dim o As String = Nothing

                    ' strDate is then cut to the first six characters of the trimmed production
                    ' date, the form compared with Product below.
                    strDate = ""

                    '生産日
                    If dicRtn.TryGetValue("ProductDate", o) Then
                        strDate = RTrim(o)
                    End If

                    '日付指定
                    strDate = Mid(RTrim(strDate), 1, 6)

                End If
            ElseIf pstrKey = "KEY01" Then

                '入庫
                If tmpStrCP.Count > 0 Then
                    '荷造り指示
                    dicRtn = tmpStrCP(0)
                    Dim o As String = Nothing

                    strDate = ""

                    '生産日
                    If dicRtn.TryGetValue("ProductDate", o) Then
                        strDate = RTrim(o)
                    End If

                    '日付指定
                    strDate = Mid(RTrim(strDate), 1, 6)

                End If
            End If

            ' intFlg records what was found: 0 for no usable row, 1 for a "999999" row, 2 for a
            ' row whose Product equals the instruction's date.
            intFlg = 0

            strSQL = ""
            strSQL = SearchName2(0) & " = '" & SearchValue2(0) & "' and "
            strSQL = strSQL & SearchName2(1) & " = '" & SearchValue2(1) & "' and "
            strSQL = strSQL & SearchName2(2) & " = '" & SearchValue2(2) & "' and "
            strSQL = strSQL & SearchName2(3) & " = '" & SearchValue2(3) & "'"

            '該当レコードをローカル定義ファイルへ上書き
            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strSQL)

            Dim strCenterCode2 As String
            Dim strBhk2 As String
            Dim strLocation2 As String
            Dim strProduct As String
            Dim strLctnQty As String

            dicRtn = New Dictionary(Of String, String)
            intCount = 0
            If tmpStr.Count > 0 Then
                '取得したレコードの数だけ繰り返す
                Do While True
                    ' Rows are scanned until one qualifies, one differs in center, Bhk or
                    ' location, or the list ends; the first row that meets either Product test
                    ' wins.
                    dicRtn = tmpStr(intCount)
                    Dim o2 As String = Nothing

                    '初期化
                    strCenterCode2 = Nothing
                    strBhk2 = Nothing
                    strLocation2 = Nothing
                    strProduct = Nothing
                    strLctnQty = Nothing

                    'センターコード
                    If dicRtn.TryGetValue("CenterCode", o2) Then
                        strCenterCode2 = RTrim(o2)
                    End If
                    '番組区分
                    If dicRtn.TryGetValue("Bhk", o2) Then
                        strBhk2 = RTrim(o2)
                    End If
                    '置き場所
                    If dicRtn.TryGetValue("Location", o2) Then
                        strLocation2 = RTrim(o2)
                    End If
                    '品名
                    If dicRtn.TryGetValue("Product", o2) Then
                        strProduct = RTrim(o2)
                    End If
                    '数量
                    If dicRtn.TryGetValue("Qty", o2) Then
                        strLctnQty = RTrim(o2)
                    End If

                    If SearchValue2(0) = RTrim(strCenterCode2) And _
                                        SearchValue2(1) = RTrim(strBhk2) And _
                                        SearchValue2(2) = RTrim(strLocation2) Then

                        '空きロケか日付がデータと同じか
                        If RTrim(strProduct) = "999999" Then
                            '在庫キープ区分ONの場合を含む
                            intFlg = 1
                            ' The Qty text converts implicitly to Integer; a non-numeric value
                            ' throws and ends in the Catch block with -1.
                            intStockQty = RTrim(strLctnQty)

                            'ロケーションクラスをセット
                            SearchValue2(3) = RTrim(strProduct)

                            Exit Do
                        ElseIf strDate = RTrim(strProduct) Then
                            intFlg = 2
                            intStockQty = RTrim(strLctnQty)

                            'ロケーションクラスをセット
                            SearchValue2(3) = RTrim(strProduct)

                            Exit Do
                        End If

                    Else
                        '一致するレコードなし
                        Exit Do
                    End If

                    intCount = intCount + 1
                    '探索レコード終了
                    If intCount = tmpStr.Count Then
                        Exit Do
                    End If
                Loop

            Else
                '取得したレコードの数が0の場合
                Exit Try
            End If

            ' Example: Qty 10 with pintMovedQty 1 gives 9, padded to "000009"; Qty 0 gives -1,
            ' which is floored to 0 and padded to "000000".
            If intStockQty - pintMovedQty < 0 Then
                strQty = 0
            Else
                strQty = intStockQty - pintMovedQty
            End If

            strQty = strQty.PadLeft(6, "0")

            strSQL = ""
            strSQL = SearchName2(0) & " = '" & SearchValue2(0) & "' and "
            strSQL = strSQL & SearchName2(1) & " = '" & SearchValue2(1) & "' and "
            strSQL = strSQL & SearchName2(2) & " = '" & SearchValue2(2) & "' and "
            strSQL = strSQL & SearchName2(3) & " = '" & SearchValue2(3) & "'"

            Dim strSQL_2 As String

            ' A "999999" row that reaches zero also gets AkiKB: "1" when pbKeepKbn is True or
            ' pstrKeepLctn is non-empty, and "0" otherwise. A dated row, or a "999999" row with
            ' stock left, has only Qty written.
            If intFlg = 1 And strQty = "000000" Then
                If pbKeepKbn = True Then
                    strSQL_2 = "UPDATE LOCATION SET Qty='" & strQty & "' , AkiKB='1' WHERE " & strSQL
                Else
                    If pstrKeepLctn = "" Then
                        strSQL_2 = "UPDATE LOCATION SET Qty='" & strQty & "' , AkiKB='0' WHERE " & strSQL
                    Else
                        strSQL_2 = "UPDATE LOCATION SET Qty='" & strQty & "' , AkiKB='1' WHERE " & strSQL
                    End If
                End If
            ElseIf intFlg <> 0 Then
                strSQL_2 = "UPDATE LOCATION SET Qty='" & strQty & "' WHERE " & strSQL
            Else
                ' No qualifying row: nothing is written and -1 is returned.
                Exit Try
            End If

            affected_rows = dbClient.Execute(strSQL_2)
            If affected_rows = 0 Then
                Exit Try
            End If

            fUpdateLocation = 0
        Catch ex As Exception
            '   エラーログ
            Call sErrLog(gAppName, _
                         "fUpdateLocation", ex.ToString)
            Exit Try
        End Try
    End Function

    ''' <summary>
    ''' Runs the write sequence for one packed item: insert the PACKCJ row from the current
    ''' instruction, delete that instruction from PACKCP, reopen PACKCJ through fOpenPackCJ, then
    ''' update STOCK status and LOCATION quantity. A failing step stops the chain with -1, except
    ''' the location update, whose code is not tested. intZeroFlg is passed through and decides
    ''' which later steps run: 3 skips both updates, 1 skips the location update, and other values
    ''' run both.
    ''' </summary>
    Public Function fUpdProc(ByVal pstrKey As String, ByVal pstrKey2 As String, Optional ByVal intZeroFlg As Integer = 0) As Integer

        '----------------------------------------------------------------------
        '　機能：出荷データ更新処理
        '
        '　引数：pstrKey：レコードキー
        '
        '　戻り値   0:正常
        '　　　　-1:エラー
        '----------------------------------------------------------------------
        Const strFuncName As String = "fUpdProc"

        Dim SearchName(2) As String
        Dim SearchValue(2) As String
        fUpdProc = -1
        Dim intRtn As Integer


        ' The insert reads tmpStrCP; the delete below is attempted only when the insert returned
        ' 0.
        Try
            '梱包指示ファイル作成
            intRtn = fMakePackCJ(pstrKey, pstrKey2, intZeroFlg)

            '荷造り指示を削除する
            Dim dicRtn As New Dictionary(Of String, String)

            Dim strItemCode As String = ""
            Dim strItemInCode As String = ""
            Dim strPlanSerial As String = ""

            If tmpStrCP.Count > 0 Then

                dicRtn = tmpStrCP(0)
                Dim o As String = Nothing

                '品目コード
                If dicRtn.TryGetValue("ItemCode", o) Then
                    strItemCode = RTrim(o)
                End If
                '品名インコード
                If dicRtn.TryGetValue("ItemInCode", o) Then
                    strItemInCode = RTrim(o)
                End If
                '予定シリアルNo
                If dicRtn.TryGetValue("PlanSerial", o) Then
                    strPlanSerial = RTrim(o)
                End If

                SearchName(0) = "ItemCode"
                SearchValue(0) = strItemCode
                SearchName(1) = "ItemInCode"
                SearchValue(1) = strItemInCode
                SearchName(2) = "PlanSerial"
                SearchValue(2) = strPlanSerial

                Dim SearchStr As String
                SearchStr = ""
                SearchStr = SearchName(0) & " = '" & SearchValue(0) & "'"
                SearchStr = SearchStr & " and " & SearchName(1) & " = '" & SearchValue(1) & "'"
                SearchStr = SearchStr & " and " & SearchName(2) & " = '" & SearchValue(2) & "'"
                ' The PACKCP row identified by ItemCode, ItemInCode and PlanSerial is deleted only
                ' after a successful insert; a failed insert or delete ends the call with -1.
                If intRtn = 0 Then
                    intRtn = fDeletePackCP(pstrKey, SearchStr)
                End If

                If intRtn <> 0 Then
                    Exit Try
                End If
            End If

            '梱包指示を読み込む(使用するレコードを処理データとして使用)
            If intZeroFlg = 1 Then SearchValue(2) = Space(6)
            ' For intZeroFlg 1, PlanSerial is passed to fOpenPackCJ as six spaces instead of the
            ' instruction's planned serial; in that case fMakePackCJ wrote a newly obtained serial
            ' into PlanSerial. A nonzero code from fOpenPackCJ ends the call with -1.
            intRtn = fOpenPackCJ("PACKCJKEY06", "UPD_KEY03", SearchName, SearchValue)
            If intRtn <> 0 Then
                Exit Try
            End If

            '在庫データ更新
            If intZeroFlg <> 3 Then
                ' fUpdateStock receives "UPD_KEY03", so it takes the planned serial from tmpStrCJ;
                ' its failure ends the call with -1.
                intRtn = fUpdateStock("UPD_KEY03", pstrKey2, intZeroFlg)
                If intRtn <> 0 Then Exit Try
            End If

            'ロケーションデータ更新
            If intZeroFlg <> 1 And intZeroFlg <> 3 Then
                ' Moves one unit out of the location; the returned code is not checked, so
                ' fUpdProc returns 0 once this line runs.
                intRtn = fUpdateLocation("UPD_KEY03", pstrKey2, 1)
            End If

            fUpdProc = 0

        Catch ex As Exception
            '   エラーログ
            Call sErrLog(gAppName, _
                         strFuncName, ex.ToString)
            Exit Try
        End Try
    End Function


    Public Function fUpdProc2(ByVal pstrKey As String, ByVal pstrKey2 As String, _
                              ByRef pstrData As String, Optional ByVal intZeroFlg As Integer = 0) As Integer
        '----------------------------------------------------------------------
        '　機能：出荷データ更新処理
        '
        '　引数：pstrKey：レコードキー
        '----------------------------------------------------------------------

    End Function

    Public Function fUpdatePackCP(ByVal pstrKey As String, ByVal pstrKey2 As String, Optional ByVal intZeroOK As Integer = 0) As Integer
        '----------------------------------------------------------------------
        '　機能：梱包指示１ローカル定義ファイル更新
        '
        '　引数：intZeroOK 　【I】　0：在庫があった
        '　　　　         　　      1：在庫がなかった
        '----------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Marks PACKPLAN rows as picked for the PACKCJ and PACKCP rows of the current item group.
    ''' fOpenPackCJ is called with the item group filter; then the rows of tmpStrCJ, and after them
    ''' the rows of tmpStrCP, are passed one by one to fUpdatePackPlan2. Each list is scanned from
    ''' its first row until a row of another item group or the end of the list. Any failure from
    ''' fOpenPackCJ or fUpdatePackPlan2 returns -1 at once, leaving the rows already updated as they
    ''' are.
    ''' </summary>
    Public Function fUpdatePackPlan()

        '----------------------------------------------------------------------
        '　機能：荷造り作業ファイル更新
        '
        '　備考：出荷作業TBLの更新
        '
        '　戻り値   0:正常終了
        '　　　　-1:エラー
        '----------------------------------------------------------------------

        Dim intRtn As Integer
        Dim SearchName(6) As String
        Dim SearchValue(6) As String

        fUpdatePackPlan = -1

        Try
            SearchName(0) = "ItemGr"
            SearchName(1) = "ItemCode"
            SearchName(2) = "SortLctn1"
            SearchName(3) = "SortLctn2"
            SearchName(4) = "SortLctn3"
            SearchName(5) = "ItemInCode"
            SearchName(6) = "TempSerial"
            ' The item group is trimmed here, and the rows' ItemGr values are trimmed before
            ' comparison, so trailing padding on either side does not matter.
            SearchValue(0) = RTrim(gstrctCALNOREX.strItemGr)
            SearchValue(1) = Space(30)
            SearchValue(2) = Space(5)
            SearchValue(3) = Space(5)
            SearchValue(4) = Space(5)
            SearchValue(5) = Space(30)
            SearchValue(6) = Space(6)

            'キー情報「KEY03」＝荷造り指示ファイルの全てのレコード
            intRtn = fOpenPackCJ("PACKCJKEY03", "UPD_PKPLN", SearchName, SearchValue)
            ' A return of 9 and any other nonzero return both leave with -1; only 0 goes on to the
            ' row passes.
            If intRtn = 9 Then
                Exit Function
            ElseIf intRtn <> 0 Then
                Exit Function

            ElseIf intRtn = 0 Then
                'キー情報を上記にてOpenファイルした場合の処理
                Dim i As Integer
                Dim strItemGr As String
                Dim dicRtn As New Dictionary(Of String, String)

                strItemGr = ""
                i = 0
                If tmpStrCJ.Count > 0 Then
                    Do While True
                        dicRtn = tmpStrCJ(i)
                        Dim str As String = Nothing
                        '品目群コード
                        If dicRtn.TryGetValue("ItemGr", str) Then
                            strItemGr = RTrim(str)
                        End If

                        ' The scan stops at the first row of a different item group, so rows after
                        ' it are not sent even if they match.
                        If SearchValue(0) = RTrim(strItemGr) Then
                            '該当する荷造り作業ファイルのレコードを更新
                            If fUpdatePackPlan2("UPD_PKPLN", dicRtn) <> 0 Then
                                Exit Function
                            End If
                        Else
                            Exit Do
                        End If

                        i = i + 1
                        If tmpStrCJ.Count = i Then
                            Exit Do
                        End If
                    Loop
                End If

                '荷造り指示２での処理
                dicRtn = New Dictionary(Of String, String)
                strItemGr = ""
                i = 0
                ' The tmpStrCP pass follows the same rule: the trimmed ItemGr must equal the
                ' filter, and the scan stops at the first mismatch.
                If tmpStrCP.Count > 0 Then
                    Do While True
                        dicRtn = tmpStrCP(i)
                        Dim str As String = Nothing
                        '品目群コード
                        If dicRtn.TryGetValue("ItemGr", str) Then
                            strItemGr = str
                        End If

                        If SearchValue(0) = RTrim(strItemGr) Then
                            If fUpdatePackPlan2("UPD_PKPLN", dicRtn) <> 0 Then
                                Exit Function
                            End If
                        Else
                            Exit Do
                        End If

                        i = i + 1
                        If tmpStrCP.Count = i Then
                            Exit Do
                        End If
                    Loop
                End If

            End If

            fUpdatePackPlan = 0

        Catch ex As Exception
            '   エラーログ
            Call sErrLog(gAppName, _
                         "fUpdatePackPlan", ex.ToString)
            Exit Try
        End Try
    End Function


    ''' <summary>
    ''' Finds the PACKPLAN rows for one packed row, pdicRow, and sets each row still below status 30
    ''' to 30, stamping pdicRow's scan date and time, the user number, its stock location and its
    ''' serial. The 13-key filter mixes pdicRow fields with customer and display globals. SerialNo
    ''' and TempSerial start blank and are replaced for each row by that row's own values, so each
    ''' UPDATE addresses one plan row. A zero-row update is logged but does not fail the call, which
    ''' returns 0 unless an exception occurs.
    ''' </summary>
    Public Function fUpdatePackPlan2(ByVal pstrKey As String, ByVal pdicRow As Dictionary(Of String, String)) As Integer
        '----------------------------------------------------------------------
        '　機能：荷造り作業ファイル更新(梱包指示ファイルまたは梱包終了指示ファイル読込み時)
        '
        '　備考：出荷作業TBLの更新
        '
        '　引数：pstrKey 【I】注・・KEY03→梱包指示ファイル　KEY03以外→梱包終了指示ファイル
        '
        '　戻り値   0:正常終了　
        '　　　　　-1:エラー
        '----------------------------------------------------------------------

        Dim SearchName(12) As String
        Dim SearchValue(12) As String
        fUpdatePackPlan2 = -1

        Try
            '梱包指示データ取得
            Dim dicRtn As New Dictionary(Of String, String)

            '生産日付
            Dim strProductDate As String = ""
            'シフト
            Dim strShift As String = ""
            'ライン
            Dim strLine As String = ""
            '品目コード
            Dim strItemCode As String = ""
            '品名インコードID
            Dim strItemInID As String = ""
            '品名インコード
            Dim strItemInCode As String = ""
            '日付
            Dim strScanDate As String = ""
            '時間
            Dim strScanTime As String = ""
            '在庫ロケーション
            Dim strStockLctn As String = ""
            'シリアルNo
            Dim strSerialNo As String = ""
            '品名ID
            Dim strItemID As String = ""

            ' tmpStrCP must be non-empty for pdicRow to be read at all, even when pdicRow came
            ' from tmpStrCJ.
            If tmpStrCP.Count > 0 Then
                dicRtn = pdicRow
                Dim o As String = Nothing

                '生産日
                If dicRtn.TryGetValue("ProductDate", o) Then
                    strProductDate = RTrim(o)
                End If
                'シフト
                If dicRtn.TryGetValue("Shift", o) Then
                    strShift = RTrim(o)
                End If
                'ライン
                If dicRtn.TryGetValue("Line", o) Then
                    strLine = RTrim(o)
                End If
                '品目コード
                If dicRtn.TryGetValue("ItemCode", o) Then
                    strItemCode = RTrim(o)
                End If
                '品名インコードID
                If dicRtn.TryGetValue("ItemInID", o) Then
                    strItemInID = RTrim(o)
                End If
                '品名インコード
                If dicRtn.TryGetValue("ItemInCode", o) Then
                    strItemInCode = RTrim(o)
                End If
                'スキャン日付
                If dicRtn.TryGetValue("ScanDate", o) Then
                    strScanDate = RTrim(o)
                End If
                'スキャン時間
                If dicRtn.TryGetValue("ScanTime", o) Then
                    strScanTime = RTrim(o)
                End If
                '在庫ロケーション
                If dicRtn.TryGetValue("StockLctn", o) Then
                    strStockLctn = RTrim(o)
                End If
                'シリアルNo
                If dicRtn.TryGetValue("SerialNo", o) Then
                    strSerialNo = RTrim(o)
                End If
                '品名ID
                If dicRtn.TryGetValue("ItemID", o) Then
                    strItemID = RTrim(o)
                End If

                '検索条件セット
                SearchName(0) = "PicsType"
                SearchValue(0) = gstrctKDHT.strPackType
                SearchName(1) = "Cstmid"
                SearchValue(1) = gstrctKDHT.strCstmid
                SearchName(2) = "CstmCode"
                SearchValue(2) = gstrctKDHT.strCstmCode
                SearchName(3) = "CenterCode"
                SearchValue(3) = gstrctCALNOREX.strCenterCode
                SearchName(4) = "Date"
                ' Date joins the production date padded to 8 characters with the shift padded to
                ' 1: a 6-character date with shift "A" gives the date, two spaces and "A", nine
                ' characters in all.
                SearchValue(4) = RTrim(strProductDate).PadRight(8, " ") & RTrim(strShift).PadRight(1, " ")
                SearchName(5) = "Line"
                SearchValue(5) = RTrim(strLine)
                SearchName(6) = "Alratra"
                SearchValue(6) = gstrctPPDisp.strAlratra
                SearchName(7) = "CaseNo"
                SearchValue(7) = gstrctPPDisp.strCaseNo
                ' For ItemID "C" the carton number is characters 21-25 of ItemCode, as in
                ' fSearchPackCP; other items use "00000".
                If RTrim(strItemID) = "C" Then
                    'カートンの場合
                    SearchName(8) = "CartonNo"
                    SearchValue(8) = Mid(RTrim(strItemCode), 21, 5)
                Else
                    SearchName(8) = "CartonNo"
                    SearchValue(8) = "00000"
                End If

                ' The plan row is keyed by the packed row's ItemInID and ItemInCode, not by its
                ' ItemID and ItemCode.
                SearchName(9) = "ItemID"
                SearchValue(9) = RTrim(strItemInID)
                SearchName(10) = "ItemCode"
                SearchValue(10) = RTrim(strItemInCode)
                SearchName(11) = "SerialNo"
                ' SerialNo and TempSerial are six blanks in the first query; each update replaces
                ' them with the target row's own values.
                SearchValue(11) = Space(6)
                SearchName(12) = "TempSerial"
                SearchValue(12) = Space(6)
            End If

            Dim SearchStr As String
            SearchStr = ""
            SearchStr = SearchName(0) & " = '" & SearchValue(0) & "'"
            SearchStr = SearchStr & " and " & SearchName(1) & " = '" & SearchValue(1) & "'"
            SearchStr = SearchStr & " and " & SearchName(2) & " = '" & SearchValue(2) & "'"
            SearchStr = SearchStr & " and " & SearchName(3) & " = '" & SearchValue(3) & "'"
            SearchStr = SearchStr & " and " & SearchName(4) & " = '" & SearchValue(4) & "'"
            SearchStr = SearchStr & " and " & SearchName(5) & " = '" & SearchValue(5) & "'"
            SearchStr = SearchStr & " and " & SearchName(6) & " = '" & SearchValue(6) & "'"
            SearchStr = SearchStr & " and " & SearchName(7) & " = '" & SearchValue(7) & "'"
            SearchStr = SearchStr & " and " & SearchName(8) & " = '" & SearchValue(8) & "'"
            SearchStr = SearchStr & " and " & SearchName(9) & " = '" & SearchValue(9) & "'"
            SearchStr = SearchStr & " and " & SearchName(10) & " = '" & SearchValue(10) & "'"
            SearchStr = SearchStr & " and " & SearchName(11) & " = '" & SearchValue(11) & "'"
            SearchStr = SearchStr & " and " & SearchName(12) & " = '" & SearchValue(12) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKPLAN WHERE " & SearchStr)

            Dim dicRtn2 As New Dictionary(Of String, String)
            Dim strPicsType2 As String = ""
            Dim strCstmid2 As String = ""
            Dim strCstmCode2 As String = ""
            Dim strCenterCode2 As String = ""
            Dim strDate2 As String = ""
            Dim strLine2 As String = ""
            Dim strAlratra2 As String = ""
            Dim strCaseNo2 As String = ""
            Dim strCartonNo2 As String = ""
            Dim strItemID2 As String = ""
            Dim strItemCode2 As String = ""
            Dim strStatus2 As String = ""
            Dim strSerialNo2 As String = ""
            Dim strTempSerial2 As String = ""

            Dim z As Integer
            z = 0
            If tmpStr.Count > 0 Then
                dicRtn2 = tmpStr(0)
                Dim str As String = Nothing

                '主キー
                If dicRtn2.TryGetValue("PicsType", str) Then
                    strPicsType2 = str
                End If
                '取引先
                If dicRtn2.TryGetValue("Cstmid", str) Then
                    strCstmid2 = str
                End If
                '取引先コード
                If dicRtn2.TryGetValue("CstmCode", str) Then
                    strCstmCode2 = str
                End If
                'センターコード
                If dicRtn2.TryGetValue("CenterCode", str) Then
                    strCenterCode2 = str
                End If
                '日時2
                If dicRtn2.TryGetValue("Date", str) Then
                    strDate2 = str
                End If
                'ライン
                If dicRtn2.TryGetValue("Line", str) Then
                    strLine2 = str
                End If
                '釜(アイテムクラス)
                If dicRtn2.TryGetValue("Alratra", str) Then
                    strAlratra2 = str
                End If
                'ケースNo
                If dicRtn2.TryGetValue("CaseNo", str) Then
                    strCaseNo2 = str
                End If
                'カートンNo
                If dicRtn2.TryGetValue("CartonNo", str) Then
                    strCartonNo2 = str
                End If
                '品名ID
                If dicRtn2.TryGetValue("ItemID", str) Then
                    strItemID2 = str
                End If

                '品目コード
                If dicRtn2.TryGetValue("ItemCode", str) Then
                    strItemCode2 = str
                End If

                ' Only the first returned row is compared with the eleven leading keys; later rows
                ' are not compared again, and only their Status decides whether they are updated.
                If SearchValue(0) = RTrim(strPicsType2) And SearchValue(1) = RTrim(strCstmid2) _
   And SearchValue(2) = RTrim(strCstmCode2) And SearchValue(3) = RTrim(strCenterCode2) _
   And SearchValue(4) = RTrim(strDate2) And SearchValue(5) = RTrim(strLine2) _
   And SearchValue(6) = RTrim(strAlratra2) And SearchValue(7) = RTrim(strCaseNo2) _
   And SearchValue(8) = RTrim(strCartonNo2) And SearchValue(9) = RTrim(strItemID2) _
   And SearchValue(10) = RTrim(strItemCode2) Then
                    Do '該当するレコードを入力データを基に更新
                        ' z starts at 0, so the first row, the one already compared, is the first
                        ' candidate.
                        dicRtn2 = tmpStr(z)

                        If dicRtn2.TryGetValue("Status", str) Then
                            strStatus2 = str
                        End If
                        'シリアルNo(実在庫キー)
                        If dicRtn2.TryGetValue("SerialNo", str) Then
                            strSerialNo2 = str
                        End If
                        '一時シリアルNo(予定キー)
                        If dicRtn2.TryGetValue("TempSerial", str) Then
                            strTempSerial2 = str
                        End If

                        ' Status is compared as text: "29" and "3" sort below "30" and are
                        ' updated, while "4" and "30" are not.
                        If RTrim(strStatus2) < "30" Then
                            SearchValue(11) = RTrim(strSerialNo2)
                            SearchValue(12) = RTrim(strTempSerial2)

                            SearchStr = ""
                            SearchStr = SearchName(0) & " = '" & SearchValue(0) & "'"
                            SearchStr = SearchStr & " and " & SearchName(1) & " = '" & SearchValue(1) & "'"
                            SearchStr = SearchStr & " and " & SearchName(2) & " = '" & SearchValue(2) & "'"
                            SearchStr = SearchStr & " and " & SearchName(3) & " = '" & SearchValue(3) & "'"
                            SearchStr = SearchStr & " and " & SearchName(4) & " = '" & SearchValue(4) & "'"
                            SearchStr = SearchStr & " and " & SearchName(5) & " = '" & SearchValue(5) & "'"
                            SearchStr = SearchStr & " and " & SearchName(6) & " = '" & SearchValue(6) & "'"
                            SearchStr = SearchStr & " and " & SearchName(7) & " = '" & SearchValue(7) & "'"
                            SearchStr = SearchStr & " and " & SearchName(8) & " = '" & SearchValue(8) & "'"
                            SearchStr = SearchStr & " and " & SearchName(9) & " = '" & SearchValue(9) & "'"
                            SearchStr = SearchStr & " and " & SearchName(10) & " = '" & SearchValue(10) & "'"
                            SearchStr = SearchStr & " and " & SearchName(11) & " = '" & SearchValue(11) & "'"
                            SearchStr = SearchStr & " and " & SearchName(12) & " = '" & SearchValue(12) & "'"

                            ' SET writes pdicRow's SerialNo while WHERE still uses the plan row's
                            ' current SerialNo, so the statement finds the row before changing it.
                            affected_rows = dbClient.Execute("UPDATE PACKPLAN SET Status='30' , PickDate='" & strScanDate & "' , " & _
                                                              "PickTime='" & strScanTime & "' , PickEmp='" & gstrctKDHT.strUserNo & "' , " & _
                                                              "PickLctn1='" & strStockLctn & "' , " & _
                                                              "SerialNo='" & strSerialNo & "' " & _
                                                              "WHERE " & SearchStr)
                            ' A miss is logged, and the loop continues with the next row.
                            If affected_rows = 0 Then
                                Call sErrLog(gAppName, "fUpdatePackPlan2", "Error")
                            End If
                        End If
                        z = z + 1
                        If tmpStr.Count = z Then
                            Exit Do
                        End If
                    Loop

                End If
            End If

            ' Reached whenever no exception occurs, including when no plan row matched.
            fUpdatePackPlan2 = 0
        Catch ex As Exception
            '   エラーログ
            Call sErrLog(gAppName, _
                         "fUpDatePackPlan2", ex.ToString)
            Exit Try
        End Try
    End Function

    ''' <summary>
    ''' Rewrites SortLctn1-3 on the PACKCP rows of the current item group according to pstrInput.
    ''' The rows are fetched by item group, and each matching row is addressed by its own full key,
    ''' including its current SortLctn values, and updated. Scanning stops at the first row of
    ''' another item group. Returns 0 when every update touched a row; an empty result or a zero-row
    ''' update gives -1, and rows already rewritten stay changed.
    ''' </summary>
    Public Function fSortPKCP(ByVal pstrInput As String)
        '----------------------------------------------------------------------
        '　機能：梱包指示１をソート
        '
        '　引数：pstrInput 【I】ソート順
        '
        '　戻り値：0:正常終了
        '　　　　　-1:エラー
        '----------------------------------------------------------------------
        Dim SearchName(6) As String
        Dim SearchValue(6) As String
        Dim strSort1 As String = ""
        Dim strSort2 As String = ""
        Dim strSort3 As String = ""
        fSortPKCP = -1

        Try
            SearchName(0) = "ItemGr"
            SearchName(1) = "ItemCode"
            SearchName(2) = "SortLctn1"
            SearchName(3) = "SortLctn2"
            SearchName(4) = "SortLctn3"
            SearchName(5) = "ItemInCode"
            SearchName(6) = "TempSerial"
            ' The global item group is used as stored, while row values are trimmed before
            ' comparison, so it matches only when it has no trailing spaces.
            SearchValue(0) = gstrctCALNOREX.strItemGr
            SearchValue(1) = Space(30)
            SearchValue(2) = Space(5)
            SearchValue(3) = Space(5)
            SearchValue(4) = Space(5)
            SearchValue(5) = Space(30)
            SearchValue(6) = Space(6)

            Dim strSQL As String
            strSQL = ""
            strSQL = SearchName(0) & " = '" & SearchValue(0) & "'"
            strSQL = strSQL & " and " & SearchName(1) & " = '" & SearchValue(1) & "'"
            strSQL = strSQL & " and " & SearchName(2) & " = '" & SearchValue(2) & "'"
            strSQL = strSQL & " and " & SearchName(3) & " = '" & SearchValue(3) & "'"
            strSQL = strSQL & " and " & SearchName(4) & " = '" & SearchValue(4) & "'"
            strSQL = strSQL & " and " & SearchName(5) & " = '" & SearchValue(5) & "'"
            strSQL = strSQL & " and " & SearchName(6) & " = '" & SearchValue(6) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSQL)

            Dim dicRtn As New Dictionary(Of String, String)
            Dim strItemGr As String = ""
            Dim strItemCode As String = ""
            Dim strSortLctn1 As String = ""
            Dim strSortLctn2 As String = ""
            Dim strSortLctn3 As String = ""
            Dim strItemInCode As String = ""
            Dim strTempSerial As String = ""
            Dim strStockLctn As String = ""
            Dim strPairLctn As String = ""
            Dim intCount As Integer = 0

            If tmpStr.Count > 0 Then
                '取得したレコードの数だけ繰り返す
                Do While True
                    dicRtn = tmpStr(intCount)
                    Dim o As String = Nothing

                    '品目グループコード
                    If dicRtn.TryGetValue("ItemGr", o) Then
                        strItemGr = RTrim(o)
                    End If
                    '品目コード
                    If dicRtn.TryGetValue("ItemCode", o) Then
                        strItemCode = RTrim(o)
                    End If
                    '位置情報１
                    If dicRtn.TryGetValue("SortLctn1", o) Then
                        strSortLctn1 = RTrim(o)
                    End If
                    '位置情報２
                    If dicRtn.TryGetValue("SortLctn2", o) Then
                        strSortLctn2 = RTrim(o)
                    End If
                    '位置情報３
                    If dicRtn.TryGetValue("SortLctn3", o) Then
                        strSortLctn3 = RTrim(o)
                    End If
                    '品名インコード
                    If dicRtn.TryGetValue("ItemInCode", o) Then
                        strItemInCode = RTrim(o)
                    End If
                    '一時シリアルNo
                    If dicRtn.TryGetValue("TempSerial", o) Then
                        strTempSerial = RTrim(o)
                    End If
                    '置き場ロケーション
                    If dicRtn.TryGetValue("StockLctn", o) Then
                        strStockLctn = RTrim(o)
                    End If
                    '組み合わせロケーション
                    If dicRtn.TryGetValue("PairLctn", o) Then
                        strPairLctn = RTrim(o)
                    End If


                    If SearchValue(0) = RTrim(strItemGr) Then
                        ' The current SortLctn values go into the WHERE clause, so the row is
                        ' addressed by the values it holds before this update.
                        SearchValue(1) = RTrim(strItemCode)
                        SearchValue(2) = RTrim(strSortLctn1)
                        SearchValue(3) = RTrim(strSortLctn2)
                        SearchValue(4) = RTrim(strSortLctn3)
                        SearchValue(5) = RTrim(strItemInCode)
                        SearchValue(6) = RTrim(strTempSerial)

                        '置き場ロケーションのソート
                        Select Case pstrInput
                            ' Example with PairLctn "B2105" and StockLctn "A1203": ascending gives
                            ' "A1203", five blanks and six blanks; descending gives "B2", "A1203"
                            ' and six blanks; pair ascending gives "B2105", "A1203" and six
                            ' blanks; pair descending gives "B2", "B2105" and "A1203". A pstrInput
                            ' matching no Case writes the previous row's values, or empty strings
                            ' for the first row.
                            Case G_CONST_SORT_ASCEND
                                'スキャン順昇順
                                strSort1 = RTrim(strStockLctn)
                                strSort2 = Space(5)
                                strSort3 = Space(6)
                            Case G_CONST_SORT_DESCEND
                                '降順
                                strSort1 = RTrim(Mid(strPairLctn, 1, 2))
                                strSort2 = RTrim(strStockLctn)
                                strSort3 = Space(6)
                            Case G_CONST_SORT_PASCEND
                                'ペア置き場昇順
                                strSort1 = RTrim(strPairLctn)
                                strSort2 = RTrim(strStockLctn)
                                strSort3 = Space(6)
                            Case G_CONST_SORT_PDESCEND
                                'ペア置き場降順
                                strSort1 = RTrim(Mid(strPairLctn, 1, 2))
                                strSort2 = RTrim(strPairLctn)
                                strSort3 = strStockLctn
                        End Select

                        '該当する荷造り指示ファイルのレコードを更新
                        strSQL = ""
                        strSQL = SearchName(0) & " = '" & SearchValue(0) & "'"
                        strSQL = strSQL & " and " & SearchName(1) & " = '" & SearchValue(1) & "'"
                        strSQL = strSQL & " and " & SearchName(2) & " = '" & SearchValue(2) & "'"
                        strSQL = strSQL & " and " & SearchName(3) & " = '" & SearchValue(3) & "'"
                        strSQL = strSQL & " and " & SearchName(4) & " = '" & SearchValue(4) & "'"
                        strSQL = strSQL & " and " & SearchName(5) & " = '" & SearchValue(5) & "'"
                        strSQL = strSQL & " and " & SearchName(6) & " = '" & SearchValue(6) & "'"

                        affected_rows = dbClient.Execute("UPDATE PACKCP SET SortLctn1='" & strSort1 & "' , " & _
                        "SortLctn2='" & strSort2 & "' , " & _
                        "SortLctn3='" & strSort3 & "' " & _
                        "WHERE " & strSQL)

                        ' One row not updated ends the call with -1; rows already rewritten stay
                        ' changed.
                        If affected_rows = 0 Then
                            Exit Try
                        End If

                    Else
                        Exit Do
                    End If

                    intCount += 1
                    If tmpStr.Count = intCount Then
                        Exit Do
                    End If
                Loop
            Else
                ' An empty result returns -1 without any update.
                Exit Try
            End If

            fSortPKCP = 0
        Catch ex As Exception
            '   エラーログ
            Call sErrLog(gAppName, _
                         "fSortPKCP", ex.ToString)
            Exit Try
        End Try
    End Function

    Public Function fSrchPackCP4Ohmono(Optional ByVal pintDirection As Integer = 0) As Integer
    End Function

    Public Function fGetGHData(ByVal pstrKey As String, ByRef pstrData As String) As Integer

        '----------------------------------------------------------------------
        '　機能：梱包重複チェック
        '----------------------------------------------------------------------

    End Function

    ''' <summary>
    ''' Reports whether the current carton of the current item group holds a row whose item carries
    ''' code "D". It queries PACKCP by item group and carton-specific ItemCode, then walks the
    ''' matching rows. ItemInID "D" gives 1; with pintCheck 1 it also asks fSearchPartM about each
    ''' row's code and gives 1 when that call returns 1 with code "D". The first non-matching row,
    ''' or the end of the list, gives 0; a fSearchPartM result other than 1, or an exception, gives
    ''' -1.
    ''' </summary>
    Public Function fCheckDelivery(Optional ByVal pintCheck As Integer = 0) As Integer
        '----------------------------------------------------------------------
        '　機能：納品後の梱包指示はなし 
        '
        '　戻り値：1:該当あり
        '　　　　　0:該当なし
        '　　　　　-1:エラー
        '----------------------------------------------------------------------
        Dim SearchName(6) As String
        Dim SearchValue(6) As String
        fCheckDelivery = -1

        SearchName(0) = "ItemGr"
        SearchName(1) = "ItemCode"
        SearchName(2) = "SortLctn1"
        SearchName(3) = "SortLctn2"
        SearchName(4) = "SortLctn3"
        SearchName(5) = "ItemInCode"
        SearchName(6) = "TempSerial"
        SearchValue(0) = gstrctCALNOREX.strItemGr
        ' ItemCode is built as in fSearchPackCP: the first 20 characters of the item group
        ' followed by the five-digit carton number.
        SearchValue(1) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
        SearchValue(2) = Space(5)
        SearchValue(3) = Space(5)
        SearchValue(4) = Space(5)
        SearchValue(5) = Space(30)
        SearchValue(6) = Space(6)

        Try
            Dim strSQL As String
            strSQL = ""
            strSQL = SearchName(0) & " = '" & SearchValue(0) & "'"
            strSQL = strSQL & " and " & SearchName(1) & " = '" & SearchValue(1) & "'"
            strSQL = strSQL & " and " & SearchName(2) & " = '" & SearchValue(2) & "'"
            strSQL = strSQL & " and " & SearchName(3) & " = '" & SearchValue(3) & "'"
            strSQL = strSQL & " and " & SearchName(4) & " = '" & SearchValue(4) & "'"
            strSQL = strSQL & " and " & SearchName(5) & " = '" & SearchValue(5) & "'"
            strSQL = strSQL & " and " & SearchName(6) & " = '" & SearchValue(6) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSQL)

            Dim dicRtn As New Dictionary(Of String, String)
            Dim strItemGr As String = ""
            Dim strItemCode As String = ""
            Dim strItemInID As String = ""
            Dim strItemInCode As String = ""
            Dim intCount As Integer = 0

            If tmpStr.Count > 0 Then
                '取得したレコードの数だけ繰り返す
                Do While True
                    dicRtn = tmpStr(intCount)
                    Dim o As String = Nothing

                    '品目グループコード
                    If dicRtn.TryGetValue("ItemGr", o) Then
                        strItemGr = RTrim(o)
                    End If
                    '品目コード
                    If dicRtn.TryGetValue("ItemCode", o) Then
                        strItemCode = RTrim(o)
                    End If
                    '品名インコードID
                    If dicRtn.TryGetValue("ItemInID", o) Then
                        strItemInID = RTrim(o)
                    End If
                    '品名インコード
                    If dicRtn.TryGetValue("ItemInCode", o) Then
                        strItemInCode = RTrim(o)
                    End If

                    ' Both keys must match; the first row failing either one returns 0 without
                    ' looking further.
                    If RTrim(strItemGr) = SearchValue(0) AndAlso RTrim(strItemCode) = SearchValue(1) Then
                        If RTrim(strItemInID) = "D" Then
                            'キーが一致するレコードあり
                            'かつ品名インコードID＝Dであった場合
                            fCheckDelivery = 1
                            Exit Function
                        Else
                            If pintCheck = 1 Then
                                'M検索を行う場合
                                Dim intResult As Integer
                                Dim strZaiCode As String
                                ' fSearchPartM gets the global Bhk and the trimmed ItemInCode, and
                                ' its code comes back in strZaiCode; a result of 1 with "D" is a
                                ' hit, and any other result ends the function with the -1 set at
                                ' entry.
                                intResult = fSearchPartM(gstrctCALNOREX.strBhk, RTrim(strItemInCode), strZaiCode)
                                If intResult = 1 Then
                                    If strZaiCode = "D" Then
                                        fCheckDelivery = 1
                                        Exit Function
                                    End If
                                Else
                                    Exit Function
                                End If
                            End If
                        End If
                    Else
                        fCheckDelivery = 0
                        Exit Function
                    End If

                    intCount = intCount + 1
                    If tmpStr.Count = intCount Then
                        Exit Do
                    End If
                Loop
            End If
            ' Reached when every row matched without a hit, or when the result was empty.
            fCheckDelivery = 0

        Catch ex As Exception
            ' Exceptions are logged and reported as -1.
            fCheckDelivery = -1
            Call sErrLog(gAppName, _
                     "fCheckDelivery", ex.ToString)
            Exit Try
        Finally
        End Try
    End Function

    Public Function fUpdateStock2(ByVal pstrKey As String, ByVal pstrKey2 As String) As Integer

        '----------------------------------------------------------------------
        '　機能：在庫データの在庫状態更新
        '
        '　引数：pstrKey：    【I】   読込済みの梱包終了指示のレコードキー
        '　　　  pstrKey2：   【I】   次梱包指示レコードキー
        '----------------------------------------------------------------------


    End Function

End Module

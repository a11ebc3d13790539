Option Strict Off
Option Explicit On
Imports BTClientLib
Partial Module modPublic015


    'サブ支給・調達パレットか調べる
    Private Function fSearchSubSPM(ByVal pstrctSPM As STRCT_KEY_SPM,
                                   ByVal pstrctPackPlan As STRCT_KEY_PACKPLAN) As Integer
        Dim strKey() As String
        Dim strKeyValue() As String
        Dim result As Integer

        ReDim strKey(11)
        ReDim strKeyValue(11)
        ' Returns 1 when SUBSPM has at least one matching row and 0 when it has none. Stays -1
        ' when the query throws. Running it replaces the module-level tmpStr, which fMakeDelivery
        ' and fSetPackCpValue read.
        fSearchSubSPM = -1
        result = -1

        strKey(0) = "YYYYMMDD"
        strKey(1) = "PicsType"
        strKey(2) = "CstmId"
        strKey(3) = "CstmCode"
        strKey(4) = "Msc"
        strKey(5) = "Pnt"
        strKey(6) = "Trm"
        strKey(7) = "Gr"
        strKey(8) = "PartNo"
        strKey(9) = "PartCL"
        strKey(10) = "PartZnc"
        strKey(11) = "PartID"

        strKeyValue(0) = pstrctSPM.YYYYMMDD
        ' PicsType, customer id and customer code come from the global gstrctKDHT, not the
        ' parameters, so it must be filled before this is called.
        strKeyValue(1) = gstrctKDHT.strPackType
        strKeyValue(2) = gstrctKDHT.strCstmid
        strKeyValue(3) = gstrctKDHT.strCstmCode
        strKeyValue(4) = pstrctSPM.Msc
        strKeyValue(5) = pstrctSPM.Pnt
        strKeyValue(6) = pstrctSPM.Trm
        strKeyValue(7) = pstrctSPM.Gr
        ' ItemCode is split by position: characters 1 to 10 are PartNo, 11 to 12 are PartCL and 13
        ' is PartZnc. So "ABCDEFGHIJKLM" gives "ABCDEFGHIJ", "KL" and "M". A shorter code yields
        ' shorter or empty parts.
        strKeyValue(8) = Mid(pstrctPackPlan.ItemCode, 1, 10)
        strKeyValue(9) = Mid(pstrctPackPlan.ItemCode, 11, 2)
        strKeyValue(10) = Mid(pstrctPackPlan.ItemCode, 13, 1)
        strKeyValue(11) = pstrctPackPlan.SPM_PartID

        Try
            Dim strWkKey As String
            strWkKey = ""
            ' Single quotes are doubled so each value stays inside its SQL string literal.
            strWkKey = strKey(0) & " = '" & Replace(strKeyValue(0), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(1) & " = '" & Replace(strKeyValue(1), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(2) & " = '" & Replace(strKeyValue(2), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(3) & " = '" & Replace(strKeyValue(3), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(4) & " = '" & Replace(strKeyValue(4), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(5) & " = '" & Replace(strKeyValue(5), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(6) & " = '" & Replace(strKeyValue(6), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(7) & " = '" & Replace(strKeyValue(7), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(8) & " = '" & Replace(strKeyValue(8), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(9) & " = '" & Replace(strKeyValue(9), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(10) & " = '" & Replace(strKeyValue(10), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(11) & " = '" & Replace(strKeyValue(11), "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM SUBSPM WHERE " & strWkKey)

            If tmpStr.Count > 0 Then
                fSearchSubSPM = 1
            Else
                fSearchSubSPM = 0
            End If
            GoTo fExit
        Catch ex As System.Exception
            sErrLog(gAppName, "fSearchSubSPM", ex.ToString())
        Finally

        End Try
fExit:
    End Function
    'KEYCP01レコード作成後、ステータス１はセットする
    Public Function fSearchData3() As Integer

        Dim strKey() As String
        Dim strKeyValue() As String
        Dim intCount As Integer
        Dim wkCount As Integer
        Dim strKeyCP As String
        Dim wkFlg As String

        ReDim strKey(5)
        ReDim strKeyValue(5)
        intCount = -1
        wkCount = -1

        strKeyCP = "KEYCP01" 'PACKCPﾌｧｲﾙ用のキー
        ' Returns 1 when delivery records were made or the fallbacks succeeded. Returns -2 when
        ' carton rows exist but none completed. Returns -1 on failure.
        fSearchData3 = -1

        strKey(0) = "ItemCode"
        ' The key is the first 20 characters of the item group followed by the carton number. The
        ' other key fields are blank-filled to widths 30, 1, 5, 6 and 6, so only rows stored with
        ' those fields blank match.
        strKeyValue(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo

        strKey(1) = "ItemInCode"
        strKeyValue(1) = Space(30)

        strKey(2) = "ItemInID"
        strKeyValue(2) = Space(1)

        strKey(3) = "StockLctn"
        strKeyValue(3) = Space(5)

        strKey(4) = "PlanSerial"
        strKeyValue(4) = Space(6)

        strKey(5) = "SerialNo"
        strKeyValue(5) = Space(6)

        Try
            Dim i As Integer
            Dim strWkKey As String
            Dim wkItemCode As String
            Dim wkItemInCode As String
            Dim wkLocation As String
            Dim stritem As Dictionary(Of String, String)
            '-- １）"11"パレットか調べる
            strWkKey = ""
            strWkKey = strKey(0) & " = '" & Replace(strKeyValue(0), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(1) & " = '" & Replace(strKeyValue(1), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(2) & " = '" & Replace(strKeyValue(2), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(3) & " = '" & Replace(strKeyValue(3), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(4) & " = '" & Replace(strKeyValue(4), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(5) & " = '" & Replace(strKeyValue(5), "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWkKey)
            ' List is a reference type, so this shares the same list as tmpStr rather than copying
            ' it. fMakeDelivery and fSetPackCpValue test tmpStr_KEYCP1.Count but read rows through
            ' tmpStr, so both names must still point at this result when they run.
            tmpStr_KEYCP1 = tmpStr

            stritem = New Dictionary(Of String, String)
            wkItemCode = ""
            wkLocation = ""
            wkItemInCode = ""
            i = 0

            If tmpStr.Count > 0 Then '-------------２）データが存在する場合
                ' From here, -2 means rows exist but none has completed yet. Only the paths below
                ' or the Finally block raise it to 1.
                fSearchData3 = -2
                Do
                    ' ３）Item情報を取得する
                    stritem = tmpStr.Item(i)
                    Dim str As String = Nothing

                    If stritem.TryGetValue("ItemCode", str) = True Then
                        wkItemCode = RTrim(str)
                    End If
                    ' ４）ロケーションを取得する
                    If stritem.TryGetValue("StockLctn", str) = True Then
                        wkLocation = RTrim(str)
                    End If
                    '２）内箱品番を取得する
                    If stritem.TryGetValue("ItemInCode", str) = True Then
                        wkItemInCode = RTrim(str)
                    End If

                    ' The query already filtered on ItemCode, so a row that fails this trimmed
                    ' comparison ends the scan with the result set so far.
                    If RTrim(wkItemCode) = strKeyValue(0) Then
                        ' Rows whose location is "?????" are passed over without a parts master
                        ' check.
                        If RTrim(wkLocation) <> "?????" Then
                            wkCount = fSearchPartM(RTrim(gstrctCALNOREX.strBhk), RTrim(wkItemInCode), wkFlg)
                            Select Case wkCount
                                Case 1
                                    ' Only a part whose flag comes back "D" gets delivery records.
                                    ' Any other found part leaves -2, unless an earlier row
                                    ' already reached 1.
                                    If wkFlg = "D" Then
                                        '２）レコードデータ未作成(再ﾘﾄﾗｲ)なら作成
                                        Select Case fMakeDelivery(strKeyCP)
                                            Case 0
                                                If fNotPackForDelv(strKeyCP) = 0 Then
                                                    fSearchData3 = 1
                                                Else
                                                    GoTo fExit
                                                End If
                                            Case -1
                                                fSearchData3 = -1
                                                GoTo fExit
                                                '２）Error 
                                        End Select
                                    Else
                                        If fSearchData3 <> 1 Then
                                            fSearchData3 = -2
                                        End If
                                    End If
                                Case -1
                                    fSearchData3 = -1
                                    GoTo fExit
                                Case 0
                            End Select
                        End If
                    Else
                        GoTo fExit
                    End If
                    i = i + 1
                    If tmpStr.Count = i Then '２）該当するデータがなくなったらLoop抜け
                        GoTo fExit
                    End If
                Loop
            End If
        Catch ex As System.Exception
            fSearchData3 = -1
            sErrLog(gAppName, "fSearchData3", ex.ToString())
        Finally

            If intCount <> -1 Then
                intCount = -1
            End If

            ' GoTo fExit leaves the Try through Finally, so this check also runs after every early
            ' exit that left -1, and when no PACKCP row was found at all. A 0 from fItemNotPack
            ' turns that outcome into success (1).
            If fSearchData3 = -1 Then
                If fItemNotPack() = 0 Then
                    fSearchData3 = 1
                End If
            End If
        End Try
fExit:

    End Function
    '２）納品データ用レコードの作成
    Private Function fMakeDelivery(ByVal pstrKey As String) As Integer

        Dim strWKKey As String
        Dim intCount As Integer
        Dim strQty As String
        Dim stocks() As STRCT_KEY_STOCK
        Dim qty As Integer
        Dim count As Integer
        Dim cpFiled As String()
        Dim cpFiledData As String()

        ReDim cpFiled(53)
        ReDim cpFiledData(53)
        ' Returns 1 after every gathered stock entry is inserted as a PACKCP record. Returns 0
        ' when a row finds no stock, with nothing inserted. Returns -1 on any other failure,
        ' including an exception.
        fMakeDelivery = -1

        Try


            Dim str As String = Nothing
            Dim tmpStr_item As Dictionary(Of String, String)
            tmpStr_item = New Dictionary(Of String, String)

            Dim wkBunkatsu As String = ""
            Dim wkPicsType As String = ""
            Dim wkCstmid As String = ""
            Dim wkCstmCode As String = ""
            Dim wkCenterCode As String = ""
            Dim wkBhk As String = ""
            Dim wkItemInCode As String = ""
            Dim wkPartID As String = ""
            Dim wkTempSerial As String = ""

            intCount = 0
            If tmpStr_KEYCP1.Count > 0 Then
                Do
                    tmpStr_item = tmpStr.Item(intCount)
                    If tmpStr_item.TryGetValue("BunkatuJ", str) = True Then
                        wkBunkatsu = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("PicsType", str) = True Then
                        wkPicsType = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("Cstmid", str) = True Then
                        wkCstmid = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("CstmCode", str) = True Then
                        wkCstmCode = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("CenterCode", str) = True Then
                        wkCenterCode = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("Bhk", str) = True Then
                        wkBhk = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("ItemInCode", str) = True Then
                        wkItemInCode = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("TempSerial", str) = True Then
                        wkTempSerial = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("PartID", str) = True Then
                        wkPartID = RTrim(str)
                    End If

                    ' count restarts at zero for every row, so after the loop it holds only the
                    ' stock quantity found for the last row. Every record inserted below is
                    ' written with that one value.
                    count = 0
                    qty = CInt(RTrim(wkBunkatsu))
                    ' With count just reset to 0, this exits when BunkatuJ is zero or negative.
                    ' Entries already gathered for earlier rows are still inserted. A non-numeric
                    ' BunkatuJ makes CInt throw, which ends in the Catch with -1.
                    If count >= qty Then
                        Exit Do
                    Else
                        ' stocks grows by one entry per row, so its index matches the row index
                        ' intCount.
                        ReDim Preserve stocks(intCount)
                        With stocks(intCount)
                            .PicsType = RTrim(wkPicsType)
                            .Cstmid = RTrim(wkCstmid)
                            .CstmCode = RTrim(wkCstmCode)
                            .CenterCode = RTrim(wkCenterCode)
                            .Bhk = RTrim(wkBhk)
                            .ItemID = "D"
                            .ItemCode = RTrim(wkItemInCode)
                            .PACKPLAN_CaseType = Space(3)
                            .Product = mstrProductPP
                            .PACKPLAN_PartID = RTrim(wkPartID)
                            .PACKPLAN_TempSerial = RTrim(wkTempSerial)
                            ' Qty starts as five blanks and must come back numeric from
                            ' fSearchStock2; IsNumeric below guards the CInt.
                            .Qty = Space(5)
                        End With
                        ' A 1 means stock was found and its Qty is added. A 0 means no stock, and
                        ' the function returns 0 before anything is inserted. Any other value, or
                        ' a non-numeric Qty, returns -1.
                        Select Case fSearchStock2(stocks(intCount))
                            Case 1 '存在する場合
                                If IsNumeric(stocks(intCount).Qty) = True Then
                                    strQty = stocks(intCount).Qty
                                    count += CInt(strQty)
                                Else
                                    GoTo fExit
                                End If
                            Case 0
                                fMakeDelivery = 0
                                GoTo fExit
                            Case Else
                                GoTo fExit
                        End Select
                        intCount = intCount + 1
                        If tmpStr.Count = intCount Then
                            Exit Do
                        End If
                    End If
                Loop
            End If
            'PACKCPレコード作成
            cpFiled(0) = "HandyNo"
            cpFiled(1) = "PicsType"
            cpFiled(2) = "Cstmid"
            cpFiled(3) = "CstmCode"
            cpFiled(4) = "TrSectionId"
            cpFiled(5) = "TrSection"
            cpFiled(6) = "PickFlag"
            cpFiled(7) = "WKSumDate"
            cpFiled(8) = "ProductDate"
            cpFiled(9) = "Shift"
            cpFiled(10) = "Line"
            cpFiled(11) = "PackNo"
            cpFiled(12) = "ItemID"
            cpFiled(13) = "ItemGr"
            cpFiled(14) = "ItemCode" '出荷Ｐ品番
            cpFiled(15) = "ItemMCode"
            cpFiled(16) = "ItemCodeDisp"
            cpFiled(17) = "ItemInID"
            cpFiled(18) = "ItemInCode" '内箱品番
            cpFiled(19) = "ItemInCodeDisp"
            cpFiled(20) = "PackQtyP"
            cpFiled(21) = "PackQtyJ" '出荷Ｊ数
            cpFiled(22) = "CaseQty"
            cpFiled(23) = "CenterCode"
            cpFiled(24) = "Bhk"
            cpFiled(25) = "SortLctn1"
            cpFiled(26) = "SortLctn2"
            cpFiled(27) = "SortLctn3"
            cpFiled(28) = "DisplayLctn"
            cpFiled(29) = "PairLctn"
            cpFiled(30) = "StockLctn" '出荷Ｐロケ
            cpFiled(31) = "PlanSerial"
            cpFiled(32) = "SerialNo"
            cpFiled(33) = "TempSerial"
            cpFiled(34) = "ScanDate"
            cpFiled(35) = "ScanTime"
            cpFiled(36) = "UserNo"
            cpFiled(37) = "StartDate"
            cpFiled(38) = "StartTime"
            cpFiled(39) = "EndDate"
            cpFiled(40) = "EndTime"
            cpFiled(41) = "PartID"
            cpFiled(42) = "HosoYou"
            cpFiled(43) = "HosoTan"
            cpFiled(44) = "HosoZai"
            cpFiled(45) = "Inz"
            cpFiled(46) = "SetDaisu"
            cpFiled(47) = "PalLctn"
            cpFiled(48) = "OffDate"
            cpFiled(49) = "OffTime"
            cpFiled(50) = "S6030"
            cpFiled(51) = "PartName"
            cpFiled(52) = "BunkatuJ"
            cpFiled(53) = "Filler"

            ' intCount is reused here as the stock index, starting again from 0.
            For intCount = 0 To stocks.Length - 1
                If fSetPackCpValue(cpFiledData, cpFiled, stocks(intCount), pstrKey) = -1 Then
                    GoTo fExit
                Else
                    ' This replaces the "00000" placeholder set by fSetPackCpValue. PadLeft only
                    ' widens: count 42 gives "00042", while 123456 stays six digits.
                    cpFiledData(20) = CStr(count).PadLeft(5, "0"c)
                    '２）納品データを作成する
                    strWKKey = "INSERT INTO PACKCP ("
                    For ii As Integer = 0 To 53
                        strWKKey = strWKKey & cpFiled(ii) & ","
                    Next
                    strWKKey = strWKKey & " ) VALUES ("
                    For ii As Integer = 0 To 53
                        If ii <> 53 Then
                            strWKKey = strWKKey & "'" & Replace(cpFiledData(ii), "'", "''") & "',"
                        Else
                            strWKKey = strWKKey & "'" & Replace(cpFiledData(ii), "'", "''") & "'"
                        End If
                    Next
                    strWKKey = strWKKey & ")"
                    affected_rows = dbClient.Execute(strWKKey)

                    ' Records inserted by earlier passes of this loop are not removed here when a
                    ' later insert fails.
                    If (affected_rows = 0) Then
                        sErrLog(gAppName, "fMakeDelivery", "Can NOT Insert Data:" & cpFiledData(14) & cpFiledData(17) & cpFiledData(18) & cpFiledData(52) & cpFiledData(30) & cpFiledData(31))
                        'ＤＢアクセスエラーの場合は、とりあえずエラーとする
                        GoTo fExit
                    End If
                    'DispKQty(ii帳).フィールド　之出荷Ｐロケ先頭8桁and品番　と　最大出荷Ｐ数量　を条件に取得した出力情報リストのロケで出力リストに既にあればそこに出荷Ｊ数を追加。無ければ出力情報リストに追加する。
                    gstrctPPDisp.fSetQty2(Mid(cpFiledData(14), 21, 5) & stocks(intCount).Location & RTrim(stocks(intCount).ItemCode), CStr(count).PadLeft(5, "0"c), 2)

                End If
            Next
            fMakeDelivery = 1
        Catch ex As System.Exception
            sErrLog(gAppName, "fMakeDelivery", ex.ToString())
        End Try
fExit:

    End Function
    'PACKCPテーブルを修正する
    Private Function fSetPackCpValue(ByRef pstrKeyValue() As String, _
                                     ByVal pstrKey() As String, _
                                     ByVal pstrctStock As STRCT_KEY_STOCK, _
                                     ByVal pstrIndex As String) As Integer
        ' Fills pstrKeyValue in place, index for index with the column names in cpFiled, so the
        ' two lists must keep the same order. Returns 0 whenever it completes; an exception
        ' propagates to the caller's Catch.
        fSetPackCpValue = -1

        Dim xkbPack As Dictionary(Of String, String)
        xkbPack = New Dictionary(Of String, String)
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
        Dim strPackNo As String = ""
        Dim strItemID As String = ""
        Dim strItemGr As String = ""
        Dim strItemCode As String = ""
        Dim strItemMCode As String = ""
        Dim strItemCodeDisp As String = ""
        Dim strItemInCode As String = ""
        Dim strItemInCodeDisp As String = ""
        Dim strPackQtyJ As String = ""
        Dim strCaseQty As String = ""
        Dim strCenterCode As String = ""
        Dim strBhk As String = ""
        Dim strSortLctn1 As String = ""
        Dim strSortLctn2 As String = ""
        Dim strSortLctn3 As String = ""
        Dim strScanDate As String = ""
        Dim strScanTime As String = ""
        Dim strUserNo As String = ""
        Dim strStartDate As String = ""
        Dim strStartTime As String = ""
        Dim strEndDate As String = ""
        Dim strEndTime As String = ""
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
        Dim strFiler As String = ""
        ' Header fields always come from the first row, whichever stock entry is being written.
        ' Only locations, serials, part ID and quantity come from pstrctStock. With no rows, the
        ' array keeps what it held and 0 is still returned.
        If tmpStr_KEYCP1.Count > 0 Then
            xkbPack = tmpStr.Item(0)
            Dim str As String = Nothing
            ' A key absent from the row leaves that field as an empty string.
            If xkbPack.TryGetValue("HandyNo", str) = True Then
                strHandyNo = RTrim(str)
            End If
            If xkbPack.TryGetValue("PicsType", str) = True Then
                strPicsType = RTrim(str)
            End If
            If xkbPack.TryGetValue("Cstmid", str) = True Then
                strCstmid = RTrim(str)
            End If
            If xkbPack.TryGetValue("CstmCode", str) = True Then
                strCstmCode = RTrim(str)
            End If
            If xkbPack.TryGetValue("TrSectionId", str) = True Then
                strTrSectionId = RTrim(str)
            End If
            If xkbPack.TryGetValue("TrSection", str) = True Then
                strTrSection = RTrim(str)
            End If
            If xkbPack.TryGetValue("WKSumDate", str) = True Then
                strWKSumDate = RTrim(str)
            End If
            If xkbPack.TryGetValue("ProductDate", str) = True Then
                strProductDate = RTrim(str)
            End If
            If xkbPack.TryGetValue("Shift", str) = True Then
                strShift = RTrim(str)
            End If
            If xkbPack.TryGetValue("Line", str) = True Then
                strLine = RTrim(str)
            End If
            If xkbPack.TryGetValue("PackNo", str) = True Then
                strPackNo = RTrim(str)
            End If
            If xkbPack.TryGetValue("ItemID", str) = True Then
                strItemID = RTrim(str)
            End If
            If xkbPack.TryGetValue("ItemGr", str) = True Then
                strItemGr = RTrim(str)
            End If
            If xkbPack.TryGetValue("ItemCode", str) = True Then
                strItemCode = RTrim(str)
            End If
            If xkbPack.TryGetValue("ItemMCode", str) = True Then
                strItemMCode = RTrim(str)
            End If
            If xkbPack.TryGetValue("ItemCodeDisp", str) = True Then
                strItemCodeDisp = RTrim(str)
            End If
            If xkbPack.TryGetValue("ItemInCode", str) = True Then
                strItemInCode = RTrim(str)
            End If
            If xkbPack.TryGetValue("ItemInCodeDisp", str) = True Then
                strItemInCodeDisp = RTrim(str)
            End If
            If xkbPack.TryGetValue("PackQtyJ", str) = True Then
                strPackQtyJ = RTrim(str)
            End If
            If xkbPack.TryGetValue("CaseQty", str) = True Then
                strCaseQty = RTrim(str)
            End If
            If xkbPack.TryGetValue("CenterCode", str) = True Then
                strCenterCode = RTrim(str)
            End If
            If xkbPack.TryGetValue("Bhk", str) = True Then
                strBhk = RTrim(str)
            End If
            If xkbPack.TryGetValue("SortLctn1", str) = True Then
                strSortLctn1 = RTrim(str)
            End If
            If xkbPack.TryGetValue("SortLctn2", str) = True Then
                strSortLctn2 = RTrim(str)
            End If
            If xkbPack.TryGetValue("SortLctn3", str) = True Then
                strSortLctn3 = RTrim(str)
            End If
            If xkbPack.TryGetValue("ScanDate", str) = True Then
                strScanDate = RTrim(str)
            End If
            If xkbPack.TryGetValue("ScanTime", str) = True Then
                strScanTime = RTrim(str)
            End If
            If xkbPack.TryGetValue("UserNo", str) = True Then
                strUserNo = RTrim(str)
            End If
            If xkbPack.TryGetValue("StartDate", str) = True Then
                strStartDate = RTrim(str)
            End If
            If xkbPack.TryGetValue("StartTime", str) = True Then
                strStartTime = RTrim(str)
            End If
            If xkbPack.TryGetValue("EndDate", str) = True Then
                strEndDate = RTrim(str)
            End If
            If xkbPack.TryGetValue("EndTime", str) = True Then
                strEndTime = RTrim(str)
            End If
            If xkbPack.TryGetValue("HosoYou", str) = True Then
                strHosoYou = RTrim(str)
            End If
            If xkbPack.TryGetValue("HosoTan", str) = True Then
                strHosoTan = RTrim(str)
            End If
            If xkbPack.TryGetValue("HosoZai", str) = True Then
                strHosoZai = RTrim(str)
            End If
            If xkbPack.TryGetValue("Inz", str) = True Then
                strInz = RTrim(str)
            End If
            If xkbPack.TryGetValue("SetDaisu", str) = True Then
                strSetDaisu = RTrim(str)
            End If
            If xkbPack.TryGetValue("PalLctn", str) = True Then
                strPalLctn = RTrim(str)
            End If
            If xkbPack.TryGetValue("OffDate", str) = True Then
                strOffDate = RTrim(str)
            End If
            If xkbPack.TryGetValue("OffTime", str) = True Then
                strOffTime = RTrim(str)
            End If
            If xkbPack.TryGetValue("S6030", str) = True Then
                strS6030 = RTrim(str)
            End If
            If xkbPack.TryGetValue("PartName", str) = True Then
                strPartName = RTrim(str)
            End If
            If xkbPack.TryGetValue("Filler", str) = True Then
                strFiler = RTrim(str)
            End If
            pstrKeyValue(0) = RTrim(strHandyNo)
            pstrKeyValue(1) = RTrim(strPicsType)
            pstrKeyValue(2) = RTrim(strCstmid)
            pstrKeyValue(3) = RTrim(strCstmCode)
            pstrKeyValue(4) = RTrim(strTrSectionId)
            pstrKeyValue(5) = RTrim(strTrSection)
            ' PickFlag and ItemInID are both written as "D", matching the ItemID "D" set on the
            ' stock entry.
            pstrKeyValue(6) = "D"
            pstrKeyValue(7) = RTrim(strWKSumDate)
            pstrKeyValue(8) = RTrim(strProductDate)
            pstrKeyValue(9) = RTrim(strShift)
            pstrKeyValue(10) = RTrim(strLine)
            pstrKeyValue(11) = RTrim(strPackNo)
            pstrKeyValue(12) = RTrim(strItemID)
            pstrKeyValue(13) = RTrim(strItemGr)
            pstrKeyValue(14) = RTrim(strItemCode)
            pstrKeyValue(15) = RTrim(strItemMCode)
            pstrKeyValue(16) = RTrim(strItemCodeDisp)
            pstrKeyValue(17) = "D"
            pstrKeyValue(18) = RTrim(strItemInCode)
            pstrKeyValue(19) = RTrim(strItemInCodeDisp)
            ' This is a placeholder. fMakeDelivery overwrites index 20 with the padded stock
            ' quantity after this returns.
            pstrKeyValue(20) = "00000"
            pstrKeyValue(21) = RTrim(strPackQtyJ)
            pstrKeyValue(22) = RTrim(strCaseQty)
            pstrKeyValue(23) = RTrim(strCenterCode)
            pstrKeyValue(24) = RTrim(strBhk)
            pstrKeyValue(25) = RTrim(strSortLctn1)
            pstrKeyValue(26) = RTrim(strSortLctn2)
            pstrKeyValue(27) = RTrim(strSortLctn3)
            ' DisplayLctn and StockLctn both take the stock location. PlanSerial and TempSerial
            ' both take the stock serial number.
            pstrKeyValue(28) = pstrctStock.Location
            pstrKeyValue(29) = pstrctStock.LOCATION_PairLocation
            pstrKeyValue(30) = pstrctStock.Location
            pstrKeyValue(31) = pstrctStock.SerialNo
            pstrKeyValue(32) = Space(5)
            pstrKeyValue(33) = pstrctStock.SerialNo
            pstrKeyValue(34) = RTrim(strScanDate)
            pstrKeyValue(35) = RTrim(strScanTime)
            pstrKeyValue(36) = RTrim(strUserNo)
            pstrKeyValue(37) = RTrim(strStartDate)
            pstrKeyValue(38) = RTrim(strStartTime)
            pstrKeyValue(39) = RTrim(strEndDate)
            pstrKeyValue(40) = RTrim(strEndTime)
            pstrKeyValue(41) = pstrctStock.PACKPLAN_PartID
            pstrKeyValue(42) = RTrim(strHosoYou)
            pstrKeyValue(43) = RTrim(strHosoTan)
            pstrKeyValue(44) = RTrim(strHosoZai)
            pstrKeyValue(45) = RTrim(strInz)
            pstrKeyValue(46) = RTrim(strSetDaisu)
            pstrKeyValue(47) = RTrim(strPalLctn)
            pstrKeyValue(48) = RTrim(strOffDate)
            pstrKeyValue(49) = RTrim(strOffTime)
            pstrKeyValue(50) = RTrim(strS6030)
            pstrKeyValue(51) = RTrim(strPartName)
            ' BunkatuJ on the new record carries the stock quantity string, not the source row's
            ' BunkatuJ.
            pstrKeyValue(52) = pstrctStock.Qty
            pstrKeyValue(53) = RTrim(strFiler)
        End If
        fSetPackCpValue = 0
    End Function
End Module

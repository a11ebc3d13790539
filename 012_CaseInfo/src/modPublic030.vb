' Looks up and moves packing records through one database client, building every WHERE and INSERT
' as text with quote-doubled literals. A PACKAP row is found by its key columns, named by a
' tab-joined key string, and then moved: a copy with fresh scan, end and serial values is inserted
' into PACKAJ before the source row is deleted. The key string built by fRowKey is split back into
' the seven parameters of ROW_KEY, so both must keep the same column order. Query results and row
' counts sit in module fields that each call overwrites, and case, device and display values are
' read from and written to global structures.
Option Strict On
Option Explicit On
Imports System.Array
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft
Imports BTClientLib
Imports btrCallerDotNet

Module modPublic030
    ''' <summary>
    ''' Every Query and Execute in this module goes through this one client.
    ''' </summary>
    Dim dbClient As BTClientLib.BtrieveDbClient
    ''' <summary>
    ''' Shared result list, replaced by the queries in fGetLine, fMakePackAJ and fOpenPackAP. Code
    ''' that loops over query rows while calling into these methods must keep its own list, as
    ''' fSearchPackAPEx does, or the rows it is walking are swapped out mid-loop.
    ''' </summary>
    Dim tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count of the latest Execute. fMakePackAJ and fSetVanPJ read it on the line right after
    ''' their Execute, before any other call can overwrite it.
    ''' </summary>
    Dim affected_rows As Integer
    'パレットカードのラインを取得
    Function fGetLine(ByVal pstrAlratraCaseNo As String) As Integer
        Dim intCount As Integer             '   配列数
        ' strSelect(i) holds the column name and strWhere(i) the value it must equal. The two
        ' arrays are paired by index when the WHERE text is built, so both must keep the same
        ' order.
        Dim strSelect(11) As String         '   取得項目
        Dim strWhere(11) As String          '   検索キー
        Dim strSql As String                '   SQL文
        Dim strLine As String               '   ライン

        ' Returns 1 when a PLAN row is found and -1 when none is found or an exception occurs. The
        ' case keys come from gstrctKDHT and gstrctAlratraCase, not from the parameter.
        fGetLine = -1
        Try

            strSelect(0) = "PicsType"
            strSelect(1) = "CstmId"
            strSelect(2) = "CstmCode"
            strSelect(3) = "YYYYMMDDS"
            strSelect(4) = "Msc"
            strSelect(5) = "Pnt"
            strSelect(6) = "Trm"
            strSelect(7) = "Gr"
            strSelect(8) = "Lot"
            strSelect(9) = "Seq"
            strSelect(10) = "Kukuri"
            strSelect(11) = "Line"

            ' The first three keys come from the device settings in gstrctKDHT, and the next seven
            ' come from the current case in gstrctAlratraCase.
            strWhere(0) = gstrctKDHT.strPackType    '2013.02Upd,2013.09
            strWhere(1) = gstrctKDHT.strCstmid
            strWhere(2) = gstrctKDHT.strCstmCode
            strWhere(3) = gstrctAlratraCase.YYYYMMDDS
            strWhere(4) = gstrctAlratraCase.Msc
            strWhere(5) = gstrctAlratraCase.Pnt
            strWhere(6) = gstrctAlratraCase.Trm
            strWhere(7) = gstrctAlratraCase.Gr
            strWhere(8) = gstrctAlratraCase.Lot
            strWhere(9) = gstrctAlratraCase.Seq
            ' The last two keys are not taken from the case. They are fixed blank strings of eight
            ' and two spaces.
            strWhere(10) = Space(8)
            strWhere(11) = Space(2)


            strSql = ""

            ' Each condition has the form column = 'value', with fSqlValue doubling any quote in
            ' the value, and the conditions are joined by " and ". For example, the first two give
            ' PicsType = 'x' and CstmId = 'y'.
            strSql = strSelect(0) & " = '" & fSqlValue(strWhere(0)) & "'"
            strSql = strSql & " and " & strSelect(1) & " = '" & fSqlValue(strWhere(1)) & "'"
            strSql = strSql & " and " & strSelect(2) & " = '" & fSqlValue(strWhere(2)) & "'"
            strSql = strSql & " and " & strSelect(3) & " = '" & fSqlValue(strWhere(3)) & "'"
            strSql = strSql & " and " & strSelect(4) & " = '" & fSqlValue(strWhere(4)) & "'"
            strSql = strSql & " and " & strSelect(5) & " = '" & fSqlValue(strWhere(5)) & "'"
            strSql = strSql & " and " & strSelect(6) & " = '" & fSqlValue(strWhere(6)) & "'"
            strSql = strSql & " and " & strSelect(7) & " = '" & fSqlValue(strWhere(7)) & "'"
            strSql = strSql & " and " & strSelect(8) & " = '" & fSqlValue(strWhere(8)) & "'"
            strSql = strSql & " and " & strSelect(9) & " = '" & fSqlValue(strWhere(9)) & "'"
            strSql = strSql & " and " & strSelect(10) & " = '" & fSqlValue(strWhere(10)) & "'"
            strSql = strSql & " and " & strSelect(11) & " = '" & fSqlValue(strWhere(11)) & "'"

            ' Only the first returned row is used; any further matches are ignored.
            tmpStr = dbClient.Query("SELECT * FROM PLAN WHERE " & strSql)

            Dim tmpDict As New Dictionary(Of String, String)
            strLine = ""
            ' With no matching row the function exits and keeps -1, and gstrctPLDispData.strLine
            ' is left unchanged.
            If tmpStr.Count > 0 Then
                tmpDict = tmpStr(0)

                Dim value As String = Nothing
                If tmpDict.TryGetValue("Line", value) Then
                    ' The stored value is right-trimmed, so trailing padding is dropped. If the
                    ' row has no Line column, strLine stays empty but the function still returns
                    ' 1.
                    strLine = RTrim(value)
                End If

                ' The result is handed back through the global display data, not through the
                ' return value.
                gstrctPLDispData.strLine = strLine
                fGetLine = 1

            Else
                Exit Function
            End If

        Catch ex As Exception
            ' Any failure is passed to sErrLog under this method's name, and -1 is returned.
            sErrLog(gAppName, "fGetLine", ex.ToString)
        End Try

    End Function
    'シリアル番号が存在しない時のファイル更新処理(PackAPの削除はシリアル存在時のみのため)
    Function fUpdProc(ByRef pstrKey As String, Optional ByVal pintPartFlag As Integer = 0) As Integer
        Dim intRet As Integer

        ' Returns 1 only when both steps succeed, and -1 otherwise. The helpers it calls use 0 for
        ' success, so callers of this method test for 1, not 0.
        fUpdProc = -1
        Try
            ' fMakePackAJ reads the PACKAP row by the same key, so it must run before the delete.
            ' If no PACKAP row matches, it still returns 0 and the delete goes ahead. Default
            ' flags 0 and 0 make the copy take its SerialNo from gstrctPLDispData.strSerial unless
            ' pintPartFlag is 2 or the row's ItemID is "B".
            intRet = fMakePackAJ(pstrKey, pintPartFlag)
            If intRet <> 0 Then Exit Function
            'PackAPのレコード削除
            intRet = fDeletePackAP(pstrKey)
            ' If the delete fails, -1 is returned after the PACKAJ row has already been added.
            ' This method does nothing to remove that row.
            If intRet <> 0 Then Exit Function
            fUpdProc = 1
        Catch ex As Exception
            sErrLog(gAppName, "fUpdProc", ex.ToString)
        End Try

    End Function
    'パレット単位検品対応2014.11
    Function fUpdProc2(ByRef pstrKey As String, Optional ByVal pintPartFlag As Integer = 0, Optional ByVal pintBatchFlag As Integer = 0) As Integer
        Dim intRet As Integer

        ' Same flow as fUpdProc, except that pintBatchFlag is forwarded. With a batch flag of 1,
        ' an Item-level row gets its SerialNo from its own TempSerial instead of from the display
        ' serial.
        fUpdProc2 = -1
        Try
            ' A nonzero result from the copy step stops the flow before fDeletePackAP, so the
            ' PACKAP row stays in place.
            intRet = fMakePackAJ(pstrKey, pintPartFlag, pintBatchFlag)
            If intRet <> 0 Then Exit Function
            'PackAPのレコード削除
            intRet = fDeletePackAP(pstrKey)
            If intRet <> 0 Then Exit Function
            fUpdProc2 = 1
        Catch ex As Exception
            sErrLog(gAppName, "fUpdProc2", ex.ToString)
        End Try

    End Function
    'PACKAJの新規レコード作成
    Private Function fMakePackAJ(ByVal pstrKey As String, Optional ByVal pintPartFlag As Integer = 0, Optional ByVal pintBatchFlag As Integer = 0) As Integer
        Dim i As Integer                            '   カウンタ
        Dim strSql As String                        'sql文
        ' These 58 names give the INSERT column order, and strValue(i) must hold the value for
        ' strFields(i). A column added here needs a matching slot in strValue, a read below and an
        ' assignment below.
        Dim strFields() As String = {"HandyNo", "PicsType", "Cstmid", "CstmCode", "TrSectionId", "TrSection", "Flag", "WKSumDate", "ProductDate", "Shift", "Line", "PackNo", "PaletteID", "ItemGr", "ItemID", "ItemCode", "ItemMCode", "ItemCodeDisp", "ItemInID", "ItemInCode", "ItemInCodeDisp", "PackQtyP", "PackQtyJ", "CaseQty", "CenterCode", "Bhk", "SortLctn1", "SortLctn2", "SortLctn3", "DisplayLctn", "PairLctn", "StockLctn", "PlanSerial", "SerialNo", "TempSerial", "ScanDate", "ScanTime", "UserNo", "StartDate", "StartTime", "EndDate", "EndTime", "PartID", "HosoYou", "HosoTan", "HosoZai", "Inz", "SetDaisu", "PalLctn", "OffDate", "OffTime", "S6030", "PartName", "BunkatuJ", "CartonType", "CarryOutSectionId", "CarryOutSection", "Filler"}                 'フィールド名
        ' Its upper bound of 57 gives 58 slots, one for each name in strFields.
        Dim strValue(57) As String                  '値
        Dim strScanDate As String                   '日付
        Dim strScanTime As String                   '時刻
        Dim strUserNo As String                     'ユーザーＩＤ

        'ローカル変数
        Dim strHandyNo As String                    'ハンディＮｏ
        Dim strPicsType As String                   'ＰＩＣＳタイプ
        Dim strCstmid As String                     'パレットNO
        Dim strCstmCode As String                   'ケース固有No
        Dim strTrSectionId As String                  '移動元拠点１(センターID)
        Dim strTrSection As String                  '移動元拠点１(センターコード)
        Dim strFlag As String                       'フラッグ"7"
        Dim strWKSumDate As String                  '集計日付
        Dim strProductDate As String                '生産日付
        Dim strShift As String                      'シフト
        Dim strLine As String                       '(現在不使用)
        Dim strPackNo As String                     'パック№
        Dim strPaletteID As String                  'パレット番号
        Dim strItemGr As String                     'ItemGr
        Dim strItemID As String                     'Item番号(プラン)
        Dim strItemCode As String                   'Item番号(パレットカード)
        Dim strItemMCode As String                  'Item番号(パレットカード)
        Dim strItemCodeDisp As String               'Item番号(パレットカード)
        Dim strItemInID As String                   'Item番号(内箱)
        Dim strItemInCode As String                 'Item番号(内箱)
        Dim strItemInCodeDisp As String             'Item番号(内箱)
        Dim strPackQtyP As String                   '入数(パレットカード)
        Dim strPackQtyJ As String                   '入数(内箱)
        Dim strCaseQty As String                    '配数
        Dim strCenterCode As String                 'ラックナンバー(不使用)
        Dim strBhk As String                        'ブロック(不使用)
        Dim strSortLctn1 As String                  'クロスドック(分類1)
        Dim strSortLctn2 As String                  'クロスドック(分類2)
        Dim strSortLctn3 As String                  'クロスドック(分類3)
        Dim strDisplayLctn As String                '陳列位置(不使用)
        Dim strPairLctn As String                   '配置位置(不使用)
        Dim strStockLctn As String                  '在庫ロケーション(不使用)
        Dim strPlanSerial As String                 '検品プランシリアル番号
        Dim strSerialNo As String                   'ハンディのシリアル番号
        Dim strTempSerial As String                 '一時シリアル番号
        Dim strRecScanDate As String                'スキャン日付(不使用)
        Dim strRecScanTime As String                'スキャン時刻(不使用)
        Dim strRecUserNo As String                  'ユーザーＩＤ(不使用)
        Dim strStartDate As String                  '作業開始日付
        Dim strStartTime As String                  '作業開始時刻
        Dim strEndDate As String                    '作業終了日付
        Dim strEndTime As String                    '作業終了時刻
        Dim strPartID As String                     'PartID(不使用)
        Dim strHosoYou As String                    '包装容量(詰所着色設定)
        Dim strHosoTan As String                    '包装単位(不使用)
        Dim strHosoZai As String                    '包装材(不使用)
        Dim strInz As String                        'Inz(不使用)
        Dim strSetDaisu As String                   '設定台数(不使用)
        Dim strPalLctn As String                    '棚のNO(WMSで使用)
        Dim strOffDate As String                    '出荷日付
        Dim strOffTime As String                    '出荷時刻
        Dim strS6030 As String                      '検品基準時間
        Dim strPartName As String                   'PART名(不使用)
        Dim strBunkatuJ As String                   '分割数(不使用)
        Dim strCartonType As String                 'Carton区分(不使用)
        Dim strCarryOutSectionId As String          '移動先拠点コード(不使用)
        Dim strCarryOutSection As String            '移動先拠点名(不使用)
        Dim strFiller As String                     'フィラー(不使用)
        Dim rsPackAP As New Dictionary(Of String, String)

        strSql = ""
        ' Returns 0 on success and -1 on failure, the reverse of fUpdProc and fUpdProc2. A key
        ' that matches no PACKAP row also returns 0.
        fMakePackAJ = -1
        Try
            '事前処理
            strScanDate = fgetDefaultDate("")
            strScanTime = fgetDefaultTime("")
            ' UserNo in the copy is the current device user, not the user stored in the source
            ' row.
            strUserNo = gstrctKDHT.strUserNo

            ' Only the PACKAP row of the key (fRowKey) is copied.
            tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " & ROW_KEY, Split(pstrKey, vbTab))

            ' The query above splits pstrKey at each tab into @p0 to @p6, so the key must hold the
            ' seven values of fRowKey in ROW_KEY order. Every local starts empty, so a column
            ' absent from the row is written as an empty string.
            strHandyNo = ""
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strTrSectionId = ""
            strTrSection = ""
            strFlag = ""
            strWKSumDate = ""
            strProductDate = ""
            strShift = ""
            strLine = ""
            strPackNo = ""
            strPaletteID = ""
            strItemGr = ""
            strItemID = ""
            strItemCode = ""
            strItemMCode = ""
            strItemCodeDisp = ""
            strItemInID = ""
            strItemInCode = ""
            strItemInCodeDisp = ""
            strPackQtyP = ""
            strPackQtyJ = ""
            strCaseQty = ""
            strCenterCode = ""
            strBhk = ""
            strSortLctn1 = ""
            strSortLctn2 = ""
            strSortLctn3 = ""
            strDisplayLctn = ""
            strPairLctn = ""
            strStockLctn = ""
            strPlanSerial = ""
            strSerialNo = ""
            strTempSerial = ""
            strRecScanDate = ""
            strRecScanTime = ""
            strRecUserNo = ""
            strStartDate = ""
            strStartTime = ""
            strEndDate = ""
            strEndTime = ""
            strPartID = ""
            strHosoYou = ""
            strHosoTan = ""
            strHosoZai = ""
            strInz = ""
            strSetDaisu = ""
            strPalLctn = ""
            strOffDate = ""
            strOffTime = ""
            strS6030 = ""
            strPartName = ""
            strBunkatuJ = ""
            strCartonType = ""
            strCarryOutSectionId = ""
            strCarryOutSection = ""
            strFiller = ""

            ' With no source row, the INSERT is skipped and the function falls through to return
            ' 0, so the caller still treats the step as done.
            If tmpStr.Count > 0 Then
                rsPackAP = tmpStr(0)

                Dim fieldvalue As String = Nothing
                ' Each column is read by the name at the same index in strFields. The value is
                ' right-trimmed, and RTrim turns Nothing into an empty string.
                If rsPackAP.TryGetValue(strFields(0), fieldvalue) Then
                    strHandyNo = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(1), fieldvalue) Then
                    strPicsType = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(2), fieldvalue) Then
                    strCstmid = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(3), fieldvalue) Then
                    strCstmCode = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(4), fieldvalue) Then
                    strTrSectionId = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(5), fieldvalue) Then
                    strTrSection = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(6), fieldvalue) Then
                    strFlag = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(7), fieldvalue) Then
                    strWKSumDate = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(8), fieldvalue) Then
                    strProductDate = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(9), fieldvalue) Then
                    strShift = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(10), fieldvalue) Then
                    strLine = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(11), fieldvalue) Then
                    strPackNo = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(12), fieldvalue) Then
                    strPaletteID = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(13), fieldvalue) Then
                    strItemGr = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(14), fieldvalue) Then
                    strItemID = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(15), fieldvalue) Then
                    strItemCode = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(16), fieldvalue) Then
                    strItemMCode = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(17), fieldvalue) Then
                    strItemCodeDisp = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(18), fieldvalue) Then
                    strItemInID = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(19), fieldvalue) Then
                    strItemInCode = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(20), fieldvalue) Then
                    strItemInCodeDisp = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(21), fieldvalue) Then
                    strPackQtyP = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(22), fieldvalue) Then
                    strPackQtyJ = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(23), fieldvalue) Then
                    strCaseQty = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(24), fieldvalue) Then
                    strCenterCode = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(25), fieldvalue) Then
                    strBhk = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(26), fieldvalue) Then
                    strSortLctn1 = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(27), fieldvalue) Then
                    strSortLctn2 = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(28), fieldvalue) Then
                    strSortLctn3 = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(29), fieldvalue) Then
                    strDisplayLctn = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(30), fieldvalue) Then
                    strPairLctn = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(31), fieldvalue) Then
                    strStockLctn = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(32), fieldvalue) Then
                    strPlanSerial = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(33), fieldvalue) Then
                    strSerialNo = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(34), fieldvalue) Then
                    strTempSerial = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(35), fieldvalue) Then
                    strRecScanDate = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(36), fieldvalue) Then
                    strRecScanTime = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(37), fieldvalue) Then
                    strRecUserNo = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(38), fieldvalue) Then
                    strStartDate = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(39), fieldvalue) Then
                    strStartTime = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(40), fieldvalue) Then
                    strEndDate = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(41), fieldvalue) Then
                    strEndTime = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(42), fieldvalue) Then
                    strPartID = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(43), fieldvalue) Then
                    strHosoYou = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(44), fieldvalue) Then
                    strHosoTan = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(45), fieldvalue) Then
                    strHosoZai = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(46), fieldvalue) Then
                    strInz = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(47), fieldvalue) Then
                    strSetDaisu = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(48), fieldvalue) Then
                    strPalLctn = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(49), fieldvalue) Then
                    strOffDate = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(50), fieldvalue) Then
                    strOffTime = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(51), fieldvalue) Then
                    strS6030 = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(52), fieldvalue) Then
                    strPartName = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(53), fieldvalue) Then
                    strBunkatuJ = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(54), fieldvalue) Then
                    strCartonType = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(55), fieldvalue) Then
                    strCarryOutSectionId = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(56), fieldvalue) Then
                    strCarryOutSection = RTrim(fieldvalue)
                End If
                If rsPackAP.TryGetValue(strFields(57), fieldvalue) Then
                    strFiller = RTrim(fieldvalue)
                End If


                'フィールド名のセット
                strFields(0) = "HandyNo"
                ' Most values are copied from the source row unchanged apart from trimming. The
                ' exceptions are Flag, SerialNo, TempSerial, the scan fields, UserNo and the end
                ' fields, which are set below.
                strValue(0) = RTrim(strHandyNo)
                strFields(1) = "PicsType"
                strValue(1) = RTrim(strPicsType)
                strFields(2) = "Cstmid"
                strValue(2) = RTrim(strCstmid)
                strFields(3) = "CstmCode"
                strValue(3) = RTrim(strCstmCode)
                strFields(4) = "TrSectionId"
                strValue(4) = RTrim(strTrSectionId)
                strFields(5) = "TrSection"
                strValue(5) = RTrim(strTrSection)
                strFields(6) = "Flag"
                ' Flag is always written as "7", whatever the PACKAP row held.
                strValue(6) = "7"
                strFields(7) = "WKSumDate"
                strValue(7) = RTrim(strWKSumDate)
                strFields(8) = "ProductDate"
                strValue(8) = RTrim(strProductDate)
                strFields(9) = "Shift"
                strValue(9) = RTrim(strShift)
                strFields(10) = "Line"
                strValue(10) = RTrim(strLine)
                strFields(11) = "PackNo"
                strValue(11) = RTrim(strPackNo)
                strFields(12) = "PaletteID"
                strValue(12) = RTrim(strPaletteID)
                strFields(13) = "ItemGr"
                strValue(13) = RTrim(strItemGr)
                strFields(14) = "ItemID"
                strValue(14) = RTrim(strItemID)
                strFields(15) = "ItemCode"
                strValue(15) = RTrim(strItemCode)
                strFields(16) = "ItemMCode"
                strValue(16) = RTrim(strItemMCode)
                strFields(17) = "ItemCodeDisp"
                strValue(17) = RTrim(strItemCodeDisp)
                strFields(18) = "ItemInID"
                strValue(18) = RTrim(strItemInID)
                strFields(19) = "ItemInCode"
                strValue(19) = RTrim(strItemInCode)
                strFields(20) = "ItemInCodeDisp"
                strValue(20) = RTrim(strItemInCodeDisp)
                strFields(21) = "PackQtyP"
                strValue(21) = RTrim(strPackQtyP)
                strFields(22) = "PackQtyJ"
                strValue(22) = RTrim(strPackQtyJ)
                strFields(23) = "CaseQty"
                strValue(23) = RTrim(strCaseQty)
                strFields(24) = "CenterCode"
                strValue(24) = RTrim(strCenterCode)
                strFields(25) = "Bhk"
                strValue(25) = RTrim(strBhk)
                strFields(26) = "SortLctn1"
                strValue(26) = RTrim(strSortLctn1)
                strFields(27) = "SortLctn2"
                strValue(27) = RTrim(strSortLctn2)
                strFields(28) = "SortLctn3"
                strValue(28) = RTrim(strSortLctn3)
                strFields(29) = "DisplayLctn"
                strValue(29) = RTrim(strDisplayLctn)
                strFields(30) = "PairLctn"
                strValue(30) = RTrim(strPairLctn)
                strFields(31) = "StockLctn"
                strValue(31) = RTrim(strStockLctn)
                strFields(32) = "PlanSerial"
                strValue(32) = RTrim(strPlanSerial)
                strFields(33) = "SerialNo"
                '2014.11パレット単位検品
                strFields(34) = "TempSerial"
                ' This test reads strValue(14), the ItemID copied above, so that assignment must
                ' stay before it. For example, pintPartFlag 0, ItemID "C" and batch flag 0 give
                ' SerialNo = gstrctPLDispData.strSerial, unchanged. The same row with batch flag 1
                ' gives SerialNo = TempSerial. TempSerial itself is always copied from the source
                ' row.
                If pintPartFlag = 2 OrElse strValue(14) = "B" Then
                    ' Both serial columns take the source row's TempSerial when the part flag is 2
                    ' or the ItemID is "B".
                    strValue(33) = RTrim(strTempSerial)
                    strValue(34) = RTrim(strTempSerial)
                Else
                    'Item単位の場合
                    If pintBatchFlag <> 1 Then
                        '通常モード
                        strValue(33) = gstrctPLDispData.strSerial
                        ' The display serial is used as it is, without RTrim, unlike the other
                        ' copied values.
                        strValue(34) = RTrim(strTempSerial)
                    Else
                        '一括モード
                        strValue(33) = RTrim(strTempSerial)
                        strValue(34) = RTrim(strTempSerial)
                    End If
                End If

                strFields(35) = "ScanDate"
                ' The source row's own ScanDate, ScanTime and UserNo are read but replaced by the
                ' current date, time and user.
                strValue(35) = strScanDate
                strFields(36) = "ScanTime"
                strValue(36) = strScanTime
                strFields(37) = "UserNo"
                strValue(37) = strUserNo
                strFields(38) = "StartDate"
                strValue(38) = RTrim(strStartDate)
                strFields(39) = "StartTime"
                strValue(39) = RTrim(strStartTime)
                strFields(40) = "EndDate"
                ' The end date and time are the current ones when the copy is made, each followed
                ' by one trailing space.
                strValue(40) = fgetDefaultDate("") & " "                '作業終了日時
                strFields(41) = "EndTime"
                strValue(41) = fgetDefaultTime("") & " "                '作業終了日時
                strFields(42) = "PartID"
                strValue(42) = RTrim(strPartID)
                strFields(43) = "HosoYou"
                strValue(43) = RTrim(strHosoYou)
                strFields(44) = "HosoTan"
                strValue(44) = RTrim(strHosoTan)
                strFields(45) = "HosoZai"
                strValue(45) = RTrim(strHosoZai)
                strFields(46) = "Inz"
                strValue(46) = RTrim(strInz)
                strFields(47) = "SetDaisu"
                strValue(47) = RTrim(strSetDaisu)
                strFields(48) = "PalLctn"
                strValue(48) = RTrim(strPalLctn)
                strFields(49) = "OffDate"
                strValue(49) = RTrim(strOffDate)
                strFields(50) = "OffTime"
                strValue(50) = RTrim(strOffTime)
                strFields(51) = "S6030"
                strValue(51) = RTrim(strS6030)
                strFields(52) = "PartName"
                strValue(52) = RTrim(strPartName)
                strFields(53) = "BunkatuJ"
                strValue(53) = RTrim(strBunkatuJ)
                strFields(54) = "CartonType"
                strValue(54) = RTrim(strCartonType)
                strFields(55) = "CarryOutSectionId"
                strValue(55) = RTrim(strCarryOutSectionId)
                strFields(56) = "CarryOutSection"
                strValue(56) = RTrim(strCarryOutSection)
                strFields(57) = "Filler"
                strValue(57) = RTrim(strFiller)

                'ＳＱＬ文の作成
                strSql = "INSERT INTO PACKAJ ("
                ' Every name is written with a comma after it, and the TrimEnd below removes the
                ' last one. The result is "INSERT INTO PACKAJ (HandyNo,PicsType,...,Filler )
                ' VALUES (".
                For i = 0 To 57
                    strSql = strSql & strFields(i) & ","
                Next i
                strSql = strSql.TrimEnd(","c) & " ) VALUES ("
                ' Each value is quoted and passed through fSqlValue, and every value except the
                ' last is followed by a comma. The values clause ends as ..., 'filler value').
                For i = 0 To 57
                    If i <> 57 Then
                        strSql = strSql & "'" & fSqlValue(strValue(i)) & "',"
                    Else
                        strSql = strSql & "'" & fSqlValue(strValue(i)) & "'"
                    End If
                Next i
                strSql = strSql & ")"

                'ＳＱＬ文の実行
                affected_rows = dbClient.Execute(strSql)

                ' Zero affected rows counts as a failed insert. It is logged with the text
                ' "Error", and -1 is kept.
                If affected_rows = 0 Then                        'レコードの追加に失敗した場合
                    sErrLog(gAppName, "fMakePackAJ", "Error")
                    Exit Function
                End If

            End If

            ' Reached both after a successful insert and when no source row was found.
            fMakePackAJ = 0

        Catch ex As Exception
            ' An exception, for example from a pstrKey that splits into the wrong number of
            ' parameters, is logged and leaves -1.
            sErrLog(gAppName, "fMakePackAJ", ex.ToString)
        End Try

    End Function
    'パッキングＡＰファイルをオープンする。
    Function fOpenPackAP(ByVal pstrIndex As String, ByRef pstrKey As String, ByVal Keys() As String, ByVal KeyValues() As String, ByVal pintFlag As Integer) As Integer
        Dim strSql As String
        Dim intCount As Integer
        Dim i As Integer
        'ローカル変数
        Dim JREC_HandyNo As String                  'ハンディＮｏ
        Dim JREC_PicsType As String                 'ＰＩＣＳタイプ
        Dim JREC_Cstmid As String                   '顧客コード
        Dim JREC_CstmCode As String                 'ケース固有№
        Dim JREC_TrSectionId As String              '移動元コード
        Dim JREC_TrSection As String                '移動元名
        Dim JREC_Flag As String                     'フラッグ"7"
        Dim JREC_WKSumDate As String                'パレットNO
        Dim JREC_SerialNo As String                 'シリアル番号
        Dim rsPackAP As New Dictionary(Of String, String)

        ' Returns 1 when a row is accepted and 0 when no row is. -1 is left for an exception.
        fOpenPackAP = -1
        Try
            strSql = ""
            ' Builds one equality per entry of Keys, with its value taken from the same index of
            ' KeyValues. For example, Keys {"HandyNo","PicsType"} and values {"1","P"} give
            ' HandyNo = '1' and PicsType = 'P'. KeyValues needs at least as many entries as Keys,
            ' and the reads below use Keys(0) to Keys(7), so at least eight keys are expected.
            For i = 1 To Keys.Length
                If i = 1 Then
                    strSql = Keys(i - 1) & " = '" & fSqlValue(KeyValues(i - 1)) & "'"
                Else
                    strSql = strSql & " and " & Keys(i - 1) & " = '" & fSqlValue(KeyValues(i - 1)) & "'"
                End If

            Next i

            ' Fills the shared tmpStr with every PACKAP row matching all keys.
            tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " & strSql)
            ' From here on, an exception is logged and the function returns 0. The value -1
            ' survives only when building or running the query fails.
            fOpenPackAP = 0

            'レコードの存在チェック
            rsPackAP = New Dictionary(Of String, String)
            JREC_HandyNo = ""
            JREC_PicsType = ""
            JREC_Cstmid = ""
            JREC_CstmCode = ""
            JREC_TrSectionId = ""
            JREC_TrSection = ""
            JREC_Flag = ""
            JREC_WKSumDate = ""
            JREC_SerialNo = ""

            intCount = 0
            If tmpStr.Count > 0 Then
                ' With pintFlag -1, only the first returned row is examined, and the first five
                ' key values decide 1 or 0. Other pintFlag values walk the rows until one is
                ' accepted or rejected.
                If pintFlag = -1 Then
                    rsPackAP = tmpStr(intCount)
                    ' pstrKey is set before the test, so the caller receives that row's key even
                    ' when 0 is returned.
                    pstrKey = fRowKey(rsPackAP)

                    Dim fieldvalue As String = Nothing
                    If rsPackAP.TryGetValue(Keys(0), fieldvalue) Then
                        JREC_HandyNo = fieldvalue
                    End If
                    If rsPackAP.TryGetValue(Keys(1), fieldvalue) Then
                        JREC_PicsType = fieldvalue
                    End If
                    If rsPackAP.TryGetValue(Keys(2), fieldvalue) Then
                        JREC_Cstmid = fieldvalue
                    End If
                    If rsPackAP.TryGetValue(Keys(3), fieldvalue) Then
                        JREC_CstmCode = fieldvalue
                    End If
                    If rsPackAP.TryGetValue(Keys(4), fieldvalue) Then
                        JREC_TrSectionId = fieldvalue
                    End If
                    If rsPackAP.TryGetValue(Keys(5), fieldvalue) Then
                        JREC_TrSection = fieldvalue
                    End If
                    If rsPackAP.TryGetValue(Keys(6), fieldvalue) Then
                        JREC_Flag = fieldvalue
                    End If
                    If rsPackAP.TryGetValue(Keys(7), fieldvalue) Then
                        JREC_WKSumDate = fieldvalue
                    End If
                    If rsPackAP.TryGetValue("SerialNo", fieldvalue) Then
                        JREC_SerialNo = fieldvalue
                    End If

                    ' Both sides are right-trimmed, so padding differences between a given value
                    ' and the stored value do not cause a mismatch.
                    If RTrim(KeyValues(0)) = RTrim(JREC_HandyNo) AndAlso RTrim(KeyValues(1)) = RTrim(JREC_PicsType) AndAlso RTrim(KeyValues(2)) = RTrim(JREC_Cstmid) AndAlso RTrim(KeyValues(3)) = RTrim(JREC_CstmCode) AndAlso RTrim(KeyValues(4)) = RTrim(JREC_TrSectionId) Then
                        fOpenPackAP = 1
                        Exit Function
                    Else
                        fOpenPackAP = 0
                        Exit Function
                    End If

                Else
                    ' Each row examined writes its key into pstrKey. On return, pstrKey names the
                    ' row that was accepted or the row where the search stopped.
                    Do
                        rsPackAP = tmpStr(intCount)
                        pstrKey = fRowKey(rsPackAP)

                        Dim fieldvalue As String = Nothing
                        If rsPackAP.TryGetValue(Keys(0), fieldvalue) Then
                            JREC_HandyNo = fieldvalue
                        End If
                        If rsPackAP.TryGetValue(Keys(1), fieldvalue) Then
                            JREC_PicsType = fieldvalue
                        End If
                        If rsPackAP.TryGetValue(Keys(2), fieldvalue) Then
                            JREC_Cstmid = fieldvalue
                        End If
                        If rsPackAP.TryGetValue(Keys(3), fieldvalue) Then
                            JREC_CstmCode = fieldvalue
                        End If
                        If rsPackAP.TryGetValue(Keys(4), fieldvalue) Then
                            JREC_TrSectionId = fieldvalue
                        End If
                        If rsPackAP.TryGetValue(Keys(5), fieldvalue) Then
                            JREC_TrSection = fieldvalue
                        End If
                        If rsPackAP.TryGetValue(Keys(6), fieldvalue) Then
                            JREC_Flag = fieldvalue
                        End If
                        If rsPackAP.TryGetValue(Keys(7), fieldvalue) Then
                            JREC_WKSumDate = fieldvalue
                        End If
                        If rsPackAP.TryGetValue("SerialNo", fieldvalue) Then
                            JREC_SerialNo = fieldvalue
                        End If

                        ' If the first three values differ, the search ends at once with 0, and
                        ' later rows are never examined.
                        If RTrim(KeyValues(0)) = RTrim(JREC_HandyNo) AndAlso RTrim(KeyValues(1)) = RTrim(JREC_PicsType) AndAlso RTrim(KeyValues(2)) = RTrim(JREC_Cstmid) Then
                            ' The value read through Keys(3) selects the rule. Only "C" and "B",
                            ' after trimming, can lead to acceptance.
                            Select Case RTrim(JREC_CstmCode)

                                Case "C"
                                    ' Only the "C" rule also requires the value read through
                                    ' Keys(4) to match. If it differs, nothing is returned and the
                                    ' loop moves to the next row.
                                    If RTrim(KeyValues(4)) = RTrim(JREC_TrSectionId) Then
                                        ' A row with a blank value at Keys(5) is accepted without
                                        ' checking Keys(5) to Keys(7) or the serial.
                                        If RTrim(JREC_TrSection) <> "" Then
                                            If RTrim(KeyValues(5)) = RTrim(JREC_TrSection) AndAlso RTrim(KeyValues(6)) = RTrim(JREC_Flag) AndAlso RTrim(KeyValues(7)) = RTrim(JREC_WKSumDate) Then
                                                ' The serial is checked only when
                                                ' gstrctKDHT.bLinkFlag is set and pintFlag is 0. Any
                                                ' other pintFlag accepts the row once Keys(5) to
                                                ' Keys(7) match.
                                                If gstrctKDHT.bLinkFlag Then
                                                    If pintFlag = 0 Then
                                                        ' The comparison is exact, without trimming. For
                                                        ' example, a SerialNo of "12 " against a display
                                                        ' serial of "12" does not match, and the loop goes
                                                        ' on to the next row instead of returning.
                                                        If JREC_SerialNo = gstrctPLDispData.strSerial Then
                                                            fOpenPackAP = 1
                                                            Exit Function
                                                        End If
                                                    Else
                                                        fOpenPackAP = 1
                                                        Exit Function
                                                    End If
                                                Else
                                                    fOpenPackAP = 1
                                                    Exit Function
                                                End If
                                            End If
                                        Else
                                            fOpenPackAP = 1
                                            Exit Function
                                        End If
                                    End If

                                ' Same acceptance steps as "C", but without the check on the value
                                ' read through Keys(4).
                                Case "B"
                                    If RTrim(JREC_TrSection) <> "" Then
                                        If RTrim(KeyValues(5)) = RTrim(JREC_TrSection) AndAlso RTrim(KeyValues(6)) = RTrim(JREC_Flag) AndAlso RTrim(KeyValues(7)) = RTrim(JREC_WKSumDate) Then
                                            If gstrctKDHT.bLinkFlag Then
                                                If pintFlag = 0 Then
                                                    If JREC_SerialNo = gstrctPLDispData.strSerial Then
                                                        fOpenPackAP = 1
                                                        Exit Function
                                                    End If
                                                Else
                                                    fOpenPackAP = 1
                                                    Exit Function
                                                End If
                                            Else
                                                fOpenPackAP = 1
                                                Exit Function
                                            End If
                                        End If
                                    Else
                                        fOpenPackAP = 1
                                        Exit Function
                                    End If

                                ' Any other value ends the search with 0, even if later rows could
                                ' match.
                                Case Else
                                    fOpenPackAP = 0
                                    Exit Function
                            End Select
                        Else
                            fOpenPackAP = 0
                            Exit Function
                        End If
                        ' If every row fails its inner checks, the loop ends and 0, set after the
                        ' query, is returned.
                        intCount = intCount + 1
                    Loop Until tmpStr.Count = intCount
                End If

            End If

        Catch ex As Exception
            ' Exceptions are logged under this method's name, and the return value is whatever was
            ' set before the failure.
            sErrLog(gAppName, "fOpenPackAP", ex.ToString)
        End Try

    End Function
    Private Function fSearchPackCJ2(ByVal pstrKey As String) As Integer

    End Function
    'パック管理ＶＡＮファイルの更新(MscFlagのみ)
    Function fSetVanPJ(Optional ByVal pstrMscFlag As String = "", Optional ByVal pstrVanFlag As String = "") As Integer
        Dim strSql As String
        Dim intCount As Integer
        Dim lngRet As Integer
        Dim strSelect(2) As String                      '取得項目
        Dim strWhere(2) As String                       '検索文字列

        ' Returns 1 when at least one VANPJ row was updated, 0 when no flag was given or no row
        ' matched, and -1 on an exception.
        fSetVanPJ = -1
        intCount = -1
        lngRet = -1
        Try
            ' With both flags empty, the method returns 0 without touching the database.
            If pstrMscFlag = "" AndAlso pstrVanFlag = "" Then
                fSetVanPJ = 0
                Exit Function
            Else
                '検索キー編集
                strSelect(0) = "YYYYMMDD"
                ' The row is located by the case date together with two parts cut from the case
                ' number below.
                strWhere(0) = gstrctAlratraCase.YYYYMMDD
                strSelect(1) = "Alratra"
                ' Mid is 1-based: characters 1-13 of the case number become Alratra and characters
                ' 14-20 become CaseNo. For "ABCDEFGHIJKLM1234567" that gives "ABCDEFGHIJKLM" and
                ' "1234567". A shorter value yields a short or empty CaseNo rather than an error.
                strWhere(1) = Mid(gstrctAlratraCase.AlratraCaseNo, 1, 13)
                strSelect(2) = "CaseNo"
                strWhere(2) = Mid(gstrctAlratraCase.AlratraCaseNo, 14, 7)

                Dim strKey As String = ""

                strKey = strSelect(0) & " = '" & fSqlValue(strWhere(0)) & "'"
                strKey = strKey & " and " & strSelect(1) & " = '" & fSqlValue(strWhere(1)) & "'"
                strKey = strKey & " and " & strSelect(2) & " = '" & fSqlValue(strWhere(2)) & "'"

                ' Only the MscFlag column is set. The row is found by date, Alratra and CaseNo.
                strSql = "UPDATE VANPJ SET MscFlag='" & fSqlValue(pstrMscFlag) & "' WHERE " & strKey

                ' Only pstrMscFlag is written, and pstrVanFlag is used solely in the emptiness
                ' test above. A call that gives only pstrVanFlag therefore sets MscFlag to an
                ' empty string on the matching rows.
                affected_rows = dbClient.Execute(strSql)

                ' Any nonzero count, including more than one row, gives 1.
                If affected_rows = 0 Then
                    fSetVanPJ = 0
                    Exit Function
                Else
                    fSetVanPJ = 1
                End If

            End If
        Catch ex As Exception
            ' The value is set again here to -1 so that an exception after the Execute cannot
            ' leave 0 or 1.
            fSetVanPJ = -1
            sErrLog(gAppName, "fSetVanpJ", ex.ToString)
        Finally
        End Try

    End Function
    'パック管理ファイルＡＰの検索(追加調査用)
    Function fSearchPackAPEx() As Integer
        Dim i As Integer                            '   カウンタ
        Dim intCount As Integer                     '   レコード数
        Dim strSql As String                        '   sql文
        Dim strSelect(7) As String                  '   取得項目
        Dim strWhere(7) As String                   '   検索キー
        Dim rsPackAP As New Dictionary(Of String, String)
        ' Starts at 0, and only the Catch below sets it to -1. The Finally block uses it to tell
        ' an exception apart from a normal or early exit.
        Dim pintDelFlag As Integer

        Dim strFlag As String
        Dim strPaletteID As String
        Dim strItemGr As String
        Dim strItemID As String
        Dim strItemCode As String

        ' Callers see 1 when at least one row was moved, 0 when none was, and -1 on any failure.
        ' The intermediate -2 is mapped to -1 in the Finally block.
        fSearchPackAPEx = -1
        Try
            'パック管理ＡＰを検索する。
            strSelect(0) = "Flag"
            strSelect(1) = "PaletteID"
            strSelect(2) = "ItemGr"
            strSelect(3) = "ItemID"
            strSelect(4) = "ItemCode"
            strSelect(5) = "ItemInID"
            strSelect(6) = "ItemInCode"
            strSelect(7) = "TempSerial"

            ' The filter uses fixed values for Flag, PaletteID and ItemID, and single spaces for
            ' the last three columns. ItemGr is the case number followed by its date. ItemCode is
            ' the case number followed by five zeros, so a case number "K" gives "K00000".
            strWhere(0) = "1"
            strWhere(1) = "A"
            strWhere(2) = gstrctAlratraCase.AlratraCaseNo & gstrctAlratraCase.YYYYMMDD
            strWhere(3) = "C"
            strWhere(4) = gstrctAlratraCase.AlratraCaseNo & "00000"
            strWhere(5) = " "
            strWhere(6) = " "
            strWhere(7) = " "

            strSql = ""
            strSql = strSelect(0) & " = '" & fSqlValue(strWhere(0)) & "'"
            strSql = strSql & " and " & strSelect(1) & " = '" & fSqlValue(strWhere(1)) & "'"
            strSql = strSql & " and " & strSelect(2) & " = '" & fSqlValue(strWhere(2)) & "'"
            strSql = strSql & " and " & strSelect(3) & " = '" & fSqlValue(strWhere(3)) & "'"
            strSql = strSql & " and " & strSelect(4) & " = '" & fSqlValue(strWhere(4)) & "'"
            strSql = strSql & " and " & strSelect(5) & " = '" & fSqlValue(strWhere(5)) & "'"
            strSql = strSql & " and " & strSelect(6) & " = '" & fSqlValue(strWhere(6)) & "'"
            strSql = strSql & " and " & strSelect(7) & " = '" & fSqlValue(strWhere(7)) & "'"

            ' The rows are held in a local list, because each fUpdProc2 call below runs
            ' fMakePackAJ, which replaces the shared tmpStr.
            Dim lstAP As List(Of Dictionary(Of String, String)) = dbClient.Query("SELECT * FROM PACKAP WHERE " & strSql)

            rsPackAP = New Dictionary(Of String, String)

            strFlag = ""
            strPaletteID = ""
            strItemGr = ""
            strItemID = ""
            strItemCode = ""

            ' Row index for the loop below. Rows are visited in the order the query returned them.
            intCount = 0
            If lstAP.Count > 0 Then
                Do
                    rsPackAP = lstAP(intCount)

                    Dim fieldvalue As String = Nothing
                    If rsPackAP.TryGetValue(strSelect(0), fieldvalue) Then
                        strFlag = RTrim(fieldvalue)
                    End If
                    If rsPackAP.TryGetValue(strSelect(1), fieldvalue) Then
                        strPaletteID = RTrim(fieldvalue)
                    End If
                    If rsPackAP.TryGetValue(strSelect(2), fieldvalue) Then
                        strItemGr = RTrim(fieldvalue)
                    End If
                    If rsPackAP.TryGetValue(strSelect(3), fieldvalue) Then
                        strItemID = RTrim(fieldvalue)
                    End If
                    If rsPackAP.TryGetValue(strSelect(4), fieldvalue) Then
                        strItemCode = RTrim(fieldvalue)
                    End If

                    ' The first five filter values are checked again with both sides
                    ' right-trimmed. A row that fails is skipped, and the search moves on to the
                    ' next row.
                    If RTrim(strWhere(0)) = RTrim(strFlag) AndAlso RTrim(strWhere(1)) = RTrim(strPaletteID) AndAlso RTrim(strWhere(2)) = RTrim(strItemGr) AndAlso RTrim(strWhere(3)) = RTrim(strItemID) AndAlso RTrim(strWhere(4)) = RTrim(strItemCode) Then

                        ' The key of the row just matched is passed on. Batch flag 1 makes SerialNo
                        ' come from TempSerial.
                        Dim strKey As String = fRowKey(rsPackAP)

                        ' Part flag 0 and batch flag 1 are passed, and ItemID is "C" here. Traced
                        ' through fMakePackAJ, this copies TempSerial into SerialNo. A failure is
                        ' marked -2 and stops the loop; rows already moved stay moved.
                        If fUpdProc2(strKey, 0, 1) = -1 Then
                            fSearchPackAPEx = -2
                            Exit Function
                        End If
                        ' Once set, 1 stays while later rows are processed, so a case with several
                        ' matching rows moves them all.
                        fSearchPackAPEx = 1
                    End If

                    ' The loop ends when the index reaches the row count. It runs at least once,
                    ' which the Count check above makes safe.
                    intCount = intCount + 1

                Loop Until lstAP.Count = intCount
            End If

        Catch ex As Exception
            ' An exception gives -1, and setting pintDelFlag makes the Finally block keep that
            ' value.
            fSearchPackAPEx = -1
            If pintDelFlag <> -1 Then pintDelFlag = -1
            sErrLog(gAppName, "fSearchPackAPEx", ex.ToString)
        Finally
            ' Exit Function still runs this block. Examples: no matching rows leaves the starting
            ' -1, which becomes 0; -2 from a failed move becomes -1; 1 stays 1.
            If pintDelFlag <> -1 Then
                If fSearchPackAPEx = -2 Then
                    fSearchPackAPEx = -1
                ElseIf fSearchPackAPEx <> 1 Then
                    fSearchPackAPEx = 0
                End If
            End If
        End Try
    End Function
    ''' <summary>The WHERE of key 0 of PACKAP/PACKAJ; its values, fRowKey split at the tabs, go as the client's parameters.</summary>
    Public Const ROW_KEY As String = "PaletteID = @p0 and ItemGr = @p1 and ItemID = @p2 and ItemCode = @p3 and ItemInID = @p4 and ItemInCode = @p5 and TempSerial = @p6"
    ''' <summary>
    ''' The key 0 of one PACKAP/PACKAJ row: its values in the order of ROW_KEY, joined by tabs.
    ''' </summary>
    Function fRowKey(ByVal prow As Dictionary(Of String, String)) As String
        ' A column missing from prow raises KeyNotFoundException from the Dictionary indexer.
        ' Values are joined untrimmed, so padded stored values reach the ROW_KEY parameters
        ' exactly as read.
        fRowKey = prow("PaletteID")
        ' The order must stay PaletteID, ItemGr, ItemID, ItemCode, ItemInID, ItemInCode,
        ' TempSerial, matching @p0 to @p6. For example, values A, G, C, K, space, space, space
        ' give "A", tab, "G", tab, "C", and so on. A value holding a tab would split into extra
        ' parameters.
        For Each strField As String In New String() {"ItemGr", "ItemID", "ItemCode", "ItemInID", "ItemInCode", "TempSerial"}
            fRowKey = fRowKey & vbTab & prow(strField)
        Next
    End Function
    'SQL文字列リテラル用に引用符を二重化する
    Private Function fSqlValue(ByVal pstrValue As String) As String
        ' Nothing is returned as Nothing, and string concatenation then turns it into an empty
        ' literal ''.
        If pstrValue Is Nothing Then Return pstrValue
        ' Every single quote is doubled so the value stays inside its quoted literal. For example,
        ' it's becomes it''s.
        Return pstrValue.Replace("'", "''")
    End Function
    Function fUpdStock(ByVal pstrKey As String) As Integer

    End Function
End Module

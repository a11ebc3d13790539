''' <summary>
''' Clears the pallet scan results for the current Alratra case and writes them into the pallet
''' plan. fClearJisseki first reads the PACKAJ header rows for the case, then reads the matching
''' PACKCJ scan rows for each header. For each matched scan it marks the STOCK row: the row is
''' deleted when its ZaikoStatus is 7 and set to 9 otherwise. It then updates the matching PACKPLAN
''' row with pick and pallet data and deletes the PACKCJ row it used. fSearchStock and
''' fSearchPackPlan are helpers that read row 0 of tmpStr_KEY00 and tmpStr_KEYCJ00, so fClearJisseki
''' must fill those two lists before calling them. Every query overwrites the shared tmpStr, so each
''' loop walks a saved list and a row count taken beforehand.
''' </summary>
Module modPublicPL070

    ''' <summary>
    ''' Every query and write in the module goes through this client: Query returns the rows as a
    ''' list of column-name to value dictionaries, and Execute returns a count that the code treats
    ''' as rows affected.
    ''' </summary>
    Private dbClient As BTClientLib.BtrieveDbClient
    ''' <summary>
    ''' Holds the result of the latest Query call. Helpers and nested reads replace it, so a loop
    ''' that must survive those calls keeps its own reference and count instead of indexing this
    ''' field.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Holds the count from the latest Execute call; wherever it is checked in this module, zero
    ''' means the write failed.
    ''' </summary>
    Private affected_rows As Int32

    ''' <summary>
    ''' Holds the PACKCJ rows read for the item being processed. fSearchStock and fSearchPackPlan
    ''' both read its row 0, so it has to be set before either helper is called.
    ''' </summary>
    Private tmpStr_KEYCJ00 As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Holds the PACKAJ header rows for the current case. fSearchPackPlan takes the pallet scan
    ''' date, time, user and carry-out section from its row 0.
    ''' </summary>
    Private tmpStr_KEY00 As List(Of Dictionary(Of String, String))

    ''' <summary>
    ''' One buffered case record, collected by fClearJisseki and passed to fSearchPackPlan. PicsType
    ''' through ItemCode mirror the first eleven PACKPLAN key columns; the pick user, date, time and
    ''' location carry the PACKCJ scan data into the update.
    ''' </summary>
    Private Structure STRCT_PPLN_REC
        Dim strPicsType As String           ' 画面区別
        Dim strCstmid As String             ' 得意先ID
        Dim strCstmCode As String           ' 得意先コード
        Dim strCenterCode As String         ' センターコード
        Dim strDate As String               ' 配分日付
        Dim strLine As String               ' ライン
        Dim strAlratra As String                ' ALRATRA
        Dim strCaseNo As String             ' ケース識別
        Dim strCartonNo As String           ' カートン枝番
        Dim strItemID As String             ' 品区分
        Dim strItemCode As String           ' 品コード
        Dim strSerialNo As String           ' シリアル№
        Dim strTempSerial As String         ' 仮シリアル№
        Dim strPickUser As String           ' 補充者
        Dim strPickDate As String           ' 補充日
        Dim strPickTime As String           ' 補充時刻
        Dim strStockLctn As String          ' ロケーション
    End Structure

    ''' <summary>
    ''' Returns -1 when no PACKAJ header row matches the case, when an update or delete touches no
    ''' row, or when an exception is raised and logged. Otherwise it returns 0 once header rows
    ''' exist. Work is done row by row and nothing here rolls back writes that were already made
    ''' before a failure.
    ''' </summary>
    Public Function fClearJisseki() As Int32
        Dim j As Int32
        Dim k As Int32
        Dim m As Int32
        Dim l As Int32
        Dim strSQL As String
        Dim strUpdSQL As String
        ' Buffer of case records. It grows one entry at a time through ReDim Preserve and is
        ' passed ByRef to fSearchPackPlan, which erases it once flushed.
        Dim sDtfile() As STRCT_PPLN_REC

        ' PACKAJ column names, paired by index with strPackCJKeyValue to build the header WHERE
        ' clause.
        Dim strPackCJKey() As String = {"PaletteID", "ItemGr", "ItemID", _
                                        "ItemCode", "ItemInID", "ItemInCode", _
                                        "TempSerial"}
        ' Selects the case header: PaletteID 'A', ItemGr set to the case number followed by
        ' YYYYMMDD, and blank item fields of widths 1, 30, 1, 30 and 6, so only rows whose item
        ' columns hold those blanks match.
        Dim strPackCJKeyValue() As String = {"A", gstrctAlratraCase.AlratraCaseNo & gstrctAlratraCase.YYYYMMDD, _
                                             Space(1), Space(30), Space(1), Space(30), _
                                             Space(6)}

        ' PACKCJ key of three values: ItemCode, ItemInCode and TempSerial. It is rebuilt for each
        ' header row and for each scan row that gets consumed.
        Dim strPackKey(2) As String
        Dim strPackKeyValue(2) As String
        ' PACKPLAN key of thirteen values. Its values persist across all loop passes, so later
        ' rows compare against whatever an earlier pass left in them.
        Dim strPlanKey(12) As String
        Dim strPlanKeyValue(12) As String
        Dim intKeyCJRecCount As Int32
        Dim intKeyRecCount As Int32
        Dim intPackPlanCnt As Int32
        Dim bolMatch As Boolean
        Dim intOK As Int32

        ' k and l start at -1 and no statement in this method gives them another value. m counts
        ' the filled sDtfile entries and is reset to 0 through ByRef when fSearchPackPlan flushes
        ' the buffer.
        j = -1
        k = -1
        l = -1
        m = 0
        bolMatch = False
        strUpdSQL = ""
        intKeyRecCount = 0
        intKeyCJRecCount = 0
        intPackPlanCnt = 0
        ' Default result; it stays -1 when the PACKAJ read finds no header row.
        fClearJisseki = -1

        Try
            strSQL = ""
            ' Joins the column and value pairs into a WHERE clause of the form "PaletteID = 'A'
            ' and ItemGr = '...' and ...", seven conditions in all.
            strSQL = strPackCJKey(0) & " = '" & strPackCJKeyValue(0) & "'"
            strSQL = strSQL & " and " & strPackCJKey(1) & " = '" & strPackCJKeyValue(1) & "'"
            strSQL = strSQL & " and " & strPackCJKey(2) & " = '" & strPackCJKeyValue(2) & "'"
            strSQL = strSQL & " and " & strPackCJKey(3) & " = '" & strPackCJKeyValue(3) & "'"
            strSQL = strSQL & " and " & strPackCJKey(4) & " = '" & strPackCJKeyValue(4) & "'"
            strSQL = strSQL & " and " & strPackCJKey(5) & " = '" & strPackCJKeyValue(5) & "'"
            strSQL = strSQL & " and " & strPackCJKey(6) & " = '" & strPackCJKeyValue(6) & "'"

            ' Keeps the header rows in tmpStr_KEY00, because the PACKCJ, STOCK and PACKPLAN reads
            ' below all replace tmpStr.
            tmpStr = dbClient.Query("SELECT * FROM PACKAJ WHERE " & strSQL)
            tmpStr_KEY00 = tmpStr
            Dim dic As New Dictionary(Of String, String)
            Dim strPaletteID As String = ""
            Dim strItemGr As String = ""
            Dim strItemCode As String = ""
            Dim strItemID As String = ""
            Dim strItemInID As String = ""
            Dim strItemInCode As String = ""
            Dim strTempSerial As String = ""
            Dim strProductDate As String = ""
            Dim strShift As String = ""
            Dim strLine As String = ""
            Dim i2 As Int32 = 0
            '存在チェック&ステータス30更新
            intKeyRecCount = tmpStr.Count
            ' Finding at least one header row moves the result to 0. The loop below ends on the
            ' count taken just before, not on tmpStr, which nested calls replace.
            If tmpStr.Count > 0 Then
                fClearJisseki = 0

                ' PACKCJ key columns; their values are chosen per header row below.
                strPackKey(0) = "ItemCode"
                strPackKey(1) = "ItemInCode"
                strPackKey(2) = "TempSerial"

                ' The first four plan key values come from the global screen and center structs.
                ' They stay fixed until a matched PACKCJ row replaces them with its own customer
                ' and center values.
                strPlanKey(0) = "PicsType"
                strPlanKeyValue(0) = gstrctKDHT.strPackType        '商品種コード
                strPlanKey(1) = "Cstmid"
                strPlanKeyValue(1) = gstrctKDHT.strCstmid          'ユーザＩＤ
                strPlanKey(2) = "CstmCode"
                strPlanKeyValue(2) = gstrctKDHT.strCstmCode        '得意先コード
                strPlanKey(3) = "CenterCode"
                strPlanKeyValue(3) = gstrctKDPL.strCenterCode      'センターコード
                strPlanKey(4) = "Date"
                strPlanKey(5) = "Line"
                strPlanKey(6) = "Alratra"
                strPlanKey(7) = "CaseNo"
                strPlanKey(8) = "CartonNo"
                strPlanKey(9) = "ItemID"
                strPlanKey(10) = "ItemCode"
                strPlanKey(11) = "SerialNo"
                strPlanKey(12) = "TempSerial"

                ' Walks every PACKAJ header row with i2 and stops once i2 reaches the saved count.
                Do
                    ' The column variables are declared outside the loop and only set when
                    ' TryGetValue finds the column, so a missing column keeps the value from the
                    ' previous row.
                    dic = tmpStr_KEY00(i2)
                    Dim val As String = Nothing
                    If dic.TryGetValue("PaletteID", val) Then strPaletteID = RTrim(val)
                    If dic.TryGetValue("ItemGr", val) Then strItemGr = RTrim(val)
                    If dic.TryGetValue("ItemCode", val) Then strItemCode = RTrim(val)
                    If dic.TryGetValue("ItemID", val) Then strItemID = RTrim(val)
                    If dic.TryGetValue("ItemInID", val) Then strItemInID = RTrim(val)
                    If dic.TryGetValue("ItemInCode", val) Then strItemInCode = RTrim(val)
                    If dic.TryGetValue("TempSerial", val) Then strTempSerial = RTrim(val)
                    '賞味期限
                    If dic.TryGetValue("ProductDate", val) Then strProductDate = RTrim(val)
                    If dic.TryGetValue("Shift", val) Then strShift = RTrim(val)
                    If dic.TryGetValue("Line", val) Then strLine = RTrim(val)

                    ' Checks the trimmed PaletteID and ItemGr against the header key again. Rows
                    ' that fail are skipped and only advance the index.
                    If RTrim(strPaletteID) = "A" AndAlso RTrim(strItemGr) = strPackCJKeyValue(1) Then

                        ' Since k is already -1, this reset and the similar one below leave it at
                        ' -1.
                        If strPackKeyValue(0) <> RTrim(strItemCode) Then
                            If k <> -1 Then k = -1
                        End If

                        ' The PACKCJ lookup is always keyed on this header row's item code.
                        strPackKeyValue(0) = RTrim(strItemCode)
                        '●パレット原票換算①
                        If Mid(RTrim(strItemCode), 21, 5) = "00000" OrElse RTrim(strItemID) = "B" Then
                            strPackKeyValue(1) = RTrim(strItemInCode)
                            strPackKeyValue(2) = Space(6)
                            intOK = 0
                        Else
                            strPackKeyValue(1) = Space(30)
                            strPackKeyValue(2) = Space(6)
                            intOK = 1
                        End If

                        If intOK <> 0 AndAlso k <> -1 Then
                            If k <> -1 Then k = -1
                        End If

                        ' With k fixed at -1, PACKCJ is read once for every header row that passed
                        ' the check.
                        If k = -1 Then
                            'PACKCJ読込み
                            strSQL = ""
                            strSQL = strPackKey(0) & " = '" & strPackKeyValue(0) & "'"
                            strSQL = strSQL & " and " & strPackKey(1) & " = '" & strPackKeyValue(1) & "'"
                            strSQL = strSQL & " and " & strPackKey(2) & " = '" & strPackKeyValue(2) & "'"
                            ' Keeps the scan rows in tmpStr_KEYCJ00, which fSearchStock and
                            ' fSearchPackPlan read through row 0.
                            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & strSQL)
                            tmpStr_KEYCJ00 = tmpStr

                            Dim dic2 As New Dictionary(Of String, String)

                            Dim strCJPaletteID As String = ""
                            Dim strCJItemGr As String = ""
                            Dim strCJItemCode As String = ""
                            Dim strCJItemID As String = ""
                            Dim strCJItemInID As String = ""
                            Dim strCJItemInCode As String = ""
                            Dim strCJTempSerial As String = ""
                            Dim strCJPicsType As String = ""
                            Dim strCJCstmid As String = ""
                            Dim strCJCstmCode As String = ""
                            Dim strCJCenterCode As String = ""
                            Dim strCJProductDate As String = ""
                            Dim strCJShift As String = ""
                            Dim strCJLine As String = ""
                            Dim strSDate As String = ""
                            Dim strSTime As String = ""
                            Dim strSUser As String = ""
                            Dim strSLoct As String = ""
                            Dim strSrlNo As String = ""
                            Dim strCarryOutSectionI As String = ""      ' 搬出セクションID
                            Dim strCarryOutSection As String = ""       ' 搬出セクション
                            Dim i3 As Int32 = 0
                            ' The scan count is saved so the scan loop's end test ignores later
                            ' replacements of tmpStr.
                            intKeyCJRecCount = tmpStr.Count
                            '●存在する時、キーが一致するパレットＩＤｶｰﾄﾝＮＯの品コード一致変換
                            If tmpStr.Count > 0 Then
                                ' Walks the scan rows with i3; as with the header loop, a column
                                ' missing from one row keeps the previous row's value.
                                Do
                                    dic = tmpStr_KEYCJ00(i3)
                                    Dim val2 As String = Nothing
                                    If dic.TryGetValue("PaletteID", val2) Then strCJPaletteID = RTrim(val2)
                                    If dic.TryGetValue("ItemGr", val2) Then strCJItemGr = RTrim(val2)
                                    If dic.TryGetValue("ItemCode", val2) Then strCJItemCode = RTrim(val2)
                                    If dic.TryGetValue("ItemID", val2) Then strCJItemID = RTrim(val2)
                                    If dic.TryGetValue("ItemInID", val2) Then strCJItemInID = RTrim(val2)
                                    If dic.TryGetValue("ItemInCode", val2) Then strCJItemInCode = RTrim(val2)
                                    If dic.TryGetValue("TempSerial", val2) Then strCJTempSerial = RTrim(val2)
                                    If dic.TryGetValue("PicsType", val2) Then strCJPicsType = RTrim(val2)
                                    If dic.TryGetValue("Cstmid", val2) Then strCJCstmid = RTrim(val2)
                                    If dic.TryGetValue("CstmCode", val2) Then strCJCstmCode = RTrim(val2)
                                    If dic.TryGetValue("CenterCode", val2) Then strCJCenterCode = RTrim(val2)
                                    '賞味期限
                                    If dic.TryGetValue("ProductDate", val2) Then strCJProductDate = RTrim(val2)
                                    If dic.TryGetValue("Shift", val2) Then strCJShift = RTrim(val2)
                                    If dic.TryGetValue("Line", val2) Then strCJLine = RTrim(val2)
                                    If dic.TryGetValue("ScanDate", val2) Then strSDate = RTrim(val2)
                                    If dic.TryGetValue("ScanTime", val2) Then strSTime = RTrim(val2)
                                    If dic.TryGetValue("UserNo", val2) Then strSUser = RTrim(val2)
                                    If dic.TryGetValue("StockLctn", val2) Then strSLoct = RTrim(val2)
                                    If dic.TryGetValue("SerialNo", val2) Then strSrlNo = RTrim(val2)
                                    If dic.TryGetValue("CarryOutSectionId", val2) Then strCarryOutSectionI = RTrim(val2)
                                    If dic.TryGetValue("CarryOutSection", val2) Then strCarryOutSection = RTrim(val2)

                                    ' Applies the carton test to the scan row. Work below it only
                                    ' happens when the header row also took the intOK = 0 branch.
                                    If Mid(RTrim(strCJItemCode), 21, 5) = "00000" OrElse RTrim(strCJItemID) = "B" Then
                                        If intOK = 0 Then
                                            '該当検索
                                            If fSearchStock("KEYCJ00") = 1 Then
                                                ' This Do runs its body once, because an Exit Do
                                                ' ends the pass; it gives the nested code a block it
                                                ' can leave early.
                                                Do
                                                    '商品ID＆商品コードの編集
                                                    If RTrim(strItemID) = RTrim(strCJItemID) AndAlso _
                                                       RTrim(strItemCode) = RTrim(strCJItemCode) AndAlso _
                                                       RTrim(strItemInID) = RTrim(strCJItemInID) AndAlso _
                                                       RTrim(strItemInCode) = RTrim(strCJItemInCode) Then
                                                        ' On the first pass the carton key value is Nothing,
                                                        ' which VB compares as "", so any carton segment
                                                        ' differs and the plan key is built. After that, the
                                                        ' key is rebuilt only when the carton segment
                                                        ' changes.
                                                        If Mid(RTrim(strCJItemCode), 21, 5) <> strPlanKeyValue(8) Then
                                                            '●パレットケース原票換算①
                                                            If l <> -1 Then l = -1

                                                            ' The date key is the product date padded to 8
                                                            ' characters plus the shift padded to 1. For
                                                            ' example, a 6-character product date and an empty
                                                            ' shift give 9 characters, the last three of them
                                                            ' spaces.
                                                            strPlanKeyValue(4) = RTrim(strProductDate).PadRight(8, " "c) & RTrim(strShift).PadRight(1, " "c)
                                                            strPlanKeyValue(5) = strLine
                                                            'ALRATRA
                                                            strPlanKeyValue(6) = Mid(gstrctAlratraCase.AlratraCaseNo, 1, 13)
                                                            'CASE№
                                                            strPlanKeyValue(7) = Replace(gstrctAlratraCase.CaseNo, "-", "")
                                                            ' Class "C" takes the carton segment from the header
                                                            ' item code and class "B" uses "00000". Any other
                                                            ' class keeps the carton value already in the key.
                                                            If strItemID = "C" Then
                                                                strPlanKeyValue(8) = Mid(strItemCode, 21, 5)
                                                            Else
                                                                If strItemID = "B" Then
                                                                    strPlanKeyValue(8) = "00000"
                                                                End If
                                                            End If
                                                            ' The plan row's item class and code are the header
                                                            ' row's inner item fields; both serial fields are
                                                            ' blanked so the read matches on the other eleven
                                                            ' columns.
                                                            strPlanKeyValue(9) = RTrim(strItemInID)
                                                            strPlanKeyValue(10) = RTrim(strItemInCode)
                                                            strPlanKeyValue(11) = Space(6)  'シリアル№
                                                            strPlanKeyValue(12) = Space(6)  '仮シリアル№

                                                            'パレット原票の読込み
                                                            strSQL = ""
                                                            ' Builds the thirteen-condition PACKPLAN WHERE
                                                            ' clause in key order.
                                                            strSQL = strPlanKey(0) & " = '" & strPlanKeyValue(0) & "'"
                                                            strSQL = strSQL & " and " & strPlanKey(1) & " = '" & strPlanKeyValue(1) & "'"
                                                            strSQL = strSQL & " and " & strPlanKey(2) & " = '" & strPlanKeyValue(2) & "'"
                                                            strSQL = strSQL & " and " & strPlanKey(3) & " = '" & strPlanKeyValue(3) & "'"
                                                            strSQL = strSQL & " and " & strPlanKey(4) & " = '" & strPlanKeyValue(4) & "'"
                                                            strSQL = strSQL & " and " & strPlanKey(5) & " = '" & strPlanKeyValue(5) & "'"
                                                            strSQL = strSQL & " and " & strPlanKey(6) & " = '" & strPlanKeyValue(6) & "'"
                                                            strSQL = strSQL & " and " & strPlanKey(7) & " = '" & strPlanKeyValue(7) & "'"
                                                            strSQL = strSQL & " and " & strPlanKey(8) & " = '" & strPlanKeyValue(8) & "'"
                                                            strSQL = strSQL & " and " & strPlanKey(9) & " = '" & strPlanKeyValue(9) & "'"
                                                            strSQL = strSQL & " and " & strPlanKey(10) & " = '" & strPlanKeyValue(10) & "'"
                                                            strSQL = strSQL & " and " & strPlanKey(11) & " = '" & strPlanKeyValue(11) & "'"
                                                            strSQL = strSQL & " and " & strPlanKey(12) & " = '" & strPlanKeyValue(12) & "'"
                                                            ' Keeps the plan rows in lstPlan, since the
                                                            ' fSearchStock call inside the plan loop replaces
                                                            ' tmpStr.
                                                            tmpStr = dbClient.Query("SELECT * FROM PACKPLAN WHERE " & strSQL)
                                                            Dim lstPlan As List(Of Dictionary(Of String, String)) = tmpStr

                                                            Dim dicPln As New Dictionary(Of String, String)
                                                            Dim strPlnPicsType As String = ""
                                                            Dim strPlnCstmid As String = ""
                                                            Dim strPlnCstmCode As String = ""
                                                            Dim strPlnCenterCode As String = ""
                                                            Dim strPlnDate As String = ""
                                                            Dim strPlnLine As String = ""
                                                            Dim strPlnAlratra As String = ""
                                                            Dim strPlnCaseNo As String = ""
                                                            Dim strPlnCartonNo As String = ""
                                                            Dim strPlnItemID As String = ""
                                                            Dim strPlnItemCode As String = ""
                                                            Dim strPlnSerialNo As String = ""
                                                            Dim strPlnTempSerial As String = ""
                                                            Dim strPlnStatus As String = ""
                                                            Dim i4 As Int32 = 0
                                                            ' The plan count is saved before the loop for the
                                                            ' same reason.
                                                            intPackPlanCnt = tmpStr.Count
                                                            If tmpStr.Count > 0 Then
                                                                ' Walks the plan rows with i4, stopping at the saved
                                                                ' count or once a match has set bolMatch.
                                                                Do
                                                                    dic = lstPlan(i4)
                                                                    Dim valPln As String = Nothing
                                                                    ' These reads reuse the outer val variable; a plan
                                                                    ' column missing from a row keeps the previous row's
                                                                    ' value.
                                                                    If dic.TryGetValue("PicsType", val) Then strPlnPicsType = RTrim(val)
                                                                    If dic.TryGetValue("Cstmid", val) Then strPlnCstmid = RTrim(val)
                                                                    If dic.TryGetValue("CstmCode", val) Then strPlnCstmCode = RTrim(val)
                                                                    If dic.TryGetValue("CenterCode", val) Then strPlnCenterCode = RTrim(val)
                                                                    If dic.TryGetValue("Date", val) Then strPlnDate = RTrim(val)
                                                                    If dic.TryGetValue("Line", val) Then strPlnLine = RTrim(val)
                                                                    If dic.TryGetValue("Alratra", val) Then strPlnAlratra = RTrim(val)
                                                                    If dic.TryGetValue("CaseNo", val) Then strPlnCaseNo = RTrim(val)
                                                                    If dic.TryGetValue("CartonNo", val) Then strPlnCartonNo = RTrim(val)
                                                                    If dic.TryGetValue("ItemID", val) Then strPlnItemID = RTrim(val)
                                                                    If dic.TryGetValue("ItemCode", val) Then strPlnItemCode = RTrim(val)
                                                                    If dic.TryGetValue("SerialNo", val) Then strPlnSerialNo = RTrim(val)
                                                                    If dic.TryGetValue("TempSerial", val) Then strPlnTempSerial = RTrim(val)
                                                                    If dic.TryGetValue("Status", val) Then strPlnStatus = RTrim(val)

                                                                    ' Repeats the carton test made when the header row
                                                                    ' was read, still on that row's item code and class.
                                                                    If Mid(RTrim(strItemCode), 21, 5) = "00000" OrElse RTrim(strItemID) = "B" Then
                                                                        If intOK = 0 Then
                                                                            ' Any result except -1 continues. A STOCK row that
                                                                            ' the earlier call already deleted gives 0 here and
                                                                            ' does not stop the plan match.
                                                                            If fSearchStock("KEYCJ00") <> -1 Then
                                                                                ' When the header and scan items disagree, the plan
                                                                                ' loop is left at once.
                                                                                If RTrim(strItemID) = RTrim(strCJItemID) AndAlso _
                                                                                   RTrim(strItemCode) = RTrim(strCJItemCode) AndAlso _
                                                                                   RTrim(strItemInID) = RTrim(strCJItemInID) AndAlso _
                                                                                   RTrim(strItemInCode) = RTrim(strCJItemInCode) Then
                                                                                    ' Rebuilds and re-reads the plan key when the carton
                                                                                    ' segment changed; finding no row only sets l, which
                                                                                    ' nothing reads afterwards.
                                                                                    If Mid(RTrim(strCJItemCode), 21, 5) <> strPlanKeyValue(8) Then
                                                                                        '●パレットケース原票換算①
                                                                                        If l <> -1 Then l = -1

                                                                                        strPlanKeyValue(4) = RTrim(strProductDate).PadRight(8, " "c) & RTrim(strShift).PadRight(1, " "c)
                                                                                        strPlanKeyValue(5) = strLine
                                                                                        'ALRATRA
                                                                                        strPlanKeyValue(6) = Mid(gstrctAlratraCase.AlratraCaseNo, 1, 13)
                                                                                        'CASE№
                                                                                        strPlanKeyValue(7) = Replace(gstrctAlratraCase.CaseNo, "-", "")
                                                                                        If strItemID = "C" Then
                                                                                            strPlanKeyValue(8) = Mid(strItemCode, 21, 5)
                                                                                        Else
                                                                                            If strItemID = "B" Then
                                                                                                strPlanKeyValue(8) = "00000"
                                                                                            End If
                                                                                        End If
                                                                                        strPlanKeyValue(9) = RTrim(strItemInID)
                                                                                        strPlanKeyValue(10) = RTrim(strItemInCode)
                                                                                        strPlanKeyValue(11) = Space(6)  'シリアル№
                                                                                        strPlanKeyValue(12) = Space(6)  '仮シリアル№

                                                                                        'パレット原票の読込み
                                                                                        strSQL = ""
                                                                                        strSQL = strPlanKey(0) & " = '" & strPlanKeyValue(0) & "'"
                                                                                        strSQL = strSQL & " and " & strPlanKey(1) & " = '" & strPlanKeyValue(1) & "'"
                                                                                        strSQL = strSQL & " and " & strPlanKey(2) & " = '" & strPlanKeyValue(2) & "'"
                                                                                        strSQL = strSQL & " and " & strPlanKey(3) & " = '" & strPlanKeyValue(3) & "'"
                                                                                        strSQL = strSQL & " and " & strPlanKey(4) & " = '" & strPlanKeyValue(4) & "'"
                                                                                        strSQL = strSQL & " and " & strPlanKey(5) & " = '" & strPlanKeyValue(5) & "'"
                                                                                        strSQL = strSQL & " and " & strPlanKey(6) & " = '" & strPlanKeyValue(6) & "'"
                                                                                        strSQL = strSQL & " and " & strPlanKey(7) & " = '" & strPlanKeyValue(7) & "'"
                                                                                        strSQL = strSQL & " and " & strPlanKey(8) & " = '" & strPlanKeyValue(8) & "'"
                                                                                        strSQL = strSQL & " and " & strPlanKey(9) & " = '" & strPlanKeyValue(9) & "'"
                                                                                        strSQL = strSQL & " and " & strPlanKey(10) & " = '" & strPlanKeyValue(10) & "'"
                                                                                        strSQL = strSQL & " and " & strPlanKey(11) & " = '" & strPlanKeyValue(11) & "'"
                                                                                        strSQL = strSQL & " and " & strPlanKey(12) & " = '" & strPlanKeyValue(12) & "'"
                                                                                        tmpStr = dbClient.Query("SELECT * FROM PACKPLAN WHERE " & strSQL)
                                                                                        If tmpStr.Count = 0 Then
                                                                                            l = -1
                                                                                        End If
                                                                                    End If

                                                                                    ' From here the key takes the customer, center, date
                                                                                    ' and line from the scan row instead of the globals.
                                                                                    ' These values then persist into later rows and
                                                                                    ' passes.
                                                                                    strPlanKeyValue(0) = RTrim(strCJPicsType)        '商品種コード
                                                                                    strPlanKeyValue(1) = RTrim(strCJCstmid)          'ユーザＩＤ
                                                                                    strPlanKeyValue(2) = RTrim(strCJCstmCode)        '得意先コード
                                                                                    strPlanKeyValue(3) = RTrim(strCJCenterCode)      'センターコード
                                                                                    ' Builds the date key the same way as before, padded
                                                                                    ' to 8 plus 1, but from the scan row's product date
                                                                                    ' and shift.
                                                                                    strPlanKeyValue(4) = RTrim(strCJProductDate).PadRight(8, " "c) & RTrim(strCJShift).PadRight(1, " "c)
                                                                                    strPlanKeyValue(5) = RTrim(strCJLine)
                                                                                    strPlanKeyValue(6) = Mid(gstrctAlratraCase.AlratraCaseNo, 1, 13)
                                                                                    strPlanKeyValue(7) = Replace(gstrctAlratraCase.CaseNo, "-", "")
                                                                                    ' For class "C", the carton segment now comes from
                                                                                    ' the scan row's item code rather than the header's.
                                                                                    If RTrim(strItemID) = "C" Then
                                                                                        strPlanKeyValue(8) = Mid(strCJItemCode, 21, 5)
                                                                                    Else
                                                                                        If strItemID = "B" Then
                                                                                            strPlanKeyValue(8) = "00000"
                                                                                        End If
                                                                                    End If

                                                                                    ' The plan item class and code come from the scan
                                                                                    ' row's inner item fields.
                                                                                    strPlanKeyValue(9) = RTrim(strCJItemInID)        '品区分
                                                                                    strPlanKeyValue(10) = RTrim(strCJItemInCode)     '品コード

                                                                                    ' A plan row matches when its trimmed values equal
                                                                                    ' key values 0 through 10. The serial columns are
                                                                                    ' left out because the key still holds blanks for
                                                                                    ' them at this point.
                                                                                    If RTrim(strPlnPicsType) = strPlanKeyValue(0) AndAlso _
                                                                                       RTrim(strPlnCstmid) = strPlanKeyValue(1) AndAlso _
                                                                                       RTrim(strPlnCstmCode) = strPlanKeyValue(2) AndAlso _
                                                                                       RTrim(strPlnCenterCode) = strPlanKeyValue(3) AndAlso _
                                                                                       RTrim(strPlnDate) = strPlanKeyValue(4) AndAlso _
                                                                                       RTrim(strPlnLine) = strPlanKeyValue(5) AndAlso _
                                                                                       RTrim(strPlnAlratra) = strPlanKeyValue(6) AndAlso _
                                                                                       RTrim(strPlnCaseNo) = strPlanKeyValue(7) AndAlso _
                                                                                       RTrim(strPlnCartonNo) = strPlanKeyValue(8) AndAlso _
                                                                                       RTrim(strPlnItemID) = strPlanKeyValue(9) AndAlso _
                                                                                       RTrim(strPlnItemCode) = strPlanKeyValue(10) Then

                                                                                        ' Copies the matched row's serial values into the
                                                                                        ' key, so a WHERE rebuilt from it points at this
                                                                                        ' exact plan row.
                                                                                        strPlanKeyValue(11) = RTrim(strPlnSerialNo)      'シリアル№
                                                                                        strPlanKeyValue(12) = RTrim(strPlnTempSerial)    '仮シリアル№

                                                                                        ' This is a string comparison, so "" and "10" count
                                                                                        ' as below "30", while "30" and "9" do not. Below
                                                                                        ' 30, the row gets Status 30 plus pick and pallet
                                                                                        ' fields; otherwise only the pallet fields change,
                                                                                        ' with the WHERE taken from strSQL as last built,
                                                                                        ' the key of the latest PACKPLAN read.
                                                                                        If RTrim(strPlnStatus) < "30" Then
                                                                                            'ステータス<’30の場合
                                                                                            strSQL = ""
                                                                                            ' Rebuilds all thirteen conditions, now including
                                                                                            ' the matched row's serial values.
                                                                                            strSQL = strPlanKey(0) & " = '" & strPlanKeyValue(0) & "'"
                                                                                            strSQL = strSQL & " and " & strPlanKey(1) & " = '" & strPlanKeyValue(1) & "'"
                                                                                            strSQL = strSQL & " and " & strPlanKey(2) & " = '" & strPlanKeyValue(2) & "'"
                                                                                            strSQL = strSQL & " and " & strPlanKey(3) & " = '" & strPlanKeyValue(3) & "'"
                                                                                            strSQL = strSQL & " and " & strPlanKey(4) & " = '" & strPlanKeyValue(4) & "'"
                                                                                            strSQL = strSQL & " and " & strPlanKey(5) & " = '" & strPlanKeyValue(5) & "'"
                                                                                            strSQL = strSQL & " and " & strPlanKey(6) & " = '" & strPlanKeyValue(6) & "'"
                                                                                            strSQL = strSQL & " and " & strPlanKey(7) & " = '" & strPlanKeyValue(7) & "'"
                                                                                            strSQL = strSQL & " and " & strPlanKey(8) & " = '" & strPlanKeyValue(8) & "'"
                                                                                            strSQL = strSQL & " and " & strPlanKey(9) & " = '" & strPlanKeyValue(9) & "'"
                                                                                            strSQL = strSQL & " and " & strPlanKey(10) & " = '" & strPlanKeyValue(10) & "'"
                                                                                            strSQL = strSQL & " and " & strPlanKey(11) & " = '" & strPlanKeyValue(11) & "'"
                                                                                            strSQL = strSQL & " and " & strPlanKey(12) & " = '" & strPlanKeyValue(12) & "'"

                                                                                            ' Pick and pallet date, time and user all come from
                                                                                            ' the same scan row, and the section columns come
                                                                                            ' from its carry-out section.
                                                                                            strUpdSQL = "UPDATE PACKPLAN SET Status='30' , " & _
                                                                                                     "PickDate='" & strSDate & "' , " & _
                                                                                                     "PickTime='" & strSTime & "' , " & _
                                                                                                     "PickEmp='" & strSUser & "' , " & _
                                                                                                     "PickLctn1='" & strSLoct & "' , " & _
                                                                                                     "SerialNo='" & strSrlNo & "' , " & _
                                                                                                     "PalDate='" & strSDate & "' , " & _
                                                                                                     "PalTime='" & strSTime & "' , " & _
                                                                                                     "PalEmp='" & strSUser & "' , " & _
                                                                                                     "SectionIDPal='" & strCarryOutSectionI & "' , " & _
                                                                                                     "SectionCodePal='" & strCarryOutSection & "' " & _
                                                                                                     "WHERE " & strSQL
                                                                                        Else
                                                                                            'ステータス≧’３０の場合
                                                                                            strUpdSQL = "UPDATE PACKPLAN SET PalDate='" & strSDate & "' , " & _
                                                                                                     "PalTime='" & strSTime & "' , " & _
                                                                                                     "PalEmp='" & strSUser & "' , " & _
                                                                                                     "SectionIDPal='" & strCarryOutSectionI & "' , " & _
                                                                                                     "SectionCodePal='" & strCarryOutSection & "' " & _
                                                                                                     "WHERE " & strSQL
                                                                                        End If

                                                                                        'パレット原票の更新
                                                                                        affected_rows = dbClient.Execute(strUpdSQL)

                                                                                        ' A write that touched nothing ends the whole call
                                                                                        ' with -1; stock and plan rows already changed stay
                                                                                        ' changed.
                                                                                        If affected_rows = 0 Then
                                                                                            fClearJisseki = -1
                                                                                            Exit Function
                                                                                        End If

                                                                                        '一致キー数１を減らす
                                                                                        strPackKeyValue(1) = RTrim(strCJItemInCode)
                                                                                        strPackKeyValue(2) = RTrim(strCJTempSerial)
                                                                                        ' The PACKCJ key now holds the scan row's inner item
                                                                                        ' code and temporary serial, so the delete removes
                                                                                        ' just the consumed scan row.
                                                                                        strSQL = ""
                                                                                        strSQL = strPackKey(0) & " = '" & strPackKeyValue(0) & "'"
                                                                                        strSQL = strSQL & " and " & strPackKey(1) & " = '" & strPackKeyValue(1) & "'"
                                                                                        strSQL = strSQL & " and " & strPackKey(2) & " = '" & strPackKeyValue(2) & "'"
                                                                                        ' Deletes the consumed scan row. If no row is
                                                                                        ' removed, the call returns -1.
                                                                                        affected_rows = dbClient.Execute("DELETE FROM PACKCJ WHERE " & strSQL)
                                                                                        If affected_rows = 0 Then
                                                                                            fClearJisseki = -1
                                                                                            Exit Function
                                                                                        End If

                                                                                        '該当一致
                                                                                        If strItemID = "B" Then
                                                                                            'パレットケース№に原票ｶｰﾄﾝ№をセット
                                                                                            strPlanKeyValue(8) = Mid(strItemCode, 21, 5)
                                                                                        End If
                                                                                        ' bolMatch is never reset within the call. Once a
                                                                                        ' match is made, every later plan loop stops after
                                                                                        ' its first row.
                                                                                        bolMatch = True
                                                                                        Exit Do
                                                                                    End If

                                                                                    ' For class "B", the carton key takes the header
                                                                                    ' item code's segment, so the next plan row's carton
                                                                                    ' comparison uses it.
                                                                                    If strItemID = "B" Then
                                                                                        'パレットケース№に原票ｶｰﾄﾝ№をセット
                                                                                        strPlanKeyValue(8) = Mid(strItemCode, 21, 5)
                                                                                    End If
                                                                                Else
                                                                                    ' The items differ, so no later plan row can match
                                                                                    ' this scan row.
                                                                                    Exit Do
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    Else
                                                                        'パレット原票読込み
                                                                        If intOK = 0 Then
                                                                            ' This branch re-keys PACKCJ by the header item code
                                                                            ' alone, with blank inner code and serial, and sets
                                                                            ' intOK to 1 so the re-read runs once. If it finds
                                                                            ' nothing, the plan loop ends with the result at 0.
                                                                            strPackKeyValue(0) = RTrim(strItemCode)
                                                                            strPackKeyValue(1) = Space(30)
                                                                            strPackKeyValue(2) = Space(6)
                                                                            intOK = 1
                                                                            If k <> -1 Then k = -1
                                                                            '●パレットケース原票読込み
                                                                            strSQL = ""
                                                                            strSQL = strPackKey(0) & " = '" & strPackKeyValue(0) & "'"
                                                                            strSQL = strSQL & " and " & strPackKey(1) & " = '" & strPackKeyValue(1) & "'"
                                                                            strSQL = strSQL & " and " & strPackKey(2) & " = '" & strPackKeyValue(2) & "'"
                                                                            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & strSQL)
                                                                            ' Replacing tmpStr_KEYCJ00 changes the list that the
                                                                            ' scan loop indexes, while its saved count stays the
                                                                            ' same.
                                                                            tmpStr_KEYCJ00 = tmpStr
                                                                            If tmpStr.Count = 0 Then
                                                                                fClearJisseki = 0
                                                                                Exit Do
                                                                            End If
                                                                        End If
                                                                        'ケース原票に格納する項目をセット
                                                                        If RTrim(strItemCode) = RTrim(strCJItemCode) Then
                                                                            ' A result of 1 buffers the record, -1 leaves the
                                                                            ' method, and 0 (no stock row) does nothing.
                                                                            Select Case fSearchStock("KEYCJ00")
                                                                                Case 1  '在庫有りの場合
                                                                                    ' Grows the buffer by one entry; m is both the new
                                                                                    ' index and, after the increment, the record count.
                                                                                    ReDim Preserve sDtfile(m)
                                                                                    sDtfile(m).strPicsType = gstrctKDHT.strPackType      '商品種コード
                                                                                    sDtfile(m).strCstmid = gstrctKDHT.strCstmid          'ユーザＩＤ
                                                                                    sDtfile(m).strCstmCode = gstrctKDHT.strCstmCode      '得意先コード
                                                                                    sDtfile(m).strCenterCode = gstrctKDPL.strCenterCode  'センターコード
                                                                                    ' Date key built from the scan row: product date
                                                                                    ' padded to 8 plus shift padded to 1.
                                                                                    sDtfile(m).strDate = RTrim(strCJProductDate).PadRight(8, " "c) & RTrim(strCJShift).PadRight(1, " "c)
                                                                                    sDtfile(m).strLine = strCJLine
                                                                                    'ALRATRA
                                                                                    sDtfile(m).strAlratra = Mid(gstrctAlratraCase.AlratraCaseNo, 1, 13)
                                                                                    'CASE№
                                                                                    sDtfile(m).strCaseNo = Replace(gstrctAlratraCase.CaseNo, "-", "")
                                                                                    ' A class "C" scan row takes the carton segment from
                                                                                    ' the header item code; any other class uses
                                                                                    ' "00000".
                                                                                    If strCJItemID = "C" Then
                                                                                        sDtfile(m).strCartonNo = Mid(strItemCode, 21, 5)
                                                                                    Else
                                                                                        sDtfile(m).strCartonNo = "00000"
                                                                                    End If
                                                                                    sDtfile(m).strItemID = RTrim(strCJItemInID)
                                                                                    sDtfile(m).strItemCode = RTrim(strCJItemInCode)
                                                                                    sDtfile(m).strSerialNo = strSrlNo
                                                                                    ' The temporary serial comes from the header row;
                                                                                    ' serial, location and pick data come from the scan
                                                                                    ' row.
                                                                                    sDtfile(m).strTempSerial = strTempSerial
                                                                                    sDtfile(m).strStockLctn = strSLoct
                                                                                    sDtfile(m).strPickUser = strSUser
                                                                                    sDtfile(m).strPickDate = strSDate
                                                                                    sDtfile(m).strPickTime = strSTime

                                                                                    ' Points the PACKCJ key at this scan row;
                                                                                    ' fSearchPackPlan reads index 0 of this array and
                                                                                    ' overwrites 1 and 2 before its delete.
                                                                                    strPackKeyValue(1) = RTrim(strCJItemInCode)
                                                                                    strPackKeyValue(2) = RTrim(strCJTempSerial)
                                                                                    ' Advances the buffer index.
                                                                                    m = m + 1
                                                                                Case -1 '在庫でエラーの場合
                                                                                    ' The result was already set to 0, so this exit
                                                                                    ' reports 0.
                                                                                    Exit Function
                                                                            End Select
                                                                        Else
                                                                            ' When item codes differ and records are buffered,
                                                                            ' they are flushed. fSearchPackPlan resets m and
                                                                            ' erases sDtfile through ByRef, and its return value
                                                                            ' is not checked here.
                                                                            If m > 0 Then
                                                                                If l <> -1 Then l = -1
                                                                                'パレット原票を更新
                                                                                fSearchPackPlan("KEY00", "KEYCJ00", strPackKeyValue, m, sDtfile)
                                                                                Exit Do
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    ' A match made in this pass stops the plan loop.
                                                                    If bolMatch = True Then
                                                                        Exit Do
                                                                    End If

                                                                    ' Advances to the next plan row and stops at the
                                                                    ' saved plan count.
                                                                    i4 = i4 + 1
                                                                    If intPackPlanCnt = i4 Then
                                                                        Exit Do
                                                                    End If
                                                                Loop
                                                            End If
                                                        End If
                                                    End If
                                                    ' Ends the single pass of the enclosing Do.
                                                    Exit Do
                                                Loop
                                            End If
                                        End If
                                    End If

                                    ' Advances to the next scan row and stops at the saved scan
                                    ' count.
                                    i3 = i3 + 1
                                    If intKeyCJRecCount = i3 Then
                                        Exit Do
                                    End If
                                Loop
                            End If
                        End If
                    End If

                    ' Advances to the next header row and stops at the saved header count.
                    i2 = i2 + 1
                    If intKeyRecCount = i2 Then
                        Exit Do
                    End If
                Loop
            End If
        Catch ex As Exception
            ' Any exception gives -1 and is logged under this method's name. Writes made before it
            ' stay in place.
            fClearJisseki = -1
            Call sErrLog(gAppName, "fClearJisseki", ex.ToString)
        End Try
    End Function

    Private Function fSearchPackCJ(ByVal pstrKeyCJ As String, Optional ByVal pintSrchSw As Int32 = 0) As Int32

    End Function

#Region "在庫テーブル判定"
    ''' <summary>
    ''' Returns 1 when a STOCK row matched and was deleted or re-statused, 0 when none matched, and
    ''' -1 when the write touched nothing or an exception was caught. The key comes from global
    ''' structs plus row 0 of tmpStr_KEYCJ00.
    ''' </summary>
    Private Function fSearchStock(ByVal pstrKeyStk As String) As Int32
        Dim strSQL As String
        Dim intokng As Int32

        ' STOCK key columns paired with strHeaderValue; Itemid is fixed to "P", and ItemCode and
        ' SerialNo are filled from the scan row.
        Dim strHeaderKey() As String = {"PicsType", "Cstmid", "CstmCode", _
                       "CenterCode", "Bhk", "Itemid", _
                       "ItemCode", _
                       "SerialNo"}
        Dim strHeaderValue() As String = {gstrctKDHT.strPackType, gstrctKDHT.strCstmid, gstrctKDHT.strCstmCode, _
                                          gstrctKDPL.strCenterCode, gstrctKDPL.strBhk, "P", Nothing, Nothing}

        ' Starts at -1 so an Exit Function after a zero-row write reports failure.
        intokng = -1
        fSearchStock = -1

        ' The whole-table read is used only for its row count. If PACKCJ is empty, the last two
        ' key values stay Nothing and go into the SQL as empty strings.
        tmpStr = dbClient.Query("SELECT * FROM PACKCJ")
        Dim dic As New Dictionary(Of String, String)
        Dim strItemCode As String = ""
        Dim strSerialNo As String = ""

        If tmpStr.Count > 0 Then
            ' Always reads row 0 of the saved scan list, whichever scan row the caller is on.
            ' These reads sit before the Try, so a missing column or an empty list raises an
            ' exception that reaches the caller's handler instead of being logged here.
            dic = tmpStr_KEYCJ00(0)
            strHeaderValue(6) = RTrim(dic("ItemInCode"))
            strHeaderValue(7) = RTrim(dic("SerialNo"))
        End If

        Try
            strSQL = ""
            ' Builds the eight-condition STOCK WHERE clause in key order.
            strSQL = strHeaderKey(0) & " = '" & strHeaderValue(0) & "'"
            strSQL = strSQL & " and " & strHeaderKey(1) & " = '" & strHeaderValue(1) & "'"
            strSQL = strSQL & " and " & strHeaderKey(2) & " = '" & strHeaderValue(2) & "'"
            strSQL = strSQL & " and " & strHeaderKey(3) & " = '" & strHeaderValue(3) & "'"
            strSQL = strSQL & " and " & strHeaderKey(4) & " = '" & strHeaderValue(4) & "'"
            strSQL = strSQL & " and " & strHeaderKey(5) & " = '" & strHeaderValue(5) & "'"
            strSQL = strSQL & " and " & strHeaderKey(6) & " = '" & strHeaderValue(6) & "'"
            strSQL = strSQL & " and " & strHeaderKey(7) & " = '" & strHeaderValue(7) & "'"

            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strSQL)

            Dim dicStock As New Dictionary(Of String, String)
            Dim zaikoStatus As String = ""
            Dim updateSQL As String = ""
            ' Only the first stock row's status is read, but the write below uses the same WHERE,
            ' so it reaches every row matching the key.
            If tmpStr.Count > 0 Then
                dicStock = tmpStr(0)
                Dim val As String = Nothing
                If dicStock.TryGetValue("ZaikoStatus", val) Then
                    zaikoStatus = RTrim(val)
                End If

                ' Status "7" deletes the stock row; any other status, including a missing one,
                ' sets it to '9'.
                If zaikoStatus = "7" Then
                    affected_rows = dbClient.Execute("DELETE FROM STOCK WHERE " & strSQL)
                    If affected_rows = 0 Then
                        Exit Function
                    End If
                Else
                    updateSQL = "UPDATE STOCK SET ZaikoStatus='9' WHERE " & strSQL
                    affected_rows = dbClient.Execute(updateSQL)

                    If affected_rows = 0 Then
                        Exit Function
                    End If
                End If

                ' The write touched at least one row, so the check succeeds.
                fSearchStock = 1
            Else
                ' No stock row matched the key.
                fSearchStock = 0
            End If

        Catch ex As Exception
            ' Logs the exception; the caller sees -1.
            fSearchStock = -1
            Call sErrLog(gAppName, "fSearchStock", ex.ToString)
        End Try
    End Function
#End Region

#Region "ピッキングチェック 対象データ更新"
    Private Function fUpdPackPlan(ByVal pstrKey As String) As Int32

    End Function
#End Region

#Region "パレット原票の該当データを更新"
    ''' <summary>
    ''' Flushes buffered case records into PACKPLAN. It reads the plan rows that share the first
    ''' record's header with blank item fields and pairs the n-th row with the n-th record. Each row
    ''' that matches on eleven fields is updated, and its PACKCJ row is deleted. It then clears the
    ''' caller's count and buffer through ByRef and returns 1 if any plan row was read, or -1
    ''' otherwise. tmpStr_KEY00 and tmpStr_KEYCJ00 must each hold at least one row.
    ''' </summary>
    Private Function fSearchPackPlan(ByVal pstrApKey As String, ByVal pstrCJKey As String, _
                         ByRef pstrCJKeyValue() As String, ByRef pintRecCount As Int32, _
                         ByRef pstrctPPLN_REC() As STRCT_PPLN_REC) As Int32
        ' i starts at 0 and advances with cnt, so record i is always compared with plan row i.
        Dim i As Int32
        Dim strSQL As String
        Dim strUpdSQL As String
        Dim iokng As Int32
        Dim cnt As Int32

        ' PACKPLAN key columns, in the same order fClearJisseki uses.
        Dim strHeaderKey() As String = {"PicsType", "Cstmid", "CstmCode", _
                                      "CenterCode", "Date", "Line", _
                                      "Alratra", "CaseNo", "CartonNo", _
                                      "ItemID", "ItemCode", _
                                      "SerialNo", "TempSerial"}
        ' Reads record 0 before the Try, so the caller must pass at least one record;
        ' fClearJisseki only calls with m above 0. The item fields are blanks of widths 1, 30, 6
        ' and 6.
        Dim strHeaderValue() As String = {pstrctPPLN_REC(0).strPicsType, pstrctPPLN_REC(0).strCstmid, pstrctPPLN_REC(0).strCstmCode, _
                                          pstrctPPLN_REC(0).strCenterCode, pstrctPPLN_REC(0).strDate, pstrctPPLN_REC(0).strLine, _
                                          pstrctPPLN_REC(0).strAlratra, pstrctPPLN_REC(0).strCaseNo, pstrctPPLN_REC(0).strCartonNo, _
                                          Space(1), Space(30), Space(6), Space(6)}
        ' PACKCJ key columns; value 0 comes from the caller's key array and values 1 and 2 are set
        ' per matched record.
        Dim strCJKey() As String = {"ItemCode", "ItemInCode", "TempSerial"}

        ' Stays -1 when the read finds no plan row, a write fails or an exception is caught.
        iokng = -1
        fSearchPackPlan = -1

        strSQL = ""
        ' Builds the thirteen-condition WHERE once. The same text serves the read and every update
        ' in the loop.
        strSQL = strHeaderKey(0) & " = '" & strHeaderValue(0) & "'"
        strSQL = strSQL & " and " & strHeaderKey(1) & " = '" & strHeaderValue(1) & "'"
        strSQL = strSQL & " and " & strHeaderKey(2) & " = '" & strHeaderValue(2) & "'"
        strSQL = strSQL & " and " & strHeaderKey(3) & " = '" & strHeaderValue(3) & "'"
        strSQL = strSQL & " and " & strHeaderKey(4) & " = '" & strHeaderValue(4) & "'"
        strSQL = strSQL & " and " & strHeaderKey(5) & " = '" & strHeaderValue(5) & "'"
        strSQL = strSQL & " and " & strHeaderKey(6) & " = '" & strHeaderValue(6) & "'"
        strSQL = strSQL & " and " & strHeaderKey(7) & " = '" & strHeaderValue(7) & "'"
        strSQL = strSQL & " and " & strHeaderKey(8) & " = '" & strHeaderValue(8) & "'"
        strSQL = strSQL & " and " & strHeaderKey(9) & " = '" & strHeaderValue(9) & "'"
        strSQL = strSQL & " and " & strHeaderKey(10) & " = '" & strHeaderValue(10) & "'"
        strSQL = strSQL & " and " & strHeaderKey(11) & " = '" & strHeaderValue(11) & "'"
        strSQL = strSQL & " and " & strHeaderKey(12) & " = '" & strHeaderValue(12) & "'"

        Try
            ' Reads the plan rows that share the first record's header.
            tmpStr = dbClient.Query("SELECT * FROM PACKPLAN WHERE " & strSQL)

            Dim dic As New Dictionary(Of String, String)

            Dim strPicsType As String = ""
            Dim strCstmid As String = ""
            Dim strCstmCode As String = ""
            Dim strCenterCode As String = ""
            Dim strDate As String = ""
            Dim strLine As String = ""
            Dim strAlratra As String = ""
            Dim strCaseNo As String = ""
            Dim strCartonNo As String = ""
            Dim strItemID As String = ""
            Dim strItemCode As String = ""
            Dim strSerialNo As String = ""
            Dim strTempSerial As String = ""
            Dim strStatus As String = ""

            cnt = 0

            ' With no plan rows, the caller's buffer and count are left as they were.
            If tmpStr.Count > 0 Then
                Do
                    ' Like the other loops, a column missing from a row keeps the previous row's
                    ' value.
                    dic = tmpStr(cnt)
                    Dim val As String = Nothing
                    If dic.TryGetValue("PicsType", val) Then strPicsType = RTrim(val)
                    If dic.TryGetValue("Cstmid", val) Then strCstmid = RTrim(val)
                    If dic.TryGetValue("CstmCode", val) Then strCstmCode = RTrim(val)
                    If dic.TryGetValue("CenterCode", val) Then strCenterCode = RTrim(val)
                    If dic.TryGetValue("Date", val) Then strDate = RTrim(val)
                    If dic.TryGetValue("Line", val) Then strLine = RTrim(val)
                    If dic.TryGetValue("Alratra", val) Then strAlratra = RTrim(val)
                    If dic.TryGetValue("CaseNo", val) Then strCaseNo = RTrim(val)
                    If dic.TryGetValue("CartonNo", val) Then strCartonNo = RTrim(val)
                    If dic.TryGetValue("ItemID", val) Then strItemID = RTrim(val)
                    If dic.TryGetValue("ItemCode", val) Then strItemCode = RTrim(val)
                    If dic.TryGetValue("SerialNo", val) Then strSerialNo = RTrim(val)
                    If dic.TryGetValue("TempSerial", val) Then strTempSerial = RTrim(val)
                    If dic.TryGetValue("Status", val) Then strStatus = RTrim(val)

                    ' Plan row cnt must equal record i field by field, from PicsType through
                    ' ItemCode.
                    If strPicsType = pstrctPPLN_REC(i).strPicsType Then
                        If strCstmid = pstrctPPLN_REC(i).strCstmid Then
                            If strCstmCode = pstrctPPLN_REC(i).strCstmCode Then
                                If strCenterCode = pstrctPPLN_REC(i).strCenterCode Then
                                    If strDate = pstrctPPLN_REC(i).strDate Then
                                        If strLine = pstrctPPLN_REC(i).strLine Then
                                            If strAlratra = pstrctPPLN_REC(i).strAlratra Then
                                                If strCaseNo = pstrctPPLN_REC(i).strCaseNo Then
                                                    If strCartonNo = pstrctPPLN_REC(i).strCartonNo Then
                                                        If strItemID = pstrctPPLN_REC(i).strItemID Then
                                                            If strItemCode = pstrctPPLN_REC(i).strItemCode Then
                                                                '一致
                                                                strHeaderValue(0) = pstrctPPLN_REC(i).strPicsType
                                                                strHeaderValue(1) = pstrctPPLN_REC(i).strCstmid
                                                                strHeaderValue(2) = pstrctPPLN_REC(i).strCstmCode
                                                                strHeaderValue(3) = pstrctPPLN_REC(i).strCenterCode
                                                                strHeaderValue(4) = pstrctPPLN_REC(i).strDate
                                                                strHeaderValue(5) = pstrctPPLN_REC(i).strLine
                                                                strHeaderValue(6) = pstrctPPLN_REC(i).strAlratra
                                                                strHeaderValue(7) = pstrctPPLN_REC(i).strCaseNo
                                                                strHeaderValue(8) = pstrctPPLN_REC(i).strCartonNo
                                                                strHeaderValue(9) = pstrctPPLN_REC(i).strItemID
                                                                strHeaderValue(10) = pstrctPPLN_REC(i).strItemCode
                                                                strHeaderValue(11) = strSerialNo
                                                                strHeaderValue(12) = strTempSerial

                                                                'PACKCJレコード取得：補充日時を退避
                                                                Dim dicCJ As New Dictionary(Of String, String)
                                                                Dim scanDateKEYCJ As String = ""
                                                                Dim scanTimeKEYCJ As String = ""
                                                                ' The pick date and time come from row 0 of the
                                                                ' saved scan list, whichever record matched.
                                                                dicCJ = tmpStr_KEYCJ00(0)
                                                                Dim valCJ As String = Nothing
                                                                If dicCJ.TryGetValue("ScanDate", valCJ) Then scanDateKEYCJ = RTrim(valCJ)
                                                                If dicCJ.TryGetValue("ScanTime", valCJ) Then scanTimeKEYCJ = RTrim(valCJ)

                                                                'PACKAJレコード取得
                                                                Dim dicAJ As New Dictionary(Of String, String)
                                                                Dim scanDateKEY As String = ""
                                                                Dim scanTimeKEY As String = ""
                                                                Dim userKEY As String = ""
                                                                Dim carryOutSectionId As String = ""
                                                                Dim carryOutSection As String = ""
                                                                ' The pallet date, time, user and carry-out section
                                                                ' come from row 0 of the saved header list.
                                                                dicAJ = tmpStr_KEY00(0)
                                                                Dim valAJ As String = Nothing
                                                                If dicAJ.TryGetValue("ScanDate", valAJ) Then scanDateKEY = RTrim(valAJ)
                                                                If dicAJ.TryGetValue("ScanTime", valAJ) Then scanTimeKEY = RTrim(valAJ)
                                                                If dicAJ.TryGetValue("UserNo", valAJ) Then userKEY = RTrim(valAJ)
                                                                If dicAJ.TryGetValue("CarryOutSectionId", valAJ) Then carryOutSectionId = RTrim(valAJ)
                                                                If dicAJ.TryGetValue("CarryOutSection", valAJ) Then carryOutSection = RTrim(valAJ)

                                                                '補充済ではない場合
                                                                If RTrim(strStatus) < "30" Then
                                                                    '補充日時＆ステータスの更新
                                                                    strUpdSQL = "UPDATE PACKPLAN SET Status='30' , " & _
                                                                             "PickDate='" & scanDateKEYCJ & "' , " & _
                                                                             "PickTime='" & scanTimeKEYCJ & "' , " & _
                                                                             "PickEmp='" & pstrctPPLN_REC(i).strPickUser & "' , " & _
                                                                             "PickLctn1='" & pstrctPPLN_REC(i).strStockLctn & "' , " & _
                                                                             "SerialNo='" & pstrctPPLN_REC(i).strSerialNo & "' , " & _
                                                                             "PalDate='" & scanDateKEY & "' , " & _
                                                                             "PalTime='" & scanTimeKEY & "' , " & _
                                                                             "PalEmp='" & userKEY & "' , " & _
                                                                             "SectionIDPal='" & carryOutSectionId & "' , " & _
                                                                             "SectionCodePal='" & carryOutSection & "' " & _
                                                                             "WHERE " & strSQL
                                                                Else
                                                                    '補充済みの場合
                                                                    strUpdSQL = "UPDATE PACKPLAN SET PalDate='" & scanDateKEY & "' , " & _
                                                                             "PalTime='" & scanTimeKEY & "' , " & _
                                                                             "PalEmp='" & userKEY & "' , " & _
                                                                             "SectionIDPal='" & carryOutSectionId & "' , " & _
                                                                             "SectionCodePal='" & carryOutSection & "' " & _
                                                                             "WHERE " & strSQL
                                                                End If

                                                                ' The WHERE is the strSQL built before the loop,
                                                                ' from the first record's header and blank item
                                                                ' fields.
                                                                affected_rows = dbClient.Execute(strUpdSQL)

                                                                ' A write that touched nothing ends with -1,
                                                                ' skipping the reset of the caller's count and
                                                                ' buffer.
                                                                If affected_rows = 0 Then
                                                                    fSearchPackPlan = -1
                                                                    Exit Function
                                                                End If
                                                                'パレット原票を初期化
                                                                pstrCJKeyValue(1) = pstrctPPLN_REC(i).strItemCode
                                                                ' Writes the record's item code and temporary serial
                                                                ' into the caller's key array through ByRef, so the
                                                                ' caller sees the last consumed key.
                                                                pstrCJKeyValue(2) = pstrctPPLN_REC(i).strTempSerial

                                                                '一致キー数１を減らす
                                                                strSQL = ""
                                                                ' Deletes the PACKCJ row for the header item code
                                                                ' and this record's item code and serial.
                                                                strSQL = strCJKey(0) & " = '" & pstrCJKeyValue(0) & "'"
                                                                strSQL = strSQL & " and " & strCJKey(1) & " = '" & pstrCJKeyValue(1) & "'"
                                                                strSQL = strSQL & " and " & strCJKey(2) & " = '" & pstrCJKeyValue(2) & "'"
                                                                affected_rows = dbClient.Execute("DELETE FROM PACKCJ WHERE " & strSQL)
                                                                ' No deleted row means failure, with the same early
                                                                ' exit as a failed update.
                                                                If affected_rows = 0 Then
                                                                    fSearchPackPlan = -1
                                                                    Exit Function
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Advances the record and the plan row together.
                    i = i + 1
                    cnt = cnt + 1
                    ' Stops when either the plan rows or the buffered records run out, whichever
                    ' comes first.
                    If tmpStr.Count = cnt OrElse pintRecCount = i Then
                        Exit Do
                    End If
                Loop

                ' Resets the caller's record count to 0 through ByRef, so new records start again
                ' at index 0.
                pintRecCount = 0
                ' Erase leaves the caller's array as Nothing; its next ReDim Preserve creates a
                ' new one.
                Erase pstrctPPLN_REC

                If iokng <> -1 Then iokng = -1

                ' Reports success whenever plan rows were read, even if no row matched a record.
                fSearchPackPlan = 1
            End If
        Catch ex As Exception
            ' Logs the exception; the result stays -1 and the caller's buffer is left as it was.
            Call sErrLog(gAppName, "fSearchPackPlan", ex.ToString)
        End Try
    End Function
#End Region

End Module

Option Strict Off
Option Explicit On
Imports BTClientLib

Module modPublic027

    ''' <summary>
    ''' Label count for the serial request in progress. fGetSerialNoMain sets it and wfSerialTo
    ''' reads it, so wfSerialTo sees the right count only when it is reached through
    ''' fGetSerialNoMain.
    ''' </summary>
    Private mintLabelCount As Integer

    ''' <summary>
    ''' fMakePackCJ2 writes ssBunkatuJ, ssProductDate, ssShift and ssPackNo from the first tmpStrCP
    ''' row, and only when that row has the column. Otherwise they keep the value from an earlier
    ''' call.
    ''' </summary>
    Public ssBunkatuJ As String
    Public ssProductDate As String
    Public ssShift As String
    Public ssPackNo As String

    ''' <summary>
    ''' Used for every query and statement in this module. Query returns rows as a list of
    ''' column-name dictionaries, and the result of Execute is stored in affected_rows and compared
    ''' with 0.
    ''' </summary>
    Private dbClient As BtrieveDbClient
    ''' <summary>
    ''' Last query result, shared by the whole module. Each function replaces it with its own query,
    ''' so a caller that loops over rows while calling another function here first copies the
    ''' reference (tmpRowsCP, tmpRows) and loops over that copy.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Result of the latest Execute. A value of 0 is the failure test after most updates, inserts
    ''' and deletes in this module.
    ''' </summary>
    Private affected_rows As Integer

    '---------------------------------------------------------------------------------------
    'Procedure		:	出荷対象ではない製品（廃番・変更・他）のクリア処理
    '機能			:	STOCK・PACKCP
    '---------------------------------------------------------------------------------------
    Public Function fNotPackForDelv(ByVal pstrKey) As Integer

        ' Runs over every row in modPublic015.tmpStr_KEYCP1 and releases items that are not to be
        ' shipped. P rows get their PACKCP pick data reset with a new PlanSerial. The matching
        ' STOCK rows go back to ZaikoStatus 3 or are freed through modPublicCALNOREX.fFreeZaikoStatus.
        ' Returns 0 after the whole list, or -1 on the first failed update, a missing STOCK row,
        ' or an exception.
        Dim strTable As String = ""
        ' Index into modPublic015.tmpStr_KEYCP1. The caller fills that list;
        ' fItemNotPack(pstrItemInCode) sets it to the single row it is processing.
        Dim i As Integer
        Dim ntmpStockFlag As Integer
        Dim strKeyName As String
        Dim strKeyName2(2) As String
        Dim strKeyValue2(2) As String
        Dim strKeyName_STOCK(7) As String
        Dim strKeyValue_STOCK(7) As String

        ntmpStockFlag = -1

        ' Failure value by default. Every GoTo Proc_InsertErr skips the assignment of 0 near the
        ' end, so the caller gets -1, or -2 if a warning was recorded earlier in the run.
        fNotPackForDelv = -1

        ' Column names for the PACKCP row key. The values are filled for each row from the list
        ' entry.
        strKeyName2(0) = "ItemCode"
        strKeyName2(1) = "ItemInCode"
        strKeyName2(2) = "TempSerial"

        Try
            Dim tmpDic As New Dictionary(Of String, String)
            Dim tmpValue As String

            Dim tmpItemInID As String = ""
            Dim tmpItemCode As String = ""
            Dim tmpItemInCode As String = ""
            Dim tmpPickFlag As String = ""
            Dim tmpPicsType As String = ""
            Dim tmpCstmid As String = ""
            Dim tmpCstmCode As String = ""
            Dim tmpCenterCode As String = ""
            Dim tmpBhk As String = ""
            Dim tmpSerialNo As String = ""
            Dim tmpItemID As String = ""
            Dim tmpZaikoStatus As String = ""
            Dim tmpPlanSerial As String = ""
            Dim tmpTempSerial As String = ""

            i = 0
            ' The body of a Do...Loop Until runs once before its test, so an empty list is caught
            ' here. With no rows the function goes straight to returning 0.
            If modPublic015.tmpStr_KEYCP1.Count > 0 Then
                Do
                    tmpDic = modPublic015.tmpStr_KEYCP1(i)
                    ' The tmp variables live outside the loop and change only when TryGetValue
                    ' finds the column. A row that lacks a column therefore reuses the previous
                    ' row's value for it.
                    tmpValue = Nothing
                    '辞書変数に検索データを退避
                    If tmpDic.TryGetValue("ItemInID", tmpValue) Then tmpItemInID = RTrim(tmpValue)
                    If tmpDic.TryGetValue("ItemCode", tmpValue) Then tmpItemCode = RTrim(tmpValue)
                    If tmpDic.TryGetValue("ItemInCode", tmpValue) Then tmpItemInCode = RTrim(tmpValue)
                    If tmpDic.TryGetValue("TempSerial", tmpValue) Then tmpTempSerial = RTrim(tmpValue)
                    If tmpDic.TryGetValue("PicsType", tmpValue) Then tmpPicsType = RTrim(tmpValue)
                    If tmpDic.TryGetValue("Cstmid", tmpValue) Then tmpCstmid = RTrim(tmpValue)
                    If tmpDic.TryGetValue("CstmCode", tmpValue) Then tmpCstmCode = RTrim(tmpValue)
                    If tmpDic.TryGetValue("CenterCode", tmpValue) Then tmpCenterCode = RTrim(tmpValue)
                    If tmpDic.TryGetValue("Bhk", tmpValue) Then tmpBhk = RTrim(tmpValue)

                    If tmpDic.TryGetValue("ItemInID", tmpValue) Then tmpItemInID = RTrim(tmpValue)
                    If tmpDic.TryGetValue("ItemInCode", tmpValue) Then tmpItemInCode = RTrim(tmpValue)

                    If tmpDic.TryGetValue("PickFlag", tmpValue) Then tmpPickFlag = RTrim(tmpValue)

                    If tmpDic.TryGetValue("SerialNo", tmpValue) Then tmpSerialNo = RTrim(tmpValue)
                    If tmpDic.TryGetValue("ZaikoStatus", tmpValue) Then tmpZaikoStatus = RTrim(tmpValue)
                    If tmpDic.TryGetValue("PlanSerial", tmpValue) Then tmpPlanSerial = RTrim(tmpValue)
                    If tmpDic.TryGetValue("Itemid", tmpValue) Then tmpItemID = RTrim(tmpValue)
                    If tmpDic.TryGetValue("SerialNo", tmpValue) Then tmpSerialNo = RTrim(tmpValue)
                    ' P rows: the PACKCP row itself is reset to PickFlag '0', with the fixed
                    ' '?????' text in both location columns and a fresh PlanSerial. D rows skip
                    ' straight to the STOCK handling below.
                    If RTrim(tmpItemInID) = "P" Then

                        strKeyValue2(0) = RTrim(tmpItemCode)
                        strKeyValue2(1) = RTrim(tmpItemInCode)
                        strKeyValue2(2) = RTrim(tmpTempSerial)

                        strKeyName = ""
                        'キー設定（PACKCP）
                        strKeyName = strKeyName2(0) & " = '" & fSqlLiteral(strKeyValue2(0)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName2(1) & " = '" & fSqlLiteral(strKeyValue2(1)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName2(2) & " = '" & fSqlLiteral(strKeyValue2(2)) & "'"

                        ' The new PlanSerial comes from modPublic015.fGetNewSerialNo. A TempSerial
                        ' that starts with a digit is passed whole; otherwise its first character
                        ' is dropped, so 'A00123' is passed as '00123'. The result is left-padded
                        ' with zeros to six characters, so '45' is written as '000045'.
                        If IsNumeric(Mid(strKeyValue2(2), 1, 1)) Then
                            strTable = "UPDATE PACKCP SET PickFlag='0' , PairLctn='?????' , StockLctn='?????' , PlanSerial='" & fSqlLiteral(modPublic015.fGetNewSerialNo(tmpTempSerial).PadLeft(6, "0")) & "' WHERE " & strKeyName
                        Else
                            strTable = "UPDATE PACKCP SET PickFlag='0' , PairLctn='?????' , StockLctn='?????' , PlanSerial='" & fSqlLiteral(modPublic015.fGetNewSerialNo(Mid(tmpTempSerial, 2)).PadLeft(6, "0")) & "' WHERE " & strKeyName
                        End If

                        ' If a P row's key matches no PACKCP row, the run ends with -1.
                        affected_rows = dbClient.Execute(strTable)

                        If affected_rows = 0 Then
                            GoTo Proc_InsertErr
                        End If
                    End If

                    'キー設定（_STOCK）
                    strKeyName_STOCK(0) = "PicsType"
                    ' The STOCK key is built for every row, P or D. Its Itemid and ItemCode values
                    ' come from the PACKCP row's ItemInID and ItemInCode, so the STOCK row
                    ' searched is the one for the inner item, not for the pack code.
                    strKeyName_STOCK(1) = "Cstmid"
                    strKeyName_STOCK(2) = "CstmCode"
                    strKeyName_STOCK(3) = "CenterCode"
                    strKeyName_STOCK(4) = "Bhk"
                    strKeyName_STOCK(5) = "Itemid"
                    strKeyName_STOCK(6) = "ItemCode"
                    strKeyName_STOCK(7) = "SerialNo"

                    strKeyValue_STOCK(0) = RTrim(tmpPicsType)
                    strKeyValue_STOCK(1) = RTrim(tmpCstmid)
                    strKeyValue_STOCK(2) = RTrim(tmpCstmCode)
                    strKeyValue_STOCK(3) = RTrim(tmpCenterCode)
                    strKeyValue_STOCK(4) = RTrim(tmpBhk)
                    strKeyValue_STOCK(5) = RTrim(tmpItemInID)
                    strKeyValue_STOCK(6) = RTrim(tmpItemInCode)
                    ' Picked D rows (PickFlag '1') are looked up in STOCK by their scanned
                    ' SerialNo. The row must exist; a ZaikoStatus of '7' is set back to '3', and
                    ' any other status is left as it is.
                    If tmpItemInID = "D" AndAlso tmpPickFlag = "1" Then
                        strKeyValue_STOCK(7) = RTrim(tmpSerialNo)
                        strKeyName = ""

                        strKeyName = strKeyName_STOCK(0) & " = '" & fSqlLiteral(strKeyValue_STOCK(0)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(1) & " = '" & fSqlLiteral(strKeyValue_STOCK(1)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(2) & " = '" & fSqlLiteral(strKeyValue_STOCK(2)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(3) & " = '" & fSqlLiteral(strKeyValue_STOCK(3)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(4) & " = '" & fSqlLiteral(strKeyValue_STOCK(4)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(5) & " = '" & fSqlLiteral(strKeyValue_STOCK(5)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(6) & " = '" & fSqlLiteral(strKeyValue_STOCK(6)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(7) & " = '" & fSqlLiteral(strKeyValue_STOCK(7)) & "'"

                        tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strKeyName)

                        tmpDic = New Dictionary(Of String, String)
                        tmpZaikoStatus = ""

                        ' Only the first STOCK row returned is checked.
                        If tmpStr.Count > 0 Then
                            tmpDic = tmpStr.Item(0)
                            tmpValue = Nothing
                            If tmpDic.TryGetValue("ZaikoStatus", tmpValue) Then tmpZaikoStatus = RTrim(tmpValue)
                            If "7" = tmpZaikoStatus Then

                                strTable = "UPDATE STOCK SET ZaikoStatus='3' WHERE " & strKeyName

                                affected_rows = dbClient.Execute(strTable)

                                If affected_rows = 0 Then
                                    GoTo Proc_InsertErr
                                End If

                            End If

                        Else
                            ' If a picked D item has no STOCK row, the whole run fails with -1.
                            GoTo Proc_InsertErr
                        End If

                    Else
                        ' Every other row is looked up by the PlanSerial from the list. For a P
                        ' row this is the value read before the PACKCP update above, not the new
                        ' one just written.
                        strKeyValue_STOCK(7) = RTrim(tmpPlanSerial)

                        strKeyName = ""

                        strKeyName = strKeyName_STOCK(0) & " = '" & fSqlLiteral(strKeyValue_STOCK(0)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(1) & " = '" & fSqlLiteral(strKeyValue_STOCK(1)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(2) & " = '" & fSqlLiteral(strKeyValue_STOCK(2)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(3) & " = '" & fSqlLiteral(strKeyValue_STOCK(3)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(4) & " = '" & fSqlLiteral(strKeyValue_STOCK(4)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(5) & " = '" & fSqlLiteral(strKeyValue_STOCK(5)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(6) & " = '" & fSqlLiteral(strKeyValue_STOCK(6)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_STOCK(7) & " = '" & fSqlLiteral(strKeyValue_STOCK(7)) & "'"

                        tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strKeyName)

                        tmpDic = New Dictionary(Of String, String)

                        ' These are cleared before the STOCK row is read, so a column missing from
                        ' that row cannot match a leftover PACKCP value in the comparison below.
                        ' They also carry into the next loop pass, where only the columns that row
                        ' has overwrite them.
                        tmpZaikoStatus = ""
                        tmpPicsType = ""
                        tmpCstmid = ""
                        tmpCstmCode = ""
                        tmpCenterCode = ""
                        tmpBhk = ""
                        tmpItemID = ""
                        tmpItemCode = ""
                        tmpSerialNo = ""

                        ' Only the first returned STOCK row is read.
                        If tmpStr.Count > 0 Then
                            tmpDic = tmpStr.Item(0)
                            tmpValue = Nothing

                            If tmpDic.TryGetValue("PicsType", tmpValue) Then tmpPicsType = RTrim(tmpValue)
                            If tmpDic.TryGetValue("Cstmid", tmpValue) Then tmpCstmid = RTrim(tmpValue)
                            If tmpDic.TryGetValue("CstmCode", tmpValue) Then tmpCstmCode = RTrim(tmpValue)
                            If tmpDic.TryGetValue("CenterCode", tmpValue) Then tmpCenterCode = RTrim(tmpValue)
                            If tmpDic.TryGetValue("Bhk", tmpValue) Then tmpBhk = RTrim(tmpValue)

                            If tmpDic.TryGetValue("ZaikoStatus", tmpValue) Then tmpZaikoStatus = RTrim(tmpValue)
                            If tmpDic.TryGetValue("Itemid", tmpValue) Then tmpItemID = RTrim(tmpValue)
                            If tmpDic.TryGetValue("ItemCode", tmpValue) Then tmpItemCode = RTrim(tmpValue)
                            If tmpDic.TryGetValue("SerialNo", tmpValue) Then tmpSerialNo = RTrim(tmpValue)

                            ' Every key field of the returned STOCK row is compared again after
                            ' RTrim. If any differs, the row is left alone and the loop moves to
                            ' the next entry without error. The plain And evaluates all eight
                            ' comparisons.
                            If strKeyValue_STOCK(0) = RTrim(tmpPicsType) And
                               strKeyValue_STOCK(1) = RTrim(tmpCstmid) And
                               strKeyValue_STOCK(2) = RTrim(tmpCstmCode) And
                               strKeyValue_STOCK(3) = RTrim(tmpCenterCode) And
                               strKeyValue_STOCK(4) = RTrim(tmpBhk) And
                               strKeyValue_STOCK(5) = RTrim(tmpItemID) And
                               strKeyValue_STOCK(6) = RTrim(tmpItemCode) And
                               strKeyValue_STOCK(7) = RTrim(tmpSerialNo) Then
                                ' Status '5' is set to '3' directly, and status '7' is handed to
                                ' fFreeZaikoStatus. Any other status leaves STOCK unchanged.
                                If "5" = RTrim(tmpZaikoStatus) Then

                                    ' strKeyName has not changed since the query, so this rebuild
                                    ' gives the same WHERE text as the SELECT above.
                                    strKeyName = ""
                                    'キー設定（_STOCK）
                                    strKeyName = strKeyName_STOCK(0) & " = '" & fSqlLiteral(strKeyValue_STOCK(0)) & "'"
                                    strKeyName = strKeyName & " and " & strKeyName_STOCK(1) & " = '" & fSqlLiteral(strKeyValue_STOCK(1)) & "'"
                                    strKeyName = strKeyName & " and " & strKeyName_STOCK(2) & " = '" & fSqlLiteral(strKeyValue_STOCK(2)) & "'"
                                    strKeyName = strKeyName & " and " & strKeyName_STOCK(3) & " = '" & fSqlLiteral(strKeyValue_STOCK(3)) & "'"
                                    strKeyName = strKeyName & " and " & strKeyName_STOCK(4) & " = '" & fSqlLiteral(strKeyValue_STOCK(4)) & "'"
                                    strKeyName = strKeyName & " and " & strKeyName_STOCK(5) & " = '" & fSqlLiteral(strKeyValue_STOCK(5)) & "'"
                                    strKeyName = strKeyName & " and " & strKeyName_STOCK(6) & " = '" & fSqlLiteral(strKeyValue_STOCK(6)) & "'"
                                    strKeyName = strKeyName & " and " & strKeyName_STOCK(7) & " = '" & fSqlLiteral(strKeyValue_STOCK(7)) & "'"

                                    strTable = "UPDATE STOCK SET ZaikoStatus='3' WHERE " & strKeyName

                                    affected_rows = dbClient.Execute(strTable)

                                    If affected_rows = 0 Then
                                        GoTo Proc_InsertErr
                                    End If

                                ElseIf "7" = tmpZaikoStatus Then

                                    ' fFreeZaikoStatus is called with the fixed key 'STOCK1' and
                                    ' 0. A result of -1 ends the run; -2 sets this function's
                                    ' return value to -2 and the loop carries on with the next
                                    ' row.
                                    ntmpStockFlag = modPublicCALNOREX.fFreeZaikoStatus("STOCK1", 0)

                                    If ntmpStockFlag = -1 Then
                                        '２頭在庫ステータスを更新中にエラー
                                        GoTo Proc_InsertErr
                                    ElseIf ntmpStockFlag = -2 Then
                                        'WARNING(品目グループに誤りで更新しない)
                                        fNotPackForDelv = -2
                                    End If

                                End If
                            End If

                        Else
                            ' A row with no STOCK entry under its PlanSerial also fails the whole
                            ' run.
                            GoTo Proc_InsertErr
                        End If

                    End If
                    ' The list's Count is read again at each test, and the loop stops when the
                    ' index reaches it.
                    i = i + 1
                Loop Until modPublic015.tmpStr_KEYCP1.Count = i
            End If
            ' Reached only when every list entry has been processed without a jump to
            ' Proc_InsertErr.
            fNotPackForDelv = 0
            Exit Function

        Catch ex As Exception
            ' The exception is logged, and the function falls through to Proc_InsertErr with the
            ' value assigned last, normally -1.
            sErrLog(modConst.gAppName, "fNotPackForDelv", ex.ToString)
        End Try

' Shared exit for failures. Nothing runs after the label, so the return value is the last one
' assigned.
Proc_InsertErr:

    End Function

    ''' <summary>
    ''' Key columns of a PSERIAL counter row. fMakeDelvSerial fills mstructKey, and wsSetPserialKey
    ''' copies it into the key arrays used by the PSERIAL search, delete and insert.
    ''' </summary>
    Private Structure M_STRUCT_KEY
        Dim PicsType As String
        Dim Cstmid As String
        Dim CstmCode As String
        Dim CenterCode As String
        Dim Bhk As String
        Dim ItemID As String
        Dim ItemCode As String
    End Structure
    ''' <summary>
    ''' Module-level so the PSERIAL helpers share one key. Calling fGetSerialNoMain directly,
    ''' without fMakeDelvSerial first, works against whatever key was stored last.
    ''' </summary>
    Private mstructKey As M_STRUCT_KEY

    '---------------------------------------------------------------------------------------
    'Procedure		:	出荷対象になっていない製品の処理
    '機能			:	品目グループが一致している他のデータが仮置の場所
    '　　　　　　　:	に置かれていれば、そのデータをクリア
    '---------------------------------------------------------------------------------------
    Public Function fItemNotPack(ByVal pstrItemInCode As String) As Integer

        ' Selects the pack's PACKCP rows for one inner item code that have no PlanSerial yet. Each
        ' matching row is released through fNotPackForDelv, and D rows are then deleted from
        ' PACKCP. Returns 0 after all rows, or -1 when fNotPackForDelv returns -1 or an exception
        ' occurs.
        Dim strTable As String = ""
        Dim strKeyName As String
        Dim i As Integer
        Dim ntmpStockFlag As Integer
        Dim strKeyName2(2) As String
        Dim strKeyValue2(2) As String

        ntmpStockFlag = -1

        ' Table key passed to fNotPackForDelv as its pstrKey argument.
        strTable = "PKCP01"
        fItemNotPack = -1

        strKeyName2(0) = "ItemCode"
        ' The pack's ItemCode is the first 20 characters of the item group followed by the carton
        ' number. Mid does not pad, so group 'ABC' with carton '00012' gives 'ABC00012'.
        strKeyValue2(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
        strKeyName2(1) = "ItemInCode"
        strKeyValue2(1) = pstrItemInCode
        strKeyName2(2) = "PlanSerial"
        ' Six spaces select rows whose PlanSerial is blank.
        strKeyValue2(2) = Space(6)

        'キー設定（PACKCP）
        strKeyName = strKeyName2(0) & " = '" & fSqlLiteral(strKeyValue2(0)) & "'"
        strKeyName = strKeyName & " and " & strKeyName2(1) & " = '" & fSqlLiteral(strKeyValue2(1)) & "'"
        strKeyName = strKeyName & " and " & strKeyName2(2) & " = '" & fSqlLiteral(strKeyValue2(2)) & "'"
        Try
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strKeyName)
            ' fNotPackForDelv replaces tmpStr, so the loop keeps its own reference to these rows.
            Dim tmpRowsCP As List(Of Dictionary(Of String, String)) = tmpStr

            Dim tmpDic As New Dictionary(Of String, String)
            Dim tmpValue As String

            Dim tmpItemCode As String = ""
            Dim tmpItemInCode As String = ""
            Dim tmpItemInID As String = ""

            i = 0
            If tmpStr.Count > 0 Then
                Do
                    tmpDic = tmpRowsCP.Item(i)
                    tmpValue = Nothing
                    If tmpDic.TryGetValue("ItemCode", tmpValue) Then tmpItemCode = RTrim(tmpValue)
                    If tmpDic.TryGetValue("ItemInCode", tmpValue) Then tmpItemInCode = RTrim(tmpValue)
                    If tmpDic.TryGetValue("ItemInID", tmpValue) Then tmpItemInID = RTrim(tmpValue)

                    ' The database values are trimmed but pstrItemInCode is compared as given, so
                    ' a parameter with trailing spaces matches no row here.
                    If RTrim(tmpItemCode) = strKeyValue2(0) AndAlso RTrim(tmpItemInCode) = strKeyValue2(1) Then

                        '出荷対象ではない製品のクリア
                        modPublic015.tmpStr_KEYCP1 = tmpRowsCP.GetRange(i, 1)
                        ' The one-row list set just above limits fNotPackForDelv to this row. A
                        ' result of -1 stops the loop with -1, while 0 or -2 lets processing
                        ' continue.
                        If fNotPackForDelv(strTable) = -1 Then
                            GoTo Proc_InsertErr
                        End If

                        ' Only D rows are removed from PACKCP. The parameterised DELETE is keyed
                        ' by the trimmed ItemCode and ItemInCode and the row's untrimmed
                        ' TempSerial. A row without a TempSerial column raises
                        ' KeyNotFoundException, which is logged, and the function returns -1.
                        If RTrim(tmpItemInID) = "D" Then
                            'PACKCPのクリア処理
                            Call dbClient.Execute("DELETE FROM PACKCP WHERE ItemCode = @p0 AND ItemInCode = @p1 AND TempSerial = @p2", tmpItemCode, tmpItemInCode, tmpDic("TempSerial"))
                        End If
                    End If
                    i = i + 1
                Loop Until tmpRowsCP.Count = i
            End If
            ' Reached after the last row; this is also the result when the query finds nothing.
            fItemNotPack = 0
        Catch ex As Exception
            sErrLog(modConst.gAppName, "fItemNotPack", ex.ToString)
        End Try

Proc_InsertErr:

    End Function

    Public Function fItemNotPack() As Integer

        ' Selects the pack's PACKCP rows whose ItemInCode, ItemInID, StockLctn, PlanSerial and
        ' SerialNo are all blank, and calls fNotPackForDelv once for each row whose ItemCode
        ' matches. It does not set modPublic015.tmpStr_KEYCP1, so fNotPackForDelv works on
        ' whatever list the caller left there.
        Dim strTable As String = ""
        Dim strKeyName As String
        Dim i As Integer
        Dim ntmpStockFlag As Integer
        Dim strKeyName2(5) As String
        Dim strKeyValue2(5) As String
        Dim tmpRows As List(Of Dictionary(Of String, String))

        ntmpStockFlag = -1

        strTable = "PKCP01"
        fItemNotPack = -1

        strKeyName2(0) = "ItemCode"
        ' Same pack ItemCode as in the other overload: up to 20 characters of item group followed
        ' by the carton number.
        strKeyValue2(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
        strKeyName2(1) = "ItemInCode"
        ' Space values of 30, 1, 5, 6 and 6 characters select rows in which these fields are
        ' blank.
        strKeyValue2(1) = Space(30)
        strKeyName2(2) = "ItemInID"
        strKeyValue2(2) = Space(1)
        strKeyName2(3) = "StockLctn"
        strKeyValue2(3) = Space(5)
        strKeyName2(4) = "PlanSerial"
        strKeyValue2(4) = Space(6)
        strKeyName2(5) = "SerialNo"
        strKeyValue2(5) = Space(6)

        'キー設定（PACKCP）
        strKeyName = strKeyName2(0) & " = '" & fSqlLiteral(strKeyValue2(0)) & "'"
        strKeyName = strKeyName & " and " & strKeyName2(1) & " = '" & fSqlLiteral(strKeyValue2(1)) & "'"
        strKeyName = strKeyName & " and " & strKeyName2(2) & " = '" & fSqlLiteral(strKeyValue2(2)) & "'"
        strKeyName = strKeyName & " and " & strKeyName2(3) & " = '" & fSqlLiteral(strKeyValue2(3)) & "'"
        strKeyName = strKeyName & " and " & strKeyName2(4) & " = '" & fSqlLiteral(strKeyValue2(4)) & "'"
        strKeyName = strKeyName & " and " & strKeyName2(5) & " = '" & fSqlLiteral(strKeyValue2(5)) & "'"
        Try
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strKeyName)
            ' fNotPackForDelv replaces tmpStr; this loop walks its own reference to the PACKCP rows.
            tmpRows = tmpStr

            Dim tmpDic As New Dictionary(Of String, String)
            Dim tmpValue As String

            Dim tmpItemCode As String = ""
            Dim tmpItemInID As String = ""

            i = 0
            ' The body of Do...Loop Until would index row 0 before testing, so an empty result
            ' skips the loop.
            If tmpRows.Count > 0 Then
                Do
                    tmpDic = tmpRows.Item(i)
                    tmpValue = Nothing
                    If tmpDic.TryGetValue("ItemCode", tmpValue) Then tmpItemCode = RTrim(tmpValue)
                    If tmpDic.TryGetValue("ItemInID", tmpValue) Then tmpItemInID = RTrim(tmpValue)

                    ' Rows whose trimmed ItemCode differs from the pack code are skipped without
                    ' error.
                    If RTrim(tmpItemCode) = strKeyValue2(0) Then

                        '出荷対象ではない製品のクリア
                        If fNotPackForDelv(strTable) = -1 Then
                            GoTo Proc_InsertErr
                        End If

                        ' D rows are passed to fDeletePackCP with the same WHERE clause used for
                        ' the search above.
                        If RTrim(tmpItemInID) = "D" Then
                            'PACKCPのクリア処理
                            Call modPublicCALNOREX.fDeletePackCP(strTable, strKeyName)
                        End If
                    End If

                    i = i + 1
                Loop Until tmpRows.Count = i
            End If

        Catch ex As Exception
            ' The exception is logged under this overload's own name, so the two overloads can be
            ' told apart in the log.
            sErrLog(modConst.gAppName, "fItemNotPack() Ver.2", ex.ToString)
        End Try

Proc_InsertErr:

    End Function

    '---------------------------------------------------------------------------------------
    'Procedure		:	出荷用PACKCPデータの検索
    '---------------------------------------------------------------------------------------
    Public Function fSearchPackCP4Delv(Optional ByVal pstrItemCode As String = "", Optional ByVal pintGreater As Integer = 0, Optional pintDirection As Integer = 0)

        ' Scans the pack's PACKCP rows to find the D row being shipped and then the P row that
        ' belongs to it, and copies that P row into gstrctPPDisp and gstrctPPDispPart for display.
        ' Returns 0 when such a P row is found, -2 when a P row comes before any D row has been
        ' recorded, and -1 otherwise.
        Dim tmpDelvLctn As String
        Dim strDelvItemInCode As String
        Dim ntmpPackCountJ As Integer = -1
        Dim blnFlg As Boolean
        Dim strTable As String
        Dim strPackNo As String
        Dim strKeyName As String
        Dim strProductLABEL As String = ""
        Dim intI As Integer
        Dim strKeyName_KEYCP(5) As String
        Dim strKeyValue_KEYCP(5) As String

        strTable = "PKCP01"                 'テーブル名セット（PACKCP）
        fSearchPackCP4Delv = -1             'ファンクション戻り値
        strPackNo = gstrctPPDisp.strCrtnNo  'PACK番号

        'キー項目セット（PACKCP）
        strKeyName_KEYCP(0) = "ItemCode"
        strKeyName_KEYCP(1) = "ItemInCode"
        strKeyName_KEYCP(2) = "ItemInID"
        strKeyName_KEYCP(3) = "StockLctn"
        strKeyName_KEYCP(4) = "PlanSerial"
        strKeyName_KEYCP(5) = "SerialNo"

        blnFlg = False
        Try
            'キー数値項目セット（PACKCP）
            strKeyValue_KEYCP(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo

            ' Without an item code, the search takes rows whose ItemInCode is 30 spaces; with one,
            ' it takes only rows for that inner code.
            If pstrItemCode = "" Then
                strKeyValue_KEYCP(1) = Space(30)
            Else
                strKeyValue_KEYCP(1) = pstrItemCode
            End If

            ' ItemInID, StockLctn, PlanSerial and SerialNo are matched against 1, 5, 6 and 6
            ' spaces, that is, rows with those fields blank.
            strKeyValue_KEYCP(2) = Space(1)
            strKeyValue_KEYCP(3) = Space(5)
            strKeyValue_KEYCP(4) = Space(6)
            strKeyValue_KEYCP(5) = Space(6)
            'キー設定（PACKCP）
            strKeyName = ""
            strKeyName = strKeyName_KEYCP(0) & " = '" & fSqlLiteral(strKeyValue_KEYCP(0)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_KEYCP(1) & " = '" & fSqlLiteral(strKeyValue_KEYCP(1)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_KEYCP(2) & " = '" & fSqlLiteral(strKeyValue_KEYCP(2)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_KEYCP(3) & " = '" & fSqlLiteral(strKeyValue_KEYCP(3)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_KEYCP(4) & " = '" & fSqlLiteral(strKeyValue_KEYCP(4)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_KEYCP(5) & " = '" & fSqlLiteral(strKeyValue_KEYCP(5)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strKeyName)

            Dim tmpDic As New Dictionary(Of String, String)
            Dim tmpValue As String

            'データ取得
            Dim tmpItemGr As String = ""
            Dim tmpItemCode As String = ""
            Dim tmpItemInID As String = ""
            Dim tmpPickFlag As String = ""
            Dim tmpItemInCode As String = ""
            Dim tmpStockLctn As String = ""
            Dim tmpPackQtyP As String = ""
            Dim tmpTempSerial As String = ""
            Dim tmpItemID As String = ""
            Dim tmpItemInCodeDisp As String = ""
            Dim tmpPlanSerial As String = ""

            intI = 0
            ' The loop indexes row 0 before its first test, so an empty result leaves the return
            ' value at -1.
            If tmpStr.Count > 0 Then
                Do
                    tmpDic = tmpStr.Item(intI)
                    tmpValue = Nothing
                    If tmpDic.TryGetValue("ItemGr", tmpValue) Then tmpItemGr = RTrim(tmpValue)
                    If tmpDic.TryGetValue("ItemCode", tmpValue) Then tmpItemCode = RTrim(tmpValue)
                    If tmpDic.TryGetValue("ItemInID", tmpValue) Then tmpItemInID = RTrim(tmpValue)
                    If tmpDic.TryGetValue("PickFlag", tmpValue) Then tmpPickFlag = RTrim(tmpValue)
                    If tmpDic.TryGetValue("ItemInCode", tmpValue) Then tmpItemInCode = RTrim(tmpValue)
                    If tmpDic.TryGetValue("StockLctn", tmpValue) Then tmpStockLctn = RTrim(tmpValue)
                    If tmpDic.TryGetValue("PackQtyP", tmpValue) Then tmpPackQtyP = RTrim(tmpValue)
                    If tmpDic.TryGetValue("TempSerial", tmpValue) Then tmpTempSerial = RTrim(tmpValue)
                    If tmpDic.TryGetValue("ItemID", tmpValue) Then tmpItemID = RTrim(tmpValue)
                    If tmpDic.TryGetValue("ItemInCodeDisp", tmpValue) Then tmpItemInCodeDisp = RTrim(tmpValue)
                    If tmpDic.TryGetValue("PlanSerial", tmpValue) Then tmpPlanSerial = RTrim(tmpValue)

                    ' Each row must belong to the current item group and carton. The group is
                    ' compared with gstrctCALNOREX.strItemGr as stored, without trimming it.
                    If RTrim(tmpItemGr) = gstrctCALNOREX.strItemGr Then
                        If RTrim(tmpItemCode) = strKeyValue_KEYCP(0) Then
                            ' D rows with PickFlag 'D' record the delivery inner code, its
                            ' StockLctn and its PackQtyP. The result depends on row order: a P row
                            ' is matched only against a D row read before it.
                            If RTrim(tmpItemInID) = "D" Then
                                If RTrim(tmpPickFlag) = "D" Then
                                    ' Both branches store the same values. With pstrItemCode
                                    ' given, each qualifying D row overwrites the previous one and
                                    ' the last one wins; without it, only the first qualifying D
                                    ' row is kept. D rows X then Y give Y in the first case and X
                                    ' in the second.
                                    If pstrItemCode <> "" Then
                                        If pstrItemCode = RTrim(tmpItemInCode) Then
                                            strDelvItemInCode = RTrim(tmpItemInCode)
                                            tmpDelvLctn = RTrim(tmpStockLctn)
                                            gstrctPPDispPart.strPackQty = RTrim(tmpPackQtyP)
                                        Else
                                            strDelvItemInCode = RTrim(tmpItemInCode)
                                            tmpDelvLctn = RTrim(tmpStockLctn)
                                            gstrctPPDispPart.strPackQty = RTrim(tmpPackQtyP)
                                        End If
                                    ElseIf strDelvItemInCode = "" Then
                                        strDelvItemInCode = RTrim(tmpItemInCode)
                                        tmpDelvLctn = RTrim(tmpStockLctn)
                                        gstrctPPDispPart.strPackQty = RTrim(tmpPackQtyP)
                                    End If
                                End If
                            ElseIf RTrim(tmpItemInID) = "P" Then
                                ' strDelvItemInCode starts as Nothing, which VB compares equal to
                                ' an empty string, so this test is true until a D row has been
                                ' recorded.
                                If strDelvItemInCode = "" Then
                                    fSearchPackCP4Delv = -2 'PARTが残っていた時、-2を戻す
                                ElseIf pintGreater = 0 OrElse (pintGreater = 1 AndAlso strDelvItemInCode <> RTrim(tmpItemInCode)) Then
                                    ' Only a P row whose inner code equals the recorded delivery
                                    ' code is copied out. With pintGreater 0, that equality is the
                                    ' only condition.
                                    If strDelvItemInCode = RTrim(tmpItemInCode) Then

                                        gstrctPPDisp.strItemCode = RTrim(tmpItemCode)
                                        ' The carton number is read back from characters 21 to 25
                                        ' of ItemCode. This matches the key layout only when the
                                        ' group part is exactly 20 characters: with group 'ABC'
                                        ' and ItemCode 'ABC00012', Mid returns an empty string.
                                        gstrctPPDisp.strCrtnNo = Mid(RTrim(tmpItemCode), 21, 5)

                                        ' This TempSerial value is replaced by PlanSerial further
                                        ' down, so callers see PlanSerial in strSerial.
                                        gstrctPPDispPart.strSerial = RTrim(tmpTempSerial)
                                        '' STOCK Loc
                                        gstrctPPDispPart.strLocation = tmpDelvLctn
                                        ' Locations are split into a first part of two characters
                                        ' and the rest, with trailing spaces removed: 'A1203'
                                        ' gives 'A1' and '203'.
                                        gstrctPPDispPart.strLocation1 = RTrim(Mid(tmpDelvLctn, 1, 2))
                                        gstrctPPDispPart.strLocation2 = RTrim(Mid(tmpDelvLctn, 3))
                                        '' PACKCP Loc
                                        gstrctPPDispPart.strPLocation = RTrim(tmpStockLctn)
                                        gstrctPPDispPart.strPLocation1 = RTrim(Mid(tmpStockLctn, 1, 2))
                                        gstrctPPDispPart.strPLocation2 = RTrim(Mid(tmpStockLctn, 3))
                                        gstrctPPDispPart.strID = RTrim(tmpItemID)
                                        gstrctPPDispPart.strItemCode = RTrim(tmpItemCode)
                                        ' The displayed ID is fixed as 'D', while the other fields
                                        ' come from the P row.
                                        gstrctPPDispPart.strItemInID = "D"
                                        gstrctPPDispPart.strItemInCode = RTrim(tmpItemInCode)
                                        strProductLABEL = strProductLABEL & gstrctPPDispPart.strItemInCode

                                        ' The display part number is the first 12 characters of
                                        ' ItemInCodeDisp.
                                        Dim sInput As String = RTrim(tmpItemInCodeDisp)
                                        Dim sPart As String
                                        Dim sCL As String
                                        Dim sZ As String

                                        sPart = Mid(sInput, 1, 12)
                                        gstrctPPDispPart.strPartNoDisp = sPart

                                        ' CL is characters 11 and 12 of the inner code and Z is
                                        ' character 13, so 'ABCDEFGHIJKLMN' gives 'KL' and 'M'.
                                        sCL = RTrim(Mid(tmpItemInCode, 11, 2))
                                        sZ = RTrim(Mid(tmpItemInCode, 13, 1))
                                        gstrctPPDispPart.strCL = sCL
                                        gstrctPPDispPart.strZ = sZ

                                        gstrctPPDispPart.strSerial = RTrim(tmpPlanSerial)

                                        ' The loop does not stop at a match, so a later matching P
                                        ' row overwrites these display fields, and the last match
                                        ' is what remains.
                                        fSearchPackCP4Delv = 0
                                        blnFlg = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                    intI = intI + 1
                Loop Until tmpStr.Count = intI

            End If
        Catch ex As Exception
            ' After an exception the return value keeps its last assignment, which may already be
            ' 0 or -2 from rows processed before the failure.
            sErrLog(modConst.gAppName, "fSearchPackCP4Delv", ex.ToString)
        End Try

    End Function

    '出荷用PACKCPを更新（P製品の複数対応）
    'Input:pstrKey1 キー値　pstrKey2 キー名　pstrScanSerial スキャンデータ　pintRestCnt パック内数
    'Output:pstrDelvLctn 出荷対象ロケーション
    'Return:ステータス（エラーの種類）
    Public Function fUpdPackCP(ByVal pstrKey1 As String, _
                               ByVal pstrKey2 As String, _
                               ByVal pstrScanSerial As String, _
                               ByVal pintRestCnt As Integer, _
                               ByRef pstrDelvLctn As String _
                               ) As Integer
        ' Marks the scanned D rows of a pack as picked and sets their delivery location. It takes
        ' the key and TempSerial from the PACKCP row opened last (tmpStrCP) and updates the PACKCP
        ' rows found under that key with a blank TempSerial. It then reloads the rows for the
        ' first row's TempSerial into modPublicCALNOREX.tmpStrCP and updates STOCK and LOCATION.
        ' Returns 1 on success and -1 otherwise; pstrDelvLctn receives the location used.
        Dim rtn As Integer
        Dim strKeyName As String
        Dim strSortLctn3 As String
        Dim strDelvMoveDate As String
        Dim strDelvMoveTime As String
        Dim strDelvMoveEmpNo As String
        Dim strTable As String
        Dim intI As Integer
        Dim strKeyName_PACKCP(2) As String
        Dim strKeyValue_PACKCP(2) As String
        Dim strPStockLoc As String
        Dim tmpDic As Dictionary(Of String, String)
        Dim tmpValue As String
        Dim tmpItemCode As String = ""
        Dim tmpItemInCode As String = ""
        Dim tmpItemInID As String
        Dim tmpTempSerial As String = ""
        Dim tmpStockLctn As String = ""
        Dim tmpSortLctn3 As String = ""

        fUpdPackCP = -1

        tmpDic = New Dictionary(Of String, String)

        ' The key comes from the first row of modPublicCALNOREX.tmpStrCP, which the caller must
        ' have loaded. With an empty list, every key value stays empty and the search below looks
        ' for a blank ItemCode and ItemInCode.
        If modPublicCALNOREX.tmpStrCP.Count > 0 Then
            tmpDic = modPublicCALNOREX.tmpStrCP.Item(0)
            tmpValue = Nothing
            ' Values are taken untrimmed here. The comparison inside the loop trims both sides,
            ' but the WHERE text keeps any trailing spaces.
            If tmpDic.TryGetValue("ItemCode", tmpValue) Then tmpItemCode = tmpValue
            If tmpDic.TryGetValue("ItemInCode", tmpValue) Then tmpItemInCode = tmpValue
            If tmpDic.TryGetValue("TempSerial", tmpValue) Then tmpTempSerial = tmpValue
            If tmpDic.TryGetValue("SortLctn3", tmpValue) Then tmpSortLctn3 = tmpValue
            If tmpDic.TryGetValue("StockLctn", tmpValue) Then tmpStockLctn = tmpValue
        End If

        'キー項目セット（PACKCP）
        strKeyName_PACKCP(0) = "ItemCode"
        strKeyValue_PACKCP(0) = tmpItemCode
        strKeyName_PACKCP(1) = "ItemInCode"
        strKeyValue_PACKCP(1) = tmpItemInCode
        strKeyName_PACKCP(2) = "TempSerial"
        ' The first search takes rows with a blank TempSerial (six spaces).
        strKeyValue_PACKCP(2) = Space(6)

        ' strPStockLoc holds the trimmed TempSerial of the first tmpStrCP row. It chooses which D
        ' rows get the full pick update, keys the reload after the loop, and is passed to
        ' fUpdateLocation.
        strPStockLoc = RTrim(tmpTempSerial)

        ' If the first row has no SortLctn3 yet, its StockLctn is written as SortLctn3 on each
        ' updated row. Otherwise an empty string is written and the row's own SortLctn3 becomes
        ' the delivery location. For example, a blank SortLctn3 with StockLctn 'B0102' gives
        ' 'B0102' for both.
        If RTrim(tmpSortLctn3) = "" Then
            strSortLctn3 = RTrim(tmpStockLctn)
        Else
            strSortLctn3 = ""
        End If

        strKeyName = ""
        'キー設定（PACKCP）
        strKeyName = strKeyName_PACKCP(0) & " = '" & fSqlLiteral(strKeyValue_PACKCP(0)) & "'"
        strKeyName = strKeyName & " and " & strKeyName_PACKCP(1) & " = '" & fSqlLiteral(strKeyValue_PACKCP(1)) & "'"
        strKeyName = strKeyName & " and " & strKeyName_PACKCP(2) & " = '" & fSqlLiteral(strKeyValue_PACKCP(2)) & "'"

        'PACKCP検索
        tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strKeyName)

        tmpDic = New Dictionary(Of String, String)

        tmpItemCode = ""
        tmpItemInCode = ""
        tmpItemInID = ""
        tmpTempSerial = ""
        tmpSortLctn3 = ""
        strTable = ""

        ' The loop indexes row 0 before its test, so an empty result skips straight to returning
        ' -1.
        intI = 0
        If tmpStr.Count > 0 Then
            Do
                tmpDic = tmpStr.Item(intI)
                tmpValue = Nothing
                If tmpDic.TryGetValue("ItemCode", tmpValue) Then tmpItemCode = tmpValue
                If tmpDic.TryGetValue("ItemInCode", tmpValue) Then tmpItemInCode = tmpValue
                If tmpDic.TryGetValue("ItemInID", tmpValue) Then tmpItemInID = tmpValue
                If tmpDic.TryGetValue("TempSerial", tmpValue) Then tmpTempSerial = tmpValue
                If tmpDic.TryGetValue("SortLctn3", tmpValue) Then tmpSortLctn3 = tmpValue

                ' The first row whose trimmed key differs ends the loop. Rows with the same key
                ' but an ItemInID other than 'D' are skipped.
                If RTrim(tmpItemCode) = RTrim(strKeyValue_PACKCP(0)) AndAlso RTrim(tmpItemInCode) = RTrim(strKeyValue_PACKCP(1)) Then
                    If RTrim(tmpItemInID) = "D" Then
                        ' Only D rows whose TempSerial equals strPStockLoc are marked picked. They
                        ' get the scanned serial, the remaining count left-padded to five digits
                        ' (3 becomes '00003'), the current date and time, and the user number.
                        ' Other D rows receive only the SortLctn3 value.
                        If RTrim(tmpTempSerial) = strPStockLoc Then
                            strDelvMoveDate = fgetDefaultDate("")
                            strDelvMoveTime = fgetDefaultTime("")
                            strDelvMoveEmpNo = gstrctKDHT.strUserNo

                            strTable = "UPDATE PACKCP SET " & _
                                "PickFlag='1' , SerialNo='" & fSqlLiteral(pstrScanSerial) & "'" & _
                                " , PackQtyJ='" & CStr(pintRestCnt).PadLeft(5, "0") & "'" & _
                                " , SortLctn3='" & fSqlLiteral(strSortLctn3) & "'" & _
                                " , ScanDate='" & fSqlLiteral(strDelvMoveDate) & "'" & _
                                " , ScanTime='" & fSqlLiteral(strDelvMoveTime) & "'" & _
                                " , UserNo='" & fSqlLiteral(strDelvMoveEmpNo) & "' WHERE "
                        Else
                            strTable = "UPDATE PACKCP SET " & _
                                    "SortLctn3='" & fSqlLiteral(strSortLctn3) & "' WHERE "
                        End If

                        ' pstrDelvLctn is rewritten for each updated row, so it ends with the
                        ' value from the last D row processed.
                        If strSortLctn3 = "" Then
                            pstrDelvLctn = RTrim(tmpSortLctn3)
                        Else
                            pstrDelvLctn = strSortLctn3
                        End If

                        ' Each UPDATE is keyed by the row's own untrimmed TempSerial, so it
                        ' targets that row's value rather than the blank one used in the search.
                        strKeyValue_PACKCP(2) = tmpTempSerial

                        strKeyName = ""
                        'キー設定（PACKCP）
                        strKeyName = strKeyName_PACKCP(0) & " = '" & fSqlLiteral(strKeyValue_PACKCP(0)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_PACKCP(1) & " = '" & fSqlLiteral(strKeyValue_PACKCP(1)) & "'"
                        strKeyName = strKeyName & " and " & strKeyName_PACKCP(2) & " = '" & fSqlLiteral(strKeyValue_PACKCP(2)) & "'"
                        strTable = strTable & strKeyName

                        'PACKCP更新
                        affected_rows = dbClient.Execute(strTable)

                    End If
                Else
                    Exit Do
                End If

                intI = intI + 1

            Loop Until tmpStr.Count = intI

            ' After the loop, the rows under strPStockLoc are read again and stored in
            ' modPublicCALNOREX.tmpStrCP. This replaces the row the method started from before the
            ' STOCK and LOCATION updates run.
            strKeyValue_PACKCP(2) = strPStockLoc

            strKeyName = ""
            'キー設定（PACKCP）
            strKeyName = strKeyName_PACKCP(0) & " = '" & fSqlLiteral(strKeyValue_PACKCP(0)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_PACKCP(1) & " = '" & fSqlLiteral(strKeyValue_PACKCP(1)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_PACKCP(2) & " = '" & fSqlLiteral(strKeyValue_PACKCP(2)) & "'"

            'PACKCP検索
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strKeyName)
            'PACKCPを外部変数に格納
            modPublicCALNOREX.tmpStrCP = tmpStr
            ' When no row has that TempSerial, neither STOCK nor LOCATION is updated and the
            ' result stays -1.
            If tmpStr.Count <> 0 Then
                ' The PACKCP updates above have already been issued when either of these calls
                ' fails; this method does not revert them.
                rtn = modPublic025.fUpdateStock(pstrKey1, pstrKey2, 0, False)  'STOCK更新
                If rtn = -1 Then
                    GoTo Proc_InsertErr
                End If

                rtn = modPublic025.fUpdateLocation("KEY01", pstrKey2, 1, False, strPStockLoc, True)  'LOCATION更新
                If rtn = -1 Then
                    GoTo Proc_InsertErr
                End If

                ' Success is 1 here, not 0 as in most functions of this module, so callers must
                ' test for 1.
                fUpdPackCP = 1
            End If
        End If

Proc_InsertErr:
    End Function

    '---------------------------------------------------------------------------------------
    'Procedure		:	製品コード再作成（CartonLabelsでLABEL印刷時の品目コードの作成処理）
    '---------------------------------------------------------------------------------------
    Public Function fMakePackCJ2(ByVal pstrKey As String, ByRef pstrScnSerial As String) As Integer
        ' Writes one PACKCJ record for the label from the first row of modPublicCALNOREX.tmpStrCP and
        ' fills gstrctDelvLabelData. Returns 0 when the insert affects a row and -1 otherwise. On
        ' success pstrScnSerial gets gstrctPPDispPart.strSerial.
        Dim strPSerial As String
        Dim tmpDic As Dictionary(Of String, String)
        ' Names and values for the 54 PACKCJ columns (indices 0 to 53). The two arrays are paired
        ' by index when the INSERT is built.
        Dim strKeyName_PACKCJ(53) As String
        Dim strKeyValue_PACKCJ(53) As String
        Dim strTable As String
        Dim i As Integer

        tmpDic = New Dictionary(Of String, String)
        fMakePackCJ2 = -1

        Try
            Dim tmpValue As String = Nothing

            '辞書型変数定義
            Dim tmpHandyNo As String = Nothing
            Dim tmpBunkatuJ As String = Nothing
            Dim tmpProductDate As String = Nothing
            Dim tmpShift As String = Nothing
            Dim tmpPackNo As String = Nothing

            Dim tmpPicsType As String = Nothing
            Dim tmpCstmid As String = Nothing
            Dim tmpCstmCode As String = Nothing
            Dim tmpTrSectionId As String = Nothing
            Dim tmpTrSection As String = Nothing
            Dim tmpWKSumDate As String = Nothing
            Dim tmpLine As String = Nothing
            Dim tmpCenterCode As String = Nothing
            Dim tmpBhk As String = Nothing
            Dim tmpItemID As String = Nothing
            Dim tmpItemGr As String = Nothing
            Dim tmpItemCode As String = Nothing
            Dim tmpItemMCode As String = Nothing
            Dim tmpItemCodeDisp As String = Nothing
            Dim tmpItemInID As String = Nothing
            Dim tmpItemInCode As String = Nothing
            Dim tmpItemInCodeDisp As String = Nothing
            Dim tmpPackQtyP As String = Nothing
            Dim tmpCaseQty As String = Nothing

            Dim tmpSortLctn1 As String = Nothing
            Dim tmpSortLctn2 As String = Nothing
            Dim tmpSortLctn3 As String = Nothing
            Dim tmpDisplayLctn As String = Nothing
            Dim tmpPairLctn As String = Nothing
            Dim tmpStockLctn As String = Nothing
            Dim tmpPlanSerial As String = Nothing
            Dim tmpTempSerial As String = Nothing
            Dim tmpPartID As String = Nothing
            Dim tmpHosoYou As String = Nothing
            Dim tmpHosoTan As String = Nothing
            Dim tmpHosoZai As String = Nothing
            Dim tmpInz As String = Nothing
            Dim tmpSetDaisu As String = Nothing

            Dim tmpPalLctn As String = Nothing

            Dim tmpOffDate As String = Nothing
            Dim tmpOffTime As String = Nothing
            Dim tmpS6030 As String = Nothing
            Dim tmpPartName As String = Nothing

            Dim strPQty As String
            Dim strPickFlag As String
            Dim strPLoctn As String
            Dim strProductDate As String
            Dim strScanTime As String
            Dim strEmpNo As String

            ''Dictonaryの設定
            If modPublicCALNOREX.tmpStrCP.Count > 0 Then
                ' Only the first row of tmpStrCP is used; fUpdPackCP and fUpdProc3 in this module
                ' both store rows there.
                tmpDic = modPublicCALNOREX.tmpStrCP.Item(0)
                ' The tmp values start as Nothing and stay Nothing when a column is missing;
                ' fSqlLiteral turns Nothing into an empty literal in the INSERT.
                If tmpDic.TryGetValue("BunkatuJ", tmpValue) Then tmpBunkatuJ = RTrim(tmpValue)
                If tmpDic.TryGetValue("StockLctn", tmpValue) Then tmpStockLctn = RTrim(tmpValue)
                If tmpDic.TryGetValue("ItemInCode", tmpValue) Then tmpItemInCode = RTrim(tmpValue)
                If tmpDic.TryGetValue("PlanSerial", tmpValue) Then tmpPlanSerial = RTrim(tmpValue)
                If tmpDic.TryGetValue("HosoYou", tmpValue) Then tmpHosoYou = RTrim(tmpValue)
                If tmpDic.TryGetValue("HosoZai", tmpValue) Then tmpHosoZai = RTrim(tmpValue)
                If tmpDic.TryGetValue("HandyNo", tmpValue) Then tmpHandyNo = RTrim(tmpValue)
                If tmpDic.TryGetValue("PicsType", tmpValue) Then tmpPicsType = RTrim(tmpValue)
                If tmpDic.TryGetValue("Cstmid", tmpValue) Then tmpCstmid = RTrim(tmpValue)
                If tmpDic.TryGetValue("CstmCode", tmpValue) Then tmpCstmCode = RTrim(tmpValue)

                If tmpDic.TryGetValue("TrSectionId", tmpValue) Then tmpTrSectionId = RTrim(tmpValue)
                If tmpDic.TryGetValue("TrSection", tmpValue) Then tmpTrSection = RTrim(tmpValue)
                If tmpDic.TryGetValue("WKSumDate", tmpValue) Then tmpWKSumDate = RTrim(tmpValue)

                ' ProductDate, Shift, PackNo and BunkatuJ also go to the public ss fields, but
                ' only when the row has the column.
                If tmpDic.TryGetValue("ProductDate", tmpValue) Then
                    tmpProductDate = RTrim(tmpValue)
                    ssProductDate = tmpProductDate
                End If
                If tmpDic.TryGetValue("Shift", tmpValue) Then
                    tmpShift = RTrim(tmpValue)
                    ssShift = tmpShift
                End If
                If tmpDic.TryGetValue("Line", tmpValue) Then tmpLine = RTrim(tmpValue)
                If tmpDic.TryGetValue("PackNo", tmpValue) Then
                    tmpPackNo = RTrim(tmpValue)
                    ssPackNo = tmpPackNo
                End If
                If tmpDic.TryGetValue("ItemID", tmpValue) Then tmpItemID = RTrim(tmpValue)
                If tmpDic.TryGetValue("ItemGr", tmpValue) Then tmpItemGr = RTrim(tmpValue)
                If tmpDic.TryGetValue("ItemCode", tmpValue) Then tmpItemCode = RTrim(tmpValue)
                If tmpDic.TryGetValue("ItemMCode", tmpValue) Then tmpItemMCode = RTrim(tmpValue)
                If tmpDic.TryGetValue("ItemCodeDisp", tmpValue) Then tmpItemCodeDisp = RTrim(tmpValue)
                If tmpDic.TryGetValue("ItemInID", tmpValue) Then tmpItemInID = RTrim(tmpValue)
                If tmpDic.TryGetValue("ItemInCode", tmpValue) Then tmpItemInCode = RTrim(tmpValue)
                If tmpDic.TryGetValue("ItemInCodeDisp", tmpValue) Then tmpItemInCodeDisp = RTrim(tmpValue)
                If tmpDic.TryGetValue("PackQtyP", tmpValue) Then tmpPackQtyP = RTrim(tmpValue)
                If tmpDic.TryGetValue("CaseQty", tmpValue) Then tmpCaseQty = RTrim(tmpValue)
                If tmpDic.TryGetValue("CenterCode", tmpValue) Then tmpCenterCode = RTrim(tmpValue)
                If tmpDic.TryGetValue("Bhk", tmpValue) Then tmpBhk = RTrim(tmpValue)
                If tmpDic.TryGetValue("SortLctn1", tmpValue) Then tmpSortLctn1 = RTrim(tmpValue)
                If tmpDic.TryGetValue("SortLctn2", tmpValue) Then tmpSortLctn2 = RTrim(tmpValue)
                If tmpDic.TryGetValue("SortLctn3", tmpValue) Then tmpSortLctn3 = RTrim(tmpValue)
                If tmpDic.TryGetValue("DisplayLctn", tmpValue) Then tmpDisplayLctn = RTrim(tmpValue)
                If tmpDic.TryGetValue("PairLctn", tmpValue) Then tmpPairLctn = RTrim(tmpValue)
                If tmpDic.TryGetValue("PlanSerial", tmpValue) Then tmpPlanSerial = RTrim(tmpValue)
                If tmpDic.TryGetValue("TempSerial", tmpValue) Then tmpTempSerial = RTrim(tmpValue)
                If tmpDic.TryGetValue("PartID", tmpValue) Then tmpPartID = RTrim(tmpValue)
                If tmpDic.TryGetValue("HosoYou", tmpValue) Then tmpHosoYou = RTrim(tmpValue)
                If tmpDic.TryGetValue("HosoTan", tmpValue) Then tmpHosoTan = RTrim(tmpValue)
                If tmpDic.TryGetValue("HosoZai", tmpValue) Then tmpHosoZai = RTrim(tmpValue)
                If tmpDic.TryGetValue("Inz", tmpValue) Then tmpInz = RTrim(tmpValue)
                If tmpDic.TryGetValue("SetDaisu", tmpValue) Then tmpSetDaisu = RTrim(tmpValue)
                If tmpDic.TryGetValue("BunkatuJ", tmpValue) Then
                    tmpBunkatuJ = RTrim(tmpValue)
                    ssBunkatuJ = tmpBunkatuJ
                End If

                If tmpDic.TryGetValue("PalLctn", tmpValue) Then tmpPalLctn = RTrim(tmpValue)
                If tmpDic.TryGetValue("OffDate", tmpValue) Then tmpOffDate = RTrim(tmpValue)
                If tmpDic.TryGetValue("OffTime", tmpValue) Then tmpOffTime = RTrim(tmpValue)
                If tmpDic.TryGetValue("S6030", tmpValue) Then tmpS6030 = RTrim(tmpValue)
                If tmpDic.TryGetValue("PartName", tmpValue) Then tmpPartName = RTrim(tmpValue)

                ' BunkatuJ becomes both the label quantity and PackQtyJ. If the row has no
                ' BunkatuJ, strPQty is Nothing and the PadLeft below throws; the exception is
                ' logged and the function returns -1.
                strPQty = tmpBunkatuJ
                ' The serial written to SerialNo and returned through pstrScnSerial comes from
                ' gstrctPPDispPart.strSerial, which fSearchPackCP4Delv fills with the P row's
                ' PlanSerial.
                strPSerial = gstrctPPDispPart.strSerial
                ' The new PACKCJ record gets PickFlag '7' whatever the source row's PickFlag is.
                strPickFlag = "7"
                strPLoctn = tmpStockLctn
                strProductDate = fgetDefaultDate("")
                strScanTime = fgetDefaultTime("")
                strEmpNo = gstrctKDHT.strUserNo

                ' The label item code is the first 13 characters of the inner code, trimmed and
                ' padded back to 13, so 'AB12' becomes 'AB12' followed by nine spaces.
                gstrctDelvLabelData.strItemCode = RTrim(Mid(tmpItemInCode, 1, 13)).PadRight(13, " ")     '品目コード
                gstrctDelvLabelData.strPLoctn = strPLoctn   '出荷ロケーション
                ' Serial and quantity are left-padded with zeros: PlanSerial '42' becomes '000042'
                ' and quantity '3' becomes '00003'.
                gstrctDelvLabelData.strPSerial = RTrim(tmpPlanSerial).PadLeft(6, "0")    '連続番号
                gstrctDelvLabelData.strPQty = strPQty.PadLeft(5, "0")    '数量

                ' Packing fields are right-padded to 2 and 3 characters. RTrim of Nothing gives an
                ' empty string, so a missing column becomes all spaces.
                gstrctDelvLabelData.strPHosoYou = RTrim(tmpHosoYou).PadRight(2, " ")
                gstrctDelvLabelData.strPHosoZai = RTrim(tmpHosoZai).PadRight(3, " ")
                ' The carton type is padded without trimming, and PadRight never shortens, so a
                ' longer value is kept whole.
                gstrctDelvLabelData.strPCartonType = gstrctPPDisp.strCrtnType.PadRight(3, " ")   'カートンタイプ

                strKeyName_PACKCJ(0) = "HandyNo"
                strKeyValue_PACKCJ(0) = tmpHandyNo
                strKeyName_PACKCJ(1) = "PicsType"
                strKeyValue_PACKCJ(1) = tmpPicsType
                strKeyName_PACKCJ(2) = "Cstmid"
                strKeyValue_PACKCJ(2) = tmpCstmid
                strKeyName_PACKCJ(3) = "CstmCode"
                strKeyValue_PACKCJ(3) = tmpCstmCode
                strKeyName_PACKCJ(4) = "TrSectionId"
                strKeyValue_PACKCJ(4) = tmpTrSectionId
                strKeyName_PACKCJ(5) = "TrSection"
                strKeyValue_PACKCJ(5) = tmpTrSection
                strKeyName_PACKCJ(6) = "PickFlag"
                strKeyValue_PACKCJ(6) = strPickFlag  'スキャン後（上書きする）
                strKeyName_PACKCJ(7) = "WKSumDate"
                strKeyValue_PACKCJ(7) = tmpWKSumDate
                strKeyName_PACKCJ(8) = "ProductDate"
                strKeyValue_PACKCJ(8) = tmpProductDate
                strKeyName_PACKCJ(9) = "Shift"
                strKeyValue_PACKCJ(9) = tmpShift
                strKeyName_PACKCJ(10) = "Line"
                strKeyValue_PACKCJ(10) = tmpLine
                strKeyName_PACKCJ(11) = "PackNo"
                strKeyValue_PACKCJ(11) = tmpPackNo
                strKeyName_PACKCJ(12) = "ItemID"
                strKeyValue_PACKCJ(12) = tmpItemID
                strKeyName_PACKCJ(13) = "ItemGr"
                strKeyValue_PACKCJ(13) = tmpItemGr
                strKeyName_PACKCJ(14) = "ItemCode"
                strKeyValue_PACKCJ(14) = tmpItemCode
                strKeyName_PACKCJ(15) = "ItemMCode"
                strKeyValue_PACKCJ(15) = tmpItemMCode
                strKeyName_PACKCJ(16) = "ItemCodeDisp"
                strKeyValue_PACKCJ(16) = tmpItemCodeDisp
                strKeyName_PACKCJ(17) = "ItemInID"
                strKeyValue_PACKCJ(17) = tmpItemInID
                strKeyName_PACKCJ(18) = "ItemInCode"
                strKeyValue_PACKCJ(18) = tmpItemInCode
                strKeyName_PACKCJ(19) = "ItemInCodeDisp"
                strKeyValue_PACKCJ(19) = tmpItemInCodeDisp
                strKeyName_PACKCJ(20) = "PackQtyP"      'cartonの数
                strKeyValue_PACKCJ(20) = tmpPackQtyP
                strKeyName_PACKCJ(21) = "PackQtyJ"      'カート内数(set数）
                ' PackQtyJ receives the BunkatuJ value rather than the source row's PackQtyJ.
                strKeyValue_PACKCJ(21) = strPQty
                strKeyName_PACKCJ(22) = "CaseQty"
                strKeyValue_PACKCJ(22) = tmpCaseQty
                strKeyName_PACKCJ(23) = "CenterCode"
                strKeyValue_PACKCJ(23) = tmpCenterCode
                strKeyName_PACKCJ(24) = "Bhk"
                strKeyValue_PACKCJ(24) = tmpBhk
                strKeyName_PACKCJ(25) = "SortLctn1"
                strKeyValue_PACKCJ(25) = tmpSortLctn1
                strKeyName_PACKCJ(26) = "SortLctn2"
                strKeyValue_PACKCJ(26) = tmpSortLctn2
                strKeyName_PACKCJ(27) = "SortLctn3"
                strKeyValue_PACKCJ(27) = tmpSortLctn3
                strKeyName_PACKCJ(28) = "DisplayLctn"
                strKeyValue_PACKCJ(28) = tmpDisplayLctn
                strKeyName_PACKCJ(29) = "PairLctn"
                strKeyValue_PACKCJ(29) = tmpPairLctn
                strKeyName_PACKCJ(30) = "StockLctn"
                ' strPLoctn is the source row's StockLctn, so StockLctn is copied unchanged.
                strKeyValue_PACKCJ(30) = strPLoctn
                strKeyName_PACKCJ(31) = "PlanSerial"
                strKeyValue_PACKCJ(31) = tmpPlanSerial
                strKeyName_PACKCJ(32) = "SerialNo"
                strKeyValue_PACKCJ(32) = strPSerial
                strKeyName_PACKCJ(33) = "TempSerial"
                strKeyValue_PACKCJ(33) = tmpTempSerial
                strKeyName_PACKCJ(34) = "ScanDate"
                strKeyValue_PACKCJ(34) = strProductDate
                strKeyName_PACKCJ(35) = "ScanTime"
                strKeyValue_PACKCJ(35) = strScanTime
                strKeyName_PACKCJ(36) = "UserNo"
                strKeyValue_PACKCJ(36) = strEmpNo
                strKeyName_PACKCJ(37) = "StartDate"
                ' The start and end stamps all come from separate fgetDefaultDate and
                ' fgetDefaultTime calls, so they can differ if the clock moves between calls.
                strKeyValue_PACKCJ(37) = fgetDefaultDate("")
                strKeyName_PACKCJ(38) = "StartTime"
                strKeyValue_PACKCJ(38) = fgetDefaultTime("")
                strKeyName_PACKCJ(39) = "EndDate"
                strKeyValue_PACKCJ(39) = fgetDefaultDate("")
                strKeyName_PACKCJ(40) = "EndTime"
                strKeyValue_PACKCJ(40) = fgetDefaultTime("")
                strKeyName_PACKCJ(41) = "PartID"
                strKeyValue_PACKCJ(41) = tmpPartID
                strKeyName_PACKCJ(42) = "HosoYou"
                strKeyValue_PACKCJ(42) = tmpHosoYou
                strKeyName_PACKCJ(43) = "HosoTan"
                strKeyValue_PACKCJ(43) = tmpHosoTan
                strKeyName_PACKCJ(44) = "HosoZai"
                strKeyValue_PACKCJ(44) = tmpHosoZai
                strKeyName_PACKCJ(45) = "Inz"
                strKeyValue_PACKCJ(45) = tmpInz
                strKeyName_PACKCJ(46) = "SetDaisu"
                strKeyValue_PACKCJ(46) = tmpSetDaisu
                strKeyName_PACKCJ(47) = "PalLctn"
                strKeyValue_PACKCJ(47) = tmpPalLctn
                strKeyName_PACKCJ(48) = "OffDate"
                strKeyValue_PACKCJ(48) = tmpOffDate
                strKeyName_PACKCJ(49) = "OffTime"
                strKeyValue_PACKCJ(49) = tmpOffTime
                strKeyName_PACKCJ(50) = "S6030"
                strKeyValue_PACKCJ(50) = tmpS6030
                strKeyName_PACKCJ(51) = "PartName"
                strKeyValue_PACKCJ(51) = tmpPartName
                strKeyName_PACKCJ(52) = "BunkatuJ"
                strKeyValue_PACKCJ(52) = tmpBunkatuJ

                strKeyName_PACKCJ(53) = "Filler"
                ' Filler is written as 107 spaces.
                strKeyValue_PACKCJ(53) = Space(107)
            End If

            '' INSERT文の生成
            strTable = ""
            ' Column names are joined with commas, with none after the last, and each value is
            ' quoted and escaped. With two columns the text would read INSERT INTO PACKCJ
            ' (HandyNo,PicsType ) VALUES ('a','b').
            strTable = "INSERT INTO PACKCJ ("
            For i = 0 To 53
                strTable = strTable & strKeyName_PACKCJ(i) & If(i <> 53, ",", "")
            Next
            strTable = strTable & " ) VALUES ("

            For i = 0 To 53

                If i <> 53 Then
                    strTable = strTable & "'" & fSqlLiteral(strKeyValue_PACKCJ(i)) & "',"
                Else
                    strTable = strTable & "'" & fSqlLiteral(strKeyValue_PACKCJ(i)) & "'"
                End If
            Next

            strTable = strTable & ")"

            affected_rows = dbClient.Execute(strTable)     'Insert実行

            ' An insert that affects no rows returns -1 and leaves pstrScnSerial unchanged.
            If affected_rows = 0 Then
                GoTo Proc_InsertErr
            End If

            '次シリアルのセット（PACKCJ走査時用）
            pstrScnSerial = strPSerial

            fMakePackCJ2 = 0

        Catch ex As Exception
            sErrLog(modConst.gAppName, "fMakePackCJ2", ex.ToString)
        End Try

Proc_InsertErr:

    End Function

    '---------------------------------------------------------------------------------------
    'Procedure		:	処理後のデータ更新
    '機能			:	PACKCPデータ更新　/LOCATIONデータ更新　/STOCKデータ更新
    '---------------------------------------------------------------------------------------
    Public Function fUpdProc3(ByVal pstrKey As String, _
                                     ByVal pstrKey2 As String, _
                                     ByVal pbDUpdFlag As Boolean, _
                                     ByVal pstrPStockSerial As String) As Integer

        ' Clears a finished pack. It takes the PACKCP rows under the key of the first tmpStrCP row
        ' that have a blank TempSerial. For D rows, the STOCK entry is removed or marked and the
        ' LOCATION is freed; other rows have their STOCK entry updated through fUpdateStock2; the
        ' PACKCP rows are then deleted. With pbDUpdFlag set, it then writes a new STOCK row
        ' through fSetStock.
        Dim rtn As Integer

        fUpdProc3 = -1

        Dim i As Integer
        Dim strKeyName_PACKCP(2) As String
        Dim strKeyValue_PACKCP(2) As String

        Dim tmpDic As Dictionary(Of String, String)
        Dim tmpValue As String = Nothing
        Dim tmpItemCode As String = Nothing
        Dim tmpItemInCode As String = Nothing
        Dim tmpItemInID As String

        tmpDic = New Dictionary(Of String, String)

        ' The key is read from the first row left in modPublicCALNOREX.tmpStrCP. The loop below
        ' then overwrites that list one row at a time.
        If modPublicCALNOREX.tmpStrCP.Count > 0 Then
            tmpDic = modPublicCALNOREX.tmpStrCP.Item(0)
            If tmpDic.TryGetValue("ItemCode", tmpValue) Then tmpItemCode = RTrim(tmpValue)
            If tmpDic.TryGetValue("ItemInCode", tmpValue) Then tmpItemInCode = RTrim(tmpValue)
        End If

        strKeyName_PACKCP(0) = "ItemCode"
        strKeyValue_PACKCP(0) = tmpItemCode
        strKeyName_PACKCP(1) = "ItemInCode"
        strKeyValue_PACKCP(1) = tmpItemInCode
        strKeyName_PACKCP(2) = "TempSerial"
        strKeyValue_PACKCP(2) = Space(6)

        Dim strKeyName As String = ""

        'キー設定（PACKCP）
        strKeyName = strKeyName_PACKCP(0) & " = '" & fSqlLiteral(strKeyValue_PACKCP(0)) & "' and "
        strKeyName = strKeyName & strKeyName_PACKCP(1) & " = '" & fSqlLiteral(strKeyValue_PACKCP(1)) & "' and "
        strKeyName = strKeyName & strKeyName_PACKCP(2) & " = '" & fSqlLiteral(strKeyValue_PACKCP(2)) & "'"

        'PACKCP検索
        tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strKeyName)
        ' The helpers called in the loop replace tmpStr, so the loop walks this separate
        ' reference.
        Dim tmpRowsCP As List(Of Dictionary(Of String, String)) = tmpStr

        tmpDic = New Dictionary(Of String, String)

        i = 0
        ' Without rows the loop is skipped. rtn, an Integer, is then still 0, so with pbDUpdFlag
        ' False the function returns 0.
        If tmpStr.Count > 0 Then
            Do
                tmpDic = tmpRowsCP.Item(i)
                ' The stock steps below read the row being processed from modPublicCALNOREX.tmpStrCP.
                modPublicCALNOREX.tmpStrCP = tmpRowsCP.GetRange(i, 1)
                tmpItemCode = Nothing
                tmpItemInCode = Nothing
                tmpItemInID = Nothing

                'PACKCPのデータ取得
                If tmpDic.TryGetValue("ItemCode", tmpValue) Then tmpItemCode = RTrim(tmpValue)
                If tmpDic.TryGetValue("ItemInCode", tmpValue) Then tmpItemInCode = RTrim(tmpValue)
                If tmpDic.TryGetValue("ItemInID", tmpValue) Then tmpItemInID = RTrim(tmpValue)

                ' The first row whose trimmed ItemCode or ItemInCode differs ends the loop, and
                ' the rows after it are not processed.
                If RTrim(tmpItemCode) <> strKeyValue_PACKCP(0) Then
                    Exit Do
                End If

                If RTrim(tmpItemInCode) <> strKeyValue_PACKCP(1) Then
                    Exit Do
                End If

                ' D rows call fDeleteStock before fResetAkiKbn, and both read the row just stored
                ' in tmpStrCP. Only -1 from either stops the run, so 0 and 1 count as success.
                ' Other rows go to fUpdateStock2, with pstrPStockSerial as the STOCK serial.
                If RTrim(tmpItemInID) = "D" Then
                    'PACK消去
                    If fDeleteStock(pstrKey) = -1 Then
                        GoTo Proc_InsertErr
                    End If

                    '２頭在庫ステータス戻し処理
                    If fResetAkiKbn(pstrKey) = -1 Then
                        GoTo Proc_InsertErr
                    End If

                Else
                    'PACK残す
                    If fUpdateStock2(pstrKey, pstrPStockSerial) = -1 Then
                        GoTo Proc_InsertErr
                    End If

                End If

                ' fDeletePackCP is called once per row with the search clause (ItemCode,
                ' ItemInCode, blank TempSerial), not with a clause for the single row. Its result
                ' is kept in rtn.
                rtn = modPublicCALNOREX.fDeletePackCP(pstrKey, strKeyName)

                i = i + 1

            Loop Until i = tmpRowsCP.Count
        End If

        ' When pbDUpdFlag is True, rtn is replaced by the result of fSetStock, which inserts a
        ' STOCK row built from modPublicCALNOREX.tmpStrSTOCK.
        If pbDUpdFlag = True Then
            'D製品の場合、STOCK更新
            rtn = fSetStock(pstrKey2)
        End If

        ' The final test looks only at the last rtn: fSetStock's result when the flag is set,
        ' otherwise the result of the last fDeletePackCP call.
        If rtn = 0 Then
            fUpdProc3 = 0
        End If

        Exit Function

Proc_InsertErr:

    End Function

    '---------------------------------------------------------------------------------------
    'Procedure		:	LOCATION AkiKBリセット
    '機能			:	Location テーブルより既存データを検索しAkiKBをリセット
    '---------------------------------------------------------------------------------------
    Private Function fResetAkiKbn(ByVal pstrKey) As Integer

        ' Sets AkiKB to '0' on the LOCATION row for the CenterCode, Bhk and StockLctn of the first
        ' tmpStrCP row, with a blank Product. Returns 1 after an update, 0 when rows exist but
        ' none match, and -1 when the query returns nothing, the update affects no row or an
        ' exception occurs. fUpdProc3 treats -1 as failure.
        Dim strTable As String
        Dim strKeyName As String
        Dim ntmpStockFlag As Integer
        Dim strKeyName_LOCATION(3) As String
        Dim strKeyValue_LOCATION(3) As String
        Dim tmpDic As Dictionary(Of String, String)

        ntmpStockFlag = -1

        strTable = "KEYLOC1"

        fResetAkiKbn = -1

        strKeyName_LOCATION(0) = "CenterCode"
        strKeyName_LOCATION(1) = "Bhk"
        strKeyName_LOCATION(2) = "Location"
        strKeyName_LOCATION(3) = "Product"
        tmpDic = New Dictionary(Of String, String)

        ' With an empty tmpStrCP the key values stay Nothing, and fSqlLiteral turns them into
        ' empty strings, so the query looks for empty CenterCode, Bhk and Location values.
        If modPublicCALNOREX.tmpStrCP.Count > 0 Then

            tmpDic = modPublicCALNOREX.tmpStrCP.Item(0)
            Dim tmpValue As String = Nothing
            Dim tmpCenterCode As String = Nothing
            Dim tmpBhk As String = Nothing
            Dim tmpStockLctn As String = Nothing

            If tmpDic.TryGetValue("CenterCode", tmpValue) Then tmpCenterCode = RTrim(tmpValue)
            If tmpDic.TryGetValue("Bhk", tmpValue) Then tmpBhk = RTrim(tmpValue)
            If tmpDic.TryGetValue("StockLctn", tmpValue) Then tmpStockLctn = RTrim(tmpValue)

            strKeyValue_LOCATION(0) = RTrim(tmpCenterCode)
            strKeyValue_LOCATION(1) = RTrim(tmpBhk)
            strKeyValue_LOCATION(2) = RTrim(tmpStockLctn)
            ' Product is matched against six spaces, that is, a blank Product.
            strKeyValue_LOCATION(3) = Space(6)
        End If

        Try
            Dim i_KEY As Integer
            Dim tmpValue_KEY As String

            strKeyName = ""
            strKeyName = strKeyName_LOCATION(0) & " = '" & fSqlLiteral(strKeyValue_LOCATION(0)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_LOCATION(1) & " = '" & fSqlLiteral(strKeyValue_LOCATION(1)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_LOCATION(2) & " = '" & fSqlLiteral(strKeyValue_LOCATION(2)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_LOCATION(3) & " = '" & fSqlLiteral(strKeyValue_LOCATION(3)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strKeyName)

            tmpDic = New Dictionary(Of String, String)

            Dim tmpCenterCode_KEY As String = ""
            Dim tmpBhk_KEY As String = ""
            Dim tmpStockLctn_KEY As String = ""
            Dim tmpProduct_KEY As String = ""

            i_KEY = 0

            If tmpStr.Count > 0 Then
                Do

                    tmpDic = tmpStr.Item(i_KEY)
                    tmpValue_KEY = Nothing

                    If tmpDic.TryGetValue(strKeyName_LOCATION(0), tmpValue_KEY) Then tmpCenterCode_KEY = RTrim(tmpValue_KEY)
                    If tmpDic.TryGetValue(strKeyName_LOCATION(1), tmpValue_KEY) Then tmpBhk_KEY = RTrim(tmpValue_KEY)
                    If tmpDic.TryGetValue(strKeyName_LOCATION(2), tmpValue_KEY) Then tmpStockLctn_KEY = RTrim(tmpValue_KEY)
                    If tmpDic.TryGetValue(strKeyName_LOCATION(3), tmpValue_KEY) Then tmpProduct_KEY = RTrim(tmpValue_KEY)

                    ' Rows are checked in order, and the first one whose trimmed keys match is
                    ' updated.
                    If RTrim(tmpCenterCode_KEY) = strKeyValue_LOCATION(0) AndAlso RTrim(tmpBhk_KEY) = strKeyValue_LOCATION(1) AndAlso RTrim(tmpStockLctn_KEY) = strKeyValue_LOCATION(2) Then

                        ' The UPDATE reuses the WHERE clause built before the query, so assigning
                        ' Product here does not change which rows it targets.
                        strKeyValue_LOCATION(3) = RTrim(tmpProduct_KEY)

                        'UPDATE
                        strTable = "UPDATE LOCATION SET AkiKB='0' WHERE " & strKeyName

                        affected_rows = dbClient.Execute(strTable)

                        If affected_rows = 0 Then
                            GoTo Proc_InsertErr
                        Else
                            fResetAkiKbn = 1
                        End If
                        ' The loop stops after the first update.
                        Exit Do

                    End If
                    i_KEY = i_KEY + 1
                Loop Until tmpStr.Count = i_KEY
            Else
                '登録データなし＝何もしない
                GoTo Proc_InsertErr
            End If
            ' A value still at -1 here means rows came back but none matched; this case is
            ' reported as success with 0.
            If fResetAkiKbn = -1 Then
                ' 該当データなしの場合も処理成功 <- 正常に処理終了
                fResetAkiKbn = 0
            End If

        Catch ex As Exception
            ' The Catch path sets -1 explicitly, because an exception after a successful update
            ' would otherwise leave 1.
            fResetAkiKbn = -1
            sErrLog(modConst.gAppName, "fResetAkiKbn", ex.ToString)
        End Try

Proc_InsertErr:

    End Function

    'FUNCTION		:	シリアルコードのセット（パート用）
    'Arguments:     pstrSerial  シリアルコード
    'Return     :   True:終了　False：エラー
    ''' <summary>
    ''' 納品数量ラベル用シリアルNo取得
    ''' </summary>
    ''' <param name="pstrSerial">シリアルNo</param>
    ''' <returns>true or false</returns>
    ''' <remarks></remarks>
    Public Function fMakeDelvSerial(ByRef pstrSerial As String) As Boolean
        ' Fills the PSERIAL key from the current handheld and CALNOREX settings and the displayed
        ' inner item code, then takes one new serial. On failure it returns False and leaves
        ' pstrSerial as it was.
        fMakeDelvSerial = False
        '**********
        'キー情報セット
        '**********
        mstructKey.PicsType = gstrctKDHT.strPackType    'PICS区分
        mstructKey.Cstmid = gstrctKDHT.strCstmid        '発注者ID
        mstructKey.CstmCode = gstrctKDHT.strCstmCode    '発注サポート名
        mstructKey.CenterCode = gstrctCALNOREX.strCenterCode    'センターコード
        mstructKey.Bhk = gstrctCALNOREX.strBhk                  '分野
        ' ItemID is fixed to 'W' and is part of the PSERIAL key, so these serials are counted
        ' apart from PSERIAL rows with other ItemID values.
        mstructKey.ItemID = "W"                             '品目別区分
        mstructKey.ItemCode = gstrctPPDispPart.strItemInCode    '品目コード
        If fGetSerialNoMain(1, pstrSerial) = False Then
            Exit Function
        End If
        fMakeDelvSerial = True
        Exit Function

    End Function

    ''' <summary>
    ''' 連番の採番
    ''' </summary>
    ''' <param name="pintLabelCount">連番を採番する数</param>
    ''' <param name="pstrSerialNo">連番</param>
    ''' <returns>true or false</returns>
    ''' <remarks></remarks>
    Public Function fGetSerialNoMain(ByVal pintLabelCount As Integer, ByRef pstrSerialNo As String) As Boolean
        ' Reserves pintLabelCount serials in PSERIAL through wfGetSerial. It returns in
        ' pstrSerialNo the value reached by counting up from the first reserved serial. When the
        ' PSERIAL search, delete or insert fails, it returns False with pstrSerialNo unchanged.
        Dim strBaseSerialNo As String
        Dim strSerialNoFrom As String
        Dim strSerialNoTo As String
        Dim intI As Integer
        fGetSerialNoMain = False
        ' This must be set before wfGetSerial runs, because wfSerialTo reads it to compute the end
        ' of the range.
        mintLabelCount = pintLabelCount
        '**********
        '現在のシリアルを検索
        '**********
        If wfGetSerial(strSerialNoFrom, strSerialNoTo) = False Then
            Exit Function
        End If
        ' Counting starts at the first serial of the range, strSerialNoFrom.
        strBaseSerialNo = strSerialNoFrom
        '対象件数分の連番をセットする
        For intI = 0 To mintLabelCount - 1
            ' Each pass adds one and pads to six digits, so from '000011' with a count of 1 the
            ' result is '000012'. Reaching '999999' wraps to '000001', and a count of 0 returns
            ' the range start unchanged.
            strBaseSerialNo = CStr(CInt(strBaseSerialNo) + 1).PadLeft(6, "0")
            'オーバーフローチェック(999999になった場合は１に戻す)
            If strBaseSerialNo = "999999" Then
                strBaseSerialNo = "000001"
            End If
        Next

        '連番をセット
        pstrSerialNo = strBaseSerialNo

        fGetSerialNoMain = True
        Exit Function
    End Function

    Private Function wfGetSerial(ByRef pstrSerialFrom As String, ByRef pstrSerialTo As String) As Boolean
        ' Reads the stored PSERIAL serial and works out the range start and end for mintLabelCount
        ' labels. It then replaces the stored row with the range end: delete first when a row
        ' existed, then insert. A failure at any step returns False; if the insert fails after the
        ' delete, the counter row is gone and the next search starts again at 000001.
        Dim strSerialNo As String

        wfGetSerial = False
        '----------------------------------------------------------------
        '現在のシリアルを検索
        '----------------------------------------------------------------
        If wfSearchPserial(strSerialNo) = False Then
            Exit Function
        End If
        ' The range start is one past the stored serial, or 000001 when none is stored. The end is
        ' the start plus the count minus one.
        pstrSerialFrom = wfSerialFrom(strSerialNo)
        pstrSerialTo = wfSerialTo(pstrSerialFrom)
        '----------------------------------------------------------------
        '取得する範囲の最大シリアルを検索テーブルに格納するため削除
        '----------------------------------------------------------------
        If strSerialNo <> "" Then
            ' The delete runs only when the search found a row; an empty search result means there
            ' is nothing to remove.
            If wfDelPserial() = False Then
                Exit Function
            End If
        End If
        '----------------------------------------------------------------
        '取得した範囲の最大シリアルを検索テーブルに格納する
        '----------------------------------------------------------------
        If wfInsPserial(pstrSerialTo) = False Then
            Exit Function
        End If
        wfGetSerial = True
        Exit Function
    End Function

    Private Function wfSerialFrom(ByVal pstrGetData As String) As String
        ' Empty input, meaning no stored serial, starts the range at 000001.
        If pstrGetData <> "" Then
            ' This is a string comparison. It orders like numbers because wfSearchPserial pads the
            ' stored value to six digits. Both 999998 and 999999 wrap to 000001.
            If pstrGetData >= "999998" Then
                wfSerialFrom = "000001"
            Else
                ' Otherwise one is added and the result is padded, so '000041' gives '000042'.
                wfSerialFrom = CStr(CLng(pstrGetData) + 1).PadLeft(6, "0")
            End If
        Else
            wfSerialFrom = "000001"
        End If
        Exit Function
    End Function

    Private Function wfSerialTo(ByVal pstrSerialFrom As String) As String
        ' intVal is start + count - 1; for start 000011 and count 3, the end is 000013.
        Dim intVal As Integer

        '最大を保持 連番数 - 1を加算
        intVal = CInt(pstrSerialFrom) + (mintLabelCount - 1)
        ' An end past 999998 wraps by subtracting 999998: start 999990 with count 20 gives
        ' 1000009, which is written as '000011'.
        If intVal > 999998 Then
            intVal = intVal - 999998
        End If
        wfSerialTo = CStr(intVal).PadLeft(6, "0")
        Exit Function
    End Function

    Private Sub wsSetPserialKey(ByRef pstrKey As String(), ByRef pstrKeyValue As String())

        ' Fills the first seven entries of both arrays from mstructKey. Callers pass arrays of
        ' seven or nine entries and add any further columns themselves.
        pstrKey(0) = "PicsType"                 'カラム名
        pstrKey(1) = "Cstmid"                   'カラム名
        pstrKey(2) = "CstmCode"                 'カラム名
        pstrKey(3) = "CenterCode"               'カラム名
        pstrKey(4) = "Bhk"                      'カラム名
        pstrKey(5) = "ItemID"                   'カラム名
        pstrKey(6) = "ItemCode"                 'カラム名

        pstrKeyValue(0) = mstructKey.PicsType       'キーの値
        pstrKeyValue(1) = mstructKey.Cstmid         'キーの値
        pstrKeyValue(2) = mstructKey.CstmCode       'キーの値
        pstrKeyValue(3) = mstructKey.CenterCode     'キーの値
        pstrKeyValue(4) = mstructKey.Bhk            'キーの値
        pstrKeyValue(5) = mstructKey.ItemID         'キーの値
        pstrKeyValue(6) = mstructKey.ItemCode       'キーの値

    End Sub

    Private Function wfSearchPserial(ByRef pstrSerialNo As String) As Boolean
        ' Looks up the PSERIAL row for mstructKey and returns its SerialNo padded to six digits,
        ' or an empty string when there is no row. It returns True in both cases.
        Dim strKey(6) As String
        Dim strKeyValue(6) As String
        Dim strKeyName As String
        Dim tmpSerialNo As String
        wfSearchPserial = False

        'キーのコピー設定
        wsSetPserialKey(strKey, strKeyValue)

        'WHEREに使用するキーデータを設定
        strKeyName = ""
        strKeyName = strKey(0) & " = '" & fSqlLiteral(strKeyValue(0)) & "'"
        strKeyName = strKeyName & " and " & strKey(1) & " = '" & fSqlLiteral(strKeyValue(1)) & "'"
        strKeyName = strKeyName & " and " & strKey(2) & " = '" & fSqlLiteral(strKeyValue(2)) & "'"
        strKeyName = strKeyName & " and " & strKey(3) & " = '" & fSqlLiteral(strKeyValue(3)) & "'"
        strKeyName = strKeyName & " and " & strKey(4) & " = '" & fSqlLiteral(strKeyValue(4)) & "'"
        strKeyName = strKeyName & " and " & strKey(5) & " = '" & fSqlLiteral(strKeyValue(5)) & "'"
        strKeyName = strKeyName & " and " & strKey(6) & " = '" & fSqlLiteral(strKeyValue(6)) & "'"

        'PSERIAL検索
        tmpStr = dbClient.Query("SELECT * FROM PSERIAL WHERE " & strKeyName)

        Dim tmpStrPseirial As New Dictionary(Of String, String)
        tmpSerialNo = ""
        If tmpStr.Count > 0 Then
            tmpStrPseirial = tmpStr.Item(0)
            Dim tmpSerial As String = Nothing
            If tmpStrPseirial.TryGetValue("SerialNo", tmpSerial) Then tmpSerialNo = RTrim(tmpSerial)
            ' A stored '42' is returned as '000042'. A row without a SerialNo column yields
            ' '000000', not an empty string, so wfGetSerial still deletes and reinserts the row.
            pstrSerialNo = RTrim(tmpSerialNo).PadLeft(6, "0")

        Else
            pstrSerialNo = ""
        End If

        wfSearchPserial = True
        Exit Function
    End Function

    Private Function wfInsPserial(ByVal pstrSerialTo As String) As Boolean
        ' Inserts the PSERIAL counter row: the seven key columns from mstructKey, SerialNo set to
        ' the range end, and Filler set to eight spaces. Returns False when no row is inserted.
        Dim strKey(8) As String
        Dim strKeyValue(8) As String
        Dim strTable As String
        Dim intI As Integer

        wfInsPserial = False
        'キーのコピー設定
        wsSetPserialKey(strKey, strKeyValue)
        'シリアル以外の設定
        strKey(7) = "SerialNo"                  'カラム名
        strKey(8) = "Filler"                    'カラム名

        strKeyValue(7) = pstrSerialTo           'カラムの値
        strKeyValue(8) = Space(8)               'カラムの値

        'INSERT文にセット
        strTable = "INSERT INTO PSERIAL ("
        For intI = 0 To 8
            strTable = strTable & strKey(intI) & ","
        Next
        strTable = strTable & " ) VALUES ("
        For intI = 0 To 8

            If intI <> 8 Then
                strTable = strTable & "'" & fSqlLiteral(strKeyValue(intI)) & "',"
            Else
                strTable = strTable & "'" & fSqlLiteral(strKeyValue(intI)) & "'"
            End If
        Next
        strTable = strTable & ")"

        'INSERT実行
        affected_rows = dbClient.Execute(strTable)

        If affected_rows = 0 Then
            Exit Function
        End If
        wfInsPserial = True

        Exit Function
    End Function

    Private Function wfDelPserial() As Boolean
        ' Deletes the PSERIAL row for mstructKey. It returns False when no row is deleted, which
        ' makes wfGetSerial stop before the insert.
        Dim strKey(6) As String
        Dim strKeyValue(6) As String
        Dim strKeyName As String
        Dim strTable As String

        wfDelPserial = False
        'キーのコピー設定
        wsSetPserialKey(strKey, strKeyValue)

        strKeyName = ""
        strKeyName = strKey(0) & " = '" & fSqlLiteral(strKeyValue(0)) & "'"
        strKeyName = strKeyName & " and " & strKey(1) & " = '" & fSqlLiteral(strKeyValue(1)) & "'"
        strKeyName = strKeyName & " and " & strKey(2) & " = '" & fSqlLiteral(strKeyValue(2)) & "'"
        strKeyName = strKeyName & " and " & strKey(3) & " = '" & fSqlLiteral(strKeyValue(3)) & "'"
        strKeyName = strKeyName & " and " & strKey(4) & " = '" & fSqlLiteral(strKeyValue(4)) & "'"
        strKeyName = strKeyName & " and " & strKey(5) & " = '" & fSqlLiteral(strKeyValue(5)) & "'"
        strKeyName = strKeyName & " and " & strKey(6) & " = '" & fSqlLiteral(strKeyValue(6)) & "'"

        'PSERIALの削除
        strTable = "DELETE FROM PSERIAL WHERE " & strKeyName

        'DELETE実行
        affected_rows = dbClient.Execute(strTable)

        If affected_rows = 0 Then
            Exit Function
        End If
        wfDelPserial = True
        Exit Function
    End Function

    ''' <summary>
    ''' Writes a new STOCK row for the delivery label. It copies the first row of
    ''' modPublicCALNOREX.tmpStrSTOCK, replaces Location, SerialNo and Qty with the label's D values,
    ''' and sets ZaikoStatus to 3. An empty tmpStrSTOCK returns 0 without writing.
    ''' </summary>
    Private Function fSetStock(ByVal pstrKey As String) As Integer

        fSetStock = -1

        ' Column names and values for the 20 STOCK columns. The two arrays are paired by index
        ' when the INSERT is built.
        Dim strKeyName_STOCK(19) As String
        Dim strKeyValue_STOCK(19) As String

        Try
            Dim i As Integer
            Dim strTable As String = ""
            Dim tmpDic As New Dictionary(Of String, String)
            Dim tmpValue As String

            '辞書型変数定義
            Dim tmpPicsType As String = ""
            Dim tmpCstmid As String = ""
            Dim tmpCstmCode As String = ""
            Dim tmpCenterCode As String = ""
            Dim tmpBhk As String = ""
            Dim tmpLocation As String = ""
            Dim tmpSerialNo As String = ""
            Dim tmpSerialID As String = ""
            Dim tmpFiller1 As String = ""
            Dim tmpItemID As String = ""
            Dim tmpItemCode As String = ""
            Dim tmpDispItemCode As String = ""
            Dim tmpQty As String = ""
            Dim tmpItemWeigtht As String = ""
            Dim tmpZaikoStatus As String = ""
            Dim tmpStockDate As String = ""
            Dim tmpStockTime As String = ""
            Dim tmpStockEmp As String = ""
            Dim tmpCartonType As String = ""
            Dim tmpFiller2 As String = ""

            'キー設定
            strKeyName_STOCK(0) = "PicsType"
            strKeyName_STOCK(1) = "Cstmid"
            strKeyName_STOCK(2) = "CstmCode"
            strKeyName_STOCK(3) = "CenterCode"
            strKeyName_STOCK(4) = "Bhk"
            strKeyName_STOCK(5) = "Location"
            strKeyName_STOCK(6) = "SerialNo"
            strKeyName_STOCK(7) = "SerialID"
            strKeyName_STOCK(8) = "Filler1"
            strKeyName_STOCK(9) = "Itemid"
            strKeyName_STOCK(10) = "ItemCode"
            strKeyName_STOCK(11) = "DispItemCode"
            strKeyName_STOCK(12) = "Qty"
            strKeyName_STOCK(13) = "ItemWeight"
            strKeyName_STOCK(14) = "ZaikoStatus"
            strKeyName_STOCK(15) = "StockDate"
            strKeyName_STOCK(16) = "StockTime"
            strKeyName_STOCK(17) = "StockEmp"
            strKeyName_STOCK(18) = "CartonType"
            strKeyName_STOCK(19) = "Filler2"

            If modPublicCALNOREX.tmpStrSTOCK.Count > 0 Then

                ' Only the first row of tmpStrSTOCK is used as the template.
                tmpDic = modPublicCALNOREX.tmpStrSTOCK.Item(0)
                tmpValue = Nothing

                If tmpDic.TryGetValue(strKeyName_STOCK(0), tmpValue) Then tmpPicsType = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(1), tmpValue) Then tmpCstmid = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(2), tmpValue) Then tmpCstmCode = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(3), tmpValue) Then tmpCenterCode = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(4), tmpValue) Then tmpBhk = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(5), tmpValue) Then tmpLocation = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(6), tmpValue) Then tmpSerialNo = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(7), tmpValue) Then tmpSerialID = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(8), tmpValue) Then tmpFiller1 = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(9), tmpValue) Then tmpItemID = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(10), tmpValue) Then tmpItemCode = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(11), tmpValue) Then tmpDispItemCode = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(12), tmpValue) Then tmpQty = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(13), tmpValue) Then tmpItemWeigtht = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(14), tmpValue) Then tmpZaikoStatus = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(15), tmpValue) Then tmpStockDate = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(16), tmpValue) Then tmpStockTime = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(17), tmpValue) Then tmpStockEmp = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(18), tmpValue) Then tmpCartonType = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_STOCK(19), tmpValue) Then tmpFiller2 = RTrim(tmpValue)

                ' The names are set again in the same order; that order is what pairs each value
                ' with its column in the INSERT.
                strKeyName_STOCK(0) = "PicsType"              'カラム名
                strKeyValue_STOCK(0) = tmpPicsType            'カラムの値
                strKeyName_STOCK(1) = "Cstmid"                'カラム名
                strKeyValue_STOCK(1) = tmpCstmid              'カラムの値
                strKeyName_STOCK(2) = "CstmCode"              'カラム名
                strKeyValue_STOCK(2) = tmpCstmCode            'カラムの値
                strKeyName_STOCK(3) = "CenterCode"            'カラム名
                strKeyValue_STOCK(3) = tmpCenterCode          'カラムの値
                strKeyName_STOCK(4) = "Bhk"                   'カラム名
                strKeyValue_STOCK(4) = tmpBhk                 'カラムの値
                strKeyName_STOCK(5) = "Location"              'カラム名
                ' Location, SerialNo and Qty are read from the D fields of gstrctDelvLabelData as
                ' they stand at the time of the call.
                strKeyValue_STOCK(5) = gstrctDelvLabelData.strDLoctn            'カラムの値
                strKeyName_STOCK(6) = "SerialNo"              'カラム名
                strKeyValue_STOCK(6) = gstrctDelvLabelData.strDSerial           'カラムの値
                strKeyName_STOCK(7) = "SerialID"              'カラム名
                strKeyValue_STOCK(7) = tmpSerialID            'カラムの値
                strKeyName_STOCK(8) = "Filler1"
                strKeyValue_STOCK(8) = tmpFiller1
                strKeyName_STOCK(9) = "Itemid"
                strKeyValue_STOCK(9) = tmpItemID
                strKeyName_STOCK(10) = "ItemCode"
                strKeyValue_STOCK(10) = tmpItemCode
                strKeyName_STOCK(11) = "DispItemCode"
                strKeyValue_STOCK(11) = tmpDispItemCode
                strKeyName_STOCK(12) = "Qty"
                strKeyValue_STOCK(12) = gstrctDelvLabelData.strDQty
                strKeyName_STOCK(13) = "ItemWeight"
                strKeyValue_STOCK(13) = tmpItemWeigtht
                strKeyName_STOCK(14) = "ZaikoStatus"
                strKeyValue_STOCK(14) = "3"
                strKeyName_STOCK(15) = "StockDate"
                strKeyValue_STOCK(15) = tmpStockDate
                strKeyName_STOCK(16) = "StockTime"
                strKeyValue_STOCK(16) = tmpStockTime
                strKeyName_STOCK(17) = "StockEmp"
                strKeyValue_STOCK(17) = tmpStockEmp
                strKeyName_STOCK(18) = "CartonType"
                strKeyValue_STOCK(18) = tmpCartonType
                strKeyName_STOCK(19) = "Filler2"
                strKeyValue_STOCK(19) = tmpFiller2

                ' Built like the PACKCJ insert: names joined with commas, and each value quoted
                ' through fSqlLiteral.
                strTable = "INSERT INTO STOCK ("
                For i = 0 To 19
                    strTable = strTable & strKeyName_STOCK(i) & If(i <> 19, ",", "")
                Next
                strTable = strTable & " ) VALUES ("

                For i = 0 To 19

                    If i <> 19 Then
                        strTable = strTable & "'" & fSqlLiteral(strKeyValue_STOCK(i)) & "',"
                    Else
                        strTable = strTable & "'" & fSqlLiteral(strKeyValue_STOCK(i)) & "'"
                    End If
                Next

                strTable = strTable & ")"

                affected_rows = dbClient.Execute(strTable)     'Insert実行

                ' If no row is inserted, the function returns -1.
                If affected_rows = 0 Then
                    GoTo Proc_InsertErr
                End If
            End If

            fSetStock = 0

        Catch ex As Exception
            sErrLog(modConst.gAppName, "fSetStock", ex.ToString)
        End Try
Proc_InsertErr:
    End Function

    Private Function fDeleteStock(ByVal pstrKey As String) As Integer

        ' Removes or marks the STOCK row for the D item in the first tmpStrCP row. The row is
        ' keyed by PicsType, Cstmid, CstmCode, CenterCode and Bhk, with StockLctn as Location,
        ' ItemInID and ItemInCode as Itemid and ItemCode, BunkatuJ as Qty, and SerialNo. Returns 1
        ' after a change, 0 when no STOCK row matches, and -1 for an empty list, a non-D row, a
        ' failed statement or an exception.
        Dim strTable As String
        Dim strKeyName As String
        Dim ntmpStockFlag As Integer
        Dim nStockLctnFlag As Integer
        Dim strKeyName_STOCK(9) As String
        Dim strKeyValue_STOCK(9) As String

        ntmpStockFlag = -1
        nStockLctnFlag = -1

        strTable = "STOCK01"

        fDeleteStock = -1

        Try
            Dim tmpDic As Dictionary(Of String, String)
            Dim tmpValue As String
            Dim tmpPicsType As String
            Dim tmpCstmid As String
            Dim tmpCstmCode As String
            Dim tmpCenterCode As String
            Dim tmpBhk As String
            Dim tmpStockLocation As String
            Dim tmpItemInID As String
            Dim tmpItemInCode As String
            Dim tmpBunkatuJ As String
            Dim tmpSerialNo As String
            Dim strZaikoStatus As String

            tmpDic = New Dictionary(Of String, String)

            If modPublicCALNOREX.tmpStrCP.Count > 0 Then
                tmpDic = modPublicCALNOREX.tmpStrCP.Item(0)

                tmpValue = Nothing
                tmpPicsType = Nothing
                tmpCstmid = Nothing
                tmpCstmCode = Nothing
                tmpCenterCode = Nothing
                tmpBhk = Nothing
                tmpStockLocation = Nothing
                tmpItemInID = Nothing
                tmpItemInCode = Nothing
                tmpBunkatuJ = Nothing
                tmpSerialNo = Nothing

                If tmpDic.TryGetValue("PicsType", tmpValue) Then tmpPicsType = RTrim(tmpValue)
                If tmpDic.TryGetValue("Cstmid", tmpValue) Then tmpCstmid = RTrim(tmpValue)
                If tmpDic.TryGetValue("CstmCode", tmpValue) Then tmpCstmCode = RTrim(tmpValue)
                If tmpDic.TryGetValue("CenterCode", tmpValue) Then tmpCenterCode = RTrim(tmpValue)
                If tmpDic.TryGetValue("Bhk", tmpValue) Then tmpBhk = RTrim(tmpValue)

                If tmpDic.TryGetValue("StockLctn", tmpValue) Then tmpStockLocation = RTrim(tmpValue)
                If tmpDic.TryGetValue("ItemInID", tmpValue) Then tmpItemInID = RTrim(tmpValue)
                If tmpDic.TryGetValue("ItemInCode", tmpValue) Then tmpItemInCode = RTrim(tmpValue)
                If tmpDic.TryGetValue("BunkatuJ", tmpValue) Then tmpBunkatuJ = RTrim(tmpValue)
                If tmpDic.TryGetValue("SerialNo", tmpValue) Then tmpSerialNo = RTrim(tmpValue)

                ' Only D rows are handled; for any other ItemInID the function returns -1 without
                ' querying.
                If RTrim(tmpItemInID) = "D" Then

                    'キー設定
                    strKeyName_STOCK(0) = "PicsType"
                    strKeyValue_STOCK(0) = RTrim(tmpPicsType)
                    strKeyName_STOCK(1) = "Cstmid"
                    strKeyValue_STOCK(1) = RTrim(tmpCstmid)
                    strKeyName_STOCK(2) = "CstmCode"
                    strKeyValue_STOCK(2) = RTrim(tmpCstmCode)
                    strKeyName_STOCK(3) = "CenterCode"
                    strKeyValue_STOCK(3) = RTrim(tmpCenterCode)
                    strKeyName_STOCK(4) = "Bhk"
                    strKeyValue_STOCK(4) = RTrim(tmpBhk)
                    strKeyName_STOCK(5) = "Location"
                    strKeyValue_STOCK(5) = RTrim(tmpStockLocation)
                    strKeyName_STOCK(6) = "Itemid"
                    strKeyValue_STOCK(6) = RTrim(tmpItemInID)
                    strKeyName_STOCK(7) = "ItemCode"
                    strKeyValue_STOCK(7) = RTrim(tmpItemInCode)
                    strKeyName_STOCK(8) = "Qty"
                    strKeyValue_STOCK(8) = RTrim(tmpBunkatuJ)
                    strKeyName_STOCK(9) = "SerialNo"
                    strKeyValue_STOCK(9) = RTrim(tmpSerialNo)

                    strKeyName = ""
                    'キー設定（STOCK）
                    strKeyName = strKeyName_STOCK(0) & " = '" & fSqlLiteral(strKeyValue_STOCK(0)) & "' and "
                    strKeyName = strKeyName & strKeyName_STOCK(1) & " = '" & fSqlLiteral(strKeyValue_STOCK(1)) & "' and "
                    strKeyName = strKeyName & strKeyName_STOCK(2) & " = '" & fSqlLiteral(strKeyValue_STOCK(2)) & "' and "
                    strKeyName = strKeyName & strKeyName_STOCK(3) & " = '" & fSqlLiteral(strKeyValue_STOCK(3)) & "' and "
                    strKeyName = strKeyName & strKeyName_STOCK(4) & " = '" & fSqlLiteral(strKeyValue_STOCK(4)) & "' and "
                    strKeyName = strKeyName & strKeyName_STOCK(5) & " = '" & fSqlLiteral(strKeyValue_STOCK(5)) & "' and "
                    strKeyName = strKeyName & strKeyName_STOCK(6) & " = '" & fSqlLiteral(strKeyValue_STOCK(6)) & "' and "
                    strKeyName = strKeyName & strKeyName_STOCK(7) & " = '" & fSqlLiteral(strKeyValue_STOCK(7)) & "' and "
                    strKeyName = strKeyName & strKeyName_STOCK(8) & " = '" & fSqlLiteral(strKeyValue_STOCK(8)) & "' and "
                    strKeyName = strKeyName & strKeyName_STOCK(9) & " = '" & fSqlLiteral(strKeyValue_STOCK(9)) & "'"

                    tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strKeyName)

                    tmpDic = New Dictionary(Of String, String)

                    ' Only the first returned row's ZaikoStatus decides what happens, but the
                    ' DELETE or UPDATE applies to every STOCK row the clause matches.
                    If tmpStr.Count > 0 Then
                        tmpDic = tmpStr.Item(0)

                        tmpValue = Nothing
                        strZaikoStatus = Nothing
                        If tmpDic.TryGetValue("ZaikoStatus", tmpValue) Then strZaikoStatus = RTrim(tmpValue)

                        ' Status '7' deletes the row; any other status sets ZaikoStatus to 'E'
                        ' instead.
                        If strZaikoStatus = "7" Then
                            strTable = "DELETE FROM STOCK WHERE " & strKeyName
                            affected_rows = dbClient.Execute(strTable)

                            If affected_rows = 0 Then
                                GoTo Proc_InsertErr
                            End If
                        Else
                            'STOCKに取り置き中データがあれば
                            'ステータスを「E」に変更
                            strTable = "UPDATE STOCK SET ZaikoStatus='E' WHERE " & strKeyName

                            affected_rows = dbClient.Execute(strTable)

                            If affected_rows = 0 Then
                                GoTo Proc_InsertErr
                            End If
                        End If
                        fDeleteStock = 1
                    Else

                        'ロケーション付きの場合で、STOCK空振りであった理由は
                        '取置き中を処理前に検知して出荷データを作らなかった場合
                        fDeleteStock = 0

                    End If
                End If
            End If

        Catch ex As Exception
            sErrLog(modConst.gAppName, "fDeleteStock", ex.ToString)
        End Try

Proc_InsertErr:

    End Function

    Private Function fUpdateStock2(ByVal pstrKey As String, ByVal pstrSerial As String) As Integer

        ' For a P row in tmpStrCP, finds its STOCK row by the pack keys, with StockLctn as
        ' Location, BunkatuJ as Qty and pstrSerial as SerialNo. When the status read is '5' or
        ' '3', it sets ZaikoStatus to '7' through modPublic025.fUpdStock. Returns 0 also for an
        ' empty tmpStrCP or a non-P row, and -1 when the STOCK row is missing, the status check
        ' fails or an exception occurs.
        Dim strTables As String
        Dim strKeyName As String
        Dim strZaikoStatus As String
        Dim ntmpStockFlag As Integer
        Dim strKeyName_STOCK(9) As String
        Dim strKeyValue_STOCK(9) As String

        ntmpStockFlag = -1
        strTables = "STOCK01"
        fUpdateStock2 = -1

        Try
            Dim tmpDic As Dictionary(Of String, String)
            Dim tmpValue As String
            Dim tmpPicsType As String
            Dim tmpCstmid As String
            Dim tmpCstmCode As String
            Dim tmpCenterCode As String
            Dim tmpBhk As String
            Dim tmpStockLctn As String
            Dim tmpItemInID As String
            Dim tmpItemInCode As String
            Dim tmpBunkatuJ As String

            tmpDic = New Dictionary(Of String, String)

            If modPublicCALNOREX.tmpStrCP.Count > 0 Then
                tmpDic = modPublicCALNOREX.tmpStrCP.Item(0)

                tmpValue = Nothing
                tmpPicsType = ""
                tmpCstmid = ""
                tmpCstmCode = ""
                tmpCenterCode = ""
                tmpBhk = ""
                tmpStockLctn = ""
                tmpItemInID = ""
                tmpItemInCode = ""
                tmpBunkatuJ = ""

                ' Values are read untrimmed and trimmed when the key is built, while pstrSerial
                ' goes into the key as given.
                If tmpDic.TryGetValue("PicsType", tmpValue) Then tmpPicsType = tmpValue
                If tmpDic.TryGetValue("Cstmid", tmpValue) Then tmpCstmid = tmpValue
                If tmpDic.TryGetValue("CstmCode", tmpValue) Then tmpCstmCode = tmpValue
                If tmpDic.TryGetValue("CenterCode", tmpValue) Then tmpCenterCode = tmpValue
                If tmpDic.TryGetValue("Bhk", tmpValue) Then tmpBhk = tmpValue

                If tmpDic.TryGetValue("StockLctn", tmpValue) Then tmpStockLctn = tmpValue
                If tmpDic.TryGetValue("ItemInID", tmpValue) Then tmpItemInID = tmpValue
                If tmpDic.TryGetValue("ItemInCode", tmpValue) Then tmpItemInCode = tmpValue
                If tmpDic.TryGetValue("BunkatuJ", tmpValue) Then tmpBunkatuJ = tmpValue

                If RTrim(tmpItemInID) = "P" Then

                    'キー設定
                    strKeyName_STOCK(0) = "PicsType"              'カラム名
                    strKeyValue_STOCK(0) = RTrim(tmpPicsType)      'カラムの値
                    strKeyName_STOCK(1) = "Cstmid"                'カラム名
                    strKeyValue_STOCK(1) = RTrim(tmpCstmid)      'カラムの値
                    strKeyName_STOCK(2) = "CstmCode"              'カラム名
                    strKeyValue_STOCK(2) = RTrim(tmpCstmCode)       'カラムの値
                    strKeyName_STOCK(3) = "CenterCode"            'カラム名
                    strKeyValue_STOCK(3) = RTrim(tmpCenterCode)      'カラムの値
                    strKeyName_STOCK(4) = "Bhk"                   'カラム名
                    strKeyValue_STOCK(4) = RTrim(tmpBhk)      'カラムの値
                    strKeyName_STOCK(5) = "Location"              'カラム名
                    strKeyValue_STOCK(5) = RTrim(tmpStockLctn)      'カラムの値
                    strKeyName_STOCK(6) = "Itemid"                'カラム名
                    strKeyValue_STOCK(6) = RTrim(tmpItemInID)      'カラムの値
                    strKeyName_STOCK(7) = "ItemCode"              'カラム名
                    strKeyValue_STOCK(7) = RTrim(tmpItemInCode)     'カラムの値
                    strKeyName_STOCK(8) = "Qty"                   'カラム名
                    strKeyValue_STOCK(8) = RTrim(tmpBunkatuJ)      'カラムの値
                    strKeyName_STOCK(9) = "SerialNo"               'カラム名
                    strKeyValue_STOCK(9) = pstrSerial               'カラムの値

                    strKeyName = ""
                    'キー設定（STOCK）
                    strKeyName = strKeyName_STOCK(0) & " = '" & fSqlLiteral(strKeyValue_STOCK(0)) & "'"
                    strKeyName = strKeyName & " and " & strKeyName_STOCK(1) & " = '" & fSqlLiteral(strKeyValue_STOCK(1)) & "'"
                    strKeyName = strKeyName & " and " & strKeyName_STOCK(2) & " = '" & fSqlLiteral(strKeyValue_STOCK(2)) & "'"
                    strKeyName = strKeyName & " and " & strKeyName_STOCK(3) & " = '" & fSqlLiteral(strKeyValue_STOCK(3)) & "'"
                    strKeyName = strKeyName & " and " & strKeyName_STOCK(4) & " = '" & fSqlLiteral(strKeyValue_STOCK(4)) & "'"
                    strKeyName = strKeyName & " and " & strKeyName_STOCK(5) & " = '" & fSqlLiteral(strKeyValue_STOCK(5)) & "'"
                    strKeyName = strKeyName & " and " & strKeyName_STOCK(6) & " = '" & fSqlLiteral(strKeyValue_STOCK(6)) & "'"
                    strKeyName = strKeyName & " and " & strKeyName_STOCK(7) & " = '" & fSqlLiteral(strKeyValue_STOCK(7)) & "'"
                    strKeyName = strKeyName & " and " & strKeyName_STOCK(8) & " = '" & fSqlLiteral(strKeyValue_STOCK(8)) & "'"
                    strKeyName = strKeyName & " and " & strKeyName_STOCK(9) & " = '" & fSqlLiteral(strKeyValue_STOCK(9)) & "'"

                    tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strKeyName)

                    ' The status tested below is strZaikoStatus after the call to
                    ' modPublic025.fGetStockStatus with pstrKey; it is not read from the row this
                    ' query returned.
                    If tmpStr.Count > 0 Then
                        '----------------------------------------------------------------------------------
                        '同じ連番のデータがSTOCKに更新前からある場合（在庫ステータスのみ更新）
                        '----------------------------------------------------------------------------------
                        '現在の在庫ステータスを取得してチェック
                        If modPublic025.fGetStockStatus(strZaikoStatus, pstrKey, 1) <> 0 Then
                            '在庫ステータスチェックエラー
                            GoTo Proc_UpdateErr
                        End If
                        ' For any other status no update is made, and the function still returns
                        ' 0.
                        If strZaikoStatus = "5" OrElse strZaikoStatus = "3" Then
                            '在庫ステータスを「7」に更新
                            ntmpStockFlag = modPublic025.fUpdStock(pstrKey, "7", 1)
                        Else
                            ntmpStockFlag = -1
                        End If
                    Else
                        'PARTの場合、STOCKにデータがないなんてことはない
                        '様々な処理の漏れがありそう。エラーにしておく
                        GoTo Proc_UpdateErr
                    End If
                End If
            End If

            fUpdateStock2 = 0

        Catch ex As Exception
            sErrLog(modConst.gAppName, "fUpdateStock2", ex.ToString)
        End Try

Proc_UpdateErr:
    End Function

    '---------------------------------------------------------------------------------------
    'Procedure		:	PACKCPデータの存在確認
    '---------------------------------------------------------------------------------------
    Public Function fCheckPackCP(ByVal pstrItemGr As String, Optional ByVal pstrFlag As String = "1") As Integer
        ' Checks the pack's PACKCP rows that have blank sort locations, inner code and TempSerial
        ' against a PickFlag value. Returns 1 when every matching row has pstrFlag, 0 when any
        ' matching row has another flag or the first row does not match, and -1 when the query
        ' returns nothing. Flags '1','1' give 1; '1','0' and '0','1' both give 0, because once 0
        ' is set the branch that sets 1 no longer applies.
        Dim strTable As String
        Dim strKeyName As String
        Dim ntmpStockFlag As Integer
        Dim strKeyName_PACKCP_K(6) As String
        Dim strKeyValue_PACKCP_K(6) As String

        ntmpStockFlag = -1
        strTable = "KEYCP01"
        fCheckPackCP = -1

        strKeyName_PACKCP_K(0) = "ItemGr"
        strKeyValue_PACKCP_K(0) = pstrItemGr
        strKeyName_PACKCP_K(1) = "ItemCode"                     'キー項目（フィールド名）セット
        ' ItemCode is up to 20 characters of pstrItemGr followed by the carton number, the same
        ' layout as the other PACKCP searches in this module.
        strKeyValue_PACKCP_K(1) = Mid(pstrItemGr, 1, 20) & gstrctPPDisp.strCrtnNo   'キー項目（フィールド値）セット
        strKeyName_PACKCP_K(2) = "SortLctn1"
        ' SortLctn1 to SortLctn3 match five spaces, ItemInCode 30 and TempSerial six, that is,
        ' blank fields.
        strKeyValue_PACKCP_K(2) = Space(5)
        strKeyName_PACKCP_K(3) = "SortLctn2"
        strKeyValue_PACKCP_K(3) = Space(5)
        strKeyName_PACKCP_K(4) = "SortLctn3"
        strKeyValue_PACKCP_K(4) = Space(5)
        strKeyName_PACKCP_K(5) = "ItemInCode"
        strKeyValue_PACKCP_K(5) = Space(30)
        strKeyName_PACKCP_K(6) = "TempSerial"
        strKeyValue_PACKCP_K(6) = Space(6)

        Try
            Dim i_KEY As Integer
            Dim tmpValue As String
            '---------------------------------------
            'キー検索によるPACKCPデータの存在確認
            '---------------------------------------
            strKeyName = ""
            strKeyName = strKeyName_PACKCP_K(0) & " = '" & fSqlLiteral(strKeyValue_PACKCP_K(0)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_PACKCP_K(1) & " = '" & fSqlLiteral(strKeyValue_PACKCP_K(1)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_PACKCP_K(2) & " = '" & fSqlLiteral(strKeyValue_PACKCP_K(2)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_PACKCP_K(3) & " = '" & fSqlLiteral(strKeyValue_PACKCP_K(3)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_PACKCP_K(4) & " = '" & fSqlLiteral(strKeyValue_PACKCP_K(4)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_PACKCP_K(5) & " = '" & fSqlLiteral(strKeyValue_PACKCP_K(5)) & "'"
            strKeyName = strKeyName & " and " & strKeyName_PACKCP_K(6) & " = '" & fSqlLiteral(strKeyValue_PACKCP_K(6)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strKeyName)

            Dim tmpDic As New Dictionary(Of String, String)

            Dim tmpItemGr_PACKCP As String = ""
            Dim tmpItemCode_PACKCP As String = ""
            Dim tmpPickFlag_PACKCP As String = ""

            i_KEY = 0

            If tmpStr.Count > 0 Then
                Do

                    tmpDic = tmpStr.Item(i_KEY)
                    tmpValue = Nothing

                    If tmpDic.TryGetValue(strKeyName_PACKCP_K(0), tmpValue) Then tmpItemGr_PACKCP = RTrim(tmpValue)
                    If tmpDic.TryGetValue(strKeyName_PACKCP_K(1), tmpValue) Then tmpItemCode_PACKCP = RTrim(tmpValue)
                    If tmpDic.TryGetValue("PickFlag", tmpValue) Then tmpPickFlag_PACKCP = RTrim(tmpValue)

                    If RTrim(tmpItemGr_PACKCP) = RTrim(strKeyValue_PACKCP_K(0)) AndAlso RTrim(tmpItemCode_PACKCP) = RTrim(strKeyValue_PACKCP_K(1)) Then

                        If RTrim(tmpPickFlag_PACKCP) = pstrFlag Then
                            If fCheckPackCP = -1 Then
                                fCheckPackCP = 1
                            End If
                        Else
                            fCheckPackCP = 0
                        End If
                    Else
                        ' A non-matching row ends the scan with the result so far. If no matching
                        ' row came before it, 0 is returned at once.
                        If fCheckPackCP <> -1 Then
                            Exit Do
                        Else
                            'データ無し
                            fCheckPackCP = 0
                            Exit Function
                        End If
                    End If
                    i_KEY = i_KEY + 1
                Loop Until tmpStr.Count = i_KEY
            End If
        Catch ex As Exception
            sErrLog(modConst.gAppName, "fCheckPackCP", ex.ToString)
        End Try

    End Function

    Public Function fReleaseLctn(ByVal pstrLctn As String) As Integer

        ' Frees a location when it holds nothing. It reads the LOCATION row for the current
        ' CenterCode and Bhk, pstrLctn and a blank Product, and sets AkiKB to '0' when that row's
        ' Qty is 0. Returns 0 after the update or when Qty is non-zero (no update), and -1 when no
        ' row is found, the first row does not match, the update affects nothing or an exception
        ' occurs.
        Dim strTable As String
        Dim strKeyName As String

        Dim blnFlg As Boolean

        Dim ntmpStockFlag As Integer
        Dim strKeyName_KEY(3) As String
        Dim strKeyValue_KEY(3) As String

        ntmpStockFlag = -1

        blnFlg = False

        strTable = "KEY1"
        fReleaseLctn = -1

        'キー設定（KEY）
        strKeyName_KEY(0) = "CenterCode"
        strKeyValue_KEY(0) = gstrctCALNOREX.strCenterCode
        strKeyName_KEY(1) = "Bhk"
        strKeyValue_KEY(1) = gstrctCALNOREX.strBhk
        strKeyName_KEY(2) = "Location"
        strKeyValue_KEY(2) = pstrLctn
        strKeyName_KEY(3) = "Product"
        strKeyValue_KEY(3) = Space(6)

        Try
            Dim i_KEY As Integer
            Dim tmpDic As Dictionary(Of String, String)
            Dim tmpValue As String
            Dim tmpCenterCode_Loc As String
            Dim tmpBhk_Loc As String
            Dim tmpLocation_Loc As String
            Dim tmpProduct_Loc As String
            Dim tmpQty_Loc As String

            strKeyName = ""
            strKeyName = strKeyName_KEY(0) & " = '" & fSqlLiteral(strKeyValue_KEY(0)) & "' and "
            strKeyName = strKeyName & strKeyName_KEY(1) & " = '" & fSqlLiteral(strKeyValue_KEY(1)) & "' and "
            strKeyName = strKeyName & strKeyName_KEY(2) & " = '" & fSqlLiteral(strKeyValue_KEY(2)) & "' and "
            strKeyName = strKeyName & strKeyName_KEY(3) & " = '" & fSqlLiteral(strKeyValue_KEY(3)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strKeyName)

            tmpDic = New Dictionary(Of String, String)

            i_KEY = 0
            'ロケーション・分野・センターコードをキーに在庫データを参照し、数量の欄が０でない場合は在庫あり
            If tmpStr.Count > 0 Then
                ' Only the first returned row is examined.
                tmpDic = tmpStr.Item(i_KEY)

                tmpValue = Nothing
                tmpCenterCode_Loc = Nothing
                tmpBhk_Loc = Nothing
                tmpLocation_Loc = Nothing
                tmpProduct_Loc = Nothing
                tmpQty_Loc = Nothing

                If tmpDic.TryGetValue(strKeyName_KEY(0), tmpValue) Then tmpCenterCode_Loc = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_KEY(1), tmpValue) Then tmpBhk_Loc = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_KEY(2), tmpValue) Then tmpLocation_Loc = RTrim(tmpValue)
                If tmpDic.TryGetValue(strKeyName_KEY(3), tmpValue) Then tmpProduct_Loc = RTrim(tmpValue)
                If tmpDic.TryGetValue("Qty", tmpValue) Then tmpQty_Loc = RTrim(tmpValue)

                If RTrim(tmpCenterCode_Loc) = RTrim(strKeyValue_KEY(0)) AndAlso RTrim(tmpBhk_Loc) = RTrim(strKeyValue_KEY(1)) AndAlso RTrim(tmpLocation_Loc) = RTrim(strKeyValue_KEY(2)) Then

                    strKeyValue_KEY(3) = RTrim(tmpProduct_Loc)

                    ' A blank or non-numeric Qty makes CInt throw; the exception is logged and the
                    ' result stays -1.
                    If CInt(RTrim(tmpQty_Loc)) = 0 Then
                        blnFlg = True
                    End If
                Else
                    GoTo Proc_InsertErr
                End If
            Else
                GoTo Proc_InsertErr
            End If
            '在庫がない場合、LOCATIONのAkiKBを更新
            If blnFlg = True Then
                'UPDATE
                strTable = "UPDATE LOCATION SET AkiKB='0' WHERE " & strKeyName

                affected_rows = dbClient.Execute(strTable)

                If affected_rows = 0 Then
                    ' A failed update is logged with the text 'Error' before the function returns
                    ' -1.
                    sErrLog(modConst.gAppName, "fReleaseLctn", "Error")
                    GoTo Proc_InsertErr
                End If

            End If

            fReleaseLctn = 0

        Catch ex As Exception
            sErrLog(modConst.gAppName, "fReleaseLctn", ex.ToString)
        End Try

Proc_InsertErr:

    End Function

    ''' <summary>
    ''' Escapes a value for a single-quoted SQL literal; callers add the surrounding quotes. Nothing
    ''' becomes an empty string.
    ''' </summary>
    Private Function fSqlLiteral(ByVal pstrValue As String) As String
        If pstrValue Is Nothing Then
            Return ""
        End If
        ' Each single quote is doubled, so AB'C becomes AB''C.
        Return pstrValue.Replace("'", "''")
    End Function
End Module

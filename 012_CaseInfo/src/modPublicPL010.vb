Option Explicit On

Imports CaseInfo.modConst
Imports BTClientLib
Imports btLibDefNet

'2010.10.25 機番対応 Start
'2010.10.25 機番対応 End

Module modPublicPL010

    ''' <summary>
    ''' Every query and update in this module goes through this shared client. It has to refer to a
    ''' usable client before any function here runs; otherwise the call throws, and the Catch block
    ''' logs it and returns C_ERROR.
    ''' </summary>
    Dim dbClient As BtrieveDbClient
    ''' <summary>
    ''' Holds the rows of the most recent Query, with each row a dictionary from column name to
    ''' string value. fGetTotalQty overwrites it, so fSearchPackAP2 and fSearchPackAP3 finish
    ''' reading their rows before they call fGetTotalQty.
    ''' </summary>
    Dim tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Holds the row count returned by the last Execute. fUpdateHTCTRL4PL reads it to tell whether
    ''' its terminal row existed.
    ''' </summary>
    Dim affected_rows As Integer

    'SQL文字列リテラル用にシングルクォートをエスケープする。
    Private Function fSqlStr(ByVal pstrValue As String) As String
        ' Doubling single quotes lets a value sit inside the quoted literals of the WHERE clauses.
        Return Replace(pstrValue, "'", "''")
    End Function

    '2009.10.05   梱包スキャン数を確認する。
    Function fSearchPackAP2(ByVal Status As String _
                            , Optional ByVal pstrTotalQtyFlg As String = "0") As Integer
        Dim intSPCnt As Integer
        Dim intcount As Integer

        ' strLog holds column names and strKey holds the values to match. Entries at the same
        ' index form one condition, so both arrays must keep the same length and order.
        Dim strLog() As String = New String(7) {}
        Dim strKey() As String = New String(7) {}

        Dim strConnection As String

        Dim intret As Integer
        intSPCnt = 0
        ' The result stays C_ERROR unless the function reaches the end of the Try block.
        fSearchPackAP2 = C_ERROR

        '----------------------------------------------
        '抽出項目をセット
        strLog(0) = "Flag"      'SP前：0、　SP後：1
        strLog(1) = "PaletteID" 'パレットID
        strLog(2) = "ItemGr"    'operator key(Case No)
        strLog(3) = "ItemID"
        strLog(4) = "ItemCode"
        strLog(5) = "ItemInID"
        strLog(6) = "ItemInCode"
        strLog(7) = "TempSerial"
        '----------------------------------------------

        Try

            '入力値セット
            strKey(0) = Status      'SP前
            strKey(1) = "A"         'パレットID
            ' The case key is the 20-character AlratraCaseNo followed by the 8-character date, giving
            ' 28 characters.
            strKey(2) = gstrctAlratraCase.AlratraCaseNo + gstrctAlratraCase.YYYYMMDD 'Case No
            ' The item fields are matched as fixed-width blanks of 1, 30, 1, 30 and 6 spaces, so
            ' these widths must match the stored columns.
            strKey(3) = Space(1)    'ItemID(スペース)
            strKey(4) = Space(30)   'ItemCode(スペース)
            strKey(5) = Space(1)    'ItemInID(スペース)
            strKey(6) = Space(30)   'ItemInCode(スペース)
            strKey(7) = Space(6)    'TempSerial(スペース)

            '----------------------------------------------
            strConnection = ""
            ' Joins the eight column/value pairs with "and" into one WHERE clause. Every value is
            ' passed through fSqlStr and wrapped in single quotes.
            strConnection = strLog(0) & " = '" & fSqlStr(strKey(0)) & "'"
            strConnection = strConnection & " and " & strLog(1) & " = '" & fSqlStr(strKey(1)) & "'"
            strConnection = strConnection & " and " & strLog(2) & " = '" & fSqlStr(strKey(2)) & "'"
            strConnection = strConnection & " and " & strLog(3) & " = '" & fSqlStr(strKey(3)) & "'"
            strConnection = strConnection & " and " & strLog(4) & " = '" & fSqlStr(strKey(4)) & "'"
            strConnection = strConnection & " and " & strLog(5) & " = '" & fSqlStr(strKey(5)) & "'"
            strConnection = strConnection & " and " & strLog(6) & " = '" & fSqlStr(strKey(6)) & "'"
            strConnection = strConnection & " and " & strLog(7) & " = '" & fSqlStr(strKey(7)) & "'"
            ' The query already filters on all eight columns. The loop below checks Flag,
            ' PaletteID and ItemGr a second time after trimming trailing spaces from the stored
            ' values.
            tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " & strConnection)

            Dim data As New Dictionary(Of String, String)
            Dim strFlag As String = ""
            Dim strPaletteID As String = ""
            Dim strItemGr As String = ""

            intcount = 0
            If tmpStr.Count > 0 Then
                ' Count > 0 is checked above, so index 0 is valid. The loop ends once every row
                ' has been read.
                Do
                    ' If a column is missing from a row, TryGetValue fails and the variable keeps
                    ' its value from the previous row, or "" on the first row.
                    data = tmpStr(intcount)
                    Dim temp As String = Nothing
                    'SP前フラグ
                    If data.TryGetValue(strLog(0), temp) Then strFlag = RTrim(temp)
                    'パレットID
                    If data.TryGetValue(strLog(1), temp) Then strPaletteID = RTrim(temp)
                    'ケースNo
                    If data.TryGetValue(strLog(2), temp) Then strItemGr = RTrim(temp)
                    'キーの組み合わせが一致した場合
                    If strKey(0) = strFlag _
                        AndAlso strKey(1) = strPaletteID _
                        AndAlso strKey(2) = strItemGr Then
                        ' Only the stored values are trimmed, while strKey is used as built. A row
                        ' counts only if its trimmed values equal the keys exactly.
                        intSPCnt = intSPCnt + 1
                    End If
                    intcount = intcount + 1
                    If tmpStr.Count = intcount Then Exit Do
                Loop
                '総梱包数と梱包数は合計数量と梱包数を別々に取得する。
                If pstrTotalQtyFlg = C_FLAG_0 Then            '梱包数
                    ' intTotalCnt gets the matched count. In the other branch, the planned total
                    ' comes from fGetTotalQty and the remainder is the plan minus the matched
                    ' count. For example, a plan of 10 with 3 matches gives intCheckCnt 7.
                    gstrctPLDispData.intTotalCnt = intSPCnt
                Else                 '2009.07.16
                    '総梱包数取得(パレットIDから取得する。)
                    intret = fGetTotalQty(gstrctPLDispData.intTotalCnt)
                    '梱包数をセットする。      2009.06.16
                    If intret = C_ERROR Then GoTo TheEnd
                    '梱包数をセット                2010.10.20
                    gstrctPLDispData.intCheckCnt = gstrctPLDispData.intTotalCnt - intSPCnt
                End If
            Else
                ' With no rows the result stays C_ERROR and the display counts keep their previous
                ' values.
                GoTo TheEnd
            End If
            ' 1 means success. The count fields of gstrctPLDispData are only updated on this path,
            ' apart from the partial case noted next. If fGetTotalQty fails, the jump skips this
            ' assignment: the function returns C_ERROR, intTotalCnt already holds the -1 written
            ' by fGetTotalQty, and intCheckCnt keeps its old value.
            fSearchPackAP2 = 1
        Catch Exp As Exception
            ' An exception is logged with the function name and the result stays C_ERROR.
            sErrLog(gAppName, "fSearchPackAP2", Exp.ToString)
        End Try
TheEnd:
        Return fSearchPackAP2


    End Function

    ''' <summary>
    ''' Same count as fSearchPackAP2 but without the Flag condition. Returns 1 when rows are found,
    ''' 0 when there are none, and C_ERROR on an exception.
    ''' </summary>
    Function fSearchPackAP3(Optional ByVal pstrTotalQtyFlg As String = "0") As Integer
        Dim intSPCnt As Integer
        Dim intcount As Integer

        ' A bound of 6 gives seven slots, 0 to 6, one for each condition after Flag is dropped.
        Dim strLog(6) As String
        Dim strKey(6) As String

        Dim strConnection As String

        ' The intret initial value is not used, because fGetTotalQty overwrites intret before it
        ' is tested.
        Dim intret As Integer = C_ERROR
        intSPCnt = 0
        fSearchPackAP3 = C_ERROR

        '----------------------------------------------
        '抽出項目をセット
        strLog(0) = "PaletteID" 'パレットID
        ' Each column name is set next to its key here, so the pairs are easier to keep aligned
        ' than in fSearchPackAP2.
        strKey(0) = "A"         'パレットID

        strLog(1) = "ItemGr"    'operator key(Case No)
        strKey(1) = gstrctAlratraCase.AlratraCaseNo + gstrctAlratraCase.YYYYMMDD 'Case No
        strLog(2) = "ItemID"
        strKey(2) = Space(1)    'ItemID(スペース)
        strLog(3) = "ItemCode"
        strKey(3) = Space(30)   'ItemCode(スペース)
        strLog(4) = "ItemInID"
        strKey(4) = Space(1)    'ItemInID(スペース)
        strLog(5) = "ItemInCode"
        strKey(5) = Space(30)   'ItemInCode(スペース)
        strLog(6) = "TempSerial"
        strKey(6) = Space(6)    'TempSerial(スペース)
        '----------------------------------------------

        Try


            strConnection = ""
            strConnection = strLog(0) & " = '" & fSqlStr(strKey(0)) & "'"
            strConnection = strConnection & " and " & strLog(1) & " = '" & fSqlStr(strKey(1)) & "'"
            strConnection = strConnection & " and " & strLog(2) & " = '" & fSqlStr(strKey(2)) & "'"
            strConnection = strConnection & " and " & strLog(3) & " = '" & fSqlStr(strKey(3)) & "'"
            strConnection = strConnection & " and " & strLog(4) & " = '" & fSqlStr(strKey(4)) & "'"
            strConnection = strConnection & " and " & strLog(5) & " = '" & fSqlStr(strKey(5)) & "'"
            strConnection = strConnection & " and " & strLog(6) & " = '" & fSqlStr(strKey(6)) & "'"
            ' The WHERE clause has seven conditions: the same as fSearchPackAP2 without Flag, so
            ' rows with any Flag value are counted.
            tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " & strConnection)

            Dim data As New Dictionary(Of String, String)
            Dim strPaletteID As String = ""
            Dim strItemGr As String = ""

            intcount = 0
            If tmpStr.Count > 0 Then
                Do
                    ' Rows are read by index until intcount reaches Count. The check above ensures
                    ' at least one row exists.
                    data = tmpStr(intcount)
                    Dim temp As String = Nothing
                    'パレットID
                    If data.TryGetValue(strLog(0), temp) Then strPaletteID = RTrim(temp)
                    'ケースNo
                    If data.TryGetValue(strLog(1), temp) Then strItemGr = RTrim(temp)
                    'キーの組み合わせが一致した場合
                    If RTrim(strPaletteID) = RTrim(strKey(0)) _
                        AndAlso RTrim(strItemGr) = RTrim(strKey(1)) Then
                        ' Both sides are trimmed here, so trailing spaces in the built key do not
                        ' stop a match, unlike the one-sided trim in fSearchPackAP2.
                        intSPCnt = intSPCnt + 1
                    End If
                    intcount = intcount + 1
                    If tmpStr.Count = intcount Then Exit Do
                Loop
                '総梱包数と梱包数は合計数量と梱包数を別々に取得する。
                If pstrTotalQtyFlg = C_FLAG_0 Then            '梱包数
                    gstrctPLDispData.intTotalCnt = intSPCnt
                Else                 '2009.07.16
                    '総梱包数取得(パレットIDから取得する。)
                    intret = fGetTotalQty(gstrctPLDispData.intTotalCnt)
                    '梱包数をセットする。      2009.06.16
                    If intret = C_ERROR Then GoTo TheEnd
                    '梱包数をセット                2010.10.20
                    gstrctPLDispData.intCheckCnt = gstrctPLDispData.intTotalCnt - intSPCnt
                End If
                ' 1 is set only after the display counts are written. The jump to TheEnd on a
                ' fGetTotalQty failure skips it and leaves C_ERROR.
                fSearchPackAP3 = 1
            Else
                ' Unlike fSearchPackAP2, no rows is not an error here: 0 is returned and the
                ' display counts are left unchanged.
                fSearchPackAP3 = 0    'パレット上のケースチェックは梱包無のまま終了
            End If
        Catch Exp As Exception
            sErrLog(gAppName, "fSearchPackAP3", Exp.ToString)
        End Try
' The function has no Return statement; the caller gets whatever was last assigned to
' fSearchPackAP3.
TheEnd:
    End Function

    Sub sDecodeScanData2AlratraCase(ByRef AlratraCase As STRCT_KEY_AICCASE _
    , ByVal ScnLabelData As String)
        'Mscセット
        AlratraCase.Msc = Mid(ScnLabelData, 2, 7)
        ' The 7-character Msc is split 4-3 for display, e.g. "ABCDEFG" becomes "ABCD-EFG".
        AlratraCase.Msc_Disp = Mid(ScnLabelData, 2, 4) & "-" & Mid(ScnLabelData, 6, 3)
        'Pntセット
        AlratraCase.Pnt = Mid(ScnLabelData, 9, 3)
        'Trmセット
        AlratraCase.Trm = Mid(ScnLabelData, 12, 3)
        'Lot  Noセット
        AlratraCase.Lot = Mid(ScnLabelData, 15, 3)
        'caseGrセット
        AlratraCase.Gr = Mid(ScnLabelData, 18, 2)
        'Seqセット    2009.9.27
        AlratraCase.Seq = Mid(ScnLabelData, 20, 2)
        'Case No.   2009.9.27
        AlratraCase.CaseNo = AlratraCase.Lot & "-" & AlratraCase.Gr & "-" & AlratraCase.Seq
        '年月日セット
        AlratraCase.YYYYMMDD = Mid(ScnLabelData, 22, 8)
        '号機セット
        AlratraCase.Line = Mid(ScnLabelData, 30, 2)

        'AlratraCaseNo(キーワード)セット
        AlratraCase.AlratraCaseNo = AlratraCase.Msc & AlratraCase.Pnt & AlratraCase.Trm _
                            & AlratraCase.Lot & AlratraCase.Gr & AlratraCase.Seq


    End Sub

    ''' <summary>
    ''' Records the current case key in the HTCTRL row for this terminal number. It returns 0 when a
    ''' row was updated and C_ERROR otherwise.
    ''' </summary>
    Function fUpdateHTCTRL4PL() As Integer
        Dim strScanData As String = ""

        Dim strLog(0) As String
        Dim strKey(0) As String

        Dim strConnection As String
        Dim intret As Integer

        '----------------------------------------------
        '抽出項目をセット
        strLog(0) = "HTNumber"        'HTNumberをセット
        ' The terminal number is the only condition, so every HTCTRL row with this HTNumber is
        ' updated.
        strKey(0) = gstrctKDHT.strHdNo              'KEYデータセット
        '----------------------------------------------
        fUpdateHTCTRL4PL = C_ERROR

        Try
            '画面表示データセット
            strConnection = ""
            ' The WHERE clause is built before the program check because it is the same in both
            ' cases.
            strConnection = strLog(0) & " = '" & fSqlStr(strKey(0)) & "'"
            '配送・梱包検品の場合
            If gstrctKDHT.strPrgID = G_CONST_PGID_1000 _
            OrElse gstrctKDHT.strPrgID = G_CONST_PGID_3000 Then
                ' For any other program ID strScanData stays empty, so SearchKey is cleared.
                strScanData = gstrctAlratraCase.KeyData
            End If
            ' Execute returns the number of updated rows, which is kept in the module-level
            ' affected_rows.
            affected_rows = dbClient.Execute("UPDATE HTCTRL SET SearchKey='" & fSqlStr(strScanData) & "' WHERE " & strConnection)
            ' No HTCTRL row for this terminal number leaves the result at C_ERROR. A successful
            ' update returns 0.
            If affected_rows = 0 Then GoTo TheEnd

            ' 0 is the success value here, while the search functions use 1.
            fUpdateHTCTRL4PL = 0
        Catch Exp As Exception
            ' An exception during the update is logged and the function returns C_ERROR.
            sErrLog(gAppName, "fUpdateHTCTRL4PL", Exp.ToString)
        End Try
TheEnd:

        ' Exit Function returns the value last assigned to fUpdateHTCTRL4PL.
        Exit Function

    End Function

    ''' <summary>
    ''' Looks up the planned pack quantity for the current case in PLAN. It writes the quantity back
    ''' through pstrQty and returns 1 when a row is found, otherwise C_ERROR. The search functions
    ''' pass intTotalCnt here, so after the call intTotalCnt holds -1 or the planned quantity.
    ''' </summary>
    Function fGetTotalQty(ByRef pstrQty As String) As Integer
        Dim intret As Integer

        Dim strConnection As String
        ' A bound of 10 gives eleven slots, matching the eleven PLAN columns in the WHERE clause.
        Dim strLog(10) As String
        Dim strKey(10) As String

        fGetTotalQty = C_ERROR
        ' The lookup starts from -1, so a caller sees -1 when no plan row is found.
        pstrQty = -1    '合計数取得(異常値)　2010.11.01

        '----------------------------------------------
        '抽出項目をセット
        strLog(0) = "PicsType"
        strLog(1) = "CstmId"
        strLog(2) = "CstmCode"
        strLog(3) = "Kukuri"
        strLog(4) = "Line"
        strLog(5) = "Msc"
        strLog(6) = "Pnt"
        strLog(7) = "Trm"
        strLog(8) = "Lot"
        strLog(9) = "Gr"
        strLog(10) = "Seq"
        '----------------------------------------------
        '入力値セット
        strKey(0) = gstrctKDHT.strPackType
        ' The customer and pack-type keys come from gstrctKDHT, and the date, line and case parts
        ' come from gstrctAlratraCase. sDecodeScanData2AlratraCase must therefore have filled
        ' gstrctAlratraCase first.
        strKey(1) = gstrctKDHT.strCstmid
        strKey(2) = gstrctKDHT.strCstmCode
        strKey(3) = gstrctAlratraCase.YYYYMMDD
        strKey(4) = gstrctAlratraCase.Line
        strKey(5) = gstrctAlratraCase.Msc
        strKey(6) = gstrctAlratraCase.Pnt
        strKey(7) = gstrctAlratraCase.Trm
        strKey(8) = gstrctAlratraCase.Lot
        strKey(9) = gstrctAlratraCase.Gr
        strKey(10) = gstrctAlratraCase.Seq

        Try
            '----------------------------------------------
            strConnection = ""
            strConnection = strLog(0) & " = '" & fSqlStr(strKey(0)) & "'"
            strConnection = strConnection & " and " & strLog(1) & " = '" & fSqlStr(strKey(1)) & "'"
            strConnection = strConnection & " and " & strLog(2) & " = '" & fSqlStr(strKey(2)) & "'"
            strConnection = strConnection & " and " & strLog(3) & " = '" & fSqlStr(strKey(3)) & "'"
            strConnection = strConnection & " and " & strLog(4) & " = '" & fSqlStr(strKey(4)) & "'"
            strConnection = strConnection & " and " & strLog(5) & " = '" & fSqlStr(strKey(5)) & "'"
            strConnection = strConnection & " and " & strLog(6) & " = '" & fSqlStr(strKey(6)) & "'"
            strConnection = strConnection & " and " & strLog(7) & " = '" & fSqlStr(strKey(7)) & "'"
            strConnection = strConnection & " and " & strLog(8) & " = '" & fSqlStr(strKey(8)) & "'"
            strConnection = strConnection & " and " & strLog(9) & " = '" & fSqlStr(strKey(9)) & "'"
            strConnection = strConnection & " and " & strLog(10) & " = '" & fSqlStr(strKey(10)) & "'"
            ' All eleven conditions must match. The query runs only on equality, so trailing
            ' spaces in the stored columns must agree with the keys.
            tmpStr = dbClient.Query("SELECT * FROM PLAN WHERE " & strConnection)

            Dim data As New Dictionary(Of String, String)
            Dim strCheckQty As String = ""

            ' With no matching plan, the result stays C_ERROR and pstrQty stays -1.
            If tmpStr.Count > 0 Then
                ' Only the first matching PLAN row is used.
                data = tmpStr(0)
                Dim temp As String = Nothing
                'PL梱包数
                If data.TryGetValue("CheckQty", temp) Then strCheckQty = RTrim(temp)
                ' Val gives 0 for empty or non-numeric CheckQty.
                pstrQty = Val(RTrim(strCheckQty))
                ' 1 is set only after pstrQty holds the parsed quantity.
                fGetTotalQty = 1
            Else
                ' The jump skips the success assignment, so callers see C_ERROR.
                GoTo TheEnd
            End If

        Catch Exp As Exception
            ' An exception is logged. pstrQty keeps -1 unless the assignment from CheckQty had
            ' already run.
            sErrLog(gAppName, "fGetTotalQty", Exp.ToString)
        End Try
TheEnd:
        ' Exit Function returns the value last assigned to fGetTotalQty.
        Exit Function

    End Function

End Module

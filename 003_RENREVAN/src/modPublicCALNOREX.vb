' Looks up, deletes and changes the status of rows in the HTCTRL, PACKCP, PACKCJ and STOCK tables
' through one module-level database client. Each WHERE clause is built from parallel key-name and
' key-value arrays, and the values pass through fEscSql. Query results land in the shared tmpStr
' list, and the open functions copy that reference into the public tmpStrCP, tmpStrCJ and
' tmpStrSTOCK lists so later calls can reuse them; fFreeZaikoStatus, for instance, starts from the
' first row that fOpenStock left in tmpStrSTOCK. The PACKCJ functions key on the item group and
' carton number held in the global display structures, mark rows by rewriting PickFlag, and push
' the chosen rows back into those structures. The database work in each function runs inside a Try
' block that logs exceptions instead of rethrowing them.
Imports BTClientLib

''' <summary>
''' Every function shares the module state: each query overwrites tmpStr, affected_rows holds only
''' the count from the latest Execute, and dbClient must refer to an open client before any function
''' here is called.
''' </summary>
Module modPublicCALNOREX

    ' データベース接続用
    Dim dbClient As BtrieveDbClient

    ' 取得レコード格納用
    Dim tmpStr As List(Of Dictionary(Of String, String))
    ' 影響を受けたレコード数
    Dim affected_rows As Integer

    ' STOCK表取得内容
    Public tmpStrSTOCK As List(Of Dictionary(Of String, String))
    ' PACKCP-B表取得内容
    Public tmpStrCP As List(Of Dictionary(Of String, String))
    ' PACKCJ-B表取得内容
    Public tmpStrCJ As List(Of Dictionary(Of String, String))

    ''' <summary>
    ''' Blanks the SearchKey column of the HTCTRL row whose HTNumber equals gstrctKDHT.strHdNo by
    ''' writing fifty spaces. Returns -1 if the row does not exist, if the update touches no row, or
    ''' on an exception, and 0 otherwise. The return type is left implicit, so callers receive the
    ''' value as an Object.
    ''' </summary>
    Public Function fClearSKey()

        Dim strItms(0), strValues(0) As String
        Dim intRcd As Integer

        Try

            fClearSKey = -1

            Dim strWhere As String = ""
            strWhere = "HTNumber" & " = '" & fEscSql(gstrctKDHT.strHdNo) & "'"

            ' The SELECT only checks that the row exists, so a missing HTCTRL row yields -1
            ' without any UPDATE being issued.
            tmpStr = dbClient.Query("SELECT * FROM HTCTRL" & " WHERE " & strWhere)
            If tmpStr.Count > 0 Then
            Else
                Exit Try
            End If

            affected_rows = dbClient.Execute("UPDATE HTCTRL" + " SET SearchKey='" & Space(50) & _
                                        "' WHERE " & strWhere)
            ' A zero count is reported as failure even though the SELECT found the row, for
            ' example if the row disappeared between the two statements.
            If affected_rows = 0 Then
                Exit Try
            End If

            fClearSKey = 0

        Catch ex As Exception
            sErrLog(gAppName, "sFinishApp", ex.ToString)
        End Try
    End Function

    ' -- fOpenPackCP --
    '     機能 : CPファイル読み込み
    '     返り : 0 = 正常
    '           -1=異常
    '     引数 : strIndx = ｷｰ番号(ex. "0",..)
    '           strKey = データ項目(txt)
    '           Keys = 検索キー
    '           KeyValues = 検索キー値
    '           pbFlg = Optional 入荷確定中フラグ
    Public Function fOpenPackCP(ByVal pstrIndx As String, ByVal pstrKey As String, _
                                ByVal Keys() As String, ByVal KeyValues() As String, _
                                Optional pbFlg As Boolean = False) As Integer

        ' Builds an AND-joined WHERE clause from every Keys/KeyValues pair and stores the result
        ' in tmpStrCP. It then scans the rows for one whose first three key columns,
        ' right-trimmed, equal KeyValues(0) to KeyValues(2). Returns 0 at the first such row and
        ' -1 when nothing comes back or no row matches. At least three keys are required: with
        ' fewer, Keys(2) throws, the exception is logged and the result stays -1.
        Dim strWhere As String
        Dim intRcd As Integer
        Dim strItemCode As String
        Dim strDestCode As String
        Dim strCstmCode As String
        Dim strValue As String
        Dim i As Integer

        fOpenPackCP = -1
        Try
            strWhere = ""
            ' i starts at 1, so the first pair opens the clause and each later pair is prefixed
            ' with " and ". For keys {A, B} with values {x, y} this gives A = 'x' and B = 'y'.
            For i = 1 To Keys.Length
                If i = 1 Then
                    strWhere = Keys(i - 1) & " = '" & fEscSql(KeyValues(i - 1)) & "'"
                Else
                    strWhere = strWhere & " and " & Keys(i - 1) & " = '" & fEscSql(KeyValues(i - 1)) & "'"
                End If
            Next

            tmpStr = dbClient.Query("SELECT * FROM PACKCP" & " WHERE " & strWhere)
            ' tmpStrCP keeps a reference to this result after a later query reassigns tmpStr, so
            ' the rows stay available to callers.
            tmpStrCP = tmpStr

            Dim values As New Dictionary(Of String, String)
            strItemCode = ""
            strDestCode = ""
            strCstmCode = ""
            intRcd = 0
            If tmpStr.Count > 0 Then
                Do
                    values = tmpStr(intRcd)
                    Dim value As String = Nothing
                    ' Keys(0) to Keys(2) are also the column names read back from each row, so the
                    ' first three keys must be real PACKCP columns. A missing column leaves the
                    ' previous value in place.
                    If values.TryGetValue(Keys(0), value) Then
                        strItemCode = value
                    End If
                    If values.TryGetValue(Keys(1), value) Then
                        strDestCode = value
                    End If
                    If values.TryGetValue(Keys(2), value) Then
                        strCstmCode = value
                    End If

                    ' Row values are right-trimmed but KeyValues are not, so a key value with
                    ' trailing spaces never matches here, even when the SELECT returned the row.
                    If KeyValues(0) = RTrim(strItemCode) And _
                        KeyValues(1) = RTrim(strDestCode) And _
                            KeyValues(2) = RTrim(strCstmCode) Then
                        ' 正常終了
                        fOpenPackCP = 0
                        Exit Try
                    End If

                    ' The Do loop ends after the last row; running out of rows without a match
                    ' leaves the result at -1.
                    intRcd = intRcd + 1
                    If tmpStr.Count = intRcd Then
                        Exit Do
                    End If
                Loop
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fOpenPackCP", ex.ToString)
        End Try
    End Function

    ' -- fOpenPackCJ --
    '     機能 : CJファイル読み込み
    '     返り : 0 = 正常
    '           -1=異常
    '           -2=切れ目(該当なし)
    '     引数 : strIndx = ｷｰ番号(ex. "0",..)
    '           strKey = データ項目(txt)
    Public Function fOpenPackCJ(ByVal pstrIndx As String, ByVal pstrKey As String, _
                                ByVal Keys() As String, ByVal KeyValues() As String) As Integer

        ' Runs the same AND-joined lookup against PACKCJ and stores the rows in tmpStrCJ. Returns
        ' 0 when at least one row comes back and -1 when none does or the query throws; the row
        ' contents are not checked.
        Dim strWhere As String
        Dim i As Integer

        fOpenPackCJ = -1
        Try
            strWhere = ""
            For i = 1 To Keys.Length
                If i = 1 Then
                    strWhere = Keys(i - 1) & " = '" & fEscSql(KeyValues(i - 1)) & "'"
                Else
                    strWhere = strWhere & " and " & Keys(i - 1) & " = '" & fEscSql(KeyValues(i - 1)) & "'"
                End If
            Next

            tmpStr = dbClient.Query("SELECT * FROM PACKCJ" & " WHERE " & strWhere)
            ' tmpStrCJ is replaced even when the query returns no rows, so an earlier PACKCJ
            ' result is not kept.
            tmpStrCJ = tmpStr

            If tmpStr.Count > 0 Then
            Else
                Exit Try
            End If

            fOpenPackCJ = 0

        Catch ex As Exception
            sErrLog(gAppName, "fOpenPackCJ", ex.ToString)
        End Try
    End Function

    ' -- fOpenStock --
    '     機能 : STOCKファイル読み込み
    '     返り : 0 = 正常
    '           -1=異常
    '     引数 : strIndx = ｷｰ番号(ex. "0",..)
    '           strKey = データ項目(txt)
    '           iFlag = 0 : AND条件検索 1 : 2レコード目以降
    Public Function fOpenStock(ByVal pstrIndx As String, ByVal pstrKey As String, _
                                ByVal Keys() As String, ByVal KeyValues() As String, Optional pintFlag As Integer = 0) As Integer

        ' Looks up STOCK rows for the given keys and stores them in tmpStrSTOCK. With pintFlag 0,
        ' only the first row is compared with KeyValues(0) to KeyValues(7). With any other flag,
        ' rows are scanned while their first seven key columns match; a row then counts only if
        ' its Location and Qty equal gstrctPPDispPart.strLocation and strPackQty and its
        ' ZaikoStatus is "5". Returns 0 on a match and -2 when the scan ends without one. Returns
        ' -1 when there are no rows, when the flag-0 row does not match, or on an exception.
        Dim strWhere As String
        Dim intRcd As Integer

        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strItemid As String
        Dim strItemCode As String
        Dim strSerialNo As String
        Dim strLocation As String
        Dim strQty As String
        Dim strZaikoStatus As String

        Dim i As Integer

        fOpenStock = -1
        Try
            ' Arrays share their elements with the caller even when passed ByVal, so pintFlag 2
            ' also writes six spaces into the caller's KeyValues(7). The array therefore needs at
            ' least eight entries.
            If pintFlag = 2 Then KeyValues(7) = Space(6)

            strWhere = ""
            For i = 1 To Keys.Length
                If i = 1 Then
                    strWhere = Keys(i - 1) & " = '" & fEscSql(KeyValues(i - 1)) & "'"
                Else
                    strWhere = strWhere & " and " & Keys(i - 1) & " = '" & fEscSql(KeyValues(i - 1)) & "'"
                End If
            Next

            tmpStr = dbClient.Query("SELECT * FROM STOCK" & " WHERE " & strWhere)
            tmpStrSTOCK = tmpStr

            Dim values As New Dictionary(Of String, String)
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strCenterCode = ""
            strBhk = ""
            strItemid = ""
            strItemCode = ""
            strSerialNo = ""
            strLocation = ""
            strQty = ""
            strZaikoStatus = ""
            intRcd = 0
            If tmpStr.Count > 0 Then
                If pintFlag = 0 Then
                    values = tmpStr(0)
                    Dim value As String = Nothing
                    ' The column names here are fixed, so for a match KeyValues(0) to KeyValues(7)
                    ' must hold PicsType, Cstmid, CstmCode, CenterCode, Bhk, Itemid, ItemCode and
                    ' SerialNo, in that order.
                    If values.TryGetValue("PicsType", value) Then strPicsType = value
                    If values.TryGetValue("Cstmid", value) Then strCstmid = value
                    If values.TryGetValue("CstmCode", value) Then strCstmCode = value
                    If values.TryGetValue("CenterCode", value) Then strCenterCode = value
                    If values.TryGetValue("Bhk", value) Then strBhk = value
                    If values.TryGetValue("Itemid", value) Then strItemid = value
                    If values.TryGetValue("ItemCode", value) Then strItemCode = value
                    If values.TryGetValue("SerialNo", value) Then strSerialNo = value
                    If values.TryGetValue("Location", value) Then strLocation = value
                    If values.TryGetValue("Qty", value) Then strQty = value
                    If values.TryGetValue("ZaikoStatus", value) Then strZaikoStatus = value

                    ' Flag 0 inspects only tmpStr(0); a matching row further down is never
                    ' considered, and a mismatch here returns -1.
                    If KeyValues(0) = RTrim(strPicsType) And _
                        KeyValues(1) = RTrim(strCstmid) And _
                            KeyValues(2) = RTrim(strCstmCode) And _
                                KeyValues(3) = RTrim(strCenterCode) And _
                                    KeyValues(4) = RTrim(strBhk) And _
                                        KeyValues(5) = RTrim(strItemid) And _
                                            KeyValues(6) = RTrim(strItemCode) And _
                                                KeyValues(7) = RTrim(strSerialNo) Then
                        ' 正常終了
                        fOpenStock = 0
                        Exit Try
                    End If
                Else
                    ' Only the leading run of rows whose seven key columns match is examined; the
                    ' first row with different keys ends the scan at once.
                    Do
                        values = tmpStr(intRcd)
                        Dim value As String = Nothing
                        If values.TryGetValue("PicsType", value) Then strPicsType = value
                        If values.TryGetValue("Cstmid", value) Then strCstmid = value
                        If values.TryGetValue("CstmCode", value) Then strCstmCode = value
                        If values.TryGetValue("CenterCode", value) Then strCenterCode = value
                        If values.TryGetValue("Bhk", value) Then strBhk = value
                        If values.TryGetValue("Itemid", value) Then strItemid = value
                        If values.TryGetValue("ItemCode", value) Then strItemCode = value
                        If values.TryGetValue("SerialNo", value) Then strSerialNo = value
                        If values.TryGetValue("Location", value) Then strLocation = value
                        If values.TryGetValue("Qty", value) Then strQty = value
                        If values.TryGetValue("ZaikoStatus", value) Then strZaikoStatus = value

                        If KeyValues(0) = RTrim(strPicsType) And _
                            KeyValues(1) = RTrim(strCstmid) And _
                                KeyValues(2) = RTrim(strCstmCode) And _
                                    KeyValues(3) = RTrim(strCenterCode) And _
                                        KeyValues(4) = RTrim(strBhk) And _
                                            KeyValues(5) = RTrim(strItemid) And _
                                                KeyValues(6) = RTrim(strItemCode) Then
                            ' Example: a row with Location "A01", Qty "00010" and ZaikoStatus "5"
                            ' returns 0 when gstrctPPDispPart holds "A01" and "00010". The same
                            ' row with status "4" is passed over and the scan moves on.
                            If gstrctPPDispPart.strLocation = RTrim(strLocation) And _
                                gstrctPPDispPart.strPackQty = RTrim(strQty) And _
                                    ("5") = RTrim(strZaikoStatus) Then
                                ' 正常終了
                                fOpenStock = 0
                                Exit Try
                            End If
                        Else
                            Exit Do
                        End If

                        intRcd = intRcd + 1
                        If tmpStr.Count = intRcd Then
                            Exit Do
                        End If
                    Loop
                    ' 次の登録レコードなし
                    fOpenStock = -2
                    Exit Try
                End If
            Else
                ' データなし
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fOpenStock", ex.ToString)
        End Try
    End Function

    ' -- fDeletePackCP --
    '     機能 : CPファイルレコード削除
    '     返り : 0 = 正常
    '           -1=異常
    '     引数 : pstrKey = ｷｰ番号(ex. "0",..)
    '           wstrWhere = Where条件
    Public Function fDeletePackCP(ByVal pstrKey As String, ByVal wstrWhere As String) As Integer

        ' Deletes the PACKCP rows that match wstrWhere, which is inserted verbatim after WHERE and
        ' so must already be a complete condition. Returns 0 whenever Execute does not throw, even
        ' when no row was deleted; only an exception gives -1.
        fDeletePackCP = -1
        Try
            ' affected_rows is recorded here but does not change the return value.
            affected_rows = dbClient.Execute("DELETE FROM PACKCP" & " WHERE " & wstrWhere)
            fDeletePackCP = 0
        Catch ex As Exception
            sErrLog(gAppName, "fDeletePackCP", ex.ToString)
        End Try

    End Function

    ' -- fDeletePackCJ --
    '     機能 : CJファイルレコード削除
    '     返り : 0 = 正常
    '           -1=異常
    '     引数 : pstrKey = ｷｰ番号(ex. "0",..)
    '           wstrWhere = Where条件
    Public Function fDeletePackCJ(ByVal pstrKey As String, ByVal wstrWhere As String) As Integer

        ' Unlike fDeletePackCP, a delete that removes no row counts as failure and returns -1. The
        ' condition string is likewise used verbatim.
        fDeletePackCJ = -1
        Try
            affected_rows = dbClient.Execute("DELETE FROM PACKCJ" & " WHERE " & wstrWhere)
            If affected_rows = 0 Then
                Exit Try
            End If
            fDeletePackCJ = 0
        Catch ex As Exception
            sErrLog(gAppName, "fDeletePackCJ", ex.ToString)
        End Try

    End Function

    ' -- fFreeZaikoStatus --
    '     機能 : 在庫ステータス解析
    '     返り : 0 = 正常
    '           -1=異常
    '     引数 : pstrKey = ｷｰ番号(ex. "0",..)
    '           pbFlg = FALSE 出庫確定時, TRUE 返品
    Public Function fFreeZaikoStatus(ByVal pstrKey As String, Optional pintFlag As Integer = 0) As Integer

        ' Takes the first row that fOpenStock left in tmpStrSTOCK, then looks up STOCK rows with
        ' the same nine leading columns and a six-space SerialNo. Each of those rows with
        ' ZaikoStatus "5" has its status rewritten to "3" when pintFlag is 0, or to "7" otherwise.
        ' Returns 0 after the scan, and -1 when no row is found, an update affects no row, or an
        ' exception occurs. tmpStrSTOCK is read before the Try block, so an earlier lookup must
        ' have set it; an exception there reaches the caller instead of being logged.
        Dim i As Integer
        Dim rCd As Integer
        Dim Keys(9), KeyValues(9) As String

        i = 0
        fFreeZaikoStatus = -1

        Dim values As New Dictionary(Of String, String)
        Dim strPicsType As String = ""
        Dim strCstmid As String = ""
        Dim strCstmCode As String = ""
        Dim strCenterCode As String = ""
        Dim strBhk As String = ""
        Dim strLctn As String = ""
        Dim strItmid As String = ""
        Dim strItmCode As String = ""
        Dim strQty As String = ""
        Dim strSerialNo As String = ""

        ' With an empty tmpStrSTOCK every column stays empty, so the search below runs on empty
        ' values plus the six-space serial.
        If tmpStrSTOCK.Count > 0 Then
            values = tmpStrSTOCK(0)
            Dim value As String = Nothing
            If values.TryGetValue("SerialNo", value) Then strSerialNo = value
            If values.TryGetValue("PicsType", value) Then strPicsType = value
            If values.TryGetValue("Cstmid", value) Then strCstmid = value
            If values.TryGetValue("CstmCode", value) Then strCstmCode = value
            If values.TryGetValue("CenterCode", value) Then strCenterCode = value
            If values.TryGetValue("Bhk", value) Then strBhk = value
            If values.TryGetValue("Location", value) Then strLctn = value
            If values.TryGetValue("Itemid", value) Then strItmid = value
            If values.TryGetValue("ItemCode", value) Then strItmCode = value
            If values.TryGetValue("Qty", value) Then strQty = value
            If values.TryGetValue("SerialNo", value) Then strSerialNo = value
        End If

        Keys(0) = "PicsType"
        Keys(1) = "Cstmid"
        Keys(2) = "CstmCode"
        Keys(3) = "CenterCode"
        Keys(4) = "Bhk"
        Keys(5) = "Location"
        Keys(6) = "Itemid"
        Keys(7) = "ItemCode"
        Keys(8) = "Qty"
        Keys(9) = "SerialNo"

        KeyValues(0) = RTrim(strPicsType)
        KeyValues(1) = RTrim(strCstmid)
        KeyValues(2) = RTrim(strCstmCode)
        KeyValues(3) = RTrim(strCenterCode)
        KeyValues(4) = RTrim(strBhk)
        KeyValues(5) = RTrim(strLctn)
        KeyValues(6) = RTrim(strItmid)
        KeyValues(7) = RTrim(strItmCode)
        KeyValues(8) = RTrim(strQty)
        ' SerialNo is not taken from the stock row. The search pins it to six spaces, and before
        ' each found row is updated, that row's own right-trimmed value replaces it in
        ' KeyValues(9).
        KeyValues(9) = Space(6)

        Try
            Dim strWhere As String
            strWhere = ""
            strWhere = Keys(0) & " = '" & fEscSql(KeyValues(0)) & "'"
            strWhere = strWhere & " and " & Keys(1) & " = '" & fEscSql(KeyValues(1)) & "'"
            strWhere = strWhere & " and " & Keys(2) & " = '" & fEscSql(KeyValues(2)) & "'"
            strWhere = strWhere & " and " & Keys(3) & " = '" & fEscSql(KeyValues(3)) & "'"
            strWhere = strWhere & " and " & Keys(4) & " = '" & fEscSql(KeyValues(4)) & "'"
            strWhere = strWhere & " and " & Keys(5) & " = '" & fEscSql(KeyValues(5)) & "'"
            strWhere = strWhere & " and " & Keys(6) & " = '" & fEscSql(KeyValues(6)) & "'"
            strWhere = strWhere & " and " & Keys(7) & " = '" & fEscSql(KeyValues(7)) & "'"
            strWhere = strWhere & " and " & Keys(8) & " = '" & fEscSql(KeyValues(8)) & "'"
            strWhere = strWhere & " and " & Keys(9) & " = '" & fEscSql(KeyValues(9)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM STOCK" & " WHERE " & strWhere)

            Dim strStockStatus As String
            values = New Dictionary(Of String, String)
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strCenterCode = ""
            strBhk = ""
            strLctn = ""
            strItmid = ""
            strItmCode = ""
            strQty = ""
            strStockStatus = ""
            strSerialNo = ""
            Dim strQuery As String
            If tmpStr.Count = 0 Then
                Exit Try
            End If
            ' i was set to 0 before the Try block and indexes the result rows. The loop stops at
            ' the end of the list or at the first row whose nine key columns differ from
            ' KeyValues.
            Do
                values = tmpStr(i)
                Dim value As String = Nothing
                If values.TryGetValue("PicsType", value) Then strPicsType = value
                If values.TryGetValue("Cstmid", value) Then strCstmid = value
                If values.TryGetValue("CstmCode", value) Then strCstmCode = value
                If values.TryGetValue("CenterCode", value) Then strCenterCode = value
                If values.TryGetValue("Bhk", value) Then strBhk = value
                If values.TryGetValue("Location", value) Then strLctn = value
                If values.TryGetValue("Itemid", value) Then strItmid = value
                If values.TryGetValue("ItemCode", value) Then strItmCode = value
                If values.TryGetValue("Qty", value) Then strQty = value
                If values.TryGetValue("ZaikoStatus", value) Then strStockStatus = value
                If values.TryGetValue("SerialNo", value) Then strSerialNo = value

                If KeyValues(0) = RTrim(strPicsType) And _
                    KeyValues(1) = RTrim(strCstmid) And _
                        KeyValues(2) = RTrim(strCstmCode) And _
                            KeyValues(3) = RTrim(strCenterCode) And _
                                 KeyValues(4) = RTrim(strBhk) And _
                                     KeyValues(5) = RTrim(strLctn) And _
                                         KeyValues(6) = RTrim(strItmid) And _
                                             KeyValues(7) = RTrim(strItmCode) And _
                                                 KeyValues(8) = RTrim(strQty) Then
                    ' 正常終了
                    If "5" = RTrim(strStockStatus) Then
                        ' Only rows with status "5" are rewritten; rows with any other status are
                        ' skipped and the scan continues. The new status follows pintFlag: 0 gives
                        ' "3", and any other value gives "7".
                        KeyValues(9) = RTrim(strSerialNo)
                        Dim strValue As String = ""
                        If pintFlag = 0 Then
                            strValue = ("3")
                        Else
                            strValue = ("7")
                        End If

                        ' The WHERE clause is rebuilt with this row's serial so that the UPDATE
                        ' targets the row being visited. An update that hits nothing aborts the
                        ' call with -1, and rows updated earlier in the loop stay changed.
                        strWhere = ""
                        strWhere = Keys(0) & " = '" & fEscSql(KeyValues(0)) & "'"
                        strWhere = strWhere & " and " & Keys(1) & " = '" & fEscSql(KeyValues(1)) & "'"
                        strWhere = strWhere & " and " & Keys(2) & " = '" & fEscSql(KeyValues(2)) & "'"
                        strWhere = strWhere & " and " & Keys(3) & " = '" & fEscSql(KeyValues(3)) & "'"
                        strWhere = strWhere & " and " & Keys(4) & " = '" & fEscSql(KeyValues(4)) & "'"
                        strWhere = strWhere & " and " & Keys(5) & " = '" & fEscSql(KeyValues(5)) & "'"
                        strWhere = strWhere & " and " & Keys(6) & " = '" & fEscSql(KeyValues(6)) & "'"
                        strWhere = strWhere & " and " & Keys(7) & " = '" & fEscSql(KeyValues(7)) & "'"
                        strWhere = strWhere & " and " & Keys(8) & " = '" & fEscSql(KeyValues(8)) & "'"
                        strWhere = strWhere & " and " & Keys(9) & " = '" & fEscSql(KeyValues(9)) & "'"

                        strQuery = "UPDATE STOCK" + " SET ZaikoStatus='" & strValue & _
                                    "' WHERE " & strWhere
                        affected_rows = dbClient.Execute(strQuery)
                        If affected_rows = 0 Then
                            Exit Try
                        End If
                    End If
                Else
                    Exit Do
                End If

                i = i + 1
                If tmpStr.Count = i Then
                    Exit Do
                End If
            Loop

            fFreeZaikoStatus = 0

        Catch ex As Exception
            sErrLog(gAppName, "fFreeZaikoStatus", ex.ToString)
        End Try

    End Function

    ' -- fDemotePackCJ --
    '     機能 : PACKCJ-B表のPickFlagを5に変更
    '     返り : 0 = 正常
    '           -1=異常 
    '           -2=登録データなし
    '     引数 : pintCnt = 変更する件数
    Public Function fDemotePackCJ(ByRef pintCnt As Integer) As Integer

        ' Finds the PACKCJ rows whose ItemCode is the first 20 characters of
        ' gstrctCALNOREX.strItemGr followed by gstrctPPDisp.strCrtnNo and sets PickFlag to '5' on
        ' each. For every changed row it calls gstrctPPDisp.fSetQty and fSetPkg with a final
        ' argument of 0. pintCnt receives the number of rows changed and is written only on
        ' success. Returns -2 when the lookup finds nothing, and -1 when an update touches no row
        ' or an exception occurs.
        Dim rCd As Integer
        Dim strWhere As String
        Dim strQuery As String
        Dim i As String
        Dim intCntr As Integer
        Dim Keys(2), KeyValues(2) As String

        fDemotePackCJ = -1
        Try
            Keys(0) = "ItemCode"
            Keys(1) = "ItemInCode"
            Keys(2) = "PlanSerial"

            ' Mid adds no padding: an item group "AB" with carton "0001" gives the key "AB0001",
            ' while a group of 25 characters contributes only its first 20.
            KeyValues(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
            ' The lookup also requires ItemInCode of 30 spaces and PlanSerial of 5 spaces. Inside
            ' the loop each row's own values replace these two, so the UPDATE addresses that
            ' single row.
            KeyValues(1) = Space(30)
            KeyValues(2) = Space(5)

            strWhere = ""
            strWhere = Keys(0) & " = '" & fEscSql(KeyValues(0)) & "'"
            strWhere = strWhere & " and " & Keys(1) & " = '" & fEscSql(KeyValues(1)) & "'"
            strWhere = strWhere & " and " & Keys(2) & " = '" & fEscSql(KeyValues(2)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCJ" & " WHERE " & strWhere)

            Dim values As New Dictionary(Of String, String)
            Dim strItemCode As String = ""
            Dim strItemInCode As String = ""
            Dim strPlanSerial As String = ""
            Dim strQty As String = ""
            ' i is a String that holds the row index; implicit conversion makes tmpStr(i), i + 1
            ' and the Count comparison treat it as a number.
            i = 0
            If tmpStr.Count = 0 Then
                fDemotePackCJ = -2
                Exit Try
            End If
            Do
                values = tmpStr(i)
                Dim value As String = Nothing
                If values.TryGetValue("ItemCode", value) Then strItemCode = RTrim(value)
                If values.TryGetValue("ItemInCode", value) Then strItemInCode = RTrim(value)
                If values.TryGetValue("PlanSerial", value) Then strPlanSerial = RTrim(value)
                If values.TryGetValue("PackQtyJ", value) Then strQty = RTrim(value)

                ' Scanning stops at the first row whose trimmed ItemCode differs from the key.
                ' Each matching row is counted before its update is tried, and a failed update
                ' leaves pintCnt unchanged.
                If KeyValues(0) = RTrim(strItemCode) Then
                    intCntr = intCntr + 1
                    KeyValues(1) = RTrim(strItemInCode)
                    KeyValues(2) = RTrim(strPlanSerial)

                    strWhere = Keys(0) & " = '" & fEscSql(KeyValues(0)) & "'"
                    strWhere = strWhere & " and " & Keys(1) & " = '" & fEscSql(KeyValues(1)) & "'"
                    strWhere = strWhere & " and " & Keys(2) & " = '" & fEscSql(KeyValues(2)) & "'"

                    strQuery = "UPDATE PACKCJ" + " SET PickFlag='5' WHERE " & strWhere
                    affected_rows = dbClient.Execute(strQuery)
                    If affected_rows = 0 Then
                        Exit Try
                    End If
                    ' 数量画面クリア
                    gstrctPPDisp.fSetQty(RTrim(strItemInCode), RTrim(strQty), 0)
                    ' 個数画面クリア
                    gstrctPPDisp.fSetPkg(RTrim(strItemInCode), 1, 0)
                Else
                    Exit Do
                End If

                i = i + 1
                If tmpStr.Count = i Then
                    Exit Do
                End If
            Loop

            pintCnt = intCntr
            fDemotePackCJ = 0
        Catch ex As Exception
            sErrLog(gAppName, "fDemotePackCJ", ex.ToString)
        End Try
    End Function

    ' -- fProcData4SRetry --
    '     機能 : 入力データから設定値のセット
    '     返り : 0 = 正常
    '           -1=異常 
    '           -2=登録データなし
    '     引数 : ｐstrInput = 入力データ(ex. "x1234567890x123456")
    '           pintCnt = PickFlag='7'レコードの件数
    '     修正 : 2011.09.29 PickFlag=5のデータがない場合，処理をスキップ
    Public Function fProcData4SRetry(ByVal pstrInput As String, ByRef pintCnt As Integer)

        ' Handles a scanned code for the current carton. It parses an item-in code and a serial
        ' from pstrInput and finds the matching PACKCJ row among those keyed by item group plus
        ' carton number. It sets that row's PickFlag to '7', copies its location and part fields
        ' into gstrctPPDispPart, and sends its quantity to gstrctPPDisp. pintCnt receives the
        ' number of rows already flagged '7', plus one. Returns 0 on success, -2 when no row was
        ' updated, and -3 when a row chosen by exact serial is already '7'. Returns -1 for no
        ' rows, a failed update, or an exception.
        Dim strWhere As String
        Dim strDispCode As String
        Dim strDispQty As String
        Dim strSerial As String
        Dim strItem, strPartDp As String

        ' 載配条件
        Dim strJcode As String
        Dim strMaker As String
        Dim strSerialIn As String

        Dim i As Integer
        Dim intRcd As Integer
        Dim intCntr As Integer

        Dim bUpdOK As Boolean
        Dim Keys(2), KeyValues(2) As String

        fProcData4SRetry = -1
        bUpdOK = False
        Try
            ' pstrInput is read by position: characters 2 to 14 give the item-in code and
            ' characters 20 to 25 give the serial. An input of exactly 19 characters has no serial
            ' and uses "999999", which picks the first row still flagged "5" instead of an exact
            ' serial.
            strJcode = RTrim(Mid(pstrInput, 2, 13))
            If pstrInput.Length = 19 Then
                strSerial = "999999"
            Else
                strSerial = RTrim(Mid(pstrInput, 20, 6))
            End If

            Keys(0) = "ItemCode"
            Keys(1) = "ItemInCode"
            Keys(2) = "PlanSerial"

            ' This is the same carton key as in fDemotePackCJ, but the lookup here uses a
            ' six-space PlanSerial.
            KeyValues(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
            KeyValues(1) = Space(30)
            KeyValues(2) = Space(6)

            strWhere = ""
            strWhere = Keys(0) & " = '" & fEscSql(KeyValues(0)) & "'"
            strWhere = strWhere & " and " & Keys(1) & " = '" & fEscSql(KeyValues(1)) & "'"
            strWhere = strWhere & " and " & Keys(2) & " = '" & fEscSql(KeyValues(2)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCJ" & " WHERE " & strWhere)

            Dim values As New Dictionary(Of String, String)
            Dim strItemCode As String = ""
            Dim strItemInCode As String = ""
            Dim strSerialNo As String = ""
            Dim strPickFlag As String = ""
            Dim strLocation As String = ""
            Dim strItemInCodeDisp As String = ""
            Dim strPackQty As String = ""
            Dim strPlnSeril As String = ""
            i = 0
            intCntr = 0
            If tmpStr.Count = 0 Then
                Exit Try
            End If
            Do
                values = tmpStr(i)
                Dim value As String = Nothing
                If values.TryGetValue("ItemCode", value) Then strItemCode = RTrim(value)
                If values.TryGetValue("ItemInCode", value) Then strItemInCode = RTrim(value)
                If values.TryGetValue("SerialNo", value) Then strSerialNo = RTrim(value)
                If values.TryGetValue("PickFlag", value) Then strPickFlag = RTrim(value)
                If values.TryGetValue("StockLctn", value) Then strLocation = RTrim(value)
                If values.TryGetValue("ItemInCodeDisp", value) Then strItemInCodeDisp = RTrim(value)
                If values.TryGetValue("PackQtyJ", value) Then strPackQty = RTrim(value)
                If values.TryGetValue("PlanSerial", value) Then strPlnSeril = RTrim(value)

                If KeyValues(0) = RTrim(strItemCode) Then
                    ' And binds tighter than Or, so a row matches when its ItemInCode equals the
                    ' code and either its SerialNo equals the serial, or the serial is "999999",
                    ' nothing has been updated yet, and its PickFlag is "5". With an exact serial
                    ' every matching row is updated; the "999999" form updates only the first.
                    If strJcode = RTrim(strItemInCode) And _
                        (strSerial = RTrim(strSerialNo) Or _
                        (bUpdOK = False And strSerial = "999999") And ("5" = RTrim(strPickFlag))) Then
                        ' A row found by exact serial that is already "7" ends the call with -3
                        ' before its display fields are touched.
                        If "7" = RTrim(strPickFlag) And Not (strSerial = "999999") Then
                            fProcData4SRetry = -3
                            Exit Try
                        End If
                        ' 処理続行
                        gstrctPPDispPart.initialize()
                        ' Location is split into its first two characters and the rest. CL and Z
                        ' come from characters 11-12 and 13 of the scanned code; for a code
                        ' "ABCDEFGHIJ12Z" that gives "12" and "Z".
                        gstrctPPDispPart.strLocation1 = RTrim(Mid(strLocation, 1, 2))
                        gstrctPPDispPart.strLocation2 = RTrim(Mid(strLocation, 3))
                        gstrctPPDispPart.strItemInCode = RTrim(strItemInCode)

                        strPartDp = RTrim(strItemInCodeDisp)
                        gstrctPPDispPart.strPartNoDisp = RTrim(Mid(strPartDp, 1, 12))
                        gstrctPPDispPart.strCL = RTrim(Mid(strJcode, 11, 2))
                        gstrctPPDispPart.strZ = RTrim(Mid(strJcode, 13, 1))

                        strDispCode = gstrctPPDispPart.strItemInCode

                        strDispQty = RTrim(strPackQty)
                        KeyValues(1) = RTrim(strItemInCode)
                        KeyValues(2) = RTrim(strPlnSeril)

                        strWhere = ""
                        strWhere = Keys(0) & " = '" & fEscSql(KeyValues(0)) & "'"
                        strWhere = strWhere & " and " & Keys(1) & " = '" & fEscSql(KeyValues(1)) & "'"
                        strWhere = strWhere & " and " & Keys(2) & " = '" & fEscSql(KeyValues(2)) & "'"

                        ' The row is addressed by the carton key plus its own ItemInCode and
                        ' PlanSerial. A zero count means the row could not be flagged, and the
                        ' call returns -1.
                        affected_rows = dbClient.Execute("UPDATE PACKCJ" & " SET PickFlag='7'" & " WHERE " & strWhere)
                        If affected_rows = 0 Then
                            Exit Try
                        End If

                        bUpdOK = True
                    End If
                    ' The count uses PickFlag as read before this call's update, so the row
                    ' flagged now is not included, which is why pintCnt adds one. Rows read as
                    ' "7", "5" (updated now) and "7" give intCntr 2 and pintCnt 3.
                    If RTrim(strPickFlag) = "7" Then
                        intCntr = intCntr + 1
                    End If
                Else
                    Exit Do
                End If

                i = i + 1
                If tmpStr.Count = i Then
                    Exit Do
                End If
            Loop

            ' Without an update the display is left unchanged and -2 is returned. Otherwise the
            ' display calls below, with final argument 1, use the code and quantity of the last
            ' row updated.
            If False = bUpdOK Then
                fProcData4SRetry = -2
                Exit Try
            End If

            ' 数量
            gstrctPPDisp.fSetQty(strDispCode, strDispQty, 1)
            ' 個数
            gstrctPPDisp.fSetPkg(strDispCode, 1, 1)

            pintCnt = intCntr + 1

            fProcData4SRetry = 0
        Catch ex As Exception
            sErrLog(gAppName, "fProcData4SRetry", ex.ToString)
        End Try
    End Function

    ' -- fProcData4SRetry2 --
    '     機能 : 入力データから設定値のセット
    '     返り : 0 = 正常
    '           -1=異常 
    '           -2=登録データなし
    '     引数 : ｐstrInput = 入力データ(ex. "x1234567890x123456")
    '           pintCnt = PickFlag='5'レコードの件数
    '     修正 : 2012.03.21 
    Public Function fProcData4SRetry2(ByVal pstrInput As String, ByRef pintCnt As Integer)

        ' Extends fProcData4SRetry with two control inputs and a list of still-open rows.
        ' "NOUPDATE" and "ZEROOK" skip the scan-code parsing; "ZEROOK" flags to '7' the first row
        ' with PackQtyJ "00000", StockLctn "?????" and PickFlag "5". A scanned code flags its row
        ' as in fProcData4SRetry. Every other row with PickFlag "5" has its id, part number, CL, Z
        ' and serial copied into gastrctPPDispPart, and pintCnt receives how many were copied.
        ' Returns -2 when nothing was updated (except for "NOUPDATE"), -3 for an already-flagged
        ' exact serial, and -1 for no rows or an exception.
        Dim strWhere As String
        Dim strSerial As String
        Dim strItem, strPartDp As String

        ' 載配条件
        Dim strJcode As String
        Dim strMaker As String
        Dim strSerialIn As String

        Dim i As Integer
        Dim intRcd As Integer
        Dim intCntr As Integer

        Dim bUpdOK, bCheck As Boolean
        Dim Keys(2), KeyValues(2) As String

        fProcData4SRetry2 = -1
        bUpdOK = False
        Try
            ' bCheck is False for the two control words, so the scan-code branch below cannot
            ' match them; strJcode and strSerial then stay unset.
            If Not (pstrInput = "NOUPDATE") And Not (pstrInput = "ZEROOK") Then
                bCheck = True
                strJcode = RTrim(Mid(pstrInput, 2, 13))
                If pstrInput.Length = 19 Then
                    strSerial = "999999"
                Else
                    strSerial = RTrim(Mid(pstrInput, 20, 6))
                End If
            Else
                bCheck = False
            End If

            Keys(0) = "ItemCode"
            Keys(1) = "ItemInCode"
            Keys(2) = "PlanSerial"

            KeyValues(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
            KeyValues(1) = Space(30)
            KeyValues(2) = Space(6)

            strWhere = ""
            strWhere = Keys(0) & " = '" & fEscSql(KeyValues(0)) & "'"
            strWhere = strWhere & " and " & Keys(1) & " = '" & fEscSql(KeyValues(1)) & "'"
            strWhere = strWhere & " and " & Keys(2) & " = '" & fEscSql(KeyValues(2)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCJ" & " WHERE " & strWhere)

            Dim values As New Dictionary(Of String, String)
            Dim strItemCode As String = ""     ' 適用
            Dim strItemInCode As String = ""   ' 品番キー
            Dim strSerialNo As String = ""     ' 連番
            Dim strPickFlag As String = ""
            Dim strLocation As String = ""     ' ロケーション
            Dim strItemInID As String = ""     ' 品番ID
            Dim strItemInCodeDisp As String = "" ' 品番表示
            Dim strPackQty As String = ""      ' 個数
            Dim strPlnSeril As String = ""     ' プラン連番
            i = 0
            ' The part list is rebuilt as a five-element array (indices 0 to 4) before the query,
            ' so it is emptied even when the call then fails. A sixth open row overflows it, and
            ' the exception is logged with a result of -1.
            gastrctPPDispPart = Nothing
            gastrctPPDispPart = New CALNOREX_DISP_PART(4) {}
            If tmpStr.Count = 0 Then
                Exit Try
            End If
            Dim strDispDmy As String
            Dim strItemCodeDisp As String
            Dim inx As Integer = 0
            Do
                values = tmpStr(i)
                Dim value As String = Nothing
                If values.TryGetValue("ItemCode", value) Then strItemCode = RTrim(value)
                If values.TryGetValue("PackQtyJ", value) Then strPackQty = RTrim(value)
                If values.TryGetValue("StockLctn", value) Then strLocation = RTrim(value)
                If values.TryGetValue("PickFlag", value) Then strPickFlag = RTrim(value)
                If values.TryGetValue("ItemInCode", value) Then strItemInCode = RTrim(value)
                If values.TryGetValue("ItemInID", value) Then strItemInID = RTrim(value)
                If values.TryGetValue("PlanSerial", value) Then strPlnSeril = RTrim(value)
                If values.TryGetValue("SerialNo", value) Then strSerialNo = RTrim(value)
                If values.TryGetValue("ItemInCodeDisp", value) Then strItemInCodeDisp = RTrim(value)

                If KeyValues(0) = RTrim(strItemCode) Then
                    ' The branches are tried in order, so a row handled by the zero-quantity or
                    ' scan-code branch is never also listed. The zero-quantity branch fires at
                    ' most once, because bUpdOK is set after its first update.
                    If Not bUpdOK And (pstrInput = "ZEROOK") _
                    And ("00000" = RTrim(strPackQty)) _
                    And (("?????" = RTrim(strLocation))) And (("5" = RTrim(strPickFlag))) Then

                        KeyValues(1) = RTrim(strItemInCode)
                        KeyValues(2) = RTrim(strPlnSeril)

                        strWhere = ""
                        strWhere = Keys(0) & " = '" & fEscSql(KeyValues(0)) & "'"
                        strWhere = strWhere & " and " & Keys(1) & " = '" & fEscSql(KeyValues(1)) & "'"
                        strWhere = strWhere & " and " & Keys(2) & " = '" & fEscSql(KeyValues(2)) & "'"

                        affected_rows = dbClient.Execute("UPDATE PACKCJ" & " SET PickFlag='7'" & " WHERE " & strWhere)
                        If affected_rows = 0 Then
                            Exit Try
                        End If

                        bUpdOK = True

                    ElseIf bCheck And strJcode = RTrim(strItemInCode) And _
                        (strSerial = RTrim(strSerialNo) Or _
                        (bUpdOK = False And strSerial = "999999") And ("5" = RTrim(strPickFlag))) Then
                        ' The match uses the same precedence as fProcData4SRetry: an exact serial,
                        ' or "999999" with nothing updated yet and PickFlag "5". Unlike the
                        ' zero-quantity branch, a zero update count here does not fail the call;
                        ' bUpdOK is set regardless.
                        If "7" = RTrim(strPickFlag) And Not (strSerial = "999999") Then
                            fProcData4SRetry2 = -3
                            Exit Try
                        End If

                        KeyValues(1) = RTrim(strItemInCode)
                        KeyValues(2) = RTrim(strPlnSeril)

                        strWhere = ""
                        strWhere = Keys(0) & " = '" & fEscSql(KeyValues(0)) & "'"
                        strWhere = strWhere & " and " & Keys(1) & " = '" & fEscSql(KeyValues(1)) & "'"
                        strWhere = strWhere & " and " & Keys(2) & " = '" & fEscSql(KeyValues(2)) & "'"

                        affected_rows = dbClient.Execute("UPDATE PACKCJ" & " SET PickFlag='7'" & " WHERE " & strWhere)

                        bUpdOK = True
                    ElseIf "5" = RTrim(strPickFlag) Then
                        ' Each open row fills the next slot. CL and Z come from characters 11-12
                        ' and 13 of the row's own ItemInCode, not from the scanned code, and they
                        ' are not trimmed.
                        With gastrctPPDispPart(inx)
                            .initialize()
                            .strID = RTrim(strItemInID)
                            strDispDmy = RTrim(strItemInCodeDisp)
                            .strPartNoDisp = Mid(strDispDmy, 1, 12)

                            strItemCodeDisp = RTrim(Mid(strItemInCode, 1, 10))
                            .strCL = Mid(strItemInCode, 11, 2)
                            .strZ = Mid(strItemInCode, 13, 1)
                            .strSerial = RTrim(strSerialNo)
                        End With
                        inx = inx + 1
                    End If
                Else
                    Exit Do
                End If

                i = i + 1
                If tmpStr.Count = i Then
                    Exit Do
                End If
            Loop

            ' With "NOUPDATE", success does not require an update, and pintCnt reports how many
            ' open rows were listed.
            If False = bUpdOK Then
                If Not (pstrInput = "NOUPDATE") Then
                    fProcData4SRetry2 = -2
                    Exit Try
                End If
            End If

            pintCnt = inx

            fProcData4SRetry2 = 0
        Catch ex As Exception
            sErrLog(gAppName, "fProcData4SRetry2", ex.ToString)
        End Try
    End Function

    ' -- fSearchPackCP2 --
    '     機能 : 各テーブル情報取得
    '     返り : 0 = 正常取得
    '           -1=異常
    '           -2=違うコード探す
    '     引数 : pstrItemCode
    '           pstrKey = キー情報
    '           pstrTable : テーブル情報
    Public Function fSearchPackCP2(ByVal pstrItemCode As String, _
                                    ByVal pstrKey As String, _
                                    ByVal pstrTable As List(Of Dictionary(Of String, String))) _
                                    As Integer
        ' Scans a row list passed in for a row whose right-trimmed ItemCode equals the trimmed
        ' pstrItemCode. Returns 0 at the first hit and -2 when the list has rows but none matches.
        ' Returns -1 when the list is empty or the scan throws, for example when pstrTable is
        ' Nothing.
        Dim i As String
        Dim strItemCode As String

        fSearchPackCP2 = -1
        Try
            Dim values As New Dictionary(Of String, String)
            strItemCode = ""

            i = 0
            If pstrTable.Count > 0 Then
                Do
                    values = pstrTable(i)
                    Dim value As String = Nothing
                    ' A row without an ItemCode key keeps the previous row's value, because
                    ' strItemCode is reset only once, before the loop.
                    If values.TryGetValue("ItemCode", value) Then strItemCode = RTrim(value)
                    If RTrim(pstrItemCode) = RTrim(strItemCode) Then
                        fSearchPackCP2 = 0
                        Exit Function
                    End If
                    i = i + 1
                    If pstrTable.Count = i Then
                        Exit Do
                    End If
                Loop
                fSearchPackCP2 = -2
                Exit Function
            Else
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fSearchPackCP2", ex.ToString)
        End Try

    End Function

    ' -- fGetPrintKind --
    '     機能 : 各テーブル情報取得
    '     返り : 0 = 正常
    '           -1=異常
    '     引数 : 
    Public Function fGetPrintKind(ByVal pstrItemCode As String, _
                                    ByVal pstrKey As String) _
                                    As Integer
        ' The Try block holds no statements, so the function returns -1 on every call and its
        ' arguments have no effect.
        Dim i As Integer
        Dim intCntr As Integer
        Dim intWitNo As Integer
        Dim iRow As Integer

        fGetPrintKind = -1
        intWitNo = 0
        iRow = 0
        Try

        Catch ex As Exception
            sErrLog(gAppName, "fGetPrintKind", ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Runs the same scan as fSearchPackCP2 over a PACKCJ row list. Returns 0 when a row's trimmed
    ''' ItemCode equals the trimmed pstrItemCode, -2 when rows exist but none matches, and -1 for an
    ''' empty list or an exception.
    ''' </summary>
    Public Function fSearchPackCJ(ByVal pstrItemCode As String, _
                                    ByVal pstrKey As String, _
                                    ByVal pstrTable As List(Of Dictionary(Of String, String))) _
                                    As Integer
        Dim i As Integer
        ' KEY ITEMCODE+ITEMINCODE
        Dim Keys(2), KeyValues(2) As String
        Dim strItemCode As String

        fSearchPackCJ = -1
        Try
            Dim values As New Dictionary(Of String, String)
            strItemCode = ""
            i = 0
            If pstrTable.Count > 0 Then
                Do
                    values = pstrTable(i)
                    Dim value As String = Nothing
                    If values.TryGetValue("ItemCode", value) Then strItemCode = RTrim(value)

                    If RTrim(pstrItemCode) = RTrim(strItemCode) Then
                        fSearchPackCJ = 0
                        Exit Function
                    End If

                    i = i + 1
                    If pstrTable.Count = i Then
                        Exit Do
                    End If
                Loop
                ' This is reached only after every row has been compared without a hit.
                fSearchPackCJ = -2
                Exit Function
            Else
                ' データなし
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fSearchPackCJ", ex.ToString)
        End Try
    End Function

    ' -- fEditErrorInfo --
    '     機能 : エラー待避情報編集
    '     返り : 編集後エラー情報
    '     引数 : pstrErrorCode = エラーコード
    '           pstrErrorFile = ファイル情報
    Public Function fEditErrorInfo(ByVal pstrErrorCode As String, ByVal pstrErrorFile As String) As String
        ' Pads the code and the file to 14 characters each, then appends "    Push 1". "E1" and
        ' "F" give "E1" plus 12 spaces, "F" plus 13 spaces and the suffix: 38 characters. PadRight
        ' never truncates, so longer values push the suffix right. A Nothing argument throws,
        ' since there is no Try block here.
        Return pstrErrorCode.PadRight(14) & pstrErrorFile.PadRight(14) & "    Push 1"
    End Function

    ' -- fEscSql --
    '     機能 : SQL文字列リテラル用に引用符を二重化
    '     返り : 編集後文字列
    '     引数 : pstrValue = 値
    Private Function fEscSql(ByVal pstrValue As String) As String
        ' Doubles every single quote so the value can sit inside a quoted SQL literal; for
        ' example, a'b becomes a''b. Nothing is returned as an empty string, so the callers'
        ' string concatenation does not fail.
        If pstrValue Is Nothing Then
            Return ""
        End If
        Return pstrValue.Replace("'", "''")
    End Function

End Module

' Reads and updates the HTCTRL, PACKCP, PACKCJ and STOCK tables through a BtrieveDbClient and
' reports results as integer codes: 0 for success, -1 for not found or failure, and -2 or -3 for
' particular outcomes. WHERE clauses are built by joining column names and values with " and ",
' and every value passes through fEscapeSql. Each query lands in the private tmpStr, and
' fOpenStock, fOpenPackCP and fOpenPackCJ also publish their result in tmpStrSTOCK, tmpStrCP or
' tmpStrCJ. fFreeZaikoStatus reads tmpStrSTOCK, so it must run after the fOpenStock call whose
' first row it should act on. The demote and rescan functions walk the PACKCJ rows of the current
' item-group and carton key, rewrite PickFlag, and feed quantities, package counts or unpicked
' parts into gstrctPPDisp, gstrctPPDispPart and gastrctPPDispPart.
Imports LabelPrinting.modConstCALNOREX
Imports LabelPrinting.modConst
Imports LabelPrinting.modPublic
Imports BTClientLib

Module modPublicCALNOREX

#Region "Variables"
    ''' <summary>
    ''' Client behind every Query and Execute call in this module; Query returns rows as a list of
    ''' dictionaries keyed by column name, with every value held as a string.
    ''' </summary>
    Private dbClient As BtrieveDbClient
    ''' <summary>
    ''' Scratch result of the latest query; each querying function overwrites it, so it cannot be
    ''' relied on across calls.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count from the latest Execute; the functions compare it with 0 to find out whether a
    ''' WHERE clause matched anything.
    ''' </summary>
    Private affected_rows As Integer
    ''' <summary>
    ''' Rows from the latest fOpenStock query. It is created empty so that fFreeZaikoStatus can test
    ''' Count safely before any fOpenStock call has run.
    ''' </summary>
    Public tmpStrSTOCK As New List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Rows from the latest fOpenPackCP query; Nothing until that function has run once.
    ''' </summary>
    Public tmpStrCP As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Rows from the latest fOpenPackCJ query; Nothing until that function has run once.
    ''' </summary>
    Public tmpStrCJ As List(Of Dictionary(Of String, String))

#End Region


#Region "PACKCP関数"

    ''' <summary>
    ''' 検索キークリア関数(HTCTRL)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fClearSKey()
        Dim Keys(0) As String
        Dim KeyValues(0) As String

        Try
            ' Stays -1 when no HTCTRL row has the current strHdNo, when the update changes no row,
            ' or when an exception occurs; only a completed update reaches 0.
            fClearSKey = -1

            '検索キー生成
            Dim wstrKoumoku As String = ""
            ' Builds the key from gstrctKDHT.strHdNo alone, so the lookup and the update below
            ' both act on the same HTCTRL rows.
            wstrKoumoku = "HTNumber = '" + fEscapeSql(gstrctKDHT.strHdNo) + "'"

            ' Checks that the row exists first, so that a missing key returns -1 without any
            ' UPDATE being sent.
            tmpStr = dbClient.Query("SELECT * FROM HTCTRL WHERE " & wstrKoumoku)

            If tmpStr.Count <= 0 Then
                '存在しないキーの場合
                Exit Function
            End If

            ' Blanks SearchKey by writing 50 spaces instead of an empty string, which keeps the
            ' value at a fixed width.
            affected_rows = dbClient.Execute("UPDATE HTCTRL SET SearchKey='" & Space(50) & "' WHERE " & wstrKoumoku)

            If affected_rows = 0 Then
                '存在しないキーの場合は更新しない。
                Exit Function
            End If

            fClearSKey = 0

        Catch ex As Exception
            sErrLog(gAppName, "sFinishApp", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' パッケージ検索・オープン関数（PACKCP用）
    ''' </summary>
    ''' <param name="pstrIndx"></param>
    ''' <param name="pstrKey"></param>
    ''' <param name="Keys"></param>
    ''' <param name="KeyValues"></param>
    ''' <param name="pbFlg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fOpenPackCP(ByVal pstrIndx As String, ByVal pstrKey As String, ByVal Keys() As String, ByVal KeyValues() As String, Optional ByVal pbFlg As Boolean = False) As Integer
        ' Returns 0 only when a returned row matches the first three KeyValues after its column
        ' values are right-trimmed, and -1 otherwise, including an empty result or an exception.
        fOpenPackCP = -1
        Try
            Dim wstrKoumoku As String = ""
            Dim wintCnt As Integer

            '検索キー生成
            For wintCnt = 1 To Keys.Length
                If wintCnt = 1 Then
                    ' Example: Keys {"A","B","C"} with values {"x","y","z"} produce "A = 'x' and B
                    ' = 'y' and C = 'z'". Every entry of Keys is used, and KeyValues must be at
                    ' least as long as Keys.
                    wstrKoumoku = Keys(wintCnt - 1) + " = '" + fEscapeSql(KeyValues(wintCnt - 1)) + "'"
                Else
                    wstrKoumoku = wstrKoumoku + " and " + Keys(wintCnt - 1) + " = '" + fEscapeSql(KeyValues(wintCnt - 1)) + "'"
                End If
            Next

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & wstrKoumoku)
            ' Published for callers, for example to pass to fSearchPackCP2 without querying again.
            tmpStrCP = tmpStr
            Dim tmpDic As New Dictionary(Of String, String)

            '扱いやすい変数に格納
            Dim wstrRet As String

            Dim wstrKey1 As String = ""
            Dim wstrKey2 As String = ""
            Dim wstrKey3 As String = ""

            Dim wintCnt2 As Integer = 0

            ' With no rows the function exits at -1. This check also keeps index 0 valid for the
            ' first pass of the Do loop below.
            If tmpStr.Count <= 0 Then
                '存在しないキーの場合
                Exit Function
            End If

            Do
                tmpDic = tmpStr(wintCnt2)

                wstrRet = Nothing
                ' Reads the columns named by Keys(0) to Keys(2), so Keys must hold at least three
                ' names; fewer raise an exception that ends in -1.
                If (tmpDic.TryGetValue(Keys(0), wstrRet)) Then
                    wstrKey1 = wstrRet
                End If
                If (tmpDic.TryGetValue(Keys(1), wstrRet)) Then
                    wstrKey2 = wstrRet
                End If
                If (tmpDic.TryGetValue(Keys(2), wstrRet)) Then
                    wstrKey3 = wstrRet
                End If

                ' Only the row side is trimmed, so KeyValues must be passed without trailing
                ' blanks: a column holding "AB   " matches "AB" but not "AB ".
                If (KeyValues(0) = RTrim(wstrKey1)) And (KeyValues(1) = RTrim(wstrKey2)) And (KeyValues(2) = RTrim(wstrKey3)) Then
                    '存在するキーの場合
                    fOpenPackCP = 0
                    Exit Function
                End If

                wintCnt2 += 1
            Loop Until tmpStr.Count = wintCnt2

        Catch ex As Exception
            sErrLog(gAppName, "fOpenPackCP", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' ファイル検索関数(STOCK)
    ''' </summary>
    ''' <param name="pstrIndx"></param>
    ''' <param name="pstrKey"></param>
    ''' <param name="Keys"></param>
    ''' <param name="KeyValues"></param>
    ''' <param name="pintFlag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fOpenStock(ByVal pstrIndx As String, ByVal pstrKey As String, ByVal Keys() As String, ByVal KeyValues() As String, Optional ByVal pintFlag As Integer = 0) As Integer
        ' Codes: 0 for a matching row, -1 for no rows, no match in flag-0 mode or an exception,
        ' and -2 only when pintFlag is not 0 and rows were found but failed the checks below.
        fOpenStock = -1
        Try
            Dim wstrKoumoku As String = ""
            Dim wintCnt As Integer

            ' Arrays are reference types, so this write also changes the caller's KeyValues(7).
            ' The query then looks for rows whose SerialNo is six spaces, and KeyValues must have
            ' at least eight entries.
            If pintFlag = 2 Then
                KeyValues(7) = Space(6)
            End If

            For wintCnt = 1 To Keys.Length
                If wintCnt = 1 Then
                    ' Same clause building as fOpenPackCP: each Keys(i) is paired with the escaped
                    ' KeyValues(i) and the pairs are joined with " and ".
                    wstrKoumoku = Keys(wintCnt - 1) + " = '" + fEscapeSql(KeyValues(wintCnt - 1)) + "'"
                Else
                    wstrKoumoku = wstrKoumoku + " and " + Keys(wintCnt - 1) + " = '" + fEscapeSql(KeyValues(wintCnt - 1)) + "'"
                End If
            Next
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & wstrKoumoku)

            ' Saved for fFreeZaikoStatus, which builds its own search from the first row of this
            ' list.
            tmpStrSTOCK = tmpStr
            Dim tmpDic As New Dictionary(Of String, String)

            '扱いやすい変数に格納
            Dim wstrRet As String

            Dim wstrPicsType As String = ""
            Dim wstrCstmid As String = ""
            Dim wstrCstmCode As String = ""
            Dim wstrCenterCode As String = ""
            Dim wstrBhk As String = ""
            Dim wstrItemid As String = ""
            Dim wstritemCode As String = ""
            Dim wstrSerialNo As String = ""
            Dim wstrLocation As String = ""
            Dim wstrQty As String = ""
            Dim wstrZaikoStatus As String = ""

            Dim wintCnt2 As Integer = 0

            ' An empty result returns -1 in both modes and leaves tmpStrSTOCK as an empty list.
            If tmpStr.Count <= 0 Then
                Exit Function
            End If

            ' With pintFlag 0 only the first row is checked, against all eight keys including
            ' SerialNo. Any other flag scans every row, using seven keys plus location, quantity
            ' and status.
            If pintFlag = 0 Then
                tmpDic = tmpStr(0)

                wstrRet = Nothing
                If (tmpDic.TryGetValue("PicsType", wstrRet)) Then
                    wstrPicsType = wstrRet
                End If
                If (tmpDic.TryGetValue("Cstmid", wstrRet)) Then
                    wstrCstmid = wstrRet
                End If
                If (tmpDic.TryGetValue("CstmCode", wstrRet)) Then
                    wstrCstmCode = wstrRet
                End If
                If (tmpDic.TryGetValue("CenterCode", wstrRet)) Then
                    wstrCenterCode = wstrRet
                End If
                If (tmpDic.TryGetValue("Bhk", wstrRet)) Then
                    wstrBhk = wstrRet
                End If
                If (tmpDic.TryGetValue("Itemid", wstrRet)) Then
                    wstrItemid = wstrRet
                End If
                If (tmpDic.TryGetValue("ItemCode", wstrRet)) Then
                    wstritemCode = wstrRet
                End If
                If (tmpDic.TryGetValue("SerialNo", wstrRet)) Then
                    wstrSerialNo = wstrRet
                End If
                If (tmpDic.TryGetValue("Location", wstrRet)) Then
                    wstrLocation = wstrRet
                End If
                If (tmpDic.TryGetValue("Qty", wstrRet)) Then
                    wstrQty = wstrRet
                End If
                If (tmpDic.TryGetValue("ZaikoStatus", wstrRet)) Then
                    wstrZaikoStatus = wstrRet
                End If

                ' Example: KeyValues(7) = "A12" matches a SerialNo of "A12   ". If this first row
                ' fails any of the eight comparisons, the function falls through and returns -1.
                If (KeyValues(0) = RTrim(wstrPicsType)) And (KeyValues(1) = RTrim(wstrCstmid)) And (KeyValues(2) = RTrim(wstrCstmCode)) And (KeyValues(3) = RTrim(wstrCenterCode)) And (KeyValues(4) = RTrim(wstrBhk)) And (KeyValues(5) = RTrim(wstrItemid)) And (KeyValues(6) = RTrim(wstritemCode)) And (KeyValues(7) = RTrim(wstrSerialNo)) Then
                    fOpenStock = 0
                    Exit Function
                End If

            Else

                Do
                    tmpDic = tmpStr(wintCnt2)

                    wstrRet = Nothing
                    If (tmpDic.TryGetValue("PicsType", wstrRet)) Then
                        wstrPicsType = wstrRet
                    End If
                    If (tmpDic.TryGetValue("Cstmid", wstrRet)) Then
                        wstrCstmid = wstrRet
                    End If
                    If (tmpDic.TryGetValue("CstmCode", wstrRet)) Then
                        wstrCstmCode = wstrRet
                    End If
                    If (tmpDic.TryGetValue("CenterCode", wstrRet)) Then
                        wstrCenterCode = wstrRet
                    End If
                    If (tmpDic.TryGetValue("Bhk", wstrRet)) Then
                        wstrBhk = wstrRet
                    End If
                    If (tmpDic.TryGetValue("Itemid", wstrRet)) Then
                        wstrItemid = wstrRet
                    End If
                    If (tmpDic.TryGetValue("ItemCode", wstrRet)) Then
                        wstritemCode = wstrRet
                    End If
                    If (tmpDic.TryGetValue("SerialNo", wstrRet)) Then
                        wstrSerialNo = wstrRet
                    End If
                    If (tmpDic.TryGetValue("Location", wstrRet)) Then
                        wstrLocation = wstrRet
                    End If
                    If (tmpDic.TryGetValue("Qty", wstrRet)) Then
                        wstrQty = wstrRet
                    End If
                    If (tmpDic.TryGetValue("ZaikoStatus", wstrRet)) Then
                        wstrZaikoStatus = wstrRet
                    End If

                    ' The serial number is left out here. The first row that fails any of the
                    ' seven key comparisons ends the search with -2, even if later rows would have
                    ' matched.
                    If (KeyValues(0) = RTrim(wstrPicsType)) And (KeyValues(1) = RTrim(wstrCstmid)) And (KeyValues(2) = RTrim(wstrCstmCode)) And (KeyValues(3) = RTrim(wstrCenterCode)) And (KeyValues(4) = RTrim(wstrBhk)) And (KeyValues(5) = RTrim(wstrItemid)) And (KeyValues(6) = RTrim(wstritemCode)) Then
                        ' Also needs strLocation and strPackQty in gstrctPPDispPart to equal the
                        ' row's Location and Qty, and ZaikoStatus to be "5". Example: with three
                        ' key-matching rows where only the second has the right location and
                        ' quantity, the function returns 0 on the second pass; if none qualify,
                        ' the last pass returns -2.
                        If (gstrctPPDispPart.strLocation = RTrim(wstrLocation)) And (gstrctPPDispPart.strPackQty = RTrim(wstrQty)) And ("5" = RTrim(wstrZaikoStatus)) Then
                            '保管場所と数量がおなじです。
                            fOpenStock = 0
                            Exit Function
                        Else
                            '同じパーツでロケーションと引き当て数量が異なるので継続する
                            wintCnt2 += 1
                            '最後の１件で見つけられなかった場合
                            If (tmpStr.Count = wintCnt2) Then
                                '保管場所と数量が異なるものでした
                                fOpenStock = -2
                                Exit Function
                            End If
                        End If
                    Else
                        fOpenStock = -2
                        Exit Function
                    End If

                Loop Until tmpStr.Count = wintCnt2


            End If


        Catch ex As Exception
            sErrLog(gAppName, "fOpenStock", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' パッケージ削除関数（PACKCP用）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fDeletePackCP(ByVal pstrKey As String, ByVal wstrWhere As String) As Integer

        ' wstrWhere is inserted as given, without fEscapeSql, so the caller must build a complete
        ' and escaped condition. pstrKey does not change the statement.
        fDeletePackCP = -1

        Try

            affected_rows = dbClient.Execute("DELETE FROM PACKCP WHERE " + wstrWhere)

            ' Reports 0 even when no row was deleted; only an exception leaves -1. fDeletePackCJ
            ' handles this case differently.
            fDeletePackCP = 0

        Catch ex As Exception
            sErrLog(gAppName, "fDeletePackCP", ex.ToString)
        End Try

    End Function

#End Region

#Region "PACKCJ関数"

    ''' <summary>
    ''' パッケージ検索・オープン関数
    ''' </summary>
    ''' <param name="pstrIndx"></param>
    ''' <param name="pstrKey"></param>
    ''' <param name="Keys"></param>
    ''' <param name="KeyValues"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fOpenPackCJ(ByVal pstrIndx As String, ByVal pstrKey As String, ByVal Keys() As String, ByVal KeyValues() As String) As Integer
        ' Returns 0 as soon as the query returns any row; unlike fOpenPackCP, it does not compare
        ' the row values again.
        fOpenPackCJ = -1
        Try
            Dim wstrKoumoku As String = ""
            Dim wintCnt As Integer

            '検索キー生成
            For wintCnt = 1 To Keys.Length
                If wintCnt = 1 Then
                    wstrKoumoku = Keys(wintCnt - 1) + " = '" + fEscapeSql(KeyValues(wintCnt - 1)) + "'"
                Else
                    wstrKoumoku = wstrKoumoku + " and " + Keys(wintCnt - 1) + " = '" + fEscapeSql(KeyValues(wintCnt - 1)) + "'"
                End If
            Next

            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & wstrKoumoku)
            ' Published so that callers can search it with fSearchPackCJ without another query.
            tmpStrCJ = tmpStr

            If tmpStr.Count <= 0 Then
                '存在しないキーの場合
                Exit Function
            End If

            fOpenPackCJ = 0

        Catch ex As Exception
            sErrLog(gAppName, "fOpenPackCJ", ex.ToString)
        End Try
    End Function

    '''<summary>
    ''' パッケージ削除関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fDeletePackCJ(ByVal pstrKey As String, ByVal wstrWhere As String) As Integer

        ' Returns -1 when the condition deletes nothing or an exception occurs, and 0 only when at
        ' least one row was removed. wstrWhere is used as given and is not escaped.
        fDeletePackCJ = -1

        Try

            affected_rows = dbClient.Execute("DELETE FROM PACKCJ WHERE " + wstrWhere)

            If affected_rows = 0 Then
                '初期状態として、存在しないキーの場合は削除しない。
                Exit Function
            End If

            fDeletePackCJ = 0

        Catch ex As Exception
            sErrLog(gAppName, "fDeletePackCJ", ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' 在庫ステータス更新関数(STOCK)
    ''' </summary>
    ''' <param name="pstrKey"></param>
    ''' <param name="pintFlag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fFreeZaikoStatus(ByVal pstrKey As String, Optional ByVal pintFlag As Integer = 0) As Integer
        ' Ten search columns: the nine identifying columns of the STOCK row most recently read,
        ' plus SerialNo.
        Dim Ckeys(9) As String
        Dim CKeyValues(9) As String
        Dim wintCnt As Integer = 0

        ' Stays -1 on an exception, when the search finds no rows, or when an UPDATE changes
        ' nothing; these last two paths jump to ErrorInfo and skip the success assignment.
        fFreeZaikoStatus = -1

        Dim tmpDic As New Dictionary(Of String, String)
        Dim wstrPicsType As String = ""
        Dim wstrCstmid As String = ""
        Dim wstrCstmCode As String = ""
        Dim wstrCenterCode As String = ""
        Dim wstrBhk As String = ""
        Dim wstrItemid As String = ""
        Dim wstritemCode As String = ""
        Dim wstrSerialNo As String = ""
        Dim wstrLocation As String = ""
        Dim wstrQty As String = ""

        ' Uses only the first row of the latest fOpenStock result. If that list is empty, every
        ' field stays "" and the search below runs with those blank values.
        If tmpStrSTOCK.Count > 0 Then
            tmpDic = tmpStrSTOCK(0)

            Dim wstrRet As String = Nothing
            If (tmpDic.TryGetValue("SerialNo", wstrRet)) Then
                wstrSerialNo = wstrRet
            End If
            If (tmpDic.TryGetValue("PicsType", wstrRet)) Then
                wstrPicsType = wstrRet
            End If
            If (tmpDic.TryGetValue("Cstmid", wstrRet)) Then
                wstrCstmid = wstrRet
            End If
            If (tmpDic.TryGetValue("CstmCode", wstrRet)) Then
                wstrCstmCode = wstrRet
            End If
            If (tmpDic.TryGetValue("CenterCode", wstrRet)) Then
                wstrCenterCode = wstrRet
            End If
            If (tmpDic.TryGetValue("Bhk", wstrRet)) Then
                wstrBhk = wstrRet
            End If
            If (tmpDic.TryGetValue("Location", wstrRet)) Then
                wstrLocation = wstrRet
            End If
            If (tmpDic.TryGetValue("Itemid", wstrRet)) Then
                wstrItemid = wstrRet
            End If
            If (tmpDic.TryGetValue("ItemCode", wstrRet)) Then
                wstritemCode = wstrRet
            End If
            If (tmpDic.TryGetValue("Qty", wstrRet)) Then
                wstrQty = wstrRet
            End If
            If (tmpDic.TryGetValue("SerialNo", wstrRet)) Then
                wstrSerialNo = wstrRet
            End If
        End If

        ' The column order here puts Location before Itemid and adds Qty, which differs from the
        ' order of the KeyValues passed to fOpenStock.
        Ckeys(0) = "PicsType"
        Ckeys(1) = "Cstmid"
        Ckeys(2) = "CstmCode"
        Ckeys(3) = "CenterCode"
        Ckeys(4) = "Bhk"
        Ckeys(5) = "Location"
        Ckeys(6) = "Itemid"
        Ckeys(7) = "ItemCode"
        Ckeys(8) = "Qty"
        Ckeys(9) = "SerialNo"

        ' Values are trimmed here, so the comparisons in the loop compare trimmed values with
        ' trimmed values.
        CKeyValues(0) = RTrim(wstrPicsType)
        CKeyValues(1) = RTrim(wstrCstmid)
        CKeyValues(2) = RTrim(wstrCstmCode)
        CKeyValues(3) = RTrim(wstrCenterCode)
        CKeyValues(4) = RTrim(wstrBhk)
        CKeyValues(5) = RTrim(wstrLocation)
        CKeyValues(6) = RTrim(wstrItemid)
        CKeyValues(7) = RTrim(wstritemCode)
        CKeyValues(8) = RTrim(wstrQty)
        ' The serial number read from tmpStrSTOCK is not used for the search; the query looks for
        ' rows whose SerialNo is six spaces.
        CKeyValues(9) = Space(6)
        Try
            '検索キー生成
            Dim wstrKoumoku As String = ""

            ' Example of the result: "PicsType = 'p' and Cstmid = 'c' and ... and SerialNo = '
            ' '", with ten conditions in all.
            wstrKoumoku = (Ckeys(0) + " = '" + fEscapeSql(CKeyValues(0)) + "'")
            wstrKoumoku = wstrKoumoku + " and " + Ckeys(1) + " = '" + fEscapeSql(CKeyValues(1)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Ckeys(2) + " = '" + fEscapeSql(CKeyValues(2)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Ckeys(3) + " = '" + fEscapeSql(CKeyValues(3)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Ckeys(4) + " = '" + fEscapeSql(CKeyValues(4)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Ckeys(5) + " = '" + fEscapeSql(CKeyValues(5)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Ckeys(6) + " = '" + fEscapeSql(CKeyValues(6)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Ckeys(7) + " = '" + fEscapeSql(CKeyValues(7)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Ckeys(8) + " = '" + fEscapeSql(CKeyValues(8)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Ckeys(9) + " = '" + fEscapeSql(CKeyValues(9)) + "'"


            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & wstrKoumoku)
            Dim tmpDic2 As New Dictionary(Of String, String)

            '扱いやすい変数に格納
            Dim wstrRet2 As String

            Dim wstrPicsType2 As String = ""
            Dim wstrCstmid2 As String = ""
            Dim wstrCstmCode2 As String = ""
            Dim wstrCenterCode2 As String = ""
            Dim wstrBhk2 As String = ""
            Dim wstrLocation2 As String = ""
            Dim wstrItemid2 As String = ""
            Dim wstritemCode2 As String = ""
            Dim wstrQty2 As String = ""
            Dim wstrZaikoStatus As String = ""
            Dim wstrSerialNo2 As String = ""

            ' No candidate rows: jump to ErrorInfo with the result still -1.
            If tmpStr.Count <= 0 Then
                GoTo ErrorInfo
            End If

            ' wintCnt counts rows processed; the loop ends when it reaches Count, or when a row
            ' fails the identity check below.
            Do
                tmpDic2 = tmpStr(wintCnt)

                wstrRet2 = Nothing
                If (tmpDic2.TryGetValue("PicsType", wstrRet2)) Then
                    wstrPicsType2 = wstrRet2
                End If
                If (tmpDic2.TryGetValue("Cstmid", wstrRet2)) Then
                    wstrCstmid2 = wstrRet2
                End If
                If (tmpDic2.TryGetValue("CstmCode", wstrRet2)) Then
                    wstrCstmCode2 = wstrRet2
                End If
                If (tmpDic2.TryGetValue("CenterCode", wstrRet2)) Then
                    wstrCenterCode2 = wstrRet2
                End If
                If (tmpDic2.TryGetValue("Bhk", wstrRet2)) Then
                    wstrBhk2 = wstrRet2
                End If
                If (tmpDic2.TryGetValue("Location", wstrRet2)) Then
                    wstrLocation2 = wstrRet2
                End If
                If (tmpDic2.TryGetValue("Itemid", wstrRet2)) Then
                    wstrItemid2 = wstrRet2
                End If
                If (tmpDic2.TryGetValue("ItemCode", wstrRet2)) Then
                    wstritemCode2 = wstrRet2
                End If
                If (tmpDic2.TryGetValue("Qty", wstrRet2)) Then
                    wstrQty2 = wstrRet2
                End If
                If (tmpDic2.TryGetValue("ZaikoStatus", wstrRet2)) Then
                    wstrZaikoStatus = wstrRet2
                End If
                If (tmpDic2.TryGetValue("SerialNo", wstrRet2)) Then
                    wstrSerialNo2 = wstrRet2
                End If

                ' A row whose nine identifying values differ from the search values ends the loop;
                ' the function still returns 0, and later rows are not touched.
                If (CKeyValues(0) = RTrim(wstrPicsType2)) And (CKeyValues(1) = RTrim(wstrCstmid2)) And (CKeyValues(2) = RTrim(wstrCstmCode2)) And (CKeyValues(3) = RTrim(wstrCenterCode2)) And (CKeyValues(4) = RTrim(wstrBhk2)) And (CKeyValues(5) = RTrim(wstrLocation2)) And (CKeyValues(6) = RTrim(wstrItemid2)) And (CKeyValues(7) = RTrim(wstritemCode2)) And (CKeyValues(8) = RTrim(wstrQty2)) Then
                    ' Rows whose ZaikoStatus is not "5" are skipped without an update, but the
                    ' loop goes on to the next row.
                    If ("5" = RTrim(wstrZaikoStatus)) Then
                        ' The serial key for the UPDATE is taken from this row, in place of the
                        ' six blanks used for the search.
                        CKeyValues(9) = RTrim(wstrSerialNo2)
                        Dim wstrZaiko As String = ""
                        ' pintFlag 0 sets ZaikoStatus to "3"; any other value sets it to "7".
                        If (pintFlag = 0) Then
                            wstrZaiko = "3"
                        Else
                            wstrZaiko = "7"
                        End If
                        'UPDATEキー生成
                        Dim wstrUpdate As String = ""

                        wstrUpdate = ""
                        wstrUpdate = (Ckeys(0) + " = '" + fEscapeSql(CKeyValues(0)) + "'")
                        wstrUpdate = wstrUpdate + " and " + Ckeys(1) + " = '" + fEscapeSql(CKeyValues(1)) + "'"
                        wstrUpdate = wstrUpdate + " and " + Ckeys(2) + " = '" + fEscapeSql(CKeyValues(2)) + "'"
                        wstrUpdate = wstrUpdate + " and " + Ckeys(3) + " = '" + fEscapeSql(CKeyValues(3)) + "'"
                        wstrUpdate = wstrUpdate + " and " + Ckeys(4) + " = '" + fEscapeSql(CKeyValues(4)) + "'"
                        wstrUpdate = wstrUpdate + " and " + Ckeys(5) + " = '" + fEscapeSql(CKeyValues(5)) + "'"
                        wstrUpdate = wstrUpdate + " and " + Ckeys(6) + " = '" + fEscapeSql(CKeyValues(6)) + "'"
                        wstrUpdate = wstrUpdate + " and " + Ckeys(7) + " = '" + fEscapeSql(CKeyValues(7)) + "'"
                        wstrUpdate = wstrUpdate + " and " + Ckeys(8) + " = '" + fEscapeSql(CKeyValues(8)) + "'"
                        wstrUpdate = wstrUpdate + " and " + Ckeys(9) + " = '" + fEscapeSql(CKeyValues(9)) + "'"

                        ' The new status is one of two fixed literals, so it is inserted directly;
                        ' every WHERE value has already passed through fEscapeSql.
                        Dim wstr As String = "UPDATE STOCK SET ZaikoStatus='" & wstrZaiko & "' WHERE " & wstrUpdate

                        affected_rows = dbClient.Execute(wstr)

                        ' If an UPDATE changes no row, the function jumps to ErrorInfo and returns
                        ' -1. Rows already updated in earlier passes keep their new status.
                        If affected_rows = 0 Then
                            '初期状態として、存在しないキーの場合は更新しない。
                            GoTo ErrorInfo
                        End If
                    End If

                    '引当てが終了したのに別レコードで5が存在する場合が存在する
                    'ため、処理は継続する。
                    wintCnt += 1
                Else
                    Exit Do
                End If

            Loop Until tmpStr.Count = wintCnt

            ' Reached when the loop ran to the end of the rows or stopped at a row that failed the
            ' identity check.
            fFreeZaikoStatus = 0

        Catch ex As Exception
            sErrLog(gAppName, "fFreeZaikoStatus", ex.ToString)
        End Try

        '異常終了
ErrorInfo:
    End Function

#End Region

#Region "格下げ関数"

    ''' <summary>
    ''' 格下げ関数
    ''' </summary>
    ''' <param name="pintCnt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fDemotePackCJ(ByRef pintCnt As Integer) As Integer

        ' Search and update key over ItemCode, ItemInCode and PlanSerial.
        Dim Keys(2) As String
        Dim KeyValues(2) As String
        Dim wintCnt As Integer = 0
        Dim wstrCnt As String

        ' Returns 0 after all matching rows are updated, and -1 for no rows, for an UPDATE that
        ' changes nothing, or for an exception. pintCnt is written only on success.
        fDemotePackCJ = -1

        Try
            Keys(0) = "ItemCode"
            Keys(1) = "ItemInCode"
            Keys(2) = "PlanSerial"

            ' The ItemCode key is the first 20 characters of strItemGr followed by strCrtnNo. Mid
            ' returns a shorter string when strItemGr has fewer than 20 characters.
            KeyValues(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
            ' The search needs a blank ItemInCode (30 spaces) and a blank PlanSerial (5 spaces);
            ' each row's real values replace these before its UPDATE.
            KeyValues(1) = Space(30)
            KeyValues(2) = Space(5)

            '検索キー生成
            Dim wstrKoumoku As String = ""
            wstrKoumoku = Keys(0) + " = '" + fEscapeSql(KeyValues(0)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Keys(1) + " = '" + fEscapeSql(KeyValues(1)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Keys(2) + " = '" + fEscapeSql(KeyValues(2)) + "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & wstrKoumoku)
            Dim tmpDic As New Dictionary(Of String, String)

            '扱いやすい変数に格納
            Dim wstrRet As String

            Dim wstrItemCode As String = ""
            Dim wstrItemInCode As String = ""
            Dim wstrPlanSerial As String = ""
            Dim wstrPackQty As String = ""

            wstrCnt = 0

            ' No PACKCJ rows for this key: -1, and pintCnt is left unchanged.
            If tmpStr.Count <= 0 Then
                fDemotePackCJ = -1
                Exit Function
            End If

            Do
                tmpDic = tmpStr(wstrCnt)

                wstrRet = Nothing
                '項目取得
                If (tmpDic.TryGetValue("ItemCode", wstrRet)) Then
                    wstrItemCode = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("ItemInCode", wstrRet)) Then
                    wstrItemInCode = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("PlanSerial", wstrRet)) Then
                    wstrPlanSerial = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("PackQtyJ", wstrRet)) Then
                    wstrPackQty = RTrim(wstrRet)
                End If

                ' Rows are processed while their trimmed ItemCode equals the search key; the first
                ' row that differs ends the loop.
                If KeyValues(0) = RTrim(wstrItemCode) Then
                    ' Counts the rows updated; the count is passed back through pintCnt.
                    wintCnt = wintCnt + 1
                    KeyValues(1) = RTrim(wstrItemInCode)
                    KeyValues(2) = RTrim(wstrPlanSerial)

                    '更新キー生成
                    wstrKoumoku = Keys(0) + " = '" + fEscapeSql(KeyValues(0)) + "'"
                    wstrKoumoku = wstrKoumoku + " and " + Keys(1) + " = '" + fEscapeSql(KeyValues(1)) + "'"
                    wstrKoumoku = wstrKoumoku + " and " + Keys(2) + " = '" + fEscapeSql(KeyValues(2)) + "'"
                    ' Sets PickFlag to '5' on the single row named by this row's ItemInCode and
                    ' PlanSerial.
                    Dim wstrUpdate As String = "UPDATE PACKCJ SET PickFlag='5' WHERE " & wstrKoumoku

                    affected_rows = dbClient.Execute(wstrUpdate)

                    ' Stops with -1 at the first UPDATE that changes nothing; rows updated earlier
                    ' keep PickFlag '5', and the display is not updated for this row.
                    If affected_rows = 0 Then
                        '初期状態として、存在しないキーの場合は更新しない。
                        Exit Function
                    End If

                    '--------------------------
                    '表示中のセットの数量・梱包数を更新する
                    gstrctPPDisp.fSetQty(RTrim(wstrItemInCode), RTrim(wstrPackQty), 0)
                    ' fSetQty and fSetPkg are called with a last argument of 0 here, while the
                    ' rescan function passes 1 for the row it updates.
                    gstrctPPDisp.fSetPkg(RTrim(wstrItemInCode), 1, 0)
                    '------------------------------
                Else
                    Exit Do
                End If
                wstrCnt += 1

                '読込データ数に読込んだデータ数が達するまで繰り返す
            Loop Until tmpStr.Count = wstrCnt

            ' Example: two matching rows are both updated, so pintCnt becomes 2 and the function
            ' returns 0.
            pintCnt = wintCnt

            '正常終了
            fDemotePackCJ = 0
        Catch ex As Exception
            sErrLog(gAppName, "fDemotePackCJ", ex.ToString)
        End Try
    End Function

#End Region

#Region "共通関数"

    ''' <summary>
    ''' 再スキャン処理（配膳済み更新）
    ''' </summary>
    ''' <param name="pstrInput"></param>
    ''' <param name="pintCnt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fProcData4SRetry(ByVal pstrInput As String, ByRef pintCnt As Integer)

        ' Same key layout as fDemotePackCJ: ItemCode, ItemInCode, PlanSerial.
        Dim Keys(2) As String
        Dim KeyValues(2) As String
        Dim wintCnt As Integer = 0
        Dim wstrCnt As Integer
        Dim wstrScanPartNo As String
        Dim wstrScanSerialNo As String
        Dim wstrLoadingPoint As String
        Dim wstrLoadingQty As String
        ' Codes: 0 when a row is updated, -1 for no rows, a failed UPDATE or an exception, -2 when
        ' no row matches the scan, and -3 when a serial scan hits a row whose PickFlag is already
        ' '7'.
        fProcData4SRetry = -1

        Try
            ' The input layout takes characters 2–14 as the part number. A 19-character input
            ' carries no serial and gets the literal "999999"; longer input takes characters 20–25
            ' as the serial, so characters 15–19 are not read.
            wstrScanPartNo = RTrim(Mid(pstrInput, 2, 13))
            If (pstrInput.Length = 19) Then
                wstrScanSerialNo = "999999"
            Else
                wstrScanSerialNo = RTrim(Mid(pstrInput, 20, 6))
            End If

            Keys(0) = "ItemCode"
            Keys(1) = "ItemInCode"
            Keys(2) = "PlanSerial"

            ' Uses the same group key as fDemotePackCJ, so both functions walk the same set of
            ' PACKCJ rows.
            KeyValues(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
            KeyValues(1) = Space(30)
            KeyValues(2) = Space(6)
            ' Becomes True after the first UPDATE, so a scan without a serial marks only one row.
            Dim wblnFound As Boolean = False

            '検索キー生成
            Dim wstrKoumoku As String = ""
            wstrKoumoku = Keys(0) + " = '" + fEscapeSql(KeyValues(0)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Keys(1) + " = '" + fEscapeSql(KeyValues(1)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Keys(2) + " = '" + fEscapeSql(KeyValues(2)) + "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & wstrKoumoku)
            Dim tmpDic As New Dictionary(Of String, String)

            '扱いやすい変数に格納
            Dim wstrRet As String

            Dim wstrItemCode As String = ""
            Dim wstrItemInCode As String = ""
            Dim wstrSerialNo As String = ""
            Dim wstrPickFlag As String = ""
            Dim wstrStockLctn As String = ""
            Dim wstrItemInCodeDisp As String = ""
            Dim wstrPackQty As String = ""
            Dim wstrPlanSerial As String = ""

            wstrCnt = 0
            ' No rows for this key: -1, with no display change.
            If tmpStr.Count <= 0 Then
                Exit Function
            End If

            ' Walks the rows in the order the query returns them, and stops at the first row whose
            ' ItemCode is not the group key.
            Do
                tmpDic = tmpStr(wstrCnt)

                wstrRet = Nothing
                'PACKCJから客先と見出し番号が一致するデータを探し出す
                If (tmpDic.TryGetValue("ItemCode", wstrRet)) Then
                    wstrItemCode = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("ItemInCode", wstrRet)) Then
                    wstrItemInCode = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("SerialNo", wstrRet)) Then
                    wstrSerialNo = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("PickFlag", wstrRet)) Then
                    wstrPickFlag = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("StockLctn", wstrRet)) Then
                    wstrStockLctn = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("ItemInCodeDisp", wstrRet)) Then
                    wstrItemInCodeDisp = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("PackQtyJ", wstrRet)) Then
                    wstrPackQty = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("PlanSerial", wstrRet)) Then
                    wstrPlanSerial = RTrim(wstrRet)
                End If

                ' Rows of the group that do not match the scan fall through to the PickFlag count
                ' below.
                If KeyValues(0) = RTrim(wstrItemCode) Then
                    ' A row matches when its ItemInCode equals the scanned part and either its
                    ' SerialNo equals the scanned serial, or the scan has no serial, no row has
                    ' been updated yet, and PickFlag is "5". A serial match on a row already at
                    ' '7' returns -3 at once.
                    If (wstrScanPartNo = RTrim(wstrItemInCode)) And ((wstrScanSerialNo = RTrim(wstrSerialNo)) Or ((wblnFound = False) And (wstrScanSerialNo = "999999") And ("5" = RTrim(wstrPickFlag)))) Then
                        '配膳済みチェック
                        If ("7" = RTrim(wstrPickFlag)) And (wstrScanSerialNo <> "999999") Then
                            'エラー
                            fProcData4SRetry = -3
                            Exit Function
                        End If
                        'gstrctPPDispPartの初期化
                        gstrctPPDispPart.initialize()

                        'ロケーション取得
                        gstrctPPDispPart.strLocation1 = RTrim(Mid(wstrStockLctn, 1, 2))
                        ' StockLctn is split after its second character: "A1234" gives
                        ' strLocation1 "A1" and strLocation2 "234".
                        gstrctPPDispPart.strLocation2 = RTrim(Mid(wstrStockLctn, 3))
                        '客先品番取得
                        gstrctPPDispPart.strItemInCode = RTrim(wstrItemInCode)
                        '客先表示用品番取得
                        Dim wstrItemInCodeDisp2 As String = RTrim(wstrItemInCodeDisp)
                        ' The display code is cut to its first 12 characters. CL and Z come from
                        ' the scanned part number: "ABCDEFGHIJKLM" gives CL "KL" and Z "M".
                        gstrctPPDispPart.strPartNoDisp = RTrim(Mid(wstrItemInCodeDisp2, 1, 12))
                        gstrctPPDispPart.strCL = RTrim(Mid(wstrScanPartNo, 11, 2))
                        gstrctPPDispPart.strZ = RTrim(Mid(wstrScanPartNo, 13, 1))

                        ' The part and pack quantity are kept for the fSetQty and fSetPkg calls
                        ' after the loop, which run only when a row was found.
                        wstrLoadingPoint = gstrctPPDispPart.strItemInCode
                        wstrLoadingQty = RTrim(wstrPackQty)

                        '配膳済みに更新する
                        KeyValues(1) = RTrim(wstrItemInCode)
                        ' The UPDATE targets exactly this row by adding its own ItemInCode and
                        ' PlanSerial to the group key.
                        KeyValues(2) = RTrim(wstrPlanSerial)
                        '更新キー生成
                        wstrKoumoku = ""
                        wstrKoumoku = Keys(0) + " = '" + fEscapeSql(KeyValues(0)) + "'"
                        wstrKoumoku = wstrKoumoku + " and " + Keys(1) + " = '" + fEscapeSql(KeyValues(1)) + "'"
                        wstrKoumoku = wstrKoumoku + " and " + Keys(2) + " = '" + fEscapeSql(KeyValues(2)) + "'"

                        affected_rows = dbClient.Execute("UPDATE PACKCJ SET PickFlag='7' WHERE " & wstrKoumoku)
                        ' An UPDATE that changes nothing ends with -1, before wblnFound is set and
                        ' before any display update.
                        If affected_rows = 0 Then
                            Exit Function
                        End If

                        wblnFound = True
                    End If
                    ' Uses the PickFlag read before any update, so a row this call has just set to
                    ' '7' is not counted here.
                    If RTrim(wstrPickFlag) = "7" Then
                        wintCnt = wintCnt + 1
                    End If
                Else
                    ' The first row outside the group ends the loop; the rows are expected in
                    ' group order.
                    Exit Do
                End If

                wstrCnt += 1
            Loop Until tmpStr.Count = wstrCnt

            '-----------------------
            '見つからない場合は異常終了
            If wblnFound = False Then
                ' No row matched the scan: -2, and neither the display nor pintCnt is changed.
                fProcData4SRetry = -2
                Exit Function
            End If

            gstrctPPDisp.fSetQty(wstrLoadingPoint, wstrLoadingQty, 1)
            gstrctPPDisp.fSetPkg(wstrLoadingPoint, 1, 1)

            ' The +1 adds the row updated in this call. Example: of four rows, two already at '7'
            ' and one just updated, pintCnt becomes 3.
            pintCnt = wintCnt + 1
            '------------------------------
            '正常終了
            fProcData4SRetry = 0

        Catch ex As Exception
            sErrLog(gAppName, "fProcData4SRetry", ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' 再スキャン処理（配膳済み更新・未配膳一覧取得）
    ''' </summary>
    ''' <param name="pstrInput"></param>
    ''' <param name="pintCnt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fProcData4SRetry2(ByVal pstrInput As String, ByRef pintCnt As Integer)

        Dim Keys(2) As String
        Dim KeyValues(2) As String
        Dim wintCnt As Integer = 0
        Dim wstrCnt As Integer
        Dim wstrScanPartNo As String
        Dim wstrScanSerialNo As String
        ' Codes: 0 on success, -1 for no rows, a failed ZEROOK update or an exception, -2 when
        ' nothing was updated unless the input is "NOUPDATE", and -3 as in fProcData4SRetry.
        fProcData4SRetry2 = -1

        Dim wblnFlag As Boolean
        Dim wblnFound As Boolean = False
        Try
            ' The literals "NOUPDATE" and "ZEROOK" are not parsed as scans. wblnFlag False turns
            ' off the scan branch, so NOUPDATE only lists rows and ZEROOK only applies its special
            ' update.
            If (pstrInput <> "NOUPDATE") And (pstrInput <> "ZEROOK") Then
                wblnFlag = True
                ' Same layout as in fProcData4SRetry: characters 2–14 hold the part number, a
                ' 19-character input gets "999999", and otherwise characters 20–25 hold the
                ' serial.
                wstrScanPartNo = RTrim(Mid(pstrInput, 2, 13))
                If (pstrInput.Length = 19) Then
                    wstrScanSerialNo = "999999"
                Else
                    wstrScanSerialNo = RTrim(Mid(pstrInput, 20, 6))
                End If
            Else
                wblnFlag = False
            End If

            Keys(0) = "ItemCode"
            Keys(1) = "ItemInCode"
            Keys(2) = "PlanSerial"

            ' Same group key as fDemotePackCJ and fProcData4SRetry.
            KeyValues(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
            KeyValues(1) = Space(30)
            KeyValues(2) = Space(6)

            '検索キー生成
            Dim wstrKoumoku As String = ""
            wstrKoumoku = Keys(0) + " = '" + fEscapeSql(KeyValues(0)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Keys(1) + " = '" + fEscapeSql(KeyValues(1)) + "'"
            wstrKoumoku = wstrKoumoku + " and " + Keys(2) + " = '" + fEscapeSql(KeyValues(2)) + "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & wstrKoumoku)
            Dim tmpDic As New Dictionary(Of String, String)

            '扱いやすい変数に格納
            Dim wstrRet As String

            Dim wstrItemCode As String = ""
            Dim wstrPackQty As String = ""
            Dim wstrStockLctn As String = ""
            Dim wstrPickFlag As String = ""
            Dim wstrItemInCode As String = ""
            Dim wstrItemInId As String = ""
            Dim wstrPlanSerial As String = ""
            Dim wstrSerialNo As String = ""
            Dim wstrItemInCodeDisp As String = ""

            wstrCnt = 0
            '空き領域を初期化
            gastrctPPDispPart = Nothing
            ' The display array is rebuilt with five entries (indices 0 to 4) before the query, so
            ' even a -1 result leaves the previous list cleared.
            ReDim gastrctPPDispPart(4)

            wintCnt = 0
            ' No rows: -1, pintCnt unchanged, and the display array stays freshly allocated.
            If tmpStr.Count <= 0 Then
                Exit Function
            End If

            ' Each row of the group goes to exactly one of three branches: the ZEROOK update, the
            ' scan update, or the unpicked list. The first branch whose condition holds wins.
            Do
                tmpDic = tmpStr(wstrCnt)
                wstrRet = Nothing
                'PACKCJから客先と見出し番号が一致するデータを探し出す
                If (tmpDic.TryGetValue("ItemCode", wstrRet)) Then
                    wstrItemCode = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("PackQtyJ", wstrRet)) Then
                    wstrPackQty = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("StockLctn", wstrRet)) Then
                    wstrStockLctn = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("PickFlag", wstrRet)) Then
                    wstrPickFlag = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("ItemInCode", wstrRet)) Then
                    wstrItemInCode = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("ItemInID", wstrRet)) Then
                    wstrItemInId = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("PlanSerial", wstrRet)) Then
                    wstrPlanSerial = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("SerialNo", wstrRet)) Then
                    wstrSerialNo = RTrim(wstrRet)
                End If
                If (tmpDic.TryGetValue("ItemInCodeDisp", wstrRet)) Then
                    wstrItemInCodeDisp = RTrim(wstrRet)
                End If

                ' The ZEROOK branch fires once, on the first row with PackQtyJ "00000", StockLctn
                ' "?????" and PickFlag "5", and sets that row's PickFlag to '7'.
                If KeyValues(0) = RTrim(wstrItemCode) Then

                    '特殊状態（ZEROOK)の場合は強制的に配膳済みに更新する
                    If (wblnFound = False) And (pstrInput = "ZEROOK") And ("00000" = RTrim(wstrPackQty)) And ("?????" = RTrim(wstrStockLctn)) And ("5" = RTrim(wstrPickFlag)) Then
                        '配膳済みに更新する
                        KeyValues(1) = RTrim(wstrItemInCode)
                        ' The update key is the group key plus this row's own ItemInCode and
                        ' PlanSerial, the same pattern as in fProcData4SRetry.
                        KeyValues(2) = RTrim(wstrPlanSerial)
                        '更新キー生成
                        wstrKoumoku = ""
                        wstrKoumoku = Keys(0) + " = '" + fEscapeSql(KeyValues(0)) + "'"
                        wstrKoumoku = wstrKoumoku + " and " + Keys(1) + " = '" + fEscapeSql(KeyValues(1)) + "'"
                        wstrKoumoku = wstrKoumoku + " and " + Keys(2) + " = '" + fEscapeSql(KeyValues(2)) + "'"

                        affected_rows = dbClient.Execute("UPDATE PACKCJ SET PickFlag='7' WHERE " & wstrKoumoku)
                        ' A ZEROOK update that changes no row ends with -1.
                        If affected_rows = 0 Then
                            Exit Function
                        End If
                        ' Once set, neither the ZEROOK branch nor a scan without a serial can
                        ' update another row.
                        wblnFound = True
                    ElseIf wblnFlag And (wstrScanPartNo = RTrim(wstrItemInCode)) And ((wstrScanSerialNo = RTrim(wstrSerialNo)) Or ((wblnFound = False) And (wstrScanSerialNo = "999999") And ("5" = RTrim(wstrPickFlag)))) Then
                        '配膳済みチェック
                        If (("7" = RTrim(wstrPickFlag)) And (wstrScanSerialNo <> "999999")) Then
                            ' A serial scan that hits an already picked row returns -3, as in
                            ' fProcData4SRetry.
                            fProcData4SRetry2 = -3
                            Exit Function
                        End If

                        '配膳済みに更新する
                        KeyValues(1) = RTrim(wstrItemInCode)
                        ' Key for the scan update: the group key plus this row's ItemInCode and
                        ' PlanSerial.
                        KeyValues(2) = RTrim(wstrPlanSerial)
                        '更新キー生成
                        wstrKoumoku = ""
                        wstrKoumoku = Keys(0) + " = '" + fEscapeSql(KeyValues(0)) + "'"
                        wstrKoumoku = wstrKoumoku + " and " + Keys(1) + " = '" + fEscapeSql(KeyValues(1)) + "'"
                        wstrKoumoku = wstrKoumoku + " and " + Keys(2) + " = '" + fEscapeSql(KeyValues(2)) + "'"

                        affected_rows = dbClient.Execute("UPDATE PACKCJ SET PickFlag='7' WHERE " & wstrKoumoku)
                        wblnFound = True
                    ElseIf "5" = RTrim(wstrPickFlag) Then
                        '未配膳の部品を表示用に格納する
                        gastrctPPDispPart(wintCnt).initialize()
                        ' Only rows with PickFlag "5" that neither update branch took are listed,
                        ' so the row updated in this call never appears in the unpicked list.
                        gastrctPPDispPart(wintCnt).strID = RTrim(wstrItemInId)
                        Dim wstrItemInCodeDisp2 As String = RTrim(wstrItemInCodeDisp)
                        ' As in fProcData4SRetry, the display code keeps its first 12 characters,
                        ' but here CL and Z come from the row's ItemInCode (characters 11–12 and
                        ' 13) instead of the scan.
                        gastrctPPDispPart(wintCnt).strPartNoDisp = Mid(wstrItemInCodeDisp2, 1, 12)
                        Dim wstrItemInCode10 As String
                        wstrItemInCode10 = RTrim(Mid(wstrItemInCode, 1, 10))
                        gastrctPPDispPart(wintCnt).strCL = Mid(wstrItemInCode, 11, 2)
                        gastrctPPDispPart(wintCnt).strZ = Mid(wstrItemInCode, 13, 1)
                        gastrctPPDispPart(wintCnt).strSerial = RTrim(wstrSerialNo)
                        ' Counts the listed entries; the count becomes pintCnt on success.
                        wintCnt = wintCnt + 1
                    End If

                Else
                    Exit Do
                End If
                wstrCnt += 1
            Loop Until tmpStr.Count = wstrCnt

            '-----------------------
            '見つからない場合は異常終了
            If (wblnFound = False) And (pstrInput <> "NOUPDATE") Then
                ' NOUPDATE succeeds without any update. A scan or ZEROOK input that updated
                ' nothing returns -2.
                fProcData4SRetry2 = -2
                Exit Function
            End If

            'wintCntを呼び出し元pintCntに代入
            pintCnt = wintCnt

            '正常終了
            fProcData4SRetry2 = 0

        Catch ex As Exception
            sErrLog(gAppName, "fProcData4SRetry2", ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' PACKCPに指定された部品が存在するか否か？
    ''' </summary>
    ''' <param name="pstrItemCode"></param>
    ''' <param name="pstrKey"></param>
    ''' <param name="pstrTable"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fSearchPackCP2(ByVal pstrItemCode As String, ByVal pstrKey As String, ByVal pstrTable As List(Of Dictionary(Of String, String))) As Integer
        ' Searches an already fetched table without querying the database. Returns 0 when found,
        ' -2 when absent (also from an empty table), and -1 when an exception occurs, including a
        ' table of Nothing.
        fSearchPackCP2 = -1
        Try
            Dim tmpDic As New Dictionary(Of String, String)

            Dim wstrRet As String
            Dim wstrItemCode As String = ""
            ' Index into pstrTable; the loop ends when it equals Count.
            Dim wstrCnt As String = 0

            If pstrTable.Count <= 0 Then
                '存在しないキーの場合
                Return -2
            End If

            Do
                tmpDic = pstrTable(wstrCnt)
                wstrRet = Nothing
                If (tmpDic.TryGetValue("ItemCode", wstrRet)) Then
                    wstrItemCode = RTrim(wstrRet)
                End If

                ' Both sides are trimmed, so "AB  " matches "AB". Only the ItemCode column is
                ' compared, and pstrKey plays no part.
                If (RTrim(pstrItemCode) = RTrim(wstrItemCode)) Then
                    '存在するキーの場合
                    fSearchPackCP2 = 0
                    Exit Function
                End If
                ' Moves to the next row; after the last row the loop ends and the function returns
                ' -2.
                wstrCnt += 1
            Loop Until pstrTable.Count = wstrCnt

            '存在しないキーの場合
            fSearchPackCP2 = -2
        Catch ex As Exception
            sErrLog(gAppName, "fSearchPackCP2", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' 印刷種別取得
    ''' </summary>
    ''' <param name="pstrItemCode"></param>
    ''' <param name="pstrKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fGetPrintKind(ByVal pstrItemCode As String, ByVal pstrKey As String) As Integer

        fGetPrintKind = -1

        Dim wstrCnt As Integer = 0
        Dim wintPrintFlg As Integer
        Dim wintPrintSeigyo As Integer = 0

        wintPrintFlg = 0

        Try

        Catch ex As Exception
            sErrLog(gAppName, "fGetPrintKind", ex.ToString)
        End Try


    End Function

    ''' <summary>
    ''' PACKCJに指定された部品が存在するか否か？
    ''' </summary>
    ''' <param name="pstrItemCode"></param>
    ''' <param name="pstrKey"></param>
    ''' <param name="pstrTable"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fSearchPackCJ(ByVal pstrItemCode As String, ByVal pstrKey As String, ByVal pstrTable As List(Of Dictionary(Of String, String))) As Integer

        Dim Keys(2) As String
        Dim KeyValues(2) As String

        ' Same return codes as fSearchPackCP2: 0 when found, -2 when absent or empty, and -1 on an
        ' exception.
        fSearchPackCJ = -1

        Try
            Dim tmpDic As New Dictionary(Of String, String)
            '扱いやすい変数に格納
            Dim wstrRet As String
            Dim wstrItemCode As String = ""
            Dim wstrCnt As Integer = 0

            ' An empty table returns -2 before the Do loop, which would otherwise read index 0.
            If pstrTable.Count <= 0 Then
                '存在しないキーの場合
                Return -2
            End If
            Do

                tmpDic = pstrTable(wstrCnt)

                wstrRet = Nothing
                '項目取得
                If (tmpDic.TryGetValue("ItemCode", wstrRet)) Then
                    wstrItemCode = RTrim(wstrRet)
                End If

                ' Trims both sides and compares ItemCode only, like fSearchPackCP2; the first
                ' equal row returns 0.
                If (RTrim(pstrItemCode) = RTrim(wstrItemCode)) Then
                    '存在するキーの場合
                    fSearchPackCJ = 0
                    Exit Function

                End If

                ' After the last row the loop ends and the result is -2.
                wstrCnt = wstrCnt + 1

            Loop Until (pstrTable.Count = wstrCnt)
            '存在しないキーの場合
            fSearchPackCJ = -2

        Catch ex As Exception
            sErrLog(gAppName, "fSearchPackCJ", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' エラーログ用のデータを整形する
    ''' </summary>
    ''' <param name="pstrErrorCode"></param>
    ''' <param name="pstrErrorFile"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function fEditErrorInfo(ByVal pstrErrorCode As String, ByVal pstrErrorFile As String) As String
        ' Each part is padded to 14 characters but not cut: "E01" and "A.DAT" give "E01" plus 11
        ' spaces, "A.DAT" plus 9 spaces, then "    Push 1". A Nothing argument throws, and nothing
        ' here catches it.
        fEditErrorInfo = pstrErrorCode.PadRight(14) + pstrErrorFile.PadRight(14) & "    Push 1"
    End Function

    ''' <summary>
    ''' SQL文字列リテラル用に単一引用符を二重化する
    ''' </summary>
    ''' <param name="pstrValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fEscapeSql(ByVal pstrValue As String) As String
        ' Nothing is returned as is; in the string concatenations that use this result, Nothing
        ' acts as an empty string.
        If pstrValue Is Nothing Then
            Return pstrValue
        End If
        ' Doubles each single quote so that the value stays inside its quoted literal: O'Neil
        ' becomes O''Neil.
        Return pstrValue.Replace("'", "''")
    End Function

#End Region

End Module

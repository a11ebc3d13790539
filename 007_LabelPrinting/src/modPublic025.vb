''********************************************************************************
''　予備ロジック関連モジュール３
''
''　概要　:　【５０００】ハンディーソフト
''
'''********************************************************************************
''********************************************************************************
Option Strict Off
Option Explicit On

Imports LabelPrinting.modConstCALNOREX
Imports LabelPrinting.modPublic
Imports LabelPrinting.modPublic015
Imports LabelPrinting.modPublicCALNOREX
Imports System.Math
Imports BTClientLib.BtrieveDbClient

''' <summary>
''' Looks up, records and updates pack-scanning data in the PACKCP, PACKCJ, STOCK, LOCATION and
''' PACKPLAN tables by building SQL text from fixed-width key values and sending it through
''' dbClient. The search and check functions page through the pack rows of the current carton and
''' copy the chosen row into the global display structures, which the later checks and writes read
''' back. fUpdProc drives one recording step in a fixed order: fMakePackCJ writes a result row, the
''' pack row is deleted, the results are reopened, and then fUpdateStock and fUpdateLocation change
''' status and quantity through fGetStockStatus and fUpdStock. Most keys come from row 0 of the
''' shared buffers tmpStrCP, tmpStrSTOCK and tmpStrCJ and from the global gstrct structures, so
''' those must be loaded before these calls, and every query in this module overwrites tmpStr.
''' Results are integer codes, 0 for success and -1 for failure unless a function documents other
''' values, and caught exceptions are logged through sErrLog.
''' </summary>
Module modPublic025
    ''' <summary>
    ''' Database client that carries every query and update in this module. As the callers use it,
    ''' Query returns the rows as a list of field-name-to-value dictionaries and Execute returns a
    ''' count of affected rows. No call in this module sets it.
    ''' </summary>
    Private dbClient As BTClientLib.BtrieveDbClient
    ''' <summary>
    ''' This holds the result of the latest Query in this module, and each query replaces it. A row
    ''' needed later must be read out before the next query runs.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count from the latest Execute. Every caller in this module treats 0 as failure.
    ''' </summary>
    Private affected_rows As Integer

    '文字列リテラル用に引用符を二重化する
    Private Function fSqlStr(ByVal pstrValue As String) As String
        If pstrValue Is Nothing Then
            Return ""
        End If
        ' Doubling single quotes lets the value sit inside a quoted SQL literal, e.g. AB'C becomes
        ' AB''C. Nothing becomes an empty string, so callers need no null check.
        Return pstrValue.Replace("'", "''")
    End Function

    '********************************************************************************
    '機能:在庫データ妥当性チェック関数
    '
    '機能説明:在庫データについて、現品・棚番から存在チェックを行い、妥当性チェック
    '　　　　　の判断基準とするステータスを返す。
    '
    '戻り値:0:該当在庫データあり（棚番一致）
    '　　　 1:該当在庫データあり（出庫中）
    '　　　 2:該当在庫データあり
    '　　　 3:該当在庫データあり（棚番不一致）
    '　　　 4:該当データなし
    '　　　-1:ファンクションエラー
    '********************************************************************************
    Public Function fCheckStock(ByVal pstrSerial As String, Optional ByVal pintFlag As Integer = 0) As Integer
        ' Builds an eight-key STOCK look-up and classifies row 0 of the result. The keys are the
        ' collection type, customer, center, Bhk, allocated item and serial. Return codes: 1 for
        ' status "7" unless pintFlag is 2; 2 for any status other than "3", "4", "5" and "7"; 0 or
        ' 3 according to whether the stored location equals the display location; 4 when no row is
        ' returned or a trimmed key differs.
        Dim tmpSQL As String
        ' strSqlFields holds column names and strFieldValue holds their values under the same
        ' index 0–7. The same pairs build the WHERE clause and are compared again with the
        ' returned row, so a key added here must go into both places.
        Dim strSqlFields(7) As String
        Dim strFieldValue(7) As String

        Dim strValue As String
        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strItemid As String
        Dim strItemCode As String
        Dim strLocation As String
        Dim strZaikoStatus As String
        Dim strSerialNo As String

        Dim recData As Dictionary(Of String, String)


        ' -1 remains only when an exception is caught.
        fCheckStock = -1

        '在庫マスタ抽出キー情報の編集（仮）
        '「仮」とは　ステータスのフィールドを省いたという意味
        strSqlFields(0) = "PicsType"
        ' Seven of the eight keys come from the globals gstrctKDHT, gstrctCALNOREX and
        ' gstrctPPDispPart; only the serial comes from the argument. These globals must already
        ' describe the item being checked. fSearchPackCP is one function that fills
        ' gstrctPPDispPart.strItemInID, strItemInCode and strLocation from the row it shows.
        strFieldValue(0) = gstrctKDHT.strPackType                               '集配区分
        strSqlFields(1) = "Cstmid"
        strFieldValue(1) = gstrctKDHT.strCstmid                                 '顧客ＩＤ
        strSqlFields(2) = "CstmCode"
        strFieldValue(2) = gstrctKDHT.strCstmCode                               '顧客コード
        strSqlFields(3) = "CenterCode"
        strFieldValue(3) = gstrctCALNOREX.strCenterCode                             'センターコード
        strSqlFields(4) = "Bhk"
        strFieldValue(4) = gstrctCALNOREX.strBhk                                    '番識別区分
        strSqlFields(5) = "Itemid"
        strFieldValue(5) = gstrctPPDispPart.strItemInID                         '商品ID（引当済みID）
        strSqlFields(6) = "ItemCode"
        strFieldValue(6) = gstrctPPDispPart.strItemInCode                       '商品コード（引当済みコード）
        strSqlFields(7) = "SerialNo"
        ' A serial of Nothing is sent by fSqlStr as an empty literal. In the comparison below,
        ' RTrim turns it into an empty string.
        strFieldValue(7) = pstrSerial                                           '機器シリアル

        ' The key values go into the SQL exactly as held, without RTrim, each one quoted and
        ' passed through fSqlStr. The check after the read compares trimmed values, so a row
        ' returned for these keys is accepted only if its trimmed fields equal the trimmed keys.
        Try
            '在庫マスタ抽出キー情報の編集
            '検索用テンポラリー文字列の初期化
            tmpSQL = ""
            'SQL文の編成
            tmpSQL = strSqlFields(0) & " = '" & fSqlStr(strFieldValue(0)) & "' and "
            tmpSQL = tmpSQL & strSqlFields(1) & " = '" & fSqlStr(strFieldValue(1)) & "' and "
            tmpSQL = tmpSQL & strSqlFields(2) & " = '" & fSqlStr(strFieldValue(2)) & "' and "
            tmpSQL = tmpSQL & strSqlFields(3) & " = '" & fSqlStr(strFieldValue(3)) & "' and "
            tmpSQL = tmpSQL & strSqlFields(4) & " = '" & fSqlStr(strFieldValue(4)) & "' and "
            tmpSQL = tmpSQL & strSqlFields(5) & " = '" & fSqlStr(strFieldValue(5)) & "' and "
            tmpSQL = tmpSQL & strSqlFields(6) & " = '" & fSqlStr(strFieldValue(6)) & "' and "
            tmpSQL = tmpSQL & strSqlFields(7) & " = '" & fSqlStr(strFieldValue(7)) & "'"

            'データ抽出
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & tmpSQL)

            ' The query result has replaced tmpStr at this point. recData starts as an empty
            ' dictionary, so the TryGetValue calls below are valid even when nothing came back.
            recData = New Dictionary(Of String, String)
            ' An empty result leaves recData empty, so every field read below stays vbNullString.
            If tmpStr IsNot Nothing AndAlso tmpStr.Count > 0 Then
                ' Only the first returned row is examined, even when the query returns several
                ' rows.
                recData = tmpStr(0)
            End If

            ' Every field starts as vbNullString. A field that is missing from the row stays that
            ' way, and RTrim of it gives an empty string. Such a field therefore matches only a
            ' key that is empty after trimming.
            strValue = vbNullString
            strPicsType = vbNullString
            strCstmid = vbNullString
            strCstmCode = vbNullString
            strCenterCode = vbNullString
            strBhk = vbNullString
            strLocation = vbNullString
            strItemid = vbNullString
            strItemCode = vbNullString
            strZaikoStatus = vbNullString
            strSerialNo = vbNullString

            'データ取得成功の場合はデータの取り出し
            If recData.TryGetValue("PicsType", strValue) Then
                ' Each stored value is right-trimmed, so trailing blanks in a padded field do not
                ' affect the key comparisons or the location check below.
                strPicsType = RTrim(strValue)
            End If
            If recData.TryGetValue("Cstmid", strValue) Then
                strCstmid = RTrim(strValue)
            End If
            If recData.TryGetValue("CstmCode", strValue) Then
                strCstmCode = RTrim(strValue)
            End If
            If recData.TryGetValue("CenterCode", strValue) Then
                strCenterCode = RTrim(strValue)
            End If
            If recData.TryGetValue("Bhk", strValue) Then
                strBhk = RTrim(strValue)
            End If
            If recData.TryGetValue("Location", strValue) Then
                strLocation = RTrim(strValue)
            End If
            If recData.TryGetValue("Itemid", strValue) Then
                strItemid = RTrim(strValue)
            End If
            If recData.TryGetValue("ItemCode", strValue) Then
                strItemCode = RTrim(strValue)
            End If

            ' ZaikoStatus is not part of the WHERE clause. It is read only to choose the return
            ' code once all eight keys have matched.
            If recData.TryGetValue("ZaikoStatus", strValue) Then
                strZaikoStatus = RTrim(strValue)
            End If

            If recData.TryGetValue("SerialNo", strValue) Then
                strSerialNo = RTrim(strValue)
            End If

            '該当データに対してのステータスチェック
            If RTrim(strFieldValue(0)) = RTrim(strPicsType) Then
                ' The nested tests repeat the eight WHERE keys on trimmed values. A row that fails
                ' any one of them falls through to code 4, the same as no row at all.
                If RTrim(strFieldValue(1)) = RTrim(strCstmid) Then
                    If RTrim(strFieldValue(2)) = RTrim(strCstmCode) Then
                        If RTrim(strFieldValue(3)) = RTrim(strCenterCode) Then
                            If RTrim(strFieldValue(4)) = RTrim(strBhk) Then
                                If RTrim(strFieldValue(5)) = RTrim(strItemid) Then
                                    If RTrim(strFieldValue(6)) = RTrim(strItemCode) Then
                                        If RTrim(strFieldValue(7)) = RTrim(strSerialNo) Then
                                            ' Status 7 returns 1 at once unless pintFlag is 2.
                                            ' With pintFlag = 2 the record goes on to the
                                            ' location check.
                                            If "7" = RTrim(strZaikoStatus) And pintFlag <> 2 Then
                                                ' Example: status "7" with pintFlag 0 or 1 returns 1
                                                ' here. The same status with pintFlag 2 is handled
                                                ' by the two tests below.
                                                fCheckStock = 1
                                                Exit Function
                                            End If
                                            ' In Visual Basic And binds tighter than Or, so this
                                            ' reads (status is not 3, 4, 5 or 7) Or (status is 7
                                            ' and pintFlag <> 2).
                                            If Not ("3" = RTrim(strZaikoStatus)) And Not ("4" = RTrim(strZaikoStatus)) _
                                                And Not ("5" = RTrim(strZaikoStatus)) And Not ("7" = RTrim(strZaikoStatus)) Or ("7" = RTrim(strZaikoStatus)) And pintFlag <> 2 Then
                                                ' Example: status "1" returns 2 whatever pintFlag
                                                ' is. Statuses "3", "4" and "5" skip this test, and
                                                ' so does "7" when pintFlag is 2, which leaves the
                                                ' location check.
                                                fCheckStock = 2
                                                Exit Function
                                            End If
                                            '棚番チェック
                                            If gstrctPPDispPart.strLocation = RTrim(strLocation) Then
                                                ' The stored location is trimmed but
                                                ' gstrctPPDispPart.strLocation is used as held.
                                                ' After fSearchPackCP has stored it trimmed, a
                                                ' display location "AB123" against a stored "AB123
                                                ' " gives 0.
                                                fCheckStock = 0
                                                Exit Function
                                            Else
                                                ' A matching record at another location gives 3.
                                                ' Example: display location "AB123" against a stored
                                                ' "CD456".
                                                fCheckStock = 3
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
            ' Reached when no row was found or a key differed.
            fCheckStock = 4

        Catch ex As Exception
            ' After logging, the function keeps the -1 it was given at entry.
            Call sErrLog(gAppName, "fCheckStock", ex.ToString)
        End Try
    End Function


    '********************************************************************************
    '機能　:取消分在庫データチェック関数
    '
    '戻り値:0
    '
    '********************************************************************************
    Public Function fCheckDScan(ByVal pstrSerial As Object) As Integer
    End Function

    '********************************************************************************
    '機能:荷物データ、ページ送り関数
    '
    '機能説明:商品グループ・カートン番号をキーに荷物データを検索し、指定方向の
    '　　　　　カートンへ送りながら表示用の項目を設定する。
    '
    '戻り値:0:該当データ有り
    '　　　-1:該当データ無し、ファンクションエラー
    '　　　-2:次の該当データ無し
    '
    '********************************************************************************
    Public Function fSearchPackCP(Optional ByVal pintDirection As Integer = 0) As Object
        ' Pages through PACKCP one carton at a time. A carton's item code is the first 20
        ' characters of gstrctCALNOREX.strItemGr followed by a 5-digit carton number. Carton
        ' numbers run from characters 21–25 to characters 26–30 of the same group string. The row
        ' at position gstrctCALNOREX.intIndex of the current carton is copied into gstrctPPDisp
        ' and gstrctPPDispPart. If that row does not exist, the carton number is stepped in
        ' pintDirection, and when the range is used up a group-wide search runs. The result is an
        ' Integer boxed in an Object.
        Dim intIndex As Integer
        Dim tmpSQL As String
        Dim bFound As Boolean
        Dim strItemIDWK As String
        Dim strPartNoDisp As String
        ' These are the seven PACKCP key columns, in the same order as in SortPackCarton and
        ' fCheckDelivery: group, item code, three sort locations, allocated item code and
        ' temporary serial. Index i of strSqlFields pairs with index i of strFieldValue.
        Dim strSqlFields(6) As String
        Dim strFieldValue(6) As String
        Dim strDispItem As String
        Dim strLctn As String
        ' intCntKey walks the rows of the carton result and intCntKey2 walks the rows of the
        ' group-wide result. Both are reset before their query's rows are read.
        Dim intCntKey As Integer
        Dim intCntKey2 As Integer
        Dim intCnt As Integer
        Dim recData As Dictionary(Of String, String)
        ' recData holds the current row of the carton search and recData2 the current row of the
        ' group-wide search.
        Dim recData2 As Dictionary(Of String, String)

        Dim strItemGr As String
        Dim strItemCode As String
        Dim strStockLctn As String
        Dim strItemID As String
        Dim strItemInID As String
        Dim strItemInCode As String
        Dim strItemInCodeDisp As String
        Dim strPlanSerial As String
        Dim strBunkatuJ As String

        ' The variables ending in 2 receive the same fields from the group-wide result as the
        ' first set receives from the carton result.
        Dim strItemGr2 As String
        Dim strItemCode2 As String
        Dim strStockLctn2 As String
        Dim strItemID2 As String
        Dim strItemInID2 As String
        Dim strItemInCode2 As String
        Dim strItemInCodeDisp2 As String
        Dim strPlanSerial2 As String
        Dim strBunkatuJ2 As String

        ' The function stays at -1 on an exception or when the first carton query is empty. 0
        ' means a row was shown, and -2 means nothing was found.
        fSearchPackCP = -1
        ' The carton number on entry. A different carton number on exit raises bNextCarton.
        Dim strOldCrtnNo As String = gstrctPPDisp.strCrtnNo

        'キー情報の編集
        strSqlFields(0) = "ItemGr"
        ' The column names are set once. Only the values in strFieldValue change between the
        ' carton passes and the group-wide search.
        strSqlFields(1) = "ItemCode"
        strSqlFields(2) = "SortLctn1"
        strSqlFields(3) = "SortLctn2"
        strSqlFields(4) = "SortLctn3"
        strSqlFields(5) = "ItemInCode"
        strSqlFields(6) = "TempSerial"

        ' bFound guards both the carton loop and its inner row loop. Once a row has been shown,
        ' both loops end and nothing after them overwrites the display fields.
        bFound = False

        Try
            'カートン単位で該当データを検索
            Do While Not bFound
                ' The keys are rebuilt on every pass because the carton number in
                ' gstrctPPDisp.strCrtnNo changes between passes.
                strFieldValue(0) = gstrctCALNOREX.strItemGr
                ' Example: for carton "00002", the key is the first 20 characters of the group
                ' string followed by "00002", 25 characters in all.
                strFieldValue(1) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
                ' The remaining key fields are compared against blanks of their fixed widths: 5,
                ' 5, 5, 30 and 6. Changing a width here must match the field length in PACKCP.
                strFieldValue(2) = Space(5)
                strFieldValue(3) = Space(5)
                strFieldValue(4) = Space(5)
                strFieldValue(5) = Space(30)
                strFieldValue(6) = Space(6)

                ' The clause has no leading "and"; each later key adds " and column = 'value'".
                tmpSQL = ""

                'SQL文の編成
                tmpSQL = strSqlFields(0) & " = '" & fSqlStr(strFieldValue(0)) & "'"
                ' Values go through fSqlStr and are quoted. The blank sort and serial keys are
                ' sent with their full widths.
                tmpSQL = tmpSQL & " and " & strSqlFields(1) & " = '" & fSqlStr(strFieldValue(1)) & "'"
                tmpSQL = tmpSQL & " and " & strSqlFields(2) & " = '" & fSqlStr(strFieldValue(2)) & "'"
                tmpSQL = tmpSQL & " and " & strSqlFields(3) & " = '" & fSqlStr(strFieldValue(3)) & "'"
                tmpSQL = tmpSQL & " and " & strSqlFields(4) & " = '" & fSqlStr(strFieldValue(4)) & "'"
                tmpSQL = tmpSQL & " and " & strSqlFields(5) & " = '" & fSqlStr(strFieldValue(5)) & "'"
                tmpSQL = tmpSQL & " and " & strSqlFields(6) & " = '" & fSqlStr(strFieldValue(6)) & "'"

                ' This query replaces tmpStr, so any earlier result held there is lost.
                tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & tmpSQL)

                ' The per-row fields are reset once per carton, not once per row. Within one
                ' carton, a row that lacks a field keeps the previous row's value for it.
                recData = New Dictionary(Of String, String)
                strItemGr = ""
                strItemCode = ""
                strStockLctn = ""
                strItemID = ""
                strItemInID = ""
                strItemInCode = ""
                strItemInCodeDisp = ""
                strPlanSerial = ""
                strBunkatuJ = ""
                ' Both counters start at 0 for each carton. The first row of every carton is
                ' therefore position 0 when compared with gstrctCALNOREX.intIndex.
                intCntKey = 0
                intIndex = 0

                ' An empty result for the current carton goes on to the next carton or the
                ' group-wide search, as a row of another carton does.
                If tmpStr.Count > 0 Then
                    ' The inner loop reads the rows in the order the query returned them and stops
                    ' at the first row that is shown.
                    Do While Not bFound
                        ' intCntKey and intIndex advance together, so position n in the carton
                        ' result is row n of tmpStr.
                        recData = tmpStr(intCntKey)

                        ' strValue is declared inside the loop, but every TryGetValue below sets
                        ' it before use.
                        Dim strValue As String = Nothing

                        If recData.TryGetValue("ItemGr", strValue) Then
                            strItemGr = RTrim(strValue)
                        End If
                        If recData.TryGetValue("ItemCode", strValue) Then
                            strItemCode = RTrim(strValue)
                        End If
                        If recData.TryGetValue("StockLctn", strValue) Then
                            strStockLctn = RTrim(strValue)
                        End If
                        If recData.TryGetValue("ItemID", strValue) Then
                            strItemID = RTrim(strValue)
                        End If
                        If recData.TryGetValue("ItemInID", strValue) Then
                            strItemInID = RTrim(strValue)
                        End If
                        If recData.TryGetValue("ItemInCode", strValue) Then
                            strItemInCode = RTrim(strValue)
                        End If
                        If recData.TryGetValue("ItemInCodeDisp", strValue) Then
                            strItemInCodeDisp = RTrim(strValue)
                        End If
                        If recData.TryGetValue("PlanSerial", strValue) Then
                            strPlanSerial = RTrim(strValue)
                        End If
                        If recData.TryGetValue("BunkatuJ", strValue) Then
                            strBunkatuJ = RTrim(strValue)
                        End If

                        '商品グループ・商品コードが変わったら終了
                        If Not (strFieldValue(0) = RTrim(strItemGr) And strFieldValue(1) = RTrim(strItemCode)) Then
                            ' strFieldValue(0) and strFieldValue(1) are compared untrimmed with
                            ' trimmed row values. A group string with trailing blanks therefore
                            ' never matches, and the row loop ends at once.
                            Exit Do
                        End If

                        '表示位置のデータを設定
                        If intIndex = gstrctCALNOREX.intIndex Then
                            ' Example: with gstrctCALNOREX.intIndex = 2, rows 0 and 1 are passed
                            ' over and row 2 is shown. If the carton has only two rows, the loop
                            ' ends with no match and the carton number moves on.
                            gstrctPPDisp.strItemCode = RTrim(strItemCode)
                            ' The carton number is taken from characters 21–25 of the trimmed item
                            ' code, the same part that was appended to the group prefix to build
                            ' the key.
                            gstrctPPDisp.strCrtnNo = Mid(RTrim(strItemCode), 21, 5)
                            strLctn = strStockLctn
                            strDispItem = strLctn.PadRight(5, " "c)
                            ' The location is stored trimmed. fCheckStock later compares it with
                            ' the trimmed location of the STOCK record to choose between codes 0
                            ' and 3.
                            gstrctPPDispPart.strLocation = RTrim(strStockLctn)
                            ' The location splits into its first 2 characters and the rest, e.g.
                            ' "AB123" gives "AB" and "123".
                            gstrctPPDispPart.strLocation1 = RTrim(Mid(strStockLctn, 1, 2))
                            gstrctPPDispPart.strLocation2 = RTrim(Mid(strStockLctn, 3))
                            ' ItemID, ItemInID and ItemInCode are kept trimmed. fCheckStock uses
                            ' ItemInID and ItemInCode as its item keys.
                            gstrctPPDispPart.strID = RTrim(strItemID)
                            gstrctPPDispPart.strItemCode = RTrim(strItemCode)
                            gstrctPPDispPart.strItemInID = RTrim(strItemInID)
                            gstrctPPDispPart.strItemInCode = RTrim(strItemInCode)
                            strDispItem = strDispItem & gstrctPPDispPart.strItemInCode
                            strPartNoDisp = RTrim(strItemInCodeDisp)
                            ' The display part number is cut to 12 characters. CL is characters
                            ' 11–12 of the allocated item code and Z is character 13.
                            gstrctPPDispPart.strPartNoDisp = Mid(strPartNoDisp, 1, 12)
                            gstrctPPDispPart.strCL = RTrim(Mid(strItemInCode, 11, 2))
                            gstrctPPDispPart.strZ = RTrim(Mid(strItemInCode, 13, 1))
                            ' strSerial becomes the display serial that fMakePackCJ writes in
                            ' every mode except 0, 1 and 3. strPackQty receives the pack row's
                            ' BunkatuJ.
                            gstrctPPDispPart.strSerial = RTrim(strPlanSerial)
                            gstrctPPDispPart.strPackQty = RTrim(strBunkatuJ)
                            bFound = True
                        End If

                        ' intIndex advances for every row of the carton, shown or not. A
                        ' gstrctCALNOREX.intIndex at or beyond the carton's row count finds
                        ' nothing in this carton.
                        intIndex = intIndex + 1
                        intCntKey = intCntKey + 1
                        ' The row loop also ends after the last returned row, so a short result
                        ' never reads past its end.
                        If tmpStr.Count = intCntKey Then
                            Exit Do
                        End If
                    Loop
                End If

                ' A shown row ends the carton loop before the stepping code below runs. The carton
                ' number taken from the shown row is therefore kept.
                If bFound Then
                    Exit Do
                End If

                '次（前）のカートンへ
                If pintDirection = G_CONST_DIR_GOFORWARD And gstrctPPDisp.strCrtnNo < Mid(gstrctCALNOREX.strItemGr, 26, 5) Then
                    ' Step to the next carton and pad it back to 5 digits, e.g. "00009" becomes
                    ' "00010". A carton number that is not numeric makes CInt throw. The Catch
                    ' logs it and the function returns -1.
                    gstrctPPDisp.strCrtnNo = CStr(CInt(gstrctPPDisp.strCrtnNo) + 1).PadLeft(5, "0"c)
                    ' Each new carton is searched from position 0, its first row.
                    gstrctCALNOREX.intIndex = 0
                ElseIf pintDirection = G_CONST_DIR_GOBACKWARD And gstrctPPDisp.strCrtnNo > Mid(gstrctCALNOREX.strItemGr, 21, 5) Then
                    ' Stepping backward uses the same padding. Example: "00010" becomes "00009".
                    ' The lower bound is characters 21–25 of the group string.
                    gstrctPPDisp.strCrtnNo = CStr(CInt(gstrctPPDisp.strCrtnNo) - 1).PadLeft(5, "0"c)
                    gstrctCALNOREX.intIndex = 0
                Else
                    ' This branch is reached for any other direction, and also when a forward or
                    ' backward step is already at the end of its range. The index is reset to 0
                    ' and the group-wide search below follows.
                    gstrctCALNOREX.intIndex = 0
                    Exit Do
                End If
            Loop

            ' bNextCarton is only ever set True in this function, never cleared. It stays True
            ' until something else resets it.
            If bFound Then
                ' Example: entered at carton "00002" and shown from "00003", the flag is raised. A
                ' row shown from the entry carton leaves the flag as it was.
                If gstrctPPDisp.strCrtnNo <> strOldCrtnNo Then
                    gstrctPPDispPart.bNextCarton = True
                End If
                ' 0 is returned only after a row has been copied into the display structures.
                fSearchPackCP = 0
                Exit Function
            End If

            '商品グループ全体から再検索
            strFieldValue(0) = gstrctCALNOREX.strItemGr
            ' Direction 2 searches again within the current carton code. Other directions search
            ' the whole group with a blank item code.
            If pintDirection = 2 Then
                strFieldValue(1) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
            Else
                strFieldValue(1) = Space(30)
            End If
            ' The remaining five keys keep the same blank widths as in the carton search.
            strFieldValue(2) = Space(5)
            strFieldValue(3) = Space(5)
            strFieldValue(4) = Space(5)
            strFieldValue(5) = Space(30)
            strFieldValue(6) = Space(6)
            ' The row taken from the group-wide result is treated as position 0.
            gstrctCALNOREX.intIndex = 0

            ' The loop joins the same seven keys as the carton search. The first key gets no
            ' leading "and", and index intCnt − 1 maps the counter 1–7 onto the arrays 0–6.
            For intCnt = 1 To 7
                If intCnt = 1 Then
                    tmpSQL = strSqlFields(intCnt - 1) & " = '" & fSqlStr(strFieldValue(intCnt - 1)) & "'"
                Else
                    tmpSQL = tmpSQL & " and " & strSqlFields(intCnt - 1) & " = '" & fSqlStr(strFieldValue(intCnt - 1)) & "'"
                End If
            Next

            ' The group-wide result replaces tmpStr as well.
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & tmpSQL)

            ' The fields of the second set are cleared once before the group-wide rows are read.
            recData2 = New Dictionary(Of String, String)
            strItemGr2 = ""
            strItemCode2 = ""
            strStockLctn2 = ""
            strItemID2 = ""
            strItemInID2 = ""
            strItemInCode2 = ""
            strItemInCodeDisp2 = ""
            strPlanSerial2 = ""
            strBunkatuJ2 = ""
            intCntKey2 = 0

            ' An empty group-wide result leaves bFound False, and the function returns -2.
            If tmpStr.Count > 0 Then
                Do While Not bFound
                    ' intCntKey2 starts at 0, so row 0 is the first row tested. With bFound set on
                    ' it, it is also the only row shown.
                    recData2 = tmpStr(intCntKey2)

                    Dim strValue As String = Nothing

                    If recData2.TryGetValue("ItemGr", strValue) Then
                        strItemGr2 = RTrim(strValue)
                    End If
                    If recData2.TryGetValue("ItemCode", strValue) Then
                        strItemCode2 = RTrim(strValue)
                    End If
                    If recData2.TryGetValue("StockLctn", strValue) Then
                        strStockLctn2 = RTrim(strValue)
                    End If
                    If recData2.TryGetValue("ItemID", strValue) Then
                        strItemID2 = RTrim(strValue)
                    End If
                    If recData2.TryGetValue("ItemInID", strValue) Then
                        strItemInID2 = RTrim(strValue)
                    End If
                    If recData2.TryGetValue("ItemInCode", strValue) Then
                        strItemInCode2 = RTrim(strValue)
                    End If
                    If recData2.TryGetValue("ItemInCodeDisp", strValue) Then
                        strItemInCodeDisp2 = RTrim(strValue)
                    End If
                    If recData2.TryGetValue("PlanSerial", strValue) Then
                        strPlanSerial2 = RTrim(strValue)
                    End If
                    If recData2.TryGetValue("BunkatuJ", strValue) Then
                        strBunkatuJ2 = RTrim(strValue)
                    End If

                    ' Keep the row if (pintDirection <> 2 and the group matches) or (the group and
                    ' item code both match), because And binds tighter than Or. In direction 2 the
                    ' row must therefore belong to the same carton code that was searched. Any
                    ' other direction takes the first row of the group.
                    If Not (pintDirection <> 2 And strFieldValue(0) = RTrim(strItemGr2) Or strFieldValue(0) = RTrim(strItemGr2) And strFieldValue(1) = RTrim(strItemCode2)) Then
                        ' A first row that fails the test ends the search with nothing shown, and
                        ' the function returns -2.
                        Exit Do
                    End If

                    ' The display fields are filled in the same way as in the carton search, so
                    ' callers see the same layout whichever search found the row.
                    gstrctPPDisp.strItemCode = RTrim(strItemCode2)
                    ' The carton number comes from the found row and can be any carton of the
                    ' group. bNextCarton is then raised when it differs from the carton on entry.
                    gstrctPPDisp.strCrtnNo = Mid(RTrim(strItemCode2), 21, 5)
                    strItemIDWK = strItemID2
                    strLctn = strStockLctn2
                    strDispItem = strLctn.PadRight(5, " "c)
                    gstrctPPDispPart.strLocation = RTrim(strStockLctn2)
                    gstrctPPDispPart.strLocation1 = RTrim(Mid(strStockLctn2, 1, 2))
                    gstrctPPDispPart.strLocation2 = RTrim(Mid(strStockLctn2, 3))
                    gstrctPPDispPart.strID = RTrim(strItemID2)
                    gstrctPPDispPart.strItemCode = RTrim(strItemCode2)
                    gstrctPPDispPart.strItemInID = RTrim(strItemInID2)
                    gstrctPPDispPart.strItemInCode = RTrim(strItemInCode2)
                    strDispItem = strDispItem & gstrctPPDispPart.strItemInCode
                    strPartNoDisp = RTrim(strItemInCodeDisp2)
                    ' The display part number is cut to 12 characters, as in the carton search.
                    gstrctPPDispPart.strPartNoDisp = Mid(strPartNoDisp, 1, 12)
                    gstrctPPDispPart.strCL = RTrim(Mid(strItemInCode2, 11, 2))
                    gstrctPPDispPart.strZ = RTrim(Mid(strItemInCode2, 13, 1))
                    gstrctPPDispPart.strSerial = RTrim(strPlanSerial2)
                    gstrctPPDispPart.strPackQty = RTrim(strBunkatuJ2)
                    ' Setting bFound ends the loop at its next top test. So only the first
                    ' returned row is shown, and gstrctCALNOREX.intIndex has been reset to 0 to match
                    ' that row.
                    bFound = True

                    intCntKey2 = intCntKey2 + 1
                    ' The loop also stops after the last row of the group-wide result.
                    If tmpStr.Count = intCntKey2 Then
                        Exit Do
                    End If
                Loop
            End If

            ' A row found here gets the same success handling as a row found in the carton search:
            ' the carton-change flag and return code 0.
            If bFound Then
                If gstrctPPDisp.strCrtnNo <> strOldCrtnNo Then
                    gstrctPPDispPart.bNextCarton = True
                End If
                fSearchPackCP = 0
                Exit Function
            End If

            ' -2 means neither the carton-by-carton search nor the group-wide search found a row.
            ' Carton number and display fields keep their last values.
            fSearchPackCP = -2

        Catch ex As Exception
            ' After logging, the function returns -1. Display fields set before the exception keep
            ' their new values.
            Call sErrLog(gAppName, "fSearchPackCP", ex.ToString)
        End Try
    End Function

    '********************************************************************************
    '機能:パック実績データ作成関数
    '
    '機能説明:荷物データの項目を複写し、パック実績（現品）データを登録する。
    '　　　　　シリアル・数量・置き場所は分割区分（intZeroFlg）に従って設定する。
    '
    '戻り値:0:作成完了
    '　　　-1:ファンクションエラー
    '********************************************************************************
    Public Function fMakePackCJ(ByVal pstrKey As String, ByVal pstrKey2 As String, Optional ByVal intZeroFlg As Integer = 0) As Integer
        ' Inserts one PACKCJ row built from row 0 of tmpStrCP, with its serial taken from row 0 of
        ' tmpStrSTOCK in mode 0. intZeroFlg sets quantity, serial and location. Mode 0 copies
        ' BunkatuJ, the stock serial and the stock location. Modes 1 and 3 write quantity "00000"
        ' and location "?????", with a new serial (mode 1) or the planned serial (mode 3). Any
        ' other value copies BunkatuJ and the stock location and takes the display serial.
        Dim tmpSQL As String
        ' The two arrays run from 0 to 53, 54 columns in all. Name and value for one column share
        ' one index.
        Dim strSqlFields(53) As String                                              'パック実績登録項目（ＳＱＬのＦｉｅｌｄ名）
        Dim strFieldValue(53) As String                                             'パック実績登録値
        Dim intCntKey As Integer
        Dim tmpValue As String
        Dim strPickFlag As String
        Dim strPackQty As String
        Dim strScanDate As String
        Dim strUserNo As String
        Dim strScanTime As String
        Dim strSerial As String
        Dim strLctn As String

        ' Each s... variable holds one field copied from the pack row. It starts empty, so a field
        ' missing from the row is written as a single blank once the trailing space is added.
        Dim sBunkatuJ As String
        Dim sStockLctn As String
        Dim sPlanSerial As String
        Dim sTempSerial As String
        Dim sHandyNo As String
        Dim sPicsType As String
        Dim sCstmid As String
        Dim sCstmCode As String
        Dim sTrSectionId As String
        Dim sTrSection As String
        Dim sWKSumDate As String
        Dim sProductDate As String
        Dim sShift As String
        Dim sLine As String
        Dim sPackNo As String
        Dim sItemID As String
        Dim sItemGr As String
        Dim sItemCode As String
        Dim sItemMCode As String
        Dim sItemInID As String
        Dim sItemInCode As String
        Dim sPackQtyP As String
        Dim sCaseQty As String
        Dim sCenterCode As String
        Dim sBhk As String
        Dim sSortLctn1 As String
        Dim sSortLctn2 As String
        Dim sSortLctn3 As String
        Dim sPairLctn As String
        Dim sDisplayLctn As String
        Dim sPartID As String
        Dim sHosoYou As String
        Dim sHosoTan As String
        Dim sHosoZai As String
        Dim sInz As String
        Dim sSetDaisu As String
        Dim sPalLctn As String
        Dim sOffDate As String
        Dim sOffTime As String
        Dim sS6030 As String
        Dim sPartName As String
        Dim sItemCodeDisp As String
        Dim sItemInCodeDisp As String

        ' recData1 first holds the pack row and is then reused for the stock row. All pack fields
        ' are read before it is reassigned.
        Dim recData1 As Dictionary(Of String, String)

        ' The function stays at -1 on an exception or when the insert reports no affected row.
        fMakePackCJ = -1

        Try
            '事前データ準備
            recData1 = New Dictionary(Of String, String)

            ' The copy variables are cleared before the read, so no value from an earlier call can
            ' reach the inserted row.
            sBunkatuJ = ""
            sStockLctn = ""
            sPlanSerial = ""
            sTempSerial = ""
            sHandyNo = ""
            sPicsType = ""
            sCstmid = ""
            sCstmCode = ""
            sTrSectionId = ""
            sTrSection = ""
            sWKSumDate = ""
            sProductDate = ""
            sShift = ""
            sLine = ""
            sPackNo = ""
            sItemID = ""
            sItemGr = ""
            sItemCode = ""
            sItemMCode = ""
            sItemInID = ""
            sItemInCode = ""
            sPackQtyP = ""
            sCaseQty = ""
            sCenterCode = ""
            sBhk = ""
            sSortLctn1 = ""
            sSortLctn2 = ""
            sSortLctn3 = ""
            sPairLctn = ""
            sDisplayLctn = ""
            sPartID = ""
            sHosoYou = ""
            sHosoTan = ""
            sHosoZai = ""
            sInz = ""
            sSetDaisu = ""
            sPalLctn = ""
            sOffDate = ""
            sOffTime = ""
            sS6030 = ""
            sPartName = ""
            sItemCodeDisp = ""
            sItemInCodeDisp = ""
            tmpSQL = ""

            ' The result row is built only from the first row of tmpStrCP. When tmpStrCP is empty
            ' nothing is inserted, yet the function still returns 0.
            If tmpStrCP.Count > 0 Then
                ' Only row 0 is copied, even when tmpStrCP holds several rows.
                recData1 = tmpStrCP(0)

                Dim strValue As String = Nothing
                ' Each field is right-trimmed here, and one blank is added when it is written. A
                ' stored "AB   " is therefore written as "AB ".
                If recData1.TryGetValue("BunkatuJ", strValue) Then
                    sBunkatuJ = RTrim(strValue)
                End If
                If recData1.TryGetValue("StockLctn", strValue) Then
                    sStockLctn = RTrim(strValue)
                End If
                If recData1.TryGetValue("PlanSerial", strValue) Then
                    sPlanSerial = RTrim(strValue)
                End If
                If recData1.TryGetValue("TempSerial", strValue) Then
                    sTempSerial = RTrim(strValue)
                End If
                If recData1.TryGetValue("HandyNo", strValue) Then
                    sHandyNo = RTrim(strValue)
                End If
                If recData1.TryGetValue("PicsType", strValue) Then
                    sPicsType = RTrim(strValue)
                End If
                If recData1.TryGetValue("Cstmid", strValue) Then
                    sCstmid = RTrim(strValue)
                End If
                If recData1.TryGetValue("CstmCode", strValue) Then
                    sCstmCode = RTrim(strValue)
                End If
                If recData1.TryGetValue("TrSectionId", strValue) Then
                    sTrSectionId = RTrim(strValue)
                End If
                If recData1.TryGetValue("TrSection", strValue) Then
                    sTrSection = RTrim(strValue)
                End If
                If recData1.TryGetValue("WKSumDate", strValue) Then
                    sWKSumDate = RTrim(strValue)
                End If
                If recData1.TryGetValue("ProductDate", strValue) Then
                    sProductDate = RTrim(strValue)
                End If
                If recData1.TryGetValue("Shift", strValue) Then
                    sShift = RTrim(strValue)
                End If
                If recData1.TryGetValue("Line", strValue) Then
                    sLine = RTrim(strValue)
                End If
                If recData1.TryGetValue("PackNo", strValue) Then
                    sPackNo = RTrim(strValue)
                End If
                If recData1.TryGetValue("ItemID", strValue) Then
                    sItemID = RTrim(strValue)
                End If
                If recData1.TryGetValue("ItemGr", strValue) Then
                    sItemGr = RTrim(strValue)
                End If
                If recData1.TryGetValue("ItemCode", strValue) Then
                    sItemCode = RTrim(strValue)
                End If
                If recData1.TryGetValue("ItemMCode", strValue) Then
                    sItemMCode = RTrim(strValue)
                End If
                If recData1.TryGetValue("ItemInID", strValue) Then
                    sItemInID = RTrim(strValue)
                End If
                If recData1.TryGetValue("ItemInCode", strValue) Then
                    sItemInCode = RTrim(strValue)
                End If
                If recData1.TryGetValue("PackQtyP", strValue) Then
                    sPackQtyP = RTrim(strValue)
                End If

                If recData1.TryGetValue("CaseQty", strValue) Then
                    sCaseQty = RTrim(strValue)
                End If
                If recData1.TryGetValue("CenterCode", strValue) Then
                    sCenterCode = RTrim(strValue)
                End If
                If recData1.TryGetValue("Bhk", strValue) Then
                    sBhk = RTrim(strValue)
                End If
                If recData1.TryGetValue("SortLctn1", strValue) Then
                    sSortLctn1 = RTrim(strValue)
                End If
                If recData1.TryGetValue("SortLctn2", strValue) Then
                    sSortLctn2 = RTrim(strValue)
                End If
                If recData1.TryGetValue("SortLctn3", strValue) Then
                    sSortLctn3 = RTrim(strValue)
                End If
                If recData1.TryGetValue("PairLctn", strValue) Then
                    sPairLctn = RTrim(strValue)
                End If
                If recData1.TryGetValue("DisplayLctn", strValue) Then
                    sDisplayLctn = RTrim(strValue)
                End If
                ' PlanSerial and TempSerial are read a second time from the same row and get the
                ' same values.
                If recData1.TryGetValue("PlanSerial", strValue) Then
                    sPlanSerial = RTrim(strValue)
                End If
                If recData1.TryGetValue("TempSerial", strValue) Then
                    sTempSerial = RTrim(strValue)
                End If
                If recData1.TryGetValue("PartID", strValue) Then
                    sPartID = RTrim(strValue)
                End If
                If recData1.TryGetValue("HosoYou", strValue) Then
                    sHosoYou = RTrim(strValue)
                End If
                If recData1.TryGetValue("HosoTan", strValue) Then
                    sHosoTan = RTrim(strValue)
                End If
                If recData1.TryGetValue("HosoZai", strValue) Then
                    sHosoZai = RTrim(strValue)
                End If
                If recData1.TryGetValue("Inz", strValue) Then
                    sInz = RTrim(strValue)
                End If
                If recData1.TryGetValue("SetDaisu", strValue) Then
                    sSetDaisu = RTrim(strValue)
                End If
                If recData1.TryGetValue("PalLctn", strValue) Then
                    sPalLctn = RTrim(strValue)
                End If
                If recData1.TryGetValue("OffDate", strValue) Then
                    sOffDate = RTrim(strValue)
                End If
                If recData1.TryGetValue("OffTime", strValue) Then
                    sOffTime = RTrim(strValue)
                End If
                If recData1.TryGetValue("S6030", strValue) Then
                    sS6030 = RTrim(strValue)
                End If
                If recData1.TryGetValue("PartName", strValue) Then
                    sPartName = RTrim(strValue)
                End If
                If recData1.TryGetValue("ItemCodeDisp", strValue) Then
                    sItemCodeDisp = RTrim(strValue)
                End If
                If recData1.TryGetValue("ItemInCodeDisp", strValue) Then
                    sItemInCodeDisp = RTrim(strValue)
                End If

                tmpValue = ""
                ' The serial is taken from the first row of tmpStrSTOCK. Without a stock row
                ' tmpValue stays empty, and mode 0 then records no serial.
                If tmpStrSTOCK.Count > 0 Then
                    ' Row 0 of tmpStrSTOCK supplies only SerialNo. No other field of the inserted
                    ' row comes from the stock data.
                    recData1 = tmpStrSTOCK(0)

                    strValue = Nothing
                    tmpValue = ""
                    ' The stock serial is trimmed like the pack fields. In mode 0 it becomes
                    ' SerialNo of the result row.
                    If recData1.TryGetValue("SerialNo", strValue) Then
                        tmpValue = RTrim(strValue)
                    End If
                End If

                '分割区分による設定
                If intZeroFlg = 0 Then
                    ' Mode 0 records the pack row's BunkatuJ quantity, the stock serial and the
                    ' pack row's stock location.
                    strPackQty = sBunkatuJ
                    strSerial = tmpValue
                    strPickFlag = "7"
                    strLctn = sStockLctn
                ElseIf intZeroFlg = 1 Or intZeroFlg = 3 Then
                    ' Modes 1 and 3 record a zero quantity of five digits. fUpdProc skips the
                    ' location update for these two modes.
                    strPackQty = "00000"
                    If intZeroFlg = 3 Then
                        strSerial = sPlanSerial
                    Else
                        ' Mode 1 takes a new serial derived from the temporary serial, left-padded
                        ' with zeros to 6 characters, e.g. 42 becomes "000042". Mode 3 keeps the
                        ' planned serial.
                        strSerial = fGetNewSerialNo(sTempSerial).PadLeft(6, "0")
                    End If
                    strPickFlag = "7"
                    ' The literal "?????" replaces the stock location in the result row for modes
                    ' 1 and 3.
                    strLctn = "?????"
                Else
                    ' Every other mode, including 2 and 4, takes the serial from
                    ' gstrctPPDispPart.strSerial. fSearchPackCP fills that field from the shown
                    ' row's PlanSerial.
                    strPackQty = sBunkatuJ
                    strSerial = gstrctPPDispPart.strSerial
                    strPickFlag = "7"
                    strLctn = sStockLctn
                End If

                ' Scan date and time come from fgetDefaultDate and fgetDefaultTime with an empty
                ' argument. The user number comes from gstrctKDHT.
                strScanDate = fgetDefaultDate("")
                strScanTime = fgetDefaultTime("")
                strUserNo = gstrctKDHT.strUserNo

                '登録項目の設定
                strSqlFields(0) = "HandyNo"
                ' Every value is written with one trailing space. Reads in this module RTrim each
                ' field, so the extra space does not change their comparisons.
                strFieldValue(0) = sHandyNo & " "
                ' Each column name is set next to its value, so the index pairing that the INSERT
                ' loops depend on can be checked line by line.
                strSqlFields(1) = "PicsType"
                strFieldValue(1) = sPicsType & " "
                strSqlFields(2) = "Cstmid"
                strFieldValue(2) = sCstmid & " "
                strSqlFields(3) = "CstmCode"
                strFieldValue(3) = sCstmCode & " "
                strSqlFields(4) = "TrSectionId"
                strFieldValue(4) = sTrSectionId & " "
                strSqlFields(5) = "TrSection"
                strFieldValue(5) = sTrSection & " "
                strSqlFields(6) = "PickFlag"
                strFieldValue(6) = strPickFlag & " "
                strSqlFields(7) = "WKSumDate"
                strFieldValue(7) = sWKSumDate & " "
                strSqlFields(8) = "ProductDate"
                strFieldValue(8) = sProductDate & " "
                strSqlFields(9) = "Shift"
                strFieldValue(9) = sShift & " "
                strSqlFields(10) = "Line"
                strFieldValue(10) = sLine & " "
                strSqlFields(11) = "PackNo"
                strFieldValue(11) = sPackNo & " "
                strSqlFields(12) = "ItemID"
                strFieldValue(12) = sItemID & " "
                strSqlFields(13) = "ItemGr"
                strFieldValue(13) = sItemGr & " "
                strSqlFields(14) = "ItemCode"
                strFieldValue(14) = sItemCode & " "
                strSqlFields(15) = "ItemMCode"
                strFieldValue(15) = sItemMCode & " "
                strSqlFields(16) = "ItemCodeDisp"
                strFieldValue(16) = sItemCodeDisp & " "
                strSqlFields(17) = "ItemInID"
                strFieldValue(17) = sItemInID & " "
                strSqlFields(18) = "ItemInCode"
                strFieldValue(18) = sItemInCode & " "
                strSqlFields(19) = "ItemInCodeDisp"
                strFieldValue(19) = sItemInCodeDisp & " "
                strSqlFields(20) = "PackQtyP"
                strFieldValue(20) = sPackQtyP & " "
                strSqlFields(21) = "PackQtyJ"
                ' PackQtyJ gets the quantity chosen by the mode, while PackQtyP copies the pack
                ' row's value unchanged.
                strFieldValue(21) = strPackQty & " "
                strSqlFields(22) = "CaseQty"
                strFieldValue(22) = sCaseQty & " "
                strSqlFields(23) = "CenterCode"
                strFieldValue(23) = sCenterCode & " "
                strSqlFields(24) = "Bhk"
                strFieldValue(24) = sBhk & " "
                strSqlFields(25) = "SortLctn1"
                strFieldValue(25) = sSortLctn1 & " "
                strSqlFields(26) = "SortLctn2"
                strFieldValue(26) = sSortLctn2 & " "
                strSqlFields(27) = "SortLctn3"
                strFieldValue(27) = sSortLctn3 & " "
                strSqlFields(28) = "DisplayLctn"
                strFieldValue(28) = sDisplayLctn & " "
                strSqlFields(29) = "PairLctn"
                strFieldValue(29) = sPairLctn & " "
                strSqlFields(30) = "StockLctn"
                strFieldValue(30) = strLctn & " "
                ' With Option Strict Off the string "1" is converted, so this is the same test as
                ' intZeroFlg = 1. Only mode 1 writes the new serial into PlanSerial. Every other
                ' mode copies the pack row's planned serial.
                If intZeroFlg = "1" Then
                    strSqlFields(31) = "PlanSerial"
                    strFieldValue(31) = strSerial & " "
                Else
                    strSqlFields(31) = "PlanSerial"
                    strFieldValue(31) = sPlanSerial & " "
                End If
                ' Example: in mode 3, PlanSerial and SerialNo both get the pack row's planned
                ' serial. In mode 0, SerialNo gets the stock serial while PlanSerial keeps the
                ' planned one.
                strSqlFields(32) = "SerialNo"
                strFieldValue(32) = strSerial & " "
                strSqlFields(33) = "TempSerial"
                strFieldValue(33) = sTempSerial & " "
                ' ScanDate and ScanTime use the values taken once above, so the two always come
                ' from the same pair of calls.
                strSqlFields(34) = "ScanDate"
                strFieldValue(34) = strScanDate & " "
                strSqlFields(35) = "ScanTime"
                strFieldValue(35) = strScanTime & " "
                strSqlFields(36) = "UserNo"
                strFieldValue(36) = strUserNo & " "
                strSqlFields(37) = "StartDate"
                ' Start and end date and time come from separate calls, not from strScanDate and
                ' strScanTime.
                strFieldValue(37) = fgetDefaultDate("") & " "
                strSqlFields(38) = "StartTime"
                strFieldValue(38) = fgetDefaultTime("") & " "
                strSqlFields(39) = "EndDate"
                strFieldValue(39) = fgetDefaultDate("") & " "
                strSqlFields(40) = "EndTime"
                strFieldValue(40) = fgetDefaultTime("") & " "
                strSqlFields(41) = "PartID"
                strFieldValue(41) = sPartID & " "
                strSqlFields(42) = "HosoYou"
                strFieldValue(42) = sHosoYou & " "
                strSqlFields(43) = "HosoTan"
                strFieldValue(43) = sHosoTan & " "
                strSqlFields(44) = "HosoZai"
                strFieldValue(44) = sHosoZai & " "
                strSqlFields(45) = "Inz"
                strFieldValue(45) = sInz & " "
                strSqlFields(46) = "SetDaisu"
                strFieldValue(46) = sSetDaisu & " "
                strSqlFields(47) = "PalLctn"
                strFieldValue(47) = sPalLctn & " "
                strSqlFields(48) = "OffDate"
                strFieldValue(48) = sOffDate & " "
                strSqlFields(49) = "OffTime"
                strFieldValue(49) = sOffTime & " "
                strSqlFields(50) = "S6030"
                strFieldValue(50) = sS6030 & " "
                strSqlFields(51) = "PartName"
                strFieldValue(51) = sPartName & " "
                strSqlFields(52) = "BunkatuJ"
                strFieldValue(52) = sBunkatuJ & " "
                strSqlFields(53) = "Filler"
                ' Filler is 107 spaces.
                strFieldValue(53) = Space(107)

                ' Names and values are written in the same index order, 0 to 53. A new field must
                ' go into both arrays at the same index, and the bounds 53 in the declarations and
                ' loops must all be raised together.
                tmpSQL = "INSERT INTO PACKCJ ("
                ' The column list has a comma after every name except index 53, so it ends
                ' "…,BunkatuJ,Filler".
                For intCntKey = 0 To 53
                    tmpSQL = tmpSQL & strSqlFields(intCntKey) & If(intCntKey <> 53, ",", "")
                Next
                ' The value list follows the column list directly, in the same order.
                tmpSQL = tmpSQL & " ) " & "VALUES" & " ("
                For intCntKey = 0 To 53
                    If intCntKey <> 53 Then
                        ' Each value passes through fSqlStr and is quoted, so the whole row is
                        ' sent as text literals and a quote inside a copied field is doubled.
                        tmpSQL = tmpSQL & "'" & fSqlStr(strFieldValue(intCntKey)) & "',"
                    Else
                        tmpSQL = tmpSQL & "'" & fSqlStr(strFieldValue(intCntKey)) & "'"

                    End If
                Next
                ' Closing the value list completes one INSERT statement for the single row.
                tmpSQL = tmpSQL & ")"

                ' affected_rows is the module field, so the next Execute anywhere in the module
                ' overwrites it.
                affected_rows = dbClient.Execute(tmpSQL)

                ' An insert that touches no row is logged as "Error" and returns -1.
                If affected_rows = 0 Then
                    Call sErrLog(gAppName, "fMakePackCJ", "Error")
                    Exit Function

                End If
            End If

            ' 0 is returned after a successful insert and also when tmpStrCP was empty.
            fMakePackCJ = 0
            Exit Function

        Catch ex As Exception
            ' An exception while the row is built or inserted logs the text and returns -1.
            Call sErrLog(gAppName, "fMakePackCJ", ex.ToString)
        End Try
    End Function

    ''********************************************************************************
    ''機能:在庫データの更新
    ''
    ''機能説明:在庫データを更新する。在庫ステータスを設定に応じて更新する。
    ''　　　　　呼出し側で、更新キー、現品が正しく実在し、状態的に更新して良いか
    ''　　　　　どうか事前にチェックがなされていると言う前提で作られている。
    ''
    ''戻り値:0:処理完了
    ''　　　-1:ファンクションエラー
    '''********************************************************************************
    Public Function fUpdateStock(ByVal pstrKey As String, ByVal pstrKey2 As String, _
                                  ByVal intZeroFlg As Integer, Optional ByVal pbTranSw As Boolean = True) As Object

        ' Chooses a STOCK status change from intZeroFlg. It reads current statuses through
        ' fGetStockStatus and writes them through fUpdStock or fFreeZaikoStatus. pstrKey2 with
        ' flag 2 addresses the location's stock record and pstrKey with flag 1 the scanned item,
        ' but the key values themselves come from tmpStrCP and tmpStrSTOCK inside those functions.
        ' Modes 4, 1 and 2 act on the location record only. Any other mode compares the pack
        ' serial with the stock serial.
        Dim strWKStatus As String                               '現品の在庫ステータス
        Dim strWKStatus2 As String                              '棚番の在庫ステータス
        Dim recData As Dictionary(Of String, String)
        Dim strWKPlanSerial As String
        Dim strWKSerialNo As String
        ' intRet collects the result of the last write or free. It is what the function returns.
        Dim intRet As Integer

        ' -1 is set at entry. The last line overwrites it with intRet, and since no exception
        ' handler is shown here, -1 survives only if that line is never reached.
        fUpdateStock = -1

        recData = New Dictionary(Of String, String)
        ' Both serials start empty. With pbTranSw False they stay empty and compare equal, so any
        ' mode other than 1, 2 and 4 then takes the same-serial branch.
        strWKPlanSerial = ""
        strWKSerialNo = ""

        ' With pbTranSw False neither serial is loaded. Modes 1, 2 and 4 do not use them.
        If pbTranSw Then
            ' Only the exact keys "KEY03" (from tmpStrCJ) and "KEY01" (from tmpStrCP) load a plan
            ' serial. Any other key leaves it unset.
            If pstrKey = "KEY03" Then
                ' fUpdProc passes "KEY03" after its call to fOpenPackCJ, so here the plan serial
                ' is taken from row 0 of tmpStrCJ, the result data.
                If tmpStrCJ.Count > 0 Then
                    recData = tmpStrCJ(0)

                    Dim strValue As String = Nothing

                    If recData.TryGetValue("PlanSerial", strValue) Then
                        ' PlanSerial is kept untrimmed, and so is SerialNo below. The serial
                        ' comparison therefore includes any trailing blanks in either field.
                        strWKPlanSerial = strValue
                    End If

                End If
            ElseIf pstrKey = "KEY01" Then
                If tmpStrCP.Count > 0 Then
                    recData = tmpStrCP(0)

                    Dim strValue As String = Nothing

                    If recData.TryGetValue("PlanSerial", strValue) Then
                        strWKPlanSerial = strValue
                    End If

                End If
            End If

            '在庫データから機器シリアルを取り出し
            If tmpStrSTOCK.Count > 0 Then
                ' Row 0 of tmpStrSTOCK is the stock record whose serial is compared with the plan
                ' serial.
                recData = tmpStrSTOCK(0)

                '変数の初期化
                Dim strValue As String = Nothing

                If recData.TryGetValue("SerialNo", strValue) Then
                    strWKSerialNo = strValue                                        '機器シリアル
                End If

            End If
        End If

        ' Stays -1 when a status read fails or no branch below sets it.
        intRet = -1

        ' Mode 4 sets statuses 5 and 3 to 7. Any other status returns -1.
        If intZeroFlg = 4 Then
            '取り消しは　５の場合、３の場合は　７に更新
            If fGetStockStatus(strWKStatus, pstrKey2, 2) = 0 Then
                ' This test runs only when the status read returned 0. A failed read skips it and
                ' leaves intRet at -1.
                If strWKStatus = "5" OrElse strWKStatus = "3" Then
                    '在庫データの更新
                    intRet = fUpdStock(pstrKey2, "7", 2)
                Else
                    intRet = -1
                End If
            End If
        ElseIf intZeroFlg = 1 Then
            '取り消しは　５の場合は　３に更新
            '　　　　　　それ以外は在庫データをフリーにする
            If fGetStockStatus(strWKStatus, pstrKey2, 2) = 0 Then
                ' Mode 1 sets status 5 back to 3. Any other status, including the "-1" of a
                ' mismatched read, frees the record.
                If strWKStatus = "5" Then
                    '在庫データの更新
                    intRet = fUpdStock(pstrKey2, "3", 2)
                Else
                    '未フリーの在庫データをフリーにする
                    intRet = fFreeZaikoStatus(pstrKey2, 0)
                End If
            End If

        ElseIf intZeroFlg = 2 Then
            ' Here fFreeZaikoStatus receives 1, while mode 1 and the serial branches pass 0.
            If fGetStockStatus(strWKStatus, pstrKey2, 2) = 0 Then
                ' Mode 2 sets 5 to 7 and frees 7. Any other status leaves -1.
                If strWKStatus = "5" Then
                    '在庫データの更新
                    intRet = fUpdStock(pstrKey2, "7", 2)
                ElseIf strWKStatus = "7" Then
                    '在庫データの更新
                    intRet = fFreeZaikoStatus(pstrKey2, 1)
                End If
            End If
        ElseIf strWKPlanSerial = strWKSerialNo Then
            'パックシリアルと在庫シリアルが同じ場合
            If fGetStockStatus(strWKStatus, pstrKey2, 2) = 0 Then
                ' For status 3 the stock is freed first. strWKStatus is not read again, so the
                ' next test also sets it to 7. intRet then holds only the fUpdStock result, and
                ' the result of the free is overwritten.
                If strWKStatus = "3" Then
                    '在庫データの更新
                    intRet = fFreeZaikoStatus(pstrKey2, 0)
                End If
                ' Example: location status "3" is first freed and then set to "7". Status "5" is
                ' only set to "7". Any other status returns -1.
                If strWKStatus = "5" OrElse strWKStatus = "3" Then
                    '在庫データの更新
                    intRet = fUpdStock(pstrKey2, "7", 2)
                Else
                    intRet = -1
                End If

            End If
        Else
            'シリアルが異なる場合の処理
            If fGetStockStatus(strWKStatus2, pstrKey2, 2) = 0 Then
                ' The serials differ. strWKStatus2 is the status of the location stock (pstrKey2),
                ' and strWKStatus is the status of the scanned item (pstrKey).
                If fGetStockStatus(strWKStatus, pstrKey, 1) = 0 Then
                    ' Example: scanned item "5" and location "3": the item is set to "3", then the
                    ' location to "7". Scanned item "7" and location "5": only the location is set
                    ' to "7".
                    Select Case strWKStatus
                        Case "5"
                            ' Scanned item at 5 with location stock at 3: the item goes to 3
                            ' first, and the location stock goes to 7 only if that succeeded.
                            If strWKStatus2 = "3" Then
                                ' Flag 1 updates the record keyed by the pack row's allocated item
                                ' code and planned serial, that is, the scanned item.
                                intRet = fUpdStock(pstrKey, "3", 1)
                                If intRet = 0 Then
                                    intRet = fUpdStock(pstrKey2, "7", 2)
                                End If
                            ElseIf strWKStatus2 = "5" Then
                                intRet = fUpdStock(pstrKey2, "7", 2)
                            Else
                                intRet = -1
                            End If
                        ' Scanned item at 3 or 7 with location stock at 3: the location stock is
                        ' freed first, and set to 7 only if the free returned 0.
                        Case "3", "7"
                            If strWKStatus2 = "3" Then
                                ' The free uses flag 0, as in mode 1.
                                intRet = fFreeZaikoStatus(pstrKey2, 0)
                                If intRet = 0 Then
                                    intRet = fUpdStock(pstrKey2, "7", 2)
                                End If
                            ElseIf strWKStatus2 = "5" Then
                                intRet = fUpdStock(pstrKey2, "7", 2)
                            Else
                                intRet = -1
                            End If
                        Case Else
                            intRet = -1                                             '戻り値設定（異常終了）
                    End Select

                End If
            End If
        End If

        ' Returned as Object holding the Integer result. fUpdProc converts it back with CType.
        fUpdateStock = intRet

    End Function
    ''********************************************************************************
    ''機能:在庫マスタから商品で指定されているステータスを返す。
    ''
    ''機能説明:在庫マスタから商品で指定されているステータスを取得し返す。
    ''　　　　　ステータスは引き数strStatusに返す。
    ''
    ''引き数  strStatus:ステータス      （返戻）
    ''　　　　pstrKey  ：更新キー       （入力）
    ''　　　　pintFlag ：処理識別       （入力）
    ''戻り値:0:処理完了
    ''　　　-1:ファンクションエラー
    ''********************************************************************************
    Public Function fGetStockStatus(ByRef strStatus As String, ByVal pstrKey As String, ByVal pintFlag As Integer) As Integer
        ' Returns 0 when the STOCK query finds a row. strStatus receives the row's trimmed
        ' ZaikoStatus only when all eight trimmed keys match it. With pintFlag 1 the keys come
        ' from row 0 of tmpStrCP (allocated item ID, allocated code, planned serial). With any
        ' other flag they come from row 0 of tmpStrSTOCK (item ID, code, serial). PicsType,
        ' Cstmid, CstmCode, CenterCode and Bhk come from that same row in both cases.
        Dim strSet(7) As String                                                 'キー項目
        Dim strVal(7) As String                                                 'キー項目値
        ' The keys are built in strSet and strVal before the Try, and the same arrays are then
        ' used for the query and for the comparison.
        Dim tmpSQL As String
        Dim recData As Dictionary(Of String, String)
        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strItemInID As String
        Dim strItemInCode As String
        Dim strItemID As String
        Dim strItemCode As String
        Dim strSerialNo As String
        Dim strPlanSerial As String


        '初期化処理
        strStatus = "-1"

        '関数値（仮）の初期化
        fGetStockStatus = -1

        '変数（レコード）の初期化
        recData = New Dictionary(Of String, String)

        '在庫データの取り出し
        If tmpStrCP.Count > 0 Then
            ' The key values come from the pack row (flag 1, the item as planned) or from the
            ' stock row opened by fOpenStock (the location's stock); pstrKey is not used.
            recData = If(pintFlag = 1, tmpStrCP(0), tmpStrSTOCK(0))

            '変数の初期化
            Dim strValue As String = Nothing
            ' The copy fields are cleared first, so a field missing from the chosen row becomes an
            ' empty key.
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

            '該当データありの場合はデータを変数へ取り出し
            If recData.TryGetValue("PicsType", strValue) Then
                ' Values are copied untrimmed here and trimmed when they go into strVal.
                strPicsType = strValue
            End If
            If recData.TryGetValue("Cstmid", strValue) Then
                strCstmid = strValue
            End If
            If recData.TryGetValue("CstmCode", strValue) Then
                strCstmCode = strValue
            End If
            If recData.TryGetValue("CenterCode", strValue) Then
                strCenterCode = strValue
            End If
            If recData.TryGetValue("Bhk", strValue) Then
                strBhk = strValue
            End If
            If recData.TryGetValue("ItemInID", strValue) Then
                strItemInID = strValue
            End If
            If recData.TryGetValue("ItemInCode", strValue) Then
                strItemInCode = strValue
            End If
            If recData.TryGetValue("PlanSerial", strValue) Then
                strPlanSerial = strValue
            End If
            If recData.TryGetValue("Itemid", strValue) Then
                strItemID = strValue
            End If
            If recData.TryGetValue("ItemCode", strValue) Then
                strItemCode = strValue
            End If
            If recData.TryGetValue("SerialNo", strValue) Then
                strSerialNo = strValue
            End If


            '取り出したデータをキー情報の入った配列にセット
            strSet(0) = "PicsType"
            ' Keys 0–4 are trimmed before they enter the WHERE clause. The comparison below trims
            ' both sides again.
            strVal(0) = RTrim(strPicsType)                                          '現品の集配区分
            strSet(1) = "Cstmid"
            strVal(1) = RTrim(strCstmid)                                            '現品の顧客ＩＤ
            strSet(2) = "CstmCode"
            strVal(2) = RTrim(strCstmCode)                                          '現品の顧客コード
            strSet(3) = "CenterCode"
            strVal(3) = RTrim(strCenterCode)                                        '現品のセンターコード
            strSet(4) = "Bhk"
            strVal(4) = RTrim(strBhk)                                               '現品の番識別区分

            ' Flag 1 selects the allocated item and the planned serial, the values that identify
            ' the scanned item.
            If pintFlag = 1 Then                                                    '現品の設定
                strSet(5) = "Itemid"
                strVal(5) = RTrim(strItemInID)                                      '現品の商品ＩＤ（引当済みＩＤ）
                strSet(6) = "ItemCode"
                strVal(6) = RTrim(strItemInCode)                                    '現品の商品コード（引当済みコード）
                strSet(7) = "SerialNo"
                strVal(7) = RTrim(strPlanSerial)                                      '現品の機器シリアル
            Else                                                                    '棚番
                ' Any flag other than 1 (the callers here pass 2) uses the stock row's own item
                ' and serial fields, so the record is looked up by its own key.
                strSet(5) = "Itemid"
                strVal(5) = RTrim(strItemID)                                      '棚番の商品ＩＤ
                strSet(6) = "ItemCode"
                strVal(6) = RTrim(strItemCode)                                    '棚番の商品コード
                strSet(7) = "SerialNo"
                strVal(7) = RTrim(strSerialNo)                                      '棚番の機器シリアル
            End If

        End If

        Try

            '在庫マスタ検索用キーテンポラリーの初期化
            tmpSQL = ""

            'SQL文の編成
            tmpSQL = strSet(0) & " = '" & fSqlStr(strVal(0)) & "'"
            ' The eight keys are joined with "and", each value passed through fSqlStr.
            tmpSQL = tmpSQL & " and " & strSet(1) & " = '" & fSqlStr(strVal(1)) & "'"
            tmpSQL = tmpSQL & " and " & strSet(2) & " = '" & fSqlStr(strVal(2)) & "'"
            tmpSQL = tmpSQL & " and " & strSet(3) & " = '" & fSqlStr(strVal(3)) & "'"
            tmpSQL = tmpSQL & " and " & strSet(4) & " = '" & fSqlStr(strVal(4)) & "'"
            tmpSQL = tmpSQL & " and " & strSet(5) & " = '" & fSqlStr(strVal(5)) & "'"
            tmpSQL = tmpSQL & " and " & strSet(6) & " = '" & fSqlStr(strVal(6)) & "'"
            tmpSQL = tmpSQL & " and " & strSet(7) & " = '" & fSqlStr(strVal(7)) & "'"

            'キーでデータ抽出
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & tmpSQL)

            ' The result has replaced tmpStr. recData is reset so the reads below see only the new
            ' row.
            recData = New Dictionary(Of String, String)

            ' Returns 0 whenever the query finds at least one row, even when the eight keys do not
            ' all match. In that case strStatus stays "-1", and the callers' tests on "3", "5" and
            ' "7" fall through to their other branches. No row at all returns -1, also with
            ' strStatus "-1".
            If tmpStr.Count > 0 Then
                ' Only row 0 of the result is compared with the keys.
                recData = tmpStr(0)

                '検索対象の在庫データを変数へ取り出し
                Dim strValue As String = Nothing
                ' The copies start as Nothing. RTrim of Nothing gives an empty string, so a
                ' missing field compares as empty.
                Dim strPicsTypeIN As String = Nothing
                Dim strCstmidIN As String = Nothing
                Dim strCstmCodeIN As String = Nothing
                Dim strCenterCodeIN As String = Nothing
                Dim strBhkIN As String = Nothing
                Dim strLocationIN As String = Nothing
                Dim strItemidIN As String = Nothing
                Dim strItemCodeIN As String = Nothing
                Dim strZaikoStatusIN As String = Nothing
                Dim strSerialNoIN As String = Nothing

                If recData.TryGetValue("PicsType", strValue) Then
                    strPicsTypeIN = RTrim(strValue)
                End If
                If recData.TryGetValue("Cstmid", strValue) Then
                    strCstmidIN = RTrim(strValue)
                End If
                If recData.TryGetValue("CstmCode", strValue) Then
                    strCstmCodeIN = RTrim(strValue)
                End If
                If recData.TryGetValue("CenterCode", strValue) Then
                    strCenterCodeIN = RTrim(strValue)
                End If
                If recData.TryGetValue("Bhk", strValue) Then
                    strBhkIN = RTrim(strValue)
                End If
                If recData.TryGetValue("Location", strValue) Then
                    strLocationIN = RTrim(strValue)
                End If
                If recData.TryGetValue("Itemid", strValue) Then
                    strItemidIN = RTrim(strValue)
                End If
                If recData.TryGetValue("ItemCode", strValue) Then
                    strItemCodeIN = RTrim(strValue)
                End If
                If recData.TryGetValue("ZaikoStatus", strValue) Then
                    strZaikoStatusIN = RTrim(strValue)
                End If
                If recData.TryGetValue("SerialNo", strValue) Then
                    strSerialNoIN = RTrim(strValue)
                End If

                '該当データがあるか否か判断し、該当データありならステータス返戻値の設定
                If RTrim(strVal(0)) = RTrim(strPicsTypeIN) Then               '集配区分
                    ' Each level compares one trimmed key with the trimmed field of the row, in
                    ' the same order as the WHERE clause.
                    If RTrim(strVal(1)) = RTrim(strCstmidIN) Then          '顧客ＩＤ
                        If RTrim(strVal(2)) = RTrim(strCstmCodeIN) Then   '顧客コード
                            If RTrim(strVal(3)) = RTrim(strCenterCodeIN) Then  'センターコード
                                If RTrim(strVal(4)) = RTrim(strBhkIN) Then          '番識別区分
                                    If RTrim(strVal(5)) = RTrim(strItemidIN) Then     '商品ＩＤ
                                        If RTrim(strVal(6)) = RTrim(strItemCodeIN) Then   '商品コード
                                            If RTrim(strVal(7)) = RTrim(strSerialNoIN) Then  '機器シリアル
                                                strStatus = RTrim(strZaikoStatusIN)              '在庫ステータス
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                Exit Function
            End If

            '関数値の設定
            fGetStockStatus = 0

        Catch ex As Exception
            Call sErrLog(gAppName, "fGetStockStatus", ex.ToString)
        End Try
    End Function
    ''********************************************************************************
    ''機能:在庫データのステータス更新
    ''
    ''機能説明:在庫データのステータスを指定された値に更新する。
    ''
    ''戻り値:0:更新完了
    ''　　　-1:ファンクションエラー
    ''*********************************************************************************
    Public Function fUpdStock(ByVal pstrKey As String, ByVal Status As String, ByVal pintFlag As Integer) As Integer
        ' Sets ZaikoStatus to Status on the STOCK record named by eight keys. The keys are built
        ' exactly as in fGetStockStatus, so a status read and a later update with the same flag
        ' address the same record. Returns 0 when Execute reports at least one changed row, and -1
        ' otherwise or on an exception.
        Dim strSet(7) As String                                                 'キー項目
        Dim strVal(7) As String                                                 'キー項目値
        Dim tmpSQL As String
        Dim recData As Dictionary(Of String, String)
        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strItemInID As String
        Dim strItemInCode As String
        Dim strItemID As String
        Dim strItemCode As String
        Dim strSerialNo As String
        Dim strPlanSerial As String

        ' -1 stays when the update changes no row or an exception is caught.
        fUpdStock = -1

        ' recData is replaced by row 0 of tmpStrCP or tmpStrSTOCK below, as chosen by the flag.
        recData = New Dictionary(Of String, String)

        '在庫データの取り出し
        '（パラメータの設定と検索用の設定）
        If tmpStrCP.Count > 0 Then
            ' As in fGetStockStatus, the key values come from the pack row (flag 1) or the stock
            ' row opened by fOpenStock, not from pstrKey.
            recData = If(pintFlag = 1, tmpStrCP(0), tmpStrSTOCK(0))

            ' Each TryGetValue below sets strValue before the value is copied.
            Dim strValue As String = Nothing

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

            If recData.TryGetValue("PicsType", strValue) Then
                strPicsType = strValue
            End If
            If recData.TryGetValue("Cstmid", strValue) Then
                strCstmid = strValue
            End If
            If recData.TryGetValue("CstmCode", strValue) Then
                strCstmCode = strValue
            End If
            If recData.TryGetValue("CenterCode", strValue) Then
                strCenterCode = strValue
            End If
            If recData.TryGetValue("Bhk", strValue) Then
                strBhk = strValue
            End If
            If recData.TryGetValue("ItemInID", strValue) Then
                strItemInID = strValue
            End If
            If recData.TryGetValue("ItemInCode", strValue) Then
                strItemInCode = strValue
            End If
            If recData.TryGetValue("PlanSerial", strValue) Then
                strPlanSerial = strValue
            End If
            If recData.TryGetValue("Itemid", strValue) Then
                strItemID = strValue
            End If
            If recData.TryGetValue("ItemCode", strValue) Then
                strItemCode = strValue
            End If
            If recData.TryGetValue("SerialNo", strValue) Then
                strSerialNo = strValue
            End If

            strSet(0) = "PicsType"
            ' rTrim is the same function as RTrim, because names in Visual Basic are not
            ' case-sensitive.
            strVal(0) = rTrim(strPicsType)                                  '現品の集配区分
            strSet(1) = "Cstmid"
            strVal(1) = rTrim(strCstmid)                                    '現品の顧客ＩＤ
            strSet(2) = "CstmCode"
            strVal(2) = rTrim(strCstmCode)                                  '現品の顧客コード
            strSet(3) = "CenterCode"
            strVal(3) = rTrim(strCenterCode)                                '現品のセンターコード
            strSet(4) = "Bhk"
            strVal(4) = rTrim(strBhk)                                       '現品の番識別区分
            ' Flag 1 keys the scanned item by the pack row's allocated item and planned serial.
            ' Any other flag keys the record by the stock row's own fields.
            If pintFlag = 1 Then                                            '現品の設定
                strSet(5) = "Itemid"
                strVal(5) = rTrim(strItemInID)                              '現品の商品ＩＤ（引当済みＩＤ）
                strSet(6) = "ItemCode"
                strVal(6) = rTrim(strItemInCode)                            '現品の商品コード（引当済みコード）
                strSet(7) = "SerialNo"
                strVal(7) = rTrim(strPlanSerial)                              '現品の機器シリアル
            Else                                                            '棚番の設定
                strSet(5) = "Itemid"
                strVal(5) = rTrim(strItemID)                              '棚番の商品ＩＤ
                strSet(6) = "ItemCode"
                strVal(6) = rTrim(strItemCode)                            '棚番の商品コード
                strSet(7) = "SerialNo"
                strVal(7) = rTrim(strSerialNo)                            '棚番の機器シリアル
            End If
        End If

        Try

            '検索用テンポラリーの初期化
            tmpSQL = ""

            'SQL文の編成
            tmpSQL = strSet(0) & " = '" & fSqlStr(strVal(0)) & "' and "
            ' Example of the finished clause: PicsType = 'x' and Cstmid = 'y' and … and SerialNo =
            ' 'z', eight conditions in all.
            tmpSQL = tmpSQL & strSet(1) & " = '" & fSqlStr(strVal(1)) & "' and "
            tmpSQL = tmpSQL & strSet(2) & " = '" & fSqlStr(strVal(2)) & "' and "
            tmpSQL = tmpSQL & strSet(3) & " = '" & fSqlStr(strVal(3)) & "' and "
            tmpSQL = tmpSQL & strSet(4) & " = '" & fSqlStr(strVal(4)) & "' and "
            tmpSQL = tmpSQL & strSet(5) & " = '" & fSqlStr(strVal(5)) & "' and "
            tmpSQL = tmpSQL & strSet(6) & " = '" & fSqlStr(strVal(6)) & "' and "
            tmpSQL = tmpSQL & strSet(7) & " = '" & fSqlStr(strVal(7)) & "'"

            '在庫データの更新
            affected_rows = dbClient.Execute("UPDATE STOCK SET ZaikoStatus='" & fSqlStr(Status) & "' WHERE " & tmpSQL)

            ' A count of zero, for example when no record has these keys, returns -1 without
            ' writing to the log.
            If affected_rows = 0 Then
                Exit Function
            End If

            ' A changed row count other than zero means success. Several matching records would
            ' all be updated by the one statement.
            fUpdStock = 0

        Catch ex As Exception
            ' An exception is logged and the function returns -1.
            Call sErrLog(gAppName, "fUpdStock", ex.ToString)
        End Try
    End Function

    ''********************************************************************************
    ''機能:ロケーションデータの更新
    ''
    ''機能説明:指定されたロケーションデータの数量を更新する。
    ''　　　　　呼出し側で、更新キー、現品が正しく実在し、
    ''　　　　　状態的に更新して良いか否か
    ''　　　　　事前にチェックがなされていると言う前提で作られている。
    ''
    ''戻り値:0:処理完了
    ''　　　-1:ファンクションエラー
    ''********************************************************************************
    Public Function fUpdateLocation(ByVal pstrKey As String, ByVal pstrKey2 As String, _
                                    ByVal pintMovedQty As Integer, Optional ByVal pbTranSw As Boolean = True, _
                                    Optional ByVal pstrKeepLctn As String = "", Optional ByVal pbKeepKbn As Boolean = False) As Integer
        ' Reduces the quantity of one LOCATION row by pintMovedQty. The row is found by the
        ' center, Bhk and location of row 0 of tmpStrSTOCK. Among the rows returned for those
        ' keys, the first whose Product is "999999" or equals the 6-character product date is
        ' used. The product date comes from tmpStrCJ for "KEY03" or from tmpStrCP for "KEY01".
        Dim intProductQty As Integer
        Dim strProductDate As String
        Dim tmpSQL As String
        Dim intCase As Integer
        Dim strWKQty As String
        ' Four keys: center, Bhk, location and product. Index i of strSetKey pairs with index i of
        ' strSetValue.
        Dim strSetKey(3) As String
        Dim strSetValue(3) As String

        Dim recData As Dictionary(Of String, String)

        ' The function stays at -1 on every path except a successful update.
        fUpdateLocation = -1

        Try

            ' LOCATION is keyed by the center, Bhk and location of the first row of tmpStrSTOCK.
            ' Product starts as 6 blanks and is then set to the product value of the matched row.
            recData = New Dictionary(Of String, String)
            ' Only row 0 of the stock buffer gives the location keys. Further rows are not read.
            If tmpStrSTOCK.Count > 0 Then
                recData = tmpStrSTOCK(0)

                '変数の初期化
                Dim strValue As String = Nothing
                Dim strCenterCode As String = Nothing
                Dim strBhk As String = Nothing
                Dim strLocation As String = Nothing
                ' The values are trimmed here and again when they are stored, with the same
                ' result.
                If recData.TryGetValue("CenterCode", strValue) Then
                    strCenterCode = RTrim(strValue)
                End If
                If recData.TryGetValue("Bhk", strValue) Then
                    strBhk = RTrim(strValue)
                End If
                If recData.TryGetValue("Location", strValue) Then
                    strLocation = RTrim(strValue)
                End If
                strSetKey(0) = "CenterCode"
                strSetValue(0) = RTrim(strCenterCode)
                strSetKey(1) = "Bhk"
                strSetValue(1) = RTrim(strBhk)
                strSetKey(2) = "Location"
                strSetValue(2) = RTrim(strLocation)
                strSetKey(3) = "Product"
                strSetValue(3) = Space(6)
            End If

            'パラメータ設定
            If pstrKey = "KEY03" Then
                ' "KEY03" takes the product date from the result data in tmpStrCJ, which fUpdProc
                ' uses after reopening the results.
                If tmpStrCJ.Count > 0 Then
                    recData = tmpStrCJ(0)

                    Dim strValue As String = Nothing
                    Dim strDate As String = Nothing

                    If recData.TryGetValue("ProductDate", strValue) Then
                        strDate = RTrim(strValue)
                    End If
                    strProductDate = Mid(rTrim(strDate), 1, 6)                  '製造年月

                End If
            ElseIf pstrKey = "KEY01" Then
                ' "KEY01" takes the product date from the pack data in tmpStrCP.
                If tmpStrCP.Count > 0 Then
                    recData = tmpStrCP(0)

                    Dim strValue As String = Nothing
                    Dim strDate As String = Nothing

                    If recData.TryGetValue("ProductDate", strValue) Then
                        strDate = RTrim(strValue)
                    End If
                    strProductDate = Mid(rTrim(strDate), 1, 6)                  '製造年月

                End If
            End If

            ' intCase records which row matched: 1 for product "999999", 2 for the product date, 0
            ' for none. It chooses the form of the UPDATE below.
            intCase = 0

            '検索テンポラリーの初期化
            tmpSQL = ""

            'SQL文の編成
            tmpSQL = strSetKey(0) & " = '" & fSqlStr(strSetValue(0)) & "' and "
            tmpSQL = tmpSQL & strSetKey(1) & " = '" & fSqlStr(strSetValue(1)) & "' and "
            tmpSQL = tmpSQL & strSetKey(2) & " = '" & fSqlStr(strSetValue(2)) & "' and "
            tmpSQL = tmpSQL & strSetKey(3) & " = '" & fSqlStr(strSetValue(3)) & "'"

            'データ抽出
            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & tmpSQL)

            'データ初期化
            recData = New Dictionary(Of String, String)

            ' These variables hold the fields of one LOCATION row at a time. They are cleared at
            ' the top of each pass.
            Dim strValue1 As String
            Dim strCenterCodeIN As String
            Dim strBhkIN As String
            Dim strLocationIN As String
            Dim strProductIN As String
            Dim strQtyIN As String

            ' intCntKey walks the LOCATION result from row 0.
            Dim intCntKey As Integer = 0

            ' An empty result goes straight to Exit_ErrEnd, and nothing is updated.
            If tmpStr.Count > 0 Then
                Do
                    ' The rows are read in the order the query returned them.
                    recData = tmpStr(intCntKey)

                    strValue1 = Nothing
                    strCenterCodeIN = Nothing
                    strBhkIN = Nothing
                    strLocationIN = Nothing
                    strProductIN = Nothing
                    strQtyIN = Nothing

                    ' Each field is trimmed on read, so the comparisons below ignore trailing
                    ' blanks.
                    If recData.TryGetValue("CenterCode", strValue1) Then
                        strCenterCodeIN = RTrim(strValue1)
                    End If
                    If recData.TryGetValue("Bhk", strValue1) Then
                        strBhkIN = RTrim(strValue1)
                    End If
                    If recData.TryGetValue("Location", strValue1) Then
                        strLocationIN = RTrim(strValue1)
                    End If
                    If recData.TryGetValue("Product", strValue1) Then
                        strProductIN = RTrim(strValue1)
                    End If
                    If recData.TryGetValue("Qty", strValue1) Then
                        strQtyIN = RTrim(strValue1)
                    End If

                    ' Rows are scanned in result order. The first row with another center, Bhk or
                    ' location ends the scan with intCase still 0, which leads to -1.
                    If strSetValue(0) = RTrim(strCenterCodeIN) And strSetValue(1) = RTrim(strBhkIN) And strSetValue(2) = RTrim(strLocationIN) Then
                        '該当データ有り
                        If "999999" = RTrim(strProductIN) Then '商品コードが９９９９９９
                            intCase = 1
                            ' Qty must be numeric. A value such as "000012" gives 12, and a
                            ' non-numeric value makes CInt throw, which ends in -1.
                            intProductQty = CInt(RTrim(strQtyIN))
                            ' With the matched Product in key 3, the WHERE clause of the UPDATE
                            ' repeats all four values of the row just chosen.
                            strSetValue(3) = rTrim(strProductIn)
                            ' The first "999999" row wins, even if a row for the product date
                            ' follows it.
                            Exit Do
                        End If

                        ' Otherwise the row must carry the first 6 characters of the product date,
                        ' e.g. "12345678" gives "123456".
                        If strProductDate = RTrim(strProductIN) Then
                            '商品コードが製造年月と合っていたら
                            intCase = 2
                            ' Qty must be numeric here too. A non-numeric value throws, and the
                            ' function ends at -1.
                            intProductQty = CInt(RTrim(strQtyIN))
                            strSetValue(3) = rTrim(strProductIn)
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If

                    ' The scan also stops after the last row, with intCase 0 if nothing matched.
                    intCntKey = intCntKey + 1
                Loop While intCntKey <> tmpStr.Count
            Else
                GoTo Exit_ErrEnd
            End If

            '数量計算
            If intProductQty - pintMovedQty < 0 Then
                ' A move larger than the quantity floors the result at 0. Example: 3 − 5 gives 0,
                ' later padded to "000000".
                strWKQty = 0
            Else
                ' Example: 12 − 1 gives 11. With Option Strict Off the number is stored in the
                ' string as "11".
                strWKQty = intProductQty - pintMovedQty
            End If
            ' The result is padded to 6 digits, e.g. 11 becomes "000011". PadLeft does not cut, so
            ' a value above 999999 stays 7 digits.
            strWKQty = strWKQty.PadLeft(6, "0")


            '検索テンポラリーの初期化
            tmpSQL = ""

            'SQL文の編成
            tmpSQL = strSetKey(0) & " = '" & fSqlStr(strSetValue(0)) & "' and "
            ' The WHERE clause is rebuilt with the matched product, so it names the chosen row.
            tmpSQL = tmpSQL & strSetKey(1) & " = '" & fSqlStr(strSetValue(1)) & "' and "
            tmpSQL = tmpSQL & strSetKey(2) & " = '" & fSqlStr(strSetValue(2)) & "' and "
            tmpSQL = tmpSQL & strSetKey(3) & " = '" & fSqlStr(strSetValue(3)) & "'"
            'すなわち商品コードの合っていた在庫を減らす
            If intCase = 1 And strWKQty = "000000" Then
                ' Only a "999999" row that reaches zero also sets AkiKB. It gets "1" when
                ' pbKeepKbn is True or pstrKeepLctn is not empty, and "0" otherwise.
                If pbKeepKbn Then   '残し区分True
                    tmpSQL = "UPDATE LOCATION SET " & "Qty='" & strWKQty & "', AkiKB='1' " & _
                            "WHERE " & tmpSQL
                Else
                    If pstrKeepLctn = "" Then
                        tmpSQL = "UPDATE LOCATION SET " & "Qty='" & strWKQty & "', AkiKB='0' " & _
                                "WHERE " & tmpSQL
                    Else
                        tmpSQL = "UPDATE LOCATION SET " & "Qty='" & strWKQty & "', AkiKB='1' " & _
                                "WHERE " & tmpSQL
                    End If
                End If
            ElseIf intCase <> 0 Then

                ' A product-date row, or a "999999" row with stock left, gets only the new Qty.
                tmpSQL = "UPDATE LOCATION SET " & "Qty='" & strWKQty & "' " & _
                        "WHERE " & tmpSQL
            Else
                ' No matching row (intCase 0) reaches the error exit without an update.
                GoTo Exit_ErrEnd
            End If

            affected_rows = dbClient.Execute(tmpSQL)

            ' An update that changes no row also returns -1.
            If affected_rows = 0 Then
                GoTo Exit_ErrEnd
            End If

            ' Success is the only path that leaves with 0.
            fUpdateLocation = 0
            Exit Function

        Catch ex As Exception
            ' After logging, control falls through to Exit_ErrEnd below.
            Call sErrLog(gAppName, "fUpdateLocation", ex.ToString)
        End Try
' Reached by the GoTo statements and also after the Catch, so both a failed step and an exception
' return -1. The success path leaves by Exit Function above.
Exit_ErrEnd:

        fUpdateLocation = -1
    End Function
    ''********************************************************************************
    ''機能:データ更新処理
    ''
    ''機能説明:荷物更新処理
    ''
    ''戻り値:0:更新完了
    ''　　　-1:ファンクションエラー
    ''********************************************************************************
    Public Function fUpdProc(ByVal pstrKey As String, ByVal pstrKey2 As String, _
                              Optional ByVal intZeroFlg As Integer = 0) As Integer
        ' KeyName and KeyData hold three keys: item code, allocated item code and planned serial.
        ' They are used both for the delete condition and for reopening the results with
        ' fOpenPackCJ.
        Dim tmpInt As Integer
        Dim KeyName(2) As String
        Dim KeyData(2) As String
        Dim recData As Dictionary(Of String, String)

        ' -1 stays unless every checked step returns 0.
        fUpdProc = -1

        Try
            ' Steps run in a fixed order: insert the result row, delete the pack row, reopen the
            ' results, update stock, then update location. Stock and location read the buffers
            ' loaded by the earlier steps.
            tmpInt = fMakePackCJ(pstrKey, pstrKey2, intZeroFlg)


            ' fMakePackCJ reads tmpStrCP without assigning it, so row 0 here is the same row that
            ' was copied into the result.
            recData = New Dictionary(Of String, String)
            Dim strItemCode As String = ""
            Dim strItemInCode As String = ""
            Dim strPlanSerial As String = ""

            ' An empty tmpStrCP skips both the key build and the delete. fOpenPackCJ then gets
            ' arrays whose elements are Nothing.
            If tmpStrCP.Count > 0 Then
                recData = tmpStrCP(0)

                '変数の初期化
                Dim strValue As String = Nothing

                If recData.TryGetValue("ItemCode", strValue) Then
                    strItemCode = RTrim(strValue)
                End If
                If recData.TryGetValue("ItemInCode", strValue) Then
                    strItemInCode = RTrim(strValue)
                End If
                If recData.TryGetValue("PlanSerial", strValue) Then
                    strPlanSerial = RTrim(strValue)
                End If

                ' The key values are trimmed on read, so the condition compares the stored fields
                ' without their padding.
                KeyName(0) = "ItemCode"
                KeyData(0) = strItemCode
                KeyName(1) = "ItemInCode"
                KeyData(1) = strItemInCode
                KeyName(2) = "PlanSerial"
                KeyData(2) = strPlanSerial
                ' Mode 1 gave the result row a new serial, so it is opened without one.
                If intZeroFlg = 1 Then KeyData(2) = Space(6)

                Dim strCondition As String = ""

                ' The values pass through fSqlStr. The finished condition goes to fDeletePackCP as
                ' ready WHERE text.
                strCondition = KeyName(0) & " = '" & fSqlStr(KeyData(0)) & "'"
                strCondition = strCondition & " and " & KeyName(1) & " = '" & fSqlStr(KeyData(1)) & "'"
                strCondition = strCondition & " and " & KeyName(2) & " = '" & fSqlStr(KeyData(2)) & "'"

                ' The pack row is deleted only after its result row was inserted (0). A failed
                ' insert skips the delete, and its non-zero value sends control to Exit_ErrEnd.
                If tmpInt = 0 Then
                    ' fDeletePackCP receives pstrKey and the condition, and its result replaces
                    ' tmpInt, so a failed delete also ends with -1.
                    tmpInt = fDeletePackCP(pstrKey, strCondition)
                End If

                ' With Option Strict Off any non-zero Integer counts as True here, so every
                ' non-zero return is treated as failure.
                If tmpInt Then
                    GoTo Exit_ErrEnd
                End If
            End If

            '実績データのオープン
            tmpInt = fOpenPackCJ("PACKCJKEY06", "UPD_KEY03", KeyName, KeyData)

            ' A failed reopen ends with -1 before any stock or location change.
            If tmpInt Then
                GoTo Exit_ErrEnd
            End If

            ' Mode 3 (planned serial, zero quantity) leaves the stock status unchanged.
            If intZeroFlg = 3 Then
            Else
                '在庫データの更新
                tmpInt = CType(fUpdateStock("KEY03", pstrKey2, intZeroFlg), Integer)
                ' CType unboxes the Object result. In the modes that reach it, any non-zero stock
                ' result ends with -1 before the location is changed. Nothing already written is
                ' undone here.
                If tmpInt Then GoTo Exit_ErrEnd
            End If

            'ロケーションデータの使用済み数量の更新処理
            If intZeroFlg = 1 Or intZeroFlg = 3 Then
            Else
                ' Modes 1 and 3 record zero quantity, so location quantities change only in the
                ' other modes. Each call moves exactly one unit.
                tmpInt = fUpdateLocation("KEY03", pstrKey2, 1)
            End If
            ' The location update's result is not tested: a location that keeps no LOCATION row
            ' gives -1 there.
            fUpdProc = 0
            Exit Function

        Catch ex As Exception
            ' An exception is logged, and control falls into Exit_ErrEnd below.
            Call sErrLog(gAppName, "fUpdProc", ex.ToString)
        End Try

Exit_ErrEnd:
        ' Both the GoTo paths and the Catch end here with -1.
        fUpdProc = -1
        Exit Function
    End Function

    ''********************************************************************************

    '機能　:荷物データ更新処理関数第２バージョン
    '
    '戻り値:0
    '********************************************************************************
    Public Function fUpdProc2(ByVal pstrKey As String, ByVal pstrKey2 As String, ByRef pstrData As String, Optional ByVal intZeroFlg As Integer = 0) As Integer
    End Function
    ''********************************************************************************
    ''機能　:チェックボタン押下時荷物データ更新処理関数
    ''
    ''戻り値:0
    ''********************************************************************************
    Public Function fUpdatePackCP(ByVal pstrKey As String, ByVal pstrKey2 As String, Optional ByVal intZeroOK As Integer = 0) As Integer

    End Function

    ''********************************************************************************
    '機能　:パック計画データ更新処理関数
    '
    '機能説明:パック実績・荷物データの商品グループに該当するパック計画データを
    '　　　　　済み（ステータス30）に更新する。
    '
    '戻り値:0:処理済み
    '　　　-1:ファンクションエラー
    ''********************************************************************************
    Public Function fUpdatePackPlan() As Object
        ' Opens the result data for the current item group through fOpenPackCJ. Each leading row
        ' of tmpStrCJ whose trimmed group equals the group is passed to fUpdatePackPlan2, and then
        ' each such row of tmpStrCP. Each pass stops at the first row of another group. A non-zero
        ' result from the open or from any fUpdatePackPlan2 call returns -1.
        Dim iRet As Integer
        Dim strKeys(6) As String
        Dim strVals(6) As String

        fUpdatePackPlan = -1
        Try
            'キー情報の編集 パックキー用
            strKeys(0) = "ItemGr"
            ' These are the same seven key columns as the PACKCP searches in this module.
            strKeys(1) = "ItemCode"
            strKeys(2) = "SortLctn1"
            strKeys(3) = "SortLctn2"
            strKeys(4) = "SortLctn3"
            strKeys(5) = "ItemInCode"
            strKeys(6) = "TempSerial"

            ' Only the item group is a real key. The other six keys are searched as blanks of
            ' their field widths.
            strVals(0) = RTrim(gstrctCALNOREX.strItemGr)
            strVals(1) = Space(30)
            strVals(2) = Space(5)                   'ソートロケーション
            strVals(3) = Space(5)
            strVals(4) = Space(5)
            strVals(5) = Space(30)
            strVals(6) = Space(6)

            'PACKCJのオープン
            iRet = fOpenPackCJ("PACKCJKEY03", "UPD_PKPLN", strKeys, strVals)
            ' 9 is tested on its own, but it leads to -1 like every other non-zero result.
            If iRet = 9 Then                                                            'EOF
                GoTo Exit_ErrEnd
            End If

            ' Any result other than 0 ends the function with -1, so the plan is updated only after
            ' a successful open.
            If iRet <> 0 Then
                GoTo Exit_ErrEnd
            End If

            ' This test is always true here, because every non-zero iRet has already left.
            If iRet = 0 Then
                Dim tmpInt As Integer
                Dim strItemGr As String
                Dim recData1 As Dictionary(Of String, String)
                recData1 = New Dictionary(Of String, String)
                strItemGr = ""

                tmpInt = 0
                ' An empty tmpStrCJ skips the first pass without an error.
                If tmpStrCJ.Count > 0 Then
                    Do
                        ' The rows are taken by index from 0 in buffer order.
                        recData1 = tmpStrCJ(tmpInt)

                        Dim strValue As String = Nothing

                        ' The group is trimmed on read, so the comparison below ignores trailing
                        ' blanks.
                        If recData1.TryGetValue("ItemGr", strValue) Then
                            strItemGr = RTrim(strValue)
                        End If

                        ' Rows are handled while their trimmed group equals the current group. The
                        ' first row of another group ends the pass.
                        If strVals(0) = rTrim(strItemGr) Then
                            ' fUpdatePackPlan2 builds its keys from this row and the display globals,
                            ' and it replaces tmpStr with its PACKPLAN result.
                            If fUpdatePackPlan2("UPD_PKPLN", recData1) <> 0 Then
                                GoTo Exit_ErrEnd
                            End If
                        Else
                            ' The first row of another group ends the pass. Rows after it are not
                            ' visited, even if they belong to the group.
                            Exit Do
                        End If
                        tmpInt = tmpInt + 1
                    Loop While Not (tmpStrCJ.Count = tmpInt)
                End If

                ' The variables are reset so the second pass starts from row 0 of tmpStrCP.
                recData1 = New Dictionary(Of String, String)
                strItemGr = ""
                tmpInt = 0

                ' A second pass applies the same update for the pack rows of the group, and any
                ' failure returns -1.
                If tmpStrCP.Count > 0 Then
                    Do
                        recData1 = tmpStrCP(tmpInt)

                        Dim strValue As String = Nothing

                        If recData1.TryGetValue("ItemGr", strValue) Then
                            ' Unlike the first pass, the group is stored untrimmed here. The
                            ' comparison below trims it, so both passes give the same result.
                            strItemGr = strValue
                        End If

                        If strVals(0) = RTrim(strItemGr) Then
                            ' fUpdatePackPlan2 overwrites tmpStr. The loops here read tmpStrCJ and
                            ' tmpStrCP, so their rows are unaffected.
                            If fUpdatePackPlan2("UPD_PKPLN", recData1) <> 0 Then
                                GoTo Exit_ErrEnd
                            End If
                        Else
                            Exit Do
                        End If
                        tmpInt = tmpInt + 1
                    Loop While Not (tmpStrCP.Count = tmpInt)
                End If
            End If

            ' 0 is returned after both passes, including when neither buffer held a row of the
            ' group.
            fUpdatePackPlan = 0
            Exit Function

        Catch ex As Exception
            Call sErrLog(gAppName, "fUpdatePackPlan", ex.ToString)
        End Try

Exit_ErrEnd:
        fUpdatePackPlan = -1
        Exit Function

    End Function
    '********************************************************************************
    '機能　:パック計画データ（分割残数）の更新
    '
    '戻り値:0:処理済み
    '　　　-1:ファンクションエラー
    '********************************************************************************
    Public Function fUpdatePackPlan2(ByVal pstrKey As String, ByVal pdicRow As Dictionary(Of String, String)) As Integer
        ' Finds the PACKPLAN rows for one result or pack row. Keys 0–3 come from the session
        ' globals, 4 and 5 from the row's product date, shift and line, and 6 and 7 from
        ' gstrctPPDisp. Keys 8–10 come from the row's item fields, and SerialNo and TempSerial are
        ' searched as blanks. If row 0 of the result matches keys 0–10 after trimming, each
        ' returned row below status "30" is set to "30", with the row's scan date and time, the
        ' user number and its stock location.
        Dim tmpSQL As String
        Dim recData As Dictionary(Of String, String)
        Dim strSetKey(12) As String
        Dim strSetValue(12) As String
        Dim iCnt As Integer

        ' -1 stays only when an exception is caught. Every other path ends with 0.
        fUpdatePackPlan2 = -1
        Try
            recData = New Dictionary(Of String, String)
            Dim strProductDate As String = ""
            Dim strShift As String = ""
            Dim strLine As String = ""
            Dim strItemCode As String = ""
            Dim strItemInID As String = ""
            Dim strItemInCode As String = ""
            Dim strScanDate As String = ""
            Dim strScanTime As String = ""
            Dim strStockLctn As String = ""
            Dim strSerialNo As String = ""
            Dim strItemID As String = ""


            ' With pdicRow Nothing the key arrays are not filled, and the WHERE clause below is
            ' built from their empty elements.
            If pdicRow IsNot Nothing Then
                ' The row is read in place and not changed here.
                recData = pdicRow

                Dim strValue As String = Nothing

                If recData.TryGetValue("ProductDate", strValue) Then
                    strProductDate = RTrim(strValue)
                End If
                If recData.TryGetValue("Shift", strValue) Then
                    strShift = RTrim(strValue)
                End If
                If recData.TryGetValue("Line", strValue) Then
                    strLine = RTrim(strValue)
                End If
                If recData.TryGetValue("ItemCode", strValue) Then
                    strItemCode = RTrim(strValue)
                End If
                If recData.TryGetValue("ItemInID", strValue) Then
                    strItemInID = RTrim(strValue)
                End If
                If recData.TryGetValue("ItemInCode", strValue) Then
                    strItemInCode = RTrim(strValue)
                End If
                If recData.TryGetValue("ScanDate", strValue) Then
                    strScanDate = RTrim(strValue)
                End If
                If recData.TryGetValue("ScanTime", strValue) Then
                    strScanTime = RTrim(strValue)
                End If
                If recData.TryGetValue("StockLctn", strValue) Then
                    strStockLctn = RTrim(strValue)
                End If
                If recData.TryGetValue("SerialNo", strValue) Then
                    strSerialNo = RTrim(strValue)
                End If
                If recData.TryGetValue("ItemID", strValue) Then
                    strItemID = RTrim(strValue)
                End If

                strSetKey(0) = "PicsType"
                ' Keys 0–3 are used as held, untrimmed. The check below compares them with trimmed
                ' plan fields.
                strSetValue(0) = gstrctKDHT.strPackType       '集配区分
                strSetKey(1) = "Cstmid"
                strSetValue(1) = gstrctKDHT.strCstmid             '顧客ＩＤ
                strSetKey(2) = "CstmCode"
                strSetValue(2) = gstrctKDHT.strCstmCode           '顧客コード
                strSetKey(3) = "CenterCode"
                strSetValue(3) = gstrctCALNOREX.strCenterCode       'センターコード
                strSetKey(4) = "Date"
                ' The plan date key is the product date padded to 8 characters followed by a
                ' 1-character shift, 9 characters in all. For example, "123456" with shift "2"
                ' gives "123456  2".
                strSetValue(4) = rTrim(strProductDate).PadRight(8, " ") + rTrim(strShift).PadRight(1, " ")
                strSetKey(5) = "Line"
                strSetValue(5) = RTrim(strLine)                  'ライン
                strSetKey(6) = "Alratra"
                ' Alratra and CaseNo come from gstrctPPDisp, so every row passed in is matched
                ' against the currently displayed case.
                strSetValue(6) = gstrctPPDisp.strAlratra                            ''エリア分類ID
                strSetKey(7) = "CaseNo"
                strSetValue(7) = gstrctPPDisp.strCaseNo                         'ケース番号
                ' Only an ItemID of "C" uses characters 21–25 of the item code as the carton
                ' number. Every other ID searches carton "00000".
                If RTrim(strItemID) = "C" Then
                    strSetKey(8) = "CartonNo"
                    strSetValue(8) = Mid(RTrim(strItemCode), 21, 5)                      'カートン番号
                Else
                    strSetKey(8) = "CartonNo"
                    strSetValue(8) = "00000"                  'カートン番号
                End If
                strSetKey(9) = "ItemID"
                ' Keys 9 and 10 use the allocated item ID and code, not the planned item fields of
                ' the row.
                strSetValue(9) = RTrim(strItemInID)                             '商品ID
                strSetKey(10) = "ItemCode"
                strSetValue(10) = RTrim(strItemInCode)
                strSetKey(11) = "SerialNo"
                ' SerialNo and TempSerial are searched as 6 blanks. The update below replaces them
                ' with each row's own values so that it names that single row.
                strSetValue(11) = Space(6)
                strSetKey(12) = "TempSerial"
                strSetValue(12) = Space(6)
            End If
            ' The clause is built once for the search and rebuilt for each update below.
            tmpSQL = ""

            'SQL文の編成
            tmpSQL = strSetKey(0) & " = '" & fSqlStr(strSetValue(0)) & "'"
            tmpSQL = tmpSQL & " and " & strSetKey(1) & " = '" & fSqlStr(strSetValue(1)) & "'"
            tmpSQL = tmpSQL & " and " & strSetKey(2) & " = '" & fSqlStr(strSetValue(2)) & "'"
            tmpSQL = tmpSQL & " and " & strSetKey(3) & " = '" & fSqlStr(strSetValue(3)) & "'"
            tmpSQL = tmpSQL & " and " & strSetKey(4) & " = '" & fSqlStr(strSetValue(4)) & "'"
            tmpSQL = tmpSQL & " and " & strSetKey(5) & " = '" & fSqlStr(strSetValue(5)) & "'"
            tmpSQL = tmpSQL & " and " & strSetKey(6) & " = '" & fSqlStr(strSetValue(6)) & "'"
            tmpSQL = tmpSQL & " and " & strSetKey(7) & " = '" & fSqlStr(strSetValue(7)) & "'"
            tmpSQL = tmpSQL & " and " & strSetKey(8) & " = '" & fSqlStr(strSetValue(8)) & "'"
            tmpSQL = tmpSQL & " and " & strSetKey(9) & " = '" & fSqlStr(strSetValue(9)) & "'"
            tmpSQL = tmpSQL & " and " & strSetKey(10) & " = '" & fSqlStr(strSetValue(10)) & "'"
            tmpSQL = tmpSQL & " and " & strSetKey(11) & " = '" & fSqlStr(strSetValue(11)) & "'"
            tmpSQL = tmpSQL & " and " & strSetKey(12) & " = '" & fSqlStr(strSetValue(12)) & "'"

            ' The PACKPLAN result replaces tmpStr, and the update loop below reads from it.
            tmpStr = dbClient.Query("SELECT * FROM PACKPLAN WHERE " & tmpSQL)

            recData = New Dictionary(Of String, String)
            Dim strPicsTypeIN As String = ""
            Dim strCstmidIN As String = ""
            Dim strCstmCodeIN As String = ""
            Dim strCenterCodeIN As String = ""
            Dim strDateIN As String = ""
            Dim strLineIN As String = ""
            Dim strAlratraIN As String = ""
            Dim strCaseNoIN As String = ""
            Dim strCartonNoIN As String = ""
            Dim strItemIDIN As String = ""
            Dim strItemCodeIN As String = ""
            Dim strStatus As String = ""
            Dim strSerialNoIN As String = ""
            Dim strTempSerialIN As String = ""
            ' iCnt walks the plan rows from 0 in the update loop.
            iCnt = 0
            'データの取り出し

            If tmpStr.Count > 0 Then
                ' Row 0 alone decides whether any row is updated.
                recData = tmpStr(0)

                '変数の初期化

                Dim strValue As String = Nothing

                ' Plan fields are kept untrimmed here and trimmed only in the comparisons below.
                If recData.TryGetValue("PicsType", strValue) Then
                    strPicsTypeIN = strValue
                End If
                If recData.TryGetValue("Cstmid", strValue) Then
                    strCstmidIN = strValue
                End If
                If recData.TryGetValue("CstmCode", strValue) Then
                    strCstmCodeIN = strValue
                End If
                If recData.TryGetValue("CenterCode", strValue) Then
                    strCenterCodeIN = strValue
                End If
                If recData.TryGetValue("Date", strValue) Then
                    strDateIN = strValue
                End If
                If recData.TryGetValue("Line", strValue) Then
                    strLineIN = strValue
                End If

                If recData.TryGetValue("Alratra", strValue) Then
                    strAlratraIN = strValue
                End If
                If recData.TryGetValue("CaseNo", strValue) Then
                    strCaseNoIN = strValue
                End If
                If recData.TryGetValue("CartonNo", strValue) Then
                    strCartonNoIN = strValue
                End If
                If recData.TryGetValue("ItemID", strValue) Then
                    strItemIDIN = strValue
                End If

                If recData.TryGetValue("ItemCode", strValue) Then
                    strItemCodeIN = strValue
                End If
                ' Only the first returned row is checked against keys 0–10. If it differs, or the
                ' result is empty, nothing is updated and the function still returns 0.
                If strSetValue(0) = rTrim(strPicsTypeIN) Then
                    If strSetValue(1) = rTrim(strCstmidIN) Then
                        If strSetValue(2) = rTrim(strCstmCodeIN) Then
                            If strSetValue(3) = rTrim(strCenterCodeIN) Then
                                If strSetValue(4) = rTrim(strDateIN) Then
                                    If strSetValue(5) = rTrim(strLineIN) Then
                                        If strSetValue(6) = rTrim(strAlratraIN) Then
                                            If strSetValue(7) = rTrim(strCaseNoIN) Then
                                                If strSetValue(8) = rTrim(strCartonNoIN) Then
                                                    If strSetValue(9) = rTrim(strItemIDIN) Then
                                                        If strSetValue(10) = rTrim(strItemCodeIN) Then
                                                            ' Every returned row is visited, starting again from
                                                            ' row 0.
                                                            Do
                                                                recData = tmpStr(iCnt)

                                                                ' Status, SerialNo and TempSerial keep the previous
                                                                ' row's value when a row lacks that field.
                                                                If recData.TryGetValue("Status", strValue) Then
                                                                    strStatus = strValue
                                                                End If

                                                                If recData.TryGetValue("SerialNo", strValue) Then
                                                                    strSerialNoIN = strValue
                                                                End If
                                                                If recData.TryGetValue("TempSerial", strValue) Then
                                                                    strTempSerialIN = strValue
                                                                End If

                                                                ' The status comparison is on strings: "25" is below
                                                                ' "30", but a 1-character "9" is not, since "9"
                                                                ' sorts after "3". Rows at "30" or above are left
                                                                ' unchanged.
                                                                If RTrim(strStatus) < "30" Then
                                                                    strSetValue(11) = RTrim(strSerialNoIN)
                                                                    ' TempSerial joins SerialNo as a key, so two plan
                                                                    ' rows that share a serial are still told apart by
                                                                    ' their temporary serial.
                                                                    strSetValue(12) = RTrim(strTempSerialIN)
                                                                    tmpSQL = ""

                                                                    'SQL文の編成
                                                                    tmpSQL = strSetKey(0) & " = '" & fSqlStr(strSetValue(0)) & "'"
                                                                    tmpSQL = tmpSQL & " and " & strSetKey(1) & " = '" & fSqlStr(strSetValue(1)) & "'"
                                                                    tmpSQL = tmpSQL & " and " & strSetKey(2) & " = '" & fSqlStr(strSetValue(2)) & "'"
                                                                    tmpSQL = tmpSQL & " and " & strSetKey(3) & " = '" & fSqlStr(strSetValue(3)) & "'"
                                                                    tmpSQL = tmpSQL & " and " & strSetKey(4) & " = '" & fSqlStr(strSetValue(4)) & "'"
                                                                    tmpSQL = tmpSQL & " and " & strSetKey(5) & " = '" & fSqlStr(strSetValue(5)) & "'"
                                                                    tmpSQL = tmpSQL & " and " & strSetKey(6) & " = '" & fSqlStr(strSetValue(6)) & "'"
                                                                    tmpSQL = tmpSQL & " and " & strSetKey(7) & " = '" & fSqlStr(strSetValue(7)) & "'"
                                                                    tmpSQL = tmpSQL & " and " & strSetKey(8) & " = '" & fSqlStr(strSetValue(8)) & "'"
                                                                    tmpSQL = tmpSQL & " and " & strSetKey(9) & " = '" & fSqlStr(strSetValue(9)) & "'"
                                                                    tmpSQL = tmpSQL & " and " & strSetKey(10) & " = '" & fSqlStr(strSetValue(10)) & "'"
                                                                    tmpSQL = tmpSQL & " and " & strSetKey(11) & " = '" & fSqlStr(strSetValue(11)) & "'"
                                                                    tmpSQL = tmpSQL & " and " & strSetKey(12) & " = '" & fSqlStr(strSetValue(12)) & "'"
                                                                    'ステータスを済み（30）に更新
                                                                    affected_rows = dbClient.Execute("UPDATE PACKPLAN SET Status='30' , PickDate='" & fSqlStr(strScanDate) & "' , PickTime='" & fSqlStr(strScanTime) & "' , PickEmp='" & fSqlStr(gstrctKDHT.strUserNo) & "' , PickLctn1='" & fSqlStr(strStockLctn) & "' , SerialNo='" & fSqlStr(strSerialNoIN) & "' WHERE " & tmpSQL)
                                                                    ' An update that touches no row is only logged. The
                                                                    ' loop goes on and the function still returns 0.
                                                                    If affected_rows = 0 Then
                                                                        Call sErrLog(gAppName, "fUpdatePackPlan2", "Error")
                                                                    End If
                                                                End If
                                                                ' The loop ends after the last returned row. Rows at
                                                                ' "30" or above are counted but not changed.
                                                                iCnt = iCnt + 1
                                                            Loop While tmpStr.Count <> iCnt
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

            ' 0 is returned whether or not any plan row was updated. Only an exception leaves -1.
            fUpdatePackPlan2 = 0
        Catch ex As Exception
            Call sErrLog(gAppName, "fUpDatePackPlan2", ex.ToString)
        End Try

    End Function
    ''********************************************************************************
    ''機能:荷物データのソートロケーションを設定し直す
    ''
    ''機能説明:指定されたソート順に従い、商品グループ内の荷物データの
    ''　　　　　ソートロケーションを更新する。
    ''
    ''戻り値:0:処理完了
    ''　　　-1:ファンクションエラー
    ''*******************************************************************************
    Public Function SortPackCarton(ByVal pstrInput As String) As Object
        ' Reads the PACKCP rows of the current item group and rewrites SortLctn1–3 of each leading
        ' row of that group, as chosen by pstrInput. Each row's own key values are copied into
        ' strFieldValue before its UPDATE, so the WHERE clause names that row. The loop stops at
        ' the first row of another group, after the last row, or at an update that changes no row.
        Dim strSqlFields(6) As String                                                '抽出キー項目（ＳＱＬのＦｉｅｌｄ名）
        Dim strFieldValue(6) As String                                              '抽出キーセット値
        Dim strSLctn1 As String = ""             'ソートロケーション
        Dim strSLctn2 As String = ""
        Dim strSLctn3 As String = ""
        Dim tmpSQL As String
        Dim recData As Dictionary(Of String, String)

        ' The result stays -1 on an empty group, on a failed update and on an exception. It is an
        ' Integer boxed in an Object.
        SortPackCarton = -1
        Try
            'キー情報の編集
            strSqlFields(0) = "ItemGr"
            strSqlFields(1) = "ItemCode"
            strSqlFields(2) = "SortLctn1"
            strSqlFields(3) = "SortLctn2"
            strSqlFields(4) = "SortLctn3"
            strSqlFields(5) = "ItemInCode"
            strSqlFields(6) = "TempSerial"

            strFieldValue(0) = gstrctCALNOREX.strItemGr                                '商品グループ
            ' The first read searches with blanks in every key except the group. Each row's values
            ' then replace keys 1–6 for its update.
            strFieldValue(1) = Space(30)
            strFieldValue(2) = Space(5)
            strFieldValue(3) = Space(5)
            strFieldValue(4) = Space(5)                   'ソートロケーション
            strFieldValue(5) = Space(30)
            strFieldValue(6) = Space(6)

            tmpSQL = ""

            'SQL文の編成
            tmpSQL = strSqlFields(0) & " = '" & fSqlStr(strFieldValue(0)) & "'"
            tmpSQL = tmpSQL & " and " & strSqlFields(1) & " = '" & fSqlStr(strFieldValue(1)) & "'"
            tmpSQL = tmpSQL & " and " & strSqlFields(2) & " = '" & fSqlStr(strFieldValue(2)) & "'"
            tmpSQL = tmpSQL & " and " & strSqlFields(3) & " = '" & fSqlStr(strFieldValue(3)) & "'"
            tmpSQL = tmpSQL & " and " & strSqlFields(4) & " = '" & fSqlStr(strFieldValue(4)) & "'"
            tmpSQL = tmpSQL & " and " & strSqlFields(5) & " = '" & fSqlStr(strFieldValue(5)) & "'"
            tmpSQL = tmpSQL & " and " & strSqlFields(6) & " = '" & fSqlStr(strFieldValue(6)) & "'"

            ' The group result replaces tmpStr, and the loop below reads from it.
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & tmpSQL)

            recData = New Dictionary(Of String, String)
            Dim strItemGrIN As String = ""
            Dim strItemCodeIN As String = ""
            Dim strSortLctn1IN As String = ""
            Dim strSortLctn2IN As String = ""
            Dim strSortLctn3IN As String = ""
            Dim strItemInCodeIN As String = ""
            Dim strTempSerial As String = ""
            Dim strStockLctn As String = ""
            Dim strPairLctn As String = ""
            ' intCntKey walks the group result from row 0.
            Dim intCntKey As Integer = 0

            If tmpStr.Count > 0 Then
                Do
                    ' The rows are read in the order the query returned them.
                    recData = tmpStr(intCntKey)

                    Dim strValue As String = Nothing

                    If recData.TryGetValue("ItemGr", strValue) Then
                        strItemGrIN = RTrim(strValue)
                    End If
                    If recData.TryGetValue("ItemCode", strValue) Then
                        strItemCodeIN = RTrim(strValue)
                    End If
                    If recData.TryGetValue("SortLctn1", strValue) Then
                        strSortLctn1IN = RTrim(strValue)
                    End If
                    If recData.TryGetValue("SortLctn2", strValue) Then
                        strSortLctn2IN = RTrim(strValue)
                    End If
                    If recData.TryGetValue("SortLctn3", strValue) Then
                        strSortLctn3IN = RTrim(strValue)
                    End If
                    If recData.TryGetValue("ItemInCode", strValue) Then
                        strItemInCodeIN = RTrim(strValue)
                    End If
                    If recData.TryGetValue("TempSerial", strValue) Then
                        strTempSerial = RTrim(strValue)
                    End If
                    If recData.TryGetValue("StockLctn", strValue) Then
                        strStockLctn = RTrim(strValue)
                    End If
                    If recData.TryGetValue("PairLctn", strValue) Then
                        strPairLctn = RTrim(strValue)
                    End If
                    '該当データあるかいなか
                    If strFieldValue(0) = RTrim(strItemGrIN) Then
                        ' strFieldValue(0) is the untrimmed group string and is never replaced, so
                        ' each row is still compared with the same group.
                        strFieldValue(1) = rTrim(strItemCodeIN)
                        strFieldValue(2) = rTrim(strSortLctn1IN)
                        strFieldValue(3) = rTrim(strSortLctn2IN)
                        strFieldValue(4) = rTrim(strSortLctn3IN)
                        strFieldValue(5) = rTrim(strItemInCodeIN)
                        strFieldValue(6) = rTrim(strTempSerial)

                        ' A pstrInput that matches no case leaves strSLctn1–3 at the previous
                        ' row's values, or empty on the first row.
                        Select Case pstrInput
                            ' Example: stock location "AB123" gives SortLctn1 "AB123", SortLctn2
                            ' of 5 blanks and SortLctn3 of 6 blanks.
                            Case G_CONST_SORT_ASCEND
                                '昇順：置き場所
                                strSLctn1 = rTrim(strStockLctn)
                                strSLctn2 = Space(5)
                                strSLctn3 = Space(6)

                            ' Example: pair location "XY999" and stock location "AB123" give "XY",
                            ' "AB123" and 6 blanks.
                            Case G_CONST_SORT_DESCEND
                                '降順：ペアーロケーションの先頭２桁、置き場所
                                strSLctn1 = rTrim(Mid(strPairLctn, 1, 2))
                                strSLctn2 = rTrim(strStockLctn)
                                strSLctn3 = Space(6)

                            ' Example: pair "XY999" and stock "AB123" give "XY999", "AB123" and 6
                            ' blanks.
                            Case G_CONST_SORT_PASCEND
                                'ペアーロケーション昇順
                                strSLctn1 = rTrim(strPairLctn)
                                strSLctn2 = rTrim(strStockLctn)
                                strSLctn3 = Space(6)
                            ' Example: pair "XY999" and stock "AB123" give "XY", "XY999" and
                            ' "AB123", so all three sort fields carry a value.
                            Case G_CONST_SORT_PDESCEND
                                'ペアーロケーション降順
                                strSLctn1 = rTrim(Mid(strPairLctn, 1, 2))
                                strSLctn2 = rTrim(strPairLctn)
                                strSLctn3 = strStockLctn
                        End Select

                        'WHERE区の設定
                        tmpSQL = ""

                        'SQL文の編成
                        tmpSQL = strSqlFields(0) & " = '" & fSqlStr(strFieldValue(0)) & "'"
                        ' The WHERE clause repeats the row's seven key values as read, so the
                        ' statement updates that row only.
                        tmpSQL = tmpSQL & " and " & strSqlFields(1) & " = '" & fSqlStr(strFieldValue(1)) & "'"
                        tmpSQL = tmpSQL & " and " & strSqlFields(2) & " = '" & fSqlStr(strFieldValue(2)) & "'"
                        tmpSQL = tmpSQL & " and " & strSqlFields(3) & " = '" & fSqlStr(strFieldValue(3)) & "'"
                        tmpSQL = tmpSQL & " and " & strSqlFields(4) & " = '" & fSqlStr(strFieldValue(4)) & "'"
                        tmpSQL = tmpSQL & " and " & strSqlFields(5) & " = '" & fSqlStr(strFieldValue(5)) & "'"
                        tmpSQL = tmpSQL & " and " & strSqlFields(6) & " = '" & fSqlStr(strFieldValue(6)) & "'"

                        'キーによるデータの更新
                        affected_rows = dbClient.Execute("UPDATE PACKCP SET SortLctn1='" & fSqlStr(strSLctn1) & "' , SortLctn2='" & fSqlStr(strSLctn2) & "' , SortLctn3='" & fSqlStr(strSLctn3) & "' WHERE " & tmpSQL)

                        ' An update that touches no row stops the loop with -1. Rows updated
                        ' before it keep their new sort fields.
                        If affected_rows = 0 Then
                            GoTo Exit_ErrEnd                                                    '（異常終了）
                        End If

                        ' The counter advances only after a successful update.
                        intCntKey = intCntKey + 1
                    Else
                        ' The first row of another group ends the loop, and the function returns
                        ' 0. Rows after it keep their old sort fields.
                        Exit Do
                    End If
                Loop While tmpStr.Count <> intCntKey
            Else
                ' An empty group returns -1.
                GoTo Exit_ErrEnd
            End If

            ' 0 is returned once the group's leading rows have been rewritten.
            SortPackCarton = 0
            Exit Function

        Catch ex As Exception
            Call sErrLog(gAppName, "SortPackCarton", ex.ToString)
        End Try

' The GoTo paths and the Catch end here. SortPackCarton was set to -1 at entry and still holds -1.
Exit_ErrEnd:
    End Function
    ''********************************************************************************
    ''機能　:荷物データ次頁情報関数（大物用）
    ''
    ''戻り値:0
    ''********************************************************************************
    Public Function fSrchPackCP4Ohmono(Optional ByVal pintDirection As Integer = 0) As Integer
    End Function

    ''********************************************************************************
    '機能　:データ取得関数
    '
    '戻り値:0
    '********************************************************************************
    Public Function fGetGHData(ByVal pstrKey As String, ByRef pstrData As String) As Integer
    End Function
    ''********************************************************************************
    ''機能:納品チェック関数
    ''
    ''機能説明:荷物データから現品の商品ＩＤ、または部品マスタの区分で
    ''　　　　　納品中（D）が無いかテストする
    ''
    ''戻り値:0:納品中無し
    ''　　　 1:該当データ有り
    ''　　　-1:ファンクションエラー
    ''********************************************************************************
    Public Function fCheckDelivery(Optional ByVal pintCheck As Integer = 0) As Integer
        ' Checks the PACKCP rows of the current carton for a "D" mark. It returns 1 when a row's
        ' allocated item ID is "D". With pintCheck = 1 it also returns 1 when fSearchPartM returns
        ' 1 and strS6030 is "D". It returns 0 when no row does either. The carton key is built as
        ' in fSearchPackCP.
        Dim intCntKey As Integer
        Dim tmpSQL As String
        Dim strCondition(6) As String
        Dim strSetValue(6) As String
        Dim recData As Dictionary(Of String, String)
        Dim strItemGrIN As String
        Dim strItemCodeIN As String
        Dim strItemInIDIN As String
        Dim strItemInCodeIN As String
        Dim strS6030 As String

        ' The function stays at -1 on an exception and in the cases described at the scan below.
        fCheckDelivery = -1

        'キー情報の編集
        strCondition(0) = "ItemGr"
        ' These are the same seven key columns as in fSearchPackCP and SortPackCarton.
        strCondition(1) = "ItemCode"
        strCondition(2) = "SortLctn1"
        strCondition(3) = "SortLctn2"
        strCondition(4) = "SortLctn3"
        strCondition(5) = "ItemInCode"
        strCondition(6) = "TempSerial"

        '現品の商品グループ
        strSetValue(0) = gstrctCALNOREX.strItemGr
        '現品の商品コード
        strSetValue(1) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
        ' The sort and serial keys are searched as blanks of widths 5, 5, 5, 30 and 6.
        strSetValue(2) = Space(5)
        strSetValue(3) = Space(5)
        strSetValue(4) = Space(5)                   'ソートロケーション
        strSetValue(5) = Space(30)
        strSetValue(6) = Space(6)

        Try
            '検索テンポラリーの初期化
            tmpSQL = ""

            'SQL文の編成
            tmpSQL = strCondition(0) & " = '" & fSqlStr(strSetValue(0)) & "'"
            ' Each value passes through fSqlStr and is joined with "and".
            tmpSQL = tmpSQL & " and " & strCondition(1) & " = '" & fSqlStr(strSetValue(1)) & "'"
            tmpSQL = tmpSQL & " and " & strCondition(2) & " = '" & fSqlStr(strSetValue(2)) & "'"
            tmpSQL = tmpSQL & " and " & strCondition(3) & " = '" & fSqlStr(strSetValue(3)) & "'"
            tmpSQL = tmpSQL & " and " & strCondition(4) & " = '" & fSqlStr(strSetValue(4)) & "'"
            tmpSQL = tmpSQL & " and " & strCondition(5) & " = '" & fSqlStr(strSetValue(5)) & "'"
            tmpSQL = tmpSQL & " and " & strCondition(6) & " = '" & fSqlStr(strSetValue(6)) & "'"

            'データ抽出
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & tmpSQL)

            'データ初期化
            recData = New Dictionary(Of String, String)

            strItemGrIN = ""
            strItemCodeIN = ""
            strItemInIDIN = ""
            strItemInCodeIN = ""
            ' intCntKey walks the carton result from row 0.
            intCntKey = 0

            'データ取り出し
            If tmpStr.Count > 0 Then
                ' An empty carton result skips the scan and returns 0, the same as a carton
                ' without "D".
                Do
                    ' The rows are read in the order the query returned them.
                    recData = tmpStr(intCntKey)

                    Dim strValue As String = Nothing

                    If recData.TryGetValue("ItemGr", strValue) Then
                        strItemGrIN = RTrim(strValue)
                    End If
                    If recData.TryGetValue("ItemCode", strValue) Then
                        strItemCodeIN = RTrim(strValue)
                    End If
                    If recData.TryGetValue("ItemInID", strValue) Then
                        strItemInIDIN = RTrim(strValue)
                    End If
                    If recData.TryGetValue("ItemInCode", strValue) Then
                        strItemInCodeIN = RTrim(strValue)
                    End If

                    ' Rows are scanned while they belong to the current carton, whose item code is
                    ' built as in fSearchPackCP.
                    If RTrim(strItemGrIN) = strSetValue(0) AndAlso RTrim(strItemCodeIN) = strSetValue(1) Then
                        ' An allocated item ID of "D" on any row of the carton returns 1 at once.
                        If rTrim(strItemInIDIN) = "D" Then
                            ' The first "D" row returns 1. Rows after it are not checked.
                            fCheckDelivery = 1
                            Exit Function
                        Else

                            ' Only pintCheck = 1 asks for the part check. Any other value checks
                            ' the item ID alone.
                            If pintCheck = 1 Then
                                '部品マスタの区分を確認
                                If fSearchPartM(gstrctCALNOREX.strBhk, rTrim(strItemInCodeIN), strS6030) = 1 Then
                                    If strS6030 = "D" Then
                                        fCheckDelivery = 1
                                        Exit Function
                                    End If
                                Else
                                    ' With pintCheck = 1, a result from fSearchPartM other than 1
                                    ' leaves at once with -1, before later rows are read.
                                    Exit Function
                                End If

                            End If

                        End If
                    Else
                        ' A row of another group or item code ends the carton's rows.
                        fCheckDelivery = 0
                        Exit Function
                    End If

                    ' The scan also ends after the last row of the result.
                    intCntKey = intCntKey + 1
                Loop While tmpStr.Count <> intCntKey
            End If
            ' The carton's rows (the only ones the key look-up returns) hold no "D".
            fCheckDelivery = 0
        Catch ex As Exception
            ' -1 is set again here, so an exception always returns -1 whatever the function held
            ' before.
            fCheckDelivery = -1
            Call sErrLog(gAppName, "fCheckDelivery", ex.ToString)
        Finally
        End Try

        Exit Function

    End Function
    ''********************************************************************************

    '********************************************************************************
    '機能　:在庫データ在庫ステータス更新設定
    '
    '戻り値:0
    '********************************************************************************
    Public Function fUpdateStock2(ByVal pstrKey As String, ByVal pstrKey2 As String) As Integer
    End Function


End Module

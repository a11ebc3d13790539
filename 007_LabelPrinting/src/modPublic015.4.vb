Option Strict Off
Option Explicit On

Imports BTClientLib

Partial Module modPublic015

    '==========================================================================================
    'ID           :SI-VB2010-15.201,15.301
    '関数名       :fSearchPackPlan
    '機能         :PackPlanテーブルの検索処理を行う
    '返り値       :Enum [Const.Define KEY_STATUS 参照]
    Private Function fSearchPackPlan( _
        ByVal pstrctHinmei As STRCT_KEY_HINMEI, _
        ByVal pstrctPackPlan As STRCT_KEY_PACKPLAN, _
        ByRef pstrctStock() As STRCT_KEY_STOCK, _
        ByRef pstrctPackCp As STRCT_SET_PACKCP, _
        ByVal pstrSubWkItemID As String, _
        ByVal pstrctSPM As STRCT_KEY_SPM _
       ) As Integer

        ' Builds one stock entry per PACKPLAN line of this carton and part. Returns 1 on success,
        ' or when a sub SPM was found. Returns 0 when no line is kept, or when the kept quantities
        ' do not add up to the plan's Tume. Returns -1 on an exception, or when fSearchSubSPM
        ' gives anything other than 0 or 1.
        Dim strKeyField(12) As String
        Dim strKeyValue(12) As String

        Dim strWhere As String
        Dim blnHikiate As Boolean
        Dim blnSubFlg As Boolean

        Dim rowIndex As Long
        Dim totaltume As Long '土入数の加算
        Dim intIndex As Integer

        blnHikiate = False
        blnSubFlg = False
        fSearchPackPlan = -1
        Try

            strKeyField(0) = "PicsType"
            strKeyField(1) = "Cstmid"
            strKeyField(2) = "CstmCode"
            strKeyField(3) = "CenterCode"
            strKeyField(4) = "Date"
            strKeyField(5) = "Line"
            strKeyField(6) = "Alratra"
            strKeyField(7) = "CaseNo"
            strKeyField(8) = "CartonNo"
            strKeyField(9) = "ItemID"
            strKeyField(10) = "ItemCode"
            strKeyField(11) = "SerialNo" '空白を設定
            strKeyField(12) = "TempSerial"   '空白を設定

            strKeyValue(0) = pstrctPackPlan.SPM_PicsType
            strKeyValue(1) = pstrctPackPlan.SPM_CstmId
            strKeyValue(2) = pstrctPackPlan.SPM_CstmCode
            strKeyValue(3) = pstrctPackPlan.CenterCode
            ' The Date column holds the production date and the shift joined with no separator.
            strKeyValue(4) = pstrctPackCp.ProductDate & pstrctPackCp.Shift
            strKeyValue(5) = pstrctPackCp.Line
            strKeyValue(6) = pstrctPackPlan.Alratra
            strKeyValue(7) = pstrctPackPlan.CaseNo

            ' Sub work item "B" reads the plan lines stored under carton "00000" instead of this
            ' carton's own number.
            If RTrim(pstrSubWkItemID) = "B" Then
                strKeyValue(8) = "00000"
            Else
                strKeyValue(8) = pstrctPackPlan.CartonNo
            End If

            strKeyValue(9) = pstrctPackPlan.ItemID
            strKeyValue(10) = pstrctPackPlan.ItemCode
            strKeyValue(11) = Space(6)
            strKeyValue(12) = Space(6)

            strWhere = ""
            strWhere = strKeyField(0) & " = '" & fQuoteText(strKeyValue(0)) & "'"
            strWhere = strWhere + " and " & strKeyField(1) & " = '" & fQuoteText(strKeyValue(1)) & "'"
            strWhere = strWhere + " and " & strKeyField(2) & " = '" & fQuoteText(strKeyValue(2)) & "'"
            strWhere = strWhere + " and " & strKeyField(3) & " = '" & fQuoteText(strKeyValue(3)) & "'"
            strWhere = strWhere + " and " & strKeyField(4) & " = '" & fQuoteText(strKeyValue(4)) & "'"
            strWhere = strWhere + " and " & strKeyField(5) & " = '" & fQuoteText(strKeyValue(5)) & "'"
            strWhere = strWhere + " and " & strKeyField(6) & " = '" & fQuoteText(strKeyValue(6)) & "'"
            strWhere = strWhere + " and " & strKeyField(7) & " = '" & fQuoteText(strKeyValue(7)) & "'"
            strWhere = strWhere + " and " & strKeyField(8) & " = '" & fQuoteText(strKeyValue(8)) & "'"
            strWhere = strWhere + " and " & strKeyField(9) & " = '" & fQuoteText(strKeyValue(9)) & "'"
            strWhere = strWhere + " and " & strKeyField(10) & " = '" & fQuoteText(strKeyValue(10)) & "'"
            strWhere = strWhere + " and " & strKeyField(11) & " = '" & fQuoteText(strKeyValue(11)) & "'"
            strWhere = strWhere + " and " & strKeyField(12) & " = '" & fQuoteText(strKeyValue(12)) & "'"
            ' This replaces the module-level tmpStr, which fSearchStock also overwrites. The loop
            ' below reads tmpStr by index while calling fSearchSubSPM, so nothing called inside
            ' the loop may reassign it.
            tmpStr = dbClient.Query("SELECT * FROM PACKPLAN WHERE " & strWhere)


            Dim reader As Dictionary(Of String, String) = New Dictionary(Of String, String)

            Dim pub_picstype As String
            Dim pub_CstmId As String
            Dim pub_CstmCode As String
            Dim pub_CenterCode As String
            Dim pub_Date As String
            Dim pub_Line As String
            Dim pub_Alratra As String
            Dim pub_CaseNo As String
            Dim pub_CartonNo As String
            Dim pub_ItemID As String
            Dim pub_ItemCode As String
            Dim pub_TempSerial As String
            Dim pub_PartID As String
            Dim pub_PICS_Type As String
            Dim pub_Bhk As String
            Dim pub_BunkatuJ As String
            Dim pub_Tume As String
            Dim pub_PartName As String
            Dim pub_Product As String
            Dim pub_PackSeq As String
            Dim pub_CaseType As String
            Dim tmp As String

            pub_picstype = ""
            pub_CstmId = ""
            pub_Date = ""
            pub_Line = ""
            pub_Alratra = ""
            pub_CaseNo = ""
            pub_CartonNo = ""
            pub_ItemID = ""
            pub_ItemCode = ""
            pub_CstmCode = ""
            pub_PartID = ""
            pub_PICS_Type = ""
            pub_CstmId = ""
            pub_CstmCode = ""
            pub_Bhk = ""
            pub_CenterCode = ""
            pub_ItemID = ""
            pub_ItemCode = ""
            pub_BunkatuJ = ""
            pub_PartID = ""
            pub_Tume = ""
            pub_PartName = ""
            pub_Product = ""
            pub_PackSeq = ""
            pub_CaseType = ""
            pub_TempSerial = ""
            intIndex = 0

            ' The loop is entered only with at least one row, so intIndex stays within tmpStr and
            ' stops at Count.
            If tmpStr.Count > 0 Then
                Do
                    reader = tmpStr(intIndex)
                    'フィールドの取り出し
                    tmp = Nothing
                    'バインドされた変数に取得値を代入

                    If reader.TryGetValue(strKeyField(0), tmp) Then pub_picstype = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(1), tmp) Then pub_CstmId = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(2), tmp) Then pub_CstmCode = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(3), tmp) Then pub_CenterCode = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(4), tmp) Then pub_Date = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(5), tmp) Then pub_Line = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(6), tmp) Then pub_Alratra = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(7), tmp) Then pub_CaseNo = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(8), tmp) Then pub_CartonNo = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(9), tmp) Then pub_ItemID = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(10), tmp) Then pub_ItemCode = RTrim(tmp)

                    If reader.TryGetValue("PartID", tmp) Then pub_PartID = RTrim(tmp)
                    If reader.TryGetValue("PicsType", tmp) Then pub_PICS_Type = RTrim(tmp)
                    If reader.TryGetValue("Cstmid", tmp) Then pub_CstmId = RTrim(tmp)
                    If reader.TryGetValue("CstmCode", tmp) Then pub_CstmCode = RTrim(tmp)
                    If reader.TryGetValue("Bhk", tmp) Then pub_Bhk = RTrim(tmp)
                    If reader.TryGetValue("CenterCode", tmp) Then pub_CenterCode = RTrim(tmp)
                    If reader.TryGetValue("ItemID", tmp) Then pub_ItemID = RTrim(tmp)
                    If reader.TryGetValue("ItemCode", tmp) Then pub_ItemCode = RTrim(tmp)
                    If reader.TryGetValue("BunkatuJ", tmp) Then pub_BunkatuJ = RTrim(tmp)
                    If reader.TryGetValue("PartID", tmp) Then pub_PartID = RTrim(tmp)
                    If reader.TryGetValue("Tume", tmp) Then pub_Tume = RTrim(tmp)
                    If reader.TryGetValue("PartName", tmp) Then pub_PartName = RTrim(tmp)
                    If reader.TryGetValue("Product", tmp) Then pub_Product = RTrim(tmp)
                    If reader.TryGetValue("PackSeq", tmp) Then pub_PackSeq = RTrim(tmp)
                    If reader.TryGetValue("CaseType", tmp) Then pub_CaseType = RTrim(tmp)
                    If reader.TryGetValue("TempSerial", tmp) Then pub_TempSerial = RTrim(tmp)

                    ' Rows are checked again in code with trailing spaces trimmed on both sides,
                    ' so padding differences do not cause a mismatch. The first row that fails
                    ' ends the scan, and rows after it are never examined.
                    If RTrim(strKeyValue(0)) = RTrim(pub_picstype) AndAlso _
                        RTrim(strKeyValue(1)) = RTrim(pub_CstmId) AndAlso _
                        RTrim(strKeyValue(2)) = RTrim(pub_CstmCode) AndAlso _
                        RTrim(strKeyValue(3)) = RTrim(pub_CenterCode) AndAlso _
                        RTrim(strKeyValue(4)) = RTrim(pub_Date) AndAlso _
                        RTrim(strKeyValue(5)) = RTrim(pub_Line) AndAlso _
                        RTrim(strKeyValue(6)) = RTrim(pub_Alratra) AndAlso _
                        RTrim(strKeyValue(7)) = RTrim(pub_CaseNo) AndAlso _
                        RTrim(strKeyValue(8)) = RTrim(pub_CartonNo) AndAlso _
                        RTrim(strKeyValue(9)) = RTrim(pub_ItemID) AndAlso _
                        RTrim(strKeyValue(10)) = RTrim(pub_ItemCode) Then

                        '引当中Partを調査する
                        If RTrim(pstrctPackPlan.SPM_PartID) = RTrim(pub_PartID) Then
                            '同じPartがあったら
                            If strKeyValue(8) = "00000" AndAlso RTrim(pstrSubWkItemID) = "C" Then
                                ' A result of 1 records that a sub SPM exists and skips this line.
                                ' A result of 0 keeps the line. Any other value leaves the
                                ' function with -1.
                                Select Case fSearchSubSPM(pstrctSPM, pstrctPackPlan)
                                    Case 1
                                        blnSubFlg = True
                                        blnHikiate = True
                                    Case 0
                                        blnHikiate = False
                                    Case Else
                                        Exit Function
                                End Select
                            Else
                                blnHikiate = False
                            End If

                            If Not blnHikiate Then
                                '引当可能数を算出　混載指示の場合マルチ部品があるのでここで対応
                                ReDim Preserve pstrctStock(rowIndex)

                                '取得出来た項目を設定する
                                pstrctStock(rowIndex).PicsType = RTrim(pub_PICS_Type).PadRight(2, " "c)
                                pstrctStock(rowIndex).Cstmid = RTrim(pub_CstmId).PadRight(2, " "c)
                                pstrctStock(rowIndex).CstmCode = RTrim(pub_CstmCode).PadRight(8, " "c)
                                pstrctStock(rowIndex).Bhk = RTrim(pub_Bhk).PadRight(3, " "c)
                                pstrctStock(rowIndex).CenterCode = RTrim(pub_CenterCode).PadRight(5, " "c)
                                pstrctStock(rowIndex).ItemID = RTrim(pub_ItemID).PadRight(1, " "c)
                                pstrctStock(rowIndex).ItemCode = RTrim(pub_ItemCode).PadRight(30, " "c)
                                ' Qty is left-padded with zeros, so "12" becomes "00012". This is
                                ' the exact text fSearchStock then matches against STOCK.Qty.
                                ' Longer values are not cut.
                                pstrctStock(rowIndex).Qty = RTrim(pub_BunkatuJ).PadLeft(5, "0"c)


                                pstrctStock(rowIndex).PACKPLAN_PartID = RTrim(pub_PartID).PadRight(2, " "c)
                                pstrctStock(rowIndex).PACKPLAN_Tume = RTrim(pub_Tume).PadRight(5, " "c)
                                pstrctStock(rowIndex).PACKPLAN_PartName = RTrim(pub_PartName).PadRight(30, " "c)
                                ' Only the first six characters of Product are kept. mstrProductPP
                                ' ends up holding the product of the last line kept.
                                pstrctStock(rowIndex).Product = Mid(pub_Product, 1, 6).PadRight(6, " "c)
                                mstrProductPP = pstrctStock(rowIndex).Product
                                pstrctStock(rowIndex).PACKPLAN_PackNo = RTrim(pub_PackSeq).PadRight(6, " "c)
                                pstrctStock(rowIndex).PACKPLAN_CaseType = RTrim(pub_CaseType).PadRight(3, " "c)

                                ' A non-numeric BunkatuJ adds nothing to the total, while Qty
                                ' still holds its padded text. For example, kept lines of "12" and
                                ' "8" give 12 + 8 = 20, which must equal pstrctPackPlan.Tume.
                                tmp = RTrim(pub_BunkatuJ).PadLeft(5, "0"c)
                                If IsNumeric(tmp) Then
                                    totaltume = totaltume + CLng(tmp)
                                Else
                                    totaltume = totaltume + 0
                                End If
                                pstrctStock(rowIndex).PACKPLAN_TempSerial = RTrim(pub_TempSerial).PadRight(5, " "c)

                                rowIndex = rowIndex + 1
                            End If
                        End If
                    Else
                        Exit Do
                    End If
                    intIndex = intIndex + 1	'次のレコードへ
                Loop While tmpStr.Count <> intIndex

            End If

            ' When a sub SPM was found, both checks are skipped and 1 is returned, even if no
            ' stock entries were built.
            If rowIndex = 0 AndAlso Not blnSubFlg Then  'SubSPMが存在した時は対象外
                fSearchPackPlan = 0
                Exit Function
            ElseIf totaltume <> pstrctPackPlan.Tume AndAlso rowIndex <> 0 AndAlso Not blnSubFlg Then
                '管理リストの数量が不正であればここに飛ぶ
                fSearchPackPlan = 0
                Exit Function
            End If

            fSearchPackPlan = 1

        Catch ex As Exception

            Call sErrLog(gAppName, "fSearchPackPlan", ex.ToString)
        End Try

    End Function

    '==========================================================================================
    'ID           :SI-VB2010-15.201,15.301
    '関数名       :fSearchWKNumber
    '引数         :作業指示番号
    Private Function fSearchWKNumber( _
        ByVal pstrWorkNo As String, _
        ByRef pstrMaker As String, _
        ByRef pstrNohinno As String _
       ) As Integer

    End Function
    '==========================================================================================
    'ID           :SI-VB2010-15.201,15.301
    '関数名       :fSearchJump
    '引数         :メーカーコード
    '             :納品書番号
    Private Function fSearchJump( _
        ByVal pstrMaker As String, _
        ByVal pstrNohinno As String, _
        ByRef pstrS6030 As String _
       ) As Integer

    End Function
    '==========================================================================================
    'ID           :SI-VB2010-15.201,15.301
    '関数名       :fSearchStock
    '機能         :在庫テーブルの検索処理を行う
    Private Function fSearchStock( _
        ByVal pstrctHinmei As STRCT_KEY_HINMEI, _
        ByVal pstrctPackPlan As STRCT_KEY_PACKPLAN, _
        ByRef pstrctStock As STRCT_KEY_STOCK, _
        ByRef pstrctPackCp As STRCT_SET_PACKCP, _
        ByRef plngBSerial As Long _
       ) As Integer

        ' Looks for on-hand stock that matches the stock entry and reserves it. Returns 1 when a
        ' row was reserved and its location found. Returns 0 when nothing matched, after assigning
        ' a fallback serial and "?????" locations. Returns -1 on an exception, when the reserving
        ' update changed no row, or when fSearchLocation gives less than 1.
        Dim strKeyField(12) As String
        Dim strKeyValue(12) As String

        Dim strWhere As String
        Dim intResult As Integer
        Dim rowIndex As Long

        Dim strSQL As String

        fSearchStock = -1
        Try

            strKeyField(0) = "PicsType"
            strKeyField(1) = "Cstmid"
            strKeyField(2) = "CstmCode"
            strKeyField(3) = "CenterCode"
            strKeyField(4) = "Bhk"
            strKeyField(5) = "Itemid"
            strKeyField(6) = "ItemCode"
            strKeyField(7) = "ZaikoStatus"
            strKeyField(8) = "Qty"
            strKeyField(9) = "CartonType"
            strKeyField(10) = "StockDate"
            strKeyField(11) = "StockTime"
            strKeyField(12) = "SerialNo"

            strKeyValue(0) = pstrctStock.PicsType
            strKeyValue(1) = pstrctStock.Cstmid
            strKeyValue(2) = pstrctStock.CstmCode
            strKeyValue(3) = pstrctStock.CenterCode
            strKeyValue(4) = pstrctStock.Bhk
            strKeyValue(5) = pstrctStock.ItemID
            strKeyValue(6) = pstrctStock.ItemCode

            '新検品に画面、PG引当状況の検索処理を追加
            strKeyValue(7) = "3"   '指定した在庫Statusの在庫を取得


            ' Only a stock row with exactly this zero-padded quantity matches.
            strKeyValue(8) = pstrctStock.Qty

            ' For programs 3000 and 7000 the carton type key is blank. The check below then
            ' accepts the row whatever its carton type.
            If gstrctKDHT.strPrgID = G_CONST_PGID_3000 OrElse
                gstrctKDHT.strPrgID = G_CONST_PGID_7000 Then
                strKeyValue(9) = Space(3)
            Else
                strKeyValue(9) = pstrctStock.PACKPLAN_CaseType
            End If
            ' The first query matches only rows whose date, time and serial are blank. The update
            ' below reuses the values read back from the found row.
            strKeyValue(10) = Space(8)
            strKeyValue(11) = Space(4)
            strKeyValue(12) = Space(6)

            strWhere = ""
            strWhere = strKeyField(0) & " = '" & fQuoteText(strKeyValue(0)) & "'"
            strWhere = strWhere + " and " & strKeyField(1) & " = '" & fQuoteText(strKeyValue(1)) & "'"
            strWhere = strWhere + " and " & strKeyField(2) & " = '" & fQuoteText(strKeyValue(2)) & "'"
            strWhere = strWhere + " and " & strKeyField(3) & " = '" & fQuoteText(strKeyValue(3)) & "'"
            strWhere = strWhere + " and " & strKeyField(4) & " = '" & fQuoteText(strKeyValue(4)) & "'"
            strWhere = strWhere + " and " & strKeyField(5) & " = '" & fQuoteText(strKeyValue(5)) & "'"
            strWhere = strWhere + " and " & strKeyField(6) & " = '" & fQuoteText(strKeyValue(6)) & "'"
            strWhere = strWhere + " and " & strKeyField(7) & " = '" & fQuoteText(strKeyValue(7)) & "'"
            strWhere = strWhere + " and " & strKeyField(8) & " = '" & fQuoteText(strKeyValue(8)) & "'"
            strWhere = strWhere + " and " & strKeyField(9) & " = '" & fQuoteText(strKeyValue(9)) & "'"
            strWhere = strWhere + " and " & strKeyField(10) & " = '" & fQuoteText(strKeyValue(10)) & "'"
            strWhere = strWhere + " and " & strKeyField(11) & " = '" & fQuoteText(strKeyValue(11)) & "'"
            strWhere = strWhere + " and " & strKeyField(12) & " = '" & fQuoteText(strKeyValue(12)) & "'"
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strWhere)


            Dim reader As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim pub_PicsType As String
            Dim pub_Cstmid As String
            Dim pub_CstmCode As String
            Dim pub_CenterCode As String
            Dim pub_Bhk As String
            Dim pub_Itemid As String
            Dim pub_ItemCode As String
            Dim pub_ZaikoStatus As String
            Dim pub_Qty As String
            Dim pub_CartonType As String
            Dim pub_StockDate As String
            Dim pub_StockTime As String
            Dim pub_SerialNo As String
            Dim pub_Location As String
            Dim pub_CaseType As String
            Dim tmp As String

            pub_PicsType = ""
            pub_Cstmid = ""
            pub_CstmCode = ""
            pub_CenterCode = ""
            pub_Bhk = ""
            pub_Itemid = ""
            pub_ItemCode = ""
            pub_ZaikoStatus = ""
            pub_Qty = ""
            pub_CartonType = ""
            pub_StockDate = ""
            pub_StockTime = ""
            pub_SerialNo = ""
            pub_Location = ""
            pub_CaseType = ""
            strSQL = ""
            ' Only the first returned row is examined, and the Do body runs once. If that row
            ' fails the field check, no other row is tried and the fallback serial is used.
            If tmpStr.Count > 0 Then
                reader = tmpStr(0)
                Do
                    'フィールドの取り出し
                    tmp = Nothing
                    'バインドされた変数に取得値を代入

                    If reader.TryGetValue(strKeyField(0), tmp) Then pub_PicsType = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(1), tmp) Then pub_Cstmid = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(2), tmp) Then pub_CstmCode = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(3), tmp) Then pub_CenterCode = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(4), tmp) Then pub_Bhk = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(5), tmp) Then pub_Itemid = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(6), tmp) Then pub_ItemCode = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(7), tmp) Then pub_ZaikoStatus = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(8), tmp) Then pub_Qty = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(9), tmp) Then pub_CartonType = RTrim(tmp)
                    If reader.TryGetValue("StockDate", tmp) Then pub_StockDate = RTrim(tmp)
                    If reader.TryGetValue("StockTime", tmp) Then pub_StockTime = RTrim(tmp)
                    If reader.TryGetValue("SerialNo", tmp) Then pub_SerialNo = RTrim(tmp)
                    If reader.TryGetValue("Location", tmp) Then pub_Location = RTrim(tmp)
                    If reader.TryGetValue("CartonType", tmp) Then pub_CaseType = RTrim(tmp)

                    If RTrim(strKeyValue(0)) = RTrim(pub_PicsType) AndAlso
                        RTrim(strKeyValue(1)) = RTrim(pub_Cstmid) AndAlso
                        RTrim(strKeyValue(2)) = RTrim(pub_CstmCode) AndAlso
                        RTrim(strKeyValue(3)) = RTrim(pub_CenterCode) AndAlso
                        RTrim(strKeyValue(4)) = RTrim(pub_Bhk) AndAlso
                        RTrim(strKeyValue(5)) = RTrim(pub_Itemid) AndAlso
                        RTrim(strKeyValue(6)) = RTrim(pub_ItemCode) AndAlso
                        RTrim(strKeyValue(7)) = RTrim(pub_ZaikoStatus) AndAlso
                        RTrim(strKeyValue(8)) = RTrim(pub_Qty) Then
                        If RTrim(strKeyValue(9)) = RTrim(pub_CartonType) OrElse gstrctKDHT.strPrgID = G_CONST_PGID_3000 OrElse gstrctKDHT.strPrgID = G_CONST_PGID_7000 Then
                            pstrctStock.StockDate = RTrim(pub_StockDate).PadRight(8, " "c)
                            pstrctStock.StockTime = RTrim(pub_StockTime).PadRight(4, " "c)
                            pstrctStock.SerialNo = RTrim(pub_SerialNo).PadRight(6, " "c)
                            pstrctStock.Location = RTrim(pub_Location).PadRight(5, " "c)
                            ' The update key takes the carton type from the found row rather than
                            ' the requested one.
                            strKeyValue(9) = RTrim(pub_CaseType).PadRight(3, " "c)

                            rowIndex = rowIndex + 1
                        End If
                    End If
                    Exit Do

                Loop

            End If


            ' The counter is ByRef, so the caller's value advances. It wraps to 1 on reaching
            ' 9999: 9998 goes to 9999, which becomes 1, so 9999 itself is never issued. For
            ' example, 42 gives serial "B00042". Only an exact 9999 wraps.
            If rowIndex = 0 Then
                'シリアル№をカウントアップする

                plngBSerial = plngBSerial + 1
                If plngBSerial = 9999 Then
                    plngBSerial = 1
                End If
                pstrctStock.SerialNo = "B" & CStr(plngBSerial).PadLeft(5, "0"c)

                ' "?????" in both location fields marks the location as unknown.
                pstrctStock.LOCATION_PairLocation = fStrRepeat(5, "?")
                pstrctStock.Location = fStrRepeat(5, "?")
                fSearchStock = 0


            Else
                strKeyValue(10) = pstrctStock.StockDate
                strKeyValue(11) = pstrctStock.StockTime
                strKeyValue(12) = pstrctStock.SerialNo


                strWhere = ""
                strWhere = strKeyField(0) & " = '" & fQuoteText(strKeyValue(0)) & "'"
                strWhere = strWhere + " and " & strKeyField(1) & " = '" & fQuoteText(strKeyValue(1)) & "'"
                strWhere = strWhere + " and " & strKeyField(2) & " = '" & fQuoteText(strKeyValue(2)) & "'"
                strWhere = strWhere + " and " & strKeyField(3) & " = '" & fQuoteText(strKeyValue(3)) & "'"
                strWhere = strWhere + " and " & strKeyField(4) & " = '" & fQuoteText(strKeyValue(4)) & "'"
                strWhere = strWhere + " and " & strKeyField(5) & " = '" & fQuoteText(strKeyValue(5)) & "'"
                strWhere = strWhere + " and " & strKeyField(6) & " = '" & fQuoteText(strKeyValue(6)) & "'"
                strWhere = strWhere + " and " & strKeyField(7) & " = '" & fQuoteText(strKeyValue(7)) & "'"
                strWhere = strWhere + " and " & strKeyField(8) & " = '" & fQuoteText(strKeyValue(8)) & "'"
                strWhere = strWhere + " and " & strKeyField(9) & " = '" & fQuoteText(strKeyValue(9)) & "'"
                strWhere = strWhere + " and " & strKeyField(10) & " = '" & fQuoteText(strKeyValue(10)) & "'"
                strWhere = strWhere + " and " & strKeyField(11) & " = '" & fQuoteText(strKeyValue(11)) & "'"
                strWhere = strWhere + " and " & strKeyField(12) & " = '" & fQuoteText(strKeyValue(12)) & "'"

                ' Moving status from "3" to "5" reserves the row, so a later search for status "3"
                ' will not pick it again. The full 13-field key limits the update to the row that
                ' was read.
                strSQL = "UPDATE STOCK SET ZaikoStatus='5' WHERE " & strWhere
                affected_rows = dbClient.Execute(strSQL)

                ' If no row changed, the function returns -1 without looking up a location.
                If affected_rows = 0 Then
                    Exit Try
                End If

                ' A result below 1 returns -1, and the status "5" set above is not reverted here.
                intResult = fSearchLocation(pstrctStock, pstrctPackCp)
                If intResult < 1 Then
                    Exit Try
                End If
                fSearchStock = 1
            End If

        Catch ex As Exception

            ' Exceptions are only logged, and the result stays -1.
            Call sErrLog(gAppName, "fSearchStock", ex.ToString)
        End Try

    End Function

    '==========================================================================================
    '関数名       :fQuoteText
    '機能         :SQL文字列リテラル内の引用符を二重化する
    Private Function fQuoteText(ByVal pstrValue As String) As String
        ' Nothing becomes an empty string. Each single quote is doubled, so "AB'C" becomes
        ' "AB''C", which keeps the value inside its SQL string literal.
        If pstrValue Is Nothing Then
            Return ""
        End If
        Return pstrValue.Replace("'", "''")
    End Function
End Module

Option Strict Off
Option Explicit On

Imports btSysLibNet
Imports BTClientLib

Partial Module modPublic015

    '******************************************************************
    '*関数名:      fSearchSpm
    '*機能　:      01:コード検索
    '*パラメータ:  品目別仕様マスタ
    '*戻り値:      -1:例外 0:error 1:success
    '******************************************************************
    Private Function fSearchSpm(ByVal pstrctHinmei As STRCT_KEY_HINMEI, ByVal pstrctSpm As STRCT_KEY_SPM, ByRef pstrctPackPlan() As STRCT_KEY_PACKPLAN, ByRef pstrctPackCp As STRCT_SET_PACKCP, ByRef pstrSubWkItemID As String) As Integer
        ' The result starts at -1 and stays there if any step throws, since the handler only logs.
        ' It becomes 0 when no carton entry is produced and 1 when at least one is.
        fSearchSpm = -1

        Dim strTable As String   'テーブル名のバッファ
        Dim lngKeyno As Long
        Dim strKey As String
        Dim intItr1 As Integer

        Dim strcSpmCol(13) As String
        Dim strcSpmKey As String
        Dim strcSpmVal(13) As String
        Dim strKeyVal1 As String
        Dim strKeyVal2 As String
        Dim strKeyVal3 As String
        Dim strKeyVal4 As String
        Dim strKeyVal5 As String
        Dim strKeyVal6 As String
        Dim strKeyVal7 As String
        Dim strKeyVal8 As String
        Dim strKeyVal9 As String
        Dim strKeyVal10 As String
        Dim strValCartonFrom As String
        Dim strValCartonTo As String
        Dim strValYyyyMmDd As String
        Dim strValMsc As String
        Dim strValPnt As String
        Dim strValTrm As String
        Dim strValGr As String
        Dim strValPartNo As String
        Dim strValPartCl As String
        Dim strValPartZnc As String
        Dim strValCenterCode As String
        Dim strValInz As String
        Dim strValSetDaisu As String
        Dim strValCartonTume As String
        Dim strValCartonType As String
        Dim strValPartID As String
        Dim strValHosoYou As String
        Dim strValHosoTan As String
        Dim strValHosoZai As String
        Dim strValPartname As String

        Dim lngCartonFrom As Long
        Dim lngCartonTo As Long
        Dim lngSpmInnerQty As Long
        Dim lngSpmCaseQty As Long
        Dim lngOutRow As Long

        Try
            '品名or部品の選択
            If pstrSubWkItemID = "C" Then                               '品名
                ' Only "C" selects the product table. Any other value, including an empty string,
                ' selects the part table.
                strTable = "SPM"
                strKey = "SPMKEY01"
            Else                                                        '部品
                strTable = "SUBSPM"
                strKey = "SUBSPMKEY01"
            End If

            strcSpmCol(0) = "YYYYMMDD"
            strcSpmCol(1) = "PicsType"
            strcSpmCol(2) = "CstmId"
            strcSpmCol(3) = "CstmCode"
            strcSpmCol(4) = "Msc"
            strcSpmCol(5) = "Pnt"
            strcSpmCol(6) = "Trm"
            strcSpmCol(7) = "Gr"
            strcSpmCol(8) = "CartonFrom"
            strcSpmCol(9) = "CartonTo"
            strcSpmCol(10) = "PartNo"
            strcSpmCol(11) = "PartID"
            strcSpmCol(12) = "PartCL"
            strcSpmCol(13) = "PartZnc"

            strcSpmVal(0) = pstrctSpm.YYYYMMDD
            strcSpmVal(1) = gstrctKDHT.strPackType
            strcSpmVal(2) = gstrctKDHT.strCstmid
            strcSpmVal(3) = gstrctKDHT.strCstmCode
            strcSpmVal(4) = pstrctSpm.Msc
            strcSpmVal(5) = pstrctSpm.Pnt
            strcSpmVal(6) = pstrctSpm.Trm
            strcSpmVal(7) = pstrctSpm.Gr
            strcSpmVal(8) = pstrctSpm.CartonFrom
            strcSpmVal(9) = pstrctSpm.CartonTo
            ' The part key columns are matched against blanks of widths 10, 2, 2 and 1, so only
            ' records whose part number, ID, class and Znc fields hold exactly those blanks are
            ' selected.
            strcSpmVal(10) = Space(10)
            strcSpmVal(11) = Space(2)
            strcSpmVal(12) = Space(2)
            strcSpmVal(13) = Space(1)

            strcSpmKey = ""
            ' Each value has its single quotes doubled so that it stays inside its quoted literal
            ' in the WHERE clause.
            strcSpmKey = strcSpmCol(0) & " = '" & Replace(strcSpmVal(0), "'", "''") & "'"    'YYYMMMDD
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(1) & " = '" & Replace(strcSpmVal(1), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(2) & " = '" & Replace(strcSpmVal(2), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(3) & " = '" & Replace(strcSpmVal(3), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(4) & " = '" & Replace(strcSpmVal(4), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(5) & " = '" & Replace(strcSpmVal(5), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(6) & " = '" & Replace(strcSpmVal(6), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(7) & " = '" & Replace(strcSpmVal(7), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(8) & " = '" & Replace(strcSpmVal(8), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(9) & " = '" & Replace(strcSpmVal(9), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(10) & " = '" & Replace(strcSpmVal(10), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(11) & " = '" & Replace(strcSpmVal(11), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(12) & " = '" & Replace(strcSpmVal(12), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(13) & " = '" & Replace(strcSpmVal(13), "'", "''") & "'"

            'DB検索
            tmpStr = dbClient.Query("SELECT * FROM " & strTable & " WHERE " & strcSpmKey)


            Dim dict As Dictionary(Of String, String) = New Dictionary(Of String, String)

            'DBファイル（スキーマ）の変数定義
            strKeyVal1 = ""
            strKeyVal2 = ""
            strKeyVal3 = ""
            strKeyVal4 = ""
            strKeyVal5 = ""
            strKeyVal6 = ""
            strKeyVal7 = ""
            strKeyVal8 = ""
            strKeyVal9 = ""
            strKeyVal10 = ""

            strValCartonFrom = ""
            strValCartonTo = ""
            strValYyyyMmDd = ""
            strValMsc = ""
            strValPnt = ""
            strValTrm = ""
            strValGr = ""
            strValPartNo = ""
            strValPartCl = ""
            strValPartZnc = ""
            strValCenterCode = ""
            strValInz = ""
            strValSetDaisu = ""
            strValCartonTume = ""
            strValCartonType = ""
            strValPartID = ""
            strValHosoYou = ""
            strValHosoTan = ""
            strValHosoZai = ""
            strValPartname = ""
            ' The row index and the output index both start at zero. lngOutRow then keeps counting
            ' across all rows, so entries from later rows follow those of earlier rows in one
            ' array.
            intItr1 = 0
            lngOutRow = 0

            ' With no rows the loop is skipped and the function returns 0 with the count set to
            ' zero.
            If tmpStr.Count > 0 Then

                Do

                    dict = tmpStr(intItr1)

                    Dim str As String = Nothing
                    If dict.TryGetValue(strcSpmCol(0), str) Then strKeyVal1 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(1), str) Then strKeyVal2 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(2), str) Then strKeyVal3 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(3), str) Then strKeyVal4 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(4), str) Then strKeyVal5 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(5), str) Then strKeyVal6 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(6), str) Then strKeyVal7 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(7), str) Then strKeyVal8 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(8), str) Then strKeyVal9 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(9), str) Then strKeyVal10 = RTrim(str)

                    ' The field variables are not cleared for each row. A column missing from a
                    ' row keeps the value read from the previous row.
                    If dict.TryGetValue("CartonFrom", str) Then strValCartonFrom = RTrim(str)
                    If dict.TryGetValue("CartonTo", str) Then strValCartonTo = RTrim(str)
                    If dict.TryGetValue("YYYYMMDD", str) Then strValYyyyMmDd = RTrim(str)
                    If dict.TryGetValue("Msc", str) Then strValMsc = RTrim(str)
                    If dict.TryGetValue("Pnt", str) Then strValPnt = RTrim(str)
                    If dict.TryGetValue("Trm", str) Then strValTrm = RTrim(str)
                    If dict.TryGetValue("Gr", str) Then strValGr = RTrim(str)
                    If dict.TryGetValue("PartNo", str) Then strValPartNo = RTrim(str)
                    If dict.TryGetValue("PartCL", str) Then strValPartCl = RTrim(str)
                    If dict.TryGetValue("PartZnc", str) Then strValPartZnc = RTrim(str)
                    If dict.TryGetValue("CenterCode", str) Then strValCenterCode = RTrim(str)
                    If dict.TryGetValue("Inz", str) Then strValInz = RTrim(str)
                    If dict.TryGetValue("SetDaisu", str) Then strValSetDaisu = RTrim(str)
                    If dict.TryGetValue("CartonTume", str) Then strValCartonTume = RTrim(str)
                    If dict.TryGetValue("CartonType", str) Then strValCartonType = RTrim(str)
                    If dict.TryGetValue("PartID", str) Then strValPartID = RTrim(str)
                    If dict.TryGetValue("HosoYou", str) Then strValHosoYou = RTrim(str)
                    If dict.TryGetValue("HosoTan", str) Then strValHosoTan = RTrim(str)
                    If dict.TryGetValue("HosoZai", str) Then strValHosoZai = RTrim(str)
                    If dict.TryGetValue("PartName", str) Then strValPartname = RTrim(str)

                    '------------- 20210212 変更開始 -------------------------
                    If RTrim(strcSpmVal(0)) <> RTrim(strKeyVal1) _
                         OrElse RTrim(strcSpmVal(1)) <> RTrim(strKeyVal2) _
                         OrElse RTrim(strcSpmVal(2)) <> RTrim(strKeyVal3) _
                         OrElse RTrim(strcSpmVal(3)) <> RTrim(strKeyVal4) _
                         OrElse RTrim(strcSpmVal(4)) <> RTrim(strKeyVal5) _
                         OrElse RTrim(strcSpmVal(5)) <> RTrim(strKeyVal6) _
                         OrElse RTrim(strcSpmVal(6)) <> RTrim(strKeyVal7) _
                         OrElse RTrim(strcSpmVal(7)) <> RTrim(strKeyVal8) _
                         OrElse RTrim(strcSpmVal(8)) <> RTrim(strKeyVal9) _
                         OrElse RTrim(strcSpmVal(9)) <> RTrim(strKeyVal10) Then
                        '------------- 20210212 変更終了 -------------------------
                        Exit Do
                    End If

                    ' A blank or non-numeric carton number makes CLng throw. The handler then logs
                    ' it and the function returns -1.
                    lngCartonFrom = CLng(strValCartonFrom)
                    lngCartonTo = CLng(strValCartonTo)

                    ' Each number in the inclusive range produces one entry. For example, From 3
                    ' and To 5 give cartons 00003, 00004 and 00005. When From is greater than To,
                    ' the row produces nothing.
                    For lngKeyno = lngCartonFrom To lngCartonTo

                        'ｶｰﾄﾝ数分加算
                        ReDim Preserve pstrctPackPlan(lngOutRow)

                        pstrctPackPlan(lngOutRow).Product = strValYyyyMmDd                          '適用開始年月日
                        ' The three code parts are padded to 7, 3 and 3 characters, giving 13 in
                        ' all. PadRight does not shorten a longer value, so it would shift the
                        ' later parts.
                        pstrctPackPlan(lngOutRow).Alratra = RTrim(strValMsc).PadRight(7, " "c) _
                                                & RTrim(strValPnt).PadRight(3, " "c) _
                                                & RTrim(strValTrm).PadRight(3, " "c)                '製品検査請求(6桁):4in
                        ' Only Gr is padded, to 2 characters. Lot and Seq are joined as they are
                        ' passed in.
                        pstrctPackPlan(lngOutRow).CaseNo = pstrctHinmei.Lot _
                                                & RTrim(strValGr).PadRight(2, " "c) _
                                                & pstrctHinmei.Seq                                  'Case No
                        ' The carton number is zero-filled to 5 digits, so 12 becomes "00012".
                        pstrctPackPlan(lngOutRow).CartonNo = CStr(lngKeyno).PadLeft(5, "0"c)        'ﾊﾟｯｸNo
                        pstrctPackPlan(lngOutRow).ItemCode = RTrim(strValPartNo).PadRight(10, " "c) _
                                                   & RTrim(strValPartCl).PadRight(2, " "c) _
                                                   & RTrim(strValPartZnc).PadRight(1, " "c)         '品目CD
                        pstrctPackPlan(lngOutRow).CenterCode = RTrim(strValCenterCode).PadRight(5, " "c) 'ｾﾝﾀｰ品番計画マスタ取得
                        ' IsNumeric is False for an empty string, so a blank or non-numeric count
                        ' falls back to 1. This keeps the product of the two counts from becoming
                        ' zero.
                        If IsNumeric(strValInz) Then
                            lngSpmInnerQty = CLng(strValInz)
                        Else
                            lngSpmInnerQty = 1
                        End If
                        If IsNumeric(strValSetDaisu) Then
                            lngSpmCaseQty = CLng(strValSetDaisu)                                    'SPM セット台数
                        Else
                            lngSpmCaseQty = 1
                        End If

                        ' Unlike the counts above, a non-numeric carton fill quantity falls back
                        ' to 0.
                        If IsNumeric(strValCartonTume) Then
                            pstrctPackPlan(lngOutRow).Tume = CLng(strValCartonTume)                 'カートン詰数
                        Else
                            pstrctPackPlan(lngOutRow).Tume = 0                                      'カートン詰数
                        End If

                        pstrctPackPlan(lngOutRow).SPM_PicsType = gstrctKDHT.strPackType             '客先パッキング仕様タイプ[PICS]
                        pstrctPackPlan(lngOutRow).SPM_CstmId = gstrctKDHT.strCstmid                 '客先ID[PICS]
                        pstrctPackPlan(lngOutRow).SPM_CstmCode = gstrctKDHT.strCstmCode             '品目CD[PICS]
                        pstrctPackPlan(lngOutRow).SPM_ItemInCode = RTrim(strValPartNo).PadRight(10, " "c) _
                                                   & RTrim(strValPartCl).PadRight(2, " "c) _
                                                   & RTrim(strValPartZnc).PadRight(1, " "c)         'SPM 品目CD[PICS]
                        pstrctPackPlan(lngOutRow).SPM_ItemInCodeDisp = fDispItemChg(DispItemChg.ToLorvitra, pstrctPackPlan(lngOutRow).SPM_ItemInCode)    'SPM 品目CD[PICS](表示用)
                        ' This field takes the trimmed text as it is, not the numeric Tume value.
                        ' A non-numeric value is therefore still zero-filled here, while Tume
                        ' becomes 0.
                        pstrctPackPlan(lngOutRow).SPM_PackQtyP = RTrim(strValCartonTume).PadLeft(5, "0"c)   'SPM 個装数[PICS]
                        ' The quantity per case is the inner count times the set count. For
                        ' example, Inz 4 and SetDaisu 3 give "00012".
                        pstrctPackPlan(lngOutRow).SPM_CaseQty = CStr(lngSpmInnerQty * lngSpmCaseQty).PadLeft(5, "0"c)   'SPM 入数×セット台数
                        pstrctPackPlan(lngOutRow).SPM_CartonType = RTrim(strValCartonType).PadRight(3, " "c)    'SPM カートン種類[PICS]
                        ' These two packaging fields are padded on the right with "0", not with
                        ' spaces.
                        pstrctPackPlan(lngOutRow).SPM_HosoYou = RTrim(strValHosoYou).PadRight(2, "0"c)     'SPM 補充用包装仕様 包材要素 用途区分[PICS]
                        pstrctPackPlan(lngOutRow).SPM_HosoTan = RTrim(strValHosoTan).PadRight(5, "0"c)     'SPM 補充用包装仕様 包材要素 単位区分[PICS]
                        pstrctPackPlan(lngOutRow).SPM_HosoZai = RTrim(strValHosoZai).PadRight(3, " "c)     'SPM 補充用包装仕様 包材要素 使用可能区分[PICS]
                        pstrctPackPlan(lngOutRow).SPM_Inz = RTrim(strValInz).PadRight(5, " "c)             'SPM 入数 [PICS]
                        pstrctPackPlan(lngOutRow).SPM_SetDaisu = RTrim(strValSetDaisu).PadRight(3, " "c)   'SPM セット台数[PICS]
                        pstrctPackPlan(lngOutRow).SPM_PartID = RTrim(strValPartID).PadRight(2, " "c)       'SPM パーツID[PICS]

                        pstrctPackPlan(lngOutRow).ItemID = "P"


                        lngOutRow += 1

                    Next lngKeyno

                    '------------- 20210212 変更開始 -------------------------
                    intItr1 += 1
                    If tmpStr.Count = intItr1 Then Exit Do
                    '------------- 20210212 変更終了 -------------------------

                Loop
            End If

            ' The case count is stored even when it is zero. It is not updated when an exception
            ' is caught.
            gstrctPPDisp.intNumOfCase = lngOutRow

            ' Zero entries means the array passed in is returned without change.
            If lngOutRow = 0 Then
                fSearchSpm = 0
                Exit Function
            End If

            fSearchSpm = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchSpm", ex.ToString)

        End Try
    End Function

End Module

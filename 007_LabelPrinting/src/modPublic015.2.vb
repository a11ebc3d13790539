Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module modPublic015

    '************************************************************************************************
    '*　機能：梱包パレットに子品番を設定するための検索を行う
    '*　戻値：0　　　：該当するレコードなし（異常）
    '* 　　：正の値 ：該当したレコードあり
    '*　　　：負の値 ：検索のエラー
    '************************************************************************************************
    Public Function fSearchData2(ByRef pstrctHinmei As modConstCALNOREX.STRCT_KEY_HINMEI, ByRef pstrctTrans As modConstCALNOREX.STRCT_KEY_TRANS, ByRef pstrctPlan As modConstCALNOREX.STRCT_KEY_PLAN) As Integer
        Dim strctPackCp As modConstCALNOREX.STRCT_SET_PACKCP
        Dim strctPackPlan() As modConstCALNOREX.STRCT_KEY_PACKPLAN
        Dim lngIdxPP As Long
        Dim lngIdxTR As Long

        Dim lngNumOfItemCode As Long = 0
        Dim strctStock() As modConstCALNOREX.STRCT_KEY_STOCK
        Dim lngIdxSTK As Long

        Dim intRtn As Integer
        Dim intMode As Integer
        Dim strctSpm As modConstCALNOREX.STRCT_KEY_SPM

        Dim strPalLctn As String
        Dim aryFieldName(2), aryFindData(2) As String

        ' -1 stays the result for every abort below that does not set its own value. That includes
        ' a failed section update, section search, stock search or pack record write.
        fSearchData2 = -1
        intMode = 0

        pstrctTrans.SubWKItemId = "Z"

        ' The first transfer search uses SubWKItemId "Z". A result of 0 means the transfer row did
        ' not match. fSearchPlan then runs with pblnLoad False and rebuilds the transfer keys from
        ' the plan, and the loop searches again with them. The loop ends only on 1 or on an error.
        Do While intMode = 0
            intMode = fSearchTrans(pstrctHinmei, pstrctTrans, strctSpm, strctPackCp)
            If intMode = -1 Then
                'エラー時は処理を中止する
                GoTo ExitFunction
            End If
            If intMode = 1 Then
                intRtn = fSearchPlan(pstrctHinmei, pstrctTrans, pstrctPlan, strctPackCp, True)
            Else
                intRtn = fSearchPlan(pstrctHinmei, pstrctTrans, pstrctPlan, strctPackCp, False)
            End If

            ' fSearchPlan gives -1 for no row or an exception. It gives -2 when the row's pack
            ' type or customer differ after trimming. Either value becomes this result.
            If intRtn < 1 Then
                If intRtn = -1 Then
                    'エラー時は処理を中止する
                Else   '該当なしがレスポンスの時は処理をしない
                End If
                fSearchData2 = intRtn
                GoTo ExitFunction
            End If
        Loop

        ' Result 6 is returned before the section is marked, so the VANPJ row is left unchanged.
        If wfCheckPackCP(pstrctPlan) = 1 Then
            ''台帳に梱包引当済のレコードがあるとき
            fSearchData2 = 6
            GoTo ExitFunction
        End If

        ' This must run after fSearchTrans. Mode 0 writes CartonFrom, CartonTo and Dansa from the
        ' module fields that only fSearchTrans sets. If no VANPJ row matches the center and
        ' section, zero rows are updated and this aborts with -1.
        If fUpdSection(0, pstrctPlan) = False Then
            GoTo ExitFunction
        End If


        ' A zero result carries on; only a negative one aborts.
        intRtn = fSearchSection(pstrctHinmei, pstrctTrans, pstrctPlan, strctPackCp)

        If intRtn < 0 Then
            GoTo ExitFunction
        End If

        gstrctPPDisp.strSeq = pstrctPlan.PackSeq
        gstrctPPDisp.strMsc = pstrctHinmei.Msc
        gstrctPPDisp.strPNT = pstrctHinmei.Pnt
        gstrctPPDisp.strTRM = pstrctHinmei.Trm
        ' The parts are padded on the left to 7, 3 and 3, giving 13 characters. fSearchPlan
        ' already padded them on the right to these widths, so only shorter values change.
        gstrctPPDisp.strAlratra = pstrctHinmei.Msc.PadLeft(7, " ") & pstrctHinmei.Pnt.PadLeft(3, " ") & pstrctHinmei.Trm.PadLeft(3, " ")
        ' Seq is already two wide from fSearchPlan, so "1" arrives as "1 " and no "0" is added.
        ' Lot "123", Gr "05" and Seq "01" give "1230501".
        gstrctPPDisp.strCaseNo = pstrctHinmei.Lot & pstrctHinmei.Gr.PadLeft(2, " ") & pstrctHinmei.Seq.PadRight(2, "0")
        gstrctPPDisp.strCrtnFrom = strctSpm.CartonFrom
        gstrctPPDisp.strCrtnTo = strctSpm.CartonTo
        gstrctPPDisp.strCrtnNo = strctSpm.CartonFrom
        gstrctPPDisp.strCrtnType = ""

        intRtn = fSearchSpm(pstrctHinmei, strctSpm, strctPackPlan, strctPackCp, pstrctTrans.SubWKItemId)

        If intRtn < 1 Then
            If intRtn = -1 Then 'エラー時は処理を中止する
            Else   '該当なしの時は処理をしない
            End If
            fSearchData2 = intRtn
            GoTo ExitFunction
        Else
            For lngIdxPP = 0 To strctPackPlan.Length - 1
                ' This is cleared before each call, so Nothing afterwards means this plan row has
                ' no stock rather than a leftover array from the previous row.
                strctStock = Nothing
                intRtn = fSearchPackPlan(pstrctHinmei, strctPackPlan(lngIdxPP), strctStock, strctPackCp, pstrctTrans.SubWKItemId, strctSpm)
                If intRtn < 1 Then
                    If intRtn = -1 Then  'エラー時は処理を中止する
                    Else   '該当なしの時は処理をしない
                    End If
                    fSearchData2 = intRtn
                    GoTo ExitFunction
                Else
                    ' The count kept here is of plan rows with no stock, and it is subtracted at
                    ' the end. For example, 5 plan rows with 2 empty give an item count of 3.
                    If strctStock Is Nothing Then
                        '在庫がない場合、商品点数を減算する
                        lngNumOfItemCode = lngNumOfItemCode + 1
                    Else
                        For lngIdxSTK = 0 To strctStock.Length - 1
                            intRtn = fSearchStock(pstrctHinmei, strctPackPlan(lngIdxPP), strctStock(lngIdxSTK), strctPackCp, lngIdxTR)

                            ' Only a negative stock result aborts; zero still writes the pack
                            ' record.
                            If intRtn < 0 Then
                                GoTo ExitFunction
                            End If

                            strPalLctn = fSearchPalLctn(strctSpm.YYYYMMDD, strctSpm.Msc, strctSpm.Gr, strctPackPlan(lngIdxPP).CartonNo)

                            ' A failure here returns -1, with the totals for earlier stock rows
                            ' already added to gstrctPPDisp.
                            If Not fSetPackCp(pstrctHinmei, strctPackCp, pstrctTrans, strctSpm, strctPackPlan(lngIdxPP), strctStock(lngIdxSTK), pstrctPlan, strPalLctn) Then
                                GoTo ExitFunction
                            End If

                            '成功した時は数量を加算する
                            gstrctPPDisp.intNumOfPkg = gstrctPPDisp.intNumOfPkg + 1
                            ' Both totals use the same key of carton number, location and
                            ' right-trimmed item code, so change them together.
                            gstrctPPDisp.fSetQty(strctPackPlan(lngIdxPP).CartonNo & strctStock(lngIdxSTK).Location & RTrim(strctStock(lngIdxSTK).ItemCode), strctStock(lngIdxSTK).Qty, 0)
                            gstrctPPDisp.fSetPkg(strctPackPlan(lngIdxPP).CartonNo & strctStock(lngIdxSTK).Location & RTrim(strctStock(lngIdxSTK).ItemCode), 1, 0)
                        Next
                    End If
                End If
                ' This is written on every plan row, so the carton type shown is the last row's,
                ' even when that row had no stock.
                gstrctPPDisp.strCrtnType = strctPackPlan(lngIdxPP).SPM_CartonType
                ' The case count below is worked out again from the same carton range on every
                ' pass. For example, "00003" to "00007" gives 5. CLng throws on a blank or
                ' non-numeric range, and there is no Try here, so the exception reaches the
                ' caller.
                gstrctPPDisp.strLine = pstrctPlan.KasoLine

                '箱数を計算する
                gstrctPPDisp.intNumOfCase = CLng(gstrctPPDisp.strCrtnTo) - CLng(gstrctPPDisp.strCrtnFrom) + 1
            Next

            gstrctPPDisp.fSetNumOfItem(strctPackPlan.Length - lngNumOfItemCode)

            ' 1 is returned only after every plan row and every stock row has been written.
            fSearchData2 = 1
        End If

ExitFunction:
    End Function
    ''' <summary>
    ''' Reads the PLAN row for a 13-column exact key and copies it, padded to fixed widths, into the
    ''' case, plan and transfer keys and into gstrctAlratraCase. It returns 1 when found, -1 for no row
    ''' or an exception, and -2 when the trimmed pack type or customer do not match.
    ''' </summary>
    Private Function fSearchPlan(ByRef pstrctHinmei As modConstCALNOREX.STRCT_KEY_HINMEI, ByRef pstrctTrans As modConstCALNOREX.STRCT_KEY_TRANS, ByRef pstrctPlan As modConstCALNOREX.STRCT_KEY_PLAN, ByRef pstrctPackCp As modConstCALNOREX.STRCT_SET_PACKCP, Optional ByVal pblnLoad As Boolean = False) As Integer
        Dim aryFieldName(12), aryFindData(12) As String
        Dim strCstmId, strCstmCode, strPackType, strMsc, strPnt, strTrm, strLot, strGr, strSeq, strPackSeq, strKasoLine, strYYYYMMDD, strYYYYMMDDS, strKukuri, strOffdate, strOfftime, strLine As String
        Dim strWhere As String
        Dim lngCount As Long
        Dim items As Dictionary(Of String, String)

        fSearchPlan = -1


        Try

            aryFieldName(0) = "PicsType"
            aryFieldName(1) = "CstmId"
            aryFieldName(2) = "CstmCode"
            aryFieldName(3) = "YYYYMMDDS"
            aryFieldName(4) = "Line"
            aryFieldName(5) = "OffDate"
            aryFieldName(6) = "OffTime"
            aryFieldName(7) = "Msc"
            aryFieldName(8) = "Pnt"
            aryFieldName(9) = "Trm"
            aryFieldName(10) = "Lot"
            aryFieldName(11) = "Gr"
            aryFieldName(12) = "Seq"

            aryFindData(0) = gstrctKDHT.strPackType
            aryFindData(1) = gstrctKDHT.strCstmid
            aryFindData(2) = gstrctKDHT.strCstmCode
            aryFindData(3) = pstrctPlan.YYYYMMDDS
            aryFindData(4) = pstrctPlan.Line
            aryFindData(5) = pstrctPlan.OffDate
            aryFindData(6) = pstrctPlan.OffTime
            aryFindData(7) = pstrctPlan.Msc
            aryFindData(8) = pstrctPlan.Pnt
            aryFindData(9) = pstrctPlan.Trm
            aryFindData(10) = pstrctPlan.Lot
            aryFindData(11) = pstrctPlan.Gr
            aryFindData(12) = pstrctPlan.Seq
            '------------------------
            strWhere = ""
            strWhere = aryFieldName(0) & " = '" & fSqlStr(aryFindData(0)) & "'"
            strWhere = strWhere & " and " & aryFieldName(1) & " = '" & fSqlStr(aryFindData(1)) & "'"
            strWhere = strWhere & " and " & aryFieldName(2) & " = '" & fSqlStr(aryFindData(2)) & "'"
            strWhere = strWhere & " and " & aryFieldName(3) & " = '" & fSqlStr(aryFindData(3)) & "'"
            strWhere = strWhere & " and " & aryFieldName(4) & " = '" & fSqlStr(aryFindData(4)) & "'"
            strWhere = strWhere & " and " & aryFieldName(5) & " = '" & fSqlStr(aryFindData(5)) & "'"
            strWhere = strWhere & " and " & aryFieldName(6) & " = '" & fSqlStr(aryFindData(6)) & "'"
            strWhere = strWhere & " and " & aryFieldName(7) & " = '" & fSqlStr(aryFindData(7)) & "'"
            strWhere = strWhere & " and " & aryFieldName(8) & " = '" & fSqlStr(aryFindData(8)) & "'"
            strWhere = strWhere & " and " & aryFieldName(9) & " = '" & fSqlStr(aryFindData(9)) & "'"
            strWhere = strWhere & " and " & aryFieldName(10) & " = '" & fSqlStr(aryFindData(10)) & "'"
            strWhere = strWhere & " and " & aryFieldName(11) & " = '" & fSqlStr(aryFindData(11)) & "'"
            strWhere = strWhere & " and " & aryFieldName(12) & " = '" & fSqlStr(aryFindData(12)) & "'"

            ' Only the first row of the result is used.
            tmpStr = dbClient.Query("SELECT * FROM PLAN WHERE " & strWhere)

            items = New Dictionary(Of String, String)

            strPackType = ""
            strCstmId = ""
            strCstmCode = ""
            strMsc = ""
            strPnt = ""
            strTrm = ""
            strLot = ""
            strGr = ""
            strSeq = ""
            strYYYYMMDD = ""
            strYYYYMMDDS = ""
            strOffdate = ""
            strOfftime = ""
            strPackSeq = ""
            strLine = ""
            strKasoLine = ""
            strKukuri = ""

            If (tmpStr.Count > 0) Then

                items = tmpStr(0)

                Dim value As String = Nothing
                If (items.TryGetValue(aryFieldName(0), value)) Then
                    strPackType = RTrim(value)
                End If
                If (items.TryGetValue(aryFieldName(1), value)) Then
                    strCstmId = RTrim(value)
                End If
                If (items.TryGetValue(aryFieldName(2), value)) Then
                    strCstmCode = RTrim(value)
                End If
                If (items.TryGetValue("Msc", value)) Then
                    strMsc = RTrim(value)
                End If
                If (items.TryGetValue("Pnt", value)) Then
                    strPnt = RTrim(value)
                End If
                If (items.TryGetValue("Trm", value)) Then
                    strTrm = RTrim(value)
                End If
                If (items.TryGetValue("Lot", value)) Then
                    strLot = RTrim(value)
                End If
                If (items.TryGetValue("Gr", value)) Then
                    strGr = RTrim(value)
                End If
                If (items.TryGetValue("Seq", value)) Then
                    strSeq = RTrim(value)
                End If
                If (items.TryGetValue("YYYYMMDD", value)) Then
                    strYYYYMMDD = RTrim(value)
                End If
                If (items.TryGetValue("YYYYMMDDS", value)) Then
                    strYYYYMMDDS = RTrim(value)
                End If
                If (items.TryGetValue("OffDate", value)) Then
                    strOffdate = RTrim(value)
                End If
                If (items.TryGetValue("OffTime", value)) Then
                    strOfftime = RTrim(value)
                End If
                If (items.TryGetValue("PackSeq", value)) Then
                    strPackSeq = RTrim(value)
                End If
                If (items.TryGetValue("Line", value)) Then
                    strLine = RTrim(value)
                End If
                If (items.TryGetValue("KasoLine", value)) Then
                    strKasoLine = RTrim(value)
                End If
                If (items.TryGetValue("Kukuri", value)) Then
                    strKukuri = RTrim(value)
                End If



                lngCount = 0
                '条件を満たすデータがある場合のみ
                If RTrim(aryFindData(0)) = RTrim(strPackType) Then
                    If RTrim(aryFindData(1)) = RTrim(strCstmId) Then
                        If RTrim(aryFindData(2)) = RTrim(strCstmCode) Then
                            lngCount = lngCount + 1
                        End If
                    End If
                End If

                If lngCount = 0 Then
                    'レコードなし
                    fSearchPlan = -2
                    GoTo ExitFunction
                End If

                ' RTrim then PadRight gives each field exactly its width when it is shorter. A
                ' longer value is kept whole, which would shift every string built by joining
                ' these fields.
                pstrctHinmei.Msc = RTrim(strMsc).PadRight(7, " "c)
                pstrctHinmei.Pnt = RTrim(strPnt).PadRight(3, " "c)
                pstrctHinmei.Trm = RTrim(strTrm).PadRight(3, " "c)

                pstrctHinmei.Lot = RTrim(strLot).PadRight(3, " "c)
                pstrctHinmei.Gr = RTrim(strGr).PadRight(2, " "c)
                pstrctHinmei.Seq = RTrim(strSeq).PadRight(2, " "c)

                pstrctPlan.YYYYMMDD = RTrim(strYYYYMMDD).PadRight(8, " "c)
                pstrctPlan.YYYYMMDDS = RTrim(strYYYYMMDDS).PadRight(9, " "c)

                pstrctPlan.Msc = pstrctHinmei.Msc
                pstrctPlan.Pnt = pstrctHinmei.Pnt
                pstrctPlan.Trm = pstrctHinmei.Trm
                pstrctPlan.Lot = pstrctHinmei.Lot
                pstrctPlan.Gr = pstrctHinmei.Gr
                pstrctPlan.Seq = pstrctHinmei.Seq

                pstrctPlan.OffDate = RTrim(strOffdate).PadRight(4, " "c)
                pstrctPlan.OffTime = RTrim(strOfftime).PadRight(4, " "c)
                pstrctPlan.PackSeq = RTrim(strPackSeq).PadRight(6, " "c)

                pstrctPlan.Line = RTrim(strLine).PadRight(2, " "c)
                pstrctPlan.KasoLine = RTrim(strKasoLine).PadRight(2, " "c)

                pstrctTrans.YYYYMMDD = pstrctPlan.YYYYMMDD
                pstrctTrans.SectionId = gstrctCALNOREX.strSectionID
                pstrctTrans.SectionCode = gstrctCALNOREX.strSection
                pstrctTrans.PalItemId = "A"
                ' Msc is 7 wide and Gr is 2, so the pallet item is 9 characters.
                pstrctTrans.PalItem = pstrctHinmei.Msc & pstrctHinmei.Gr
                ' The next transfer search matches PalLctn against seven spaces.
                pstrctTrans.PalLctn = Space(7)

                gstrctAlratraCase.Msc = pstrctPlan.Msc
                ' "1234567" shows as "1234-567".
                gstrctAlratraCase.Msc_Disp = Mid(pstrctPlan.Msc, 1, 4) & "-" & Mid(pstrctPlan.Msc, 5, 3)
                gstrctAlratraCase.Pnt = pstrctPlan.Pnt
                gstrctAlratraCase.Trm = pstrctPlan.Trm
                gstrctAlratraCase.Lot = pstrctPlan.Lot
                gstrctAlratraCase.Gr = pstrctPlan.Gr
                gstrctAlratraCase.Seq = pstrctPlan.Seq
                ' Lot "123", Gr "05" and Seq "01" give "123-05-01".
                gstrctAlratraCase.CaseNo = gstrctAlratraCase.Lot & "-" & gstrctAlratraCase.Gr & "-" & gstrctAlratraCase.Seq
                ' This date comes from the Kukuri column, not from the plan's YYYYMMDD.
                gstrctAlratraCase.YYYYMMDD = RTrim(strKukuri).PadRight(8, " "c)
                gstrctAlratraCase.Line = pstrctPlan.Line
                ' The parts are 7+3+3+3+2+2, so the case number is 20 characters.
                gstrctAlratraCase.AlratraCaseNo = gstrctAlratraCase.Msc & gstrctAlratraCase.Pnt & gstrctAlratraCase.Trm & gstrctAlratraCase.Lot & gstrctAlratraCase.Gr & gstrctAlratraCase.Seq

                ' This branch runs only when no transfer row matched. The next search then looks
                ' for a blank SubWKItemId and for Msc & Gr followed by ten zeros, 19 characters in
                ' all. With pblnLoad True, the values found by fSearchTrans are kept.
                If pblnLoad = False Then
                    pstrctTrans.SubWKItemId = Space(1)
                    pstrctTrans.SubWKItem = pstrctHinmei.Msc & pstrctHinmei.Gr & "0000000000"
                End If

            Else
                GoTo ExitFunction
            End If

            fSearchPlan = 1
            '--------------------------------------------------
        Catch ex As Exception
            Call sErrLog(gAppName, "fSearchPlan", ex.ToString)

        End Try

ExitFunction:
    End Function
    ''' <summary>
    ''' Reads the TRANS row for eight keys. It returns 0 when the first row differs from the first
    ''' five keys after trimming, -1 on an exception, and 1 on the other paths.
    ''' </summary>
    Private Function fSearchTrans(ByVal pstrctHinmei As modConstCALNOREX.STRCT_KEY_HINMEI, ByRef pstrctTrans As modConstCALNOREX.STRCT_KEY_TRANS, ByRef pstrctSpm As modConstCALNOREX.STRCT_KEY_SPM, ByRef pstrctPackCp As modConstCALNOREX.STRCT_SET_PACKCP) As Integer
        Dim aryFieldName(7), aryFindData(7) As String

        Dim strWhere As String
        Dim lngCount As Long
        Dim strYYYYMMDD, strSectionId, strSectionCode, strPalItemId, strPalItem, strSubWKItemId, strSubWKItem, strPalLctn As String
        Dim strtmpYYYYMMDD As String
        Dim items As Dictionary(Of String, String)

        fSearchTrans = -1


        Try

            aryFieldName(0) = "YYYYMMDD"
            aryFieldName(1) = "SectionId"
            aryFieldName(2) = "SectionCode"
            aryFieldName(3) = "PalItemId"
            aryFieldName(4) = "PalItem"
            aryFieldName(5) = "PalLctn"
            aryFieldName(6) = "SubWKItem"
            aryFieldName(7) = "SubWKItemId"

            aryFindData(0) = pstrctTrans.YYYYMMDD
            aryFindData(1) = pstrctTrans.SectionId
            aryFindData(2) = pstrctTrans.SectionCode
            aryFindData(3) = pstrctTrans.PalItemId
            aryFindData(4) = pstrctTrans.PalItem
            aryFindData(5) = pstrctTrans.PalLctn
            aryFindData(6) = pstrctTrans.SubWKItem
            ' A blank id becomes one space; "Z" stays "Z".
            aryFindData(7) = RTrim(pstrctTrans.SubWKItemId).PadRight(1, " "c)
            '------------------------
            strWhere = ""
            strWhere = aryFieldName(0) & " = '" & fSqlStr(aryFindData(0)) & "'"
            strWhere = strWhere & " and " & aryFieldName(1) & " = '" & fSqlStr(aryFindData(1)) & "'"
            strWhere = strWhere & " and " & aryFieldName(2) & " = '" & fSqlStr(aryFindData(2)) & "'"
            strWhere = strWhere & " and " & aryFieldName(3) & " = '" & fSqlStr(aryFindData(3)) & "'"
            strWhere = strWhere & " and " & aryFieldName(4) & " = '" & fSqlStr(aryFindData(4)) & "'"
            strWhere = strWhere & " and " & aryFieldName(5) & " = '" & fSqlStr(aryFindData(5)) & "'"
            strWhere = strWhere & " and " & aryFieldName(6) & " = '" & fSqlStr(aryFindData(6)) & "'"
            strWhere = strWhere & " and " & aryFieldName(7) & " = '" & fSqlStr(aryFindData(7)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM TRANS WHERE " & strWhere)

            items = New Dictionary(Of String, String)

            strYYYYMMDD = ""
            strSectionId = ""
            strSectionCode = ""
            strPalItemId = ""
            strPalItem = ""
            strSubWKItemId = ""
            strSubWKItem = ""
            strPalLctn = ""
            strtmpYYYYMMDD = ""

            If (tmpStr.Count > 0) Then

                items = tmpStr(0)

                Dim value As String = Nothing
                If (items.TryGetValue(aryFieldName(0), value)) Then
                    strYYYYMMDD = RTrim(value)
                End If
                If (items.TryGetValue(aryFieldName(1), value)) Then
                    strSectionId = RTrim(value)
                End If
                If (items.TryGetValue(aryFieldName(2), value)) Then
                    strSectionCode = RTrim(value)
                End If
                If (items.TryGetValue(aryFieldName(3), value)) Then
                    strPalItemId = RTrim(value)
                End If
                If (items.TryGetValue(aryFieldName(4), value)) Then
                    strPalItem = RTrim(value)
                End If
                If (items.TryGetValue("SubWKItemId", value)) Then
                    strSubWKItemId = RTrim(value)
                End If
                If (items.TryGetValue("SubWKItem", value)) Then
                    strSubWKItem = RTrim(value)
                End If
                If (items.TryGetValue("PalLctn", value)) Then
                    strPalLctn = RTrim(value)
                End If
                If (items.TryGetValue("YYYYMMDD", value)) Then
                    strtmpYYYYMMDD = RTrim(value)
                End If


                ' Only date, section and pallet item are compared again. SubWKItem, SubWKItemId
                ' and PalLctn are matched by the query alone.
                lngCount = 0
                '条件を満たすデータがある場合のみ
                If RTrim(aryFindData(0)) = RTrim(strYYYYMMDD) Then
                    If RTrim(aryFindData(1)) = RTrim(strSectionId) Then
                        If RTrim(aryFindData(2)) = RTrim(strSectionCode) Then
                            If RTrim(aryFindData(3)) = RTrim(strPalItemId) Then
                                If RTrim(aryFindData(4)) = RTrim(strPalItem) Then
                                    lngCount = lngCount + 1
                                End If
                            End If
                        End If
                    End If
                End If

                If lngCount = 0 Then
                    'レコードなし
                    fSearchTrans = 0
                    GoTo ExitFunction
                End If

                pstrctTrans.SubWKItemId = RTrim(strSubWKItemId).PadRight(1, " "c)
                pstrctTrans.SubWKItem = RTrim(strSubWKItem).PadRight(30, " "c)
                pstrctTrans.PalLctn = RTrim(strPalLctn).PadRight(7, " "c)

                pstrctSpm.YYYYMMDD = RTrim(strtmpYYYYMMDD).PadRight(8, " "c)
                ' SubWKItem layout is: chars 1-7 Msc, 8-9 Gr, 10-14 carton from, 15-19 carton to.
                ' For example, "ABCDEFG010000300007" gives Gr "01", from "00003" and to "00007".
                ' Mid past the end of a short value gives "", which the padding turns into spaces.
                ' Msc is not padded.
                pstrctSpm.Msc = Mid(strSubWKItem, 1, 7)
                pstrctSpm.Pnt = pstrctHinmei.Pnt
                pstrctSpm.Trm = pstrctHinmei.Trm
                pstrctSpm.Gr = Mid(strSubWKItem, 8, 2).PadRight(2, " "c)
                pstrctSpm.CartonFrom = Mid(strSubWKItem, 10, 5).PadRight(5, " "c)
                ' These module fields are set only here and are read by fUpdSection mode 0.
                mstrCartonFrom = pstrctSpm.CartonFrom
                pstrctSpm.CartonTo = Mid(strSubWKItem, 15, 5).PadRight(5, " "c)
                mstrCartonTo = pstrctSpm.CartonTo
                pstrctSpm.TRANS_PalLctn = RTrim(strPalLctn).PadRight(7, " "c)
                PalLocationCache = pstrctSpm.TRANS_PalLctn
            End If

            fSearchTrans = 1
            '--------------------------------------------------
        Catch ex As Exception
            Call sErrLog(gAppName, "fSearchTrans", ex.ToString)

        End Try

ExitFunction:
    End Function
    ''' <summary>
    ''' Marks the section row in VANPJ, keyed by center code, section id and section. Mode 0 writes
    ''' the whole plan and mode 1 writes only the carton range and Dansa. It returns False when no
    ''' row is updated or on an exception.
    ''' </summary>
    Private Function fUpdSection(ByVal pintMode As Integer, ByVal pobjSetStruct As Object) As Boolean
        Dim strSQL As String
        Dim aryFieldName(2), aryFindData(2) As String
        Dim aryUpdFN(), aryUpdData() As String
        Dim strWhere As String

        fUpdSection = False

        Try

            aryFieldName(0) = "CenterCode"
            aryFieldName(1) = "SectionID"
            aryFieldName(2) = "Section"

            aryFindData(0) = gstrctCALNOREX.strCenterCode
            aryFindData(1) = gstrctCALNOREX.strSectionID
            aryFindData(2) = gstrctCALNOREX.strSection

            strWhere = ""
            strWhere = aryFieldName(0) & " = '" & fSqlStr(aryFindData(0)) & "'"
            strWhere = strWhere & " and " & aryFieldName(1) & " = '" & fSqlStr(aryFindData(1)) & "'"
            strWhere = strWhere & " and " & aryFieldName(2) & " = '" & fSqlStr(aryFindData(2)) & "'"

            If pintMode = 0 Then
                ReDim aryUpdFN(9)
                ReDim aryUpdData(9)
                aryUpdFN(0) = "YYYYMMDD"
                aryUpdFN(1) = "YYYYMMDDS"
                aryUpdFN(2) = "Hinmei"
                aryUpdFN(3) = "OffDate"
                aryUpdFN(4) = "OffTime"
                aryUpdFN(5) = "CartonFrom"
                aryUpdFN(6) = "CartonTo"
                aryUpdFN(7) = "Line"
                aryUpdFN(8) = "Seq"
                aryUpdFN(9) = "Dansa"

                aryUpdData(0) = gstrctCALNOREX.YYYYMMDD
                aryUpdData(1) = gstrctCALNOREX.YYYYMMDDS
                ' Hinmei joins the six case key fields in the same order as the case number.
                aryUpdData(2) = gstrctCALNOREX.Msc & gstrctCALNOREX.Pnt & gstrctCALNOREX.Trm & _
                                gstrctCALNOREX.Lot & gstrctCALNOREX.Gr & gstrctCALNOREX.Seq
                aryUpdData(3) = gstrctCALNOREX.OffDate
                aryUpdData(4) = gstrctCALNOREX.OffTime
                aryUpdData(5) = mstrCartonFrom
                aryUpdData(6) = mstrCartonTo
                aryUpdData(7) = gstrctCALNOREX.Line
                aryUpdData(8) = gstrctCALNOREX.PackSeq
                ' The Dansa column holds the transfer pallet location.
                aryUpdData(9) = PalLocationCache
                strSQL = "UPDATE VANPJ SET " & _
                         "YYYYMMDD='" & fSqlStr(aryUpdData(0)) & "' , YYYYMMDDS='" & fSqlStr(aryUpdData(1)) & "' , " & _
                         "Hinmei='" & fSqlStr(aryUpdData(2)) & "' , OffDate='" & fSqlStr(aryUpdData(3)) & "' , " & _
                         "OffTime='" & fSqlStr(aryUpdData(4)) & "' , CartonFrom='" & fSqlStr(aryUpdData(5)) & "' , " & _
                         "CartonTo='" & fSqlStr(aryUpdData(6)) & "' , Line='" & fSqlStr(aryUpdData(7)) & "' , " & _
                         "Seq='" & fSqlStr(aryUpdData(8)) & "' , Dansa='" & fSqlStr(aryUpdData(9)) & "' WHERE " & strWhere

            ElseIf pintMode = 1 Then
                ReDim aryUpdFN(2)
                ReDim aryUpdData(2)
                aryUpdFN(0) = "CartonFrom"
                aryUpdFN(1) = "CartonTo"
                aryUpdFN(2) = "Dansa"

                aryUpdData(0) = gstrctCALNOREX.CartonFrom
                aryUpdData(1) = gstrctCALNOREX.CartonTo
                aryUpdData(2) = gstrctCALNOREX.TRANS_PalLctn

                strSQL = "UPDATE VANPJ SET " & _
                         "CartonFrom='" & fSqlStr(aryUpdData(0)) & "' , CartonTo='" & fSqlStr(aryUpdData(1)) & "' , " & _
                         "Dansa='" & fSqlStr(aryUpdData(2)) & "' WHERE " & strWhere

            End If

            ' Zero rows updated counts as failure.
            affected_rows = dbClient.Execute(strSQL)

            If affected_rows = 0 Then
                GoTo ExitFunction
            End If

            fUpdSection = True

        Catch ex As Exception
            Call sErrLog(gAppName, "fUpdSection", ex.ToString)

        End Try

ExitFunction:
    End Function
    'SQL文字列リテラル用に単一引用符をエスケープする
    Private Function fSqlStr(ByVal pstrValue As String) As String
        ' For example, it's becomes it''s inside the quoted literal.
        Return Replace(pstrValue, "'", "''")
    End Function
End Module

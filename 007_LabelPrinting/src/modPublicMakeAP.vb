Imports BTClientLib

''' <summary>
''' Module functions that read and write PLAN, SPM, PACKPLAN, PACKCJ, PACKCP, PACKAP and PACKAJ
''' through dbClient. The gstrctKDHT, gstrctAlratraCase and gstrctKDPL structures supply the search
''' keys, and the functions leave their results in those same structures for the next function to
''' read.
''' </summary>
Module modPublicMakeAP
    ''' <summary>
    ''' Client behind every query and update in this module. Query results are handled as a list of
    ''' rows, each a dictionary keyed by column name. The number Execute returns is treated as a row
    ''' count, where zero means nothing was written.
    ''' </summary>
    Private dbClient As BtrieveDbClient
    ''' <summary>
    ''' Rows of the most recent query, shared by all methods, so any method that queries replaces
    ''' it. wfSearchSPM walks it while its counterpart lookups go into tmpStr1. fUpdateAP overwrites
    ''' it inside its loop, so the PACKAP rows that fUpdateAP walks are kept in tmpStrAP.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' SPM rows from wfSearchSPM's counterpart lookups. Being module-level, it keeps the last
    ''' lookup's rows between calls, and the check after wfSearchSPM's row loop reads whatever it
    ''' holds at that point.
    ''' </summary>
    Private tmpStr1 As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count from the last Execute. Each writer stops and keeps its failure result when this is
    ''' zero.
    ''' </summary>
    Private affected_rows As Integer
    ''' <summary>
    ''' PACKAP rows that fUpdateAP walks with its own counter while tmpStr is reused for the PACKCP
    ''' and PACKCJ lookups made for each of them.
    ''' </summary>
    Private tmpStrAP As List(Of Dictionary(Of String, String))



    '*****************************************************************************************************
    'FUNCTION      fSearchPlan(引数　()()
    '　　　　　　　　　　　　　　　　課題管理表スキャン数 = ()
    '　　　　　　　　　　　　　　　　   0:未処理　1:白紙作成中　2:白紙作成済 
    '　　　　　　　　　　　　　　　　   3:ASRS梱包作成済
    '
    '*****************************************************************************************************
    Public Function fSearchPlan(ByRef pstrctSPM As STRCT_KEY_SPM2, _
                                Optional ByVal intUpdFlg As Integer = 0) As Integer
        Dim strFlag As String
        Dim OKcode As String
        Dim CenterCode As String
        Dim strCenterCode As String
        Dim strStartDate As String
        Dim strStartTime As String

        Dim strYYYYMMDDS As String
        Dim intCnt As Integer
        Dim strOpenDate As String
        Dim strOpenTime As String
        Dim astrWhere1() As String
        Dim astrData1() As String
        Dim astrWhere2() As String
        Dim astrData2() As String
        Dim strWhere As String
        Dim strSQLCmd As String = ""

        Dim strPackSeq As String
        Dim strKiwaku As String
        Dim strVariation As String
        Dim strOffDate As String
        Dim strOffTime As String
        Dim strKasoLine As String
        Dim strSPM_YYYYMMDD As String
        Dim rtn As Integer

        '初期処理
        fSearchPlan = -1

        ' Eleven key columns (indices 0 to 10) pair by index with their values. fSetPlan uses the
        ' same names and sources, so it updates the PLAN row this function reads.
        ReDim astrWhere1(10)
        ReDim astrData1(10)
        ReDim astrWhere2(10)
        ReDim astrData2(10)

        '検索キーをセットする
        astrWhere1(0) = "PicsType"
        astrWhere1(1) = "CstmId"
        astrWhere1(2) = "CstmCode"
        astrWhere1(3) = "Kukuri"
        astrWhere1(4) = "Line"
        astrWhere1(5) = "Msc"
        astrWhere1(6) = "Pnt"
        astrWhere1(7) = "Trm"
        astrWhere1(8) = "Lot"
        astrWhere1(9) = "Gr"
        astrWhere1(10) = "Seq"

        'Where句に条件値をセット
        astrData1(0) = gstrctKDHT.strPackType
        ' The first three values come from gstrctKDHT and the rest from gstrctAlratraCase, so both
        ' must be filled before the call. Note that the Kukuri column is matched against
        ' gstrctAlratraCase.YYYYMMDD.
        astrData1(1) = gstrctKDHT.strCstmid
        astrData1(2) = gstrctKDHT.strCstmCode
        astrData1(3) = gstrctAlratraCase.YYYYMMDD
        astrData1(4) = gstrctAlratraCase.Line
        astrData1(5) = gstrctAlratraCase.Msc
        astrData1(6) = gstrctAlratraCase.Pnt
        astrData1(7) = gstrctAlratraCase.Trm
        astrData1(8) = gstrctAlratraCase.Lot
        astrData1(9) = gstrctAlratraCase.Gr
        astrData1(10) = gstrctAlratraCase.Seq

        Try

            strWhere = ""

            ' Each key becomes column = 'value', joined with and, e.g. PicsType = 'A' and CstmId =
            ' '01' and so on through Seq. The values are placed between single quotes unchanged,
            ' without trimming or padding.
            strWhere = astrWhere1(0) & " = '" & astrData1(0) & "'"
            strWhere &= " and " & astrWhere1(1) & " = '" & astrData1(1) & "'"
            strWhere &= " and " & astrWhere1(2) & " = '" & astrData1(2) & "'"
            strWhere &= " and " & astrWhere1(3) & " = '" & astrData1(3) & "'"
            strWhere &= " and " & astrWhere1(4) & " = '" & astrData1(4) & "'"
            strWhere &= " and " & astrWhere1(5) & " = '" & astrData1(5) & "'"
            strWhere &= " and " & astrWhere1(6) & " = '" & astrData1(6) & "'"
            strWhere &= " and " & astrWhere1(7) & " = '" & astrData1(7) & "'"
            strWhere &= " and " & astrWhere1(8) & " = '" & astrData1(8) & "'"
            strWhere &= " and " & astrWhere1(9) & " = '" & astrData1(9) & "'"
            strWhere &= " and " & astrWhere1(10) & " = '" & astrData1(10) & "'"

            '梱包指示検索
            strSQLCmd = "SELECT * FROM PLAN" + " WHERE " + strWhere
            ' Only the first returned row is used below; any further rows with the same key are
            ' ignored.
            tmpStr = dbClient.Query(strSQLCmd)

            '発注確認取得データセット
            Dim dic As New Dictionary(Of String, String)
            Dim valstr As String = Nothing

            ' These are cleared before the row is read, so a column missing from the row gives an
            ' empty string in gstrctAlratraCase instead of an older value.
            strFlag = ""
            strStartDate = ""
            strPackSeq = ""
            strKiwaku = ""
            strCenterCode = ""
            strOffDate = ""
            strOffTime = ""
            strKasoLine = ""
            strSPM_YYYYMMDD = ""

            ' With no PLAN row the function returns -1 without changing gstrctAlratraCase,
            ' gstrctKDPL or pstrctSPM.
            If tmpStr.Count > 0 Then
                dic = tmpStr.Item(0)
                ' Each column is read with TryGetValue and its trailing blanks removed. Flag
                ' decides the result below, and YYYYMMDDS is later split by fSetPackAP into an
                ' 8-character date and a 1-character shift.
                If dic.TryGetValue("Flag", valstr) = True Then
                    strFlag = RTrim(valstr)
                End If
                If dic.TryGetValue("YYYYMMDDS", valstr) = True Then
                    strStartDate = RTrim(valstr)
                End If

                If dic.TryGetValue("PackSeq", valstr) = True Then
                    strPackSeq = RTrim(valstr)
                End If
                If dic.TryGetValue("KiwakuCode", valstr) = True Then
                    strKiwaku = RTrim(valstr)
                End If
                If dic.TryGetValue("CenterCode", valstr) = True Then
                    strCenterCode = RTrim(valstr)
                End If
                If dic.TryGetValue("OffDate", valstr) = True Then
                    strOffDate = RTrim(valstr)
                End If
                If dic.TryGetValue("OffTime", valstr) = True Then
                    strOffTime = RTrim(valstr)
                End If
                If dic.TryGetValue("KasoLine", valstr) = True Then
                    strKasoLine = RTrim(valstr)
                End If
                If dic.TryGetValue("YYYYMMDD", valstr) = True Then
                    strSPM_YYYYMMDD = RTrim(valstr)
                End If

                ' strVariation carries Flag into the Select Case. CenterCode is published to
                ' gstrctKDPL only for flags 0 and 3.
                strVariation = strFlag
                strYYYYMMDDS = strStartDate
                strPackSeq = strPackSeq
                strKiwaku = strKiwaku
                CenterCode = strCenterCode
                strOffDate = strOffDate
                strOffTime = strOffTime
                strKasoLine = strKasoLine
                strSPM_YYYYMMDD = strSPM_YYYYMMDD

            Else
                Exit Function
            End If

            ' These fields are written for every row found, before the flag is examined, so they
            ' change even when the result is -1 for an unknown flag. wfSearchSPM keys SPM on
            ' SPM_YYYYMMDD, wfSearchPackPlan keys PACKPLAN on YYYYMMDDS, and fSetPackAP copies
            ' PackSeq, Kiwaku, OffDate and OffTime into PACKAJ.
            gstrctAlratraCase.PackSeq = strPackSeq
            gstrctAlratraCase.Kiwaku = strKiwaku
            gstrctAlratraCase.YYYYMMDDS = strYYYYMMDDS
            gstrctAlratraCase.OffDate = strOffDate
            gstrctAlratraCase.OffTime = strOffTime
            gstrctAlratraCase.KasoLine = strKasoLine
            gstrctAlratraCase.SPM_YYYYMMDD = strSPM_YYYYMMDD

            ' Maps the Flag text to a status; e.g. Flag '2' returns
            ' enmStatusKanri.enmHakushiSakuseiSumi and 'P' returns the literal 30. Any value not
            ' listed, including an empty Flag from a row without that column, returns -1.
            Select Case strVariation
                Case "0", "3"
                    '未処理の場合
                    If strVariation = "0" Then
                        fSearchPlan = enmStatusKanri.enmMishori
                    Else
                        fSearchPlan = enmStatusKanri.enmAsrsSumi
                    End If

                    ' pstrctSPM is filled with the start date and the Msc, Pnt, Trm and Gr keys
                    ' only for flags 0 and 3. fMakePackAP and fSetPackAP read it later; for every
                    ' other flag it is left as the caller passed it.
                    pstrctSPM.YYYYMMDDS = strStartDate
                    pstrctSPM.Msc = gstrctAlratraCase.Msc
                    pstrctSPM.Pnt = gstrctAlratraCase.Pnt
                    pstrctSPM.Trm = gstrctAlratraCase.Trm
                    pstrctSPM.Gr = gstrctAlratraCase.Gr

                    ' wfSearchSPM uses this center code for the section search and
                    ' wfSearchPackPlan uses it as a PACKPLAN key, so it is refreshed only when
                    ' Flag is 0 or 3.
                    gstrctKDPL.strCenterCode = CenterCode

                Case "1"
                    fSearchPlan = enmStatusKanri.enmHakushiSakuseiTyu
                Case "2"
                    fSearchPlan = enmStatusKanri.enmHakushiSakuseiSumi
                Case "4"
                    fSearchPlan = enmStatusKanri.enmSyuka
                Case "5"
                    fSearchPlan = enmStatusKanri.enmSyukataiki
                Case "P"
                    fSearchPlan = 30
                Case Else
                    fSearchPlan = -1
            End Select

        Catch ex As Exception
            'ログ
            sErrLog(gAppName, "fSearchPlan", ex.ToString)

            ' The result stays -1 after logging. Values already copied into gstrctAlratraCase
            ' before the failure are not rolled back.
            Exit Function
        End Try

    End Function

    '*****************************************************************************************************
    'FUNCTION      fSetPlan(引数　(値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY() )
    '                               処理フラグ())
    '*****************************************************************************************************
    Public Function fSetPlan(ByVal Value As String,
                             Optional ByVal pstrQty As String = "",
                             Optional ByVal pintChkFlag As Integer = 0) As Integer

        Dim strHokanBasyo As String
        Dim strSQLCmd As String
        Dim strDate As String
        Dim strTime As String

        Dim astrWhere1() As String
        Dim astrData1() As String
        Dim strWhere As String

        '初期処理
        fSetPlan = -1

        ' Same eleven key columns and value sources as fSearchPlan, so this update reaches the
        ' PLAN row that fSearchPlan read.
        ReDim astrWhere1(10)
        ReDim astrData1(10)

        '検索キーをセットする
        astrWhere1(0) = "PicsType"
        astrWhere1(1) = "CstmId"
        astrWhere1(2) = "CstmCode"
        astrWhere1(3) = "Kukuri"
        astrWhere1(4) = "Line"
        astrWhere1(5) = "Msc"
        astrWhere1(6) = "Pnt"
        astrWhere1(7) = "Trm"
        astrWhere1(8) = "Lot"
        astrWhere1(9) = "Gr"
        astrWhere1(10) = "Seq"

        'Where句に条件値をセット
        astrData1(0) = gstrctKDHT.strPackType
        ' As in fSearchPlan, customer fields come from gstrctKDHT and the rest from
        ' gstrctAlratraCase, with Kukuri matched against YYYYMMDD.
        astrData1(1) = gstrctKDHT.strCstmid
        astrData1(2) = gstrctKDHT.strCstmCode

        astrData1(3) = gstrctAlratraCase.YYYYMMDD
        astrData1(4) = gstrctAlratraCase.Line
        astrData1(5) = gstrctAlratraCase.Msc
        astrData1(6) = gstrctAlratraCase.Pnt
        astrData1(7) = gstrctAlratraCase.Trm
        astrData1(8) = gstrctAlratraCase.Lot
        astrData1(9) = gstrctAlratraCase.Gr
        astrData1(10) = gstrctAlratraCase.Seq

        '更新式セット
        strWhere = ""

        ' The condition is built before the Try block. Concatenating with & treats a Nothing
        ' string as empty, so this part does not raise for unset fields.
        strWhere = astrWhere1(0) & " = '" & astrData1(0) & "'"
        strWhere &= " and " & astrWhere1(1) & " = '" & astrData1(1) & "'"
        strWhere &= " and " & astrWhere1(2) & " = '" & astrData1(2) & "'"
        strWhere &= " and " & astrWhere1(3) & " = '" & astrData1(3) & "'"
        strWhere &= " and " & astrWhere1(4) & " = '" & astrData1(4) & "'"
        strWhere &= " and " & astrWhere1(5) & " = '" & astrData1(5) & "'"
        strWhere &= " and " & astrWhere1(6) & " = '" & astrData1(6) & "'"
        strWhere &= " and " & astrWhere1(7) & " = '" & astrData1(7) & "'"
        strWhere &= " and " & astrWhere1(8) & " = '" & astrData1(8) & "'"
        strWhere &= " and " & astrWhere1(9) & " = '" & astrData1(9) & "'"
        strWhere &= " and " & astrWhere1(10) & " = '" & astrData1(10) & "'"

        Try

            ' pintChkFlag picks the columns that change: 0 sets Flag only, 1 also stamps the start
            ' date and time, and 2 the end date and time. -1 resets quantity, start and end
            ' together. Any other value returns -1 without touching the database.
            Select Case pintChkFlag
                Case 0
                    'フラグだけ
                    If pstrQty = "" Then
                        ' Value is written as given. When pstrQty is empty, CheckQty is left as it
                        ' is.
                        strSQLCmd = "UPDATE PLAN SET Flag='" & Value & "' WHERE " & strWhere
                    Else
                        ' pstrQty is zero-padded to four characters, e.g. '12' becomes '0012'.
                        ' PadLeft never shortens, so a five-digit quantity is written with all
                        ' five digits.
                        strSQLCmd = "UPDATE PLAN SET Flag='" & Value & "' , CheckQty='" & _
                                                    pstrQty.PadLeft(4, "0"c) & "' WHERE " & strWhere
                    End If
                    '２:スキャン開始
                Case 1, 2, -1
                    'スキャン日時
                    strDate = fgetDefaultDate("")
                    strTime = fgetDefaultTime("")
                    ' strDate and strTime are taken once before this branch, so a start date and
                    ' time, or an end date and time, written by one update come from the same
                    ' call.
                    If pintChkFlag = 1 Then
                        If pstrQty = "" Then
                            strSQLCmd = "UPDATE PLAN SET Flag='" & Value & "' , DateStartJ='" & _
                                                        strDate & "' , TimeStartJ='" & _
                                                        strTime & "' WHERE " & strWhere
                        Else
                            strSQLCmd = "UPDATE PLAN SET Flag='" & Value & "' , CheckQty='" & _
                                                        pstrQty.PadLeft(4, "0"c) & "' , DateStartJ='" & _
                                                        strDate & "' , TimeStartJ='" & _
                                                        strTime & "' WHERE " & strWhere
                        End If
                        '３:スキャン終了
                    ElseIf pintChkFlag = 2 Then
                        If pstrQty = "" Then
                            strSQLCmd = "UPDATE PLAN SET Flag='" & Value & "' , DateEndJ='" & _
                                                        strDate & "' , TimeEndJ='" & _
                                                        strTime & "' WHERE " & strWhere
                        Else
                            strSQLCmd = "UPDATE PLAN SET Flag='" & Value & "' , CheckQty='" & _
                                                        pstrQty.PadLeft(4, "0"c) & "' , DateEndJ='" & _
                                                        strDate & "' , TimeEndJ='" & _
                                                        strTime & "' WHERE " & strWhere
                        End If
                    ElseIf pintChkFlag = -1 Then
                        ' The reset writes all-nines dates and times to both start and end and
                        ' sets CheckQty to '0000'. Any pstrQty passed in is ignored.
                        strDate = "99999999"
                        strTime = "999999"
                        strSQLCmd = "UPDATE PLAN SET Flag='" & Value & _
                                                     "' , CheckQty='0000" & _
                                                     "' , DateStartJ='" & strDate & _
                                                     "' , TimeStartJ='" & strTime & _
                                                     "' , DateEndJ='" & strDate & _
                                                     "' , TimeEndJ='" & strTime & _
                                                     "' WHERE " & strWhere
                    End If

                Case Else
                    Exit Function
            End Select

            ' A zero row count means no PLAN row matched the key, and the function returns -1.
            ' Exceptions are logged and also return -1.
            affected_rows = dbClient.Execute(strSQLCmd)
            If affected_rows = 0 Then Exit Function

            ' Only a command that changed at least one row reaches here.
            fSetPlan = enmProcStatus.enmSyoriOK

        Catch ex As Exception
            'ログ
            sErrLog(gAppName, "fSetPlan", ex.ToString)

            Exit Function
        End Try

    End Function


    '****************************************************************************************
    '* Module Name   : fMakePackAP
    '*
    '* Function Name : 機能： ピース(=ピッキングパレット→PackPlenの"H"のキー）での出荷データ作成
    '* Discription   :
    '*
    '* Argument      : 入力：
    '*                 出力： 戻り値（ 0:対象データ無し 1:処理正常終了　-1:エラー　-2:数量不一致）
    '* Create        :
    '****************************************************************************************
    Public Function fMakePackAP(ByRef pstrctSPM As STRCT_KEY_SPM2,
                                Optional ByVal pbLinkFlag As Boolean = False) As Integer

        Dim rtn As Integer
        Dim astrctPackPlan() As STRCT_KEY_PACKPLAN_PL   'メソッド内引数
        Dim astrctPackAP() As STRCT_PACKAP_DATA         'メソッド内引数

        ' Starts as enmSyoriError, so every early exit that does not set its own result reports an
        ' error.
        fMakePackAP = enmProcStatus.enmSyoriError

        ' The loop repeats only while rtn, last set by wfSearchSPM or wfSearchPackPlan, differs
        ' from enmSyoriOK; the result of fSetPackAP is not stored in rtn. astrctPackPlan and
        ' astrctPackAP are passed ByRef and keep their contents from one pass to the next.
        Do

            'SPMキー作成
            rtn = wfSearchSPM(gstrctAlratraCase, pstrctSPM, astrctPackPlan, astrctPackAP)

            ' wfSearchSPM returns the literals 1, 0 or -1, and these are compared here with
            ' enmProcStatus members. A value that is neither the error nor the OK member is
            ' reported as KENSUU_0.
            If rtn = enmProcStatus.enmSyoriError Then
                Exit Function
            End If

            'スキャン済みなら先に
            If rtn = enmProcStatus.enmSyoriOK Then

                ' astrctPackPlan stays Nothing when no SPM row had CartonFrom 0. In that case no
                ' PACKPLAN lookup happens, and fSetPackAP receives whatever astrctPackAP already
                ' holds.
                If Not astrctPackPlan Is Nothing Then

                    'リンク品分のデータを作成
                    rtn = wfSearchPackPlan(astrctPackPlan, astrctPackAP, False)
                    ' The link flag passed above is False, so each PACKAP entry takes its Location
                    ' from PACKPLAN StockLctn. Error_2 means one entry's BunkatuJ total did not
                    ' equal its Tume. wfSearchPackPlan has no handler, and this method has none
                    ' either, so an exception there leaves this method too.
                    If rtn = enmProcStatus.enmSyoriError Then
                        Exit Function
                    ElseIf rtn = enmProcDetail.Error_2 Then
                        fMakePackAP = enmProcDetail.Error_2
                        Exit Function
                    End If
                End If

                'データをPACKAPに書込む
                If fSetPackAP(gstrctAlratraCase, pstrctSPM, astrctPackAP, gstrctKDHT.bLinkFlag) = enmProcStatus.enmSyoriError Then
                    ' fSetPackAP is called with gstrctKDHT.bLinkFlag, not the pbLinkFlag
                    ' parameter, and that flag decides whether each PACKAJ row gets Flag '0' or
                    ' '1'. If an insert fails, rows inserted before it stay in place.
                    Exit Function
                End If

            Else
                '対象データ無し
                fMakePackAP = enmProcDetail.KENSUU_0
                ' Reached when wfSearchSPM returned neither the error nor the OK code. This
                ' includes its 0 from a final probe that found nothing, even when pack-plan
                ' entries were already built.
                Exit Function
            End If
        Loop While rtn <> enmProcStatus.enmSyoriOK

        'ピース数を合計に足す
        gstrctPLDispHead.intNumOfScan += gstrctPLDispHead.intNumOfPkg

        'スキャン数と合計をセット
        gstrctPLDispData.intCheckCnt = 0
        ' intNumOfPkg, raised once per accepted PACKAP entry in wfSearchPackPlan, has just been
        ' added into intNumOfScan. For example, 5 already scanned plus 3 new pieces gives a total
        ' of 8 here.
        gstrctPLDispData.intTotalCnt = gstrctPLDispHead.intNumOfScan
        ' Marks the PLAN row with enmAsrsSumi and passes the integer total as the quantity text.
        ' If the branch chosen by enmChkFlg.Normal writes CheckQty, a total of 8 is stored as
        ' '0008'.
        rtn = fSetPlan(enmStatusKanri.enmAsrsSumi,
                            gstrctPLDispData.intTotalCnt, enmChkFlg.Normal)
        ' A failed PLAN update returns enmSyoriError even though the PACKAJ rows are already
        ' written.
        If rtn = enmProcStatus.enmSyoriError Then
            Exit Function
        End If

        ' Reached only after the SPM, PACKPLAN, PACKAJ and PLAN steps all succeeded.
        fMakePackAP = enmProcStatus.enmSyoriOK
    End Function


    '****************************************************************************************
    '* Module Name   : wfSearchSPM
    '*
    '* Function Name : 機能：
    '* Discription   :
    '*
    '* Argument      : 入力：
    '*                 出力： 戻り値（ 0:対象データ無し 1:処理正常終了　-1:エラー）
    '* Create        :
    '****************************************************************************************
    Private Function wfSearchSPM(ByVal pstrctPLAN As STRCT_KEY_AICCASE, _
                                 ByRef pstrctSPM As STRCT_KEY_SPM2, _
                                 ByRef pstrctPackPlan() As STRCT_KEY_PACKPLAN_PL, _
                                 ByRef pstrctPACKAP() As STRCT_PACKAP_DATA) As Integer

        Dim strWhere As String

        Dim strSQLCmd As String = ""
        Dim intSPMrec As Integer

        Dim strYYYYMMDD As String
        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strYYYYMMDD2 As String
        Dim strPartID As String
        Dim strPartNo As String
        Dim strPartName As String
        Dim strZnc As String
        Dim strCL As String

        'Select文セット場所
        Dim astrWhere1() As String
        Dim astrData1() As String
        Dim astrWhere2() As String
        Dim astrData2() As String

        'SPM情報
        Dim strMsc As String
        Dim strPnt As String
        Dim strTrm As String
        Dim strGr As String
        Dim strSPMCartonFrom As String
        Dim strSPMCartonTo As String
        Dim lngQty As Long
        Dim lngQty2 As Long
        Dim strCenterCode As String
        Dim strInz As String
        Dim strSetDaisu As String
        Dim strCartonTume As String
        Dim strCartonType As String
        Dim strHosoYou As String
        Dim strHosoTan As String
        Dim strHosoZai As String
        Dim strLocation As String
        Dim strPackGr As String

        Dim lngCartonFrom As Long
        Dim lngCartonTo As Long
        Dim strCartonFrom As String
        Dim strCartonTo As String

        'ピッキングキー情報
        Dim strPackMsc As String
        Dim strPackPnt As String
        Dim strPackTrm As String

        Dim intPackPlanPtn As Integer
        Dim intPackPtn As Integer

        Dim intPackPlanCnt As Integer
        Dim intPackAPCnt As Integer

        'エリア区分検索キー
        Dim sc As STRCT_KEY_PICSEC2

        ' The result is one of three literals. It is -1 for an exception or for a piece row
        ' without its blank-part counterpart, 0 when the final probe finds nothing, and 1
        ' otherwise.
        wfSearchSPM = -1
        intPackPlanCnt = -1
        intPackAPCnt = -1

        'ワークの初期化
        ReDim astrWhere1(13)
        ReDim astrData1(13)
        ReDim astrWhere2(11)
        ReDim astrData2(11)

        '検索キーをセットする
        'SPM
        astrWhere1(0) = "YYYYMMDD"
        astrWhere1(1) = "PicsType"
        astrWhere1(2) = "CstmId"
        astrWhere1(3) = "CstmCode"
        astrWhere1(4) = "Msc"
        astrWhere1(5) = "Pnt"
        astrWhere1(6) = "Trm"
        astrWhere1(7) = "Gr"
        astrWhere1(8) = "CartonFrom"
        astrWhere1(9) = "CartonTo"
        astrWhere1(10) = "PartNo"
        astrWhere1(11) = "PartID"
        astrWhere1(12) = "PartCL"
        astrWhere1(13) = "PartZnc"

        'Where句に条件値をセット
        'SPM
        astrData1(0) = gstrctAlratraCase.SPM_YYYYMMDD
        ' Date is SPM_YYYYMMDD set by fSearchPlan, and the customer fields come from gstrctKDHT.
        ' Msc, Pnt, Trm and Gr come from pstrctPLAN, which fMakePackAP passes as
        ' gstrctAlratraCase.
        astrData1(1) = gstrctKDHT.strPackType
        astrData1(2) = gstrctKDHT.strCstmid
        astrData1(3) = gstrctKDHT.strCstmCode
        astrData1(4) = pstrctPLAN.Msc
        astrData1(5) = pstrctPLAN.Pnt
        astrData1(6) = pstrctPLAN.Trm
        astrData1(7) = pstrctPLAN.Gr
        ' The remaining values are blanks of widths 5, 5, 10, 2, 2 and 1. The twelve- and
        ' fourteen-key lookups therefore match rows whose CartonFrom, CartonTo, PartNo, PartID,
        ' PartCL and PartZnc are blank, unless a value is replaced later.
        astrData1(8) = Space(5)
        astrData1(9) = Space(5)
        astrData1(10) = Space(10)
        astrData1(11) = Space(2)
        astrData1(12) = Space(2)
        astrData1(13) = Space(1)

        'SPM
        astrWhere2(0) = "YYYYMMDD"
        astrWhere2(1) = "PicsType"
        astrWhere2(2) = "CstmId"
        astrWhere2(3) = "CstmCode"
        astrWhere2(4) = "Msc"
        astrWhere2(5) = "Pnt"
        astrWhere2(6) = "Trm"
        astrWhere2(7) = "Gr"
        astrWhere2(8) = "PartNo"
        astrWhere2(9) = "PartCL"
        astrWhere2(10) = "PartZnc"
        astrWhere2(11) = "PartID"

        'Where句に条件値をセット
        'SPM
        astrData2(0) = gstrctAlratraCase.SPM_YYYYMMDD
        astrData2(1) = gstrctKDHT.strPackType
        astrData2(2) = gstrctKDHT.strCstmid
        astrData2(3) = gstrctKDHT.strCstmCode
        astrData2(4) = pstrctPLAN.Msc
        astrData2(5) = pstrctPLAN.Pnt
        astrData2(6) = pstrctPLAN.Trm
        astrData2(7) = pstrctPLAN.Gr

        Try

            'SPM検索
            strWhere = ""

            strWhere = astrWhere1(0) & " = '" & astrData1(0) & "'"
            strWhere &= " and " & astrWhere1(1) & " = '" & astrData1(1) & "'"
            strWhere &= " and " & astrWhere1(2) & " = '" & astrData1(2) & "'"
            strWhere &= " and " & astrWhere1(3) & " = '" & astrData1(3) & "'"
            strWhere &= " and " & astrWhere1(4) & " = '" & astrData1(4) & "'"
            strWhere &= " and " & astrWhere1(5) & " = '" & astrData1(5) & "'"
            strWhere &= " and " & astrWhere1(6) & " = '" & astrData1(6) & "'"
            strWhere &= " and " & astrWhere1(7) & " = '" & astrData1(7) & "'"

            ' Reads every SPM row for the plan into tmpStr; the loop below walks it by intSPMrec.
            strSQLCmd = "SELECT * FROM SPM" + " WHERE " + strWhere
            tmpStr = dbClient.Query(strSQLCmd)

            '発注確認取得データセット
            Dim dic As New Dictionary(Of String, String)
            Dim valstr As String = Nothing

            '取得データの初期化
            'SPM
            strYYYYMMDD = ""
            ' These are cleared once before the loop, not for each row, so a column missing from a
            ' later row keeps the value read from an earlier one.
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strMsc = ""
            strPnt = ""
            strTrm = ""
            strGr = ""
            strSPMCartonFrom = ""
            strSPMCartonTo = ""
            strPartNo = ""
            strPartName = ""
            strCL = ""
            strZnc = ""
            strPartID = ""
            strYYYYMMDD2 = ""

            'ピッキングキー
            strPackMsc = ""
            strPackPnt = ""
            strPackTrm = ""

            '共通基本情報
            strCartonFrom = ""
            strCenterCode = ""
            strInz = ""
            strSetDaisu = ""
            strCartonTume = ""
            strCartonType = ""
            strHosoYou = ""
            strHosoTan = ""
            strHosoZai = ""
            strLocation = ""
            strPackGr = ""

            ' intSPMrec indexes tmpStr from its first row.
            intSPMrec = 0

            'SPMでそれぞれのピッキングデータを追加する
            'SPMループ
            If tmpStr.Count > 0 Then
                ' An empty first result skips this loop and goes straight to the tmpStr1 check.
                While True

                    ' Rows are taken in the order Query returned them.
                    dic = tmpStr.Item(intSPMrec)
                    'SPM
                    If dic.TryGetValue(astrWhere1(0), valstr) = True Then
                        strYYYYMMDD = RTrim(valstr)
                    End If
                    If dic.TryGetValue(astrWhere1(1), valstr) = True Then
                        strPicsType = RTrim(valstr)
                    End If
                    If dic.TryGetValue(astrWhere1(2), valstr) = True Then
                        strCstmid = RTrim(valstr)
                    End If
                    If dic.TryGetValue(astrWhere1(3), valstr) = True Then
                        strCstmCode = RTrim(valstr)
                    End If
                    If dic.TryGetValue(astrWhere1(4), valstr) = True Then
                        strMsc = RTrim(valstr)
                    End If
                    If dic.TryGetValue(astrWhere1(5), valstr) = True Then
                        strPnt = RTrim(valstr)
                    End If
                    If dic.TryGetValue(astrWhere1(6), valstr) = True Then
                        strTrm = RTrim(valstr)
                    End If
                    If dic.TryGetValue(astrWhere1(7), valstr) = True Then
                        strGr = RTrim(valstr)
                    End If
                    If dic.TryGetValue(astrWhere1(8), valstr) = True Then
                        strSPMCartonFrom = RTrim(valstr)
                    End If
                    If dic.TryGetValue(astrWhere1(9), valstr) = True Then
                        strSPMCartonTo = RTrim(valstr)
                    End If

                    ' Re-checks the row against the query values with trailing blanks removed on
                    ' both sides; e.g. a stored Msc 'AB   ' equals a key 'AB'. A row that fails
                    ' this check is passed over.
                    If RTrim(astrData1(0)) = RTrim(strYYYYMMDD) AndAlso
                        RTrim(astrData1(1)) = RTrim(strPicsType) AndAlso
                        RTrim(astrData1(2)) = RTrim(strCstmid) AndAlso
                        RTrim(astrData1(3)) = RTrim(strCstmCode) AndAlso
                        RTrim(astrData1(4)) = RTrim(strMsc) AndAlso
                        RTrim(astrData1(5)) = RTrim(strPnt) AndAlso
                        RTrim(astrData1(6)) = RTrim(strTrm) AndAlso
                        RTrim(astrData1(7)) = RTrim(strGr) Then

                        ' CLng throws on a blank or non-numeric CartonFrom or CartonTo. The Catch
                        ' then logs and returns -1.
                        lngCartonFrom = CLng(strSPMCartonFrom)
                        lngCartonTo = CLng(strSPMCartonTo)

                        'ピース品なら
                        If lngCartonFrom = 0 Then

                            '次にASRS品の場合検索はMSC,PNT,TRM,GR
                            astrData2(8) = RTrim(strPartNo).PadRight(10)
                            ' Only rows whose CartonFrom converts to zero continue into this piece
                            ' branch; every other row just advances the counter.
                            astrData2(9) = RTrim(strCL).PadRight(2)
                            astrData2(10) = RTrim(strZnc).PadRight(1)
                            astrData2(11) = RTrim(strPartID).PadRight(2)

                            strWhere = ""
                            ' The counterpart lookup uses the first twelve keys: the plan keys
                            ' plus blank CartonFrom, CartonTo, PartNo and PartID.
                            strWhere = astrWhere1(0) & " = '" & astrData1(0) & "'"
                            strWhere &= " and " & astrWhere1(1) & " = '" & astrData1(1) & "'"
                            strWhere &= " and " & astrWhere1(2) & " = '" & astrData1(2) & "'"
                            strWhere &= " and " & astrWhere1(3) & " = '" & astrData1(3) & "'"
                            strWhere &= " and " & astrWhere1(4) & " = '" & astrData1(4) & "'"
                            strWhere &= " and " & astrWhere1(5) & " = '" & astrData1(5) & "'"
                            strWhere &= " and " & astrWhere1(6) & " = '" & astrData1(6) & "'"
                            strWhere &= " and " & astrWhere1(7) & " = '" & astrData1(7) & "'"
                            strWhere &= " and " & astrWhere1(8) & " = '" & astrData1(8) & "'"
                            strWhere &= " and " & astrWhere1(9) & " = '" & astrData1(9) & "'"
                            strWhere &= " and " & astrWhere1(10) & " = '" & astrData1(10) & "'"
                            strWhere &= " and " & astrWhere1(11) & " = '" & astrData1(11) & "'"

                            'ASRS品SPMを取得
                            strSQLCmd = "SELECT * FROM SPM" + " WHERE " + strWhere
                            ' The result goes to tmpStr1, so tmpStr, which the loop is walking, is
                            ' left unchanged.
                            tmpStr1 = dbClient.Query(strSQLCmd)

                            'SPMが検索できなければ、KEYが間違っていることになる
                            If tmpStr1.Count > 0 Then

                                '取得データ領域の確保
                                ReDim Preserve pstrctPackPlan(intPackPlanPtn)

                                ' If the counterpart is missing, the function returns -1 below.
                                ' Otherwise the array is grown to index intPackPlanPtn, keeping
                                ' earlier elements. intPackPlanPtn advances only after the row
                                ' loop, so piece rows found in one call write the same slot.
                                valstr = Nothing

                                'ASRS品の時にデータセット
                                If dic.TryGetValue("PartNo", valstr) = True Then strPartNo = RTrim(valstr)
                                ' All entry fields are read from the piece row in dic, not from
                                ' the counterpart row in tmpStr1. Msc, Pnt and Trm of that row
                                ' become the picking key, and its Gr goes into CaseNo.
                                If dic.TryGetValue("PartName", valstr) = True Then strPartName = RTrim(valstr)
                                If dic.TryGetValue("PartCL", valstr) = True Then strCL = RTrim(valstr)
                                If dic.TryGetValue("PartZnc", valstr) = True Then strZnc = RTrim(valstr)
                                If dic.TryGetValue("PartID", valstr) = True Then strPartID = RTrim(valstr)
                                If dic.TryGetValue("YYYYMMDD", valstr) = True Then strYYYYMMDD2 = RTrim(valstr)

                                'ピッキングキー
                                If dic.TryGetValue("Msc", valstr) = True Then strPackMsc = RTrim(valstr)
                                If dic.TryGetValue("Pnt", valstr) = True Then strPackPnt = RTrim(valstr)
                                If dic.TryGetValue("Trm", valstr) = True Then strPackTrm = RTrim(valstr)

                                '共通基本情報
                                If dic.TryGetValue("CartonFrom", valstr) = True Then strCartonFrom = RTrim(valstr)
                                If dic.TryGetValue("CenterCode", valstr) = True Then strCenterCode = RTrim(valstr)
                                If dic.TryGetValue("Inz", valstr) = True Then strInz = RTrim(valstr)
                                If dic.TryGetValue("SetDaisu", valstr) = True Then strSetDaisu = RTrim(valstr)
                                If dic.TryGetValue("CartonTume", valstr) = True Then strCartonTume = RTrim(valstr)
                                If dic.TryGetValue("CartonType", valstr) = True Then strCartonType = RTrim(valstr)
                                If dic.TryGetValue("HosoYou", valstr) = True Then strHosoYou = RTrim(valstr)
                                If dic.TryGetValue("HosoTan", valstr) = True Then strHosoTan = RTrim(valstr)
                                If dic.TryGetValue("HosoZai", valstr) = True Then strHosoZai = RTrim(valstr)
                                If dic.TryGetValue("Location", valstr) = True Then strLocation = RTrim(valstr)
                                If dic.TryGetValue("Gr", valstr) = True Then strPackGr = RTrim(valstr)

                                'データセット
                                pstrctPackPlan(intPackPlanPtn).Product = strYYYYMMDD2

                                'ピース品
                                pstrctPackPlan(intPackPlanPtn).Alratra = RTrim(strPackMsc).PadRight(7, " "c) &
                                                       RTrim(strPackPnt).PadRight(3, " "c) &
                                                       RTrim(strPackTrm).PadRight(3, " "c)
                                ' Alratra, set just above, is Msc padded to 7, Pnt to 3 and Trm to
                                ' 3, always 13 characters. CaseNo is Lot, then Gr padded to two,
                                ' then Seq; e.g. Lot 'L1', Gr 'A' and Seq '01' give 'L1A 01'.
                                ' Product is the row's YYYYMMDD.
                                pstrctPackPlan(intPackPlanPtn).CaseNo = gstrctAlratraCase.Lot &
                                                        RTrim(strPackGr).PadRight(2, " "c) &
                                                        gstrctAlratraCase.Seq
                                ' CartonNo keeps the piece row's CartonFrom text as read.
                                ' wfSearchPackPlan copies it into each PACKAP entry because
                                ' SPM_ItemInID is 'B'.
                                pstrctPackPlan(intPackPlanPtn).CartonNo = strCartonFrom
                                ' ItemID 'P' is one of the two fields that wfSearchPackPlan
                                ' matches PACKPLAN rows on.
                                pstrctPackPlan(intPackPlanPtn).ItemID = "P"
                                ' PartNo padded to 10, PartCL to 2 and PartZnc to 1 form a
                                ' 13-character code; e.g. 'X1', 'B' and '3' give 'X1' plus eight
                                ' blanks, 'B ' and '3'.
                                pstrctPackPlan(intPackPlanPtn).ItemCode = RTrim(strPartNo).PadRight(10, " "c) &
                                                        RTrim(strCL).PadRight(2, " "c) &
                                                        RTrim(strZnc).PadRight(1, " "c)
                                ' CenterCode is the row's center code padded with blanks to five
                                ' characters.
                                pstrctPackPlan(intPackPlanPtn).CenterCode = RTrim(strCenterCode).PadRight(5, " "c)

                                'SKIDごとの情報をセット
                                If Not IsNumeric(strInz) Then
                                    ' A non-numeric Inz or SetDaisu counts as 1, so a blank field
                                    ' does not zero the case quantity. For example, Inz '10' with
                                    ' SetDaisu '3' gives SPM_CaseQty '00030', and a blank Inz with
                                    ' SetDaisu '3' gives '00003'.
                                    lngQty = 1
                                Else
                                    lngQty = strInz
                                End If
                                If Not IsNumeric(strSetDaisu) Then
                                    lngQty2 = 1
                                Else
                                    lngQty2 = strSetDaisu
                                End If

                                ' Tume is the total that the BunkatuJ values of the matching
                                ' PACKPLAN rows must reach in wfSearchPackPlan. A non-numeric
                                ' CartonTume gives 0.
                                If IsNumeric(strCartonTume) Then
                                    pstrctPackPlan(intPackPlanPtn).Tume = strCartonTume
                                Else
                                    pstrctPackPlan(intPackPlanPtn).Tume = 0
                                End If

                                ' The pick type and customer of the entry come from gstrctKDHT,
                                ' the same values used to select the SPM rows.
                                pstrctPackPlan(intPackPlanPtn).SPM_PicsType = gstrctKDHT.strPackType
                                pstrctPackPlan(intPackPlanPtn).SPM_CstmId = gstrctKDHT.strCstmid
                                pstrctPackPlan(intPackPlanPtn).SPM_CstmCode = gstrctKDHT.strCstmCode

                                ' SPM_ItemInID 'B' makes wfSearchPackPlan take CartonNo from this
                                ' entry. Through the PACKAP ItemInID, it also makes fSetPackAP
                                ' fill the item-in fields, serials and PartID. SPM_ItemInCode
                                ' repeats the 13-character code and, together with ItemID, selects
                                ' the PACKPLAN rows.
                                pstrctPackPlan(intPackPlanPtn).SPM_ItemInID = "B"
                                pstrctPackPlan(intPackPlanPtn).SPM_ItemInCode = RTrim(strPartNo).PadRight(10, " "c) &
                                                        RTrim(strCL).PadRight(2, " "c) &
                                                        RTrim(strZnc).PadRight(1, " "c)

                                '## 20170103 START
                                pstrctPackPlan(intPackPlanPtn).SPM_ItemInCodeDisp = fDispItemChg(DispItemChg.ToLorvitra, pstrctPackPlan(intPackPlanPtn).SPM_ItemInCode)
                                '## 20170103 E N D

                                pstrctPackPlan(intPackPlanPtn).SPM_PackQtyP = RTrim(strCartonTume).PadLeft(5, "0"c)
                                ' PackQtyP, set just above, is CartonTume zero-padded to five,
                                ' e.g. '12' becomes '00012'. CaseQty is the product of the two
                                ' defaulted quantities, also zero-padded to five.
                                pstrctPackPlan(intPackPlanPtn).SPM_CaseQty = CStr(lngQty * lngQty2).PadLeft(5, "0"c)
                                pstrctPackPlan(intPackPlanPtn).SPM_CartonType = RTrim(strCartonType).PadRight(3, " "c)
                                pstrctPackPlan(intPackPlanPtn).SPM_HosoYou = RTrim(strHosoYou).PadRight(2, " "c)
                                pstrctPackPlan(intPackPlanPtn).SPM_HosoTan = RTrim(strHosoTan).PadLeft(5, "0"c)
                                pstrctPackPlan(intPackPlanPtn).SPM_HosoZai = RTrim(strHosoZai).PadRight(3, " "c)
                                pstrctPackPlan(intPackPlanPtn).SPM_Inz = RTrim(strInz).PadRight(5, " "c)
                                ' SetDaisu is written from the defaulted number, so a blank source
                                ' field becomes '001'. The text fields around it are blank-padded
                                ' to their column widths.
                                pstrctPackPlan(intPackPlanPtn).SPM_SetDaisu = CStr(lngQty2).PadLeft(3, "0"c)
                                pstrctPackPlan(intPackPlanPtn).SPM_PartID = RTrim(strPartID).PadRight(2, " "c)
                                pstrctPackPlan(intPackPlanPtn).SPM_PartName = RTrim(strPartName).PadRight(20, " "c)

                                '次にエリア区分を探す

                                'センターコード
                                sc.CenterCode = gstrctKDPL.strCenterCode

                                '開始号機
                                sc.Line = gstrctAlratraCase.Line

                                '開始ロケーション
                                sc.StartLocation = RTrim(strLocation)

                                'エリア区分検索
                                If fSearchSection2(pstrctPackPlan(intPackPlanPtn), sc) <> enmProcStatus.enmSyoriOK Then
                                    'エラー
                                    pstrctPackPlan(intPackPlanPtn).SectionID = "?"
                                    ' When the section search keyed on center code, line and the
                                    ' row's Location does not report enmSyoriOK, the entry is
                                    ' still kept. It gets '?' and '????????' as its section, and
                                    ' these are copied into PACKAP and then PACKAJ.
                                    pstrctPackPlan(intPackPlanPtn).SectionCode = "????????"

                                End If

                            Else
                                ' A piece row without a blank-part counterpart ends the call with
                                ' -1, and fMakePackAP stops on that error.
                                Exit Function
                            End If
                        End If

                    End If

                    intPackPtn = -1

                    ' Moves to the next SPM row; the loop ends once every row of the first query
                    ' has been seen.
                    intSPMrec = intSPMrec + 1
                    If tmpStr.Count = intSPMrec Then
                        'SPMの最終まで検索したら終了
                        Exit While
                    End If

                End While

                ' intPackPlanPtn is a local that starts at 0 on every call and moves on only once,
                ' after the loop.
                intPackPlanPtn = intPackPlanPtn + 1
            End If

            'SPMを１読む
            strCartonTo = ""
            ' tmpStr1 holds the last counterpart lookup, either from this call or from an earlier
            ' call if no piece row was handled now. If no lookup has ever filled it, reading Count
            ' throws and the Catch returns -1.
            If tmpStr1.Count > 0 Then
                dic = tmpStr1.Item(0)
                Dim valstr1 As String = Nothing
                If dic.TryGetValue("CartonFrom", valstr1) = True Then strCartonFrom = RTrim(valstr1)
                If dic.TryGetValue("CartonTo", valstr1) = True Then strCartonTo = RTrim(valstr1)

                ' The probe uses all fourteen keys: the plan keys, blank CartonFrom and CartonTo,
                ' PartNo 'zzzzzzzzzz', and blank PartID, PartCL and PartZnc.
                astrData1(10) = "zzzzzzzzzz"

                astrData1(11) = Space(2)
                astrData1(12) = Space(2)
                astrData1(13) = Space(1)


                'SPM検索
                strWhere = ""
                strWhere = astrWhere1(0) & " = '" & astrData1(0) & "'"
                strWhere &= " and " & astrWhere1(1) & " = '" & astrData1(1) & "'"
                strWhere &= " and " & astrWhere1(2) & " = '" & astrData1(2) & "'"
                strWhere &= " and " & astrWhere1(3) & " = '" & astrData1(3) & "'"
                strWhere &= " and " & astrWhere1(4) & " = '" & astrData1(4) & "'"
                strWhere &= " and " & astrWhere1(5) & " = '" & astrData1(5) & "'"
                strWhere &= " and " & astrWhere1(6) & " = '" & astrData1(6) & "'"
                strWhere &= " and " & astrWhere1(7) & " = '" & astrData1(7) & "'"
                strWhere &= " and " & astrWhere1(8) & " = '" & astrData1(8) & "'"
                strWhere &= " and " & astrWhere1(9) & " = '" & astrData1(9) & "'"
                strWhere &= " and " & astrWhere1(10) & " = '" & astrData1(10) & "'"
                strWhere &= " and " & astrWhere1(11) & " = '" & astrData1(11) & "'"
                strWhere &= " and " & astrWhere1(12) & " = '" & astrData1(12) & "'"
                strWhere &= " and " & astrWhere1(13) & " = '" & astrData1(13) & "'"

                strSQLCmd = "SELECT * FROM SPM" + " WHERE " + strWhere
                ' The probe's rows replace tmpStr1, so later calls see this result rather than the
                ' counterpart rows.
                tmpStr1 = dbClient.Query(strSQLCmd)

                ' When the probe finds no row the result is 0, which fMakePackAP reports as
                ' KENSUU_0 even if pack-plan entries were built above.
                If tmpStr1.Count = 0 Then
                    wfSearchSPM = 0
                    Exit Function
                End If
            End If

        Catch ex As Exception
            'ログ
            sErrLog("KDPL1000", "wfSearchSPM", ex.ToString)
            ' Logs under the literal name 'KDPL1000', unlike the other methods here, which use
            ' gAppName; the result stays -1.
            Exit Function
        End Try

        ' Reached when tmpStr1 held no rows, so no probe ran, or when the probe found at least one
        ' row.
        wfSearchSPM = 1

    End Function

    '****************************************************************************************
    '* Module Name   : wfSearchPackPlan
    '*
    '* Function Name : 機能：
    '* Discription   :
    '*
    '* Argument      : 入力：
    '*                 出力： 戻り値（ 1:処理正常終了　-1:エラー　-2:数量不一致）
    '* Create        :
    '****************************************************************************************
    Private Function wfSearchPackPlan(ByVal pstrctPackPlan() As STRCT_KEY_PACKPLAN_PL, _
                                      ByRef pstrctPackAP() As STRCT_PACKAP_DATA, _
                                      Optional ByVal pbLinkFlag As Boolean = False) As Integer

        'ワーク
        Dim strWhere As String
        Dim strSQLCmd As String = ""
        Dim lngRecCnt As Integer
        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strWorkSumDt As String
        Dim strOkCode As String
        Dim strCartonNo As String

        '各明細の情報
        Dim strSPM_Alratra As String
        Dim strSPM_CaseNo As String
        Dim strSPM_ItemID As String
        Dim strSPM_ItemInCode As String
        Dim strSPM_PartID As String
        Dim strSPM_PicsType As String
        Dim strSPM_Cstmid As String
        Dim strSPM_CstmCode As String
        Dim strSPM_Msc As String
        Dim strSPM_Pnt As String
        Dim strSPM_Trm As String

        Dim strSPM_CartonNo As String
        Dim strSPM_Bhk As String
        Dim strSPM_CenterCode As String
        Dim strSPM_TempSerial As String
        Dim strSPM_ItemCode As String
        Dim strSPM_ItemCodeDisp As String
        Dim strSPM_BunkatuJ As String
        Dim strTempStr As String
        Dim lngBunkatuJ As Long
        Dim lngCnt As Integer

        Dim strLabelLctn As String
        Dim strStockLctn As String


        'Select文セット場所
        Dim astrWhere1() As String
        Dim astrData1() As String

        'pallet key
        Dim strAlratra As String
        Dim strCaseNo As String

        'ワーク
        Dim intPackAPCnt As Integer
        Dim intPackAPCtr As Integer

        ' These keys join Msc, Pnt and Trm, and Lot, Gr and Seq, without padding, unlike the
        ' padded Alratra and CaseNo built in wfSearchSPM. The query and the key comparison below
        ' both use these unpadded forms.
        strAlratra = gstrctAlratraCase.Msc + gstrctAlratraCase.Pnt + gstrctAlratraCase.Trm
        strCaseNo = gstrctAlratraCase.Lot + gstrctAlratraCase.Gr + gstrctAlratraCase.Seq

        ' Returns -1 when PACKPLAN has no matching rows, Error_2 when an entry's BunkatuJ total
        ' differs from its Tume, and enmSyoriOK after every entry passes. There is no Try here, so
        ' any exception goes to the caller.
        wfSearchPackPlan = -1

        'ワークの初期化
        ReDim astrWhere1(12)
        ' Thirteen PACKPLAN keys. The query selects rows with CartonNo '00000' and blank SerialNo
        ' and TempSerial, for the item of the first pack-plan entry.
        ReDim astrData1(12)

        '検索キーをセットする
        'packplan
        astrWhere1(0) = "PicsType"
        astrWhere1(1) = "Cstmid"
        astrWhere1(2) = "CstmCode"

        astrWhere1(3) = "CenterCode"

        astrWhere1(4) = "Date"
        astrWhere1(5) = "Line"

        astrWhere1(6) = "Alratra"
        astrWhere1(7) = "CaseNo"
        astrWhere1(8) = "CartonNo"

        astrWhere1(9) = "ItemID"
        astrWhere1(10) = "ItemCode"

        astrWhere1(11) = "SerialNo"
        astrWhere1(12) = "TempSerial"

        'Where句に条件値をセット
        'packplan
        astrData1(0) = gstrctKDHT.strPackType
        astrData1(1) = gstrctKDHT.strCstmid
        astrData1(2) = gstrctKDHT.strCstmCode

        astrData1(3) = gstrctKDPL.strCenterCode

        ' Date is matched against YYYYMMDDS from fSearchPlan and Line against the plan's line. The
        ' center code above comes from gstrctKDPL, which fSearchPlan sets only for flags 0 and 3.
        astrData1(4) = gstrctAlratraCase.YYYYMMDDS
        astrData1(5) = gstrctAlratraCase.Line

        astrData1(6) = strAlratra
        astrData1(7) = strCaseNo
        astrData1(8) = "00000"

        ' Only the first entry's ItemID and SPM_ItemInCode go into the query. Later entries are
        ' compared row by row against this same result set.
        astrData1(9) = pstrctPackPlan(0).ItemID
        astrData1(10) = pstrctPackPlan(0).SPM_ItemInCode

        '項目初期化
        astrData1(11) = Space(6)
        astrData1(12) = Space(6)

        'パレット情報商品明細検索
        strWhere = ""

        strWhere = astrWhere1(0) & " = '" & astrData1(0) & "'"
        strWhere &= " and " & astrWhere1(1) & " = '" & astrData1(1) & "'"
        strWhere &= " and " & astrWhere1(2) & " = '" & astrData1(2) & "'"
        strWhere &= " and " & astrWhere1(3) & " = '" & astrData1(3) & "'"
        strWhere &= " and " & astrWhere1(4) & " = '" & astrData1(4) & "'"
        strWhere &= " and " & astrWhere1(5) & " = '" & astrData1(5) & "'"
        strWhere &= " and " & astrWhere1(6) & " = '" & astrData1(6) & "'"
        strWhere &= " and " & astrWhere1(7) & " = '" & astrData1(7) & "'"
        strWhere &= " and " & astrWhere1(8) & " = '" & astrData1(8) & "'"
        strWhere &= " and " & astrWhere1(9) & " = '" & astrData1(9) & "'"
        strWhere &= " and " & astrWhere1(10) & " = '" & astrData1(10) & "'"
        strWhere &= " and " & astrWhere1(11) & " = '" & astrData1(11) & "'"
        strWhere &= " and " & astrWhere1(12) & " = '" & astrData1(12) & "'"

        strSQLCmd = "SELECT * FROM PACKPLAN" + " WHERE " + strWhere
        tmpStr = dbClient.Query(strSQLCmd)

        '発注確認取得データセット
        Dim dic As New Dictionary(Of String, String)
        Dim valstr As String = Nothing

        '取得データの初期化
        'packplan
        strPicsType = ""
        ' These are cleared once, so a column missing from a row keeps the value read from the row
        ' before.
        strCstmid = ""
        strCstmCode = ""
        strCenterCode = ""
        strWorkSumDt = ""
        strOkCode = ""
        strSPM_Alratra = ""
        strSPM_CaseNo = ""
        strCartonNo = ""
        strSPM_ItemID = ""
        strSPM_ItemInCode = ""

        '商品明細取得データの初期化
        strSPM_PartID = ""
        strSPM_PicsType = ""
        strSPM_Cstmid = ""
        strSPM_CstmCode = ""
        strSPM_Msc = ""
        strSPM_Pnt = ""
        strSPM_Trm = ""
        strSPM_CartonNo = ""
        strSPM_Bhk = ""
        strSPM_CenterCode = ""
        strSPM_TempSerial = ""
        strSPM_ItemCode = ""
        strSPM_ItemCodeDisp = ""
        strSPM_BunkatuJ = ""

        strLabelLctn = ""
        strStockLctn = ""

        ' lngRecCnt is a single cursor over the result rows shared by all entries; each entry
        ' continues where the previous one stopped.
        lngRecCnt = 0

        'パッケージデータをPACKAPへ
        If tmpStr.Count > 0 Then

            ' lngCnt indexes pstrctPackPlan and must stay below its Length.
            lngCnt = 0

            ' New entries are appended after any already in pstrctPackAP; e.g. with 2 existing
            ' entries the first new one goes to index 2.
            If pstrctPackAP Is Nothing Then
                intPackAPCnt = 0
            Else
                intPackAPCnt = pstrctPackAP.Length
            End If

            ' One pass per pack-plan entry, consuming the consecutive rows that match it.
            While lngCnt < pstrctPackPlan.Length

                ' intPackAPCtr numbers the accepted rows of each entry from 1 and becomes the
                ' six-digit Serial, so the first row of every entry gets '000001'.
                intPackAPCtr = 1

                While True

                    dic = tmpStr.Item(lngRecCnt)

                    'パレットキー情報
                    If dic.TryGetValue(astrWhere1(0), valstr) = True Then strPicsType = RTrim(valstr)
                    If dic.TryGetValue(astrWhere1(1), valstr) = True Then strCstmid = RTrim(valstr)
                    If dic.TryGetValue(astrWhere1(2), valstr) = True Then strCstmCode = RTrim(valstr)

                    '商品明細情報
                    If dic.TryGetValue(astrWhere1(3), valstr) = True Then strCenterCode = RTrim(valstr)
                    If dic.TryGetValue(astrWhere1(4), valstr) = True Then strWorkSumDt = RTrim(valstr)
                    ' The Line column is read into strOkCode, and it is that value that is
                    ' compared with the Line key below.
                    If dic.TryGetValue(astrWhere1(5), valstr) = True Then strOkCode = RTrim(valstr)

                    If dic.TryGetValue(astrWhere1(6), valstr) = True Then strSPM_Alratra = RTrim(valstr)
                    If dic.TryGetValue(astrWhere1(7), valstr) = True Then strSPM_CaseNo = RTrim(valstr)
                    If dic.TryGetValue(astrWhere1(8), valstr) = True Then strCartonNo = RTrim(valstr)
                    If dic.TryGetValue(astrWhere1(9), valstr) = True Then strSPM_ItemID = RTrim(valstr)
                    If dic.TryGetValue(astrWhere1(10), valstr) = True Then strSPM_ItemInCode = RTrim(valstr)

                    ' The same row also supplies the detail fields copied into PACKAP: codes,
                    ' center, Bhk, serials, display code, BunkatuJ and stock location.
                    If dic.TryGetValue("PartID", valstr) = True Then strSPM_PartID = RTrim(valstr)

                    If dic.TryGetValue("PicsType", valstr) = True Then strSPM_PicsType = RTrim(valstr)
                    If dic.TryGetValue("Cstmid", valstr) = True Then strSPM_Cstmid = RTrim(valstr)
                    If dic.TryGetValue("CstmCode", valstr) = True Then strSPM_CstmCode = RTrim(valstr)
                    If dic.TryGetValue("Msc", valstr) = True Then strSPM_Msc = RTrim(valstr)
                    If dic.TryGetValue("Pnt", valstr) = True Then strSPM_Pnt = RTrim(valstr)
                    If dic.TryGetValue("Trm", valstr) = True Then strSPM_Trm = RTrim(valstr)
                    If dic.TryGetValue("CartonNo", valstr) = True Then strSPM_CartonNo = RTrim(valstr)
                    If dic.TryGetValue("Bhk", valstr) = True Then strSPM_Bhk = RTrim(valstr)
                    If dic.TryGetValue("CenterCode", valstr) = True Then strSPM_CenterCode = RTrim(valstr)
                    If dic.TryGetValue("TempSerial", valstr) = True Then strSPM_TempSerial = RTrim(valstr)
                    If dic.TryGetValue("ItemCode", valstr) = True Then strSPM_ItemCode = RTrim(valstr)
                    If dic.TryGetValue("DisplayItem", valstr) = True Then strSPM_ItemCodeDisp = RTrim(valstr)
                    If dic.TryGetValue("BunkatuJ", valstr) = True Then strSPM_BunkatuJ = RTrim(valstr)

                    If dic.TryGetValue("LabelLctn", valstr) = True Then strLabelLctn = RTrim(valstr)
                    If dic.TryGetValue("StockLctn", valstr) = True Then strStockLctn = RTrim(valstr)

                    'キー比較
                    If RTrim(astrData1(0)) = RTrim(strPicsType) AndAlso
                    RTrim(astrData1(1)) = RTrim(strCstmid) AndAlso
                    RTrim(astrData1(2)) = RTrim(strCstmCode) AndAlso
                    RTrim(astrData1(3)) = RTrim(strCenterCode) AndAlso
                    RTrim(astrData1(4)) = RTrim(strWorkSumDt) AndAlso
                    RTrim(astrData1(5)) = RTrim(strOkCode) AndAlso
                    RTrim(astrData1(6)) = RTrim(strSPM_Alratra) AndAlso
                    RTrim(astrData1(7)) = RTrim(strSPM_CaseNo) AndAlso
                    RTrim(astrData1(8)) = RTrim(strCartonNo) AndAlso
                    RTrim(pstrctPackPlan(lngCnt).ItemID) = RTrim(strSPM_ItemID) AndAlso
                    RTrim(pstrctPackPlan(lngCnt).SPM_ItemInCode) = RTrim(strSPM_ItemInCode) Then

                        'オプションデータ増
                        If RTrim(pstrctPackPlan(lngCnt).SPM_PartID) = RTrim(strSPM_PartID) Then

                            '取得データ領域の確保
                            ReDim Preserve pstrctPackAP(intPackAPCnt)
                            ' The array grows by one for each accepted row, and initialize runs
                            ' before fields are set. Fields not assigned here, such as PalLctn,
                            ' which fSetPackAP writes, keep whatever initialize gives them.
                            pstrctPackAP(intPackAPCnt).initialize()

                            'packplan
                            pstrctPackAP(intPackAPCnt).PicsType = RTrim(strSPM_PicsType)
                            pstrctPackAP(intPackAPCnt).Cstmid = RTrim(strSPM_Cstmid)
                            pstrctPackAP(intPackAPCnt).CstmCode = RTrim(strSPM_CstmCode)

                            ' Section ID and code come from the pack-plan entry, so they are '?'
                            ' and '????????' when its section search failed.
                            pstrctPackAP(intPackAPCnt).SectionID = pstrctPackPlan(lngCnt).SectionID
                            pstrctPackAP(intPackAPCnt).SectionCode = pstrctPackPlan(lngCnt).SectionCode

                            pstrctPackAP(intPackAPCnt).Msc = RTrim(strSPM_Msc)
                            pstrctPackAP(intPackAPCnt).PNT = RTrim(strSPM_Pnt)
                            pstrctPackAP(intPackAPCnt).Trm = RTrim(strSPM_Trm)

                            ' wfSearchSPM sets SPM_ItemInID to 'B' on each entry it builds, so for
                            ' those entries the SPM CartonFrom is used rather than the PACKPLAN
                            ' CartonNo.
                            If pstrctPackPlan(lngCnt).SPM_ItemInID = "B" Then
                                pstrctPackAP(intPackAPCnt).CartonNo = pstrctPackPlan(lngCnt).CartonNo
                            Else
                                pstrctPackAP(intPackAPCnt).CartonNo = RTrim(strSPM_CartonNo)
                            End If

                            pstrctPackAP(intPackAPCnt).ItemInID = pstrctPackPlan(lngCnt).SPM_ItemInID
                            pstrctPackAP(intPackAPCnt).Bhk = RTrim(strSPM_Bhk)
                            pstrctPackAP(intPackAPCnt).CenterCode = RTrim(strSPM_CenterCode)

                            ' Quantities and packing fields come from the SPM-derived entry, while
                            ' the PACKPLAN row supplies codes, center, Bhk and serials.
                            pstrctPackAP(intPackAPCnt).CaseQty = pstrctPackPlan(lngCnt).SPM_CaseQty
                            ' TempSerial just below is zero-padded to six characters, e.g. '42'
                            ' becomes '000042'.
                            pstrctPackAP(intPackAPCnt).Serial = CStr(intPackAPCtr).PadLeft(6, "0"c)
                            pstrctPackAP(intPackAPCnt).TempSerial = RTrim(strSPM_TempSerial).PadLeft(6, "0"c)
                            pstrctPackAP(intPackAPCnt).ItemInCode = RTrim(strSPM_ItemCode)

                            pstrctPackAP(intPackAPCnt).ItemInCodeDisp = RTrim(strSPM_ItemCodeDisp)
                            pstrctPackAP(intPackAPCnt).PackQtyP = pstrctPackPlan(lngCnt).SPM_PackQtyP

                            pstrctPackAP(intPackAPCnt).CartonType = pstrctPackPlan(lngCnt).SPM_CartonType
                            pstrctPackAP(intPackAPCnt).PartName = pstrctPackPlan(lngCnt).SPM_PartName

                            pstrctPackAP(intPackAPCnt).HosoYou = pstrctPackPlan(lngCnt).SPM_HosoYou
                            pstrctPackAP(intPackAPCnt).HosoTan = pstrctPackPlan(lngCnt).SPM_HosoTan
                            pstrctPackAP(intPackAPCnt).HosoZai = pstrctPackPlan(lngCnt).SPM_HosoZai

                            pstrctPackAP(intPackAPCnt).Inz = pstrctPackPlan(lngCnt).SPM_Inz
                            pstrctPackAP(intPackAPCnt).SetDaisu = pstrctPackPlan(lngCnt).SPM_SetDaisu

                            pstrctPackAP(intPackAPCnt).PartName = pstrctPackPlan(lngCnt).SPM_PartName
                            pstrctPackAP(intPackAPCnt).BunkatuJ = RTrim(strSPM_BunkatuJ).PadLeft(5, "0"c)
                            pstrctPackAP(intPackAPCnt).PartID = pstrctPackPlan(lngCnt).SPM_PartID

                            '分割ＪＥＩＴＡについては合計数のカウント
                            strTempStr = RTrim(strSPM_BunkatuJ).PadLeft(5, "0"c)
                            ' BunkatuJ values of accepted rows are summed for each entry. With
                            ' Tume 10, rows '4' and '6' pass, while '4' and '5' return Error_2. A
                            ' value that is not numeric after padding adds 0.
                            If IsNumeric(strTempStr) = True Then
                                lngBunkatuJ = lngBunkatuJ + CLng(strTempStr)
                            Else
                                lngBunkatuJ = lngBunkatuJ + 0
                            End If

                            '場所
                            If pbLinkFlag = True Then
                                ' fMakePackAP passes False, so the location is PACKPLAN's
                                ' StockLctn. True marks the entry with '?????'.
                                pstrctPackAP(intPackAPCnt).Location = "?????"
                            Else
                                pstrctPackAP(intPackAPCnt).Location = RTrim(strStockLctn)
                            End If

                            ' intPackAPCnt is the next free index; intPackAPCtr is the next serial
                            ' within this entry.
                            intPackAPCnt = intPackAPCnt + 1
                            intPackAPCtr = intPackAPCtr + 1

                            ' Counts each accepted row into the display header, and fMakePackAP
                            ' adds it to intNumOfScan afterwards. It is not reset in this method.
                            gstrctPLDispHead.intNumOfPkg += 1

                        End If

                        ' Every row that matches the keys is consumed, whether or not its PartID
                        ' matched; the inner loop also ends at the last row.
                        lngRecCnt = lngRecCnt + 1
                        If tmpStr.Count = lngRecCnt Then
                            Exit While
                        End If

                    Else
                        ' A row whose key or item differs from the current entry ends this entry
                        ' without moving the cursor, so the same row is tried against the next
                        ' entry.
                        Exit While

                    End If
                End While

                'データチェック
                If lngBunkatuJ = pstrctPackPlan(lngCnt).Tume Then
                    ' The running total is reset for the next entry only when it equals this
                    ' entry's Tume, which came from SPM CartonTume.
                    lngBunkatuJ = 0

                Else
                    ' Stops at the first entry that fails. Entries already appended to
                    ' pstrctPackAP stay, but fMakePackAP returns Error_2 before writing them.
                    wfSearchPackPlan = enmProcDetail.Error_2
                    Exit Function
                End If

                ' Next pack-plan entry; the cursor into the rows is not rewound.
                lngCnt = lngCnt + 1
            End While

            ' Reached only when every entry's total matched. With no rows from the query, the
            ' result stays -1.
            wfSearchPackPlan = enmProcStatus.enmSyoriOK
        End If

    End Function

    '****************************************************************************************
    '* Module Name   : fSetPackAP
    '*
    '* Function Name : 機能：出荷実績ファイル（出荷・仕訳データ）に書込む
    '* Discription   :
    '*
    '* Argument      : 入力：
    '*                 出力： 戻り値（　1:処理正常終了　-1:エラー）
    '* Return Value  :
    '* Differ        :
    '* Create        :
    '****************************************************************************************
    Public Function fSetPackAP(ByVal pstrctAlratraCase As STRCT_KEY_AICCASE, _
                                ByRef pstrctSPM As STRCT_KEY_SPM2, _
                                ByRef pstrctPackAP() As STRCT_PACKAP_DATA, _
                                Optional ByVal pbLinkFlag As Boolean = False) As Integer

        Dim strSQLCmd As String
        Dim lngCnt As Integer
        Dim strOffTime As String
        Dim strOffDate As String
        Dim strAlratra As String

        Dim astrAPKetase() As String
        Dim astrAPData() As String

        Dim i As Integer

        ' Starts as enmSyoriError. Any insert that affects no row, or any exception, ends with
        ' that error while the rows inserted before it remain.
        fSetPackAP = enmProcStatus.enmSyoriError

        ' 58 column names and 58 values (indices 0 to 57) pair by index. Adding a column means
        ' growing both arrays and both loops that run to 57.
        ReDim astrAPKetase(57)
        ReDim astrAPData(57)

        Try

            'データのセット
            strOffTime = fgetDefaultTime("")
            ' The current date and time are taken once per call, so every row of this call carries
            ' the same StartDate and StartTime.
            strOffDate = fgetDefaultDate("")
            ' ItemGr is this value followed by gstrctAlratraCase.YYYYMMDD. ItemCode and
            ' ItemCodeDisp are this value followed by the entry's CartonNo and five blanks.
            strAlratra = gstrctAlratraCase.AlratraCaseNo

            'AP登録フィールドセット
            astrAPKetase(0) = "HandyNo"
            astrAPKetase(1) = "PicsType"
            astrAPKetase(2) = "Cstmid"
            astrAPKetase(3) = "CstmCode"
            astrAPKetase(4) = "TrSectionId"
            astrAPKetase(5) = "TrSection"
            astrAPKetase(6) = "Flag"
            astrAPKetase(7) = "WKSumDate"
            astrAPKetase(8) = "ProductDate"
            astrAPKetase(9) = "Shift"
            astrAPKetase(10) = "Line"
            astrAPKetase(11) = "PackNo"
            astrAPKetase(12) = "PaletteID"
            astrAPKetase(13) = "ItemGr"
            astrAPKetase(14) = "ItemID"
            astrAPKetase(15) = "ItemCode"
            astrAPKetase(16) = "ItemMCode"
            astrAPKetase(17) = "ItemCodeDisp"
            astrAPKetase(18) = "ItemInID"
            astrAPKetase(19) = "ItemInCode"
            astrAPKetase(20) = "ItemInCodeDisp"
            astrAPKetase(21) = "PackQtyP"
            astrAPKetase(22) = "PackQtyJ"
            astrAPKetase(23) = "CaseQty"
            astrAPKetase(24) = "CenterCode"
            astrAPKetase(25) = "Bhk"
            astrAPKetase(26) = "SortLctn1"
            astrAPKetase(27) = "SortLctn2"
            astrAPKetase(28) = "SortLctn3"
            astrAPKetase(29) = "DisplayLctn"
            astrAPKetase(30) = "PairLctn"
            astrAPKetase(31) = "StockLctn"

            astrAPKetase(32) = "PlanSerial"
            astrAPKetase(33) = "SerialNo"
            astrAPKetase(34) = "TempSerial"

            astrAPKetase(35) = "ScanDate"
            astrAPKetase(36) = "ScanTime"
            astrAPKetase(37) = "UserNo"
            astrAPKetase(38) = "StartDate"
            astrAPKetase(39) = "StartTime"
            astrAPKetase(40) = "EndDate"
            astrAPKetase(41) = "EndTime"

            astrAPKetase(42) = "PartID"

            astrAPKetase(43) = "HosoYou"
            astrAPKetase(44) = "HosoTan"
            astrAPKetase(45) = "HosoZai"

            astrAPKetase(46) = "Inz"
            astrAPKetase(47) = "SetDaisu"

            astrAPKetase(48) = "PalLctn"

            astrAPKetase(49) = "OffDate"
            astrAPKetase(50) = "OffTime"
            astrAPKetase(51) = "S6030"

            astrAPKetase(52) = "PartName"
            astrAPKetase(53) = "BunkatuJ"
            astrAPKetase(54) = "CartonType"

            astrAPKetase(55) = "CarryOutSectionId"
            astrAPKetase(56) = "CarryOutSection"

            astrAPKetase(57) = "Filler"

            ' If pstrctPackAP is Nothing, reading Length throws, and the Catch returns
            ' enmSyoriError. An empty array inserts nothing and returns enmSyoriOK.
            For lngCnt = 0 To pstrctPackAP.Length - 1

                'INSERT文を組み立てる
                astrAPData(0) = gstrctKDHT.strHdNo

                'PICKING KEY
                astrAPData(1) = gstrctKDHT.strPackType
                ' HandyNo and the customer fields come from gstrctKDHT, not from the PicsType,
                ' Cstmid and CstmCode that each entry carries from PACKPLAN.
                astrAPData(2) = gstrctKDHT.strCstmid '顧客id
                astrAPData(3) = gstrctKDHT.strCstmCode '顧客コード

                'そのピース品のSECTION CODE情報が戻される
                astrAPData(4) = pstrctPackAP(lngCnt).SectionID
                ' TrSectionId and TrSection come from the entry's section search, while
                ' CarryOutSectionId and CarryOutSection near the end come from gstrctKDPL.
                astrAPData(5) = pstrctPackAP(lngCnt).SectionCode

                ' Flag is '0' when the link flag is set and '1' otherwise. After it,
                ' pstrctSPM.YYYYMMDDS is split into ProductDate and Shift; e.g. '123456789' gives
                ' '12345678' and '9'. Line, PackSeq and Kiwaku come from the pstrctAlratraCase
                ' argument.
                If pbLinkFlag = True Then
                    '出荷
                    astrAPData(6) = "0"
                Else
                    '出荷
                    astrAPData(6) = "1"
                End If

                '荷役日
                astrAPData(7) = gstrctAlratraCase.YYYYMMDD

                '生産日
                astrAPData(8) = Mid(pstrctSPM.YYYYMMDDS, 1, 8)

                'シフト
                astrAPData(9) = Mid(pstrctSPM.YYYYMMDDS, 9, 1)

                '号機
                astrAPData(10) = pstrctAlratraCase.Line

                'パレットシーケンス
                astrAPData(11) = pstrctAlratraCase.PackSeq

                'パレットインID
                astrAPData(12) = "A"

                'アイテムグループコード
                astrAPData(13) = strAlratra & gstrctAlratraCase.YYYYMMDD

                'アイテムID
                astrAPData(14) = pstrctPackAP(lngCnt).ItemInID

                'アイテムコード(ALRATRA)
                astrAPData(15) = strAlratra & _
                                      pstrctPackAP(lngCnt).CartonNo & _
                                     Space(5)

                'MSTコード(ALRATRA)
                astrAPData(16) = pstrctAlratraCase.Kiwaku

                'アイテムコード表示(ALRATRA)
                astrAPData(17) = strAlratra & _
                                      pstrctPackAP(lngCnt).CartonNo & _
                                     Space(5)

                ' An entry counts as a piece item when its CartonNo is '00000' or its ItemInID is
                ' 'B'. Only then are ItemInID 'P' and both item-in codes filled; otherwise they
                ' are blanks of 1 and 30 characters.
                If pstrctPackAP(lngCnt).CartonNo = "00000" Or _
                    pstrctPackAP(lngCnt).ItemInID = "B" Then
                    '商品definアイテムID
                    astrAPData(18) = "P"
                    '商品definアイテムコード
                    astrAPData(19) = pstrctPackAP(lngCnt).ItemInCode

                    '## 20170103 START
                    astrAPData(20) = pstrctPackAP(lngCnt).ItemInCodeDisp
                    '## 20170103 E N D

                Else
                    '商品definアイテムID
                    astrAPData(18) = Space(1)
                    '商品definアイテムコード
                    astrAPData(19) = Space(30)
                    astrAPData(20) = Space(30)
                End If

                '集荷ケース数
                astrAPData(21) = pstrctPackAP(lngCnt).PackQtyP

                '集荷ピース数
                astrAPData(22) = pstrctPackAP(lngCnt).PackQtyP

                'ケース入数
                astrAPData(23) = Space(5)

                'センターコード(HT)
                astrAPData(24) = pstrctPackAP(lngCnt).CenterCode

                '梱包の棚番をセット
                astrAPData(25) = pstrctPackAP(lngCnt).Bhk

                'ソートロケーション１(仕分)
                astrAPData(26) = Space(5)

                'ソートロケーション2(仕分)
                astrAPData(27) = Space(5)

                'ソートロケーション3(仕分)
                astrAPData(28) = Space(5)

                'ディスプレイ場所(仕分)
                astrAPData(29) = Space(5)

                'ペア場所(仕分)
                astrAPData(30) = Space(5)

                '保管場所４（共通）
                astrAPData(31) = pstrctPackAP(lngCnt).Location

                ' Piece entries get the PACKPLAN TempSerial as PlanSerial and the per-entry
                ' counter as SerialNo, e.g. '000001' for an entry's first row. The TempSerial
                ' column is set the same way for every entry.
                If pstrctPackAP(lngCnt).CartonNo = "00000" Or _
                    pstrctPackAP(lngCnt).ItemInID = "B" Then
                    'シリアルNo.（計画）
                    astrAPData(32) = pstrctPackAP(lngCnt).TempSerial

                    'シリアルNo.
                    astrAPData(33) = pstrctPackAP(lngCnt).Serial

                Else
                    'シリアルNo.（計画）
                    astrAPData(32) = Space(6)
                    'シリアルNo.
                    astrAPData(33) = Space(6)
                End If

                '一時シリアルＮＯ（計画）
                astrAPData(34) = pstrctPackAP(lngCnt).TempSerial

                '登録日
                astrAPData(35) = Space(8)
                '修正日
                astrAPData(36) = Space(8)
                ' 完了ユーザー
                astrAPData(37) = Space(6)
                ' 完了日
                astrAPData(38) = strOffDate
                '完了時
                astrAPData(39) = strOffTime
                ' 実績登録日
                astrAPData(40) = Space(8)
                ' 実績登録時
                astrAPData(41) = Space(6)

                ' The same piece-item test decides PartID: the entry's PartID for piece items,
                ' otherwise two blanks.
                If pstrctPackAP(lngCnt).CartonNo = "00000" Or _
                    pstrctPackAP(lngCnt).ItemInID = "B" Then
                    ' ASRS品であればパーツ番号
                    astrAPData(42) = pstrctPackAP(lngCnt).PartID
                Else
                    ' PICS品であればスペース
                    astrAPData(42) = Space(2)
                End If

                ' 補材余分数
                astrAPData(43) = pstrctPackAP(lngCnt).HosoYou

                ' 補材単価
                astrAPData(44) = pstrctPackAP(lngCnt).HosoTan

                ' 補材・材質
                astrAPData(45) = pstrctPackAP(lngCnt).HosoZai

                ' 個装荷姿入数
                astrAPData(46) = pstrctPackAP(lngCnt).Inz
                ' セット内装数
                astrAPData(47) = pstrctPackAP(lngCnt).SetDaisu

                ' パレット荷降ろし場所
                astrAPData(48) = pstrctPackAP(lngCnt).PalLctn

                ' OffDate and OffTime come from the PLAN row read by fSearchPlan, while StartDate
                ' and StartTime above are the date and time of this call.
                astrAPData(49) = gstrctAlratraCase.OffDate
                astrAPData(50) = gstrctAlratraCase.OffTime
                astrAPData(51) = gstrctKDHT.strS6030

                ' 品名
                astrAPData(52) = pstrctPackAP(lngCnt).PartName

                '分割ＪＥＩＴＡ
                astrAPData(53) = pstrctPackAP(lngCnt).BunkatuJ

                astrAPData(54) = pstrctPackAP(lngCnt).CartonType

                'ｴﾘｱ区分
                astrAPData(55) = gstrctKDPL.strSectionID

                'ｴﾘｱ区分名
                astrAPData(56) = gstrctKDPL.strSection

                astrAPData(57) = Space(98)

                'ＳＱＬ文
                strSQLCmd = "INSERT INTO PACKAJ ("
                ' The column list follows astrAPKetase order. Each value is then wrapped in single
                ' quotes as it stands, with no comma after the last one.
                For i = 0 To 57
                    strSQLCmd &= astrAPKetase(i) & ","
                Next

                strSQLCmd &= " ) VALUES ("
                For i = 0 To 57

                    If i <> 57 Then
                        strSQLCmd &= "'" & astrAPData(i) & "',"
                    Else
                        strSQLCmd &= "'" & astrAPData(i) & "'"
                    End If
                Next

                strSQLCmd &= ")"

                ' Each entry is inserted with its own command; a zero count ends the loop with
                ' enmSyoriError.
                affected_rows = dbClient.Execute(strSQLCmd)
                If affected_rows = 0 Then Exit Function

            Next

        Catch ex As Exception
            'ログ
            sErrLog(gAppName, "fSetPackAP", ex.ToString)

            Exit Function
        End Try

        ' Reached only after every entry was inserted.
        fSetPackAP = enmProcStatus.enmSyoriOK

    End Function

    '*****************************************************************************************************
    'FUNCTION NAME : パレットキーを使ってＰＩＣＳエリア区分を検索する          PackSec
    '
    'Argument      : 入力：PackSec キー
    '              ：出力
    '*****************************************************************************************************
    '#### ASRS品データ作成用 ####
    Public Function fSearchPalLctn(ByRef pstrctPackAP As STRCT_PACKAP_DATA, _
                                   ByVal pstrctPalLctn As STRCT_KEY_PALLCTN) As Integer

    End Function

    '*****************************************************************************************************
    'FUNCTION      fSearchPackAP(引数　(値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY() )
    '                               処理フラグ())
    '
    '*****************************************************************************************************
    Public Function fSearchPackAP(ByVal Status As String) As Integer


    End Function

    '*****************************************************************************************************
    'FUNCTION      fSearchSection(引数　(値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY() )
    '                               処理フラグ())
    '
    '*****************************************************************************************************
    Public Function fSearchSection(ByRef pstrctPackAp As STRCT_PACKAP_DATA, _
                                   ByVal pstrctPICSEC2 As STRCT_KEY_PICSEC2) As Integer

    End Function

    '*****************************************************************************************************
    'FUNCTION      fSearchSection2(引数　(値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY() )
    '                               処理フラグ())
    '
    '*****************************************************************************************************
    Public Function fSearchSection2(ByRef pstrctPackPlan As STRCT_KEY_PACKPLAN_PL, _
                                   ByVal pstrctPICSEC2 As STRCT_KEY_PICSEC2) As Integer

    End Function


    '*****************************************************************************************************
    'FUNCTION      fUpdateAP(値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY() )
    '
    '*****************************************************************************************************
    Public Function fUpdateAP(ByVal pstrItemGr As String) As Integer
        'ワークの初期化
        Dim atmpstrWhere1(6) As String
        ' Seven PACKCJ keys: ItemGr is the argument, and ItemCode, SortLctn1 to 3, ItemInCode and
        ' TempSerial are blanks of their widths. The first query therefore finds the group's row
        ' whose other key fields are blank.
        Dim atmpstrData1(6) As String

        ' PACKAP key names, filled below; the third value array holds the key of the PACKAP row to
        ' update.
        Dim atmpstrWhere2(6) As String
        Dim atmpstrData2(6) As String

        Dim atmpstrData3(6) As String

        ' PACKCJ lookup by item code alone, used for rows that are not split records.
        Dim atmpstrWhere4(2) As String
        Dim atmpstrData4(2) As String

        Dim lngDispCnt As Long
        Dim lngCnt As Long
        Dim lngCtr As Integer
        Dim strWhere As String
        Dim strTempSerial As String
        Dim strSQLCmd As String
        Dim j As Integer = -1
        Dim cnt As Integer = -1
        Dim cnt1 As Integer = -1
        Dim start As Long
        Dim max As Long

        '戻り値の初期セット
        fUpdateAP = -1

        '検索キーをセットする
        'Aic情報

        atmpstrWhere1(0) = "ItemGr"

        ' pstrItemGr is also sliced below: characters 1 to 20 give the item-code prefix, 21 to 25
        ' the first number and 26 to 30 the last.
        atmpstrData1(0) = pstrItemGr

        atmpstrWhere1(1) = "ItemCode"
        atmpstrData1(1) = Space(30)

        atmpstrWhere1(2) = "SortLctn1"
        atmpstrData1(2) = Space(5)

        atmpstrWhere1(3) = "SortLctn2"
        atmpstrData1(3) = Space(5)

        atmpstrWhere1(4) = "SortLctn3"
        atmpstrData1(4) = Space(5)

        atmpstrWhere1(5) = "ItemInCode"
        atmpstrData1(5) = Space(30)

        atmpstrWhere1(6) = "TempSerial"
        atmpstrData1(6) = Space(6)


        Try
            strWhere = ""

            strWhere = atmpstrWhere1(0) & " = '" & atmpstrData1(0) & "'"
            strWhere &= " and " & atmpstrWhere1(1) & " = '" & atmpstrData1(1) & "'"
            strWhere &= " and " & atmpstrWhere1(2) & " = '" & atmpstrData1(2) & "'"
            strWhere &= " and " & atmpstrWhere1(3) & " = '" & atmpstrData1(3) & "'"
            strWhere &= " and " & atmpstrWhere1(4) & " = '" & atmpstrData1(4) & "'"
            strWhere &= " and " & atmpstrWhere1(5) & " = '" & atmpstrData1(5) & "'"
            strWhere &= " and " & atmpstrWhere1(6) & " = '" & atmpstrData1(6) & "'"

            strSQLCmd = "SELECT * FROM PACKCJ" + " WHERE " + strWhere
            ' Only the first matching PACKCJ row is used. With none, the function returns -1
            ' without touching PACKAP.
            tmpStr = dbClient.Query(strSQLCmd)

            '発注確認取得データセット
            Dim dic As New Dictionary(Of String, String)
            Dim valstr As String = Nothing
            Dim strWKSumDate As String
            strWKSumDate = ""

            If tmpStr.Count > 0 Then
                dic = tmpStr.Item(0)     '請求先基本ファイル
                'データセット
                If dic.TryGetValue("WKSumDate", valstr) = True Then
                    strWKSumDate = RTrim(valstr)
                End If

                ' From here the result is 0 unless a PACKAP update succeeds (1). A failed update
                ' in the non-split branch gives -1; a failed split update keeps the current value.
                fUpdateAP = 0

                '荷役日の検索
                'PACKCJから読込んだデータに荷役日が含まれていれば上書きしない
                If gstrctAlratraCase.YYYYMMDD Is Nothing OrElse _
                    gstrctAlratraCase.YYYYMMDD = "" Then
                    ' gstrctAlratraCase.YYYYMMDD is filled from the PACKCJ WKSumDate only when it
                    ' is empty, so a value set earlier takes precedence. It becomes part of the
                    ' PACKAP ItemGr key just below.
                    gstrctAlratraCase.YYYYMMDD = RTrim(strWKSumDate)
                End If

                'APファイルの検索が複雑な為GETしたデータにキーをセットする

                'Aickey
                atmpstrWhere2(0) = "PaletteID"
                ' PACKAP is searched by PaletteID 'A', by ItemGr made of the first 20 characters
                ' of pstrItemGr plus YYYYMMDD, and by blank ItemID, ItemCode, ItemInID, ItemInCode
                ' and TempSerial.
                atmpstrData2(0) = "A"

                atmpstrWhere2(1) = "ItemGr"
                atmpstrData2(1) = Mid(pstrItemGr, 1, 20) & gstrctAlratraCase.YYYYMMDD

                atmpstrWhere2(2) = "ItemID"
                atmpstrData2(2) = Space(1)

                atmpstrWhere2(3) = "ItemCode"
                atmpstrData2(3) = Space(30)

                atmpstrWhere2(4) = "ItemInID"
                atmpstrData2(4) = Space(1)

                atmpstrWhere2(5) = "ItemInCode"
                atmpstrData2(5) = Space(30)

                atmpstrWhere2(6) = "TempSerial"
                atmpstrData2(6) = Space(6)

                strWhere = ""

                strWhere = atmpstrWhere2(0) & " = '" & atmpstrData2(0) & "'"
                strWhere &= " and " & atmpstrWhere2(1) & " = '" & atmpstrData2(1) & "'"
                strWhere &= " and " & atmpstrWhere2(2) & " = '" & atmpstrData2(2) & "'"
                strWhere &= " and " & atmpstrWhere2(3) & " = '" & atmpstrData2(3) & "'"
                strWhere &= " and " & atmpstrWhere2(4) & " = '" & atmpstrData2(4) & "'"
                strWhere &= " and " & atmpstrWhere2(5) & " = '" & atmpstrData2(5) & "'"
                strWhere &= " and " & atmpstrWhere2(6) & " = '" & atmpstrData2(6) & "'"

                strSQLCmd = "SELECT * FROM PACKAP" + " WHERE " + strWhere
                ' These rows stay in tmpStrAP while tmpStr is reused for the per-number lookups.
                tmpStrAP = dbClient.Query(strSQLCmd)

                '発注確認取得データセット
                dic = New Dictionary(Of String, String)
                Dim strItemID As String
                Dim strItemCode As String
                Dim strItemInID As String
                Dim strItemInCode As String
                Dim strItemGr As String
                strItemID = ""
                strItemCode = ""
                strItemInID = ""
                strItemInCode = ""
                strTempSerial = ""
                strItemGr = ""

                ' lngCtr walks tmpStrAP; the Do loop runs once per row and stops when lngCtr
                ' reaches the count.
                lngCtr = 0

                If tmpStrAP.Count > 0 Then
                    Do

                        dic = tmpStrAP.Item(lngCtr)     '請求先基本ファイル
                        'データセット
                        If dic.TryGetValue("ItemID", valstr) = True Then
                            strItemID = RTrim(valstr)
                        End If
                        If dic.TryGetValue("ItemCode", valstr) = True Then
                            strItemCode = RTrim(valstr)
                        End If
                        If dic.TryGetValue("ItemInID", valstr) = True Then
                            strItemInID = RTrim(valstr)
                        End If
                        If dic.TryGetValue("ItemInCode", valstr) = True Then
                            strItemInCode = RTrim(valstr)
                        End If
                        If dic.TryGetValue("TempSerial", valstr) = True Then
                            strTempSerial = RTrim(valstr)
                        End If
                        If dic.TryGetValue("ItemGr", valstr) = True Then
                            strItemGr = RTrim(valstr)
                        End If

                        ' Only rows whose trimmed ItemGr equals the search value are processed.
                        ' The update key then starts with PaletteID 'A' and that ItemGr.
                        If strItemGr = RTrim(atmpstrData2(1)) Then

                            '追加するキーを作成しておく
                            'Aickey
                            atmpstrData3(0) = "A"                           'PaletteID
                            atmpstrData3(1) = atmpstrData2(1)               'ItemGr
                            '分割品については２レコード書く　それ以外は１レコード書く
                            If strItemID = "C" AndAlso Mid(strItemGr, 21, 5) <> "00000" Then     '分割品の対応

                                ' For example, '00003' and '00005' in these slices run the loop
                                ' for 3, 4 and 5; a last number below the first runs nothing. CLng
                                ' throws on a non-numeric slice, which the Catch turns into -1.
                                ' This branch is taken when the row's ItemID is 'C' and characters
                                ' 21 to 25 of its ItemGr are not '00000'.
                                start = CLng(Mid(pstrItemGr, 21, 5))
                                max = CLng(Mid(pstrItemGr, 26, 5))
                                atmpstrData3(2) = "C"

                                For lngCnt = start To max

                                    'itemcodeをセットする
                                    atmpstrData1(1) = Mid(pstrItemGr, 1, 20) & CStr(lngCnt).PadLeft(5, "0"c)

                                    'Aic情報
                                    strWhere = ""

                                    ' Each number gives an item code made of the 20-character
                                    ' prefix plus the number padded to five. PACKCP is searched
                                    ' with that ItemCode and the other keys of the first search.
                                    strWhere = atmpstrWhere1(0) & " = '" & atmpstrData1(0) & "'"
                                    strWhere &= " and " & atmpstrWhere1(1) & " = '" & atmpstrData1(1) & "'"
                                    strWhere &= " and " & atmpstrWhere1(2) & " = '" & atmpstrData1(2) & "'"
                                    strWhere &= " and " & atmpstrWhere1(3) & " = '" & atmpstrData1(3) & "'"
                                    strWhere &= " and " & atmpstrWhere1(4) & " = '" & atmpstrData1(4) & "'"
                                    strWhere &= " and " & atmpstrWhere1(5) & " = '" & atmpstrData1(5) & "'"
                                    strWhere &= " and " & atmpstrWhere1(6) & " = '" & atmpstrData1(6) & "'"

                                    'SELECT文発行
                                    strSQLCmd = "SELECT * FROM PACKCP" + " WHERE " + strWhere
                                    ' The result replaces tmpStr; tmpStrAP is unaffected.
                                    tmpStr = dbClient.Query(strSQLCmd)

                                    dic = New Dictionary(Of String, String)
                                    strItemCode = ""

                                    If tmpStr.Count > 0 Then

                                        ' With no PACKCP row the function ends with its current
                                        ' result, 0 or 1. Otherwise only the first row's ItemCode
                                        ' is examined.
                                        dic = tmpStr.Item(0)     '請求先基本ファイル
                                        'データセット
                                        If dic.TryGetValue("ItemCode", valstr) = True Then
                                            strItemCode = RTrim(valstr)
                                        End If

                                        ' The split PACKAP record for this number is updated only
                                        ' when the PACKCP row's trimmed ItemCode differs from the
                                        ' code searched for.
                                        If RTrim(strItemCode) <> atmpstrData1(1) Then

                                            'CPファイルに対象データが存在しない場合、AP分割レコードを更新
                                            atmpstrData3(3) = Mid(pstrItemGr, 1, 20) & CStr(lngCnt).PadLeft(5, "0"c)
                                            atmpstrData3(4) = Space(1)
                                            atmpstrData3(5) = Space(30)
                                            atmpstrData3(6) = Space(6)

                                            ' The update key has ItemID 'C', ItemCode of prefix
                                            ' plus number, and blank ItemInID, ItemInCode and
                                            ' TempSerial. Its first condition takes
                                            ' atmpstrData1(0), the pstrItemGr argument.
                                            strWhere = ""
                                            strWhere = atmpstrWhere2(0) & " = '" & atmpstrData1(0) & "'"
                                            strWhere &= " and " & atmpstrWhere2(1) & " = '" & atmpstrData3(1) & "'"
                                            strWhere &= " and " & atmpstrWhere2(2) & " = '" & atmpstrData3(2) & "'"
                                            strWhere &= " and " & atmpstrWhere2(3) & " = '" & atmpstrData3(3) & "'"
                                            strWhere &= " and " & atmpstrWhere2(4) & " = '" & atmpstrData3(4) & "'"
                                            strWhere &= " and " & atmpstrWhere2(5) & " = '" & atmpstrData3(5) & "'"
                                            strWhere &= " and " & atmpstrWhere2(6) & " = '" & atmpstrData3(6) & "'"

                                            ' A zero count ends the function with its current
                                            ' result, 0 or 1; a success makes it 1.
                                            affected_rows = dbClient.Execute("UPDATE PACKAP SET Flag='1'" + " WHERE " + strWhere)
                                            If affected_rows = 0 Then Exit Function

                                            fUpdateAP = 1
                                        End If
                                    Else
                                        Exit Function

                                    End If

                                    cnt1 = -1
                                Next
                            Else

                                '検索キーをセットする
                                'Aic情報
                                atmpstrWhere4(0) = "ItemCode"
                                ' Other rows look PACKCJ up by item code only: the prefix plus
                                ' each number, with blank ItemInCode and TempSerial.
                                atmpstrWhere4(1) = "ItemInCode"
                                atmpstrWhere4(2) = "TempSerial"

                                ' Same number range as the split branch, taken from characters 21
                                ' to 30 of pstrItemGr.
                                start = CLng(Mid(pstrItemGr, 21, 5))
                                max = CLng(Mid(pstrItemGr, 26, 5))

                                For lngCnt = start To max
                                    If cnt = -1 Then
                                        cnt = -1
                                        'データセット
                                        atmpstrData4(0) = Mid(pstrItemGr, 1, 20) & CStr(lngCnt).PadLeft(5, "0"c)
                                        atmpstrData4(1) = Space(30)
                                        atmpstrData4(2) = Space(6)

                                        'selectの式をセット
                                        strWhere = ""

                                        strWhere = atmpstrWhere4(0) & " = '" & atmpstrData4(0) & "'"
                                        strWhere &= " and " & atmpstrWhere4(1) & " = '" & atmpstrData4(1) & "'"
                                        strWhere &= " and " & atmpstrWhere4(2) & " = '" & atmpstrData4(2) & "'"

                                        'SELECT文発行
                                        strSQLCmd = "SELECT * FROM PACKCJ" + " WHERE " + strWhere
                                        ' PACKCJ rows for this number; lngCnt1 walks them below.
                                        tmpStr = dbClient.Query(strSQLCmd)

                                        '発注確認取得データセット
                                        dic = New Dictionary(Of String, String)
                                        Dim strPackCJItemCode As String
                                        Dim strPackCJItemID As String
                                        Dim strPackCJItemInID As String
                                        Dim strPackCJItemInCode As String
                                        Dim strPackCJSerialNo As String
                                        Dim strPackCJStockLctn As String
                                        Dim lngCnt1 As Integer

                                        strPackCJItemCode = ""
                                        strPackCJItemID = ""
                                        strPackCJItemCode = ""
                                        strPackCJItemInID = ""
                                        strPackCJItemInCode = ""
                                        strPackCJSerialNo = ""
                                        strPackCJStockLctn = ""

                                        lngCnt1 = 0

                                        If tmpStr.Count > 0 Then
                                            While 1

                                                ' Reads the PACKCJ row's item fields, its serial
                                                ' number and its stock location.
                                                dic = tmpStr.Item(lngCnt1)     '請求先基本ファイル
                                                'データセット
                                                If dic.TryGetValue("ItemCode", valstr) = True Then
                                                    strPackCJItemCode = RTrim(valstr)
                                                End If
                                                If dic.TryGetValue("ItemID", valstr) = True Then
                                                    strPackCJItemID = RTrim(valstr)
                                                End If
                                                If dic.TryGetValue("ItemCode", valstr) = True Then
                                                    strPackCJItemCode = RTrim(valstr)
                                                End If
                                                If dic.TryGetValue("ItemInID", valstr) = True Then
                                                    strPackCJItemInID = RTrim(valstr)
                                                End If
                                                If dic.TryGetValue("ItemInCode", valstr) = True Then
                                                    strPackCJItemInCode = RTrim(valstr)
                                                End If
                                                If dic.TryGetValue("SerialNo", valstr) = True Then
                                                    strPackCJSerialNo = RTrim(valstr)
                                                End If
                                                If dic.TryGetValue("StockLctn", valstr) = True Then
                                                    strPackCJStockLctn = RTrim(valstr)
                                                End If

                                                ' A row with the expected ItemCode is checked
                                                ' against the PACKAP row's ItemID, ItemCode,
                                                ' ItemInID and ItemInCode. A row with a different
                                                ' ItemCode ends the scan for this number.
                                                If RTrim(strPackCJItemCode) = atmpstrData4(0) Then
                                                    If RTrim(strPackCJItemID) = RTrim(strItemID) AndAlso
                                                    RTrim(strPackCJItemCode) = RTrim(strItemCode) AndAlso
                                                    RTrim(strPackCJItemInID) = RTrim(strItemInID) AndAlso
                                                    RTrim(strPackCJItemInCode) = RTrim(strItemInCode) Then
                                                        'データセット
                                                        atmpstrData3(2) = strItemID
                                                        ' The PACKAP row is addressed by PaletteID 'A', its
                                                        ' ItemGr, and its own ItemID, ItemCode, ItemInID,
                                                        ' ItemInCode and TempSerial, which this PACKCJ row
                                                        ' has just matched.
                                                        atmpstrData3(3) = strItemCode
                                                        atmpstrData3(4) = strItemInID
                                                        atmpstrData3(5) = strItemInCode
                                                        atmpstrData3(6) = strTempSerial

                                                        strWhere = ""
                                                        strWhere = atmpstrWhere2(0) & " = '" & atmpstrData3(0) & "'"
                                                        strWhere &= " and " & atmpstrWhere2(1) & " = '" & atmpstrData3(1) & "'"
                                                        strWhere &= " and " & atmpstrWhere2(2) & " = '" & atmpstrData3(2) & "'"
                                                        strWhere &= " and " & atmpstrWhere2(3) & " = '" & atmpstrData3(3) & "'"
                                                        strWhere &= " and " & atmpstrWhere2(4) & " = '" & atmpstrData3(4) & "'"
                                                        strWhere &= " and " & atmpstrWhere2(5) & " = '" & atmpstrData3(5) & "'"
                                                        strWhere &= " and " & atmpstrWhere2(6) & " = '" & atmpstrData3(6) & "'"

                                                        'UPDATE文発行
                                                        strSQLCmd = "UPDATE PACKAP SET Flag='1' , SerialNo='" & _
                                                                    RTrim(strPackCJSerialNo).PadLeft(6, "0"c) & _
                                                                    "' , StockLctn='" & strPackCJStockLctn & _
                                                                    "' WHERE " & strWhere
                                                        ' Sets Flag '1', the PACKCJ SerialNo zero-padded to
                                                        ' six (e.g. '15' becomes '000015') and the PACKCJ
                                                        ' StockLctn. A zero count returns -1, and a success
                                                        ' makes the result 1.
                                                        affected_rows = dbClient.Execute(strSQLCmd)
                                                        If affected_rows = 0 Then
                                                            fUpdateAP = -1
                                                            Exit Function
                                                        End If

                                                        fUpdateAP = 1
                                                    End If
                                                Else
                                                    ' On the first differing ItemCode the scan stops. A
                                                    ' result of 1 from an earlier update is kept;
                                                    ' otherwise the result is set to 0.
                                                    If fUpdateAP = 1 Then
                                                        Exit While
                                                    End If
                                                    fUpdateAP = 0
                                                    Exit While
                                                End If

                                                lngCnt1 = lngCnt1 + 1
                                                ' The scan also ends after the last PACKCJ row.
                                                If tmpStr.Count = lngCnt1 Then
                                                    Exit While
                                                End If
                                            End While

                                        End If

                                    End If

                                Next

                            End If

                        End If
                        ' Moves to the next PACKAP row. The loop condition reads tmpStrAP, which
                        ' the inner queries do not overwrite.
                        lngCtr = lngCtr + 1

                    Loop While tmpStrAP.Count <> lngCtr

                End If
            End If

        Catch ex As Exception
            ' Any exception, including CLng on a non-numeric range, returns -1 after logging,
            ' whatever earlier updates did. Updates already made are not undone here.
            fUpdateAP = -1
            'ログ
            sErrLog(gAppName, "fUpdateAP", ex.ToString)

            Exit Function
        End Try

    End Function
    '*****************************************************************************************************
    'FUNCTION      fUpdateAP2(値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY() )
    '
    '*****************************************************************************************************
    Private Function fUpdateAP2(ByVal plngCarton As Long, ByVal pstrKey As String) As Integer

    End Function
    '*****************************************************************************************************
    'FUNCTION      fUpdateAP3(値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY()
    '                               値, 又は 値の入ったARRAY() )
    '
    '*****************************************************************************************************

    Private Function fUpdateAP3(ByVal pstrAPKey As String, ByVal pstrCJKey As String) As Integer

    End Function


End Module

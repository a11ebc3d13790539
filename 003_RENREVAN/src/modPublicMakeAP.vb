' Turns one PLAN case into packing result rows and keeps the PLAN and PACKAP status flags in step.
' fSearchPlan must run first: it copies the PLAN row's fields into gstrctAlratraCase and, for
' flags 0 and 3, fills pstrctSPM.YYYYMMDDS and Kdpl.strCenterCode, which later keys read.
' fMakePackAP then chains three steps: wfSearchSPM turns SPM rows into plan entries,
' wfSearchPackPlan turns PACKPLAN rows into pack AP entries checked against each entry's Tume, and
' fSetPackAP makes one PACKAJ insert per entry. It ends by setting the PLAN flag to 3 through
' fSetPlan. fUpdateAP stands apart from that chain and sets PACKAP rows to Flag 1 from PACKCP and
' PACKCJ lookups. Query results pass between steps through module fields that each query
' overwrites.
Imports BTClientLib

''' <summary>
''' Builds PACKAJ packing result rows for the case in gstrctAlratraCase and gstrctKDHT, and
''' maintains the PLAN and PACKAP status flags. All SQL is assembled as text through fSqlStr.
''' </summary>
Module modPublicMakeAP
    ''' <summary>
    ''' Every read and write in the module goes through this one client: Query returns the matching
    ''' rows as a list of column-name dictionaries, and Execute returns the number of rows changed.
    ''' </summary>
    Private dbClient As BtrieveDbClient 'BTRIEVE van
    ''' <summary>
    ''' Shared result buffer, overwritten by the next query in any method. fUpdateAP queries again
    ''' inside its row loop, so it keeps its PACKAP rows in tmpStrAP rather than here.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String)) 'BTRIEVE van での抽出データの格納方法
    ''' <summary>
    ''' Used only by wfSearchSPM. It is set to Nothing before the SPM rows are walked, so afterwards
    ''' a non-empty value shows that at least one plan entry was built.
    ''' </summary>
    Private tmpStr1 As List(Of Dictionary(Of String, String)) 'BTRIEVE van での抽出データの格納方法
    ''' <summary>
    ''' Row count from the last Execute; every writer in the module treats 0 as failure, meaning no
    ''' row matched the WHERE clause or nothing was inserted.
    ''' </summary>
    Private affected_rows As Integer  'BTRIEVE van での抽出データの格納方法

    ''' <summary>
    ''' Holds the PACKAP rows that fUpdateAP walks, kept apart from tmpStr because the inner PACKCP
    ''' and PACKCJ queries replace tmpStr while this list is still being read.
    ''' </summary>
    Private tmpStrAP As List(Of Dictionary(Of String, String))


    'メーカー・品番・シリアル、AICのティル、サイクル、シーケンスが既にPLANに存在するかの検索
    Public Function fSearchPlan(ByRef pstrctSPM As STRCT_KEY_SPM2, Optional ByVal intUpdFlg As Integer = 0) As Integer
        ' Looks up the PLAN row for the current case and reports its Flag as a number: "0" to "5"
        ' map to 0 to 5, "P" to 30, and anything else or no row to -1. When a row is found,
        ' gstrctAlratraCase receives PackSeq, Kiwaku, YYYYMMDDS, OffDate, OffTime, KasoLine and
        ' SPM_YYYYMMDD from it before the flag is judged.
        Dim intRet As Integer = -1  'SQLファンクション戻り値
        Dim intRetUD As Integer
        Dim CenterCode As String
        Dim CheckFlag As String             'ピック状況
        Dim YYYYMMDDS As String
        Dim PackSeq As String
        Dim KiwakuCode As String
        Dim OffDate As String
        Dim OffTime As String
        Dim KasoLine As String
        Dim SPM_YYYYMMDD As String

        ' Eleven key columns, the first three from gstrctKDHT and the rest from gstrctAlratraCase.
        ' fSetPlan builds the identical WHERE clause, so a change to these keys must be made in
        ' both for an update to hit the row this search found.
        Dim strSearch(10) As String
        Dim strSearchS(10) As String

        intRet = -1
        strSearch(0) = "PicsType"
        strSearch(1) = "CstmId"
        strSearch(2) = "CstmCode"
        strSearch(3) = "Kukuri"
        strSearch(4) = "Line"
        strSearch(5) = "Msc"
        strSearch(6) = "Pnt"
        strSearch(7) = "Trm"
        strSearch(8) = "Lot"
        strSearch(9) = "Gr"
        strSearch(10) = "Seq"

        strSearchS(0) = gstrctKDHT.strPackType
        strSearchS(1) = gstrctKDHT.strCstmid
        strSearchS(2) = gstrctKDHT.strCstmCode
        strSearchS(3) = gstrctAlratraCase.YYYYMMDD
        strSearchS(4) = gstrctAlratraCase.Line
        strSearchS(5) = gstrctAlratraCase.Msc
        strSearchS(6) = gstrctAlratraCase.Pnt
        strSearchS(7) = gstrctAlratraCase.Trm
        strSearchS(8) = gstrctAlratraCase.Lot
        strSearchS(9) = gstrctAlratraCase.Gr
        strSearchS(10) = gstrctAlratraCase.Seq

        Try

            Dim tmpcall As String = ""
            ' Each key becomes column = 'value', joined with " and ", e.g. "PicsType = 'x' and
            ' CstmId = 'y' and …". Values pass through fSqlStr but are not trimmed or padded here,
            ' so they are compared as the case fields hold them.
            tmpcall = strSearch(0) & " = '" & fSqlStr(strSearchS(0)) & "'"
            tmpcall = tmpcall & " and " & strSearch(1) & " = '" & fSqlStr(strSearchS(1)) & "'"
            tmpcall = tmpcall & " and " & strSearch(2) & " = '" & fSqlStr(strSearchS(2)) & "'"
            tmpcall = tmpcall & " and " & strSearch(3) & " = '" & fSqlStr(strSearchS(3)) & "'"
            tmpcall = tmpcall & " and " & strSearch(4) & " = '" & fSqlStr(strSearchS(4)) & "'"
            tmpcall = tmpcall & " and " & strSearch(5) & " = '" & fSqlStr(strSearchS(5)) & "'"
            tmpcall = tmpcall & " and " & strSearch(6) & " = '" & fSqlStr(strSearchS(6)) & "'"
            tmpcall = tmpcall & " and " & strSearch(7) & " = '" & fSqlStr(strSearchS(7)) & "'"
            tmpcall = tmpcall & " and " & strSearch(8) & " = '" & fSqlStr(strSearchS(8)) & "'"
            tmpcall = tmpcall & " and " & strSearch(9) & " = '" & fSqlStr(strSearchS(9)) & "'"
            tmpcall = tmpcall & " and " & strSearch(10) & " = '" & fSqlStr(strSearchS(10)) & "'"
            tmpStr = dbClient.Query("SELECT * FROM PLAN WHERE " & tmpcall)

            Dim tmpDic As Dictionary(Of String, String) = New Dictionary(Of String, String)
            CenterCode = ""
            CheckFlag = ""
            YYYYMMDDS = ""
            KiwakuCode = ""
            OffDate = ""
            OffTime = ""
            KasoLine = ""
            PackSeq = ""
            SPM_YYYYMMDD = ""


            ' Only the first returned row is read; if several PLAN rows share these keys, the rest
            ' are ignored.
            If tmpStr.Count > 0 Then
                tmpDic = tmpStr(0)
                Dim val As String = Nothing
                ' Each column is right-trimmed; a column missing from the row leaves its variable
                ' at the "" set just above.
                If tmpDic.TryGetValue("Flag", val) Then CheckFlag = RTrim(val)
                If tmpDic.TryGetValue("YYYYMMDDS", val) Then YYYYMMDDS = RTrim(val)
                If tmpDic.TryGetValue("PackSeq", val) Then PackSeq = RTrim(val)
                If tmpDic.TryGetValue("KiwakuCode", val) Then KiwakuCode = RTrim(val)
                If tmpDic.TryGetValue("CenterCode", val) Then CenterCode = RTrim(val)
                If tmpDic.TryGetValue("OffDate", val) Then OffDate = RTrim(val)
                If tmpDic.TryGetValue("OffTime", val) Then OffTime = RTrim(val)
                If tmpDic.TryGetValue("KasoLine", val) Then KasoLine = RTrim(val)
                If tmpDic.TryGetValue("YYYYMMDD", val) Then SPM_YYYYMMDD = RTrim(val)
            Else
                ' With no PLAN row the method returns -1 before gstrctAlratraCase is updated, so
                ' the extra case fields keep the values from the last found case.
                GoTo Exception1
            End If

            ' These assignments run for every found row, including one whose Flag is unknown, so a
            ' -1 result does not by itself mean gstrctAlratraCase is unchanged.
            gstrctAlratraCase.PackSeq = PackSeq
            gstrctAlratraCase.Kiwaku = KiwakuCode
            gstrctAlratraCase.YYYYMMDDS = YYYYMMDDS
            gstrctAlratraCase.OffDate = OffDate
            gstrctAlratraCase.OffTime = OffTime
            gstrctAlratraCase.KasoLine = KasoLine
            gstrctAlratraCase.SPM_YYYYMMDD = SPM_YYYYMMDD

            ' Flag is compared after trimming, so a stored "0 " counts as "0"; an empty or missing
            ' Flag falls to Case Else.
            Select Case CheckFlag
                Case "0", "3"
                    If CheckFlag = "0" Then
                        intRet = 0
                    Else
                        intRet = 3
                    End If
                    ' Only flags 0 and 3 fill pstrctSPM and Kdpl.strCenterCode. fSetPackAP later
                    ' splits pstrctSPM.YYYYMMDDS into date and shift, and wfSearchPackPlan uses
                    ' Kdpl.strCenterCode as a key, so for other flags those values keep whatever
                    ' they held before.
                    pstrctSPM.YYYYMMDDS = YYYYMMDDS
                    pstrctSPM.Msc = gstrctAlratraCase.Msc
                    pstrctSPM.Pnt = gstrctAlratraCase.Pnt
                    pstrctSPM.Trm = gstrctAlratraCase.Trm
                    pstrctSPM.Gr = gstrctAlratraCase.Gr
                    Kdpl.strCenterCode = CenterCode

                Case "1"
                    intRet = 1
                Case "2"
                    intRet = 2
                Case "4"
                    intRet = 4
                Case "5"
                    intRet = 5   'ティル検品完了
                Case "P"
                    intRet = 30   'パレット配置完了

                Case Else
                    ' A -1 from here cannot be told apart by the caller from a missing row or an
                    ' exception.
                    intRet = -1

            End Select
        Catch ex As Exception
            '例外が発生したときの処理
            Call sErrLog(gAppName, "fSearchPlan", ex.ToString())
        End Try

' Reached from the no-row jump, from the end of the Try and after a logged exception; in the last
' case intRet still holds -1 unless the Select had already set it.
Exception1:
        Return intRet

    End Function
    'PLANの更新
    Public Function fSetPlan(ByVal Value As String, Optional ByVal pstrQty As String = "", Optional ByVal pintChkFlag As Integer = 0) As Integer
        ' Writes Value into the Flag column of the PLAN row found by the same eleven keys as
        ' fSearchPlan, optionally with CheckQty and a start or end stamp chosen by pintChkFlag.
        ' Returns 1 when at least one row changed, and -1 when none matched, when pintChkFlag is
        ' not 0, 1, 2 or -1, or when the update throws.
        Dim intRet As Integer = -1  'SQLファンクション戻り値
        Dim strSQL As String = ""
        Dim intRetUD As Integer

        Dim DateStartJ As String
        Dim TimeStartJ As String

        Dim strSearch(10) As String
        Dim strSearchS(10) As String

        intRet = -1
        strSearch(0) = "PicsType"
        strSearch(1) = "CstmId"
        strSearch(2) = "CstmCode"
        strSearch(3) = "Kukuri"
        strSearch(4) = "Line"
        strSearch(5) = "Msc"
        strSearch(6) = "Pnt"
        strSearch(7) = "Trm"
        strSearch(8) = "Lot"
        strSearch(9) = "Gr"
        strSearch(10) = "Seq"

        strSearchS(0) = gstrctKDHT.strPackType
        strSearchS(1) = gstrctKDHT.strCstmid
        strSearchS(2) = gstrctKDHT.strCstmCode
        strSearchS(3) = gstrctAlratraCase.YYYYMMDD
        strSearchS(4) = gstrctAlratraCase.Line
        strSearchS(5) = gstrctAlratraCase.Msc
        strSearchS(6) = gstrctAlratraCase.Pnt
        strSearchS(7) = gstrctAlratraCase.Trm
        strSearchS(8) = gstrctAlratraCase.Lot
        strSearchS(9) = gstrctAlratraCase.Gr
        strSearchS(10) = gstrctAlratraCase.Seq


        Dim tmpcall As String = ""
        tmpcall = strSearch(0) & " = '" & fSqlStr(strSearchS(0)) & "'"
        tmpcall = tmpcall & " and " & strSearch(1) & " = '" & fSqlStr(strSearchS(1)) & "'"
        tmpcall = tmpcall & " and " & strSearch(2) & " = '" & fSqlStr(strSearchS(2)) & "'"
        tmpcall = tmpcall & " and " & strSearch(3) & " = '" & fSqlStr(strSearchS(3)) & "'"
        tmpcall = tmpcall & " and " & strSearch(4) & " = '" & fSqlStr(strSearchS(4)) & "'"
        tmpcall = tmpcall & " and " & strSearch(5) & " = '" & fSqlStr(strSearchS(5)) & "'"
        tmpcall = tmpcall & " and " & strSearch(6) & " = '" & fSqlStr(strSearchS(6)) & "'"
        tmpcall = tmpcall & " and " & strSearch(7) & " = '" & fSqlStr(strSearchS(7)) & "'"
        tmpcall = tmpcall & " and " & strSearch(8) & " = '" & fSqlStr(strSearchS(8)) & "'"
        tmpcall = tmpcall & " and " & strSearch(9) & " = '" & fSqlStr(strSearchS(9)) & "'"
        tmpcall = tmpcall & " and " & strSearch(10) & " = '" & fSqlStr(strSearchS(10)) & "'"

        Try
            ' pintChkFlag selects the columns: 0 writes Flag only, 1 adds DateStartJ and
            ' TimeStartJ, 2 adds DateEndJ and TimeEndJ, and -1 resets the count and both stamps.
            Select Case pintChkFlag
                Case 0
                    If pstrQty = "" Then
                        strSQL = "UPDATE PLAN SET Flag='" & fSqlStr(Value) & "' WHERE " & tmpcall
                    Else
                        ' CheckQty is left-padded with zeros to four characters: pstrQty "7"
                        ' becomes "0007" and "123" becomes "0123". PadLeft never shortens, so
                        ' "12345" stays five characters. An empty pstrQty leaves CheckQty
                        ' untouched.
                        strSQL = "UPDATE PLAN SET Flag='" & fSqlStr(Value) & "' , CheckQty='" & fSqlStr(pstrQty.PadLeft(4, "0")) & "' WHERE " & tmpcall
                    End If

                Case 1, 2, -1
                    ' Date and time are read once from fgetDefaultDate and fgetDefaultTime and
                    ' used by both the 1 and 2 branches; the 2 branch writes these same values
                    ' into the end columns despite the variable names.
                    DateStartJ = fgetDefaultDate("")  '2010/10/13
                    TimeStartJ = fgetDefaultTime("")
                    If pintChkFlag = 1 Then
                        If pstrQty = "" Then
                            strSQL = "UPDATE PLAN SET Flag='" & fSqlStr(Value) & "' , DateStartJ='" & fSqlStr(DateStartJ) & "' , TimeStartJ='" & fSqlStr(TimeStartJ) & "' WHERE " & tmpcall
                        Else
                            strSQL = "UPDATE PLAN SET Flag='" & fSqlStr(Value) & "' , CheckQty='" & fSqlStr(pstrQty.PadLeft(4, "0")) & "' , DateStartJ='" & fSqlStr(DateStartJ) & "' , TimeStartJ='" & fSqlStr(TimeStartJ) & "' WHERE " & tmpcall
                        End If
                    ElseIf pintChkFlag = 2 Then
                        If pstrQty = "" Then
                            strSQL = "UPDATE PLAN SET Flag='" & fSqlStr(Value) & "' , DateEndJ='" & fSqlStr(DateStartJ) & "' , TimeEndJ='" & fSqlStr(TimeStartJ) & "' WHERE " & tmpcall
                        Else
                            strSQL = "UPDATE PLAN SET Flag='" & fSqlStr(Value) & "' , CheckQty='" & fSqlStr(pstrQty.PadLeft(4, "0")) & "' , DateEndJ='" & fSqlStr(DateStartJ) & "' , TimeEndJ='" & fSqlStr(TimeStartJ) & "' WHERE " & tmpcall
                        End If
                    ElseIf pintChkFlag = -1 Then
                        ' The -1 branch ignores pstrQty, writes CheckQty "0000" and puts the same
                        ' fixed literal date and time into both the start and end columns. These
                        ' literals are concatenated directly, without fSqlStr.
                        DateStartJ = "99999999"
                        TimeStartJ = "999999"
                        strSQL = "UPDATE PLAN SET Flag='" & fSqlStr(Value) & "' , CheckQty='" & "0000" & "' , DateStartJ='" & DateStartJ & "' , TimeStartJ='" & TimeStartJ & "' , DateEndJ='" & DateStartJ & "' , TimeEndJ='" & TimeStartJ & "' WHERE " & tmpcall
                    End If

                Case Else
                    ' Any other pintChkFlag builds no SQL and returns -1 without touching the
                    ' database.
                    GoTo Exception1
            End Select

            affected_rows = dbClient.Execute(strSQL)
            ' Zero affected rows means no PLAN row matched the keys; this is reported as -1 rather
            ' than raised.
            If affected_rows = 0 Then
                GoTo Exception1
            End If

            intRet = 1

        Catch ex As Exception
            '例外が発生したときの処理
            Call sErrLog(gAppName, "fSetPlan", ex.ToString())

        End Try
Exception1:
        Return intRet

    End Function
    'パック積付実績データの新規作成
    Public Function fMakePackAP(ByRef pstrctSPM As STRCT_KEY_SPM2, Optional ByVal pbLinkFlag As Boolean = False) As Integer
        'パック積付実績データの新規作成

        'Parameter:  pstrctSPM
        'Return:     
        '           1:Normal End
        '           0:No Data
        '           -1:Error End
        '           -2:パックプランのパレット変更

        Dim intRet As Integer = -1  'SQLファンクション戻り値
        ' Returns 1 when every step succeeds, 0 when wfSearchSPM finds no data, -2 when
        ' wfSearchPackPlan's quantity check fails, and -1 for any other reported failure. Each
        ' helper fills the array the next one reads, so they must keep this order, and fSearchPlan
        ' must already have loaded the case.
        Dim intRetSS As Integer         'SearchSPM戻り値
        Dim intRetSF As Integer         'SearchPackPlan戻り値
        Dim intRetSP As Integer         'SetPackAP戻り値
        ' Both arrays start as Nothing; wfSearchSPM grows strctPackPlan and wfSearchPackPlan
        ' appends to strctPackAP, so a step that builds nothing leaves its array Nothing.
        Dim strctPackPlan() As STRCT_KEY_PACKPLAN_PL = Nothing
        Dim strctPackAP() As STRCT_PACKAP_DATA = Nothing

        '新規作成の処理
        Do                                  '2010/10/20


            ' Every path through the body either jumps to Exception1 or leaves intRetSS at 1,
            ' which satisfies the Until test, so the body runs exactly once.
            intRetSS = wfSearchSPM(gstrctAlratraCase, pstrctSPM, strctPackPlan, strctPackAP)
            If intRetSS = -1 Then
                GoTo Exception1
            ElseIf intRetSS = 1 Then
                If strctPackPlan IsNot Nothing Then
                    ' wfSearchPackPlan indexes strctPackPlan(0), so it is called only when an
                    ' entry exists. It is called without its third argument, so pbLinkFlag is
                    ' False there and each Location comes from the PACKPLAN StockLctn.
                    intRetSF = wfSearchPackPlan(strctPackPlan, strctPackAP)
                    If intRetSF = -1 Then
                        GoTo Exception1
                    ElseIf intRetSF = -2 Then
                        ' -2 means the BunkatuJ total for some plan entry differed from its Tume;
                        ' nothing has been written to PACKAJ at that point.
                        intRet = -2             '2010/10/20
                        GoTo Exception1
                    End If
                End If
                ' The link flag passed on is gstrctKDHT.bLinkFlag; in fSetPackAP it decides
                ' whether each PACKAJ row gets Flag "0" or "1".
                intRetSP = fSetPackAP(gstrctAlratraCase, pstrctSPM, strctPackAP, gstrctKDHT.bLinkFlag)
                If intRetSP = -1 Then
                    GoTo Exception1
                End If
            Else
                ' A 0 from wfSearchSPM is passed on unchanged, with nothing written to PACKAJ or
                ' PLAN.
                intRet = 0
                GoTo Exception1
            End If
        Loop Until intRetSS = 1


        ' intNumOfPkg was raised by one for each pack AP entry built in wfSearchPackPlan, and its
        ' whole value is added to the scan count. Example: intNumOfScan 10 and intNumOfPkg 4 give
        ' 14, which becomes intTotalCnt while intCheckCnt restarts at 0.
        gstrctPLDispHead.intNumOfScan = gstrctPLDispHead.intNumOfScan + gstrctPLDispHead.intNumOfPkg
        gstrctPLDispData.intCheckCnt = 0
        gstrctPLDispData.intTotalCnt = gstrctPLDispHead.intNumOfScan
        ' The Integer arguments are converted to the String parameters, so Value becomes "3" and a
        ' total of 14 becomes CheckQty "0014". This runs only after every PACKAJ insert of this
        ' call succeeded.
        If fSetPlan(3, gstrctPLDispData.intTotalCnt, 0) = -1 Then
            GoTo Exception1
        End If
        intRet = 1


Exception1:
        Return intRet

    End Function


    'パック積付実績データのファイルの検索
    Private Function wfSearchSPM(ByVal pstrctPLAN As STRCT_KEY_AICCASE,
                                 ByRef pstrctSPM As STRCT_KEY_SPM2,
                                 ByRef pstrctPackPlan() As STRCT_KEY_PACKPLAN_PL,
                                 ByRef pstrctPACKAP() As STRCT_PACKAP_DATA) As Integer

        'パック積付実績データの検索

        'Parameter:pstrctPLAN 
        '           pstrctPackPlan 
        'Return: 
        '           1:Normal End
        '           0:No Data
        '           -1:Error End

        Dim intRet As Integer = -1              'SQLファンクション戻り値
        ' Reads the SPM rows for the case and builds one plan entry for each matching row whose
        ' CartonFrom is 0. Returns 1 when at least one entry was built and a final lookup with a
        ' fixed PartNo also finds a row, and 0 when no entry was built or that lookup is empty.
        ' Returns -1 when the blank-part lookup is empty or an exception occurs. Entries may
        ' already be in pstrctPackPlan when 0 is returned.
        Dim lngSectionS As Long             'SectionSTART
        Dim lngSectionC As Long             'SectionCount
        Dim udtPicSec2 As STRCT_KEY_PICSEC2
        Dim strSearch(13) As String
        Dim strSearchS(13) As String
        Dim strSearchP(11) As String
        Dim strSearchPS(11) As String
        Dim i As Integer            '2010/10/21 int⇒Integer
        Dim j As Integer            '2010/10/21

        Dim lngCount As Long
        Dim lngDaisu As Long

        ' strSearch names up to fourteen SPM columns. The first eight select the case, and later
        ' queries add CartonFrom, CartonTo, PartNo, PartID, PartCL and PartZnc with the values in
        ' strSearchS.
        strSearch(0) = "YYYYMMDD"
        strSearch(1) = "PicsType"
        strSearch(2) = "CstmId"
        strSearch(3) = "CstmCode"
        strSearch(4) = "Msc"
        strSearch(5) = "Pnt"
        strSearch(6) = "Trm"
        strSearch(7) = "Gr"
        strSearch(8) = "CartonFrom"
        strSearch(9) = "CartonTo"
        strSearch(10) = "PartNo"
        strSearch(11) = "PartID"
        strSearch(12) = "PartCL"
        strSearch(13) = "PartZnc"

        'KDPL2000からコールの場合、エリア00000からのパックプラン基準で SpmDbに項目値が登録        
        strSearchS(0) = gstrctAlratraCase.SPM_YYYYMMDD
        ' The date key is SPM_YYYYMMDD, which fSearchPlan copies from the PLAN row's YYYYMMDD, so
        ' fSearchPlan must have found the case first.
        strSearchS(1) = gstrctKDHT.strPackType
        strSearchS(2) = gstrctKDHT.strCstmid
        strSearchS(3) = gstrctKDHT.strCstmCode
        strSearchS(4) = pstrctPLAN.Msc
        strSearchS(5) = pstrctPLAN.Pnt
        strSearchS(6) = pstrctPLAN.Trm
        strSearchS(7) = pstrctPLAN.Gr
        ' Blanks of each column's width (5, 5, 10, 2, 2 and 1 spaces) are used when later queries
        ' look for a row with no carton range and no part.
        strSearchS(8) = Space(5)
        strSearchS(9) = Space(5)
        strSearchS(10) = Space(10)
        strSearchS(11) = Space(2)
        strSearchS(12) = Space(2)
        strSearchS(13) = Space(1)


        strSearchP(0) = "YYYYMMDD"
        strSearchP(1) = "PicsType"
        strSearchP(2) = "CstmId"
        strSearchP(3) = "CstmCode"
        strSearchP(4) = "Msc"
        strSearchP(5) = "Pnt"
        strSearchP(6) = "Trm"
        strSearchP(7) = "Gr"
        strSearchP(8) = "PartNo"
        strSearchP(9) = "PartCL"
        strSearchP(10) = "PartZnc"
        strSearchP(11) = "PartID"


        'KDPL2000からコールの場合
        strSearchPS(0) = gstrctAlratraCase.SPM_YYYYMMDD
        strSearchPS(1) = gstrctKDHT.strPackType
        strSearchPS(2) = gstrctKDHT.strCstmid
        strSearchPS(3) = gstrctKDHT.strCstmCode
        strSearchPS(4) = pstrctPLAN.Msc
        strSearchPS(5) = pstrctPLAN.Pnt
        strSearchPS(6) = pstrctPLAN.Trm
        strSearchPS(7) = pstrctPLAN.Gr


        Try

            Dim tmpcall As String = ""
            ' The first query uses only the eight case keys, so it returns all SPM rows sharing
            ' those values, whatever their carton and part columns hold.
            tmpcall = strSearch(0) & " = '" & fSqlStr(strSearchS(0)) & "'"
            tmpcall = tmpcall & " and " & strSearch(1) & " = '" & fSqlStr(strSearchS(1)) & "'"
            tmpcall = tmpcall & " and " & strSearch(2) & " = '" & fSqlStr(strSearchS(2)) & "'"
            tmpcall = tmpcall & " and " & strSearch(3) & " = '" & fSqlStr(strSearchS(3)) & "'"
            tmpcall = tmpcall & " and " & strSearch(4) & " = '" & fSqlStr(strSearchS(4)) & "'"
            tmpcall = tmpcall & " and " & strSearch(5) & " = '" & fSqlStr(strSearchS(5)) & "'"
            tmpcall = tmpcall & " and " & strSearch(6) & " = '" & fSqlStr(strSearchS(6)) & "'"
            tmpcall = tmpcall & " and " & strSearch(7) & " = '" & fSqlStr(strSearchS(7)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM SPM WHERE " & tmpcall)
            ' Reset so that the check after the loop reflects only this call.
            tmpStr1 = Nothing

            Dim tmpDic As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim val As String
            Dim tmpYYYYMMDD As String = ""
            Dim tmpPicsType As String = ""
            Dim tmpCstmId As String = ""
            Dim tmpCstmCode As String = ""
            Dim tmpMsc As String = ""
            Dim tmpPnt As String = ""
            Dim tmpTrm As String = ""
            Dim tmpGr As String = ""
            Dim tmpCartonFrom As String = ""
            Dim tmpCartonTo As String = ""
            Dim Msc As String = ""
            Dim Pnt As String = ""
            Dim Trm As String = ""
            Dim Gr As String = ""
            Dim CartonFrom As String = ""
            Dim PartNo As String = ""
            Dim PartName As String = ""
            Dim PartCL As String = ""
            Dim PartZnc As String = ""
            Dim Inz As String = ""
            Dim SetDaisu As String = ""
            Dim CartonTume As String = ""
            Dim CartonType As String = ""
            Dim HosoYou As String = ""
            Dim HosoTan As String = ""
            Dim HosoZai As String = ""
            Dim Location As String = ""
            Dim CenterCode As String = ""
            Dim PartID As String = ""
            Dim YYYYMMDD As String = ""
            'パック積付実績データ



            Dim i2 As Integer
            Dim tmpStr2 As String

            i = 0


            ' Rows are walked by index i, and the loop is entered only when at least one row came
            ' back.
            If tmpStr.Count > 0 Then
                Do
                    tmpDic = tmpStr(i)
                    val = Nothing
                    If tmpDic.TryGetValue(strSearch(0), val) Then tmpYYYYMMDD = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(1), val) Then tmpPicsType = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(2), val) Then tmpCstmId = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(3), val) Then tmpCstmCode = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(4), val) Then tmpMsc = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(5), val) Then tmpPnt = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(6), val) Then tmpTrm = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(7), val) Then tmpGr = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(8), val) Then tmpCartonFrom = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(9), val) Then tmpCartonTo = RTrim(val)

                    ' The eight keys are compared again after right-trimming both sides; a
                    ' returned row whose trimmed values differ is skipped.
                    If RTrim(strSearchS(0)) = RTrim(tmpYYYYMMDD) AndAlso
                       RTrim(strSearchS(1)) = RTrim(tmpPicsType) AndAlso
                       RTrim(strSearchS(2)) = RTrim(tmpCstmId) AndAlso
                       RTrim(strSearchS(3)) = RTrim(tmpCstmCode) AndAlso
                       RTrim(strSearchS(4)) = RTrim(tmpMsc) AndAlso
                       RTrim(strSearchS(5)) = RTrim(tmpPnt) AndAlso
                       RTrim(strSearchS(6)) = RTrim(tmpTrm) AndAlso
                       RTrim(strSearchS(7)) = RTrim(tmpGr) Then

                        ' CartonFrom and CartonTo must parse as numbers; CLng of empty or
                        ' non-numeric text throws, which the Catch logs and turns into -1.
                        lngSectionS = CLng(tmpCartonFrom)
                        lngSectionC = CLng(tmpCartonTo)

                        ' Only rows whose CartonFrom is 0 become plan entries; e.g. "00000" gives
                        ' 0 and is used, while "00003" is skipped.
                        If lngSectionS = 0 Then
                            strSearchPS(8) = RTrim(PartNo).PadRight(10)
                            strSearchPS(9) = RTrim(PartCL).PadRight(2)
                            strSearchPS(10) = RTrim(PartZnc).PadRight(1)
                            strSearchPS(11) = RTrim(PartID).PadRight(2)

                            tmpcall = ""
                            ' The blank-part lookup repeats the eight case keys and adds
                            ' CartonFrom, CartonTo, PartNo and PartID as the blanks from
                            ' strSearchS. It asks whether a row with no carton range and no part
                            ' exists for the case.
                            tmpcall = strSearch(0) & " = '" & fSqlStr(strSearchS(0)) & "'"
                            tmpcall = tmpcall & " and " & strSearch(1) & " = '" & fSqlStr(strSearchS(1)) & "'"
                            tmpcall = tmpcall & " and " & strSearch(2) & " = '" & fSqlStr(strSearchS(2)) & "'"
                            tmpcall = tmpcall & " and " & strSearch(3) & " = '" & fSqlStr(strSearchS(3)) & "'"
                            tmpcall = tmpcall & " and " & strSearch(4) & " = '" & fSqlStr(strSearchS(4)) & "'"
                            tmpcall = tmpcall & " and " & strSearch(5) & " = '" & fSqlStr(strSearchS(5)) & "'"
                            tmpcall = tmpcall & " and " & strSearch(6) & " = '" & fSqlStr(strSearchS(6)) & "'"
                            tmpcall = tmpcall & " and " & strSearch(7) & " = '" & fSqlStr(strSearchS(7)) & "'"
                            tmpcall = tmpcall & " and " & strSearch(8) & " = '" & fSqlStr(strSearchS(8)) & "'"
                            tmpcall = tmpcall & " and " & strSearch(9) & " = '" & fSqlStr(strSearchS(9)) & "'"
                            tmpcall = tmpcall & " and " & strSearch(10) & " = '" & fSqlStr(strSearchS(10)) & "'"
                            tmpcall = tmpcall & " and " & strSearch(11) & " = '" & fSqlStr(strSearchS(11)) & "'"

                            tmpStr1 = dbClient.Query("SELECT * FROM SPM WHERE " & tmpcall)

                            ' If that row is missing, the Else jumps out with -1, even when
                            ' earlier entries were built.
                            If tmpStr1.Count > 0 Then

                                ' j counts built entries and is never reset, so ReDim Preserve
                                ' grows the array by one and keeps the earlier entries; since j
                                ' starts at 0, the first entry is index 0.
                                ReDim Preserve pstrctPackPlan(j)

                                val = Nothing
                                ' The part and packing fields come from tmpDic, the outer SPM row
                                ' that matched, not from the blank-part row in tmpStr1.
                                If tmpDic.TryGetValue("PartNo", val) Then PartNo = RTrim(val)
                                If tmpDic.TryGetValue("PartName", val) Then PartName = RTrim(val)
                                If tmpDic.TryGetValue("PartCL", val) Then PartCL = RTrim(val)
                                If tmpDic.TryGetValue("PartZnc", val) Then PartZnc = RTrim(val)
                                If tmpDic.TryGetValue("PartID", val) Then PartID = RTrim(val)

                                If tmpDic.TryGetValue("YYYYMMDD", val) Then YYYYMMDD = RTrim(val)
                                If tmpDic.TryGetValue("Msc", val) Then Msc = RTrim(val)
                                If tmpDic.TryGetValue("Pnt", val) Then Pnt = RTrim(val)
                                If tmpDic.TryGetValue("Trm", val) Then Trm = RTrim(val)
                                If tmpDic.TryGetValue("CartonFrom", val) Then CartonFrom = RTrim(val)
                                If tmpDic.TryGetValue("CenterCode", val) Then CenterCode = RTrim(val)
                                If tmpDic.TryGetValue("Inz", val) Then Inz = RTrim(val)
                                If tmpDic.TryGetValue("SetDaisu", val) Then SetDaisu = RTrim(val)
                                If tmpDic.TryGetValue("CartonTume", val) Then CartonTume = RTrim(val)
                                If tmpDic.TryGetValue("CartonType", val) Then CartonType = RTrim(val)
                                If tmpDic.TryGetValue("HosoYou", val) Then HosoYou = RTrim(val)
                                If tmpDic.TryGetValue("HosoTan", val) Then HosoTan = RTrim(val)
                                If tmpDic.TryGetValue("HosoZai", val) Then HosoZai = RTrim(val)
                                If tmpDic.TryGetValue("Location", val) Then Location = RTrim(val)
                                If tmpDic.TryGetValue("Gr", val) Then Gr = RTrim(val)



                                pstrctPackPlan(j).Product = YYYYMMDD
                                ' Alratra is fixed width 7 + 3 + 3 = 13. For example, Msc "M12",
                                ' Pnt "P1", Trm "T" give "M12    P1 T  ".
                                pstrctPackPlan(j).Alratra = RTrim(Msc).PadRight(7, CChar(" ")) + RTrim(Pnt).PadRight(3, CChar(" ")) + RTrim(Trm).PadRight(3, CChar(" "))
                                ' CaseNo joins Lot, Gr padded to two characters, and Seq; e.g. Lot
                                ' "123", Gr "A" and Seq "01" give "123A 01".
                                pstrctPackPlan(j).CaseNo = gstrctAlratraCase.Lot + RTrim(Gr).PadRight(2, CChar(" ")) + gstrctAlratraCase.Seq
                                pstrctPackPlan(j).CartonNo = CartonFrom
                                pstrctPackPlan(j).ItemID = "P"
                                ' ItemCode is PartNo padded to 10, PartCL to 2 and PartZnc to 1,
                                ' 13 characters in all; e.g. "AB123", "1" and "" give "AB123     1
                                ' ". Padding never truncates, so a longer PartNo shifts the later
                                ' parts. SPM_ItemInCode below uses the same layout, and
                                ' wfSearchPackPlan matches PACKPLAN ItemCode against it.
                                pstrctPackPlan(j).ItemCode = RTrim(PartNo).PadRight(10, CChar(" ")) + RTrim(PartCL).PadRight(2, CChar(" ")) + RTrim(PartZnc).PadRight(1, CChar(" "))
                                pstrctPackPlan(j).CenterCode = RTrim(CenterCode).PadRight(5, CChar(" "))
                                ' Non-numeric or empty Inz and SetDaisu count as 1, so the case
                                ' quantity falls back to the other factor.
                                If IsNumeric(Inz) Then
                                    lngCount = CLng(Inz)
                                Else
                                    lngCount = 1
                                End If
                                If IsNumeric(SetDaisu) Then
                                    lngDaisu = CLng(SetDaisu)
                                Else
                                    lngDaisu = 1
                                End If
                                ' A non-numeric CartonTume makes Tume 0, which wfSearchPackPlan
                                ' then requires as the BunkatuJ total.
                                If IsNumeric(CartonTume) Then
                                    pstrctPackPlan(j).Tume = CLng(CartonTume)
                                Else
                                    pstrctPackPlan(j).Tume = 0
                                End If
                                pstrctPackPlan(j).SPM_PicsType = gstrctKDHT.strPackType
                                pstrctPackPlan(j).SPM_CstmId = gstrctKDHT.strCstmid
                                pstrctPackPlan(j).SPM_CstmCode = gstrctKDHT.strCstmCode
                                pstrctPackPlan(j).SPM_ItemInID = "B"
                                pstrctPackPlan(j).SPM_ItemInCode = RTrim(PartNo).PadRight(10, CChar(" ")) + RTrim(PartCL).PadRight(2, CChar(" ")) + RTrim(PartZnc).PadRight(1, CChar(" "))
                                pstrctPackPlan(j).SPM_ItemInCodeDisp = fDispItemChg(DispItemChg.ToLorvitra, pstrctPackPlan(j).SPM_ItemInCode)
                                ' SPM_PackQtyP is the CartonTume text left-padded with zeros to
                                ' five, e.g. "8" becomes "00008"; fSetPackAP writes it as both
                                ' PackQtyP and PackQtyJ.
                                pstrctPackPlan(j).SPM_PackQtyP = RTrim(CartonTume).PadLeft(5, CChar("0"))
                                ' Case quantity is Inz times SetDaisu, zero-padded to five; e.g.
                                ' Inz "4" and SetDaisu "3" give "00012".
                                pstrctPackPlan(j).SPM_CaseQty = CStr(lngCount * lngDaisu).PadLeft(5, CChar("0"))
                                pstrctPackPlan(j).SPM_CartonType = RTrim(CartonType).PadRight(3, CChar(" "))
                                pstrctPackPlan(j).SPM_HosoYou = RTrim(HosoYou).PadRight(2, CChar(" "))
                                pstrctPackPlan(j).SPM_HosoTan = RTrim(HosoTan).PadLeft(5, CChar("0"))
                                pstrctPackPlan(j).SPM_HosoZai = RTrim(HosoZai).PadRight(3, CChar(" "))
                                ' SPM_Inz keeps the raw Inz text padded with spaces to five, even
                                ' when it was not numeric and the quantity above used 1.
                                pstrctPackPlan(j).SPM_Inz = RTrim(Inz).PadRight(5, CChar(" "))
                                pstrctPackPlan(j).SPM_SetDaisu = CStr(lngDaisu).PadLeft(3, CChar("0"))
                                pstrctPackPlan(j).SPM_PartID = RTrim(PartID).PadRight(2, CChar(" "))
                                pstrctPackPlan(j).SPM_PartName = RTrim(PartName).PadRight(20, CChar(" "))

                                ' The section search key takes the center code from
                                ' Kdpl.strCenterCode set by fSearchPlan, the line from the case,
                                ' and the SPM row's Location.
                                udtPicSec2.CenterCode = Kdpl.strCenterCode
                                udtPicSec2.Line = gstrctAlratraCase.Line
                                udtPicSec2.StartLocation = RTrim(Location)

                                ' Any result other than 1 marks the entry with SectionID "?" and
                                ' SectionCode "????????"; these pass through to TrSectionId and
                                ' TrSection of the PACKAJ row.
                                If fSearchSection2(pstrctPackPlan(j), udtPicSec2) <> 1 Then
                                    pstrctPackPlan(j).SectionID = "?"
                                    pstrctPackPlan(j).SectionCode = "????????"
                                End If
                                j = j + 1

                            Else
                                GoTo Exception1

                            End If

                        End If
                    End If

                    i2 = -1
                    i = i + 1
                    ' i is raised after each row and the loop ends when it reaches the count, so
                    ' each returned row is visited once.
                    If tmpStr.Count = i Then
                        Exit Do
                    End If
                Loop While (1 = 1)

            End If

            '配列の最大値をセット2009/11/27
            tmpStr2 = ""
            ' tmpStr1 is non-empty only when at least one plan entry was built, because an empty
            ' blank-part lookup has already returned -1.
            If tmpStr1 IsNot Nothing AndAlso tmpStr1.Count > 0 Then
                tmpDic = tmpStr1(0)
                val = Nothing
                If tmpDic.TryGetValue("CartonFrom", val) Then CartonFrom = RTrim(val)
                If tmpDic.TryGetValue("CartonTo", val) Then tmpStr2 = RTrim(val)

                ' The final lookup reuses all fourteen keys with PartNo set to this fixed text and
                ' PartID, PartCL and PartZnc blank; CartonFrom and CartonTo are still the blanks
                ' set at the start.
                strSearchS(10) = "zzzzzzzzzz"            '2010/10/21
                strSearchS(11) = Space(2)                '2010/10/21
                strSearchS(12) = Space(2)                '2010/10/21
                strSearchS(13) = Space(1)                '2010/10/21


                tmpcall = ""
                tmpcall = strSearch(0) & " = '" & fSqlStr(strSearchS(0)) & "'"
                tmpcall = tmpcall & " and " & strSearch(1) & " = '" & fSqlStr(strSearchS(1)) & "'"
                tmpcall = tmpcall & " and " & strSearch(2) & " = '" & fSqlStr(strSearchS(2)) & "'"
                tmpcall = tmpcall & " and " & strSearch(3) & " = '" & fSqlStr(strSearchS(3)) & "'"
                tmpcall = tmpcall & " and " & strSearch(4) & " = '" & fSqlStr(strSearchS(4)) & "'"
                tmpcall = tmpcall & " and " & strSearch(5) & " = '" & fSqlStr(strSearchS(5)) & "'"
                tmpcall = tmpcall & " and " & strSearch(6) & " = '" & fSqlStr(strSearchS(6)) & "'"
                tmpcall = tmpcall & " and " & strSearch(7) & " = '" & fSqlStr(strSearchS(7)) & "'"
                tmpcall = tmpcall & " and " & strSearch(8) & " = '" & fSqlStr(strSearchS(8)) & "'"
                tmpcall = tmpcall & " and " & strSearch(9) & " = '" & fSqlStr(strSearchS(9)) & "'"
                tmpcall = tmpcall & " and " & strSearch(10) & " = '" & fSqlStr(strSearchS(10)) & "'"
                tmpcall = tmpcall & " and " & strSearch(11) & " = '" & fSqlStr(strSearchS(11)) & "'"
                tmpcall = tmpcall & " and " & strSearch(12) & " = '" & fSqlStr(strSearchS(12)) & "'"
                tmpcall = tmpcall & " and " & strSearch(13) & " = '" & fSqlStr(strSearchS(13)) & "'"

                ' No row for this final key gives 0, and fMakePackAP then returns 0 without
                ' writing anything.
                tmpStr1 = dbClient.Query("SELECT * FROM SPM WHERE " & tmpcall)
                If tmpStr1.Count = 0 Then

                    intRet = 0
                    GoTo Exception1
                End If
            Else
                intRet = 0
                GoTo Exception1
            End If


            ' Reached only when entries were built and the final lookup found a row. The Catch
            ' below logs under a fixed program name instead of gAppName.
            intRet = 1
        Catch ex As Exception
            '例外が発生したときの処理
            Call sErrLog("KDPL1000", "wfSearchSPM", ex.ToString())

        End Try

Exception1:
        Return intRet
    End Function
    'パック積付実績データを参照してパックプランからパックAPを作成する
    Private Function wfSearchPackPlan(ByVal pstrctPackPlan() As STRCT_KEY_PACKPLAN_PL,
                                      ByRef pstrctPackAP() As STRCT_PACKAP_DATA,
                                      Optional pbLinkFlag As Boolean = False) As Integer

        'Parameter:pstrctPackPlan
        'Return:    1 Normal End
        '           0 No Data
        '           -1 Error End
        '           -2 Total Qty >< Tume

        Dim intRet As Integer = -1              'SQLファンクション戻り値
        ' Matches PACKPLAN rows to the plan entries and appends one pack AP entry per match.
        ' Returns 1 when every entry's BunkatuJ total equals its Tume, -2 at the first entry where
        ' it does not, and -1 when the PACKPLAN query returns no rows. There is no Try, so a
        ' thrown error reaches the caller. Entries appended before a -2 stay in pstrctPackAP.
        Dim i As Integer        '2010/10/21
        Dim j As Integer        '2010/10/21
        Dim packcnt As Integer
        Dim PackKey As String
        Dim strSearch(12) As String
        Dim strSearchS(12) As String
        Dim lngQty As Long
        Dim AlratraCaseNo As String

        ' These keys are joined as stored, without the padding used for Alratra and CaseNo in the
        ' plan entries.
        AlratraCaseNo = gstrctAlratraCase.Msc + gstrctAlratraCase.Pnt + gstrctAlratraCase.Trm
        PackKey = gstrctAlratraCase.Lot + gstrctAlratraCase.Gr + gstrctAlratraCase.Seq
        intRet = -1
        'パック積付実績データのキー
        strSearch(0) = "PicsType"
        strSearch(1) = "Cstmid"
        strSearch(2) = "CstmCode"
        strSearch(3) = "CenterCode"
        strSearch(4) = "Date"
        strSearch(5) = "Line"
        strSearch(6) = "Alratra"
        strSearch(7) = "CaseNo"
        strSearch(8) = "CartonNo"
        strSearch(9) = "ItemID"
        strSearch(10) = "ItemCode"
        strSearch(11) = "SerialNo"
        strSearch(12) = "TempSerial"

        strSearchS(0) = gstrctKDHT.strPackType
        strSearchS(1) = gstrctKDHT.strCstmid
        strSearchS(2) = gstrctKDHT.strCstmCode
        strSearchS(3) = Kdpl.strCenterCode
        ' Both the Date key and the CenterCode key depend on fSearchPlan having run first. It
        ' stores YYYYMMDDS in gstrctAlratraCase and sets Kdpl.strCenterCode, but only when the
        ' PLAN flag is 0 or 3.
        strSearchS(4) = gstrctAlratraCase.YYYYMMDDS
        strSearchS(5) = gstrctAlratraCase.Line
        strSearchS(6) = AlratraCaseNo
        strSearchS(7) = PackKey
        ' Only carton "00000" rows with blank SerialNo and TempSerial are requested.
        strSearchS(8) = "00000"
        ' Only the first plan entry's ItemID and ItemCode go into the query, so every later entry
        ' is matched against the rows returned for that item.
        strSearchS(9) = pstrctPackPlan(0).ItemID
        strSearchS(10) = pstrctPackPlan(0).SPM_ItemInCode
        strSearchS(11) = Space(6)
        strSearchS(12) = Space(6)


        Dim tmpcall As String = ""
        tmpcall = strSearch(0) & " = '" & fSqlStr(strSearchS(0)) & "'"
        tmpcall = tmpcall & " and " & strSearch(1) & " = '" & fSqlStr(strSearchS(1)) & "'"
        tmpcall = tmpcall & " and " & strSearch(2) & " = '" & fSqlStr(strSearchS(2)) & "'"
        tmpcall = tmpcall & " and " & strSearch(3) & " = '" & fSqlStr(strSearchS(3)) & "'"
        tmpcall = tmpcall & " and " & strSearch(4) & " = '" & fSqlStr(strSearchS(4)) & "'"
        tmpcall = tmpcall & " and " & strSearch(5) & " = '" & fSqlStr(strSearchS(5)) & "'"
        tmpcall = tmpcall & " and " & strSearch(6) & " = '" & fSqlStr(strSearchS(6)) & "'"
        tmpcall = tmpcall & " and " & strSearch(7) & " = '" & fSqlStr(strSearchS(7)) & "'"
        tmpcall = tmpcall & " and " & strSearch(8) & " = '" & fSqlStr(strSearchS(8)) & "'"
        tmpcall = tmpcall & " and " & strSearch(9) & " = '" & fSqlStr(strSearchS(9)) & "'"
        tmpcall = tmpcall & " and " & strSearch(10) & " = '" & fSqlStr(strSearchS(10)) & "'"
        tmpcall = tmpcall & " and " & strSearch(11) & " = '" & fSqlStr(strSearchS(11)) & "'"
        tmpcall = tmpcall & " and " & strSearch(12) & " = '" & fSqlStr(strSearchS(12)) & "'"

        tmpStr = dbClient.Query("SELECT * FROM PACKPLAN WHERE " & tmpcall)

        Dim tmpDic As Dictionary(Of String, String) = New Dictionary(Of String, String)

        Dim val As String
        Dim PicsType As String = ""
        Dim Cstmid As String = ""
        Dim CstmCode As String = ""
        Dim CenterCode As String = ""
        Dim WorkDate As String = ""
        Dim Line As String = ""
        Dim Alratra As String = ""
        Dim CaseNo As String = ""
        Dim CartonNo As String = ""
        Dim ItemID As String = ""
        Dim ItemCode As String = ""
        Dim TempSerial As String = ""
        Dim PartID As String = ""
        Dim AP_PicsType As String = ""
        Dim AP_Cstmid As String = ""
        Dim AP_CstmCode As String = ""
        Dim AP_Msc As String = ""
        Dim AP_Pnt As String = ""
        Dim AP_Trm As String = ""
        Dim AP_Bhk As String = ""
        Dim AP_CenterCode As String = ""
        Dim AP_CartonNo As String = ""
        Dim AP_ItemCode As String = ""
        Dim AP_ItemInCodeDisp As String = ""
        Dim AP_BunkatuJ As String = ""
        Dim AP_LabelLctn As String = ""
        Dim AP_StockLctn As String = ""

        Dim TYYYYMMDD As String     '2010/10/21


        j = 0

        ' With no rows the method jumps straight to the return with -1.
        If tmpStr.Count > 0 Then
            i = 0
            ' packcnt starts after any entries already in pstrctPackAP, so new entries are
            ' appended; fMakePackAP passes Nothing, so there it starts at 0.
            If pstrctPackAP Is Nothing Then
                packcnt = 0
            Else
                packcnt = pstrctPackAP.Length
            End If
            ' For each plan entry i, the inner loop consumes PACKPLAN rows through the shared
            ' cursor j. j is not reset between entries, so each entry continues at the row where
            ' the previous one stopped.
            Do Until i >= pstrctPackPlan.Length
                ' intLoopCnt numbers the entries built for one plan entry, starting at 1, and
                ' becomes their Serial.
                Dim intLoopCnt As Integer = 1
                Do
                    tmpDic = tmpStr(j)
                    val = Nothing
                    If tmpDic.TryGetValue(strSearch(0), val) Then PicsType = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(1), val) Then Cstmid = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(2), val) Then CstmCode = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(3), val) Then CenterCode = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(4), val) Then WorkDate = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(5), val) Then Line = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(6), val) Then Alratra = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(7), val) Then CaseNo = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(8), val) Then CartonNo = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(9), val) Then ItemID = RTrim(val)
                    If tmpDic.TryGetValue(strSearch(10), val) Then ItemCode = RTrim(val)

                    If tmpDic.TryGetValue("PartID", val) Then PartID = RTrim(val)
                    If tmpDic.TryGetValue("PicsType", val) Then AP_PicsType = RTrim(val)

                    If tmpDic.TryGetValue("Cstmid", val) Then AP_Cstmid = RTrim(val)
                    If tmpDic.TryGetValue("CstmCode", val) Then AP_CstmCode = RTrim(val)
                    If tmpDic.TryGetValue("Msc", val) Then AP_Msc = RTrim(val)
                    If tmpDic.TryGetValue("Pnt", val) Then AP_Pnt = RTrim(val)
                    If tmpDic.TryGetValue("Trm", val) Then AP_Trm = RTrim(val)
                    If tmpDic.TryGetValue("CartonNo", val) Then AP_CartonNo = RTrim(val)
                    If tmpDic.TryGetValue("Bhk", val) Then AP_Bhk = RTrim(val)
                    If tmpDic.TryGetValue("CenterCode", val) Then AP_CenterCode = RTrim(val)
                    If tmpDic.TryGetValue("TempSerial", val) Then TempSerial = RTrim(val)
                    If tmpDic.TryGetValue("ItemCode", val) Then AP_ItemCode = RTrim(val)
                    If tmpDic.TryGetValue("DisplayItem", val) Then AP_ItemInCodeDisp = RTrim(val)
                    If tmpDic.TryGetValue("BunkatuJ", val) Then AP_BunkatuJ = RTrim(val)
                    If tmpDic.TryGetValue("LabelLctn", val) Then AP_LabelLctn = RTrim(val)
                    If tmpDic.TryGetValue("StockLctn", val) Then AP_StockLctn = RTrim(val)

                    ' A row must still equal all nine fixed keys after trimming; the first row
                    ' that does not ends this entry's scan without advancing j.
                    If RTrim(strSearchS(0)) = RTrim(PicsType) AndAlso
                       RTrim(strSearchS(1)) = RTrim(Cstmid) AndAlso
                       RTrim(strSearchS(2)) = RTrim(CstmCode) AndAlso
                       RTrim(strSearchS(3)) = RTrim(CenterCode) AndAlso
                       RTrim(strSearchS(4)) = RTrim(WorkDate) AndAlso
                       RTrim(strSearchS(5)) = RTrim(Line) AndAlso
                       RTrim(strSearchS(6)) = RTrim(Alratra) AndAlso
                       RTrim(strSearchS(7)) = RTrim(CaseNo) AndAlso
                       RTrim(strSearchS(8)) = RTrim(CartonNo) Then
                        ' A row whose ItemID or ItemCode differs from the current plan entry also
                        ' ends the scan without advancing j, so that row is examined again for the
                        ' next entry.
                        If RTrim(pstrctPackPlan(i).ItemID) = RTrim(ItemID) AndAlso
                           RTrim(pstrctPackPlan(i).SPM_ItemInCode) = RTrim(ItemCode) Then
                            ' A row with a matching item but a different PartID is passed over: j
                            ' advances and no entry is built.
                            If RTrim(pstrctPackPlan(i).SPM_PartID) = RTrim(PartID) Then
                                ' Grows the output array by one and initializes the new element
                                ' before its fields are filled.
                                ReDim Preserve pstrctPackAP(packcnt)


                                pstrctPackAP(packcnt).initialize()
                                pstrctPackAP(packcnt).PicsType = RTrim(AP_PicsType)
                                pstrctPackAP(packcnt).Cstmid = RTrim(AP_Cstmid)
                                pstrctPackAP(packcnt).CstmCode = RTrim(AP_CstmCode)
                                pstrctPackAP(packcnt).SectionID = pstrctPackPlan(i).SectionID
                                pstrctPackAP(packcnt).SectionCode = pstrctPackPlan(i).SectionCode
                                pstrctPackAP(packcnt).Msc = RTrim(AP_Msc)
                                pstrctPackAP(packcnt).PNT = RTrim(AP_Pnt)
                                pstrctPackAP(packcnt).Trm = RTrim(AP_Trm)
                                ' Entries built by wfSearchSPM all carry SPM_ItemInID "B", so on
                                ' that path CartonNo comes from the plan entry's CartonFrom;
                                ' otherwise the PACKPLAN row's CartonNo is used.
                                If pstrctPackPlan(i).SPM_ItemInID = "B" Then
                                    pstrctPackAP(packcnt).CartonNo = pstrctPackPlan(i).CartonNo
                                Else
                                    pstrctPackAP(packcnt).CartonNo = RTrim(AP_CartonNo)
                                End If
                                pstrctPackAP(packcnt).ItemInID = pstrctPackPlan(i).SPM_ItemInID
                                pstrctPackAP(packcnt).Bhk = RTrim(AP_Bhk)
                                pstrctPackAP(packcnt).CenterCode = RTrim(AP_CenterCode)
                                pstrctPackAP(packcnt).CaseQty = pstrctPackPlan(i).SPM_CaseQty       '2011/03/15
                                ' Serial restarts at "000001" for each plan entry; e.g. the third
                                ' row built for an entry gets "000003".
                                pstrctPackAP(packcnt).Serial = CStr(intLoopCnt).PadLeft(6, CChar("0"))      '2010/10/20
                                pstrctPackAP(packcnt).TempSerial = RTrim(TempSerial).PadLeft(6, CChar("0"))
                                pstrctPackAP(packcnt).ItemInCode = RTrim(AP_ItemCode)
                                pstrctPackAP(packcnt).ItemInCodeDisp = RTrim(AP_ItemInCodeDisp)
                                pstrctPackAP(packcnt).PackQtyP = pstrctPackPlan(i).SPM_PackQtyP
                                pstrctPackAP(packcnt).CartonType = pstrctPackPlan(i).SPM_CartonType
                                pstrctPackAP(packcnt).PartName = pstrctPackPlan(i).SPM_PartName
                                pstrctPackAP(packcnt).HosoYou = pstrctPackPlan(i).SPM_HosoYou
                                pstrctPackAP(packcnt).HosoTan = pstrctPackPlan(i).SPM_HosoTan
                                pstrctPackAP(packcnt).HosoZai = pstrctPackPlan(i).SPM_HosoZai
                                pstrctPackAP(packcnt).Inz = pstrctPackPlan(i).SPM_Inz
                                pstrctPackAP(packcnt).SetDaisu = pstrctPackPlan(i).SPM_SetDaisu
                                pstrctPackAP(packcnt).PartName = pstrctPackPlan(i).SPM_PartName
                                pstrctPackAP(packcnt).BunkatuJ = RTrim(AP_BunkatuJ).PadLeft(5, CChar("0"))
                                pstrctPackAP(packcnt).PartID = pstrctPackPlan(i).SPM_PartID
                                ' TYYYYMMDD holds the zero-padded BunkatuJ text, and it is added
                                ' to the total when numeric. E.g. "3" and "5" become "00003" and
                                ' "00005" and add up to 8, while non-numeric text adds 0.
                                TYYYYMMDD = RTrim(AP_BunkatuJ).PadLeft(5, CChar("0"))
                                If IsNumeric(TYYYYMMDD) Then
                                    lngQty = lngQty + CLng(TYYYYMMDD)
                                Else
                                    lngQty = lngQty + 0
                                End If

                                ' With pbLinkFlag set, Location is "?????"; otherwise it is the
                                ' PACKPLAN row's StockLctn.
                                If pbLinkFlag Then
                                    pstrctPackAP(packcnt).Location = "?????"
                                Else
                                    pstrctPackAP(packcnt).Location = RTrim(AP_StockLctn)
                                End If
                                packcnt = packcnt + 1
                                intLoopCnt = intLoopCnt + 1

                                ' One display package is counted per built entry, and fMakePackAP
                                ' adds this count to intNumOfScan.
                                gstrctPLDispHead.intNumOfPkg = gstrctPLDispHead.intNumOfPkg + 1

                            End If
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If

                    j = j + 1
                    ' Running out of rows ends the inner loop, leaving j equal to the row count.
                    If tmpStr.Count = j Then
                        Exit Do
                    End If
                Loop While (1 = 1)


                ' The BunkatuJ total of the rows built for entry i must equal its Tume. With rows
                ' of 3 and 5, a Tume of 8 passes and the total resets to 0 for the next entry; a
                ' Tume of 10 returns -2 at once. lngQty starts at 0 as a Long local.
                If lngQty <> pstrctPackPlan(i).Tume Then
                    intRet = -2
                    GoTo Exception1
                Else
                    lngQty = 0
                End If
                i = i + 1

            Loop
        Else
            GoTo Exception1
        End If

        intRet = 1
Exception1:
        Return intRet

    End Function
    'パック積付実績データの新規作成（サーチファイルを0にしてレコード1毎にパックAPに書込み）
    Public Function fSetPackAP(ByVal pstrctAlratraCase As STRCT_KEY_AICCASE,
                               ByRef pstrctSPM As STRCT_KEY_SPM2,
                               ByRef pstrctPackAP() As STRCT_PACKAP_DATA,
                               Optional ByVal pbLinkFlag As Boolean = False) As Integer

        'パック積付実績ファイルへの書込み

        'Parameter:pstrctAlratraCase
        '           pstrctPackAP
        'Return: 
        '           1:Normal End
        '           -1:Error End

        Dim intRet As Integer = -1              'SQLファンクション戻り値
        ' Inserts one PACKAJ row per element of pstrctPackAP, filling 58 columns from the element,
        ' gstrctKDHT, the case structures and Kdpl. Returns 1 when every insert changed a row, and
        ' -1 when one did not or anything throws; rows inserted before a failure are not removed
        ' here.
        Dim strSql As String
        Dim i As Integer
        Dim ScanTime As String
        Dim WKSumDate As String
        Dim AlratraCaseNo As String


        Dim strfieldsAName(57) As String
        Dim strdatasAName(57) As String

        intRet = -1

        Try
            ' Time and date are read once before the loop, so every row of one call carries the
            ' same StartDate and StartTime.
            ScanTime = fgetDefaultTime("")
            WKSumDate = fgetDefaultDate("") '2010/10/13
            ' ItemGr, ItemCode, OffDate and OffTime come from the global gstrctAlratraCase, while
            ' Line, PackSeq and Kiwaku come from the parameter; fMakePackAP passes the global, so
            ' both sources agree there.
            AlratraCaseNo = gstrctAlratraCase.AlratraCaseNo
            Dim strCnt As Integer
            ' Names and values are kept in two parallel arrays, and index i of strfieldsAName is
            ' the column for strdatasAName(i). A new column needs the same index in both arrays
            ' and the bound of 57 raised everywhere it appears.
            strfieldsAName(0) = "HandyNo"
            strfieldsAName(1) = "PicsType"
            strfieldsAName(2) = "Cstmid"
            strfieldsAName(3) = "CstmCode"
            strfieldsAName(4) = "TrSectionId"
            strfieldsAName(5) = "TrSection"
            strfieldsAName(6) = "Flag"
            strfieldsAName(7) = "WKSumDate"
            strfieldsAName(8) = "ProductDate"
            strfieldsAName(9) = "Shift"
            strfieldsAName(10) = "Line"
            strfieldsAName(11) = "PackNo"
            strfieldsAName(12) = "PaletteID"
            strfieldsAName(13) = "ItemGr"
            strfieldsAName(14) = "ItemID"
            strfieldsAName(15) = "ItemCode"
            strfieldsAName(16) = "ItemMCode"
            strfieldsAName(17) = "ItemCodeDisp"
            strfieldsAName(18) = "ItemInID"
            strfieldsAName(19) = "ItemInCode"
            strfieldsAName(20) = "ItemInCodeDisp"
            strfieldsAName(21) = "PackQtyP"
            strfieldsAName(22) = "PackQtyJ"
            strfieldsAName(23) = "CaseQty"
            strfieldsAName(24) = "CenterCode"
            strfieldsAName(25) = "Bhk"
            strfieldsAName(26) = "SortLctn1"
            strfieldsAName(27) = "SortLctn2"
            strfieldsAName(28) = "SortLctn3"
            strfieldsAName(29) = "DisplayLctn"
            strfieldsAName(30) = "PairLctn"
            strfieldsAName(31) = "StockLctn"
            strfieldsAName(32) = "PlanSerial"
            strfieldsAName(33) = "SerialNo"
            strfieldsAName(34) = "TempSerial"
            strfieldsAName(35) = "ScanDate"
            strfieldsAName(36) = "ScanTime"
            strfieldsAName(37) = "UserNo"
            strfieldsAName(38) = "StartDate"
            strfieldsAName(39) = "StartTime"
            strfieldsAName(40) = "EndDate"
            strfieldsAName(41) = "EndTime"
            strfieldsAName(42) = "PartID"
            strfieldsAName(43) = "HosoYou"
            strfieldsAName(44) = "HosoTan"
            strfieldsAName(45) = "HosoZai"
            strfieldsAName(46) = "Inz"
            strfieldsAName(47) = "SetDaisu"
            strfieldsAName(48) = "PalLctn"
            strfieldsAName(49) = "OffDate"
            strfieldsAName(50) = "OffTime"
            strfieldsAName(51) = "S6030"
            strfieldsAName(52) = "PartName"
            strfieldsAName(53) = "BunkatuJ"
            strfieldsAName(54) = "CartonType"
            strfieldsAName(55) = "CarryOutSectionId"
            strfieldsAName(56) = "CarryOutSection"
            strfieldsAName(57) = "Filler"

            ' A Nothing array throws on Length; the Catch logs it and -1 is returned.
            For strCnt = 0 To pstrctPackAP.Length - 1

                strdatasAName(0) = gstrctKDHT.strHdNo
                strdatasAName(1) = gstrctKDHT.strPackType
                strdatasAName(2) = gstrctKDHT.strCstmid
                strdatasAName(3) = gstrctKDHT.strCstmCode
                strdatasAName(4) = pstrctPackAP(strCnt).SectionID
                strdatasAName(5) = pstrctPackAP(strCnt).SectionCode
                ' With pbLinkFlag set the row's Flag is "0"; otherwise it is "1".
                If pbLinkFlag Then
                    strdatasAName(6) = "0"
                Else
                    strdatasAName(6) = "1"
                End If
                strdatasAName(7) = gstrctAlratraCase.YYYYMMDD
                ' YYYYMMDDS is split so that characters 1–8 go to ProductDate and character 9 goes
                ' to Shift; e.g. "ABCDEFGHI" gives "ABCDEFGH" and "I". Mid returns "" when the
                ' text is only eight characters long, so Shift is then blank.
                strdatasAName(8) = Mid(pstrctSPM.YYYYMMDDS, 1, 8)
                strdatasAName(9) = Mid(pstrctSPM.YYYYMMDDS, 9, 1)
                strdatasAName(10) = pstrctAlratraCase.Line
                strdatasAName(11) = pstrctAlratraCase.PackSeq
                ' The same literal "A" is the PaletteID key in fUpdateAP's PACKAP queries.
                strdatasAName(12) = "A"
                ' fUpdateAP rebuilds this ItemGr from the first 20 characters of its group key
                ' plus gstrctAlratraCase.YYYYMMDD. Both must produce the same text for its lookup
                ' to match.
                strdatasAName(13) = AlratraCaseNo + gstrctAlratraCase.YYYYMMDD
                strdatasAName(14) = pstrctPackAP(strCnt).ItemInID
                ' ItemCode and ItemCodeDisp are the case number, the carton number and five
                ' spaces; e.g. AlratraCaseNo "K1" and CartonNo "00000" give "K100000     ".
                strdatasAName(15) = AlratraCaseNo + pstrctPackAP(strCnt).CartonNo + Space(5)
                strdatasAName(16) = pstrctAlratraCase.Kiwaku
                strdatasAName(17) = AlratraCaseNo + pstrctPackAP(strCnt).CartonNo + Space(5)
                ' ItemInID, ItemInCode, ItemInCodeDisp, PlanSerial, SerialNo and PartID are
                ' written only for carton "00000" or ItemInID "B"; other rows get blanks of the
                ' column widths.
                If pstrctPackAP(strCnt).CartonNo = "00000" OrElse pstrctPackAP(strCnt).ItemInID = "B" Then        '2010/03/08 Inz
                    strdatasAName(18) = "P"
                    strdatasAName(19) = pstrctPackAP(strCnt).ItemInCode
                    strdatasAName(20) = pstrctPackAP(strCnt).ItemInCodeDisp
                Else
                    strdatasAName(18) = Space(1)        '2010/12/26
                    strdatasAName(19) = Space(30)        '2010/12/26
                    strdatasAName(20) = Space(30)        '2010/12/26
                End If
                strdatasAName(21) = pstrctPackAP(strCnt).PackQtyP
                ' PackQtyJ receives the planned quantity, so each row starts with the actual
                ' quantity equal to the plan.
                strdatasAName(22) = pstrctPackAP(strCnt).PackQtyP
                strdatasAName(23) = Space(5)
                strdatasAName(24) = pstrctPackAP(strCnt).CenterCode
                strdatasAName(25) = pstrctPackAP(strCnt).Bhk
                ' SortLctn1–3, DisplayLctn and PairLctn start as five blanks each.
                strdatasAName(26) = Space(5)
                strdatasAName(27) = Space(5)
                strdatasAName(28) = Space(5)
                strdatasAName(29) = Space(5)
                strdatasAName(30) = Space(5)
                strdatasAName(31) = pstrctPackAP(strCnt).Location
                If pstrctPackAP(strCnt).CartonNo = "00000" OrElse pstrctPackAP(strCnt).ItemInID = "B" Then        '2010/03/08 Inz
                    strdatasAName(32) = pstrctPackAP(strCnt).TempSerial
                    strdatasAName(33) = pstrctPackAP(strCnt).Serial
                Else
                    strdatasAName(32) = Space(6)        '2010/12/26
                    strdatasAName(33) = Space(6)        '2010/12/26
                End If
                ' TempSerial is written for every row, unlike PlanSerial and SerialNo.
                strdatasAName(34) = pstrctPackAP(strCnt).TempSerial
                ' ScanDate, ScanTime, UserNo, EndDate and EndTime are blank at creation; the time
                ' taken above goes into StartDate and StartTime.
                strdatasAName(35) = Space(8)
                strdatasAName(36) = Space(8)
                strdatasAName(37) = Space(6)
                strdatasAName(38) = WKSumDate            '2010/10/13
                strdatasAName(39) = ScanTime
                strdatasAName(40) = Space(8)
                strdatasAName(41) = Space(6)
                If pstrctPackAP(strCnt).CartonNo = "00000" OrElse pstrctPackAP(strCnt).ItemInID = "B" Then        '2010/03/08 Inz
                    strdatasAName(42) = pstrctPackAP(strCnt).PartID
                Else
                    strdatasAName(42) = Space(2)        '2010/12/26
                End If
                strdatasAName(43) = pstrctPackAP(strCnt).HosoYou
                strdatasAName(44) = pstrctPackAP(strCnt).HosoTan
                strdatasAName(45) = pstrctPackAP(strCnt).HosoZai
                strdatasAName(46) = pstrctPackAP(strCnt).Inz
                strdatasAName(47) = pstrctPackAP(strCnt).SetDaisu
                strdatasAName(48) = pstrctPackAP(strCnt).PalLctn
                ' OffDate and OffTime are the PLAN row's values that fSearchPlan stored in the
                ' case.
                strdatasAName(49) = gstrctAlratraCase.OffDate
                strdatasAName(50) = gstrctAlratraCase.OffTime
                strdatasAName(51) = gstrctKDHT.strS6030
                strdatasAName(52) = pstrctPackAP(strCnt).PartName
                strdatasAName(53) = pstrctPackAP(strCnt).BunkatuJ
                strdatasAName(54) = pstrctPackAP(strCnt).CartonType
                strdatasAName(55) = Kdpl.strSectionID
                strdatasAName(56) = Kdpl.strSection
                strdatasAName(57) = Space(98)

                ' The column list is joined with commas and no comma after the last column, giving
                ' "INSERT INTO PACKAJ (HandyNo,PicsType,…,Filler ) VALUES ('…',…)".
                strSql = "INSERT INTO PACKAJ ("
                For i = 0 To 57
                    If i = 57 Then
                        strSql = strSql & strfieldsAName(i)
                    Else
                        strSql = strSql & strfieldsAName(i) & ","
                    End If
                Next i
                strSql = strSql & " ) VALUES ("

                ' Every value is quoted and passed through fSqlStr, so blanks are written as
                ' padded text rather than NULL.
                For i = 0 To 57
                    If i = 57 Then
                        strSql = strSql & "'" & fSqlStr(strdatasAName(i)) & "'"
                    Else
                        strSql = strSql & "'" & fSqlStr(strdatasAName(i)) & "',"

                    End If
                Next i
                strSql = strSql & ")"


                ' Each row is inserted by its own Execute; a zero count stops the loop and returns
                ' -1, leaving the earlier rows of this call in PACKAJ.
                affected_rows = dbClient.Execute(strSql)
                If affected_rows = 0 Then
                    GoTo Exception1
                End If

            Next strCnt
            intRet = 1
        Catch ex As Exception
            '例外が発生したときの処理
            Call sErrLog(gAppName, "fSetPackAP", ex.ToString())

        End Try

Exception1:
        Return intRet

    End Function
    'パレット仮置棚の検索
    Public Function fSearchPalLctn(ByRef pstrctPackAP As STRCT_PACKAP_DATA, ByVal pstrctPalLctn As STRCT_KEY_PALLCTN) As Integer

    End Function
    'パック積付実績データの作成(未使用)
    Public Function fSearchPackAP(ByVal Status As String) As Integer
        'パック積付実績データより既に存在した場合の検索

        'Parameter:pstrctAP
        'Return: 
        '           1:Exist
        '           0:UnExist
        '           -1:Error End

    End Function
    'セクションの検索
    Public Function fSearchSection(ByRef pstrctPackAp As STRCT_PACKAP_DATA, ByVal pstrctPICSEC2 As STRCT_KEY_PICSEC2) As Integer

    End Function
    'セクションの検索
    Public Function fSearchSection2(ByRef pstrctPackPlan As STRCT_KEY_PACKPLAN_PL, ByVal pstrctPICSEC2 As STRCT_KEY_PICSEC2) As Integer

    End Function
    'パック積付実績データのファイルのロトのピック状況（パレット作成がされている場合ロト内のピックされているものだけ）
    Public Function fUpdateAP(ByVal pstrItemGr As String) As Integer


        'Parameter:pstrItemGr
        '           
        '           
        'Return: 
        '       パレット内に未積付がある場合
        '           0:Normal End
        '       すべてピックが終わっている場合
        '           1:Normal End
        '           -1:Error End


        Dim intRet As Integer = -1  'SQLファンクション戻り値
        ' Sets Flag '1' on PACKAP rows of one group, reading pstrItemGr by position: characters
        ' 1–20 are a prefix, and 21–25 and 26–30 are the first and last lot number. Returns -1
        ' when no PACKCJ row with blank item columns exists for pstrItemGr, when an update or
        ' lookup fails on the PACKCJ path, or when an exception occurs. Otherwise it returns 1 if
        ' any row was updated and 0 if none was.
        Dim lngCHKP As Long
        Dim i As Integer
        Dim k As Integer
        ' Lot range example: characters 21–30 "0000300005" give 3 and 5, so lots 3, 4 and 5 are
        ' visited, and a start above the end visits none. Text too short for either field makes
        ' CLng("") throw, which the Catch turns into -1.
        Dim lngLotStart As Long
        Dim lngLotEnd As Long
        'パレットピッキングデータ
        Dim strAPKey(6) As String
        Dim strAPData(6) As String
        ' strAPKey2 names the seven PACKAP key columns; strCJData supplies the values for those
        ' same names when single PACKAP rows are updated.
        Dim strAPKey2(6) As String
        Dim strAPData2(6) As String
        Dim strCJData(6) As String
        Dim strCJKey(2) As String
        Dim strCJData2(2) As String
        Dim intCHK As Integer
        Dim intC As Integer
        Dim ItemID As String
        Dim ItemCode As String
        Dim ItemInID As String
        Dim ItemInCode As String
        Dim TempSerial As String
        Dim ItemGr As String
        Dim CJ_ItemID As String
        Dim CJ_ItemCode As String
        Dim CJ_ItemInID As String
        Dim CJ_ItemInCode As String
        Dim CJ_SerialNo As String
        Dim CJ_StockLctn As String
        Dim WorkDate As String
        Dim CHKCNT As Integer
        intCHK = -1
        intC = -1
        k = -1
        intRet = -1

        '抽出キー
        strAPKey(0) = "ItemGr"
        '抽出データ
        strAPData(0) = pstrItemGr
        '抽出キー
        strAPKey(1) = "ItemCode"
        '抽出データ
        strAPData(1) = Space(30)
        '抽出キー
        strAPKey(2) = "SortLctn1"
        '抽出データ
        strAPData(2) = Space(5)
        '抽出キー
        strAPKey(3) = "SortLctn2"
        '抽出データ
        strAPData(3) = Space(5)
        '抽出キー
        strAPKey(4) = "SortLctn3"
        '抽出データ
        strAPData(4) = Space(5)
        '抽出キー
        strAPKey(5) = "ItemInCode"
        '抽出データ
        strAPData(5) = Space(30)

        strAPKey(6) = "TempSerial"
        '抽出データ
        strAPData(6) = Space(6)

        Try

            Dim tmpcall As String = ""
            tmpcall = strAPKey(0) & " = '" & fSqlStr(strAPData(0)) & "'"
            tmpcall = tmpcall & " and " & strAPKey(1) & " = '" & fSqlStr(strAPData(1)) & "'"
            tmpcall = tmpcall & " and " & strAPKey(2) & " = '" & fSqlStr(strAPData(2)) & "'"
            tmpcall = tmpcall & " and " & strAPKey(3) & " = '" & fSqlStr(strAPData(3)) & "'"
            tmpcall = tmpcall & " and " & strAPKey(4) & " = '" & fSqlStr(strAPData(4)) & "'"
            tmpcall = tmpcall & " and " & strAPKey(5) & " = '" & fSqlStr(strAPData(5)) & "'"
            tmpcall = tmpcall & " and " & strAPKey(6) & " = '" & fSqlStr(strAPData(6)) & "'"

            ' The first PACKCJ row found supplies WKSumDate; without one the method returns -1 and
            ' nothing is changed.
            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & tmpcall)

            Dim tmpDic As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim val As String
            WorkDate = ""


            If tmpStr.Count > 0 Then
                tmpDic = tmpStr(0)
                val = Nothing
                If tmpDic.TryGetValue("WKSumDate", val) Then WorkDate = RTrim(val)

                'すべてのロットに同じ状況かチェック
                intRet = 0
                ' An empty gstrctAlratraCase.YYYYMMDD is filled from that WKSumDate and stays set
                ' for later callers; it also forms the tail of the PACKAP group key below.
                If gstrctAlratraCase.YYYYMMDD Is Nothing OrElse gstrctAlratraCase.YYYYMMDD = "" Then
                    gstrctAlratraCase.YYYYMMDD = RTrim(WorkDate)
                End If
                '抽出キー
                strAPKey2(0) = "PaletteID"
                '抽出データ
                strAPData2(0) = "A"
                '抽出キー
                strAPKey2(1) = "ItemGr"
                '抽出データ
                strAPData2(1) = Mid(pstrItemGr, 1, 20) + gstrctAlratraCase.YYYYMMDD

                '抽出キー
                strAPKey2(2) = "ItemID"
                '抽出データ
                strAPData2(2) = Space(1)
                '抽出キー
                strAPKey2(3) = "ItemCode"
                '抽出データ
                strAPData2(3) = Space(30)
                '抽出キー
                strAPKey2(4) = "ItemInID"
                '抽出データ
                strAPData2(4) = Space(1)
                '抽出キー
                strAPKey2(5) = "ItemInCode"
                '抽出データ
                strAPData2(5) = Space(30)
                '抽出キー
                strAPKey2(6) = "TempSerial"
                '抽出データ
                strAPData2(6) = Space(6)

                ' PACKAP rows are taken only with PaletteID "A" and blank ItemID, ItemCode,
                ' ItemInID, ItemInCode and TempSerial.
                tmpcall = ""
                tmpcall = strAPKey2(0) & " = '" & fSqlStr(strAPData2(0)) & "'"
                tmpcall = tmpcall & " and " & strAPKey2(1) & " = '" & fSqlStr(strAPData2(1)) & "'"
                tmpcall = tmpcall & " and " & strAPKey2(2) & " = '" & fSqlStr(strAPData2(2)) & "'"
                tmpcall = tmpcall & " and " & strAPKey2(3) & " = '" & fSqlStr(strAPData2(3)) & "'"
                tmpcall = tmpcall & " and " & strAPKey2(4) & " = '" & fSqlStr(strAPData2(4)) & "'"
                tmpcall = tmpcall & " and " & strAPKey2(5) & " = '" & fSqlStr(strAPData2(5)) & "'"
                tmpcall = tmpcall & " and " & strAPKey2(6) & " = '" & fSqlStr(strAPData2(6)) & "'"
                tmpStrAP = dbClient.Query("SELECT * FROM PACKAP WHERE " & tmpcall)

                tmpDic = New Dictionary(Of String, String)
                ItemID = ""
                ItemCode = ""
                ItemInID = ""
                ItemInCode = ""
                TempSerial = ""
                ItemGr = ""
                i = 0

                ' An empty PACKAP result leaves intRet at 0.
                If tmpStrAP.Count > 0 Then
                    Do
                        tmpDic = tmpStrAP(i)
                        val = Nothing
                        If tmpDic.TryGetValue("ItemID", val) Then ItemID = RTrim(val)
                        If tmpDic.TryGetValue("ItemCode", val) Then ItemCode = RTrim(val)
                        If tmpDic.TryGetValue("ItemInID", val) Then ItemInID = RTrim(val)
                        If tmpDic.TryGetValue("ItemInCode", val) Then ItemInCode = RTrim(val)
                        If tmpDic.TryGetValue("TempSerial", val) Then TempSerial = RTrim(val)
                        If tmpDic.TryGetValue("ItemGr", val) Then ItemGr = RTrim(val)

                        ' Only rows whose trimmed ItemGr equals pstrItemGr exactly are processed;
                        ' pstrItemGr itself is not trimmed, so trailing spaces in it prevent every
                        ' match.
                        If ItemGr = pstrItemGr Then

                            ' The PaletteID and ItemGr keys of the update stay fixed, while ItemID
                            ' through TempSerial are filled by each branch.
                            strCJData(0) = "A"
                            strCJData(1) = strAPData2(1)
                            ' ItemID "C" with lot characters other than "00000" takes the per-lot
                            ' PACKCP path; every other row takes the PACKCJ path below.
                            If ItemID = "C" AndAlso Mid(ItemGr, 21, 5) <> "00000" Then      '2010/10/18
                                lngLotStart = CLng(Mid(pstrItemGr, 21, 5))
                                lngLotEnd = CLng(Mid(pstrItemGr, 26, 5))

                                strCJData(2) = "C"

                                For lngCHKP = lngLotStart To lngLotEnd

                                    ' Each lot code is the 20-character prefix plus the lot
                                    ' zero-padded to five; e.g. lot 7 gives the prefix followed by
                                    ' "00007".
                                    strAPData(1) = Mid(pstrItemGr, 1, 20) + CStr(lngCHKP).PadLeft(5, CChar("0")) '2010/10/12
                                    tmpcall = ""
                                    tmpcall = strAPKey(0) & " = '" & fSqlStr(strAPData(0)) & "'"
                                    tmpcall = tmpcall & " and " & strAPKey(1) & " = '" & fSqlStr(strAPData(1)) & "'"
                                    tmpcall = tmpcall & " and " & strAPKey(2) & " = '" & fSqlStr(strAPData(2)) & "'"
                                    tmpcall = tmpcall & " and " & strAPKey(3) & " = '" & fSqlStr(strAPData(3)) & "'"
                                    tmpcall = tmpcall & " and " & strAPKey(4) & " = '" & fSqlStr(strAPData(4)) & "'"
                                    tmpcall = tmpcall & " and " & strAPKey(5) & " = '" & fSqlStr(strAPData(5)) & "'"
                                    tmpcall = tmpcall & " and " & strAPKey(6) & " = '" & fSqlStr(strAPData(6)) & "'"
                                    ' PACKCP is searched with the same seven keys as the first
                                    ' PACKCJ lookup, now with ItemCode set to the lot code.
                                    tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & tmpcall)

                                    tmpDic = New Dictionary(Of String, String)
                                    ItemCode = ""

                                    If tmpStr.Count > 0 Then

                                        tmpDic = tmpStr(0)
                                        val = Nothing
                                        If tmpDic.TryGetValue("ItemCode", val) Then ItemCode = RTrim(val)

                                        ' The update runs only when the PACKCP row's trimmed
                                        ' ItemCode differs from the searched lot code.
                                        If RTrim(ItemCode) <> strAPData(1) Then
                                            strCJData(3) = Mid(pstrItemGr, 1, 20) + CStr(lngCHKP).PadLeft(5, CChar("0"))  '2010/10/12
                                            strCJData(4) = Space(1)
                                            strCJData(5) = Space(30)
                                            strCJData(6) = Space(6)


                                            tmpcall = ""
                                            tmpcall = strAPKey2(0) & " = '" & fSqlStr(strCJData(0)) & "'"
                                            tmpcall = tmpcall & " and " & strAPKey2(1) & " = '" & fSqlStr(strCJData(1)) & "'"
                                            tmpcall = tmpcall & " and " & strAPKey2(2) & " = '" & fSqlStr(strCJData(2)) & "'"
                                            tmpcall = tmpcall & " and " & strAPKey2(3) & " = '" & fSqlStr(strCJData(3)) & "'"
                                            tmpcall = tmpcall & " and " & strAPKey2(4) & " = '" & fSqlStr(strCJData(4)) & "'"
                                            tmpcall = tmpcall & " and " & strAPKey2(5) & " = '" & fSqlStr(strCJData(5)) & "'"
                                            tmpcall = tmpcall & " and " & strAPKey2(6) & " = '" & fSqlStr(strCJData(6)) & "'"

                                            ' Targets the PACKAP row with ItemID "C", ItemCode
                                            ' equal to the lot code, and blank ItemInID,
                                            ' ItemInCode and TempSerial.
                                            affected_rows = dbClient.Execute("UPDATE PACKAP SET Flag='1' WHERE " & tmpcall)
                                            ' If no row changes, the method returns the current
                                            ' intRet without logging, so it can still report 0 or
                                            ' 1.
                                            If affected_rows = 0 Then
                                                GoTo Exception1
                                            End If
                                            intRet = 1
                                        End If

                                    Else
                                        ' A missing PACKCP row ends the method at once with the
                                        ' current intRet, 0 or 1, not -1.
                                        GoTo Exception1

                                    End If
                                    k = -1

                                Next lngCHKP
                            Else
                                ' The PACKCJ path keys only on ItemCode, ItemInCode and
                                ' TempSerial, with ItemCode set to each lot code in turn.
                                strCJKey(0) = "ItemCode"       '2010/10/18
                                strCJKey(1) = "ItemInCode"
                                strCJKey(2) = "TempSerial"
                                lngLotStart = CLng(Mid(pstrItemGr, 21, 5))
                                lngLotEnd = CLng(Mid(pstrItemGr, 26, 5))

                                For lngCHKP = lngLotStart To lngLotEnd

                                    ' intCHK keeps its initial -1, so this block runs for every
                                    ' lot.
                                    If intCHK = -1 Then
                                        intCHK = -1
                                        ' LINKPACKプラン検索
                                        strCJData2(0) = Mid(pstrItemGr, 1, 20) & CStr(lngCHKP).PadLeft(5, CChar("0"))       '2010/10/18
                                        strCJData2(1) = Space(30)
                                        strCJData2(2) = Space(6)

                                        tmpcall = ""
                                        tmpcall = strCJKey(0) & " = '" & fSqlStr(strCJData2(0)) & "'"
                                        tmpcall = tmpcall & " and " & strCJKey(1) & " = '" & fSqlStr(strCJData2(1)) & "'"
                                        tmpcall = tmpcall & " and " & strCJKey(2) & " = '" & fSqlStr(strCJData2(2)) & "'"
                                        ' Fetches all PACKCJ rows for the lot code with blank
                                        ' ItemInCode and TempSerial.
                                        tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & tmpcall)

                                        tmpDic = New Dictionary(Of String, String)
                                        CJ_ItemCode = ""
                                        CJ_ItemID = ""
                                        CJ_ItemCode = ""
                                        CJ_ItemInID = ""
                                        CJ_ItemInCode = ""
                                        CJ_SerialNo = ""
                                        CJ_StockLctn = ""
                                        CHKCNT = 0
                                        ' A lot with no PACKCJ row is treated as an error: -1 is
                                        ' returned and later lots are not examined.
                                        If tmpStr.Count > 0 Then
                                            Do
                                                tmpDic = tmpStr(CHKCNT)
                                                val = Nothing
                                                If tmpDic.TryGetValue("ItemCode", val) Then CJ_ItemCode = RTrim(val)
                                                If tmpDic.TryGetValue("ItemID", val) Then CJ_ItemID = RTrim(val)
                                                If tmpDic.TryGetValue("ItemCode", val) Then CJ_ItemCode = RTrim(val)
                                                If tmpDic.TryGetValue("ItemInID", val) Then CJ_ItemInID = RTrim(val)
                                                If tmpDic.TryGetValue("ItemInCode", val) Then CJ_ItemInCode = RTrim(val)
                                                If tmpDic.TryGetValue("SerialNo", val) Then CJ_SerialNo = RTrim(val)
                                                If tmpDic.TryGetValue("StockLctn", val) Then CJ_StockLctn = RTrim(val)
                                                ' Rows are consumed while their ItemCode equals the
                                                ' lot code; the first one that differs ends the scan
                                                ' and sets 0, unless an earlier update already set
                                                ' 1.
                                                If RTrim(CJ_ItemCode) = strCJData2(0) Then
                                                    ' A CJ row updates the current PACKAP row only when
                                                    ' its ItemID, ItemCode, ItemInID and ItemInCode all
                                                    ' equal that PACKAP row's values.
                                                    If RTrim(CJ_ItemID) = RTrim(ItemID) AndAlso
                                                       RTrim(CJ_ItemCode) = RTrim(ItemCode) AndAlso
                                                       RTrim(CJ_ItemInID) = RTrim(ItemInID) AndAlso
                                                       RTrim(CJ_ItemInCode) = RTrim(ItemInCode) Then

                                                        ' The update keys are the PACKAP row's own item
                                                        ' values and TempSerial, so the WHERE clause targets
                                                        ' that row's key.
                                                        strCJData(2) = ItemID
                                                        strCJData(3) = ItemCode  '2010/10/18
                                                        strCJData(4) = ItemInID
                                                        strCJData(5) = ItemInCode
                                                        strCJData(6) = TempSerial


                                                        tmpcall = ""
                                                        tmpcall = strAPKey2(0) & " = '" & fSqlStr(strCJData(0)) & "'"
                                                        tmpcall = tmpcall & " and " & strAPKey2(1) & " = '" & fSqlStr(strCJData(1)) & "'"
                                                        tmpcall = tmpcall & " and " & strAPKey2(2) & " = '" & fSqlStr(strCJData(2)) & "'"
                                                        tmpcall = tmpcall & " and " & strAPKey2(3) & " = '" & fSqlStr(strCJData(3)) & "'"
                                                        tmpcall = tmpcall & " and " & strAPKey2(4) & " = '" & fSqlStr(strCJData(4)) & "'"
                                                        tmpcall = tmpcall & " and " & strAPKey2(5) & " = '" & fSqlStr(strCJData(5)) & "'"
                                                        tmpcall = tmpcall & " and " & strAPKey2(6) & " = '" & fSqlStr(strCJData(6)) & "'"

                                                        ' SerialNo is zero-padded to six, e.g. "42" becomes
                                                        ' "000042", and StockLctn is copied trimmed.
                                                        affected_rows = dbClient.Execute("UPDATE PACKAP SET Flag='1' , SerialNo='" & fSqlStr(RTrim(CJ_SerialNo).PadLeft(6, CChar("0"))) & "' , StockLctn='" & fSqlStr(CJ_StockLctn) & "' WHERE " & tmpcall)
                                                        If affected_rows = 0 Then
                                                            intRet = -1
                                                            GoTo Exception1
                                                        End If
                                                        intRet = 1
                                                    End If
                                                Else
                                                    If intRet <> 1 Then
                                                        intRet = 0
                                                    End If
                                                    Exit Do
                                                End If
                                                CHKCNT += 1
                                                If tmpStr.Count = CHKCNT Then
                                                    Exit Do
                                                End If
                                            Loop
                                        Else
                                            intRet = -1
                                            GoTo Exception1
                                        End If
                                    End If

                                Next lngCHKP
                            End If
                        End If
                        ' The outer walk visits each PACKAP row once by index.
                        i += 1
                        If tmpStrAP.Count = i Then
                            Exit Do
                        End If
                    Loop While (1 = 1)
                End If
            End If
        Catch ex As Exception
            '例外が発生したときの処理
            intRet = -1
            ' Any exception, including a failed CLng of the lot fields, returns -1 after logging.
            Call sErrLog(gAppName, "fUpdateAP", ex.ToString())

        End Try

Exception1:
        Return intRet

    End Function

    Private Function fUpdateAP2(ByVal plngCarton As Long, ByVal pstrKey As String) As Integer
        'パック積付実績データのファイルのカートンのピック状況
        'Parameter:plngCarton
        '           pstrKey        
        'Return: 
        '           0:Normal End
        '           1:All Picking End        

    End Function


    Private Function fUpdateAP3(ByVal pstrAPKey As String, ByVal pstrCJKey As String) As Integer
        'パック積付実績データのファイルのパックのピック状況
        'Parameter:pstrAPKey
        '           pstrCJKey        
        'Return: 
        '           0:Normal End
        '           1:All Picking End        


    End Function

    'SQL文字列リテラル用のエスケープ
    Private Function fSqlStr(ByVal pstrValue As String) As String
        ' Nothing becomes "", so an unset field is written as an empty quoted value.
        If pstrValue Is Nothing Then
            Return ""
        End If
        ' Doubling single quotes stops a quote in the value from ending the literal; e.g. AB'C is
        ' written as 'AB''C' in the statement. The text is not trimmed, padded or changed in any
        ' other way.
        Return pstrValue.Replace("'", "''")
    End Function

End Module

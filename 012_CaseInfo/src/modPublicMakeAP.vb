''' <summary>
''' Builds the packing records for one scanned case and keeps the case's PLAN row in step with them.
''' fSearchPlan reads the case's PLAN row, copies its dates and codes into gstrctAlratraCase and
''' turns its Flag into a return code. fMakePackAP then has wfSearchSPM expand SPM rows into
''' per-carton entries and part plans, and has wfSearchPackPlan turn matching PACKPLAN rows into
''' further entries. It inserts them all into PACKAP through fSetPackAP and marks the plan with flag
''' 3 through fSetPlan, relying on dates and the center code that fSearchPlan stores in shared
''' globals. Every query goes through dbClient as literal SQL text, and most results land in the
''' shared tmpStr list, which each query replaces.
''' </summary>
Module modPublicMakeAP

    ''' <summary>
    ''' Database client used by every query and update in the module; each call hands it a complete
    ''' SQL statement built by string concatenation.
    ''' </summary>
    Private dbClient As BTClientLib.BtrieveDbClient
    ''' <summary>
    ''' Result buffer shared by most lookups here; each Query call replaces it, so a caller must
    ''' finish reading its rows before calling another function in this module that queries.
    ''' wfSearchSPM keeps its SPM rows in a local list instead, so the nested lookups cannot
    ''' overwrite them.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count from the latest Execute; fSetPlan and fSetPackAP both treat zero as failure.
    ''' </summary>
    Private affected_rows As Integer

    '******************************************************************************************
    '   Function Name   : fSearchPlan
    '   Function Summary: Scan されたアイテムが出荷検収であるか確認する
    '   Return Value    : Success/Failure,出荷ファイル
    '   Remark          : 
    '******************************************************************************************
    Public Function fSearchPlan(ByRef pstrctSPM As modConstMakeAP.STRCT_KEY_SPM2, Optional ByVal intUpdFlg As Integer = 0) As Integer

        Dim strNext As String

        Dim strKey() As String
        Dim strKeyValue() As String
        Dim dbFlag As String
        Dim dbDate As String
        Dim dbSeq As String
        Dim strquery As String
        Dim dbMode As String
        Dim dbKiwaku As String
        Dim dbOffDate As String
        Dim dbOffTime As String
        Dim dbKasoLine As String
        Dim dbCenter As String
        Dim dbSPM_YYYYMMDD As String
        Dim UpdAns As Integer

        ' -1 is the result for no PLAN row, an unknown flag or an exception; it is replaced only
        ' after a row has been found.
        fSearchPlan = -1
        ' The eleven key columns and their values are kept in parallel arrays: strKey(i) names the
        ' column that is compared with strKeyValue(i).
        ReDim strKey(10)
        ReDim strKeyValue(10)

        strKey(0) = "PicsType"
        strKey(1) = "CstmId"
        strKey(2) = "CstmCode"
        strKey(3) = "Kukuri"
        strKey(4) = "Line"
        strKey(5) = "Msc"
        strKey(6) = "Pnt"
        strKey(7) = "Trm"
        strKey(8) = "Lot"
        strKey(9) = "Gr"
        strKey(10) = "Seq"
        ' The first three values come from gstrctKDHT and the rest from gstrctAlratraCase, so both
        ' must describe the current case before the call. fSetPlan builds the identical key and
        ' therefore updates the row read here, as long as those globals do not change between the
        ' two calls.
        strKeyValue(0) = gstrctKDHT.strPackType
        strKeyValue(1) = gstrctKDHT.strCstmid
        strKeyValue(2) = gstrctKDHT.strCstmCode
        strKeyValue(3) = gstrctAlratraCase.YYYYMMDD
        strKeyValue(4) = gstrctAlratraCase.Line
        strKeyValue(5) = gstrctAlratraCase.Msc
        strKeyValue(6) = gstrctAlratraCase.Pnt
        strKeyValue(7) = gstrctAlratraCase.Trm
        strKeyValue(8) = gstrctAlratraCase.Lot
        strKeyValue(9) = gstrctAlratraCase.Gr
        strKeyValue(10) = gstrctAlratraCase.Seq


        Try

            strquery = ""
            ' Each term is Column = 'value', joined with and; the values go in untrimmed, so any
            ' padding they carry is part of the comparison.
            strquery = strKey(0) & " = '" & strKeyValue(0) & "'"
            strquery = strquery & " and " & strKey(1) & " = '" & strKeyValue(1) & "'"
            strquery = strquery & " and " & strKey(2) & " = '" & strKeyValue(2) & "'"
            strquery = strquery & " and " & strKey(3) & " = '" & strKeyValue(3) & "'"
            strquery = strquery & " and " & strKey(4) & " = '" & strKeyValue(4) & "'"
            strquery = strquery & " and " & strKey(5) & " = '" & strKeyValue(5) & "'"
            strquery = strquery & " and " & strKey(6) & " = '" & strKeyValue(6) & "'"
            strquery = strquery & " and " & strKey(7) & " = '" & strKeyValue(7) & "'"
            strquery = strquery & " and " & strKey(8) & " = '" & strKeyValue(8) & "'"
            strquery = strquery & " and " & strKey(9) & " = '" & strKeyValue(9) & "'"
            strquery = strquery & " and " & strKey(10) & " = '" & strKeyValue(10) & "'"

            ' All matching rows come back into the shared tmpStr, but only the first one is used.
            tmpStr = dbClient.Query("SELECT * FROM PLAN WHERE " & strquery)

            Dim workDict As New Dictionary(Of String, String)
            Dim Value As String

            ' Columns missing from the row stay empty strings, so the case fields assigned below
            ' receive blanks rather than keeping older values.
            dbFlag = "" : dbSeq = "" : dbDate = ""
            dbMode = "" : dbCenter = "" : dbKiwaku = ""
            dbOffDate = "" : dbOffTime = "" : dbKasoLine = "" : dbSPM_YYYYMMDD = ""


            ' With no matching row the function leaves at once with -1, and gstrctAlratraCase is
            ' left untouched.
            If tmpStr.Count > 0 Then
                ' Each TryGetValue guards against a column absent from the result, and RTrim drops
                ' the trailing blanks of the fixed-width fields.
                workDict = tmpStr(0)                            'データ取得

                If workDict.TryGetValue("Flag", Value) Then
                    dbFlag = RTrim(Value)
                End If
                If workDict.TryGetValue("YYYYMMDDS", Value) Then
                    dbDate = RTrim(Value)
                End If
                If workDict.TryGetValue("PackSeq", Value) Then
                    dbSeq = RTrim(Value)
                End If
                If workDict.TryGetValue("KiwakuCode", Value) Then
                    dbKiwaku = RTrim(Value)
                End If
                If workDict.TryGetValue("CenterCode", Value) Then
                    dbCenter = RTrim(Value)
                End If
                If workDict.TryGetValue("OffDate", Value) Then
                    dbOffDate = RTrim(Value)
                End If
                If workDict.TryGetValue("OffTime", Value) Then
                    dbOffTime = RTrim(Value)
                End If
                If workDict.TryGetValue("KasoLine", Value) Then
                    dbKasoLine = RTrim(Value)
                End If
                If workDict.TryGetValue("YYYYMMDD", Value) Then
                    dbSPM_YYYYMMDD = RTrim(Value)
                End If

            Else
                Exit Function
            End If

            ' The case fields are refreshed whenever a row is found, whatever its Flag. Even a -1
            ' result for an unknown flag leaves them holding this row's values. SPM_YYYYMMDD
            ' becomes the first SPM key in wfSearchSPM, YYYYMMDDS becomes the PACKPLAN date in
            ' wfSearchPackPlan, and OffDate and OffTime end up in every PACKAP row.
            strNext = dbFlag
            gstrctAlratraCase.PackSeq = dbSeq
            gstrctAlratraCase.Kiwaku = dbKiwaku
            gstrctAlratraCase.YYYYMMDDS = dbDate
            gstrctAlratraCase.OffDate = dbOffDate
            gstrctAlratraCase.OffTime = dbOffTime
            gstrctAlratraCase.KasoLine = dbKasoLine
            gstrctAlratraCase.SPM_YYYYMMDD = dbSPM_YYYYMMDD

            ' Flag maps to the result: 0 and 3 give themselves and fill pstrctSPM and the center
            ' code; 1, 2, 4 and 5 give themselves only; P gives 30. Any other value, including an
            ' empty Flag from a missing column, gives -1. Only the 0 and 3 cases set the values
            ' that fMakePackAP's steps read afterwards.
            Select Case strNext
                Case "0", "3"
                    ' strNext is a copy of dbFlag, so this test only separates the two flags that
                    ' share the branch.
                    If dbFlag = "0" Then
                        fSearchPlan = 0
                    Else
                        fSearchPlan = 3
                    End If
                    ' pstrctSPM is ByRef, so the caller's structure receives the PLAN date plus
                    ' the case's Msc, Pnt, Trm and Gr. fSetPackAP later splits that date into
                    ' ProductDate and Shift.
                    pstrctSPM.YYYYMMDDS = dbDate
                    pstrctSPM.Msc = gstrctAlratraCase.Msc
                    pstrctSPM.Pnt = gstrctAlratraCase.Pnt
                    pstrctSPM.Trm = gstrctAlratraCase.Trm
                    pstrctSPM.Gr = gstrctAlratraCase.Gr

                    ' This center code is the key for both PICKSEC2 section lookups and the
                    ' CenterCode column of the PACKPLAN query in wfSearchPackPlan.
                    gstrctKDPL.strCenterCode = dbCenter
                Case "1"
                    fSearchPlan = 1
                Case "2"
                    fSearchPlan = 2
                Case "4"
                    fSearchPlan = 4
                Case "5"
                    fSearchPlan = 5
                Case "P"
                    fSearchPlan = 30
                Case Else
                    fSearchPlan = -1
            End Select

        Catch ex As Exception
            ' The exception is logged with gAppName, and the function returns the value it held
            ' when the exception occurred, which is -1 unless the Select had already run.
            sErrLog(gAppName, "fSearchPlan", ex.ToString)
        End Try

    End Function

    '******************************************************************************************
    '   Function Name   : fSetPlan
    '   Function Summary: Scan されたアイテムが出荷検収であるか確認する
    '   Return Value    : Success/Failure,出荷ファイル
    '   Remark          : 
    '******************************************************************************************
    Public Function fSetPlan(ByVal Value As String, Optional ByVal pstrQty As String = "", Optional ByVal pintChkFlag As Integer = 0) As Integer
        Dim dbDate As String
        Dim dbQty As String
        Dim strquery As String
        Dim strKey(10) As String
        Dim strKeyValue(10) As String
        Dim strUpdValue As String

        ' -1 means no update was run (unknown pintChkFlag), no row was changed, or an exception
        ' occurred; 1 means the database reported at least one changed row.
        fSetPlan = -1
        ' The key is built exactly as in fSearchPlan, from the same globals, so this updates the
        ' PLAN row that fSearchPlan read.
        strKey(0) = "PicsType"
        strKey(1) = "CstmId"
        strKey(2) = "CstmCode"
        strKey(3) = "Kukuri"
        strKey(4) = "Line"
        strKey(5) = "Msc"
        strKey(6) = "Pnt"
        strKey(7) = "Trm"
        strKey(8) = "Lot"
        strKey(9) = "Gr"
        strKey(10) = "Seq"

        strKeyValue(0) = gstrctKDHT.strPackType
        strKeyValue(1) = gstrctKDHT.strCstmid
        strKeyValue(2) = gstrctKDHT.strCstmCode
        strKeyValue(3) = gstrctAlratraCase.YYYYMMDD
        strKeyValue(4) = gstrctAlratraCase.Line
        strKeyValue(5) = gstrctAlratraCase.Msc
        strKeyValue(6) = gstrctAlratraCase.Pnt
        strKeyValue(7) = gstrctAlratraCase.Trm
        strKeyValue(8) = gstrctAlratraCase.Lot
        strKeyValue(9) = gstrctAlratraCase.Gr
        strKeyValue(10) = gstrctAlratraCase.Seq

        strquery = ""
        strquery = strKey(0) & " = '" & strKeyValue(0) & "'"
        strquery = strquery & " and " & strKey(1) & " = '" & strKeyValue(1) & "'"
        strquery = strquery & " and " & strKey(2) & " = '" & strKeyValue(2) & "'"
        strquery = strquery & " and " & strKey(3) & " = '" & strKeyValue(3) & "'"
        strquery = strquery & " and " & strKey(4) & " = '" & strKeyValue(4) & "'"
        strquery = strquery & " and " & strKey(5) & " = '" & strKeyValue(5) & "'"
        strquery = strquery & " and " & strKey(6) & " = '" & strKeyValue(6) & "'"
        strquery = strquery & " and " & strKey(7) & " = '" & strKeyValue(7) & "'"
        strquery = strquery & " and " & strKey(8) & " = '" & strKeyValue(8) & "'"
        strquery = strquery & " and " & strKey(9) & " = '" & strKeyValue(9) & "'"
        strquery = strquery & " and " & strKey(10) & " = '" & strKeyValue(10) & "'"

        Try
            ' pintChkFlag chooses which stamps go with the new Flag: 0 none, 1 DateStartJ and
            ' TimeStartJ, 2 DateEndJ and TimeEndJ. Any other value returns -1 without touching the
            ' database.
            Select Case pintChkFlag
                Case 0
                    ' An empty pstrQty leaves CheckQty unchanged; otherwise the value is
                    ' zero-padded to four characters, so '25' is written as '0025'. PadLeft never
                    ' shortens, so a five-digit quantity is written in full.
                    If pstrQty = "" Then
                        strUpdValue = "UPDATE PLAN SET Flag='" & Value & "' WHERE " & strquery
                    Else
                        strUpdValue = "UPDATE PLAN SET Flag='" & Value & "' , CheckQty='" _
                                        & pstrQty.PadLeft(4, "0") & "' WHERE " & strquery
                    End If
                Case 1, 2
                    ' Both stamps come from fgetDefaultDate and fgetDefaultTime called with an
                    ' empty argument; dbQty holds the time string returned by fgetDefaultTime.
                    dbDate = fgetDefaultDate("")
                    dbQty = fgetDefaultTime("")
                    If pintChkFlag = 1 Then
                        If pstrQty = "" Then
                            strUpdValue = "UPDATE PLAN SET Flag='" & Value & "' , DateStartJ='" _
                                            & dbDate & "' , TimeStartJ='" _
                                            & dbQty & "' WHERE " & strquery
                        Else
                            strUpdValue = "UPDATE PLAN SET Flag='" & Value & "' , CheckQty='" _
                                            & pstrQty.PadLeft(4, "0") & "' , DateStartJ='" _
                                            & dbDate & "' , TimeStartJ='" _
                                            & dbQty & "' WHERE " & strquery
                        End If
                    Else
                        If pstrQty = "" Then
                            strUpdValue = "UPDATE PLAN SET Flag='" & Value & "' , DateEndJ='" _
                                            & dbDate & "' , TimeEndJ='" _
                                            & dbQty & "' WHERE " & strquery
                        Else
                            strUpdValue = "UPDATE PLAN SET Flag='" & Value & "' , CheckQty='" _
                                            & pstrQty.PadLeft(4, "0") & "' , DateEndJ='" _
                                            & dbDate & "' , TimeEndJ='" _
                                            & dbQty & "' WHERE " & strquery
                        End If
                    End If
                Case Else

                    Exit Function
            End Select

            ' Execute returns the number of changed rows; zero means no PLAN row matched the key,
            ' and the function then returns -1.
            affected_rows = dbClient.Execute(strUpdValue)

            If affected_rows = 0 Then
                Exit Function
            End If


            fSetPlan = 1

        Catch ex As Exception
            ' Errors are logged with gAppName and leave the result at -1.
            sErrLog(gAppName, "fSetPlan", ex.ToString)
        End Try

    End Function

    '******************************************************************************************
    '   Function Name   : fMakePackAP
    '   Function Summary: 
    '   Return Value    : Success/Failure
    '   Remark          : Plan,SPM,SUBSPMよりデータ作成
    '******************************************************************************************
    Public Function fMakePackAP(ByRef pstrctSPM As modConstMakeAP.STRCT_KEY_SPM2) As Integer
        Dim dbResult As Integer
        ' Both arrays start as Nothing. wfSearchSPM fills them ByRef, putting carton entries in
        ' ArryPackAP and part plans in PackPlan, and wfSearchPackPlan then appends more entries to
        ' ArryPackAP.
        Dim PackPlan() As modConstMakeAP.STRCT_KEY_PACKPLAN_PL      'PackPlan格納エリア
        Dim ArryPackAP() As modConstMakeAP.STRCT_PACKAP_DATA        'PackAp格納エリア

        ' Results: 1 when PACKAP rows were inserted and PLAN updated; 0 when the case has no SPM
        ' rows; -2 when a part plan's BunkatuJ total differs from its carton quantity; -1 for any
        ' other failure.
        fMakePackAP = -1

        ' The body runs only once. A 0 result returns from inside the loop, and in the 1 branch
        ' every value from wfSearchPackPlan other than 1 returns first, so dbResult is still 1 at
        ' Loop Until.
        Do
            dbResult = wfSearchSPM(gstrctAlratraCase, pstrctSPM, PackPlan, ArryPackAP)
            If dbResult = -1 Then
                Exit Function '処理未完了
            End If

            If dbResult = 1 Then
                ' PackPlan stays Nothing when no SPM row had CartonFrom 0, and the PACKPLAN step
                ' is then skipped.
                If Not PackPlan Is Nothing Then
                    dbResult = wfSearchPackPlan(PackPlan, ArryPackAP)
                    If dbResult = -1 Then Exit Function
                    If dbResult = -2 Then
                        fMakePackAP = -2
                        Exit Function
                    End If
                End If

                ' fSetPackAP runs only after both collecting steps succeed. PACKAP therefore
                ' receives the carton entries first and the PACKPLAN entries after them, and a
                ' failure in either step inserts nothing.
                If fSetPackAP(gstrctAlratraCase, pstrctSPM, ArryPackAP) = -1 Then
                    Exit Function
                End If
            Else
                fMakePackAP = 0
                Exit Function
            End If               '0も1も１回Loopする

        Loop Until dbResult = 1

        ' intNumOfScan was raised once per carton in wfSearchSPM, and intNumOfPkg once per
        ' PACKPLAN entry in wfSearchPackPlan. With both counters starting at zero, cartons 1 to 3
        ' and two PACKPLAN entries leave intNumOfScan at 5.
        gstrctPLDispHead.intNumOfScan = gstrctPLDispHead.intNumOfScan + gstrctPLDispHead.intNumOfPkg

        '他PICSへ送信するための項目をセット
        gstrctPLDispData.intCheckCnt = 0
        ' The combined count becomes the total, while intCheckCnt restarts at zero.
        gstrctPLDispData.intTotalCnt = gstrctPLDispHead.intNumOfScan
        ' The Integer total is converted to the String pstrQty on the call, so a total of 12 is
        ' written as CheckQty '0012' with Flag '3'. pintChkFlag defaults to 0, so no timestamps
        ' change. A failure here returns -1 although the PACKAP rows are already inserted.
        If fSetPlan("3", gstrctPLDispData.intTotalCnt) = -1 Then
            Exit Function
        End If

        fMakePackAP = 1
        Exit Function

    End Function

    '******************************************************************************************
    '   Function Name   : wfSearchSPM
    '   Function Summary: 
    '   Return Value    : Success/Failure
    '   Remark          : SPM,SUBSPMよりデータ作成
    '******************************************************************************************
    Private Function wfSearchSPM(ByVal pstrctPLAN As modConstMakeAP.STRCT_KEY_AICCASE,
                                ByRef pstrctSPM As modConstMakeAP.STRCT_KEY_SPM2,
                                ByRef pstrctPackPlan() As modConstMakeAP.STRCT_KEY_PACKPLAN_PL,
                                ByRef pstrctPACKAP() As modConstMakeAP.STRCT_PACKAP_DATA) As Integer

        Dim intSPMCnt As Integer
        ' Both counters start at zero, so each call rebuilds the ByRef arrays from index 0 rather
        ' than appending to them.
        Dim intPackAPCnt As Integer
        Dim intPackPlanCnt As Integer
        ' CartonFrom and CartonTo as numbers; CartonFrom 0 selects the part branch, and any other
        ' value selects the carton range.
        Dim LngCartonFrom As Long
        Dim LngCartonTo As Long
        Dim LngInz As Long
        Dim LngSetDaisu As Long
        Dim strQuery As String
        Dim LctnFlg As Integer
        Dim dtPalLctn As STRCT_KEY_PALLCTN
        Dim dtPicsec2 As STRCT_KEY_PICSEC2

        intSPMCnt = -1
        LctnFlg = -1

        ' strKeyAllSPM/strKeyAllValueSPM hold the fourteen-column SPM key.
        ' strKeySPM/strKeyValueSPM hold the twelve-column SUBSPM key, whose four part values are
        ' filled from each part row before its lookup.
        Dim strKeyAllSPM(13) As String
        Dim strKeyAllValueSPM(13) As String
        Dim strKeySPM(11) As String
        Dim strKeyValueSPM(11) As String

        wfSearchSPM = -1

        strKeyAllSPM(0) = "YYYYMMDD"
        strKeyAllSPM(1) = "PicsType"
        strKeyAllSPM(2) = "CstmId"
        strKeyAllSPM(3) = "CstmCode"
        strKeyAllSPM(4) = "Msc"
        strKeyAllSPM(5) = "Pnt"
        strKeyAllSPM(6) = "Trm"
        strKeyAllSPM(7) = "Gr"
        strKeyAllSPM(8) = "CartonFrom"
        strKeyAllSPM(9) = "CartonTo"
        strKeyAllSPM(10) = "PartNo"
        strKeyAllSPM(11) = "PartID"
        strKeyAllSPM(12) = "PartCL"
        strKeyAllSPM(13) = "PartZnc"
        ' The date is the SPM_YYYYMMDD stored by fSearchPlan. The case fields come from
        ' pstrctPLAN, a ByVal copy of the case, while the customer fields come from gstrctKDHT.
        strKeyAllValueSPM(0) = gstrctAlratraCase.SPM_YYYYMMDD
        strKeyAllValueSPM(1) = gstrctKDHT.strPackType
        strKeyAllValueSPM(2) = gstrctKDHT.strCstmid
        strKeyAllValueSPM(3) = gstrctKDHT.strCstmCode
        strKeyAllValueSPM(4) = pstrctPLAN.Msc
        strKeyAllValueSPM(5) = pstrctPLAN.Pnt
        strKeyAllValueSPM(6) = pstrctPLAN.Trm
        strKeyAllValueSPM(7) = pstrctPLAN.Gr
        ' The carton and part columns are sent as blanks of their field widths: 5, 5, 10, 2, 2 and
        ' 1 characters.
        strKeyAllValueSPM(8) = Space(5)
        strKeyAllValueSPM(9) = Space(5)
        strKeyAllValueSPM(10) = Space(10)
        strKeyAllValueSPM(11) = Space(2)
        strKeyAllValueSPM(12) = Space(2)
        strKeyAllValueSPM(13) = Space(1)


        strKeySPM(0) = "YYYYMMDD"
        strKeySPM(1) = "PicsType"
        strKeySPM(2) = "CstmId"
        strKeySPM(3) = "CstmCode"
        strKeySPM(4) = "Msc"
        strKeySPM(5) = "Pnt"
        strKeySPM(6) = "Trm"
        strKeySPM(7) = "Gr"
        strKeySPM(8) = "PartNo"
        strKeySPM(9) = "PartCL"
        strKeySPM(10) = "PartZnc"
        strKeySPM(11) = "PartID"
        ' Only the first eight SUBSPM values are set here; the part values at indexes 8 to 11 are
        ' filled per part row.
        strKeyValueSPM(0) = gstrctAlratraCase.SPM_YYYYMMDD
        strKeyValueSPM(1) = gstrctKDHT.strPackType
        strKeyValueSPM(2) = gstrctKDHT.strCstmid
        strKeyValueSPM(3) = gstrctKDHT.strCstmCode
        strKeyValueSPM(4) = pstrctPLAN.Msc
        strKeyValueSPM(5) = pstrctPLAN.Pnt
        strKeyValueSPM(6) = pstrctPLAN.Trm
        strKeyValueSPM(7) = pstrctPLAN.Gr

        Try

            strQuery = ""
            strQuery = strKeyAllSPM(0) & " = '" & strKeyAllValueSPM(0) & "'"            'SPMの検索
            strQuery = strQuery & " and " & strKeyAllSPM(1) & " = '" & strKeyAllValueSPM(1) & "'"
            strQuery = strQuery & " and " & strKeyAllSPM(2) & " = '" & strKeyAllValueSPM(2) & "'"
            strQuery = strQuery & " and " & strKeyAllSPM(3) & " = '" & strKeyAllValueSPM(3) & "'"
            strQuery = strQuery & " and " & strKeyAllSPM(4) & " = '" & strKeyAllValueSPM(4) & "'"
            strQuery = strQuery & " and " & strKeyAllSPM(5) & " = '" & strKeyAllValueSPM(5) & "'"
            strQuery = strQuery & " and " & strKeyAllSPM(6) & " = '" & strKeyAllValueSPM(6) & "'"
            strQuery = strQuery & " and " & strKeyAllSPM(7) & " = '" & strKeyAllValueSPM(7) & "'"
            strQuery = strQuery & " and " & strKeyAllSPM(8) & " = '" & strKeyAllValueSPM(8) & "'"
            strQuery = strQuery & " and " & strKeyAllSPM(9) & " = '" & strKeyAllValueSPM(9) & "'"
            strQuery = strQuery & " and " & strKeyAllSPM(10) & " = '" & strKeyAllValueSPM(10) & "'"
            strQuery = strQuery & " and " & strKeyAllSPM(11) & " = '" & strKeyAllValueSPM(11) & "'"
            strQuery = strQuery & " and " & strKeyAllSPM(12) & " = '" & strKeyAllValueSPM(12) & "'"
            strQuery = strQuery & " and " & strKeyAllSPM(13) & " = '" & strKeyAllValueSPM(13) & "'"

            ' The SPM rows are kept in a local list because the lookups made inside the loop
            ' (SUBSPM, sections, pallet location) all replace the shared tmpStr.
            Dim lstSPM As List(Of Dictionary(Of String, String)) = dbClient.Query("SELECT * FROM SPM WHERE " & strQuery)

            Dim workDictSPM As New Dictionary(Of String, String)
            Dim ValueSPM As String
            Dim dbYYYYMMDD As String
            Dim dbPicsType As String
            Dim dbCstmId As String
            Dim dbCstmCode As String
            Dim dbMsc As String
            Dim dbPnt As String
            Dim dbTrm As String
            Dim dbGr As String
            Dim dbCartonFrom As String
            Dim dbCartonTo As String
            Dim dbPartNo As String
            Dim dbPartCL As String
            Dim dbPartZnc As String
            Dim dbPartID As String
            Dim dbCenterCode As String
            Dim dbInz As String
            Dim dbSetDaisu As String
            Dim dbCartonTume As String
            Dim dbCartonType As String
            Dim dbHosoYou As String
            Dim dbHosoTan As String
            Dim dbHosoZai As String
            Dim dbPartName As String
            Dim dbLocation As String
            Dim dbBhk As String
            Dim strCtnFrom As String
            Dim strCtnTo As String

            ' Every field starts empty, so a column missing from a row yields an empty string. The
            ' fields are not reset between rows, however, so a column missing from a later row
            ' keeps the earlier row's value.
            dbYYYYMMDD = "" : dbPicsType = "" : dbCstmId = "" : dbCstmCode = ""
            dbMsc = "" : dbPnt = "" : dbTrm = "" : dbGr = ""
            dbCartonFrom = "" : dbCartonTo = "" : dbPartNo = "" : dbPartCL = ""
            dbPartZnc = "" : dbPartID = "" : dbCenterCode = "" : dbInz = ""
            dbSetDaisu = "" : dbCartonTume = "" : dbCartonType = "" : dbHosoYou = ""
            dbHosoTan = "" : dbHosoZai = "" : dbPartName = "" : dbLocation = ""
            dbBhk = "" : strCtnFrom = "" : strCtnTo = ""


            ' intSPMCnt indexes lstSPM. An empty result skips the loop and returns 0, which
            ' fMakePackAP passes on to its caller.
            intSPMCnt = 0
            If lstSPM.Count > 0 Then
                While 1 = 1

                    ' The row's columns are copied into the db* locals; CartonFrom and CartonTo
                    ' are read twice, into dbCarton* for the numeric range and into strCtn*.
                    workDictSPM = lstSPM.Item(intSPMCnt)

                    If workDictSPM.TryGetValue(strKeyAllSPM(0), ValueSPM) Then
                        dbYYYYMMDD = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue(strKeyAllSPM(1), ValueSPM) Then
                        dbPicsType = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue(strKeyAllSPM(2), ValueSPM) Then
                        dbCstmId = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue(strKeyAllSPM(3), ValueSPM) Then
                        dbCstmCode = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue(strKeyAllSPM(4), ValueSPM) Then
                        dbMsc = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue(strKeyAllSPM(5), ValueSPM) Then
                        dbPnt = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue(strKeyAllSPM(6), ValueSPM) Then
                        dbTrm = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue(strKeyAllSPM(7), ValueSPM) Then
                        dbGr = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue(strKeyAllSPM(8), ValueSPM) Then
                        dbCartonFrom = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue(strKeyAllSPM(9), ValueSPM) Then
                        dbCartonTo = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("PartNo", ValueSPM) Then
                        dbPartNo = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("PartCL", ValueSPM) Then
                        dbPartCL = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("PartZnc", ValueSPM) Then
                        dbPartZnc = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("PartID", ValueSPM) Then
                        dbPartID = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("CenterCode", ValueSPM) Then
                        dbCenterCode = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("Inz", ValueSPM) Then
                        dbInz = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("SetDaisu", ValueSPM) Then
                        dbSetDaisu = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("CartonTume", ValueSPM) Then
                        dbCartonTume = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("CartonType", ValueSPM) Then
                        dbCartonType = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("HosoYou", ValueSPM) Then
                        dbHosoYou = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("HosoTan", ValueSPM) Then
                        dbHosoTan = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("HosoZai", ValueSPM) Then
                        dbHosoZai = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("PartName", ValueSPM) Then
                        dbPartName = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("Location", ValueSPM) Then
                        dbLocation = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("Bhk", ValueSPM) Then
                        dbBhk = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("CartonFrom", ValueSPM) Then
                        strCtnFrom = RTrim(ValueSPM)
                    End If
                    If workDictSPM.TryGetValue("CartonTo", ValueSPM) Then
                        strCtnTo = RTrim(ValueSPM)
                    End If
                    '計画した順に並んでいるので変わった時にエラーとする
                    If RTrim(strKeyAllValueSPM(0)) = RTrim(dbYYYYMMDD) And _
                       RTrim(strKeyAllValueSPM(1)) = RTrim(dbPicsType) And _
                       RTrim(strKeyAllValueSPM(2)) = RTrim(dbCstmId) And _
                       RTrim(strKeyAllValueSPM(3)) = RTrim(dbCstmCode) And _
                       RTrim(strKeyAllValueSPM(4)) = RTrim(dbMsc) And _
                       RTrim(strKeyAllValueSPM(5)) = RTrim(dbPnt) And _
                       RTrim(strKeyAllValueSPM(6)) = RTrim(dbTrm) And _
                       RTrim(strKeyAllValueSPM(7)) = RTrim(dbGr) Then

                        ' CLng accepts leading zeros, so '00003' becomes 3. An empty or
                        ' non-numeric carton value raises an exception, which the Catch below
                        ' turns into a -1 result. The comparisons above use And rather than
                        ' AndAlso, so every one of them is evaluated.
                        LngCartonFrom = CLng(dbCartonFrom)
                        LngCartonTo = CLng(dbCartonTo)
                        'CartonNoが000の時
                        If LngCartonFrom = 0 Then
                            ' A CartonFrom of 0 marks a part row instead of a carton range. Its
                            ' PartNo, PartCL, PartZnc and PartID are padded to 10, 2, 1 and 2
                            ' characters to complete the SUBSPM key.
                            strKeyValueSPM(8) = RTrim(dbPartNo).PadRight(10)
                            strKeyValueSPM(9) = RTrim(dbPartCL).PadRight(2)
                            strKeyValueSPM(10) = RTrim(dbPartZnc).PadRight(1)
                            strKeyValueSPM(11) = RTrim(dbPartID).PadRight(2)

                            strQuery = ""
                            strQuery = strKeySPM(0) & " = '" & strKeyAllValueSPM(0) & "'"            'SUBSPMの検索
                            strQuery = strQuery & " and " & strKeySPM(1) & " = '" & strKeyAllValueSPM(1) & "'"
                            strQuery = strQuery & " and " & strKeySPM(2) & " = '" & strKeyAllValueSPM(2) & "'"
                            strQuery = strQuery & " and " & strKeySPM(3) & " = '" & strKeyAllValueSPM(3) & "'"
                            strQuery = strQuery & " and " & strKeySPM(4) & " = '" & strKeyAllValueSPM(4) & "'"
                            strQuery = strQuery & " and " & strKeySPM(5) & " = '" & strKeyAllValueSPM(5) & "'"
                            strQuery = strQuery & " and " & strKeySPM(6) & " = '" & strKeyAllValueSPM(6) & "'"
                            strQuery = strQuery & " and " & strKeySPM(7) & " = '" & strKeyAllValueSPM(7) & "'"
                            strQuery = strQuery & " and " & strKeySPM(8) & " = '" & strKeyValueSPM(8) & "'"
                            strQuery = strQuery & " and " & strKeySPM(9) & " = '" & strKeyValueSPM(9) & "'"
                            strQuery = strQuery & " and " & strKeySPM(10) & " = '" & strKeyValueSPM(10) & "'"
                            strQuery = strQuery & " and " & strKeySPM(11) & " = '" & strKeyValueSPM(11) & "'"

                            ' The first SUBSPM row, when one exists, supplies the part plan;
                            ' without one, the SPM row itself supplies it.
                            tmpStr = dbClient.Query("SELECT * FROM SUBSPM WHERE " & strQuery)

                            Dim workDictSPMS As New Dictionary(Of String, String)
                            Dim ValueSPMS As String
                            Dim subYYYYMMDD As String
                            Dim subMsc As String
                            Dim subPnt As String
                            Dim subTrm As String
                            Dim subGr As String
                            Dim subCartonFrom As String
                            Dim subPartNo As String
                            Dim subPartCL As String
                            Dim subPartZnc As String
                            Dim subCenterCode As String
                            Dim subInz As String
                            Dim subSetDaisu As String
                            Dim subCartonTume As String
                            Dim subCartonType As String
                            Dim subHosoYou As String
                            Dim subHosoTan As String
                            Dim subHosoZai As String
                            Dim subPartID As String
                            Dim subPartName As String
                            Dim subLocation As String

                            subYYYYMMDD = "" : subMsc = "" : subPnt = "" : subTrm = ""
                            subGr = "" : subCartonFrom = "" : subPartNo = "" : subPartCL = ""
                            subPartZnc = "" : subCenterCode = "" : subInz = "" : subSetDaisu = ""
                            subCartonTume = "" : subCartonType = "" : subHosoYou = "" : subHosoTan = ""
                            subHosoZai = "" : subPartID = "" : subPartName = "" : subLocation = ""

                            ' ReDim Preserve grows the part plan array by one slot and keeps
                            ' earlier entries, before either branch fills the new slot.
                            ReDim Preserve pstrctPackPlan(intPackPlanCnt)
                            If tmpStr.Count > 0 Then

                                workDictSPMS = tmpStr.Item(0)

                                If workDictSPMS.TryGetValue("YYYYMMDD", ValueSPMS) Then
                                    subYYYYMMDD = RTrim(ValueSPMS)                                   'SUBSPM取得処理
                                End If
                                If workDictSPMS.TryGetValue("Msc", ValueSPMS) Then
                                    subMsc = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("Pnt", ValueSPMS) Then
                                    subPnt = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("Trm", ValueSPMS) Then
                                    subTrm = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("Gr", ValueSPMS) Then
                                    subGr = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("CartonFrom", ValueSPMS) Then
                                    subCartonFrom = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("PartNo", ValueSPMS) Then
                                    subPartNo = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("PartCL", ValueSPMS) Then
                                    subPartCL = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("PartZnc", ValueSPMS) Then
                                    subPartZnc = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("CenterCode", ValueSPMS) Then
                                    subCenterCode = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("Inz", ValueSPMS) Then
                                    subInz = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("SetDaisu", ValueSPMS) Then
                                    subSetDaisu = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("CartonTume", ValueSPMS) Then
                                    subCartonTume = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("CartonType", ValueSPMS) Then
                                    subCartonType = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("HosoYou", ValueSPMS) Then
                                    subHosoYou = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("HosoTan", ValueSPMS) Then
                                    subHosoTan = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("HosoZai", ValueSPMS) Then
                                    subHosoZai = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("PartID", ValueSPMS) Then
                                    subPartID = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("PartName", ValueSPMS) Then
                                    subPartName = RTrim(ValueSPMS)
                                End If
                                If workDictSPMS.TryGetValue("Location", ValueSPMS) Then
                                    subLocation = RTrim(ValueSPMS)
                                End If

                                'StrctPackPlanへセット
                                pstrctPackPlan(intPackPlanCnt).Product = subYYYYMMDD                       '製品コード         Product
                                ' Alratra is Msc, Pnt and Trm padded to 7, 3 and 3 characters, 13
                                ' in all; a Msc of 'AB12' occupies 'AB12' plus three blanks.
                                pstrctPackPlan(intPackPlanCnt).Alratra = RTrim(subMsc).PadRight(7, " ") _
                                                              & RTrim(subPnt).PadRight(3, " ") _
                                                              & RTrim(subTrm).PadRight(3, " ")        'Aic製品コード Alratra
                                ' CaseNo joins the case Lot, the SUBSPM Gr padded to two
                                ' characters and the case Seq.
                                pstrctPackPlan(intPackPlanCnt).CaseNo = gstrctAlratraCase.Lot _
                                    & RTrim(subGr).PadRight(2, " ") & gstrctAlratraCase.Seq              'AlratraCase番号   Casen
                                ' An entry built from SUBSPM keeps the SUBSPM CartonFrom as its
                                ' carton number. Because its SPM_ItemInID is B, wfSearchPackPlan
                                ' copies this number into each PACKAP entry made from it.
                                pstrctPackPlan(intPackPlanCnt).CartonNo = subCartonFrom                 'Carton番号    Cartonn
                                pstrctPackPlan(intPackPlanCnt).ItemID = "P"                                            'アイテム区分  Itemid
                                ' ItemCode and SPM_ItemInCode are both PartNo(10), PartCL(2) and
                                ' PartZnc(1), 13 characters. wfSearchPackPlan matches the PACKPLAN
                                ' ItemCode against SPM_ItemInCode after trimming.
                                pstrctPackPlan(intPackPlanCnt).ItemCode = RTrim(subPartNo).PadRight(10, " ") _
                                                                   & RTrim(subPartCL).PadRight(2, " ") _
                                                                   & RTrim(subPartZnc).PadRight(1, " ")             'アイテムコード Itemcode
                                pstrctPackPlan(intPackPlanCnt).CenterCode = RTrim(subCenterCode).PadRight(5, " ")            'センターコード CenterC
                                ' A non-numeric Inz or SetDaisu counts as 1 in the case quantity.
                                ' Inz 12 with SetDaisu 2 gives SPM_CaseQty '00024', and a blank
                                ' Inz with SetDaisu 3 gives '00003'.
                                If IsNumeric(subInz) Then
                                    LngInz = CLng(subInz)
                                Else
                                    LngInz = 1
                                End If
                                If IsNumeric(subSetDaisu) Then
                                    LngSetDaisu = CLng(subSetDaisu)
                                Else
                                    LngSetDaisu = 1
                                End If

                                ' Tume is the total that the BunkatuJ values of this plan's
                                ' matching PACKPLAN rows must reach in wfSearchPackPlan; a
                                ' non-numeric CartonTume counts as 0.
                                If IsNumeric(subCartonTume) Then
                                    pstrctPackPlan(intPackPlanCnt).Tume = CLng(subCartonTume)       'CartonTume
                                Else
                                    pstrctPackPlan(intPackPlanCnt).Tume = 0
                                End If
                                pstrctPackPlan(intPackPlanCnt).SPM_PicsType = gstrctKDHT.strPackType
                                pstrctPackPlan(intPackPlanCnt).SPM_CstmId = gstrctKDHT.strCstmid
                                pstrctPackPlan(intPackPlanCnt).SPM_CstmCode = gstrctKDHT.strCstmCode
                                ' ItemInID B marks an entry built from SUBSPM. fSetPackAP treats B
                                ' entries like carton 00000 entries and writes their part and
                                ' serial fields.
                                pstrctPackPlan(intPackPlanCnt).SPM_ItemInID = "B"
                                pstrctPackPlan(intPackPlanCnt).SPM_ItemInCode = RTrim(subPartNo).PadRight(10, " ") _
                                                                         & RTrim(subPartCL).PadRight(2, " ") _
                                                                         & RTrim(subPartZnc).PadRight(1, " ")
                                pstrctPackPlan(intPackPlanCnt).SPM_ItemInCodeDisp = fDispItemChg(DispItemChg.ToLorvitra, pstrctPackPlan(intPackPlanCnt).SPM_ItemInCode)
                                ' PackQtyP is the trimmed CartonTume zero-padded to five
                                ' characters, kept as text even when it is not numeric.
                                pstrctPackPlan(intPackPlanCnt).SPM_PackQtyP = RTrim(subCartonTume).PadLeft(5, "0")

                                pstrctPackPlan(intPackPlanCnt).SPM_CaseQty = CStr(LngInz * LngSetDaisu).PadLeft(5, "0")
                                pstrctPackPlan(intPackPlanCnt).SPM_CartonType = RTrim(subCartonType).PadRight(3, " ")
                                pstrctPackPlan(intPackPlanCnt).SPM_HosoYou = RTrim(subHosoYou).PadRight(2, " ")
                                ' HosoTan is zero-padded on the left while the other packing
                                ' fields are blank-padded on the right. SPM_Inz keeps the raw Inz
                                ' text, blank-padded, rather than the numeric fallback of 1.
                                pstrctPackPlan(intPackPlanCnt).SPM_HosoTan = RTrim(subHosoTan).PadLeft(5, "0")
                                pstrctPackPlan(intPackPlanCnt).SPM_HosoZai = RTrim(subHosoZai).PadRight(3, " ")
                                pstrctPackPlan(intPackPlanCnt).SPM_Inz = RTrim(subInz).PadRight(5, " ")
                                ' SPM_SetDaisu uses the numeric value, so a blank SetDaisu becomes
                                ' '001'.
                                pstrctPackPlan(intPackPlanCnt).SPM_SetDaisu = CStr(LngSetDaisu).PadLeft(3, "0")

                                pstrctPackPlan(intPackPlanCnt).SPM_PartID = RTrim(subPartID).PadRight(2, " ")
                                pstrctPackPlan(intPackPlanCnt).SPM_PartName = RTrim(subPartName).PadRight(20, " ")

                                ' The section lookup keys on the center code stored by
                                ' fSearchPlan, the case line and the part's trimmed Location.
                                dtPicsec2.CenterCode = gstrctKDPL.strCenterCode
                                dtPicsec2.Line = gstrctAlratraCase.Line
                                dtPicsec2.StartLocation = RTrim(subLocation)

                                ' fSearchSection2 writes SectionID and SectionCode into this ByRef
                                ' entry. Any result other than 1 (no PICKSEC2 row, a location out
                                ' of range, or an error) aborts with -1 and leaves the arrays
                                ' partly built.
                                If fSearchSection2(pstrctPackPlan(intPackPlanCnt), dtPicsec2) <> 1 Then
                                    Exit Function
                                End If
                            Else
                                'StrctPackPlanへセット
                                pstrctPackPlan(intPackPlanCnt).Product = dbYYYYMMDD                       '製品コード         Product
                                pstrctPackPlan(intPackPlanCnt).Alratra = RTrim(dbMsc).PadRight(7, " ") _
                                                              & RTrim(dbPnt).PadRight(3, " ") _
                                                              & RTrim(dbTrm).PadRight(3, " ")        'Aic製品コード Alratra
                                pstrctPackPlan(intPackPlanCnt).CaseNo = gstrctAlratraCase.Lot _
                                    & RTrim(dbGr).PadRight(2, " ") & gstrctAlratraCase.Seq              'AlratraCase番号   Casen
                                ' For C entries, wfSearchPackPlan takes the carton number from
                                ' each PACKPLAN row instead, and its query keys that column as
                                ' 00000.
                                pstrctPackPlan(intPackPlanCnt).CartonNo = "00000"                 'Carton番号    Cartonn
                                pstrctPackPlan(intPackPlanCnt).ItemID = "P"                                            'アイテム区分  Itemid
                                pstrctPackPlan(intPackPlanCnt).ItemCode = RTrim(dbPartNo).PadRight(10, " ") _
                                                                   & RTrim(dbPartCL).PadRight(2, " ") _
                                                                   & RTrim(dbPartZnc).PadRight(1, " ")             'アイテムコード Itemcode
                                pstrctPackPlan(intPackPlanCnt).CenterCode = RTrim(dbCenterCode).PadRight(5, " ")            'センターコード CenterC
                                If IsNumeric(dbInz) Then
                                    LngInz = CLng(dbInz)
                                Else
                                    LngInz = 1
                                End If
                                If IsNumeric(dbSetDaisu) Then
                                    LngSetDaisu = CLng(dbSetDaisu)
                                Else
                                    LngSetDaisu = 1
                                End If

                                If IsNumeric(dbCartonTume) Then
                                    pstrctPackPlan(intPackPlanCnt).Tume = CLng(dbCartonTume)
                                Else
                                    pstrctPackPlan(intPackPlanCnt).Tume = 0
                                End If
                                pstrctPackPlan(intPackPlanCnt).SPM_PicsType = gstrctKDHT.strPackType
                                pstrctPackPlan(intPackPlanCnt).SPM_CstmId = gstrctKDHT.strCstmid
                                pstrctPackPlan(intPackPlanCnt).SPM_CstmCode = gstrctKDHT.strCstmCode
                                pstrctPackPlan(intPackPlanCnt).SPM_ItemInID = "C"
                                pstrctPackPlan(intPackPlanCnt).SPM_ItemInCode = RTrim(dbPartNo).PadRight(10, " ") _
                                                                         & RTrim(dbPartCL).PadRight(2, " ") _
                                                                         & RTrim(dbPartZnc).PadRight(1, " ")
                                pstrctPackPlan(intPackPlanCnt).SPM_ItemInCodeDisp = fDispItemChg(DispItemChg.ToLorvitra, pstrctPackPlan(intPackPlanCnt).SPM_ItemInCode)
                                pstrctPackPlan(intPackPlanCnt).SPM_PackQtyP = RTrim(dbCartonTume).PadLeft(5, "0")

                                pstrctPackPlan(intPackPlanCnt).SPM_CaseQty = CStr(LngInz * LngSetDaisu).PadLeft(5, "0")
                                pstrctPackPlan(intPackPlanCnt).SPM_CartonType = RTrim(dbCartonType).PadRight(3, " ")
                                pstrctPackPlan(intPackPlanCnt).SPM_HosoYou = RTrim(dbHosoYou).PadRight(2, " ")
                                pstrctPackPlan(intPackPlanCnt).SPM_HosoTan = RTrim(dbHosoTan).PadLeft(5, "0")
                                pstrctPackPlan(intPackPlanCnt).SPM_HosoZai = RTrim(dbHosoZai).PadRight(3, " ")
                                pstrctPackPlan(intPackPlanCnt).SPM_Inz = RTrim(dbInz).PadRight(5, " ")
                                pstrctPackPlan(intPackPlanCnt).SPM_SetDaisu = CStr(LngSetDaisu).PadLeft(3, "0")

                                pstrctPackPlan(intPackPlanCnt).SPM_PartID = RTrim(dbPartID).PadRight(2, " ")
                                pstrctPackPlan(intPackPlanCnt).SPM_PartName = RTrim(dbPartName).PadRight(20, " ")

                                dtPicsec2.CenterCode = gstrctKDPL.strCenterCode
                                dtPicsec2.Line = gstrctAlratraCase.Line
                                dtPicsec2.StartLocation = RTrim(dbLocation)

                                ' The SPM-based part plan needs a section as well; the same abort
                                ' rule applies.
                                If fSearchSection2(pstrctPackPlan(intPackPlanCnt), dtPicsec2) <> 1 Then
                                    Exit Function
                                End If

                                LctnFlg = -1
                            End If
                            ' The count advances in both branches, so each part row adds exactly
                            ' one plan entry.
                            intPackPlanCnt = intPackPlanCnt + 1
                        Else
                            If RTrim(strKeyAllValueSPM(0)) = RTrim(dbYYYYMMDD) And _
                               RTrim(strKeyAllValueSPM(1)) = RTrim(dbPicsType) And _
                               RTrim(strKeyAllValueSPM(2)) = RTrim(dbCstmId) And _
                               RTrim(strKeyAllValueSPM(3)) = RTrim(dbCstmCode) And _
                               RTrim(strKeyAllValueSPM(4)) = RTrim(dbMsc) And _
                               RTrim(strKeyAllValueSPM(5)) = RTrim(dbPnt) And _
                               RTrim(strKeyAllValueSPM(6)) = RTrim(dbTrm) And _
                               RTrim(strKeyAllValueSPM(7)) = RTrim(dbGr) Then

                                ' A non-zero CartonFrom gives one PACKAP entry per carton number
                                ' from CartonFrom to CartonTo inclusive, so 3 to 5 gives '00003',
                                ' '00004' and '00005'. When CartonTo is below CartonFrom, no entry
                                ' is made.
                                For lngCarton As Long = LngCartonFrom To LngCartonTo

                                    ' Each slot is added with ReDim Preserve and reset through
                                    ' initialize before its fields are set.
                                    ReDim Preserve pstrctPACKAP(intPackAPCnt)
                                    pstrctPACKAP(intPackAPCnt).initialize()
                                    With pstrctPACKAP(intPackAPCnt)
                                        .PicsType = gstrctKDHT.strPackType
                                        .Cstmid = gstrctKDHT.strCstmid
                                        .CstmCode = gstrctKDHT.strCstmCode

                                        ' Carton entries take Msc, Pnt and Trm from
                                        ' gstrctAlratraCase and always count one case and one
                                        ' pack.
                                        .Msc = gstrctAlratraCase.Msc
                                        .PNT = gstrctAlratraCase.Pnt
                                        .Trm = gstrctAlratraCase.Trm
                                        .CartonNo = CStr(lngCarton).PadLeft(5, "0")
                                        .Bhk = RTrim(dbBhk)
                                        .CenterCode = RTrim(dbCenterCode)
                                        .CartonType = RTrim(dbCartonType)
                                        .HosoYou = RTrim(dbHosoYou).PadRight(2, " ")
                                        .HosoTan = RTrim(dbHosoTan).PadLeft(5, "0")
                                        .HosoZai = RTrim(dbHosoZai).PadRight(3, " ")
                                        .Inz = RTrim(dbInz).PadRight(5, " ")
                                        .CaseQty = "00001"
                                        .PackQtyP = "00001"
                                        ' A blank TempSerial, ItemInID C and blank item codes make
                                        ' fSetPackAP write blank part and serial columns for these
                                        ' rows. For a range starting above zero, their carton
                                        ' number is never 00000.
                                        .TempSerial = Space(5)
                                        .ItemInID = "C"
                                        .ItemInCode = Space(30)
                                        .ItemInCodeDisp = Space(30)

                                        dtPicsec2.CenterCode = gstrctKDPL.strCenterCode
                                        dtPicsec2.Line = gstrctAlratraCase.Line
                                        dtPicsec2.StartLocation = RTrim(dbLocation)

                                        ' SetDaisu is recomputed for each carton with the same
                                        ' fallback of 1 and stored as three digits, such as '002'.
                                        If IsNumeric(dbSetDaisu) Then
                                            LngSetDaisu = CLng(dbSetDaisu)
                                        Else
                                            LngSetDaisu = 1
                                        End If

                                        .SetDaisu = CStr(LngSetDaisu).PadLeft(3, "0")

                                        ' fSearchSection writes SectionID and SectionCode into
                                        ' this entry; any result other than 1 aborts with -1.
                                        If fSearchSection(pstrctPACKAP(intPackAPCnt), dtPicsec2) <> 1 Then
                                            Exit Function
                                        End If

                                        dtPalLctn.YYYYMMDD = gstrctAlratraCase.YYYYMMDD                         'Plan未ScanのSPMを該当Palletの棚番にする。
                                        dtPalLctn.Msc = gstrctAlratraCase.Msc
                                        dtPalLctn.Gr = gstrctAlratraCase.Gr
                                        dtPalLctn.CartonNo = .CartonNo

                                        ' Only -1 aborts. A carton with no PLTLCTN row gets 0 and
                                        ' keeps an empty PalLctn.
                                        If fSearchPalLctn(pstrctPACKAP(intPackAPCnt), dtPalLctn) = -1 Then
                                            Exit Function
                                        End If
                                    End With

                                    ' Each carton entry adds one to intNumOfScan, which
                                    ' fMakePackAP later combines with intNumOfPkg.
                                    gstrctPLDispHead.intNumOfScan = gstrctPLDispHead.intNumOfScan + 1
                                    intPackAPCnt = intPackAPCnt + 1

                                Next

                            End If

                        End If                   'キーが変わった時
                    Else     'キーが変わった時
                        ' The first row whose trimmed date, pack type, customer or case fields
                        ' differ from the requested ones ends the loop, so only the leading run of
                        ' matching rows is processed. The result is still 1 for the rows handled
                        ' before it.
                        Exit While
                    End If

                    intSPMCnt = intSPMCnt + 1
                    ' The loop also ends after the last row; either way, reaching the end without
                    ' an abort gives 1.
                    If lstSPM.Count = intSPMCnt Then
                        Exit While
                    End If

                End While
            Else
                ' 0 tells fMakePackAP that the case has no SPM rows.
                wfSearchSPM = 0
                Exit Function
            End If
            wfSearchSPM = 1

        Catch ex As Exception
            ' Errors are logged under a fixed program name instead of gAppName, and the function
            ' returns -1.
            sErrLog("KDPL1000", "wfSearchSPM",
                           ex.ToString)
            Exit Function
        End Try


    End Function

    '******************************************************************************************
    '   Function Name   : wfSearchPackPlan
    '   Function Summary: 
    '   Return Value    : Success/Failure
    '   Remark          : PackPlanよりデータ作成
    '******************************************************************************************
    Private Function wfSearchPackPlan(ByVal pstrctPackPlan() As modConstMakeAP.STRCT_KEY_PACKPLAN_PL,
                                      ByRef pstrctPackAP() As modConstMakeAP.STRCT_PACKAP_DATA) As Integer

        ' intrec is the read position in the PACKPLAN result. It is not reset between part plans,
        ' so each plan resumes at the row where the previous one stopped.
        Dim intrec As Integer
        Dim intPackPlanCnt As Integer
        Dim intPackAPCnt As Integer
        Dim strKor As String
        Dim strARP As String
        Dim strRecord As String
        Dim dbPicsType As String
        Dim dbCstmId As String
        Dim dbCstmCode As String
        Dim dbCenterCode As String
        Dim dbDate As String
        Dim dbLine As String
        Dim dbAlratra As String
        Dim dbCaseNo As String
        Dim dbCartonNo As String
        Dim dbItemID As String
        Dim dbItemCode As String
        Dim dbMsc As String
        Dim dbPnt As String
        Dim dbTrm As String
        Dim dbCartonFrom As String
        Dim dbPartID As String
        Dim dbCItemCode As String
        Dim dbLctn As String
        Dim dbDisplayItem As String
        Dim dbBunkatuJ As String
        Dim intSerial As Integer
        ' Running BunkatuJ total for the current part plan; it is checked against the plan's Tume
        ' and reset to 0 after a match.
        Dim tmpLng As Long
        Dim strKey(12) As String
        Dim strKeyValue(12) As String
        Dim strDelPlanChk As String


        ' strKor and strARP join the case fields as stored in gstrctAlratraCase, without extra
        ' padding, to form the Alratra and CaseNo key values.
        strKor = gstrctAlratraCase.Msc & gstrctAlratraCase.Pnt & gstrctAlratraCase.Trm
        strARP = gstrctAlratraCase.Lot & gstrctAlratraCase.Gr & gstrctAlratraCase.Seq
        ' Results: 1 when every part plan's BunkatuJ total equals its Tume; -2 at the first plan
        ' whose total differs; -1 when PACKPLAN returns no rows.
        wfSearchPackPlan = -1
        strKey(0) = "PicsType" : strKey(1) = "Cstmid" : strKey(2) = "CstmCode" : strKey(3) = "CenterCode"
        strKey(4) = "Date" : strKey(5) = "Line" : strKey(6) = "Alratra" : strKey(7) = "CaseNo" : strKey(8) = "CartonNo"
        strKey(9) = "ItemID" : strKey(10) = "ItemCode" : strKey(11) = "SerialNo"
        strKey(12) = "TempSerial"

        ' The key uses the plan date YYYYMMDDS and the center code stored by fSearchPlan. Carton
        ' 00000 and blanks of the item, serial and temp-serial widths complete it.
        strKeyValue(0) = gstrctKDHT.strPackType : strKeyValue(1) = gstrctKDHT.strCstmid : strKeyValue(2) = gstrctKDHT.strCstmCode : strKeyValue(3) = gstrctKDPL.strCenterCode : strKeyValue(4) = gstrctAlratraCase.YYYYMMDDS
        strKeyValue(5) = gstrctAlratraCase.Line : strKeyValue(6) = strKor : strKeyValue(7) = strARP
        strKeyValue(8) = "00000" : strKeyValue(9) = Space(1) : strKeyValue(10) = Space(30) : strKeyValue(11) = Space(6) : strKeyValue(12) = Space(6)

        strRecord = ""
        strRecord = strKey(0) & " = '" & strKeyValue(0) & "'"
        strRecord = strRecord & " and " & strKey(1) & " = '" & strKeyValue(1) & "'"
        strRecord = strRecord & " and " & strKey(2) & " = '" & strKeyValue(2) & "'"
        strRecord = strRecord & " and " & strKey(3) & " = '" & strKeyValue(3) & "'"
        strRecord = strRecord & " and " & strKey(4) & " = '" & strKeyValue(4) & "'"
        strRecord = strRecord & " and " & strKey(5) & " = '" & strKeyValue(5) & "'"
        strRecord = strRecord & " and " & strKey(6) & " = '" & strKeyValue(6) & "'"
        strRecord = strRecord & " and " & strKey(7) & " = '" & strKeyValue(7) & "'"
        strRecord = strRecord & " and " & strKey(8) & " = '" & strKeyValue(8) & "'"
        strRecord = strRecord & " and " & strKey(9) & " = '" & strKeyValue(9) & "'"
        strRecord = strRecord & " and " & strKey(10) & " = '" & strKeyValue(10) & "'"
        strRecord = strRecord & " and " & strKey(11) & " = '" & strKeyValue(11) & "'"
        strRecord = strRecord & " and " & strKey(12) & " = '" & strKeyValue(12) & "'"

        ' All matching rows are read into tmpStr once; the loops below walk this one list for
        ' every part plan and issue no further queries.
        tmpStr = dbClient.Query("SELECT * FROM PACKPLAN WHERE " & strRecord)

        Dim workDictPack As New Dictionary(Of String, String)
        Dim ValuePack As String
        dbPicsType = "" : dbCstmId = "" : dbCstmCode = "" : dbCenterCode = ""
        dbDate = "" : dbLine = "" : dbAlratra = "" : dbCaseNo = ""
        dbCartonNo = "" : dbItemID = "" : dbItemCode = "" : dbLctn = ""
        dbPartID = "" : dbMsc = ""
        dbPnt = "" : dbTrm = "" : dbCartonFrom = ""
        dbCItemCode = "" : dbDisplayItem = "" : dbBunkatuJ = ""


        intPackPlanCnt = 0
        If tmpStr.Count > 0 Then
            intPackPlanCnt = 0
            ' New entries are appended after those wfSearchSPM already made; a Nothing array
            ' starts at index 0.
            If pstrctPackAP Is Nothing Then
                intPackAPCnt = 0
            Else
                intPackAPCnt = pstrctPackAP.Length
            End If

            ' One pass per part plan, in the order wfSearchSPM built them; the serial number
            ' restarts at 1 for each plan.
            While intPackPlanCnt < pstrctPackPlan.Length
                intSerial = 1
                While 1 = 1
                    ' The row's columns go into the db* locals. Several columns are read twice
                    ' under the same name, and the Bhk column goes into dbCartonFrom.
                    workDictPack = tmpStr.Item(intrec)

                    If workDictPack.TryGetValue(strKey(0), ValuePack) Then
                        dbPicsType = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue(strKey(1), ValuePack) Then
                        dbCstmId = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue(strKey(2), ValuePack) Then
                        dbCstmCode = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue(strKey(3), ValuePack) Then
                        dbCenterCode = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue(strKey(4), ValuePack) Then
                        dbDate = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue(strKey(5), ValuePack) Then
                        dbLine = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue(strKey(6), ValuePack) Then
                        dbAlratra = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue(strKey(7), ValuePack) Then
                        dbCaseNo = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue(strKey(8), ValuePack) Then
                        dbCartonNo = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue(strKey(9), ValuePack) Then
                        dbItemID = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue(strKey(10), ValuePack) Then
                        dbItemCode = RTrim(ValuePack)
                    End If

                    If workDictPack.TryGetValue("PartID", ValuePack) Then
                        dbPartID = RTrim(ValuePack)
                    End If

                    If workDictPack.TryGetValue("PicsType", ValuePack) Then
                        dbPicsType = RTrim(ValuePack)
                    End If

                    If workDictPack.TryGetValue("Cstmid", ValuePack) Then
                        dbCstmId = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue("CstmCode", ValuePack) Then
                        dbCstmCode = RTrim(ValuePack)
                    End If

                    If workDictPack.TryGetValue("Msc", ValuePack) Then
                        dbMsc = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue("Pnt", ValuePack) Then
                        dbPnt = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue("Trm", ValuePack) Then
                        dbTrm = RTrim(ValuePack)
                    End If

                    If workDictPack.TryGetValue("CartonNo", ValuePack) Then
                        dbCartonNo = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue("Bhk", ValuePack) Then
                        dbCartonFrom = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue("CenterCode", ValuePack) Then
                        dbCenterCode = RTrim(ValuePack)
                    End If
                    If workDictPack.TryGetValue("CItemCode", ValuePack) Then
                        dbCItemCode = RTrim(ValuePack)
                    End If

                    If workDictPack.TryGetValue("DisplayItem", ValuePack) Then
                        dbDisplayItem = RTrim(ValuePack)
                    End If

                    If workDictPack.TryGetValue("BunkatuJ", ValuePack) Then
                        dbBunkatuJ = RTrim(ValuePack)
                    End If

                    '取得したPlanのread位置までCartonFrom、To、Caseが同じなら
                    If RTrim(strKeyValue(0)) = RTrim(dbPicsType) And
                          RTrim(strKeyValue(1)) = RTrim(dbCstmId) And
                          RTrim(strKeyValue(2)) = RTrim(dbCstmCode) And
                          RTrim(strKeyValue(3)) = RTrim(dbCenterCode) And
                          RTrim(strKeyValue(4)) = RTrim(dbDate) And
                          RTrim(strKeyValue(5)) = RTrim(dbLine) And
                          RTrim(strKeyValue(6)) = RTrim(dbAlratra) And
                          RTrim(strKeyValue(7)) = RTrim(dbCaseNo) And
                          RTrim(strKeyValue(8)) = RTrim(dbCartonNo) Then

                        ' A row belongs to the current plan only when its first nine key values
                        ' match the query's and its ItemID and ItemCode match the plan's ItemID
                        ' (P) and SPM_ItemInCode. A different item or key ends the inner loop
                        ' without advancing intrec, so that row is read again as the first row for
                        ' the next plan.
                        If RTrim(pstrctPackPlan(intPackPlanCnt).ItemID) = RTrim(dbItemID) And
                              RTrim(pstrctPackPlan(intPackPlanCnt).SPM_ItemInCode) = RTrim(dbItemCode) Then
                            ' A row for the same item but another PartID is passed over: intrec
                            ' moves on, but no entry is made and nothing is added to the total.
                            If RTrim(pstrctPackPlan(intPackPlanCnt).SPM_PartID) = RTrim(dbPartID) Then

                                ' Each accepted row appends one PACKAP entry. Section, quantity,
                                ' packing and part fields come from the plan entry; the customer
                                ' fields, Msc, Pnt, Trm, center code and item codes come from the
                                ' PACKPLAN row.
                                ReDim Preserve pstrctPackAP(intPackAPCnt)
                                pstrctPackAP(intPackAPCnt).initialize()
                                pstrctPackAP(intPackAPCnt).PicsType = RTrim(dbPicsType)
                                pstrctPackAP(intPackAPCnt).Cstmid = RTrim(dbCstmId)
                                pstrctPackAP(intPackAPCnt).CstmCode = RTrim(dbCstmCode)
                                pstrctPackAP(intPackAPCnt).SectionID = pstrctPackPlan(intPackPlanCnt).SectionID
                                pstrctPackAP(intPackAPCnt).SectionCode = pstrctPackPlan(intPackPlanCnt).SectionCode
                                pstrctPackAP(intPackAPCnt).Msc = RTrim(dbMsc)
                                pstrctPackAP(intPackAPCnt).PNT = RTrim(dbPnt)
                                pstrctPackAP(intPackAPCnt).Trm = RTrim(dbTrm)

                                ' Plans built from SUBSPM (B) keep their SUBSPM carton number;
                                ' plans built from SPM take the row's own CartonNo.
                                If pstrctPackPlan(intPackPlanCnt).SPM_ItemInID = "B" Then
                                    pstrctPackAP(intPackAPCnt).CartonNo = pstrctPackPlan(intPackPlanCnt).CartonNo
                                Else
                                    pstrctPackAP(intPackAPCnt).CartonNo = RTrim(dbCartonNo)
                                End If
                                pstrctPackAP(intPackAPCnt).ItemInID = pstrctPackPlan(intPackPlanCnt).SPM_ItemInID

                                pstrctPackAP(intPackAPCnt).Bhk = RTrim(dbCartonFrom)
                                pstrctPackAP(intPackAPCnt).CenterCode = RTrim(dbCenterCode)
                                pstrctPackAP(intPackAPCnt).CaseQty = pstrctPackPlan(intPackPlanCnt).SPM_CaseQty
                                ' Serial and TempSerial both carry the running count within this
                                ' plan, zero-padded to six characters, so the third accepted row
                                ' gets '000003'.
                                pstrctPackAP(intPackAPCnt).Serial = CStr(intSerial).PadLeft(6, "0")
                                pstrctPackAP(intPackAPCnt).TempSerial = CStr(intSerial).PadLeft(6, "0")
                                pstrctPackAP(intPackAPCnt).ItemInCode = RTrim(dbCItemCode)
                                pstrctPackAP(intPackAPCnt).ItemInCodeDisp = RTrim(dbDisplayItem)

                                pstrctPackAP(intPackAPCnt).PackQtyP = pstrctPackPlan(intPackPlanCnt).SPM_PackQtyP
                                pstrctPackAP(intPackAPCnt).CartonType = pstrctPackPlan(intPackPlanCnt).SPM_CartonType
                                pstrctPackAP(intPackAPCnt).PartName = pstrctPackPlan(intPackPlanCnt).SPM_PartName
                                pstrctPackAP(intPackAPCnt).HosoYou = pstrctPackPlan(intPackPlanCnt).SPM_HosoYou
                                pstrctPackAP(intPackAPCnt).HosoTan = pstrctPackPlan(intPackPlanCnt).SPM_HosoTan
                                pstrctPackAP(intPackAPCnt).HosoZai = pstrctPackPlan(intPackPlanCnt).SPM_HosoZai
                                pstrctPackAP(intPackAPCnt).Inz = pstrctPackPlan(intPackPlanCnt).SPM_Inz
                                pstrctPackAP(intPackAPCnt).SetDaisu = pstrctPackPlan(intPackPlanCnt).SPM_SetDaisu
                                pstrctPackAP(intPackAPCnt).PartName = pstrctPackPlan(intPackPlanCnt).SPM_PartName
                                ' BunkatuJ is zero-padded to five characters, so an empty value
                                ' becomes '00000'.
                                pstrctPackAP(intPackAPCnt).BunkatuJ = RTrim(dbBunkatuJ).PadLeft(5, "0")
                                pstrctPackAP(intPackAPCnt).PartID = pstrctPackPlan(intPackPlanCnt).SPM_PartID

                                ' The padded BunkatuJ is added to tmpLng when it is numeric, so
                                ' '12' adds 12 and an empty value adds 0; a non-numeric value adds
                                ' nothing.
                                strDelPlanChk = RTrim(dbBunkatuJ).PadLeft(5, "0")
                                If IsNumeric(strDelPlanChk) Then
                                    tmpLng = tmpLng + CLng(strDelPlanChk)
                                Else
                                    tmpLng = tmpLng + 0
                                End If


                                pstrctPackAP(intPackAPCnt).Location = RTrim(dbLctn)
                                intPackAPCnt = intPackAPCnt + 1
                                intSerial = intSerial + 1
                                ' intNumOfPkg rises once per accepted row; fMakePackAP adds it to
                                ' intNumOfScan afterwards.
                                gstrctPLDispHead.intNumOfPkg = gstrctPLDispHead.intNumOfPkg + 1
                            End If

                        Else
                            Exit While

                        End If               '取得したPlanのCartonFrom、To、Case以降が違った時
                    Else
                        Exit While

                    End If             '取得したPlanのCartonFrom、To、Caseが違った時

                    ' The inner loop also stops after the last row, leaving intrec equal to the
                    ' row count.
                    intrec = intrec + 1
                    If tmpStr.Count = intrec Then
                        Exit While
                    End If
                End While

                ' The plan's BunkatuJ total must equal its Tume. With Tume 10, rows of '00004' and
                ' '00006' pass and tmpLng is reset for the next plan. A total of 8 returns -2, and
                ' fMakePackAP then returns -2 without inserting anything.
                If tmpLng <> pstrctPackPlan(intPackPlanCnt).Tume Then
                    wfSearchPackPlan = -2
                    Exit Function
                Else
                    tmpLng = 0
                End If

                intPackPlanCnt = intPackPlanCnt + 1
            End While
        Else
            ' No PACKPLAN rows for the case returns -1, which makes fMakePackAP fail before any
            ' insert.
            Exit Function
        End If

        wfSearchPackPlan = 1

    End Function

    '******************************************************************************************
    '   Function Name   : fSetPackAP
    '   Function Summary: 
    '   Return Value    : Success/Failure
    '   Remark          : Plan.SPM、ARPよりPackAP作成
    '******************************************************************************************
    Public Function fSetPackAP(ByVal pstrctAlratraCase As modConstMakeAP.STRCT_KEY_AICCASE, ByRef pstrctSPM As modConstMakeAP.STRCT_KEY_SPM2,
                               ByRef pstrctPackAP() As modConstMakeAP.STRCT_PACKAP_DATA) As Integer

        Dim dbDate As String
        Dim dbTime As String
        Dim dbAlratra As String
        ' strKey lists the 58 PACKAP columns in insert order; strKeyValue(i) is the value for
        ' strKey(i) and is refilled for each entry.
        Dim strKey(57) As String
        Dim strKeyValue(57) As String
        Dim strQuery As String
        Dim intCnt As Integer
        Dim intKeyId As Integer

        fSetPackAP = -1
        strKey(0) = "HandyNo"
        strKey(1) = "PicsType"
        strKey(2) = "Cstmid"
        strKey(3) = "CstmCode"
        strKey(4) = "TrSectionId"
        strKey(5) = "TrSection"
        strKey(6) = "Flag"
        strKey(7) = "WKSumDate"
        strKey(8) = "ProductDate"
        strKey(9) = "Shift"
        strKey(10) = "Line"
        strKey(11) = "PackNo"
        strKey(12) = "PaletteID"
        strKey(13) = "ItemGr"
        strKey(14) = "ItemID"
        strKey(15) = "ItemCode"
        strKey(16) = "ItemMCode"
        strKey(17) = "ItemCodeDisp"
        strKey(18) = "ItemInID"
        strKey(19) = "ItemInCode"
        strKey(20) = "ItemInCodeDisp"
        strKey(21) = "PackQtyP"
        strKey(22) = "PackQtyJ"
        strKey(23) = "CaseQty"
        strKey(24) = "CenterCode"
        strKey(25) = "Bhk"
        strKey(26) = "SortLctn1"
        strKey(27) = "SortLctn2"
        strKey(28) = "SortLctn3"
        strKey(29) = "DisplayLctn"
        strKey(30) = "PairLctn"
        strKey(31) = "StockLctn"
        strKey(32) = "PlanSerial"
        strKey(33) = "SerialNo"
        strKey(34) = "TempSerial"
        strKey(35) = "ScanDate"
        strKey(36) = "ScanTime"
        strKey(37) = "UserNo"
        strKey(38) = "StartDate"
        strKey(39) = "StartTime"
        strKey(40) = "EndDate"
        strKey(41) = "EndTime"
        strKey(42) = "PartID"
        strKey(43) = "HosoYou"
        strKey(44) = "HosoTan"
        strKey(45) = "HosoZai"
        strKey(46) = "Inz"
        strKey(47) = "SetDaisu"
        strKey(48) = "PalLctn"
        strKey(49) = "OffDate"
        strKey(50) = "OffTime"
        strKey(51) = "S6030"
        strKey(52) = "PartName"
        strKey(53) = "BunkatuJ"
        strKey(54) = "CartonType"
        strKey(55) = "CarryOutSectionId"
        strKey(56) = "CarryOutSection"
        strKey(57) = "Filler"

        Try

            ' The start date and time are taken once, so every row inserted by this call shares
            ' them.
            dbTime = fgetDefaultTime("")
            dbDate = fgetDefaultDate("")
            ' AlratraCaseNo is the prefix of ItemGr, ItemCode and ItemCodeDisp for every row.
            dbAlratra = gstrctAlratraCase.AlratraCaseNo

            'Insert PackAP
            For intCnt = 0 To pstrctPackAP.Length - 1
                strKeyValue(0) = gstrctKDHT.strHdNo
                strKeyValue(1) = gstrctKDHT.strPackType
                strKeyValue(2) = gstrctKDHT.strCstmid
                strKeyValue(3) = gstrctKDHT.strCstmCode
                strKeyValue(4) = pstrctPackAP(intCnt).SectionID
                strKeyValue(5) = pstrctPackAP(intCnt).SectionCode
                ' New rows always get Flag 1.
                strKeyValue(6) = "1"
                strKeyValue(7) = gstrctAlratraCase.YYYYMMDD
                ' pstrctSPM.YYYYMMDDS is split by position: its first eight characters become
                ' ProductDate and the ninth becomes Shift. Mid returns shorter or empty strings
                ' for a shorter value instead of failing.
                strKeyValue(8) = Mid(pstrctSPM.YYYYMMDDS, 1, 8)
                strKeyValue(9) = Mid(pstrctSPM.YYYYMMDDS, 9, 1)
                ' Line, PackNo and ItemMCode come from the pstrctAlratraCase copy; the other case
                ' values are read from the global gstrctAlratraCase.
                strKeyValue(10) = pstrctAlratraCase.Line
                strKeyValue(11) = pstrctAlratraCase.PackSeq
                strKeyValue(12) = "A"
                ' ItemGr is AlratraCaseNo followed by the case YYYYMMDD; fSearchPackAP builds the
                ' same value for its ItemGr key.
                strKeyValue(13) = dbAlratra & gstrctAlratraCase.YYYYMMDD            'ｱｲﾃﾑｸﾞﾙｰﾌﾟ
                ' ItemID receives the entry's own ItemInID (B or C), while the ItemInID column is
                ' set by the test below.
                strKeyValue(14) = pstrctPackAP(intCnt).ItemInID            '荷物の区分
                ' ItemCode and ItemCodeDisp are the case number, the five-character carton number
                ' and five blanks.
                strKeyValue(15) = dbAlratra & pstrctPackAP(intCnt).CartonNo & Space(5)
                strKeyValue(16) = pstrctAlratraCase.Kiwaku
                strKeyValue(17) = dbAlratra & pstrctPackAP(intCnt).CartonNo & Space(5)
                ' Entries with carton 00000 or ItemInID B are part rows: ItemInID becomes P and
                ' their item codes are copied. Carton-range entries get blanks of the field widths
                ' instead. The same test is repeated for the serial and PartID columns below.
                If pstrctPackAP(intCnt).CartonNo = "00000" OrElse pstrctPackAP(intCnt).ItemInID = "B" Then
                    strKeyValue(18) = "P"
                    strKeyValue(19) = pstrctPackAP(intCnt).ItemInCode
                    strKeyValue(20) = pstrctPackAP(intCnt).ItemInCodeDisp
                Else
                    strKeyValue(18) = Space(1)
                    strKeyValue(19) = Space(30)
                    strKeyValue(20) = Space(30)
                End If
                ' The planned pack quantity fills both PackQtyP and PackQtyJ, and CaseQty is
                ' written blank rather than taken from the entry.
                strKeyValue(21) = pstrctPackAP(intCnt).PackQtyP            '梱包数量
                strKeyValue(22) = pstrctPackAP(intCnt).PackQtyP            'PACK数量
                strKeyValue(23) = Space(5)                                '入数
                strKeyValue(24) = pstrctPackAP(intCnt).CenterCode
                strKeyValue(25) = pstrctPackAP(intCnt).Bhk
                strKeyValue(26) = Space(5)
                strKeyValue(27) = Space(5)
                strKeyValue(28) = Space(5)
                strKeyValue(29) = Space(5)
                strKeyValue(30) = Space(5)
                ' StockLctn takes the entry's Location, while PalLctn below takes the pallet
                ' location filled in by fSearchPalLctn.
                strKeyValue(31) = pstrctPackAP(intCnt).Location                         '梱包棚番号
                If pstrctPackAP(intCnt).CartonNo = "00000" OrElse pstrctPackAP(intCnt).ItemInID = "B" Then
                    ' For part rows, PlanSerial and SerialNo carry the per-plan serial from
                    ' wfSearchPackPlan. TempSerial is written for every row and holds five blanks
                    ' for carton-range rows.
                    strKeyValue(32) = pstrctPackAP(intCnt).TempSerial
                    strKeyValue(33) = pstrctPackAP(intCnt).Serial
                Else
                    strKeyValue(32) = Space(6)                         '計画連番
                    strKeyValue(33) = Space(6)                      '確定連番
                End If
                strKeyValue(34) = pstrctPackAP(intCnt).TempSerial
                strKeyValue(35) = Space(8)                                '商品検収日付
                strKeyValue(36) = Space(8)                                '商品検収時間
                strKeyValue(37) = Space(6)                                '作業者No
                ' Only the start stamps are filled; the end stamps, scan date and time, and user
                ' number are left blank.
                strKeyValue(38) = dbDate                                 '処理T開始時間
                strKeyValue(39) = dbTime                                 '処理T開始時間
                strKeyValue(40) = Space(8)                                '処理T終了時間
                strKeyValue(41) = Space(6)                                '処理T終了時間
                If pstrctPackAP(intCnt).CartonNo = "00000" OrElse pstrctPackAP(intCnt).ItemInID = "B" Then
                    strKeyValue(42) = pstrctPackAP(intCnt).PartID
                Else
                    strKeyValue(42) = Space(2)
                End If
                strKeyValue(43) = pstrctPackAP(intCnt).HosoYou
                strKeyValue(44) = pstrctPackAP(intCnt).HosoTan
                strKeyValue(45) = pstrctPackAP(intCnt).HosoZai
                strKeyValue(46) = pstrctPackAP(intCnt).Inz
                strKeyValue(47) = pstrctPackAP(intCnt).SetDaisu
                strKeyValue(48) = pstrctPackAP(intCnt).PalLctn
                ' OffDate and OffTime are the values fSearchPlan copied from PLAN.
                strKeyValue(49) = gstrctAlratraCase.OffDate
                strKeyValue(50) = gstrctAlratraCase.OffTime
                strKeyValue(51) = gstrctKDHT.strS6030
                strKeyValue(52) = pstrctPackAP(intCnt).PartName
                strKeyValue(53) = pstrctPackAP(intCnt).BunkatuJ
                strKeyValue(54) = pstrctPackAP(intCnt).CartonType

                ' The carry-out section comes from gstrctKDPL, while the entry's own section goes
                ' into TrSectionId and TrSection.
                strKeyValue(55) = gstrctKDPL.strSectionID
                strKeyValue(56) = gstrctKDPL.strSection
                strKeyValue(57) = Space(98)


                ' The statement lists all 58 columns comma-separated with no trailing comma, then
                ' the values in the same order, each wrapped in single quotes as text.
                strQuery = "INSERT INTO PACKAP ("
                For intKeyId = 0 To 57
                    If intKeyId <> 57 Then
                        strQuery = strQuery & strKey(intKeyId) & ","
                    Else
                        strQuery = strQuery & strKey(intKeyId)
                    End If
                Next
                strQuery = strQuery & " ) VALUES ("
                For intKeyId = 0 To 57
                    If intKeyId <> 57 Then
                        strQuery = strQuery & "'" & strKeyValue(intKeyId) & "',"
                    Else
                        strQuery = strQuery & "'" & strKeyValue(intKeyId) & "'"
                    End If
                Next
                strQuery = strQuery & ")"
                ' A zero row count stops the loop and returns -1; rows inserted by earlier passes
                ' are not removed here.
                affected_rows = dbClient.Execute(strQuery)

                If affected_rows = 0 Then
                    Exit Function
                End If

            Next

            fSetPackAP = 1

        Catch ex As Exception
            ' Errors are logged with gAppName and leave the result at -1.
            sErrLog(gAppName, "fSetPackAP", ex.ToString)
        End Try

    End Function

    '******************************************************************************************
    '   Function Name   : fSearchPalLctn
    '   Function Summary: 
    '   Return Value    : 
    '   Remark          : 
    '******************************************************************************************
    Public Function fSearchPalLctn(ByRef pstrctPackAP As modConstMakeAP.STRCT_PACKAP_DATA, ByVal pstrctPalLctn As modConstMakeAP.STRCT_KEY_PALLCTN) As Integer

        Dim strKey(3) As String
        Dim strKeyValue(3) As String
        Dim strquery As String
        Dim MakeDate As String

        ' Results: 1 with PalLctn set from the first PLTLCTN row; 0 when no row matches; -1 on an
        ' exception.
        fSearchPalLctn = -1

        strKey(0) = "YYYYMMDD"
        strKey(1) = "Msc"
        strKey(2) = "Gr"
        strKey(3) = "CartonNo"

        strKeyValue(0) = pstrctPalLctn.YYYYMMDD
        strKeyValue(1) = pstrctPalLctn.Msc
        strKeyValue(2) = pstrctPalLctn.Gr
        strKeyValue(3) = pstrctPalLctn.CartonNo

        Try
            ' PalLctn is cleared first, so a miss or a missing column leaves it empty rather than
            ' holding an older value.
            pstrctPackAP.PalLctn = ""
            strquery = ""
            strquery = strKey(0) & " = '" & strKeyValue(0) & "'"
            strquery = strquery & " and " & strKey(1) & " = '" & strKeyValue(1) & "'"
            strquery = strquery & " and " & strKey(2) & " = '" & strKeyValue(2) & "'"
            strquery = strquery & " and " & strKey(3) & " = '" & strKeyValue(3) & "'"

            ' The keys are the case date, Msc, Gr and the five-character carton number supplied by
            ' wfSearchSPM.
            tmpStr = dbClient.Query("SELECT * FROM PLTLCTN WHERE " & strquery)

            Dim workDictLC As New Dictionary(Of String, String)
            Dim ValueLC As String

            MakeDate = ""

            If tmpStr.Count > 0 Then
                workDictLC = tmpStr(0)

                If workDictLC.TryGetValue("PalLctn", ValueLC) Then
                    ' MakeDate holds the PalLctn column here.
                    MakeDate = RTrim(ValueLC)
                End If
                pstrctPackAP.PalLctn = MakeDate
                fSearchPalLctn = 1

            Else
                fSearchPalLctn = 0
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fSearchPalLctn",
                           ex.ToString)
            Exit Function
        End Try

    End Function

    '******************************************************************************************
    '   Function Name   : fSearchPackAP
    '   Function Summary: 
    '   Return Value    : 
    '   Remark          : 
    '******************************************************************************************
    Public Function fSearchPackAP(Optional ByVal pstrStatus As String = "", Optional ByVal pbExistOnly As Boolean = True) As Integer

        Dim strKey() As String
        Dim strKeyValue() As String
        Dim strquery As String
        Dim intPackCnt As Integer
        Dim intCnt As Integer

        ' Results: 1 when a matching PACKAP row for the case is found, 0 when none is, and -1 on
        ' an exception. pbExistOnly stops at the first match; otherwise matches are counted in
        ' intPackCnt, which is not returned.
        fSearchPackAP = -1

        Try

            ' An empty status searches by PaletteID A, the case ItemGr, and the blank item and
            ' temp-serial fields; a status adds Flag as the first key column.
            If pstrStatus = "" Then
                ReDim strKey(6)
                ReDim strKeyValue(6)
                strKey(0) = "PaletteID"
                strKeyValue(0) = "A"
                strKey(1) = "ItemGr"
                ' ItemGr is AlratraCaseNo followed by YYYYMMDD, the same form fSetPackAP writes.
                strKeyValue(1) = gstrctAlratraCase.AlratraCaseNo & gstrctAlratraCase.YYYYMMDD
                strKey(2) = "ItemID"
                strKeyValue(2) = Space(1)
                strKey(3) = "ItemCode"
                strKeyValue(3) = Space(30)
                strKey(4) = "ItemInID"
                strKeyValue(4) = Space(1)
                strKey(5) = "ItemInCode"
                strKeyValue(5) = Space(30)
                strKey(6) = "TempSerial"
                strKeyValue(6) = Space(6)

                ' The seven key pairs are joined with and, the first without a leading and.
                For i As Integer = 1 To 7
                    If i = 1 Then
                        strquery = strKey(i - 1) & " = '" & strKeyValue(i - 1) & "'"
                    Else
                        strquery = strquery & " and " & strKey(i - 1) & " = '" & strKeyValue(i - 1) & "'"
                    End If
                Next i
                tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " & strquery)

                Dim McType As String
                Dim ItemGr As String
                Dim workDictAp As New Dictionary(Of String, String)
                Dim ValueAp As String

                McType = "" : ItemGr = ""
                intCnt = 0
                ' Rows are checked in order; the first row whose trimmed PaletteID is not A, or
                ' whose trimmed ItemGr differs, ends the scan.
                If tmpStr.Count > 0 Then
                    fSearchPackAP = 0
                    While 1 = 1
                        workDictAp = tmpStr.Item(intCnt)

                        If workDictAp.TryGetValue("PaletteID", ValueAp) Then
                            McType = ValueAp
                        End If
                        If workDictAp.TryGetValue("ItemGr", ValueAp) Then
                            ItemGr = ValueAp
                        End If

                        If RTrim(McType) = "A" AndAlso RTrim(ItemGr) = strKeyValue(1) Then
                            fSearchPackAP = 1
                            If pbExistOnly = True Then Exit While
                            intPackCnt = intPackCnt + 1
                        Else
                            Exit While
                        End If

                        intCnt = intCnt + 1
                        If tmpStr.Count = intCnt Then
                            Exit While
                        End If

                    End While
                Else
                    ' No rows gives 0.
                    fSearchPackAP = 0
                End If

            Else

                ' With a status the key has eight columns. Because Flag comes first, every later
                ' column sits one index higher than in the other branch.
                ReDim strKey(7)
                ReDim strKeyValue(7)
                strKey(0) = "Flag"
                strKey(1) = "PaletteID"
                strKeyValue(0) = pstrStatus
                strKeyValue(1) = "A"
                strKey(2) = "ItemGr"
                strKeyValue(2) = gstrctAlratraCase.AlratraCaseNo & gstrctAlratraCase.YYYYMMDD
                strKey(3) = "ItemID"
                strKeyValue(3) = Space(1)
                strKey(4) = "ItemCode"
                strKeyValue(4) = Space(30)
                strKey(5) = "ItemInID"
                strKeyValue(5) = Space(1)
                strKey(6) = "ItemInCode"
                strKeyValue(6) = Space(30)
                strKey(7) = "TempSerial"
                strKeyValue(7) = Space(6)

                strquery = ""
                For i As Integer = 1 To 8
                    If i = 1 Then
                        strquery = strKey(i - 1) & " = '" & strKeyValue(i - 1) & "'"
                    Else
                        strquery = strquery & " and " & strKey(i - 1) & " = '" & strKeyValue(i - 1) & "'"
                    End If
                Next i
                tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " & strquery)

                Dim McType As String
                Dim ItemGr As String
                Dim workDictAp As New Dictionary(Of String, String)
                Dim ValueAp As String

                McType = "" : ItemGr = ""

                intCnt = 0
                ' The result is set to 0 before the scan, so a result with no matching row returns
                ' 0.
                fSearchPackAP = 0

                ' The loop runs only when rows exist and leaves through Exit While after the first
                ' mismatch, the first match under pbExistOnly, or the last row.
                While tmpStr.Count > 0
                    workDictAp = tmpStr.Item(intCnt)

                    If workDictAp.TryGetValue("PaletteID", ValueAp) Then
                        McType = ValueAp
                    End If
                    If workDictAp.TryGetValue("ItemGr", ValueAp) Then
                        ItemGr = ValueAp
                    End If

                    ' The row's ItemGr is compared with strKeyValue(1), which in this branch holds
                    ' the PaletteID value A.
                    If RTrim(McType) = "A" AndAlso RTrim(ItemGr) = strKeyValue(1) Then

                        fSearchPackAP = 1

                        If pbExistOnly = True Then
                            Exit While
                        End If
                        intPackCnt = intPackCnt + 1
                    Else
                        Exit While
                    End If
                    intCnt = intCnt + 1
                    If tmpStr.Count = intCnt Then
                        Exit While
                    End If

                End While

                '               フォームのPackAP!Sectionは２フィールドの時
                ReDim strKey(7)
                ' The same eight-column key is built again and the same query run a second time,
                ' replacing tmpStr.
                ReDim strKeyValue(7)
                strKey(0) = "Flag"
                strKey(1) = "PaletteID"
                strKeyValue(0) = pstrStatus
                strKeyValue(1) = "A"
                strKey(2) = "ItemGr"
                strKeyValue(2) = gstrctAlratraCase.AlratraCaseNo & gstrctAlratraCase.YYYYMMDD
                strKey(3) = "ItemID"
                strKeyValue(3) = Space(1)
                strKey(4) = "ItemCode"
                strKeyValue(4) = Space(30)
                strKey(5) = "ItemInID"
                strKeyValue(5) = Space(1)
                strKey(6) = "ItemInCode"
                strKeyValue(6) = Space(30)
                strKey(7) = "TempSerial"
                strKeyValue(7) = Space(6)

                strquery = ""
                For i As Integer = 1 To 8
                    If i = 1 Then
                        strquery = strKey(i - 1) & " = '" & strKeyValue(i - 1) & "'"
                    Else
                        strquery = strquery & " and " & strKey(i - 1) & " = '" & strKeyValue(i - 1) & "'"
                    End If
                Next i
                tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " & strquery)

                Dim workDict2Ap As New Dictionary(Of String, String)
                Dim Flag As String
                Dim SectionID As String
                Dim McLine As String

                Flag = ""
                SectionID = ""
                McLine = ""
                intCnt = 0

                ' The test takes Flag from the current row, but McType and ItemGr as the previous
                ' scan left them. The PaletteID and ItemGr read here go into SectionID and McLine,
                ' which the test does not use.
                If tmpStr.Count > 0 Then
                    While 1 = 1
                        workDict2Ap = tmpStr.Item(intCnt)
                        If workDict2Ap.TryGetValue("Flag", ValueAp) Then
                            Flag = ValueAp
                        End If
                        If workDict2Ap.TryGetValue("PaletteID", ValueAp) Then
                            SectionID = ValueAp
                        End If
                        If workDict2Ap.TryGetValue("ItemGr", ValueAp) Then
                            McLine = ValueAp
                        End If

                        If strKeyValue(0) = Flag AndAlso
                           strKeyValue(1) = McType AndAlso
                           strKeyValue(2) = ItemGr Then
                            fSearchPackAP = 1
                            If pbExistOnly = True Then
                                Exit While
                            End If
                            intPackCnt = intPackCnt + 1
                        Else
                            Exit While
                        End If
                        intCnt = intCnt + 1
                        If tmpStr.Count = intCnt Then
                            Exit While
                        End If
                    End While

                End If
            End If

            ' Exit Function returns whichever result the scans set.
            Exit Function

        Catch ex As Exception
            ' The result is forced to -1, and the error is logged under a fixed program name.
            fSearchPackAP = -1
            sErrLog("KDPL1000", "fSearchPackAP", ex.ToString)
            Exit Function
        Finally

        End Try

    End Function

    '******************************************************************************************
    '   Function Name   : fSearchSection
    '   Function Summary: 
    '   Return Value    : Success/Failure
    '   Remark          : 
    '******************************************************************************************
    Public Function fSearchSection(ByRef pstrctPackAp As modConstMakeAP.STRCT_PACKAP_DATA, ByVal pstrctPICSEC2 As modConstMakeAP.STRCT_KEY_PICSEC2) As Integer

        Dim strKey(2) As String
        Dim strKeyValue(2) As String
        Dim strquery As String
        Dim strCenterCode As String
        Dim strSectionCode As String
        Dim strSectionid As String
        Dim strStartLoca As String
        Dim strEndLoca As String
        Dim strLine As String

        ' Results: 1 with SectionID and SectionCode written into the ByRef entry; 0 when the first
        ' PICKSEC2 row fails the range test; -1 when no row is returned or an exception occurs.
        ' wfSearchSPM aborts on anything but 1.
        fSearchSection = -1

        Try

            strKey(0) = "CenterCode"
            strKey(1) = "Line"
            strKey(2) = "StartLoca"

            ' The lookup keys on the center code, line and start location passed in the ByVal
            ' structure.
            strKeyValue(0) = pstrctPICSEC2.CenterCode
            strKeyValue(1) = pstrctPICSEC2.Line
            strKeyValue(2) = pstrctPICSEC2.StartLocation

            strquery = ""
            strquery = strKey(0) & " = '" & strKeyValue(0) & "'"
            strquery = strquery & " and " & strKey(1) & " = '" & strKeyValue(1) & "'"
            strquery = strquery & " and " & strKey(2) & " = '" & strKeyValue(2) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PICKSEC2 WHERE " & strquery)

            Dim workDict As New Dictionary(Of String, String)
            Dim Value As String

            strCenterCode = "" : strSectionid = "" : strLine = ""
            strSectionCode = "" : strStartLoca = "" : strEndLoca = ""

            ' Only the first returned row is tested; with no row the result stays -1.
            If tmpStr.Count > 0 Then
                workDict = tmpStr(0)                            'データ取得

                If workDict.TryGetValue("CenterCode", Value) Then
                    strCenterCode = RTrim(Value)
                End If
                If workDict.TryGetValue("SectionID", Value) Then
                    strSectionid = RTrim(Value)
                End If
                If workDict.TryGetValue("Line", Value) Then
                    strLine = RTrim(Value)
                End If
                If workDict.TryGetValue("SectionCode", Value) Then
                    strSectionCode = RTrim(Value)
                End If
                If workDict.TryGetValue("StartLoca", Value) Then
                    strStartLoca = RTrim(Value)
                End If
                If workDict.TryGetValue("EndLoca", Value) Then
                    strEndLoca = RTrim(Value)
                End If

                ' The center code and line must equal the row's, and the location must fall
                ' between StartLoca and EndLoca inclusive. These are string comparisons, character
                ' by character, so '0150' lies between '0100' and '0200', but '99' sorts after
                ' '100'.
                If strKeyValue(0) = RTrim(strCenterCode) AndAlso
                   strKeyValue(1) = RTrim(strLine) AndAlso
                   strKeyValue(2) >= RTrim(strStartLoca) AndAlso
                   strKeyValue(2) <= RTrim(strEndLoca) Then
                    pstrctPackAp.SectionID = strSectionid
                    pstrctPackAp.SectionCode = strSectionCode
                    fSearchSection = 1
                Else
                    fSearchSection = 0

                End If
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fSearchSection",
                           ex.ToString)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Performs the same PICKSEC2 lookup and inclusive string range test as fSearchSection, but
    ''' writes the section into a part plan entry, and it returns 0 rather than -1 when no row is
    ''' found.
    ''' </summary>
    Public Function fSearchSection2(ByRef pstrctPackPlan As modConstMakeAP.STRCT_KEY_PACKPLAN_PL, ByVal pstrctPICSEC2 As modConstMakeAP.STRCT_KEY_PICSEC2) As Integer

        Dim strKey(2) As String
        Dim strKeyValue(2) As String
        Dim strquery As String
        Dim strCenterCode As String
        Dim strSectionCode As String
        Dim strSectionid As String
        Dim strStartLoca As String
        Dim strEndLoca As String
        Dim strLine As String

        ' -1 remains only for an exception.
        fSearchSection2 = -1

        Try

            strKey(0) = "CenterCode"
            strKey(1) = "Line"
            strKey(2) = "StartLoca"

            strKeyValue(0) = pstrctPICSEC2.CenterCode
            strKeyValue(1) = pstrctPICSEC2.Line
            strKeyValue(2) = pstrctPICSEC2.StartLocation

            strquery = ""
            strquery = strKey(0) & " = '" & strKeyValue(0) & "'"
            strquery = strquery & " and " & strKey(1) & " = '" & strKeyValue(1) & "'"
            strquery = strquery & " and " & strKey(2) & " = '" & strKeyValue(2) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PICKSEC2 WHERE " & strquery)

            Dim workDict As New Dictionary(Of String, String)
            Dim Value As String

            strCenterCode = "" : strSectionid = "" : strLine = ""
            strSectionCode = "" : strStartLoca = "" : strEndLoca = ""

            If tmpStr.Count > 0 Then
                workDict = tmpStr(0)                            'データ取得

                If workDict.TryGetValue("CenterCode", Value) Then
                    strCenterCode = RTrim(Value)
                End If
                If workDict.TryGetValue("SectionID", Value) Then
                    strSectionid = RTrim(Value)
                End If
                If workDict.TryGetValue("Line", Value) Then
                    strLine = RTrim(Value)
                End If
                If workDict.TryGetValue("SectionCode", Value) Then
                    strSectionCode = RTrim(Value)
                End If
                If workDict.TryGetValue("StartLoca", Value) Then
                    strStartLoca = RTrim(Value)
                End If
                If workDict.TryGetValue("EndLoca", Value) Then
                    strEndLoca = RTrim(Value)
                End If

                If strKeyValue(0) = RTrim(strCenterCode) AndAlso
                   strKeyValue(1) = RTrim(strLine) AndAlso
                   strKeyValue(2) >= RTrim(strStartLoca) AndAlso
                   strKeyValue(2) <= RTrim(strEndLoca) Then
                    ' wfSearchPackPlan later copies these section fields into each PACKAP entry
                    ' made from this plan.
                    pstrctPackPlan.SectionID = strSectionid
                    pstrctPackPlan.SectionCode = strSectionCode
                    fSearchSection2 = 1
                Else
                    fSearchSection2 = 0

                End If
            Else
                ' No PICKSEC2 row gives 0, which wfSearchSPM still treats as failure.
                fSearchSection2 = 0

            End If

        Catch ex As Exception
            sErrLog(gAppName, "fSearchSection2",
                           ex.ToString)
            Exit Function
        End Try

    End Function

End Module

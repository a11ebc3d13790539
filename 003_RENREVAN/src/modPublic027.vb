' Updates pack-component rows (PACKCP), the pack work file (PACKCJ), stock (STOCK), location
' (LOCATION) and serial counter (PSERIAL) tables through one shared dbClient. Every WHERE, SET and
' VALUES clause is built as text, and each value goes through fSqlText. Most steps begin from a
' work row read elsewhere into tmpStrCP, tmpStr_KEYCP1 or tmpStrSTOCK, or from the global display
' and label structures. Several steps also replace tmpStrCP or tmpStr, so the order in which
' callers run them decides which row each step acts on. fUpdPackCP marks a scanned component as
' picked and reloads tmpStrCP. fMakePackCJ2 copies the work row into PACKCJ and fills the delivery
' label, and fUpdProc3 walks the component rows to change STOCK and LOCATION. Delivery serials
' come from fMakeDelvSerial: it keys PSERIAL through mstructKey and replaces the stored counter by
' a delete followed by an insert.
Option Explicit On
Option Strict Off

Module modPublic027
    ''' <summary>
    ''' Number of serials requested in one draw. fGetSerialNoMain sets it before wfGetSerial runs,
    ''' and wfSerialTo reads it to find the end of the reserved range, so it must hold the current
    ''' count before any serial step.
    ''' </summary>
    Private mintLabelCount As Integer
    ''' <summary>
    ''' Shared database client for every method here. Query returns rows as column-name-to-string
    ''' dictionaries. The integer from Execute is kept in affected_rows, and every caller that
    ''' checks it treats 0 as failure.
    ''' </summary>
    Private dbClient As BTClientLib.BtrieveDbClient
    ''' <summary>
    ''' Holds the result of the most recent Query made by any method in this module. Nested calls
    ''' overwrite it, so a method that keeps looping over its own result must first copy the
    ''' reference to a local before it calls another step.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Result of the latest Execute. It is only meaningful right after the Execute that set it,
    ''' because the next statement in any method overwrites it.
    ''' </summary>
    Private affected_rows As Integer
    ''' <summary>
    ''' PSERIAL key for the serial draw in progress. fMakeDelvSerial fills it, and wsSetPserialKey
    ''' reads it for the search, the delete and the insert. It must therefore be complete before
    ''' fGetSerialNoMain is called.
    ''' </summary>
    Private mstructKey As M_STRUCT_KEY

    ''' <summary>
    ''' These four public values are copied by fMakePackCJ2 from the PACKCP work row, but only when
    ''' the row carries that column. If the column is absent, the value left by an earlier call
    ''' stays in place.
    ''' </summary>
    Public ssBunkatuJ As String
    Public ssProductDate As String
    Public ssShift As String
    Public ssPackNo As String

    '''------------------------------------------------------------------------------------------------
    '''   To delivery lctn, to obtain a item for delivery at central.
    '''------------------------------------------------------------------------------------------------
    Public Function fNotPackForDelv(ByVal pstrKey As Object) As Integer
        ' Walks every row of tmpStr_KEYCP1. For a P row it first resets the matching PACKCP
        ' record; then, for each row, it moves the matching STOCK record back to status 3. Returns
        ' 0 after the last row, or at once when tmpStr_KEYCP1 is empty. Returns -1 as soon as an
        ' update changes no row or a STOCK lookup finds nothing; changes already made for earlier
        ' rows are not undone. A logged exception also leaves -1 unless a later value was already
        ' assigned.
        Dim astrFieldName() As String = New String(2) {}
        Dim wstr() As String = New String(2) {} 'PACKCP
        Dim awstrFieldName() As String = New String(7) {}
        Dim awstrData() As String = New String(7) {}
        Dim strSQL As String
        Dim lngResult As Integer

        Dim wDic As Dictionary(Of String, String)
        Dim wValue As String
        Dim wValueW As String
        Dim wWhere As String

        Dim intRecCnt As Integer

        Dim srl_no_w As String
        Dim strPickFlag As String

        Dim ItemInID As String
        Dim ItemInCode As String
        Dim PicsType As String
        Dim Cstmid As String
        Dim CstmCode As String
        Dim CenterCode As String
        Dim Bhk As String
        Dim Itemid As String
        Dim ItemCode As String
        Dim SerialNo As String
        Dim PlanSerial_w As String

        lngResult = -1

        fNotPackForDelv = -1

        ' PACKCP key columns for a P row. The values come from the same in-memory row's ItemCode,
        ' ItemInCode and TempSerial, so only that row's PACKCP record is targeted.
        astrFieldName(0) = "ItemCode"
        astrFieldName(1) = "ItemInCode"
        astrFieldName(2) = "TempSerial"

        Try

            wDic = New Dictionary(Of String, String)

            'Get a values of each fields(characters) from obtained records.

            ItemInID = ""
            ' The locals are cleared once, before the loop, not per row. When a row lacks a
            ' column, the value read for the previous row is used instead.
            ItemCode = ""
            ItemInCode = ""
            srl_no_w = ""
            PicsType = ""
            Cstmid = ""
            CstmCode = ""
            CenterCode = ""
            Bhk = ""
            ItemInID = ""
            ItemInCode = ""
            strPickFlag = ""
            SerialNo = ""
            wValueW = ""
            PlanSerial_w = ""
            Itemid = ""
            SerialNo = ""

            ' Zero-based index into tmpStr_KEYCP1. The loop below exits only when the index
            ' reaches Count, so the list must not shrink while the loop runs.
            intRecCnt = 0

            'As far as MAX Count obtained from Btrieve...
            If tmpStr_KEYCP1.Count > 0 Then
                ' The test is at the bottom, and the enclosing Count check guarantees at least one
                ' pass without going out of range.
                Do
                    wDic = tmpStr_KEYCP1(intRecCnt)
                    wValue = Nothing

                    If wDic.TryGetValue("ItemInID", wValue) Then ItemInID = RTrim(wValue)
                    If wDic.TryGetValue("ItemCode", wValue) Then ItemCode = RTrim(wValue)
                    If wDic.TryGetValue("ItemInCode", wValue) Then ItemInCode = RTrim(wValue)
                    ' TempSerial serves both as the PACKCP key for the reset and as the base for
                    ' the new PlanSerial computed below.
                    If wDic.TryGetValue("TempSerial", wValue) Then srl_no_w = RTrim(wValue)

                    If wDic.TryGetValue("PicsType", wValue) Then PicsType = RTrim(wValue)
                    If wDic.TryGetValue("Cstmid", wValue) Then Cstmid = RTrim(wValue)
                    If wDic.TryGetValue("CstmCode", wValue) Then CstmCode = RTrim(wValue)
                    If wDic.TryGetValue("CenterCode", wValue) Then CenterCode = RTrim(wValue)
                    If wDic.TryGetValue("Bhk", wValue) Then Bhk = RTrim(wValue)

                    If wDic.TryGetValue("ItemInID", wValue) Then ItemInID = RTrim(wValue)
                    If wDic.TryGetValue("ItemInCode", wValue) Then ItemInCode = RTrim(wValue)
                    If wDic.TryGetValue("PickFlag", wValue) Then strPickFlag = RTrim(wValue)
                    If wDic.TryGetValue("SerialNo", wValue) Then SerialNo = RTrim(wValue)
                    ' The ZaikoStatus read here is not used. Both STOCK branches below clear
                    ' wValueW and take the status from the STOCK row they fetch.
                    If wDic.TryGetValue("ZaikoStatus", wValue) Then wValueW = RTrim(wValue)
                    ' This is the PlanSerial held in the in-memory row. It keys the STOCK lookup
                    ' below even for a P row whose PACKCP PlanSerial has just been rewritten.
                    If wDic.TryGetValue("PlanSerial", wValue) Then PlanSerial_w = RTrim(wValue)
                    If wDic.TryGetValue("Itemid", wValue) Then Itemid = RTrim(wValue)
                    If wDic.TryGetValue("SerialNo", wValue) Then SerialNo = RTrim(wValue)


                    If RTrim(ItemInID) = "P" Then           'Component=(P)ackage item
                        wstr(0) = RTrim(ItemCode)
                        wstr(1) = RTrim(ItemInCode)
                        wstr(2) = RTrim(srl_no_w)

                        wWhere = ""

                        ' fSqlText doubles any quote in the key values, so a quote inside a value
                        ' cannot end the literal early.
                        wWhere = astrFieldName(0) & " = '" & fSqlText(wstr(0)) & "'"
                        wWhere = wWhere & " and " & astrFieldName(1) & " = '" & fSqlText(wstr(1)) & "'"
                        wWhere = wWhere & " and " & astrFieldName(2) & " = '" & fSqlText(wstr(2)) & "'"

                        ' If TempSerial starts with a digit, the whole value goes to
                        ' fGetNewSerialNo; otherwise its first character is dropped first, so
                        ' 'X00123' sends '00123'. The result is zero-padded to six, so a result of
                        ' '45' is written as '000045'. The same update also sets PickFlag to '0'
                        ' and puts one fixed literal into both PairLctn and StockLctn.
                        If IsNumeric(Mid(wstr(2), 1, 1)) Then
                            strSQL = "UPDATE PACKCP SET PickFlag='0' , PairLctn='?????' , StockLctn='?????' , PlanSerial='" & _
                                        fSqlText(fGetNewSerialNo(srl_no_w).PadLeft(6, "0"c)) & "' " & _
                                     "WHERE " & wWhere
                        Else
                            strSQL = "UPDATE PACKCP SET PickFlag='0' , PairLctn='?????' , StockLctn='?????' , PlanSerial='" & _
                                        fSqlText(fGetNewSerialNo(Mid$(srl_no_w, 2)).PadLeft(6, "0"c)) & "' " & _
                                     "WHERE " & wWhere
                        End If

                        ' Zero updated rows means the PACKCP record was not found. The function
                        ' then leaves with -1 before touching STOCK for this row or any later row.
                        affected_rows = dbClient.Execute(strSQL)
                        If affected_rows = 0 Then
                            Exit Function
                        End If

                    End If

                    'Write a values of each LABEL fields from obtained values above.

                    ' KEY : CenterCode + Bhk + CstmCode + Cstmid + ItemCode
                    awstrFieldName(0) = "PicsType"
                    ' STOCK is matched on the customer and center fields plus Itemid and ItemCode.
                    ' awstrData(5) and (6) take the component's ItemInID and ItemInCode, not the
                    ' row's ItemCode, so the STOCK record of the component itself is addressed.
                    awstrFieldName(1) = "Cstmid"
                    awstrFieldName(2) = "CstmCode"
                    awstrFieldName(3) = "CenterCode"
                    awstrFieldName(4) = "Bhk"
                    awstrFieldName(5) = "Itemid"
                    awstrFieldName(6) = "ItemCode"
                    awstrFieldName(7) = "SerialNo"

                    awstrData(0) = RTrim(PicsType)
                    awstrData(1) = RTrim(Cstmid)
                    awstrData(2) = RTrim(CstmCode)
                    awstrData(3) = RTrim(CenterCode)
                    awstrData(4) = RTrim(Bhk)
                    awstrData(5) = RTrim(ItemInID)
                    awstrData(6) = RTrim(ItemInCode)

                    ' Only a D row already picked (PickFlag '1') is looked up by its scanned
                    ' SerialNo. Every other row, including every P row and any unpicked D row, is
                    ' looked up by its PlanSerial in the else branch.
                    If ItemInID = "D" AndAlso strPickFlag = "1" Then

                        awstrData(7) = RTrim(SerialNo)

                        wWhere = ""

                        wWhere = awstrFieldName(0) & " = '" & fSqlText(awstrData(0)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(1) & " = '" & fSqlText(awstrData(1)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(2) & " = '" & fSqlText(awstrData(2)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(3) & " = '" & fSqlText(awstrData(3)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(4) & " = '" & fSqlText(awstrData(4)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(5) & " = '" & fSqlText(awstrData(5)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(6) & " = '" & fSqlText(awstrData(6)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(7) & " = '" & fSqlText(awstrData(7)) & "'"

                        tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & wWhere)

                        wDic = New Dictionary(Of String, String)
                        wValueW = ""

                        ' With a matching STOCK record, status 7 is put back to 3. Any other
                        ' status is left alone and still counts as success for this row.
                        If tmpStr.Count > 0 Then
                            wDic = tmpStr(0)
                            wValue = Nothing

                            If wDic.TryGetValue("ZaikoStatus", wValue) Then wValueW = RTrim(wValue)

                            If "7" = wValueW Then
                                strSQL = "UPDATE STOCK SET ZaikoStatus='3' " & _
                                         "WHERE " & wWhere

                                affected_rows = dbClient.Execute(strSQL)
                                If affected_rows = 0 Then
                                    Exit Function
                                End If
                            End If
                        Else
                            ' No STOCK record for a picked D row ends the function with -1.
                            Exit Function
                        End If
                    Else

                        ' Planned-serial branch. The STOCK lookup uses PlanSerial_w as the eighth
                        ' key value.
                        awstrData(7) = RTrim(PlanSerial_w)

                        wWhere = ""

                        wWhere = awstrFieldName(0) & " = '" & fSqlText(awstrData(0)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(1) & " = '" & fSqlText(awstrData(1)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(2) & " = '" & fSqlText(awstrData(2)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(3) & " = '" & fSqlText(awstrData(3)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(4) & " = '" & fSqlText(awstrData(4)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(5) & " = '" & fSqlText(awstrData(5)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(6) & " = '" & fSqlText(awstrData(6)) & "'"
                        wWhere = wWhere & " and " & awstrFieldName(7) & " = '" & fSqlText(awstrData(7)) & "'"

                        tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & wWhere)

                        wDic = New Dictionary(Of String, String)

                        ' The locals are blanked before reading, so a column missing from the
                        ' STOCK row compares as empty in the check below instead of keeping the
                        ' work row's value.
                        wValueW = ""
                        PicsType = ""
                        Cstmid = ""
                        CstmCode = ""
                        CenterCode = ""
                        Bhk = ""
                        Itemid = ""
                        ItemCode = ""
                        SerialNo = ""

                        If tmpStr.Count > 0 Then
                            wDic = tmpStr(0)
                            wValue = Nothing

                            If wDic.TryGetValue("PicsType", wValue) Then PicsType = RTrim(wValue)
                            If wDic.TryGetValue("Cstmid", wValue) Then Cstmid = RTrim(wValue)
                            If wDic.TryGetValue("CstmCode", wValue) Then CstmCode = RTrim(wValue)
                            If wDic.TryGetValue("CenterCode", wValue) Then CenterCode = RTrim(wValue)
                            If wDic.TryGetValue("Bhk", wValue) Then Bhk = RTrim(wValue)
                            If wDic.TryGetValue("ZaikoStatus", wValue) Then wValueW = RTrim(wValue)

                            If wDic.TryGetValue("Itemid", wValue) Then Itemid = RTrim(wValue)
                            If wDic.TryGetValue("ItemCode", wValue) Then ItemCode = RTrim(wValue)
                            If wDic.TryGetValue("SerialNo", wValue) Then SerialNo = RTrim(wValue)

                            ' Rechecks all eight key values against the ones sent in the WHERE. If
                            ' any differ after RTrim, nothing is changed for this row and the loop
                            ' moves on without failing.
                            If ((awstrData(0) = RTrim(PicsType)) And (awstrData(1) = RTrim(Cstmid)) And
                                (awstrData(2) = RTrim(CstmCode)) And (awstrData(3) = RTrim(CenterCode)) And
                                (awstrData(4) = RTrim(Bhk)) And (awstrData(5) = RTrim(Itemid)) And
                                (awstrData(6) = RTrim(ItemCode)) And (awstrData(7) = RTrim(SerialNo))) Then

                                ' Status 5 goes to 3 through the same eight-field filter, rebuilt
                                ' here. Status 7 is handed to fFreeZaikoStatus instead. Any other
                                ' status leaves the record unchanged.
                                If "5" = RTrim(wValueW) Then

                                    wWhere = ""

                                    wWhere = awstrFieldName(0) & " = '" & fSqlText(awstrData(0)) & "'"
                                    wWhere = wWhere & " and " & awstrFieldName(1) & " = '" & fSqlText(awstrData(1)) & "'"
                                    wWhere = wWhere & " and " & awstrFieldName(2) & " = '" & fSqlText(awstrData(2)) & "'"
                                    wWhere = wWhere & " and " & awstrFieldName(3) & " = '" & fSqlText(awstrData(3)) & "'"
                                    wWhere = wWhere & " and " & awstrFieldName(4) & " = '" & fSqlText(awstrData(4)) & "'"
                                    wWhere = wWhere & " and " & awstrFieldName(5) & " = '" & fSqlText(awstrData(5)) & "'"
                                    wWhere = wWhere & " and " & awstrFieldName(6) & " = '" & fSqlText(awstrData(6)) & "'"
                                    wWhere = wWhere & " and " & awstrFieldName(7) & " = '" & fSqlText(awstrData(7)) & "'"

                                    strSQL = "UPDATE STOCK SET ZaikoStatus='3' " & _
                                         "WHERE " & wWhere

                                    affected_rows = dbClient.Execute(strSQL)
                                    If affected_rows = 0 Then
                                        Exit Function
                                    End If

                                ElseIf "7" = wValueW Then

                                    ' Called with 'STOCK1' and 0, and works independently of the
                                    ' filter built above. A result of -1 ends the function; any
                                    ' other result lets the loop go on to the next row.
                                    lngResult = fFreeZaikoStatus("STOCK1", 0)
                                    If lngResult = -1 Then
                                        Exit Function
                                    End If
                                    If lngResult = -2 Then
                                        fNotPackForDelv = -2
                                    End If

                                End If

                            End If

                        Else
                            ' No STOCK record for the planned serial ends the function with -1.
                            Exit Function
                        End If
                    End If

                    intRecCnt = intRecCnt + 1

                    If tmpStr_KEYCP1.Count = intRecCnt Then
                        Exit Do
                    End If

                Loop
            End If

            ' Also reached when tmpStr_KEYCP1 is empty, so an empty list counts as success.
            fNotPackForDelv = 0

            Exit Function

        Catch ex As Exception
            ' The exception is logged and the function returns the value it had at that point,
            ' normally -1.
            sErrLog(gAppName, "fNotPackForDelv", ex.ToString())
        Finally

        End Try

    End Function

    Public Function fItemNotPack(ByVal pstrItemInCode As String) As Integer
        ' Reads the PACKCP rows for the current carton and the given ItemInCode that have a blank
        ' PlanSerial. For each row whose ItemCode and ItemInCode match after RTrim, it runs
        ' fNotPackForDelv. If the row's ItemInID is D, it then calls fDeletePackCP with the same
        ' filter the query used. A -1 from fNotPackForDelv stops the walk at once, and exceptions
        ' are logged under this method's name.
        Dim astrFieldName(2) As String
        Dim awstrData(2) As String
        Dim lngResult As Integer
        Dim pstrKey As String

        Dim wDic As Dictionary(Of String, String)

        Dim wValue As String
        Dim wWhere As String
        Dim ItemCode As String
        Dim ItemInID As String
        Dim ItemInCode As String
        Dim wRows As List(Of Dictionary(Of String, String))

        Dim wRecCnt As Integer

        lngResult = -1

        pstrKey = "PKCP01"

        fItemNotPack = -1

        'Write a values of each LABEL fields from obtained values above.
        astrFieldName(0) = "ItemCode"
        ' The carton key is the first 20 characters of gstrctCALNOREX.strItemGr followed by
        ' gstrctPPDisp.strCrtnNo. Mid does not pad a shorter group code, so 'GR01' with carton
        ' '00012' gives 'GR0100012'.
        awstrData(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
        astrFieldName(1) = "ItemInCode"
        awstrData(1) = pstrItemInCode
        astrFieldName(2) = "PlanSerial"
        ' Six spaces: only entries with a blank planned serial are selected.
        awstrData(2) = Space(6)

        wWhere = ""

        wWhere = astrFieldName(0) & " = '" & fSqlText(awstrData(0)) & "'"
        wWhere = wWhere & " and " & astrFieldName(1) & " = '" & fSqlText(awstrData(1)) & "'"
        wWhere = wWhere & " and " & astrFieldName(2) & " = '" & fSqlText(awstrData(2)) & "'"

        Try
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & wWhere)

            wDic = New Dictionary(Of String, String)
            ItemCode = ""
            ItemInCode = ""
            ItemInID = ""

            wRecCnt = 0
            wRows = tmpStr

            If wRows.Count > 0 Then
                Do
                    wDic = wRows(wRecCnt)
                    wValue = Nothing

                    If wDic.TryGetValue("ItemCode", wValue) Then ItemCode = RTrim(wValue)
                    If wDic.TryGetValue("ItemInCode", wValue) Then ItemInCode = RTrim(wValue)
                    If wDic.TryGetValue("ItemInID", wValue) Then ItemInID = RTrim(wValue)

                    ' The column is trimmed but the key is not. A key with trailing spaces, in
                    ' strCrtnNo or in pstrItemInCode, would therefore never match.
                    If RTrim(ItemCode) = awstrData(0) Then           'Component=(P)ackage item
                        If RTrim(ItemInCode) = awstrData(1) Then

                            ' fNotPackForDelv works through tmpStr_KEYCP1, not this row, and may
                            ' replace tmpStr; this loop walks its own reference to the query result.
                            If fNotPackForDelv(pstrKey) = -1 Then   'To delivery lctn, to obtain a item for delivery at central.
                                Exit Function
                            End If

                            ' fDeletePackCP gets wWhere, the filter of the whole query, rather
                            ' than a key for this one row, together with the key name 'PKCP01'.
                            If RTrim(ItemInID) = "D" Then
                                'Delete items from CP-File
                                fDeletePackCP(pstrKey, wWhere)
                            End If
                        End If
                    End If

                    wRecCnt = wRecCnt + 1

                    If wRows.Count = wRecCnt Then
                        Exit Do
                    End If

                Loop
            Else
                ' No PACKCP rows: nothing is called.
                Exit Function
            End If

            Exit Function

        Catch ex As Exception
            sErrLog(gAppName, "fItemNotPack", ex.ToString())
        Finally

        End Try


    End Function

    Public Function fItemNotPack() As Integer
        ' Same walk as the overload above, but the PACKCP filter selects the carton's header
        ' entries. These have a blank ItemInCode (30 spaces), ItemInID (1), StockLctn (5),
        ' PlanSerial (6) and SerialNo (6), matching the column widths. Only ItemCode is rechecked
        ' after RTrim before fNotPackForDelv runs, and a -1 from it stops the walk.
        Dim astrFieldName(5) As String
        Dim awstrData(5) As String
        Dim lngResult As Integer
        Dim pstrKey As String

        Dim wDic As Dictionary(Of String, String)

        Dim wValue As String
        Dim wWhere As String
        Dim ItemCode As String
        Dim ItemInID As String

        Dim wRows As List(Of Dictionary(Of String, String))
        Dim wRecCnt As Integer

        lngResult = -1

        pstrKey = "PKCP01"

        fItemNotPack = -1

        'Write a values of each LABEL fields from obtained values above.

        astrFieldName(0) = "ItemCode"
        awstrData(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
        astrFieldName(1) = "ItemInCode"
        awstrData(1) = Space(30)

        astrFieldName(2) = "ItemInID"
        awstrData(2) = Space(1)

        astrFieldName(3) = "StockLctn"
        awstrData(3) = Space(5)

        astrFieldName(4) = "PlanSerial"
        awstrData(4) = Space(6)

        astrFieldName(5) = "SerialNo"
        awstrData(5) = Space(6)

        wWhere = ""

        wWhere = astrFieldName(0) & " = '" & fSqlText(awstrData(0)) & "'"
        wWhere = wWhere & " and " & astrFieldName(1) & " = '" & fSqlText(awstrData(1)) & "'"
        wWhere = wWhere & " and " & astrFieldName(2) & " = '" & fSqlText(awstrData(2)) & "'"

        wWhere = wWhere & " and " & astrFieldName(3) & " = '" & fSqlText(awstrData(3)) & "'"
        wWhere = wWhere & " and " & astrFieldName(4) & " = '" & fSqlText(awstrData(4)) & "'"
        wWhere = wWhere & " and " & astrFieldName(5) & " = '" & fSqlText(awstrData(5)) & "'"

        Try
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & wWhere)

            wDic = New Dictionary(Of String, String)
            ItemCode = ""
            ItemInID = ""

            wRecCnt = 0
            ' fNotPackForDelv replaces tmpStr with its own STOCK results. The loop must therefore
            ' index this saved reference and not the field.
            wRows = tmpStr

            If wRows.Count > 0 Then
                Do
                    wDic = wRows(wRecCnt)
                    wValue = Nothing

                    If wDic.TryGetValue("ItemCode", wValue) Then ItemCode = RTrim(wValue)
                    If wDic.TryGetValue("ItemInID", wValue) Then ItemInID = RTrim(wValue)

                    If RTrim(ItemCode) = awstrData(0) Then           'Component=(P)ackage item

                        If fNotPackForDelv(pstrKey) = -1 Then   'To delivery lctn, to obtain a item for delivery at central.
                            Exit Function
                        End If

                        If RTrim(ItemInID) = "D" Then
                            'Delete items from CP-File
                            fDeletePackCP(pstrKey, wWhere)
                        End If
                    End If


                    wRecCnt = wRecCnt + 1

                    If wRows.Count = wRecCnt Then
                        Exit Do
                    End If

                Loop
            Else
                Exit Function
            End If

            Exit Function

        Catch ex As Exception
            ' Logged under its own label so the two overloads can be told apart in the error log.
            sErrLog(gAppName, "fItemNotPack() Ver.2", ex.ToString())
        Finally

        End Try


    End Function


    'Semi-finished product information.
#Region "fSearchPackCP4Delv() WSFUNCS23.BAS"
    '''------------------------------------------------------------------------------------------------
    '''   Term     component information.
    '''------------------------------------------------------------------------------------------------
    Public Function fSearchPackCP4Delv(Optional ByVal pstrItemCode As String = "", Optional ByVal pintGreater As Integer = 0, Optional ByVal pintDirection As Integer = 0) As Object
        ' Scans the carton's PACKCP rows to pair a picked component (ItemInID D with PickFlag D)
        ' with the P row that has the same ItemInCode, then copies the pair into gstrctPPDisp and
        ' gstrctPPDispPart for display. Returns, boxed in Object, 0 when a pair was copied. It
        ' returns -2 when a P row came before any D row was remembered and no pair followed, and
        ' -1 when the query returned nothing, no row qualified, or an exception was logged.
        Dim stubKeyData(5) As String
        Dim stubKey(5) As String
        Dim strSQL As String
        Dim lngResult As Integer
        Dim strKey As String

        Dim wintRecCnt As Integer
        Dim wintCnt As Integer
        Dim wDic As Dictionary(Of String, String)

        Dim wValue As String
        Dim Bhk As String
        Dim ItemGr As String
        Dim ItemInCode As String
        Dim ItemInCodeDisp As String
        Dim ItemInID As String
        Dim ItemID As String
        Dim PickFlag As String
        Dim PackQtyJ As String

        Dim StockLctn As String

        Dim strSerialNo As String
        Dim strPlanSerial As String
        Dim strPCode As String
        Dim strPackQty_w As String
        Dim strItemCode As String
        Dim strStockLctn As String


        fSearchPackCP4Delv = -1

        lngResult = -1

        strKey = "PKCP01"

        Dim strCrtnNo As String = gstrctPPDisp.strCrtnNo

        'Write a values of each LABEL fields from obtained values above.
        stubKey(0) = "ItemCode"
        stubKey(1) = "ItemInCode"
        stubKey(2) = "ItemInID"
        stubKey(3) = "StockLctn"
        stubKey(4) = "PlanSerial"
        stubKey(5) = "SerialNo"

        wintRecCnt = 1

        Dim blnEndFlag As Boolean = False

        Try
            'Write a values of each LABEL fields from obtained values above.
            stubKeyData(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
            ' An empty pstrItemCode becomes 30 spaces, which selects the blank ItemInCode in the
            ' filter; otherwise the given code is sent as is.
            If pstrItemCode = "" Then
                stubKeyData(1) = Space(30)
            Else
                stubKeyData(1) = pstrItemCode
            End If
            stubKeyData(2) = Space(1)
            stubKeyData(3) = Space(5)
            stubKeyData(4) = Space(6)
            stubKeyData(5) = Space(6)

            strSQL = ""

            strSQL = stubKey(0) & " = '" & fSqlText(stubKeyData(0)) & "'"
            strSQL = strSQL & " and " & stubKey(1) & " = '" & fSqlText(stubKeyData(1)) & "'"
            strSQL = strSQL & " and " & stubKey(2) & " = '" & fSqlText(stubKeyData(2)) & "'"
            strSQL = strSQL & " and " & stubKey(3) & " = '" & fSqlText(stubKeyData(3)) & "'"
            strSQL = strSQL & " and " & stubKey(4) & " = '" & fSqlText(stubKeyData(4)) & "'"
            strSQL = strSQL & " and " & stubKey(5) & " = '" & fSqlText(stubKeyData(5)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSQL)

            wDic = New Dictionary(Of String, String)

            ItemGr = ""
            Bhk = ""
            ItemInID = ""
            PickFlag = ""
            ItemInCode = ""
            StockLctn = ""
            PackQtyJ = ""
            strSerialNo = ""
            ItemID = ""
            ItemInCodeDisp = ""
            strPlanSerial = ""


            wintCnt = 0

            ' The result stays -1 if the query returns no rows; otherwise the walk below decides
            ' it.
            If tmpStr.Count > 0 Then
                Do
                    wDic = tmpStr(wintCnt)
                    wValue = Nothing

                    If wDic.TryGetValue("ItemGr", wValue) Then ItemGr = RTrim(wValue)
                    ' The ItemCode column is read into Bhk. From here on, Bhk holds the carton
                    ' ItemCode that the filter and the checks below compare against.
                    If wDic.TryGetValue("ItemCode", wValue) Then Bhk = RTrim(wValue)
                    If wDic.TryGetValue("ItemInID", wValue) Then ItemInID = RTrim(wValue)
                    If wDic.TryGetValue("PickFlag", wValue) Then PickFlag = RTrim(wValue)
                    If wDic.TryGetValue("ItemInCode", wValue) Then ItemInCode = RTrim(wValue)
                    If wDic.TryGetValue("StockLctn", wValue) Then StockLctn = RTrim(wValue)
                    ' The PackQtyP column is read into PackQtyJ and later becomes
                    ' gstrctPPDispPart.strPackQty.
                    If wDic.TryGetValue("PackQtyP", wValue) Then PackQtyJ = RTrim(wValue)
                    ' TempSerial is read into strSerialNo, which is copied into strSerial only
                    ' briefly (see below).
                    If wDic.TryGetValue("TempSerial", wValue) Then strSerialNo = RTrim(wValue)
                    If wDic.TryGetValue("ItemID", wValue) Then ItemID = RTrim(wValue)
                    If wDic.TryGetValue("ItemInCodeDisp", wValue) Then ItemInCodeDisp = RTrim(wValue)
                    If wDic.TryGetValue("PlanSerial", wValue) Then strPlanSerial = RTrim(wValue)


                    ' A row counts only if its trimmed ItemGr equals gstrctCALNOREX.strItemGr as
                    ' stored and its trimmed ItemCode equals the carton key. Trailing spaces in
                    ' the global therefore prevent any match.
                    If RTrim(ItemGr) = gstrctCALNOREX.strItemGr Then
                        If RTrim(Bhk) = stubKeyData(0) Then
                            If RTrim(ItemInID) = "D" Then
                                If RTrim(PickFlag) = "D" Then
                                    ' With pstrItemCode given, both branches do the same thing:
                                    ' every qualifying D row overwrites the remembered code,
                                    ' location and quantity. The last D row read wins, whether or
                                    ' not it equals pstrItemCode.
                                    If Not (pstrItemCode = "") Then

                                        If pstrItemCode = RTrim(ItemInCode) Then
                                            strItemCode = RTrim(ItemInCode)
                                            strStockLctn = RTrim(StockLctn)
                                            gstrctPPDispPart.strPackQty = RTrim(PackQtyJ)
                                        Else

                                            strItemCode = RTrim(ItemInCode)
                                            strStockLctn = RTrim(StockLctn)
                                            gstrctPPDispPart.strPackQty = RTrim(PackQtyJ)


                                        End If

                                    Else

                                        ' Without pstrItemCode, only the first qualifying D row is
                                        ' remembered. strItemCode starts as Nothing, which VB
                                        ' compares as equal to "".
                                        If strItemCode = "" Then
                                            strItemCode = RTrim(ItemInCode)
                                            strStockLctn = RTrim(StockLctn)
                                            gstrctPPDispPart.strPackQty = RTrim(PackQtyJ)
                                        Else
                                            If strItemCode = RTrim(ItemInCode) Then
                                            End If

                                        End If

                                    End If
                                End If

                            ElseIf RTrim(ItemInID) = "P" Then    'Pの処理

                                ' A P row seen before any D row sets -2, but the loop continues,
                                ' so a later pair can still set 0.
                                If strItemCode = "" Then

                                    fSearchPackCP4Delv = -2

                                Else

                                    ' The display fields are filled only when this P row's
                                    ' ItemInCode equals the code remembered from the D row.
                                    If pintGreater = 0 OrElse (pintGreater = 1 AndAlso Not (strItemCode = RTrim(ItemInCode))) Then
                                        If strItemCode = RTrim(ItemInCode) Then
                                            gstrctPPDisp.strItemCode = RTrim(Bhk)
                                            ' Characters 21 to 25 of the carton ItemCode are taken
                                            ' as the carton number, mirroring the key built above.
                                            ' With a 20-character group code and carton '00012',
                                            ' ItemCode has 25 characters and this returns '00012'.
                                            gstrctPPDisp.strCrtnNo = Mid(RTrim(Bhk), 21, 5)
                                            ' This TempSerial value is overwritten with PlanSerial
                                            ' a few lines below, so PlanSerial is what strSerial
                                            ' ends up holding.
                                            gstrctPPDispPart.strSerial = RTrim(strSerialNo)
                                            ' strLocation comes from the D row's StockLctn and
                                            ' strPLocation from the P row's. Each is split into
                                            ' its first two characters and the rest, so 'A1234'
                                            ' gives 'A1' and '234'.
                                            gstrctPPDispPart.strLocation = strStockLctn
                                            gstrctPPDispPart.strLocation1 = RTrim(Mid(strStockLctn, 1, 2))
                                            gstrctPPDispPart.strLocation2 = RTrim(Mid(strStockLctn, 3))
                                            gstrctPPDispPart.strPLocation = RTrim(StockLctn)
                                            gstrctPPDispPart.strPLocation1 = RTrim(Mid(StockLctn, 1, 2))
                                            gstrctPPDispPart.strPLocation2 = RTrim(Mid(StockLctn, 3))
                                            gstrctPPDispPart.strID = RTrim(ItemID)
                                            gstrctPPDispPart.strItemCode = RTrim(Bhk)
                                            gstrctPPDispPart.strItemInID = "D"
                                            gstrctPPDispPart.strItemInCode = RTrim(ItemInCode)
                                            strPackQty_w = strPackQty_w & gstrctPPDispPart.strItemInCode

                                            strPCode = RTrim(ItemInCodeDisp)
                                            ' Only the first 12 characters of ItemInCodeDisp are
                                            ' shown.
                                            gstrctPPDispPart.strPartNoDisp = Mid(strPCode, 1, 12)

                                            ' strCL is characters 11 to 12 of ItemInCode and strZ
                                            ' is character 13, so 'ABCDEFGHIJ12Z' gives '12' and
                                            ' 'Z'.
                                            gstrctPPDispPart.strCL = RTrim(Mid(ItemInCode, 11, 2))
                                            gstrctPPDispPart.strZ = RTrim(Mid(ItemInCode, 13, 1))
                                            gstrctPPDispPart.strSerial = RTrim(strPlanSerial)
                                            ' The loop keeps reading after a pair is copied. A
                                            ' later matching P row overwrites these fields and
                                            ' sets 0 again.
                                            fSearchPackCP4Delv = 0
                                            blnEndFlag = True
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If


                    wintCnt = wintCnt + 1

                    If tmpStr.Count = wintCnt Then
                        Exit Do
                    End If

                    wintRecCnt = wintRecCnt + 1

                Loop
            Else
                ' No rows: the result stays -1.
                Exit Function
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fSearchPackCP4Delv", ex.ToString())
        Finally

        End Try


    End Function
#End Region

    Public Function fUpdPackCP(ByVal pstrKey1 As String, ByVal pstrKey2 As String,
                               ByVal pstrScanSerial As String, ByVal pintRestCnt As Integer, ByRef pstrDelvLctn As String) As Integer 'CP-File
        ' Marks the scanned component in PACKCP as picked, starting from the first row of
        ' tmpStrCP, and reports the delivery location through pstrDelvLctn. It then reloads
        ' tmpStrCP with the rows for the work row's TempSerial and, if any exist, runs
        ' fUpdateStock and fUpdateLocation. The result is 1 only when both succeed, otherwise -1.
        ' There is no exception handler here, so errors from the database client reach the caller.
        Dim strCPData As Dictionary(Of String, String)

        Dim wstrKey(2) As String
        Dim wstrKeyData(2) As String
        Dim wstrItemCode As String
        Dim wstrItemInCode As String
        Dim wstrKeyTemp As String
        Dim wstrBunrui As String
        Dim wstrStockLctn As String
        Dim wstrSortLctn3 As String
        Dim wstrDelvLctn As String
        Dim lngResult As Integer

        Dim wstrDate As String
        Dim wstrTime As String
        Dim wstrEmp As String

        Dim strSQL As String
        Dim strUpdSQL As String
        Dim wstrValue As String
        Dim wstrItemInID As String
        Dim wintRecCnt As Integer

        fUpdPackCP = -1

        strCPData = New Dictionary(Of String, String)


        wstrItemCode = ""
        wstrItemInCode = ""
        wstrKeyTemp = ""
        wstrSortLctn3 = ""
        wstrStockLctn = ""

        ' Only the first work row is used. If tmpStrCP is empty, every key stays "" and the
        ' lookups below run with empty values.
        If tmpStrCP.Count > 0 Then
            strCPData = tmpStrCP(0)

            wstrValue = Nothing
            ' These values are kept untrimmed. Only TempSerial is trimmed, into wstrBunrui below;
            ' the other values go into the filters as read.
            If strCPData.TryGetValue("ItemCode", wstrValue) Then wstrItemCode = wstrValue
            If strCPData.TryGetValue("ItemInCode", wstrValue) Then wstrItemInCode = wstrValue
            If strCPData.TryGetValue("TempSerial", wstrValue) Then wstrKeyTemp = wstrValue
            If strCPData.TryGetValue("SortLctn3", wstrValue) Then wstrSortLctn3 = wstrValue
            If strCPData.TryGetValue("StockLctn", wstrValue) Then wstrStockLctn = wstrValue
        End If

        wstrKey(0) = "ItemCode"
        wstrKeyData(0) = wstrItemCode
        wstrKey(1) = "ItemInCode"
        wstrKeyData(1) = wstrItemInCode
        wstrKey(2) = "TempSerial"
        ' The first lookup asks for a TempSerial of six spaces, i.e. the blank entries under this
        ' ItemCode and ItemInCode.
        wstrKeyData(2) = Space(6)

        wstrBunrui = RTrim(wstrKeyTemp)

        ' A blank SortLctn3 on the work row makes its StockLctn the delivery location. Otherwise
        ' wstrDelvLctn stays "", and the caller receives the stored SortLctn3 instead (see below).
        If RTrim(wstrSortLctn3) = "" Then
            wstrDelvLctn = RTrim(wstrStockLctn)
        Else
            wstrDelvLctn = ""
        End If


        'CP-Fileを読込み 重複チェックを行う

        strSQL = ""
        strSQL = wstrKey(0) & " = '" & fSqlText(wstrKeyData(0)) & "'"
        strSQL = strSQL & " and " & wstrKey(1) & " = '" & fSqlText(wstrKeyData(1)) & "'"
        strSQL = strSQL & " and " & wstrKey(2) & " = '" & fSqlText(wstrKeyData(2)) & "'"


        tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSQL)

        strCPData = New Dictionary(Of String, String)

        wstrItemCode = ""
        wstrItemInCode = ""
        wstrItemInID = ""
        wstrKeyTemp = ""
        wstrSortLctn3 = ""
        strUpdSQL = ""

        wintRecCnt = 0

        If tmpStr.Count > 0 Then
            Do
                strCPData = tmpStr(wintRecCnt)

                wstrValue = Nothing
                If strCPData.TryGetValue("ItemCode", wstrValue) Then wstrItemCode = wstrValue
                If strCPData.TryGetValue("ItemInCode", wstrValue) Then wstrItemInCode = wstrValue
                If strCPData.TryGetValue("ItemInID", wstrValue) Then wstrItemInID = wstrValue
                If strCPData.TryGetValue("TempSerial", wstrValue) Then wstrKeyTemp = wstrValue
                If strCPData.TryGetValue("SortLctn3", wstrValue) Then wstrSortLctn3 = wstrValue

                ' The loop stops at the first row whose ItemCode or ItemInCode differ. Matching
                ' rows that are not D are passed over without any change.
                If RTrim(wstrItemCode) = RTrim(wstrKeyData(0)) Then           'Component=(P)ackage item

                    If RTrim(wstrItemInCode) = RTrim(wstrKeyData(1)) Then
                        If RTrim(wstrItemInID) = "D" Then

                            ' Only the D row whose TempSerial equals the work row's trimmed
                            ' TempSerial gets the scan data. PackQtyJ is pintRestCnt zero-padded
                            ' to five, so 12 becomes '00012'; the date, time and user come from
                            ' the default-date helpers and gstrctKDHT.
                            If RTrim(wstrKeyTemp) = wstrBunrui Then
                                wstrDate = fgetDefaultDate("")               'CALL Default date
                                wstrTime = fgetDefaultTime("")               'CALL Default time
                                wstrEmp = gstrctKDHT.strUserNo          'Worker code from KDHT.

                                strUpdSQL = "UPDATE PACKCP SET PickFlag='1', " & _
                                                        "SerialNo='" & fSqlText(pstrScanSerial) & "', " & _
                                                        "PackQtyJ='" & CStr(pintRestCnt).PadLeft(5, "0"c) & "', " & _
                                                        "SortLctn3='" & fSqlText(wstrDelvLctn) & "', " & _
                                                        "ScanDate='" & fSqlText(wstrDate) & "', " & _
                                                        "ScanTime='" & fSqlText(wstrTime) & "', " & _
                                                        "UserNo='" & fSqlText(wstrEmp) & "' " & _
                                         "WHERE "

                            Else
                                ' Other D rows under the same codes get only SortLctn3.
                                strUpdSQL = "UPDATE PACKCP SET SortLctn3='" & fSqlText(wstrDelvLctn) & "' " & _
                                         "WHERE "
                            End If

                            ' Set for each D row updated, so after the loop it reflects the last
                            ' one. When wstrDelvLctn is empty, it takes that row's SortLctn3 as
                            ' read before the update.
                            If wstrDelvLctn = "" Then
                                pstrDelvLctn = RTrim(wstrSortLctn3)
                            Else
                                pstrDelvLctn = wstrDelvLctn
                            End If

                            'CP-File Update
                            wstrKeyData(2) = wstrKeyTemp

                            ' The update is addressed by the row's own TempSerial, untrimmed, so
                            ' only that row changes. wstrKeyData(2) is set back to wstrBunrui
                            ' after the loop.
                            strSQL = ""
                            strSQL = wstrKey(0) & " = '" & fSqlText(wstrKeyData(0)) & "'"
                            strSQL = strSQL & " and " & wstrKey(1) & " = '" & fSqlText(wstrKeyData(1)) & "'"
                            strSQL = strSQL & " and " & wstrKey(2) & " = '" & fSqlText(wstrKeyData(2)) & "'"

                            strUpdSQL = strUpdSQL & strSQL

                            affected_rows = dbClient.Execute(strUpdSQL)
                        End If
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If

                wintRecCnt = wintRecCnt + 1
                If tmpStr.Count = wintRecCnt Then
                    Exit Do
                End If
            Loop

        Else
            ' No blank-TempSerial rows: returns -1 and leaves tmpStrCP as it was.
            Exit Function
        End If

        ' The second lookup uses the work row's trimmed TempSerial.
        wstrKeyData(2) = wstrBunrui

        strSQL = ""
        strSQL = wstrKey(0) & " = '" & fSqlText(wstrKeyData(0)) & "'"
        strSQL = strSQL & " and " & wstrKey(1) & " = '" & fSqlText(wstrKeyData(1)) & "'"
        strSQL = strSQL & " and " & wstrKey(2) & " = '" & fSqlText(wstrKeyData(2)) & "'"

        tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSQL)
        ' tmpStrCP now holds the reloaded rows, so fUpdateStock, fUpdateLocation and any later
        ' reader of tmpStrCP see them instead of the original work row.
        tmpStrCP = tmpStr

        ' No row for that TempSerial leaves the result at -1, after tmpStrCP has already been
        ' replaced by the empty list.
        If tmpStr.Count = 0 Then
        Else
            ' The result of fUpdateStock is converted with CInt. Only -1 is treated as failure.
            lngResult = CInt(fUpdateStock(pstrKey1, pstrKey2, 0, False))
            If lngResult = -1 Then
                Exit Function
            End If
            ' wstrBunrui is passed on so that fUpdateLocation can address the same TempSerial.
            lngResult = fUpdateLocation(pstrKey1, pstrKey2, 1, False, wstrBunrui, True)
            If lngResult = -1 Then
                Exit Function
            End If

            ' 1 is the only success value this function returns.
            fUpdPackCP = 1
        End If

    End Function

    Public Function fMakePackCJ2(ByVal pstrKey As String, ByRef pstrScnSerial As String) As Integer

        ' Builds one PACKCJ record from the first row of tmpStrCP and fills gstrctDelvLabelData
        ' for the delivery label. Most columns are copied after RTrim, but PickFlag is written as
        ' '7', PackQtyJ takes BunkatuJ, and SerialNo takes gstrctPPDispPart.strSerial, which
        ' fSearchPackCP4Delv fills from PlanSerial. Returns 0 and passes that serial back through
        ' pstrScnSerial once the insert reports a row; otherwise it returns -1, and exceptions are
        ' logged.
        Dim wstrKey(53) As String
        Dim wstrKeyData(53) As String

        Dim i As Integer

        Dim wsCPValue2 As String

        Dim PicsType As String
        Dim Cstmid As String
        Dim CstmCode As String
        Dim BunkatuJ As String
        Dim StockLctn As String
        Dim ItemInCode As String
        Dim PlanSerial As String
        Dim strPackSerial As String
        Dim HosoYou As String
        Dim HosoZai As String
        Dim HandyNo As String
        Dim Bhk As String
        Dim ItemGr As String
        Dim ItemCode As String
        Dim CaseQty As String
        Dim CenterCode As String
        Dim SortLctn1 As String
        Dim SortLctn2 As String
        Dim SortLctn3 As String
        Dim DisplayLctn As String
        Dim PairLctn As String
        Dim TempSerial As String
        Dim PartID As String
        Dim HosoTan As String
        Dim Inz As String
        Dim SetDaisu As String
        Dim PalLctn As String
        Dim OffDate As String
        Dim OffTime As String
        Dim S6030 As String
        Dim PackQtyJ As String
        Dim PartName As String
        Dim ItemInID As String
        Dim ItemID As String
        Dim ItemMCode As String
        Dim ItemCodeDisp As String
        Dim ItemInCodeDisp As String
        Dim PackQtyP As String
        Dim TrSectionId As String
        Dim TrSection As String
        Dim WKSumDate As String
        Dim ProductDate As String
        Dim Shift As String
        Dim Line As String
        Dim PackNo As String

        Dim strStockLctn As String
        Dim strStockStatus As String

        Dim strDate As String
        Dim strTime As String
        Dim strEmp As String

        Dim wDic As Dictionary(Of String, String)

        Dim strSQL As String

        fMakePackCJ2 = -1

        wDic = New Dictionary(Of String, String)

        Try
            '**********************************************
            'PACKCP-WORK ファイルの読み込み
            If tmpStrCP.Count > 0 Then
                wDic = tmpStrCP(0)

                wsCPValue2 = Nothing
                ' Everything starts as Nothing, so a column missing from the work row is sent as
                ' "" by fSqlText in the INSERT.
                BunkatuJ = Nothing
                StockLctn = Nothing
                ItemInCode = Nothing
                PlanSerial = Nothing
                HosoYou = Nothing
                HosoZai = Nothing
                HandyNo = Nothing
                PicsType = Nothing
                Cstmid = Nothing
                CstmCode = Nothing
                TrSectionId = Nothing
                TrSection = Nothing
                WKSumDate = Nothing
                ProductDate = Nothing
                Shift = Nothing
                Line = Nothing
                PackNo = Nothing
                ItemID = Nothing
                ItemGr = Nothing
                ItemCode = Nothing
                ItemMCode = Nothing
                ItemCodeDisp = Nothing
                ItemInID = Nothing
                ItemInCode = Nothing
                ItemInCodeDisp = Nothing
                PackQtyP = Nothing
                CaseQty = Nothing
                CenterCode = Nothing
                Bhk = Nothing
                SortLctn1 = Nothing
                SortLctn2 = Nothing
                SortLctn3 = Nothing
                DisplayLctn = Nothing
                PairLctn = Nothing
                PlanSerial = Nothing
                TempSerial = Nothing
                PartID = Nothing
                HosoYou = Nothing
                HosoTan = Nothing
                HosoZai = Nothing
                Inz = Nothing
                SetDaisu = Nothing
                PalLctn = Nothing
                OffDate = Nothing
                OffTime = Nothing
                S6030 = Nothing
                PartName = Nothing
                BunkatuJ = Nothing

                If wDic.TryGetValue("BunkatuJ", wsCPValue2) Then BunkatuJ = RTrim(wsCPValue2)
                If wDic.TryGetValue("StockLctn", wsCPValue2) Then StockLctn = RTrim(wsCPValue2)
                If wDic.TryGetValue("ItemInCode", wsCPValue2) Then ItemInCode = RTrim(wsCPValue2)
                If wDic.TryGetValue("PlanSerial", wsCPValue2) Then PlanSerial = RTrim(wsCPValue2)
                If wDic.TryGetValue("HosoYou", wsCPValue2) Then HosoYou = RTrim(wsCPValue2)
                If wDic.TryGetValue("HosoZai", wsCPValue2) Then HosoZai = RTrim(wsCPValue2)
                If wDic.TryGetValue("HandyNo", wsCPValue2) Then HandyNo = RTrim(wsCPValue2)
                If wDic.TryGetValue("PicsType", wsCPValue2) Then PicsType = RTrim(wsCPValue2)
                If wDic.TryGetValue("Cstmid", wsCPValue2) Then Cstmid = RTrim(wsCPValue2)
                If wDic.TryGetValue("CstmCode", wsCPValue2) Then CstmCode = RTrim(wsCPValue2)
                If wDic.TryGetValue("TrSectionId", wsCPValue2) Then TrSectionId = RTrim(wsCPValue2)
                If wDic.TryGetValue("TrSection", wsCPValue2) Then TrSection = RTrim(wsCPValue2)
                If wDic.TryGetValue("WKSumDate", wsCPValue2) Then WKSumDate = RTrim(wsCPValue2)
                ' The public ss values change only when the work row carries the column; otherwise
                ' earlier values remain.
                If wDic.TryGetValue("ProductDate", wsCPValue2) Then
                    ProductDate = RTrim(wsCPValue2)
                    ssProductDate = (ProductDate)
                End If
                If wDic.TryGetValue("Shift", wsCPValue2) Then
                    Shift = RTrim(wsCPValue2)
                    ssShift = Shift
                End If
                If wDic.TryGetValue("Line", wsCPValue2) Then Line = RTrim(wsCPValue2)
                If wDic.TryGetValue("PackNo", wsCPValue2) Then
                    PackNo = RTrim(wsCPValue2)
                    ssPackNo = (PackNo)
                End If
                If wDic.TryGetValue("ItemID", wsCPValue2) Then ItemID = RTrim(wsCPValue2)
                If wDic.TryGetValue("ItemGr", wsCPValue2) Then ItemGr = RTrim(wsCPValue2)
                If wDic.TryGetValue("ItemCode", wsCPValue2) Then ItemCode = RTrim(wsCPValue2)
                If wDic.TryGetValue("ItemMCode", wsCPValue2) Then ItemMCode = RTrim(wsCPValue2)
                If wDic.TryGetValue("ItemCodeDisp", wsCPValue2) Then ItemCodeDisp = RTrim(wsCPValue2)
                If wDic.TryGetValue("ItemInID", wsCPValue2) Then ItemInID = RTrim(wsCPValue2)
                If wDic.TryGetValue("ItemInCode", wsCPValue2) Then ItemInCode = RTrim(wsCPValue2)
                If wDic.TryGetValue("ItemInCodeDisp", wsCPValue2) Then ItemInCodeDisp = RTrim(wsCPValue2)
                If wDic.TryGetValue("PackQtyP", wsCPValue2) Then PackQtyP = RTrim(wsCPValue2)
                If wDic.TryGetValue("CaseQty", wsCPValue2) Then CaseQty = RTrim(wsCPValue2)
                If wDic.TryGetValue("CenterCode", wsCPValue2) Then CenterCode = RTrim(wsCPValue2)
                If wDic.TryGetValue("Bhk", wsCPValue2) Then Bhk = RTrim(wsCPValue2)
                If wDic.TryGetValue("SortLctn1", wsCPValue2) Then SortLctn1 = RTrim(wsCPValue2)
                If wDic.TryGetValue("SortLctn2", wsCPValue2) Then SortLctn2 = RTrim(wsCPValue2)
                If wDic.TryGetValue("SortLctn3", wsCPValue2) Then SortLctn3 = RTrim(wsCPValue2)
                If wDic.TryGetValue("DisplayLctn", wsCPValue2) Then DisplayLctn = RTrim(wsCPValue2)
                If wDic.TryGetValue("PairLctn", wsCPValue2) Then PairLctn = RTrim(wsCPValue2)
                If wDic.TryGetValue("PlanSerial", wsCPValue2) Then PlanSerial = RTrim(wsCPValue2)
                If wDic.TryGetValue("TempSerial", wsCPValue2) Then TempSerial = RTrim(wsCPValue2)
                If wDic.TryGetValue("PartID", wsCPValue2) Then PartID = RTrim(wsCPValue2)
                If wDic.TryGetValue("HosoYou", wsCPValue2) Then HosoYou = RTrim(wsCPValue2)
                If wDic.TryGetValue("HosoTan", wsCPValue2) Then HosoTan = RTrim(wsCPValue2)
                If wDic.TryGetValue("HosoZai", wsCPValue2) Then HosoZai = RTrim(wsCPValue2)
                If wDic.TryGetValue("Inz", wsCPValue2) Then Inz = RTrim(wsCPValue2)
                If wDic.TryGetValue("SetDaisu", wsCPValue2) Then SetDaisu = RTrim(wsCPValue2)
                If wDic.TryGetValue("BunkatuJ", wsCPValue2) Then
                    BunkatuJ = RTrim(wsCPValue2)
                    ssBunkatuJ = BunkatuJ
                End If
                If wDic.TryGetValue("PalLctn", wsCPValue2) Then PalLctn = RTrim(wsCPValue2)
                If wDic.TryGetValue("OffDate", wsCPValue2) Then OffDate = RTrim(wsCPValue2)
                If wDic.TryGetValue("OffTime", wsCPValue2) Then OffTime = RTrim(wsCPValue2)
                If wDic.TryGetValue("S6030", wsCPValue2) Then S6030 = RTrim(wsCPValue2)
                If wDic.TryGetValue("PartName", wsCPValue2) Then PartName = RTrim(wsCPValue2)

                ' If the row has no BunkatuJ column, PackQtyJ stays Nothing. The PadLeft below
                ' then throws, and the Catch logs it and returns -1.
                PackQtyJ = BunkatuJ                  'Number.
                strPackSerial = gstrctPPDispPart.strSerial 'strct.Serial number for the package.
                strStockStatus = "7"                'Zaiko status
                strStockLctn = StockLctn             'Stock location.
                strDate = fgetDefaultDate("")               'CALL Default date.
                strTime = fgetDefaultTime("")               'CALL Default time.
                strEmp = gstrctKDHT.strUserNo          'Worker in charge

                ' Label fields are fixed width. The item code is the first 13 characters of
                ' ItemInCode, space-padded to 13. PlanSerial is zero-padded to six ('123' becomes
                ' '000123') and the quantity to five ('7' becomes '00007'). HosoYou, HosoZai and
                ' the carton type are space-padded to 2, 3 and 3; padding never shortens a longer
                ' value.
                gstrctDelvLabelData.strItemCode = RTrim(Mid(ItemInCode, 1, 13)).PadRight(13, CChar(" "))
                gstrctDelvLabelData.strPLoctn = strStockLctn
                gstrctDelvLabelData.strPSerial = RTrim(PlanSerial).PadLeft(6, "0"c)
                gstrctDelvLabelData.strPQty = PackQtyJ.PadLeft(5, "0"c)
                gstrctDelvLabelData.strPHosoYou = RTrim(HosoYou).PadRight(2, CChar(" "))    'Skirt height
                gstrctDelvLabelData.strPHosoZai = RTrim(HosoZai).PadRight(3, CChar(" "))    'Skirt width

                gstrctDelvLabelData.strPCartonType = gstrctPPDisp.strCrtnType.PadRight(3, CChar(" "))    'Carton type

                'Set Item data of logicalDB PackCJ File from PackCP file.
                wstrKey(0) = "HandyNo"
                wstrKeyData(0) = HandyNo
                wstrKey(1) = "PicsType"
                wstrKeyData(1) = PicsType
                wstrKey(2) = "Cstmid"
                wstrKeyData(2) = Cstmid
                wstrKey(3) = "CstmCode"
                wstrKeyData(3) = CstmCode
                wstrKey(4) = "TrSectionId"
                wstrKeyData(4) = TrSectionId
                wstrKey(5) = "TrSection"
                wstrKeyData(5) = TrSection
                ' The PickFlag column receives the fixed status '7', not the work row's PickFlag.
                wstrKey(6) = "PickFlag"
                wstrKeyData(6) = strStockStatus
                wstrKey(7) = "WKSumDate"
                wstrKeyData(7) = WKSumDate
                wstrKey(8) = "ProductDate"
                wstrKeyData(8) = ProductDate
                wstrKey(9) = "Shift"
                wstrKeyData(9) = Shift
                wstrKey(10) = "Line"
                wstrKeyData(10) = Line
                wstrKey(11) = "PackNo"
                wstrKeyData(11) = PackNo
                wstrKey(12) = "ItemID"
                wstrKeyData(12) = ItemID
                wstrKey(13) = "ItemGr"
                wstrKeyData(13) = ItemGr
                wstrKey(14) = "ItemCode"
                wstrKeyData(14) = ItemCode
                wstrKey(15) = "ItemMCode"
                wstrKeyData(15) = ItemMCode
                wstrKey(16) = "ItemCodeDisp"
                wstrKeyData(16) = ItemCodeDisp
                wstrKey(17) = "ItemInID"
                wstrKeyData(17) = ItemInID
                wstrKey(18) = "ItemInCode"
                wstrKeyData(18) = ItemInCode
                wstrKey(19) = "ItemInCodeDisp"
                wstrKeyData(19) = ItemInCodeDisp
                wstrKey(20) = "PackQtyP"
                wstrKeyData(20) = PackQtyP
                wstrKey(21) = "PackQtyJ"                    'Rest quantity of the container.
                wstrKeyData(21) = PackQtyJ
                wstrKey(22) = "CaseQty"
                wstrKeyData(22) = CaseQty
                wstrKey(23) = "CenterCode"
                wstrKeyData(23) = CenterCode                'Center code.
                wstrKey(24) = "Bhk"
                wstrKeyData(24) = Bhk
                wstrKey(25) = "SortLctn1"
                wstrKeyData(25) = SortLctn1
                wstrKey(26) = "SortLctn2"
                wstrKeyData(26) = SortLctn2
                wstrKey(27) = "SortLctn3"
                wstrKeyData(27) = SortLctn3
                wstrKey(28) = "DisplayLctn"
                wstrKeyData(28) = DisplayLctn
                wstrKey(29) = "PairLctn"
                wstrKeyData(29) = PairLctn
                wstrKey(30) = "StockLctn"
                wstrKeyData(30) = strStockLctn
                wstrKey(31) = "PlanSerial"
                wstrKeyData(31) = PlanSerial
                wstrKey(32) = "SerialNo"
                wstrKeyData(32) = strPackSerial
                wstrKey(33) = "TempSerial"
                wstrKeyData(33) = TempSerial
                wstrKey(34) = "ScanDate"
                wstrKeyData(34) = strDate
                wstrKey(35) = "ScanTime"
                wstrKeyData(35) = strTime
                wstrKey(36) = "UserNo"
                wstrKeyData(36) = strEmp
                wstrKey(37) = "StartDate"
                ' Each date and time column calls the default helper separately, so StartDate,
                ' EndDate and ScanDate are taken at slightly different moments.
                wstrKeyData(37) = fgetDefaultDate("")
                wstrKey(38) = "StartTime"
                wstrKeyData(38) = fgetDefaultTime("")
                wstrKey(39) = "EndDate"
                wstrKeyData(39) = fgetDefaultDate("")
                wstrKey(40) = "EndTime"
                wstrKeyData(40) = fgetDefaultTime("")
                wstrKey(41) = "PartID"
                wstrKeyData(41) = PartID
                wstrKey(42) = "HosoYou" 'Skirt height
                wstrKeyData(42) = HosoYou
                wstrKey(43) = "HosoTan"
                wstrKeyData(43) = HosoTan
                wstrKey(44) = "HosoZai" 'Skirt width
                wstrKeyData(44) = HosoZai
                wstrKey(45) = "Inz"
                wstrKeyData(45) = Inz
                wstrKey(46) = "SetDaisu"
                wstrKeyData(46) = SetDaisu
                wstrKey(47) = "PalLctn"
                wstrKeyData(47) = PalLctn
                wstrKey(48) = "OffDate"
                wstrKeyData(48) = OffDate
                wstrKey(49) = "OffTime"
                wstrKeyData(49) = OffTime
                wstrKey(50) = "S6030"
                wstrKeyData(50) = S6030
                wstrKey(51) = "PartName"
                wstrKeyData(51) = PartName
                wstrKey(52) = "BunkatuJ"
                wstrKeyData(52) = BunkatuJ
                wstrKey(53) = "Filler"
                ' Filler is written as 107 spaces.
                wstrKeyData(53) = Space(107)
            End If

            'Inserting work file, PackCJ tabel.
            strSQL = ""
            ' The column list and the value list come from the same 0 to 53 range. A new column
            ' needs entries in both arrays, and both array bounds and both loop bounds must be
            ' raised together.
            strSQL = "INSERT INTO PACKCJ ("

            For i = 0 To 53
                strSQL = strSQL & wstrKey(i) & ","
            Next

            strSQL = strSQL & " ) VALUES ("

            For i = 0 To 53
                ' Each value except the last is followed by a comma; the last closes the list.
                If Not (i = 53) Then
                    strSQL = strSQL & "'" & fSqlText(wstrKeyData(i)) & "',"
                Else
                    strSQL = strSQL & "'" & fSqlText(wstrKeyData(i)) & "'"
                End If
            Next

            strSQL = strSQL & ")"

            affected_rows = dbClient.Execute(strSQL)
            ' If no row is reported, the function returns -1 and pstrScnSerial stays unchanged.
            If affected_rows = 0 Then
                Exit Function
            End If

            '**********************************************
            pstrScnSerial = strPackSerial

            fMakePackCJ2 = 0

        Catch ex As Exception
            sErrLog(gAppName, "fMakePackCJ2", ex.ToString())
        End Try

    End Function

    'Change the status to delivery.
    Public Function fUpdProc3(ByVal pstrKey As String, ByVal pstrKey2 As String, ByVal pbDUpdFlag As Boolean, ByVal pstrPStockSerial As String) As Integer

        ' Processes every PACKCP row under the work row's ItemCode and ItemInCode that has a blank
        ' TempSerial. For a D row, fDeleteStock deletes or marks its STOCK record and fResetAkiKbn
        ' frees its location. For any other row, fUpdateStock2 re-statuses STOCK using
        ' pstrPStockSerial. Each processed row is followed by fDeletePackCP. When pbDUpdFlag is
        ' True, fSetStock then inserts the delivery STOCK record.
        Dim wKey(2) As String
        Dim wKey2(2) As String
        Dim wItemCode(2) As String
        Dim wItemCode2(2) As String
        Dim strItemcode As String
        Dim strItemInCode As String
        Dim wItemInCode As String
        Dim strSQL As String
        Dim lngResult As Integer

        Dim wDic As Dictionary(Of String, String)
        Dim wRecCnt As Integer
        Dim wValue As String
        Dim wRows As List(Of Dictionary(Of String, String))

        fUpdProc3 = -1

        wDic = New Dictionary(Of String, String)
        strItemcode = Nothing
        strItemInCode = Nothing
        wValue = Nothing

        ' Codes are read from the first work row. When tmpStrCP is empty they stay Nothing and
        ' reach the filter as "".
        If tmpStrCP.Count > 0 Then
            wDic = tmpStrCP(0)

            If wDic.TryGetValue("ItemCode", wValue) Then strItemcode = RTrim(wValue)
            If wDic.TryGetValue("ItemInCode", wValue) Then strItemInCode = RTrim(wValue)
        End If

        wKey(0) = "ItemCode"
        wItemCode(0) = strItemcode
        wKey(1) = "ItemInCode"
        wItemCode(1) = strItemInCode
        wKey(2) = "TempSerial"
        ' Six spaces select the blank-TempSerial entries.
        wItemCode(2) = Space(6)

        strSQL = ""
        strSQL = wKey(0) & " = '" & fSqlText(wItemCode(0)) & "' and "
        strSQL = strSQL & wKey(1) & " = '" & fSqlText(wItemCode(1)) & "' and "
        strSQL = strSQL & wKey(2) & " = '" & fSqlText(wItemCode(2)) & "'"

        tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSQL)

        wDic = New Dictionary(Of String, String)
        wRecCnt = 0
        ' The nested stock steps replace tmpStr, so the loop walks this saved reference.
        wRows = tmpStr

        If wRows.Count > 0 Then
            Do
                wDic = wRows(wRecCnt)
                ' The stock steps below read the row being processed from tmpStrCP.
                tmpStrCP = wRows.GetRange(wRecCnt, 1)
                strItemcode = Nothing
                strItemInCode = Nothing
                wItemInCode = Nothing

                If wDic.TryGetValue("ItemCode", wValue) Then strItemcode = RTrim(wValue)
                If wDic.TryGetValue("ItemInCode", wValue) Then strItemInCode = RTrim(wValue)
                If wDic.TryGetValue("ItemInID", wValue) Then wItemInCode = RTrim(wValue)

                ' The first row whose ItemCode or ItemInCode differs ends the loop.
                If RTrim(strItemcode) = wItemCode(0) Then           'Bhk
                    If RTrim(strItemInCode) = wItemCode(1) Then     'Product

                        If RTrim(wItemInCode) = "D" Then

                            ' Here the row is always a D row, so fDeleteStock gives -1 only when
                            ' its delete or update changed nothing or an exception occurred. A 0
                            ' (no STOCK record) and a 1 both continue.
                            If fDeleteStock(pstrKey) = -1 Then
                                Exit Function
                            End If

                            'Reset E-code
                            If fResetAkiKbn(pstrKey) = -1 Then
                                Exit Function
                            End If

                        Else
                            ' fUpdateStock2 returns -1 for a P row whose STOCK record is missing
                            ' or has a status other than 5 or 3. That stops the process before
                            ' fDeletePackCP runs for this row.
                            If fUpdateStock2(pstrKey, pstrPStockSerial) = -1 Then
                                Exit Function
                            End If

                        End If

                        ' fDeletePackCP receives strSQL, the filter for the whole blank-TempSerial
                        ' set, rather than this row's key. Its result only decides the outcome
                        ' when pbDUpdFlag is False.
                        lngResult = fDeletePackCP(pstrKey, strSQL)
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If

                wRecCnt = wRecCnt + 1
                If wRecCnt = wRows.Count Then
                    Exit Do
                End If
            Loop
        End If

        ' tmpStrCP now holds only the last row the loop visited, or is unchanged if no rows came
        ' back. fSetStock reads tmpStrSTOCK and the label data instead.
        If pbDUpdFlag = True Then
            ' Delete from StockID file.
            lngResult = fSetStock(pstrKey2)
        End If
        ' The outcome depends on the last value put in lngResult. That is fSetStock's result when
        ' pbDUpdFlag is True, otherwise the last fDeletePackCP result. If no row was processed, it
        ' is 0, because an Integer starts at zero, and the function returns 0.
        If Not (lngResult = 0) Then
            Exit Function
        End If

        fUpdProc3 = 0

    End Function

    'Reset flag (Pic E),Carton control E
    Private Function fResetAkiKbn(ByVal pstrKey) As Integer
        ' Sets AkiKB to '0' on the LOCATION record that matches the work row's CenterCode, Bhk and
        ' StockLctn with a blank Product. Returns 1 after the update and 0 when rows came back but
        ' none matched after RTrim. Returns -1 when the query found nothing, the update changed no
        ' row, or an exception was logged.
        Dim wstrKey(3) As String
        Dim strSQL As String
        Dim lngResult As Integer
        Dim strKey As String
        Dim wDic As Dictionary(Of String, String)
        Dim wValue As String
        Dim wRecCnt As Integer

        Dim strCenterCode As String
        Dim strBhk As String
        Dim strLocation As String
        Dim strProduct As String

        Dim strData(3) As String

        lngResult = -1

        ' KEY : Bhk + CenterCode
        strKey = "KEYLOC1"

        fResetAkiKbn = -1

        'Write a values of each LABEL fields from obtained values above.

        wstrKey(0) = "CenterCode"
        wstrKey(1) = "Bhk"
        wstrKey(2) = "Location"
        wstrKey(3) = "Product"


        wDic = New Dictionary(Of String, String)


        ' With an empty tmpStrCP, strData(0) to (2) stay Nothing, and fSqlText sends them as empty
        ' strings.
        If tmpStrCP.Count > 0 Then

            wDic = tmpStrCP(0)
            wValue = Nothing
            strCenterCode = Nothing
            strBhk = Nothing
            strLocation = Nothing

            If wDic.TryGetValue("CenterCode", wValue) Then strCenterCode = RTrim(wValue)
            If wDic.TryGetValue("Bhk", wValue) Then strBhk = RTrim(wValue)
            If wDic.TryGetValue("StockLctn", wValue) Then strLocation = RTrim(wValue)

            strData(0) = RTrim(strCenterCode)
            strData(1) = RTrim(strBhk)
            strData(2) = RTrim(strLocation)
            ' Product is matched as six spaces, the same blank width fReleaseLctn uses.
            strData(3) = Space(6)

        End If

        Try

            strSQL = ""
            strSQL = wstrKey(0) & " = '" & fSqlText(strData(0)) & "'"
            strSQL = strSQL & " and " & wstrKey(1) & " = '" & fSqlText(strData(1)) & "'"
            strSQL = strSQL & " and " & wstrKey(2) & " = '" & fSqlText(strData(2)) & "'"
            strSQL = strSQL & " and " & wstrKey(3) & " = '" & fSqlText(strData(3)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strSQL)


            wDic = New Dictionary(Of String, String)
            strCenterCode = ""
            strBhk = ""
            strLocation = ""
            strProduct = ""
            wRecCnt = 0

            If tmpStr.Count > 0 Then
                Do
                    wDic = tmpStr(wRecCnt)
                    wValue = Nothing

                    ' Columns are read by the same names used in the filter, through wstrKey.
                    If wDic.TryGetValue(wstrKey(0), wValue) Then strCenterCode = RTrim(wValue)
                    If wDic.TryGetValue(wstrKey(1), wValue) Then strBhk = RTrim(wValue)
                    If wDic.TryGetValue(wstrKey(2), wValue) Then strLocation = RTrim(wValue)
                    If wDic.TryGetValue(wstrKey(3), wValue) Then strProduct = RTrim(wValue)     'Quantity in stock

                    If RTrim(strCenterCode) = strData(0) Then
                        If RTrim(strBhk) = strData(1) Then
                            If RTrim(strLocation) = strData(2) Then
                                ' strData(3) is refreshed, but the UPDATE reuses strSQL, which was
                                ' built with the blank Product. Every record the query selected
                                ' therefore gets AkiKB '0', not only the one examined.
                                strData(3) = RTrim(strProduct)
                                'Carton control E=0
                                'Reset flag (Pic E),Carton control E
                                affected_rows = dbClient.Execute("UPDATE LOCATION SET AkiKB='0' WHERE " & strSQL)
                                If affected_rows = 0 Then
                                    Exit Function
                                End If

                                fResetAkiKbn = 1
                                Exit Function
                            End If
                        End If
                    End If

                    wRecCnt = wRecCnt + 1

                    If tmpStr.Count = wRecCnt Then
                        Exit Do
                    End If

                Loop
            Else
                Exit Function
            End If

            ' Reached only when rows came back but none matched after trimming; the result is then
            ' 0.
            If fResetAkiKbn = -1 Then
                fResetAkiKbn = 0
            End If

        Catch ex As Exception

            ' Forced to -1 because an exception may occur after the result has already become 1.
            fResetAkiKbn = -1

            sErrLog(gAppName, "fResetAkiKbn", ex.ToString())

        Finally

        End Try

    End Function

    Public Function fMakeDelvSerial(ByRef pstrSerial As String) As Boolean
        ' Builds the PSERIAL key for a delivery serial from gstrctKDHT, the center and Bhk in
        ' gstrctCALNOREX, the item ID 'W' and the package ItemInCode, then draws one serial
        ' through fGetSerialNoMain. Returns True with pstrSerial set, or False when any serial
        ' step fails.
        fMakeDelvSerial = False
        '*****************************************************
        'Obtain a serial number for delivery pallet

        mstructKey.PicsType = gstrctKDHT.strPackType
        mstructKey.Cstmid = gstrctKDHT.strCstmid
        mstructKey.CstmCode = gstrctKDHT.strCstmCode
        mstructKey.CenterCode = gstrctCALNOREX.strCenterCode
        mstructKey.Bhk = gstrctCALNOREX.strBhk
        mstructKey.ItemID = "W"
        mstructKey.ItemCode = gstrctPPDispPart.strItemInCode                   'Package item code (NOT component item code.).

        If fGetSerialNoMain(1, pstrSerial) = False Then
            Exit Function
        End If

        fMakeDelvSerial = True
    End Function

    'Obtain serial number
    Public Function fGetSerialNoMain(ByVal pintLabelCount As Integer, ByRef pstrSerialNo As String) As Boolean
        ' Draws pintLabelCount serials. wfGetSerial updates PSERIAL, then the loop steps the start
        ' value up pintLabelCount times. Trace with a stored '000041' and a count of 1:
        ' wfSerialFrom gives '000042', wfSerialTo stores '000042', and the loop returns '000043'.
        ' No method in this chain catches exceptions, so a non-numeric stored serial makes the
        ' conversion throw to the caller.
        Dim i As Integer
        Dim wstrSerialTo As String
        Dim wstrSerialFrom As String
        Dim wstrSerialNo As String

        fGetSerialNoMain = False

        ' Must be set before wfGetSerial, because wfSerialTo reads it to compute the end of the
        ' range.
        mintLabelCount = pintLabelCount

        If wfGetSerial(wstrSerialFrom, wstrSerialTo) = False Then
            Exit Function
        End If

        wstrSerialNo = wstrSerialFrom

        ' A count of 0 or less skips the loop and returns the range start unchanged. Reaching
        ' '999999' wraps to '000001', so a start of '999998' with one label returns '000001'.
        For i = 0 To mintLabelCount - 1
            wstrSerialNo = CStr(CInt(wstrSerialNo) + 1).PadLeft(6, "0"c)
            If wstrSerialNo = "999999" Then
                wstrSerialNo = "000001"
            End If
        Next i

        pstrSerialNo = wstrSerialNo

        fGetSerialNoMain = True

    End Function

    '------------------------------------------------------------------------------
    'Function :  Call chain
    Private Function wfGetSerial(ByRef pstrSerialFrom As String, ByRef pstrSerialTo As String) As Boolean

        ' Reads the stored serial, computes the start and end of the range, deletes the stored row
        ' if one existed, then inserts the end value as the new stored serial. Deleting first
        ' keeps a single row per seven-field key, which suits wfSearchPserial reading only the
        ' first row it gets. Returns False when the search, the delete or the insert fails.
        Dim wstrSerialP As String

        wfGetSerial = False

        If wfSearchPserial(wstrSerialP) = False Then
            Exit Function
        End If

        ' The start comes from the stored value, or is '000001' when none exists; the end follows
        ' from the start and mintLabelCount.
        pstrSerialFrom = wfSerialFrom(wstrSerialP)

        pstrSerialTo = wfSerialTo(pstrSerialFrom)

        ' Serial data exits.
        If wstrSerialP <> "" Then
            'Deliting Pserial
            If wfDelPserial() = False Then
                Exit Function
            End If
        End If

        ' Placing the keys on the table.
        If wfInsPserial(pstrSerialTo) = False Then
            Exit Function
        End If

        wfGetSerial = True

    End Function

    'Obtain a first serial number.
    Private Function wfSerialFrom(ByVal pstrGetData As String) As String

        'Serial data does NOT exit.
        If pstrGetData = "" Then
            wfSerialFrom = "000001"

        Else

            ' Six-digit zero-padded strings sort in the same order as their numbers, so '999998'
            ' and '999999' both wrap to '000001' and '000041' becomes '000042'. wfSearchPserial
            ' pads to six digits, which this comparison relies on.
            If pstrGetData >= "999998" Then
                wfSerialFrom = "000001"
            Else
                wfSerialFrom = CStr(CLng(pstrGetData) + 1).PadLeft(6, "0"c)
            End If

        End If

    End Function

    '------------------------------------------------------------------------------
    'Function :  Obtain Two/End serial number.
    Private Function wfSerialTo(ByVal pstrSerialFrom As String) As String
        ' End = start + mintLabelCount - 1, wrapped by subtracting 999998 once it passes 999998. A
        ' start of '999990' with 20 labels gives 1000009, then 11, returned as '000011'. With one
        ' label, the end equals the start.
        Dim iFirstNo As Integer

        iFirstNo = CInt(pstrSerialFrom) + mintLabelCount - 1

        If iFirstNo > 999998 Then       'If true:It reverts.
            iFirstNo = iFirstNo - 999998
        End If

        wfSerialTo = CStr(iFirstNo).PadLeft(6, "0"c)

    End Function

    'PSerial-File (ADD 940104).
    'Function :  Set Key data of Pserial.
    Private Sub wsSetPserialKey(ByRef pstrKey() As String, ByRef pstrKeyValue() As String)

        ' Fills the first seven slots of both arrays with the PSERIAL key columns and the matching
        ' mstructKey values. Callers pass arrays of at least seven elements, and wfInsPserial adds
        ' SerialNo and Filler in slots 7 and 8.
        pstrKey(0) = "PicsType"
        pstrKey(1) = "Cstmid"
        pstrKey(2) = "CstmCode"
        pstrKey(3) = "CenterCode"
        pstrKey(4) = "Bhk"
        pstrKey(5) = "ItemID"
        pstrKey(6) = "ItemCode"

        ' 'Placing the keys on the table.
        pstrKeyValue(0) = mstructKey.PicsType
        pstrKeyValue(1) = mstructKey.Cstmid
        pstrKeyValue(2) = mstructKey.CstmCode
        pstrKeyValue(3) = mstructKey.CenterCode
        pstrKeyValue(4) = mstructKey.Bhk
        pstrKeyValue(5) = mstructKey.ItemID
        pstrKeyValue(6) = mstructKey.ItemCode

    End Sub

    'Function:  If key exits,then delete.
    Private Function wfSearchPserial(ByRef pstrSerialNo As String) As Boolean
        ' Only reads PSERIAL and returns True whenever it does not throw. pstrSerialNo gets the
        ' first matching row's SerialNo, trimmed and zero-padded to six, or "" when no row
        ' matches. A row with an empty SerialNo gives '000000'. That still counts as an existing
        ' row, so wfGetSerial deletes it and restarts at '000001'.
        Dim strSQL As String
        Dim awstrKey(6) As String
        Dim awstrKeyValue(6) As String

        Dim wDic As Dictionary(Of String, String)
        Dim wValue As String
        Dim wCode As String

        wfSearchPserial = False

        Call wsSetPserialKey(awstrKey, awstrKeyValue)


        strSQL = ""
        strSQL = awstrKey(0) & " = '" & fSqlText(awstrKeyValue(0)) & "'"
        strSQL = strSQL & " and " & awstrKey(1) & " = '" & fSqlText(awstrKeyValue(1)) & "'"
        strSQL = strSQL & " and " & awstrKey(2) & " = '" & fSqlText(awstrKeyValue(2)) & "'"
        strSQL = strSQL & " and " & awstrKey(3) & " = '" & fSqlText(awstrKeyValue(3)) & "'"
        strSQL = strSQL & " and " & awstrKey(4) & " = '" & fSqlText(awstrKeyValue(4)) & "'"
        strSQL = strSQL & " and " & awstrKey(5) & " = '" & fSqlText(awstrKeyValue(5)) & "'"
        strSQL = strSQL & " and " & awstrKey(6) & " = '" & fSqlText(awstrKeyValue(6)) & "'"

        tmpStr = dbClient.Query("SELECT * FROM PSERIAL WHERE " & strSQL)

        wDic = New Dictionary(Of String, String)
        wCode = ""

        'Serial number  exits.
        If tmpStr.Count > 0 Then
            wDic = tmpStr(0)
            wValue = Nothing

            If wDic.TryGetValue("SerialNo", wValue) Then wCode = RTrim(wValue)

            pstrSerialNo = RTrim(wCode).PadLeft(6, "0"c)
        Else
            'Serial number  does NOT exit.
            pstrSerialNo = ""
        End If

        wfSearchPserial = True

    End Function

    'Function :  Creating a serial number for PserialData.   '***SERIALﾊﾞｶ
    Private Function wfInsPserial(ByVal pstrSerialTo As String) As Boolean
        ' Inserts the PSERIAL row with the seven key values, SerialNo set to the range end, and an
        ' eight-space Filler. Returns False when the insert reports no row.
        Dim i As Integer
        Dim strSQL As String
        Dim strSQLKeyName(8) As String
        Dim strSQLKeyValue(8) As String

        wfInsPserial = False

        'Initialize of each column data except the key.
        Call wsSetPserialKey(strSQLKeyName, strSQLKeyValue)

        strSQLKeyName(7) = "SerialNo"
        strSQLKeyValue(7) = pstrSerialTo

        strSQLKeyName(8) = "Filler"
        strSQLKeyValue(8) = Space(8)


        'Add a column data to PSerial file.
        strSQL = "INSERT INTO PSERIAL ("

        ' Both loops run to index 8, tied to the nine-element arrays declared above.
        For i = 0 To 8
            strSQL = strSQL & strSQLKeyName(i) & ","
        Next

        strSQL = strSQL & " ) VALUES ("

        For i = 0 To 8
            If Not (i = 8) Then
                strSQL = strSQL & "'" & fSqlText(strSQLKeyValue(i)) & "',"
            Else
                strSQL = strSQL & "'" & fSqlText(strSQLKeyValue(i)) & "'"
            End If
        Next

        strSQL = strSQL & ")"

        affected_rows = dbClient.Execute(strSQL)
        If affected_rows = 0 Then
            Exit Function
        End If

        wfInsPserial = True

    End Function

    'Function :  Delete serial number.
    Private Function wfDelPserial() As Boolean
        ' Deletes by the full seven-field key. If no row is deleted, for example when no row
        ' matches the key anymore, it returns False and wfGetSerial fails before inserting.
        Dim wstrSQLKeyName(6) As String
        Dim wstrSQLKeyValue(6) As String
        Dim strSQL As String

        wfDelPserial = False

        Call wsSetPserialKey(wstrSQLKeyName, wstrSQLKeyValue)         'Set of a Key data

        strSQL = ""
        strSQL = wstrSQLKeyName(0) & " = '" & fSqlText(wstrSQLKeyValue(0)) & "'"
        strSQL = strSQL & " and " & wstrSQLKeyName(1) & " = '" & fSqlText(wstrSQLKeyValue(1)) & "'"
        strSQL = strSQL & " and " & wstrSQLKeyName(2) & " = '" & fSqlText(wstrSQLKeyValue(2)) & "'"
        strSQL = strSQL & " and " & wstrSQLKeyName(3) & " = '" & fSqlText(wstrSQLKeyValue(3)) & "'"
        strSQL = strSQL & " and " & wstrSQLKeyName(4) & " = '" & fSqlText(wstrSQLKeyValue(4)) & "'"
        strSQL = strSQL & " and " & wstrSQLKeyName(5) & " = '" & fSqlText(wstrSQLKeyValue(5)) & "'"
        strSQL = strSQL & " and " & wstrSQLKeyName(6) & " = '" & fSqlText(wstrSQLKeyValue(6)) & "'"

        affected_rows = dbClient.Execute("DELETE FROM PSERIAL WHERE " & strSQL)
        If affected_rows = 0 Then
            Exit Function
        End If

        wfDelPserial = True

    End Function


    Private Function fSetStock(ByVal pstrKey As String) As Integer
        ' Adds a STOCK record modelled on the first row of tmpStrSTOCK. Location, SerialNo and Qty
        ' are replaced by the delivery label values strDLoctn, strDSerial and strDQty, and
        ' ZaikoStatus is set to '3'; the other columns are copied after RTrim. Returns 0 after a
        ' reported insert, and also when tmpStrSTOCK is empty and nothing is inserted. Returns -1
        ' when the insert reports no row or an exception is logged.
        Dim wKey(19) As String
        Dim wKeyData(19) As String
        Dim strSQL As String
        Dim i As Integer

        fSetStock = -1

        Try
            Dim wDic As Dictionary(Of String, String)

            Dim wValue As String
            Dim PicsType As String
            Dim Cstmid As String
            Dim CstmCode As String
            Dim CenterCode As String
            Dim Bhk As String
            Dim Location As String
            Dim SerialNo As String
            Dim SerialID As String
            Dim Filler1 As String
            Dim Itemid As String
            Dim ItemCode As String
            Dim DispItemCode As String
            Dim Qty As String
            Dim ItemWeight As String
            Dim ZaikoStatus As String
            Dim StockDate As String
            Dim StockTime As String
            Dim StockEmp As String
            Dim CartonType As String
            Dim Filler2 As String


            wDic = New Dictionary(Of String, String)
            PicsType = ""
            Cstmid = ""
            CstmCode = ""
            CenterCode = ""
            Bhk = ""
            Location = ""
            SerialNo = ""
            SerialID = ""
            Filler1 = ""
            Itemid = ""
            ItemCode = ""
            DispItemCode = ""
            Qty = ""
            ItemWeight = ""
            ZaikoStatus = ""
            StockDate = ""
            StockTime = ""
            StockEmp = ""
            CartonType = ""
            Filler2 = ""
            strSQL = ""


            ' An empty tmpStrSTOCK skips the insert and still returns 0.
            If tmpStrSTOCK.Count > 0 Then

                wDic = tmpStrSTOCK(0)
                wValue = Nothing

                If wDic.TryGetValue("PicsType", wValue) Then PicsType = RTrim(wValue)
                If wDic.TryGetValue("Cstmid", wValue) Then Cstmid = RTrim(wValue)
                If wDic.TryGetValue("CstmCode", wValue) Then CstmCode = RTrim(wValue)
                If wDic.TryGetValue("CenterCode", wValue) Then CenterCode = RTrim(wValue)
                If wDic.TryGetValue("Bhk", wValue) Then Bhk = RTrim(wValue)
                If wDic.TryGetValue("Location", wValue) Then Location = RTrim(wValue)
                If wDic.TryGetValue("SerialNo", wValue) Then SerialNo = RTrim(wValue)
                If wDic.TryGetValue("SerialID", wValue) Then SerialID = RTrim(wValue)
                If wDic.TryGetValue("Filler1", wValue) Then Filler1 = RTrim(wValue)
                If wDic.TryGetValue("Itemid", wValue) Then Itemid = RTrim(wValue)
                If wDic.TryGetValue("ItemCode", wValue) Then ItemCode = RTrim(wValue)
                If wDic.TryGetValue("DispItemCode", wValue) Then DispItemCode = RTrim(wValue)
                If wDic.TryGetValue("Qty", wValue) Then Qty = RTrim(wValue)
                If wDic.TryGetValue("ItemWeight", wValue) Then ItemWeight = RTrim(wValue)
                If wDic.TryGetValue("ZaikoStatus", wValue) Then ZaikoStatus = RTrim(wValue)
                If wDic.TryGetValue("StockDate", wValue) Then StockDate = RTrim(wValue)
                If wDic.TryGetValue("StockTime", wValue) Then StockTime = RTrim(wValue)
                If wDic.TryGetValue("StockEmp", wValue) Then StockEmp = RTrim(wValue)
                If wDic.TryGetValue("CartonType", wValue) Then CartonType = RTrim(wValue)
                If wDic.TryGetValue("Filler2", wValue) Then Filler2 = RTrim(wValue)

                ' KEY : PicsType + Cstm + Center
                wKey(0) = "PicsType"
                wKeyData(0) = PicsType
                wKey(1) = "Cstmid"
                wKeyData(1) = Cstmid
                wKey(2) = "CstmCode"
                wKeyData(2) = CstmCode
                wKey(3) = "CenterCode"
                wKeyData(3) = CenterCode
                ' KEY : Bhk + Item-Code
                wKey(4) = "Bhk"
                wKeyData(4) = Bhk
                wKey(5) = "Location"
                ' The location, serial and quantity come from gstrctDelvLabelData, not from the
                ' copied row, so the label data must be filled before this runs.
                wKeyData(5) = gstrctDelvLabelData.strDLoctn
                wKey(6) = "SerialNo"
                wKeyData(6) = gstrctDelvLabelData.strDSerial
                wKey(7) = "SerialID"
                wKeyData(7) = SerialID
                wKey(8) = "Filler1"
                wKeyData(8) = Filler1
                wKey(9) = "Itemid"
                wKeyData(9) = Itemid
                wKey(10) = "ItemCode"
                wKeyData(10) = ItemCode
                wKey(11) = "DispItemCode"
                wKeyData(11) = DispItemCode
                wKey(12) = "Qty"
                wKeyData(12) = gstrctDelvLabelData.strDQty
                wKey(13) = "ItemWeight"
                wKeyData(13) = ItemWeight
                wKey(14) = "ZaikoStatus"
                ' The new record is always written with status 3, whatever status the model row
                ' had.
                wKeyData(14) = "3"
                wKey(15) = "StockDate"
                wKeyData(15) = StockDate
                wKey(16) = "StockTime"
                wKeyData(16) = StockTime
                wKey(17) = "StockEmp"
                wKeyData(17) = StockEmp
                wKey(18) = "CartonType"
                wKeyData(18) = CartonType
                wKey(19) = "Filler2"
                wKeyData(19) = Filler2


                strSQL = "INSERT INTO STOCK ("

                ' Both loops cover indexes 0 to 19, matching the 20-element arrays. Adding a
                ' column means raising both array bounds and both loop bounds.
                For i = 0 To 19
                    strSQL = strSQL & wKey(i) & ","
                Next

                strSQL = strSQL & " ) VALUES ("

                For i = 0 To 19
                    If Not (i = 19) Then
                        strSQL = strSQL & "'" & fSqlText(wKeyData(i)) & "',"
                    Else
                        strSQL = strSQL & "'" & fSqlText(wKeyData(i)) & "'"
                    End If
                Next

                strSQL = strSQL & ")"

                affected_rows = dbClient.Execute(strSQL)
                If affected_rows = 0 Then
                    Exit Function
                End If

            End If

            fSetStock = 0

            Exit Function

        Catch ex As Exception
            sErrLog(gAppName, "fSetStock", ex.ToString())
        Finally

        End Try

    End Function

    '*****************************************************************************************
    'Function name:	fDeleteStock
    'Outline	: Delete a LABEL from stock file
    'Argument	: pstrKey         (i) if : Scanning  of index number.
    'Return values: Semi-finished product button Scanning.
    '               0 = fine
    '               -1 = it is an error. If has an error ,then it returns to regular code.
    '*****************************************************************************************
    Private Function fDeleteStock(ByVal pstrKey As String) As Integer
        ' Works only on a D work row in tmpStrCP. The STOCK record is found by the customer and
        ' center fields, Location from StockLctn, Itemid and ItemCode from ItemInID and
        ' ItemInCode, Qty from BunkatuJ and SerialNo. Status 7 deletes the record; any other
        ' status sets ZaikoStatus to 'E'. Returns 1 after either change and 0 when no STOCK record
        ' matches. Returns -1 for a non-D or empty work row, a delete or update that changed
        ' nothing, or a logged exception.
        Dim awstrFieldName(9) As String
        Dim awstrData(9) As String
        Dim strSQL As String
        Dim lngResult As Integer
        Dim pstrKey_w As String

        Dim wDic As Dictionary(Of String, String)

        Dim wValue As String

        Dim PicsType As String
        Dim Cstmid As String
        Dim CstmCode As String
        Dim CenterCode As String
        Dim Bhk As String
        Dim StockLctn As String
        Dim Itemid As String
        Dim ItemCode As String
        Dim Qty As String
        Dim SerialNo As String
        Dim strStatus As String

        lngResult = -1

        pstrKey_w = "STOCK01"

        'Write a values of each LABEL fields from obtained values above.

        fDeleteStock = -1

        Try

            wDic = New Dictionary(Of String, String)

            'Get a values of each fields(characters) from obtained records.

            If tmpStrCP.Count > 0 Then
                wDic = tmpStrCP(0)
                wValue = Nothing

                PicsType = Nothing
                Cstmid = Nothing
                CstmCode = Nothing
                CenterCode = Nothing
                Bhk = Nothing
                StockLctn = Nothing
                Itemid = Nothing
                ItemCode = Nothing
                Qty = Nothing
                SerialNo = Nothing

                If wDic.TryGetValue("PicsType", wValue) Then PicsType = RTrim(wValue)
                If wDic.TryGetValue("Cstmid", wValue) Then Cstmid = RTrim(wValue)
                If wDic.TryGetValue("CstmCode", wValue) Then CstmCode = RTrim(wValue)
                If wDic.TryGetValue("CenterCode", wValue) Then CenterCode = RTrim(wValue)
                If wDic.TryGetValue("Bhk", wValue) Then Bhk = RTrim(wValue)
                If wDic.TryGetValue("StockLctn", wValue) Then StockLctn = RTrim(wValue)
                If wDic.TryGetValue("ItemInID", wValue) Then Itemid = RTrim(wValue)
                If wDic.TryGetValue("ItemInCode", wValue) Then ItemCode = RTrim(wValue)
                ' Qty is matched against BunkatuJ, so the STOCK record must hold exactly the work
                ' row's quantity to be found.
                If wDic.TryGetValue("BunkatuJ", wValue) Then Qty = RTrim(wValue)
                If wDic.TryGetValue("SerialNo", wValue) Then SerialNo = RTrim(wValue)

                If RTrim(Itemid) = "D" Then            'Item
                    ' KEY : CenterCode + Bhk + CstmCode + Cstmid + ItemCode
                    awstrFieldName(0) = "PicsType"
                    awstrData(0) = RTrim(PicsType)
                    awstrFieldName(1) = "Cstmid"
                    awstrData(1) = RTrim(Cstmid)
                    awstrFieldName(2) = "CstmCode"
                    awstrData(2) = RTrim(CstmCode)
                    awstrFieldName(3) = "CenterCode"
                    awstrData(3) = RTrim(CenterCode)
                    awstrFieldName(4) = "Bhk"
                    awstrData(4) = RTrim(Bhk)
                    awstrFieldName(5) = "Location"
                    awstrData(5) = RTrim(StockLctn)
                    awstrFieldName(6) = "Itemid"
                    awstrData(6) = RTrim(Itemid)
                    awstrFieldName(7) = "ItemCode"
                    awstrData(7) = RTrim(ItemCode)
                    awstrFieldName(8) = "Qty"
                    awstrData(8) = RTrim(Qty)
                    awstrFieldName(9) = "SerialNo"
                    awstrData(9) = RTrim(SerialNo)

                    strSQL = ""
                    strSQL = awstrFieldName(0) & " = '" & fSqlText(awstrData(0)) & "' and "
                    strSQL = strSQL & awstrFieldName(1) & " = '" & fSqlText(awstrData(1)) & "' and "
                    strSQL = strSQL & awstrFieldName(2) & " = '" & fSqlText(awstrData(2)) & "' and "
                    strSQL = strSQL & awstrFieldName(3) & " = '" & fSqlText(awstrData(3)) & "' and "
                    strSQL = strSQL & awstrFieldName(4) & " = '" & fSqlText(awstrData(4)) & "' and "
                    strSQL = strSQL & awstrFieldName(5) & " = '" & fSqlText(awstrData(5)) & "' and "
                    strSQL = strSQL & awstrFieldName(6) & " = '" & fSqlText(awstrData(6)) & "' and "
                    strSQL = strSQL & awstrFieldName(7) & " = '" & fSqlText(awstrData(7)) & "' and "
                    strSQL = strSQL & awstrFieldName(8) & " = '" & fSqlText(awstrData(8)) & "' and "
                    strSQL = strSQL & awstrFieldName(9) & " = '" & fSqlText(awstrData(9)) & "'"

                    tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strSQL)

                    wDic = New Dictionary(Of String, String)

                    If tmpStr.Count > 0 Then
                        wDic = tmpStr(0)
                        wValue = Nothing
                        strStatus = Nothing

                        If wDic.TryGetValue("ZaikoStatus", wValue) Then strStatus = RTrim(wValue)

                        If strStatus = "7" Then
                            ' The delete and the update use the query filter, so every STOCK
                            ' record with identical key values is affected, not only the first one
                            ' read.
                            affected_rows = dbClient.Execute("DELETE FROM STOCK WHERE " & strSQL)
                            If affected_rows = 0 Then
                                Exit Function
                            End If
                        Else
                            affected_rows = dbClient.Execute("UPDATE STOCK SET ZaikoStatus='E' WHERE " & strSQL)
                            If affected_rows = 0 Then
                                Exit Function
                            End If
                        End If

                        fDeleteStock = 1
                    Else
                        fDeleteStock = 0
                        Exit Function

                    End If
                End If

            End If

            ' Also reached for a non-D or empty work row, which returns -1.
            Exit Function

        Catch ex As Exception
            sErrLog(gAppName, "fDeleteStock", ex.ToString())
        Finally

        End Try

    End Function


    ''' <summary>
    ''' For a P item, finds its STOCK row by the PACKCP fields and pstrSerial. When that row's
    ''' status is 5 or 3, it passes the row to fUpdStock with status 7. Returns -1 when no STOCK row
    ''' matches, when fGetStockStatus fails, when the status is neither 5 nor 3, when fUpdStock
    ''' returns -1, or on an exception. A non-P row returns 0 without any
    ''' change.
    ''' </summary>
    Private Function fUpdateStock2(ByVal pstrKey As String, ByVal pstrSerial As String) As Integer

        Dim awstrFieldName(9) As String
        Dim awstrData(9) As String
        Dim strSQL As String
        Dim lngResult As Integer

        Dim strStockStatus As String
        Dim pstrKey3 As String

        Dim wDic As Dictionary(Of String, String)

        Dim wValue As String

        Dim PicsType As String
        Dim Cstmid As String
        Dim CstmCode As String
        Dim CenterCode As String
        Dim Bhk As String
        Dim StockLctn As String
        Dim Itemid As String
        Dim ItemCode As String
        Dim Qty As String

        lngResult = -1

        pstrKey3 = "STOCK01"

        'Write a values of each LABEL fields from obtained values above.

        fUpdateStock2 = -1

        Try
            wDic = New Dictionary(Of String, String)

            'Get a values of each fields(characters) from obtained records.

            If tmpStrCP.Count > 0 Then
                ' An empty tmpStrCP skips everything and returns 0 without any change.
                wDic = tmpStrCP(0)
                wValue = Nothing

                PicsType = ""
                Cstmid = ""
                CstmCode = ""
                CenterCode = ""
                Bhk = ""
                StockLctn = ""
                Itemid = ""
                ItemCode = ""
                Qty = ""

                ' Values are kept untrimmed here and trimmed when placed in awstrData. SerialNo
                ' uses pstrSerial exactly as given.
                If wDic.TryGetValue("PicsType", wValue) Then PicsType = wValue
                If wDic.TryGetValue("Cstmid", wValue) Then Cstmid = wValue
                If wDic.TryGetValue("CstmCode", wValue) Then CstmCode = wValue
                If wDic.TryGetValue("CenterCode", wValue) Then CenterCode = wValue
                If wDic.TryGetValue("Bhk", wValue) Then Bhk = wValue
                If wDic.TryGetValue("StockLctn", wValue) Then StockLctn = wValue
                If wDic.TryGetValue("ItemInID", wValue) Then Itemid = wValue
                If wDic.TryGetValue("ItemInCode", wValue) Then ItemCode = wValue
                If wDic.TryGetValue("BunkatuJ", wValue) Then Qty = wValue

                If RTrim(Itemid) = "P" Then            'Item
                    ' KEY : CenterCode + Bhk + CstmCode + Cstmid + ItemCode
                    awstrFieldName(0) = "PicsType"
                    awstrData(0) = RTrim(PicsType)
                    awstrFieldName(1) = "Cstmid"
                    awstrData(1) = RTrim(Cstmid)
                    awstrFieldName(2) = "CstmCode"
                    awstrData(2) = RTrim(CstmCode)
                    awstrFieldName(3) = "CenterCode"
                    awstrData(3) = RTrim(CenterCode)
                    awstrFieldName(4) = "Bhk"
                    awstrData(4) = RTrim(Bhk)
                    awstrFieldName(5) = "Location"
                    awstrData(5) = RTrim(StockLctn)
                    awstrFieldName(6) = "Itemid"
                    awstrData(6) = RTrim(Itemid)
                    awstrFieldName(7) = "ItemCode"
                    awstrData(7) = RTrim(ItemCode)
                    awstrFieldName(8) = "Qty"
                    awstrData(8) = RTrim(Qty)
                    awstrFieldName(9) = "SerialNo"
                    awstrData(9) = pstrSerial

                    strSQL = ""
                    strSQL = awstrFieldName(0) & " = '" & fSqlText(awstrData(0)) & "'"
                    strSQL = strSQL & " and " & awstrFieldName(1) & " = '" & fSqlText(awstrData(1)) & "'"
                    strSQL = strSQL & " and " & awstrFieldName(2) & " = '" & fSqlText(awstrData(2)) & "'"
                    strSQL = strSQL & " and " & awstrFieldName(3) & " = '" & fSqlText(awstrData(3)) & "'"
                    strSQL = strSQL & " and " & awstrFieldName(4) & " = '" & fSqlText(awstrData(4)) & "'"
                    strSQL = strSQL & " and " & awstrFieldName(5) & " = '" & fSqlText(awstrData(5)) & "'"
                    strSQL = strSQL & " and " & awstrFieldName(6) & " = '" & fSqlText(awstrData(6)) & "'"
                    strSQL = strSQL & " and " & awstrFieldName(7) & " = '" & fSqlText(awstrData(7)) & "'"
                    strSQL = strSQL & " and " & awstrFieldName(8) & " = '" & fSqlText(awstrData(8)) & "'"
                    strSQL = strSQL & " and " & awstrFieldName(9) & " = '" & fSqlText(awstrData(9)) & "'"

                    tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strSQL)
                    ' The STOCK query only shows that a record exists. The status comes from
                    ' fGetStockStatus and the change from fUpdStock, both called with pstrKey and
                    ' not with the record fetched here.
                    If tmpStr.Count > 0 Then
                        If fGetStockStatus(strStockStatus, pstrKey, 1) <> 0 Then
                            Exit Function
                        End If

                        If (strStockStatus = "5") OrElse (strStockStatus = "3") Then
                            lngResult = fUpdStock(pstrKey, "7", 1)  'in LabelData
                        Else
                            lngResult = -1
                        End If
                        If lngResult = -1 Then
                            Exit Function
                        End If
                    Else
                        Exit Function
                    End If

                End If
            End If


            fUpdateStock2 = 0
            Exit Function

        Catch ex As Exception
            sErrLog(gAppName, "fUpdateStock2", ex.ToString())
        Finally

        End Try

    End Function

    Public Function fCheckPackCP(ByVal pstrItemGr As String, Optional ByVal pstrFlag As String = "1") As Integer

        ' Checks the PickFlag of the carton's PACKCP header entries (blank SortLctn1 to 3,
        ' ItemInCode and TempSerial) for pstrItemGr. Returns -1 when nothing comes back or an
        ' exception is logged, and 1 when every row read carries pstrFlag. Returns 0 when some row
        ' does not, or when the first row's ItemGr or ItemCode differ after RTrim.
        Dim awstrFieldName(6) As String
        Dim awstrData(6) As String
        Dim strSQL As String
        Dim lngResult As Integer
        Dim pstrKey As String

        Dim wDic As Dictionary(Of String, String)

        Dim wValue As String
        Dim ItemGr As String
        Dim ItemCode As String
        Dim PickFlag As String
        Dim wRecCnt As Integer

        fCheckPackCP = -1

        lngResult = -1

        ' KEY : ItemGr + ItemCode
        pstrKey = "KEYCP01"

        awstrFieldName(0) = "ItemGr"
        awstrData(0) = pstrItemGr
        awstrFieldName(1) = "ItemCode"
        ' The carton key uses the pstrItemGr argument, not the global group code, together with
        ' gstrctPPDisp.strCrtnNo.
        awstrData(1) = Mid(pstrItemGr, 1, 20) & gstrctPPDisp.strCrtnNo
        awstrFieldName(2) = "SortLctn1"
        awstrData(2) = Space(5)
        awstrFieldName(3) = "SortLctn2"
        awstrData(3) = Space(5)
        awstrFieldName(4) = "SortLctn3"
        awstrData(4) = Space(5)
        awstrFieldName(5) = "ItemInCode"
        awstrData(5) = Space(30)
        awstrFieldName(6) = "TempSerial"
        awstrData(6) = Space(6)

        Try
            strSQL = ""
            strSQL = awstrFieldName(0) & " = '" & fSqlText(awstrData(0)) & "'"
            strSQL = strSQL & " and " & awstrFieldName(1) & " = '" & fSqlText(awstrData(1)) & "'"
            strSQL = strSQL & " and " & awstrFieldName(2) & " = '" & fSqlText(awstrData(2)) & "'"
            strSQL = strSQL & " and " & awstrFieldName(3) & " = '" & fSqlText(awstrData(3)) & "'"
            strSQL = strSQL & " and " & awstrFieldName(4) & " = '" & fSqlText(awstrData(4)) & "'"
            strSQL = strSQL & " and " & awstrFieldName(5) & " = '" & fSqlText(awstrData(5)) & "'"
            strSQL = strSQL & " and " & awstrFieldName(6) & " = '" & fSqlText(awstrData(6)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSQL)

            wDic = New Dictionary(Of String, String)

            ItemGr = ""
            ItemCode = ""
            PickFlag = ""

            wRecCnt = 0

            If tmpStr.Count > 0 Then
                Do
                    wDic = tmpStr(wRecCnt)
                    wValue = Nothing
                    If wDic.TryGetValue("ItemGr", wValue) Then ItemGr = RTrim(wValue)
                    If wDic.TryGetValue("ItemCode", wValue) Then ItemCode = RTrim(wValue)
                    If wDic.TryGetValue("PickFlag", wValue) Then PickFlag = RTrim(wValue)

                    If RTrim(ItemGr) = RTrim(awstrData(0)) AndAlso RTrim(ItemCode) = RTrim(awstrData(1)) Then           'Component=(P)ackage item
                        ' Trace with pstrFlag '1' and flags '1', '1', '0': -1, then 1, 1, 0. Since
                        ' 0 is never raised back to 1, flags '0', '1' also give 0.
                        If RTrim(PickFlag) = pstrFlag Then
                            If fCheckPackCP = -1 Then
                                fCheckPackCP = 1
                            End If
                        Else
                            fCheckPackCP = 0

                        End If
                    Else
                        ' A row that does not match ends the scan. The result already reached
                        ' stands, and the scan yields 0 only if nothing had been decided yet.
                        If fCheckPackCP = -1 Then
                            fCheckPackCP = 0
                        End If
                        Exit Do
                    End If

                    wRecCnt = wRecCnt + 1
                    If tmpStr.Count = wRecCnt Then
                        Exit Do
                    End If

                Loop

            Else
                Exit Function
            End If

            Exit Function

        Catch ex As Exception
            sErrLog(gAppName, "fCheckPackCP", ex.ToString())
        Finally

        End Try

    End Function

    'LOCATION-File
    Public Function fReleaseLctn(ByVal pstrLctn As String) As Integer
        ' Looks up the LOCATION record for the current center and Bhk at pstrLctn with a blank
        ' Product, and clears AkiKB to '0' when its Qty is zero. Only the first row returned is
        ' examined. Returns 0 when that row matches, whether or not it was updated. Returns -1
        ' when no row comes back, the first row differs after RTrim, the update changes nothing
        ' (logged as 'Error'), or an exception is logged.
        Dim strSQL As String
        Dim wstrKeyNm(3) As String
        Dim wstrKeyData(3) As String
        Dim pstrKey As String

        Dim lngResult As Integer
        Dim wCnt As Integer
        Dim wintP As Integer

        Dim wDic As Dictionary(Of String, String)
        Dim wValue As String

        Dim wCenterCode As String
        Dim wBhk As String
        Dim wLocation As String
        Dim wProduct As String
        Dim wQty As String

        Dim wAkiKbn As Boolean

        lngResult = -1
        wintP = -1
        wAkiKbn = False

        pstrKey = "KEY1"

        fReleaseLctn = -1

        wstrKeyNm(0) = "CenterCode"
        wstrKeyData(0) = gstrctCALNOREX.strCenterCode
        wstrKeyNm(1) = "Bhk"
        wstrKeyData(1) = gstrctCALNOREX.strBhk
        wstrKeyNm(2) = "Location"
        wstrKeyData(2) = pstrLctn
        wstrKeyNm(3) = "Product"
        wstrKeyData(3) = Space(6)


        Try

            ' LOCATION-file Reading.
            strSQL = ""
            strSQL = wstrKeyNm(0) & " = '" & fSqlText(wstrKeyData(0)) & "' and "
            strSQL = strSQL & wstrKeyNm(1) & " = '" & fSqlText(wstrKeyData(1)) & "' and "
            strSQL = strSQL & wstrKeyNm(2) & " = '" & fSqlText(wstrKeyData(2)) & "' and "
            strSQL = strSQL & wstrKeyNm(3) & " = '" & fSqlText(wstrKeyData(3)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strSQL)

            wDic = New Dictionary(Of String, String)

            wCnt = 0
            'Record obtained from LOCATION-File.
            If tmpStr.Count > 0 Then

                wDic = tmpStr(wCnt)
                wValue = Nothing
                wCenterCode = Nothing
                wBhk = Nothing
                wLocation = Nothing
                wProduct = Nothing
                wQty = Nothing

                If wDic.TryGetValue("CenterCode", wValue) Then wCenterCode = RTrim(wValue)
                If wDic.TryGetValue("Bhk", wValue) Then wBhk = RTrim(wValue)
                If wDic.TryGetValue("Location", wValue) Then wLocation = RTrim(wValue)
                If wDic.TryGetValue("Product", wValue) Then wProduct = RTrim(wValue)
                If wDic.TryGetValue("Qty", wValue) Then wQty = RTrim(wValue)

                If RTrim(wCenterCode) = RTrim(wstrKeyData(0)) Then
                    If RTrim(wBhk) = RTrim(wstrKeyData(1)) Then
                        If RTrim(wLocation) = RTrim(wstrKeyData(2)) Then


                            ' wstrKeyData(3) takes the Product, but strSQL was built before this,
                            ' so the update still filters on the blank Product.
                            wstrKeyData(3) = RTrim(wProduct)

                            'Rewrite in item records.
                            If CInt(RTrim(wQty)) = 0 Then
                                wAkiKbn = True

                            End If
                        Else
                            Exit Function
                        End If
                    Else
                        Exit Function
                    End If
                Else
                    Exit Function
                End If

            Else
                Exit Function
            End If

            If wAkiKbn = True Then
                'Amount is 0.
                affected_rows = dbClient.Execute("UPDATE LOCATION SET AkiKB='0' WHERE " & strSQL)
                If affected_rows = 0 Then
                    Call sErrLog(gAppName, "fReleaseLctn", "Error")
                    Exit Function
                End If
            End If

            fReleaseLctn = 0
            Exit Function

        Catch ex As Exception
            sErrLog(gAppName, "fReleaseLctn", ex.ToString())
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Prepares a value for a single-quoted SQL literal: Nothing becomes "" and each single quote
    ''' is doubled, so it's becomes it''s. Every WHERE, SET and VALUES value in this module passes
    ''' through it; column names do not.
    ''' </summary>
    Private Function fSqlText(ByVal pstrValue As String) As String
        If pstrValue Is Nothing Then
            Return ""
        End If
        Return pstrValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' The seven PSERIAL key values, in the same order in which wsSetPserialKey writes them out as
    ''' columns.
    ''' </summary>
    Private Structure M_STRUCT_KEY
        Public PicsType As String
        Public Cstmid As String
        Public CstmCode As String
        Public CenterCode As String
        Public Bhk As String
        Public ItemID As String
        Public ItemCode As String
    End Structure

End Module

''' <summary>
''' Builds the print data for carton labels of one item group and helps with network and folder
''' setup. Both label builders read PACKCP rows, and fMakeLabelData also reads PACKCJ rows, through
''' the Btrieve client. They walk the carton numbers from gstrctPPDisp.strCrtnFrom to strCrtnTo and
''' form each carton's item code from the first 20 characters of gstrctCALNOREX.strItemGr plus a
''' 5-digit carton number. They then choose a label type and hand the lines to fPrintProc or
''' fPrintProc2. fMakeLabelData2 stores its PACKCP result in tmpStrPACKCP, which fGetPrintKind
''' scans, so that list must be filled before fGetPrintKind runs. Every function logs exceptions
''' through sErrLog and reports failure as gFNC_ABNORMAL.
''' </summary>
Module modPublic050

    ''' <summary>
    ''' Query takes a WHERE condition inside a SELECT text and returns the rows as a list of
    ''' dictionaries, keyed by column name, with string values.
    ''' </summary>
    Private dbClient As BTClientLib.BtrieveDbClient
    ''' <summary>
    ''' Scratch holder for the latest query result, overwritten by every later query, so it only
    ''' ever holds the most recent rows.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    ''' <summary>
    ''' Filled by fMakeLabelData2 and scanned by fGetPrintKind; if it is still Nothing,
    ''' fGetPrintKind throws on Count, logs it and returns abnormal.
    ''' </summary>
    Public tmpStrPACKCP As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Filled by fMakeLabelData and passed to fSearchPackCP2 for each carton, because tmpStr is
    ''' overwritten by the queries inside the loop.
    ''' </summary>
    Public tmpStrCP2 As List(Of Dictionary(Of String, String))
    '------------------------------------------------------------------------------
    'Function Name  : fEditIPAddress
    'Content        : IPAddress編集処理
    'Argument       : ByRef pstrIPAddress As String
    'ReturnValues   : 0≦:正常同期
    '                 0>:異常終了
    'Create         : 2011/10/07
    'Update         :
    '------------------------------------------------------------------------------
    Public Function fEditIPAddress(ByRef pstrIPAddress As String) As Integer

        ' The result starts abnormal, so a non-numeric value, an exception or the GoTo jump all
        ' leave it unchanged.
        fEditIPAddress = gFNC_ABNORMAL
        Dim strIP As String

        Try
            ' Expects twelve digits read as four groups of three, e.g. "192168001010" splits into
            ' "192", "168", "001" and "010", each passed to fIntZerosapress and joined with dots;
            ' a shorter numeric string gives empty groups, because Mid past the end returns "".
            If IsNumeric(pstrIPAddress) Then
                strIP = fIntZerosapress(Mid(pstrIPAddress, 1, 3)) & "." & _
                fIntZerosapress(Mid(pstrIPAddress, 4, 3)) & "." & _
                fIntZerosapress(Mid(pstrIPAddress, 7, 3)) & "." & _
                fIntZerosapress(Mid(pstrIPAddress, 10, 3))
                ' The parameter is ByRef, so the caller's variable is replaced only on this path;
                ' on failure it keeps its original text.
                pstrIPAddress = strIP
            Else
                '※ GoTo文使用
                GoTo fEditIPAddress_err
            End If

            fEditIPAddress = gFNC_NORMAL

        Catch ex As Exception

            Call sErrLog(gAppName, "fEditIPAddress", ex.ToString)

        End Try

' The GoTo lands here, after the normal-result assignment, so a non-numeric address returns
' gFNC_ABNORMAL without any log entry.
fEditIPAddress_err:

    End Function

    '------------------------------------------------------------------------------
    'Function Name  : fMakeFolder
    'Content        : フォルダーの作成処理
    'Argument       : pstrFolder　As String
    '               : intAttr　As Integer
    'ReturnValues   : 0≦:正常終了
    '                 0>:異常終了
    'Create         : 2011/10/07
    'Update         :
    '------------------------------------------------------------------------------
    Public Function fMakeFolder(ByVal pstrFolder As String, ByVal intAttr As Integer) As Integer

        fMakeFolder = gFNC_ABNORMAL

        Try

            ' The folder is created only when it does not exist yet. An existing folder counts as
            ' success.
            If Not System.IO.Directory.Exists(pstrFolder) Then
                ' CreateDirectory also creates any missing parent folders in the path.
                System.IO.Directory.CreateDirectory(pstrFolder)
            End If

            fMakeFolder = gFNC_NORMAL

        Catch ex As Exception

            ' A bad path or missing rights ends here, logged, with the abnormal result kept.
            Call sErrLog(gAppName, "fMakeFolder", ex.ToString)

        End Try

    End Function

    '------------------------------------------------------------------------------
    'Function Name  : fGetPrintKind
    'Content        : 
    'Argument       : ByVal pstrItemCode As String
    '                 ByVal pstrKey As String
    'ReturnValues   : 0:カートンラベル印刷
    '                 -2:カートンラベル印刷無し
    '                 -1:異常終了
    'Create         : 2015/01/28
    'Update         :
    '------------------------------------------------------------------------------
    Public Function fGetPrintKind(ByVal pstrItemCode As String, ByVal pstrKey As String) As Integer

        ' -1 is returned when the list is empty, on an exception, or when the matching records
        ' hold flags other than "0" and "3".
        fGetPrintKind = gFNC_ABNORMAL

        Dim i As Integer = 0
        Dim intRecCount As Integer = 0
        Dim intRecCountPick As Integer = 0
        Dim intRecCountNoPick As Integer = 0
        Dim strPickFlag As String = ""
        Dim strItemCode As String = ""

        Try
            Dim tmpDic As New Dictionary(Of String, String)
            Dim strWork As String
            strItemCode = ""

            i = 0

            ' Scanning starts at index 0, passes the records of earlier cartons and stops at the
            ' first record after the target's run whose ItemCode differs.
            If tmpStrPACKCP.Count > 0 Then
                Do
                    tmpDic = tmpStrPACKCP.Item(i)
                    strWork = Nothing
                    ' When a record lacks ItemCode or PickFlag, the value from the previous record
                    ' is kept, because strWork is only copied on a successful lookup.
                    If tmpDic.TryGetValue("ItemCode", strWork) Then
                        strItemCode = strWork
                    End If
                    If tmpDic.TryGetValue("PickFlag", strWork) Then
                        strPickFlag = strWork
                    End If

                    ' Both sides are right-trimmed, so trailing padding in the stored code does
                    ' not matter. Records of one ItemCode must lie together: a second run further
                    ' on is never reached.
                    If RTrim(pstrItemCode) = RTrim(strItemCode) Then
                        intRecCount += 1
                        If RTrim(strPickFlag) = "0" Then
                            intRecCountNoPick += 1 ''未ピッキング
                        ElseIf RTrim(strPickFlag) = "3" Then
                            intRecCountPick += 1   ''ピッキング済
                        End If
                    ElseIf intRecCount > 0 Then
                        Exit Do
                    End If
                    i += 1
                    ' Stops at the end of the list when the matching run reaches the last record.
                    If tmpStrPACKCP.Count = i Then Exit Do '◆20201119
                Loop
                ''すべてのカートンがピッキング未だったらカートンラベルは印刷しない e.g:ABKDD2127 カートンD
                If intRecCountNoPick > 0 Then
                    ' Example: flags "0", "3", "3" give one unpicked record, so -2 is returned
                    ' even though two are picked.
                    fGetPrintKind = -2
                    Exit Function
                Else
                    ''すべてのカートンがピッキングも出来てないしピッキングされてない、つまり部品コードはもともと在庫不足ということならラベルを印刷しない
                    If intRecCount = intRecCountPick Then
                        ' Also reached when no record matches: both counts are 0, so the result is
                        ' 0 (print). Any flag other than "0" or "3" makes the counts differ and
                        ' leaves the abnormal result.
                        fGetPrintKind = 0
                        Exit Function
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception, such as tmpStrPACKCP being Nothing, is logged and the abnormal result
            ' is returned.
            Call sErrLog(gAppName, "fGetPrintKind", ex.ToString)
        End Try

    End Function

    '------------------------------------------------------------------------------
    'Function Name  : fMakeLabelData
    'Content        : ラベルデータの作成
    'Argument       : pstrItemCodeGrp As String
    '               : pstrFilePath As String
    '               : intLabelFlg As Integer
    'ReturnValues   : 0≦:作成データ数
    '                 0>:異常終了
    'Create         : 2011/10/07
    'Update         :
    '------------------------------------------------------------------------------
    Public Function fMakeLabelData(ByVal pstrItemCodeGrp As String, ByVal pstrFilePath As String, _
                          Optional ByVal intSisyoFlg As Integer = gLABEL_FLAG_DEFAULT) As Integer

        ' Offset from the first carton; it rises on every loop pass, including cartons skipped in
        ' single mode, so lngCrtnNOFROM + intCnt always equals lngRec.
        Dim intCnt As Long
        Dim intCntPrint As Long
        Dim lngRec As Long
        Dim prtCount As Integer
        Dim strItemCode As String
        Dim strItemCodeCP As String = ""
        Dim prtCountCJ As Integer
        Dim strItemCodeCJ As String = ""
        Dim strItemID As String = ""
        Dim strItemIDCP As String = ""

        Dim blnAddPACKCJ As Boolean = False

        Dim lngCrtnNOFROM As Long
        Dim lngCrtnNOTO As Long
        Dim intRslt As Integer
        Dim strctLabel As modConstCALNOREX.LABEL_DATA_STR
        ' Parallel arrays of column names and match values, used to build the PACKCP WHERE
        ' condition here and again inside the loop.
        Dim strData(6) As String
        Dim strData_Field(6) As String
        Dim tmpDicCP As Dictionary(Of String, String)
        Dim strWork As String
        Dim strSQL As String
        Dim i_pPrintType As PRINT_TYPE()
        Dim i_pPrintData As String()

        Dim strData1(2) As String
        Dim strData1_Field(2) As String

        Const tmp_PICS2_KEY As String = "KEY1"
        Const tmp_PICS2_KEY_CP As String = "KEY2"

        ' Stays abnormal unless fPrintProc2 reports success after the loop.
        fMakeLabelData = gFNC_ABNORMAL

        Try

            ''##### 印刷共通処理の初期化  #####
            Call fPrintInit(pstrFilePath)
            ''##### 印刷対象件数のカウント初期化 #####
            intCnt = 0

            ''##### カートン№FROMの設定  #####
            lngCrtnNOFROM = CLng(gstrctPPDisp.strCrtnFrom)

            ''##### カートン№TOの設定  #####
            lngCrtnNOTO = CLng(gstrctPPDisp.strCrtnTo)
            ' Selects the group's PACKCP rows whose ItemCode, sort locations, ItemInCode and
            ' TempSerial are all blank, written as space runs of the stored field widths.
            strData(0) = "ItemGr"
            ' Single quotes in the group code are doubled so it stays inside the quoted literal of
            ' the condition.
            strData_Field(0) = Replace(RTrim(pstrItemCodeGrp), "'", "''")
            strData(1) = "ItemCode"
            strData_Field(1) = Space(30)
            strData(2) = "SortLctn1"
            strData_Field(2) = Space(5)
            strData(3) = "SortLctn2"
            strData_Field(3) = Space(5)
            strData(4) = "SortLctn3"
            strData_Field(4) = Space(5)
            strData(5) = "ItemInCode"
            strData_Field(5) = Space(30)
            strData(6) = "TempSerial"
            strData_Field(6) = Space(6)
            strSQL = ""

            ' Example: group "AB1" gives "ItemGr = 'AB1' and ItemCode = '<30 spaces>' and ..."
            ' through TempSerial.
            strSQL = strData(0) & " = '" & strData_Field(0) & "'"
            strSQL = strSQL & " and " & strData(1) & " = '" & strData_Field(1) & "'"
            strSQL = strSQL & " and " & strData(2) & " = '" & strData_Field(2) & "'"
            strSQL = strSQL & " and " & strData(3) & " = '" & strData_Field(3) & "'"
            strSQL = strSQL & " and " & strData(4) & " = '" & strData_Field(4) & "'"
            strSQL = strSQL & " and " & strData(5) & " = '" & strData_Field(5) & "'"
            strSQL = strSQL & " and " & strData(6) & " = '" & strData_Field(6) & "'"

            ' An empty PACKCP result means every carton of the group is packed.
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSQL)
            ' Kept separately because tmpStr is reused by every query that follows.
            tmpStrCP2 = tmpStr
                ''↓↓↓'20190131
                strData1(0) = "ItemGr"
                ' The PACKCJ rows of every carton of the group.
                strData1_Field(0) = Replace(RTrim(pstrItemCodeGrp), "'", "''")
                ' PACKCJ is matched on the group with a blank ItemInCode of 30 spaces and a blank
                ' PlanSerial of 6 spaces.
                strData1(1) = "ItemInCode"
                strData1_Field(1) = Space(30)
                strData1(2) = "PlanSerial"
                strData1_Field(2) = Space(6)

                strSQL = ""

                strSQL = strData1(0) & " = '" & strData1_Field(0) & "'"
                strSQL = strSQL & " and " & strData1(1) & " = '" & strData1_Field(1) & "'"
                strSQL = strSQL & " and " & strData1(2) & " = '" & strData1_Field(2) & "'"

                tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & strSQL)
                ' Kept for fSearchPackCJ inside the loop, since tmpStr is overwritten by later
                ' queries.
                tmpStrCJ = tmpStr '20190130
                ''↑↑↑20190131
                Dim tmpDicCJ As New Dictionary(Of String, String)
                strItemCodeCJ = ""
                strItemID = ""

                ''20190130
                If tmpStr.Count > 0 Then tmpDicCJ = tmpStr(0) ''ピッキングフラグ2～9
                ' With no PACKCJ rows, tmpDicCJ stays an empty dictionary, both lookups fail and
                ' strItemID stays "", which later selects the Oil label types.
                strWork = Nothing

                ' Only the first PACKCJ record is read. Its ItemID drives the label type for every
                ' carton in the range.
                If tmpDicCJ.TryGetValue("ItemCode", strWork) Then
                    strItemCodeCJ = RTrim(strWork)
                End If
                If tmpDicCJ.TryGetValue("ItemID", strWork) Then
                    strItemID = RTrim(strWork)
                End If

                ' Next free slot in both i_pPrintType and i_pPrintData, which grow together.
                intCntPrint = 0
                ' Inclusive range; if FROM is greater than TO there are no passes and both arrays
                ' are still Nothing when passed to fPrintProc2. The item code is the first 20
                ' characters of the group followed by the carton number padded to 5 digits, e.g.
                ' FROM 3 with intCnt 2 gives "...00005"; the later Mid(strItemCode, 21, 5) reads
                ' the carton back only when that prefix is exactly 20 characters.
                For lngRec = lngCrtnNOFROM To lngCrtnNOTO
                    ' In default mode every carton in the range is handled. In single mode only
                    ' the carton equal to strCrtnNo is handled.
                    If intSisyoFlg = gLABEL_FLAG_DEFAULT OrElse (intSisyoFlg = gLABEL_FLAG_ONE AndAlso lngRec = CLng(gstrctPPDisp.strCrtnNo)) Then
                        ''##### 品番の設定  #####
                        strItemCode = Mid(gstrctCALNOREX.strItemGr, 1, 20) & _
                                      CStr(lngCrtnNOFROM + intCnt).PadLeft(5, "0")
                        ''##### カートンラベル作成済チェック(PICS2_CP) #####
                        prtCount = fSearchPackCP2(strItemCode, tmp_PICS2_KEY, tmpStrCP2)

                        ' -1 aborts the whole run with nothing printed. 0 (not packed) re-reads
                        ' PACKCP for the label type; -2 goes on to the CJ check below.
                        Select Case prtCount
                            ' Returns abnormal with nothing printed, even for cartons already
                            ' collected in the arrays.
                            Case gPP_ERR '-1
                                Exit Function

                            ' Re-runs the same PACKCP query as before the loop, once for each
                            ' unpacked carton, only to read ItemID from its first row.
                            Case gFNC_NORMAL
                                strSQL = ""
                                strSQL = strData(0) & " = '" & strData_Field(0) & "'"
                                strSQL = strSQL & " and " & strData(1) & " = '" & strData_Field(1) & "'"
                                strSQL = strSQL & " and " & strData(2) & " = '" & strData_Field(2) & "'"
                                strSQL = strSQL & " and " & strData(3) & " = '" & strData_Field(3) & "'"
                                strSQL = strSQL & " and " & strData(4) & " = '" & strData_Field(4) & "'"
                                strSQL = strSQL & " and " & strData(5) & " = '" & strData_Field(5) & "'"
                                strSQL = strSQL & " and " & strData(6) & " = '" & strData_Field(6) & "'"

                                tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSQL)

                                tmpDicCP = New Dictionary(Of String, String)
                                strItemCodeCP = ""
                                strItemIDCP = ""

                                If tmpStr.Count = 0 Then
                                    ' No PACKCP rows here ends the whole run as abnormal, before
                                    ' anything is printed.
                                    Exit Function
                                End If

                                ''20190130
                                tmpDicCP = tmpStr(0) ''ピッキングフラグ2～9
                                ' strWork is reset so a failed lookup cannot carry a value over
                                ' from the PACKCJ read.
                                strWork = Nothing

                                If tmpDicCP.TryGetValue("ItemCode", strWork) Then
                                    strItemCodeCP = RTrim(strWork)
                                End If
                                If tmpDicCP.TryGetValue("ItemID", strWork) Then
                                    strItemIDCP = RTrim(strWork)
                                End If

                        End Select

                        ' Only 0 adds a single not-packed entry; any other value that was not -1
                        ' goes on to the PACKCJ check.
                        If 0 = prtCount Then
                            ''***カートンラベル印刷用のからのデータ
                            strctLabel.strALRATRA = gstrctPPDisp.strAlratra
                            strctLabel.strCaseNO = gstrctPPDisp.strCaseNo
                            ' Characters 21 to 25 of the item code are the 5-digit carton number
                            ' appended above.
                            strctLabel.strCarton = Mid(strItemCode, 21, 5)

                            ''##### 印刷種別　設定　#####
                            ReDim Preserve i_pPrintType(intCntPrint)
                            '20190130
                            If RTrim(strItemIDCP) = "C" Then
                                ' ItemID "C" from the first PACKCP row selects NotPackLabel; any
                                ' other value, including a missing one, selects OilNotPackLabel.
                                i_pPrintType(intCntPrint) = PRINT_TYPE.NotPackLabel
                            Else
                                i_pPrintType(intCntPrint) = PRINT_TYPE.OilNotPackLabel
                            End If

                            ''##### 印刷データ　設定　#####
                            ReDim Preserve i_pPrintData(intCntPrint)

                            ' Fixed layout of ALRATRA 13 + case 7 + carton 5 + 5 spaces + "PACKCJ", 36
                            ' characters in all. PadRight never truncates, so a longer field
                            ' shifts everything after it.
                            i_pPrintData(intCntPrint) = strctLabel.strALRATRA.PadRight(13, " ") + _
                                                    strctLabel.strCaseNO.PadRight(7, " ") + _
                                                    strctLabel.strCarton.PadRight(5, " ") + _
                                                    Space(5) + _
                                                    "PACKCJ"

                            ' Advances to the next free slot after the one just filled.
                            intCntPrint = intCntPrint + 1

                        Else
                            ''##### カートンラベル作成済チェック(PICS2_CJ) #####
                            prtCountCJ = fSearchPackCJ(strItemCode, tmp_PICS2_KEY_CP, tmpStrCJ)
                            ' A PACKCJ search error abandons the run without printing anything.
                            If prtCountCJ = gPP_ERR Then
                                Exit Function
                            ElseIf prtCountCJ = gPP_None Then
                                ''↓↓↓'20190130
                                strSQL = ""

                                ' When the carton has no PACKCJ entry, PACKCJ is queried again
                                ' only to check that rows exist; nothing is added to the print
                                ' arrays for this carton.
                                strSQL = strData1(0) & " = '" & strData1_Field(0) & "'"
                                strSQL = strSQL & " and " & strData1(1) & " = '" & strData1_Field(1) & "'"
                                strSQL = strSQL & " and " & strData1(2) & " = '" & strData1_Field(2) & "'"

                                tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & strSQL)
                                If tmpStr.Count = 0 Then
                                    ' An empty PACKCJ result here ends the run as abnormal.
                                    Exit Function
                                End If
                                ''↑↑↑20190130
                            Else
                                ''##### カートンラベルの印刷対象 #####
                                strctLabel.strALRATRA = gstrctPPDisp.strAlratra
                                ' A carton found in PACKCJ gets two entries, a contents list and a
                                ' carton label, with the same 36-character text.
                                strctLabel.strCaseNO = gstrctPPDisp.strCaseNo
                                strctLabel.strCarton = Mid(strItemCode, 21, 5)

                                ''##### 印刷データ　設定　#####
                                intCntPrint = intCntPrint + 1

                                ''##### 印刷種別　設定　#####
                                ReDim Preserve i_pPrintType(intCntPrint)
                                ''20190130
                                If RTrim(strItemID) = "C" Then
                                    ' Example: with intCntPrint at 2, it was raised to 3 above,
                                    ' slots 2 and 3 get the list and the label, and it ends at 4.
                                    ' The "C" test uses the ItemID of the first PACKCJ row, read
                                    ' before the loop.
                                    i_pPrintType(intCntPrint - 1) = PRINT_TYPE.ContentsList
                                    i_pPrintType(intCntPrint) = PRINT_TYPE.CartonLabel
                                Else
                                    i_pPrintType(intCntPrint - 1) = PRINT_TYPE.OilContentsList
                                    i_pPrintType(intCntPrint) = PRINT_TYPE.OilCartonLabel
                                End If

                                ''##### 印刷データ　設定　#####
                                ReDim Preserve i_pPrintData(intCntPrint)
                                ' The layout matches the not-packed line: ALRATRA 13, case 7,
                                ' carton 5, five spaces and "PACKCJ".
                                i_pPrintData(intCntPrint - 1) = strctLabel.strALRATRA.PadRight(13, " ") + _
                                                       strctLabel.strCaseNO.PadRight(7, " ") + _
                                                       strctLabel.strCarton.PadRight(5, " ") + _
                                                       Space(5) + _
                                                       "PACKCJ"

                                i_pPrintData(intCntPrint) = strctLabel.strALRATRA.PadRight(13, " ") + _
                                                       strctLabel.strCaseNO.PadRight(7, " ") + _
                                                       strctLabel.strCarton.PadRight(5, " ") + _
                                                       Space(5) + _
                                                       "PACKCJ"
                                ' Moves past the second of the two slots just filled.
                                intCntPrint = intCntPrint + 1
                                blnAddPACKCJ = True
                            End If
                        End If

                    End If
                    ' Counted outside the mode test so the offset stays in step with lngRec for
                    ' skipped cartons too.
                    intCnt = intCnt + 1
                Next lngRec
                ''##### PRINT_TYPEを判定し印刷処理を呼出 ####
                intRslt = fPrintProc2(i_pPrintType, i_pPrintData, pstrFilePath)
                ' On success the function returns gFNC_NORMAL, not a count of entries.
                If intRslt = gFNC_NORMAL Then
                    fMakeLabelData = gFNC_NORMAL
                End If

        Catch ex As Exception

            ' Conversion errors from CLng on the screen values also end up here.
            Call sErrLog(gAppName, "fMakeLabelData", ex.ToString)

        End Try

    End Function

    '------------------------------------------------------------------------------
    'Function Name  : fMakeLabelData2
    'Content        : ラベルデータの作成
    'Argument       : pstrItemCodeGrp As String
    '               : pstrFilePath As String
    '               : intLabelFlg As Integer
    'ReturnValues   : 0≦:作成データ数
    '                 0>:異常終了
    'Create         : 2011/10/07
    'Update         :
    '------------------------------------------------------------------------------
    Public Function fMakeLabelData2(ByVal pstrItemCodeGrp As String, ByVal pstrFilePath As String, _
                                    Optional ByVal intSisyoFlg As Integer = gLABEL_FLAG_DEFAULT) As Integer

        ' Offset from the first carton, raised on every pass so lngCrtnNOFROM + intCnt equals
        ' lngRec.
        Dim intCnt As Long
        Dim lngRec As Long
        Dim strItemCode As String

        Dim lngCrtnNOFROM As Long
        Dim lngCrtnNOTO As Long
        Dim strctLabel As modConstCALNOREX.LABEL_DATA_STR
        Dim strData(6) As String
        Dim strData_Field(6) As String
        Dim strKey As String
        Dim strSQL As String

        Const tmp_PICS2_KEY As String = "KEY1"

        ' Stays abnormal unless every carton in the range has been printed.
        fMakeLabelData2 = gFNC_ABNORMAL

        Try
            ''##### カートン№FROMの設定  #####
            lngCrtnNOFROM = CLng(gstrctPPDisp.strCrtnFrom)

            ''##### カートン№TOの設定  #####
            lngCrtnNOTO = CLng(gstrctPPDisp.strCrtnTo)
            ' Same blank-field PACKCP condition as in fMakeLabelData.
            strData(0) = "ItemGr"
            strData_Field(0) = Replace(RTrim(pstrItemCodeGrp), "'", "''")
            strData(1) = "ItemCode"
            strData_Field(1) = Space(30)
            strData(2) = "SortLctn1"
            strData_Field(2) = Space(5)
            strData(3) = "SortLctn2"
            strData_Field(3) = Space(5)
            strData(4) = "SortLctn3"
            strData_Field(4) = Space(5)
            strData(5) = "ItemInCode"
            strData_Field(5) = Space(30)
            strData(6) = "TempSerial"
            strData_Field(6) = Space(6)
            strSQL = ""

            strSQL = strData(0) & " = '" & strData_Field(0) & "'"
            strSQL = strSQL & " and " & strData(1) & " = '" & strData_Field(1) & "'"
            strSQL = strSQL & " and " & strData(2) & " = '" & strData_Field(2) & "'"
            strSQL = strSQL & " and " & strData(3) & " = '" & strData_Field(3) & "'"
            strSQL = strSQL & " and " & strData(4) & " = '" & strData_Field(4) & "'"
            strSQL = strSQL & " and " & strData(5) & " = '" & strData_Field(5) & "'"
            strSQL = strSQL & " and " & strData(6) & " = '" & strData_Field(6) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSQL)
            ' Published before the loop because fGetPrintKind reads tmpStrPACKCP for every carton.
            tmpStrPACKCP = tmpStr
            ' With no PACKCP rows, the run stops before fPrintInit is called.
            If tmpStr.Count = 0 Then
                Call sErrLog(gAppName, "fMakeLabelData2", "Error")
                Exit Function
            End If

            ''##### 印刷共通処理の初期化  #####
            Call fPrintInit(pstrFilePath)
            ''##### 印刷対象件数のカウント初期化 #####
            intCnt = 0

            For lngRec = lngCrtnNOFROM To lngCrtnNOTO
                ' Default mode handles every carton in the range; single mode handles only the
                ' carton equal to strCrtnNo.
                If intSisyoFlg = gLABEL_FLAG_DEFAULT OrElse (intSisyoFlg = gLABEL_FLAG_ONE AndAlso lngRec = CLng(gstrctPPDisp.strCrtnNo)) Then
                    Dim intRetPrintProcess As Integer ''印刷種類設定
                    Dim tmpStr_PrintData() As String = Nothing '' 印刷データ

                    strKey = tmp_PICS2_KEY
                    ' Same item code form as fMakeLabelData: the 20-character group prefix plus
                    ' the 5-digit carton number.
                    strItemCode = Mid(gstrctCALNOREX.strItemGr, 1, 20) & _
                                  CStr(lngCrtnNOFROM + intCnt).PadLeft(5, "0")
                    ''戻り値 0 :カートンラベル印刷
                    '' -2 :カートンラベル印刷無し
                    intRetPrintProcess = fGetPrintKind(strItemCode, strKey)
                    ' A -1 stops the run, but cartons handled earlier in the loop have already
                    ' been sent to fPrintProc.
                    If intRetPrintProcess = gFNC_ABNORMAL Then
                        Exit Function
                    End If

                    ''##### カートンラベル印刷用データの作成  #####
                    ''***カートンラベル印刷用のデータ
                    strctLabel.strALRATRA = gstrctPPDisp.strAlratra
                    strctLabel.strCaseNO = gstrctPPDisp.strCaseNo
                    strctLabel.strCarton = Mid(strItemCode, 21, 5)

                    ''##### 印刷データ　設定　#####
                    ReDim tmpStr_PrintData(0)
                    ' Unlike fMakeLabelData, the carton is padded with "0" characters and the line
                    ' ends with "PACKCP".
                    tmpStr_PrintData(0) = strctLabel.strALRATRA.PadRight(13, " ") + _
                                    strctLabel.strCaseNO.PadRight(7, " ") + _
                                    strctLabel.strCarton.PadRight(5, "0") + _
                                    Space(5) + _
                                    "PACKCP"

                    ''##### PRINT_TYPEを判定し印刷処理を呼出 ####
                    If intRetPrintProcess = gFNC_NORMAL Then ''カートンラベル印刷
                        ' 0 prints a ContentsList and -2 prints a NotPackLabel, with one
                        ' fPrintProc call per carton; a failed call ends the run as abnormal.
                        If fPrintProc(PRINT_TYPE.ContentsList, tmpStr_PrintData, pstrFilePath) <> gFNC_NORMAL Then Exit Function
                    ElseIf intRetPrintProcess = -2 Then ''カートンラベル印刷無し
                        If fPrintProc(PRINT_TYPE.NotPackLabel, tmpStr_PrintData, pstrFilePath) <> gFNC_NORMAL Then Exit Function
                    End If
                End If
                ' Counted for skipped cartons as well, keeping the offset aligned with lngRec.
                intCnt = intCnt + 1
            Next lngRec

            ' Reached only after every carton in the loop was printed without error.
            fMakeLabelData2 = gFNC_NORMAL

        Catch ex As Exception

            Call sErrLog(gAppName, "fMakeLabelData2", ex.ToString)

        End Try

    End Function

    '------------------------------------------------------------------------------
    'Function Name  : fSendFTP
    'Content        : ファイルをFTP転送する
    'Argument       : pstrIPAddress As String
    '       pstrPath As String
    'Return         : 0≦:正常終了
    '                 0>:異常終了　
    'Create         :  2011/10/07
    'Update         :
    '------------------------------------------------------------------------------
    Public Function fSendFTP(ByVal pstrIPAddress As String, ByVal pstrPath As String)
        ' With no As clause the function returns Object holding the integer code. ftp starts as
        ' Nothing so the Finally block can tell whether construction happened.
        Dim ftp As clsFTP = Nothing
        fSendFTP = gFNC_ABNORMAL
        Try
            'pstrIPAddressにIPアドレス、pstrPathにFileアドレス、
            ftp = New clsFTP(pstrIPAddress, "/PICS2004/", "anonymous", "", 21)

            ' A failed login skips the upload, but the result is still set to normal below unless
            ' the Finally block overrides it.
            If ftp.Login Then
                Call ftp.UploadFile(pstrPath)
            End If

            fSendFTP = gFNC_NORMAL


        Catch ex As Exception
            ' The Finally block below still runs after this.
            fSendFTP = gFNC_ABNORMAL
            Call sErrLog(gAppName, "fSendFTP", ex.ToString)
        Finally
            Try
                ' Runs after both the success path and the exception path; a false flag_bool turns
                ' a normal result into abnormal. If the constructor threw, ftp is Nothing and this
                ' line throws, which is caught below.
                If ftp.flag_bool = False Then
                    fSendFTP = gFNC_ABNORMAL
                End If
                ' The connection is closed whether or not the upload ran; errors while closing are
                ' logged and make the result abnormal.
                ftp.CloseConnection()
            Catch ex As Exception
                fSendFTP = gFNC_ABNORMAL
                Call sErrLog(gAppName, "fSendFTP", ex.ToString)
            End Try
        End Try

    End Function

    '------------------------------------------------------------------------------
    'Function Name  : fInitItemCode
    'Content        : 品目番号初期処理
    'Argument       : ByRef pItemCode As modConstCALNOREX.Chk_ItemCode
    '                 Optional ByVal intSisyoFlg As Integer = gLABEL_FLAG_DEFAULT
    'ReturnValues   : 0≦:正常終了
    '                 0> :異常終了
    'Create         :
    'Update         :
    '------------------------------------------------------------------------------
    Public Function fInitItemCode(ByRef pItemCode As modConstCALNOREX.Chk_ItemCode, _
                                  Optional ByVal intSisyoFlg As Integer = gLABEL_FLAG_DEFAULT)

        ' No As clause, so the integer result is returned as Object.
        fInitItemCode = gFNC_ABNORMAL

        Dim lngCrtnFrom As Long
        Dim lngCrtnTo As Long
        Dim lngCount As Long
        Dim lngWork As Long

        Try

            ' CLng throws on non-numeric screen values, which is logged and leaves the abnormal
            ' result.
            lngCrtnFrom = CLng(gstrctPPDisp.strCrtnFrom)
            lngCrtnTo = CLng(gstrctPPDisp.strCrtnTo)

            ' In single mode only the carton on screen, whose label was printed, is expected.
            If intSisyoFlg = gLABEL_FLAG_ONE Then
                ' Single mode narrows the loop to the carton on screen, so exactly one entry is
                ' built.
                lngCrtnFrom = CLng(gstrctPPDisp.strCrtnNo) : lngCrtnTo = lngCrtnFrom
                pItemCode.intMaxCount = 1
            Else
                ' Example: FROM 3 and TO 7 give 5 expected cartons.
                pItemCode.intMaxCount = lngCrtnTo - lngCrtnFrom + 1
            End If
            ' The count starts at the maximum.
            pItemCode.intCount = pItemCode.intMaxCount

            For lngCount = lngCrtnFrom To lngCrtnTo
                lngWork = lngCount - lngCrtnFrom
                ' The array grows by one on each pass, so index 0 is always the first carton of
                ' the range.
                ReDim Preserve pItemCode.arryOfChkItemCode(lngWork)
                ' Every element is reset before its item code is set.
                pItemCode.arryOfChkItemCode(lngWork).initialize()
                ' Same item code form as the label builders; e.g. single mode with strCrtnNo "12"
                ' gives one element ending in "00012".
                pItemCode.arryOfChkItemCode(lngWork).strItemCode = Mid(gstrctCALNOREX.strItemGr, 1, 20) & _
                        CStr(lngCrtnFrom + lngWork).PadLeft(5, "0")

            Next lngCount

            fInitItemCode = gFNC_NORMAL

        Catch ex As Exception

            ' Any exception leaves pItemCode partly filled and returns abnormal.
            Call sErrLog(gAppName, "fInitItemCode", ex.ToString)

        End Try

    End Function

End Module

' Handles barcode scans and function keys for a handheld delivery-packing screen. It shows the
' current carton, location, part and quantities from shared global records, then checks each
' scanned symbol against the displayed item and stock before updating pack and location data.
' Scans arrive through the BtScan2 scanner event, which is attached when the form is first
' activated. btScanLib_OnScan passes the right-trimmed text to fProcInput, which records its
' outcome in mint2027status and returns 0, or -1 when a lookup, update or exception fails the
' scan. The handler then turns that status into a beep and message, or into a gintStatus value and
' a closed form. Database helpers build WHERE clauses from paired column and key arrays, escape
' values with fSqlValue and share the tmpStr result list, so each query replaces the previous
' one's rows.
Imports System.Windows.Forms


Public Class DeliveryScanForm

    ''' <summary>
    ''' Outcome codes written by fProcInput and read by btScanLib_OnScan. The rejection codes beep
    ''' and show a message. DONE, PRINT, SEARCH, NOTPACK, ZEROOK and ALLCANCEL close the form with
    ''' gintStatus 8, 21, 14, 16, 18 and 17 respectively. MENUBACK, RETRY and values without their
    ''' own case, INIT included, just return.
    ''' </summary>
    Enum M2027_STATUS
        INIT = 0
        MENUBACK = 1
        NOTCD = 2
        NONG = 3
        QTYNG = 4
        LOCNG = 5
        DSCAN = 6
        SRLNG = 7
        SSTNG = 8
        NOTT = 9
        SEARCH = 10
        DONE = 11
        PRINT = 12
        RETRY = 13
        NOTPACK = 14
        ALLCANCEL = 15
        ZEROOK = 16
        PRINT2 = 17
    End Enum

    ''' <summary>
    ''' One row of location data (center code, Bhk, product, location, quantity), as filled by
    ''' fGetLocation.
    ''' </summary>
    Private Structure LOC_TMP
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strProduct As String
        Dim strLocation As String
        Dim intQty As Integer

        ''' <summary>
        ''' Clears only the location and quantity; center code, Bhk and product keep their earlier
        ''' values.
        ''' </summary>
        Public Sub initialize()
            strLocation = ""
            intQty = 0
        End Sub
    End Structure

    ''' <summary>
    ''' Scanner instance taken from BtScan2.BtScanLib.getInstance in the Activated handler; it is
    ''' Nothing until the form has been activated once.
    ''' </summary>
    Private btScanLib As BtScan2.BtScanLib

    ''' <summary>
    ''' Set once the OnScan handler is attached, so later Activated events do not attach it again
    ''' and deliver each scan twice.
    ''' </summary>
    Private scanHandler As Boolean = False

    ''' <summary>
    ''' Fields of a scanned two-dimensional symbol as cut apart by sDecodeDelv; every value, the
    ''' quantity included, is kept as a trimmed string.
    ''' </summary>
    Private Structure DELV
        Dim strItemID As String
        Dim strItemCode As String
        Dim strPartNo As String
        Dim strCL As String
        Dim strZnc As String
        Dim strQty As String
        Dim strSerial As String
        Dim StrLocation As String
    End Structure


    ''' <summary>
    ''' Collects distinct location strings; intNumOfLoc is both the count and the next free index in
    ''' astrLocation.
    ''' </summary>
    Private Structure CALNOREX_LOC_STR

        Public astrLocation() As String
        Public intNumOfLoc As Integer

        ''' <summary>
        ''' Resets only the count; the next AddLoc call re-dimensions the array from scratch, so old
        ''' entries are dropped.
        ''' </summary>
        Public Sub initialize()
            intNumOfLoc = 0
        End Sub

        ''' <summary>
        ''' Appends strLoc unless an equal string is already stored, growing the array by one slot
        ''' each time. The duplicate check scans every stored entry. For example, adding "A", "B",
        ''' "A" leaves two entries and intNumOfLoc = 2.
        ''' </summary>
        Public Sub AddLoc(ByVal strLoc As String)
            Dim i As Integer
            Dim fFind As Boolean = False

            If intNumOfLoc = 0 Then
                ReDim astrLocation(intNumOfLoc)
                astrLocation(intNumOfLoc) = strLoc
                intNumOfLoc = intNumOfLoc + 1
            Else
                For i = 0 To intNumOfLoc - 1
                    If astrLocation(i) = strLoc Then
                        fFind = True
                    End If
                Next
                If fFind = False Then
                    ReDim Preserve astrLocation(intNumOfLoc)
                    astrLocation(intNumOfLoc) = strLoc
                    intNumOfLoc = intNumOfLoc + 1
                End If
            End If
        End Sub
    End Structure

    ''' <summary>
    ''' Result rows of the last dbClient.Query made here, each row a column-name to value map;
    ''' fCountLoc, fRenewLocation and fGetLocation all overwrite it.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count returned by the last dbClient.Execute; zero makes fRenewLocation stop before its
    ''' next step.
    ''' </summary>
    Private affected_rows As Integer

    ''' <summary>
    ''' Form-level result: -1 on load, 1 when the F2 hold starts its search, -1 when fItemNotPack
    ''' refuses the hold.
    ''' </summary>
    Private mintRet As Integer

    ''' <summary>
    ''' Outcome of the latest scan as an M2027_STATUS value; fProcInput writes it and
    ''' btScanLib_OnScan reads it right after the call.
    ''' </summary>
    Public mint2027status As Integer

    ''' <summary>
    ''' Buffer of LOC_TMP rows, cleared to Nothing on load.
    ''' </summary>
    Private mstrctLocTmp() As LOC_TMP

    ''' <summary>
    ''' Shrinks the layout with VGAtoQVGA when the primary screen is 240 pixels wide. It then resets
    ''' the scan state and shows the current carton data. Any exception is only logged, so the form
    ''' still opens.
    ''' </summary>
    Private Sub DeliveryScanForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            VGAtoQVGA(Me)
        End If
        Try
            mintRet = -1
            mint2027status = M2027_STATUS.INIT

            mstrctLocTmp = Nothing


            gstrctDelvLabelData.initialize()

            sDisp2027()

            sMain()

        Catch ex As Exception
            sErrLog(gAppName, "", ex.ToString)
        End Try

    End Sub


    '------------------------------------------------------------------------------------------------------
    '   関数名: sDisp2027() 
    '
    '   機能  : 左上に表示される項目を表示する
    '
    '
    '   返り値: なし
    '------------------------------------------------------------------------------------------------------
    Private Sub sDisp2027()

        Dim strRowKey As String
        Dim intNumOfLoc As Integer
        'フレームの上の項目を表示
        wfCrtnNo.Text = gstrctPPDisp.strCrtnNo

        '----------------------------------------------------------
        '入庫ロケーション数
        '----------------------------------------------------------
        intNumOfLoc = fCountLoc(gstrctPPDispPart.strLocation)
        ' fCountLoc returns -1 only after a database exception; the label then keeps its previous
        ' text.
        If intNumOfLoc <> -1 Then
            wfNumOfLoc.Text = intNumOfLoc
        End If
        '----------------------------------------------------------

        strRowKey = gstrctPPDisp.strCrtnNo & _
                    gstrctPPDispPart.strLocation & _
                    RTrim(gstrctPPDispPart.strItemInCode)

        wfLctn1.Text = gstrctPPDispPart.strLocation1
        wfLctn2.Text = gstrctPPDispPart.strLocation2
        wfPart.Text = gstrctPPDispPart.strPartNoDisp
        wfCL.Text = gstrctPPDispPart.strCL
        wfZ.Text = gstrctPPDispPart.strZ
        ' The row key is the carton number, then the location, then the right-trimmed item-in
        ' code. For example, "C01", "L5" and "X1   " give "C01L5X1". Mode 2 fills the first
        ' quantity label; the same key with mode 3 fills the second.
        wfQty1.Text = gstrctPPDisp.fGetQty(RTrim(strRowKey), 2)
        wfQty2.Text = gstrctPPDisp.fGetQty(RTrim(gstrctPPDisp.strCrtnNo & _
                                                 gstrctPPDispPart.strLocation & _
                                                 RTrim(gstrctPPDispPart.strItemInCode)), 3)
        wfName.Text = gstrctKDHT.strUserName
    End Sub

    Public Sub sMain()


    End Sub


    ''' <summary>
    ''' Runs for each scan. It rejects codes that fCheckCode refuses, passes the right-trimmed text
    ''' to fProcInput and shows a DB error box when that returns non-zero. Otherwise it acts on
    ''' mint2027status.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim parseString As String
        ' This local hides the form's mintRet field, so the result of fProcInput never changes the
        ' field.
        Dim mintRet As Integer

        parseString = result

        ' Rejected input gets the same message as NOTCD but is not written to the CALNOREX output log.
        If fCheckCode(parseString) = False Then
            '対象外
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            fFnc_WrpMsg("E", G_CONST_MID_E2E25, "ND", 1)
            Exit Sub
        End If

        mintRet = fProcInput(RTrim(parseString))
        ' A non-zero result comes from a failed lookup, a failed update or a logged exception
        ' inside fProcInput; it skips the status handling and jumps to the DB error box.
        If mintRet <> 0 Then
            GoTo SHOW_MESSAGE
        End If

        ' Reached only with result 0. Each case either reports a rejection and waits for the next
        ' scan, or leaves the form.
        Select Case mint2027status
            '戻る
            Case M2027_STATUS.MENUBACK
                Exit Sub


                '#ELVINEX-022 対象外表示
            Case M2027_STATUS.NOTCD
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                ' Only this outcome and NOTT also write the scanned text to the configured output
                ' log before showing the not-target message.
                sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E25", "P*************************", parseString)
                fFnc_WrpMsg("E", G_CONST_MID_E2E25, "ND", 1)
                Exit Sub

            Case M2027_STATUS.NONG
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                fFnc_WrpMsg("E", G_CONST_MID_E2E30, "ND", 1)
                Exit Sub

            Case M2027_STATUS.QTYNG
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                fFnc_WrpMsg("E", G_CONST_MID_E2E42, "ND", 1)
                Exit Sub

            Case M2027_STATUS.DSCAN
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                fFnc_WrpMsg("E", G_CONST_MID_E2E35, "ND", 1)
                Exit Sub

            Case M2027_STATUS.LOCNG
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                fFnc_WrpMsg("E", G_CONST_MID_E2E40, "ND", 1)
                Exit Sub

            Case M2027_STATUS.SRLNG
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                fFnc_WrpMsg("E", G_CONST_MID_E2E43, "ND", 1)
                Exit Sub

            Case M2027_STATUS.SSTNG
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                fFnc_WrpMsg("E", G_CONST_MID_E2E44, "ND", 1)
                Exit Sub

                '#ELVINEX-022 対象外表示
            Case M2027_STATUS.NOTT
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E25", "P*************************", parseString)
                fFnc_WrpMsg("E", G_CONST_MID_E2E25, "ND", 1)
                Exit Sub

            Case M2027_STATUS.DONE
                ' The handler is removed and the scanner disabled before Close so no further scan
                ' reaches this form; gintStatus carries the outcome out of the form.
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 8
                Me.Close()
                Exit Sub

                '#ELVINEX-037 カートンで出荷する
            Case M2027_STATUS.PRINT
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 21
                Me.Close()
                Exit Sub

            Case M2027_STATUS.SEARCH
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 14
                Me.Close()
                Exit Sub

            Case M2027_STATUS.NOTPACK
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 16
                Me.Close()
                Exit Sub

            Case M2027_STATUS.ZEROOK
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 18
                Me.Close()
                Exit Sub

                '全てキャンセル
            Case M2027_STATUS.ALLCANCEL
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 17
                Me.Close()
                Exit Sub

            ' RETRY and any status without its own case leave the form open for the next scan.
            Case M2027_STATUS.RETRY
                Exit Sub

            Case Else
                Exit Sub

        End Select

SHOW_MESSAGE:

        ' Reached only through SHOW_MESSAGE; every status case above exits first.
        MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Exit Sub


    End Sub

    '**************************************************************************
    '*      Function Name   :fProcInput()                                     *
    '*      (概  要)        :処理Key入力処理                                  *
    '**************************************************************************
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' Classifies one scanned string and, for a matching two-dimensional symbol, updates pack
        ' and stock data. It sets mint2027status and returns 0 for every handled outcome,
        ' rejections included. It returns -1 when a lookup or update fails or an exception is
        ' logged.
        Dim iStat As Integer

        Dim strctParts As DELV
        Dim strctScan As DELV
        Dim strScanNext As String
        Dim strQty As String
        Dim iRes As Integer = -1
        Dim iRes2 As Integer = -1

        Dim column_name(2) As String
        Dim key(2) As String
        Dim update_column_name(2) As String
        Dim update_value(2) As String
        Dim strStockQty As String
        Dim dicCP As Dictionary(Of String, String)
        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strItemInCode As String

        Dim column_nameUPD(7) As String
        Dim key_UPD(7) As String

        Dim strDecode As String
        Dim tmpSts As Integer

        Dim dicStock As Dictionary(Of String, String)
        Dim strStockLctn As String
        Dim fNextDo As Boolean
        Dim strStockItemInCode As String

        Dim intStockQty As Integer
        Dim intPackQty As Integer
        Dim intAdd As Integer

        Dim strDLctn As String

        ' Every Exit Function that does not set the result therefore returns -1, which
        ' btScanLib_OnScan reports as a DB error.
        fProcInput = -1

        ' Source-mode codes passed to fCheckStock and fOpenStock.
        Const FROMCMB As Integer = 0
        Const FROMBT As Integer = 2

        Try


            If pstrInput.Length = 19 Then
                tmpSts = FROMBT
            ElseIf pstrInput.Length = 25 Then
                tmpSts = FROMCMB
            Else
                tmpSts = -1
            End If



            tmpSts = FROMCMB


            '戻る場合
            If pstrInput = "OCMENUBACK" Then
                mint2027status = M2027_STATUS.MENUBACK
                fProcInput = 0
                Exit Function
            ElseIf pstrInput = "OCALLCAN" Then  '#ELVINEX-017 作業の中止
                '作業の中止
                mint2027status = M2027_STATUS.ALLCANCEL
                fProcInput = 0
                Exit Function
            ElseIf pstrInput = "OCMTLINFO" Then    '#ELVINEX-02a 詳細情報
                '未取置一覧表示
                mint2027status = M2027_STATUS.INIT
                fProcInput = 0
                Exit Function
            ElseIf gstrctPPDispPart.strLocation = "?????" Then
                mint2027status = M2027_STATUS.INIT
                fProcInput = 0
            ElseIf pstrInput = "OCNEXTLCTN" Then   '#ELVINEX-03b 次ロケ呼び出し
                mint2027status = M2027_STATUS.SEARCH
                fProcInput = 0

            ElseIf pstrInput.StartsWith("D") Then
                '２次元シンボル
                '----------------------------------
                '２次元シンボル分解
                '----------------------------------
                strDecode = Mid(pstrInput, 1, 1) & fBackDispItem(Mid(pstrInput, 2, 10), True) & Mid(pstrInput, 12)

                Call sDecodeDelv(strctScan, strDecode, gstrctPPDispPart.strSerial)

                strctParts.strItemID = gstrctPPDispPart.strItemInID
                strctParts.strItemCode = gstrctPPDispPart.strItemInCode
                strctParts.strQty = gstrctPPDispPart.strPackQty
                strctParts.strSerial = gstrctPPDispPart.strSerial
                strctParts.StrLocation = gstrctPPDispPart.strLocation
                '一致すれば
                If strctScan.strItemCode = strctParts.strItemCode Then

                    '数量がなければ
                    If IsNumeric(strctScan.strQty) = False Then
                        mint2027status = M2027_STATUS.NOTCD
                        fProcInput = 0
                        Exit Function
                    End If

                    ' fCheckStock results 1 to 4 each stop processing with their own status; any
                    ' other value continues to the pack and stock updates.
                    iStat = fCheckStock(strctScan.strSerial, tmpSts)

                    Select Case iStat

                        Case 1
                            mint2027status = M2027_STATUS.DSCAN
                            fProcInput = 0
                            Exit Function

                        Case 2
                            mint2027status = M2027_STATUS.SSTNG
                            fProcInput = 0
                            Exit Function

                        Case 3
                            mint2027status = M2027_STATUS.LOCNG
                            fProcInput = 0
                            Exit Function

                        Case 4
                            mint2027status = M2027_STATUS.SRLNG
                            fProcInput = 0
                            Exit Function

                    End Select


                    '-------------------------------------------------
                    'そのままOK
                    '-------------------------------------------------

                    column_name(0) = "ItemCode"
                    ' Looks up the pack record by displayed item code, displayed item-in code and
                    ' the scanned serial; a non-zero result returns -1.
                    key(0) = gstrctPPDispPart.strItemCode

                    column_name(1) = "ItemInCode"
                    key(1) = gstrctPPDispPart.strItemInCode

                    column_name(2) = "PlanSerial"
                    key(2) = strctScan.strSerial

                    iRes = fOpenPackCP("PACKCPKEY06", "UPD_KEY01", column_name, key, _
                                        False)
                    If iRes <> 0 Then
                        Exit Function
                    End If


                    dicCP = New Dictionary(Of String, String)
                    strPicsType = ""
                    strCstmid = ""
                    strCstmCode = ""
                    strCenterCode = ""
                    strBhk = ""
                    strItemInCode = ""
                    Dim outputCP As String = Nothing

                    ' Only the first pack row is read. Fields missing from it, or an empty result,
                    ' leave the stock keys below as empty strings.
                    If tmpStrCP.Count > 0 Then

                        dicCP = tmpStrCP(0)

                        If dicCP.TryGetValue("PicsType", outputCP) Then
                            strPicsType = RTrim(outputCP)
                        End If

                        If dicCP.TryGetValue("Cstmid", outputCP) Then
                            strCstmid = RTrim(outputCP)
                        End If

                        If dicCP.TryGetValue("CstmCode", outputCP) Then
                            strCstmCode = RTrim(outputCP)
                        End If

                        If dicCP.TryGetValue("CenterCode", outputCP) Then
                            strCenterCode = RTrim(outputCP)
                        End If

                        If dicCP.TryGetValue("Bhk", outputCP) Then
                            strBhk = RTrim(outputCP)
                        End If

                        If dicCP.TryGetValue("ItemInCode", outputCP) Then
                            strItemInCode = RTrim(outputCP)
                        End If
                    End If

                    column_nameUPD(0) = "PicsType"
                    key_UPD(0) = RTrim(strPicsType)

                    column_nameUPD(1) = "Cstmid"
                    key_UPD(1) = RTrim(strCstmid)

                    column_nameUPD(2) = "CstmCode"
                    key_UPD(2) = RTrim(strCstmCode)

                    column_nameUPD(3) = "CenterCode"
                    key_UPD(3) = RTrim(strCenterCode)

                    column_nameUPD(4) = "Bhk"
                    key_UPD(4) = RTrim(strBhk)

                    column_nameUPD(5) = "Itemid"
                    ' The Itemid key is fixed at "D", the same letter the symbol starts with;
                    ' ItemCode uses the item-in code read from the pack record.
                    key_UPD(5) = "D"


                    column_nameUPD(6) = "ItemCode"
                    key_UPD(6) = RTrim(strItemInCode)


                    column_nameUPD(7) = "SerialNo"
                    key_UPD(7) = strctScan.strSerial


                    ' From fOpenStock, -2 becomes LOCNG with result 0; any other non-zero result
                    ' returns -1.
                    iRes2 = fOpenStock("STOCKKEY00", "UPD_KEY02", column_nameUPD, key_UPD, tmpSts)

                    If iRes2 <> 0 Then
                        If iRes2 = -2 Then
                            mint2027status = M2027_STATUS.LOCNG
                            fProcInput = 0
                            Exit Function
                        End If

                        Exit Function
                    End If

                    ' Stays False unless the finishing path prepares the remainder section of the
                    ' label.
                    fNextDo = False

                    dicStock = New Dictionary(Of String, String)
                    Dim outputSTOCK As String = Nothing
                    strStockLctn = Nothing
                    strStockQty = Nothing
                    strStockItemInCode = Nothing

                    If tmpStrSTOCK.Count > 0 Then

                        dicStock = tmpStrSTOCK(0)

                        If dicStock.TryGetValue("Location", outputSTOCK) Then
                            strStockLctn = RTrim(outputSTOCK)
                        End If
                        If dicStock.TryGetValue("Qty", outputSTOCK) Then
                            strStockQty = RTrim(outputSTOCK)
                        End If
                        If dicStock.TryGetValue("ItemCode", outputSTOCK) Then
                            strStockItemInCode = RTrim(outputSTOCK)
                        End If


                        ' Quantity key of the stock row: carton number, then stock location, then
                        ' stock item code, the same layout sDisp2027 uses for the displayed row.
                        strScanNext = gstrctPPDisp.strCrtnNo & _
                                      RTrim(strStockLctn) & _
                                      RTrim(strStockItemInCode)
                        intStockQty = gstrctPPDisp.fGetQty(strScanNext, 2)

                        intPackQty = gstrctPPDisp.fGetQty(RTrim(gstrctPPDisp.strCrtnNo & _
                                                        gstrctPPDispPart.strLocation & _
                                                        RTrim(gstrctPPDispPart.strItemInCode)), 3)
                        ' intAdd is what remains for the displayed row after this scan. For
                        ' example, pack quantity 10, stock-row quantity 6 and scanned stock
                        ' quantity 4 give 10 - (6 + 4) = 0, which finishes the row. With a scanned
                        ' quantity of 3 it gives 1, which keeps the row open.
                        intAdd = intPackQty - (intStockQty + CInt(RTrim(strStockQty)))

                        ' The scanned stock quantity is recorded under the stock row's key with
                        ' mode 1 before the database update.
                        gstrctPPDisp.fSetQty2(strScanNext, RTrim(strStockQty), 1)


                    End If

                    Try

                        ' The pack record is written with the new running total (stock-row
                        ' quantity plus scanned quantity); -1 from fUpdPackCP aborts with -1.
                        ' strDLctn is passed here and used below for the label and for
                        ' fRenewLocation or fReleaseLctn.
                        If fUpdPackCP("UPD_KEY01", "UPD_KEY02", strctScan.strSerial, intStockQty + CInt(RTrim(strStockQty)), strDLctn) = -1 Then
                            fProcInput = -1
                            Exit Function
                        End If


                        ' Zero or less means the displayed row is complete. The pack record is
                        ' reopened, carton data made with fMakePackCJ2, the label filled, and the
                        ' status set to PRINT.
                        If intAdd <= 0 Then
                            '終了


                            iRes = -1

                            column_name(0) = "ItemCode"
                            key(0) = gstrctPPDispPart.strItemCode

                            column_name(1) = "ItemInCode"
                            key(1) = gstrctPPDispPart.strItemInCode

                            column_name(2) = "PlanSerial"
                            key(2) = gstrctPPDispPart.strSerial

                            ' This lookup keys on the displayed serial rather than the scanned
                            ' one, and passes True where the first lookup passed False.
                            iRes = fOpenPackCP("PACKCPKEY07", "UPD_KEY01", column_name, key, _
                                                True)
                            If iRes <> 0 Then
                                fProcInput = -1
                                Exit Function
                            End If

                            If fMakePackCJ2("UPD_KEY01", strQty) = -1 Then
                                fProcInput = -1
                                Exit Function
                            End If


                            ' Recomputed from ssBunkatuJ: "12" with pack quantity 10 gives 2,
                            ' while "7" gives -3.
                            intAdd = CInt(ssBunkatuJ) - intPackQty


                            gstrctDelvLabelData.strKasoLine = gstrctPPDisp.strLine

                            ' A shorter date is padded with spaces to 8 characters before the
                            ' one-character shift is appended, giving a 9-character field.
                            gstrctDelvLabelData.strYYYYMMDDS = RTrim(ssProductDate).PadRight(8) & _
                                                               RTrim(ssShift).PadRight(1)

                            gstrctDelvLabelData.strPackSeq = RTrim(ssPackNo).PadRight(6)
                            ' strItemGr is split by position: characters 1-13 go to strAlratra and
                            ' 14-20 to strCase, each padded to its width.
                            gstrctDelvLabelData.strAlratra = Mid(gstrctCALNOREX.strItemGr, 1, 13).PadRight(13)
                            gstrctDelvLabelData.strCase = Mid(gstrctCALNOREX.strItemGr, 14, 7).PadRight(7)


                            ' A non-zero difference fills the remainder section of the label and
                            ' moves the location quantity with fRenewLocation; zero releases the
                            ' location through fReleaseLctn instead.
                            If intAdd <> 0 Then

                                gstrctDelvLabelData.strDSerial = strctScan.strSerial
                                gstrctDelvLabelData.strDLoctn = strDLctn
                                '１ロット出
                                '記憶していたロケーションの数量を１UPする
                                '２つ以上なら更に次の
                                '記憶バッファの更新
                                If fRenewLocation(gstrctDelvLabelData.strDLoctn) <> 0 Then
                                    Exit Function
                                End If
                                gstrctDelvLabelData.strDCartonType = Space(3)       '固定
                                gstrctDelvLabelData.strDHosoYou = Space(2)          '固定
                                gstrctDelvLabelData.strDHosoZai = Space(3)          '固定
                                ' Absolute difference, zero-padded to five digits: intAdd = -3
                                ' gives "00003".
                                gstrctDelvLabelData.strDQty = CStr(Math.Abs(intAdd)).PadLeft(5, "0"c)


                                fNextDo = True

                            ElseIf fReleaseLctn(strDLctn) <> 0 Then
                                '終了の時は、前に作成しておいたロケーションを開放する
                                fProcInput = -1
                                Exit Function
                            End If

                            ' fNextDo tells fUpdProc3 whether the remainder section was prepared;
                            ' strQty comes from fMakePackCJ2.
                            If fUpdProc3("UPD_KEY01", "UPD_KEY02", fNextDo, strQty) <> 0 Then
                                fProcInput = -1
                                Exit Function
                            End If


                            '終了の場合
                            mint2027status = M2027_STATUS.PRINT
                            fProcInput = 0
                            Exit Function

                        End If

                        ' The row is not yet complete: fSearchPackCP4Delv runs for this item-in
                        ' code before the form closes with DONE, and a non-zero result returns -1.
                        If fSearchPackCP4Delv(gstrctPPDispPart.strItemInCode, 0, 0) <> 0 Then
                            fProcInput = -1
                            Exit Function
                        End If


                        mint2027status = M2027_STATUS.DONE

                        fProcInput = 0
                        Exit Function

                    Catch exUpd As Exception
                        ' The exception is rethrown to the outer handler, which logs it; the
                        ' result stays -1.
                        fProcInput = -1
                        Throw exUpd
                    Finally
                    End Try
                End If

                ' Reached only when the scanned item code differs from the displayed one.
                mint2027status = M2027_STATUS.NONG

                fProcInput = 0

            Else
                '2次元シンボルが読めなかった場合
                mint2027status = M2027_STATUS.NOTCD
                ' Any input that is not a command and does not start with "D" is reported as an
                ' unreadable symbol.
                fProcInput = 0
                Exit Function
            End If

        Catch exp As Exception

            ' Exceptions are logged here and the function returns -1.
            sErrLog(gAppName, "fProcInput", exp.ToString)


        Finally
        End Try

    End Function


    '**************************************************************************
    '*      Function Name   :sDecodeDelv(ByVal strCode As String)             *
    '*      (概  要)        :Code分解                                         *
    '**************************************************************************
    Private Sub sDecodeDelv(ByRef strctParts As DELV, _
                            ByVal strCode As String, _
                            ByVal strSerial As String)

        ' Cuts the decoded text by fixed 1-based positions, each field right-trimmed: 1 item ID,
        ' 2-14 item code, 2-11 part number (overlapping the item code), 12-13 CL, 14 Znc, 15-19
        ' quantity, 20-25 serial. Mid returns an empty string past the end, so a short input
        ' leaves the trailing fields empty.
        strctParts.strItemID = RTrim(Mid(strCode, 1, 1))
        strctParts.strItemCode = RTrim(Mid(strCode, 2, 13))
        strctParts.strPartNo = RTrim(Mid(strCode, 2, 10))
        strctParts.strCL = RTrim(Mid(strCode, 12, 2))
        strctParts.strZnc = RTrim(Mid(strCode, 14, 1))
        strctParts.strQty = RTrim(Mid(strCode, 15, 5))
        strctParts.strSerial = RTrim(Mid(strCode, 20, 6))

    End Sub

    '=====================================================================================
    '   関数名: fCountLoc()
    '
    '   機能  : 入庫先ロケーションの数を返す
    '
    '   返り値: 正常 入庫先ロケーションの数
    '          異常 -1
    '=====================================================================================
    Private Function fCountLoc(ByVal pstrLoc) As Integer

        '返り値の宣言
        fCountLoc = -1
        '戻り値　正常：ロケーションの数　異常：－１

        Dim updKeyStruct As CALNOREX_LOC_STR

        ' Starts from an empty set, so each call counts again from the query result.
        updKeyStruct.initialize()

        Dim columnname() As String
        Dim keyname() As String

        ReDim columnname(2)
        ReDim keyname(2)

        '2回目以降のロケーション読込の場合は、ロケーションカウント用構造体にすでに
        '読込済みのロケーションが入っています。
        '1回めの場合はタグをなめて一回カウントしないとlocationの数がわからないので
        'タグをなめます。

        Dim strSelect As String
        Dim i As Integer

        columnname(0) = "ItemCode"
        columnname(1) = "ItemInCode"
        columnname(2) = "PlanSerial"

        ' Search keys: the displayed item code, 30 spaces for ItemInCode and 6 spaces for
        ' PlanSerial.
        keyname(0) = gstrctPPDisp.strItemCode
        keyname(1) = Space(30)
        keyname(2) = Space(6)


        Try
            '-----------------------------------------------------
            '出庫テーブルを読み込む
            'stockl,kdltc 両方の対象を読み込む
            '-----------------------------------------------------

            '-------------------------------------------------------
            'SQL用のSELECT文を作成
            '-------------------------------------------------------
            For i = 1 To 3

                ' Builds "ItemCode = '...' and ItemInCode = '...' and PlanSerial = '...'" from the
                ' paired arrays, escaping each value with fSqlValue.
                If i = 1 Then
                    strSelect = columnname(i - 1) & " = '" & fSqlValue(keyname(i - 1)) & "'"
                Else
                    strSelect = strSelect & " and " & columnname(i - 1) & " = '" & fSqlValue(keyname(i - 1)) & "'"
                End If

            Next
            tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " + strSelect)



            '状態の比較と
            Dim tmp_ As New Dictionary(Of String, String)
            Dim strItemCode As String = ""
            Dim strItemInID As String = ""
            Dim strStockLctn As String = ""
            Dim Count As Integer = 0

            ' Counting stops at the first row whose trimmed ItemCode differs from the key or whose
            ' trimmed ItemInID is not "D"; later rows are not counted. A field missing from a row
            ' keeps the previous row's value.
            If tmpStr.Count > 0 Then
                Do
                    tmp_ = tmpStr.Item(Count)
                    Dim output As String = Nothing
                    If tmp_.TryGetValue("ItemCode", output) Then
                        strItemCode = output
                    End If
                    If tmp_.TryGetValue("ItemInID", output) Then
                        strItemInID = output
                    End If
                    If tmp_.TryGetValue("StockLctn", output) Then
                        strStockLctn = output
                    End If

                    If keyname(0) <> RTrim(strItemCode) OrElse RTrim(strItemInID) <> "D" Then
                        Exit Do
                    Else

                        ' AddLoc ignores duplicates, so rows at locations L1, L2, L1 count as 2.
                        updKeyStruct.AddLoc(RTrim(strStockLctn))
                    End If
                    Count = Count + 1
                Loop While tmpStr.Count <> Count
            End If

            ' An empty result gives 0; only an exception leaves -1.
            fCountLoc = updKeyStruct.intNumOfLoc

        Catch exp As Exception
            sErrLog(gAppName, "fCountLoc", exp.ToString)

        Finally

        End Try

    End Function


    '=====================================================================================
    '   関数名: fRenewLocation(byval mstrKeepLctn as string)
    '
    '   機能  : トランザクション内で行うロケーション票関連のバッファの処理
    '
    '   返り値: 正常 0
    '          異常 -1
    '=====================================================================================
    Private Overloads Function fRenewLocation(ByVal mstrKeepLctn As String) As Integer
        ' Moves the quantity of the displayed location to mstrKeepLctn. The displayed location's
        ' LOCATION row gets Qty "00000" and AkiKB "0", then the kept location gets the old
        ' quantity plus one and AkiKB "1". For example, Qty "00004" leaves "00000" at the
        ' displayed location and "00005" at the kept one. Returns -1 when either lookup finds no
        ' matching row.
        Dim fRsltUpd As Integer

        Dim columnname(3) As String
        Dim keyname(3) As String

        Dim iStockQty As Integer
        Dim fQtyGet As Integer
        Dim strSelect As String
        Dim i As Integer

        fQtyGet = -1
        fRsltUpd = -1
        '戻り値処理
        '戻り値　0なら正常　-1なら異常
        fRenewLocation = -1

        columnname(0) = "CenterCode"
        columnname(1) = "Bhk"
        columnname(2) = "Location"
        columnname(3) = "Product"


        Try

            Try


                '以下のQtyが00000でない『場合』の処理を実行する必要がある
                'キーはCenterCodeとBhkとLocation

                '読んだロケーションのQty開始
                keyname(0) = gstrctCALNOREX.strCenterCode
                ' First lookup: CenterCode and Bhk from gstrctCALNOREX, the displayed location,
                ' and 6 spaces for Product.
                keyname(1) = gstrctCALNOREX.strBhk
                keyname(2) = gstrctPPDispPart.strLocation
                keyname(3) = Space(6)

                '-------------------------------------------------------
                'SQL用のSELECT文を作成
                '-------------------------------------------------------
                For i = 1 To 4
                    If i = 1 Then
                        strSelect = columnname(i - 1) & " = '" & fSqlValue(keyname(i - 1)) & "'"
                    Else
                        strSelect = strSelect & " and " & columnname(i - 1) & " = '" & fSqlValue(keyname(i - 1)) & "'"
                    End If
                Next

                tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " + strSelect)
                Dim tmp_ As New Dictionary(Of String, String)

                Dim strKeyCenterCode As String = ""
                Dim strKeyBhk As String = ""
                Dim strKeyLctn As String = ""
                Dim strKeyQty As String = ""
                Dim strKeyProduct As String = ""
                Dim Count As Integer = 0

                ' Only the first returned row is checked; its CenterCode is compared as read,
                ' while Bhk and Location are compared after trimming.
                If tmpStr.Count > 0 Then

                    tmp_ = tmpStr.Item(Count)
                    Dim output_ As String = Nothing
                    If tmp_.TryGetValue("CenterCode", output_) Then
                        strKeyCenterCode = output_
                    End If
                    If tmp_.TryGetValue("Bhk", output_) Then
                        strKeyBhk = output_
                    End If
                    If tmp_.TryGetValue("Location", output_) Then
                        strKeyLctn = output_
                    End If
                    If tmp_.TryGetValue("Qty", output_) Then
                        strKeyQty = output_
                    End If
                    If tmp_.TryGetValue("Product", output_) Then
                        strKeyProduct = output_
                    End If

                    Dim iReturn As Integer
                    If strKeyCenterCode <> RTrim(keyname(0)) _
                                       OrElse RTrim(strKeyBhk) <> RTrim(keyname(1)) _
                                       OrElse RTrim(strKeyLctn) <> RTrim(keyname(2)) Then
                        iReturn = 0
                    Else
                        iReturn = 1
                    End If


                    If RTrim(iReturn <> 0) Then

                        ' A non-numeric Qty counts as 0, so the kept location then receives
                        ' "00001".
                        iStockQty = If(IsNumeric(strKeyQty), CInt(strKeyQty), 0)

                        ' The stored product replaces the blank Product key, so the UPDATE below
                        ' targets that row's product value.
                        keyname(3) = RTrim(strKeyProduct)
                        fRenewLocation = 0
                    End If
                Else

                    GoTo Label_EXIT_1
                End If


                ' No matching row leaves the result at -1 and skips both updates.
                If fRenewLocation <> 0 Then
                    GoTo Label_EXIT_1
                End If

                '０を入れる処理
                strSelect = ""
                strSelect = columnname(0) & " = '" & fSqlValue(keyname(0)) & "'"
                strSelect = strSelect & " and " & columnname(1) & " = '" & fSqlValue(keyname(1)) & "'"
                strSelect = strSelect & " and " & columnname(2) & " = '" & fSqlValue(keyname(2)) & "'"
                strSelect = strSelect & " and " & columnname(3) & " = '" & fSqlValue(keyname(3)) & "'"
                affected_rows = dbClient.Execute("UPDATE LOCATION SET Qty='00000' , AkiKB='0' WHERE " + strSelect)

                If affected_rows = 0 Then
                    Exit Function
                End If

                fQtyGet = -1
                ' The result is reset to -1 so the second part must find its own matching row
                ' before the final update.
                fRenewLocation = -1

                ' Second lookup: same center code and Bhk, but the location passed in as
                ' mstrKeepLctn.
                keyname(2) = mstrKeepLctn
                keyname(3) = Space(6)

                '-------------------------------------------------------
                'SQL用のSELECT文を作成
                '-------------------------------------------------------
                strSelect = ""
                strSelect = columnname(0) & " = '" & fSqlValue(keyname(0)) & "'"
                strSelect = strSelect & " and " & columnname(1) & " = '" & fSqlValue(keyname(1)) & "'"
                strSelect = strSelect & " and " & columnname(2) & " = '" & fSqlValue(keyname(2)) & "'"
                strSelect = strSelect & " and " & columnname(3) & " = '" & fSqlValue(keyname(3)) & "'"

                tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " + strSelect)

                tmp_ = New Dictionary(Of String, String)

                strKeyCenterCode = ""
                strKeyBhk = ""
                strKeyLctn = ""
                strKeyProduct = ""
                Count = 0

                If tmpStr.Count > 0 Then
                    tmp_ = tmpStr.Item(Count)
                    Dim output_ As String = Nothing
                    If tmp_.TryGetValue("CenterCode", output_) Then
                        strKeyCenterCode = RTrim(output_)
                    End If
                    If tmp_.TryGetValue("Bhk", output_) Then
                        strKeyBhk = RTrim(output_)
                    End If
                    If tmp_.TryGetValue("Location", output_) Then
                        strKeyLctn = RTrim(output_)
                    End If
                    If tmp_.TryGetValue("Product", output_) Then
                        strKeyProduct = RTrim(output_)
                    End If

                    Dim iReturn As Integer
                    If strKeyCenterCode <> RTrim(keyname(0)) _
                                       OrElse RTrim(strKeyBhk) <> RTrim(keyname(1)) _
                                       OrElse RTrim(strKeyLctn) <> RTrim(keyname(2)) Then
                        iReturn = 0
                    Else
                        iReturn = 1
                    End If

                    If RTrim(iReturn <> 0) Then
                        keyname(3) = RTrim(strKeyProduct)
                        fRenewLocation = 0
                    End If
                End If

                If fRenewLocation <> 0 Then
                    GoTo Label_EXIT_1
                End If

                '+1する処理
                strSelect = ""
                strSelect = columnname(0) & " = '" & fSqlValue(keyname(0)) & "'"
                strSelect = strSelect & " and " & columnname(1) & " = '" & fSqlValue(keyname(1)) & "'"
                strSelect = strSelect & " and " & columnname(2) & " = '" & fSqlValue(keyname(2)) & "'"
                strSelect = strSelect & " and " & columnname(3) & " = '" & fSqlValue(keyname(3)) & "'"
                ' Writes the first location's quantity plus one, zero-padded to five digits (4
                ' becomes "00005"); the quantity already stored at the kept location is not read.
                affected_rows = dbClient.Execute("UPDATE LOCATION SET Qty='" & (iStockQty + 1).ToString.PadLeft(5, "0"c) & "' , AkiKB='1' WHERE " + strSelect)

                If affected_rows = 0 Then
                    Exit Function
                End If
                fRenewLocation = 0

Label_EXIT_1:

            Catch exp As Exception
                ' Exceptions are logged and the result keeps whatever value it had reached.
                sErrLog(gAppName, "fRenewLocation", exp.ToString)

            Finally
            End Try

        Finally

        End Try

    End Function

    '---------------------------------------------------------------------------------------
    '   関数名: fGetLocation
    '
    '   機能  : Locationを取得する
    '
    '   返り値: 正常  0
    '           異常  -1
    '---------------------------------------------------------------------------------------
    Private Function fGetLocation(ByVal pstrKey1 As String, _
                                  ByVal pstrKey2 As String, _
                                  ByRef pstrctLoc As LOC_TMP) _
                                  As Integer

        ' Reads the first tmpStrSTOCK row and looks up the LOCATION row for its center code, Bhk
        ' and location with a blank product key. If that row matches, pstrctLoc is filled when the
        ' stored product is "999999" or equals the first six characters of ProductDate. Returns 1
        ' for a matching row, 0 for no stock row or a non-matching row, and -1 when no LOCATION
        ' row comes back or an exception is logged.
        Dim strKeyName As String

        'カラム（データ項目）名のリスト
        Dim column_name(3) As String

        ' 検索のキーとなる項目のリスト
        Dim column_value(3) As String

        'キー項目名設定(KeyIndexName)
        strKeyName = "KEYLOC1"

        '返り値初期値設定
        fGetLocation = -1   ' -1: 異常　(0: 正常)

        If IsNothing(pstrctLoc) Then
            Exit Function
        End If

        column_name(0) = "CenterCode"
        column_name(1) = "Bhk"
        column_name(2) = "Location"
        column_name(3) = "Product"

        Try

            Try

                '-----------------------------------------------------
                'stockl,kdltc 両方の対象を読み込む
                '-----------------------------------------------------


                Dim outputSTOCK As String = Nothing


                Dim dicStock As New Dictionary(Of String, String)

                Dim strStockCenterCode As String = ""
                Dim strStockBhk As String = ""
                Dim strStockLctn As String = ""
                Dim strStockProductDate As String = ""
                Dim strScanNext As String
                Dim strProductDate As String

                ' Fields missing from the stock row stay empty strings and are used as LOCATION
                ' keys as they are.
                If tmpStrSTOCK.Count > 0 Then

                    dicStock = tmpStrSTOCK(0)

                    If dicStock.TryGetValue("CenterCode", outputSTOCK) Then
                        strStockCenterCode = RTrim(outputSTOCK)
                    End If

                    If dicStock.TryGetValue("Bhk", outputSTOCK) Then
                        strStockBhk = RTrim(outputSTOCK)
                    End If


                    If dicStock.TryGetValue("Location", outputSTOCK) Then
                        strStockLctn = RTrim(outputSTOCK)
                    End If

                    If dicStock.TryGetValue("ProductDate", outputSTOCK) Then
                        strStockProductDate = RTrim(outputSTOCK)
                    End If

                    column_value(0) = RTrim(strStockCenterCode)
                    column_value(1) = RTrim(strStockBhk)
                    column_value(2) = RTrim(strStockLctn)
                    column_value(3) = Space(6)

                    ' Only the first six characters of ProductDate are compared with the stored
                    ' product.
                    strProductDate = Mid(RTrim(strStockProductDate), 1, 6)

                    '-------------------------------------------------------
                    'SQL用のSELECT文を作成
                    '-------------------------------------------------------
                    strScanNext = ""
                    strScanNext = column_name(0) & " = '" & fSqlValue(column_value(0)) & "'"
                    strScanNext = strScanNext & " and " & column_name(1) & " = '" & fSqlValue(column_value(1)) & "'"
                    strScanNext = strScanNext & " and " & column_name(2) & " = '" & fSqlValue(column_value(2)) & "'"
                    strScanNext = strScanNext & " and " & column_name(3) & " = '" & fSqlValue(column_value(3)) & "'"

                    tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " + strScanNext)


                    Dim tmp_ As New Dictionary(Of String, String)

                    Dim strKeyCenterCode As String = ""
                    Dim strKeyBhk As String = ""
                    Dim strKeyLctn As String = ""
                    Dim strKeyProduct As String = ""
                    Dim strKeyQty As String = ""
                    Dim Count As Integer = 0

                    If tmpStr.Count > 0 Then


                        tmp_ = tmpStr.Item(Count)

                        Dim output As String = Nothing
                        If tmp_.TryGetValue("CenterCode", output) Then
                            strKeyCenterCode = RTrim(output)
                        End If

                        If tmp_.TryGetValue("Bhk", output) Then
                            strKeyBhk = RTrim(output)
                        End If

                        If tmp_.TryGetValue("Location", output) Then
                            strKeyLctn = RTrim(output)
                        End If

                        If tmp_.TryGetValue("Product", output) Then
                            strKeyProduct = RTrim(output)
                        End If

                        If tmp_.TryGetValue("Qty", output) Then
                            strKeyQty = RTrim(output)
                        End If


                        '空ロケ'ロケ品
                        If column_value(0) = RTrim(strKeyCenterCode) And _
                            column_value(1) = RTrim(strKeyBhk) And _
                            column_value(2) = RTrim(strKeyLctn) Then
                            '空ロケ

                            If "999999" = RTrim(strKeyProduct) Then

                                pstrctLoc.strCenterCode = column_value(0)
                                pstrctLoc.strBhk = column_value(1)
                                pstrctLoc.strLocation = column_value(2)
                                ' CInt throws on a non-numeric Qty; the exception is logged and
                                ' the result set to -1.
                                pstrctLoc.intQty = CInt(RTrim(strKeyQty))
                                pstrctLoc.strProduct = RTrim(strKeyProduct)

                            ElseIf strProductDate = RTrim(strKeyProduct) Then
                                'ロケ品

                                pstrctLoc.strCenterCode = column_value(0)
                                pstrctLoc.strBhk = column_value(1)
                                pstrctLoc.strLocation = RTrim(strKeyLctn)
                                pstrctLoc.intQty = CInt(RTrim(strKeyQty))
                                pstrctLoc.strProduct = RTrim(strKeyProduct)

                            End If

                            ' 1 is returned for any row matching the three keys, even when neither
                            ' product branch filled pstrctLoc.
                            fGetLocation = 1

                        End If

                    Else

                        GoTo Label_EXIT_1

                    End If
                End If

                ' -1 here means no stock row or a non-matching LOCATION row, and both are reported
                ' as 0.
                If fGetLocation = -1 Then
                    fGetLocation = 0
                End If

                GoTo Label_EXIT_1


            Catch exp As Exception
                fGetLocation = -1
                '戻り値　正常：０　異常：－１

                sErrLog(gAppName, "fGetLocation", exp.ToString)

            Finally
            End Try

Label_EXIT_1:

        Finally


        End Try

    End Function

    ''' <summary>
    ''' Enter is ignored, and F1, F3, F4 and F5 do nothing. F2 asks for confirmation. If the item
    ''' can be held, it searches the next pack entry and closes the form with a gintStatus chosen
    ''' from the search results.
    ''' </summary>
    Private Sub DeliveryScanForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim iStat As Integer

        Select Case e.KeyCode.ToString
            Case "Return"
                Exit Sub

            Case "F1"


            Case "F2"

                ' -ELVINEX-025 保留
                If fFnc_WrpMsg("E", G_CONST_MID_E2E50, "ND", 2) = Keys.Return Then


                    ' Hold proceeds only on Enter at the message, and only when fItemNotPack
                    ' returns 0.
                    If fItemNotPack(gstrctPPDispPart.strItemInCode) = 0 Then

                        ' intIndex is reset to 0 before fSearchPackCP(0); each DB error path below
                        ' steps it back by one.
                        mintRet = 1
                        gstrctCALNOREX.intIndex = 0

                        ' From fSearchPackCP: -1 shows a DB error, 0 goes on to fCheckDelivery,
                        ' and -2 closes with gintStatus 4. Any other value leaves the form open.
                        iStat = fSearchPackCP(0)
                        Select Case iStat

                            Case -1

                                MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                gstrctCALNOREX.intIndex = gstrctCALNOREX.intIndex - 1

                                Exit Sub

                            Case 0

                                ' From fCheckDelivery, 0 closes with 22 when fCheckPackCP on
                                ' strItemGr returns 1, and with 7 otherwise. A result of 1 runs
                                ' fSearchPackCP4Delv, which closes with 8 on 0 and with 22 on -2.
                                ' Other results show a DB error.
                                Select Case fCheckDelivery(0)
                                    '正常の場合
                                    Case 0
                                        If fCheckPackCP(gstrctCALNOREX.strItemGr, "0") = 1 Then
                                            RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                                            btScanLib.Disable()
                                            gintStatus = 22
                                            Me.Close()
                                            Exit Sub
                                        Else
                                            RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                                            btScanLib.Disable()
                                            gintStatus = 7
                                            Me.Close()
                                            Exit Sub
                                        End If
                                    Case 1

                                        iStat = fSearchPackCP4Delv("", 0, 0)
                                        Select Case iStat
                                            Case 0
                                                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                                                btScanLib.Disable()
                                                gintStatus = 8
                                                Me.Close()
                                            Case -2
                                                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                                                btScanLib.Disable()
                                                gintStatus = 22
                                                Me.Close()
                                            Case Else


                                                MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                                gstrctCALNOREX.intIndex = gstrctCALNOREX.intIndex - 1

                                        End Select


                                    Case Else

                                        MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        gstrctCALNOREX.intIndex = gstrctCALNOREX.intIndex - 1

                                End Select

                            Case -2

                                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                                btScanLib.Disable()
                                gintStatus = 4
                                Me.Close()
                                Exit Sub

                        End Select
                    Else
                        ' The hold is refused: mintRet becomes -1 and the form stays open.
                        iStat = -1
                        mintRet = -1



                    End If

                Else

                    Exit Sub

                End If

            Case "F3"

            Case "F4"

            Case "F5"

        End Select



    End Sub

    ''' <summary>
    ''' Attaches the scan handler and enables the scanner on the first activation only; the
    ''' scanHandler flag is never cleared, so later activations change nothing.
    ''' </summary>
    Private Sub DeliveryScanForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not scanHandler Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If

    End Sub

    'SQL文字列リテラル用に値をエスケープする
    Private Function fSqlValue(ByVal pstrValue As String) As String
        ' Doubles every single quote so the value stays inside a '...' literal; for example, AB'C
        ' becomes AB''C.
        Return Replace(pstrValue, "'", "''")
    End Function
End Class

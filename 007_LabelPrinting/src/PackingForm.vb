' Runs the packing screen of a handheld scanner. It shows the current carton and part, takes
' barcode scans from a BtScan2 scanner and handles the F2 key. Each scan passes fCheckCode and
' then fProcInput, which checks the input, writes PACKCP, STOCK and LOCATION data through helper
' calls and leaves a verdict in mint5027status. btScanLib_OnScan then turns that verdict either
' into a beep and message or into a gintStatus code and a close. Shared state lives in the gstrct
' globals for the displayed part, the label data and the totals keyed by carton, location and
' item, and in tmpStr, which each PACKAP or LOCATION query here overwrites. The scan handler is
' attached on first activation and detached before every close that this form starts.
Option Explicit On

Imports System
Imports System.Windows.Forms
Public Class PackingForm

    ''' <summary>
    ''' Scanner instance obtained on first activation; its OnScan event drives all scan handling on
    ''' this form.
    ''' </summary>
    Private btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Set once the OnScan handler is attached, so repeated Activated events do not subscribe it
    ''' again and run each scan more than once.
    ''' </summary>
    Private scanHandler As Boolean = False
    ''' <summary>
    ''' Rows of the latest query run by fCountLoc, fRenewLocation or fGetLocation; each of them
    ''' replaces the list, so rows are only valid until the next of those queries.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count returned by the latest LOCATION update in fRenewLocation.
    ''' </summary>
    Private affected_rows As Integer
    ''' <summary>
    ''' Verdict that fProcInput leaves for btScanLib_OnScan. Error verdicts beep, show a message and
    ''' keep the form open. SEARCH, DONE, PRINT, RETRY, PRINT2, NOTPACK, ALLCANCEL and ZEROOK detach
    ''' the scanner, set gintStatus to 11, 5, 9, 6, 17, 13, 14 and 15 and close the form. INIT and
    ''' MENUBACK leave the form open without a message.
    ''' </summary>
    Public Enum M5027_STATUS As Integer
        INIT = 0          '//初期化
        MENUBACK = 1      '//メニューへ戻る指示
        NOTCD = 2         '//コードが不正
        NONG = 3          '//商品が異なる
        QTYNG = 4
        LOCNG = 5         '// Pack後 ロケーション無し
        DSCAN = 6
        SRLNG = 7         '// 出庫ロケに無いシリアル
        SSTNG = 8
        NOTT = 9
        SEARCH = 10
        DONE = 11
        PRINT = 12
        RETRY = 13        '//Pack出来ず
        NOTPACK = 14
        ALLCANCEL = 15    '//全て取消
        ZEROOK = 16       '//数量０で取消？
        PRINT2 = 17       '//２枚目の出庫ラベル印刷
    End Enum
    ''' <summary>
    ''' Prefix of the asterisk field that is written to the output log when a scan is rejected as an
    ''' unknown code.
    ''' </summary>
    Private Const CONST_PART_ID As String = "P"
    Private Const CONST_NEXTLOC As String = "OCNEXTLCTN"
    Private Const CONST_NOTPACK As String = "OCNOTPACK"
    ''' <summary>
    ''' Scanned command that cancels everything; fProcInput checks it before any location or label
    ''' handling.
    ''' </summary>
    Private Const CONST_ALLCANCEL As String = "OCALLCAN"
    Private Const CONST_ZEROOK As String = "OCZEROOK"

    ''' <summary>
    ''' Set to -1 on every load, and to 1 when a scan ends in PRINT2 or when F2 starts allocating
    ''' the first delivery location.
    ''' </summary>
    Private mintRet As Integer
    ''' <summary>
    ''' Verdict of the last fProcInput call; btScanLib_OnScan reads it right after the call returns
    ''' 0.
    ''' </summary>
    Public mint5027status As Integer

    ''' <summary>
    ''' Fields of one delivery label or of the part on screen. fProcInput fills one copy of each and
    ''' compares their item codes.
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
    ''' Distinct list of location strings. intNumOfLoc counts the used slots of astrLocation, which
    ''' grows by one slot for each new value.
    ''' </summary>
    Private Structure CALNOREX_LOC_STR
        Dim astrLocation() As String
        Dim intNumOfLoc As Integer
        ''' <summary>
        ''' Resets only the count. The next AddLoc then reallocates the array, so old entries are
        ''' dropped rather than reused.
        ''' </summary>
        Public Sub initialize()
            intNumOfLoc = 0
        End Sub

        ''' <summary>
        ''' Appends strLoc unless an equal string is already listed. Example: adding A, B, A leaves
        ''' astrLocation = {A, B} and intNumOfLoc = 2.
        ''' </summary>
        Public Sub AddLoc(ByVal strLoc As String)
            '//１個目
            If intNumOfLoc = 0 Then
                ' ReDim without Preserve creates a one-slot array and discards anything left over
                ' from before initialize.
                ReDim astrLocation(intNumOfLoc)
                astrLocation(intNumOfLoc) = strLoc
                intNumOfLoc = intNumOfLoc + 1
            Else
                Dim boolFind As Boolean = False
                '//２個目以降
                For i As Integer = 0 To intNumOfLoc - 1
                    ' The loop keeps scanning after a hit; boolFind only records that a match was
                    ' seen.
                    If astrLocation(i) = strLoc Then
                        boolFind = True
                    End If
                Next
                '//見つかってない場合は追加する
                If boolFind = False Then
                    ReDim Preserve astrLocation(intNumOfLoc)
                    astrLocation(intNumOfLoc) = strLoc
                    intNumOfLoc = intNumOfLoc + 1
                End If
            End If
        End Sub
    End Structure

    ''' <summary>
    ''' Cleared to Nothing on every load.
    ''' </summary>
    Private mstrctLocTmp() As LOC_TMP
    ''' <summary>
    ''' One LOCATION row as fGetLocation copies it: centre code, Bhk, location, product and
    ''' quantity.
    ''' </summary>
    Private Structure LOC_TMP
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strProduct As String
        Dim strLocation As String
        Dim intQty As Integer
        ''' <summary>
        ''' Resets only the location and the quantity; the code, Bhk and product fields keep their
        ''' values.
        ''' </summary>
        Public Sub initialize()
            strLocation = ""
            intQty = 0
        End Sub
    End Structure

    Public Sub New()

        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Runs the set-up on each load: screen scaling, state reset, an optional carton label dialog,
    ''' label data reset and the first display.
    ''' </summary>
    Private Sub PackingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pfrmInstance As CartonLabelForm

        ' resolution.VGAtoQVGA is applied to the form on a 240-pixel-wide primary screen, before
        ' any values are shown.
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If


        Try
            ' mintRet and the verdict start fresh on each load, so a verdict from an earlier visit
            ' does not carry into this one.
            mintRet = -1
            mint5027status = M5027_STATUS.INIT
            mstrctLocTmp = Nothing
            '//ラベル発行から戻ってきた場合
            If gstrctPPDispPart.bNextCarton Then
                ' The carton label dialog is modal, so display and scanning wait until it closes.
                ' The flag is cleared afterwards, so one request shows the dialog only once.
                pfrmInstance = New CartonLabelForm()
                pfrmInstance.ShowDialog()
                pfrmInstance.Dispose()
                gstrctPPDispPart.bNextCarton = False
            End If

            '//初期化
            gstrctDelvLabelData.initialize()
            '//表示項目設定
            sDisp5027()
            '//メイン処理
            sMain()

        Catch ex As Exception

            ' Any failure in the dialog, the reset or the display is logged, and the form still
            ' opens.
            sErrLog(gAppName, "", ex.ToString)
        End Try

    End Sub
    '//*********************************************************************
    '//機能：   表示
    '//
    '//
    '//戻り値： なし
    '//
    '//
    '//備考：
    '//*********************************************************************
    Private Sub sDisp5027()

        ' Copies the current carton and part from the global display structures into the labels.
        ' The location count comes from fCountLoc; when it returns -1, wfNumOfLoc keeps its
        ' previous text.
        CartonNoValue.Text = gstrctPPDisp.strCrtnNo
        Dim intNumOfLoc As Integer = fCountLoc(gstrctPPDispPart.strLocation)
        If intNumOfLoc <> -1 Then
            wfNumOfLoc.Text = CStr(intNumOfLoc)
        End If

        ' Key for the per-location totals: carton number, location and trimmed ItemInCode, joined
        ' with no separator. fProcInput builds the same key for intStock, so the right-hand figure
        ' shown here is the one the booking compares against.
        Dim strKeyRm As String = gstrctPPDisp.strCrtnNo & gstrctPPDispPart.strLocation & RTrim(gstrctPPDispPart.strItemInCode)
        LocationPart1Value.Text = gstrctPPDispPart.strLocation1
        LocationPart2Value.Text = gstrctPPDispPart.strLocation2

        wfPart.Text = gstrctPPDispPart.strPartNoDisp
        ClValue.Text = gstrctPPDispPart.strCL
        ZValue.Text = gstrctPPDispPart.strZ
        wfQty1.Text = CStr(gstrctPPDisp.fGetQty(RTrim(strKeyRm), 2)) '//ロケーション毎の数量。まだこの時点では引き当てていないのでPACKAPに累積した数量
        ' Same key as strKeyRm, rebuilt inline and read with selector 3.
        wfQty2.Text = CStr(gstrctPPDisp.fGetQty(RTrim(gstrctPPDisp.strCrtnNo & gstrctPPDispPart.strLocation & RTrim(gstrctPPDispPart.strItemInCode)), 3))

        wfName.Text = gstrctKDHT.strUserName

    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)

        Dim strInput As String = result
        ' A code that fCheckCode rejects never reaches fProcInput, so neither the verdict nor any
        ' data changes.
        If Not fCheckCode(strInput) Then
            sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
            fFnc_WrpMsg("E", G_CONST_MID_E2E25, "ND", 1)
        Else
            '//バーコードを解析
            If fProcInput(RTrim(strInput)) = 0 Then
                Select Case mint5027status
                ' MENUBACK, and INIT, which has no case, end with no beep, no message and no
                ' status change.
                Case M5027_STATUS.MENUBACK


                Case M5027_STATUS.NOTCD       '//コードが違う
                    ' Every rejection case below except NOTT sets bRetry to -1; only the RETRY
                    ' case resets it to 0.
                    gstrctCALNOREX.bRetry = -1
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    ' Logs the raw scan under CALNOREX2E25, with CONST_PART_ID and a fixed run of
                    ' asterisks, then shows the same message used for codes that fCheckCode
                    ' rejects.
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E25", CONST_PART_ID & "*************************", strInput)
                    fFnc_WrpMsg("E", G_CONST_MID_E2E25, "ND", 1)

                Case M5027_STATUS.NONG        '//商品が異なる
                    gstrctCALNOREX.bRetry = -1
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    fFnc_WrpMsg("E", G_CONST_MID_E2E30, "ND", 1)

                Case M5027_STATUS.QTYNG
                    gstrctCALNOREX.bRetry = -1
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    fFnc_WrpMsg("E", G_CONST_MID_E2E42, "ND", 1)

                Case M5027_STATUS.LOCNG       '//Pack後 ロケーション無し
                    gstrctCALNOREX.bRetry = -1
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    fFnc_WrpMsg("E", G_CONST_MID_E2E40, "ND", 1)

                Case M5027_STATUS.DSCAN
                    gstrctCALNOREX.bRetry = -1
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    fFnc_WrpMsg("E", G_CONST_MID_E2E35, "ND", 1)

                Case M5027_STATUS.SRLNG     '// 出庫ロケに無いシリアル
                    gstrctCALNOREX.bRetry = -1
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    fFnc_WrpMsg("E", G_CONST_MID_E2E43, "ND", 1)

                Case M5027_STATUS.SSTNG
                    gstrctCALNOREX.bRetry = -1
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    fFnc_WrpMsg("E", G_CONST_MID_E2E44, "ND", 1)

                Case M5027_STATUS.NOTT
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E25", CONST_PART_ID & "*************************", strInput)
                    fFnc_WrpMsg("E", G_CONST_MID_E2E25, "ND", 1)

                Case M5027_STATUS.SEARCH
                    ' Each closing case detaches the handler and disables the scanner before it
                    ' closes, so no scan arrives while the form goes away. gintStatus tells the
                    ' caller which screen comes next.
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    gintStatus = 11
                    Me.Close()

                Case M5027_STATUS.DONE
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    gintStatus = 5
                    Me.Close()

                Case M5027_STATUS.PRINT
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    gintStatus = 9
                    Me.Close()

                Case M5027_STATUS.RETRY
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    ' RETRY clears bRetry before closing with gintStatus 6.
                    gstrctCALNOREX.bRetry = 0
                    gintStatus = 6
                    Me.Close()

                Case M5027_STATUS.PRINT2
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    ' mintRet = 1 records that this visit ended in PRINT2.
                    mintRet = 1
                    gintStatus = 17
                    Me.Close()

                Case M5027_STATUS.NOTPACK

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    gintStatus = 13
                    Me.Close()

                Case M5027_STATUS.ALLCANCEL

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = 14
                    Me.Close()

                Case M5027_STATUS.ZEROOK
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    gintStatus = 15
                    Me.Close()

                End Select
            Else
                ' A non-zero fProcInput result means a database helper or an exception failed.
                ' Only this box is shown, and the form stays open for the next scan.
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If

    End Sub

    Public Sub sMain()

    End Sub

    '//*********************************************************************
    '//機能：   商品確定時のイベント
    '//
    '//
    '//戻り値： 0（正常終了）、-1（異常終了）
    '//
    '//
    '//備考：
    '//*********************************************************************
    Private Function fProcInput(ByVal pstrInput As String) As Integer

        ' Classifies one trimmed scan and, for a matching delivery label, books it. Returns 0
        ' whenever it sets a verdict, rejections included. Returns -1 only when a database helper
        ' fails or an exception occurs, and then mint5027status keeps its previous value. Checks
        ' run in this order: command codes, the fixed location value, then the first character of
        ' the input (T, D or anything else).
        Dim intRet As Integer = -1
        Dim intRetu As Integer = -1
        Dim len As Integer
        Dim strKeyLoc As String
        Dim strWorkKeyS(2) As String
        Dim strWorkDataS(2) As String
        Dim strWorkKeyStc(7) As String
        Dim strWorkDataStc(7) As String

        Dim pstrctDispPart As DELV
        Dim pstrctDelv As DELV

        Dim strDbValue As String

        Dim strKeepLctn As String

        Dim strPackTrn As String
        Dim intStock As Integer
        Dim intNumOn As Integer
        Dim intQty As Integer

        ' The same variable is handed to fCheckStock and then to fOpenStock.
        Dim intNotG As Integer

        fProcInput = -1

        Try

            intNotG = 0

            ' Command codes are tested before the fixed-location check, so they still work when no
            ' location is shown.
            If pstrInput = "OCMENUBACK" Then
                mint5027status = M5027_STATUS.MENUBACK
                fProcInput = 0
                Exit Function
            End If
            If pstrInput = CONST_ALLCANCEL Then
                mint5027status = M5027_STATUS.ALLCANCEL
                fProcInput = 0
                Exit Function
            End If

            ' This code only resets the verdict to INIT, which btScanLib_OnScan treats as no
            ' action.
            If pstrInput = "OCMTLINFO" Then
                mint5027status = M5027_STATUS.INIT
                fProcInput = 0
                Exit Function
            End If

            '//0件の出荷ロケの木は出ないようにする
            If gstrctPPDispPart.strLocation = "?????" Then
                ' While this fixed location value is shown, every input other than the three
                ' command codes above is ignored.
                mint5027status = M5027_STATUS.INIT
                fProcInput = 0
                Exit Function
            End If

            ' Location tag: it must be exactly 9 characters long, and characters 5 to 9, trimmed,
            ' must equal Location1 followed by Location2. Example: with AB and CDE, a 9-character
            ' input starting with T and ending in ABCDE gives SEARCH; any other T input gives
            ' NOTT.
            If pstrInput.StartsWith("T") Then
                len = pstrInput.Length
                If len = 9 And gstrctPPDispPart.strLocation1 & gstrctPPDispPart.strLocation2 = RTrim(Mid(pstrInput, 5)) Then
                    mint5027status = M5027_STATUS.SEARCH
                    fProcInput = 0
                    Exit Function
                Else
                    mint5027status = M5027_STATUS.NOTT
                    fProcInput = 0
                    Exit Function

                End If


            ElseIf pstrInput.StartsWith("D") Then
                '//出荷管理ラベル
                '//decode
                strDbValue = Mid(pstrInput, 1, 1) & fBackDispItem(Mid(pstrInput, 2, 10), True) & Mid(pstrInput, 12)
                ' strDbValue keeps the label's first character and everything from character 12
                ' on, with characters 2 to 11 replaced by fBackDispItem's result. The fixed
                ' offsets in sDecodeDelv assume that result still has ten characters.
                sDecodeDelv(pstrctDelv, strDbValue, gstrctPPDispPart.strSerial)
                ' Screen-side copy of the current part, taken from gstrctPPDispPart.
                pstrctDispPart.strItemID = gstrctPPDispPart.strItemInID            '// ItemInID
                pstrctDispPart.strItemCode = gstrctPPDispPart.strItemInCode        '// ItemInCode
                pstrctDispPart.strQty = gstrctPPDispPart.strPackQty                '// PackQty
                pstrctDispPart.strSerial = gstrctPPDispPart.strSerial              '// Serial
                pstrctDispPart.StrLocation = gstrctPPDispPart.strLocation          '// Location

                ' Only a label for the part now on screen is booked; any other label gives NONG
                ' without touching the database.
                If pstrctDelv.strItemCode = pstrctDispPart.strItemCode Then
                    '//点検
                    If Not IsNumeric(pstrctDelv.strQty) Then
                        ' A quantity field that is not numeric ends as NOTCD. This includes an
                        ' empty field from a label too short to reach character 15.
                        mint5027status = M5027_STATUS.NOTCD
                        fProcInput = 0
                        Exit Function
                    Else

                        ' fCheckStock results 1 to 4 map to DSCAN, SSTNG, LOCNG and SRLNG. Any
                        ' other value lets the booking continue.
                        Select Case fCheckStock(pstrctDelv.strSerial, intNotG)
                            Case 1
                                mint5027status = M5027_STATUS.DSCAN
                                fProcInput = 0
                                Exit Function

                            Case 2
                                mint5027status = M5027_STATUS.SSTNG
                                fProcInput = 0
                                Exit Function

                            Case 3
                                mint5027status = M5027_STATUS.LOCNG
                                fProcInput = 0
                                Exit Function

                            Case 4
                                mint5027status = M5027_STATUS.SRLNG
                                fProcInput = 0
                                Exit Function

                        End Select

                        ' PACKCP is opened on ItemCode, ItemInCode and the label's serial as
                        ' PlanSerial. A non-zero result aborts with -1 and sets no verdict.
                        strWorkKeyS(0) = "ItemCode"
                        strWorkKeyS(1) = "ItemInCode"
                        strWorkKeyS(2) = "PlanSerial"

                        strWorkDataS(0) = gstrctPPDispPart.strItemCode
                        strWorkDataS(1) = gstrctPPDispPart.strItemInCode
                        strWorkDataS(2) = pstrctDelv.strSerial

                        intRet = fOpenPackCP("PACKCPKEY06", "UPD_KEY01", strWorkKeyS, strWorkDataS, False)
                        If intRet <> 0 Then
                            Exit Function
                        End If

                        Dim ptmpStrKey As Dictionary(Of String, String) = New Dictionary(Of String, String)
                        Dim pstrWorkkeyCp As String = Nothing

                        Dim strCstmCode As String = ""
                        Dim strCstmid As String = ""
                        Dim strCenterCode As String = ""
                        Dim strBhk As String = ""
                        Dim strPicstype As String = ""
                        Dim strItemInCodepack As String = ""

                        If tmpStrCP.Count > 0 Then
                            ' Values come from the first row of tmpStrCP. A missing column, or an
                            ' empty row list, leaves that value empty in the STOCK lookup below.
                            ptmpStrKey = tmpStrCP(0)
                            If ptmpStrKey.TryGetValue("PicsType", pstrWorkkeyCp) Then
                                strPicstype = RTrim(pstrWorkkeyCp)
                            End If
                            If ptmpStrKey.TryGetValue("Cstmid", pstrWorkkeyCp) Then
                                strCstmid = RTrim(pstrWorkkeyCp)
                            End If
                            If ptmpStrKey.TryGetValue("CstmCode", pstrWorkkeyCp) Then
                                strCstmCode = RTrim(pstrWorkkeyCp)
                            End If
                            If ptmpStrKey.TryGetValue("CenterCode", pstrWorkkeyCp) Then
                                strCenterCode = RTrim(pstrWorkkeyCp)
                            End If
                            If ptmpStrKey.TryGetValue("Bhk", pstrWorkkeyCp) Then
                                strBhk = RTrim(pstrWorkkeyCp)
                            End If

                            If ptmpStrKey.TryGetValue("ItemInCode", pstrWorkkeyCp) Then
                                strItemInCodepack = RTrim(pstrWorkkeyCp)
                            End If
                        End If

                        ' STOCK lookup key: the customer and centre fields read from PACKCP, a
                        ' fixed Itemid of D, PACKCP's ItemInCode used as ItemCode, and the label
                        ' serial.
                        strWorkKeyStc(0) = "PicsType"
                        strWorkKeyStc(1) = "Cstmid"
                        strWorkKeyStc(2) = "CstmCode"
                        strWorkKeyStc(3) = "CenterCode"
                        strWorkKeyStc(4) = "Bhk"
                        strWorkKeyStc(5) = "Itemid"
                        strWorkKeyStc(6) = "ItemCode"
                        strWorkKeyStc(7) = "SerialNo"

                        strWorkDataStc(0) = RTrim(strPicstype)
                        strWorkDataStc(1) = RTrim(strCstmid)
                        strWorkDataStc(2) = RTrim(strCstmCode)
                        strWorkDataStc(3) = RTrim(strCenterCode)
                        strWorkDataStc(4) = RTrim(strBhk)
                        strWorkDataStc(5) = "D"
                        strWorkDataStc(6) = RTrim(strItemInCodepack)
                        strWorkDataStc(7) = pstrctDelv.strSerial

                        ' fOpenStock result -2 is reported to the operator as LOCNG; any other
                        ' non-zero result aborts with -1.
                        intRetu = fOpenStock("STOCKKEY00", "UPD_KEY02", strWorkKeyStc, strWorkDataStc, intNotG)
                        If intRetu <> 0 Then
                            If intRetu = -2 Then
                                mint5027status = M5027_STATUS.LOCNG
                                fProcInput = 0
                                Exit Function
                            Else
                                Exit Function
                            End If
                        Else
                            Dim pblnlblprt As Boolean = False

                            ptmpStrKey = New Dictionary(Of String, String)
                            Dim pstrWorkko As String = Nothing
                            Dim pstrLoc As String = Nothing
                            Dim pstrQty As String = Nothing
                            Dim pstrItemcode As String = Nothing

                            ' Only the first STOCK row is used. The carton and the part, over all
                            ' its lots, key the already-packed count. The label quantity is added
                            ' under that key in memory before PACKCP is updated.
                            If tmpStrSTOCK.Count > 0 Then
                                ' A missing Location, Qty or ItemCode column leaves its variable
                                ' Nothing. A missing or non-numeric Qty makes the CInt calls below
                                ' throw, and the outer Catch turns that into -1. With no STOCK row
                                ' at all, the same happens at the fUpdPackCP call.
                                ptmpStrKey = tmpStrSTOCK(0)
                                If ptmpStrKey.TryGetValue("Location", pstrWorkko) Then
                                    pstrLoc = RTrim(pstrWorkko)
                                End If

                                If ptmpStrKey.TryGetValue("Qty", pstrWorkko) Then
                                    pstrQty = RTrim(pstrWorkko)
                                End If

                                If ptmpStrKey.TryGetValue("ItemCode", pstrWorkko) Then
                                    pstrItemcode = RTrim(pstrWorkko)
                                End If

                                strKeyLoc = gstrctPPDisp.strCrtnNo & RTrim(pstrItemcode)

                                intNumOn = gstrctPPDisp.fGetQty(strKeyLoc, 2)
                                intStock = gstrctPPDisp.fGetQty(RTrim(gstrctPPDisp.strCrtnNo & gstrctPPDispPart.strLocation & RTrim(gstrctPPDispPart.strItemInCode)), 3)
                                ' Remaining quantity of the part after the scan. intNumOn is what
                                ' its earlier lots packed, and intStock is the right-hand figure on
                                ' screen. Example: intStock 8, intNumOn 3 and label quantity 5 give
                                ' 0, so the part is finished; label quantity 3 gives 2 and the scan
                                ' ends with DONE.
                                intQty = intStock - (intNumOn + CInt(RTrim(pstrQty)))
                                gstrctPPDisp.fSetQty2(strKeyLoc, CStr(intNumOn + CInt(RTrim(pstrQty))), 1)
                            End If

                            ' Failures inside this block set -1 and are rethrown, so the outer
                            ' Catch logs each one once.
                            Try

                                ' PACKCP receives the new cumulative count for the part, not
                                ' the label quantity. Later lines use strKeepLctn as the location
                                ' for the second label or for release.
                                If fUpdPackCP("UPD_KEY01", "UPD_KEY02", pstrctDelv.strSerial, intNumOn + CInt(RTrim(pstrQty)), strKeepLctn) = -1 Then
                                    fProcInput = -1
                                    Exit Function
                                End If

                                ' The finishing path reopens PACKCP, creates the PackTran entry,
                                ' prepares the label data and ends as PRINT2. Any failing step on
                                ' that path returns -1 and sets no verdict.
                                If intQty <= 0 Then
                                    intRet = -1

                                    strWorkKeyS(0) = "ItemCode"
                                    strWorkKeyS(1) = "ItemInCode"
                                    strWorkKeyS(2) = "PlanSerial"

                                    strWorkDataS(0) = gstrctPPDispPart.strItemCode
                                    strWorkDataS(1) = gstrctPPDispPart.strItemInCode
                                    strWorkDataS(2) = gstrctPPDispPart.strSerial

                                    ' This reopen uses the screen's serial rather than the label
                                    ' serial used at the first open, and passes True as the last
                                    ' argument.
                                    intRet = fOpenPackCP("PACKCPKEY07", "UPD_KEY01", strWorkKeyS, strWorkDataS, True)
                                    If intRet <> 0 Then
                                        fProcInput = -1
                                        Exit Function
                                    End If

                                    '//PackTranへ１件情報セットする

                                    If fMakePackCJ2("UPD_KEY01", strPackTrn) = -1 Then
                                        fProcInput = -1
                                        Exit Function
                                    End If

                                    ' The difference between ssBunkatuJ and the on-screen total
                                    ' decides whether a second label is needed. Example:
                                    ' ssBunkatuJ 10 and intStock 8 give 2, so a label for 00002 is
                                    ' prepared. ssBunkatuJ 8 gives 0, and the kept location is
                                    ' released instead. A negative difference also prints, using
                                    ' its absolute value.
                                    intQty = CInt(ssBunkatuJ) - intStock
                                    gstrctDelvLabelData.strKasoLine = gstrctPPDisp.strLine
                                    ' Fixed-width label fields: 8 characters of ssProductDate
                                    ' followed by 1 of ssShift, 6 of ssPackNo, and characters 1 to
                                    ' 13 and 14 to 20 of strItemGr. Each is padded with spaces
                                    ' when short.
                                    gstrctDelvLabelData.strYYYYMMDDS = RTrim(ssProductDate).PadRight(8, " ") & RTrim(ssShift).PadRight(1, " ")
                                    gstrctDelvLabelData.strPackSeq = RTrim(ssPackNo).PadRight(6, " ")
                                    gstrctDelvLabelData.strAlratra = Mid(gstrctCALNOREX.strItemGr, 1, 13).PadRight(13, " ")
                                    gstrctDelvLabelData.strCase = Mid(gstrctCALNOREX.strItemGr, 14, 7).PadRight(7, " ")


                                    '//出力待機データセット
                                    If intQty Then
                                        ' Reached for any non-zero intQty, positive or negative,
                                        ' because VB converts the Integer condition to Boolean.
                                        gstrctDelvLabelData.strDSerial = pstrctDelv.strSerial
                                        gstrctDelvLabelData.strDLoctn = strKeepLctn
                                        '//ロケーションマスタの引き当てられた数量を運んでやる
                                        If fRenewLocation(gstrctDelvLabelData.strDLoctn) Then
                                            ' fRenewLocation's -1 failure result counts as True
                                            ' here. fProcInput still holds -1 at this point, so
                                            ' this exit is reported as a DB error.
                                            Exit Function
                                        End If

                                        ' Carton type and the two packing fields are blanked to
                                        ' their fixed widths of 3, 2 and 3 spaces.
                                        gstrctDelvLabelData.strDCartonType = Space(3)
                                        gstrctDelvLabelData.strDHosoYou = Space(2)
                                        gstrctDelvLabelData.strDHosoZai = Space(3)
                                        gstrctDelvLabelData.strDQty = CStr(Math.Abs(intQty)).PadLeft(5, "0")
                                        pblnlblprt = True
                                    Else
                                        If fReleaseLctn(strKeepLctn) Then
                                            fProcInput = -1
                                            Exit Function
                                        End If
                                    End If

                                    ' pblnlblprt tells fUpdProc3 whether label data was prepared
                                    ' above, and strPackTrn is the value from fMakePackCJ2. A
                                    ' non-zero result aborts with -1.
                                    If fUpdProc3("UPD_KEY01", "UPD_KEY02", pblnlblprt, strPackTrn) Then
                                        fProcInput = -1
                                        Exit Function
                                    End If


                                    mint5027status = M5027_STATUS.PRINT2
                                    fProcInput = 0

                                Else
                                    ' Part not yet finished: fSearchPackCP4Delv runs for the
                                    ' current ItemInCode, and the DONE verdict then closes the
                                    ' form with gintStatus 5.
                                    If fSearchPackCP4Delv(gstrctPPDispPart.strItemInCode, 0, 0) <> 0 Then
                                        fProcInput = -1
                                        Exit Function
                                    End If

                                    mint5027status = M5027_STATUS.DONE
                                    fProcInput = 0
                                    Exit Function
                                End If

                            Catch ex As Exception
                                fProcInput = -1

                                Throw ex

                            Finally

                            End Try

                        End If

                    End If

                Else
                    mint5027status = M5027_STATUS.NONG
                    fProcInput = 0
                    Exit Function
                End If

            Else
                ' Input that starts with neither T nor D.
                mint5027status = M5027_STATUS.NOTCD
                fProcInput = 0
                Exit Function

            End If

        Catch ex As Exception
            ' fProcInput is still -1 when this handler runs, so btScanLib_OnScan shows the DB
            ' Error box.
            sErrLog(gAppName, "fProcInput", ex.ToString)
        Finally

        End Try

    End Function


    '//---------------------------------------------------------------------------------
    '//機能：   出荷管理ラベルのデコード
    '//
    '//
    '//戻り値： なし
    '//
    '//
    '//備考：
    '//---------------------------------------------------------------------------------
    Private Sub sDecodeDelv(ByRef strctParts As DELV, ByVal strCode As String, ByVal strSerial As String)

        ' Splits the rebuilt label text at fixed 1-based positions: 1 ID, 2–14 item code, 2–11
        ' part number, 12–13 CL, 14 Znc, 15–19 quantity, 20–25 serial. The item code overlaps the
        ' part number, CL and Znc. Mid returns an empty string when the start is past the end, so
        ' a short label leaves the later fields empty instead of failing.
        strctParts.strItemID = RTrim(Mid(strCode, 1, 1))
        strctParts.strItemCode = RTrim(Mid(strCode, 2, 13))
        strctParts.strPartNo = RTrim(Mid(strCode, 2, 10))
        strctParts.strCL = RTrim(Mid(strCode, 12, 2))
        strctParts.strZnc = RTrim(Mid(strCode, 14, 1))
        strctParts.strQty = RTrim(Mid(strCode, 15, 5))
        strctParts.strSerial = RTrim(Mid(strCode, 20, 6))

    End Sub

    '//---------------------------------------------------------------------------------
    '//機能：   同じロケーション数を数える
    '//---------------------------------------------------------------------------------
    Private Function fCountLoc(ByVal pstrLoc) As Integer

        ' Counts distinct StockLctn values among the PACKAP rows for the current ItemCode whose
        ' ItemInCode and PlanSerial equal the blank values below. No rows gives 0; -1 means an
        ' exception was logged.
        fCountLoc = -1

        Dim strKey(2) As String
        Dim strDat(2) As String

        Dim CALNOREXListLocAll As New CALNOREX_LOC_STR

        CALNOREXListLocAll.initialize()

        Try

            Dim strWorksJoken As String

            strKey(0) = "ItemCode"
            strKey(1) = "ItemInCode"
            strKey(2) = "PlanSerial"

            strDat(0) = gstrctPPDisp.strItemCode
            ' ItemInCode and PlanSerial are compared with 30 and 6 spaces.
            strDat(1) = Space(30)
            strDat(2) = Space(6)


            ' Builds "ItemCode = … and ItemInCode = … and PlanSerial = …", with each value passed
            ' through fQuoteSql.
            For ii = 1 To 3
                If ii = 1 Then
                    strWorksJoken = strKey(ii - 1) & " = '" & fQuoteSql(strDat(ii - 1)) & "'"
                Else
                    strWorksJoken = strWorksJoken & " and " & strKey(ii - 1) & " = '" & fQuoteSql(strDat(ii - 1)) & "'"
                End If
            Next ii

            tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " & strWorksJoken)

            Dim ptmpStrKey As Dictionary(Of String, String) = New Dictionary(Of String, String)

            Dim pstrWorkItemCode As String = ""
            Dim pstrWorkItemInid As String = ""
            Dim pstrWorkLCTN As String = ""
            Dim intidx As Integer = 0

            If tmpStr.Count > 0 Then

                Do

                    ptmpStrKey = tmpStr(intidx)

                    Dim pstrWorkkey As String = Nothing
                    If ptmpStrKey.TryGetValue("ItemCode", pstrWorkkey) Then
                        pstrWorkItemCode = pstrWorkkey
                    End If
                    If ptmpStrKey.TryGetValue("ItemInID", pstrWorkkey) Then
                        pstrWorkItemInid = pstrWorkkey
                    End If
                    If ptmpStrKey.TryGetValue("StockLctn", pstrWorkkey) Then
                        pstrWorkLCTN = pstrWorkkey
                    End If

                    ' Rows are taken in the order returned, and counting stops at the first row
                    ' whose ItemCode differs or whose ItemInID is not D, so matching rows after it
                    ' are not counted. Example: locations A, B, A followed by a row with another
                    ' ItemInID give 2.
                    If strDat(0) <> RTrim(pstrWorkItemCode) OrElse RTrim(pstrWorkItemInid) <> "D" Then
                        Exit Do
                    End If

                    CALNOREXListLocAll.AddLoc(RTrim(pstrWorkLCTN))

                    intidx = intidx + 1

                Loop Until tmpStr.Count = intidx

            End If

            '//ロケーション数を返す
            fCountLoc = CALNOREXListLocAll.intNumOfLoc


        Catch ex As Exception
            sErrLog(gAppName, "fCountLoc", ex.ToString)
        End Try

    End Function

    '//---------------------------------------------------------------------------------
    '//機能：   locationマスタに登録
    '//
    '//
    '//戻り値： 0(正常) -1(NG)
    '//
    '//
    '//備考：
    '//---------------------------------------------------------------------------------
    Private Function fRenewLocation(ByVal mstrKeepLctn As String) As Integer

        Dim strKey(3) As String     '// locationマスタキーフィールド名格納場所
        Dim strDat(3) As String     '// locationマスタキーフィールドデータ格納場所
        Dim pintQty As Integer      '// Qty記録場所

        Dim strWorksJoken As String

        ' Shifts a count between two LOCATION rows. First it reads the current location's row with
        ' Product of six spaces, keeps that row's Qty, and sets the row to Qty 00000 and AkiKB 0.
        ' Then it reads mstrKeepLctn's row and sets it to the first row's Qty plus one with AkiKB
        ' 1. Returns -1 when either read finds no matching first row or an exception is logged.
        fRenewLocation = -1

        strKey(0) = "CenterCode"
        strKey(1) = "Bhk"
        strKey(2) = "Location"
        strKey(3) = "Product"

        Try

            strDat(0) = gstrctCALNOREX.strCenterCode
            strDat(1) = gstrctCALNOREX.strBhk
            strDat(2) = gstrctPPDispPart.strLocation
            strDat(3) = Space(6)

            For ii = 1 To 4
                If ii = 1 Then
                    strWorksJoken = strKey(ii - 1) & " = '" & fQuoteSql(strDat(ii - 1)) & "'"
                Else
                    strWorksJoken = strWorksJoken & " and " & strKey(ii - 1) & " = '" & fQuoteSql(strDat(ii - 1)) & "'"
                End If
            Next ii

            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strWorksJoken)

            Dim ptmpStrKey As Dictionary(Of String, String) = New Dictionary(Of String, String)

            Dim pstrWorkCntrcode As String = ""
            Dim pstrWorkShd As String = ""
            Dim pstrWorkLctn As String = ""
            Dim pstrWorkProd As String = ""
            Dim pstrWorkQty As String = ""
            Dim pblnclear As Integer
            Dim intidx As Integer = 0

            If tmpStr.Count > 0 Then
                ptmpStrKey = tmpStr(intidx)

                Dim pstrWorkkey As String = Nothing
                If ptmpStrKey.TryGetValue("CenterCode", pstrWorkkey) Then
                    pstrWorkCntrcode = pstrWorkkey
                End If
                If ptmpStrKey.TryGetValue("Bhk", pstrWorkkey) Then
                    pstrWorkShd = pstrWorkkey
                End If
                If ptmpStrKey.TryGetValue("Location", pstrWorkkey) Then
                    pstrWorkLctn = pstrWorkkey
                End If
                If ptmpStrKey.TryGetValue("Qty", pstrWorkkey) Then
                    pstrWorkQty = pstrWorkkey
                End If
                If ptmpStrKey.TryGetValue("Product", pstrWorkkey) Then
                    pstrWorkProd = pstrWorkkey
                End If

                If pstrWorkCntrcode <> RTrim(strDat(0)) OrElse
                   RTrim(pstrWorkShd) <> RTrim(strDat(1)) OrElse
                   RTrim(pstrWorkLctn) <> RTrim(strDat(2)) Then

                    pblnclear = 0
                Else
                    pblnclear = 1


                End If

                ' CStr turns the Boolean into text and the If converts it back, so this is true
                ' exactly when the first row matched on all three keys.
                If RTrim(CStr(pblnclear <> 0)) Then

                    ' pintQty is the value that, plus one, is later written to mstrKeepLctn.
                    pintQty = CInt(IIf(IsNumeric(pstrWorkQty), CInt(pstrWorkQty), 0))
                    ' The UPDATE below keys on the Product read back and trimmed, not on the six
                    ' spaces used to find the row.
                    strDat(3) = RTrim(pstrWorkProd)
                    fRenewLocation = 0

                End If

            Else
                Exit Function
            End If

            If fRenewLocation <> 0 Then
                Exit Function
            End If

            strWorksJoken = ""

            strWorksJoken = strKey(0) & " = '" & fQuoteSql(strDat(0)) & "'"
            strWorksJoken = strWorksJoken & " and " & strKey(1) & " = '" & fQuoteSql(strDat(1)) & "'"
            strWorksJoken = strWorksJoken & " and " & strKey(2) & " = '" & fQuoteSql(strDat(2)) & "'"
            strWorksJoken = strWorksJoken & " and " & strKey(3) & " = '" & fQuoteSql(strDat(3)) & "'"


            ' Clears the current location's row.
            affected_rows = dbClient.Execute("UPDATE LOCATION SET Qty='00000' , AkiKB='0' WHERE " & strWorksJoken)
            If affected_rows = 0 Then
                Exit Function
            End If

            ' Reset so that the second half again needs a matching row before its update runs.
            fRenewLocation = -1

            ' Second half: same centre code and Bhk, now for the kept location.
            strDat(2) = mstrKeepLctn
            strDat(3) = Space(6)

            '//１）　Locationマスタを読んで内容を確認（KEY2）
            strWorksJoken = ""

            strWorksJoken = strKey(0) & " = '" & fQuoteSql(strDat(0)) & "'"
            strWorksJoken = strWorksJoken & " and " & strKey(1) & " = '" & fQuoteSql(strDat(1)) & "'"
            strWorksJoken = strWorksJoken & " and " & strKey(2) & " = '" & fQuoteSql(strDat(2)) & "'"
            strWorksJoken = strWorksJoken & " and " & strKey(3) & " = '" & fQuoteSql(strDat(3)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strWorksJoken)

            ptmpStrKey = New Dictionary(Of String, String)
            pstrWorkCntrcode = ""
            pstrWorkShd = ""
            pstrWorkLctn = ""
            pstrWorkProd = ""
            intidx = 0

            If tmpStr.Count > 0 Then
                ptmpStrKey = tmpStr(intidx)

                Dim pstrWorkkey As String = Nothing
                If ptmpStrKey.TryGetValue("CenterCode", pstrWorkkey) Then
                    pstrWorkCntrcode = RTrim(pstrWorkkey)
                End If
                If ptmpStrKey.TryGetValue("Bhk", pstrWorkkey) Then
                    pstrWorkShd = RTrim(pstrWorkkey)
                End If
                If ptmpStrKey.TryGetValue("Location", pstrWorkkey) Then
                    pstrWorkLctn = RTrim(pstrWorkkey)
                End If
                If ptmpStrKey.TryGetValue("Product", pstrWorkkey) Then
                    pstrWorkProd = RTrim(pstrWorkkey)
                End If

                If pstrWorkCntrcode <> RTrim(strDat(0)) OrElse _
                   RTrim(pstrWorkShd) <> RTrim(strDat(1)) OrElse _
                   RTrim(pstrWorkLctn) <> RTrim(strDat(2)) Then

                    pblnclear = 0
                Else
                    pblnclear = 1

                End If
                If RTrim(CStr(pblnclear <> 0)) Then
                    strDat(3) = RTrim(pstrWorkProd)
                    fRenewLocation = 0
                End If
            End If


            If fRenewLocation <> 0 Then
                Exit Function
            End If

            strWorksJoken = ""

            strWorksJoken = strKey(0) & " = '" & fQuoteSql(strDat(0)) & "'"
            strWorksJoken = strWorksJoken & " and " & strKey(1) & " = '" & fQuoteSql(strDat(1)) & "'"
            strWorksJoken = strWorksJoken & " and " & strKey(2) & " = '" & fQuoteSql(strDat(2)) & "'"
            strWorksJoken = strWorksJoken & " and " & strKey(3) & " = '" & fQuoteSql(strDat(3)) & "'"


            ' Example: a first-row Qty of 00004 gives pintQty 4, so 00005 with AkiKB 1 is written
            ' to the kept location.
            affected_rows = dbClient.Execute("UPDATE LOCATION SET Qty='" & CStr(pintQty + 1).PadLeft(5, "0") & "' , AkiKB='1' WHERE " & strWorksJoken)


            If affected_rows = 0 Then
                Exit Function
            End If

            fRenewLocation = 0
        Catch ex As Exception
            sErrLog(gAppName, "fRenewLocation", ex.ToString)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Looks up the LOCATION row for the location of the first STOCK row and copies it into
    ''' pstrctLoc. Returns 1 when the first LOCATION row matches centre code, Bhk and location.
    ''' Returns 0 when there is no STOCK row or that row does not match, and -1 when the query
    ''' returns nothing or an exception is logged. On a match, pstrctLoc is filled only if Product
    ''' is 999999 or equals strKDay; otherwise it keeps its earlier values and 1 is still returned.
    ''' </summary>
    Private Function fGetLocation(ByVal pstrKey1 As String, _
                                  ByVal pstrKey2 As String, _
                                  ByRef pstrctLoc As LOC_TMP) As Integer

        Dim strWorksJoken As String

        Dim strKey(3) As String
        Dim strDat(3) As String

        fGetLocation = -1

        If IsNothing(pstrctLoc) Then
            Exit Function
        End If

        strKey(0) = "CenterCode"
        strKey(1) = "Bhk"
        strKey(2) = "Location"
        strKey(3) = "Product"

        Try

            Dim ptmpStrKey As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim pstrWorkkey As String
            Dim pstrKDate As String = ""
            Dim pstrCentercode As String = ""
            Dim pstrShd As String = ""
            Dim pstrLctn As String = ""
            Dim pstrProd As String
            Dim pstrQty As String

            If tmpStrSTOCK.Count > 0 Then
                ptmpStrKey = tmpStrSTOCK(0)
                pstrWorkkey = Nothing
                If ptmpStrKey.TryGetValue("CenterCode", pstrWorkkey) Then
                    pstrCentercode = RTrim(pstrWorkkey)
                End If
                If ptmpStrKey.TryGetValue("Bhk", pstrWorkkey) Then
                    pstrShd = RTrim(pstrWorkkey)
                End If
                If ptmpStrKey.TryGetValue("Location", pstrWorkkey) Then
                    pstrLctn = RTrim(pstrWorkkey)
                End If
                If ptmpStrKey.TryGetValue("ProductDate", pstrWorkkey) Then
                    pstrKDate = RTrim(pstrWorkkey)
                End If

                strDat(0) = RTrim(pstrCentercode)
                strDat(1) = RTrim(pstrShd)
                strDat(2) = RTrim(pstrLctn)
                strDat(3) = Space(6)

                ' First six characters of the STOCK ProductDate, compared below with the row's
                ' Product.
                Dim strKDay As String = Mid(RTrim(pstrKDate), 1, 6)

                Dim inti As Integer
                strWorksJoken = ""

                '//１）　Locationマスタを読んで内容を確認（KEY2）
                strWorksJoken = strKey(0) & " = '" & fQuoteSql(strDat(0)) & "'"
                strWorksJoken = strWorksJoken & " and " & strKey(1) & " = '" & fQuoteSql(strDat(1)) & "'"
                strWorksJoken = strWorksJoken & " and " & strKey(2) & " = '" & fQuoteSql(strDat(2)) & "'"
                strWorksJoken = strWorksJoken & " and " & strKey(3) & " = '" & fQuoteSql(strDat(3)) & "'"

                tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strWorksJoken)

                ptmpStrKey = New Dictionary(Of String, String)
                pstrCentercode = ""
                pstrShd = ""
                pstrLctn = ""
                pstrProd = ""
                pstrQty = ""
                inti = 0

                If tmpStr.Count > 0 Then
                    ptmpStrKey = tmpStr(inti)

                    pstrWorkkey = Nothing

                    If ptmpStrKey.TryGetValue("CenterCode", pstrWorkkey) Then
                        pstrCentercode = RTrim(pstrWorkkey)
                    End If
                    If ptmpStrKey.TryGetValue("Bhk", pstrWorkkey) Then
                        pstrShd = RTrim(pstrWorkkey)
                    End If
                    If ptmpStrKey.TryGetValue("Location", pstrWorkkey) Then
                        pstrLctn = RTrim(pstrWorkkey)
                    End If
                    If ptmpStrKey.TryGetValue("Product", pstrWorkkey) Then
                        pstrProd = RTrim(pstrWorkkey)
                    End If
                    If ptmpStrKey.TryGetValue("Qty", pstrWorkkey) Then
                        pstrQty = RTrim(pstrWorkkey)
                    End If

                    If strDat(0) = RTrim(pstrCentercode) And strDat(1) = RTrim(pstrShd) And strDat(2) = RTrim(pstrLctn) Then
                        If "999999" = RTrim(pstrProd) Then              '//ロケーション消込済み行を見つけた時
                            pstrctLoc.strCenterCode = strDat(0)
                            pstrctLoc.strBhk = strDat(1)
                            pstrctLoc.strLocation = strDat(2)
                            ' CInt throws on an empty or non-numeric Qty, which ends the call as
                            ' -1 through the Catch.
                            pstrctLoc.intQty = CInt(RTrim(pstrQty))
                            pstrctLoc.strProduct = RTrim(pstrProd)

                        ElseIf strKDay = RTrim(pstrProd) Then
                            pstrctLoc.strCenterCode = strDat(0)
                            pstrctLoc.strBhk = strDat(1)
                            pstrctLoc.strLocation = RTrim(pstrLctn)
                            pstrctLoc.intQty = CInt(RTrim(pstrQty))
                            pstrctLoc.strProduct = RTrim(pstrProd)

                        End If
                        fGetLocation = 1

                    End If

                Else
                    Exit Function
                End If

            End If

            ' Still -1 here only when there was no STOCK row or the LOCATION row did not match;
            ' both cases become 0.
            If fGetLocation = -1 Then
                fGetLocation = 0
            End If

        Catch ex As Exception
            fGetLocation = -1
            sErrLog(gAppName, "fGetLocation", ex.ToString)
        Finally

        End Try

    End Function


    '//---------------------------------------------------------------------------------
    '//機能：   SQL文字列リテラル内の引用符を二重化する
    '//---------------------------------------------------------------------------------
    Private Shared Function fQuoteSql(ByVal pstrValue As String) As String
        ' Doubles each single quote so the value can sit inside a quoted SQL literal: ab'c becomes
        ' ab''c. Nothing is returned unchanged, and the & operator then treats it as an empty
        ' string.
        If pstrValue Is Nothing Then
            Return pstrValue
        End If
        Return pstrValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Only F2 acts; Enter and F1 are caught and ignored. After the E2E50 confirmation and the
    ''' fItemNotPack check, F2 starts the search from the first delivery location.
    ''' </summary>
    Private Sub PackingForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode.ToString()
            Case Keys.Return.ToString()
                '//何もしない


            Case "F1"
                '//何もしない

            Case "F2"
                '//完了ボタン
                If Not fFnc_WrpMsg("E", G_CONST_MID_E2E50, "ND", 2) = Keys.Return Then
                    Exit Sub
                End If

                ' Runs only after the confirmation returned Keys.Return (Enter). fItemNotPack has to return
                ' 0, otherwise the key does nothing more.
                If fItemNotPack(gstrctPPDispPart.strItemInCode) = 0 Then
                    '//1枚目の出庫ロケーションの引き当てを行う
                    mintRet = 1
                    ' intIndex starts at 0 for the first delivery location. The error cases below
                    ' step it back by one, to -1.
                    gstrctCALNOREX.intIndex = 0

                    ' fSearchPackCP(0): -1 shows the DB error, 0 continues to fCheckDelivery, and
                    ' -2 closes with gintStatus 10. Any other value leaves the form open with no
                    ' message.
                    Dim intResultPac As Integer = CInt(fSearchPackCP(0))
                    Select Case intResultPac
                        Case -1
                            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            ' The form stays open after a failed search, so F2 can be tried again.
                            gstrctCALNOREX.intIndex = gstrctCALNOREX.intIndex - 1

                        Case 0
                            ' fCheckDelivery 0 closes with gintStatus 18 when fCheckPackCP returns
                            ' 1, otherwise with 4. A result of 1 searches the PACKCP delivery data
                            ' again with an empty item code and closes with 5, unless that search
                            ' returns -1, in which case the form stays open without a message.
                            Select Case fCheckDelivery(0)
                                Case 0
                                    If fCheckPackCP(gstrctCALNOREX.strItemGr, "0") = 1 Then
                                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                                        btScanLib.Disable()

                                        gintStatus = 18
                                        Me.Close()
                                    Else
                                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                                        btScanLib.Disable()

                                        gintStatus = 4
                                        Me.Close()
                                    End If
                                Case 1
                                    intResultPac = CInt(fSearchPackCP4Delv("", 0, 0))
                                    If intResultPac = -1 Then
                                        Exit Sub
                                    End If

                                    '//packApからpackTrnに出荷情報を更新後、またTreeに戻る
                                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                                    btScanLib.Disable()

                                    gintStatus = 5
                                    Me.Close()
                                    Exit Sub

                                Case Else
                                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    gstrctCALNOREX.intIndex = gstrctCALNOREX.intIndex - 1

                            End Select

                        Case -2
                            RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                            btScanLib.Disable()

                            gintStatus = 10
                            Me.Close()
                            Exit Sub

                    End Select

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Activated fires each time the form regains focus; scanHandler limits attaching and enabling
    ''' the scanner to the first time.
    ''' </summary>
    Private Sub PackingForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        If Not scanHandler Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True

            btScanLib.Debug = False
            btScanLib.Enable()
        End If

    End Sub

End Class

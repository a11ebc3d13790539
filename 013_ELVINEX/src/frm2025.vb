' Drives one picking screen on a handheld scanner: it shows the carton, the part to pick, its
' stock locations and the package and quantity pairs held for that location, then checks each
' scanned parts label against the part and books it against stock. Activated attaches the scan
' handler once. Each scan then passes through fCheckCode and fProcInput, which records its outcome
' in mint2025status. btScanLib_OnScan then either beeps with an error message and stays open, or
' sets gintStatus to a screen code, detaches the scanner and closes the form. Function keys F1 to
' F4 re-sort the pack plan, reselect its first entry and redraw. The screen's data lives in shared
' globals such as gstrctPPDisp, gstrctPPDispPart and gstrctCALNOREX, which this form both reads
' and updates.
Partial Public Class frm2025

    Inherits System.Windows.Forms.Form

    '======================
    '   Defined
    '======================
#Region "Public Variable"
    'Barcode Class
    Dim btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Set once the scan handler is attached in frm2025_Activated, so later activations of the form
    ''' do not add a second OnScan handler, which would process each scan twice.
    ''' </summary>
    Dim scanHandler As Boolean = False

    'Return List
    Dim tmpStr As List(Of Dictionary(Of String, String))

    'SQL Begin
    Private affected_rows As Integer

    '----Constant Header---
    Const CONST_PART_ID As String = "P"

    '----Keyboard----------
    Const CONST_NEXTLOC As String = "OCNEXTLCTN"
    ''' <summary>
    ''' Command barcodes: fProcInput compares the whole trimmed scan against these strings, and each
    ''' one maps to its own status and, in btScanLib_OnScan, its own gintStatus code.
    ''' </summary>
    Const CONST_NOTPACK As String = "OCNOTPACK"
    Const CONST_ALLCANCEL As String = "OCALLCAN"
    Const CONST_ZEROOK As String = "OCZEROOK"


    'Local Variables
    Public mint2025status As Integer

    'PACKPLAN
    Dim mstrctPackPlan As STRCT_KEY_PACKPLAN

#End Region

#Region "Local Enum"
    ''' <summary>
    ''' Outcome of the last processed input, written by fProcInput and branched on in
    ''' btScanLib_OnScan. Members are numbered from INIT = 0 in declaration order, so inserting one
    ''' shifts every later value.
    ''' </summary>
    Public Enum M2025_STATUS As Integer
        INIT = 0        '初期状態(0)
        ''' <summary>
        ''' Produced by the OCMENUBACK command; its branch in btScanLib_OnScan has no statements, so
        ''' the form stays as it is.
        ''' </summary>
        MENUBACK        '？メニューへ  '
        NOTCD           'componentに該当するバーコードがない
        NONG            'バーコードがNG
        QTYNG           '数量がNG
        LOCNG           'ロケーションがNG
        DSCAN           'Already Scan
        SRLNG           'Not Received
        SSTNG           'Short Shipment
        NOTT            '該当するラベルがない
        SEARCH          'Search Location
        DONE            '出庫処理
        ''' <summary>
        ''' Set when fSearchPackCP returns a value other than 0, -1 or -2; btScanLib_OnScan has no
        ''' branch for it, so the form stays open with the scanner enabled.
        ''' </summary>
        DONE2           '出庫処理２
        PRINT           'Print
        RETRY           'Retry
        NOTPACK    'BOXLABELなしでPACK
        ALLCANCEL  'ALLC
        ZEROOK     '数量ゼロの場合の処理
    End Enum
#End Region

#Region "Local Structure"

    ''' <summary>
    ''' Holds either the fields decoded from a scanned label by sDecodeParts or the expected values
    ''' copied from gstrctPPDispPart. Everything is a string, so strQty has to pass IsNumeric before
    ''' CInt.
    ''' </summary>
    Private Structure PART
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
    ''' Small set of distinct location strings used by fCountLoc. astrLocation holds entries 0 to
    ''' intNumOfLoc - 1 and grows by one slot for each new value.
    ''' </summary>
    Private Structure CALNOREX_LOC_STR
        Dim astrLocation() As String
        Dim intNumOfLoc As Integer

        ''' <summary>
        ''' Must run before the first AddLoc. It only resets the count; the next AddLoc then
        ''' re-dimensions the array and drops the old entries.
        ''' </summary>
        Public Sub initialize()
            intNumOfLoc = 0
        End Sub



        ''' <summary>
        ''' Appends strLoc only if no existing entry equals it, found by a linear scan. For example,
        ''' adding "A", "B", "A" leaves two entries and intNumOfLoc = 2. fCountLoc RTrims values
        ''' first, so trailing blanks do not create duplicates.
        ''' </summary>
        Public Sub AddLoc(ByVal strLoc As String)
            Dim i As Integer
            Dim flgFound As Boolean = False

            ' With no entries yet, the array is created with a single slot instead of being
            ' preserved, which also discards anything left from before initialize.
            If (intNumOfLoc = 0) Then
                'First Time
                ReDim astrLocation(intNumOfLoc)
                astrLocation(intNumOfLoc) = strLoc
                intNumOfLoc = intNumOfLoc + 1
            Else
                'Check Location is already exist
                For i = 0 To intNumOfLoc - 1 Step 1
                    If astrLocation(i) = strLoc Then
                        flgFound = True
                    End If
                Next

                'If all location was checked and it's new location then 
                If flgFound = False Then
                    'Record it
                    ReDim Preserve astrLocation(intNumOfLoc)
                    astrLocation(intNumOfLoc) = strLoc
                    intNumOfLoc = intNumOfLoc + 1
                End If
            End If

        End Sub
    End Structure

    Private Structure STRCT_KEY_PACKPLAN
        Dim Product As String
        Dim Alratra As String
        Dim CaseNo As String
        Dim CartonNo As String
        Dim ItemID As String
        Dim ItemCode As String
        Dim Tume As Long
        Dim SPM_ItemInCode As String
        Dim SPM_ItemInCodeDisp As String
        Dim SPM_PackQtyP As String
        Dim SPM_CaseQty As String
        Dim SPM_CartonType As String
    End Structure

#End Region

#Region "キーボード"

    ''' <summary>
    ''' Order matters here. When bNextCarton is set, the carton label dialog is shown modally and
    ''' the flag is cleared before the location screen is drawn, so the dialog does not reopen on
    ''' the next load.
    ''' </summary>
    Private Sub frm2025_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On a 240-pixel-wide screen the layout is scaled down by resolution.VGAtoQVGA before any
        ' label is filled in.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try
            mint2025status = M2025_STATUS.INIT

            'Entry from CartonLabelForm
            If (gstrctPPDispPart.bNextCarton = True) Then
                'Open CartonLabelForm
                Dim frmCartonLabel As New CartonLabelForm
                ' ShowDialog blocks until the carton label form closes; the form is disposed
                ' straight after.
                frmCartonLabel.ShowDialog()
                frmCartonLabel.Dispose()

                'Flag OFF
                gstrctPPDispPart.bNextCarton = False
            End If

            '2025:ロケーション表示
            sDisp2025()

            'Main
            sMain()

        Catch ex As Exception
            ' A failure during load is only logged; the form still opens with whatever was drawn
            ' so far.
            sErrLog(gAppName, "", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the labels from the shared pick state and is called on load and after each
    ''' re-sort. The package and quantity values are looked up by a key of carton number, location
    ''' and trimmed inner item code, which is the same carton-location-item shape fProcInput uses
    ''' with fSetQty and fSetPkg.
    ''' </summary>
    Private Sub sDisp2025()
        Dim intNumOfLoc As Integer
        Dim strLoc As String

        'Header info
        wfCrtnNo.Text = gstrctPPDisp.strCrtnNo

        'Number of Locaiton
        intNumOfLoc = fCountLoc(gstrctPPDispPart.strLocation)
        ' fCountLoc returns -1 after a failed query; the previous count then stays on screen.
        If (intNumOfLoc <> -1) Then
            wfNumOfLoc.Text = intNumOfLoc
        End If


        'Location
        strLoc = gstrctPPDisp.strCrtnNo & gstrctPPDispPart.strLocation & _
                 RTrim(gstrctPPDispPart.strItemInCode)

        wfLctn1.Text = gstrctPPDispPart.strLocation1
        wfLctn2.Text = gstrctPPDispPart.strLocation2


        'Part
        wfPart.Text = gstrctPPDispPart.strPartNoDisp
        wfCL.Text = gstrctPPDispPart.strCL
        wfZ.Text = gstrctPPDispPart.strZ


        ' The second argument picks which of the two stored values is shown: 1 feeds the first
        ' label of each pair, 0 the second.
        wfPkg1.Text = gstrctPPDisp.fGetPkg(RTrim(strLoc), 1)
        wfPkg2.Text = gstrctPPDisp.fGetPkg(RTrim(strLoc), 0)


        wfQty1.Text = gstrctPPDisp.fGetQty(RTrim(strLoc), 1)
        wfQty2.Text = gstrctPPDisp.fGetQty(RTrim(strLoc), 0)


        'add
        wfName.Text = gstrctKDHT.strUserName

    End Sub

#End Region


    '======================
    '   Event
    '======================
#Region "バーコード読み込み"

    ''' <summary>
    ''' Runs for each barcode the scanner reports while the handler is attached. Codes rejected by
    ''' fCheckCode, and any fProcInput result other than 0, stop here. Otherwise mint2025status
    ''' chooses between an error beep and message that keep the form open, and a terminal status
    ''' that hands control back through gintStatus.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strcvt As String
        Dim intResult As Integer

        strcvt = result

        'Check code
        If (fCheckCode(strcvt) = False) Then
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            fFnc_WrpMsg("E", G_CONST_MID_E2E25, "ND", 1)
            Exit Sub
        End If

        '2025:ProcInput
        intResult = fProcInput(RTrim(strcvt))

        'DB Error
        If (intResult <> 0) Then

            ' fProcInput returns -1 when a database step fails or an exception is caught, so both
            ' cases appear here as a DB Error with no status branch taken.
            MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                 MessageBoxDefaultButton.Button1)
            Exit Sub
        End If


        Select Case (mint2025status)

                'return
            Case M2025_STATUS.MENUBACK

            ' Error outcomes set gstrctCALNOREX.bRetry to -1 (nonzero). This later makes
            ' fProcInput choose RETRY instead of PRINT when the plan runs out. NOTT is the only
            ' error branch here that leaves the flag unchanged.
            Case M2025_STATUS.NOTCD
                gstrctCALNOREX.bRetry = -1
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                ' A code that is not this part's label is written to the CALNOREX output log
                ' together with the scanned text.
                sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E25", "P*************************", strcvt)
                fFnc_WrpMsg("E", G_CONST_MID_E2E25, "ND", 1)

            Case M2025_STATUS.NONG
                gstrctCALNOREX.bRetry = -1
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                fFnc_WrpMsg("E", G_CONST_MID_E2E30, "ND", 1)

            Case M2025_STATUS.QTYNG
                gstrctCALNOREX.bRetry = -1
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                fFnc_WrpMsg("E", G_CONST_MID_E2E42, "ND", 1)

            Case M2025_STATUS.DSCAN 'Already Scan
                gstrctCALNOREX.bRetry = -1
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                fFnc_WrpMsg("E", G_CONST_MID_E2E35, "ND", 1)

            Case M2025_STATUS.LOCNG
                gstrctCALNOREX.bRetry = -1
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                fFnc_WrpMsg("E", G_CONST_MID_E2E40, "ND", 1)
            Case M2025_STATUS.SRLNG
                gstrctCALNOREX.bRetry = -1
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                fFnc_WrpMsg("E", G_CONST_MID_E2E43, "ND", 1)
            Case M2025_STATUS.SSTNG
                gstrctCALNOREX.bRetry = -1
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                fFnc_WrpMsg("E", G_CONST_MID_E2E44, "ND", 1)

            Case M2025_STATUS.NOTT
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E25", "P*************************", strcvt)
                fFnc_WrpMsg("E", G_CONST_MID_E2E25, "ND", 1)

            ' Each terminal branch removes the handler and disables the scanner before closing, so
            ' no further scan reaches the closing form. gintStatus tells the caller what comes
            ' next: 7 done, 13 print, 14 search, 10 retry, 16 not-pack, 18 zero-OK, 17 all-cancel.
            Case M2025_STATUS.DONE
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 7
                Me.Close()

                'PRINT
            Case M2025_STATUS.PRINT
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 13
                Me.Close()

                'NEXTLOCATION
            Case M2025_STATUS.SEARCH
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 14
                Me.Close()

                'RETRY
            Case M2025_STATUS.RETRY
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                ' Retry clears the flag set by error scans, so the retried pass starts without it.
                gstrctCALNOREX.bRetry = False
                gintStatus = 10
                Me.Close()

                'KEYNOTPACK
            Case M2025_STATUS.NOTPACK
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 16
                Me.Close()

                'KEYZEROOK
            Case M2025_STATUS.ZEROOK
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 18
                Me.Close()

                'ALLCANCEL
            Case M2025_STATUS.ALLCANCEL
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 17
                Me.Close()

        End Select

    End Sub

    Public Sub sMain()
    End Sub

#End Region

#Region "ProcInput"
    ''' <summary>
    ''' Classifies one trimmed scan. For a matching parts label it checks the label against the
    ''' current part, checks stock with fCheckStock, opens the pack plan and stock rows and updates
    ''' them through fUpdProc. It then records the result on screen and moves to the next plan
    ''' entry. It returns 0 whenever a status has been decided, error statuses included, and -1 on a
    ''' failed database step or exception. In the -1 case mint2025status may still hold an earlier
    ''' value.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim strPlanSerial As String
        Dim intRet As Integer
        Dim intRet2 As Integer
        Dim strStkLctn As String = ""

        'Decode
        Dim gstrctTEMPPart As PART
        ' gstrctTEMPPart receives the decoded label; gstrctCodePart receives what the current pick
        ' part expects.
        Dim gstrctCodePart As PART
        Dim intPacQty As Integer

        ' Arrays are sized by upper bound, so (7) gives eight key name/value slots for the stock
        ' lookup and (2) gives three for the pack plan lookup.
        Dim strKeyP(7) As String
        Dim strKeyD(7) As String

        Dim strKeyP_W(2) As String
        Dim strKeyD_W(2) As String

        'Default
        fProcInput = -1

        '******************************************************************************
        'Main
        '******************************************************************************
        Try
            'Initialize
            If (pstrInput.Length = 19) Then
                ' Label length sets the mode passed to fCheckStock, fOpenStock and fUpdProc. 19
                ' characters gives 2, with no serial on the label. 25 gives 0, with the serial in
                ' the last six characters. Any other length gives -1, which a parts label rejects
                ' as NOTCD.
                intPacQty = 2
            ElseIf (pstrInput.Length = 25) Then
                intPacQty = 0
            Else
                intPacQty = -1
            End If


            '**MENUBACK
            If (pstrInput = "OCMENUBACK") Then
                'Flash Screen
                mint2025status = frm2025.M2025_STATUS.MENUBACK
                ' Command codes are tested before any label check, so they act whatever part is
                ' current.
                fProcInput = 0
                Exit Function

                'NOTPACK
            ElseIf (pstrInput = CONST_NOTPACK) Then

                mint2025status = frm2025.M2025_STATUS.NOTPACK
                fProcInput = 0
                Exit Function

                'ALLCANCEL
            ElseIf (pstrInput = CONST_ALLCANCEL) Then

                mint2025status = frm2025.M2025_STATUS.ALLCANCEL
                fProcInput = 0
                Exit Function

                'keyOCMTLINFO
            ElseIf (pstrInput = "OCMTLINFO") Then

                mint2025status = frm2025.M2025_STATUS.INIT
                fProcInput = 0
                Exit Function

                'KEYZEROOK
            ElseIf (pstrInput = CONST_ZEROOK) Then

                mint2025status = frm2025.M2025_STATUS.ZEROOK
                fProcInput = 0
                Exit Function


            ElseIf (gstrctPPDispPart.strLocation = "?????") Then
                ' While the current location holds this placeholder value, every input other than
                ' the commands above leaves status INIT and is ignored. That includes OCNEXTLCTN,
                ' which is only tested after this check.
                mint2025status = frm2025.M2025_STATUS.INIT
                fProcInput = 0
                Exit Function

                'NEXTLOCATION
            ElseIf (pstrInput = CONST_NEXTLOC) Then

                mint2025status = frm2025.M2025_STATUS.SEARCH
                fProcInput = 0
                Exit Function

            ElseIf (pstrInput.StartsWith(CONST_PART_ID) = True) Then
                '//////////////////////////////////////////////////////////////////////////
                '   PARTS LABEL
                '//////////////////////////////////////////////////////////////////////////
                If intPacQty = 0 Or intPacQty = 2 Then

                    'KDPPARTSは発注書Noのユニーク性が低いため、ItemCodeを使用する 2009/12/21
                    'KDPPARTSは常に発注書Noがスペースのため、ラベル枚数管理（Cq）ができないので、
                    '数量管理のみで対応する

                    'strProdNoとstrPOは'\'区切りである
                    strPlanSerial = Mid(pstrInput, 1, 1) & _
                                    fBackDispItem(Mid(pstrInput, 2, 10), True) & _
                                    Mid(pstrInput, 12)

                    'Decode
                    sDecodeParts(gstrctTEMPPart, strPlanSerial, gstrctPPDispPart.strSerial)

                    ' Before this, characters 2 to 11 of the label were passed through
                    ' fBackDispItem, while the first character and everything from position 12
                    ' were kept as scanned. Of these expected values, only item code and quantity
                    ' are compared below.
                    With gstrctCodePart
                        'データベース 'PACKKDHT'
                        .strItemID = gstrctPPDispPart.strItemInID
                        .strItemCode = gstrctPPDispPart.strItemInCode
                        .strQty = gstrctPPDispPart.strPackQty
                        .strSerial = gstrctPPDispPart.strSerial
                        .StrLocation = gstrctPPDispPart.strLocation
                    End With

                    'Item Code
                    If (gstrctTEMPPart.strItemCode = gstrctCodePart.strItemCode) Then
                        'Quantity must be number
                        If (IsNumeric(gstrctTEMPPart.strQty) = False) Then
                            ' A non-numeric quantity field is reported as NOTCD, the same as an
                            ' unknown code.
                            mint2025status = frm2025.M2025_STATUS.NOTCD
                            fProcInput = 0
                            Exit Function
                        End If

                        ' Quantities are compared as integers, so "00010" on the label matches
                        ' "10" in the plan. A non-numeric plan quantity throws, and the catch
                        ' leaves the result at -1.
                        If (CInt(gstrctTEMPPart.strQty) <> CInt(gstrctCodePart.strQty)) Then
                            mint2025status = frm2025.M2025_STATUS.QTYNG
                            fProcInput = 0
                            Exit Function
                        End If

                    Else
                        'NG

                        mint2025status = frm2025.M2025_STATUS.NONG
                        ' Same P prefix but a different item code: wrong part for this pick.
                        fProcInput = 0
                        Exit Function
                    End If
                Else
                    'Step 1/2
                    mint2025status = frm2025.M2025_STATUS.NOTCD
                    ' A P-prefixed code that is neither 19 nor 25 characters long is not accepted
                    ' as a parts label.
                    fProcInput = 0
                    Exit Function
                End If

                '//////////////////////////////////////////////////
                'PICKING
                '//////////////////////////////////////////////////

                intRet = fCheckStock(gstrctTEMPPart.strSerial, intPacQty)
                ' fCheckStock codes 1 to 4 map to DSCAN, SSTNG, LOCNG and SRLNG; any other value,
                ' including 0, continues to booking.
                If (intRet = 1) Then
                    mint2025status = frm2025.M2025_STATUS.DSCAN
                    fProcInput = 0
                    Exit Function
                ElseIf (intRet = 2) Then
                    mint2025status = frm2025.M2025_STATUS.SSTNG
                    fProcInput = 0
                    Exit Function
                ElseIf (intRet = 3) Then
                    mint2025status = frm2025.M2025_STATUS.LOCNG
                    fProcInput = 0
                    Exit Function
                ElseIf (intRet = 4) Then
                    mint2025status = frm2025.M2025_STATUS.SRLNG
                    fProcInput = 0
                    Exit Function
                End If

                '----LOCATION Check

                strKeyP_W(0) = "ItemCode"
                ' The pack plan row is looked up with the current part's item code, inner item
                ' code and plan serial, not with values read from the label.
                strKeyD_W(0) = gstrctPPDispPart.strItemCode

                strKeyP_W(1) = "ItemInCode"
                strKeyD_W(1) = gstrctPPDispPart.strItemInCode

                strKeyP_W(2) = "PlanSerial"
                strKeyD_W(2) = gstrctPPDispPart.strSerial

                ' fOpenPackCP fills tmpStrCP; a nonzero return leaves fProcInput at -1.
                intRet = fOpenPackCP("PACKCPKEY06", "UPD_KEY01", strKeyP_W, strKeyD_W, False)

                If intRet <> 0 Then
                    Exit Function
                End If

                Dim typeData As Dictionary(Of String, String) = New Dictionary(Of String, String)

                Dim PicsType As String = ""
                Dim Cstmid As String = ""
                Dim CstmCode As String = ""
                Dim CenterCode As String = ""
                Dim Bhk As String = ""
                Dim ItemInID As String = ""
                Dim ItemInCode As String = ""

                intRet2 = 0

                ' Only the first returned row is used, and a missing column leaves its variable
                ' empty. With no row at all, the outer Else treats it as a database error.
                If tmpStrCP.Count > 0 Then
                    typeData = tmpStrCP.Item(0)

                    'Get PicsType
                    Dim tmpValue As String = Nothing
                    ' Each assignment sits inside its If, so a column absent from the row never
                    ' overwrites the default with a stale tmpValue from the previous lookup.
                    If typeData.TryGetValue("PicsType", tmpValue) Then
                        PicsType = tmpValue
                    End If

                    'Get Cstmid
                    If typeData.TryGetValue("Cstmid", tmpValue) = True Then
                        Cstmid = tmpValue
                    End If

                    'Get CstmCode
                    If typeData.TryGetValue("CstmCode", tmpValue) = True Then
                        CstmCode = tmpValue
                    End If

                    'Get CenterCode
                    If typeData.TryGetValue("CenterCode", tmpValue) = True Then
                        CenterCode = tmpValue
                    End If

                    'Get Bhk
                    If typeData.TryGetValue("Bhk", tmpValue) = True Then
                        Bhk = tmpValue
                    End If

                    'Get ItemInID
                    If typeData.TryGetValue("ItemInID", tmpValue) = True Then
                        ItemInID = tmpValue
                    End If

                    'Get ItemInCode
                    If typeData.TryGetValue("ItemInCode", tmpValue) = True Then
                        ItemInCode = tmpValue
                    End If

                    '----
                    'Get StockInfo
                    '----
                    strKeyP(0) = "PicsType" : strKeyD(0) = RTrim(PicsType)
                    ' Stock is keyed by the plan row's trimmed customer and item fields plus the
                    ' serial from sDecodeParts. That serial comes from the label for 25-character
                    ' codes and from the plan for 19-character ones.
                    strKeyP(1) = "Cstmid" : strKeyD(1) = RTrim(Cstmid)
                    strKeyP(2) = "CstmCode" : strKeyD(2) = RTrim(CstmCode)
                    strKeyP(3) = "CenterCode" : strKeyD(3) = RTrim(CenterCode)
                    strKeyP(4) = "Bhk" : strKeyD(4) = RTrim(Bhk)

                    strKeyP(5) = "Itemid" : strKeyD(5) = RTrim(ItemInID)
                    strKeyP(6) = "ItemCode" : strKeyD(6) = RTrim(ItemInCode)
                    strKeyP(7) = "SerialNo" : strKeyD(7) = gstrctTEMPPart.strSerial

                    ' fOpenStock fills tmpStrSTOCK. For 19-character labels a -2 result is
                    ' reported as LOCNG; every other nonzero result counts as a database error.
                    intRet2 = fOpenStock("STOCKKEY00", "UPD_KEY02", strKeyP, strKeyD, intPacQty)

                    If intRet2 <> 0 Then
                        If intPacQty = 2 And intRet2 = -2 Then
                            'MessageLocationとBarcodeLocationが違うのでNG
                            mint2025status = frm2025.M2025_STATUS.LOCNG
                            fProcInput = 0
                            Exit Function
                        Else
                            'DB Error
                            Exit Function
                        End If
                    End If
                    ' fUpdProc is given the same two keys used to open the plan and stock rows, so
                    ' it can only run after both opens succeeded. On failure, -1 is returned and
                    ' nothing is recorded on screen.
                    If fUpdProc("UPD_KEY01", "UPD_KEY02", intPacQty) <> 0 Then
                        Exit Function
                    End If

                    typeData = New Dictionary(Of String, String)

                    'Get Location
                    Dim Location As String
                    Dim ItemCode As String
                    Dim Qty As String
                    Location = ""
                    ItemCode = ""
                    Qty = ""
                    ' The screen values come from the first stock row. With no row, all three stay
                    ' empty and the key below is just the carton number.
                    If tmpStrSTOCK.Count > 0 Then
                        typeData = tmpStrSTOCK.Item(0)

                        'Get Location
                        tmpValue = Nothing
                        If typeData.TryGetValue("Location", tmpValue) Then
                            Location = tmpValue
                        End If

                        'Get ItemCode 
                        If typeData.TryGetValue("ItemCode", tmpValue) Then
                            ItemCode = tmpValue
                        End If

                        'Get Qty
                        If typeData.TryGetValue("Qty", tmpValue) Then
                            Qty = tmpValue
                        End If

                    End If

                    ' For carton C1, location "A01  " and item "X  ", the key is "C1A01X". The
                    ' scanned quantity and package flag are stored under it for sDisp2025 to read.
                    strStkLctn = gstrctPPDisp.strCrtnNo & RTrim(Location) & RTrim(ItemCode)
                    gstrctPPDisp.fSetQty(strStkLctn, RTrim(Qty), 1)
                    gstrctPPDisp.fSetPkg(strStkLctn, 1, 1)
                    ' Each booked label adds one to the carton's scanned count. The current part's
                    ' bLocked flag is then cleared.
                    gstrctPPDisp.intNumOfScanned = gstrctPPDisp.intNumOfScanned + 1
                    'Locked Flag OFF
                    gstrctPPDispPart.bLocked = False

                    ' Optional pause in milliseconds taken from the ini setting; a blank or
                    ' non-numeric value skips it.
                    If IsNumeric(gstrctPicsIni.strConstant_WaitTime) Then
                        System.Threading.Thread.Sleep(CInt(gstrctPicsIni.strConstant_WaitTime))
                    End If

                    '----LOCATION Check
                    '通常、SPMでは順位順でこのバーコードしか読み込まないので、ここでPACKPLANから検索できれば'
                    'その後の処理（DACは左から若い順）はこの関数fSearchの処理となる
                    intRet = fSearchPackCP(0)
                    ' fSearchPackCP(0) moves to the next plan entry: -1 is a database error, -2
                    ' means no entry is left, 0 gives DONE and any other value DONE2.
                    If (intRet = -1) Then
                        'DB Access Error
                        Exit Function
                    ElseIf (intRet = -2) Then
                        '---DATA NOT FOUND
                        If (gstrctCALNOREX.bRetry <> 0) Then
                            ' If an error scan set the retry flag during this carton, the carton
                            ' number goes back to strCrtnFrom and the screen closes with RETRY
                            ' instead of printing.
                            gstrctPPDisp.strCrtnNo = gstrctPPDisp.strCrtnFrom
                            mint2025status = frm2025.M2025_STATUS.RETRY
                            fProcInput = 0
                        Else
                            ' A failed pack plan update is only logged; the print step still
                            ' follows.
                            intRet = fUpdatePackPlan()
                            If (intRet = -1) Then
                                sErrLog(gAppName, "fProcInput", "ERROR ON UPDATING PACKPLAN")
                            End If
                            mint2025status = frm2025.M2025_STATUS.PRINT
                            fProcInput = 0
                        End If
                    Else
                        If (intRet = 0) Then
                            mint2025status = frm2025.M2025_STATUS.DONE
                        Else
                            mint2025status = frm2025.M2025_STATUS.DONE2
                        End If
                        fProcInput = 0
                    End If

                Else
                    'DB Error
                    Exit Function
                End If

            Else
                'NG

                mint2025status = frm2025.M2025_STATUS.NOTCD
                fProcInput = 0
                Exit Function
            End If


        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Splits a label by fixed 1-based positions: 1 ID, 2-14 item code, 2-11 part number, 12-13 CL,
    ''' 14 Znc, 15-19 quantity, 20-25 serial. Part number and CL overlap the item code. Only a
    ''' 25-character code carries its own serial; other codes take strSerial from the caller. Mid
    ''' past the end yields an empty string, so short codes leave trailing fields blank instead of
    ''' failing.
    ''' </summary>
    Private Sub sDecodeParts(ByRef strctParts As PART, ByVal strCode As String, _
                               ByVal strSerial As String)

        strctParts.strItemID = RTrim(Mid(strCode, 1, 1))
        strctParts.strItemCode = RTrim(Mid(strCode, 2, 13))
        strctParts.strPartNo = RTrim(Mid(strCode, 2, 10))
        strctParts.strCL = RTrim(Mid(strCode, 12, 2))
        strctParts.strZnc = RTrim(Mid(strCode, 14, 1))
        strctParts.strQty = RTrim(Mid(strCode, 15, 5))
        If strCode.Length = 25 Then
            strctParts.strSerial = RTrim(Mid(strCode, 20, 6))
        Else
            strctParts.strSerial = strSerial
        End If

    End Sub

    ''' <summary>
    ''' Counts distinct stock locations for gstrctPPDisp.strItemCode. It queries PACKCP rows with
    ''' that item code and blank inner item code and plan serial, walks them in order until one has
    ''' a different item code, and feeds each trimmed StockLctn to AddLoc. Returns 0 when no rows
    ''' match and -1 if the query or a row lookup throws.
    ''' </summary>
    Private Function fCountLoc(ByVal pstrLoc As Object) As Integer
        Dim GstrctTempLoc As CALNOREX_LOC_STR 'ロケーション数計算用構造体
        Dim strKeyP(2) As String
        Dim strKeyD(2) As String
        Dim intRet As Integer

        fCountLoc = -1
        GstrctTempLoc.initialize()

        Try
            strKeyP(0) = "ItemCode" : strKeyD(0) = gstrctPPDisp.strItemCode
            ' Blank inner item code and plan serial are matched as strings of 30 and 6 spaces.
            strKeyP(1) = "ItemInCode" : strKeyD(1) = Space(30)
            strKeyP(2) = "PlanSerial" : strKeyD(2) = Space(6)

            Dim MajorKey As String

            MajorKey = ""
            ' Only the item code comes from data, so only it has single quotes doubled; the other
            ' two values are fixed spaces.
            MajorKey = strKeyP(0) & " = '" & Replace(strKeyD(0), "'", "''") & "'"
            MajorKey &= " and " & strKeyP(1) & " = '" & strKeyD(1) & "'"
            MajorKey &= " and " & strKeyP(2) & " = '" & strKeyD(2) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & MajorKey)
            Dim blTypeData As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim ItemCodeKey As String = Nothing
            Dim StockLctnKey As String = Nothing
            intRet = 0
            If tmpStr.Count > 0 Then
                ' The loop is post-tested, so the Count > 0 guard keeps it from reading row 0 of
                ' an empty result.
                Do
                    blTypeData = tmpStr.Item(intRet)

                    'Get MinorKey ItemCode
                    Dim tmpValue As String = Nothing
                    If blTypeData.TryGetValue("ItemCode", tmpValue) Then
                        ItemCodeKey = RTrim(tmpValue)
                    End If

                    'Get MinorKey StockLctnKey
                    If blTypeData.TryGetValue("StockLctn", tmpValue) Then
                        StockLctnKey = RTrim(tmpValue)
                    End If

                    'If MajorKey correct and MinorKey incorrect so break
                    If strKeyD(0) = RTrim(ItemCodeKey) Then
                        'Nothing to do
                    Else
                        ' Counting stops at the first row whose item code differs from the
                        ' requested one.
                        Exit Do
                    End If

                    'Check Location is already exist
                    GstrctTempLoc.AddLoc(RTrim(StockLctnKey))

                    intRet = intRet + 1
                Loop While intRet <> tmpStr.Count
            End If

            ' With rows present, this is the number of distinct locations; for example, rows at
            ' A01, A02 and A01 give 2.
            fCountLoc = GstrctTempLoc.intNumOfLoc

        Catch ex As Exception
            sErrLog(gAppName, "fCountLoc", ex.ToString)
        End Try

    End Function

#End Region

#Region "フォームボタン"
    ''' <summary>
    ''' F1 to F4 each re-sort the plan with a different order constant, restart at index 0, reselect
    ''' and redraw. Return and all other keys do nothing. A failed sort shows the error but still
    ''' goes on to the search and redraw.
    ''' </summary>
    Private Sub frm2025_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim intRet As Integer
        Dim strKeyCode As String

        'Convert e.KeyCode type from Int to String
        strKeyCode = e.KeyCode.ToString

        '2025 Search function
        Select Case (strKeyCode)
            Case "Return"

            Case "F1"
                intRet = fSortPKCP(G_CONST_SORT_ASCEND)
                If intRet = -1 Then
                    'DB Access Error
                    MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                         MessageBoxDefaultButton.Button1)
                End If

                ' The index is reset so that fSearchPackCP(0) starts from the first entry of the
                ' new order.
                gstrctCALNOREX.intIndex = 0
                If fSearchPackCP(0) = -1 Then
                    MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                         MessageBoxDefaultButton.Button1)
                End If

                sDisp2025()


            Case "F2"
                'PLANSERIALをkey
                intRet = fSortPKCP(G_CONST_SORT_DESCEND)

                If intRet = -1 Then
                    'DB Access Error
                    MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                         MessageBoxDefaultButton.Button1)
                End If

                gstrctCALNOREX.intIndex = 0
                If fSearchPackCP(0) = -1 Then
                    MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                         MessageBoxDefaultButton.Button1)
                End If

                sDisp2025()

            Case "F3"
                'LCNを資材置き場の若い順
                intRet = fSortPKCP(G_CONST_SORT_PASCEND)

                If intRet = -1 Then
                    'DB Access Error
                    MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                         MessageBoxDefaultButton.Button1)
                End If

                gstrctCALNOREX.intIndex = 0
                If fSearchPackCP(0) = -1 Then
                    MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                         MessageBoxDefaultButton.Button1)
                End If

                sDisp2025()

            Case "F4"
                'LCN若い順でPLANSERIALをkey
                intRet = fSortPKCP(G_CONST_SORT_PDESCEND)

                If intRet = -1 Then
                    'DB Access Error
                    MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                         MessageBoxDefaultButton.Button1)
                End If

                gstrctCALNOREX.intIndex = 0
                If fSearchPackCP(0) = -1 Then
                    MessageBox.Show("    " & "Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                         MessageBoxDefaultButton.Button1)
                End If

                sDisp2025()

            Case Else : Exit Sub

        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Activated fires each time the form regains focus. The scanHandler flag limits the attach and
    ''' Enable to the first activation; the terminal branches of btScanLib_OnScan undo both before
    ''' the form closes.
    ''' </summary>
    Private Sub frm2025_Activated(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles MyBase.Activated
        If (scanHandler = False) Then
            ' The scanner object comes from BtScan2.BtScanLib.getInstance. Debug is switched off
            ' before Enable, so scans are delivered only after the handler is in place.
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True

            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub

End Class

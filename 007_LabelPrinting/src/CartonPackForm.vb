''' <summary>
''' Drives the carton-packing screen of a handheld scanner: each scanned barcode is checked against
''' the plan part currently held in gstrctPPDispPart, and an accepted part label updates the
''' pack-plan and stock records and the carton counters in gstrctPPDisp. Load prints a pending
''' next-carton label, then fills the screen; Activated attaches the scanner callback once.
''' btScanLib_OnScan filters codes with fCheckCode and sends the rest to fProcInput, which only
''' records an outcome in mint5025status. OnScan turns that outcome into a beep and message, or into
''' a gintStatus value before closing the form. Function keys re-sort the carton list and reload the
''' part.
''' </summary>
Public Class CartonPackForm
    'REGION "STRUCTURE"

    'data structure
    Private Structure PART
        ''' <summary>
        ''' Filled two ways: by sDecodeParts from fixed positions of a scanned label, and field by
        ''' field in fProcInput from the current plan part. Quantities are kept as strings and
        ''' compared only after CInt.
        ''' </summary>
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
    ''' Key fields of a pack-plan record; the form holds a single instance of it in mstrctPackPlan.
    ''' </summary>
    Private Structure STRCT_KEY_PACKPLAN

        Dim Product As String
        Dim AlratraCode As String
        Dim CaseNo As String
        Dim CartonNo As String
        Dim ItemID As String
        Dim ItemCode As String
        Dim Tume As Int64
        Dim SPM_ItemInCode As String
        Dim SPM_ItemInCodeDisp As String
        Dim SPM_PackQtyP As String
        Dim SPM_CaseQty As String
        Dim SPM_CartonType As String
    End Structure

    'object
    Dim btScanLib As BtScan2.BtScanLib

    'scaner handler
    Dim scanHandler As Boolean = False


    'work variables
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    'template variables
    Public tmpStr_PKCP1 As List(Of Dictionary(Of String, String))

    'CONSTANT
    Const CONST_PART_ID As String = "P"
    ''' <summary>
    ''' Reserved command barcodes, matched exactly in fProcInput before any label parsing, so a scan
    ''' equal to one of them never reaches the part checks.
    ''' </summary>
    Const CONST_NEXTLOC As String = "OCNEXTLCTN"
    Const CONST_NOTPACK As String = "OCNOTPACK"
    Const CONST_ALLCANCEL As String = "OCALLCAN"
    Const CONST_ZEROOK As String = "OCZEROOK"

    ''' <summary>
    ''' Outcome of the last fProcInput call, read by btScanLib_OnScan. The NG-style values and
    ''' NOTCD/NOTT beep and leave the form open; SEARCH, DONE, PRINT, RETRY, NOTPACK, ZEROOK and
    ''' ALLCANCEL close it. INIT and MENUBACK give no feedback at all.
    ''' </summary>
    Enum M5025_STATUS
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
    End Enum

    'GLOBAL VARIABLES
    Public mint5025status As Integer

    'Variables
    Dim mstrctPackPlan As STRCT_KEY_PACKPLAN

    'END REGION "STRUCTURE"

    Private Sub frm5025_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim frmWrite As CartonLabelForm

        'FOR SHARP 5400
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            Call resolution.VGAtoQVGA(Me)
        End If
        'END FOR SHARP 5400

        Try
            'Initial Control Variables
            mint5025status = M5025_STATUS.INIT

            'IS THERE ANY NEXT CARTON IF SO WRITE TAG FOR NEXT
            If (gstrctPPDispPart.bNextCarton = True) Then
                ' A pending next carton gets its label first: the label form runs modally and is
                ' disposed, and the flag is cleared so it is not shown again on a later load.
                frmWrite = New CartonLabelForm
                frmWrite.ShowDialog()
                frmWrite.Dispose()
                gstrctPPDispPart.bNextCarton = False
            End If

            'DISP DATA
            Call sDisp5025()

            Call sMain()


        Catch ex As Exception

            ' A failure in the label dialog or the display is only logged; the form still opens.
            Call sErrLog(gAppName, "", ex.ToString)

        End Try
    End Sub


    ''' <summary>
    ''' Copies the current carton and plan part into the screen labels. The package and quantity
    ''' counters are looked up in gstrctPPDisp by a key made of carton number, location and item-in
    ''' code, the same concatenation fProcInput uses when it records a scan, so the two keys must
    ''' stay in step.
    ''' </summary>
    Private Sub sDisp5025()

        Dim strCrtnPartLoc As String

        Try

            CartonNoValue.Text = gstrctPPDisp.strCrtnNo

            ' For example, carton "C001", location "A01" and item-in code "X123  " give the key
            ' "C001A01X123" once the result is trimmed.
            strCrtnPartLoc = gstrctPPDisp.strCrtnNo & _
                             gstrctPPDispPart.strLocation & _
                             RTrim(gstrctPPDispPart.strItemInCode)
            LocationValue1.Text = RTrim(gstrctPPDispPart.strLocation1)
            LocationValue2.Text = RTrim(gstrctPPDispPart.strLocation2)

            wfPart.Text = RTrim(gstrctPPDispPart.strPartNoDisp)

            ClValue.Text = RTrim(gstrctPPDispPart.strCL)
            ZValue.Text = RTrim(gstrctPPDispPart.strZ)

            ' Selector 1 feeds the scanned-count labels and 0 the total labels; fProcInput writes
            ' with selector 1 after each accepted scan.
            PkgScanned.Text = gstrctPPDisp.fGetPkg(RTrim(strCrtnPartLoc), 1)
            PkgTotal.Text = gstrctPPDisp.fGetPkg(RTrim(strCrtnPartLoc), 0)

            wfQty1.Text = gstrctPPDisp.fGetQty(RTrim(strCrtnPartLoc), 1)
            wfQty2.Text = gstrctPPDisp.fGetQty(RTrim(strCrtnPartLoc), 0)

            wfName.Text = gstrctKDHT.strUserName

        Catch ex As Exception

            Call sErrLog(gAppName, "", ex.ToString)

        End Try

    End Sub

   
    ''' <summary>
    ''' Runs once per scanner decode. fProcInput only decides; this handler gives the feedback and,
    ''' for the finishing outcomes, ends the screen.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)

        Dim barcode As String = result
        Dim intRet As Integer

        ' Codes rejected by fCheckCode get the same message as an unreadable part label, and
        ' mint5025status is left as it was.
        If Not (fCheckCode(barcode)) Then
            Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
            Call fFnc_WrpMsg("E", G_CONST_MID_E5E25, "ND", 1)
            Exit Sub
        End If

        'CALL PROCES FUNCTION
        intRet = fProcInput(RTrim(barcode))

        ' A nonzero return means fProcInput stopped on a database step or an exception before
        ' deciding an outcome.
        If intRet = 0 Then
            Select Case mint5025status
                ' Menu back is accepted but does nothing here, so the form stays open.
                Case M5025_STATUS.MENUBACK
                Case M5025_STATUS.NOTCD
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    ' Both NOTCD and NOTT log the raw barcode through sOutputLog and show the
                    ' E5E25 message, so the operator sees the same error for either.
                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E25", "P*************************", barcode)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E5E25, "ND", 1)
                Case M5025_STATUS.NONG
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E5E30, "ND", 1)
                Case M5025_STATUS.QTYNG
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E5E42, "ND", 1)
                Case M5025_STATUS.DSCAN
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E5E35, "ND", 1)
                Case M5025_STATUS.LOCNG
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E5E40, "ND", 1)
                Case M5025_STATUS.SRLNG
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E5E43, "ND", 1)
                Case M5025_STATUS.SSTNG
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E5E44, "ND", 1)
                Case M5025_STATUS.NOTT
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E25", "P*************************", barcode)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E5E25, "ND", 1)
                Case M5025_STATUS.DONE
                    ' Every closing case first detaches this handler and disables the scanner so
                    ' no further scan reaches a closing form, then sets gintStatus to tell the
                    ' caller which step comes next.
                    RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                    Call btScanLib.Disable()
                    gintStatus = STATUS_DEF.FUNC_END
                    Me.Close()
                Case M5025_STATUS.PRINT
                    RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                    Call btScanLib.Disable()
                    gintStatus = STATUS_DEF.FUNC_PRINT
                    Me.Close()
                Case M5025_STATUS.SEARCH
                    RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                    Call btScanLib.Disable()
                    gintStatus = STATUS_DEF.FUNC_NEXTLOC
                    Me.Close()
                Case M5025_STATUS.RETRY
                    RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                    Call btScanLib.Disable()
                    gstrctCALNOREX.bRetry = 0
                    gintStatus = STATUS_DEF.ERR_RETRY
                    Me.Close()
                Case M5025_STATUS.NOTPACK
                    RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                    Call btScanLib.Disable()
                    gintStatus = STATUS_DEF.FUNC_NOTPACK
                    Me.Close()
                Case M5025_STATUS.ZEROOK
                    RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                    Call btScanLib.Disable()
                    ' ZEROOK is reported to the caller as FUNC_NOTCPRWQ, not under a status of its
                    ' own name.
                    gintStatus = STATUS_DEF.FUNC_NOTCPRWQ
                    Me.Close()
                Case M5025_STATUS.ALLCANCEL
                    RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                    Call btScanLib.Disable()
                    gintStatus = STATUS_DEF.FUNC_ALLCANCEL
                    Me.Close()
            End Select
        Else
            ' Shown for any nonzero return; the form stays open and the next scan is processed
            ' normally.
            MessageBox.Show("    Push 1", _
                            "DB Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation, _
                            MessageBoxDefaultButton.Button1)
        End If

    End Sub


    Sub sMain()

    End Sub


    ''' <summary>
    ''' Returns 0 once an outcome is stored in mint5025status. Returns -1, leaving the status
    ''' unchanged, when a database step fails or an exception is caught.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer

        'Local Variables
        Dim intLen As Integer
        Dim intReturnCode As Integer
        Dim intReturnCodeDb As Integer
        Dim intReturnCodeFuncSearchPackCP As Integer
        Dim wresult As Integer

        Dim strKeyPackCP As String
        Dim arrstrKeyName(2) As String
        Dim arrstrKeyData(2) As String
        Dim arrstrItemKeyName(7) As String
        Dim arrstrItemKeyData(7) As String

        Dim current_part As PART
        Dim packplan_part As PART

        ' Stays -1 on every early Exit Function that does not set a status, which OnScan reports
        ' as a DB error.
        fProcInput = -1

        Try

            'CHECK INPUT SIZE
            If pstrInput.Length = 19 Then
                intReturnCode = 2
            ElseIf pstrInput.Length = 25 Then
                intReturnCode = 0
            Else
                intReturnCode = -1
            End If

            'CHECK RESERVE WORD
            If pstrInput = "OCMENUBACK" Then
                ' Reserved words are tested before the location and part checks, so they work
                ' whatever part is current.
                mint5025status = M5025_STATUS.MENUBACK
                fProcInput = 0
                Exit Function

            ElseIf pstrInput = CONST_NOTPACK Then
                mint5025status = M5025_STATUS.NOTPACK
                fProcInput = 0
                Exit Function

            ElseIf pstrInput = CONST_ALLCANCEL Then
                mint5025status = M5025_STATUS.ALLCANCEL
                fProcInput = 0
                Exit Function

            ElseIf pstrInput = "OCMTLINFO" Then
                'DO NOTHING
                mint5025status = M5025_STATUS.INIT
                ' The material info code resets to INIT, which OnScan answers with no beep or
                ' message.
                fProcInput = 0
                Exit Function
            ElseIf pstrInput = CONST_ZEROOK Then
                mint5025status = M5025_STATUS.ZEROOK
                fProcInput = 0
                Exit Function
            End If

            ' While the current part's location equals this constant, every scan except a reserved
            ' word is accepted silently and nothing is recorded.
            If gstrctPPDispPart.strLocation = G_CONST_CALNOREX_THERE_NOT_MIN Then
                mint5025status = M5025_STATUS.INIT
                fProcInput = 0
                Exit Function
            End If

            'CHECK LOCATION LABEL
            If pstrInput.StartsWith("T") Then
                ' A location label must be exactly 9 characters, and characters 5 to 9, trimmed,
                ' must equal location1 followed by location2. For example, locations "A01" and
                ' "02" accept "T123A0102"; any other T-label is NOTT.
                intLen = pstrInput.Length
                'CHECK NEXT LOCATION INPUT DATA
                If intLen = 9 And gstrctPPDispPart.strLocation1 & gstrctPPDispPart.strLocation2 = RTrim(Mid(pstrInput, 5)) Then
                    mint5025status = M5025_STATUS.SEARCH
                    fProcInput = 0
                    Exit Function
                Else
                    mint5025status = M5025_STATUS.NOTT
                    fProcInput = 0
                    Exit Function
                End If
            Else
                ' The next-location command barcode asks for the same search as a matching
                ' location label.
                If pstrInput = CONST_NEXTLOC Then
                    mint5025status = M5025_STATUS.SEARCH
                    fProcInput = 0
                    Exit Function
                End If
            End If

            ' IF SBARCODE START HAS "P" SET PLANTS ITEMCODE
            If pstrInput.StartsWith(CONST_PART_ID) Then
                If intReturnCode = 0 Or intReturnCode = 2 Then
                    ' Keeps the leading "P", passes characters 2 to 11 through fBackDispItem and
                    ' appends everything from character 12 on. sDecodeParts slices fixed offsets,
                    ' so its fields line up only while the converted part keeps ten characters.
                    strKeyPackCP = Mid(pstrInput, 1, 1) & fBackDispItem(Mid(pstrInput, 2, 10), True) & Mid(pstrInput, 12)
                    'scanned current part data
                    Call sDecodeParts(current_part, strKeyPackCP, gstrctPPDispPart.strSerial)

                    ' The plan side is built from the current plan part; its item code is the
                    ' item-in code, which is what a scanned label is compared with.
                    packplan_part.strItemID = gstrctPPDispPart.strItemInID
                    packplan_part.strItemCode = gstrctPPDispPart.strItemInCode
                    packplan_part.strQty = gstrctPPDispPart.strPackQty
                    packplan_part.strSerial = gstrctPPDispPart.strSerial
                    packplan_part.StrLocation = gstrctPPDispPart.strLocation

                    ' A label for a different item is NG before quantity or stock are checked.
                    If current_part.strItemCode <> packplan_part.strItemCode Then
                        mint5025status = M5025_STATUS.NONG
                        fProcInput = 0
                        Exit Function
                    End If

                    ' A non-numeric quantity counts as an unreadable label; this also keeps the
                    ' CInt below from throwing.
                    If Not (IsNumeric(current_part.strQty)) Then
                        mint5025status = M5025_STATUS.NOTCD
                        fProcInput = 0
                        Exit Function
                    End If
                    ' Compared as numbers, so a label quantity "00012" matches a plan quantity
                    ' "12".
                    If CInt(current_part.strQty) <> CInt(packplan_part.strQty) Then
                        mint5025status = M5025_STATUS.QTYNG
                        fProcInput = 0
                        Exit Function
                    End If

                    ' Codes 1 to 4 are mapped to double scan, stock status, location and serial
                    ' errors; any other value lets packing continue.
                    intReturnCodeFuncSearchPackCP = fCheckStock(current_part.strSerial, intReturnCode)
                    If intReturnCodeFuncSearchPackCP = 1 Then
                        mint5025status = M5025_STATUS.DSCAN
                        fProcInput = 0
                        Exit Function
                    ElseIf intReturnCodeFuncSearchPackCP = 2 Then
                        mint5025status = M5025_STATUS.SSTNG
                        fProcInput = 0
                        Exit Function
                    ElseIf intReturnCodeFuncSearchPackCP = 3 Then
                        mint5025status = M5025_STATUS.LOCNG
                        fProcInput = 0
                        Exit Function
                    ElseIf intReturnCodeFuncSearchPackCP = 4 Then
                        mint5025status = M5025_STATUS.SRLNG
                        fProcInput = 0
                        Exit Function
                    End If

                    'UPDATE PackCP and Stock
                    arrstrKeyName(0) = "ItemCode"
                    ' The pack-plan record is selected by item code, item-in code and plan serial.
                    ' The handle names UPD_KEY01 and UPD_KEY02 are passed to fUpdProc again below.
                    arrstrKeyData(0) = gstrctPPDispPart.strItemCode

                    arrstrKeyName(1) = "ItemInCode"
                    arrstrKeyData(1) = gstrctPPDispPart.strItemInCode

                    arrstrKeyName(2) = "PlanSerial"
                    arrstrKeyData(2) = gstrctPPDispPart.strSerial

                    intReturnCodeDb = fOpenPackCP("PACKCPKEY06", "UPD_KEY01", arrstrKeyName, arrstrKeyData, False)
                    If Not (intReturnCodeDb = 0) Then
                        Exit Function
                    End If

                    Dim tmp As Dictionary(Of String, String)
                    Dim strPicsType As String = ""
                    Dim strCstmid As String = ""
                    Dim strCstmCode As String = ""
                    Dim strCenterCode As String = ""
                    Dim strBhk As String = ""
                    Dim strItemInCode As String = ""
                    Dim strItemInID As String = ""
                    Dim value As String = Nothing
                    tmp = New Dictionary(Of String, String)
                    ' Only the first row of tmpStrCP is used. A missing column leaves its key
                    ' value as an empty string.
                    If tmpStrCP.Count > 0 Then
                        tmp = tmpStrCP(0)
                        If tmp.TryGetValue("PicsType", value) Then
                            strPicsType = RTrim(value)
                        End If
                        If tmp.TryGetValue("Cstmid", value) Then
                            strCstmid = RTrim(value)
                        End If
                        If tmp.TryGetValue("CstmCode", value) Then
                            strCstmCode = RTrim(value)
                        End If
                        If tmp.TryGetValue("CenterCode", value) Then
                            strCenterCode = RTrim(value)
                        End If
                        If tmp.TryGetValue("Bhk", value) Then
                            strBhk = RTrim(value)
                        End If
                        If tmp.TryGetValue("ItemInCode", value) Then
                            strItemInCode = RTrim(value)
                        End If
                        If tmp.TryGetValue("ItemInID", value) Then
                            strItemInID = RTrim(value)
                        End If
                    End If

                    arrstrItemKeyName(0) = "PicsType"
                    arrstrItemKeyData(0) = RTrim(strPicsType)

                    arrstrItemKeyName(1) = "Cstmid"
                    arrstrItemKeyData(1) = RTrim(strCstmid)

                    arrstrItemKeyName(2) = "CstmCode"
                    arrstrItemKeyData(2) = RTrim(strCstmCode)

                    arrstrItemKeyName(3) = "CenterCode"
                    arrstrItemKeyData(3) = RTrim(strCenterCode)

                    arrstrItemKeyName(4) = "Bhk"
                    arrstrItemKeyData(4) = RTrim(strBhk)

                    ' The stock key takes its item id and item code from the pack-plan row's
                    ' item-in fields, not from the scanned label.
                    arrstrItemKeyName(5) = "Itemid"
                    arrstrItemKeyData(5) = RTrim(strItemInID)

                    arrstrItemKeyName(6) = "ItemCode"
                    arrstrItemKeyData(6) = RTrim(strItemInCode)

                    arrstrItemKeyName(7) = "SerialNo"
                    ' For a 19-character label this is the plan serial copied in by sDecodeParts.
                    arrstrItemKeyData(7) = current_part.strSerial

                    intReturnCodeDb = fOpenStock("STOCKKEY00", "UPD_KEY02", arrstrItemKeyName, arrstrItemKeyData, intReturnCode)
                    If Not (intReturnCodeDb = 0) Then
                        ' On a 19-character label, a -2 from the stock lookup is reported as a
                        ' location error; every other failure returns -1.
                        If intReturnCode = 2 And intReturnCodeDb = -2 Then
                            mint5025status = M5025_STATUS.LOCNG
                            fProcInput = 0
                            Exit Function
                        Else
                            Exit Function
                        End If
                    End If
                    ' Writes both opened records in one call; a failure here returns -1 before any
                    ' counters change.
                    intReturnCodeDb = fUpdProc("UPD_KEY01", "UPD_KEY02", intReturnCode)
                    If Not (intReturnCodeDb = 0) Then
                        Exit Function
                    End If

                    Dim tmpStock As Dictionary(Of String, String)
                    Dim strLocation As String = Nothing
                    Dim strQty As String = Nothing
                    Dim strCrtnLoc As String
                    Dim strItemCode As String = Nothing
                    Dim value2 As String = Nothing
                    tmpStock = New Dictionary(Of String, String)
                    ' The first stock row supplies the location, quantity and item code for the
                    ' carton counter key. If there is no row the counters are left alone, but the
                    ' scanned total below is still incremented.
                    If tmpStrSTOCK.Count > 0 Then
                        tmpStock = tmpStrSTOCK(0)
                        If tmpStock.TryGetValue("Location", value2) Then
                            strLocation = RTrim(value2)
                        End If
                        If tmpStock.TryGetValue("Qty", value2) Then
                            strQty = RTrim(value2)
                        End If
                        If tmpStock.TryGetValue("ItemCode", value2) Then
                            strItemCode = RTrim(value2)
                        End If
                        strCrtnLoc = gstrctPPDisp.strCrtnNo & RTrim(strLocation) & RTrim(strItemCode)
                        gstrctPPDisp.fSetQty(strCrtnLoc, RTrim(strQty), 1)
                        gstrctPPDisp.fSetPkg(strCrtnLoc, 1, 1)
                    End If
                    gstrctPPDisp.intNumOfScanned = gstrctPPDisp.intNumOfScanned + 1
                    gstrctPPDispPart.bLocked = False

                    ' Optional pause, in milliseconds, taken from the ini value; a non-numeric
                    ' setting skips it.
                    If IsNumeric(gstrctPicsIni.strConstant_WaitTime) Then
                        System.Threading.Thread.Sleep(CInt(gstrctPicsIni.strConstant_WaitTime))
                    End If

                    ' A -2 result means no further plan part was found for this carton. The pack
                    ' plan is then updated and PRINT is returned even if that update fails, which
                    ' is only logged. Any other non-error result is DONE.
                    wresult = fSearchPackCP(2)
                    If wresult = -1 Then
                        Exit Function
                    ElseIf wresult = -2 Then
                        wresult = fUpdatePackPlan()
                        If wresult = -1 Then
                            Call sErrLog(gAppName, "fProcInput", "ERROR ON UPDATING PACKPLAN")
                        End If
                        mint5025status = M5025_STATUS.PRINT
                        fProcInput = 0
                    Else
                        mint5025status = M5025_STATUS.DONE
                        fProcInput = 0
                    End If
                    Exit Function
                Else
                    mint5025status = M5025_STATUS.NOTCD
                    fProcInput = 0
                    Exit Function
                End If
            Else
                mint5025status = M5025_STATUS.NOTCD
                fProcInput = 0
                Exit Function
            End If
        Catch ex As Exception
            ' The return value stays -1, so OnScan shows the DB error box.
            Call sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try

    End Function


    ''' <summary>
    ''' Slices a part label by 1-based position: 1 ID, 2 to 14 item code, 2 to 11 part number, 12 to
    ''' 13 and 14 the next two fields, 15 to 19 quantity, and 20 to 25 serial for a 25-character
    ''' code. A shorter code takes the serial from the caller instead, so a 19-character label is
    ''' matched on the plan serial.
    ''' </summary>
    Private Sub sDecodeParts(ByRef strctParts As PART, ByVal strCode As String, ByVal strSerial As String)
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
    ''' F1 to F4 re-sort the carton list, each with its own sort constant, and reset the list index
    ''' to 0. F2, F3 and F4 then reload the current part with fSearchPackCP(0) and redraw the
    ''' screen; F1 only sorts and resets the index.
    ''' </summary>
    Private Sub frm5025_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim strKeyCode As String
        Dim intIntReturnCodeCEM As Integer

        ' The key is compared by its enum name, so only these four function keys do anything.
        strKeyCode = e.KeyCode.ToString
        If strKeyCode = "F1" Then
            intIntReturnCodeCEM = SortPackCarton(G_CONST_SORT_ASCEND)
            If intIntReturnCodeCEM = -1 Then
                MessageBox.Show("    Push 1", _
                                "DB Error", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation, _
                                MessageBoxDefaultButton.Button1)
            End If
            gstrctCALNOREX.intIndex = 0
        ElseIf strKeyCode = "F2" Then
            intIntReturnCodeCEM = SortPackCarton(G_CONST_SORT_DESCEND)
            If intIntReturnCodeCEM = -1 Then
                MessageBox.Show("    Push 1", _
                                "DB Error", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation, _
                                MessageBoxDefaultButton.Button1)
            End If
            gstrctCALNOREX.intIndex = 0
            If fSearchPackCP(0) = -1 Then
                MessageBox.Show("    Push 1", _
                                "DB Error", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation, _
                                MessageBoxDefaultButton.Button1)
            End If
            Call sDisp5025()
        ElseIf strKeyCode = "F3" Then
            intIntReturnCodeCEM = SortPackCarton(G_CONST_SORT_PASCEND)
            If intIntReturnCodeCEM = -1 Then
                MessageBox.Show("    Push 1", _
                                "DB Error", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation, _
                                MessageBoxDefaultButton.Button1)
            End If
            gstrctCALNOREX.intIndex = 0
            If fSearchPackCP(0) = -1 Then
                MessageBox.Show("    Push 1", _
                                "DB Error", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation, _
                                MessageBoxDefaultButton.Button1)
            End If
            Call sDisp5025()
        ElseIf strKeyCode = "F4" Then
            intIntReturnCodeCEM = SortPackCarton(G_CONST_SORT_PDESCEND)
            If intIntReturnCodeCEM = -1 Then
                MessageBox.Show("    Push 1", _
                                "DB Error", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation, _
                                MessageBoxDefaultButton.Button1)
            End If
            gstrctCALNOREX.intIndex = 0
            If fSearchPackCP(0) = -1 Then
                MessageBox.Show("    Push 1", _
                                "DB Error", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation, _
                                MessageBoxDefaultButton.Button1)
            End If
            Call sDisp5025()
        End If
    End Sub


    ''' <summary>
    ''' Activated fires each time the form regains focus. The flag makes sure the scan callback is
    ''' attached and the scanner enabled only once; attaching it again would run OnScan several
    ''' times for one scan.
    ''' </summary>
    Private Sub frm5025_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            Call btScanLib.Enable()
        End If
    End Sub
End Class

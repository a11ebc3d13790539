' Runs a handheld scanning session at one starting location. Each scanned part label is checked
' against the STOCK table and queued, and scanning the matching location label writes the whole
' queue. The scanner library's OnScan event drives everything: btScanLib_OnScan validates the
' code, fProcInput classifies it and sets mint2015status, and the handler then beeps, logs,
' refreshes the screen or closes the form according to that status. Part labels go through
' fCheckStock, which on the first accepted label also calls fChecknumber to count matching stock
' into mintTotal. State is shared through mintCnt, gstrScanItem and mhtScanPart together with the
' global gstrctP2000 and gstrctKDHT structures.
Option Strict Off
Option Explicit On

Imports BtLib

Public Class frm2015
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Outcome of the last scan, which btScanLib_OnScan reads from mint2015status after fProcInput
    ''' returns 0.
    ''' </summary>
    Enum M2015_STATUS
        ''' <summary>
        ''' Set when fCheckCode rejects the code, so the Select in btScanLib_OnScan does nothing
        ''' beyond the beep already given.
        ''' </summary>
        INIT
        OCEND
        CANCEL
        MENUBACK
        NA
        ''' <summary>
        ''' fCheckStock found the stock record held at a location other than strLctnStart (its
        ''' result -3).
        ''' </summary>
        NOLOC
        ''' <summary>
        ''' NOSTATUS7, NOSTATUS3 and NOSTATUS5 come from ZaikoStatus 7, 3 and 5 on the stock record,
        ''' which fCheckStock reports as -6, -4 and -5.
        ''' </summary>
        NOSTATUS7
        NOSTATUS3
        NOSTATUS5
        LOCMATCHED
        LOCUNMATCHED
        ''' <summary>
        ''' The same label text was already accepted in this session, according to mhtScanPart.
        ''' </summary>
        SECOND
        PNOTEXIST
        SNOTEXIST
        ''' <summary>
        ''' The label was accepted and queued, and the handler refreshes the screen.
        ''' </summary>
        DONE
    End Enum

#Region "Declaration"

    ''' <summary>
    ''' Obtained on first activation and used again on close to detach the handler and disable the
    ''' scanner.
    ''' </summary>
    Private scanLib As BtScanLib

    ''' <summary>
    ''' Set to the form in Load so other code can reach the open form.
    ''' </summary>
    Public Shared Instance As frm2015

    ''' <summary>
    ''' Activated fires every time the form regains focus, so this flag keeps OnScan from being
    ''' subscribed more than once and tells FormClosed whether there is anything to detach.
    ''' </summary>
    Private scanHandler As Boolean = False

    ''' <summary>
    ''' Holds an M2015_STATUS value written by fProcInput or by the handler itself.
    ''' </summary>
    Public mint2015status As Integer

    ''' <summary>
    ''' Number of part labels accepted since the form opened; fCheckStock increments it and it sets
    ''' the length of gstrScanItem.
    ''' </summary>
    Public mintCnt As Integer
    ''' <summary>
    ''' Count of stock rows with ZaikoStatus 0 at the start location for the first accepted label's
    ''' part, accumulated by fChecknumber.
    ''' </summary>
    Public mintTotal As Integer
    ''' <summary>
    ''' Raw text of each accepted label in scan order, written to the database when the location
    ''' label matches.
    ''' </summary>
    Private gstrScanItem() As String

    ''' <summary>
    ''' Keys are accepted label strings mapped to True, used to detect a label scanned twice.
    ''' </summary>
    Public mhtScanPart As New Hashtable
#End Region

    ''' <summary>
    ''' The scanner is hooked only on the first activation, guarded by scanHandler.
    ''' </summary>
    Private Sub frm2015_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        If scanHandler = False Then
            scanLib = BtScanLib.getInstance()

            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan

            scanHandler = True

            scanLib.Debug = False

            scanLib.Enable()
        End If

    End Sub

    ''' <summary>
    ''' Detaches and disables only when Activated attached the handler.
    ''' </summary>
    Private Sub frm2015_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If scanHandler Then
            RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
            scanLib.Disable()
        End If
    End Sub

#Region "HandHeld"
    ''' <summary>
    ''' Runs once per scan. fProcInput returns 0 when it has classified the input and set
    ''' mint2015status, and -1 when a database step failed or threw. The Select then turns the
    ''' status into feedback. Exceptions are swallowed here, so a bad scan does not end the form.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)

        Dim strReadData As String = result
        Dim intRet As Integer = 0
        Dim frmScan As New PartLabelForm

        Try

            ' Codes that fail fCheckCode are rejected before any lookup, and intRet 0 with INIT
            ' leaves nothing more to do.
            If fCheckCode(strReadData) = False Then
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                intRet = 0
                mint2015status = M2015_STATUS.INIT
            Else
                intRet = fProcInput(strReadData)
            End If

            If intRet = 0 Then
                Select Case mint2015status
                    Case M2015_STATUS.INIT
                    ' CANCEL and LOCMATCHED both hand control back to location scanning and close
                    ' the form.
                    Case M2015_STATUS.CANCEL
                        gintStatus = Status.LocationScan
                        Me.Close()
                        Return
                    Case M2015_STATUS.NA
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR2E30", "P*************************", strReadData)
                    Case M2015_STATUS.NOLOC
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        ' The location cases log the start location next to strLctnM. For NOLOC,
                        ' fCheckStock has just set strLctnM to the location on the stock record.
                        sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR2E35", gstrctP2000.strLctnStart, gstrctP2000.strLctnM)
                    Case M2015_STATUS.NOSTATUS7
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR2E37", gstrctP2000.strLctnStart, gstrctP2000.strLctnM)
                    Case M2015_STATUS.NOSTATUS3
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR2E38", gstrctP2000.strLctnStart, gstrctP2000.strLctnM)
                    Case M2015_STATUS.NOSTATUS5
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR2E39", gstrctP2000.strLctnStart, gstrctP2000.strLctnM)
                    ' Reached after the location label matched and every queued label was written,
                    ' or when nothing was queued.
                    Case M2015_STATUS.LOCMATCHED
                        gintStatus = Status.LocationScan
                        Me.Close()
                        Return
                    Case M2015_STATUS.LOCUNMATCHED
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR2E32", gstrctP2000.strLctnStart, gstrctP2000.strLctnM)
                    Case M2015_STATUS.SECOND
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    Case M2015_STATUS.PNOTEXIST
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

                        frmScan = New PartLabelForm
                        frmScan.pPartLabel = strReadData

                        frmScan.Show()
                        frmScan.Dispose()
                        Exit Sub

                    Case M2015_STATUS.SNOTEXIST
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    Case M2015_STATUS.DONE
                        ' Only this case refreshes the counters and part fields.
                        sUpdateScreen(strReadData)
                End Select
            Else
                ' A -1 from fProcInput means a database step failed or an exception was logged, so
                ' the user is sent back to the startup form.
                MessageBox.Show("Push 1        to return", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                MainModule._startupForm.Show()
                Exit Sub

            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Shows both counters and splits the label. Characters 2–11 pass through fstrDivision twice to
    ''' form the part display, 12–13 go to wfCL and 14 goes to wfZnc. Because Mid is 1-based, these
    ''' together cover characters 2–14, which fProcInput reads as the part.
    ''' </summary>
    Private Sub sUpdateScreen(ByVal buf As String)
        Dim strPart As String

        wfPut.Text = mintCnt
        wfPutTotal.Text = mintTotal

        strPart = fstrDivision(7, fstrDivision(4, Mid(buf, 2, 10)))

        wfPart.Text = strPart

        wfCL.Text = Mid(buf, 12, 2)
        wfZnc.Text = Mid(buf, 14, 1)

    End Sub
#End Region

    ''' <summary>
    ''' Classifies one scan and sets mint2015status, returning 0 once a status is set and -1 on a
    ''' database failure or logged exception. Text starting with T is a location, P, Z and D are
    ''' part labels, and anything else is NA.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim intRet As Integer

        ' Every Exit Function below therefore reports -1.
        fProcInput = -1

        Try
            ' RTrim lets a space-padded cancel code still match.
            If RTrim(pstrInput) = "OCCANCEL" Then
                mint2015status = M2015_STATUS.CANCEL
                Return 0
            End If

            If pstrInput.StartsWith("T") Then

                ' Location text starts at character 5. It is stored before the comparison so that
                ' the LOCUNMATCHED log shows what was scanned.
                gstrctP2000.strLctnM = Mid(pstrInput, 5)

                If gstrctP2000.strLctnStart = Mid(pstrInput, 5) Then
                    ' With nothing queued, a matching location simply ends the session.
                    If mintCnt = 0 Then
                        mint2015status = M2015_STATUS.LOCMATCHED
                        Return 0
                    Else

                        ' All queued labels are written between BeginConCurrent and End, and any
                        ' -1 calls Abort instead of End.
                        Transaction.BeginConCurrent()

                        For i As Integer = 0 To mintCnt - 1
                            ' fUpdateStock sets ZaikoStatus to 3, which fCheckStock later reports
                            ' as NOSTATUS3 if the same label is scanned again in a new session.
                            intRet = fUpdateStock(gstrScanItem(i))
                            If intRet = -1 Then
                                Transaction.Abort()
                                Exit Function
                            ElseIf intRet = -2 Then
                                Transaction.Abort()
                                Return 0
                            End If

                            ' Only P labels also get a pack plan update, and only a -1 from
                            ' fUpdatePP aborts the loop.
                            If Mid(gstrScanItem(i), 1, 1) = "P" Then
                                intRet = fUpdatePP(gstrScanItem(i))
                                If intRet = -1 Then
                                    Transaction.Abort()
                                    Exit Function
                                End If
                            End If

                        Next

                        ' Reached only after every queued label passed both updates.
                        Transaction.[End]()

                        mint2015status = M2015_STATUS.LOCMATCHED
                        Return 0
                    End If
                Else
                    ' The queue is left intact, so the correct location can still be scanned
                    ' afterwards.
                    mint2015status = M2015_STATUS.LOCUNMATCHED
                    Return 0
                End If

            ElseIf pstrInput.StartsWith("P") OrElse pstrInput.StartsWith("Z") OrElse pstrInput.StartsWith("D") Then

            Else
                mint2015status = M2015_STATUS.NA
                Return 0

            End If

            ' Hashtable returns Nothing for a missing key and CBool(Nothing) is False, so a label
            ' counts as a repeat only when it was added with True.
            If CBool(mhtScanPart.Item(pstrInput)) = True Then
                mint2015status = M2015_STATUS.SECOND
                Return 0
            End If

            ' Part labels must be exactly 25 characters. Mid from 20 to the end then takes the
            ' last six characters as the serial.
            If pstrInput.Length() = 25 Then
                gstrctP2000.strScanSerial = RTrim(Mid(pstrInput, 20))
            Else
                mint2015status = M2015_STATUS.NA
                Return 0

            End If

            ' Character 1 is the item id and characters 2–14 the part, which fBackDispItem
            ' converts to the code stored in STOCK.
            gstrctP2000.strScanItemID = RTrim(Mid(pstrInput, 1, 1))
            Dim strscanpart As String = RTrim(Mid(pstrInput, 2, 13))
            gstrctP2000.strPartScan = fBackDispItem(strscanpart, True)

            ' Each negative result from fCheckStock maps to its own status, except -1, which
            ' propagates as a database error.
            intRet = fCheckStock()
            If intRet = -1 Then
                Exit Function
            ElseIf intRet = -2 Then
                mint2015status = M2015_STATUS.SNOTEXIST
                Return 0
            ElseIf intRet = -3 Then
                mint2015status = M2015_STATUS.NOLOC
                Return 0
            ElseIf intRet = -4 Then
                mint2015status = M2015_STATUS.NOSTATUS3
                Return 0
            ElseIf intRet = -5 Then
                mint2015status = M2015_STATUS.NOSTATUS5
                Return 0
            ElseIf intRet = -6 Then
                mint2015status = M2015_STATUS.NOSTATUS7
                Return 0
            End If

            'PUT THE DATA IN COLLECTION
            ReDim Preserve gstrScanItem(mintCnt - 1)
            ' fCheckStock has already raised mintCnt, so the ReDim Preserve above grows the array
            ' to the new count. For example, the first accepted label makes mintCnt 1 and is
            ' stored at index 0.
            gstrScanItem(mintCnt - 1) = pstrInput

            ' Add would throw on a repeated key, which the SECOND check above prevents.
            mhtScanPart.Add(pstrInput, True)

            mint2015status = M2015_STATUS.DONE
            Return 0

        Catch ex As Exception
            ' The result stays -1, so the handler shows the DB Error message.
            sErrLog(gAppName, "fProcInput", ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Marks one queued label as stocked. The STOCKKEY00 key is rebuilt from the same session
    ''' fields fCheckStock used, then ZaikoStatus, date, the first four characters of the time, and
    ''' the user number are written. Returns 0 on success and -1 on failure or exception.
    ''' </summary>
    Private Function fUpdateStock(ByVal wstrInput As String) As Integer
        Dim i As Integer
        Dim intRet As Integer
        Dim wstrSerial As String
        Dim wstrDispItem As String

        Dim bufStockKey(7) As String
        Dim bufStockData(7) As String

        fUpdateStock = -1

        Try

            wstrSerial = Mid(wstrInput, 2, 13)

            wstrDispItem = fBackDispItem(wstrSerial, True)

            bufStockKey(0) = "PicsType"
            bufStockKey(1) = "Cstmid"
            bufStockKey(2) = "CstmCode"
            bufStockKey(3) = "CenterCode"
            bufStockKey(4) = "Bhk"
            bufStockKey(5) = "Itemid"
            bufStockKey(6) = "ItemCode"
            bufStockKey(7) = "SerialNo"

            bufStockData(0) = gstrctKDHT.strPackType
            bufStockData(1) = gstrctKDHT.strCstmid
            bufStockData(2) = gstrctKDHT.strCstmCode
            bufStockData(3) = gstrctP2000.strCenterCode
            bufStockData(4) = gstrctP2000.strBhk
            bufStockData(5) = Mid(wstrInput, 1, 1)
            bufStockData(6) = wstrDispItem
            ' Characters 20–25 are the serial, as in fProcInput.
            bufStockData(7) = Mid(wstrInput, 20, 6)

            gclsDB.Setcolumn = "ZaikoStatus,StockDate,StockTime,StockEmp"
            ' The values follow the order of Setcolumn: status 3, date, time, user.
            gclsDB.SetData = "3," & fgetDefaultDate("") & "," & Mid(fgetDefaultTime(""), 1, 4) & "," & gstrctKDHT.strUserNo
            intRet = gclsDB.fUpdRecords("STOCK", "STOCKKEY00", bufStockKey, bufStockData)
            If intRet = -1 Then
                Exit Function
            End If

            Return 0

        Catch ex As Exception
            sErrLog(gAppName, "fUpdateStock", ex.ToString())

        End Try

    End Function

    ''' <summary>
    ''' Moves the pack plan row for a P label to the start location. Returns 0 once the row is found
    ''' and updated, -2 when no matching row exists, and -1 when the open or update fails.
    ''' </summary>
    Private Function fUpdatePP(ByVal wstrInput As String) As Integer
        Dim intRet As Integer
        Dim wstrSerial As String
        Dim wstrItemCode As String
        Dim wstrWdate, wstrWtime As String

        Dim bufPackKey(9) As String
        Dim bufPackData(9) As String

        Try

            wstrSerial = Mid(wstrInput, 2, 13)

            wstrItemCode = fBackDispItem(wstrSerial, True)
            ' Set here, so later Exit Function paths report -1.
            fUpdatePP = -1

            'Read from the Pack-Plan file for updating the data(index KEY 07)

            bufPackKey(0) = "PicsType" : bufPackData(0) = gstrctKDHT.strPackType
            bufPackKey(1) = "Cstmid" : bufPackData(1) = gstrctKDHT.strCstmid
            bufPackKey(2) = "CstmCode" : bufPackData(2) = gstrctKDHT.strCstmCode
            bufPackKey(3) = "Bhk" : bufPackData(3) = gstrctP2000.strBhk
            bufPackKey(4) = "ItemID" : bufPackData(4) = Mid(wstrInput, 1, 1)
            bufPackKey(5) = "ItemCode" : bufPackData(5) = wstrItemCode
            bufPackKey(6) = "TempSerial" : bufPackData(6) = Mid(wstrInput, 20, 6)
            bufPackKey(7) = "SerialNo" : bufPackData(7) = Space(6)
            bufPackKey(8) = "Alratra" : bufPackData(8) = Space(13)
            bufPackKey(9) = "CaseNo" : bufPackData(9) = Space(7)

            ' The pack plan is looked up by the label's item id, part and serial as TempSerial.
            ' SerialNo, Alratra and CaseNo start blank and are filled from the record found, so the
            ' update key matches that record.
            intRet = gclsDB.fOpenRecord("PACKPLAN", "PACKPLANKEY07", "PACK1", bufPackKey, bufPackData, 9)
            ' The first seven key fields of the record must equal the lookup values after RTrim.
            ' Otherwise the result is -2, the same as result 9 (not found).
            If intRet = 0 Then
                With gclsDB.Records("PACK1")
                    If (RTrim(bufPackData(0)) = RTrim(CStr(.Item("PicsType"))) And _
                        RTrim(bufPackData(1)) = RTrim(CStr(.Item("Cstmid"))) And _
                        RTrim(bufPackData(2)) = RTrim(CStr(.Item("CstmCode"))) And _
                        RTrim(bufPackData(3)) = RTrim(CStr(.Item("Bhk"))) And _
                        RTrim(bufPackData(4)) = RTrim(CStr(.Item("ItemID"))) And _
                        RTrim(bufPackData(5)) = RTrim(CStr(.Item("ItemCode"))) And _
                        RTrim(bufPackData(6)) = RTrim(CStr(.Item("TempSerial")))) Then

                        If RTrim(bufPackData(5)) = RTrim(CStr(.Item("ItemCode"))) Then

                            bufPackData(7) = CStr(.Item("SerialNo"))
                            bufPackData(8) = CStr(.Item("Alratra"))
                            bufPackData(9) = CStr(.Item("CaseNo"))

                            wstrWdate = fgetDefaultDate("")
                            wstrWtime = fgetDefaultTime("").Substring(0, 4)

                            ' Status is compared as text. "30" passes and keeps its status, while
                            ' "10" or "20" fails and is set to "20". "3" would also pass because
                            ' it sorts after "20".
                            If RTrim(CStr(.Item("Status"))) > "20" Then
                                gclsDB.Setcolumn = "StockLctn,StockDate,StockTime,StockEmp"
                                gclsDB.SetData = gstrctP2000.strLctnStart & "," & wstrWdate & "," & wstrWtime & "," & gstrctKDHT.strUserNo
                            Else
                                gclsDB.Setcolumn = "Status,StockLctn,StockDate,StockTime,StockEmp"
                                gclsDB.SetData = "20," & gstrctP2000.strLctnStart & "," & wstrWdate & "," & wstrWtime & "," & gstrctKDHT.strUserNo
                            End If
                            intRet = gclsDB.fUpdRecords("PACKPLAN", "PACKPLANKEY07", bufPackKey, bufPackData)
                            If intRet = -1 Then
                                gclsDB.fCloseRecord("PACK1")
                                Exit Function
                            End If
                        End If

                    Else
                        fUpdatePP = -2
                        gclsDB.fCloseRecord("PACK1")
                        Exit Function
                    End If
                    gclsDB.fCloseRecord("PACK1")
                    fUpdatePP = 0
                End With
            ElseIf intRet = 9 Then
                ' Result 9 from fOpenRecord means no record was found.
                fUpdatePP = -2
                gclsDB.fCloseRecord("PACK1")
                Exit Function
            Else
                gclsDB.fCloseRecord("PACK1")
                Exit Function
            End If

            Exit Function

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Looks up the scanned label's STOCK row by its full STOCKKEY00 key. Results: 0 accepted, -2
    ''' no such row, -3 held at another location, -4/-5/-6 for ZaikoStatus 3/5/7, and -1 for a
    ''' database failure or exception. On acceptance it increments mintCnt, calling fChecknumber
    ''' first when this is the first label.
    ''' </summary>
    Private Function fCheckStock() As Integer
        Dim i As Integer
        Dim intRet As Integer
        Dim bufStockKey(7) As String
        Dim bufStockData(7) As String

        fCheckStock = -1

        Try

            'Prepare StockFile keys to check the Lctn
            bufStockKey(0) = "PicsType"
            bufStockKey(1) = "Cstmid"
            bufStockKey(2) = "CstmCode"
            bufStockKey(3) = "CenterCode"
            bufStockKey(4) = "Bhk"
            bufStockKey(5) = "Itemid"
            bufStockKey(6) = "ItemCode"
            bufStockKey(7) = "SerialNo"

            bufStockData(0) = gstrctKDHT.strPackType
            bufStockData(1) = gstrctKDHT.strCstmid
            bufStockData(2) = gstrctKDHT.strCstmCode
            bufStockData(3) = gstrctP2000.strCenterCode
            bufStockData(4) = gstrctP2000.strBhk
            bufStockData(5) = gstrctP2000.strScanItemID
            bufStockData(6) = gstrctP2000.strPartScan
            bufStockData(7) = gstrctP2000.strScanSerial

            intRet = gclsDB.fOpenRecord("STOCK", "STOCKKEY00", "STOCK1", bufStockKey, bufStockData, 9)
            If intRet = 0 Then
                With gclsDB.Records("STOCK1")
                    ' Every key field must equal the record after RTrim; otherwise the label is
                    ' treated as not in stock.
                    If RTrim(gstrctKDHT.strPackType) = RTrim(CStr(.Item("PicsType"))) And _
                        RTrim(gstrctKDHT.strCstmid) = RTrim(CStr(.Item("Cstmid"))) And _
                        RTrim(gstrctKDHT.strCstmCode) = RTrim(CStr(.Item("CstmCode"))) And _
                        RTrim(gstrctP2000.strCenterCode) = RTrim(CStr(.Item("CenterCode"))) And _
                        RTrim(gstrctP2000.strBhk) = RTrim(CStr(.Item("Bhk"))) And _
                        RTrim(gstrctP2000.strScanItemID) = RTrim(CStr(.Item("Itemid"))) And _
                        RTrim(gstrctP2000.strPartScan) = RTrim(CStr(.Item("ItemCode"))) And _
                        RTrim(gstrctP2000.strScanSerial) = RTrim(CStr(.Item("SerialNo"))) Then

                        If RTrim(CStr(.Item("ZaikoStatus"))) = "3" Then
                            gclsDB.fCloseRecord("STOCK1")
                            Return -4
                        ElseIf RTrim(CStr(.Item("ZaikoStatus"))) = "5" Then
                            gclsDB.fCloseRecord("STOCK1")
                            Return -5
                        ElseIf RTrim(CStr(.Item("ZaikoStatus"))) = "7" Then
                            gclsDB.fCloseRecord("STOCK1")
                            Return -6
                        Else 'The normal process

                            ' strLctnM takes the record's location before the comparison, so the
                            ' NOLOC log shows where the item is held.
                            gstrctP2000.strLctnM = RTrim(CStr(.Item("Location")))

                            If Not (RTrim(gstrctP2000.strLctnStart) = RTrim(CStr(.Item("Location")))) Then
                                gclsDB.fCloseRecord("STOCK1")
                                Return -3
                            End If

                        End If

                        ' The total is counted once per session, from the first accepted label's
                        ' item id and part.
                        If mintCnt = 0 Then
                            fChecknumber()
                        End If

                        mintCnt += 1

                    Else
                        gclsDB.fCloseRecord("STOCK1")
                        Return -2
                    End If
                End With

                gclsDB.fCloseRecord("STOCK1")
                fCheckStock = 0
            ElseIf intRet = 9 Then
                ' Result 9 means no record, reported the same as a mismatch.
                gclsDB.fCloseRecord("STOCK1")
                Return -2
            Else
                gclsDB.fCloseRecord("STOCK1")
                Exit Function
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fCheckStock", ex.ToString())
        End Try

    End Function

    ''' <summary>
    ''' Adds to mintTotal the STOCK rows with ZaikoStatus 0 at the start location for the scanned
    ''' item id and part. For a P label, it repeats the count with item id Z for the same part, so
    ''' both feed one total. fCheckStock ignores its result.
    ''' </summary>
    Private Function fChecknumber() As Integer

        Dim j As Integer
        Dim intRet As Integer
        Dim bufStockKey(7) As String
        Dim bufStockData(7) As String

        Dim bufStockKey2(9) As String
        Dim bufStockData2(9) As String

        Try

            bufStockKey2(0) = "PicsType"
            bufStockKey2(1) = "Cstmid"
            bufStockKey2(2) = "CstmCode"
            bufStockKey2(3) = "CenterCode"
            bufStockKey2(4) = "Bhk"
            bufStockKey2(5) = "Location"
            bufStockKey2(6) = "Itemid"
            bufStockKey2(7) = "ItemCode"
            bufStockKey2(8) = "Qty"
            bufStockKey2(9) = "SerialNo"

            bufStockData2(0) = gstrctKDHT.strPackType
            bufStockData2(1) = gstrctKDHT.strCstmid
            bufStockData2(2) = gstrctKDHT.strCstmCode
            bufStockData2(3) = gstrctP2000.strCenterCode
            bufStockData2(4) = gstrctP2000.strBhk
            bufStockData2(5) = gstrctP2000.strLctnStart
            bufStockData2(6) = gstrctP2000.strScanItemID
            bufStockData2(7) = gstrctP2000.strPartScan
            ' Qty and SerialNo are the trailing STOCKKEY01 fields and are left blank, because the
            ' loop below compares only the leading fields.
            bufStockData2(8) = Space(5)     ' Qty
            bufStockData2(9) = Space(6)     ' Serial No

            intRet = gclsDB.fOpenRecord("STOCK", "STOCKKEY01", "STOCK2", _
                                        bufStockKey2, bufStockData2, 9)
            If intRet = 0 Then
                With gclsDB.Records("STOCK2")
                    ' Reads forward with GetNext while the leading fields still match, stopping at
                    ' the first row that differs or when Read returns 9.
                    Do
                        If RTrim(gstrctKDHT.strPackType) = RTrim(CStr(.Item("PicsType"))) And _
                            RTrim(gstrctKDHT.strCstmid) = RTrim(CStr(.Item("Cstmid"))) And _
                            RTrim(gstrctKDHT.strCstmCode) = RTrim(CStr(.Item("CstmCode"))) And _
                            RTrim(gstrctP2000.strCenterCode) = RTrim(CStr(.Item("CenterCode"))) And _
                            RTrim(gstrctP2000.strBhk) = RTrim(CStr(.Item("Bhk"))) And _
                            RTrim(gstrctP2000.strLctnStart) = RTrim(CStr(.Item("Location"))) And _
                            RTrim(gstrctP2000.strScanItemID) = RTrim(CStr(.Item("Itemid"))) And _
                            RTrim(gstrctP2000.strPartScan) = RTrim(CStr(.Item("ItemCode"))) Then

                            'If the "ZaikoStatus"-->0, count Qty of records which have the matched Lctn
                            If "0" = RTrim(CStr(.Item("ZaikoStatus"))) Then
                                mintTotal += 1
                            End If

                            intRet = .Read(Operation.GetNext)
                            If intRet = 9 Then
                                Exit Do
                            End If

                        Else
                            Exit Do
                        End If
                    Loop
                End With
            ElseIf intRet = 9 Then
                ' Finding no rows for the scanned item id still lets the Z count run.
                GoTo GoSerial
            Else
                gclsDB.fCloseRecord("STOCK2")
                Exit Function
            End If

GoSerial:
            ' bufStockData2(6) holds the scanned item id from fProcInput.
            If bufStockData2(6) = "P" Then
                'Scanned item is serial part then check zerial part
                gclsDB.fCloseRecord("STOCK2")
                ' Reuses the same key buffer with only the item id changed, so the second lookup
                ' covers the same location and part.
                bufStockData2(6) = "Z"
                intRet = gclsDB.fOpenRecord("STOCK", "STOCKKEY01", "STOCK2", _
                                            bufStockKey2, bufStockData2, 9)
                If intRet = 0 Then
                    With gclsDB.Records("STOCK2")
                        Do
                            If RTrim(gstrctKDHT.strPackType) = RTrim(CStr(.Item("PicsType"))) And _
                                RTrim(gstrctKDHT.strCstmid) = RTrim(CStr(.Item("Cstmid"))) And _
                                RTrim(gstrctKDHT.strCstmCode) = RTrim(CStr(.Item("CstmCode"))) And _
                                RTrim(gstrctP2000.strCenterCode) = RTrim(CStr(.Item("CenterCode"))) And _
                                RTrim(gstrctP2000.strBhk) = RTrim(CStr(.Item("Bhk"))) And _
                                RTrim(gstrctP2000.strLctnStart) = RTrim(CStr(.Item("Location"))) And _
                                "Z" = RTrim(CStr(.Item("Itemid"))) And _
                                RTrim(gstrctP2000.strPartScan) = RTrim(CStr(.Item("ItemCode"))) Then

                                'If the "ZaikoStatus"-->0, count Qty of records which have the matched Lctn
                                If "0" = RTrim(CStr(.Item("ZaikoStatus"))) Then
                                    mintTotal += 1
                                End If

                                intRet = .Read(Operation.GetNext)
                                If intRet = 9 Then
                                    Exit Do
                                End If

                            Else
                                Exit Do
                            End If
                        Loop
                    End With
                ElseIf intRet = 9 Then
                    GoTo GSkip
                Else
                    gclsDB.fCloseRecord("STOCK2")
                    Exit Function
                End If
            End If

GSkip:

            ' Both paths arrive here, so STOCK2 is closed once at the end.
            gclsDB.fCloseRecord("STOCK2")
            fChecknumber = 0

        Catch ex As Exception
            sErrLog(gAppName, "fCheckStock", ex.ToString())

        End Try

    End Function

    ''' <summary>
    ''' Publishes the form through Instance as soon as it loads.
    ''' </summary>
    Private Sub frm2015_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Instance = Me

    End Sub
End Class

' Runs a handheld pallet-loading screen. Each barcode from the scanner event is checked, then
' classified by fProcInput into an M1015_STATUS outcome held in mint1015status. The scan handler
' then beeps NG, writes a log, or writes a step code to gintStatus and closes the form. Scanning
' starts only when the form is first activated. Except for shutdown, every path that closes the
' form first detaches the handler and disables the scanner. For case barcodes the code polls the
' plan, then either stamps unassigned PACKAP rows with the current carry-out section or calls
' fMakePackAP, and finally records the search key through fUpdateHTCTRL4PL.
Imports CaseInfo.modConst
Imports CaseInfo.modPublicPL010
Imports CaseInfo.modPublic
Imports CaseInfo.modConstKDPL
Imports CaseInfo.modPublicKDPL
Imports CaseInfo.modConstHT
Imports CaseInfo.modPublicHT
Imports CaseInfo.modConstMakeAP
Imports CaseInfo.modPublicMakeAP


Public Class PaletteScanForm

    ''' <summary>
    ''' Scanner singleton fetched in the Activated handler; it is Nothing until then, so the F2 path
    ''' relies on the form having been activated.
    ''' </summary>
    Private btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Set once the scan handler is attached, so repeated Activated events do not subscribe OnScan
    ''' again and deliver each scan twice.
    ''' </summary>
    Private scanHandler As Boolean = False

    ''' <summary>
    ''' Rows from the last PACKAP query, each a map from column name to value; only
    ''' fUpdCryOutSection reads it.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count from the last UPDATE; zero means the row just selected was not updated.
    ''' </summary>
    Private affected_rows As Int32

    ''' <summary>
    ''' Outcome of the last fProcInput call as an M1015_STATUS value; btScanLib_OnScan reads it
    ''' right after that call to choose a beep, a log entry or closing the form.
    ''' </summary>
    Public mint1015status As Int32

    ''' <summary>
    ''' Outcomes a scan can produce. PRINT has no case in the scan handler and the CHKEND case is
    ''' empty, so both leave the form open with no sound.
    ''' </summary>
    Enum M1015_STATUS
        INIT
        MENUBACK
        NOTA
        NOT31
        DIFPLAN
        DONE
        PCSCAN
        RDYPRT
        PRINT
        PRTNOW
        CHKEND
        PKGEND
        CheckBegin
        SHUTDOWN
        PALTOVER
    End Enum

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only F2 acts: it leaves with step code 29, the same code a shutdown scan uses, after
    ''' detaching the scanner so no later scan reaches a closed form. Return and F1 are caught but
    ''' do nothing.
    ''' </summary>
    Private Sub PaletteScanForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode.ToString
            Case "Return"

            Case "F1"

            Case "F2"
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 29
                Me.Close()

        End Select
    End Sub

    Private Sub PaletteScanForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' A screen 240 pixels wide is treated as QVGA, so the VGA layout is scaled down before
        ' anything is shown.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Dim cntRec As Integer = 0

        Try
            ' Starts in INIT; every fProcInput path that returns 0 overwrites it before the scan
            ' handler reads it.
            mint1015status = M1015_STATUS.INIT

            '画面の初期化
            sDisp1015()

            Call sMain()

        Catch ex As Exception
            Call sErrLog(gAppName, "PaletteScanForm_Load", ex.ToString)
        End Try

    End Sub

    Private Sub sDisp1015()

        ' Shows the logged-in user name from the shared gstrctKDHT structure.
        Me.wfName.Text = gstrctKDHT.strUserName


    End Sub

    ''' <summary>
    ''' Runs once per scan. A code rejected by fCheckCode only beeps NG and leaves the status
    ''' unchanged. Otherwise the text, with trailing spaces trimmed, goes to fProcInput. A nonzero
    ''' return shows a DB Error box and the status is not read, since fProcInput may have exited
    ''' before setting it.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim intRet As Int32
        Dim strInput As String

        strInput = result
        'チェックデータ
        If Not fCheckCode(strInput) Then     'KS-001 スキャンチェック追加
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

        Else   ' 通常フロー　KS-001スキャンチェック追加
            intRet = fProcInput(RTrim(strInput))
            If intRet = 0 Then

                ' Step codes written to gintStatus: INIT 3, MENUBACK 2, DONE 4, PCSCAN 5,
                ' CheckBegin 22, RDYPRT 17, SHUTDOWN 29. Error outcomes beep NG and keep the form
                ' open for the next scan.
                Select Case mint1015status
                    ' After a case scan, INIT means the plan had not been made while the link flag
                    ' was on, so the form closes with code 3 and no pallet is built.
                    Case M1015_STATUS.INIT

                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 3
                        Me.Close()
                        Exit Sub
                    Case M1015_STATUS.MENUBACK

                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 2
                        Me.Close()
                        Exit Sub
                    Case M1015_STATUS.PALTOVER
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

                    Case M1015_STATUS.PKGEND
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

                    Case M1015_STATUS.CHKEND

                    Case M1015_STATUS.PRTNOW
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

                    Case M1015_STATUS.NOT31
                        ' NOT31 and NOTA share log code KDPL1E15 with the raw scanned text;
                        ' DIFPLAN below uses KDPL1E17.
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        ' KS-010　ログ出力
                        Call sOutputLog(gstrctPicsIni.strOutput_KDPL, "KDPL1E15", "A********************************", strInput)
                    Case M1015_STATUS.NOTA
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        Call sOutputLog(gstrctPicsIni.strOutput_KDPL, "KDPL1E15", "A********************************", strInput)
                    Case M1015_STATUS.DIFPLAN
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        Call sOutputLog(gstrctPicsIni.strOutput_KDPL, "KDPL1E17", "A********************************", strInput)
                    Case M1015_STATUS.DONE
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()

                        gintStatus = 4
                        Me.Close()
                        Exit Sub
                    Case M1015_STATUS.PCSCAN
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()

                        gintStatus = 5
                        Me.Close()
                        Exit Sub
                    Case M1015_STATUS.CheckBegin
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()

                        gintStatus = 22
                        Me.Close()
                        Exit Sub
                    Case M1015_STATUS.RDYPRT
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()

                        gintStatus = 17
                        Me.Close()
                        Exit Sub
                    ' fProcInput has already written the END_PC command file for this case, so
                    ' here the form only records 29 and closes.
                    Case M1015_STATUS.SHUTDOWN
                        gintStatus = 29
                        Me.Close()
                        Exit Sub
                End Select


            Else
                ' Reached whenever fProcInput returns nonzero, whether from a database step or a
                ' caught exception.
                MessageBox.Show("    Push 1", "DB Error", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                    MessageBoxDefaultButton.Button1)
            End If
        End If

    End Sub
    Sub sMain()

    End Sub

    ''' <summary>
    ''' Classifies one trimmed scan and does the database work it implies. Returns 0 when
    ''' mint1015status holds a valid outcome, and -1 when a step fails or throws; exceptions are
    ''' logged. Menu, print and shutdown codes are matched as whole strings before any barcode
    ''' check.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Int32

        Dim strField(0) As String
        Dim strValue(0) As String

        Dim intRet As Int32
        Dim intCount As Int32

        Dim strWork As String
        Dim intRetCd As Int32
        Dim intRec As Int32

        Dim sts As STRCT_PACKAP_DATA()
        Dim alratraSts As STRCT_KEY_SPM2
        Dim strReadKey As String


        ' The result defaults to failure, so every Exit Function that does not set 0 first reports
        ' -1.
        fProcInput = -1
        Try

            Select Case pstrInput
                Case "OCMENUBACK"
                    mint1015status = M1015_STATUS.MENUBACK
                    fProcInput = 0
                    Exit Function
                Case "OCAPRINT"
                    mint1015status = M1015_STATUS.PRINT
                    fProcInput = 0
                    Exit Function
                Case "OCSHUTDOWN"
                    mint1015status = M1015_STATUS.SHUTDOWN
                    fProcInput = 0
                    ' Shutdown also writes an END_PC command file. Command names in this file are
                    ' space-padded to ten characters, and their arguments to twenty.
                    fMakeCommandFile("END_PC    ", "")
                    Exit Function
                Case Else
                    ' Only codes starting with A or L of exactly 31 characters go on. For example,
                    ' an A code of 30 characters gives NOT31, and a code starting with B gives
                    ' NOTA. Both return 0, so the scan handler beeps and logs rather than showing
                    ' a DB error.
                    If pstrInput.StartsWith("A") OrElse pstrInput.StartsWith("L") Then
                        ' "A" 受領書、 "L"　パレット再発行バーコードのとき Jan/21/2013

                        If pstrInput.Length <> 31 Then
                            mint1015status = M1015_STATUS.NOT31
                            fProcInput = 0
                            Exit Function
                        End If
                    Else
                        mint1015status = M1015_STATUS.NOTA
                        fProcInput = 0
                        Exit Function
                    End If

                    '   "A"の場合、梱包データを読み取る。
                    Call sDecodeScanData2AlratraCase(gstrctAlratraCase, pstrInput)
                    ' Mid$ from position 2 drops only the prefix, leaving the 30 characters that
                    ' later become the search key for fUpdateHTCTRL4PL.
                    gstrctAlratraCase.KeyData = Mid$(pstrInput, 2)

                    '   次工程はパレットに積付
                    Do
                        ' Polls the plan for this case; each result either ends the loop with a
                        ' status or returns. Result 1 waits two seconds and asks again, so the
                        ' screen blocks while the plan stays in that state.
                        intRet = fSearchPlan(alratraSts, 0)
                        If intRet = -1 Then      ' Error
                            Exit Function
                        ElseIf intRet = 1 Then
                            System.Threading.Thread.Sleep(2000)
                        ElseIf intRet = 2 Then
                            ' 指示が完了している。
                            mint1015status = M1015_STATUS.CheckBegin
                            ' Result 2 returns at once and skips the control-table update below.
                            ' Results 4, 30 and 5 only leave the loop, so they still record the
                            ' search key.
                            fProcInput = 0
                            Exit Function
                        ElseIf intRet = 4 Then      ' 指示が存在しない。
                            mint1015status = M1015_STATUS.RDYPRT
                            Exit Do
                        ElseIf intRet = 30 Then
                            mint1015status = M1015_STATUS.PRTNOW
                            Exit Do
                        ElseIf intRet = 5 Then      ' 子ビン指示 Jan2013HT
                            mint1015status = M1015_STATUS.PKGEND
                            Exit Do
                        ElseIf intRet = 3 Then
                            ' "CarryOutSection" is defined.
                            gstrctPLDispHead.initialize()
                            ' Result 3 clears both display structures before fUpdCryOutSection
                            ' adds its counts into them.
                            gstrctPLDispData.initialize()

                            '   HandyON時で
                            If gstrctKDHT.bLinkFlag = True Then
                                ' With the link flag on, first try to stamp unassigned PACKAP rows
                                ' with this section. A result of 1 raises the pallet quantity,
                                ' saves plan step 3 and starts the pallet display. A result of 0
                                ' falls through to the PackAP search below.
                                intRet = fUpdCryOutSection()
                                If intRet = -1 Then      ' Error
                                    Exit Function
                                ElseIf intRet = 1 Then
                                    intRet = fUpdPaletteQty(1)
                                    mint1015status = M1015_STATUS.DONE
                                    If fSetPlan("3", "", 1) = -1 Then
                                        Exit Function
                                    End If
                                    fMakeCommandFile("DISP_PAL  ", "START_PAL           ")
                                    sBeepSound(BEEP_TYPE.B, BEEP_SELECTION.NG)
                                    Exit Do
                                End If
                            End If

                            ' PackAPから未完了データを取り出す。
                            intRet = fSearchPackAP3("1")
                            ' Reached when the link flag is off or no row was stamped. Results 0
                            ' and 1 both lead to PCSCAN; any other value returns -1.
                            If intRet = 1 OrElse intRet = 0 Then
                                mint1015status = M1015_STATUS.PCSCAN
                                fMakeCommandFile("DISP_PAL  ", "START_PAL           ")
                                Exit Do
                            ElseIf intRet <> 0 Then
                                Exit Function
                            End If
                        ElseIf intRet = 0 Then      ' 指示が未作成
                            ' Result 0 with the link flag on: a CANNOT_PALETTE voice command is
                            ' queued, and INIT makes the scan handler close with code 3. This exit
                            ' still reaches the control-table update after the loop.
                            If gstrctKDHT.bLinkFlag = True Then
                                fMakeCommandFile("SET_VOICE ", "CANNOT_PALETTE      ")
                                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                                mint1015status = M1015_STATUS.INIT
                                Exit Do
                            End If
                            '   Palette QTY must be over 1.
                            intRet = fUpdPaletteQty(1)
                            ' fUpdPaletteQty returns -1 on a database error and 0 when the
                            ' quantity cannot rise. The 0 case maps to PALTOVER and returns
                            ' success, so the handler beeps NG; only other values continue.
                            If intRet = -1 Then
                                MessageBox.Show("    Push 1", "DB Error", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                    MessageBoxDefaultButton.Button1)
                                Exit Function
                            ElseIf intRet = 0 Then
                                mint1015status = M1015_STATUS.PALTOVER
                                fProcInput = 0
                                Exit Function
                            End If

                            ' Plan step 1 is saved before fMakePackAP runs, so a later failure
                            ' there leaves step 1 recorded.
                            If fSetPlan("1", "", 1) = -1 Then
                                Exit Function
                            End If

                            ' 梱包先検索
                            gstrctPLDispHead.initialize()
                            gstrctPLDispData.initialize()
                            intRet = fMakePackAP(alratraSts)
                            ' fMakePackAP results -1 and 0 both count as failure, and -2 maps to
                            ' DIFPLAN; any other value is taken as success and ends with DONE.
                            If intRet = -1 OrElse intRet = 0 Then      ' Error
                                Exit Function
                            ElseIf intRet = -2 Then
                                mint1015status = M1015_STATUS.DIFPLAN
                                fProcInput = 0
                                Exit Function
                            End If
                            mint1015status = M1015_STATUS.DONE
                            fMakeCommandFile("DISP_PAL  ", "START_PAL           ")

                            '   音声LOGIC 14APR2017
                            sBeepSound(BEEP_TYPE.B, BEEP_SELECTION.NG)
                            Exit Do
                        End If
                    Loop

                    ' Every outcome that leaves the loop (INIT, RDYPRT, PRTNOW, PKGEND, DONE,
                    ' PCSCAN) records the case key in the control table. A database error here
                    ' turns the whole scan into -1 even though the status was already set.
                    gstrctKDPL.strSearchKey = gstrctAlratraCase.KeyData
                    intRetCd = fUpdateHTCTRL4PL()
                    If intRetCd = -1 Then
                        MessageBox.Show("    Push 1", "DB Error", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                            MessageBoxDefaultButton.Button1)
                        Exit Function
                    End If
            End Select

            fProcInput = 0

        Catch ex As Exception
            Call sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal, e.g. a'b becomes a''b.
    ''' Every value placed in the WHERE and SET clauses in this file goes through it.
    ''' </summary>
    Private Function fSqlText(ByVal pstrValue As String) As String
        Return Replace(pstrValue, "'", "''")
    End Function

    ''' <summary>
    ''' Gives unassigned PACKAP rows of this case the current section. Returns -1 if no row matches
    ''' the key, an update touches nothing, saving the plan fails, or anything throws.
    ''' </summary>
    Private Function fUpdCryOutSection() As Int32

        Dim strField(6) As String
        Dim strValue(6) As String
        Dim strCriteria As String

        Dim intCnt As Int32
        intCnt = -1
        fUpdCryOutSection = 0
        ' Initial key: pallet ID A, an item group made of the case number followed by its date,
        ' and space-filled item fields. The space widths 1, 30, 1, 30 and 6 are compared
        ' literally.
        strField(0) = "PaletteID" : strValue(0) = "A"
        strField(1) = "ItemGr" : strValue(1) = gstrctAlratraCase.AlratraCaseNo & gstrctAlratraCase.YYYYMMDD
        strField(2) = "ItemID" : strValue(2) = Space(1)
        strField(3) = "ItemCode" : strValue(3) = Space(30)
        strField(4) = "ItemInID" : strValue(4) = Space(1)
        strField(5) = "ItemInCode" : strValue(5) = Space(30)
        strField(6) = "TempSerial" : strValue(6) = Space(6)

        ' Reset so the Finally block adds only this call's updates to intNumOfScan.
        gstrctPLDispHead.intNumOfPkg = 0

        Try

            Try
                strCriteria = ""
                strCriteria = strField(0) & " = '" & fSqlText(strValue(0)) & "'"
                strCriteria = strCriteria & " and " & strField(1) & " = '" & fSqlText(strValue(1)) & "'"
                strCriteria = strCriteria & " and " & strField(2) & " = '" & fSqlText(strValue(2)) & "'"
                strCriteria = strCriteria & " and " & strField(3) & " = '" & fSqlText(strValue(3)) & "'"
                strCriteria = strCriteria & " and " & strField(4) & " = '" & fSqlText(strValue(4)) & "'"
                strCriteria = strCriteria & " and " & strField(5) & " = '" & fSqlText(strValue(5)) & "'"
                strCriteria = strCriteria & " and " & strField(6) & " = '" & fSqlText(strValue(6)) & "'"

                tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " & strCriteria)

                Dim row As New Dictionary(Of String, String)
                Dim PaletteID As String = ""
                Dim ItemGr As String = ""
                Dim CarryOutSection As String = ""
                Dim ItemID As String = ""
                Dim ItemCode As String = ""
                Dim ItemInID As String = ""
                Dim ItemInCode As String = ""
                Dim TempSerial As String = ""

                Dim rec As Int32 = 0
                Dim objVal As String

                ' An empty result returns -1 rather than 0, so the caller treats it as an error,
                ' not as nothing to stamp.
                If tmpStr.Count > 0 Then
                    Try
                        Do While True
                            ' Walks rows in query order and stops at the first row whose pallet ID
                            ' or item group differs, or after the last row.
                            row = tmpStr(rec)
                            objVal = Nothing

                            If row.TryGetValue("PaletteID", objVal) Then PaletteID = RTrim(objVal)
                            If row.TryGetValue("ItemGr", objVal) Then ItemGr = RTrim(objVal)
                            If row.TryGetValue("CarryOutSection", objVal) Then CarryOutSection = RTrim(objVal)
                            If row.TryGetValue("ItemID", objVal) Then ItemID = RTrim(objVal)
                            If row.TryGetValue("ItemCode", objVal) Then ItemCode = RTrim(objVal)
                            If row.TryGetValue("ItemInID", objVal) Then ItemInID = RTrim(objVal)
                            If row.TryGetValue("ItemInCode", objVal) Then ItemInCode = RTrim(objVal)
                            If row.TryGetValue("TempSerial", objVal) Then TempSerial = RTrim(objVal)

                            If RTrim(PaletteID) = "A" AndAlso RTrim(ItemGr) = strValue(1) Then
                                ' Only rows whose section is blank or the eight-character ?
                                ' placeholder are updated; rows that already hold a section are
                                ' left alone and not counted.
                                If RTrim(CarryOutSection) = "????????" OrElse RTrim(CarryOutSection) = "" Then
                                    ' The second WHERE uses this row's own trimmed key values, so
                                    ' the UPDATE targets that row rather than the whole group.
                                    strValue(2) = RTrim(ItemID)
                                    strValue(3) = RTrim(ItemCode)
                                    strValue(4) = RTrim(ItemInID)
                                    strValue(5) = RTrim(ItemInCode)
                                    strValue(6) = RTrim(TempSerial)
                                    strCriteria = ""
                                    strCriteria = strField(0) & " = '" & fSqlText(strValue(0)) & "'"
                                    strCriteria = strCriteria & " and " & strField(1) & " = '" & fSqlText(strValue(1)) & "'"
                                    strCriteria = strCriteria & " and " & strField(2) & " = '" & fSqlText(strValue(2)) & "'"
                                    strCriteria = strCriteria & " and " & strField(3) & " = '" & fSqlText(strValue(3)) & "'"
                                    strCriteria = strCriteria & " and " & strField(4) & " = '" & fSqlText(strValue(4)) & "'"
                                    strCriteria = strCriteria & " and " & strField(5) & " = '" & fSqlText(strValue(5)) & "'"
                                    strCriteria = strCriteria & " and " & strField(6) & " = '" & fSqlText(strValue(6)) & "'"

                                    affected_rows = dbClient.Execute("UPDATE PACKAP SET CarryOutSectionId='" & _
                                                fSqlText(gstrctKDPL.strSectionID) & "' , CarryOutSection='" & fSqlText(gstrctKDPL.strSection) & "'" & " WHERE " & _
                                                strCriteria)
                                    ' A zero count returns -1 at once. Rows already updated
                                    ' earlier in this call stay updated, and the Finally block
                                    ' still adds them to the scan total.
                                    If affected_rows = 0 Then
                                        Return -1
                                    End If

                                    gstrctPLDispHead.intNumOfPkg = gstrctPLDispHead.intNumOfPkg + 1

                                    ' The result becomes 1 only when at least one row was updated.
                                    ' If rows match but all already have a section (the pallet was
                                    ' taken before), it stays 0 and the caller goes on to the cartons.
                                    fUpdCryOutSection = 1
                                End If
                            Else
                                Exit Do
                            End If
                            rec = rec + 1
                            If tmpStr.Count = rec Then
                                Exit Do
                            End If
                        Loop
                        ' The update count goes to plan step 3 as four zero-padded digits, e.g. 3
                        ' rows gives 0003. The flag here is 0, while the caller passes 1 with an
                        ' empty count.
                        If fUpdCryOutSection = 1 AndAlso fSetPlan("3", CStr(gstrctPLDispHead.intNumOfPkg).PadLeft(4, "0"c), 0) = -1 Then
                            fUpdCryOutSection = -1
                        End If

                    Catch ex As Exception
                        fUpdCryOutSection = -1
                        ' Rethrown so the outer Catch logs it; the result stays -1.
                        Throw ex

                    Finally

                    End Try


                Else
                    fUpdCryOutSection = -1
                End If
            Catch ex As Exception
                fUpdCryOutSection = -1
                Call sErrLog(gAppName, "fUpdCryOutSection", ex.ToString)
            End Try

        Finally
            ' Runs on every exit, including the early Return and errors. The scan total grows by
            ' the rows updated in this call, the check count restarts at 0, and the total count
            ' mirrors the scan total.
            gstrctPLDispHead.intNumOfScan = gstrctPLDispHead.intNumOfScan + gstrctPLDispHead.intNumOfPkg
            gstrctPLDispData.intCheckCnt = 0      'Added Jan/2013
            gstrctPLDispData.intTotalCnt = gstrctPLDispHead.intNumOfScan      'Added Jan/2013


        End Try

    End Function

    ''' <summary>
    ''' Attaches the scanner only on the first activation; later activations, such as after a
    ''' message box closes, keep the existing subscription.
    ''' </summary>
    Private Sub PaletteScanForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If scanHandler = False Then

            btScanLib = BtScan2.BtScanLib.getInstance()

            'handlerの設定
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            'デバッグモードの設定
            btScanLib.Debug = False
            'スキャン開始(スキャナー可動状態とする)
            btScanLib.Enable()
        End If
    End Sub

End Class

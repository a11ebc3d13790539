' Handles barcode scans that close out a move: a scanned K code names a MoveNo, its MOVEJ rows are
' looked up, and unless one is already past status 30 every row is stamped with status 50 and the
' end employee, date and time. Each scan flows OnScan → wfBarcodeMain → wfCheckBarcode →
' wfProcInput, whose branches set mintStatus. wsSetNextStatus then reads mintStatus to either wait
' for another scan or close the form with a gintStatus for the caller. The rows found by
' wfGetDataParam are held in gstructHtData.SUB_ITEM/ITEM_COUNT until wfSetDataMain writes them, so
' the lookup must run before the update. The scan handler is attached on first activation and is
' detached, with the scanner disabled, on the F2, menu-back, cancel and done exits.
Option Strict Off
Option Explicit On

Imports BtrieveDbClient

Public Class frmPMMV2010
    'カメラ呼び出し用
    Private btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Guards frmPMMV2010_Activated so OnScan is attached and the scanner enabled only once;
    ''' Activated fires again each time the form regains focus, and a second AddHandler would run
    ''' every scan twice.
    ''' </summary>
    Private scanHandler As Boolean = False

    ''' <summary>
    ''' Rows returned by the MOVEJ lookup in wfExistData, one dictionary per row keyed by column
    ''' name; tmpStr_wstrTblKey is set to the same list, and that is the one wfGetDataParam walks.
    ''' </summary>
    Dim tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count from the last UPDATE in wfSetDataSub; zero there means no row matched the key and
    ''' that item is reported as failed.
    ''' </summary>
    Dim affected_rows As Integer
    Public tmpStr_wstrTblKey As List(Of Dictionary(Of String, String))

    ''' <summary>
    ''' Outcome of the current scan: wfProcInput and its helpers set it and wsSetNextStatus reads
    ''' it; wfCheckDataMain resets it to INIT before each lookup so a state left by an earlier scan
    ''' does not carry over.
    ''' </summary>
    Private mintStatus As M_STATUS

    Private Enum M_STATUS
        INIT = 0
        MENUBACK
        CANCEL
        ID_ERROR
        LENGTH_ERROR
        SCANED
        NOTEXIST
        DONE
    End Enum

    ''' <summary>
    ''' Only F2 acts: it detaches and disables the scanner before closing with QUIT, so no scan
    ''' event reaches a closed form. Return and F1 fall through with no action.
    ''' </summary>
    Private Sub frmPMMV2010_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim strKey As String = e.KeyCode.ToString
        Select Case strKey
            Case "Return"
            Case "F1"
                'OK
            Case "F2"
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = G_ENUM_STATUS.QUIT
                Me.Close()
            Case Else

        End Select
    End Sub


    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' On a 240-pixel-wide screen the form's layout is passed through resolution.VGAtoQVGA
        ' before anything is shown.
        If (Screen.PrimaryScreen.Bounds.Width = 240) Then
            resolution.VGAtoQVGA(Me)
        End If

        gstrFuncName = "frm_Load"

        Try

            Me.mintStatus = M_STATUS.INIT

            ' gstructHtData is initialised from the incoming gintStatus before wsDisp reads
            ' TotalScan from it, so this order must stay.
            gstructHtData.Initialize(gintStatus)

            wsDisp()
            wsMain()

        Catch ex As Exception
            gintStatus = G_ENUM_STATUS.QUIT
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, _
                            "Warp Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)

            Me.Close()
            Exit Sub
        End Try

    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)

        wfBarcodeMain(result)

    End Sub

    Public Sub wsMain()

    End Sub

    Private Sub wsDisp()

        Dim strDispData As String = ""

        ' TotalScan is padded on the left to two characters, e.g. 7 shows as " 7"; three-digit
        ' counts are not cut. The label is filled only here, at load.
        wfCount.Text = gstructHtData.TotalScan.ToString.PadLeft(2)
        wfName.Text = clsPublicHT.PPHT_STR.strUserName

        Exit Sub
    End Sub

    ''' <summary>
    ''' Turns mintStatus into the form's next step. MENUBACK and CANCEL both hand back NAME and DONE
    ''' hands back MOVE_END, each after detaching and disabling the scanner. ID_ERROR, NOTEXIST,
    ''' SCANED and INIT leave the form open for another scan.
    ''' </summary>
    Private Sub wsSetNextStatus()

        gstrFuncName = "wsSetNextStatus"

        Try

            Select Case Me.mintStatus

                ' Besides the start state, INIT arrives here when the rows were found but
                ' wfSetDataMain could not update them all, so the same code can be scanned again.
                Case M_STATUS.INIT

                Case M_STATUS.MENUBACK

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = G_ENUM_STATUS.NAME
                    Me.Close()
                    Exit Sub

                Case M_STATUS.CANCEL

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = G_ENUM_STATUS.NAME
                    Me.Close()
                    Exit Sub

                Case M_STATUS.ID_ERROR

                    '続行
                    Exit Sub

                Case M_STATUS.NOTEXIST

                    '続行
                    Exit Sub

                Case M_STATUS.SCANED

                    '続行
                    Exit Sub

                ' Reached only after every collected row was updated and TotalScan raised by one.
                Case M_STATUS.DONE

                    'OK
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = G_ENUM_STATUS.MOVE_END
                    Me.Close()
                    Exit Sub

            End Select

        Catch ex As Exception
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)

            gintStatus = G_ENUM_STATUS.QUIT
            Me.Close()
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' バーコードでフローを実行①
    ''' </summary>
    ''' <param name="result"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function wfBarcodeMain(ByVal result As String) As Boolean

        gstrFuncName = "wfBarcodeMain"
        Dim strInput As String = result

        Try

            ' A False from either step means the scan was rejected or the form is already closing,
            ' so wsSetNextStatus is skipped.
            If wfCheckBarcode(strInput) = False Then
                Return False
            End If

            If wfProcInput(strInput) = False Then
                Return False
            End If

            Call wsSetNextStatus()

            Return True

        Catch ex As Exception
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, _
                            "Warp Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)

            gintStatus = G_ENUM_STATUS.QUIT
            Me.Close()
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' The check itself is gclsPubHT.fCheckCode; on an exception the function returns its default
    ''' False after closing the form, which stops wfBarcodeMain.
    ''' </summary>
    Private Function wfCheckBarcode(ByRef pstrInput As String) As Boolean

        gstrFuncName = "wfCheckBarcode"

        Try

            If gclsPubHT.fCheckCode(pstrInput) = False Then
                Return False
            End If


            Return True

        Catch ex As Exception

            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)

            MessageBox.Show(ex.Message, _
                            "Warp Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            gintStatus = G_ENUM_STATUS.QUIT
            Me.Close()
        End Try

    End Function

    ''' <summary>
    ''' True means "processed, let wsSetNextStatus decide", and False means the form is closing.
    ''' Operator codes are tested first because they do not start with K; any other input not
    ''' starting with K becomes ID_ERROR. For an already-scanned move blnExist stays False, so True
    ''' is returned with mintStatus at SCANED.
    ''' </summary>
    Private Function wfProcInput(ByVal pstrInput As String) As Boolean

        gstrFuncName = "wfProcInput"

        Dim blnExist As Boolean = False

        Try

            'OCバーコードチェック
            If wfOCBarcode(pstrInput) = True Then
                Return True
            End If

            If pstrInput.StartsWith("K") = False Then
                Me.mintStatus = M_STATUS.ID_ERROR
                Return True
            End If

            'データ存在チェック
            If wfCheckDataMain(pstrInput, blnExist) = False Then
                Return False
            End If

            If blnExist = False Then
                Return True
            End If

            ' A failed update returns True with mintStatus still INIT, so the form stays open.
            If wfSetDataMain() = False Then
                Return True
            End If

            Me.mintStatus = M_STATUS.DONE

            Return True

        Catch ex As Exception
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, _
                            "Warp Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)

            gintStatus = G_ENUM_STATUS.QUIT
            Me.Close()
            Exit Function
        End Try

    End Function

    Private Function wfOCBarcode(ByVal pstrInput As String) As Boolean

        gstrFuncName = "wfOCBarcode"

        Try

            ' TrimEnd lets trailing spaces pass, e.g. "OCCANCEL  " matches OCCANCEL; leading
            ' spaces do not.
            Select Case pstrInput.TrimEnd
                Case "OCMENUBACK"
                    Me.mintStatus = M_STATUS.MENUBACK
                    Return True

                Case "OCCANCEL"
                    Me.mintStatus = M_STATUS.CANCEL
                    Return True
            End Select

            Return False

        Catch ex As Exception

            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)

            MessageBox.Show(ex.Message, _
                            "Warp Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            gintStatus = G_ENUM_STATUS.QUIT
            Me.Close()
        End Try

    End Function

    ''' <summary>
    ''' pOK is set True only when rows were found and none is past status 30. It is never cleared
    ''' here, so the caller must pass it in as False.
    ''' </summary>
    Private Function wfCheckDataMain(ByVal pstrInput As String, ByRef pOK As Boolean) As Boolean

        gstrFuncName = "wfCheckDataMain"

        Dim blnExist As Boolean = False

        Try

            'wfBarcodeデータをデータに分解
            Call wsDivBarcode(pstrInput)

            'データ存在チェック
            Me.mintStatus = M_STATUS.INIT
            If wfExistData(pstrInput, blnExist) = False Then
                Return False
            End If

            If Me.mintStatus = M_STATUS.SCANED Then
                Return True
            End If

            If blnExist = False Then
                Return True
            End If

            pOK = True

            Return True

        Catch ex As Exception
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, _
                            "Warp Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)

            gintStatus = G_ENUM_STATUS.QUIT
            Me.Close()
            Exit Function
        End Try

    End Function

    Private Sub wsDivBarcode(ByVal pstrInput As String)

        gstrFuncName = "wsDivBarcode"

        Try

            ' Takes the 13 characters after the first, e.g. "K1234567890123" gives
            ' "1234567890123", and ignores anything after them. An input shorter than 14
            ' characters throws; the exception is rethrown and wfCheckDataMain logs it and closes
            ' the form with QUIT.
            gstructHtData.MoveNo = pstrInput.Substring(1, 13)

        Catch ex As Exception
            Throw ex
        End Try


    End Sub

    ''' <summary>
    ''' Looks up the move's rows using only the first two key parts. With no ItemId passed, that key
    ''' value is an empty string padded to one space, so the filter is MoveNo = '&lt;13 chars&gt;'
    ''' and ItemId = ' '. Replace doubles any quote so it stays inside the SQL literal.
    ''' </summary>
    Private Function wfExistData(ByVal pstrInput As String, ByRef vblnExist As Boolean) As Boolean

        gstrFuncName = "wfExistData"

        Dim mstrTable As String = "TBLKEY"

        Dim mstrSQL As String = ""

        Dim key() As String
        Dim keyValue() As String

        Try

            'データ存在チェック
            wsSearchKey_MoveJ(key, keyValue)

            mstrSQL = ""
            mstrSQL = key(0) & " = '" & Replace(keyValue(0), "'", "''") & "'"
            mstrSQL &= " and " & key(1) & " = '" & Replace(keyValue(1), "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM MOVEJ WHERE " & mstrSQL)
            tmpStr_wstrTblKey = tmpStr
            If tmpStr.Count > 0 Then
                vblnExist = True

                ' A False from wfGetDataParam means a row is past status 30 and mintStatus is
                ' already SCANED; True is returned so wfCheckDataMain can read that state.
                If wfGetDataParam(mstrTable) = False Then Return True

            Else

                ' No matching row is handled as a stop: the message is shown, gintStatus becomes
                ' QUIT, the form closes and the function returns False.
                MessageBox.Show("    Push 1", _
                                "DB Error", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)


                gintStatus = G_ENUM_STATUS.QUIT
                Me.Close()
                Exit Function
            End If


            If vblnExist = False Then

                mintStatus = M_STATUS.NOTEXIST

                Return True
            End If

            Return True

        Catch ex As Exception
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, _
                            "Warp Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)

            gintStatus = G_ENUM_STATUS.QUIT
            Me.Close()
            Exit Function
        End Try


    End Function

    ''' <summary>
    ''' Fills two parallel arrays of MOVEJ key column names and values. ItemId is padded right to 1
    ''' character and ItemCode to 30, e.g. "AB" becomes "AB" followed by 28 spaces; MoveNo is used
    ''' as held in gstructHtData.
    ''' </summary>
    Private Sub wsSearchKey_MoveJ(ByRef pstrKey() As String, ByRef pstrKeyValue() As String, Optional ByVal ItemId As String = "", Optional ByVal ItemCode As String = "")

        gstrFuncName = "wsSearchKey_MoveJ"

        ReDim pstrKey(2)
        ReDim pstrKeyValue(2)

        pstrKey(0) = "MoveNo"
        pstrKey(1) = "ItemId"
        pstrKey(2) = "ItemCode"

        pstrKeyValue(0) = gstructHtData.MoveNo
        pstrKeyValue(1) = ItemId.PadRight(1)
        pstrKeyValue(2) = ItemCode.PadRight(30)

    End Sub
    ''' <summary>
    ''' Copies the found rows into gstructHtData.SUB_ITEM for wfSetDataMain. item, item1 and item2
    ''' are declared outside the loop, so a column missing from a row keeps the previous row's
    ''' value.
    ''' </summary>
    Private Function wfGetDataParam(ByVal TblKey As String) As Boolean

        Dim strStat As String = ""

        Dim structHTSUb As G_STRUCT_HTSUB


        Try

            structHTSUb.Initialize()
            ' Each slip starts a new list, so no item of an earlier slip is updated with it.
            gstructHtData.ITEM_COUNT = 0

            Dim dic As New Dictionary(Of String, String)
            Dim item, item1, item2 As String
            item = ""
            item1 = ""
            item2 = ""

            For Each dic In Me.tmpStr_wstrTblKey
                Dim val As String = Nothing
                If dic.TryGetValue("ItemId", val) Then
                    item = val
                End If
                If dic.TryGetValue("ItemCode", val) Then
                    item1 = val
                End If
                If dic.TryGetValue("MoveStat", val) Then
                    item2 = val
                End If

                structHTSUb.ItemId = item.ToString.PadRight(1)
                structHTSUb.ItemCode = item1.ToString.PadRight(30)
                strStat = item2.ToString.PadRight(2)


            ' This is a string comparison. With two-digit codes it orders like numbers: "50" >
            ' "30" is true, while "30" and "20" are not. The first such row stops the copy,
            ' leaving earlier rows in SUB_ITEM. Because wfSetDataSub writes "50", a move that was
            ' finished once comes back as SCANED on the next scan.
            If strStat > "30" Then


                Me.mintStatus = M_STATUS.SCANED

                Return False

            End If

            ' Grows SUB_ITEM to ITEM_COUNT + 1 elements and appends at index ITEM_COUNT, for each row of
            ' the move.
            ReDim Preserve gstructHtData.SUB_ITEM(gstructHtData.ITEM_COUNT)
            gstructHtData.SUB_ITEM(gstructHtData.ITEM_COUNT) = structHTSUb
            gstructHtData.ITEM_COUNT += 1
            Next

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Stamps the end date (yyyyMMdd), time (HHmmss) and employee into gstructHtData, then updates
    ''' each collected row in order. The first row that fails ends the loop with False, and rows
    ''' already updated stay updated. TotalScan rises by one per move, not per row.
    ''' </summary>
    Private Function wfSetDataMain() As Boolean

        gstrFuncName = "wfSetDataMain"

        Dim intCount As Integer
        Dim blnCom As Boolean = False

        Try

            gstructHtData.MoveEDate = Date.Today.ToString("yyyyMMdd")
            gstructHtData.MoveETime = Now.ToString("HHmmss")
            gstructHtData.MoveEEmp = gstructHtData.Employer

            'サブキー作成～設定
            For intCount = 0 To gstructHtData.ITEM_COUNT - 1
                If wfSetDataSub(intCount) = False Then Return False
            Next

            gstructHtData.TotalScan = gstructHtData.TotalScan + 1

            blnCom = True
            Return True

        Catch ex As Exception
            Throw ex

        Finally
            If blnCom = True Then

            Else
            End If
        End Try

    End Function

    ''' <summary>
    ''' Builds one UPDATE for SUB_ITEM(pIndex), keyed on all three of MoveNo, ItemId and ItemCode,
    ''' so only that row is changed.
    ''' </summary>
    Private Function wfSetDataSub(ByVal pIndex As Integer) As Boolean

        gstrFuncName = "wfSetDataSub"

        Dim mstrTable As String = "TBLKEY"

        Dim mstrSQL As String

        Dim key() As String
        Dim keyValue() As String

        Dim paramNames() As String
        Dim paramValues() As String

        Dim mstrUpdate As String
        Dim i As Integer

        Try

            'wsSetKeyMoveJ関数で使うため、キー作成を個別で記述
            With gstructHtData.SUB_ITEM(pIndex)
                wsSearchKey_MoveJ(key, keyValue, .ItemId, .ItemCode)
            End With

            'キーエラーでも更新---
            wsSetKeyMoveJ(paramNames, paramValues)

            mstrSQL = ""
            mstrSQL = key(0) & " = '" & Replace(keyValue(0), "'", "''") & "'"
            mstrSQL &= " and " & key(1) & " = '" & Replace(keyValue(1), "'", "''") & "'"
            mstrSQL &= " and " & key(2) & " = '" & Replace(keyValue(2), "'", "''") & "'"

            mstrUpdate = ""

            ' The first pair opens SET, the last adds the WHERE clause, and the others add " ,
            ' name='value'". With four names this gives UPDATE MOVEJ SET MoveStat='50' ,
            ' MoveEEmp='…' , MoveEDate='…' , MoveETime='…' WHERE MoveNo = '…' and ItemId = '…' and
            ' ItemCode = '…'. The layout needs at least two names, and wsSetKeyMoveJ supplies
            ' four.
            For i = 0 To paramNames.Length - 1

                If i = 0 Then

                mstrUpdate = "UPDATE MOVEJ SET " + paramNames(i) + _
                "=" + "'" + Replace(paramValues(i), "'", "''") + "'"

                ElseIf i = paramNames.Length - 1 Then

                mstrUpdate = mstrUpdate + " , " + paramNames(i) + _
                "=" + "'" + Replace(paramValues(i), "'", "''") + "' WHERE " + mstrSQL

                Else
                    mstrUpdate = mstrUpdate + " , " + paramNames(i) + _
                    "=" + "'" + Replace(paramValues(i), "'", "''") + "'"
                End If

            Next

            affected_rows = dbClient.Execute(mstrUpdate)

            If affected_rows = 0 Then
                Return False
            End If

            Return True

        Catch ex As Exception

            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)

            MessageBox.Show(ex.Message, _
                            "Warp Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)

            gintStatus = G_ENUM_STATUS.QUIT
            Me.Close()
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Supplies the columns written when a move is finished. MoveStat "50" is above the "30"
    ''' threshold tested in wfGetDataParam. Employee, date and time are padded right to 6, 8 and 6
    ''' characters.
    ''' </summary>
    Private Sub wsSetKeyMoveJ(ByRef pstrKey() As String, ByRef pstrKeyValue() As String)

        gstrFuncName = "wsSetKeyMoveJ"

        ReDim pstrKey(3)
        ReDim pstrKeyValue(3)

        pstrKey(0) = "MoveStat"
        pstrKey(1) = "MoveEEmp"
        pstrKey(2) = "MoveEDate"
        pstrKey(3) = "MoveETime"

        pstrKeyValue(0) = "50"
        pstrKeyValue(1) = gstructHtData.MoveEEmp.PadRight(6)
        pstrKeyValue(2) = gstructHtData.MoveEDate.PadRight(8)
        pstrKeyValue(3) = gstructHtData.MoveETime.PadRight(6)

    End Sub

    ''' <summary>
    ''' Gets the scanner instance, attaches OnScan and enables scanning on the first activation
    ''' only, as guarded by scanHandler.
    ''' </summary>
    Private Sub frmPMMV2010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Not scanHandler Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub
End Class

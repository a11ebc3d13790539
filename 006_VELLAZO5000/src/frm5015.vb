' Runs a scanner screen that takes stock of parts outside cases at one location. On load it resets
' this location's STOCK rows whose ItemCode and SerialNo are blank-padded to status 7, counting
' those marked M. It also writes quantity 0 to the LOCATION row and shows the counts held in
' gstrctS5000. Each scan goes through fProcInput, which sets mint5015status; btScanLib_OnScan then
' beeps, shows a message or closes the form with gintStatus 2. A P label moves its STOCK row here
' with status 3 and counts it, and a T label for this location writes the total count to LOCATION.
Imports BtScan2

''' <summary>
''' 05.25:機能追加：ケース外棚卸機能
''' </summary>
''' <remarks></remarks>
Public Class frm5015

    ''' <summary>
    ''' Fields cut from a part barcode by sDecodeParts; each is right-trimmed, so a short barcode
    ''' leaves the trailing fields empty.
    ''' </summary>
    Public Structure PART
        Dim strItemID As String
        Dim strItemCode As String
        Dim strPartNo As String
        Dim strSerial As String
        Dim strCL As String
        Dim strZnc As String
        Dim strQty As String
    End Structure
    ''' <summary>
    ''' Shared scanner instance, attached in frm5015_Activated and detached before each Close.
    ''' </summary>
    Private scanLib As BtScanLib
    ''' <summary>
    ''' Set once OnScan is attached, so later activations do not add a second handler that would
    ''' process every scan twice.
    ''' </summary>
    Private scanHandler As Boolean = False
    ''' <summary>
    ''' Rows of the latest STOCK query, each a column-name-to-value dictionary; fUpdateStock and
    ''' fResetStock both overwrite it.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count from the latest Execute; every caller treats zero as a failed write.
    ''' </summary>
    Private affected_rows As Integer
    'Form Level Status
    Public mint5015status As Integer
    ''' <summary>
    ''' LOCATION and FINISHLOCA close the form, NOTCODE and NOTLOCA show an error, DONE keeps the
    ''' form open without a message.
    ''' </summary>
    Enum M5015_STATUS As Integer
        INIT
        NOTCODE
        LOCATION
        FINISHLOCA
        NOTLOCA
        DONE
    End Enum
    '----------------------
    Public Sub New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub frm5015_KeyDown(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' F2 leaves with gintStatus 4; unhooking and disabling the scanner first keeps the shared
        ' instance from calling into a closed form.
        Select Case e.KeyCode.ToString
            Case "F1"
            Case "F2"
                'ShowDialog Version
                RemoveHandler scanLib.OnScan, AddressOf Me.btScanLib_OnScan
                scanLib.Disable()
                gintStatus = 4
                Me.Close()
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Shows the incoming values at once, then sMain changes the counts and shows them again.
    ''' </summary>
    Private Sub frm5015_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'ワープサイズの動的変更
        Dim intWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        ' A 240-pixel-wide screen gets the layout scaled down by resolution.VGAtoQVGA.
        If (intWidth = 240) Then
            resolution.VGAtoQVGA(Me)
        End If

        ' Exceptions are only logged; the form stays open.
        Try
            Call sDisp5015()
            Call sMain()
        Catch exThrown As Exception
            Call sErrLog(gAppName, "frm5015_Load", exThrown.ToString)
            GoTo exitFunction
        End Try
        Exit Sub

exitFunction:
    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strBarcode As String = result

        ' A barcode rejected by fCheckCode gets only the NG beep and never reaches fProcInput.
        If fCheckCode(strBarcode) = False Then
            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Exit Sub
        End If

        ' Trailing spaces are trimmed here, so the length check on T labels counts only the
        ' significant characters.
        Select Case fProcInput(RTrim(strBarcode))
            Case 0 '入力処理成功
                Select Case mint5015status

                    Case M5015_STATUS.NOTCODE
                        Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        Call fFnc_WrpMsg("E", G_CONST_MID_E5E20, "ND", 1)
                    Case M5015_STATUS.LOCATION
                        ' Same exit as F2, but gintStatus 2 is returned instead of 4.
                        RemoveHandler scanLib.OnScan, AddressOf Me.btScanLib_OnScan
                        scanLib.Disable()
                        gintStatus = 2
                        Me.Close()
                    Case M5015_STATUS.FINISHLOCA
                        RemoveHandler scanLib.OnScan, AddressOf Me.btScanLib_OnScan
                        scanLib.Disable()
                        gintStatus = 2
                        Me.Close()
                    Case M5015_STATUS.NOTLOCA
                        Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        Call fFnc_WrpMsg("E", G_CONST_MID_E5E15, "ND", 1)
                    Case M5015_STATUS.DONE
                End Select

            ' fProcInput gives -1 whenever a step fails, including a part label with no matching
            ' STOCK row, so that case also shows this dialog.
            Case -1 'DB接続エラー（ダイアログにてDBエラー時に）
                MessageBox.Show("Push 1        to return", _
                                "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                MessageBoxDefaultButton.Button1)

        End Select
    End Sub

    ''' <summary>
    ''' fResetStock must run before the redisplay because it adds the M rows to lngMCntnumber. The
    ''' call fUpdLocationQty("0") uses the default AkiKbn "1", so Qty "0" is written together with
    ''' AkiKB 1 and the item codes in gstrctS5000. Both return values are ignored, so failures show
    ''' only in the log.
    ''' </summary>
    Public Sub sMain()
        Try
            Call fResetStock("7")
            fUpdLocationQty("0")
            Call sDisp5015() '画面の表示

        Catch exThrown As Exception
            Call sErrLog(gAppName, "sMain", exThrown.ToString)
            GoTo exitFunction
        End Try
        Exit Sub

exitFunction:
    End Sub

    Private Sub sDisp5015()

        ' The counts are converted to text and left-padded to four characters, e.g. 7 becomes "
        ' 7".
        Dim strtmp, strtmp2 As String
        strtmp = gstrctS5000.lngCntnumber
        strtmp2 = gstrctS5000.lngMCntnumber

        wfPut1.Text = strtmp.PadLeft(4)
        wfPut2.Text = strtmp2.PadLeft(4)
        wfPartNo.Text = gstrctS5000.strPartNo
        wfCL.Text = gstrctS5000.strCL
        wfZnc.Text = gstrctS5000.strZnc

        wfName.Text = gstrctKDHT.strUserName

        wfLocation.Text = fstrDivision(2, gstrctS5000.strLocation)
    End Sub

    'Purpose:SQL文字列リテラル用に値をエスケープする
    Private Function fSqlStr(ByVal pstrValue As String) As String
        ' Doubles each single quote so the value stays inside its quoted literal, e.g. A'B becomes
        ' A''B.
        Return Replace(pstrValue, "'", "''")
    End Function

    'Purpose:入力処理（バーコード以外に対応）
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' Starts at -1, so any early Exit Function reports failure to the scan handler.
        fProcInput = -1
        If pstrInput.StartsWith("P") Then
            ' Keeps the first character and everything from position 12, and passes the 10
            ' characters from position 2 through fBackDispItem, so sDecodeParts still finds each
            ' field at its usual offset.
            pstrInput = Mid(pstrInput, 1, 1) & fBackDispItem(Mid(pstrInput, 2, 10), True) & Mid(pstrInput, 12)

            ' fUpdateStock gives 1 when the part is counted, 0 when it is already here or marked
            ' M, and -1 when no row matches or the write fails; both 0 and 1 end as DONE.
            If fUpdateStock("3", pstrInput) <> -1 Then
                mint5015status = M5015_STATUS.DONE
                Call sDisp5015()
            Else
                Exit Function
            End If

        ElseIf pstrInput.StartsWith("T") AndAlso pstrInput.Length = 9 Then
            If Mid(pstrInput, 5) = gstrctS5000.strLocation Then
                Dim intTmp As Integer
                Dim fUp5000 As Integer
                '残数量が０の場合、確認メッセージを表示する
                If gstrctS5000.lngCntnumber = 0 Then
                    intTmp = fFnc_WrpMsg("E", G_CONST_MID_E5E25, "ND", 2)
                    If intTmp = Keys.Return Then
                        ' With no counted parts and no M rows, the LOCATION row is emptied with
                        ' Qty "000000" through AkiKbn "0", and the form finishes.
                        If gstrctS5000.lngMCntnumber = 0 Then
                            fUp5000 = fUpdLocationQty("000000", "0")

                            If fUp5000 <> 1 Then
                                Exit Function
                            Else
                                mint5015status = M5015_STATUS.FINISHLOCA
                                fProcInput = 0
                                Exit Function
                            End If
                        End If

                        ' M rows exist, so a second confirmation decides whether their count is
                        ' written as the location total.
                        intTmp = fFnc_WrpMsg("E", G_CONST_MID_E5E30, "ND", 2)

                        If intTmp <> Keys.Return Then
                            mint5015status = M5015_STATUS.DONE
                            fProcInput = 0
                            Exit Function
                        End If
                    Else
                        mint5015status = M5015_STATUS.DONE
                        fProcInput = 0
                        Exit Function
                    End If

                End If

                ' The total is counted parts plus M rows, padded to six digits, e.g. 3 and 2 give
                ' "000005". The item codes written are the ones set by the first part counted.
                fUp5000 = fUpdLocationQty(CStr(gstrctS5000.lngCntnumber + gstrctS5000.lngMCntnumber).PadLeft(6, "0"c))

                If fUp5000 <> 1 Then
                    Exit Function
                End If

                mint5015status = M5015_STATUS.FINISHLOCA

            Else
                ' A T label for another location is refused, and nothing is written.
                mint5015status = M5015_STATUS.NOTLOCA

            End If


        ElseIf pstrInput = "OCMENUBACK" Then
            ' The menu-back label leaves without writing anything.
            mint5015status = M5015_STATUS.LOCATION

        Else
            ' Any other input, including a T label of another length, is treated as an unknown
            ' code.
            mint5015status = M5015_STATUS.NOTCODE

        End If

        fProcInput = 0


    End Function

    ''' <summary>
    ''' Takes the scanned part's STOCK row to this location with the given status and bumps
    ''' lngCntnumber. Returns 1 when counted, 0 when skipped, and -1 when the row is missing or the
    ''' write fails.
    ''' </summary>
    Private Function fUpdateStock(ByVal status As String, ByVal pstrInput As String) As Integer
        Dim strctParts As PART
        Dim strSql As String
        Dim intResult As Integer
        Dim StockCol(7) As String 'Store Col Name
        Dim StockVal(7) As String 'Store Col Value
        fUpdateStock = -1

        Try
            'CHECK PHASE 1st
            Call sDecodeParts(strctParts, pstrInput)

            StockCol(0) = "PicsType"
            StockVal(0) = gstrctKDHT.strPackType
            StockCol(1) = "Cstmid"
            StockVal(1) = gstrctKDHT.strCstmid
            StockCol(2) = "CstmCode"
            StockVal(2) = gstrctKDHT.strCstmCode
            StockCol(3) = "CenterCode"
            StockVal(3) = gstrctS5000.strCenterCode
            StockCol(4) = "Bhk"
            StockVal(4) = gstrctS5000.strBhk
            StockCol(5) = "Itemid"
            StockVal(5) = strctParts.strItemID
            StockCol(6) = "ItemCode"
            StockVal(6) = strctParts.strItemCode
            StockCol(7) = "SerialNo"
            StockVal(7) = strctParts.strSerial

            strSql = ""
            strSql = StockCol(0) & " = '" & fSqlStr(StockVal(0)) & "'"
            strSql = strSql & " and " & StockCol(1) & " = '" & fSqlStr(StockVal(1)) & "'"
            strSql = strSql & " and " & StockCol(2) & " = '" & fSqlStr(StockVal(2)) & "'"
            strSql = strSql & " and " & StockCol(3) & " = '" & fSqlStr(StockVal(3)) & "'"
            strSql = strSql & " and " & StockCol(4) & " = '" & fSqlStr(StockVal(4)) & "'"
            strSql = strSql & " and " & StockCol(5) & " = '" & fSqlStr(StockVal(5)) & "'"
            strSql = strSql & " and " & StockCol(6) & " = '" & fSqlStr(StockVal(6)) & "'"
            strSql = strSql & " and " & StockCol(7) & " = '" & fSqlStr(StockVal(7)) & "'"

            ' The filter uses the login's pack and customer keys, this center and Bhk, and the
            ' decoded item and serial; only the first row returned is checked.
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strSql)
            Dim myDic As New Dictionary(Of String, String)
            If tmpStr.Count > 0 Then

                myDic = tmpStr.Item(0)
                Dim str_tmp As String = Nothing
                Dim sta_tmp As String = Nothing
                Dim loca_tmp As String = Nothing
                If myDic.TryGetValue("ZaikoStatus", str_tmp) Then
                    sta_tmp = RTrim(str_tmp)
                End If
                If myDic.TryGetValue("Location", str_tmp) Then
                    loca_tmp = RTrim(str_tmp)
                End If
                ' A row marked M is never moved, and 0 is returned.
                If RTrim(sta_tmp) = "M" Then
                Else
                    ' Status 7 or E rows are always updated; any other row already at this
                    ' location returns 0, so rescanning a counted part does not count it twice.
                    If RTrim(sta_tmp) = "7" OrElse RTrim(sta_tmp) = "E" Then
                    Else
                        If gstrctS5000.strLocation = RTrim(loca_tmp) Then
                            fUpdateStock = 0
                            GoTo exitFunction
                        End If
                    End If

                    ' The WHERE clause reuses the key filter and does not test Location, so every
                    ' row matching those keys is moved here.
                    strSql = "UPDATE STOCK SET ZaikoStatus='" & fSqlStr(status) & "', " & _
                        "Location='" & fSqlStr(gstrctS5000.strLocation) & "' " & _
                        "WHERE " & strSql

                    affected_rows = dbClient.Execute(strSql)
                    If affected_rows = 0 Then
                        'Fail to Write
                        Call sErrLog(gAppName, "fUpdateStock", "Error")
                        GoTo exitFunction
                    End If

                    ' The counter and the part shown on screen follow the last part counted.
                    gstrctS5000.lngCntnumber = gstrctS5000.lngCntnumber + 1
                    '表示も書き換える
                    gstrctS5000.strPartNo = fDispItemChg(DispItemChg.ToLorvitra, strctParts.strPartNo) '部品№
                    gstrctS5000.strZnc = strctParts.strZnc         '亜鉛の有無
                    gstrctS5000.strCL = strctParts.strCL           'ライト
                    ' The first part counted supplies the ItemId and ItemCode that fUpdLocationQty
                    ' later writes to LOCATION.
                    If gstrctS5000.lngCntnumber = 1 Then
                        '初期データの取得のために商品コードをセット（TmpRecに１件目のデータのコード）
                        gstrctS5000.strItemId = strctParts.strItemID
                        gstrctS5000.strItemCode = strctParts.strItemCode
                    End If

                    fUpdateStock = 1
                    GoTo exitFunction
                End If
                fUpdateStock = 0
                GoTo exitFunction
            Else
                ' No matching row leaves the result at -1.
                GoTo exitFunction
            End If
        Catch exthrown As Exception
            Call sErrLog(gAppName, "fUpdateStock", exthrown.ToString)
            GoTo exitFunction
        End Try

exitFunction:

    End Function

    ''' <summary>
    ''' Sets this location's STOCK rows with blank-padded ItemCode and SerialNo to the given status,
    ''' skipping M and E rows and adding each M row to lngMCntnumber. Returns 1 if any row was
    ''' checked, 0 if none, and -1 only on an exception.
    ''' </summary>
    Private Function fResetStock(ByVal Status As String) As Integer
        Dim strSql As String
        Dim StockCol(7) As String 'Store Col Name
        Dim StockVal(7) As String 'Store Col Value
        Dim intResult As Integer
        Dim strPicsType As String
        Dim Cstmid As String
        Dim CstmCode As String
        Dim CenterCode As String
        Dim Bhk As String
        Dim Location As String
        Dim ItemCode As String
        Dim ZaikoStatus As String
        Dim SerialNo As String

        fResetStock = -1

        StockCol(0) = "PicsType"
        StockVal(0) = gstrctKDHT.strPackType
        StockCol(1) = "Cstmid"
        StockVal(1) = gstrctKDHT.strCstmid
        StockCol(2) = "CstmCode"
        StockVal(2) = gstrctKDHT.strCstmCode
        StockCol(3) = "CenterCode"
        StockVal(3) = gstrctS5000.strCenterCode
        StockCol(4) = "Bhk"
        StockVal(4) = gstrctS5000.strBhk
        StockCol(5) = "Location"
        StockVal(5) = gstrctS5000.strLocation
        StockCol(6) = "ItemCode"
        ' The 30 and 6 spaces limit the query to rows with a blank-padded item code and serial
        ' number.
        StockVal(6) = Space(30)
        StockCol(7) = "SerialNo"
        StockVal(7) = Space(6)

        Try

            strSql = ""
            strSql = StockCol(0) & " = '" & fSqlStr(StockVal(0)) & "'"
            strSql = strSql & " and " & StockCol(1) & " = '" & fSqlStr(StockVal(1)) & "'"
            strSql = strSql & " and " & StockCol(2) & " = '" & fSqlStr(StockVal(2)) & "'"
            strSql = strSql & " and " & StockCol(3) & " = '" & fSqlStr(StockVal(3)) & "'"
            strSql = strSql & " and " & StockCol(4) & " = '" & fSqlStr(StockVal(4)) & "'"
            strSql = strSql & " and " & StockCol(5) & " = '" & fSqlStr(StockVal(5)) & "'"
            strSql = strSql & " and " & StockCol(6) & " = '" & fSqlStr(StockVal(6)) & "'"
            strSql = strSql & " and " & StockCol(7) & " = '" & fSqlStr(StockVal(7)) & "'"


            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strSql)
            Dim myDic As New Dictionary(Of String, String)
            strPicsType = ""
            Cstmid = ""
            CstmCode = ""
            CenterCode = ""
            Bhk = ""
            Location = ""
            ItemCode = ""
            ZaikoStatus = ""
            SerialNo = ""
            Dim i As Integer = 0

            If tmpStr.Count > 0 Then
                fResetStock = 0

                ' Walks the returned rows in order until one fails the key check or the list ends.
                Do
                    myDic = tmpStr.Item(i)

                    Dim str_tmp As String = Nothing
                    If myDic.TryGetValue("PicsType", str_tmp) Then
                        strPicsType = RTrim(str_tmp)
                    End If
                    If myDic.TryGetValue("Cstmid", str_tmp) Then
                        Cstmid = RTrim(str_tmp)
                    End If
                    If myDic.TryGetValue("CstmCode", str_tmp) Then
                        CstmCode = RTrim(str_tmp)
                    End If
                    If myDic.TryGetValue("CenterCode", str_tmp) Then
                        CenterCode = RTrim(str_tmp)
                    End If
                    If myDic.TryGetValue("Bhk", str_tmp) Then
                        Bhk = RTrim(str_tmp)
                    End If
                    If myDic.TryGetValue("Location", str_tmp) Then
                        Location = RTrim(str_tmp)
                    End If
                    If myDic.TryGetValue("ZaikoStatus", str_tmp) Then
                        ZaikoStatus = RTrim(str_tmp)
                    End If
                    If myDic.TryGetValue("ItemCode", str_tmp) Then
                        ItemCode = RTrim(str_tmp)
                    End If
                    If myDic.TryGetValue("SerialNo", str_tmp) Then
                        SerialNo = RTrim(str_tmp)
                    End If

                    ' The row's trimmed values are compared with the untrimmed keys; the first row
                    ' that differs ends the loop.
                    If StockVal(0) = RTrim(strPicsType) AndAlso _
                        StockVal(1) = RTrim(Cstmid) AndAlso _
                    StockVal(2) = RTrim(CstmCode) AndAlso _
                    StockVal(3) = RTrim(CenterCode) AndAlso _
                    StockVal(4) = RTrim(Bhk) AndAlso _
                    StockVal(5) = RTrim(Location) Then


                        ' M rows are added to whatever lngMCntnumber already holds, and their
                        ' status is left unchanged.
                        If RTrim(ZaikoStatus) = "M" Then
                            gstrctS5000.lngMCntnumber = gstrctS5000.lngMCntnumber + 1
                        Else


                            If RTrim(ZaikoStatus) = "E" Then

                            Else

                                ' Each update targets this row alone through its own trimmed item
                                ' code and serial.
                                StockVal(6) = RTrim(ItemCode)
                                StockVal(7) = RTrim(SerialNo)
                                strSql = ""
                                strSql = StockCol(0) & " = '" & fSqlStr(StockVal(0)) & "' and "
                                strSql = strSql & StockCol(1) & " = '" & fSqlStr(StockVal(1)) & "' and "
                                strSql = strSql & StockCol(2) & " = '" & fSqlStr(StockVal(2)) & "' and "
                                strSql = strSql & StockCol(3) & " = '" & fSqlStr(StockVal(3)) & "' and "
                                strSql = strSql & StockCol(4) & " = '" & fSqlStr(StockVal(4)) & "' and "
                                strSql = strSql & StockCol(5) & " = '" & fSqlStr(StockVal(5)) & "' and "
                                strSql = strSql & StockCol(6) & " = '" & fSqlStr(StockVal(6)) & "' and "
                                strSql = strSql & StockCol(7) & " = '" & fSqlStr(StockVal(7)) & "'"

                                affected_rows = dbClient.Execute("UPDATE STOCK SET ZaikoStatus='" & fSqlStr(Status) & "' WHERE " & strSql)
                                ' A failed write stops the walk, and the result stays at 0 or 1
                                ' from the earlier rows.
                                If affected_rows = 0 Then
                                    GoTo exitFunction

                                End If

                            End If
                        End If
                        ' Set for every row that passes the key check, whether it was updated,
                        ' counted as M or skipped as E.
                        fResetStock = 1
                    Else
                        Exit Do
                    End If

                    i += 1
                    If tmpStr.Count = i Then
                        Exit Do
                    End If

                Loop
            Else
                ' No rows found still counts as success.
                fResetStock = 0
            End If

        Catch exThrown As Exception
            Call sErrLog(gAppName, "fResetStock", exThrown.ToString)
            GoTo exitFunction
        End Try

exitFunction:

    End Function

    ''' <summary>
    ''' Returns 1 only when a LOCATION row changed. AkiKbn "1" writes the item codes from gstrctS5000;
    ''' "0" blanks them with 30 spaces.
    ''' </summary>
    Private Function fUpdLocationQty(ByVal pstrQty As String, Optional ByVal pstrAkiKbn As String = "1") As Integer
        Dim strSQL As String = Nothing
        Dim strWhere As String
        Dim PackCPCol(3) As String 'Store Col Name
        Dim PackCPVal(3) As String 'Store Col Value
        fUpdLocationQty = -1

        'Condition
        PackCPCol(0) = "CenterCode"
        PackCPVal(0) = gstrctS5000.strCenterCode
        PackCPCol(1) = "Bhk"
        PackCPVal(1) = gstrctS5000.strBhk
        PackCPCol(2) = "Location"
        PackCPVal(2) = gstrctS5000.strLocation
        PackCPCol(3) = "Product"
        ' The Product condition is the fixed literal shown, so only that LOCATION row is updated.
        PackCPVal(3) = "200603"

        Try
            strWhere = ""
            strWhere = PackCPCol(0) & " = '" & fSqlStr(PackCPVal(0)) & "'"
            strWhere = strWhere & " and " & PackCPCol(1) & " = '" & fSqlStr(PackCPVal(1)) & "'"
            strWhere = strWhere & " and " & PackCPCol(2) & " = '" & fSqlStr(PackCPVal(2)) & "'"
            strWhere = strWhere & " and " & PackCPCol(3) & " = '" & fSqlStr(PackCPVal(3)) & "'"

            If pstrAkiKbn = "1" Then
                strSQL = "UPDATE LOCATION SET Qty='" & fSqlStr(pstrQty) & "' , AkiKB='1' , ItemID='" & fSqlStr(gstrctS5000.strItemId) & "' , ItemCode='" & fSqlStr(gstrctS5000.strItemCode) & "' , DispItemCode='" & fSqlStr(fDispItemChg(DispItemChg.ToLorvitra, gstrctS5000.strItemCode)) & "' WHERE " & strWhere
            ElseIf pstrAkiKbn = "0" Then
                ' This branch leaves ItemID as it is and writes 30 spaces into both item code
                ' columns.
                strSQL = "UPDATE LOCATION SET Qty='" & fSqlStr(pstrQty) & "' , AkiKB='0' , ItemCode='" & Space(30) & "' , DispItemCode='" & Space(30) & "' WHERE " & strWhere
            End If

            affected_rows = dbClient.Execute(strSQL)
            If affected_rows = 0 Then

                GoTo exitFunction
            End If

            fUpdLocationQty = 1
        Catch exThrown As Exception
            Call sErrLog(gAppName, "fUpdLocationQty", exThrown.ToString)
            GoTo exitFunction
        End Try

exitFunction:

    End Function

    ''' <summary>
    ''' Expected layout: 1 item ID, 2–14 item code, which contains part number 2–11, CL 12–13 and
    ''' Znc 14, then qty 15–19 and serial 20–25. For example, a 25-character label gives a
    ''' 13-character ItemCode whose first 10 characters are PartNo.
    ''' </summary>
    Private Sub sDecodeParts(ByRef strctParts As PART, ByVal strCode As String)
        strctParts.strItemID = RTrim(Mid(strCode, 1, 1))    'Item ID:H/S/A
        strctParts.strItemCode = RTrim(Mid(strCode, 2, 13)) 'Item Code
        strctParts.strPartNo = RTrim(Mid(strCode, 2, 10))   'Product No.
        strctParts.strCL = RTrim(Mid(strCode, 12, 2))       'CL
        strctParts.strZnc = RTrim(Mid(strCode, 14, 1))      'Znc ZNC/S
        strctParts.strQty = RTrim(Mid(strCode, 15, 5))      'Qty
        strctParts.strSerial = RTrim(Mid(strCode, 20, 6))   'SerialNo

    End Sub
    
    ''' <summary>
    ''' Activated can fire many times; the scanHandler flag lets the handler be attached and the
    ''' scanner enabled only on the first activation.
    ''' </summary>
    Private Sub frm5015_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If scanHandler Then
            Exit Sub
        End If

        scanLib = BtScanLib.getInstance
        AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan
        scanHandler = True
        scanLib.Debug = False
        scanLib.Enable()
    End Sub
End Class

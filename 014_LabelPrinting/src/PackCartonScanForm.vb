' Runs a handheld scan screen that checks one packed carton's product labels against the expected
' part held in shared global structures. On load it resets that shared state and shows the carton,
' location, part and quantities. On activation it attaches the scanner callback. Each scan passes
' through fCheckCode and then fProcInput, which classifies the string and stores the outcome in
' mint7025status. btScanLib_OnScan turns that status into an NG beep, a log line, or closing the
' form with gintStatus set for the caller. A label that matches is checked for item, quantity and
' double scan, then written to the pack and stock data before the scanned counters are bumped.
Imports BtScan2


Public Class PackCartonScanForm

    '    '/////////////////////////////////////////////////////////////////////////
    '    '   モジュール名：変数定義
    '    '   機能：
    '    '   備考：ローカル変数、列挙型の定義
    '    '/////////////////////////////////////////////////////////////////////////
    '追加
    Private scanLib As BtScanLib
    ''' <summary>
    ''' Set True on the first Activated event so the OnScan handler is added and the scanner enabled
    ''' only once, however often the form is reactivated.
    ''' </summary>
    Private scanHandler As Boolean = False
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    ''' <summary>
    ''' Result of the last fProcInput call. btScanLib_OnScan reads it right after that call to
    ''' choose its reaction.
    ''' </summary>
    Public mint7025status As Integer

    '       ◆画面ステータス
    Public Enum M7025_STATUS
        ''' <summary>
        ''' In btScanLib_OnScan, DONE, SEARCH, NOTPACK, ZEROOK and ALLCANCEL close the form after
        ''' setting gintStatus to 9, 10, 12, 14 and 13. The error states beep NG. INIT and MENUBACK
        ''' leave the form open and waiting for the next scan.
        ''' </summary>
        INIT = 0                    '初期状態
        MENUBACK = 1                'メニューに戻る
        NOTCD = 2                   'コード変換NG
        NONG = 3                    '内容不一致
        QTYNG = 4                   '箱数超過
        LOCNG = 5                   'ロケーション間違い
        DSCAN = 6                   'ダブルスキャン
        SRLNG = 7                   'シリアル間違い
        SSTNG = 8                   '状態間違い
        NOTT = 9                    'tのバーコードがよめない
        SEARCH = 10                 '次の在庫場所を
        DONE = 11                   '完了
        PRINT = 12                  '印字中
        GHSCAN = 13                 '現品票再発行の現品票が読めない
        RETRY = 14                  '現品表再発行OK
        NOTPACK = 15                '固パレ解除確認
        ALLCANCEL = 16              '全数キャンセル確認
        ZEROOK = 17
    End Enum

    '       ◆ファンクション情報
    Private Structure PART
        ''' <summary>
        ''' Filled either from a decoded label (sDecodeParts) or from gstrctPPDispPart, so
        ''' fProcInput can compare the two field by field. Only strItemCode and strQty are actually
        ''' compared, and every field is kept as text.
        ''' </summary>
        Dim strItemID As String         '商品ＩＤ
        Dim strItemCode As String       '商品コード
        Dim strPartNo As String         '品番
        Dim strCL As String             '客先
        Dim strZnc As String            '色
        Dim strQty As String            '数量
        Dim strSerial As String         'シリアル
        Dim StrLocation As String       '物理ロケーション
    End Structure

    '/////////////////////////////////////////////////////////////////////////
    '   モジュール名：ＬｏａｄＩｎｆｏ画面Loadイベント
    '   機能：
    '   備考：
    '/////////////////////////////////////////////////////////////////////////
    Private Sub frm7025_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A 240-pixel-wide primary screen gets the form's layout rescaled from VGA to QVGA before
        ' anything is shown.
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            Call resolution.VGAtoQVGA(Me)
        End If
        ' Any exception in initialisation or display is only logged through sErrLog. The form
        ' still opens.
        Try
            '初始化数据 scan,enter
            gstrctOMData.initialize()

            '   ◆実行ステータスを初期状態にする
            mint7025status = M7025_STATUS.INIT

            '   ◆ 次のバーコード
            If gstrctPPDispPart.bNextCarton = True Then gstrctPPDispPart.bNextCarton = False

            '   ◆ 画面項目の設定
            Call sDisp7025()    '現品票情報表示

            '   ◆コード取込みを行う。
            Call sMain()

        Catch ex As Exception
            Call sErrLog(gAppName, "", ex.ToString())
        End Try
    End Sub

    '/////////////////////////////////////////////////////////////////////////
    '   モジュール名：画面項目表示
    '   機能：部品棚用情報の表示
    '   備考：
    '/////////////////////////////////////////////////////////////////////////
    Private Sub sDisp7025()
        ' The quantity key is carton number + location + right-trimmed inner item code, e.g. "C01"
        ' + "A1" + "X9 " gives "C01A1X9". fProcInput builds the same shape of key when it stores
        ' stock quantities with fSetQty.
        Dim strDispItemcode As String
        '   コントロールの初期化
        CartonNoValue.Text = gstrctPPDisp.strCrtnNo
        '在庫項目
        strDispItemcode = gstrctPPDisp.strCrtnNo & gstrctPPDispPart.strLocation & RTrim(gstrctPPDispPart.strItemInCode)
        LocationValueOne.Text = gstrctPPDispPart.strLocation1
        LocationValueTwo.Text = gstrctPPDispPart.strLocation2
        wfPart.Text = gstrctPPDispPart.strPartNoDisp
        ClValue.Text = gstrctPPDispPart.strCL
        ZValue.Text = gstrctPPDispPart.strZ
        ' The flag value 1 is the one fProcInput passes to fSetQty when storing the stock quantity
        ' under this key. wfQty2 reads the same key with flag 0.
        wfQty1.Text = gstrctPPDisp.fGetQty(RTrim(strDispItemcode), 1)
        wfQty2.Text = gstrctPPDisp.fGetQty(RTrim(strDispItemcode), 0)
        ' The tag-scan count shown is reset to "0" on every redisplay, including after F1 to F4
        ' re-sorts.
        TagScanValue.Text = "0"
        wfName.Text = gstrctKDHT.strUserName

    End Sub

    '/////////////////////////////////////////////////////////////////////////
    '   モジュール名：スキャンイベント(Handだけでなく。PPCのスキャンボタンでも同じ動作)
    '   機能：
    '   備考：
    '/////////////////////////////////////////////////////////////////////////

    Private Sub btScanLib_OnScan(ByVal result As String)
        ' Flow: validate the raw scan, classify it with fProcInput, then react to mint7025status.
        ' A non-zero return from fProcInput means a data step exited or threw, and only a DB Error
        ' box is shown.
        Dim strCode As String
        Dim intRC As Integer

        '   ◆スキャンコードの取り込み
        strCode = result
        '   ◆コードの妥当性チェック
        If Not fCheckCode(strCode) Then
            ' A code failing fCheckCode is rejected before fProcInput, so mint7025status keeps its
            ' previous value.
            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Exit Sub
        End If

        '   ◆コードの取込み処理
        intRC = fProcInput(RTrim(strCode))

        If intRC = 0 Then
            '   ◆戻り値別処理

            Select Case mint7025status
                ' MENUBACK, and INIT, which has no case here, do nothing: the form stays open and
                ' scanning stays enabled.
                Case M7025_STATUS.MENUBACK
                Case M7025_STATUS.NOTCD
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    ' The scanned code is written to the output log with the error id, as well as
                    ' beeping.
                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX7E25", "P*************************", strCode)
                Case M7025_STATUS.NONG
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                Case M7025_STATUS.QTYNG
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                Case M7025_STATUS.SRLNG
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                Case M7025_STATUS.SSTNG
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                Case M7025_STATUS.LOCNG
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                Case M7025_STATUS.DSCAN
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                Case M7025_STATUS.NOTT
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX7E40", "P*************************", strCode)
                ' The handler is removed and the scanner disabled before Close, so no further scan
                ' reaches a closing form. gintStatus tells the caller which screen follows.
                Case M7025_STATUS.DONE
                    '7025E20に遷移する

                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 9

                    '7025が閉じられてしまう
                    Me.Close()
                ' Reached both for a matching T location tag and for the OCNEXTLCTN code.
                ' gintStatus 10 hands over to the next-location flow.
                Case M7025_STATUS.SEARCH
                    '7025E30遷移
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 10
                    Me.Close()
                ' The NOTPACK, ZEROOK and ALLCANCEL cases follow the same close sequence as DONE,
                ' differing only in the gintStatus value they leave.
                Case M7025_STATUS.NOTPACK           '7025E17-1
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 12
                    Me.Close()
                Case M7025_STATUS.ZEROOK            '7025E17-3
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 14
                    Me.Close()
                Case M7025_STATUS.ALLCANCEL         '7025E17-4
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 13
                    Me.Close()
            End Select
        Else
            ' Shown whenever fProcInput returns -1. Scanning stays enabled, so the operator can
            ' scan again after dismissing it.
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

    End Sub


    '/////////////////////////////////////////////////////////////////////////
    '   モジュール名：メイン関数
    '   機能：
    '   備考：
    '/////////////////////////////////////////////////////////////////////////
    Public Sub sMain()
        'スキャンイベントにトリガーした
    End Sub


    '/////////////////////////////////////////////////////////////////////////
    '   モジュール名：入力タグデータ処理
    '   機能：入力タグデータの妥当性チェックと更新処理
    '   備考：
    '/////////////////////////////////////////////////////////////////////////
    Private Function fProcInput(ByVal pstrInput As String) As Integer

        '変数定義
        Dim intRCode As Integer
        Dim intLength As Integer
        Dim w_strctParts As PART
        Dim w_strctCParts As PART
        Dim intRC As Integer
        Dim intScanFormat As Integer
        Dim strCode As String
        Dim strKey As String
        ' Eight column-name/value pairs (indexes 0 to 7) used as the search key for fOpenStock.
        ' They are filled only when tmpStrCP has a row.
        Dim w_strFileSearchDir(7) As String
        Dim w_strFileSearchVal(7) As String
        ' Three column-name/value pairs passed to fOpenPackCP to locate the pack record.
        Dim strARM(2) As String
        Dim strARMKey(2) As String

        '   初期値設定
        fProcInput = -1
        ' The result starts at -1 and stays so on every Exit Function and in the Catch. The caller
        ' treats that as a DB error. Every classification path instead sets mint7025status and
        ' returns 0.
        Try
            '   ◆桁数チェック

            If pstrInput.Length = 19 Then
                '   ***** Ｓ台帳用ラベルスキャン *****
                '仕入れものの現品票
                intScanFormat = 2
            ElseIf pstrInput.Length = 25 Then
                ' 完成品
                intScanFormat = 0
            Else
                ' A length of 19 gives format 2 and 25 gives format 0. Any other length gives -1,
                ' which sends a P label to NOTCD below. The format is also passed to fOpenStock
                ' and fUpdProc2, and format 2 decides whether -2 from fOpenStock means LOCNG.
                intScanFormat = -1
            End If

            '   ◆コード別処理
            '   ＯＣコードの場合
            If pstrInput = "OCMENUBACK" Then
                '   ＯＣメニュー(7010)へ戻る
                mint7025status = M7025_STATUS.MENUBACK
                ' The handler has no action for MENUBACK, so this code only changes the status.
                Return 0
            ElseIf pstrInput = "OCNOTPACK" Then
                mint7025status = M7025_STATUS.NOTPACK           '7025E17-1
                Return 0
            ElseIf pstrInput = "OCALLCAN" Then
                mint7025status = M7025_STATUS.ALLCANCEL         '7025E17-4
                Return 0
            ElseIf pstrInput = "OCMTLINFO" Then
                ' OCMTLINFO resets the status to INIT, which the handler ignores.
                mint7025status = M7025_STATUS.INIT
                Return 0

                '   *****  Ａ台帳用大番票7027  *****
            Else
                ' Tested before the "?????" location check, so OCZEROOK works even when the
                ' location is unchecked. Every code tested later does not.
                If pstrInput = "OCZEROOK" Then      '7025E20
                    mint7025status = M7025_STATUS.ZEROOK '7025E17
                    Return 0
                End If

                '***** 現品票区分  *****
                '未検品の在庫場所である(スキャン済みで　o")
                If gstrctPPDispPart.strLocation = "?????" Then
                    ' With the location still "?????", T tags, OCNEXTLCTN, P labels and any other
                    ' input all end here as INIT and are ignored.
                    mint7025status = M7025_STATUS.INIT
                    Return 0
                End If

                '   Ｔ台帳KEY
                If pstrInput.StartsWith("T") Then
                    ' A location tag matches only when it is 9 characters long and characters 5 to
                    ' 9 (right-trimmed) equal location1 & location2. Example: location1 "A1" and
                    ' location2 "-B2" match an input whose last five characters are "A1-B2",
                    ' giving SEARCH. Anything else gives NOTT.
                    intLength = pstrInput.Length
                    '  スキャンしたバーコードは在庫の場所と同じである。
                    '  (かつスキャンしたバーコードが”OA9-A0"フォーマットである)
                    If intLength = 9 And gstrctPPDispPart.strLocation1 & gstrctPPDispPart.strLocation2 = RTrim(Mid(pstrInput, 5)) Then
                        '   ＯＫスキャン画面
                        mint7025status = M7025_STATUS.SEARCH

                    Else
                        '   読んだバーコードは無いのでE26へ
                        mint7025status = M7025_STATUS.NOTT
                    End If
                    ' Both outcomes return 0 here, so a string starting with T never reaches the
                    ' P-label handling.
                    Return 0
                End If

                '   次のカートン
                If pstrInput = "OCNEXTLCTN" Then
                    '   在庫場所スキャン画面(7022)へ遷移
                    mint7025status = M7025_STATUS.SEARCH
                    ' Same status as a matching T tag: the operator can move on to the next
                    ' location without scanning its tag.
                    Return 0
                End If

                ' For a P label of length 19 or 25, characters 2 to 11 are rewritten through
                ' fBackDispItem and the rest is kept. sDecodeParts then reads fields from fixed
                ' positions of that rebuilt string.
                If pstrInput.StartsWith("P") Then
                    '   変換後バーコードの文字数チェック
                    ' ◆変換前の文字数がPDCHT完成品ラベル and 変換後の文字数がPDCHT完成品ラベル
                    If intScanFormat = 0 Or intScanFormat = 2 Then

                        '''''   ''' 完成品、部品出庫_インプットのバーコードを解析する
                        strCode = Mid(pstrInput, 1, 1) & fBackDispItem(Mid(pstrInput, 2, 10), True) & Mid(pstrInput, 12)

                        '   ''' 入力値から,パーツ情報の取得する（第１引数）
                        Call sDecodeParts(w_strctParts, strCode, gstrctPPDispPart.strSerial)
                        ' The expected side comes from the displayed part. strItemID, strPartNo,
                        ' strCL and strZnc are not compared, only the item code and the pack
                        ' quantity.
                        w_strctCParts.strItemID = gstrctPPDispPart.strItemInID

                        '   ''' 入力値から,パーツ情報の取得する（第１引数）
                        w_strctCParts.strItemCode = gstrctPPDispPart.strItemInCode '     中ケース製番
                        ' Expected quantity is the pack quantity. Example: a label field "00012"
                        ' becomes CInt 12, which matches strPackQty "12". A field "00010" gives
                        ' QTYNG.
                        w_strctCParts.strQty = gstrctPPDispPart.strPackQty
                        w_strctCParts.strSerial = gstrctPPDispPart.strSerial
                        w_strctCParts.StrLocation = gstrctPPDispPart.strLocation

                        '   バーコードの前半部：商品スリーブと情報が異なっている
                        If w_strctParts.strItemCode = w_strctCParts.strItemCode Then

                            '  数量が数値でない
                            If IsNumeric(w_strctParts.strQty) = False Then
                                ' Checked before CInt so a non-numeric label quantity ends as
                                ' NOTCD instead of throwing.
                                mint7025status = M7025_STATUS.NOTCD
                                Return 0
                            End If

                            '   スキャンした物と一致している数
                            If CInt(w_strctParts.strQty) <> CInt(w_strctCParts.strQty) Then
                                '   数量違い
                                mint7025status = M7025_STATUS.QTYNG
                                Return 0
                            End If

                            ' ◆ダブルスキャンチェックとデータ取得
                            intRCode = fCheckDScan(w_strctParts.strSerial)
                            ' -1 from the double-scan check aborts with the DB Error result. 1
                            ' means this serial was already scanned (DSCAN). Any other value
                            ' continues.
                            If intRCode = -1 Then
                                Exit Function
                            ElseIf intRCode = 1 Then
                                mint7025status = M7025_STATUS.DSCAN
                                Return 0
                            End If

                            'Ｔ台帳 退避
                            'パッケージメンバにスキャン前と後の全数データを移し変える
                            strARMKey(0) = "ItemCode"
                            ' Pack lookup keyed on item code, inner item code and planned serial
                            ' of the displayed part. tmpStrCP is read right after, so this call
                            ' must succeed first.
                            strARMKey(1) = "ItemInCode"
                            strARMKey(2) = "PlanSerial"

                            strARM(0) = gstrctPPDispPart.strItemCode
                            strARM(1) = gstrctPPDispPart.strItemInCode
                            strARM(2) = gstrctPPDispPart.strSerial
                            intRC = fOpenPackCP("PACKCPKEY06", "UPD_KEY01", strARMKey, strARM, False)
                            If intRC <> 0 Then
                                '   DB Errorへ遷移
                                Exit Function
                            End If
                            '   一括データに通常データを転送(DBの読み込みだけ)
                            Dim dicStrCP As New Dictionary(Of String, String)
                            Dim strPicsType, strConsignor, strCstmCode, strCenterCode, strBhk, strItemid, strItemCode As String
                            Dim strLctn, strStkItemCode, strStkQty As String

                            '
                            strPicsType = ""
                            strConsignor = ""
                            strCstmCode = ""
                            strCenterCode = ""
                            strBhk = ""
                            strItemid = ""
                            strItemCode = ""
                            ' Only the first pack row is used. A missing column leaves its value
                            ' "", and no row at all leaves the stock search arrays unfilled.
                            If tmpStrCP.Count > 0 Then
                                dicStrCP = tmpStrCP.Item(0)
                                Dim strValue As String = Nothing

                                If dicStrCP.TryGetValue("PicsType", strValue) Then
                                    strPicsType = RTrim(strValue)
                                End If
                                If dicStrCP.TryGetValue("Cstmid", strValue) Then
                                    strConsignor = RTrim(strValue)
                                End If
                                If dicStrCP.TryGetValue("CstmCode", strValue) Then
                                    strCstmCode = RTrim(strValue)
                                End If
                                If dicStrCP.TryGetValue("CenterCode", strValue) Then
                                    strCenterCode = RTrim(strValue)
                                End If
                                If dicStrCP.TryGetValue("Bhk", strValue) Then
                                    strBhk = RTrim(strValue)
                                End If
                                If dicStrCP.TryGetValue("ItemInID", strValue) Then
                                    strItemid = RTrim(strValue)
                                End If
                                If dicStrCP.TryGetValue("ItemInCode", strValue) Then
                                    strItemCode = RTrim(strValue)
                                End If

                                'Ｇ台帳Ｕｐｄａｔｅ・・
                                w_strFileSearchDir(0) = "PicsType"
                                w_strFileSearchVal(0) = RTrim(strPicsType)
                                w_strFileSearchDir(1) = "Cstmid"
                                w_strFileSearchVal(1) = RTrim(strConsignor)
                                w_strFileSearchDir(2) = "CstmCode"
                                w_strFileSearchVal(2) = RTrim(strCstmCode)

                                w_strFileSearchDir(3) = "CenterCode"
                                w_strFileSearchVal(3) = RTrim(strCenterCode)
                                w_strFileSearchDir(4) = "Bhk"
                                w_strFileSearchVal(4) = RTrim(strBhk)
                                w_strFileSearchDir(5) = "Itemid"
                                w_strFileSearchVal(5) = RTrim(strItemid)
                                w_strFileSearchDir(6) = "ItemCode"
                                w_strFileSearchVal(6) = RTrim(strItemCode)
                                w_strFileSearchDir(7) = "SerialNo"
                                w_strFileSearchVal(7) = w_strctParts.strSerial
                            End If

                            '   DBオープン完成品を追加＆表示（スキャン後の大番　ボタン操作用）
                            intRC = fOpenStock("STOCKKEY00", "UPD_KEY02", w_strFileSearchDir, w_strFileSearchVal, intScanFormat)
                            If intRC <> 0 Then
                                If intScanFormat = 2 And intRC = -2 Then
                                    mint7025status = M7025_STATUS.LOCNG
                                    Return 0
                                Else
                                    Exit Function
                                End If
                            End If

                            'DBアップデート
                            gstrctOMData.strTagData = ""
                            ' strTagData is cleared just before this update, which uses both
                            ' update keys and the scan format. A failure aborts with -1 after the
                            ' earlier lookups have already run.
                            intRC = fUpdProc2("UPD_KEY01", "UPD_KEY02", gstrctOMData.strTagData, intScanFormat)
                            If intRC <> 0 Then
                                Exit Function
                            End If

                            '   在庫データから数量を反映する
                            dicStrCP = New Dictionary(Of String, String)
                            strLctn = ""
                            strStkItemCode = ""
                            strStkQty = ""
                            ' The first stock row's location, item code and quantity are stored
                            ' under the key carton + location + item code, the same shape
                            ' sDisp7025 reads with fGetQty. fSetPkg marks the same key.
                            If tmpStrSTOCK.Count > 0 Then
                                dicStrCP = tmpStrSTOCK.Item(0)
                                Dim strStkValue As String = Nothing

                                If dicStrCP.TryGetValue("Location", strStkValue) Then
                                    strLctn = RTrim(strStkValue)
                                End If
                                If dicStrCP.TryGetValue("ItemCode", strStkValue) Then
                                    strStkItemCode = RTrim(strStkValue)
                                End If
                                If dicStrCP.TryGetValue("Qty", strStkValue) Then
                                    strStkQty = RTrim(strStkValue)
                                End If
                                strKey = gstrctPPDisp.strCrtnNo & RTrim(strLctn) & RTrim(strStkItemCode)
                                Call gstrctPPDisp.fSetQty(strKey, RTrim(strStkQty), 1)
                                Call gstrctPPDisp.fSetPkg(strKey, 1, 1)
                            End If

                            ' Counters rise once per accepted label and the part is unlocked
                            ' before DONE, even when no stock row was returned.
                            gstrctPPDisp.intNumOfScanned = gstrctPPDisp.intNumOfScanned + 1
                            gstrctOMData.intNumOfLblScanned = gstrctOMData.intNumOfLblScanned + 1
                            gstrctPPDispPart.bLocked = False
                            mint7025status = M7025_STATUS.DONE
                            Return 0
                        Else
                            '   商品違い
                            mint7025status = M7025_STATUS.NONG
                            ' The item code decoded from the label differs from the displayed
                            ' inner item code.
                            Return 0
                        End If

                    Else
                        '   変換後バーコードの条件を満たしていないため変換失敗
                        ' 変換前の文字数がDLCHT、PDCHTと違う
                        mint7025status = M7025_STATUS.NOTCD
                        ' A P label of any length other than 19 or 25 cannot be decoded.
                        Return 0
                    End If

                Else
                    '   数値以外
                    ' 変換後バーコードの先頭がP以外
                    mint7025status = M7025_STATUS.NOTCD
                    ' Anything not matched above and not starting with P is treated as an
                    ' unconvertible code.
                    Return 0
                End If
            End If
        Catch ex As Exception
            '   例外発生時のエラーメッセージ
            Call sErrLog(gAppName, "fProcInput", ex.ToString())
        End Try

    End Function


    ''' <summary>
    ''' Fixed positions in the rebuilt code: 1 item ID, 2 to 14 item code, 2 to 11 part number, 12
    ''' to 13 customer, 14 surface code, 15 to 19 quantity. Mid returns a shorter or empty string
    ''' past the end, so a short code yields empty fields instead of an error.
    ''' </summary>
    Private Sub sDecodeParts(ByRef strctParts As PART, ByVal strCode As String, ByVal strSerial As String)
        strctParts.strItemID = RTrim(Mid(strCode, 1, 1))        '   商品ID        1
        strctParts.strItemCode = RTrim(Mid(strCode, 2, 13))     '   商品コード    2
        strctParts.strPartNo = RTrim(Mid(strCode, 2, 10))       '   品番          2
        strctParts.strCL = RTrim(Mid(strCode, 12, 2))           '   客先          12
        strctParts.strZnc = RTrim(Mid(strCode, 14, 1))          '   表面処理      14
        strctParts.strQty = RTrim(Mid(strCode, 15, 5))          '   数量          15
        ' Only a 25-character code carries its own serial in positions 20 to 25. For other lengths
        ' the displayed part's serial is used, so the double-scan check then runs on that serial.
        ' The length tested is that of the rebuilt string.
        If strCode.Length = 25 Then
            strctParts.strSerial = RTrim(Mid(strCode, 20, 6))   '   シリアル（最後）
        Else
            strctParts.strSerial = strSerial
        End If
    End Sub

    ''' <summary>
    ''' F1 to F4 each re-sort the pack list with a different sort constant, reset
    ''' gstrctCALNOREX.intIndex to 0, search the first entry again and redisplay. Enter and all
    ''' other keys do nothing.
    ''' </summary>
    Private Sub frm7025_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode.ToString()
            Case "Return"
            Case "F1"
                Dim intRC As Integer
                ' A DB error only shows a message. The index reset, search and redisplay still run
                ' afterwards.
                intRC = SortPackCarton(G_CONST_SORT_ASCEND)
                If intRC = -1 Then                      'エラー
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
                '　ポインタ設定
                gstrctCALNOREX.intIndex = 0
                '   PACKCPからＰサーチ
                intRC = fSrchPackCP4Ohmono(2)
                If intRC = -1 Then                      'エラー
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
                Call sDisp7025()

            ' Same sequence as F1 with the descending sort constant.
            Case "F2"
                Dim intRC As Integer
                intRC = SortPackCarton(G_CONST_SORT_DESCEND)
                If intRC = -1 Then                      'エラー
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
                '　ポインタ設定
                gstrctCALNOREX.intIndex = 0
                '   PACKCPからＰサーチ
                intRC = fSrchPackCP4Ohmono(2)
                If intRC = -1 Then                      'エラー
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If

                Call sDisp7025()

            ' Same sequence with the G_CONST_SORT_PASCEND constant.
            Case "F3"
                Dim intRC As Integer
                intRC = SortPackCarton(G_CONST_SORT_PASCEND)
                If intRC = -1 Then                      'エラー
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
                '　ポインタ設定
                gstrctCALNOREX.intIndex = 0
                '   PACKCPからＰサーチ
                intRC = fSrchPackCP4Ohmono(2)
                If intRC = -1 Then                      'エラー
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If

                Call sDisp7025()

            ' Same sequence with the G_CONST_SORT_PDESCEND constant.
            Case "F4"
                Dim intRC As Integer
                intRC = SortPackCarton(G_CONST_SORT_PDESCEND)
                If intRC = -1 Then                      'エラー
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
                '　ポインタ設定
                gstrctCALNOREX.intIndex = 0
                '   PACKCPからＰサーチ
                intRC = fSrchPackCP4Ohmono(2)
                If intRC = -1 Then                      'エラー
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
                Call sDisp7025()

            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Activated can fire many times. The scanHandler flag prevents a second AddHandler, which
    ''' would run btScanLib_OnScan more than once per scan.
    ''' </summary>
    Private Sub frm7025_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'バーコードスキャン
        If scanHandler = False Then
            scanLib = BtScanLib.getInstance()
            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            'Debug
            scanLib.Debug = False
            scanLib.Enable()
        End If
    End Sub
End Class

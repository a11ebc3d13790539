' Runs one scanning screen of a handheld app. Each barcode from the BtScan2 scanner passes through
' wfBarcodeMain, wfCheckBarcode and wfProcInput. A control code (OCOTHER, OCMENUBACK, OCCANCEL,
' OCOK) is acted on directly; any other barcode is looked up in PACKPLAN, VANPJ or PACKCJ by its
' first letter and, when found, appended to gstructHtData.SUB_ITEM. The per-scan record
' mstructItem is cleared, filled from the barcode, completed from the first query row shared
' through tmpStr_TBLKEY, then stored by wsGetScanData. wsSetNextStatus turns mintStatus into the
' next gintStatus and closes the form, and OCOK inserts one MOVEJ row per collected item.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Collections.Generic 
Imports PMMV1000.clsPublicHT

''' <summary>
''' Collected items are kept in gstructHtData rather than in the form. Every path in this class that
''' calls Me.Close sets gintStatus first, so the next screen is always chosen from gintStatus.
''' </summary>
Public Class frmPMMV1015

    '*******************************************************
    '   作機名，状態定数
    '*******************************************************

    Private Enum M_STATUS As Integer
        ''' <summary>
        ''' Result codes written while a scan is processed. Only MENUBACK, CANCEL, SCAN_OK and
        ''' SCAN_NEXT make wsSetNextStatus close the form. INIT and the error codes leave it open so
        ''' the operator can scan again. INIT is pinned to 0 and the rest follow in declaration
        ''' order.
        ''' </summary>
        INIT = 0
        MENUBACK
        CANCEL
        ERROR_ID
        DATA_NOT
        DBL_SCAN
        ERROR_OTHER
        SCAN_OTHER
        SCAN_ZERO
        SCAN_OK
        SCAN_NEXT
    End Enum

    '*******************************************************
    '   作機名定数,変数
    '*******************************************************

    Dim btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Becomes True once Activated has attached btScanLib_OnScan, so a later activation of the same
    ''' form doesn't attach a second handler and run every scan twice.
    ''' </summary>
    Dim scanHandler As Boolean = False

    ''' <summary>
    ''' Rows from the most recent SELECT; each row is a dictionary from column name to value.
    ''' </summary>
    Dim tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count returned by dbClient.Execute for the last MOVEJ insert; zero makes wfSetDataSub
    ''' report failure.
    ''' </summary>
    Dim affected_rows As Integer
    ''' <summary>
    ''' Set to the same list as tmpStr right after each SELECT. wsGetData_Parts, wsGetData_Case and
    ''' wsGetData_Carton read only its first row.
    ''' </summary>
    Public tmpStr_TBLKEY As List(Of Dictionary(Of String, String))

    ''' <summary>
    ''' Outcome of the current scan, read by wsSetNextStatus. It isn't cleared between scans, so it
    ''' holds whatever value the last code path stored.
    ''' </summary>
    Private mintStatus As M_STATUS

    ''' <summary>
    ''' Record for the barcode being processed. The wfCheck*Main methods reset it with Initialize
    ''' before filling it, and wsGetScanData stores it into SUB_ITEM.
    ''' </summary>
    Private mstructItem As G_STRUCT_HTSUB

    ''' <summary>
    ''' Labels that wsDisp shows in wfType for LastID "P", "A", "C" and "OCOTHER"; the Other label
    ''' is also forced whenever OtherScan is set.
    ''' </summary>
    Private Const M_CONST_TYPE_PARTS As String = "[Parts]"
    Private Const M_CONST_TYPE_CASE As String = "[Case]"
    Private Const M_CONST_TYPE_CARTON As String = "[Carton]"
    Private Const M_CONST_TYPE_OTHER As String = "[Other]"

    '*******************************************************
    '   フォームキーダウンイベント
    '   機能：キー入力を読み込む
    '*******************************************************
    Private Sub frmPMMV1015_KeyDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyDown

        Dim strKey As String
        strKey = e.KeyCode.ToString
        Select Case strKey
            Case "Return"                           '改行キー（ハンディ読込時）
            Case "F1"                               'F1キー(仮)
            ' F2 abandons the screen the same way wsSetNextStatus leaves it, detaching and
            ' disabling the scanner first, but hands over QUIT. Return and F1 are matched and
            ' ignored.
            Case "F2"                               '中止ボタン(仮)
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = G_ENUM_STATUS.QUIT     '終了
                Me.Close()                          '閉じる
            Case Else

        End Select

    End Sub
    '
    '------------------------------------------------------------------------------------
    '   フォームロードイベント
    '------------------------------------------------------------------------------------
    '
    Private Sub frm_Load( _
         ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intRet As Integer                       '関数用戻り値

        ' A screen 240 pixels wide makes VGAtoQVGA adjust this form before anything is shown.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            'VGA→QVGA
            Call VGAtoQVGA(Me)
        End If

        '展開されている関数名の設定
        gstrFuncName = "frm_Load"
        ' Status is reset and the shared data initialized before wsDisp, because wsDisp reads
        ' ITEM_COUNT, LastID, OtherScan and the last-item info lines from gstructHtData. Any
        ' exception here is logged and shown, and the screen ends with QUIT.
        Try
            'ステータス初期化
            mintStatus = M_STATUS.INIT

            'データ部初期化
            gstructHtData.Initialize(gintStatus)
            '画面表示
            Call wsDisp()
            'メイン処理
            Call wsMain()

        Catch ex As Exception
            gintStatus = G_ENUM_STATUS.QUIT
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end 
            Me.Close()                              'フォームを閉じる
        End Try
    End Sub
    '
    '*************************************************************
    '       バーコードスキャン発生イベント
    '*************************************************************
    '
    Private Sub btScanLib_OnScan(ByVal result As String)
        ' Runs for each decoded barcode. The Boolean from wfBarcodeMain is discarded, so the
        ' result reaches the user only through mintStatus and a possible form close.
        Call wfBarcodeMain(result)          'btScanLibから返ってくる
    End Sub

    '
    '************************************************************
    '   メインルチン
    '（戻り値）　なし
    '************************************************************
    '
    Sub wsMain()
       
    End Sub
    '************************************************************
    '   画面表示
    '（戻り値）　なし
    '************************************************************
    Private Sub wsDisp()
        ' Refreshes the labels from gstructHtData. The count is right-aligned in two characters: 3
        ' shows as " 3", while 123 stays "123". strType stays empty when LastID matches none of
        ' the four codes.
        Dim strType As String = ""

        'Wファイル更新
        wfCount.Text = gstructHtData.ITEM_COUNT.ToString.PadLeft(2)
        Select Case gstructHtData.LastID
            Case "P"
                strType = M_CONST_TYPE_PARTS
            Case "A"
                strType = M_CONST_TYPE_CASE
            Case "C"
                strType = M_CONST_TYPE_CARTON
            Case "OCOTHER"
                strType = M_CONST_TYPE_OTHER
        End Select
        ' OtherScan takes precedence over LastID, so once Other mode is on the label reads [Other]
        ' whatever LastID holds.
        If gstructHtData.OtherScan = True Then
            strType = M_CONST_TYPE_OTHER
        End If
        wfType.Text = strType
        ' Each info line gets a single leading space; the user name comes from PPHT_STR.
        wfInfo1.Text = Space(1) & gstructHtData.LastInfo1
        wfInfo2.Text = Space(1) & gstructHtData.LastInfo2

        wfName.Text = PPHT_STR.strUserName

    End Sub

    '
    '************************************************************
    '   ステータス変更
    '   機能：実行した処理より次のステータスを設定
    '         ハンディメニューへのキーに応じてメニューへ
    '（戻り値）　なし
    '************************************************************
    Private Sub wsSetNextStatus()
        '展開されている関数名の設定
        gstrFuncName = "wsSetNextStatus"
        Try
            ' Decides whether this scan ends the screen. Each exit removes the scan handler before
            ' disabling the scanner, so no further scan reaches wfBarcodeMain on a closing form.
            ' The four exits differ only in what they hand over: NAME for menu-back, ITEM_FIRST
            ' for cancel, IP_SCAN after OK and ITEM_SCAN after an accepted item.
            Select Case mintStatus
                Case M_STATUS.INIT

                    '放置状態からのステータスは次工程へ
                Case M_STATUS.MENUBACK                      'メニューに戻る
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = G_ENUM_STATUS.NAME    'メニュー | 名入力へ
                    Me.Close()                              'この画面の終了

                Case M_STATUS.CANCEL
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = G_ENUM_STATUS.ITEM_FIRST '初回アイテムバーコード待ち
                    Me.Close()

                ' INIT and the error results fall through with no action. The form stays open and
                ' the scanner stays enabled, so the next scan is processed normally.
                Case M_STATUS.ERROR_ID
                Case M_STATUS.DATA_NOT
                Case M_STATUS.DBL_SCAN

                Case M_STATUS.SCAN_ZERO
                Case M_STATUS.SCAN_OTHER
                Case M_STATUS.ERROR_OTHER

                Case M_STATUS.SCAN_OK
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = G_ENUM_STATUS.IP_SCAN
                    Me.Close()

                Case M_STATUS.SCAN_NEXT
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = G_ENUM_STATUS.ITEM_SCAN
                    Me.Close()

            End Select

        Catch ex As Exception
            ' On an exception the scanner is not detached here; the screen simply closes with
            ' QUIT.
            Call sErrLog(gAppName, gstrFuncName, ex.ToString())
            gintStatus = G_ENUM_STATUS.QUIT
            Me.Close()                              'フォームを閉じる
        End Try
    End Sub

    '************************************************************
    '   バーコード入り口
    '   返り値 True : 読み込み作業継続  False：読み込み作業終了
    '************************************************************
    Private Function wfBarcodeMain(ByVal result As String) As Boolean

        '展開されている関数名の設定
        gstrFuncName = "wfBarcodeMain"

        Dim strInput As String              'パラメータ用

        strInput = result

        ' Returns True only when both steps pass and wsSetNextStatus has run. On False, mintStatus
        ' and the form stay as the failing step left them. wfCheckBarcode takes strInput by
        ' reference, so wfProcInput gets the normalized barcode, not result as scanned.
        Try
            '入力したバーコードのタイプをチェックする
            If wfCheckBarcode(strInput) = False Then
                '汎用終了処理（開放など）
                Return False
            End If

            '処理メイン
            If wfProcInput(strInput) = False Then
                '汎用終了処理（開放など）
                Return False
            End If
            '次のステータス設定(ファンクション)
            Call wsSetNextStatus()                  '次のステータス判断
            Return True

        Catch ex As Exception
            ' After the Catch runs, the function ends without a Return, so VB yields the default
            ' False.
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT         'Quit
            Call Me.Close()                         'フォームを閉じる

        End Try
    End Function

    '************************************************************
    '   ★バーコードタイプチェック
    '   機能：バーコードのタイプをチェック（判別文字及び形式）
    '   返り値 True : OK  False：NG
    '************************************************************
    Private Function wfCheckBarcode(ByRef pstrInput As String) As Boolean
        '展開されている関数名の設定
        gstrFuncName = "wfCheckBarcode"

        Try
            ' In Other mode every barcode passes; only strings whose second and third characters
            ' are "OC" go through fCheckCode. Example: "BOCOK" has "OC" at index 1 and is checked
            ' unchanged. "B1234" becomes "1234". "OCOK" passes untouched because its second and
            ' third characters are "CO".
            If gstructHtData.OtherScan = True Then
                'その他の処理

                'B と OC で始まる場合
                If pstrInput.Length > 2 AndAlso pstrInput.Substring(1, 2) = "OC" Then
                    'OC始まりならフォーマットのチェック
                    If gclsPubHT.fCheckCode(pstrInput) = False Then
                        Return False
                    End If

                    '前半にBが付加された場合は切り取る
                Else
                    ' Only one leading B is removed, and only when the OC test above did not
                    ' match.
                    If pstrInput.StartsWith("B") = True Then
                        pstrInput = pstrInput.Substring(1)
                    End If
                End If

                Return True
            End If

            ' Check if started by B and invalid length, take last 16 digits.
            If pstrInput.StartsWith("B") = True AndAlso pstrInput.Length = 17 Then
                ' Example: "B" followed by 16 characters becomes those 16 characters. A B-prefixed
                ' string of any other length is left as it is.
                pstrInput = pstrInput.Substring(1, 16)
            End If

            '@@@ If the input data doesn't match any code kind conditions, try to validate it as a case no.
            If pstrInput.StartsWith("A") = True AndAlso pstrInput.Length = 16 Then
                ' A 16-character string starting with A is accepted without fCheckCode. With the
                ' step above, "BA" plus 15 more characters (17 in all) is cut to an A code and
                ' accepted here.
                Return True
            End If

            ' Everything else, including the OC control codes when OtherScan is False, must pass
            ' fCheckCode to reach wfProcInput.
            If gclsPubHT.fCheckCode(pstrInput) = False Then
                Return False
            End If
            Return True

        Catch ex As Exception
            ' On an exception the form is closed and the function returns the default False, so
            ' wfBarcodeMain stops before wfProcInput.
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT         'Quit
            Call Me.Close()                         'フォームを閉じる

        End Try
    End Function

    '************************************************************
    '   処理メイン
    '   機能：読込機,Btn設定

    '   返り値 True : OK  False:NG
    '************************************************************
    Private Function wfProcInput(ByVal pstrInput As String) As Boolean
        '展開されている関数名の設定
        gstrFuncName = "wfProcInput"

        ' Set to True by the P, A, C or other check method only when the item is found or
        ' accepted. It decides whether the scan is stored.
        Dim blnDataOK As Boolean = False        ' データOK

        Try
            '問題バーコードの場合
            If wfOCBarcode(pstrInput) = True Then
                Return True
            End If

            '重複スキャンチェック
            If wfCheckDoubleScan(pstrInput) = False Then
                Return True
            End If

            'ID判断
            If wfCheckBarcodeID(pstrInput) = gstructHtData.OtherScan Then
                mintStatus = M_STATUS.ERROR_ID
                Return True
            End If

            ' Select Case True runs the first case whose prefix test is True. A False from a check
            ' method means its handler has already closed the form, and it is passed straight up.
            Select Case True
                Case pstrInput.StartsWith("P")
                    If wfCheckPartsMain(pstrInput, blnDataOK) = False Then
                        Return False
                    End If

                Case pstrInput.StartsWith("A")
                    If wfCheckCaseMain(pstrInput, blnDataOK) = False Then
                        Return False
                    End If

                Case pstrInput.StartsWith("C")
                    If wfCheckCartonMain(pstrInput, blnDataOK) = False Then
                        Return False
                    End If

                Case Else
                    If wfCheckOtherMain(pstrInput, blnDataOK) = False Then
                        Return False
                    End If
            End Select

            ' Not found or not matched: True still lets wsSetNextStatus run, but nothing is
            ' stored, and the status is whatever the check method set or left.
            If blnDataOK = False Then
                Return True
            End If

            'データ取得
            Call wsGetScanData()

            'ステータス設定
            mintStatus = M_STATUS.SCAN_NEXT

            ' SCAN_NEXT makes wsSetNextStatus close the form with ITEM_SCAN, so every stored item
            ' ends this screen.
            Return True

        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT         'Quit
            Call Me.Close()                         'フォームを閉じる

        End Try
    End Function

    '************************************************************
    '   ★バーコードＩＤチェック
    '   機能：バーコードの判別文字がどのＩＤか判断
    '   返り値 P:品番　A:荷番　C:カートンNo
    '************************************************************
    Private Function wfCheckBarcodeID(ByVal pstrInput As String) As Boolean
        '展開されている関数名の設定
        gstrFuncName = "wfCheckBarcodeID"

        ' Only the first character is tested. "P", "A" and "C" give True; anything else, including
        ' an empty string, gives False. Exceptions are rethrown to wfProcInput's handler.
        Try
            If pstrInput.StartsWith("P") = True Then
                Return True

            ElseIf pstrInput.StartsWith("A") = True Then
                Return True

            ElseIf pstrInput.StartsWith("C") = True Then
                Return True

            Else
                Return False
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '************************************************************
    '   OCバーコードチェック
    '   返り値 True : OK  False:NG
    '   機能：文字列の後ろのスペースは関係ないので取り、一致する文字なら
    '         その文字に該当する関数やメニューへ
    '         問題バーコードでなければ取り除かない
    '************************************************************
    Private Function wfOCBarcode(ByVal pstrInput As String) As Boolean

        '展開されている関数名の設定
        gstrFuncName = "wfOCBarcode"

        Try
            ' Trailing spaces are ignored only for matching; pstrInput itself is unchanged, so a
            ' barcode that isn't a control code keeps its spaces. Example: "OCOK  " matches OCOK.
            Dim strInput As String = pstrInput.TrimEnd()
            Select Case strInput
                ' wfOtherMain refuses when items are already stored and leaves ERROR_OTHER.
                ' Otherwise it turns Other mode on and SCAN_OTHER is set, which wsSetNextStatus
                ' leaves open.
                Case "OCOTHER"
                    'その他
                    If wfOtherMain() = False Then
                        Return True
                    End If

                    mintStatus = M_STATUS.SCAN_OTHER
                    Return True

                ' Menu-back and cancel need no further check; the status alone makes
                ' wsSetNextStatus close the form.
                Case "OCMENUBACK"
                    mintStatus = M_STATUS.MENUBACK
                    Return True

                Case "OCCANCEL"
                    mintStatus = M_STATUS.CANCEL
                    Return True

                ' wfOKMain writes the MOVEJ rows. On refusal it leaves SCAN_ZERO or the earlier
                ' status and the form stays open; on success SCAN_OK closes it with IP_SCAN.
                Case "OCOK"
                    'ＯＫ処理
                    If wfOKMain() = False Then
                        Return True
                    End If
                    mintStatus = M_STATUS.SCAN_OK
                    Return True

                ' False tells wfProcInput to treat the barcode as an item.
                Case Else
                    Return False

            End Select

        Catch ex As Exception
            ' Exceptions rethrown by wfOtherMain, wfOKMain and the methods wfOKMain calls land
            ' here. The function then returns the default False.
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる

        End Try
    End Function

    '************************************************************
    '   重複スキャンチェック
    '   返り値 True : OK  False:NG
    '************************************************************
    Private Function wfCheckDoubleScan(ByVal pstrInput As String) As Boolean
        '展開されている関数名の設定
        gstrFuncName = "wfCheckDoubleScan"

        Dim i As Integer

        Try
            ' Compares against ScanBarcode, the normalized barcode saved by each check method, for
            ' indices 0 to ITEM_COUNT - 1. With ITEM_COUNT 0 the loop is skipped and True is
            ' returned. The comparison is exact, so the same code with an extra trailing space
            ' counts as new.
            For i = 0 To gstructHtData.ITEM_COUNT - 1

                If gstructHtData.SUB_ITEM(i).ScanBarcode = pstrInput Then

                    mintStatus = M_STATUS.DBL_SCAN
                    Return False
                End If
            Next

            Return True

        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる
        End Try
    End Function

    '************************************************************
    '   データ取得
    '   返り値 なし
    '************************************************************
    Private Sub wsGetScanData()

        ' The scan date and time are stamped on the record just before it is stored.
        mstructItem.MoveSDate = Date.Today.ToString("yyyyMMdd")
        mstructItem.MoveSTime = Now.ToString("HHmmss")

        ' The array grows to exactly ITEM_COUNT + 1 elements and the record goes into the new last
        ' slot. Example: with ITEM_COUNT 2 the bounds become 0 to 2, the record lands at index 2
        ' and ITEM_COUNT becomes 3.
        ReDim Preserve gstructHtData.SUB_ITEM(gstructHtData.ITEM_COUNT)
        gstructHtData.SUB_ITEM(gstructHtData.ITEM_COUNT) = mstructItem

        ' ITEM_COUNT is raised only after the store, so it matches the number of filled slots.
        gstructHtData.ITEM_COUNT += 1

        ' LastID and the two info lines feed wsDisp. The "O" id of Other-mode barcodes falls to
        ' Case Else and becomes "OCOTHER", which wsDisp shows as [Other].
        Select Case mstructItem.ItemId
            Case "P"
                gstructHtData.LastID = "P"
                gstructHtData.LastInfo1 = gclsPub.fItemCodeDispChg(mstructItem.PartNo & mstructItem.PartCL & mstructItem.Znc).TrimEnd()
                ' Example: Qty "5" gives " Qty:5", padded to 13 characters, followed by the serial
                ' number.
                gstructHtData.LastInfo2 = (" Qty:" & mstructItem.Qty).PadRight(13) & mstructItem.SerialNo
                '******************************************************
            Case "A"
                gstructHtData.LastID = "A"
                gstructHtData.LastInfo1 = gclsPubHT.DispCode_Alratra(mstructItem.Msc, mstructItem.Pnt, mstructItem.Trm)
                gstructHtData.LastInfo2 = gclsPubHT.DispCode_CaseNo(mstructItem.Lot, mstructItem.Gr, mstructItem.Seq)
            Case "C"
                gstructHtData.LastID = "C"
                gstructHtData.LastInfo1 = gclsPubHT.DispCode_Alratra(mstructItem.Msc, mstructItem.Pnt, mstructItem.Trm)
                ' Same layout as for parts: the case-number display is padded to 13 characters and
                ' the carton number follows.
                gstructHtData.LastInfo2 = gclsPubHT.DispCode_CaseNo(mstructItem.Lot, mstructItem.Gr, mstructItem.Seq).PadRight(13) & mstructItem.CartonNo
            Case Else
                gstructHtData.LastID = "OCOTHER"
                gstructHtData.LastInfo1 = ""
                gstructHtData.LastInfo2 = ""
        End Select
    End Sub

    '************************************************************
    '   パーツコード チェック メイン
    '   返り値 True : OK  False:NG
    '************************************************************
    Private Function wfCheckPartsMain(ByVal pstrInput As String, ByRef pOK As Boolean) As Boolean
        '展開されている関数名の設定
        gstrFuncName = "wfCheckPartsMain"

        ' Set by wfExistPackPlan when PACKPLAN has a matching row.
        Dim blnExist As Boolean = False
        Try
            ' Initialize clears the previous scan's fields. ScanBarcode then keeps the normalized
            ' input for wfCheckDoubleScan on later scans.
            mstructItem.Initialize()
            mstructItem.ScanBarcode = pstrInput

            'バーコードを分割し、内部変数に保持
            Call wsDivBarcodeParts(pstrInput)

            '移動アイテム存在チェックメイン
            If wfExistPackPlan(pstrInput, blnExist) = False Then
                ' False means wfExistPackPlan has already closed the screen with QUIT.
                Return False
            End If

            If blnExist = False Then
                Return True
            End If

            ' pOK tells wfProcInput to store the record through wsGetScanData.
            pOK = True

            Return True

        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる
        End Try
    End Function

    '************************************************************
    '   パーツコード分割
    '   機能：入力バーコードよりパーツコードの部品を分割
    '   返り値 適合キー数
    '************************************************************
    Private Sub wsDivBarcodeParts(ByVal pstrInput As String)
        '展開されている関数名の設定
        gstrFuncName = "wsDivBarcodeParts"

        Try
            'データ開放
            mstructItem.ItemId = "P"
            mstructItem.ItemCode = pstrInput                                            'アイテムCD

            'バーコードを分割し、内部変数に保持
            mstructItem.PartCL = gclsPubHT.BarcodeDiv_Parts(pstrInput, clsPublicHT.Barcode_GetType_Parts.PartCL)
            ' PartNo is forced to exactly 10 characters: a 7-character value gains 3 spaces, and a
            ' 12-character one keeps its first 10.
            mstructItem.PartNo = gclsPubHT.fPartNo_DispToCode(gclsPubHT.BarcodeDiv_Parts(pstrInput, clsPublicHT.Barcode_GetType_Parts.PartNo)).PadRight(10).Substring(0, 10)
            mstructItem.Znc = gclsPubHT.BarcodeDiv_Parts(pstrInput, clsPublicHT.Barcode_GetType_Parts.Znc)              'Znc
            mstructItem.SerialNo = gclsPubHT.BarcodeDiv_Parts(pstrInput, clsPublicHT.Barcode_GetType_Parts.SerialNo)    'SerialNo
            mstructItem.Qty = gclsPubHT.BarcodeDiv_Parts(pstrInput, clsPublicHT.Barcode_GetType_Parts.Qty)              '数量
            ' IsNumeric returns a Boolean, and comparing it with Nothing compares with False. So a
            ' non-numeric quantity such as "12a" or "" is replaced by "0" before fParamShow
            ' formats it.
            If IsNumeric(mstructItem.Qty) = Nothing Then
                mstructItem.Qty = "0"
            End If
            mstructItem.Qty = gclsPub.fParamShow(mstructItem.Qty, SHOW_PARAM.Num, 0, 0)         '数量

            ' Bhk comes from gstructHtData and is one of the PACKPLAN lookup keys. DisplayItem is
            ' then built from the 10-character PartNo, PartCL and Znc.
            mstructItem.Bhk = gstructHtData.Bhk

            '表示用アイテムコード作成
            mstructItem.DisplayItem = gclsPub.fItemCodeDispChg(mstructItem.PartNo & mstructItem.PartCL & mstructItem.Znc).TrimEnd()
        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる
        End Try
    End Sub

    '************************************************************
    '   T_PACKPLAN存在チェック
    '   movestat 07:客先中
    '   機能：存在する場合　０　存在しない場合　NotＯＫです
    '         07(客先中)であればすべての状態を確認
    '   返り値 20.09.09 対応　number　→　if文
    '************************************************************
    Private Function wfExistPackPlan(ByVal pstrInput As String, ByRef vblnExist As Boolean) As Boolean
        '展開されている関数名の設定
        gstrFuncName = "wfExistPackPlan"

        Dim strKey() As String              'キー項目
        Dim strKeyValue() As String         'キー項目の値
        Dim strSelect As String             '検索用パラメータ
        Dim TblKey As String = "TBLKEY"

        Try

            'キー項目とその値を取得
            Call wsSearchKey_PackPlan_Key07(strKey, strKeyValue)

            'SELECT文の WHERE 以降を作成
            strSelect = ""
            ' The WHERE clause pairs strKey(i) with strKeyValue(i) for i from 0 to 9, joined by
            ' "and". Each value is quoted after wfSqlValue doubles its apostrophes; a Bhk value
            ' "O'1" becomes Bhk = 'O''1'.
            strSelect = strKey(0) & " = '" & wfSqlValue(strKeyValue(0)) & "'"
            strSelect = strSelect & " and " & strKey(1) & " = '" & wfSqlValue(strKeyValue(1)) & "'"
            strSelect = strSelect & " and " & strKey(2) & " = '" & wfSqlValue(strKeyValue(2)) & "'"
            strSelect = strSelect & " and " & strKey(3) & " = '" & wfSqlValue(strKeyValue(3)) & "'"
            strSelect = strSelect & " and " & strKey(4) & " = '" & wfSqlValue(strKeyValue(4)) & "'"
            strSelect = strSelect & " and " & strKey(5) & " = '" & wfSqlValue(strKeyValue(5)) & "'"
            strSelect = strSelect & " and " & strKey(6) & " = '" & wfSqlValue(strKeyValue(6)) & "'"
            strSelect = strSelect & " and " & strKey(7) & " = '" & wfSqlValue(strKeyValue(7)) & "'"
            strSelect = strSelect & " and " & strKey(8) & " = '" & wfSqlValue(strKeyValue(8)) & "'"
            strSelect = strSelect & " and " & strKey(9) & " = '" & wfSqlValue(strKeyValue(9)) & "'"


            ' dbClient.Query returns the rows as a list of dictionaries, and tmpStr_TBLKEY hands
            ' them to wsGetData_Parts.
            tmpStr = dbClient.Query("SELECT * FROM PACKPLAN WHERE " & strSelect)
            tmpStr_TBLKEY = tmpStr                                  '  global
            ' On a match, the first row's values are copied into mstructItem. With no match, a
            ' message is shown and the screen closes with QUIT; Exit Function then returns False,
            ' which wfCheckPartsMain passes up.
            If tmpStr.Count > 0 Then

                ' Exceptions from wsGetData_Parts are rethrown to the outer handler below.
                Try
                    vblnExist = True
                    Call wsGetData_Parts(TblKey)

                Catch ex As Exception
                    Throw ex
                Finally

                End Try

            Else
                System.Windows.Forms.MessageBox.Show("    Push 1", _
                                             "DB Error", _
                                             Windows.Forms.MessageBoxButtons.OK, _
                                             Windows.Forms.MessageBoxIcon.Warning, _
                                             Windows.Forms.MessageBoxDefaultButton.Button1)
                gintStatus = G_ENUM_STATUS.QUIT
                Me.Close()
                Exit Function
            End If

            If vblnExist = False Then
                mintStatus = M_STATUS.DATA_NOT
            End If

            Return True

        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる
         End Try
    End Function

    '************************************************************
    '   SQL Select Key Serch
    '   機能：T_PACKPLANの追加設定
    '   返り値 なし
    '************************************************************
    ' 09.08. 振り分け条件対応
    Private Sub wsSearchKey_PackPlan_Key07(ByRef pstrKey() As String, ByRef pstrKeyValue() As String)

        'ルーチン名セット
        gstrFuncName = "wsSearchKey_PackPlan_Key07"

        ' ReDim gives 10 elements, indices 0 to 9, and replaces the caller's arrays through ByRef.
        ' wfExistPackPlan indexes exactly 0 to 9, so adding a key means changing both methods.
        ReDim pstrKey(9)            'キー項目
        ReDim pstrKeyValue(9)       'キー項目の値

        pstrKey(0) = "PicsType"
        pstrKey(1) = "Cstmid"
        pstrKey(2) = "CstmCode"
        pstrKey(3) = "Bhk"
        pstrKey(4) = "ItemID"
        pstrKey(5) = "ItemCode"
        pstrKey(6) = "TempSerial"
        pstrKey(7) = "SerialNo"
        pstrKey(8) = "Alratra"
        pstrKey(9) = "CaseNo"

        ' The first three values come from PPHT_STR and the rest from mstructItem, so
        ' wsDivBarcodeParts must run first. Keys and values are paired by index.
        pstrKeyValue(0) = PPHT_STR.strPackType
        pstrKeyValue(1) = PPHT_STR.strCstmid
        pstrKeyValue(2) = PPHT_STR.strCstmCode
        pstrKeyValue(3) = mstructItem.Bhk
        pstrKeyValue(4) = mstructItem.ItemId
        pstrKeyValue(5) = mstructItem.ItemCode_Parts
        ' The scanned serial is matched against TempSerial. The SerialNo, Alratra and CaseNo columns
        ' must equal 6, 13 and 7 spaces.
        pstrKeyValue(6) = mstructItem.SerialNo
        pstrKeyValue(7) = Space(6)                       '七夕
        pstrKeyValue(8) = Space(13)                      'ALRATRA
        pstrKeyValue(9) = Space(7)                       '荷番
    End Sub

    '************************************************************
    '   SQL取得値設定処理　パーツ
    '   機能：T_PACKPLANから取得した値をセット
    '   返り値 なし
    '************************************************************
    '   VANPJ用
    Private Sub wsGetData_Parts(ByVal TblKey As String)

        ' Each local starts as an empty string, so a column missing from the row leaves that field
        ' blank after padding.
        Dim strCaseNo As String
        Dim strAlratra As String
        Dim strKukuri As String
        Dim strLocation As String
        Dim strProduct As String
        Dim strPartName As String
        Dim strPartID As String

        Dim strCaseNo07 As String = ""           '　ＳＱＬ追加項目荷番 1<27.10.09>
        Dim strAlratra13 As String = ""              '  ALRATRA   1<27.10.09>
        Dim tmp_map As New Dictionary(Of String, String)
        Dim tmpStr_get As String                '  非Nullableだとvb.netのNullobjectエラーとなる

        '初期化
        strCaseNo = ""
        strAlratra = ""
        strKukuri = ""
        strLocation = ""
        strProduct = ""
        strPartName = ""
        strPartID = ""

        '該当データが存在する場合
        If tmpStr_TBLKEY.Count > 0 Then

            ' When several rows match, only the first is used.
            tmp_map = tmpStr_TBLKEY(0)

            '要素が存在するからと言ってnullが入っていないわけではない
            '全ての値に対してnullやDbNullが入っている可能性を評価しなければいけない
            If tmp_map.TryGetValue("CaseNo", tmpStr_get) = True Then
                ' Trailing blanks are removed here, and the field width is restored later with
                ' PadRight.
                strCaseNo = RTrim(tmpStr_get)
            End If

            If tmp_map.TryGetValue("Alratra", tmpStr_get) = True Then
                strAlratra = RTrim(tmpStr_get)
            End If

            If tmp_map.TryGetValue("WkSumDate", tmpStr_get) = True Then
                strKukuri = RTrim(tmpStr_get)
            End If

            If tmp_map.TryGetValue("LabelLctn", tmpStr_get) = True Then
                strLocation = RTrim(tmpStr_get)
            End If

            If tmp_map.TryGetValue("Product", tmpStr_get) = True Then
                strProduct = RTrim(tmpStr_get)
            End If

            If tmp_map.TryGetValue("PartName", tmpStr_get) = True Then
                strPartName = RTrim(tmpStr_get)
            End If

            If tmp_map.TryGetValue("PartID", tmpStr_get) = True Then
                strPartID = RTrim(tmpStr_get)
            End If

            ' Case number and ALRATRA are padded to 7 and 13 before they are split, so a blank or
            ' short column still gives a full-width string. For example, "" becomes 7 spaces.
            strCaseNo07 = (strCaseNo).ToString.PadRight(7)         '  1<27.10.09>
            strAlratra13 = (strAlratra).ToString.PadRight(13)
            '  1<end>
            mstructItem.Kukuri = (strKukuri).ToString.PadRight(8)          '  K
            mstructItem.Location = (strLocation).ToString.PadRight(5)
            '   1<27.10.09>
            mstructItem.Lot = gclsPubHT.ParamDiv_CaseNo(strCaseNo07, clsPublicHT.Param_GetType_CaseNo.Lot)
            mstructItem.Gr = gclsPubHT.ParamDiv_CaseNo(strCaseNo07, clsPublicHT.Param_GetType_CaseNo.Gr)
            mstructItem.Seq = gclsPubHT.ParamDiv_CaseNo(strCaseNo07, clsPublicHT.Param_GetType_CaseNo.Seq)
            mstructItem.Msc = gclsPubHT.ParamDiv_Alratra(strAlratra13, clsPublicHT.Param_GetType_Alratra.Msc)
            mstructItem.Pnt = gclsPubHT.ParamDiv_Alratra(strAlratra13, clsPublicHT.Param_GetType_Alratra.Pnt)
            mstructItem.Trm = gclsPubHT.ParamDiv_Alratra(strAlratra13, clsPublicHT.Param_GetType_Alratra.Trm)
            '   1<end>
            mstructItem.YYYYMMDD = (strProduct).ToString.PadRight(8)
            mstructItem.PartName = (strPartName).ToString.PadRight(40)
            mstructItem.PartID = (strPartID).ToString.PadRight(2)
        End If

    End Sub

    '************************************************************
    '   荷物コードバーコードチェック　メイン　７夕　
    '   返り値 True : OK  False:NG
    '************************************************************
    Private Function wfCheckCaseMain(ByVal pstrInput As String, ByRef pOK As Boolean) As Boolean
        '展開されている関数名の設定
        gstrFuncName = "wfCheckCaseMain"

        ' Set by wfExistVanpj when a VANPJ row matches the barcode.
        Dim blnExist As Boolean = False

        Try
            ' Clears the previous scan's fields before the case barcode is split; ScanBarcode
            ' keeps the input for the duplicate check.
            mstructItem.Initialize()

            mstructItem.ScanBarcode = pstrInput

            'バーコードを分割し、内部変数に保持
            Call wsDivBarcodeCase(pstrInput)

            '移動アイテム存在チェックメイン
            If wfExistVanpj(pstrInput, blnExist) = False Then
                ' False means the lookup's handler has already closed the screen.
                Return False
            End If

            ' Not found: True with pOK False, so wfProcInput stores nothing, and the DATA_NOT left
            ' by wfExistVanpj keeps the form open.
            If blnExist = False Then
                Return True
            End If

            pOK = True

            Return True

        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる
        End Try
    End Function

    '************************************************************
    '   バーコード分割
    '   機能：入力バーコードより荷物コードの部品を分割　７夕
    '   返り値 適合キー数
    '************************************************************
    Private Sub wsDivBarcodeCase(ByVal pstrInput As String)
        '展開されている関数名の設定
        gstrFuncName = "wsDivBarcodeCase"

        Try
            'データ開放
            mstructItem.ItemId = "A"
            mstructItem.ItemCode = pstrInput                                    'アイテムCD

            'バーコードを分割し、内部変数に保持
            mstructItem.Msc = gclsPubHT.BarcodeDiv_Case(pstrInput, Barcode_GetType_Case.Msc)
            mstructItem.Pnt = gclsPubHT.BarcodeDiv_Case(pstrInput, Barcode_GetType_Case.Pnt)
            mstructItem.Trm = gclsPubHT.BarcodeDiv_Case(pstrInput, Barcode_GetType_Case.Trm)
            mstructItem.Lot = gclsPubHT.BarcodeDiv_Case(pstrInput, Barcode_GetType_Case.Lot)
            mstructItem.Gr = gclsPubHT.BarcodeDiv_Case(pstrInput, Barcode_GetType_Case.Gr)
            mstructItem.Seq = gclsPubHT.BarcodeDiv_Case(pstrInput, Barcode_GetType_Case.Seq)

        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる
        End Try
    End Sub

    '************************************************************
    '   ★VANPJ(T_PACKCS)存在チェック
    '   機能：存在する場合　True　存在しない場合　False
    '   返り値 20.09.09 対応　number　→　if文
    '************************************************************
    Private Function wfExistVanpj(ByVal pstrInput As String, ByRef vblnExist As Boolean) As Boolean
        '展開されている関数名の設定
        gstrFuncName = "wfExistVanpj"

        Dim strKey() As String              'キー項目
        Dim strKeyValue() As String         'キー項目の値
        Dim strSelect As String             '検索用パラメータ
        Dim TblKey As String = "TBLKEY"

        Dim SearchAlratraAll As Boolean = False
        SearchAlratraAll = False

        Try
            'キー項目とその値を取得
            Call wsSearchKey_Vanpj_Key18(strKey, strKeyValue, SearchAlratraAll)

            'SELECT文の WHERE 以降を作成
            strSelect = ""
            ' Only CaseNo and Alratra are matched here, both rebuilt from the split barcode fields.
            strSelect = strKey(0) & " = '" & wfSqlValue(strKeyValue(0)) & "'"
            strSelect = strSelect & " and " & strKey(1) & " = '" & wfSqlValue(strKeyValue(1)) & "'"

            '20.09.09 ver up
            tmpStr = dbClient.Query("SELECT * FROM VANPJ WHERE " & strSelect)

            tmpStr_TBLKEY = tmpStr                                  '  global
            Dim tmp_map As New Dictionary(Of String, String)                        '  conver map
            Dim tmp_map_get As String = ""                                        '  getted value
            ' Unlike the parts and carton lookups, an empty result doesn't close the screen; it
            ' falls through to DATA_NOT.
            If tmpStr.Count > 0 Then
                tmp_map = tmpStr(0)

                '要素が存在するからと言ってnullが入っていないわけではない
                '全ての値に対してnullやDbNullが入っている可能性を評価しなければいけない
                Dim tmp_map_val As String = Nothing
                ' The Alratra column of the first row is padded to 7 characters, and those 7 are
                ' compared with Msc from the barcode. A stored "ABC" becomes "ABC" plus 4 spaces
                ' and matches only a Msc with exactly that text and width.
                If tmp_map.TryGetValue(strKey(1), tmp_map_val) = True Then
                    tmp_map_get = tmp_map_val
                End If

                Try
                    If tmp_map_get.ToString.PadRight(7).Substring(0, 7) = mstructItem.Msc Then
                        vblnExist = True
                        Call wsGetData_Case(TblKey)
                    End If
                Catch ex As Exception
                    Throw ex
                End Try
                '20.09.09 ver up end

            End If

            ' With no row, or with a Msc mismatch, vblnExist stays False. DATA_NOT is left for
            ' wsSetNextStatus, which keeps the form open.
            If vblnExist = False Then
                mintStatus = M_STATUS.DATA_NOT
            End If

            Return True

        Catch ex As Exception
            ' Any exception here, including one from wsGetData_Case, is logged and shown, and the
            ' screen closes with QUIT. The function then returns the default False.
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show("    Push 1", _
                                                      "DB Error", _
                                                      Windows.Forms.MessageBoxButtons.OK, _
                                                      Windows.Forms.MessageBoxIcon.Warning, _
                                                      Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる

         End Try
    End Function


    '************************************************************
    '   ★VANPJ(T_PACKCS)SQL Select Key Serch
    '   機能：T_PACKCSキー内容を設定
    '   返り値 なし
    '************************************************************
    Private Sub wsSearchKey_Vanpj_Key18(ByRef pstrKey() As String, ByRef pstrKeyValue() As String, ByRef SearchAlratraAll As Boolean)

        'ルーチン名セット
        gstrFuncName = "wsSearchKey_Vanpj_Key18"

        ' Two elements, indices 0 and 1, matching the two pairs wfExistVanpj builds. The values
        ' recombine the pieces wsDivBarcodeCase split out, so the stored CaseNo and Alratra must
        ' equal the barcode's pieces exactly.
        ReDim pstrKey(1)            'キー項目
        ReDim pstrKeyValue(1)       'キー項目の値

        pstrKey(0) = "CaseNo"                                                   '荷寄せ
        pstrKey(1) = "Alratra"                                                       'ALRATRA

        pstrKeyValue(0) = gclsPubHT.ParamCombine_CaseNo(mstructItem.Lot, mstructItem.Gr, mstructItem.Seq)        '荷寄せ
        pstrKeyValue(1) = gclsPubHT.ParamCombine_Alratra(mstructItem.Msc, mstructItem.Pnt, mstructItem.Trm)         'ALRATRA
        ' SearchAlratraAll comes back False only when both Pnt and Trm are blank.
        If mstructItem.Pnt.Trim.Length = 0 AndAlso mstructItem.Trm.Trim.Length = 0 Then
            SearchAlratraAll = False
        Else
            SearchAlratraAll = True
        End If

    End Sub

    '************************************************************
    '   VANPJ(T_PACKCS)用
    '   機能：T_VANPJから取得した値をセット　7夕　
    '   返り値 なし
    '************************************************************
    '   VANPJ用
    Private Sub wsGetData_Case(ByVal TblKey As String)

        Dim strAlratra As String
        Dim strKukuri As String
        Dim strNisugata As String
        Dim strPreContenaNo As String
        Dim strYYYYMMDD As String
        Dim strCaseNo07 As String
        Dim strAlratra13 As String

        strCaseNo07 = ""
        strAlratra13 = ""

        Dim tmp_map As New Dictionary(Of String, String)
        Dim tmpStr_get As String                '  非Nullableだとvb.netのNullobjectエラーとなる

        '初期化
        strCaseNo07 = ""
        strAlratra13 = ""

        strAlratra = ""
        strKukuri = ""
        strNisugata = ""
        strPreContenaNo = ""
        strYYYYMMDD = ""


        '該当データが存在する場合
        If tmpStr_TBLKEY.Count > 0 Then

            ' Only the first row is read. Missing columns leave their locals empty.
            tmp_map = tmpStr_TBLKEY(0)

            '要素が存在するからと言ってnullが入っていないわけではない
            '全ての値に対してnullやDbNullが入っている可能性を評価しなければいけない
            If tmp_map.TryGetValue("CaseNo", tmpStr_get) = True Then
                strCaseNo07 = RTrim(tmpStr_get)
            End If

            If tmp_map.TryGetValue("Alratra", tmpStr_get) = True Then
                strAlratra13 = RTrim(tmpStr_get)
            End If

            If tmp_map.TryGetValue("Kukuri", tmpStr_get) = True Then
                strKukuri = RTrim(tmpStr_get)
            End If

            If tmp_map.TryGetValue("Nisugata", tmpStr_get) = True Then
                strNisugata = RTrim(tmpStr_get)
            End If

            If tmp_map.TryGetValue("PreContenaNo", tmpStr_get) = True Then
                strPreContenaNo = RTrim(tmpStr_get)
            End If

            If tmp_map.TryGetValue("YYYYMMDD", tmpStr_get) = True Then
                strYYYYMMDD = RTrim(tmpStr_get)
            End If

        End If

        ' Padding runs outside the row check, so an empty column still gives a full-width value.
        strCaseNo07 = (strCaseNo07).ToString.PadRight(7)
        strAlratra13 = (strAlratra13).ToString.PadRight(13)

        ' 10.08.23　複合対応　7夕
        mstructItem.Kukuri = (strKukuri).ToString.PadRight(8)
        ' 10.09.09　違うラインの場合見かけ上複合に成った場合　1
        mstructItem.Nisugata = (strNisugata).ToString.PadRight(3)
        ' Widths: Kukuri 8, Nisugata 3, PreContenaNo 6, YYYYMMDD 8. An empty column becomes that
        ' many spaces.
        mstructItem.PreContenaNo = (strPreContenaNo).ToString.PadRight(6)
        ' Pnt and Trm are replaced from the table's ALRATRA. Msc, Lot, Gr and Seq keep the values
        ' split from the barcode.
        mstructItem.Pnt = gclsPubHT.ParamDiv_Alratra(strAlratra13, clsPublicHT.Param_GetType_Alratra.Pnt)
        mstructItem.Trm = gclsPubHT.ParamDiv_Alratra(strAlratra13, clsPublicHT.Param_GetType_Alratra.Trm)
        mstructItem.YYYYMMDD = (strYYYYMMDD).ToString.PadRight(8)

        ' 10.09.15 — End 

    End Sub

    '************************************************************
    '   ★PACKCARTONバーコードチェック　メイン
    '   機能：VANPJ(T_PACKCJ)のデータが存在するかチェック
    '   返り値 True : OK  False:NG
    '************************************************************
    Private Function wfCheckCartonMain(ByVal pstrInput As String, ByRef pOK As Boolean) As Boolean
        '展開されている関数名の設定
        gstrFuncName = "wfCheckCartonMain"

        ' Set by wfExistPackCj when PACKCJ has a matching row.
        Dim blnExist As Boolean = False

        Try
            ' Clears the previous scan's fields before the carton barcode is split; ScanBarcode
            ' keeps the input for the duplicate check.
            mstructItem.Initialize()
            mstructItem.ScanBarcode = pstrInput

            'バーコードを分割し、内部変数に保持
            Call wsDivBarcodeCarton(pstrInput)

            '移動アイテム存在チェックメイン
            If wfExistPackCj(pstrInput, blnExist) = False Then
                ' False means wfExistPackCj has already closed the screen with QUIT.
                Return False
            End If

            If blnExist = False Then
                Return True
            End If

            ' pOK tells wfProcInput to store the record.
            pOK = True

            Return True

        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる
        End Try
    End Function

    '************************************************************
    '   ★PACKCARTONスキャンバーコード分割
    '   機能：入力バーコードより品番の部品を分割
    '   返り値 適合キー数
    '************************************************************
    Private Sub wsDivBarcodeCarton(ByVal pstrInput As String)
        '展開されている関数名の設定
        gstrFuncName = "wsDivBarcodeCarton"

        Try
            'データ開放
            mstructItem.ItemId = "C"
            mstructItem.ItemCode = pstrInput                                            'アイテムCD

            mstructItem.Bhk = gstructHtData.Bhk

            'バーコードを分割し、内部変数に保持
            mstructItem.Msc = gclsPubHT.BarcodeDiv_Carton(pstrInput, clsPublicHT.Barcode_GetType_Carton.Msc)
            mstructItem.Pnt = gclsPubHT.BarcodeDiv_Carton(pstrInput, clsPublicHT.Barcode_GetType_Carton.Pnt)
            mstructItem.Trm = gclsPubHT.BarcodeDiv_Carton(pstrInput, clsPublicHT.Barcode_GetType_Carton.Trm)
            mstructItem.Lot = gclsPubHT.BarcodeDiv_Carton(pstrInput, clsPublicHT.Barcode_GetType_Carton.Lot)
            mstructItem.Gr = gclsPubHT.BarcodeDiv_Carton(pstrInput, clsPublicHT.Barcode_GetType_Carton.Gr)
            mstructItem.Seq = gclsPubHT.BarcodeDiv_Carton(pstrInput, clsPublicHT.Barcode_GetType_Carton.Seq)
            mstructItem.CartonNo = gclsPubHT.BarcodeDiv_Carton(pstrInput, clsPublicHT.Barcode_GetType_Carton.CartonNo)

        Catch ex As Exception
            ' On an exception the DB message box is shown and the screen closes with QUIT.
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show("    Push 1", _
                                                      "DB Error", _
                                                      Windows.Forms.MessageBoxButtons.OK, _
                                                      Windows.Forms.MessageBoxIcon.Warning, _
                                                      Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる
        End Try
    End Sub

    '************************************************************
    '   ★PACKCARTON存在チェック
    '   機能：存在する場合　True　存在しない場合　False
    '   返り値 20.09.09 対応　number　→　if文
    '************************************************************
    Private Function wfExistPackCj(ByVal pstrInput As String, ByRef vblnExist As Boolean) As Boolean
        '展開されている関数名の設定
        gstrFuncName = "wfExistPackCj"

        Dim strKey() As String              'キー項目
        Dim strKeyValue() As String         'キー項目の値
        Dim strSelect As String             '検索用パラメータ
        Dim TblKey As String = "TBLKEY"


        Try

            'キー項目とその値を取得
            Call wsSearchKey_PackCj_Key06(strKey, strKeyValue)

            'SELECT文の WHERE 以降を作成
            strSelect = ""
            ' Three key pairs, quoted through wfSqlValue like the other lookups.
            strSelect = strKey(0) & " = '" & wfSqlValue(strKeyValue(0)) & "'"
            strSelect = strSelect & " and " & strKey(1) & " = '" & wfSqlValue(strKeyValue(1)) & "'"
            strSelect = strSelect & " and " & strKey(2) & " = '" & wfSqlValue(strKeyValue(2)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & strSelect)
            tmpStr_TBLKEY = tmpStr                                  '  global
            ' On a match, wsGetData_Carton copies the first row's dates. With no match, a message
            ' is shown and the screen closes with QUIT; Exit Function returns False to
            ' wfCheckCartonMain.
            If tmpStr.Count > 0 Then

                Try
                    vblnExist = True
                    Call wsGetData_Carton(TblKey)

                Catch ex As Exception
                    Throw ex
                Finally

                End Try

            Else
                System.Windows.Forms.MessageBox.Show("    Push 1", _
                                                      "DB Error", _
                                                      Windows.Forms.MessageBoxButtons.OK, _
                                                      Windows.Forms.MessageBoxIcon.Warning, _
                                                      Windows.Forms.MessageBoxDefaultButton.Button1)
                gintStatus = G_ENUM_STATUS.QUIT
                Me.Close()
                Exit Function
            End If
            If vblnExist = False Then
                mintStatus = M_STATUS.DATA_NOT
            End If

            Return True

        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる
            
        End Try
    End Function


    '************************************************************
    '   ★PACKCARTON SQL Select Key Serch
    '   機能：T_PACKCJキー内容を設定
    '   返り値 なし
    '************************************************************
    Private Sub wsSearchKey_PackCj_Key06(ByRef pstrKey() As String, ByRef pstrKeyValue() As String)

        'ルーチン名セット
        gstrFuncName = "wsSearchKey_PackCj_Key06"

        ' Both intermediates are rebuilt from the pieces wsDivBarcodeCarton split out.
        Dim strAlratra As String = ""           ' ALRATRA
        Dim strCaseNo As String = ""        ' 荷寄せ

        ' Three elements, indices 0 to 2, matching the three pairs wfExistPackCj builds.
        ReDim pstrKey(2)            'キー項目
        ReDim pstrKeyValue(2)       'キー項目の値

        pstrKey(0) = "ItemCode"
        pstrKey(1) = "ItemInCode"
        pstrKey(2) = "PlanSerial"

        ' The ItemCode key is built from the combined ALRATRA, case number and carton number.
        ' ItemInCode and PlanSerial must equal 30 and 6 spaces.
        strAlratra = gclsPubHT.ParamCombine_Alratra(mstructItem.Msc, mstructItem.Pnt, mstructItem.Trm)
        strCaseNo = gclsPubHT.ParamCombine_CaseNo(mstructItem.Lot, mstructItem.Gr, mstructItem.Seq)

        'VANPJはアイテムコードを分割して値をセット
        pstrKeyValue(0) = gclsPubHT.ParamCombine_ItemCodeCarton(strAlratra, strCaseNo, mstructItem.CartonNo)
        pstrKeyValue(1) = Space(30)
        pstrKeyValue(2) = Space(6)

    End Sub

    '************************************************************
    '   SQL取得値設定処理　２次元バーコード
    '   機能：T_PACKCJから取得した値をセット
    '   返り値 なし
    '************************************************************
    '   VANPJ以外
    Private Sub wsGetData_Carton(ByVal TblKey As String)

        ' Only two columns are read. Every other field keeps what wsDivBarcodeCarton or Initialize
        ' gave it.
        Dim strProductDate As String
        Dim strWKSumDate As String
        Dim tmp_map As New Dictionary(Of String, String)
        Dim tmpStr_get As String                '  非Nullableだとvb.netのNullobjectエラーとなる

        '初期化
        strProductDate = ""
        strWKSumDate = ""

        '該当データが存在する場合
        If tmpStr_TBLKEY.Count > 0 Then

            ' Only the first row is used when several match.
            tmp_map = tmpStr_TBLKEY(0)

            '要素が存在するからと言ってnullが入っていないわけではない
            '全ての値に対してnullやDbNullが入っている可能性を評価しなければいけない
            If tmp_map.TryGetValue("ProductDate", tmpStr_get) = True Then
                strProductDate = RTrim(tmpStr_get)
            End If

            If tmp_map.TryGetValue("WKSumDate", tmpStr_get) = True Then
                strWKSumDate = RTrim(tmpStr_get)
            End If

            ' ProductDate goes to YYYYMMDD and WKSumDate to Kukuri, both 8 characters wide. Unlike
            ' the case reader, this padding happens only when a row exists.
            mstructItem.YYYYMMDD = (strProductDate).ToString.PadRight(8)          '  K
            mstructItem.Kukuri = (strWKSumDate).ToString.PadRight(8)
        End If

    End Sub

    '************************************************************
    '   その他バーコードチェック　メイン　
    '   返り値 True : OK  False:NG
    '************************************************************
    Private Function wfCheckOtherMain(ByVal pstrInput As String, ByRef pOK As Boolean) As Boolean

        '展開されている関数名の設定
        gstrFuncName = "wfCheckOtherMain"

        Dim blnExist As Boolean = False

        Try

            'その他処理
            mstructItem.Initialize()
            ' No table lookup is made. In Other mode, any barcode that passed the duplicate and
            ' prefix checks is accepted.
            mstructItem.ScanBarcode = pstrInput

            'バーコードを分割し、内部変数に保持
            Call wsDivBarcodeOther(pstrInput)

            ' pOK makes wfProcInput store the record through wsGetScanData.
            pOK = True
            Return True

        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる
        End Try
    End Function

    '************************************************************
    '   その他バーコードスキャンバーコード分割
    '   機能：入力バーコードよりその他バーコードの部品を分割
    '   返り値 適合キー数
    '************************************************************
    Private Sub wsDivBarcodeOther(ByVal pstrInput As String)
        ' スコープ変数　初期化
        gstrFuncName = "wsDivBarcodeOther"


        Try
            '分割
            mstructItem.ItemId = "O"                                                    'アイテムCD
            mstructItem.ItemCode = pstrInput
            mstructItem.Bhk = gstructHtData.Bhk

        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT
            Call Me.Close()                         'フォームを閉じる
        End Try
    End Sub

    '************************************************************
    '   ＯＫ処理　メイン
    '   返り値 True : OK  False:NG
    '************************************************************
    Private Function wfOKMain() As Boolean
        Dim strMoveNo As String = ""             '移動No保持

        'OK時にスキャンされた１件もなかった場合はエラーとする
        '状態フラグの設定
        gstrFuncName = "wfOKMain"

        Try
            ' An OK with nothing collected sets SCAN_ZERO and returns False, which leaves the form
            ' open.
            If gstructHtData.ITEM_COUNT = 0 Then
                mintStatus = M_STATUS.SCAN_ZERO
                Return False
            End If

            '移動Noの取得
            If wfGetMoveNo(strMoveNo) = False Then
                ' The move number is fetched before any insert because every MOVEJ row carries it;
                ' a failed fetch returns False with nothing written.
                Return False
            End If

            'T_MOVEJ1,2　追加
            If wfSetDataMain(strMoveNo) = False Then
                ' A failed insert returns False, so mintStatus isn't set to SCAN_OK and the form
                ' stays open.
                Return False
            End If

            Return True

        Catch ex As Exception
            '170529 version up
            Throw ex

        End Try
    End Function

    '************************************************************
    '   Ｏｔｈｅｒ処理　メイン
    '   機能：他にスキャンされていれば、エラーとする
    '         スキャンフラグをたてる
    '   返り値 True : OK  False:NG
    '************************************************************
    Private Function wfOtherMain() As Boolean
        '状態フラグの設定
        gstrFuncName = "wfOtherMain"

        Try
            ' Other mode can start only on an empty list, so P, A and C items and Other-mode
            ' barcodes are never collected together.
            If gstructHtData.ITEM_COUNT > 0 Then
                mintStatus = M_STATUS.ERROR_OTHER
                Return False


            End If

            ' This flag changes how wfCheckBarcode normalizes input, reverses the prefix rule in
            ' wfProcInput and makes wsDisp show [Other].
            gstructHtData.OtherScan = True

            Return True

        Catch ex As Exception
            Throw ex

        End Try
    End Function

    '************************************************************
    '   移動No取得処理
    '   機能：前回の移動Noを取得し
    '   返り値 対象ID
    '************************************************************
    Private Function wfGetMoveNo(ByRef MoveNo As String) As Boolean
        '展開されている関数名の設定
        gstrFuncName = "wfGetMoveNo"
        ' clsGetSeq receives GrNo before Run. A False from Run is passed up unchanged.
        Dim clsGetSeq As New clsGetSeq

        Try
            With clsGetSeq
                .Set_GrNo = gstructHtData.GrNo
            End With

            If clsGetSeq.Run = False Then
                Return False
            End If

            ' The number goes back through the ByRef parameter and is also kept in
            ' gstructHtData.MoveNo.
            MoveNo = clsGetSeq.Get_MoveNo
            gstructHtData.MoveNo = MoveNo
            Return True

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '************************************************************
    '   T_MOVEJ1,2 DATA SET
    '   機能：移動実績ファイルセットを行う
    '   返り値 なし
    '************************************************************
    Private Function wfSetDataMain(ByVal MoveNo As String) As Boolean

        '展開されている関数名の設定
        gstrFuncName = "wfSetDataMain"

        Dim i As Integer
        Dim blnOK As Boolean = False
        ' 2006.10.30

        Try
            '印刷日指定
            gstructHtData.PrintDate = Date.Today.ToString("yyyyMMdd")
            ' Print date and time are set once before the loop, so every row written by one OK
            ' shares them.
            gstructHtData.PrintTime = Now.ToString("HHmmss")

            'T_MOVEJ2売り上げ情報セット
            For i = 0 To gstructHtData.ITEM_COUNT - 1
                ' Rows are inserted in index order, and the first failure stops the loop and
                ' returns False.
                If wfSetDataSub(i, MoveNo) = False Then
                    Return False
                End If
            Next
            blnOK = True                ' 2006.10.30
            Return True

        Catch ex As Exception
            Throw ex

        Finally
            If blnOK = True Then

            Else

            End If
        End Try
    End Function

    '************************************************************
    '   T_MOVEJ2 DATA SET
    '   機能：移動実績ファイルセットを行う
    '   返り値 対象ID
    '************************************************************
    Private Function wfSetDataSub(ByVal pIndex As Integer, ByVal MoveNo As String) As Boolean

        Dim strKey() As String      'フィールド
        Dim strKeyValue() As String 'フィールド値
        Dim strInsertQuery As String       'insert文
        Dim TblKey As String = "TBLKEY"

        '展開されている関数名の設定
        gstrFuncName = "wfSetDataSub"

        Try
            ' wsSetKeyMoveJ fills 39 column names and values, indices 0 to 38, from
            ' SUB_ITEM(pIndex).
            wsSetKeyMoveJ(strKey, strKeyValue, pIndex, MoveNo)                  'Key会えた値をセット(Index指定)

            'Insert文の生成
            strInsertQuery = "INSERT INTO MOVEJ ("
            ' The bounds 0 to 38 must match the arrays built by wsSetKeyMoveJ. A comma follows
            ' every name except the last.
            For i As Integer = 0 To 38
                strInsertQuery = strInsertQuery + strKey(i) & If(i < 38, ",", "")
            Next
            strInsertQuery = strInsertQuery + " ) VALUES ("

            ' Each value is quoted after wfSqlValue. With three columns the result would read
            ' INSERT INTO MOVEJ (A,B,C ) VALUES ('1','2','3').
            For i As Integer = 0 To 38
                If (i <> 38) Then
                    strInsertQuery = strInsertQuery + "'" & wfSqlValue(strKeyValue(i)) & "',"
                Else
                    strInsertQuery = strInsertQuery + "'" & wfSqlValue(strKeyValue(i)) & "'"
                End If
            Next
            strInsertQuery = strInsertQuery + ")"
            ' A count of 0 returns False, which stops wfSetDataMain.
            affected_rows = dbClient.Execute(strInsertQuery)
            ' 10.09.09
            If affected_rows = 0 Then
                Return False
            End If
            Return True

        Catch ex As Exception
            ' After the Catch runs, the function returns the default False, so wfSetDataMain stops
            ' too.
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            '170529 add start
            Call System.Windows.Forms.MessageBox.Show(ex.Message, _
    "Warp Error", _
    Windows.Forms.MessageBoxButtons.OK, _
    Windows.Forms.MessageBoxIcon.Warning, _
    Windows.Forms.MessageBoxDefaultButton.Button1)
            '170529 add end
            gintStatus = G_ENUM_STATUS.QUIT         'Quit
            Call Me.Close()                         'フォームを閉じる

        End Try
    End Function

    '************************************************************
    '   SQL文字列値変換
    '   機能：値の中のシングルクォートをエスケープ
    '   返り値 変換後の値
    '************************************************************
    Private Function wfSqlValue(ByVal pstrValue As String) As String
        ' Nothing is returned unchanged; when concatenated into the SQL it adds no text, which
        ' gives ''. Otherwise apostrophes are doubled: "O'K" becomes "O''K", which the database
        ' reads back as O'K.
        If pstrValue Is Nothing Then
            Return pstrValue
        End If
        Return pstrValue.Replace("'", "''")
    End Function

    '************************************************************
    '   ★SQL Key内容を設定
    '   機能：T_MOVEJのキー設定
    '   返り値  なし
    '************************************************************

    Private Sub wsSetKeyMoveJ(ByRef pstrKey() As String, ByRef pstrKeyValue() As String, ByVal pIndex As Integer, ByVal MoveNo As String)
        'ルーチン名セット
        gstrFuncName = "wsSetKeyMoveJ"

        ' 39 elements, indices 0 to 38. The loops in wfSetDataSub use 38 as their bound, so adding
        ' a column means changing both methods.
        ReDim pstrKey(38)            'キー項目
        ReDim pstrKeyValue(38)       'キー項目の値

        pstrKey(0) = "MoveNo"
        pstrKey(1) = "YYYYMMDD"
        pstrKey(2) = "Kukuri"
        pstrKey(3) = "Bhk"
        pstrKey(4) = "PreContenaNo"
        pstrKey(5) = "Msc"
        pstrKey(6) = "Pnt"
        pstrKey(7) = "Trm"
        pstrKey(8) = "Lot"
        pstrKey(9) = "Gr"
        pstrKey(10) = "Seq"
        pstrKey(11) = "ItemId"
        pstrKey(12) = "ItemCode"
        pstrKey(13) = "PartNo"
        pstrKey(14) = "PartCL"
        pstrKey(15) = "Znc"
        pstrKey(16) = "PartID"
        pstrKey(17) = "PartName"
        pstrKey(18) = "DisplayItem"
        pstrKey(19) = "CartonNo"
        pstrKey(20) = "Nisugata"
        pstrKey(21) = "GrNo"
        pstrKey(22) = "Location"
        pstrKey(23) = "MoveFrom"
        pstrKey(24) = "MoveTo"
        pstrKey(25) = "MoveStat"
        pstrKey(26) = "Employer"
        pstrKey(27) = "MoveSDate"
        pstrKey(28) = "MoveSTime"
        pstrKey(29) = "PrintEmp"
        pstrKey(30) = "PrintDate"
        pstrKey(31) = "PrintTime"
        pstrKey(32) = "MoveEEmp"
        pstrKey(33) = "MoveEDate"
        pstrKey(34) = "MoveETime"
        pstrKey(35) = "SendFlag"
        pstrKey(36) = "SendDate"
        pstrKey(37) = "SendTime"
        pstrKey(38) = "Filler"

        Dim i As Integer
        i = pIndex

        ' PadRight widens short values but never cuts longer ones: a Pnt of "AB" becomes "AB " for
        ' width 3, while a 4-character Pnt stays 4 characters.
        pstrKeyValue(0) = MoveNo                                        '移動NO
        pstrKeyValue(1) = gstructHtData.SUB_ITEM(i).YYYYMMDD.PadRight(8)             '日付
        pstrKeyValue(2) = gstructHtData.SUB_ITEM(i).Kukuri.PadRight(8)       'K 寄せ
        pstrKeyValue(3) = gstructHtData.SUB_ITEM(i).Bhk.PadRight(3)            '便
        pstrKeyValue(4) = gstructHtData.SUB_ITEM(i).PreContenaNo.PadRight(6)              'b寄せ
        pstrKeyValue(5) = gstructHtData.SUB_ITEM(i).Msc.PadRight(6)
        pstrKeyValue(6) = gstructHtData.SUB_ITEM(i).Pnt.PadRight(3)
        pstrKeyValue(7) = gstructHtData.SUB_ITEM(i).Trm.PadRight(3)
        pstrKeyValue(8) = gstructHtData.SUB_ITEM(i).Lot.PadRight(3)
        pstrKeyValue(9) = gstructHtData.SUB_ITEM(i).Gr.PadRight(2)
        pstrKeyValue(10) = gstructHtData.SUB_ITEM(i).Seq.PadRight(2)
        pstrKeyValue(11) = gstructHtData.SUB_ITEM(i).ItemId.PadRight(1)              'ｱｲﾃﾑ ID
        pstrKeyValue(12) = gstructHtData.SUB_ITEM(i).ItemCode.PadRight(30)            'アイテムコード
        pstrKeyValue(13) = gstructHtData.SUB_ITEM(i).PartNo.PadRight(10)               '品番
        pstrKeyValue(14) = gstructHtData.SUB_ITEM(i).PartCL.PadRight(2)                'CL
        pstrKeyValue(15) = gstructHtData.SUB_ITEM(i).Znc.PadRight(1)                  'ZNC
        pstrKeyValue(16) = gstructHtData.SUB_ITEM(i).PartID.PadRight(2)               '部品ID
        pstrKeyValue(17) = gstructHtData.SUB_ITEM(i).PartName.PadRight(40)            '品名
        pstrKeyValue(18) = gstructHtData.SUB_ITEM(i).DisplayItem.PadRight(30)         '表示用アイテム CD
        pstrKeyValue(19) = gstructHtData.SUB_ITEM(i).CartonNo.PadRight(5)             'カートンNo
        pstrKeyValue(20) = gstructHtData.SUB_ITEM(i).Nisugata.PadRight(3)    ' 荷姿
        ' GrNo, MoveFrom, MoveTo, Employer and the print stamp come from gstructHtData, not from
        ' the item, so every row of one OK shares them.
        pstrKeyValue(21) = gstructHtData.GrNo.PadRight(3)              'グループNo
        pstrKeyValue(22) = gstructHtData.SUB_ITEM(pIndex).Location.PadRight(5)                    'ロケーション
        pstrKeyValue(23) = gstructHtData.MoveFrom.PadRight(10)                  '移動元
        pstrKeyValue(24) = gstructHtData.MoveTo.PadRight(10)                   '移動先
        ' MoveStat is always written as "30".
        pstrKeyValue(25) = "30"                     '状況
        pstrKeyValue(26) = gstructHtData.Employer.PadRight(6)                '作業者
        pstrKeyValue(27) = gstructHtData.SUB_ITEM(pIndex).MoveSDate.PadRight(8)     '移動日
        pstrKeyValue(28) = gstructHtData.SUB_ITEM(pIndex).MoveSTime.PadRight(6)     '移動時刻
        pstrKeyValue(29) = gstructHtData.Employer.PadRight(6)                '印刷実施者
        pstrKeyValue(30) = gstructHtData.PrintDate.PadRight(8)               '印刷日付
        pstrKeyValue(31) = gstructHtData.PrintTime.PadRight(6)               '印刷時刻
        ' The end and send columns are written as blanks of their widths, with SendFlag "0".
        pstrKeyValue(32) = Space(6)                                          '終了の実施者
        pstrKeyValue(33) = Space(8)                                          '終了日
        pstrKeyValue(34) = Space(6)                                          '終了の時刻
        pstrKeyValue(35) = "0"                                                   'SendFlag
        pstrKeyValue(36) = Space(8)                                              'SendDate
        pstrKeyValue(37) = Space(6)                                              'SendTime
        pstrKeyValue(38) = Space(14)                                             'Filler

    End Sub

    ''' <summary>
    ''' On the first activation, the shared BtScanLib is fetched with getInstance, the handler
    ''' attached, Debug turned off and scanning enabled. wsSetNextStatus and F2 detach and disable
    ''' it when the screen is left.
    ''' </summary>
    Private Sub frmPMMV1015_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub

    Private Sub frmPMMV1015_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    End Sub
End Class

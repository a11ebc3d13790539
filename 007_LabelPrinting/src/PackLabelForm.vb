' Handles barcode scans on the pack-label screen. A scanned order code of OP plus twelve
' characters is checked against a registered IP address; on a match, a parts label is printed
' through a .DAT file under the FTP folder, plus a delivery label when a delivery location is set.
' The scanner is hooked up on the first activation. Each scan runs fProcInput, which sets
' mint5060status, and btScanLib_OnScan then branches on that status. After a successful print it
' walks the case and delivery lookups, then unhooks the scanner and stores the next screen in
' gintStatus before closing.
Option Strict Off
Option Explicit On

Imports BtScan2
Public Class PackLabelForm

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#Region "変数定義"

    ''' <summary>
    ''' 状態遷移制御用
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum M5060_STATUS

        ''' <summary>初期表示状態</summary>
        INIT = 0

        ''' <summary>前画面に戻る</summary>
        MENUBACK = 1

        ''' <summary>ASN外品不一致のままラベル未作成</summary>
        NOTCD = 2

        ''' <summary>終了</summary>
        DONE = 3
    End Enum
    ''' <summary>
    ''' Holds an M5060_STATUS value. fProcInput writes it and btScanLib_OnScan reads it right
    ''' afterwards, so for each scan the two must run in that order.
    ''' </summary>
    Public mint5060status As Integer
    Private objScanLib As BtScanLib

    ''' <summary>
    ''' Set once the OnScan handler is attached in Activated and never cleared in this form, so
    ''' later activations do not attach a second handler.
    ''' </summary>
    Dim scanHandler As Boolean = False

    ' QUERY用
    Dim tmpStr As List(Of Dictionary(Of String, String))

    ' 更新行数
    Dim affected_rows As Integer
#End Region

    ''' <summary>
    ''' On F2 the handler is removed and the scanner disabled before Close, so no scan reaches a
    ''' closing form. F1 is accepted but does nothing.
    ''' </summary>
    Private Sub PackLabelForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'テンキー処理
        Select Case e.KeyCode.ToString
            Case "F1"
            Case "F2" '初期画面へ
                RemoveHandler objScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                Call objScanLib.Disable()
                gintStatus = G_STATUS_END
                Close()
        End Select
    End Sub

    ''' <summary>
    ''' Scales the layout for a 240-pixel-wide screen, resets the status to INIT and fills the
    ''' header fields. Any exception sets the end status, is logged and closes the form.
    ''' </summary>
    Private Sub PackLabelForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'QVGA対応
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then resolution.VGAtoQVGA(Me)
        Try

            'モジュール変数にステータスを代入
            mint5060status = M5060_STATUS.INIT

            Call sDisp5060()

            Call sMain()
        Catch ex As Exception
            gintStatus = G_STATUS_END
            sErrLog(gAppName, "PackLabelForm_Load", ex.ToString)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The part-set count is turned into text implicitly, which Option Strict Off allows.
    ''' </summary>
    Private Sub sDisp5060()

        'パーツセット数
        wfPrtCnt.Text = gstrctPPDisp.intNumOfCase

        '担当者名
        wfName.Text = gstrctKDHT.strUserName

    End Sub

    ''' <summary>
    ''' Runs for each scan once Activated has subscribed it. A failed check digit only beeps and
    ''' shows E5E85. A nonzero result from fProcInput only arises when it caught an exception, and
    ''' it is reported as a DB error.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strInput As String
        Dim intReturn As Integer = 0

        strInput = result

        'チェックデジット

        If fCheckCode(strInput) = False Then

            Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
            Call fFnc_WrpMsg("E", G_CONST_MID_E5E85, "ND", 1)

            Exit Sub
        End If

        '入力値の処理 
        intReturn = fProcInput(RTrim(strInput))
        If intReturn = 0 Then 'エラーなくALメニューに進む
            ' After fProcInput returns 0, INIT means the folder or the label file could not be
            ' made, which fProcInput has already reported, so nothing more happens until the next
            ' scan.
            Select Case mint5060status
                Case M5060_STATUS.INIT

                    '初期画面表示ではスキャン関連するめいれいはない
                Case M5060_STATUS.MENUBACK

                    '実行されない（戻ることができない為）

                Case M5060_STATUS.NOTCD

                    ' Beeps, logs the scan as received (untrimmed) and shows the same E5E85
                    ' message used for a bad check digit.
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)

                    '操作ログ出力
                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E85", "OP************", strInput)

                    Call fFnc_WrpMsg("E", G_CONST_MID_E5E85, "ND", 1)

                ' DONE means the label file was printed. From here the case tables decide the next
                ' screen, and each exit sets gintStatus before Close.
                Case M5060_STATUS.DONE

                    ' A nonzero result stops before any case search and leaves with gintStatus 2,
                    ' the same exit as a finished item.
                    intReturn = fClearSKey()

                    If intReturn <> 0 Then
                        System.Windows.Forms.MessageBox.Show("    Push 1", "DB Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)

                        RemoveHandler objScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                        Call objScanLib.Disable()

                        '状態遷移用追加
                        gintStatus = 2

                        Close()

                        Exit Sub
                    End If

                    'ケース情報テーブル検索
                    intReturn = fSearchPackCP(0)

                    ' Only -1, 0 and -2 are handled. Any other result leaves the form open with
                    ' status DONE and shows nothing.
                    Select Case intReturn
                        Case -1 'DBエラー

                            System.Windows.Forms.MessageBox.Show("    Push 1", "DB Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            ' Each DB-error branch here steps gstrctCALNOREX.intIndex back by one and
                            ' keeps the form open with the scanner enabled.
                            gstrctCALNOREX.intIndex -= 1

                        Case 0 'ケース数だけ次の画面へ　※複数ケースあり。

                            ' 0 and 1 pick the plain and the delivery path. Any other value is
                            ' shown as a DB error.
                            intReturn = fCheckDelivery(0)

                            Select Case intReturn
                                Case 0 '配送なし

                                    ' A result of 1 closes with gintStatus 4, -1 shows a DB error,
                                    ' and any other value closes with gintStatus 18.
                                    intReturn = fCheckPackCP(gstrctCALNOREX.strItemGr, "1")

                                    If intReturn = 1 Then

                                        'スキャンライブラリ停止
                                        RemoveHandler objScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                                        Call objScanLib.Disable()

                                        gintStatus = 4

                                        Close()
                                    ElseIf intReturn = -1 Then
                                        System.Windows.Forms.MessageBox.Show("    Push 1", "DB Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)

                                        gstrctCALNOREX.intIndex -= 1
                                    Else

                                        'スキャンライブラリ停止
                                        RemoveHandler objScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                                        Call objScanLib.Disable()

                                        gintStatus = 18

                                        Close()
                                    End If

                                Case 1

                                    ' Any result except -1 releases the scanner and closes with
                                    ' gintStatus 5.
                                    intReturn = fSearchPackCP4Delv("", 0, 0)


                                    Select Case intReturn
                                        Case -1
                                            System.Windows.Forms.MessageBox.Show("    Push 1", "DB Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                                            gstrctCALNOREX.intIndex -= 1

                                        Case Else
                                            'スキャンライブラリ停止
                                            RemoveHandler objScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                                            Call objScanLib.Disable()

                                            gintStatus = 5

                                            Me.Close()
                                    End Select
                                Case Else
                                    System.Windows.Forms.MessageBox.Show("    Push 1", "DB Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                                    gstrctCALNOREX.intIndex -= 1

                            End Select

                        ' The return value of fUpdatePackPlan is not checked, so the AP update and
                        ' the close below follow regardless.
                        Case -2

                            'パーツ状態がすべて作成済の時
                            '計画とTBL更新　ただし１ケース目だけ
                            fUpdatePackPlan()

                            'アイテムの全ケース終了
                            'APマスタ更新
                            If gstrctKDHT.bLinkFlag Then
                                ' When the link flag is set and the AP update returns -1, E2E94 is
                                ' shown and the sub returns with the form open and the scanner
                                ' still enabled.
                                If fUpdateAP(gstrctCALNOREX.strItemGr) = -1 Then
                                    Call fFnc_WrpMsg("E", G_CONST_MID_E2E94, "ND", 1)
                                    Exit Sub
                                End If
                            End If


                            ' Only reached when there was no link or the AP update did not fail.
                            RemoveHandler objScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                            Call objScanLib.Disable()

                            '状態遷移用追加
                            gintStatus = 2

                            Close()

                    End Select
            End Select
        Else 'DBエラー
            System.Windows.Forms.MessageBox.Show("    Push 1", "DB Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
        End If

    End Sub

    Public Sub sMain()

    End Sub

    ''' <summary>
    ''' Classifies a scan, sets mint5060status and prints the label when the code names a registered
    ''' IP address. It returns 0 on every handled path, including ones that show an error message,
    ''' and -1 only when it logs an exception.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer

        fProcInput = -1

        Dim intReturn As Integer
        Dim intCnt As Integer
        Dim strFilePath As String
        Dim strFieldNM(2), strSelect(2) As String
        Dim strFieldNM2(0), strSelect2(0) As String
        Try

            '入力文字列により処理を分ける（DBマスタ検索する場合あり）
            If pstrInput.StartsWith("OP") Then '発注コードの場合

                ' This must be tested before the length check, because OP999999999999 is itself 14
                ' characters and would otherwise be treated as an IP code.
                If pstrInput = "OP999999999999" Then '手入力の場合-->この時点で、新規作成はされていない状態

                    'ステータスを変更
                    mint5060status = M5060_STATUS.NOTCD

                ElseIf pstrInput.Length = 14 Then 'IPアドレスの文字数だけ残す
                    ' Mid from position 3 drops the OP prefix and leaves 12 characters, e.g.
                    ' OP123456789012 gives 123456789012. A nonzero result sets NOTCD and falls
                    ' through to the final Return 0.
                    If fEditIPAddress(Mid(pstrInput, 3)) = 0 Then 'IPアドレスが登録されていればファイルを作成する

                        'PDF用にフォルダーを作成する
                        strFilePath = fgetAppPath() & "\FTP"

                        'フォルダーが無ければ作成する
                        intCnt = fMakeFolder(strFilePath, 0)
                        ' INIT is the status the caller treats as nothing left to do, so the
                        ' folder and print failures below end the scan with only their message.
                        mint5060status = M5060_STATUS.INIT

                        ' For example, with Mid = "123456789012" and strHdNo = "07", the path is
                        ' fgetAppPath() & "\FTP\12345678901207.DAT".
                        strFilePath = strFilePath & "\" & Mid(pstrInput, 3) & gstrctKDHT.strHdNo & ".DAT"

                        ' On this return and on the print failure below, mint5060status stays INIT.
                        If intCnt = -1 Then

                            'メッセージ表示
                            Call fFnc_WrpMsg("E", G_CONST_MID_E2E93, "ND", 1)

                            Return 0
                        End If

                        '2次元バーコード作成時、一時的に作成されるファイル
                        '一度作成されると、すべてのページでバーコードを作成してしまうため、
                        '問題のため、常に作成する
                        intReturn = fMakeLabelData3(strFilePath)

                        If intReturn = 0 Then

                            'ステータスを変更
                            mint5060status = M5060_STATUS.DONE

                        Else

                            Call fFnc_WrpMsg("E", G_CONST_MID_E2E91, "ND", 1)

                        End If

                        Return 0

                    Else

                        mint5060status = M5060_STATUS.NOTCD
                    End If
                Else

                    ' Codes that start with OP but are not 14 characters long are rejected the
                    ' same way as the manual-entry code.
                    mint5060status = M5060_STATUS.NOTCD
                    Return 0
                End If
            Else
                'ラベル発行対象外
                mint5060status = M5060_STATUS.NOTCD
            End If

            ' Reached by input without the OP prefix and by an unregistered IP code, both with
            ' status NOTCD.
            Return 0
        Catch ex As Exception
            ' Exit Function keeps the initial -1, which the caller reports as a DB error.
            sErrLog(gAppName, "fProcInput", ex.ToString)
            Exit Function
        End Try

    End Function
    '----------------------------------------------------------------------------
    'functionId: fMakeLabelData3
    '機能      :ラベル作成用の2次元バーコードに必要な「値」をもらい、2次元バーコードを打ち出す
    '入力      :pstrFilePath = 出力ファイルパス
    '返り値    : 0 = 正常終了、0以外 = 異常終了
    '備考      :
    '----------------------------------------------------------------------------
    Function fMakeLabelData3(ByVal pstrFilePath) As Integer

        ' Starts at -1 so that an exception or a nonzero print result reports failure. It builds
        ' two parallel arrays: typtPrnid(i) names the label kind and strData(i) holds its data, so
        ' index 0 is the parts label and index 1, when present, is the delivery label.
        fMakeLabelData3 = -1

        Dim typtPrnid() As PRINT_TYPE
        Dim intReturn As Integer
        Dim strData() As String
        Dim bytRetry As Boolean

        Dim strKey1 As String = "KEY1"
        Dim strKey2 As String = "KEY2"
        Dim strFieldNM1(6), strSelect1(6) As String
        Dim strFieldNM2(2), strSelect2(2) As String

        bytRetry = False

        fMakeLabelData3 = -1

        Try

            '印刷初期化関数
            Call fPrintInit(pstrFilePath)

            'タイプの用意(この中で発行するものを定義する）
            ReDim Preserve typtPrnid(0)

            '未送信データと送信済データがある場合
            'PARTSラベル
            'CASEラベルは関数内でケースごとに情報を取得してループする
            typtPrnid(0) = PRINT_TYPE.PartsLabel

            'データの用意
            '（TYPE配列に合わせて、データを定義する）
            '2次元バーコード用データは後で搾るため、とりあえず無い状態
            '夫々データは文字列配列で定義
            'CASEは最後の2つ
            ReDim Preserve strData(0)

            ' The twelve parts-label fields are joined back to back in this fixed order with no
            ' separator, so changing the order changes the printed data.
            strData(0) = _
            gstrctDelvLabelData.strItemCode & _
            gstrctDelvLabelData.strPQty & _
            gstrctDelvLabelData.strPSerial & _
            gstrctDelvLabelData.strPLoctn & _
            gstrctDelvLabelData.strPHosoYou & _
            gstrctDelvLabelData.strPHosoZai & _
            gstrctDelvLabelData.strPCartonType & _
            gstrctDelvLabelData.strKasoLine & _
            gstrctDelvLabelData.strYYYYMMDDS & _
            gstrctDelvLabelData.strPackSeq & _
            gstrctDelvLabelData.strAlratra & _
            gstrctDelvLabelData.strCase

            ' A delivery label is added only when strDLoctn is not empty. Both arrays grow to two
            ' entries together so their indexes stay matched.
            If gstrctDelvLabelData.strDLoctn <> "" Then

                ReDim Preserve typtPrnid(1)

                typtPrnid(1) = PRINT_TYPE.DeliveryLabel

                ReDim Preserve strData(1)


                ' Reuses the item code but takes quantity, serial, location, packing and carton
                ' values from the D fields, seven fields in all.
                strData(1) = _
                gstrctDelvLabelData.strItemCode & _
                gstrctDelvLabelData.strDQty & _
                gstrctDelvLabelData.strDSerial & _
                gstrctDelvLabelData.strDLoctn & _
                gstrctDelvLabelData.strDHosoYou & _
                gstrctDelvLabelData.strDHosoZai & _
                gstrctDelvLabelData.strDCartonType

            End If

            '印刷関数
            intReturn = fPrintProc2(typtPrnid, strData, pstrFilePath)

            ' Only a zero from fPrintProc2 turns the result into success.
            If intReturn = 0 Then
                fMakeLabelData3 = 0
            End If
        Catch ex As Exception
            sErrLog(gAppName, "fMakeLabelData3", ex.ToString)
            Exit Function
        End Try

    End Function
    ''' <summary>
    ''' Runs on every activation, but scanHandler limits the scanner setup to the first one. The
    ''' close paths in btScanLib_OnScan and KeyDown remove this handler and disable the scanner
    ''' before closing.
    ''' </summary>
    Private Sub PackLabelForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        'BTスキャン
        If scanHandler = False Then
            objScanLib = BtScanLib.getInstance()
            AddHandler objScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            objScanLib.Debug = False
            objScanLib.Enable()
        End If
    End Sub

End Class

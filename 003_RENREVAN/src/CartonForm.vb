' Runs a carton barcode scan screen. Each time the form activates, the code checks that the scan
' handler is attached to the shared reader and the reader is enabled; on load it scales the layout
' for QVGA screens and shows the user name. Each scan goes through fCheckCode, then fProcInput,
' which parses the code and records the outcome in mint6010status. btScanLib_OnScan then acts on
' that status: it beeps, or it detaches the reader and closes the form with a gintStatus code of
' 1, 3, 4 or 5.
Option Strict On

Imports BtScan2

Public Class CartonForm

    '*********************************
    '** Enum Status   定数定義(private)
    '*********************************
    Enum M6010_STATUS
        INIT = 0            '初期化中
        MENUBACK = 1        'メニュー戻る
        SHUTDOWN = 2        'システム終了
        NOTCODE = 3         'コード違い
        NOTEXIST = 4        'データ未所持(存在しない)
        NOTCHECK = 5
        RETRY1 = 6
        RETRY2 = 7
        DONE = 8
    End Enum

    '*********************************
    '** Member     メンバー(private)
    '*********************************
    Dim btScanLib As BtScanLib
    '   バーコードリーダーインスタンス用
    Dim scanHandler As Boolean = False
    '   バーコードリーダーハンドラー用
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
    ''' <summary>
    ''' This is written by fProcInput and read right after by btScanLib_OnScan. It starts at 0
    ''' (INIT) and keeps its last value between scans.
    ''' </summary>
    Public mint6010status As Integer
    '   画面状態管理用

    Private Sub frm6010_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F1キー処理.
        ' F2キー処理.
        Select Case e.KeyCode.ToString()
            Case "F1"

            ' F2 detaches and disables the reader the same way a scanned OCMENUBACK code does, and
            ' sets the same gintStatus of 1.
            Case "F2"
                ' メニュー画面へ戻る
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 1
                Me.Close()
            Case Else
                ' 処理なし

        End Select
    End Sub

    Private Sub frm6010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A primary screen 240 pixels wide means a QVGA device, so the form is scaled down from
        ' its VGA layout.
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 _
        Then
            ' 解像度変換：VGA→QVGA
            resolution.VGAtoQVGA(Me)
        End If

        Try
            ' 画面表示処理.
            sDisp6010()
            ' メイン処理
            sMain()
        Catch ex As Exception
            ' On a load failure this sets the same gintStatus value as a system shutdown.
            gintStatus = 5
            ' The full exception text is logged before the form closes.
            sErrLog(gAppName, "frm6010_Load", ex.ToString())
            Me.Close()
        End Try
    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strBarcode As String
        Dim intRtn As Integer

        strBarcode = result
        ' バーコードの種類をチェックし、エラーの場合は処理を中断する

        If fCheckCode(strBarcode) = False Then
            ' A code rejected by fCheckCode only beeps NG and leaves mint6010status unchanged.
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Exit Sub
        End If

        ' バーコード読込時の処理
        intRtn = fProcInput(RTrim(strBarcode))

        ' A nonzero result means fProcInput hit an exception or a helper returned -1. The status
        ' is not dispatched in that case, and the message box is the only feedback.
        If intRtn <> 0 Then
            ' 入力項目チェックエラー時は、処理しない.
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        ' The branch is chosen by the status that fProcInput has just set for this scan.
        Select Case mint6010status
            Case M6010_STATUS.INIT
                ' 初期起動中
            Case M6010_STATUS.MENUBACK
                ' メニュー画面へ戻る
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 1
                Me.Close()
            Case M6010_STATUS.SHUTDOWN
                ' システム終了
                sFinishApp()
                ' sFinishApp runs before the status is set and the form closes.
                gintStatus = 5
                Me.Close()
            Case M6010_STATUS.NOTCODE
                ' バーコード読込エラー(コード不一致)
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                ' A rejected code is also logged with its raw barcode text under a fixed tag.
                sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX6E15", "J******", strBarcode)
            Case M6010_STATUS.NOTEXIST
                ' バーコード読込エラー(NG)
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Case M6010_STATUS.NOTCHECK
                ' バーコード読込エラー(NG)
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            ' Leaving through RETRY1 reports gintStatus 3, and RETRY2 reports 4. This lets the
            ' caller tell the two package-count cases apart.
            Case M6010_STATUS.RETRY1
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 3
                Me.Close()
            Case M6010_STATUS.RETRY2
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 4
                Me.Close()
            Case M6010_STATUS.DONE

        End Select
    End Sub

    Public Sub sMain()
    End Sub

    Private Sub sDisp6010()
        ' ユーザ名
        wfName.Text = gstrctKDHT.strUserName
    End Sub

    'Inputの内容
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' ****************************************************************
        ' パラメータチェック処理
        '
        ' ----------------------------------------------------------------
        ' Return    : 0  ：OK   項目チェックOK
        '             others : NG
        ' ****************************************************************
        '******************
        ' ローカル変数宣言
        '******************
        Dim intRtn As Integer

        '******************
        ' ローカル変数初期化
        '******************
        fProcInput = -1

        ' The method returns 0 whenever a status was set for btScanLib_OnScan to act on. It stays
        ' -1 on an exception or when a helper returns -1.
        Try
            '******************
            ' 処理開始
            '******************
            'BackKey Pressed
            If pstrInput = "OCMENUBACK" Then
                ' メニュー画面へ戻る
                mint6010status = M6010_STATUS.MENUBACK
                fProcInput = 0
                Exit Function
            ElseIf pstrInput = "OCSHUTDOWN" Then
                ' システム終了
                mint6010status = M6010_STATUS.SHUTDOWN
                fProcInput = 0
                Exit Function
            ElseIf pstrInput.StartsWith("C") Then
                '   品番
                gstrctCALNOREX.strItemGr = Mid(pstrInput, 2)
                gstrctPPDisp.strAlratra = Mid(pstrInput, 2, 4)
                gstrctPPDisp.strMsc = Mid(pstrInput, 6, 3)
                gstrctPPDisp.strPNT = Mid(pstrInput, 9, 3)
                gstrctPPDisp.strTRM = Mid(pstrInput, 12, 3)
                gstrctPPDisp.strCaseNo = Mid(pstrInput, 15, 7)
                gstrctPPDisp.strCrtnNo = Mid(pstrInput, 22, 5)
                ' strCrtnFrom gets the same five characters as strCrtnNo.
                gstrctPPDisp.strCrtnFrom = Mid(pstrInput, 22, 5)
                Dim mintNumOfPackage As Integer
                ' mintNumOfPackage starts at 0, and whatever value it holds after this call
                ' becomes intNumOfPkg.
                intRtn = fDemotePackCJ(mintNumOfPackage)
                If intRtn = -1 Then
                    Exit Function
                ElseIf intRtn = -2 Then
                    mint6010status = M6010_STATUS.NOTEXIST
                    fProcInput = 0
                    Exit Function
                End If
                gstrctPPDisp.intNumOfPkg = mintNumOfPackage
                ' 受領数量をセット
                gstrctPPDisp.intNumOfScanned = 0
                ' 現在室内在庫数量(明細)をクリア
                gstrctPPDisp.sResetQty()
                '　現在室内在庫数量(集計)をクリア
                gstrctPPDisp.sResetPkg()
                '   リトライ先の決定
                If gstrctPPDisp.intNumOfPkg < 6 Then
                    ' Under Option Strict On, CInt is needed to narrow the helper's result to
                    ' Integer.
                    intRtn = CInt(fProcData4SRetry2("NOUPDATE", mintNumOfPackage))
                    If intRtn = -1 Then
                        Exit Function
                    End If
                    mint6010status = M6010_STATUS.RETRY2
                Else
                    ' The RETRY1 path clears bDisp and makes no fProcData4SRetry2 call.
                    gstrctPPDispPart.bDisp = False
                    mint6010status = M6010_STATUS.RETRY1
                End If
            Else
                'Barcode incorrect
                mint6010status = M6010_STATUS.NOTCODE
                fProcInput = 0
                Exit Function
            End If
            fProcInput = 0
        Catch exc As Exception
            '******************
            ' Catch exception
            '******************
            sErrLog(gAppName, "fProcInput", exc.ToString())
        End Try
    End Function

    Private Sub frm6010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Activated can fire many times. The flag makes sure the handler is added only once,
        ' because each extra AddHandler would run OnScan again for every scan.
        If Not scanHandler Then
            btScanLib = BtScanLib.getInstance
            AddHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            ' The reader is enabled only after the handler is attached, so scans are not missed.
            btScanLib.Enable()
        End If


    End Sub
End Class

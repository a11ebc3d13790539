' A scanner-driven screen that waits for one barcode and sets the global gintStatus to pick the
' next screen. Activated attaches the scan handler once and enables the scanner. Each scan is
' checked, then fProcInput sorts it into mint7013status, and btScanLib_OnScan acts on that value.
' Most outcomes detach the handler, disable the scanner, set gintStatus and close the form. The F2
' key leaves the same way with 16, and Load fills the header from the shared gstrctKDHT record.
Option Explicit On

Imports System.Math

Public Class StatusForm

    Private btScanLib As BtScan2.BtScanLib          'スキャンライブラリー
    ''' <summary>
    ''' Activated can fire many times. This flag keeps the scanner set up and the handler attached
    ''' only once for each form instance.
    ''' </summary>
    Private scanHandler As Boolean = False          'スキャンイベントハンドラーフラグ

#Region "場内ステータス定数"

    ''' <summary>
    ''' 子画面ステータス定数
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum M7013_STATUS As Integer
        ''' <summary>
        ''' These values are also written into gintStatus as codes for the next screen. For example,
        ''' NOTG is 3 and NOTEXIST is 4.
        ''' </summary>
        INIT = 0        '初期処理
        MENUBACK        '前の画面
        SHUTDOWN        'シャットダウン
        NOTG            '基本棚・固定棚貼付不可
        NOTEXIST        'データ存在なし
        DONE            '処理完了
        NOTCD           'IPアドレス以外
    End Enum

#End Region

#Region "変数"
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    ''' <summary>
    ''' Load sets this to INIT. After that, fProcInput writes it on each scan, and btScanLib_OnScan
    ''' reads it right away to choose a branch.
    ''' </summary>
    Public mint7013status As Integer
#End Region

#Region "画面キー押下処理"
    '======================================================================
    '   関数名　  : frm7013_KeyDown
    '   機能　    : 画面でキーが押されたときの処理
    '======================================================================
    Private Sub frm7013_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ''キー押下処理
        Select Case e.KeyCode.ToString
            ' Return and F1 are caught but do nothing, so the screen stays open with the scanner
            ' active.
            Case "Return"
            Case "F1"
            Case "F2"
                ' F2 closes the form with gintStatus 16. It detaches the handler first, so a scan
                ' can no longer reach the closing form.
                RemoveHandler Me.btScanLib.OnScan, AddressOf btScanLib_OnScan
                '' スキャンライブラリーの終了
                Me.btScanLib.Disable()
                gintStatus = 16
                Me.Close()
            Case Else
        End Select
    End Sub
#End Region

#Region "フォームロード時処理"
    '======================================================================
    '   関数名　  : frm7013_Load
    '   機能　    : フォームロード時処理
    '======================================================================
    Private Sub frm7013_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'QVGA（240×320）との表示チェック
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            ' On a 240-pixel-wide display, the layout is scaled before anything is drawn.
            Call resolution.VGAtoQVGA(Me)
        End If
        ' Any exception from the header setup or sMain is swallowed, so the form still opens.
        Try
            ''共通処理
            mint7013status = M7013_STATUS.INIT
            Call Me.sDisp7013()
            ''メイン処理
            Call Me.sMain()
        Catch ex As Exception
        Finally
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Copies the title and user name from the shared gstrctKDHT record into the header labels.
    ''' </summary>
    Private Sub sDisp7013()
        Me.wfTitle.Text = gstrctKDHT.strTitle
        Me.wfName.Text = gstrctKDHT.strUserName
    End Sub

#Region "スキャンイベントハンドラー"
    '======================================================================
    '   関数名　  : btScanLib_OnScan
    '   機能　    : スキャン時のイベントハンドラー
    '======================================================================
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strRet As String = ""
        Dim strResult As String = result
        Dim intRet As Integer
        Dim intRetCode As Integer
        '' 入力チェック
        If fCheckCode(strResult) = False Then
            ' A code rejected by fCheckCode only beeps. The status and the scanner stay as they
            ' are, so the operator can scan again.
            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Exit Sub
        End If
        '' 読込データ変換
        intRet = fProcInput(RTrim(strResult))
        ' fProcInput gives 0 on every path it handles and -1 only after a caught exception. On -1
        ' the form shows the error box and stays open with the scanner enabled.
        If intRet = 0 Then
            '' バーコード種類で処理分岐
            Select Case mint7013status
                Case M7013_STATUS.INIT           '初期処理
                    RemoveHandler Me.btScanLib.OnScan, AddressOf btScanLib_OnScan
                    '' スキャンライブラリーの終了
                    Me.btScanLib.Disable()
                    gintStatus = M7013_STATUS.NOTG      '22.基本棚・固定棚貼付不可へ
                    Me.Close()
                Case M7013_STATUS.MENUBACK           'メニューに戻る
                    RemoveHandler Me.btScanLib.OnScan, AddressOf btScanLib_OnScan
                    '' スキャンライブラリーの終了
                    Me.btScanLib.Disable()
                    gintStatus = M7013_STATUS.MENUBACK  '初期状態へ
                    Me.Close()
                Case M7013_STATUS.SHUTDOWN             'Shutdownの場合
                    ' Shutdown calls sFinishApp instead of detaching and disabling the scanner
                    ' here.
                    Call sFinishApp()
                    gintStatus = 16     'Shutdown
                    Me.Close()
                Case M7013_STATUS.DONE           '処理完了
                    ' When bTroubleB is set, the flag is cleared and the index reset before
                    ' fSrchPackCP4Ohmono(2) runs. Its result sets gintStatus: -1 shows the error
                    ' box and gives NOTEXIST (4), -2 gives 7, and any other value gives 6. When
                    ' the flag is not set, gintStatus is NOTEXIST.
                    If gstrctCALNOREX.bTroubleB Then
                        gstrctCALNOREX.bTroubleB = False
                        gstrctCALNOREX.intIndex = 0
                        intRetCode = fSrchPackCP4Ohmono(2)
                        If intRetCode = -1 Then
                            Call System.Windows.Forms.MessageBox.Show("    Push 1", "DB Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            RemoveHandler Me.btScanLib.OnScan, AddressOf btScanLib_OnScan
                            '' スキャンライブラリーの終了
                            Me.btScanLib.Disable()
                            gintStatus = M7013_STATUS.NOTEXIST       '処理終了
                            Me.Close()
                            Exit Sub
                        ElseIf intRetCode = -2 Then
                            RemoveHandler Me.btScanLib.OnScan, AddressOf btScanLib_OnScan
                            '' スキャンライブラリーの終了
                            Me.btScanLib.Disable()
                            gintStatus = 7       'Ohmono未貼付
                            Me.Close()
                            Exit Sub
                        Else
                            RemoveHandler Me.btScanLib.OnScan, AddressOf btScanLib_OnScan
                            '' スキャンライブラリーの終了
                            Me.btScanLib.Disable()
                            gintStatus = 6       '初期状態へ
                            Me.Close()
                        End If
                    Else
                        RemoveHandler Me.btScanLib.OnScan, AddressOf btScanLib_OnScan
                        '' スキャンライブラリーの終了
                        Me.btScanLib.Disable()
                        gintStatus = M7013_STATUS.NOTEXIST       '処理終了
                        Me.Close()
                    End If
                Case M7013_STATUS.NOTCD    'IPアドレス以外
                    ' An unknown code beeps, logs the scanned text, and shows a message. The
                    ' handler stays attached, so the next scan is sorted afresh.
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX7E13", "OP************", strResult)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E7E85, "ND", 1)
            End Select
        Else
            Call System.Windows.Forms.MessageBox.Show("    Push 1", "DB Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button1)
        End If
    End Sub
#End Region

#Region "メイン処理"
    '======================================================================
    '   関数名　  : sMain
    '   機能　    : メイン処理
    '======================================================================
    Public Sub sMain()

    End Sub
#End Region

#Region "入力処理"
    '======================================================================
    '   関数名　  : fProcInput
    '   機能　    : 変換入力処理
    '   返り値　  : 0:正常 / -1:異常
    '   機能説明　: バーコードから変換
    '======================================================================
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' This stays -1 only if an exception skips every assignment below.
        Dim intRtn As Integer = -1
        Dim strMSG As String
        Dim intRecCount As Integer
        Dim intRecNo As Integer
        Dim intRecLoop As Integer
        Dim strDUPMSG As String
        Dim strDUPCHK As String
        Dim arrMsg() As String = New String(2) {}
        Dim arrDup() As String = New String(2) {}
        Dim tmpStr As List(Of Dictionary(Of String, String))
        Dim strstockCode As String()
        Dim strloCode As String()
        strstockCode = New String(0) {}
        strloCode = New String(0) {}

        Try

            ' Exit Try jumps to Finally and then to the Return, so each branch ends as soon as it
            ' has set the status.
            If pstrInput = "OCMENUBACK" Then
                mint7013status = M7013_STATUS.MENUBACK       '前の画面に戻る
                intRtn = 0
                Exit Try
            ElseIf pstrInput = "OCSHUTDOWN" Then
                mint7013status = M7013_STATUS.SHUTDOWN       '終了
                intRtn = 0
                Exit Try
            ElseIf pstrInput.StartsWith("OP") = True Then
                ' This all-nines value is refused as an unknown code, even though it has the right
                ' length.
                If pstrInput = "OP999999999999" Then
                    mint7013status = M7013_STATUS.NOTCD
                Else
                    ' A 14-character code is "OP" plus 12 characters. Mid from position 3 stores
                    ' those 12, so "OP123456789012" stores "123456789012".
                    If pstrInput.Length = 14 Then
                        gstrctCALNOREX.strIPAddress = Mid(pstrInput, 3)
                        mint7013status = M7013_STATUS.DONE     'Done
                        intRtn = 0
                    Else
                        ' Any other length, such as a 13-character "OP" code, is treated as
                        ' unknown. Its scan is logged and it does not close the form.
                        mint7013status = M7013_STATUS.NOTCD
                        intRtn = 0
                        Exit Try
                    End If
                End If
                intRtn = 0
                Exit Try
            Else
                mint7013status = M7013_STATUS.NOTCD     'IPアドレス以外
                intRtn = 0
                Exit Try
            End If

        Catch ex As Exception
            ' The error is logged under the application name, and the function returns -1.
            sErrLog(gAppName, "fProcInput", ex.ToString)
        Finally

        End Try
        Return intRtn
    End Function
#End Region

#Region "スキャンライブラリー設定"
    '======================================================================
    '   関数名　  : frm7013_Activated
    '   機能　    : フォームアクティブ化時処理
    '======================================================================
    Private Sub frm7013_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The scanner instance is fetched and the handler attached before Enable. That way
        ' scanning only starts once OnScan has a receiver.
        If scanHandler = False Then
            '' スキャンライブラリーの設定
            Me.btScanLib = BtScan2.BtScanLib.getInstance()
            '' スキャンイベントハンドラーの追加
            AddHandler Me.btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            Me.btScanLib.Debug = False
            Me.btScanLib.Enable()
        End If
    End Sub
#End Region

 End Class

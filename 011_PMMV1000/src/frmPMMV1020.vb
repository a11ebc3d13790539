' Runs a handheld scanner screen that waits for an OP barcode and, after a valid scan, writes a
' one-line UTF-8 .DAT file under the application's FTP folder, then closes with a next-screen code
' in gintStatus. On load it initializes the shared gstructHtData and shows the item count and user
' name, and Activated subscribes the scan handler. Each scan passes through wfBarcodeMain,
' wfCheckBarcode, wfProcInput, wfOCBarcode and wfOKMain to wfOutputFTPMain, which builds the
' record and the path and hands them to wfOutputPrintParam. wsSetNextStatus then reads mintStatus
' to choose whether to stay or close. On the F2 key and on a status change, the scan handler is
' removed and the library is disabled before Close.
Imports BtScan2
Imports System.Text
Imports System.IO

Public Class frmPMMV1020

#Region "定数定義"
    ''' <summary>
    ''' ステータス
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum M_STATUS
        ''' <summary>初期化</summary>
        INIT = 0
        ''' <summary>メニューへ</summary>
        MENUBACK = 1
        ''' <summary>キャンセル</summary>
        CANCEL = 2
        ''' <summary>エラーバーコード読込時</summary>
        ERROR_ID = 3
        ''' <summary>採荷完了</summary>
        SCAN_OK = 4
    End Enum
    ''' <summary>
    ''' Subfolder under the application path that receives the generated files, combined in
    ''' wfCreatePrintPath.
    ''' </summary>
    Private Const M_CONST_FTP_NAME As String = "FTP"
    ''' <summary>
    ''' Extension appended to every generated file name.
    ''' </summary>
    Private Const M_CONST_DAT_NAME As String = ".DAT"
#End Region

#Region "変数定義"
    ''' <summary>Bt-Libラッパークラス</summary>
    ''' <remarks></remarks>
    Private mobjScanLib As BtScanLib
    ''' <summary>スキャンイベントハンドラのため</summary>
    ''' <remarks></remarks>
    Private scanHandler As Boolean = False
    Dim tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>変更件数</summary>
    ''' <remarks></remarks>
    Dim affected_rows As Integer
    ''' <summary>ステータス</summary>
    ''' <remarks></remarks>
    Private mintStatus As M_STATUS
    ''' <summary>端末IPアドレス</summary>
    Private mstrIP As String = ""
#End Region

#Region "キーイベント"
    ''' <summary>
    ''' キーDOWNイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmPMMV1020_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Compares the key's name as text, so Return and F1 match but do nothing; only F2 leaves
        ' the form.
        Select Case e.KeyCode.ToString
            Case "Return"
            Case "F1"
            Case "F2"
                'プログラム終了
                RemoveHandler mobjScanLib.OnScan, AddressOf btScanLib_OnScan
                mobjScanLib.Disable()
                ' QUIT tells the caller to end the program; the handler was detached and the
                ' scanner disabled first so no scan arrives while the form closes.
                gintStatus = G_ENUM_STATUS.QUIT
                Me.Close()
            Case Else
                'なにもしない
        End Select
    End Sub
#End Region

#Region "メソッド"
    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A 240-pixel-wide screen gets the layout scaled by VGAtoQVGA before any content is filled
        ' in.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            VGAtoQVGA(Me)
        End If
        ' gstrFuncName is a shared value used in logging; each method below overwrites it, so a
        ' logged name is that of the last method entered.
        gstrFuncName = "frm_Load"
        Try

            '初期処理
            mintStatus = M_STATUS.INIT

            '初期化処理
            Call gstructHtData.Initialize(gintStatus)

            '表示処理
            Call wsDisp()

            'メイン処理
            Call wsMain()

        Catch ex As Exception
            gintStatus = G_ENUM_STATUS.QUIT
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' スキャンイベント
    ''' </summary>
    ''' <param name="result"></param>
    ''' <remarks></remarks>
    Private Sub btScanLib_OnScan(ByVal result As String)
        '入力値チェック処理
        If Not wfBarcodeMain(result) Then
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Does no work: after load, all processing is driven by OnScan events once Activated has
    ''' enabled the scanner.
    ''' </summary>
    Public Sub wsMain()
        'なにもしないでイベント待ち
    End Sub

    ''' <summary>
    ''' 画面表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub wsDisp()
        ' Fills the labels from the data initialized in frm_Load; PadLeft(2) right-aligns the item
        ' count, so 5 shows as " 5" and 123 stays "123".
        Dim strResult As String = ""

        '-- 画面表示処理(ここから) --
        Me.wfCount.Text = gstructHtData.ITEM_COUNT.ToString.PadLeft(2)
        Me.wfName.Text = clsPublicHT.PPHT_STR.strUserName
        '-- 画面表示処理(ここまで) --

    End Sub

    ''' <summary>
    ''' 次画面
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub wsSetNextStatus()
        gstrFuncName = "wsSetNextStatus"
        Try
            ' INIT and ERROR_ID keep the form open for the next scan; the other cases detach the
            ' handler, disable the scanner, store the next-screen code in gintStatus and close.
            Select Case mintStatus
                Case M_STATUS.INIT
                    'なにもしない
                Case M_STATUS.MENUBACK
                    'メニューへ
                    '-- 後処理(ここから) --
                    RemoveHandler mobjScanLib.OnScan, AddressOf btScanLib_OnScan
                    mobjScanLib.Disable()
                    '-- 後処理(ここまで) --
                    gintStatus = G_ENUM_STATUS.NAME
                    Me.Close()
                Case M_STATUS.CANCEL
                    'キャンセル⇒伝票一覧
                    '-- 後処理(ここから) --
                    RemoveHandler mobjScanLib.OnScan, AddressOf btScanLib_OnScan
                    mobjScanLib.Disable()
                    '-- 後処理(ここまで) --
                    gintStatus = G_ENUM_STATUS.ITEM_SCAN
                    Me.Close()
                Case M_STATUS.ERROR_ID
                    'なにもしない
                Case M_STATUS.SCAN_OK
                    '採荷完了
                    '-- 後処理(ここから) --
                    RemoveHandler mobjScanLib.OnScan, AddressOf btScanLib_OnScan
                    mobjScanLib.Disable()
                    '-- 後処理(ここまで) --
                    gintStatus = G_ENUM_STATUS.ITEM_FIRST
                    Me.Close()
            End Select
        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            ' A failure while closing still ends the program with QUIT.
            gintStatus = G_ENUM_STATUS.QUIT
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' チェック処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function wfBarcodeMain(ByVal result As String) As Boolean
        ' Returns True only when the master check and processing both pass and the transition has
        ' run; on an exception it logs, shows the message, sets QUIT and closes, and the function
        ' then returns False, the default Boolean value.
        gstrFuncName = "wfBarcodeMain"
        Dim strTemp As String = result
        Try
            ' バーコードマスタチェック
            If Not wfCheckBarcode(strTemp) Then
                Return False
            End If

            ' 処理
            If Not wfProcInput(strTemp) Then
                Return False
            End If

            ' 画面遷移
            Call wsSetNextStatus()
            Return True
        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            gintStatus = G_ENUM_STATUS.QUIT
            Close()
        End Try
    End Function

    ''' <summary>
    ''' バーコードマスタチェック
    ''' </summary>
    ''' <param name="pstrInput">読み込みバーコード</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function wfCheckBarcode(ByRef pstrInput As String) As Boolean
        ' Delegates to gclsPubHT.fCheckCode; a False from it stops the scan before any format
        ' check, leaving mintStatus unchanged.
        gstrFuncName = "wfCheckBarcode"
        Try
            'バーコードマスタチェック
            If Not gclsPubHT.fCheckCode(pstrInput) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            gintStatus = G_ENUM_STATUS.QUIT
            Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns True whether or not wfOCBarcode accepts the input, so wsSetNextStatus runs after
    ''' every passed master check, and the mintStatus set inside wfOCBarcode decides whether the
    ''' form closes.
    ''' </summary>
    Private Function wfProcInput(ByVal pstrInput As String) As Boolean
        gstrFuncName = "wfProcInput"
        Dim blnRes As Boolean = False
        Try
            '処理
            If wfOCBarcode(pstrInput) Then
                Return True
            End If
            Return True
        Catch ex As Exception
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            gintStatus = G_ENUM_STATUS.QUIT
            Close()
        End Try
    End Function

    ''' <summary>
    ''' O(OperatioN)C(CloseER)バーコードチェック
    ''' </summary>
    ''' <param name="pstrInput"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function wfOCBarcode(ByVal pstrInput As String) As Boolean
        ' Accepts only 14-character input starting with OP, i.e. OP followed by 12 characters;
        ' AndAlso skips Substring on shorter input. Any other length or prefix sets ERROR_ID,
        ' which wsSetNextStatus treats as staying on screen.
        gstrFuncName = "wfOCBarcode"
        Try
            'O(OperatioN)C(CloseER)バーコードチェック
            '文字数チェック＆OPチェック
            If pstrInput.Length() = 14 AndAlso pstrInput.Substring(0, 2) = "OP" Then
                'O(OperatioN)C(CloseER)バーコードブロックチェック
                Dim blnRes As Boolean = wfOKMain(pstrInput)
                If blnRes = False Then
                    ' A failed write has already been logged and closed the form in
                    ' wfOutputPrintParam; mintStatus is left as it was, so wsSetNextStatus makes
                    ' no further transition.
                    Return True
                End If
                mintStatus = M_STATUS.SCAN_OK
                Return True
            Else
                ' エラー画面へ
                mintStatus = M_STATUS.ERROR_ID
                Return False
            End If
        Catch ex As Exception
            ' Exceptions rethrown by wfOKMain, wfOutputFTPMain and wfCreateOutputParam end here
            ' and quit the program.
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            gintStatus = G_ENUM_STATUS.QUIT
            Close()
        End Try
    End Function

    ''' <summary>
    ''' バーコードブロックチェック処理メイン
    ''' </summary>
    ''' <param name="pstrInput"></param>
    ''' <remarks></remarks>
    Private Function wfOKMain(ByVal pstrInput As String) As Boolean
        ' Keeps the 12 characters after the OP prefix, positions 2 to 13 of the 14-character code,
        ' in mstrIP and uses them to start the output file name; exceptions are rethrown to
        ' wfOCBarcode.
        gstrFuncName = "wfOKMain"
        Dim errMsg As String = ""
        Try
            '項目退避
            mstrIP = pstrInput.Substring(2, 12)

            'FTP出力パラメータセット
            If Not wfOutputFTPMain(mstrIP) Then
                Return False
            End If

            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' FTP出力処理メイン
    ''' </summary>
    ''' <remarks></remarks>
    Private Function wfOutputFTPMain(ByVal IP As String) As Boolean
        ' Builds the record and the path separately; only the write can return False, while
        ' exceptions from building go up to the caller.
        gstrFuncName = "wfOutputFTPMain"
        Dim paramStr As String = ""
        Dim strPath As String = ""
        Try
            'ファイルパスセット
            paramStr = wfCreateOutputParam()


            strPath = wfCreatePrintPath(IP)


            If Not wfOutputPrintParam(strPath, paramStr) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 印刷パラメータ作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function wfCreateOutputParam() As String
        ' Produces the record: MV plus MoveNo padded to 13 characters, so MoveNo "A1" gives "MV",
        ' "A1" and 11 spaces, 15 characters; a MoveNo longer than 13 is kept whole and the record
        ' grows.
        gstrFuncName = "wfCreateOutputParam"
        Dim outputStr As New StringBuilder
        Try
            'フォーマット該当部分をセット
            outputStr.Append("MV")
            outputStr.Append(gstructHtData.MoveNo.PadRight(13))

            Return outputStr.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 印刷パス作成処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function wfCreatePrintPath(ByVal IP As String) As String
        gstrFuncName = "wfCreatePrintPath"
        Dim strPath As String = ""
        Dim outputStr As New StringBuilder
        ' File name is the 12-character code part, HdNo padded to 8, a 14-digit timestamp and
        ' .DAT; with HdNo "7" that is 12 + 8 + 14 + 4 = 38 characters. Scans at least one second
        ' apart therefore get different names.
        outputStr.Append(IP)
        outputStr.Append(clsPublicHT.PPHT_STR.strHdNo.PadRight(8))
        outputStr.Append(Now.ToString("yyyyMMddHHmmss"))
        outputStr.Append(M_CONST_DAT_NAME)


        ' Places the file in the FTP subfolder under the path returned by fgetAppPath.
        strPath = Path.Combine(fgetAppPath, M_CONST_FTP_NAME)

        strPath = Path.Combine(strPath, outputStr.ToString)

        Return strPath
    End Function

    ''' <summary>
    ''' パラメータ印刷処理
    ''' </summary>
    ''' <param name="Path">出力パス</param>
    ''' <param name="Msg">内容</param>
    ''' <remarks></remarks>
    Private Function wfOutputPrintParam(ByVal Path As String, ByVal Msg As String) As Boolean
        gstrFuncName = "wfOutputPrintParam"
        Try
            Dim sw As StreamWriter

            'ディレクトリ作成
            Dim dirStr As String = System.IO.Path.GetDirectoryName(Path)
            ' GetDirectoryName gives an empty string for a bare file name, so no folder is made
            ' then; Directory.CreateDirectory leaves an existing folder as it is.
            If Not dirStr = "" Then
                If Not File.Exists(dirStr) Then
                    System.IO.Directory.CreateDirectory(dirStr)
                End If
            End If

            '出力
            Dim utf8 As System.Text.Encoding = System.Text.Encoding.GetEncoding(65001)
            ' Code page 65001 is UTF-8; append False overwrites a file of the same name, and
            ' WriteLine adds a line terminator after the record.
            sw = New StreamWriter(Path, False, utf8)
            Try
                sw.WriteLine(Msg)
            Catch ex As Exception
                Throw ex
            Finally
                ' Closes the writer in Finally so the file is flushed and released even when
                ' WriteLine fails.
                If Not sw Is Nothing Then
                    sw.Close()
                End If
            End Try
            Return True
        Catch ex As Exception
            ' Errors are handled here, not rethrown: the program is set to QUIT, the form closes,
            ' and False returns through wfOutputFTPMain and wfOKMain.
            Call sErrLog(gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            gintStatus = G_ENUM_STATUS.QUIT
            Close()
        End Try
    End Function
#End Region


    ''' <summary>
    ''' アクティブになった時イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmPMMV1020_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' スキャンイベントハンドラを登録
        If Not scanHandler Then
            ' Activated fires each time the form regains focus; the scanHandler flag limits
            ' subscribing and enabling to the first activation, so each scan raises
            ' btScanLib_OnScan once.
            mobjScanLib = BtScanLib.getInstance
            AddHandler mobjScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True

            ' デバッグOFF
            mobjScanLib.Debug = False

            ' 許可
            mobjScanLib.Enable()
        End If
    End Sub
End Class

' Handles the operator login scan: a seven-character code starting with J is looked up as an
' employee in PICSUSER, and on a hit the operator is stored in gstrctKDHT and written to this
' terminal's HTCTRL row. As in the section form, Activated attaches the form once to the shared
' BtScanLib instance. btScanLib_OnScan checks the code and passes it to fProcInput, which records
' its outcome in mint7005status. The handler then beeps, logs, or closes the form with a
' gintStatus value.
Imports BtScan2

Public Class UserLoginForm

    Private scanLib As BtScanLib
    Private scanHandler As Boolean = False

    ''' <summary>
    ''' Rows from the last PICSUSER query; only the first is read.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    ''' <summary>
    ''' Outcome of the last fProcInput call, one of M7005_STATUS; it is acted on only when
    ''' fProcInput returned 0.
    ''' </summary>
    Public mint7005status As Integer

    Public Sub New()
        MyBase.New()

        'Windows フォーム デザイナでサポートされるために必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub UserLoginForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            VGAtoQVGA(Me)
        End If
        Try
            mint7005status = M7005_STATUS.INIT          '初期化
            Call sDisp7005()                            '画面表示処理
            Call sMain()                                'メイン
        Catch exp As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Clears the operator name, since no operator is set until a login scan succeeds here.
    ''' </summary>
    Private Sub sDisp7005()
        '担当者設定－数量確認メニュー画面(frm7000) 　（担当者を未設定　フラグ立て）
        Me.wfName.Text = ""                             '担当者　　　　　　　　　

    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim result2 As String
        result2 = result

        '読取データのチェックデジット確認
        If fCheckCode(result2) = False Then
            'チェックデジットＮＧの場合はエラー音を鳴らして終了
            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Exit Sub
        End If

        ' Trimmed input goes to fProcInput, where 0 means mint7005status holds the outcome and -1
        ' follows a caught, logged exception.
        Dim rtn As Integer
        rtn = fProcInput(RTrim(result2))        '入力チェック＆データセット
        If rtn = 0 Then             '入力チェック＆データセットOK？

            Select Case mint7005status
                Case M7005_STATUS.INIT
                    '終了
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 3
                    Me.Close()

                Case M7005_STATUS.MENUBACK      '"OCMENUBACK"
                    'ＨＴ終了処理
                    Call sFinishApp()
                    gintStatus = 16       'キーチェック押下中
                    Me.Close()

                Case M7005_STATUS.NOT7          '7桁以外の入力
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    ' Wrong-length and wrong-prefix scans both log code CALNOREX7E05 with pattern
                    ' J******, but to different output settings in gstrctPicsIni.
                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX7E05", "J******", result2) 'エラーログ出力

                Case M7005_STATUS.NOTJ          'Jから始まらない入力
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    Call sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "CALNOREX7E05", "J******", result2) 'エラーログ出力

                Case M7005_STATUS.NOTEXIST      '担当者マスター検索結果なし
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

                Case M7005_STATUS.DONE
                    '終了
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    ' A successful login closes with gintStatus 3, the same value as the INIT
                    ' branch.
                    gintStatus = 3
                    Me.Close()
                   

            End Select
        Else       '入力チェック＆データセットNG？
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    Sub sMain()

    End Sub

    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' Starts at -1 so that an exception caught below reports failure to btScanLib_OnScan.
        fProcInput = -1                 '初期化

        Try

            '入力データは"OCMENUBACK"    ホームメニュー画面へ
            If pstrInput = "OCMENUBACK" Then

                '出力値をセット
                mint7005status = M7005_STATUS.MENUBACK
                Return 0
            End If

            Dim intLen As Integer

            '入力データはJから始まる
            If pstrInput.StartsWith("J") Then
                intLen = pstrInput.Length

                '入力データの文字列の長さが７以外の場合
                If intLen <> 7 Then

                    mint7005status = M7005_STATUS.NOT7
                    Return 0
                End If
            Else

                mint7005status = M7005_STATUS.NOTJ
                Return 0

            End If


           
            Dim pstrWarpcode As String
            ' The employee code is everything after the J, six characters for a valid scan, so
            ' J123456 looks up EmplCode 123456.
            pstrWarpcode = Mid(pstrInput, 2)

            '変数初期化
            Dim strQuery As String = ""
            ' Single quotes are doubled so the code stays inside its quoted SQL literal.
            strQuery = "EmplCode = '" & Replace(pstrWarpcode, "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & strQuery)


            Dim tmp As Dictionary(Of String, String)
            tmp = New Dictionary(Of String, String)
            ' Only the first matching row is used; a missing EmplCode or EmplName column leaves
            ' the earlier gstrctKDHT value in place.
            If tmpStr.Count > 0 Then
                tmp = tmpStr(0)
                Dim value As String = Nothing
                If tmp.TryGetValue("EmplCode", value) Then
                    gstrctKDHT.strUserNo = value
                End If

                If tmp.TryGetValue("EmplName", value) Then
                    gstrctKDHT.strUserName = value
                End If


                Dim condition_name(0) As String
                Dim condition_value(0) As String
                condition_name(0) = "HTNumber"
                condition_value(0) = gstrctKDHT.strHdNo
                ' Records the operator on this terminal's HTCTRL row, keyed by gstrctKDHT.strHdNo;
                ' the affected row count does not affect the result, so DONE follows even when no
                ' row matches.
                affected_rows = dbClient.Execute("UPDATE HTCTRL SET EmplCode='" & Replace(gstrctKDHT.strUserNo, "'", "''") & "' WHERE " & condition_name(0) & "='" & Replace(condition_value(0), "'", "''") & "'")

                fProcInput = 0
                mint7005status = M7005_STATUS.DONE
            Else
           
                If tmpStr.Count = 0 Then
                    mint7005status = M7005_STATUS.NOTEXIST
                    Return 0
                Else
                    Exit Function
                End If


            End If


            Return 0
        Catch exp As Exception
            Call sErrLog(gAppName, "fProcInput", exp.ToString())
            Exit Function
        End Try



    End Function


    '****************************************************************
    'Function Name      :UserLoginForm_Activated
    'Outline            :フォーム表示
    'Argument           :sender 　(I/ )  Object 　オブジェクト
    '                   :e 　     (I/ )  EventArgs データ
    '****************************************************************

    Private Sub UserLoginForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Registers the scan handler only on first activation; later activations leave the
        ' existing subscription alone.
        If Me.scanHandler = False Then
            scanLib = BtScanLib.getInstance() '//Get BtScanLib handler getInstance() は1回めの呼び出し時にのみオブジェクトを生成する。同じプロセス内では、2回め以降は呼び出し時にすでに生成されているオブジェクトが返される。
            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan '//バーコード読み取り時に呼ばれるコールバック関数を登録する
            Me.scanHandler = True
            scanLib.Debug = False  'デバッグモード
            scanLib.Enable()  'ハンドラーを有効化
        End If

    End Sub

    Private Sub UserLoginForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As String = e.KeyCode.ToString
        ' F1 and unlisted keys do nothing, while F2 releases the scanner and closes with
        ' gintStatus 16.
        Select Case KeyCode
            Case "F1"
                Exit Sub

            Case "F2"
                'メニューへ
                RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                scanLib.Disable()
                gintStatus = 16       'キーチェック押下中
                Me.Close()
            Case Else
        End Select

    End Sub

    'Enum
    Enum M7005_STATUS
        INIT = 0        '初期化
        MENUBACK        '"OCMENUBACK"
        NOTJ            'Jから始まらない入力
        ''' <summary>
        ''' Set only for input that starts with J and is not exactly 7 characters long.
        ''' </summary>
        NOT7            '7桁以外の入力
        NOTEXIST        '担当者マスター検索結果なし
        DONE

    End Enum

End Class

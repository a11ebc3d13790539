''' <summary>
''' Drives one scan screen of a handheld terminal: the scanner fires OnScan, fProcInput classifies
''' the code and records its outcome in mint6020status, and the scan handler then beeps, logs, shows
''' a message or closes the form according to that status. The display reads the shared gstrctPPDisp
''' counters and the gastrctPPDispPart rows, and a successful scan updates the same counters. The
''' scanner subscription is made on Activated and must be removed and disabled before each close.
''' The gintStatus value set before closing (5, 4 or 2) tells the caller how the screen ended.
''' </summary>
Public Class frm6020
    Private btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Makes sure the OnScan handler is attached only once, even though Activated fires each time
    ''' the form regains focus.
    ''' </summary>
    Private scanHandler As Boolean = False

    Dim tmpStr As List(Of Dictionary(Of String, String))   'TelegramからのSQL取得結果の一時出力先

    Dim affected_rows As Integer

    ''' <summary>
    ''' fProcInput sets one of these values, and btScanLib_OnScan dispatches on it. INIT and
    ''' MENUBACK are never assigned by fProcInput, so those branches do nothing.
    ''' </summary>
    Enum M6020_STATUS
        INIT = 0                            '初期値設定
        MENUBACK = 1                        'メニュー戻る
        NOTCD = 2                           'カード無の場合
        NOTEXIST = 3                        '削除されている場合
        WSCAN = 4                           '重複(再スキャン)
        DONE = 5                            '成功ー再スキャン
        CARTON = 6                          '成功ーカートンフル

    End Enum

    ''' <summary>
    ''' This is written only by Load and fProcInput. It stays unchanged when fProcInput returns -1,
    ''' so the handler must check the return code before trusting it.
    ''' </summary>
    Public mint6020status As Integer            'ステータス

    Private Sub frm6020_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode.ToString
            Case "F1"

            Case "F2"
                ' The handler is detached and the scanner disabled before closing, so no scan
                ' reaches a closed form.
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 5
                Me.Close()
        End Select
    End Sub

    Private Sub frm6020_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'ディスプレイ更新
        If Screen.PrimaryScreen.Bounds.Width = 240 Then Resolution.VGAtoQVGA(Me)

        ' Any exception while filling the screen closes it with gintStatus 5, the same result as
        ' pressing F2.
        Try
            'スタータス初期化
            mint6020status = M6020_STATUS.INIT

            '画面をクリア、必要情報をロード
            sDisp6020()

            '初期設定
            sMain()

        Catch ex As Exception
            '例外エラー            
            gintStatus = 5
            sErrLog(gAppName, "frm6020_Load", ex.ToString)    'エラーログ出力
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Runs on each scanner read. fProcInput returns 0 whenever it has classified the input, and
    ''' any other value means a database or unexpected error, which is shown as "DB Error".
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)
        '初期化
        Dim retcode As Integer
        Dim tmpCode As String = result

        '空白等削除処理/大文字変換
        If (fCheckCode(tmpCode) = False) Then
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Exit Sub
        End If

        ' The trailing-space trim means a code with trailing blanks still matches the fixed
        ' keywords and the length checks in fProcInput.
        retcode = fProcInput(RTrim(tmpCode))

        '処理
        If retcode = 0 Then
            Select Case mint6020status
                Case M6020_STATUS.INIT
                    '初期画面

                Case M6020_STATUS.MENUBACK
                    '戻る

                Case M6020_STATUS.NOTCD
                    'カードではない
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

                    ' The NOTCD branch also handles "OCMENUBACK", because fProcInput maps that
                    ' keyword to NOTCD. The rejected raw code is passed to the log.
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX6E30", "P*************************", tmpCode)

                Case M6020_STATUS.NOTEXIST
                    '存在しないラベル/部品表に無い場合
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX6E35", "P*************************", tmpCode)

                Case M6020_STATUS.WSCAN
                    'すでにスキャンされている
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

                    fFnc_WrpMsg("E", G_CONST_MID_E0230, "ND", 1)

                ' When the scan succeeds without filling the carton, fProcInput has already
                ' updated intNumOfScanned. The form closes with gintStatus 4.
                Case M6020_STATUS.DONE
                    '追記終了リターン
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = 4
                    Me.Close()

                ' On carton full, intNumOfScanned is left unchanged, and the form closes with
                ' gintStatus 2.
                Case M6020_STATUS.CARTON
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    'カートンの場合
                    gintStatus = 2
                    Me.Close()

            End Select

        Else
            'サーバーエラー
            MessageBox.Show("    Push 1", "DB Error", _
                          MessageBoxButtons.OK, _
                          MessageBoxIcon.Warning, _
                          MessageBoxDefaultButton.Button1)

        End If

    End Sub

    ''' <summary>
    ''' This has no body, so the call from Load has no effect.
    ''' </summary>
    Sub sMain()

    End Sub

    ''' <summary>
    ''' Fills up to five detail rows from the shared part array. Row k (index k-1) is filled only
    ''' when more than k-1 packages remain. For example, with intNumOfPkg 8 and intNumOfScanned 5,
    ''' three remain, so rows 1–3 are filled and rows 4–5 keep the blanks set by sClrAll. Beyond
    ''' five remaining packages, only the first five parts are shown.
    ''' </summary>
    Private Sub sDisp6020()
        '画面初期化
        sClrAll()

        'ヘッダー部表示
        wfCrtnFromTo.Text = gstrctPPDisp.strCrtnFrom

        '明細
        If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned > 0 Then
            Dim i As Integer = 0
            wfID1.Text = gastrctPPDispPart(i).strID
            wfPart1.Text = gastrctPPDispPart(i).strPartNoDisp
            wfCL1.Text = gastrctPPDispPart(i).strCL
            wfZnc1.Text = gastrctPPDispPart(i).strZ
            wfSerial1.Text = gastrctPPDispPart(i).strSerial
        End If

        If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned > 1 Then
            Dim i As Integer = 1
            wfID2.Text = gastrctPPDispPart(i).strID
            wfPart2.Text = gastrctPPDispPart(i).strPartNoDisp
            wfCL2.Text = gastrctPPDispPart(i).strCL
            wfZnc2.Text = gastrctPPDispPart(i).strZ
            wfSerial2.Text = gastrctPPDispPart(i).strSerial
        End If

        If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned > 2 Then
            Dim i As Integer = 2
            wfID3.Text = gastrctPPDispPart(i).strID
            wfPart3.Text = gastrctPPDispPart(i).strPartNoDisp
            wfCL3.Text = gastrctPPDispPart(i).strCL
            wfZnc3.Text = gastrctPPDispPart(i).strZ
            wfSerial3.Text = gastrctPPDispPart(i).strSerial

        End If

        If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned > 3 Then
            Dim i As Integer = 3
            wfID4.Text = gastrctPPDispPart(i).strID
            wfPart4.Text = gastrctPPDispPart(i).strPartNoDisp
            wfCL4.Text = gastrctPPDispPart(i).strCL
            wfZnc4.Text = gastrctPPDispPart(i).strZ
            wfSerial4.Text = gastrctPPDispPart(i).strSerial

        End If

        If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned > 4 Then
            Dim i As Integer = 4
            wfID5.Text = gastrctPPDispPart(i).strID
            wfPart5.Text = gastrctPPDispPart(i).strPartNoDisp
            wfCL5.Text = gastrctPPDispPart(i).strCL
            wfZnc5.Text = gastrctPPDispPart(i).strZ
            wfSerial5.Text = gastrctPPDispPart(i).strSerial

        End If

        '未実施台数現在値、最大数
        wfPut1.Text = gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned

        '作業者名
        wfName.Text = gstrctKDHT.strUserName

    End Sub

    ''' <summary>
    ''' The function starts at -1, so every early Exit Function leaves -1 unless 0 was set just
    ''' before it. The DB-error path and the exception path therefore both return -1.
    ''' </summary>
    Private Function fProcInput( _
    ByVal pstrInput As String _
    ) As Integer

        Dim strSagyosha(2) As String          '作業者コード
        Dim strSagyoshaPass(2) As String     '作業者PASS

        Dim lngRet As Integer
        Dim intScannedPkg As Integer
        Dim strData As String

        '初期化
        fProcInput = -1


        Try
            '******************************************************
            'BACK
            'OCMENUBACK	 						            --> バックボタンが押された
            'OCZEROOK	                                        --> 0台の数量変更をOKボタンで登録
            If RTrim(pstrInput) = "OCMENUBACK" Then
                mint6020status = M6020_STATUS.NOTCD
                fProcInput = 0
                Exit Function
            ElseIf RTrim(pstrInput) = "OCZEROOK" Then
                '0台記録                
                strData = "ZEROOK"

                'Enter入力
            ElseIf pstrInput.StartsWith("P") = True Then
                ' Only P-codes of length 19 or 25 are accepted. Characters 2–11 go through
                ' fBackDispItem and the rest is kept. For a 19-character code, the result is "P",
                ' then the converted 10 characters, then the original characters 12–19.
                If pstrInput.Length = 19 Or pstrInput.Length = 25 Then
                    strData = Mid(pstrInput, 1, 1) & fBackDispItem(Mid(pstrInput, 2, 10), True) & Mid(pstrInput, 12)
                Else
                    mint6020status = M6020_STATUS.NOTCD
                    fProcInput = 0
                    Exit Function

                End If

                'Pで始まっていないもの
            Else
                'カードではない
                mint6020status = M6020_STATUS.NOTCD
                fProcInput = 0
                Exit Function
            End If

            ' intScannedPkg is filled by the call and is used only in the success branch below.
            lngRet = fProcData4SRetry2(strData, intScannedPkg)

            Select Case lngRet
                ' A -1 result leaves mint6020status as it was, and the caller shows the DB Error
                ' message.
                Case -1                                 'DB Error
                    Exit Function

                Case -2
                    '存在しない
                    mint6020status = M6020_STATUS.NOTEXIST
                    fProcInput = 0
                    Exit Function

                Case -3
                    '重複
                    mint6020status = M6020_STATUS.WSCAN
                    fProcInput = 0
                    Exit Function

                Case Else
                    'カートンフルのチェック
                    If gstrctPPDisp.intNumOfPkg = gstrctPPDisp.intNumOfScanned + 1 Then
                        mint6020status = M6020_STATUS.CARTON

                    Else
                        '成功
                        gstrctPPDisp.intNumOfScanned = gstrctPPDisp.intNumOfPkg - intScannedPkg
                        mint6020status = M6020_STATUS.DONE

                    End If

            End Select

            '処理終了
            fProcInput = 0

        Catch ex As Exception
            ' The error is logged and the function returns -1, so the handler shows the DB Error
            ' message.
            sErrLog(gAppName, "fProcInput", ex.ToString)    'エラーログ出力

        End Try


    End Function

    ''' <summary>
    ''' Every detail label is set to a single space rather than an empty string. sDisp6020 relies on
    ''' this to blank the rows it does not fill.
    ''' </summary>
    Private Sub sClrAll()

        wfID1.Text = " "
        wfPart1.Text = " "
        wfCL1.Text = " "
        wfZnc1.Text = " "
        wfSerial1.Text = " "

        wfID2.Text = " "
        wfPart2.Text = " "
        wfCL2.Text = " "
        wfZnc2.Text = " "
        wfSerial2.Text = " "

        wfID3.Text = " "
        wfPart3.Text = " "
        wfCL3.Text = " "
        wfZnc3.Text = " "
        wfSerial3.Text = " "

        wfID4.Text = " "
        wfPart4.Text = " "
        wfCL4.Text = " "
        wfZnc4.Text = " "
        wfSerial4.Text = " "

        wfID5.Text = " "
        wfPart5.Text = " "
        wfCL5.Text = " "
        wfZnc5.Text = " "
        wfSerial5.Text = " "
    End Sub

    Private Sub frm6020_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' The scanner instance comes from a shared getInstance. This guard keeps repeated
        ' activations from adding duplicate handlers, which would process each scan more than
        ' once.
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan

            scanHandler = True

            btScanLib.Debug = False
            btScanLib.Enable()
        End If

    End Sub

End Class

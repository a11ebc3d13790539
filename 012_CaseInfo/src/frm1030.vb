''' <summary>
''' Runs a handheld scanning screen that checks packed cartons and parts against the current case
''' header, and leaves for another screen once a scan settles the outcome. Activated attaches the
''' shared scanner once. Each scan goes to btScanLib_OnScan, which validates the code and lets
''' fProcInput classify it and update the PACKAP data. OnScan then acts on the status that
''' fProcInput left in mint1030status. fProcInput, fSearchSubSPM and fSearchNextData share that
''' status and module-level structures such as gstrctAlratraCase, gstrctPLDispData and gstrctKDPL.
''' Every exit detaches the scan handler and disables the scanner before it sets gintStatus and
''' calls Close.
''' </summary>
Public Class frm1030

    ''' <summary>
    ''' Shared scanner instance taken in frm1030_Activated; its OnScan event stays wired to
    ''' btScanLib_OnScan until one of the exits below removes it.
    ''' </summary>
    Dim btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Set once the handler is attached, so later Activated events do not add a second OnScan
    ''' subscription that would process every scan twice.
    ''' </summary>
    Dim scanHandler As Boolean = False
    ''' <summary>
    ''' Rows from the last PACKAP query in fSearchSubSPM, each row a map from column name to value.
    ''' </summary>
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
    '*********************************************************************************
    '　機能：ステータス定数定義
    '　引数：
    '　戻値：
    '*********************************************************************************
    Private Enum M1030_STATUS
        ''' <summary>
        ''' Values count up from 0, so MENUBACK is 1 and SHOWLIST is 16; they are kept in the
        ''' Integer mint1030status. INIT, CMPLTDATA and SHOWLIST have no Case in btScanLib_OnScan,
        ''' so a scan leaving one of them would change nothing on screen.
        ''' </summary>
        INIT = 0                '初期値
        MENUBACK                'メニューに戻る（ｵｰﾙｸﾘｱ）
        NOTCD                   '非CD画面
        DSCAN                   '2重引き
        DONE                    '登録完了
        NOTPACK                 '未包装
        CANCEL                  '取消
        CMPLTDATA               'データ取得完了
        CMPLTCHK                'チェック完了
        ESCAICCASE              'AICｹｰｽｴﾗｰ
        ZANINFO                 '残数表示QC005修正
        NOTFOUND                '該当ﾃﾞｰﾀ無し
        DEFPALT                 '規定数到達QC003
        RESET                   '取消QC024
        NOSRCHKEY               'ｻｰﾁｷｰなし
        CHGPALT                 'ﾊﾟﾚｯﾄ違いQC009
        SHOWLIST                'ﾘｽﾄ表示
    End Enum
    ''' <summary>
    ''' Outcome of the last fProcInput call. It is not reset between scans, and btScanLib_OnScan
    ''' only reads it after fProcInput returned 0.
    ''' </summary>
    Dim mint1030status As Integer
    Const KEY_PACKAP2 As String = "KEY_PACKAP2"

    '*********************************************************************************
    '　機能：初期処理
    '　引数：
    '　戻値：
    '*********************************************************************************
    Private Sub frm1030_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'ﾃﾞｨｽﾌﾟﾚｲ解像度SQVGA振り分け
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            ' A 240-pixel-wide screen is treated as QVGA, and the layout is scaled down before
            ' anything is shown.
            Call resolution.VGAtoQVGA(Me)
        End If
        ' An exception while filling the screen, for example CInt on a non-numeric PackSeq, is
        ' logged and the form stays open with no further setup.
        Try
            mint1030status = M1030_STATUS.INIT
            ' sDisp1030 only shows values already held in the global structures; this form does
            ' not load them itself.
            Call sDisp1030()
            ' sMain has an empty body, so all further work starts from scans and key presses.
            Call sMain()
        Catch exp As Exception
            Call sErrLog(gAppName, "", exp.ToString)
            Exit Sub
        End Try

    End Sub

    '*********************************************************************************
    '　機能：画面初期表示処理
    '　引数：
    '　戻値：
    '*********************************************************************************
    Private Sub sDisp1030()

        ' The Integer counts are assigned to Text through implicit conversion to string.
        wfCheck.Text = gstrctPLDispData.intCheckCnt             'チェック件数
        wfTotal.Text = gstrctPLDispData.intTotalCnt             'トータル件数
        wfLine.Text = gstrctAlratraCase.Line                        'ライン
        wfKLine.Text = gstrctAlratraCase.KasoLine                   'カソライン
        ' CInt drops leading zeros, so a PackSeq of "007" is shown as 7.
        wfSeq.Text = CInt(gstrctAlratraCase.PackSeq)                'シーケンス
        wfMSC.Text = gstrctAlratraCase.Msc_Disp                     'M/C
        wfPNT.Text = gstrctAlratraCase.Pnt                          'P
        wfTrm.Text = gstrctAlratraCase.Trm                          'T
        wfCaseNo.Text = gstrctAlratraCase.CaseNo                    'ケースNo
        ' The carton, part and serial fields are cleared here and only refilled by the branches
        ' below.
        wfCrtnNo.Text = ""                                      'Carﾄﾝ
        wfPartNo.Text = ""                                      '品番
        wfSerial.Text = ""                                      'シリアル

        'カートン
        If gstrctPLDispData.strCartonNo = "" Then

            'カートンが無い
            wfMSC2.Text = ""                       'M/C
            wfPNT2.Text = ""                       'P
            wfTrm2.Text = ""                       'T
            wfCaseNo2.Text = ""                    'ケースNo
            wfLine2.Text = ""                      'ライン

        Else
            ' With a carton number present, the second line field is cleared and then refilled
            ' from strLine in both branches below.
            wfLine2.Text = ""                      'ライン
            'カートンが０が続く
            If gstrctPLDispData.strCartonNo = "00000" Then

                ' A carton of "00000" is what fDecodeScnData stores for a P label, so this branch
                ' shows the part number and serial instead of the case breakdown.
                wfMSC2.Text = ""                       'M/C
                wfPNT2.Text = ""                       'P
                wfTrm2.Text = ""                       'T
                wfCaseNo2.Text = ""                    'ケースNo
                wfCrtnNo.Text = ""                     'Carﾄﾝ

                '品番変換処理
                Dim strItemCode As String
                ' The stored item code is converted by fDispItemChg in ToLorvitra mode before it
                ' is displayed.
                strItemCode = fDispItemChg(DispItemChg.ToLorvitra, gstrctPLDispData.strItemCode)

                wfPartNo.Text = strItemCode
                wfSerial.Text = gstrctPLDispData.strSerial
                wfLine2.Text = gstrctPLDispData.strLine

            Else
                ' The case number is split by character position. For "12345678901234567890" this
                ' gives M/C "1234-567", P "890", T "123" and case No "456-78-90".
                wfMSC2.Text = Mid(gstrctPLDispData.strAlratraCaseNo, 1, 4) + "-" + Mid(gstrctPLDispData.strAlratraCaseNo, 5, 3)       'M/C
                wfPNT2.Text = Mid(gstrctPLDispData.strAlratraCaseNo, 8, 3)                                                        'P
                wfTrm2.Text = Mid(gstrctPLDispData.strAlratraCaseNo, 11, 3)                                                       'T
                wfCaseNo2.Text = Mid(gstrctPLDispData.strAlratraCaseNo, 14, 3) + "-" + _
                                 Mid(gstrctPLDispData.strAlratraCaseNo, 17, 2) + "-" + _
                                 Mid(gstrctPLDispData.strAlratraCaseNo, 19, 2)                                                    'ケースNo
                wfCrtnNo.Text = gstrctPLDispData.strCartonNo                                                                  'Carﾄﾝ
                wfPartNo.Text = ""                                                                                            '品番
                wfSerial.Text = ""                                                                                            'シリアル
                wfLine2.Text = gstrctPLDispData.strLine                                                                       'ﾗｲﾝNo
            End If

        End If

        wfName.Text = gstrctKDHT.strUserName                    '名前

    End Sub


    '*********************************************************************************
    '　機能：スキャンイベント
    '　引数：In    result    スキャンデータ
    '　戻値：
    '*********************************************************************************
    Private Sub btScanLib_OnScan(ByVal result As [String])
        Dim strInput As String                      '入力データ
        Dim intRtn As Integer                       '処理戻り値
        Dim strctSKey_SPM2 As STRCT_KEY_SPM2         '商品キー項目
        Dim intRtn2 As Integer


        '入力文字を抽出
        strInput = result

        'コードのICチェック
        If fCheckCode(strInput) = False Then
            ' A code that fails fCheckCode only beeps; no data changes and mint1030status keeps
            ' its previous value.
            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Exit Sub
        End If

        '文字列編集
        intRtn = fProcInput(RTrim(strInput))
        ' fProcInput returns 0 after it has set a status to act on, and -1 on a DB error. Any
        ' other value, such as the -2 it passes on from fUpdProc, matches neither branch, so the
        ' scan is silently ignored.
        If intRtn = 0 Then
            'エラーメッセージの表示する画面の設定
            Select Case mint1030status
                ' fSearchNextData sets DONE when fSearchPackAP still finds data; the form closes
                ' to FORM_1015 without writing a command file.
                Case M1030_STATUS.DONE
                    ' The handler is removed and the scanner disabled before Close, so no further
                    ' scan events reach a closing form.
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = Status.FORM_1015
                    Me.Close()

                ' CMPLTCHK follows a finished pallet. fClearSKey2 releases the lock, and a failure
                ' is only reported; the form still closes to FORM_1013 with the COMPLEATE_PAL
                ' command.
                Case M1030_STATUS.CMPLTCHK
                    intRtn = fClearSKey2()   'ロック解除
                    If intRtn <> 0 Then
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    End If
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = Status.FORM_1013
                    ' Each command written in this form pads its first argument to 10 characters
                    ' and its second to 20, or leaves the second empty; new commands should keep
                    ' that width.
                    fMakeCommandFile("ERACE_PAL ", "COMPLEATE_PAL       ")
                    Me.Close()

                ' The operator's clear code releases the lock with fClearSKey rather than
                ' fClearSKey2, and erases the handheld state on the way back to FORM_1013.
                Case M1030_STATUS.MENUBACK
                    intRtn = fClearSKey()   'ロック解除
                    If intRtn <> 0 Then
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    End If
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = Status.FORM_1013
                    fMakeCommandFile("ERACE_HT  ", "")
                    Me.Close()

                ' Rescanning the case already shown jumps to CLEAR_HT, which runs the same steps
                ' as MENUBACK in a different order.
                Case M1030_STATUS.ESCAICCASE
                    GoTo CLEAR_HT

                ' CHGPALT means a different case label was scanned and gstrctAlratraCase already
                ' holds it; the result of fSearchPlan decides where the pallet goes next.
                Case M1030_STATUS.CHGPALT
                    'パレット存在チェック
                    intRtn2 = fSearchPlan(strctSKey_SPM2, 0)
                    Select Case intRtn2
                        Case 3          '未完成⇒ピッキング作業へ
                            'パレット情報初期化
                            gstrctPLDispHead.initialize()
                            gstrctPLDispData.initialize()

                            '梱包済データ検索
                            intRtn = fSearchPackAP3("1")
                            ' A result of 0 leaves the form open with no message; any other value
                            ' except 1 is reported as a DB error.
                            If intRtn = 1 Then
                                'ＨＴ状態更新
                                gstrctKDPL.strSearchKey = gstrctAlratraCase.KeyData         'SearchKey設定

                                ' If fUpdateHTCTRL4PL fails, the handler returns with the scanner
                                ' still attached, so the operator can scan again.
                                If fUpdateHTCTRL4PL() = -1 Then
                                    Exit Sub
                                End If
                                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                                btScanLib.Disable()
                                gintStatus = Status.FORM_1015
                                fMakeCommandFile("CHANGE_HT ", "CHANGE_PALETTE      ")

                                Me.Close()

                            ElseIf intRtn <> 0 Then
                                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            End If

                        ' Results 5 and 4 are handled alike: NG beep, ERACE_PAL, and back to
                        ' FORM_1013, without releasing any lock.
                        Case 5
                            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                            fMakeCommandFile("ERACE_PAL ", "")
                            RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                            btScanLib.Disable()
                            gintStatus = Status.FORM_1013
                            Me.Close()
                        Case 4  '製品満タン
                            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                            fMakeCommandFile("ERACE_PAL ", "")
                            RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                            btScanLib.Disable()
                            gintStatus = Status.FORM_1013
                            Me.Close()
                        Case 2  '完成⇒NG
                            ' Result 2 (completed) erases the pallet, releases the lock with
                            ' fClearSKey2 and moves to FORM_1022.
                            fMakeCommandFile("ERACE_PAL ", "")
                            intRtn = fClearSKey2()   'ロック解除
                            If intRtn <> 0 Then
                                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            End If
                            RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                            btScanLib.Disable()
                            gintStatus = Status.FORM_1022
                            Me.Close()
                            Exit Sub

                        ' Result 0: fUpdPaletteQty(1) counts the pallet up. -1 is a DB error, 0
                        ' takes the CLEAR_HT exit, and any other result continues.
                        Case 0
                            'カウントアップ処理
                            intRtn2 = fUpdPaletteQty(1)
                            If intRtn2 = -1 Then
                                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            ElseIf intRtn2 = 0 Then
                                Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                                GoTo CLEAR_HT
                            End If
                            'パレット存在チェック
                            If fSetPlan("1", "", 1) = -1 Then                       'ｶｳﾝﾄｱｯﾌﾟ機能追加QC010
                                ' A failed fSetPlan returns here without a message; the count-up
                                ' above has already run.
                                Exit Sub
                            End If

                            'パレット情報初期化
                            gstrctPLDispHead.initialize()
                            gstrctPLDispData.initialize()
                            '梱包済データ検索
                            intRtn2 = fMakePackAP(strctSKey_SPM2)
                            If intRtn2 = -1 Then     'ｴﾗｰの場合
                                Exit Sub
                            End If

                            'ＨＴ状態更新
                            gstrctKDPL.strSearchKey = gstrctAlratraCase.KeyData         'SearchKey設定

                            If fUpdateHTCTRL4PL() = -1 Then
                                Exit Sub
                            End If
                            ' The form stays open: DONE is recorded, DISP_PAL and START_PAL are
                            ' written and the B beep plays. Each path that makes the next
                            ' fProcInput return 0 sets a new status first, so this DONE is never
                            ' dispatched by itself.
                            mint1030status = M1030_STATUS.DONE
                            fMakeCommandFile("DISP_PAL  ", "START_PAL           ")
                            Call sBeepSound(BEEP_TYPE.B, BEEP_SELECTION.NG)

                        ' A -1 from fSearchPlan is reported and the form stays open.
                        Case -1
                            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                    End Select

                Case M1030_STATUS.NOTCD      'QC001 追加対応
                    ' NOTCD beeps and writes the raw scan to the KDPL output log without leaving
                    ' the screen.
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    Call sOutputLog(gstrctPicsIni.strOutput_KDPL, "KDPL1E30", "P*************************", strInput)

                Case M1030_STATUS.DSCAN
                    ' DSCAN is an item already recorded: a beep plus the ERROR_DOUBLESCAN voice
                    ' command, and the screen stays.
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    'QC021 T⇒BEEP音を鳴らす
                    fMakeCommandFile("SET_VOICE ", "ERROR_DOUBLESCAN    ")

                Case M1030_STATUS.NOSRCHKEY
                    ' With no search key, the screen erases the handheld state and returns to
                    ' FORM_1013 without releasing a lock.
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    fMakeCommandFile("ERACE_HT  ", "")
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = Status.FORM_1013
                    Me.Close()

                Case M1030_STATUS.NOTFOUND
                    ' NOTFOUND and DEFPALT take the same exit, to FORM_1019 with CANNOT_PALETTE.
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = Status.FORM_1019
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    fMakeCommandFile("ERROR_HT  ", "CANNOT_PALETTE      ")
                    Me.Close()

                Case M1030_STATUS.DEFPALT
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = Status.FORM_1019
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    fMakeCommandFile("ERROR_HT  ", "CANNOT_PALETTE      ")
                    Me.Close()

                Case M1030_STATUS.ZANINFO
                    ' ZANINFO and RESET only write a command file and keep the form open.
                    fMakeCommandFile("SHOW_LIST ", "")
                Case M1030_STATUS.RESET     'QC013
                    fMakeCommandFile("RETURN_HT ", "RESUME_HANDY        ")

                Case M1030_STATUS.NOTPACK
                    ' NOTPACK and CANCEL come from operator command codes and only switch screens,
                    ' to FORM_1014 and FORM_1012.
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = Status.FORM_1014
                    Me.Close()

                Case M1030_STATUS.CANCEL
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = Status.FORM_1012
                    Me.Close()

            End Select
            ' Exit Sub keeps the cases that do not jump from running into CLEAR_HT below.
            Exit Sub
' Reached only by GoTo: from ESCAICCASE, and from a 0 result of fUpdPaletteQty(1).
CLEAR_HT:
            RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            btScanLib.Disable()
            gintStatus = Status.FORM_1013
            intRtn = fClearSKey()   'ロック解除
            If intRtn <> 0 Then
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
            fMakeCommandFile("ERACE_HT  ", "")
            Me.Close()
        ElseIf intRtn = -1 Then
            ' A DB error inside fProcInput only shows the message; the form and scanner stay
            ' active.
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

    End Sub

    '*********************************************************************************
    '　機能：主処理
    '　引数：
    '　戻値：
    '　備考：
    '*********************************************************************************
    Sub sMain()

    End Sub


    '*********************************************************************************
    '　機能：デコード処理
    '　引数：In    pstrFlag       Flag
    '        In    pstrScanData   スキャンデータ
    '        Out   pstrctData     PICSデータ
    '　戻値：True  = 処理OK
    '　　　　False = 処理NG
    '*********************************************************************************
    Private Function fDecodeScnData(ByVal pstrFlag As String, _
                                    ByVal pstrScanData As String, _
                             ByRef pstrctData As KDPL_DISP_DATA) As Boolean
        ' Starts as False, so an exception returns False. A flag other than C, B or P sets no
        ' field yet still returns True.
        fDecodeScnData = False

        Try

            ' C and B labels carry the case number in characters 2–21 and the carton in 22–26.
            ' Part fields become blanks of their column widths, and the line comes from the
            ' current header.
            If pstrFlag = "C" _
                OrElse pstrFlag = "B" Then
                pstrctData.strItemID = Space(1)
                pstrctData.strItemCode = Space(30)
                pstrctData.strSerial = Space(6)
                pstrctData.strCartonNo = RTrim(Mid(pstrScanData, 22, 5))
                pstrctData.strAlratraCaseNo = RTrim(Mid(pstrScanData, 2, 20))
                pstrctData.strQty = Space(5)
                pstrctData.strLine = gstrctAlratraCase.Line
            ElseIf pstrFlag = "P" Then
                ' P labels carry the item code in characters 2–14, the quantity in 15–19 and the
                ' serial in 20–25. The carton is fixed to "00000", which sDisp1030 and fProcInput
                ' use to recognise a part.
                pstrctData.strCartonNo = "00000"
                pstrctData.strItemID = "P"
                pstrctData.strItemCode = RTrim(Mid(pstrScanData, 2, 13))
                pstrctData.strQty = RTrim(Mid(pstrScanData, 15, 5))
                pstrctData.strSerial = RTrim(Mid(pstrScanData, 20, 6))
                pstrctData.strAlratraCaseNo = ""
            End If

            fDecodeScnData = True

        Catch exp As Exception
            Call sErrLog(gAppName, "sDecodeScnData", exp.ToString)
            Exit Function

        End Try

    End Function

    '*********************************************************************************
    '　機能：文字列編集処理
    '　引数：In    pstrInput  処理前の文字列
    '　戻値：0 = 処理OK
    '　　　　1 = 処理NG
    '*********************************************************************************
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim intRtn As Integer                '戻り値
        Dim strctAlratraCase As STRCT_KEY_AICCASE
        Dim arrScanData(7) As String    'スキャンデータ
        Dim arrWhereData(7) As String
        Dim intSubFlag As Integer             'BC反応フラグ
        Dim tmpErr As Integer
        Dim tmpSerach As Integer
        Dim struUpdName(8) As String        'テーブル更新項目名
        Dim strUpdValue(8) As String        'テーブル更新内容
        Dim strInput As String               '追加対応QC001INPUTデータ
        Dim tmpScan As Integer
        Dim strUpdKey As String = ""          '更新するPackAPのキー


        ' -1 is the default result, so an exception or an unhandled branch reaches
        ' btScanLib_OnScan as a DB error. Every path that returns 0 sets mint1030status first.
        fProcInput = -1
        Try

            ' The input length sets the scan type: 19 is S2, 25 is S1, and any other length gives
            ' -1, which the searches and updates below treat as a carton label.
            If pstrInput.Length = 19 Then              '20110219追加
                tmpScan = SCAN_TYPE.S2                 '20110219追加
            ElseIf pstrInput.Length = 25 Then          '20110219追加
                tmpScan = SCAN_TYPE.S1                 '20110219追加
            Else                                       '20110219追加
                tmpScan = -1                           '20110219追加
            End If                                     '20110219追加

            ' C, P and B labels take the DB path; everything else, including A case labels and OC
            ' command codes, jumps to SKIP_SPM.
            If pstrInput.StartsWith("C") _
                OrElse pstrInput.StartsWith("P") Then
            ElseIf pstrInput.StartsWith("B") Then
            Else
                GoTo SKIP_SPM
            End If

            'HDNo検索
            intRtn = fSearchKey(gstrctKDHT.strHdNo, gstrctKDPL.strSearchKey)
            ' fSearchKey reloads gstrctKDPL.strSearchKey for this handheld before each C, P or B
            ' scan; if the lookup fails, the function returns -1.
            If intRtn <> 0 Then
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                GoTo FIN
            End If

            ' With no search key, the scan ends as NOSRCHKEY.
            If gstrctKDPL.strSearchKey = "" OrElse gstrctKDPL.strSearchKey Is Nothing Then
                mint1030status = M1030_STATUS.NOSRCHKEY
                fProcInput = 0
                GoTo FIN
            End If


            '追加対応QC001　START
            If pstrInput.StartsWith("P") Then

                ' Characters 2–11 of a P label are replaced by the fBackDispItem result, and
                ' everything from character 12 on is kept, so the decoding below reads the
                ' converted code.
                strInput = Mid(pstrInput, 1, 1) + fBackDispItem(Mid(pstrInput, 2, 10), True) + Mid(pstrInput, 12)
                pstrInput = strInput

            End If

            '追加対応QC001　E N D

            'キーデータデコード
            If fDecodeScnData(Mid(pstrInput, 1, 1), _
                              pstrInput, _
                              gstrctPLDispData) = False Then
                ' fDecodeScnData only returns False here after an exception, which ends as NOTCD.
                mint1030status = M1030_STATUS.NOTCD
                fProcInput = 0
                GoTo FIN
            End If

            'スキャンした梱包済データがケース見出しと一致しているか
            If pstrInput.StartsWith("C") _
                OrElse pstrInput.StartsWith("B") Then
                ' A C or B label for a case other than the current header is rejected as DEFPALT
                ' before any data changes.
                If gstrctAlratraCase.AlratraCaseNo <> gstrctPLDispData.strAlratraCaseNo Then
                    mint1030status = M1030_STATUS.DEFPALT
                    fProcInput = 0
                    GoTo FIN
                End If
            End If

            'BC反応時処理（前パレットの状態更新）
            If pstrInput.StartsWith("B") Then

                ' A B label updates the matching recorded B rows. Result 1 refreshes packed data
                ' with fSearchPackAP and then checks through fSearchNextData whether the pallet is
                ' complete.
                tmpSerach = fSearchSubSPM(gstrctPLDispData, tmpScan)  'SC反応の前パレットを検索

                If tmpSerach = 1 Then     '未完成の前パレットが存在する場合

                    tmpErr = fSearchPackAP("1", True)

                    '次データ検索
                    fProcInput = fSearchNextData()

                ElseIf tmpSerach = 0 Then       '該当データ無
                    mint1030status = M1030_STATUS.NOTFOUND
                    fProcInput = 0
                Else                            '検索エラー
                    fProcInput = -1
                End If

                GoTo FIN

            End If

            'デフォルトパレットから来た場合、SP一致以外の条件で梱包済データを取得する
            If pstrInput.StartsWith("C") Then
                ' A C label decoded with carton "00000" is looked up by fSearchPackAPEx instead of
                ' by the case key. 1 goes on to the next-data search, 0 is NOTFOUND and -1 is a DB
                ' error.
                If gstrctPLDispData.strCartonNo = "00000" Then
                    'パレット検索（キーデータ：ケース見出し以外で検索）
                    intSubFlag = fSearchPackAPEx()

                    If intSubFlag = 1 Then
                        '処理継続、画面表示を更新する

                        tmpErr = fSearchPackAP("1", True)

                        '次データ検索
                        fProcInput = fSearchNextData()

                    ElseIf intSubFlag = 0 Then
                        '非該当処理
                        mint1030status = M1030_STATUS.NOTFOUND
                        fProcInput = 0
                    ElseIf intSubFlag = -1 Then
                        'エラー
                        If intSubFlag = -1 Then
                            fProcInput = -1     'DBｴﾗｰ（サブ処理にてDB見つからない場合）
                        ElseIf intSubFlag = -2 Then
                            fProcInput = -2
                        End If
                        GoTo FIN
                    End If
                    GoTo FIN

                End If
            End If

            'KEY_PACKAP2にて包装
            arrScanData(0) = "PaletteID" : arrWhereData(0) = "A"
            arrScanData(1) = "ItemGr" : arrWhereData(1) = _
                  gstrctAlratraCase.AlratraCaseNo + gstrctAlratraCase.YYYYMMDD + Space(2)
            arrScanData(2) = "ItemInID"
            arrScanData(3) = "ItemInCode"
            arrScanData(4) = "ItemCode"
            arrScanData(5) = "ItemID"
            arrScanData(6) = "SerialNo"
            arrScanData(7) = "TempSerial"

            ' A carton scan looks for the carton row: ItemID "C" with blank part fields. A part
            ' scan looks for ItemInID "P" with its item code padded to 30 and its serial padded to
            ' 6, under the same case-plus-carton ItemCode.
            If tmpScan = -1 Then
                arrWhereData(2) = Space(1)
                arrWhereData(3) = Space(30)
                arrWhereData(4) = gstrctAlratraCase.AlratraCaseNo + gstrctPLDispData.strCartonNo + Space(5)
                arrWhereData(5) = "C"
                arrWhereData(6) = Space(6)
                arrWhereData(7) = Space(6)
            Else
                arrWhereData(2) = "P"
                arrWhereData(3) = gstrctPLDispData.strItemCode.PadRight(30) : arrWhereData(4) = _
                  gstrctAlratraCase.AlratraCaseNo + gstrctPLDispData.strCartonNo + Space(5)
                arrWhereData(5) = Space(1) : arrWhereData(6) = _
                  gstrctPLDispData.strSerial.PadRight(6)
                arrWhereData(7) = Space(6)
            End If

            ' 1 means the row already exists and -1 is an error. An existing C label or S1 part is
            ' a double scan; other scans go on to the update, and tmpSerach is kept for the 0
            ' result below.
            tmpSerach = fSearchPackAJ(arrScanData, arrWhereData, tmpScan, "")

            If tmpSerach = 1 Then

                If pstrInput.StartsWith("C") Then
                    mint1030status = M1030_STATUS.DSCAN
                    fProcInput = 0
                    GoTo FIN
                End If
                'BC反応サブ処理
                If tmpScan = SCAN_TYPE.S1 Then
                    mint1030status = M1030_STATUS.DSCAN
                    fProcInput = 0
                    GoTo FIN
                End If

            ElseIf tmpSerach = -1 Then
                fProcInput = -1
                GoTo FIN
            End If

            ' Flag "1" marks the row as packed. Each value is padded to its column width so it
            ' equals the fixed-length stored value. ItemID is "C" for carton labels and left open
            ' for a part, whose row is B (with a SUBSPM row) or C (without); fOpenPackAP tells them apart.
            struUpdName(0) = "Flag" : strUpdValue(0) = "1"
            struUpdName(1) = "PaletteID" : strUpdValue(1) = "A"
            struUpdName(2) = "ItemGr" : strUpdValue(2) = gstrctAlratraCase.AlratraCaseNo + gstrctAlratraCase.YYYYMMDD + Space(2)
            struUpdName(3) = "ItemID"

            If tmpScan = -1 Then
                strUpdValue(3) = "C"
            Else
                strUpdValue(3) = Space(1)
            End If

            ' For a part, ItemCode keeps the "00000" carton set by fDecodeScnData, so it is the
            ' case number, then "00000", then five spaces.
            struUpdName(4) = "ItemCode" : strUpdValue(4) = gstrctAlratraCase.AlratraCaseNo + gstrctPLDispData.strCartonNo + Space(5)
            struUpdName(5) = "ItemInID" : strUpdValue(5) = gstrctPLDispData.strItemID.PadRight(1)
            struUpdName(6) = "ItemInCode" : strUpdValue(6) = gstrctPLDispData.strItemCode.PadRight(30)
            struUpdName(7) = "BunkatuJ" : strUpdValue(7) = gstrctPLDispData.strQty.PadRight(5)

            struUpdName(8) = "TempSerial" : strUpdValue(8) = Space(6)


            ' fOpenPackAP is called with the PACKAPKEY02 key name; the same strUpdKey variable is
            ' then handed to fUpdProc.
            tmpErr = fOpenPackAP("PACKAPKEY02", strUpdKey, struUpdName, strUpdValue, tmpScan)     '20110301

            If tmpErr = 1 Then

                ' A result of 1 goes on to fSearchNextData. -2 (no data) and -1 pass straight back
                ' to btScanLib_OnScan.
                tmpErr = fUpdProc(strUpdKey, tmpScan)     '20110307 Append 20110425

                If tmpErr = 1 Then  'SUCCESS

                    '次データ検索
                    fProcInput = fSearchNextData()

                    GoTo FIN
                ElseIf tmpErr = -2 Then 'NO DATA
                    fProcInput = -2
                ElseIf tmpErr = -1 Then 'ERROR
                    fProcInput = -1
                End If
                GoTo FIN

            ElseIf tmpErr = 0 Then
                ' 0 means nothing was opened for update. An S1 part or a carton is then NOTFOUND.
                ' An S2 part is a double scan if it was already recorded, and NOTFOUND otherwise.
                If tmpScan = SCAN_TYPE.S1 OrElse tmpScan = -1 Then
                    mint1030status = M1030_STATUS.NOTFOUND      'QC001 追加対応
                    fProcInput = 0
                    GoTo FIN
                ElseIf tmpScan = SCAN_TYPE.S2 Then
                    If tmpSerach = 1 Then
                        mint1030status = M1030_STATUS.DSCAN
                        fProcInput = 0
                        GoTo FIN
                    ElseIf tmpSerach = 0 Then
                        mint1030status = M1030_STATUS.NOTFOUND
                        fProcInput = 0
                    End If
                End If
            ElseIf tmpErr = -1 Then             'DBｴﾗｰ（サブ処理にてDB見つからない場合）
                fProcInput = -1
                GoTo FIN
            End If

            ' Keeps the DB path from falling into the ALRATRA label and command handling below.
            GoTo FIN


            'AICケースラベルの場合は
SKIP_SPM:

            ' For a case label, scanning the case already shown is ESCAICCASE. A different case
            ' overwrites every field of gstrctAlratraCase and ends as CHGPALT.
            If pstrInput.StartsWith("A") Then

                Call sDecodeScanData2AlratraCase(strctAlratraCase, pstrInput)       'キーデータデコード
                If gstrctAlratraCase.AlratraCaseNo = strctAlratraCase.AlratraCaseNo Then
                    mint1030status = M1030_STATUS.ESCAICCASE
                    fProcInput = 0
                    GoTo FIN
                Else
                    gstrctAlratraCase.AlratraCaseNo = strctAlratraCase.AlratraCaseNo
                    gstrctAlratraCase.CaseNo = strctAlratraCase.CaseNo
                    gstrctAlratraCase.Gr = strctAlratraCase.Gr
                    ' KeyData is the label without its leading A; btScanLib_OnScan later copies it
                    ' into gstrctKDPL.strSearchKey.
                    gstrctAlratraCase.KeyData = Mid(pstrInput, 2)
                    gstrctAlratraCase.Line = strctAlratraCase.Line
                    gstrctAlratraCase.Lot = strctAlratraCase.Lot
                    gstrctAlratraCase.Msc = strctAlratraCase.Msc
                    gstrctAlratraCase.Msc_Disp = strctAlratraCase.Msc_Disp
                    gstrctAlratraCase.PackSeq = strctAlratraCase.PackSeq
                    gstrctAlratraCase.Trm = strctAlratraCase.Trm
                    gstrctAlratraCase.Pnt = strctAlratraCase.Pnt
                    gstrctAlratraCase.Seq = strctAlratraCase.Seq
                    gstrctAlratraCase.YYYYMMDD = strctAlratraCase.YYYYMMDD

                    mint1030status = M1030_STATUS.CHGPALT
                    fProcInput = 0
                    GoTo FIN
                End If

            ElseIf pstrInput = "OCZANINFO" Then

                ' OC codes must match the whole input after RTrim in btScanLib_OnScan; each one
                ' only sets a status for the dispatcher.
                mint1030status = M1030_STATUS.ZANINFO
                fProcInput = 0
                GoTo FIN
            ElseIf pstrInput = "OCMENUBACK" Then      'ｸﾘｱ

                mint1030status = M1030_STATUS.MENUBACK
                fProcInput = 0
                GoTo FIN
                'リセット項目追加対応QC013
            ElseIf pstrInput = "OCRESET" Then

                mint1030status = M1030_STATUS.RESET
                fProcInput = 0
                GoTo FIN
            ElseIf pstrInput = "OCNOTPACK" Then
                mint1030status = M1030_STATUS.NOTPACK
                fProcInput = 0
                GoTo FIN
            ElseIf pstrInput = "OCCANCEL" Then     'パレット設定QC023
                mint1030status = M1030_STATUS.CANCEL
                fProcInput = 0
                GoTo FIN

            Else

                ' Any other input becomes NOTCD, which beeps and logs without changing data.
                mint1030status = M1030_STATUS.NOTCD     'BCでもAKでもないデータ
                fProcInput = 0
                GoTo FIN

            End If

' FIN sits inside the Try, so each GoTo FIN returns whatever result has been set so far.
FIN:
        Catch exp As Exception
            ' The error is logged and the -1 default reaches the caller as a DB error.
            Call sErrLog(gAppName, "fProcInput", exp.ToString)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Finds recorded B rows for the current case and carton and updates each one through fUpdProc2
    ''' with that row's key.
    ''' </summary>
    Private Function fSearchSubSPM(ByVal pstrctPLData As KDPL_DISP_DATA _
                                      , Optional ByVal pstrKeyFlag As Integer = 0) As Integer

        Dim intRtn As Integer                       '戻り値
        Dim int As Integer

        Dim arrScanData(8) As String    'スキャンデータ
        Dim arrWhereData(8) As String

        ' Stays -1 until a row is updated; the Finally block below settles the returned value.
        fSearchSubSPM = -1

        ' Matches recorded rows (Flag "1") on pallet "A" with ItemID "B" for the current case and
        ' carton and with blank part fields. The values come from the global header and
        ' gstrctPLDispData.
        arrScanData(0) = "Flag" : arrWhereData(0) = "1"
        arrScanData(1) = "PaletteID" : arrWhereData(1) = "A"
        arrScanData(2) = "ItemGr" : arrWhereData(2) = gstrctAlratraCase.AlratraCaseNo + gstrctAlratraCase.YYYYMMDD
        arrScanData(3) = "ItemID" : arrWhereData(3) = "B"
        arrScanData(4) = "ItemCode" : arrWhereData(4) = gstrctAlratraCase.AlratraCaseNo + gstrctPLDispData.strCartonNo
        arrScanData(5) = "ItemInID" : arrWhereData(5) = Space(1)
        arrScanData(6) = "ItemInCode" : arrWhereData(6) = Space(30)
        arrScanData(7) = "BunkatuJ" : arrWhereData(7) = Space(5)
        arrScanData(8) = "TempSerial" : arrWhereData(8) = Space(6)

        intRtn = -1
        Try
            Dim sqlstr As String
            sqlstr = ""
            ' Each condition has the form column = 'value' with single quotes doubled; for example
            ' a value O'K becomes 'O''K'.
            sqlstr = arrScanData(0) + " = '" + arrWhereData(0).Replace("'", "''") + "'"
            sqlstr += " and " + arrScanData(1) + " = '" + arrWhereData(1).Replace("'", "''") + "'"
            sqlstr += " and " + arrScanData(2) + " = '" + arrWhereData(2).Replace("'", "''") + "'"
            sqlstr += " and " + arrScanData(3) + " = '" + arrWhereData(3).Replace("'", "''") + "'"
            sqlstr += " and " + arrScanData(4) + " = '" + arrWhereData(4).Replace("'", "''") + "'"
            sqlstr += " and " + arrScanData(5) + " = '" + arrWhereData(5).Replace("'", "''") + "'"
            sqlstr += " and " + arrScanData(6) + " = '" + arrWhereData(6).Replace("'", "''") + "'"
            sqlstr += " and " + arrScanData(7) + " = '" + arrWhereData(7).Replace("'", "''") + "'"
            sqlstr += " and " + arrScanData(8) + " = '" + arrWhereData(8).Replace("'", "''") + "'"
            ' The rows come back as a list of column-name maps and stay in the field tmpStr.
            tmpStr = MainModule.dbClient.Query("SELECT * FROM PACKAP WHERE " + sqlstr)
            intRtn = 0

            Dim records As New Dictionary(Of String, String)
            Dim flg As String = ""
            Dim paletteID As String = ""
            Dim itemGr As String = ""
            Dim itemID As String = ""
            Dim itemCode As String = ""
            int = 0
            ' With no rows, the loop is skipped and Finally turns the result into 0.
            If tmpStr.Count > 0 Then
                Try
                    While True
                        records = tmpStr(int)

                        Dim v As String = Nothing
                        ' A missing column keeps the value read from the previous row, because
                        ' these variables are declared outside the loop.
                        If records.TryGetValue(arrScanData(0), v) Then
                            flg = RTrim(v)
                        End If
                        If records.TryGetValue(arrScanData(1), v) Then
                            paletteID = RTrim(v)
                        End If
                        If records.TryGetValue(arrScanData(2), v) Then
                            itemGr = RTrim(v)
                        End If
                        If records.TryGetValue(arrScanData(3), v) Then
                            itemID = RTrim(v)
                        End If
                        If records.TryGetValue(arrScanData(4), v) Then
                            itemCode = RTrim(v)
                        End If

                        ' Rows are checked again with trailing blanks trimmed on both sides. The
                        ' first row that does not match stops the whole loop, so no row after it
                        ' is updated.
                        If RTrim(arrWhereData(0)) = RTrim(flg) _
                        AndAlso RTrim(arrWhereData(1)) = RTrim(paletteID) _
                        AndAlso RTrim(arrWhereData(2)) = RTrim(itemGr) _
                        AndAlso RTrim(arrWhereData(3)) = RTrim(itemID) _
                        AndAlso RTrim(arrWhereData(4)) = RTrim(itemCode) Then

                            ' fRowKey supplies the row's key to fUpdProc2. Once any row has been
                            ' updated, the result stays 1 even if a later update fails.
                            intRtn = fUpdProc2(fRowKey(records), pstrKeyFlag, 0)      '20110307
                            If intRtn = -1 Then
                                Exit Try
                            Else
                                fSearchSubSPM = 1
                            End If
                        Else
                            Exit Try
                        End If

                        ' The counter ends the While after the last row.
                        int = int + 1
                        If tmpStr.Count = int Then
                            Exit While
                        End If
                    End While
                Catch ex As Exception
                    ' An error while reading rows is not logged; intRtn -1 keeps the result at -1
                    ' unless a row was already updated.
                    intRtn = -1
                    Exit Try
                End Try
            End If

        Catch exp As Exception
            fSearchSubSPM = -1
            Call sErrLog(gAppName, "fSearchSubSPM", exp.ToString)
            Exit Function

        Finally
            ' Returns 1, 0, or -1 when the query or an update fails. This Finally turns every other
            ' value into 0, and it runs even after Exit Function.
            If fSearchSubSPM <> 1 AndAlso intRtn <> -1 Then
                fSearchSubSPM = 0
            End If

        End Try

    End Function

    '*********************************************************************************
    '　機能：完成パレット検索（次データ検索）
    '　引数：なし
    '　戻値：0 = 処理OK
    '　　　　1 = 処理NG
    '*********************************************************************************
    Private Function fSearchNextData() As Integer
        Dim tmpErr As Integer
        Dim intRtn As Integer

        ' Stays -1 unless fSearchPackAP gives 0 or 1 and every later step succeeds; fProcInput
        ' passes -1 on to btScanLib_OnScan as a DB error.
        fSearchNextData = -1

        ' The case labels mark 0 as no data remaining and 1 as data found.
        Select Case fSearchPackAP("", True)    '完成パレット検索


            Case 0  ' 0:データなし

                ' Completion is recorded in this order: plan set to "4", van entry set to "5",
                ' then fUpdPaletteQty(0). A failure stops the chain with -1, and the earlier steps
                ' are left as they are.
                tmpErr = fSetPlan("4", "", 2)  'パレット情報を完成[4]に更新
                If tmpErr <> 1 Then Exit Function

                'ケースセット処理追加
                intRtn = fSetVanPJ("5", "")
                If intRtn = -1 Then
                    Exit Function
                End If

                intRtn = fUpdPaletteQty(0)  '台車（レイヤー箱）から一度完成箱(パレット）に移したと印を付ける。QC010

                If intRtn = -1 Then Exit Function

                ' CMPLTCHK makes btScanLib_OnScan release the lock and close to FORM_1013.
                mint1030status = M1030_STATUS.CMPLTCHK
                fSearchNextData = 0


            Case 1  'データあり
                mint1030status = M1030_STATUS.DONE
                ' Each scan that leaves data remaining adds one to intCheckCnt, which sDisp1030
                ' shows in wfCheck.
                gstrctPLDispData.intCheckCnt = gstrctPLDispData.intCheckCnt + 1
                fSearchNextData = 0

            Case Else
                fSearchNextData = -1

        End Select

        Exit Function
    End Function
    'QC001 START 
    Private Sub frm1030_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim strbuf As String
        Dim intRtn As Integer

        ' Keys are matched by their enum names, so Return is compared as "Return" and the function
        ' keys as "F1" and "F2".
        strbuf = e.KeyCode.ToString

        Select Case strbuf
            Case Keys.Return.ToString()
                'HDNo検索
                intRtn = fSearchKey(gstrctKDHT.strHdNo, gstrctKDPL.strSearchKey)
                If intRtn <> 0 Then  'DBｴﾗｰ
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If

                'パレット情報初期化
                gstrctPLDispHead.initialize()
                gstrctPLDispData.initialize()
                'KEY_PACKAP2にて包装
                If gstrctKDPL.strSearchKey <> "" Then
                    intRtn = fSearchPackAP3("1")
                    If intRtn = 1 Then
                        'QC002 START
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = Status.FORM_1015
                        Me.Close()
                        Exit Sub
                        'QC002 END
                    ElseIf intRtn <> 0 Then  'DBｴﾗｰ
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    End If
                End If
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = Status.FORM_1013
                Me.Close()


            ' F1 has no action.
            Case "F1"

            Case "F2"

                'HDNo検索
                intRtn = fSearchKey(gstrctKDHT.strHdNo, gstrctKDPL.strSearchKey)
                If intRtn <> 0 Then  'DBｴﾗｰ
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If

                'KEY_PACKAP2にて包装
                If gstrctKDPL.strSearchKey <> "" Then
                    intRtn = fSearchPackAP3("1")
                    If intRtn = 1 Then
                        'QC002 START
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = Status.FORM_1068
                        Me.Close()
                        Exit Sub
                        'QC002 END
                    ElseIf intRtn <> 0 Then  'DBｴﾗｰ
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    End If
                End If
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = Status.FORM_1013
                Me.Close()


            Case Else

        End Select


    End Sub

    '   QC001　END
    Private Sub frm1030_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activated fires each time the form gains focus; the flag limits this setup to the first
        ' time.
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            ' Debug is switched off before Enable starts delivering scans to the handler.
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub
End Class

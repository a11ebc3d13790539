''' <summary>
''' Checks scanned packing labels against the current case held in shared global structures and
''' hands the outcome back to the calling screen through gintStatus. Scanning is enabled once, on
''' first activation, and each scan goes through btScanLib_OnScan, which trims a prefixed case
''' label, rejects other codes that fCheckCode refuses and passes the rest to fProcInput. fProcInput
''' picks a decoder by the leading letter and length, compares the decoded label with
''' gstrctAlratraCase, ORs a bit into gstrctKDPL.intCheckFlag and leaves the outcome in
''' mint1070status. The handler maps that status to a gintStatus code, detaches scanning and closes;
''' F2 does the same with code 29.
''' </summary>
Public Class PackingLabelCheckForm

#Region "変数定義"
    '================================================================================
    ' 変数定義
    '================================================================================
    Private btScanLib As BtScan2.BtScanLib              ' スキャンライブラリ
    ''' <summary>
    ''' Set once the OnScan handler is attached in Activated; it stops a second attach on later
    ''' activations and tells the F2 path whether there is a handler to detach.
    ''' </summary>
    Private scanHandler As Boolean = False              ' スキャンデータ処理フラグ
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    ''' <summary>
    ''' Outcome of the last fProcInput call (an M1070_STATUS value); btScanLib_OnScan reads it to
    ''' choose the gintStatus code, and Load resets it to INIT.
    ''' </summary>
    Public mint1070status As Integer
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub
    '================================================================================
    '	プロシージャ:フォームイベント
    '	機能		:押されたキーに対応する処理の呼び出し
#Region "キーイベント処理"
    '================================================================================
    Private Sub frm1070_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Keys are matched by their enum name as text; Return, F1 and any other key fall through
        ' with no action.
        Select Case e.KeyCode.ToString
            Case "Return"
            Case "F1"
            Case "F2"
                ' F2 leaves with code 29, detaching OnScan and disabling the scanner first so no
                ' scan reaches this form after Close.
                gintStatus = 29
                If scanHandler Then
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    Call btScanLib.Disable()
                End If
                Close()
            Case Else
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Outcomes of one scan: NotChecked for a rejected or mismatched label, DONE when a label was
    ''' accepted but the check is not finished, CHKEND when all three label kinds have passed.
    ''' </summary>
    Public Enum M1070_STATUS
        INIT = 0
        NotChecked = 1
        DONE = 2
        CHKEND = 3
    End Enum
    '================================================================================
    '	プロシージャ:フォームロード
    '	機能		:各種初期設定
#Region "フォームロード"
    '================================================================================
    Private Sub frm1070_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'HT調整
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            ' A 240-pixel-wide primary screen triggers the layout adjustment before anything is
            ' shown.
            Call resolution.VGAtoQVGA(Me)
        End If
        ' An exception while filling the display is only logged; the form stays open and no
        ' message is shown.
        Try
            mint1070status = M1070_STATUS.INIT
            Call sDisp1070()
            Call sMain()
        Catch ex As Exception
            Call sErrLog(gAppName, "frm1070_Load", ex.ToString())
        End Try
    End Sub
#End Region
    '================================================================================
    '	プロシージャ:1070情報の表示
    '	機能		:KASO AIC関連のデータを取得する
#Region "1070情報の表示"
    '================================================================================
    Private Sub sDisp1070()

        ' Values come from the global case structure filled before this form opens; nothing here
        ' writes to it.
        wfLine.Text = gstrctAlratraCase.Line
        wfLine2.Text = gstrctAlratraCase.KasoLine
        ' CInt drops leading zeros, so "007" shows as "7". A value that cannot be converted throws
        ' into the Catch in Load, and sMain is then not called.
        wfSeq.Text = CStr(CInt(gstrctAlratraCase.PackSeq))
        'Pallete、KD Card/Case Lbl、Part/Cartonのチェック状況表示
        Call sReversCheckedLBL(gstrctKDPL.intCheckFlag)
        ' intCheckLbl picks which row gets the arrow: 1 pallet, 2 case label, 3 part/carton; any
        ' other value, such as the 0 written when a check completes, clears all three.
        Select Case gstrctKDPL.intCheckLbl
            Case 1
                Check1Label.Text = "->"
            Case 2
                Check2Label.Text = "->"
            Case 3
                Check3Label.Text = "->"
            Case Else
                Check1Label.Text = ""
                Check2Label.Text = ""
                Check3Label.Text = ""
        End Select
        wfName.Text = gstrctKDHT.strUserName

    End Sub
#End Region
    '================================================================================
    '	プロシージャ:スキャンイベント
    '	機能		:ラベルコードのチェック
#Region "スキャンイベント"
    '================================================================================
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim scanData As String

        ' The raw scan is copied so it can be shortened without changing the argument.
        scanData = result
        '先頭記号で操作変更()
        If Mid(scanData, 2, 1) = "A" And Mid(scanData, 2).Length = 16 Then
            ' A scan whose second character is "A" with 16 characters from there on loses its
            ' first character; a 17-character input becomes a 16-character "A" string, which
            ' fProcInput treats as a case label. Any other scan must pass fCheckCode or it gets
            ' the NG beep and is dropped with the status unchanged.
            scanData = Mid(scanData, 2)
        Else
            If Not fCheckCode(scanData) Then
                'ラベル以外のスキャンは不可ビープ音
                Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                Exit Sub
            End If
        End If

        '２次元先頭のチェック

        '/未確定/取得したバーコードの種類を黙示/桁数から判断。その場で判定せず引数で受けたい
        '２次元先頭のチェック
        If fProcInput(RTrim(scanData)) = 0 Then
            ' fProcInput returns 0 both for a matching and for a rejected label; the status tells
            ' them apart, and only -1 reaches the DB Error message below.
            Select Case mint1070status
                Case M1070_STATUS.INIT      '正常終了
                    ''スキャンイベントの停止
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    Call btScanLib.Disable()
                    'データが無くなったら、前画面に戻る
                    gintStatus = 3
                    Close()
                ' A rejected or mismatched label beeps, stops scanning and returns code 20.
                Case M1070_STATUS.NotChecked     'AIC完了済みラベルは無視する
                    '最後に処理したバーコードは無視する
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    ''スキャンイベントの停止
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    Call btScanLib.Disable()

                    gintStatus = 20
                    'データが無くなったら、前画面に戻る
                    Close()
                ' A label was accepted but not all three kinds are checked yet; code 23 returns
                ' control so the caller can continue.
                Case M1070_STATUS.DONE      'Pallete、KD Card/Case Lbl、Part/Cartonが揃った
                    ''スキャンイベントの停止
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    Call btScanLib.Disable()

                    'step[8]で梱包関連情報を更新
                    gintStatus = 23

                    Close()
                ' All three bits are set and the per-case state in gstrctKDPL is already cleared
                ' by fProcInput.
                Case M1070_STATUS.CHKEND    'チェック完了（実績登録済み）
                    If gstrctKDHT.bLinkFlag Then
                        ' Called only when bLinkFlag is set.
                        Call fClearJisseki()
                    End If

                    ''スキャンイベントの停止
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    Call btScanLib.Disable()
                    gintStatus = 3

                    ' A -1 from fClearSKey shows the DB Error message, but the form closes with
                    ' code 3 regardless.
                    If fClearSKey() = -1 Then
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    End If

                    Close()
            End Select
        Else
            ' Reached only when fProcInput returned -1 after an exception; scanning stays enabled,
            ' so the operator can rescan.
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

    End Sub
#End Region
    '================================================================================
    '	プロシージャ:プロセスメイン
#Region "プロセスメイン"
    '================================================================================
    Sub sMain()

    End Sub
#End Region
    '================================================================================
    '	プロシージャ:バーコード入力のチェック
#Region "バーコード入力のチェック"
    '================================================================================
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' Stays -1 only when the Catch runs; every other exit sets 0, so the result says
        ' "processed" and mint1070status says how.
        Dim intRt As Integer = -1
        ' Filled by the decoders for A, C and B labels and from the search key for P labels; for K
        ' and D labels it keeps its initial value.
        Dim strctLabel As STRCT_KEY_AICCASE = Nothing
        ' True only when a D label is accepted while bNextDscnOnly is set; used below to tell the
        ' D path from the K path.
        Dim blnHasNxtDscn As Boolean = False
        Dim strPrtCtn As String, intPrtRtn As Integer, intCheckData As Integer, intSearchLen As Integer
        ' Bounds of 7 give eight elements, one per key field of the pallet search.
        Dim strFields(7) As String
        Dim strData(7) As String

        Try
            '２次元先頭の確認
            '２次元ではないバーコードが入力された
            If gstrctKDPL.bNextDscnOnly Then

                ' After a K label has set bNextDscnOnly, only a 16-character D label is accepted;
                ' any other input is rejected as NotChecked.
                If pstrInput.StartsWith("D") Then
                    If pstrInput.Length = 16 Then
                        ' Characters 2 to 8 of the D label become the seven-digit case number
                        ' checked against the current case below.
                        Call sDecodeDLabel2CaseNo(gstrctKDPL.strCaseNoByKDlbl, pstrInput)
                        gstrctKDPL.intCheckLbl = 2

                        blnHasNxtDscn = True
                        intCheckData = 2
                        Check1Label.Text = ""
                        Check2Label.Text = "->"
                        Check3Label.Text = ""
                    Else
                        mint1070status = M1070_STATUS.NotChecked
                        intRt = 0
                        GoTo ExitProc
                    End If
                Else
                    mint1070status = M1070_STATUS.NotChecked
                    intRt = 0
                    GoTo ExitProc
                End If
            Else
                ' A labels go by length: 31 is a pallet label, 16 or 21 a case label; an A label
                ' of another length sets no check kind, so it fails the comparison below and ends
                ' as NotChecked.
                If pstrInput.StartsWith("A") Then
                    If pstrInput.Length = 31 Then               'AICのみかAICとパレットラベル含め31Byte 
                        Call sDecodeScanData2AlratraCase(strctLabel, pstrInput)
                        intCheckData = 1
                        gstrctKDPL.intCheckLbl = 1

                        Check1Label.Text = "->"
                        Check2Label.Text = ""
                        Check3Label.Text = ""
                    ElseIf pstrInput.Length = 16 Or pstrInput.Length = 21 Then       'Ktランクラベル単独が16Byte
                        '21:SYMBOL_CASE1ケース、2行目からn行目
                        Call sDecodeCaseLbl2MscCaseNo(strctLabel, pstrInput)
                        gstrctKDPL.intCheckLbl = 2
                        intCheckData = 2

                        Check1Label.Text = ""
                        Check2Label.Text = "->"
                        Check3Label.Text = ""
                    End If
                ElseIf pstrInput.StartsWith("K") Then               'Kind:品番,Model Name:品名　ラベルの場合
                    '１次元で読み込みだだし、出荷検品後なのでパレットラベル、ケースラベルまでの検品は行われている
                    '１、品番に対するKt７桁をセット
                    '２、Kt７桁以降は同じか
                    If pstrInput.Length = 18 Then
                        'KD　Partのバーコード露出なし
                        'Kindから品番と	AICケースNoの７桁の問い合わせ
                        Call sDecodeKLabel2Msc(gstrctKDPL.strMscByKDlbl, pstrInput)

                        '品番の検品無し
                        gstrctKDPL.bNextDscnOnly = True
                        ' Marks the K-only path: the case bit can be granted by Msc alone at the
                        ' Keep check, while bNextDscnOnly still demands a D label.
                        blnHasNxtDscn = False
                        ' Chars 6 to 12 of an 18-character K label were stored as the Msc; the bit
                        ' granted is the case bit (2), not a separate one.
                        gstrctKDPL.intCheckLbl = 2
                        intCheckData = 2

                        Check1Label.Text = ""
                        Check2Label.Text = "->"
                        Check3Label.Text = ""
                    Else
                        mint1070status = M1070_STATUS.NotChecked
                        intRt = 0
                        GoTo ExitProc
                    End If
                ElseIf pstrInput.StartsWith("C") Or pstrInput.StartsWith("B") Then
                    Check1Label.Text = ""
                    Check2Label.Text = ""
                    Check3Label.Text = "->"
                    '90は下記コードに変更
                    strctLabel.AlratraCaseNo = Mid(pstrInput, 2, 20)

                    intCheckData = 4
                    gstrctKDPL.intCheckLbl = 3
                ElseIf pstrInput.StartsWith("P") Then
                    'パレットラベルは取れている
                    'サーチキーの長さで検索方法を判断
                    If pstrInput.Length = 25 Then
                        ' Length picks the search: 25 characters search with the lot in characters
                        ' 20 to 25; 19 characters leave the lot blank.
                        intSearchLen = 1
                    ElseIf pstrInput.Length = 19 Then
                        intSearchLen = 2
                    Else
                        intSearchLen = -1
                        mint1070status = M1070_STATUS.NotChecked
                        intRt = 0
                        GoTo ExitProc
                    End If

                    '/パレットラベルのスキャンされたラベルの品番を検索する
                    Check1Label.Text = ""
                    Check2Label.Text = ""
                    Check3Label.Text = "->"

                    gstrctKDPL.intCheckLbl = 3

                    ' Only characters 2 to 11 are replaced by fBackDispItem; the leading letter
                    ' and everything from character 12 are kept.
                    strPrtCtn = Mid(pstrInput, 1, 1) & fBackDispItem(Mid(pstrInput, 2, 10), True) & Mid(pstrInput, 12)
                    pstrInput = strPrtCtn

                    'キーを設定
                    strFields(0) = "PaletteID"                                   ''1Cord
                    strFields(1) = "ItemGr"                                      ''2AlratraCaseNo(20)
                    strFields(2) = "ItemInID"                                    ''3CategoryHyj
                    strFields(3) = "ItemInCode"                                  ''4ItemCode
                    strFields(4) = "ItemCode"                                    ''5Grp0
                    strFields(5) = "ItemID"                                      ''6ItemID
                    strFields(6) = "SerialNo"                                    ''7SerialNo
                    strFields(7) = "TempSerial"                                  ''8Grp1

                    'サーチデータの設定
                    strData(0) = "A"                                             ''1Cord
                    ' The search key is built mostly from the current case; only the item code
                    ' (chars 2 to 14, padded to 30) and the lot come from the label.
                    strData(1) = gstrctAlratraCase.AlratraCaseNo & gstrctAlratraCase.YYYYMMDD & Space(2)    ''2AlratraCaseNo(20)
                    strData(2) = "P"                                             ''3CategoryHyj
                    strData(3) = Mid(pstrInput, 2, 13).PadRight(30)              ''4ItemCode
                    strData(4) = gstrctAlratraCase.AlratraCaseNo & "00000" & Space(5)    ''5Grp0
                    strData(5) = Space(1)                                        ''6ItemID (open: a part of either kind, B or C)
                    If intSearchLen = 1 Then                                     ''7SerialNo
                        strData(6) = Mid(pstrInput, 20, 6)                       ''      Lot
                    ElseIf intSearchLen = 2 Then
                        strData(6) = Space(6)
                    End If
                    strData(7) = Space(6)                                        ''8Grp1
                    ' Any result but 1, including -1, rejects the label as NotChecked, so a
                    ' database failure here shows as a wrong label, not a DB Error.
                    intPrtRtn = fSearchPackAJ(strFields, strData, 2, "")
                    '' 0 :該当データ無し
                    '' 1 :該当データ有り
                    '' -1:DBエラー
                    If intPrtRtn = 1 Then
                        ' On a hit, the case number comes from the key built from the current
                        ' case, not from the label. The comparison below passes only if its first
                        ' 20 characters equal gstrctAlratraCase.AlratraCaseNo.
                        strctLabel.AlratraCaseNo = Mid(strData(1), 1, 20)
                        intCheckData = 4
                    Else
                        mint1070status = M1070_STATUS.NotChecked
                        intRt = 0
                        GoTo ExitProc
                    End If
                Else
                    mint1070status = M1070_STATUS.NotChecked
                    intRt = 0
                    GoTo ExitProc
                End If

            End If

            ' A label matches on the full case number. A case label also matches when its Msc is
            ' equal and its seven-digit CaseNo equals characters 14 to 20 of the current
            ' AlratraCaseNo.
            If gstrctAlratraCase.AlratraCaseNo = strctLabel.AlratraCaseNo OrElse _
                ((intCheckData = 2 AndAlso _
                    gstrctAlratraCase.Msc = strctLabel.Msc AndAlso _
                        Mid(gstrctAlratraCase.AlratraCaseNo, 14, 7) = strctLabel.CaseNo)) Then
                'ALRATRA,CSランク,カートンの情報と表示データが一致した場合
            Else
                ' K path: with no D label yet, matching the current Msc to the Msc from the K
                ' label is enough to accept.
                If gstrctKDPL.bNextDscnOnly AndAlso Not blnHasNxtDscn AndAlso intCheckData = 2 AndAlso gstrctAlratraCase.Msc = gstrctKDPL.strMscByKDlbl Then
                    GoTo Keep
                Else
                    ' D path: the Msc stored from the earlier K label and the seven digits of the
                    ' D label must both match the current case.
                    If gstrctKDPL.bNextDscnOnly AndAlso blnHasNxtDscn AndAlso intCheckData = 2 AndAlso _
                        gstrctAlratraCase.Msc = gstrctKDPL.strMscByKDlbl AndAlso _
                        Mid(gstrctAlratraCase.AlratraCaseNo, 14, 7) = gstrctKDPL.strCaseNoByKDlbl Then
Keep:

                    Else
                        '１０７０で、KASO AICがこの画面で取得した内容と違う場合
                        mint1070status = M1070_STATUS.NotChecked
                        ' A mismatch still returns 0 with NotChecked, so the caller beeps and
                        ' returns code 20.
                        intRt = 0
                        GoTo ExitProc
                    End If
                End If
            End If

            '正しいラベルがスキャンされた際にチェックフラグを設定
            Select Case intCheckData
                ' Bits are ORed, so rescanning a kind is harmless; e.g. pallet gives 1, then a
                ' case label makes 3, then a carton makes 7.
                Case 1
                    gstrctKDPL.intCheckFlag = gstrctKDPL.intCheckFlag Or 1
                Case 2
                    ' A matching D label ends the K-then-D sequence, so later scans take the
                    ' normal branches again.
                    If blnHasNxtDscn Then
                        gstrctKDPL.bNextDscnOnly = False
                    End If
                    gstrctKDPL.intCheckFlag = gstrctKDPL.intCheckFlag Or 2
                Case 4
                    gstrctKDPL.intCheckFlag = gstrctKDPL.intCheckFlag Or 4
            End Select
            Call sReversCheckedLBL(gstrctKDPL.intCheckFlag)
            ' 7 means pallet, case and part/carton all passed. If bNextDscnOnly is still set, the
            ' D label has not been scanned, so the status stays DONE; otherwise the per-case state
            ' is cleared for the next case and CHKEND is set.
            If gstrctKDPL.intCheckFlag = 7 Then
                'パレットは検品されていないが、ケースとＫｉｎｄが来た時の処理
                If gstrctKDPL.bNextDscnOnly Then
                    mint1070status = M1070_STATUS.DONE  '１０８５のステータスセット済みメッセージ
                Else
                    gstrctKDPL.intCheckFlag = 0
                    gstrctKDPL.intCheckLbl = 0
                    gstrctKDPL.bNextDscnOnly = False
                    gstrctKDPL.strMscByKDlbl = ""
                    gstrctKDPL.strCaseNoByKDlbl = ""
                    mint1070status = M1070_STATUS.CHKEND
                End If
            Else
                ' Fewer than three bits gives DONE, so each accepted label closes the form with
                ' code 23.
                mint1070status = M1070_STATUS.DONE
            End If
            intRt = 0
        Catch ex As Exception
            Call sErrLog(gAppName, "fProcInput", ex.ToString())
        End Try
' Also reached after the Catch, returning -1.
ExitProc:
        Return intRt
    End Function
#End Region
    '================================================================================
    '	プロシージャ:ケースラベルのデコード
    '	機能		:ケースラベルから品番とケースNoを求める
#Region "ケースラベルから品番とケースNoを求める"
    '================================================================================
    Private Sub sDecodeCaseLbl2MscCaseNo(ByRef pstrctAlratraCase As STRCT_KEY_AICCASE, _
    ByVal pstrScnData As String)

        'ケースラインは頭からの7桁、AICと品番が異なっても良い
        pstrctAlratraCase.Msc = Mid(pstrScnData, 2, 7)

        'ケースNoは２次元から
        If pstrScnData.Length = 16 Then
            ' Msc is always characters 2 to 8; the case number is characters 10 to 16 of a
            ' 16-character label or 15 to 21 of a 21-character one. Any other length leaves CaseNo
            ' as it was.
            pstrctAlratraCase.CaseNo = Mid(pstrScnData, 10, 7)
        ElseIf pstrScnData.Length = 21 Then
            pstrctAlratraCase.CaseNo = Mid(pstrScnData, 15, 7)
        End If

    End Sub
#End Region
    '================================================================================
    '	プロシージャ:Ｋｉｎｄラベルのデコード
    '	機能		:Ｋｉｎｄラベルから品番だけ取得
#Region "Ｋｉｎｄラベルから品番だけ取得"
    '================================================================================
    Private Sub sDecodeKLabel2Msc(ByRef pstrMsc As String, ByVal pstrScnData As String)
        ' Characters 6 to 12 hold the Msc; the 18-character length is checked by the caller.
        pstrMsc = Mid(pstrScnData, 6, 7)
    End Sub
#End Region
    '================================================================================
    '	プロシージャ:Ｄケースランクラベルのデコード
    '	機能		:Ｄケースランクラベルから７桁を取得
#Region "Ｄケースランクラベルから品番だけ取得"
    '================================================================================
    Private Sub sDecodeDLabel2CaseNo(ByRef pstrAlratraCase As String, ByVal pstrScnData As String)
        ' Characters 2 to 8 of the D label; the 16-character length is checked by the caller.
        pstrAlratraCase = Mid(pstrScnData, 2, 7)
    End Sub
#End Region
    '================================================================================
    '	プロシージャ:チェック済みラベルの表示
    '	機能		:Pallete、KD Card/Case Lbl、Part/Cartonの表示を設定する
#Region "reverse check pallet , ks card , carton lbl scaned"
    '================================================================================
    Private Sub sReversCheckedLBL(ByVal intChkFlg As Integer)
        ' One bit per label kind: 1 pallet, 2 case, 4 part/carton.
        Dim intCheckItms() As Integer = {1, 2, 4}, ctr As Integer, intAryMaxCount As Integer

        ' A zero flag writes all three row texts.
        If intChkFlg = 0 Then
            wfPallete.Text = "Palette"
            wfCase.Text = "KD Card/Case Lbl"
            PartCartonLabel.Text = "Part/Carton"
        Else
            intAryMaxCount = intCheckItms.Length - 1
            For ctr = 0 To intAryMaxCount
                ' Each set bit writes its row's text; rows for unset bits are left as they are.
                ' With flag 5 the pallet and part/carton rows are written and the case row is
                ' untouched.
                Select Case intChkFlg And intCheckItms(ctr)
                    Case 1
                        wfPallete.Text = "Palette"
                    Case 2
                        wfCase.Text = "KD Card/Case Lbl"
                    Case 4
                        PartCartonLabel.Text = "Part/Carton"
                End Select
            Next
        End If
    End Sub
#End Region

    '================================================================================
    '	プロシージャ:フォームアクティブイベント
    '	機能		:再アクティブ化の抑制
#Region "アクティブイベント"
    '================================================================================
    Private Sub frm1070_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Runs only on the first activation: it gets the scanner instance, attaches OnScan once
        ' and enables scanning; later activations skip this, so scans are not handled twice.
        If Not scanHandler Then
            btScanLib = BtScan2.BtScanLib.getInstance
            ' イベントを追加
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            ' デバッグモードの設定
            btScanLib.Debug = False
            ' スキャンの開始
            btScanLib.Enable()
        End If
    End Sub
#End Region
End Class

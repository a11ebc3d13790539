' Runs one carton-checking screen on a handheld scanner. On load it copies values from shared
' global structures into labels, and on first activation it subscribes to the BtScanLib scan event
' and enables scanning. Each scan is first screened by fCheckCode. fProcInput then strips a
' one-letter prefix, and fChkCountUp marks the matching entry of the shared gstrctChkItemCode list
' as scanned. The resulting mint5055status selects a beep and message, or it unsubscribes,
' disables the scanner, sets gintStatus and closes the form; fInitItemCode builds that list from
' the carton range using the same 25-character code format fChkCountUp compares.
Imports BtScan2

Public Class CaseScanForm

#Region " 定数定義 "

    ''' <summary>
    ''' Outcome of the latest scan, stored as an Integer in mint5055status and read by
    ''' btScanLib_OnScan to choose its reaction.
    ''' </summary>
    Enum M5055_STATUS
        INIT
        MENUBACK    'MENUへ戻る
        NOTCD       '該当データなし
        DONE        '取得完了
        DBLSCN      '2重読み
        ALLOK       'すべて読み込んだ
    End Enum
#End Region

    '==============================================
    '   メンバ変数
    '==============================================
    Dim scanLib As BtScanLib  'BT Scanによるバーコード処理ライブラリ
    ''' <summary>
    ''' Set after the first subscription in Activated, so later activations neither add the same
    ''' handler again nor re-enable the scanner.
    ''' </summary>
    Dim scanHandler As Boolean = False
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    Public mint5055status As Integer

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#End Region

    '---------------------------------------------------------------------------
    'COMMENT:外部--->内部 値の設定処理
    '---------------------------------------------------------------------------
    Private Sub frm5055_KeyDown( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode.ToString
            Case "F1"
            Case "F2"
                ' The handler is removed and the scanner disabled before closing so no further
                ' scan events reach this form, matching the exits in btScanLib_OnScan.
                RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                scanLib.Disable()
                gintStatus = G_STATUS_END
                Me.Close()
        End Select

    End Sub

    Private Sub frm5055_Load( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles MyBase.Load

        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            VGAtoQVGA(Me)
        End If

        Try
            mint5055status = M5055_STATUS.INIT

            sDisp5055()
            sMain()

        Catch ex As Exception
            gintStatus = G_STATUS_END
            sErrLog(gAppName, "frm5055_Load", ex.ToString)
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Mid is 1-based and returns shorter or empty text rather than failing on short input, e.g. a
    ''' case number "ABC12XYZ" is shown as "ABC", "12" and "XYZ".
    ''' </summary>
    Private Sub sDisp5055()
        CountLabel.Text = CStr(gstrctChkItemCode.intCount)
        MscPart1Label.Text = Mid(gstrctPPDisp.strMsc, 1, 4)
        MscPart2Label.Text = Mid(gstrctPPDisp.strMsc, 5)
        PntLabel.Text = gstrctPPDisp.strPNT
        TrmLabel.Text = gstrctPPDisp.strTRM
        CaseNoPart1Label.Text = Mid(gstrctPPDisp.strCaseNo, 1, 3)
        CaseNoPart2Label.Text = Mid(gstrctPPDisp.strCaseNo, 4, 2)
        CaseNoPart3Label.Text = Mid(gstrctPPDisp.strCaseNo, 6)
        wfCrtnFrom.Text = gstrctPPDisp.strCrtnNo
        CartonToLabel.Text = gstrctPPDisp.strCrtnNo
        wfName.Text = gstrctKDHT.strUserName

    End Sub

    ''' <summary>
    ''' Within this handler, rejected or unmatched scans beep NG and show a message but keep the
    ''' form open; only DONE and ALLOK close it.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strRead As String = result
        Dim intRet As Integer

        'まず、禁則文字のPチェック
        If Not (fCheckCode(strRead)) Then
            sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
            fFnc_WrpMsg("E", G_CONST_MID_E5E86, "ND", 1)
            Exit Sub
        End If

        '初期処理
        intRet = fProcInput(RTrim(strRead))

        ' fProcInput returns nonzero only after catching an exception, which leads to the DB Error
        ' box in the Else branch.
        If intRet = 0 Then
            Select Case mint5055status
                Case M5055_STATUS.INIT

                Case M5055_STATUS.NOTCD
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, _
                        "CALNOREX5E86", _
                        "C***********************", _
                        strRead)
                    fFnc_WrpMsg("E", G_CONST_MID_E5E86, "ND", 1)
                    Exit Sub

                Case M5055_STATUS.DBLSCN
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    fFnc_WrpMsg("E", G_CONST_MID_E5E35, "ND", 1)
                    Exit Sub

                ' DONE means one carton matched while others remain unscanned; gintStatus 10
                ' records that outcome once the form closes.
                Case M5055_STATUS.DONE
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 10
                    Close()

                ' ALLOK means the last outstanding carton matched; a nonzero fClearSKey result
                ' only shows the error box, and the form still closes with gintStatus 2.
                Case M5055_STATUS.ALLOK
                    intRet = CInt(fClearSKey())
                    If intRet <> 0 Then
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    End If
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 2
                    Close()
                    Exit Sub
            End Select
        Else
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        End If


    End Sub


    Sub sMain()

    End Sub


    '-----------------------------------------------------------------------
    '機能 : 読み込んだキーによる処理振り分け
    '引数 : 
    '戻値 : 0:正常
    '     : -1:エラー終了
    '-----------------------------------------------------------------------
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim intRet As Integer

        fProcInput = -1

        Try

            If pstrInput.StartsWith("C") OrElse pstrInput.StartsWith("I") OrElse _
               pstrInput.StartsWith("B") OrElse pstrInput.StartsWith("N") Then
                ' Drops the prefix letter and keeps up to 25 characters, the length of each code
                ' fInitItemCode builds, e.g. "C" plus a 20-character group plus "00007" matches
                ' the entry for carton 7.
                intRet = fChkCountUp(Mid(pstrInput, 2, 25))

                If intRet = -1 Then
                    mint5055status = M5055_STATUS.NOTCD

                ElseIf intRet = -2 Then
                    mint5055status = M5055_STATUS.DBLSCN

                ElseIf intRet = 0 Then
                    ' fChkCountUp has already decremented intCount, so 0 here means this scan
                    ' completed the list.
                    If gstrctChkItemCode.intCount = 0 Then
                        mint5055status = M5055_STATUS.ALLOK
                    Else
                        mint5055status = M5055_STATUS.DONE
                    End If

                End If

            Else
                ' Any other prefix is treated like an unknown code.
                mint5055status = M5055_STATUS.NOTCD
            End If

            fProcInput = 0

        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try

    End Function

    Private Function fChkCountUp(ByVal pstrItemCode As String) As Integer

        ' -1 remains the result when no entry matches or an exception is caught; -2 and 0 come
        ' from the early Returns.
        fChkCountUp = -1

        Try
            Dim i As Integer
            ' The linear search stops at the first equal code, so with duplicate codes only the
            ' first entry is ever marked, and a second scan of it returns -2.
            For i = 0 To UBound(gstrctChkItemCode.arryOfChkItemCode)
                If pstrItemCode = gstrctChkItemCode.arryOfChkItemCode(i).strItemCode Then
                    If gstrctChkItemCode.arryOfChkItemCode(i).bScanned = True Then
                        'すでにスキャン済みデータがあった
                        Return -2
                    Else
                        'スキャン済みフラグをつける
                        gstrctChkItemCode.arryOfChkItemCode(i).bScanned = True
                        ' Decrementing only on a first scan keeps intCount equal to the number of
                        ' unscanned entries.
                        gstrctChkItemCode.intCount -= 1
                        Return 0
                    End If
                End If
            Next

        Catch ex As Exception
            sErrLog(gAppName, "fChkCountUp", ex.ToString)
        End Try

    End Function

    Private Function fInitItemCode(ByRef pItemCode As Chk_ItemCode)
        Dim l As Long
        Dim llngCrtnNo_f As Long
        Dim llngCrtnNo_t As Long
        Dim llngIndex As Long

        fInitItemCode = -1

        Try


            ' Non-numeric carton text makes CLng throw; the exception is logged and -1 returned.
            llngCrtnNo_f = CLng(gstrctPPDisp.strCrtnFrom)
            llngCrtnNo_t = CLng(gstrctPPDisp.strCrtnTo)

            'ｶｰﾄﾝ枚数をカウント
            pItemCode.intMaxCount = CInt((llngCrtnNo_t - llngCrtnNo_f) + 1)
            ' For example, cartons 3 to 5 give intMaxCount 3; if To is below From the count is 0
            ' or negative and the loop below does not run.
            pItemCode.intCount = pItemCode.intMaxCount

            'カートン分の配列(可変長)を作成
            For l = llngCrtnNo_f To llngCrtnNo_t
                llngIndex = l - llngCrtnNo_f

                ' ReDim Preserve grows the array by one slot per carton while keeping earlier
                ' entries, indexed by offset from the first carton.
                ReDim Preserve pItemCode.arryOfChkItemCode(CInt(llngIndex))
                With pItemCode.arryOfChkItemCode(CInt(llngIndex))
                    .initialize()
                    ' Code is the first 20 characters of strItemGr followed by the carton number
                    ' zero-padded to 5 digits, e.g. carton 42 gives the suffix "00042".
                    .strItemCode = Mid(gstrctCALNOREX.strItemGr, 1, 20) & CStr(llngCrtnNo_f + llngIndex).PadLeft(5, "0"c)

                End With
            Next

            fInitItemCode = 0

        Catch ex As Exception
            sErrLog(gAppName, "fInitItemCode", ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Runs on each activation, but scanner setup happens only once per form instance because of
    ''' scanHandler.
    ''' </summary>
    Private Sub frm5055_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' スキャンハンドラが取っていない場合
        If scanHandler = False Then
            ' インスタンス生成
            scanLib = BtScanLib.getInstance()
            ' イベントハンドラに追加
            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan

            scanHandler = True

            ' デバックモード
            scanLib.Debug = False

            ' スキャン開始
            scanLib.Enable()
        End If
    End Sub

End Class

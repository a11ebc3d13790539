' Drives a handheld label-printing screen from barcode scans. On the first activation it hooks the
' shared scanner's OnScan event. Each scan is screened by fCheckCode, classified by fProcInput,
' then acted on by btScanLib_OnScan according to mint5E85status. fProcInput writes that status and
' the handler reads it right after the call, so the two must agree on its meaning. A valid
' 14-character OP code produces a .DAT label file under the application's FTP folder; success sets
' DONE, which clears scan state, releases the scanner and closes the form with gintStatus 2. F2
' releases the scanner and closes with G_STATUS_END.
Imports BtScan2


Public Class LabelPrintForm2

#Region "宣言"
    ''' <summary>
    ''' Values held in mint5E85status. Nothing in this class assigns MENUBACK, and the scan handler
    ''' does nothing for it, the same as for INIT.
    ''' </summary>
    Enum M5E85_STATUS
        INIT = 0
        MENUBACK
        NOTCD
        DONE
    End Enum

    Private btScanLib As BtScanLib
    ''' <summary>
    ''' Guards the one-time subscription in Activated, which fires every time the form regains
    ''' focus; without it OnScan would be attached again and each scan handled several times.
    ''' </summary>
    Private scanHandler As Boolean = False

    Private tmpStr As List(Of Dictionary(Of String, String))

    Private affected_rows As Integer
#End Region

#Region "フィールド"
    ''' <summary>
    ''' Set by Load and fProcInput, and read by the scan handler after fProcInput returns to choose
    ''' the follow-up action.
    ''' </summary>
    Public mint5E85status As Integer
#End Region

#Region "イベント処理"
    Public Sub New()
        InitializeComponent()
    End Sub
#End Region

#Region "フォームイベント"
    Private Sub frm5E85_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode.ToString
            Case "F1"
                'HELP

            Case "F2"
                'MENU
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = G_STATUS_END
                Me.Close()

            Case Else

        End Select
    End Sub

    Private Sub frm5E85_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A 240-pixel-wide screen is QVGA, so the VGA-sized layout is scaled down.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If
        Try
            mint5E85status = M5E85_STATUS.INIT

            'ディスプレイ初期化
            sDisp5E85()

            'メイン処理
            sMain()

        Catch ex As Exception

            gintStatus = G_STATUS_END

            sErrLog(gAppName, _
                    "frm2E80_Load", _
                    ex.ToString)
            Me.Close()
            Exit Sub
        End Try
    End Sub
#End Region

    ''' <summary>画面表示項目の設定を行う</summary>
    ''' <remarks></remarks>
    Private Sub sDisp5E85()

        wfPrtCnt.Text = "1"
        wfName.Text = gstrctKDHT.strUserName

    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strScanData As String   'ラインのスキャン条件判断

        Dim intRet As Integer     'リターン値

        strScanData = result

        'バーコード読み込み時の同音有無の確認
        If fCheckCode(strScanData) = False Then
            sBeepSound(BEEP_TYPE.Pattern1, _
                        BEEP_SELECTION.NG)
            Call fFnc_WrpMsg("E", _
                                G_CONST_MID_E5E85, _
                                "ND", _
                                1)
            Exit Sub
        End If

        '入力の妥当性・整合性チェック
        intRet = fProcInput(RTrim(strScanData))
        ' A nonzero result comes only from an exception caught inside fProcInput (-1), which is
        ' reported as a DB Error.
        Select Case intRet

            Case 0
                Select Case mint5E85status
                    ' INIT after fProcInput means folder or label-data creation failed and its
                    ' message was already shown; the form stays open for another scan.
                    Case M5E85_STATUS.INIT

                    ' NOTCD covers the end code OP999999999999, codes not starting with OP, OP
                    ' codes of the wrong length and OP codes rejected by fEditIPAddress; each is
                    ' logged with the raw scan.
                    Case M5E85_STATUS.NOTCD
                        sBeepSound(BEEP_TYPE.Pattern1, _
                                    BEEP_SELECTION.NG)
                        sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E85", "OP************", strScanData)
                        Call fFnc_WrpMsg("E", _
                                             G_CONST_MID_E5E85, _
                                             "ND", _
                                             1)

                    ' Reached only after fMakeLabelData succeeded. A failure in fClearSKey is
                    ' reported but does not stop the reset, the scanner release or the close.
                    Case M5E85_STATUS.DONE
                        intRet = fClearSKey()
                        If intRet <> 0 Then
                            'エラーメッセージ
                            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        End If

                        'gstrctChkItemCodeも初期化
                        gstrctChkItemCode.initialize()
                        fInitItemCode(gstrctChkItemCode, _
                                    0)

                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 2
                        Me.Close()
                    Case M5E85_STATUS.MENUBACK

                End Select

            Case Else
                'エラーメッセージ
                'MessgeBox表示
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        End Select

    End Sub

#Region "メイン処理"
    ''' <summary>
    ''' Empty; Load still calls it after sDisp5E85.
    ''' </summary>
    Public Sub sMain()

    End Sub

#End Region

#Region "入力の妥当性・整合性チェック"
    ''' <summary>
    ''' Returns 0 whenever classification finishes, even when the scan is rejected or file creation
    ''' fails, because the outcome is carried in mint5E85status. It returns -1 only when an
    ''' exception is caught, and by then the status may already have changed.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim intRtn As Integer

        Dim strPath As String

        Dim strFields As String()
        Dim strData() As String
        Dim strBrk(2) As String

        Dim strFile As String
        Dim intFolderRet As Integer
        Dim ret As Integer

        ReDim strFields(0)
        ReDim strData(0)

        'ローカル変数初期化
        intRtn = -1

        Try

            If pstrInput.StartsWith("OP") Then

                ' Tested before the length check, because this end code is itself 14 characters
                ' long.
                If pstrInput = "OP999999999999" Then
                    '終了（グリッド内容確定処理へ）
                    mint5E85status = M5E85_STATUS.NOTCD
                    GoTo Fnc_End
                ElseIf pstrInput.Length = 14 Then

                    'OP(仮)(テスト中)
                    If fEditIPAddress(Mid(pstrInput, 3)) = 0 Then

                        strPath = fgetAppPath() _
                                & "\FTP"

                        intFolderRet = fMakeFolder(strPath, 0)
                        mint5E85status = M5E85_STATUS.INIT
                        ' Mid is 1-based, so Mid(pstrInput, 3) gives the 12 characters after "OP".
                        ' For example, OP plus 12 characters becomes <app path>\FTP\<12
                        ' characters><strHdNo>.DAT.
                        strFile = strPath & "\" & Mid(pstrInput, 3) & gstrctKDHT.strHdNo & ".DAT"

                        ' Status stays INIT here, so the caller does not close the form and
                        ' the same code can be scanned again.
                        If intFolderRet = -1 Then
                            'エラーメッセージ(フォルダの作成に失敗しました - 電源オフの後、再起動してください)
                            Call fFnc_WrpMsg("E", _
                                            G_CONST_MID_E2E93, _
                                            "ND", _
                                            1)
                            intRtn = 0
                            GoTo Fnc_Exit
                        End If

                        'SR暫定フォルダ作成
                        If (gstrctKDHT.bLinkFlag = True) Then
                            ' A failure here only shows a message; the label data is still built.
                            If fUpdateAP(gstrctCALNOREX.strItemGr) = -1 Then
                                Call fFnc_WrpMsg("E", _
                                       G_CONST_MID_E2E94, _
                                       "ND", _
                                       1)
                            End If
                        End If

                        'CSVファイル作成
                        ret = fMakeLabelData(gstrctCALNOREX.strItemGr, strFile, 0)
                        If ret = 0 Then
                            ' This is the only path that sets DONE, which makes the caller close
                            ' the form.
                            mint5E85status = M5E85_STATUS.DONE
                        Else
                            'エラーメッセージ(CSVファイルの作成に失敗しました - 電源オフの後、再起動してください)
                            Call fFnc_WrpMsg("E", _
                                            G_CONST_MID_E2E91, _
                                            "ND", _
                                            1)
                        End If

                        intRtn = 0
                        GoTo Fnc_Exit
                    Else
                        mint5E85status = M5E85_STATUS.NOTCD
                        GoTo Fnc_End
                    End If

                Else
                    mint5E85status = M5E85_STATUS.NOTCD
                    intRtn = 0
                    GoTo Fnc_Exit
                End If

            Else
                mint5E85status = M5E85_STATUS.NOTCD
                GoTo Fnc_End

            End If
' Rejected input falls through here to get 0. Paths that have already set intRtn jump past it to
' Fnc_Exit, and an exception skips both labels, leaving -1.
Fnc_End:
            intRtn = 0
Fnc_Exit:
        Catch knException As System.Exception
            sErrLog(gAppName, _
                    "fProcInput", _
                    knException.ToString)

        End Try
        Return intRtn
    End Function

#End Region

    Private Sub frm5E85_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If scanHandler = False Then
            ' The scanner is a shared instance, so this form must disable it and remove its
            ' handler before every close it performs.
            btScanLib = BtScanLib.getInstance
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub

End Class

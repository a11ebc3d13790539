' Logs a worker onto the handheld terminal by barcode scan. On first activation the form hooks the
' BtScanLib singleton's OnScan event, and each scan is validated and passed to fProcInput.
' fProcInput looks the code up in PICSUSER, stores the user in gstrctKDHT and writes it to this
' terminal's HTCTRL row. The scan handler then acts on the status fProcInput left in
' mint5005status. Before each Close the handler is detached, the scanner is disabled and
' gintStatus is set to tell which way the form ended.
Imports BtScan2

Public Class ScanForm
    ''' <summary>
    ''' Assigned in ScanForm_Activated from BtScanLib.getInstance; the scan and key handlers detach
    ''' from and disable this same instance.
    ''' </summary>
    Private scanLib As BtScanLib
    ''' <summary>
    ''' Guards ScanForm_Activated so the OnScan handler is attached only once, even though Activated
    ''' fires every time the form regains focus.
    ''' </summary>
    Private scanHandler As Boolean = False
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    ''' <summary>
    ''' Result of the latest fProcInput call; set to INIT at load and overwritten by every path of
    ''' fProcInput that returns 0, so btScanLib_OnScan branches on the outcome of the current scan.
    ''' </summary>
    Public mint5005status As Integer

    '''############################################
    ''' <summary>
    ''' <para>機能：画面ロード時処理。</para>
    ''' </summary>
    ''' <remarks></remarks>
    '''############################################
    Private Sub ScanForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ''ＶＧＡの場合にはＱＶＧＡ画面に変換する
        If Screen.PrimaryScreen.Bounds.Width = SCREEN_WIDTH_QVGA Then
            resolution.VGAtoQVGA(Me)
        End If

        Try


            ''ステータス初期化
            mint5005status = M5005_STATUS.INIT

            ''画面表示文言設定処理
            sDisp5005()

            '処理
            sMain()


        Catch ex As Exception

        End Try

    End Sub

    '''############################################
    ''' <summary>
    ''' <para>機能：画面表示文言設定処理をする。</para>
    ''' </summary>
    ''' <remarks></remarks>
    '''############################################

    Private Sub sDisp5005()

        wfName.Text = ""

    End Sub


    ''' <summary>
    ''' Runs for each scan while the handler is attached. A code failing fCheckCode is rejected
    ''' before any database work; otherwise fProcInput decides the outcome. MENUBACK and DONE close
    ''' the form, while NOTJ, NOT7 and NOTEXIST beep and show an error but keep the form open so the
    ''' operator can scan again.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)
        ''parameter : input

        Dim strResult As String
        Dim intRet As Integer

        strResult = result

        '' 文字列チェックを行う
        If fCheckCode(strResult) = False Then

            '' Beepを鳴らすスレッド開始
            sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)

            '' エラーメッセージを表示
            fFnc_WrpMsg("E", G_CONST_MID_E5E05, MODULE_NAME_ND, 1)
            Exit Sub

        End If

        ''マスタチェックをする
        intRet = fProcInput(RTrim(strResult))

        ' fProcInput returns -1 when it caught an exception, which sErrLog has already logged, for
        ' instance from a failed query or update; every handled outcome returns 0.
        If intRet <> 0 Then

            ''データベースエラー
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        ElseIf intRet = 0 Then


            Select Case mint5005status

                Case M5005_STATUS.INIT

                    ''スキャン読込処理を中断する
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    ' Detaching and disabling before Close keeps further scans from reaching the
                    ' closed form.
                    scanLib.Disable()

                    ''前画面へ
                    gintStatus = 2
                    Me.Close()

                ' Reached when the scan text is exactly OCMENUBACK rather than an employee
                ' barcode.
                Case M5005_STATUS.MENUBACK

                    ''スキャン読込処理を中断する
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()

                    ''パワーオフする
                    sFinishApp()

                    ''オペレートシステムへ
                    gintStatus = G_STATUS_END
                    Me.Close()


                Case M5005_STATUS.NOTJ

                    ''Beepを鳴らすスレッド開始
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)

                    ''エラー情報
                    sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR4E05", "J******", strResult)

                    ''エラーメッセージを表示
                    fFnc_WrpMsg("E", G_CONST_MID_E5E05, MODULE_NAME_ND, 1)

                ' The value logged is the untrimmed scan, whereas fProcInput received the RTrim'd
                ' one.
                Case M5005_STATUS.NOT7


                    '' Beepを鳴らすスレッド開始
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)

                    '' エラー情報
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E05", "J******", strResult)

                    '' エラーメッセージを表示
                    intRet = fFnc_WrpMsg("E", G_CONST_MID_E5E05, MODULE_NAME_ND, 1)


                ' No PICSUSER row matched; unlike NOTJ and NOT7 nothing is logged here, and a
                ' different message ID is shown.
                Case M5005_STATUS.NOTEXIST


                    ''Beepを鳴らすスレッド開始
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)

                    '' エラーメッセージを表示
                    fFnc_WrpMsg("E", G_CONST_MID_E5E10, MODULE_NAME_ND, 1)

                ' Login succeeded: gstrctKDHT now holds the user code and name, and the HTCTRL
                ' update has run.
                Case M5005_STATUS.DONE

                    ''スキャン読込処理を中断する
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()

                    ''画面メニューへ
                    gintStatus = 2

                    Me.Close()

            End Select

        End If


    End Sub

    ''' <summary>
    ''' Empty; called once from ScanForm_Load after the caption is cleared.
    ''' </summary>
    Public Sub sMain()


    End Sub

    ''' 入力を処理する（MAIN）関数-------------------------------------------------='

    Private Function fProcInput(ByVal pstrInput As String) As Integer


        ' Starts at -1 so an exception caught below returns -1; each handled outcome sets it to 0
        ' before reaching Proc_EXIT.
        Dim lngRes As Integer       '処理結果
        Dim lngInputLength As Integer

        Dim strEmplCode As String
        Dim strKey(0) As String
        Dim strValue(0) As String

        Dim str As String

        Try

            lngRes = -1

            '入力文字数チェック

            ''ＭＥＮＵキーを押下した時
            If pstrInput = "OCMENUBACK" Then
                mint5005status = M5005_STATUS.MENUBACK
                lngRes = 0
                GoTo Proc_EXIT
            End If

            '先頭１文字チェック
            If pstrInput.StartsWith("J") = True Then

                '入力文字数チェック
                lngInputLength = pstrInput.Length
                ' The length includes the leading J. J123456 passes and gives employee code
                ' 123456, while J12345 sets NOT7.
                If lngInputLength <> 7 Then
                    mint5005status = M5005_STATUS.NOT7
                    lngRes = 0
                    GoTo Proc_EXIT
                End If

            Else

                '' エラー設定
                mint5005status = M5005_STATUS.NOTJ
                lngRes = 0
                GoTo Proc_EXIT

            End If

            '入力文字列（先頭１文字を除いた部分）を作業員コードとする

            strEmplCode = Mid(pstrInput, 2)

            ''ＰＩＣＳユーザーマスタを読み込む

            str = ""
            ' Single quotes in the code are doubled so they stay inside the SQL string literal;
            ' both values in the UPDATE below get the same treatment.
            str = "EmplCode = '" & Replace(strEmplCode, "'", "''") & "'"
            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & str)
            Dim MyData As New Dictionary(Of String, String)
            ' When several rows match, only the first is used.
            If tmpStr.Count > 0 Then
                MyData = tmpStr(0)
                Dim tmpval As String = Nothing
                ' If a column is absent from the row, the earlier gstrctKDHT value is kept.
                If MyData.TryGetValue("EmplCode", tmpval) Then
                    gstrctKDHT.strUserNo = tmpval
                End If

                If MyData.TryGetValue("EmplName", tmpval) Then
                    gstrctKDHT.strUserName = tmpval
                End If

                ' The UPDATE matches HTCTRL rows whose HTNumber equals this terminal's number and
                ' sets their EmplCode to the user just read.
                strKey(0) = "HTNumber"
                ' strHdNo is the terminal number that StartupForm stores.
                strValue(0) = gstrctKDHT.strHdNo


                ''マスタ更新処理

                affected_rows = dbClient.Execute("UPDATE HTCTRL SET EmplCode='" & Replace(gstrctKDHT.strUserNo, "'", "''") & "' WHERE " & strKey(0) & "='" & Replace(strValue(0), "'", "''") & "'")


                lngRes = 0
                ' Set after the update, so an exception from Execute leaves the status unchanged
                ' and the function returns -1.
                mint5005status = M5005_STATUS.DONE
            ElseIf tmpStr.Count = 0 Then

                ''存在しないエラー設定
                mint5005status = M5005_STATUS.NOTEXIST
                lngRes = 0
                GoTo Proc_EXIT
            Else
                GoTo Proc_EXIT
            End If

            ' Reached only from the branch where the user was found.
            lngRes = 0

            '================================================================================================================


        Catch ex As Exception

            sErrLog(gAppName, "fProcInput", ex.ToString)

        End Try

' All exits, including the caught-exception path, pass through here to set the return value.
Proc_EXIT:
        fProcInput = lngRes

    End Function

    ' When the form becomes active the first time set the Scan Lib to the activated state
    ' instead of loading it in the load event.
    Private Sub ScanForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Hooking here rather than in Load means the scanner is enabled only once the form is
        ' shown, and scanHandler keeps later activations from adding a second handler.
        If scanHandler = False Then
            scanLib = BtScan2.BtScanLib.getInstance()
            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            scanLib.Debug = False
            scanLib.Enable()
        End If

    End Sub

    ''' <summary>
    ''' Enter and F1 do nothing here. F2 releases the scanner the same way the scan handler does,
    ''' then closes with G_STATUS_END.
    ''' </summary>
    Private Sub ScanForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '' Enterキーでの確定は無効とする
        Select Case e.KeyCode.ToString

            Case "F1"

            Case "F2"

                RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                scanLib.Disable()
                gintStatus = G_STATUS_END
                Me.Close()

        End Select
    End Sub

    ''' <summary>
    ''' Outcomes of fProcInput that btScanLib_OnScan branches on; INIT is only the load-time value.
    ''' </summary>
    Public Enum M5005_STATUS As Integer

        INIT = 0
        MENUBACK = 1
        NOTJ = 2
        NOT7 = 3
        NOTEXIST = 4
        DONE = 5
    End Enum

End Class

''' <summary>
''' Screen for a handheld scanner that captures the source and then the destination location of a
''' move, one location each time the form is shown, with the step taken from the global gintStatus.
''' Each scan flows through wfBarcodeMain. First wfCheckBarcode validates it. Then wfProcInput sorts
''' it into the form-local mintStatus, storing the location in gstructHtData and, for the
''' destination, reading the matching MOVEGR row. Finally wsSetNextStatus turns mintStatus into the
''' next gintStatus and closes the form. The scan handler is attached on first activation, and every
''' path that closes after a scan or on F2 first unhooks it and disables the scanner.
''' </summary>
Public Class frmPMMV1010

#Region "定型"
#Region "宣言"
    ''' <summary>
    ''' Obtained in the Activated handler; the F2 exit and the closing branches of wsSetNextStatus
    ''' unhook OnScan and call Disable on it.
    ''' </summary>
    Private btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Guards the Activated handler, which fires each time the form regains focus, so OnScan is
    ''' attached and the scanner enabled only once.
    ''' </summary>
    Private scanHandler As Boolean = False
    ''' <summary>
    ''' Rows returned by the MOVEGR query in wfCheckExist; only the first row is read.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    ''' <summary>
    ''' Outcome of the latest scan, set by wfProcInput and its helpers and acted on by
    ''' wsSetNextStatus.
    ''' </summary>
    Private mintStatus As M_STATUS
    '----------------------------------------------------------------------------------------------------------------------
    ' ステータス列挙変数
    '----------------------------------------------------------------------------------------------------------------------
    Private Enum M_STATUS
        ''' <summary>
        ''' Set on load; wsSetNextStatus does nothing for it, so the form stays open.
        ''' </summary>
        INIT
        MENUBACK
        CANCEL
        ID_ERROR
        LENGTH_ERROR
        SAME_MOVE
        NOTEXIST
        DONE
    End Enum
#End Region

#Region "起動/終了処理"
    '----------------------------------------------------------------------------------------------------------------
    ' フォーム_キーダウン イベント
    '----------------------------------------------------------------------------------------------------------------
    Private Sub frmPMMV1010_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '押されたキーによって処理を分岐
        Select Case e.KeyCode.ToString
            ' Return and F1 are accepted but do nothing.
            Case "Return"
            Case "F1"
            Case "F2"
                '終了
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = G_ENUM_STATUS.QUIT
                Me.Close()
            Case Else
                'なし
        End Select
    End Sub

    '----------------------------------------------------------------------------------------------------------------
    ' フォーム_ロード イベント
    '----------------------------------------------------------------------------------------------------------------
    Private Sub frm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        'デバイスに合わせてフォームのサイズ等を設定する
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then

            'フォーム及び配下のコントロールのサイズ・解像度を設定
            resolution.VGAtoQVGA(Me)
        End If

        gstrFuncName = "frm_Load"

        Try
            mintStatus = M_STATUS.INIT


            '発注データの取得
            gstructHtData.Initialize(gintStatus)

            Select Case gintStatus
                Case G_ENUM_STATUS.MOVE_FROM
                Case G_ENUM_STATUS.MOVE_TO
            End Select
            '画面表示
            wsDisp()
            wsMain()

        Catch ex As Exception
            ' A load failure sets QUIT, logs the error, shows the message and closes the form.
            gintStatus = G_ENUM_STATUS.QUIT
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Me.Close()
        End Try
    End Sub
#End Region

#Region "メイン"
    ''' <summary>
    ''' Raised by the scanner library with the scanned text; the Boolean result of wfBarcodeMain is
    ''' discarded.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)
        wfBarcodeMain(result)

    End Sub

    '----------------------------------------------------------------------------------------------------------------
    ' メイン処理
    '----------------------------------------------------------------------------------------------------------------
    Public Sub wsMain()
        'すべての処理はバッチ処理
    End Sub

#End Region

#Region "内部処理"

    '----------------------------------------------------------------------------------------------------------------
    ' 表示処理
    '----------------------------------------------------------------------------------------------------------------
    Private Sub wsDisp()
        With Me
            ' In the source step the From field is blank; in the destination step it shows the
            ' source stored in gstructHtData by the earlier pass.
            If gintStatus = G_ENUM_STATUS.MOVE_FROM Then
                .wfFromLbl.Text = ""
                .wfFrom.Text = ""
            Else
                .wfFromLbl.Text = "From"
                .wfFrom.Text = gstructHtData.MoveFrom
            End If
            .wfName.Text = clsPublicHT.PPHT_STR.strUserName
        End With
    End Sub

    '----------------------------------------------------------------------------------------------------------------
    ' Scan後の次ステータスセット
    '----------------------------------------------------------------------------------------------------------------
    Private Sub wsSetNextStatus()
        gstrFuncName = "wsSetNextStatus"

        Try
            ' Each branch that leaves the form unhooks and disables the scanner, sets the next
            ' step in gintStatus, then closes; for CANCEL and DONE the next step also depends on
            ' whether this pass was the source or destination step.
            Select Case mintStatus
                Case M_STATUS.INIT
                    Return
                Case M_STATUS.MENUBACK
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = G_ENUM_STATUS.NAME
                    Close()
                    Return
                Case M_STATUS.CANCEL
                    ' CANCEL from the source step returns to NAME; from the destination step it
                    ' goes back to the source step.
                    If gintStatus = G_ENUM_STATUS.MOVE_FROM Then
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = G_ENUM_STATUS.NAME
                        Close()
                    Else
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = G_ENUM_STATUS.MOVE_FROM
                        Close()

                    End If
                    Return
                ' ID_ERROR and LENGTH_ERROR have empty Case bodies, so such a scan leaves the form
                ' open for another scan.
                Case M_STATUS.ID_ERROR
                Case M_STATUS.LENGTH_ERROR
                ' A destination with no MOVEGR row restarts at the source step, as SAME_MOVE below
                ' does.
                Case M_STATUS.NOTEXIST
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = G_ENUM_STATUS.MOVE_FROM
                    Close()
                    Return

                Case M_STATUS.SAME_MOVE
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = G_ENUM_STATUS.MOVE_FROM
                    Close()
                    Return

                Case M_STATUS.DONE
                    ' DONE advances the source step to MOVE_TO and the destination step to
                    ' ITEM_FIRST.
                    If gintStatus = G_ENUM_STATUS.MOVE_FROM Then
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = G_ENUM_STATUS.MOVE_TO
                        Close()
                    Else
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = G_ENUM_STATUS.ITEM_FIRST
                        Close()
                    End If


                    Return
            End Select



        Catch ex As Exception
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)
            gintStatus = G_ENUM_STATUS.QUIT
            Close()
        End Try

    End Sub

#Region " ｻﾌﾞ4  入力値チェック"

    ''' <summary>
    ''' Returns True only when the scan passed the check and was sorted into a status;
    ''' wsSetNextStatus runs only then. A False from wfProcInput comes after an error path has
    ''' already set QUIT and closed the form.
    ''' </summary>
    Private Function wfBarcodeMain(ByVal result As String) As Boolean
        gstrFuncName = "wfBarcodeMain"

        Dim Str As String = result
        Try
            ' 入力値が何もない場合、必須チェックエラーメッセージを表示し、処理を中断
            If wfCheckBarcode(Str) = False Then Return False

            ' 入力値が何かある場合
            If wfProcInput(Str) = False Then
                Return False
            End If

            wsSetNextStatus()
            Return True

        Catch ex As Exception
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            gintStatus = G_ENUM_STATUS.QUIT
            Close()
        End Try
        Return False

    End Function


    ''' <summary>
    ''' Delegates to gclsPubHT.fCheckCode; on an exception it logs, sets QUIT, closes the form, and
    ''' then returns False.
    ''' </summary>
    Private Function wfCheckBarcode(ByRef pstrInput As String) As Boolean
        gstrFuncName = "wfCheckBarcode"

        Try
            'Check
            If gclsPubHT.fCheckCode(pstrInput) = False Then
                Return False
            End If

            Return True

        Catch ex As Exception
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            gintStatus = G_ENUM_STATUS.QUIT
            Close()
        End Try
        Return False


    End Function
    ''' <summary>
    ''' Sets mintStatus from the scan. Returns True whenever mintStatus should be acted on,
    ''' including the error statuses, and False only after an exception path has closed the form.
    ''' </summary>
    Private Function wfProcInput(ByVal pstrInput As String) As Boolean
        gstrFuncName = "wfProcInput"

        Try

            ' Control codes are matched after trimming trailing spaces, before any format check.
            Select Case pstrInput.TrimEnd()
                Case "OCMENUBACK"
                    mintStatus = M_STATUS.MENUBACK : Return True
                Case "OCCANCEL"
                    mintStatus = M_STATUS.CANCEL : Return True
            End Select

            ' A location code must start with H and be exactly 11 characters long, i.e. H plus 10
            ' characters; these checks use the untrimmed input.
            If pstrInput.StartsWith("H") = False Then
                mintStatus = M_STATUS.ID_ERROR
                Return True
            End If
            If pstrInput.Length <> 11 Then
                mintStatus = M_STATUS.LENGTH_ERROR
                Return True
            End If

            '入力値を項目にセット
            If wfGetMoveParam(pstrInput) = False Then
                Return True
            End If

            ' The source step only stores the location; the MOVEGR lookup is done only when the
            ' destination is scanned.
            If gintStatus = G_ENUM_STATUS.MOVE_FROM Then
                Return True
            End If

            'キー存在チェック
            If wfCheckExist() = False Then
                Return False
            End If

            Return True

        Catch ex As Exception
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            gintStatus = G_ENUM_STATUS.QUIT
            Close()
        End Try
        Return False

    End Function
    

#End Region

#Region " ｻﾌﾞ5  入力値項目チェック処理"


    ''' <summary>
    ''' Stores the 10 characters after the leading H as the source or the destination. For the
    ''' destination it returns False with SAME_MOVE when the value equals the stored source;
    ''' otherwise mintStatus is left for wfCheckExist to set. Exceptions are rethrown to
    ''' wfProcInput.
    ''' </summary>
    Private Function wfGetMoveParam(ByVal pstrInput As String) As Boolean
        gstrFuncName = "wsGetMoveParam"

        Try
            If gintStatus = G_ENUM_STATUS.MOVE_FROM Then
                ' Example: scanning H0123456789 stores 0123456789.
                gstructHtData.MoveFrom = pstrInput.Substring(1, 10)
                mintStatus = M_STATUS.DONE
            Else
                gstructHtData.MoveTo = pstrInput.Substring(1, 10)
                '前後の場所が同じ時の場合
                If gstructHtData.MoveFrom = gstructHtData.MoveTo Then
                    mintStatus = M_STATUS.SAME_MOVE
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            Throw ex

        End Try



    End Function
    Private Function wfCheckExist() As Boolean
        gstrFuncName = "wfCheckExist"

        Const LC_FILENAME = "TBLKEY"

        Dim Existflg As Boolean = False
        Dim strKey() As String
        Dim strKeyValue() As String
        Dim sqlStr As String
        Dim rec As Dictionary(Of String, String)

        Try
            '読込（（重複）キー存在確認）
            '---------------------------------
            '①キー設定
            wsSearchKey(strKey, strKeyValue)

            '---------------------------------

            '②Selectステートメント作成
            sqlStr = ""
            ' With source 0123456789 and destination 9876543210 the filter becomes MoveFrom =
            ' '0123456789' and MoveTo = '9876543210'; any single quote in a value is doubled.
            sqlStr = strKey(0) & " = '" & strKeyValue(0).Replace("'", "''") & "'"
            sqlStr = sqlStr & " and " & strKey(1) & " = '" & strKeyValue(1).Replace("'", "''") & "'"

            '③Read実行
            tmpStr = dbClient.Query("SELECT * FROM MOVEGR WHERE " & sqlStr)
            rec = New Dictionary(Of String, String)
            Dim valGr As String = ""
            Dim valBhk As String = ""
            ' Only the first matching row is used. A missing GrNo or BhkFrom column leaves its
            ' value empty, which pads to blanks; PadRight widens short values to 2 and 3
            ' characters but never truncates longer ones.
            If tmpStr.Count > 0 Then
                rec = tmpStr(0)
                Dim tmp As String = Nothing
                If rec.TryGetValue("GrNo", tmp) Then valGr = RTrim(tmp)
                If rec.TryGetValue("BhkFrom", tmp) Then valBhk = RTrim(tmp)

                '２１１　グループをセット
                gstructHtData.GrNo = valGr.ToString.PadRight(2)
                '２６６　場所ＢＨＫをセット
                gstructHtData.Bhk = valBhk.ToString.PadRight(3)

                Existflg = True

            End If



            ' Both outcomes return True so wsSetNextStatus acts on them: DONE advances to
            ' ITEM_FIRST, while NOTEXIST restarts at the source step.
            If Existflg Then
                mintStatus = M_STATUS.DONE
            Else
                ' レコードが存在しない場合
                mintStatus = M_STATUS.NOTEXIST
            End If

            Return True

        Catch ex As Exception
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString)
            MessageBox.Show(ex.Message, "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            gintStatus = G_ENUM_STATUS.QUIT
            Close()
        End Try
        Return False


    End Function

    ''' <summary>
    ''' Fills two parallel arrays of column names and values for wfCheckExist. ReDim(1) gives each
    ''' exactly indexes 0 and 1, and the values are right-padded with spaces to at least 10
    ''' characters.
    ''' </summary>
    Public Sub wsSearchKey(ByRef pstrKey() As String, ByRef pstrKeyValue() As String)
        gstrFuncName = "wsSearchKey"
        ReDim pstrKey(1)
        ReDim pstrKeyValue(1)

        pstrKey(0) = "MoveFrom"
        pstrKey(1) = "MoveTo"

        pstrKeyValue(0) = gstructHtData.MoveFrom.PadRight(10)
        pstrKeyValue(1) = gstructHtData.MoveTo.PadRight(10)
    End Sub

#End Region

    Private Sub frmPMMV1010_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' Debug is switched off before scanning is enabled, on the first activation only.
        If (scanHandler = False) Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub

    Private Sub frmPMMV1010_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub

#End Region

#End Region

End Class

' Runs the location-scan step of a handheld scanner screen. It shows the title and user name,
' listens for barcodes through the BtScanLib singleton, and closes with a result code in
' gintStatus. Each scan goes through fCheckCode and then fProcInput, which handles two control
' codes, checks for a nine-character code starting with T, finds the block in RL2RL with
' fProcSearch and then finds matching STOCK rows with fProcSearchItem. The two lookups share
' tmpStr and pass data forward through gstrctS3000, so fProcSearch must set CenterCode, Bhk and
' Location before fProcSearchItem builds its query. fProcInput records its outcome in
' mint3010status, and btScanLib_OnScan turns that into a beep and message or a close.
Option Explicit On

Imports KDHT3000.MainModule
Imports BtScan2


'''========================================================================
''' <summary>スクリーンID:3010 場所登録画面</summary>
''' <remarks></remarks>
'''========================================================================
Partial Public Class frm3010

#Region "@@@処理フラグ"
    ''' <summary>　バーコード設定用オブジェクト</summary> 
    ''' <remarks></remarks>
    Private scanLib As BtScanLib
    ''' <summary>処理フラグ（バーコード処理に使用）</summary>
    ''' <remarks></remarks>
    Private scanHandler As Boolean = False

    ''' <summary>処理ステータス</summary>
    ''' <remarks>0:画面初期表示、1:シャットダウン、2:前画面へ戻る、3:項目コードエラー、4:存在しない値、5:対象のアイテムが存在しない、6:完了</remarks>
    Enum M3010_STATUS
        INIT = 0
        SHUTDOWN = 1
        MENUBACK = 2
        NOTCODE = 3
        NOTEXIST = 4
        NOTITEM = 5
        DONE = 6
    End Enum

    ''' <summary>
    ''' Holds the rows of the latest dbClient.Query; fProcSearch and then fProcSearchItem each
    ''' overwrite it, so it only reflects the most recent lookup.
    ''' </summary>
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    ''' <summary>処理モード</summary>
    ''' <remarks></remarks>
    Public mint3010status As Integer

#End Region

#Region "@@@キー入力処理"
    ''' <summary>
    ''' キー入力処理
    ''' </summary>
    ''' <param name="sender">発生元のオブジェクト</param>
    ''' <param name="e">イベントの引数</param>
    ''' <remarks></remarks>
    Private Sub frm3010_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Keys are matched by the text of the KeyCode name, and F1 is accepted but does nothing.
        Select Case e.KeyCode.ToString
            Case "F1"
            Case "F2"
                ' The listener is only detached if Activated registered it, as scanHandler
                ' records; before that, scanLib has not yet been fetched.
                If scanHandler Then
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    scanHandler = False
                End If
                ' Status 4 is the same code set by a shutdown scan and by a load failure.
                gintStatus = 4
                Me.Close()
        End Select
    End Sub
#End Region

#Region "@@@画面初期処理"
    ''' <summary>
    ''' フォームのロード
    ''' フォーム初期表示処理
    ''' </summary>
    ''' <param name="sender">発生元のオブジェクト</param>
    ''' <param name="e">イベントの引数</param>
    ''' <remarks></remarks>
    Private Sub frm3010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'QVGA対応
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            ' A screen 240 pixels wide is treated as QVGA, and the form is rescaled before its
            ' labels are filled.
            Call resolution.VGAtoQVGA(Me)
        End If

        Try
            '処理モード
            mint3010status = M3010_STATUS.INIT

            '表示項目初期処理
            Call sDisp3010()

            ' sMain has no body, so after the labels are set the form simply waits for scans
            ' enabled in Activated.
            Call sMain()

        Catch ex As Exception
            ' A load failure is logged with the full exception text, and the form closes with
            ' status 4.
            gintStatus = 4
            Call sErrLog(gAppName, "frm3010_Load", ex.ToString)
            Me.Close()
            Exit Sub

        End Try
    End Sub

#End Region

#Region "@@@処理メイン"
    ''' <summary>
    ''' メイン処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub sMain()
    End Sub

#End Region

#Region "@@@表示項目設定"
    ''' <summary>
    ''' 初期情報を表示する
    ''' </summary>
    ''' <remarks>gstrctKDHTの各情報を表示する</remarks>
    Private Sub sDisp3010()

        ' The location label starts blank, and nothing in this form writes to it later.
        wfLocation.Text = ""
        wfTitle.Text = gstrctKDHT.strTitle 'TITLE
        wfName.Text = gstrctKDHT.strUserName 'Name

    End Sub
#End Region

#Region "@@@項目入力処理"
    ''' <summary>
    ''' 項目入力処理
    ''' </summary>
    ''' <param name="pstrInput">読み込んだバーコード</param>
    ''' <returns>0:正常、-1:エラー</returns>
    ''' <remarks></remarks>
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' Starts at -1 so that an exception caught below returns the error code; every handled
        ' outcome, including rejected input, returns 0 and reports through mint3010status instead.
        Dim lint3010Rtn As Integer = -1

        Try
            ' Control barcodes are checked before the format test because they do not start with
            ' T, and they are compared after trailing spaces are trimmed.
            If RTrim(pstrInput) = "OCMENUBACK" Then
                'オプションメニューバック
                mint3010status = M3010_STATUS.MENUBACK
                lint3010Rtn = 0
                Return lint3010Rtn

            ElseIf RTrim(pstrInput) = "OCSHUTDOWN" Then
                'シャットダウン
                mint3010status = M3010_STATUS.SHUTDOWN
                lint3010Rtn = 0
                Return lint3010Rtn

            End If

            '定番場所の場合"T"からはじまり9桁
            Select Case pstrInput.StartsWith("T")
                ' For example, "T12345678" passes both tests, while "T1234" or any code not
                ' starting with T gives NOTCODE; the length is taken untrimmed, so trailing spaces
                ' count.
                Case True
                    'バーコード文字数チェック
                    If pstrInput.Length <> 9 Then
                        mint3010status = M3010_STATUS.NOTCODE
                        lint3010Rtn = 0
                        Return lint3010Rtn
                    End If

                Case Else
                    mint3010status = M3010_STATUS.NOTCODE
                    lint3010Rtn = 0
                    Return lint3010Rtn

            End Select

            ' The item lookup reads what fProcSearch stored in gstrctS3000, so it only runs after
            ' fProcSearch returns 0. A 0 from the item lookup falls through both Selects to DONE.
            Select Case fProcSearch(pstrInput)
                Case 0
                    Select Case fProcSearchItem()
                        Case 0
                        Case -2
                            'アイテム情報なし
                            mint3010status = M3010_STATUS.NOTITEM
                            lint3010Rtn = 0
                            Return lint3010Rtn
                        Case -1
                            Return lint3010Rtn
                    End Select
                Case -2
                    '情報なし
                    mint3010status = M3010_STATUS.NOTEXIST
                    lint3010Rtn = 0
                    Return lint3010Rtn
                ' Database exceptions inside the lookups are not caught there, so they reach the
                ' Catch below and also produce -1.
                Case -1
                    Return lint3010Rtn
            End Select

            mint3010status = M3010_STATUS.DONE
            lint3010Rtn = 0

        Catch ex As Exception
            Call sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try

        Return lint3010Rtn
    End Function
#End Region

#Region "棚卸明細確認"
    ''' <summary>
    ''' 棚卸明細確認
    ''' </summary>
    ''' <param name="pstrInput"></param>
    ''' <returns>0:正常、-1:エラー、-2:情報なし</returns>
    ''' <remarks></remarks> 
    Private Function fProcSearch(ByVal pstrInput As String) As Integer
        ' Every return path sets 0 or -2; a failing query throws out to fProcInput instead.
        Dim l3010Rtn As Integer = -1
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strLocation As String


        Dim strFldName(2) As String
        Dim strFldData(2) As String
        Dim intFldCnt As Integer
        Dim fldCnt As Integer = 0

        Dim key1 As String
        Dim key2 As String

        ' The T is skipped, characters two to four form the block key, and the rest is the
        ' location, so "TABC12345" gives key1 "ABC" and strLocation "12345".
        key1 = pstrInput.Substring(1, 3)
        strLocation = pstrInput.Substring(4)

        key2 = ""
        ' Single quotes are doubled so the key stays a single SQL string literal.
        key2 = "Bhk = '" & key1.Replace("'", "''") & "'"

        ''DBから値を取得（Bhk＝場所2の上"3桁"）
        tmpStr = dbClient.Query("SELECT * FROM RL2RL WHERE " & key2)

        Dim data As New Dictionary(Of String, String)

        strCenterCode = ""
        strBhk = ""

        ''存在しないコードならエラー
        If tmpStr.Count > 0 Then
            ' Only the first returned row is used; any other rows with the same Bhk are ignored.
            data = tmpStr(0)
            Dim value As String = Nothing

            If data.TryGetValue("Bhk", value) Then
                strBhk = value
            End If

            If data.TryGetValue("CenterCode", value) Then
                strCenterCode = value
            End If

            ' These three values are what fProcSearchItem filters STOCK by. A missing column
            ' leaves its value empty instead of failing.
            gstrctS3000.strBhk = strBhk
            gstrctS3000.strCenterCode = strCenterCode
            gstrctS3000.strLocation = strLocation

        Else
            ' With no RL2RL row for the block, gstrctS3000 is left unchanged and fProcInput
            ' reports NOTEXIST.
            l3010Rtn = -2
            Return l3010Rtn
        End If
        
        l3010Rtn = 0
        Return l3010Rtn

    End Function
#End Region

#Region "アイテム情報確認"
    ''' <summary>
    ''' アイテム情報確認
    ''' </summary>
    ''' <returns>0:正常、-1:エラー、-2:情報なし</returns>
    ''' <remarks></remarks>
    Private Function fProcSearchItem() As Integer
        Dim l3010Rtn As Integer = -1
        Dim lngFnc As Long          '返送コード
        Dim lngCnt As Long          'ループカウンタ
        Dim lngCntnumber As Long    'アイテムカウンタ
        Dim lngCntItem As Long    'アイテムカウンタ
        Dim strItemCode As String
        Dim strItemCodeBk As String

        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strLocation As String
        Dim strItemid As String
        Dim strSerialNo As String
        Dim strZaikoStatus As String

        Dim strFldName(7) As String
        Dim strFldData(7) As String
        Dim intFldCnt As Integer
        Dim fldCnt As Integer
        Dim key As String

        ' Names and values are paired by index. PicsType is compared with the pack type in
        ' gstrctKDHT, and ItemCode and SerialNo are compared with 30 and 6 spaces.
        strFldName(0) = "PicsType"
        strFldData(0) = gstrctKDHT.strPackType
        strFldName(1) = "Cstmid"
        strFldData(1) = gstrctKDHT.strCstmid
        strFldName(2) = "CstmCode"
        strFldData(2) = gstrctKDHT.strCstmCode
        strFldName(3) = "CenterCode"
        strFldData(3) = gstrctS3000.strCenterCode
        strFldName(4) = "Bhk"
        strFldData(4) = gstrctS3000.strBhk
        strFldName(5) = "Location"
        strFldData(5) = gstrctS3000.strLocation
        strFldName(6) = "ItemCode"
        strFldData(6) = Space(30)
        strFldName(7) = "SerialNo"
        strFldData(7) = Space(6)

        'キー情報を編集
        key = ""
        ' Each condition is joined with "and" and has its quotes doubled, so only STOCK rows equal
        ' on all eight fields are returned.
        key = strFldName(0) & " = '" & Replace(strFldData(0), "'", "''") & "'"
        key = key & " and " & strFldName(1) & " = '" & Replace(strFldData(1), "'", "''") & "'"
        key = key & " and " & strFldName(2) & " = '" & Replace(strFldData(2), "'", "''") & "'"
        key = key & " and " & strFldName(3) & " = '" & Replace(strFldData(3), "'", "''") & "'"
        key = key & " and " & strFldName(4) & " = '" & Replace(strFldData(4), "'", "''") & "'"
        key = key & " and " & strFldName(5) & " = '" & Replace(strFldData(5), "'", "''") & "'"
        key = key & " and " & strFldName(6) & " = '" & Replace(strFldData(6), "'", "''") & "'"
        key = key & " and " & strFldName(7) & " = '" & Replace(strFldData(7), "'", "''") & "'"

        '棚卸データを読込み
        tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & key)

        Dim data As New Dictionary(Of String, String)

        strPicsType = ""
        strCstmid = ""
        strCenterCode = ""
        strBhk = ""
        strLocation = ""
        strZaikoStatus = ""

        strItemid = ""
        strItemCode = ""
        strSerialNo = ""

        ' rowIndex walks tmpStr from row 0, and the loop stops after the last row or at the first
        ' row whose keys differ from the search values.
        Dim rowIndex As Integer = 0
        If tmpStr.Count > 0 Then
            Do
                data = tmpStr(rowIndex)
                Dim value As String = Nothing

                ' A column missing from a row keeps the value from the previous row, because these
                ' variables are declared outside the loop.
                If data.TryGetValue("PicsType", value) Then
                    strPicsType = RTrim(value)
                End If

                If data.TryGetValue("Cstmid", value) Then
                    strCstmid = RTrim(value)
                End If


                If data.TryGetValue("CenterCode", value) Then
                    strCenterCode = RTrim(value)
                End If

                If data.TryGetValue("Bhk", value) Then
                    strBhk = RTrim(value)
                End If

                If data.TryGetValue("Location", value) Then
                    strLocation = RTrim(value)
                End If

                If data.TryGetValue("ZaikoStatus", value) Then
                    strZaikoStatus = RTrim(value)
                End If


                If data.TryGetValue("Itemid", value) Then
                    strItemid = RTrim(value)
                End If

                If data.TryGetValue("ItemCode", value) Then
                    strItemCode = RTrim(value)
                End If

                If data.TryGetValue("SerialNo", value) Then
                    strSerialNo = RTrim(value)
                End If


                ' Five keys are compared after trimming, while CstmCode, ItemCode and SerialNo are
                ' not checked again here. A mismatch ends the scan, so later rows are never read
                ' even if they match.
                If RTrim(gstrctKDHT.strPackType) = RTrim(strPicsType) _
                   And RTrim(gstrctKDHT.strCstmid) = RTrim(strCstmid) _
                   And RTrim(gstrctS3000.strCenterCode) = RTrim(strCenterCode) _
                   And RTrim(gstrctS3000.strBhk) = RTrim(strBhk) _
                   And RTrim(gstrctS3000.strLocation) = RTrim(strLocation) Then
                    '検索内容に一致する棚卸情報を参照
                    '既出の商品はカウントしない（在庫ステータスの条件）
                    If strZaikoStatus = "3" Or strZaikoStatus = "4" Or strZaikoStatus = "5" Then
                        ' ReDim Preserve sets the upper bound to the current count, so each kept
                        ' row adds one slot to the three parallel arrays and keeps earlier
                        ' entries.
                        ReDim Preserve gstrctS3000.strItemId(lngCntnumber)
                        ReDim Preserve gstrctS3000.strItemCode(lngCntnumber)
                        ReDim Preserve gstrctS3000.strSerial(lngCntnumber)


                        '商品情報一覧ItemIDを配列に格納
                        gstrctS3000.strItemId(lngCntnumber) = strItemid
                        '商品情報一覧ItemCodeを配列に格納
                        gstrctS3000.strItemCode(lngCntnumber) = strItemCode
                        '商品情報一覧シリアルナンバーを配列に格納
                        gstrctS3000.strSerial(lngCntnumber) = strSerialNo
                        '商品情報一覧カウンタアップ
                        lngCntnumber = lngCntnumber + 1
                        '商品情報一覧アイテムカウント
                        If strItemCode <> strItemCodeBk Then
                            strItemCodeBk = strItemCode
                            lngCntItem = lngCntItem + 1
                        End If
                    End If
                Else
                    Exit Do
                End If
                rowIndex += 1
                If tmpStr.Count = rowIndex Then
                    Exit Do
                End If
            Loop

            ' Matching rows that all have other statuses also give -2, and the arrays and counters
            ' in gstrctS3000 are then left as they were.
            If lngCntnumber = 0 Then
                '商品情報なし
                l3010Rtn = -2
            Else
                'Ｓ３０００ワークへアイテムカウンタ、カウンタを設定
                gstrctS3000.lngCntItem = lngCntItem
                gstrctS3000.lngCntnumber = lngCntnumber
                l3010Rtn = 0
            End If

        Else
            ' An empty STOCK result returns -2, so the caller shows NOTITEM.
            l3010Rtn = -2
            Return l3010Rtn
        End If

        Return l3010Rtn

    End Function
#End Region

#Region "Enter処理"
    Private Sub frm3010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' scanHandler prevents a second AddHandler each time the form is activated again, which
        ' would otherwise deliver every scan twice.
        If scanHandler = False Then
            'バーコードのイベントオプション設定ここから■■
            '   ※staticなBtScanLibクラスのgetInstance()メソッドを使用してシングルトンパターンの
            ' インスタンスを取得してください。privateなコンストラクタが呼び出し元から隠蔽されているため、
            ' 必ず、getInstanceメッソドを使用してインスタンスを生成してください。
            scanLib = BtScanLib.getInstance()
            'OnScanイベントに「作成したリスナークラス」を登録
            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan
            '２重登録を避けるフラグ
            scanHandler = True
            ' Debug設定
            scanLib.Debug = False
            ' The handler is attached before Enable, so the first barcode already reaches
            ' btScanLib_OnScan.
            scanLib.Enable()
        End If
    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim Pcode As String = result
        Dim intRet As Integer
        Dim intRtn As Integer

        'エラーチェック
        If fCheckCode(Pcode) = False Then
            '対象データ無し
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            'ﾒｯｾｰｼﾞ出力
            fFnc_WrpMsg("E", G_CONST_MID_E3E15, "ND", 1)

        Else
            ' Only codes that pass fCheckCode reach fProcInput; the E3E15 message is shown for
            ' both a fCheckCode rejection and a NOTCODE result.
            intRtn = fProcInput(Pcode)
            If intRtn = 0 Then

                ' Statuses that finish the screen close it with a gintStatus code (2 for INIT, 1
                ' for menu back, 3 for done, 4 for shutdown). Error statuses beep, show a message
                ' and leave the form open for the next scan.
                Select Case mint3010status
                    Case M3010_STATUS.INIT
                        RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                        scanLib.Disable()
                        gintStatus = 2

                        Me.Close()
                        Exit Sub

                    Case M3010_STATUS.SHUTDOWN
                        'シャットダウン
                        Call sFinishApp()
                        gintStatus = 4
                        Me.Close()
                        Exit Sub

                    Case M3010_STATUS.MENUBACK
                        'メニューへ戻る
                        RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                        scanLib.Disable()
                        gintStatus = 1

                        Me.Close()
                        Exit Sub

                    Case M3010_STATUS.NOTCODE
                        '項目コードエラー
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        'ﾒｯｾｰｼﾞ出力
                        fFnc_WrpMsg("E", G_CONST_MID_E3E15, "ND", 1)

                        Exit Sub

                    Case M3010_STATUS.NOTEXIST
                        '場所コードが存在しない
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        'ﾒｯｾｰｼﾞ出力
                        fFnc_WrpMsg("E", G_CONST_MID_E3E20, "ND", 1)

                        Exit Sub

                    Case M3010_STATUS.NOTITEM
                        'アイテムが存在しない
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        'ﾒｯｾｰｼﾞ出力
                        fFnc_WrpMsg("E", G_CONST_MID_E3E25, "ND", 1)

                        Exit Sub

                    Case M3010_STATUS.DONE
                        'OK
                        RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                        scanLib.Disable()
                        ' Closing with status 3 leaves the center code, block, location and item
                        ' arrays in gstrctS3000 as this scan set them.
                        gintStatus = 3

                        Me.Close()
                        Exit Sub
                End Select

            Else
                'データベースエラー
                MessageBox.Show("Push 1        to return", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If
    End Sub
#End Region

End Class

' Drives one scanner screen. The scan library delivers each barcode to btScanLib_OnScan, which
' checks it with fCheckCode, passes it to fProcInput to set mint1010status, and then acts on that
' status. It may redraw, beep and show an error while staying open, or release the scanner and
' close with a gintStatus value. Records held in gstrctS1000 are merged by key, with their
' quantities summed, and appended to a data file and a per-code transfer file under the FTP folder
' when an "OP" code arrives. The scanner is hooked once in Activated, and every F2 or scan-driven
' exit unhooks and disables it before closing.
Imports btLibDefNet
Imports btSysLibNet
Imports BtScan2


Partial Public Class frm1010

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'ｽｷｬﾝﾗｲﾌﾞﾗﾘの宣言
    Dim scanLib As BtScanLib

    'Scan Lib 初期化フラグ
    Dim scanHandler As Boolean = False

    '2010.6.14 GUP廃止対応
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    ''' <summary>
    ''' Result of the most recent scan. fProcInput writes it and btScanLib_OnScan reads it straight
    ''' after, so its value only matters between those two calls.
    ''' </summary>
    Public mint1010status As Integer
    ''' <summary>
    ''' INIT redraws the screen. SHUTDOWN, MENUBACK and DONE close the form with CLOSE, GOMENU and
    ''' GONEXT. NOTCODE, NOTPUT and NOTFILE beep NG, show an error and leave the form waiting for
    ''' the next scan.
    ''' </summary>
    Public Enum M1010_STATUS
        INIT = 0
        SHUTDOWN = 1
        MENUBACK = 2
        NOTCODE = 3
        NOTPUT = 4
        NOTFILE = 5
        DONE = 6
    End Enum


    '２）キースイッチング状態変化    
    Private Sub frm1010_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles Me.KeyDown
        ' Only F2 does anything. The other listed keys fall through with no effect.
        Select Case e.KeyCode.ToString()
            Case "F1"
            Case "F2"
                ' The handler is removed and the driver disabled before closing, so later scans
                ' are no longer routed into this closing form.
                RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                scanLib.Disable()
                gintStatus = M0000_STATUS.CLOSE
                '２）処理を終了する
                Me.Close()
                Exit Sub
            Case "F3"
            Case "F4"
            Case "F5"
            Case "F6"
            Case "F7"
            Case "F8"
        End Select
    End Sub

    '２）フォームロード
    Private Sub frm1010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load

        ' On a 240-pixel-wide screen the form is passed through VGAtoQVGA before the first
        ' display.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then

            VGAtoQVGA(Me)

        End If

        ' If the first display throws, the form logs the error, leaves gintStatus as CLOSE and
        ' closes itself.
        Try
            '   ２）変数を初期化 
            ' フォームロード変数初期化
            mint1010status = M1010_STATUS.INIT  '１）初期化処理に移管
            '   ４）画面初期表示
            sDisp1010()
            '   ５）メイン処理
            Call sMain()
        Catch ex As Exception
            '　５）処理異常 
            gintStatus = M0000_STATUS.CLOSE
            '　　　１）エラー内容を出力
            ' エラー内容を出力
            sErrLog(gAppName, "frm1010_Load", ex.ToString)
            '　　　２）アプリケーションを終了する
            Me.Close()
            Exit Sub
        End Try
    End Sub

    '画面スキャンイベント
    Private Sub btScanLib_OnScan(ByVal result As String)

        ' Codes that fail fCheckCode get the same NG beep and E1E15 message as NOTCODE. They never
        ' reach fProcInput, so no record, count or status changes.
        Dim strResult As String = result

        '正常なコードかチェック
        If fCheckCode(strResult) = False Then
            'Ngな場合
            '   Ｂ）ブザーOFF 
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            fFnc_WrpMsg("E", G_CONST_MID_E1E15, "ND", 1)
            Exit Sub
        Else
            '座ドック解除
        End If

        Dim intRest As Integer

        ' fProcInput returns 0 once it has chosen a status. It returns -1 when a file write failed
        ' or an exception was caught, and then only the DB Error box appears and mint1010status is
        ' not acted on.
        intRest = fProcInput(strResult)

        If intRest = 0 Then
            'fProcInput の返り値が0ならば
            'mint1010statusの値によって処理分岐
            '２）実行する処理のステータス値で処理を分岐する
            '   １）０：初期化 
            '   ４）４：担当者、ロケーションが入力される場合の処理
            '　　　　４）ロケーションのとき
            '               
            '           ２）ロケーションが有効
            '               合っているとき
            Select Case mint1010status
                ' INIT comes from an "OP" scan, so the redraw shows the rack total. After a
                ' successful flush that total has been reset to 0.
                Case M1010_STATUS.INIT
                    sDisp1010()
                ' sFinishApp runs before the scanner is released and the form closes.
                Case M1010_STATUS.SHUTDOWN
                    '２）シャットダウン操作の場合
                    '   １）他のステータスを終了
                    '   ２）アプリケーションを終了する
                    sFinishApp()
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = M0000_STATUS.CLOSE
                    Me.Close()
                    Exit Sub
                ' Only reachable with a zero rack total, because fProcInput turns the menu-back
                ' code into NOTPUT otherwise.
                Case M1010_STATUS.MENUBACK
                    '２）「一覧へ戻る」のバーコードの場合
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()

                    '   ３）メニューに戻る
                    gintStatus = M0000_STATUS.GOMENU

                    '   ４）処理を終了する
                    Me.Close()
                    Exit Sub
                Case M1010_STATUS.NOTCODE
                    '２）有効なコードではない場合
                    '   １）Ｂ）ブザーON
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    fFnc_WrpMsg("E", G_CONST_MID_E1E15, "ND", 1)
                    Exit Sub
                ' The menu-back code was scanned while gstrctS1000.lngCntRack was nonzero, so the
                ' unsent records must be flushed with an "OP" scan first.
                Case M1010_STATUS.NOTPUT
                    '２）実績の無い担当者が入力される場合
                    '   １）Ｂ）ブザーON
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    fFnc_WrpMsg("E", G_CONST_MID_E1E20, "ND", 1)
                    Exit Sub
                ' Follows a -2 result from sOutputLavel.
                Case M1010_STATUS.NOTFILE
                    '        　　　　　　２）実績の無い担当者が入力される場合
                    '                        1) Ｂ）ブザーON
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    fFnc_WrpMsg("E", G_CONST_MID_E1E35, "ND", 1)
                    Exit Sub
                ' A valid "T" code has stored strBhk and strLocation.
                Case M1010_STATUS.DONE

                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()

                    '２）方法の選択
                    '３）移動するフォームへ
                    gintStatus = M0000_STATUS.GONEXT
                    Me.Close()
                    Exit Sub
            End Select
        Else
            '　２）異常データ出力処理異常の場合
            '　　　１）アラートメッセージを出力し　処理を終了する
            MessageBox.Show(("Push 1        to return"), "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    Public Sub sMain()

    End Sub


    '	３．共通関数（名称未定）
    '３－１．画面表示      
    '２）ＤＢから取得する 
    '2012.09.05
    Private Sub sDisp1010()
        Dim strTotal As String
        ' The rack count is converted to text and right-aligned to 5 characters, so 42 shows as "
        ' 42". PadLeft never truncates, so a longer number shows in full.
        strTotal = gstrctS1000.lngCntRack

        wfTitle.Text = gstrctKDHT.strTitle
        wfPut.Text = strTotal.PadLeft(5)

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: the two control codes (compared after trimming trailing
    ''' spaces), then "T", then "OP". Anything else becomes NOTCODE.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim i As Integer
        ' Stays -1 only if an exception is caught here or the data or transfer file cannot be
        ' written. OnScan shows the DB Error box for any nonzero result.
        fProcInput = -1
        Dim lngChk As Integer
        Dim lngRtn As Integer
        Try
            'OCMENUBACK
            If RTrim(pstrInput) = "OCMENUBACK" Then
                ' A nonzero rack total blocks the return to the menu.
                If gstrctS1000.lngCntRack <> 0 Then
                    '２）合計数が　None0　の時
                    mint1010status = M1010_STATUS.NOTPUT
                    Return 0
                End If
                '一覧へ戻る
                mint1010status = M1010_STATUS.MENUBACK
                '２）有効な担当者
                Return 0
            End If
            'OCSHUTDOWN
            If RTrim(pstrInput) = "OCSHUTDOWN" Then
                mint1010status = M1010_STATUS.SHUTDOWN
                Return 0
            End If
            'データの種類を判断する
            '   ３）棚卸情報 
            If pstrInput.StartsWith("T") Then
                lngChk = pstrInput.Length
                ' A "T" code must be exactly 9 characters. For "T123ABCDE", strBhk becomes "123"
                ' and strLocation becomes "ABCDE". A length of 8 or 10 gives NOTCODE.
                If lngChk <> 9 Then
                    '   １）Ｔ情報ではない 
                    mint1010status = M1010_STATUS.NOTCODE
                    Return 0
                End If
                '２）Ｔ情報項目を退避
                gstrctS1000.strBhk = pstrInput.Substring(1, 3)
                gstrctS1000.strLocation = pstrInput.Substring(4)
                '   ２）タブレットへの出力が完了
                mint1010status = M1010_STATUS.DONE
                Return 0

            ElseIf pstrInput.StartsWith("OP") Then
                ' With a zero rack total this branch writes nothing.
                mint1010status = M1010_STATUS.INIT
                ' Records are appended to DATA\STOCK_ALLST.DAT first and then to the transfer
                ' file. The counts are cleared only when the needed writes succeed.
                If gstrctS1000.lngCntRack <> 0 Then
                    ' "OP999999999999" skips the folder check and the transfer file. It still
                    ' appends to the data file and clears the counts.
                    If pstrInput <> "OP999999999999" Then
                        ' The transfer file name is the scanned text after "OP" (Mid from position
                        ' 3) followed by strHdNo, plus ".DAT". For "OP123" with strHdNo "07" that
                        ' gives FTP\12307.DAT. A name that resolves outside the FTP folder gives
                        ' NOTCODE.
                        If Not fIsInFolder(fgetAppPath() + "FTP\", fgetAppPath() + "FTP\" + Mid(pstrInput, 3) + gstrctKDHT.strHdNo + ".DAT") Then
                            mint1010status = M1010_STATUS.NOTCODE
                            Return 0
                        End If
                    End If
                    '  ２）ファイルにデータを出力してから送信を行う
                    ' 1）ファイルにデータ出力
                    lngRtn = sOutputLavel(fgetAppPath() + "DATA\STOCK_ALLST.DAT")
                    '' １）データがない 
                    If lngRtn = -2 Then
                        mint1010status = M1010_STATUS.NOTFILE
                        Return 0
                    ElseIf lngRtn = -1 Then
                        '   ２）データが有る 
                        Exit Function
                    End If
                    ' The empty Then branch is how the special code avoids writing a transfer
                    ' file.
                    If pstrInput = "OP999999999999" Then
                    Else
                        ' A transfer file that cannot be written keeps the counts for a retry.
                        If Not sOutputHT(fgetAppPath() + "FTP\" + Mid(pstrInput, 3) + gstrctKDHT.strHdNo + ".DAT") Then
                            Exit Function
                        End If
                    End If
                    ' Reached only after the writes succeed. Clearing strRecord together with both
                    ' counters keeps the loops, which run to lngCnt - 1, from reading stale
                    ' entries.
                    gstrctS1000.lngCnt = 0
                    gstrctS1000.lngCntRack = 0
                    gstrctS1000.strRecord = Nothing
                End If
                Return 0
            Else
                'E) 処理未完
                ' １）データがない 
                mint1010status = M1010_STATUS.NOTCODE
                Return 0
            End If
        Catch ex As Exception
            '　　　１）エラー内容を出力
            ' エラー内容を出力
            sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Both paths get the platform separator and are resolved to full paths. A separator is
    ''' appended to the base so that a sibling such as "FTP2\x" does not pass as lying inside
    ''' "FTP\". The prefix comparison ignores case, and any exception from GetFullPath, such as from
    ''' invalid characters, yields False.
    ''' </summary>
    Private Function fIsInFolder(ByVal pstrBase As String, ByVal pstrPath As String) As Boolean
        Try
            Dim strBase As String = System.IO.Path.GetFullPath(pstrBase.Replace("\", System.IO.Path.DirectorySeparatorChar))
            If Not strBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                strBase = strBase + System.IO.Path.DirectorySeparatorChar
            End If
            Dim strFull As String = System.IO.Path.GetFullPath(pstrPath.Replace("\", System.IO.Path.DirectorySeparatorChar))
            Return strFull.StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends the first lngCnt records unchanged, one per line; the StreamWriter creates the file
    ''' if it is missing. It returns 0 on success. On an exception it shows a message and returns
    ''' -1, which makes fProcInput stop without clearing the counts.
    ''' </summary>
    Function sOutputLavel(ByVal pstrPath As String) As Integer
        sOutputLavel = -1
        Dim i As Integer
        Dim strData As String
        Dim strBuf As String
        Dim strCode As String
        Dim strQty As String
        Dim strDefDate As String
        Dim index As Integer

        Try
            Using sw As New System.IO.StreamWriter(pstrPath, True)

                For i = 0 To gstrctS1000.lngCnt - 1
                    strBuf = gstrctS1000.strRecord(i)
                    sw.WriteLine(strBuf)
                Next i

            End Using

            sOutputLavel = 0
        Catch ex As Exception
            MessageBox.Show("An error occurred while writing to the HTERRLOG.TXT file: " & ex.Message)
        End Try

    End Function

    'ファイル出力処理
    Function sOutputHT(ByVal pstrPath As String) As Boolean
        ' Returns True only after the Using block has closed the file. Any exception, including
        ' one from sItemCodeSimple, shows the message box and returns False.
        sOutputHT = False
        Dim i As Integer
        Dim strData As String
        Dim strCode As String
        Dim strBuf As String
        Dim strTmp As String
        Dim strBlank As String
        Dim strDefDate As String

        strTmp = Trim(pstrPath)
        If strTmp = "" Then
            strTmp = ""
        End If

        '数量の加算処理　棚番毎
        sQtySimple()

        Try
            Using outputFile = New System.IO.StreamWriter(pstrPath, True)
                'レコードの生成
                For i = 0 To gstrctS1000.lngCnt - 1
                    ' Blank entries are duplicates already removed by sQtySimple or by an earlier
                    ' sItemCodeSimple call.
                    If Not gstrctS1000.strRecord(i) = "" Then
                        '連続してあるコードのKEY部分に関して合算処理を行う
                        '連続してあるコードに関して合算を行う
                        strData = Mid(gstrctS1000.strRecord(i), 1, 45)
                        ' Besides returning the summed quantity, this blanks the matching records,
                        ' so later loop passes skip them. Each key is written once, at its first
                        ' occurrence.
                        strCode = sItemCodeSimple(i)
                        '   　３）各項目の設定
                        '       １）商品の略称
                        '       ２）コード
                        '       ３）数量
                        '       ５）機器番号
                        '       ６）担当者番号
                        strData = strData + strCode + gstrctKDHT.strUserNo
                        '       ８）日付
                        '           １）デフォルトにて、システム日付を使用する
                        'レコードのセット    
                        strDefDate = fgetDefaultDate("")
                        ' Each output line is the record's first 45 characters, then the summed
                        ' quantity, strUserNo, and the date from fgetDefaultDate.
                        strData = strData + strDefDate
                        outputFile.WriteLine(strData)
                    End If
                Next
            End Using
            sOutputHT = True
        Catch ex As Exception
            MessageBox.Show(("Push 1        to return"), "No Ini File", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' The key is characters 1–12 plus characters 14–54, leaving out character 13. For each
    ''' surviving record, every later record with an equal key is blanked. Because the key spans
    ''' positions 44–48, where the quantity is read, only records that also match there are dropped.
    ''' </summary>
    Public Sub sQtySimple()
        '連続してあるコードに関して合算を行う
        Dim strTmp As String = Nothing
        Dim Work() As String = Nothing
        ' ReDim to upper bound lngCnt gives lngCnt + 1 slots, one more than the loops use.
        ReDim Preserve Work(gstrctS1000.lngCnt)
        Dim i As Integer
        Dim intCnt As Integer
        '商品コードの略称を設定
        For i = 0 To gstrctS1000.lngCnt - 1
            ' Mid returns whatever text exists, so a record shorter than 14 characters contributes
            ' only its first part. An empty record yields an empty key and is skipped.
            Work(i) = Mid(gstrctS1000.strRecord(i), 1, 12)
            Work(i) = Work(i) + Mid(gstrctS1000.strRecord(i), 14, 41)
        Next
        For i = 0 To gstrctS1000.lngCnt - 1
            If Not Work(i) = "" Then
                For intCnt = i + 1 To gstrctS1000.lngCnt - 1
                    If Work(i) = Work(intCnt) Then
                        Work(intCnt) = ""
                        gstrctS1000.strRecord(intCnt) = ""
                    End If
                Next
            End If
        Next
    End Sub

    '商品コードに対して合算を行う
    Function sItemCodeSimple(ByVal i As Integer) As String
        ' Builds the key from characters 1–12 and 14–43, so quantities do not take part. Each
        ' other nonblank record with that key has its 5-character quantity at position 44 added to
        ' the total and is blanked. For example, own quantity 3 plus a later match of 5 passes 8
        ' to fstrZeroput with width 5.
        Dim intCnt As Integer = 0
        Dim intQt As Long = 0
        Dim intRt As Long
        Dim intTotal As Long = 0
        Dim strTmp As String = Nothing
        Dim Work() As String = Nothing
        ReDim Preserve Work(gstrctS1000.lngCnt)

        '   ２）チェック項目にて配列を作成
        '       ２）ワーク項目を作成する
        '商品コードの略称を設定
        strTmp = Mid(gstrctS1000.strRecord(i), 1, 12)
        strTmp = strTmp + Mid(gstrctS1000.strRecord(i), 14, 30)
        '３ 商品コード（前半）＋商品コード(中央)＋商品コード(後半)
        For intCnt = 0 To gstrctS1000.lngCnt - 1 Step 1
            If Not gstrctS1000.strRecord(intCnt) = "" Then
                Work(intCnt) = Mid(gstrctS1000.strRecord(intCnt), 1, 12)
                Work(intCnt) = Work(intCnt) + Mid(gstrctS1000.strRecord(intCnt), 14, 30)
            Else
                Work(intCnt) = ""
            End If
        Next
        For intCnt = 0 To gstrctS1000.lngCnt - 1 Step 1
            If Not Work(intCnt) = "" Then
                If Not i = intCnt Then
                    '４）処理
                    '   ４）上記にて設定されたワークで確認を行う
                    '       １）数量を合算する
                    If strTmp = Work(intCnt) Then
                        ' The Mid text is converted to Long, so a non-numeric quantity throws and
                        ' is caught by sOutputHT.
                        intQt = Mid(gstrctS1000.strRecord(intCnt), 44, 5)

                        '       ２）該当レコードを消去する
                        Work(intCnt) = ""
                        gstrctS1000.strRecord(intCnt) = ""
                        '       ３）上記処理を行った際、完了フラグを立てる
                        intTotal = intTotal + intQt
                    End If
                Else
                    ' The record's own quantity is added once, at the end, rather than inside the
                    ' loop.
                    intRt = Mid(gstrctS1000.strRecord(i), 44, 5)
                End If
            End If
        Next
        sItemCodeSimple = fstrZeroput(5, intTotal + intRt)
    End Function

    '2013.01.10 データバインド定義を作成する
    'データバインド作成
    Private Sub frm1010_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MyBase.Activated

        'スキャンライブラリの初期化
        'Scan Lib 初期化フラグ
        If scanHandler = False Then
            'ｽｷｬﾝﾗｲﾌﾞﾗﾘの初期化(ｼﾝｸﾞﾙﾄﾝﾊﾟﾀｰﾝ)
            scanLib = BtScanLib.getInstance()

            '１）初期化
            '現在のフォームにバーコードイベントを設定
            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan
            ' The flag keeps a reactivated form from adding the handler again, which would make
            ' each scan run btScanLib_OnScan once per added handler.
            scanHandler = True

            'ステータスフラグをoff
            scanLib.Debug = False
            'ドライバ有効
            scanLib.Enable()

        End If
    End Sub

End Class

' Drives a handheld scanner screen that takes item barcodes for one storage location and ends when
' that location's own barcode is scanned. The scanner is hooked up when the form is first
' activated. Each scan then goes through fCheckCode and fProcInput. fProcInput validates the code,
' records it in the shared gstrctS1000 structure, builds one record per accepted item, and sets
' mint1015status. btScanLib_OnScan reads mint1015status to choose the beep, message, label refresh
' or close. A matching location scan clears the per-location item list and closes the form with
' gintStatus 2; F2 closes it with gintStatus CLOSE.
Option Strict Off
Option Explicit On  'プロジェクトのプロパティで設定すること

Imports BtScan2

Public Class LocationScanForm

    ''' <summary>
    ''' 入荷画面(棚詰め画面) ステータス
    ''' </summary>
    ''' <remarks></remarks>
    Enum M1015_STATUS As Integer
        ''' <summary>
        ''' Set by fProcInput on every scan; INIT after an accepted item.
        ''' </summary>
        INIT = 0
        ''' <summary>
        ''' A scan whose prefix or length fits no accepted barcode form.
        ''' </summary>
        NOTCODE
        ''' <summary>
        ''' An item code already scanned for the current location.
        ''' </summary>
        DABULL
        ''' <summary>
        ''' A nine-character T code whose location part differs from gstrctS1000.strLocation.
        ''' </summary>
        NOTLOCA
        ''' <summary>
        ''' A T code that matches the current location and ends scanning there.
        ''' </summary>
        DONE
    End Enum

    Private scanLib As BtScanLib
    ''' <summary>
    ''' Set on the first Activated event so that later activations do not attach a second OnScan
    ''' handler or re-enable the scanner.
    ''' </summary>
    Private scanHandler As Boolean = False
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    ''' <summary>
    ''' Written by fProcInput and read right after it by btScanLib_OnScan, so it only carries
    ''' meaning for the scan just processed.
    ''' </summary>
    Public mint1015status As Integer
    '-----------------------------------------------------------------------
    'procedure Name : frm1015_KeyDown
    'Parameter      : sender, KeyEventArgs
    'Return value   : 
    'Explanation    : キー操作
    '-----------------------------------------------------------------------
    Private Sub frm1015_KeyDown(ByVal sender As System.Object, _
                            ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode.ToString()
            Case "F1"
            Case "F2"
                ' The handler is detached before the scanner is disabled and the form closed, so
                ' no scan event reaches a closing form.
                RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                scanLib.Disable()
                gintStatus = M0000_STATUS.CLOSE
                Me.Close()
            Case Else
        End Select

    End Sub

    '-----------------------------------------------------------------------                                             
    'procedure Name : frm1015_Load
    'Parameter      : sender, EventArgs
    'Return value   : 
    'Explanation    : 初期処理
    '-----------------------------------------------------------------------                                             
    Private Sub frm1015_Load(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles Me.Load
        ' A 240-pixel-wide primary screen gets the layout scaled by VGAtoQVGA before any label is
        ' filled.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            Call VGAtoQVGA(CType(Me, Windows.Forms.Control))
        End If

        ' Any exception during setup is logged, gintStatus is set to CLOSE and the form closes
        ' instead of staying open half-initialised.
        Try
            '状態初期化
            mint1015status = M1015_STATUS.INIT

            'ラベル初期表示
            sDisp1015()

            sMain()


        Catch oExcept As Exception
            gintStatus = M0000_STATUS.CLOSE           '処理結果
            Call sErrLog(gAppName, "frm1015_Load", oExcept.ToString())
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs once per scan, with the raw barcode text from the scanner library.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)

        Dim strBarCode As String
        Dim intRtn As Integer

  
        'ＣＨＥＣＫ用バーコードデータ作成
        strBarCode = result
        '入力したバーコード不正
        If fCheckCode(strBarCode) = False Then

            'データが異なる場合エラー音を鳴らす
            Call sBeepSound(modPublicHT.BEEP_TYPE.A, modPublicHT.BEEP_SELECTION.NG)
            ' A code rejected by fCheckCode never reaches fProcInput, so mint1015status still
            ' holds the value from the previous scan.
            Call fFnc_WrpMsg("E", G_CONST_MID_E1E25, "ND", 1)
            Exit Sub
        End If

        '入力スキャンデータ処理
        intRtn = fProcInput(strBarCode)

        '結果処理
        If intRtn = 0 Then

            '画面に正常結果表示
            Select Case mint1015status

                ' Only an accepted item redraws the labels; the error cases below beep and show
                ' their message but leave the display unchanged.
                Case M1015_STATUS.INIT
                    sDisp1015()

                Case M1015_STATUS.NOTCODE
                    Call sBeepSound(modPublicHT.BEEP_TYPE.A, modPublicHT.BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E1E25, "ND", 1)
                    Exit Sub

                Case M1015_STATUS.NOTLOCA
                    Call sBeepSound(modPublicHT.BEEP_TYPE.A, modPublicHT.BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E1E30, "ND", 1)
                    Exit Sub

                Case M1015_STATUS.DABULL
                    Call sBeepSound(modPublicHT.BEEP_TYPE.A, modPublicHT.BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E0230, "ND", 1)
                    Exit Sub

                Case M1015_STATUS.DONE
                    ' The item list is reset before the handler is removed; gstrctS1000.strRecord
                    ' and lngCnt are not touched there, so records survive for the caller.
                    fendLocation()

    
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan

                    scanLib.Disable()

                    gintStatus = 2
                    Me.Close()
            End Select

            

        Else
            ' fProcInput returns -1 only when an exception was caught and logged, or when a T
            ' code's location check returns a value other than 0 or -2.
            MessageBox.Show("Push 1        to return", "DB Error", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        End If


    End Sub


    Sub sMain()


    End Sub

    '-----------------------------------------------------------------------
    'procedure Name : sDisp1015
    'Parameter      : なし
    'Return value   : なし
    'Explanation    : ラベルを表示する。
    '-----------------------------------------------------------------------
    ''' <summary>
    ''' 1015 ラベル表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub sDisp1015()

        Dim strScanCnt As String

        ' With Option Strict Off the count is converted to text here, and the comparison with 0
        ' below converts it back implicitly.
        strScanCnt = gstrctS1000.lngCntItem 'SCAN数

        '**場所出し**
        '場所
        wfLocation.Text = fstrDivision(2, gstrctS1000.strLocation)

        ' No item scanned yet means no part number is shown. The stored item code is split by
        ' position: characters 1 to 10 are the part number, 11 to 12 the class and 13 the zone.
        If strScanCnt = 0 Then
            wfPart.Text = ""
        Else
            'PartNo
            wfPart.Text = fDispItemChg(DispItemChg.ToLorvitra, Mid(gstrctS1000.strItemCode, 1, 10))
        End If
        'CL
        ClassValue.Text = Mid(gstrctS1000.strItemCode, 11, 2)
        'Z
        ZoneValue.Text = Mid(gstrctS1000.strItemCode, 13, 1)

        '通番
        wfSerial.Text = gstrctS1000.strSerialNo
        'SCAN数（実数）
        wfPut.Text = strScanCnt.PadLeft(5)

    End Sub


    '-----------------------------------------------------------------------
    'procedure Name : fProcInput
    'Parameter      : スキャンバーコード文字列
    'Return value   : 処理結果（0:正常、-1:エラー）
    'Explanation    : スキャンバーコード内容をチェックする。
    '-----------------------------------------------------------------------
    Private Function fProcInput(ByVal pstrInput As String) As Integer

        ' At the start, strScanCode is grown to upper bound lngCntItem and strRecord to upper
        ' bound lngCnt. This leaves exactly one free slot for the item that may be accepted. Every
        ' rejection exits through BEGIN_FinErrEND with the return value set to 0 and a status, so
        ' only a caught exception leaves -1.
        Dim wintCnt As Integer      'データカウンタ
        Dim wstrSerialNo As String  '受入通番


        '戻り値初期化
        fProcInput = -1

        '明細数を増やす
        ReDim Preserve gstrctS1000.strScanCode(gstrctS1000.lngCntItem)
        '登録レコードを増やす
        ReDim Preserve gstrctS1000.strRecord(gstrctS1000.lngCnt)

        '以下スキャンバーコードでなかったらエラー
        Try

            '標準コードでチェック
            If pstrInput.StartsWith("P") OrElse pstrInput.StartsWith("Z") Then

                ' P       1 12345   1234-12-1234    99   1234567      250312
                ' Z       1 12345   1234-12-1234    99   123          250312

            ElseIf pstrInput.StartsWith("D") Then


            Else

                '場所バーコードの場合
                If pstrInput.StartsWith("T") Then

                    ' Only a nine-character T code is treated as a location scan; any other T code
                    ' length is reported as NOTCODE.
                    Select Case pstrInput.Length()
                        Case 9

                        Case Else
                            mint1015status = M1015_STATUS.NOTCODE
                            fProcInput = 0                             '処理は正常終了
                            GoTo BEGIN_FinErrEND
                    End Select

                    Dim wintRtn As Integer
                    ' fProcSearchLoca returns 0 on a match and -2 on a mismatch, which map to DONE
                    ' and NOTLOCA.
                    wintRtn = fProcSearchLoca(pstrInput)

                    If wintRtn = 0 Then
                        mint1015status = M1015_STATUS.DONE
                        fProcInput = 0                             '処理は正常終了
                        GoTo BEGIN_FinErrEND
                    End If

                    If wintRtn = -2 Then
                        mint1015status = M1015_STATUS.NOTLOCA
                        fProcInput = 0                             '処理は正常終了
                        GoTo BEGIN_FinErrEND
                    End If

                Else
                    ' Codes starting with anything other than P, Z, D or T are rejected here; P, Z
                    ' and D codes fall through to the length check.
                    mint1015status = M1015_STATUS.NOTCODE
                    fProcInput = 0                             '処理は正常終了
                End If

                GoTo BEGIN_FinErrEND
            End If

            'コードチェック
            Select Case pstrInput.Length()
                ' Only lengths 25 and 19 are accepted. 25 carries a six-character serial number
                ' after position 19, and 19 has none.
                Case 25, 19

                Case Else
                    mint1015status = M1015_STATUS.NOTCODE
                    fProcInput = 0                             '処理は正常終了
                    GoTo BEGIN_FinErrEND
            End Select


            '2重スキャン
            For wintCnt = 0 To gstrctS1000.lngCntItem
                ' The loop runs to lngCntItem inclusive, so it also compares against the
                ' still-empty slot added by ReDim. That slot never equals a real code.
                If gstrctS1000.strScanCode(wintCnt) = pstrInput Then
                    mint1015status = M1015_STATUS.DABULL
                    fProcInput = 0                             '処理は正常終了
                    GoTo BEGIN_FinErrEND

                End If
            Next wintCnt


            'Ｚの場合
            If pstrInput.Length = 19 Then
                ' A 19-character code has no serial field, so six spaces keep the record width the
                ' same as for a 25-character code.
                wstrSerialNo = Space(6)
                'Ｐ・ＤＮの場合
            ElseIf pstrInput.Length = 25 Then
                ' For a 25-character code, zero-based positions 19 to 24 hold the serial number.
                wstrSerialNo = pstrInput.Substring(19, 6)
            End If

            '商品IDを取得
            gstrctS1000.strItemID = pstrInput.Substring(0, 1)
            '品番を編集
            Dim strInputItem As String
            ' Zero-based position 0 is the item ID, positions 1 to 13 are the 13-character item
            ' number and positions 14 to 18 the 5-character quantity. For example, a 19-character
            ' code is fully consumed by these three fields.
            strInputItem = pstrInput.Substring(1, 13)
            '印字形式のパート番号
            gstrctS1000.strItemCode = fBackDispItem(strInputItem, True)
            '数量のセット
            gstrctS1000.strQty = pstrInput.Substring(14, 5)
            '受入通番のセット         
            gstrctS1000.strSerialNo = wstrSerialNo

            fProcInput = 0                             '処理は正常終了
            ' INIT tells the scan handler to redraw the labels with the values just stored.
            mint1015status = M1015_STATUS.INIT

            'スキャンバーコードを記録する
            gstrctS1000.strScanCode(gstrctS1000.lngCntItem) = pstrInput
            ' The code is stored before the count is raised, so it lands in the free slot prepared
            ' at the top.
            gstrctS1000.lngCntItem += 1
            '入荷データ（サーバに書き込むデータ）を書き込む
            Call fInputRecod()
            ' fInputRecod wrote the new record at index lngCnt before this increment. Its
            ' fixed-width layout uses PadRight, which widens short values but does not shorten
            ' long ones, so an oversized field shifts every later field.
            gstrctS1000.lngCnt += 1


        Catch oExcept As Exception
            ' After logging, the return value is still -1, which the scan handler reports with a
            ' message box.
            Call sErrLog(gAppName, "fProcInput", oExcept.ToString())

        End Try

' Every early exit jumps here, skipping the recording steps, so rejected scans leave the counters
' unchanged.
BEGIN_FinErrEND:

    End Function

    '-----------------------------------------------------------------------
    'procedure Name : fProcSearchLoca
    'Parameter      : スキャンバーコード文字列
    'Return value   : 成否
    'Explanation    : スキャンバーコードの場所は存在するか？
    '-----------------------------------------------------------------------
    Private Function fProcSearchLoca(ByVal pstrInput As String) As Integer

        ' Everything from zero-based position 4 onward is compared with the current location. For
        ' a nine-character code that is the last five characters.
        Dim wstrLocation As String

        '戻り値初期化
        fProcSearchLoca = -1

        'もう一度の場所
        wstrLocation = pstrInput.Substring(4)

        '場所が異なる
        If wstrLocation <> gstrctS1000.strLocation Then
            ' The function returns only 0 or -2 once this comparison is reached.
            fProcSearchLoca = -2
        Else
            '処理は成功
            fProcSearchLoca = 0
        End If

    End Function

    '-----------------------------------------------------------------------
    'procedure Name : fendLocation
    'Parameter      : なし
    'Return value   : なし
    'Explanation    : スキャン品番一覧のクリア
    '-----------------------------------------------------------------------
    Private Sub fendLocation()

        'スキャン品番一覧のクリア
        gstrctS1000.strScanCode = Nothing
        'スキャン品番数の戻り
        gstrctS1000.lngCntItem = 0
        'スキャン場所数を増やす
        gstrctS1000.lngCntRack += 1

        'パラーメータのクリア
        gstrctS1000.strItemID = ""
        ' Setting strScanCode to Nothing lets the next ReDim Preserve start a fresh array. The
        ' rack count grows by one per finished location, while strRecord and lngCnt keep
        ' accumulating.
        gstrctS1000.strItemCode = ""
        gstrctS1000.strSerialNo = ""

    End Sub

    '-----------------------------------------------------------------------
    'procedure Name : fInputRecod
    'Parameter      : なし
    'Return value   : なし
    'Explanation    : 入荷台帳に書き込む行を作る
    '-----------------------------------------------------------------------
    Private Sub fInputRecod()


        'レコードを結合する
        gstrctS1000.strRecord(gstrctS1000.lngCnt) = "T0" & _
                                                    gstrctS1000.strdata & _
                                                    gstrctS1000.strBhk.PadRight(3) & _
                                                    gstrctS1000.strLocation.PadRight(5) & _
                                                    gstrctS1000.strItemID.PadRight(1) & _
                                                    gstrctS1000.strItemCode.PadRight(30) & _
                                                    gstrctS1000.strQty.PadRight(5) & _
                                                    gstrctS1000.strSerialNo.PadRight(6) & _
                                                    gstrctKDHT.strUserNo.PadRight(6) & _
                                                    fgetDefaultDate("") & _
                                                    fgetDefaultTime("")

    End Sub

    ''' <summary>
    ''' Scanner setup is done here rather than in Load, guarded by scanHandler so it happens once
    ''' per form instance.
    ''' </summary>
    Private Sub frm1015_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If Me.scanHandler = False Then
            ' Obtain instance of scanner library
            scanLib = BtScanLib.getInstance

            ' Attach event handler
            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan
            Me.scanHandler = True

            ' Debug is switched off before Enable, so the library runs in its normal mode once
            ' scanning starts.
            scanLib.Debug = False

            ' Enable scanner library
            scanLib.Enable()

        End If

    End Sub

End Class

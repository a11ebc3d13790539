''' <summary>
''' Runs a packing-check screen on a handheld scanner. It shows the current carton and part, takes
''' tag barcodes from the BtScan2 scanner event, and checks each tag's item field against the
''' current part before appending it to a per-handheld scan log. Scanning is hooked up once in
''' Activated, and every path that closes the form first removes the OnScan handler and disables the
''' scanner. btScanLib_OnScan passes each scan to fProcInput, which records the outcome in
''' mint7027status; the handler then beeps, closes or waits according to that status. The shared
''' count gstrctOMData.intNumOfTagScanned goes up on a match, back down when logging fails, and
''' cannot pass the quantity looked up by the carton-location-item key, and closing sets gintStatus
''' to 9, 7 or 6 depending on the path.
''' </summary>
Public Class PackingScanForm
    Inherits System.Windows.Forms.Form

    Private btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Keeps Activated from adding the scan handler and enabling the scanner more than once, since
    ''' Activated fires again each time the form regains focus.
    ''' </summary>
    Private scanHandler As Boolean = False
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    Private Const CONST_PART_ID As String = "P"
    Private Const CONST_NEXTLOC As String = "OCNEXTLCTN"
    Private Const CONST_NOTPACK As String = "OCNOTPACK"
    Private Const CONST_ALLCANCEL As String = "OCALLCAN"
    Private Const CONST_ZEROOK As String = "OCZEROOK"
    Enum M7027_STATUS
        INIT = 0
        MENUBACK = 1
        NOTCD = 2
        NONG = 3
        QTYNG = 4
        LOCNG = 5
        DSCAN = 6
        SRLNG = 7
        SSTNG = 8
        NOTT = 9
        SEARCH = 10
        DONE = 11
        PRINT = 12
        RETRY = 13
        NOTPACK = 14
        ALLCANCEL = 15
        GHSCAN = 16
        ZEROOK = 17
        GHNOSCAN = 18
        GHOVRSCAN = 19
    End Enum
    ''' <summary>
    ''' Holds the outcome of the latest scan; fProcInput sets it and btScanLib_OnScan branches on it
    ''' right after fProcInput returns.
    ''' </summary>
    Public mint7027status As Integer

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' On a 240-pixel-wide screen the layout is scaled before the first display. Any exception from
    ''' the display or sMain is logged, not shown, so the form still opens.
    ''' </summary>
    Private Sub frm7027_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' QVGAへの対応 ---->>>>
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If
        ' QVGAへの対応 <<<<----

        Try
            mint7027status = M7027_STATUS.INIT
            Call sDisp7027()

            Call sMain() 'メインイベント
        Catch oExcept As Exception
            Call modPublic.sErrLog(gAppName, "", oExcept.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the labels from the shared carton and part structures. The quantity key is carton
    ''' number, location and right-trimmed item code, trimmed again as a whole. fProcInput builds
    ''' the same key, so the two must stay in step.
    ''' </summary>
    Private Sub sDisp7027()
        '************************************************
        'ディスプレイ処理（7027）
        '************************************************
        Dim strKey As String
        Dim intqty As Integer

        '「荷姿No表示」ワークにセット
        CartonNoLabel.Text = gstrctPPDisp.strCrtnNo

        '----------------------------------------------
        strKey = gstrctPPDisp.strCrtnNo & gstrctPPDispPart.strLocation & RTrim(gstrctPPDispPart.strItemInCode)
        '----------------------------------------------

        '品番情報表示
        LocationPart1Label.Text = gstrctPPDispPart.strLocation1
        LocationPart2Label.Text = gstrctPPDispPart.strLocation2
        wfPart.Text = gstrctPPDispPart.strPartNoDisp
        ClValueLabel.Text = gstrctPPDispPart.strCL
        ZValueLabel.Text = gstrctPPDispPart.strZ
        ' fGetQty with 1 fills wfQty1 and with 0 fills wfQty2. For example, carton "C1", location
        ' "L1 " and item "X  " give the key "C1L1 X": the space inside the location is kept, and
        ' only trailing spaces are dropped.
        wfQty1.Text = gstrctPPDisp.fGetQty(RTrim(strKey), 1)
        '取得数を合計バッファにセット
        intqty = gstrctPPDisp.fGetQty(RTrim(strKey), 0)
        ' This value is also the cap that fProcInput checks before counting a tag.
        wfQty2.Text = intqty
        'Scan数をワークにセット

        wfTagScn.Text = gstrctOMData.intNumOfTagScanned

        'User名をフィールドにセット
        wfName.Text = gstrctKDHT.strUserName
    End Sub

    ''' <summary>
    ''' Runs for each barcode read. Input that fails fCheckCode is dropped without a message. A
    ''' nonzero fProcInput result comes only from a logged exception and shows the generic error
    ''' dialog.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)
        '************************************************
        'スキャン入力処理（7027）
        '************************************************
        Dim strInput As String
        Dim intrtn As Integer

        strInput = result

        'マスタスキャン入力チェック
        If fCheckCode(strInput) = False Then
            Exit Sub
        End If

        'デコード処理呼び出し
        intrtn = fProcInput(strInput)

        If intrtn <> 0 Then
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        Else
            ' Only MENUBACK, NOTCD, DONE and GHOVRSCAN act here. GHSCAN, set when the log folder
            ' or write fails, needs nothing more because fProcInput has already shown the error
            ' and undone the count.
            Select Case mint7027status
                Case M7027_STATUS.MENUBACK
                    Exit Sub

                ' A part mismatch closes the screen with status 9, the same as a successful scan.
                ' Only the NG beep and the log line set it apart.
                Case M7027_STATUS.NOTCD '品番不一致
                    '----
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX7E96", "A***********************", strInput)

                    ' The handler is removed before the scanner is disabled and the form is
                    ' closed, so no later scan reaches a closed form.
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable() 'Scan不可の設定

                    gintStatus = 9
                    Me.Close()
                    Exit Sub

                ' A matched and logged tag also closes with status 9, so each successful scan
                ' leaves this screen. The count already includes that tag.
                Case M7027_STATUS.DONE
                    '----
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable() 'Scan不可の設定

                    gintStatus = 9
                    Me.Close()
                    Exit Sub

                ' An over-quantity scan only beeps. The form stays open with the scanner enabled,
                ' so the operator can still press Enter to finish.
                Case M7027_STATUS.GHOVRSCAN '振り分け数オーバー
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            End Select
        End If

    End Sub
    Public Sub sMain()
    End Sub

    ''' <summary>
    ''' Returns 0 whenever a status was decided and -1 only if an exception escaped. Match or
    ''' mismatch is carried in mint7027status, not in the return value. Only codes starting with A
    ''' or B are treated as tags; anything else is a mismatch.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        '****************************************************************
        'コード入力してデコード処理を行う
        '****************************************************************
        Dim iRtn As Integer
        Dim strSendData As String
        Dim strDplFile As String
        Dim lRet As Integer
        Dim strKey As String
        Dim intDSQty As Integer

        fProcInput = -1

        Try
            If pstrInput.StartsWith("A") = True Or _
               pstrInput.StartsWith("B") = True Then
                '------------------------------------------------------------------
                '工次スキャン
                '------------------------------------------------------------------

                '振り分け数ＮＧチェック

                '----------------------------------------------
                strKey = gstrctPPDisp.strCrtnNo & gstrctPPDispPart.strLocation & RTrim(gstrctPPDispPart.strItemInCode)
                '----------------------------------------------

                intDSQty = gstrctPPDisp.fGetQty(RTrim(strKey), 0)

                ' This check runs before the tag is read. With a quantity of 3 and 3 already
                ' scanned, a fourth tag becomes GHOVRSCAN without being counted or logged. A
                ' quantity of 0 refuses every tag.
                If gstrctOMData.intNumOfTagScanned >= intDSQty Then

                    mint7027status = M7027_STATUS.GHOVRSCAN    '振り分け数オーバー
                    fProcInput = 0
                    Exit Function

                End If

                ' Characters 1-6 pass through unchanged, characters 7-16 go through fBackDispItem,
                ' and everything from character 17 is appended. fReadGHyou checks this converted
                ' string, while the log receives the raw input.
                strSendData = Mid(pstrInput, 1, 6) + _
                                fBackDispItem(Mid(pstrInput, 7, 10), True) + _
                                Mid(pstrInput, 17)

                ' On a match fReadGHyou adds one to the scan count, so both failure paths below
                ' subtract 1 to undo it.
                iRtn = fReadGHyou(strSendData)

                If iRtn = 0 Then

                    'GHybrid出力ファイル作成
                    strDplFile = fgetAppPath() & "\DATA"
                    lRet = fMakeFolder(strDplFile, 0)
                    If lRet = -1 Then
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        gstrctOMData.intNumOfTagScanned = gstrctOMData.intNumOfTagScanned - 1
                        mint7027status = M7027_STATUS.GHSCAN
                        fProcInput = 0
                        Exit Function
                    End If
                    ' Each handheld has one log, named from strHdNo and appended to on every
                    ' successful scan.
                    strDplFile = strDplFile & "\" & gstrctKDHT.strHdNo & "SCAN.LOG"

                    ' The log line is the stored tag data followed by the scan with its leading A
                    ' or B removed.
                    If fSaveGHyou(strDplFile, gstrctOMData.strTagData & pstrInput.Substring(1)) = -1 Then
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        gstrctOMData.intNumOfTagScanned = gstrctOMData.intNumOfTagScanned - 1
                        mint7027status = M7027_STATUS.GHSCAN
                        fProcInput = 0
                        Exit Function
                    End If
                    mint7027status = M7027_STATUS.DONE
                    fProcInput = 0
                    Exit Function
                End If
                ' Reached when fReadGHyou finds no item match or an unknown prefix.
                mint7027status = M7027_STATUS.NOTCD   '品番不一致
                fProcInput = 0
                Exit Function
            Else
                mint7027status = M7027_STATUS.NOTCD  '品番不一致
                fProcInput = 0
            End If

        Catch oExcept As Exception
            Call sErrLog(gAppName, "fProcInput", oExcept.ToString)
        End Try
    End Function
    ''' <summary>
    ''' A tags take 10 characters from position 6 and B tags take 12. The current item code is
    ''' right-trimmed and cut to the same length. For example, item "ABC123" matches an A tag whose
    ''' characters 6-15 are "ABC123    " once that field is trimmed. A match adds one to the count
    ''' and returns 0; otherwise the result is -1. A string too short for Substring throws, is
    ''' logged and returns -1.
    ''' </summary>
    Private Function fReadGHyou(ByVal pstrInput As String) As Integer
        '***************************************************************************************
        'ＧＨ表内容チェック
        ' 戻り：０　一致
        '       -1　不一致・エラー
        '***************************************************************************************
        Dim strColl As String
        Dim strDisp As String
        Dim strTmp As String

        fReadGHyou = -1
        Try
            Select Case pstrInput.Substring(0, 1)
                Case "A" 'ノーマルラベル
                    strColl = pstrInput.Substring(1, 5)
                    strDisp = pstrInput.Substring(6, 10)
                    strTmp = Mid(RTrim(gstrctPPDispPart.strItemInCode), 1, 10)

                Case "B"
                    strColl = pstrInput.Substring(1, 5)
                    strDisp = pstrInput.Substring(6, 12)
                    strTmp = Mid(RTrim(gstrctPPDispPart.strItemInCode), 1, 12)

                Case Else
                    Exit Function
            End Select
            If RTrim(strDisp) = strTmp Then
                gstrctOMData.intNumOfTagScanned = gstrctOMData.intNumOfTagScanned + 1
                fReadGHyou = 0
                Exit Function
            Else
                Exit Function
            End If
        Catch oExcept As Exception
            Call sErrLog(gAppName, "fReadGHyou", oExcept.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Appends one line and creates the file if it does not exist. The Using block closes the
    ''' writer even if WriteLine throws. Returns 0 on success and -1 after logging an exception.
    ''' </summary>
    Private Function fSaveGHyou(ByVal pstrFilePath As String, ByVal pstrDat As String) As Integer
        '------------------------------------------------------------------
        'スキャンログファイル書込み
        '------------------------------------------------------------------
        fSaveGHyou = -1

        Try
            Using writer As New System.IO.StreamWriter(pstrFilePath, True)
                writer.WriteLine(pstrDat)
            End Using

            fSaveGHyou = 0

        Catch oExcept As Exception
            Call sErrLog(gAppName, "fSaveGHyou", oExcept.ToString)

        End Try
    End Function
    ''' <summary>
    ''' Keys are compared by name as strings. Enter does nothing until at least one tag has been
    ''' counted, and F1 has no action.
    ''' </summary>
    Private Sub frm7027_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim lRet As Integer
        Dim strSendData As String
        Dim strDplFile As String

        Select Case e.KeyCode.ToString
            Case Keys.Return.ToString()
                If gstrctOMData.intNumOfTagScanned = 0 Then
                    Exit Sub
                End If

                'Enter
                lRet = fSrchPackCP4Selvelin(2)

                ' fSrchPackCP4Selvelin(2) returning -2 closes with status 7 and 0 closes with
                ' status 6. Any other value shows an error and keeps the form open with the
                ' scanner still enabled.
                If lRet = -2 Then
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable() 'Scan不可の設定

                    gintStatus = 7
                    Me.Close()

                ElseIf lRet = 0 Then

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable() 'Scan不可の設定

                    gintStatus = 6        '棚表示
                    Me.Close()

                Else
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            Case "F1" 'Stop
            ' F2 works even with zero scans. It first writes only the stored tag data to the scan
            ' log, then runs the same search and closing logic as Enter. A failed folder or write
            ' stops it before the search.
            Case "F2" 'maint                  
                'GHybrid出力ファイル作成
                strDplFile = fgetAppPath() & "\DATA"
                lRet = fMakeFolder(strDplFile, 0)
                If lRet = -1 Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                strDplFile = strDplFile & "\" & gstrctKDHT.strHdNo & "SCAN.LOG"
                'パレット送信データファイル書込み
                strSendData = gstrctOMData.strTagData
                If fSaveGHyou(strDplFile, strSendData) = -1 Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                'Enter
                lRet = fSrchPackCP4Selvelin(2)

                If lRet = -2 Then
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable() 'Scan不可の設定

                    gintStatus = 7
                    Me.Close()

                ElseIf lRet = 0 Then

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable() 'Scan不可の設定

                    gintStatus = 6        '棚表示
                    Me.Close()

                Else
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Takes the shared scanner instance from getInstance and enables it once. scanHandler stays
    ''' True after a close removes the handler, so reactivating this same form instance does not
    ''' re-enable scanning.
    ''' </summary>
    Private Sub frm7027_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Not Me.scanHandler Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            Me.scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable() 'Scan可の設定
        End If
    End Sub
End Class

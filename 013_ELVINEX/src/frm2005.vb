''' <summary>
''' Registers which employee is using this terminal from a barcode scan. On activation the form
''' subscribes once to the BtScan2 scanner singleton. Each scan is first screened by fCheckCode;
''' fProcInput then classifies it, records the outcome in mint2005status and, for a known employee,
''' writes the user into gstrctKDHT and into this terminal's HTCTRL row. The scan handler then reads
''' mint2005status and either beeps and shows an error, or detaches from the scanner, sets
''' gintStatus and closes. F2 detaches and leaves with step 24.
''' </summary>
Public Class frm2005
    '処理内容　: 端末№登録	 
    'Private ベース変数
    Private btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' True while btScanLib_OnScan is attached to the scanner; it is checked on each activation so
    ''' the handler is added only once.
    ''' </summary>
    Private scanHandler As Boolean = False
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    ''' <summary>
    ''' Written by fProcInput and read right afterwards by the scan handler, so it describes only
    ''' the most recent scan; it is reset to INIT on each load.
    ''' </summary>
    Public mint2005status As Integer

    'Puclic 定数
    Public Enum M2005_STATUS
        INIT = 0        '初期値
        ''' <summary>
        ''' Values run in order from INIT = 0, so MENUBACK = 1 through DONE = 5.
        ''' </summary>
        MENUBACK        '左ｿﾌﾄｷｰ{ﾒﾆｭｰﾊﾞｯｸ}押下でExit
        NOTJ
        NOT7
        NOTEXIST
        DONE
    End Enum

#Region "メニュー起動時の処理"

    '*****************************************************************************************
    '　機能：　メニュー起動時の処理
    '　引数：　ByVal sender As System.Object, ByVal e As System.EventArgs
    '　備考：　なし
    '*****************************************************************************************
    Private Sub frm2005_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Screen.PrimaryScreen.Bounds.Width = 240 Then                     'DENSO QVGA 
            Call VGAtoQVGA(Me)
        End If

        Try
            mint2005status = M2005_STATUS.INIT

            Call sDisp2005()                                                    '画面初期化

            '------------ メインルーチン処理
            Call sMain()

        Catch ex As Exception
            Call sErrLog(gAppName, "frm2005_Load", ex.ToString)
        End Try

    End Sub
#End Region

#Region "画面初期化"

    '*****************************************************************************************
    '　機能:  画面初期化		 
    '　引数:  
    '　戻値:  なし
    '*****************************************************************************************
    Private Sub sDisp2005()
        wfName.Text = ""

    End Sub
#End Region

#Region "バーコードスキャン値取込み処理"

    '*****************************************************************************************
    '　機能:  バーコードスキャン値取込み処理		 
    '　引数:  msg As String	
    '　戻値:  なし
    '*****************************************************************************************

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim mintRet As Integer
        Dim strScan As String
        strScan = result

        ' Scans rejected by fCheckCode never reach fProcInput. They get an NG beep and message
        ' E2E05, the handler stays attached, and the next scan is processed normally.
        If fCheckCode(strScan) = False Then
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

            mintRet = fFnc_WrpMsg("E", G_CONST_MID_E2E05, "ND", 1)
            Exit Sub
        End If

        ' RTrim drops trailing spaces so padded scans still meet the length check; leading spaces
        ' are kept and would make the J test fail.
        mintRet = fProcInput(RTrim(strScan))
        ' A 0 means the scan was classified. A -1 comes only from an exception inside fProcInput
        ' and is reported as a DB error, with the form still scanning.
        If mintRet = 0 Then
            Select Case mint2005status
                Case M2005_STATUS.INIT

                    ' Detaching and disabling before Close stops this handler from running on
                    ' later scans.
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = 2
                    '画面を閉じる
                    Me.Close()

                Case M2005_STATUS.MENUBACK
                    ' The menu-back code skips registration; sFinishApp runs before step 24 is
                    ' chosen and the form closes.
                    sFinishApp()
                    gintStatus = 24
                    '画面を閉じる
                    Me.Close()

                ' NOT7 and NOTJ both show E2E05 but log the raw scan to different outputs under
                ' different ids, so the two cases stay distinct in the logs.
                Case M2005_STATUS.NOT7
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    'エラーログ出力
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E05", "J******", strScan)
                    mintRet = fFnc_WrpMsg("E", G_CONST_MID_E2E05, "ND", 1)
                Case M2005_STATUS.NOTJ
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    'エラーログ出力
                    sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR4E05", "J******", strScan)

                    mintRet = fFnc_WrpMsg("E", G_CONST_MID_E2E05, "ND", 1)
                Case M2005_STATUS.NOTEXIST
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    ' A well-formed code with no PICSUSER row gets its own message, E2E10.
                    mintRet = fFnc_WrpMsg("E", G_CONST_MID_E2E10, "ND", 1)
                Case M2005_STATUS.DONE
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = 2
                    '画面を閉じる
                    Me.Close()

            End Select
        Else
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

    End Sub
#End Region

#Region "メインルーチン"
    '*****************************************************************************************
    '　機能：　なし
    '　引数：　なし
    '　備考：　なし
    '*****************************************************************************************
    Public Sub sMain()

    End Sub
#End Region

#Region "入力文字列処理"
    '*****************************************************************************************
    '　機能：　入力処理制御
    '　引数：　ByVal pstrInput As String
    '　戻り値　：  Integer  0:正常終了
    '                    -1:異常終了
    '　処理　　：　データチェック
    '                        データ移送
    '　備考：　なし
    '*****************************************************************************************
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' Preset to -1 so that an exception, caught below, makes the function return failure.
        fProcInput = -1

        Dim mstrEmplcode As String                      '従業員コード
        Dim mintLen As Integer                          '取得文字列の長さ
        Dim strFields(0) As String
        Dim strValues(0) As String
        Try
            If pstrInput = "OCMENUBACK" Then
                mint2005status = M2005_STATUS.MENUBACK
                Return gGINT_NOMAL
            ElseIf pstrInput.StartsWith("J") Then
                mintLen = pstrInput.Length
                ' The code must be exactly 7 characters. For example, with J123456, Mid from
                ' position 2 gives the six-character code 123456.
                If mintLen = 7 Then

                    mstrEmplcode = Mid(pstrInput, 2)               '先頭字を取る	
                    Dim selQuery As String = ""
                    ' Single quotes are doubled before the value goes into the SQL text, so 12'456
                    ' becomes 12''456.
                    selQuery = "EmplCode = '" & Replace(mstrEmplcode, "'", "''") & "'"
                    tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & selQuery)
                    Dim recUser As New Dictionary(Of String, String)
                    Dim itemvalue As String
                    ' Only the first returned row is read, so when several rows share the code,
                    ' the first one wins.
                    If tmpStr.Count > 0 Then
                        recUser = tmpStr.Item(0)
                        itemvalue = Nothing
                        ' TryGetValue leaves the global untouched when a column is absent, so an
                        ' earlier user number or name would remain in gstrctKDHT.
                        If recUser.TryGetValue("EmplCode", itemvalue) Then
                            gstrctKDHT.strUserNo = itemvalue
                        End If
                        If recUser.TryGetValue("EmplName", itemvalue) Then
                            gstrctKDHT.strUserName = itemvalue
                        End If

                        strFields(0) = "HTNumber"
                        strValues(0) = gstrctKDHT.strHdNo
                        ' Sets EmplCode on the HTCTRL row whose HTNumber equals this terminal's
                        ' number. The row count lands in affected_rows without being checked, so
                        ' DONE follows even when no row matched.
                        affected_rows = dbClient.Execute("UPDATE HTCTRL SET EmplCode='" & Replace(gstrctKDHT.strUserNo, "'", "''") & "' WHERE " & _
                                                              strFields(0) & "='" & Replace(strValues(0), "'", "''") & "'")
                        fProcInput = gGINT_NOMAL
                        mint2005status = M2005_STATUS.DONE
                        Return gGINT_NOMAL
                    ElseIf tmpStr.Count = 0 Then
                        mint2005status = M2005_STATUS.NOTEXIST
                        Return gGINT_NOMAL
                    End If
                Else
                    mint2005status = M2005_STATUS.NOT7
                    Return gGINT_NOMAL
                End If
            Else
                mint2005status = M2005_STATUS.NOTJ
                Return gGINT_NOMAL
            End If

        Catch ex As Exception
            Call sErrLog(gAppName, "fProcInput", ex.ToString)

        End Try
    End Function
#End Region

#Region "処理_KeyPress"
    ''' <summary>
    ''' Activated fires each time the form regains focus; the scanHandler guard keeps a single
    ''' subscription so a scan is not handled twice.
    ''' </summary>
    Private Sub frm2005_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Not scanHandler Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True

            btScanLib.Debug = False
            btScanLib.Enable()
        End If

    End Sub
#End Region

#Region "処理_KeyPress"
    Private Sub frm2005_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim mstrKey As String                               '押されたキー

        mstrKey = e.KeyCode.ToString

        Select Case mstrKey
            Case "F1"                 'F1                    なし
            Case "F2"                 'F2                    CALNOREX-終了処理	 へ
                ' Detaches only if Activated attached the handler, keeping AddHandler and
                ' RemoveHandler paired; clearing scanHandler lets a later activation attach again.
                If scanHandler Then
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    scanHandler = False
                End If
                gintStatus = 24       'CALNOREX-終了処理	
                Me.Close()
        End Select
    End Sub
#End Region

End Class

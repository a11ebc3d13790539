' Reads an employee badge barcode with the handheld scanner, looks the code up in PICSUSER and
' records that employee against this handheld's row in HTCTRL. On activation the form subscribes
' btScanLib_OnScan to the shared scanner. Each scan then passes through fCheckCode and fProcInput.
' fProcInput sorts the input into mint6005status and does the database work, and the handler acts
' on that status right after the call. Every Close in this form is preceded by a gintStatus value:
' 2 after a successful login, 5 after the menu-back code or F2. Query rows from dbClient land in
' the shared tmpStr field.
Imports BTClientLib

Public Class ScanForm
#Region "変数定義"
    Dim btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Set on the first Activated so the scan handler is added only once, because Activated fires
    ''' again whenever the form regains focus, for example after the DB error MessageBox is
    ''' dismissed.
    ''' </summary>
    Dim scanHandler As Boolean = False
    ''' <summary>
    ''' Values follow declaration order, INIT 0 to DONE 5.
    ''' </summary>
    Public Enum M6005_STATUS
        INIT        '初期状態
        MENUBACK    'OCメニューバック
        NotJBarcode '"J"で始まらない
        NOT7        '7桁でない
        NOTEXIST    '従業員コードマスターになし
        DONE        '完了
    End Enum
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
    ''' <summary>
    ''' Holds an M6005_STATUS value as a plain Integer; fProcInput writes it and btScanLib_OnScan
    ''' reads it immediately afterwards, so it only describes the most recent scan that reached
    ''' fProcInput.
    ''' </summary>
    Public mint6005status As Integer 'M6005_STATUS
#End Region

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

#Region "フォームイベント"
    '***********************************************************************************
    '処理名 ： Form_Load
    '機能 ：  
    '返り値 ： 
    '機能説明 ： ロード時のアクション
    '***********************************************************************************
    Private Sub frm6005_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '2005/02/01 *** Start ***
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If
        '2005/02/01 *** End ***
        Try
            '初期表示
            mint6005status = M6005_STATUS.INIT
            ' Status starts at INIT before any scan arrives; sMain is empty, so loading ends here
            ' and the form waits for scanner events.
            sDisp6005()

            sMain()

        Catch Ex As Exception
        End Try

    End Sub

    '***********************************************************************************
    '処理名 ： sDisp6005
    '機能 ： 初期表示
    '返り値 ： 
    '機能説明 ：
    '***********************************************************************************
    Private Sub sDisp6005()
        wfName.Text = ""
    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim intRtn As Integer
        ' Input rejected by fCheckCode only beeps; fProcInput is not called and mint6005status
        ' keeps its value from the previous scan.
        If fCheckCode(result) = False Then
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
        Else
            '処理パターンに渡す
            intRtn = fProcInput(RTrim(result))
            ' A non-zero return only comes from an exception caught inside fProcInput; the scanner
            ' stays enabled so the user can scan again after the box.
            If intRtn <> 0 Then
                'DBエラー
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return
            Else
                'データが存在した場合はコードは返らない
                Select Case mint6005status
                    ' INIT gets the same treatment as DONE: release the scanner and close with
                    ' gintStatus 2.
                    Case M6005_STATUS.INIT
                        ' Unsubscribing and disabling before Close keeps later scans from reaching
                        ' a form that is being closed.
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()

                        gintStatus = 2
                        Me.Close()
                        Exit Sub

                    Case M6005_STATUS.MENUBACK
                        sFinishApp()
                        gintStatus = 5
                        Me.Close()
                        Exit Sub

                    ' The log gets the expected pattern "J******" and the untrimmed scan; for
                    ' example "J12345" (6 characters) or "J1234567" (8 characters) both end here.
                    Case M6005_STATUS.NOT7
                        'CALNOREX2E05 長さエラーログ
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E05", "J******", result)

                        Exit Sub
                    Case M6005_STATUS.NotJBarcode
                        'RALRINOR4E05　インターフェースエラーログ　
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR4E05", "J******", result)

                        Exit Sub
                    ' A well-formed code with no PICSUSER row only beeps, and the form stays open
                    ' for the next scan.
                    Case M6005_STATUS.NOTEXIST
                        '再入力
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        Exit Sub
                    Case M6005_STATUS.DONE
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()

                        gintStatus = 2
                        Me.Close()
                        Exit Sub

                End Select
            End If
        End If
    End Sub
#End Region

#Region "関数"

    '***********************************************************************************
    '処理名 ： sMain
    '機能 ： 
    '返り値 ： 
    '機能説明 ： 
    '***********************************************************************************
    Public Sub sMain()
    End Sub

    ''' <summary>
    ''' Returns 0 whenever it reaches a decision, rejected input included, and leaves that decision
    ''' in mint6005status. It returns -1 only when an exception is caught, for example if the HTCTRL
    ''' UPDATE throws after the user number and name were already copied into gstrctKDHT.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim intRtn As Integer
        Dim w_lenth As Integer
        Dim pstrEmplCode As String
        Dim pstrUpdColName(0) As String
        Dim pstrUpdData(0) As String
        intRtn = -1

        Try
            'OCメニューバックか？
            If pstrInput = "OCMENUBACK" Then  'バックボタン押下でOCメニューにもどる
                mint6005status = M6005_STATUS.MENUBACK
                intRtn = 0
                Exit Function
            Else
                ' StartsWith is case-sensitive here, so "j123456" is classed as NotJBarcode, not
                ' NOT7.
                If pstrInput.StartsWith("J") = True Then
                    '"J"で始まるデータの桁数は7桁か
                    w_lenth = pstrInput.Length

                    If w_lenth <> 7 Then
                        '2005/07/14
                        'Enter or waitの不具合を修正
                        mint6005status = M6005_STATUS.NOT7
                        intRtn = 0
                        Exit Function
                    End If

                Else
                    'Setting関数のIniファイル保存フォルダーチェックで呼ばれた時の対策
                    'エラーチェックは行っておきたい
                    '2005/07/14
                    'Enter or waitの不具合を修正
                    mint6005status = M6005_STATUS.NotJBarcode
                    intRtn = 0
                    Exit Function
                End If
            End If

            ' Mid from position 2 drops the leading "J": "J123456" becomes "123456", which is
            ' matched against EmplCode with single quotes doubled.
            pstrEmplCode = Mid(pstrInput, 2) 'Jが読み捨てられる

            Dim strCon As String

            strCon = ""
            strCon = "EmplCode = '" & Replace(pstrEmplCode, "'", "''") & "'"
            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & strCon)

            Dim tempData As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ' When several rows match, only the first is used.
            If tmpStr.Count > 0 Then
                tempData = tmpStr(0)

                Dim Str As String = Nothing
                ' A column missing from the row leaves the earlier gstrctKDHT value in place.
                If tempData.TryGetValue("EmplCode", Str) Then
                    gstrctKDHT.strUserNo = Str
                End If

                If tempData.TryGetValue("EmplName", Str) Then
                    gstrctKDHT.strUserName = Str
                End If

                pstrUpdColName(0) = "HTNumber"
                pstrUpdData(0) = gstrctKDHT.strHdNo

                ' Binds the employee to this handheld's HTCTRL row, keyed by gstrctKDHT.strHdNo,
                ' which StartupForm.fGetCountry takes from the command line.
                affected_rows = dbClient.Execute("UPDATE HTCTRL SET EmplCode='" & Replace(gstrctKDHT.strUserNo, "'", "''") & "' WHERE " & pstrUpdColName(0) & "='" & Replace(pstrUpdData(0), "'", "''") & "'")

                intRtn = 0
                mint6005status = M6005_STATUS.DONE
            ElseIf tmpStr.Count = 0 Then
                'MWA_RIR_USER RIRテーブルに存在しない場合
                mint6005status = M6005_STATUS.NOTEXIST
                intRtn = 0
                Exit Function
            Else
                ''DBエラー発生場所2
                Return intRtn
            End If

            intRtn = 0

        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try
        Return intRtn
    End Function

    Private Sub frm6005_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub

    Private Sub frm6005_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim Key As String = e.KeyCode.ToString
        Select Case Key
            ' F1 does nothing; F2 releases the scanner the same way a successful login does but
            ' closes with gintStatus 5.
            Case "F1"
            Case "F2"
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 5
                Me.Close()
            Case Else

        End Select

    End Sub
#End Region
End Class

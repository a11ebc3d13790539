' Shows a part's carton, locations, quantities and package counts from shared global structures,
' and reacts to barcode scans from the BtScan2 scanner singleton. The scanner is subscribed and
' enabled on the first Activated event. Each scan passes through fCheckCode and then fProcInput,
' which validates the code, asks fProcData4SRetry about the part and records the outcome in
' mint6015status. btScanLib_OnScan then either beeps, and for some outcomes logs a warning, while
' the form stays open, or it unsubscribes, disables the scanner and closes with gintStatus 3 or 4.
' F2 and a load failure both close the form with gintStatus 5.
Imports BtScan2
Public Class PackageDisplayForm
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
#End Region

#Region "Const"
    ''' <summary>
    ''' These values are stored as plain integers in mint6015status. In btScanLib_OnScan, INIT and
    ''' MENUBACK lead to no action, so the form just waits for the next scan.
    ''' </summary>
    Enum M6015_STATUS
        INIT = 0                 ''初期状態
        MENUBACK = 1            '取消
        NOTCD = 2               ''No Carton
        NOTEXIST = 3            ''存在しない部品のスキャン
        WSCAN = 4               ''梱包対象部品のスキャン
        DONE = 5                ''完了
        RETRY = 6               ''完了(残り５)
    End Enum
#End Region

#Region "Member"
    Private scanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Activated fires every time the form regains focus, so this flag ensures OnScan is subscribed
    ''' only once; otherwise each scan would be handled several times.
    ''' </summary>
    Private scanHandler As Boolean = False
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
    Public mint6015status As Integer
#End Region

    Private Sub frm6015_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode.ToString
            ''F1キーは動作無効
            Case "F1"     ''F1キーは動作無効にする
            Case "F2"     ''F2・・終了
                ' The handler is detached and the scanner disabled before closing, so later scans
                ' no longer reach this form.
                RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                scanLib.Disable()
                gintStatus = 5
                Me.Close()
        End Select
    End Sub

    Private Sub frm6015_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A primary screen 240 pixels wide gets its layout converted by resolution.VGAtoQVGA
        ' before any fields are filled.
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try
            mint6015status = M6015_STATUS.INIT      '初期状態

            Call sDisp6015()
            Call sMain()
        Catch ex As Exception
            gintStatus = 5
            sErrLog(gAppName, "frm6015_Load", ex.ToString)
            Me.Close()
        End Try
    End Sub


    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strScan As String = result
        Dim mintRC As Integer
        ''Bacodeチェック

        If fCheckCode(strScan) = False Then
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Exit Sub
        End If

        ' Trailing spaces are stripped, so the length checks in fProcInput see the trimmed code.
        mintRC = fProcInput(RTrim(strScan))
        If mintRC = 0 Then
            ' Only DONE and RETRY close the form; NOTCD, NOTEXIST and WSCAN give an NG beep and
            ' keep scanning, and only the first two also write a warning log.
            Select Case mint6015status
                Case M6015_STATUS.INIT      ' 0:初期状態
                Case M6015_STATUS.MENUBACK      ''取消
                Case M6015_STATUS.NOTCD      ''Carton外のScan
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX6E30", "P*************************", strScan)     ''Warning
                Case M6015_STATUS.NOTEXIST      ''存在しない部品のScan
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX6E35", "P*************************", strScan)     ''Warning
                Case M6015_STATUS.WSCAN      ''最後でないpkgのScan
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                Case M6015_STATUS.DONE
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 3
                    Me.Close()
                Case M6015_STATUS.RETRY
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 4
                    Me.Close()
            End Select
        Else
            ' fProcInput returned -1, meaning a database or processing error; mint6015status is
            ' left as it was and the form stays open.
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
    End Sub

    '************************
#Region "Function&Proc"

    ''--------------------------------
    Public Sub sMain()
    End Sub

    ''--------------------------------
    Private Sub sDisp6015()
        ''部品の数量
        ''Carton
        wfCrtnFrom.Text = gstrctPPDisp.strCrtnFrom

        ' When bDisp is False, the fields are blanked once and the flag is set back to True.
        ' fProcInput clears this flag on every rejected scan.
        If gstrctPPDispPart.bDisp = True Then
            wfLctn1.Text = gstrctPPDispPart.strLocation1
            wfLctn2.Text = gstrctPPDispPart.strLocation2
            wfQty1.Text = CStr(gstrctPPDisp.fGetQty(gstrctPPDispPart.strItemInCode, 1))
            wfQty2.Text = CStr(gstrctPPDisp.fGetQty(gstrctPPDispPart.strItemInCode, 0))
            wfPart.Text = gstrctPPDispPart.strPartNoDisp
            wfCL.Text = gstrctPPDispPart.strCL
            wfZ.Text = gstrctPPDispPart.strZ
            wfPkg1.Text = CStr(gstrctPPDisp.fGetPkg(gstrctPPDispPart.strItemInCode, 1))
            wfPkg2.Text = CStr(gstrctPPDisp.fGetPkg(gstrctPPDispPart.strItemInCode, 0))
        Else
            wfLctn1.Text = " "
            wfLctn2.Text = " "
            wfQty1.Text = " "
            wfQty2.Text = " "
            wfPart.Text = " "
            wfCL.Text = " "
            wfZ.Text = " "
            wfPkg1.Text = " "
            wfPkg2.Text = " "
            gstrctPPDispPart.bDisp = True
        End If

        ''Carton
        wfCrtnFrom.Text = gstrctPPDisp.strCrtnFrom

        ''user Name設定
        wfName.Text = gstrctKDHT.strUserName
    End Sub

    ''--------------------------------
    ''機能：Inputされたデータを処理する
    ''引数：pstrInputScan data
    ''戻値：1) Return Code  = 0：正常に処理された
    ''            Integer = -1:エラー
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim strTmpArray(2) As String
        Dim strAryUpdate(2) As String
        Dim intRC As Integer
        Dim strmem As String
        Dim intNumOfScanned As Integer
        ' Starts as -1 so that an early Exit Function or a caught exception reports an error to
        ' the caller.
        fProcInput = -1
        Try
            ' The menu-back code is reported as NOTCD, so it beeps and logs CALNOREX6E30 like an
            ' off-carton scan rather than closing.
            If RTrim(pstrInput) = "OCMENUBACK" Then
                mint6015status = M6015_STATUS.NOTCD
                fProcInput = 0
                Exit Function
            End If

            ' Only codes starting with "P" and exactly 19 or 25 characters long are processed;
            ' anything else becomes NOTCD.
            If pstrInput.StartsWith("P") Then
                If (pstrInput.Length = 19 Or pstrInput.Length = 25) Then
                    'エラー無し
                Else
                    gstrctPPDispPart.bDisp = False
                    mint6015status = M6015_STATUS.NOTCD
                    fProcInput = 0
                    Exit Function
                End If
            Else
                gstrctPPDispPart.bDisp = False
                mint6015status = M6015_STATUS.NOTCD
                fProcInput = 0
                Exit Function
            End If

            ''------------------------------------------------------------------------------
            strmem = Mid$(pstrInput, 1, 1) + fBackDispItem(Mid$(pstrInput, 2, 10), True) + Mid$(pstrInput, 12)

            ''存在しない部品が打ち込まれたことのチェック

            intRC = CInt(fProcData4SRetry(strmem, intNumOfScanned))
            ' strmem, built above, keeps the leading "P", replaces characters 2–11 with
            ' fBackDispItem's result, and appends everything from character 12 on (8 characters
            ' for a 19-character code, 14 for a 25-character one). A result of -1 leaves
            ' fProcInput at -1, -2 means the part does not exist, -3 maps to WSCAN, and any other
            ' value fills intNumOfScanned.
            If intRC = -1 Then Exit Function
            If intRC = -2 Then
                gstrctPPDispPart.bDisp = False
                mint6015status = M6015_STATUS.NOTEXIST
                fProcInput = 0
                Exit Function
            End If

            If intRC = -3 Then
                gstrctPPDispPart.bDisp = False
                mint6015status = M6015_STATUS.WSCAN
                fProcInput = 0
                Exit Function
            End If

            ' The count is saved into the shared structure before the remaining count is checked,
            ' so other code sees the updated number.
            gstrctPPDisp.intNumOfScanned = intNumOfScanned
            ''------------------------------------------------------------------------------
            ''Partが残り5箇所でView Modeに切り替える
            If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned < 6 Then
                ' fProcData4SRetry2 runs only in the RETRY branch; if it fails, the status is not
                ' changed and -1 is returned.
                intRC = CInt(fProcData4SRetry2("NOUPDATE", intNumOfScanned))
                If intRC = -1 Then Exit Function
                mint6015status = M6015_STATUS.RETRY
            Else
                mint6015status = M6015_STATUS.DONE
            End If
            fProcInput = 0
            Exit Function
        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)
            Exit Function
        End Try
    End Function

#End Region

    Private Sub frm6015_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' This block runs on the first activation only. It takes the shared scanner instance,
        ' wires up the handler, and enables scanning with debug output turned off.
        If Not scanHandler Then
            scanLib = BtScan2.BtScanLib.getInstance
            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True

            scanLib.Debug = False
            scanLib.Enable()
        End If
    End Sub
End Class

''' <summary>
''' Shows the current case's line, sequence, labels, case number, scan count and user name, taken
''' from shared global structures, then waits for barcode scans. Load fills the labels and runs
''' sMain. Scanning starts only on the first Activated event, which gets the shared scanner
''' instance, attaches btScanLib_OnScan and enables it. Each scan is checked by fCheckCode and
''' classified by fProcInput into mint1017status; OnScan then sets gintStatus from that value and
''' closes the form. The F2 key and errors during load also close the form, with gintStatus set to
''' 29.
''' </summary>
Public Class CaseInfoForm

#Region " Declare "


#Region "画面処理定数定義"
    Enum M1017_STATUS
        INIT = 0        '初期化
        MENUBACK        '画面終了(メニュー戻り)
        SHUTDOWN        'シャットダウン実行
        NoCd            '伝票NO未入力
        DONE            '貼付け完了
    End Enum


    '#########################################################
    Dim btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Set once the scan handler is attached so that later Activated events do not attach it again
    ''' and make each scan run twice.
    ''' </summary>
    Dim scanHandler As Boolean = False
    '#########################################################

    Private tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer


#End Region

#Region "外部プロパティ"

    ''' <summary>
    ''' Holds an M1017_STATUS value stored as Integer: INIT on load, then the classification of the
    ''' latest accepted scan.
    ''' </summary>
    Public mint1017status As Integer

#End Region

#End Region

#Region "イベントプロシージャ"

    Private Sub frm1017_KeyDown(ByVal sender As Object, _
    ByVal e As KeyEventArgs) Handles Me.KeyDown
        Dim strKeyName As String    'キー名称

        ' キー名称を取得
        strKeyName = e.KeyCode.ToString

        Select Case strKeyName

            Case "Return"

                ' [0]キー押下

            Case "F1"

                ' [1]キー押下

            Case "F2"

                ' [2]キー押下
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                ' The handler is detached before the scanner is disabled and the form closed, so a
                ' late scan cannot reach a closing form.
                btScanLib.Disable()
                gintStatus = 29         'メニューモード
                Me.Close()

        End Select
    End Sub

    ''' <summary>
    ''' 画面起動時に実行する処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frm1017_Load( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) _
            Handles MyBase.Load


        ' A 240-pixel-wide primary screen is taken as QVGA, and the layout is scaled down before
        ' any labels are filled.
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            Call VGAtoQVGA(Me)
        End If

        Dim intRetCode As Integer = 0

        Try
            mint1017status = M1017_STATUS.INIT
            sDisp1017()
            sMain()

        Catch ex As Exception
            ' Any exception from display or sMain leaves gintStatus at 29 and closes the form
            ' after logging.
            gintStatus = 29 'システムエラー
            sErrLog(gAppName, "frm1017_Load", ex.ToString)
            Me.Close()

        End Try


    End Sub

#End Region

#Region "画面項目制御関係"

    ''' <summary>
    ''' 画面表示用データのセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub sDisp1017()
        wfLine.Text = gstrctAlratraCase.Line
        wfLine2.Text = gstrctAlratraCase.KasoLine
        ' The round trip through CInt drops formatting, so "007" shows as "7"; a non-numeric value
        ' throws, and Load's Catch handles it.
        wfSeq.Text = CStr(CInt(gstrctAlratraCase.PackSeq))
        MscLabel.Text = gstrctAlratraCase.Msc_Disp
        PntLabel.Text = gstrctAlratraCase.Pnt
        TrmLabel.Text = gstrctAlratraCase.Trm
        wfCaseNo.Text = gstrctAlratraCase.CaseNo
        wfCntOfCase.Text = CStr(gstrctPLDispHead.intNumOfScan)

        Me.wfName.Text = gstrctKDHT.strUserName

    End Sub

#End Region

#Region "読取り分岐処理"

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim intRet As Integer
        Dim strInput As String

        strInput = result

        ' A rejected code only beeps; the status and the form stay unchanged.
        If fCheckCode(strInput) = False Then
            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
        Else
            intRet = fProcInput(RTrim(strInput))
            If intRet = 0 Then
                Select Case mint1017status
                    Case M1017_STATUS.INIT
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 4
                        Me.Close()
                    Case M1017_STATUS.MENUBACK
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 3
                        Me.Close()
                    Case M1017_STATUS.SHUTDOWN
                        Call sFinishApp()
                        gintStatus = 29
                        Me.Close()
                    ' A scan that is not a control code changes nothing here, so the form stays
                    ' open for the next scan.
                    Case M1017_STATUS.NoCd
                End Select

            Else
                ' Reached only when fProcInput returns -1, which happens only when it caught an
                ' exception.
                MessageBox.Show( _
                    "    Push 1", _
                    "DB Error", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Warning, _
                    MessageBoxDefaultButton.Button1)

            End If
        End If

    End Sub

#End Region

#Region "伝票貼付処理"

    ''' <summary>
    ''' 出荷伝貼付処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub sMain()

    End Sub

#End Region

#Region "ファンクション処理"

    ''' <summary>
    ''' 入力情報の処理内容を判定する
    ''' </summary>
    ''' <param name="pstrInput"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fProcInput(ByVal pstrInput As String) As Integer

        Dim intRet As Integer = -1

        Try

            ' The input arrives right-trimmed, so "OCMENUBACK  " still matches, but leading spaces
            ' do not.
            If pstrInput = "OCMENUBACK" Then
                'メニュー戻り
                mint1017status = M1017_STATUS.MENUBACK
                intRet = 0
                ' Exit Try skips to Return with 0.
                Exit Try

            ElseIf pstrInput = "OCSHUTDOWN" Then
                'シャットコード読込
                mint1017status = M1017_STATUS.SHUTDOWN
                intRet = 0
                Exit Try
            Else
                ' Every other input, including an empty one, becomes NoCd and counts as success.
                mint1017status = M1017_STATUS.NoCd
                intRet = 0
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)

        End Try

        Return intRet

    End Function

#End Region

    Private Sub frm1017_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Activated fires on every return to the form; the flag limits setup to the first time.
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub
End Class

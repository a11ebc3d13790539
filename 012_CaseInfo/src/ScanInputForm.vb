''' <summary>
''' Handles barcode scans on a form: once activated it subscribes to the shared BtScanLib scanner,
''' and each scan passes through fCheckCode and then fProcInput, which classifies the input and sets
''' mint1050status. btScanLib_OnScan then reacts to that status. NOTCD gives an NG beep and a log
''' entry, DONE unsubscribes, disables the scanner, sets gintStatus to 23, resets the display
''' structures and closes the form, and INIT does nothing. F2 also unsubscribes and disables the
''' scanner before closing, so the handler added in Activated is removed on both of these exit
''' paths.
''' </summary>
Public Class ScanInputForm
    '===================================================
    '   ステータス定数
    '===================================================
    Enum M1050_STATUS
        INIT = 0            'ステータス：初期化
        MENUBACK            'ステータス：メニュー遷移
        NOTCD
        DONE
    End Enum

    '===================================================
    '   メンバー変数
    '===================================================
    Dim btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Guards Activated so the OnScan handler is attached and the scanner enabled only on the first
    ''' activation; without it each reactivation would add another handler and every scan would be
    ''' processed more than once.
    ''' </summary>
    Dim scanHandler As Boolean = False
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    ''' <summary>
    ''' Holds the result of the latest fProcInput call as an M1050_STATUS value, read by
    ''' btScanLib_OnScan right after that call returns.
    ''' </summary>
    Public mint1050status As Integer
    '===================================
    ' キーダウン処理
    '===================================
    Private Sub frm1050_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The key is matched by the name of its Keys value, e.g. Keys.F2 gives "F2"; Return and F1
        ' are accepted but do nothing.
        Dim entkey As String = e.KeyCode.ToString
        Select Case entkey
            Case "Return"               'ENTER
            Case "F1"
            Case "F2"               '関数終了
                gintStatus = 29     '障害メニュー
                ' The handler is detached and the scanner disabled before closing, so no further
                ' scan is delivered to this form.
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                Me.Close()               '関数終了
            Case Else
        End Select
    End Sub

    '===================================
    ' 画面LOAD処理
    '===================================
    Private Sub frm1050_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A primary screen 240 pixels wide makes resolution.VGAtoQVGA adjust this form before
        ' anything is shown.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try
            '初期化処理
            mint1050status = M1050_STATUS.INIT

            '画面表示
            Call sDisp1050()

            '処理実行
            Call sMain()

        Catch ex As Exception
            gintStatus = 29             '障害メニュー
            sErrLog(gAppName, "frm1050_Load", ex.ToString)
            Me.Close()
        End Try
    End Sub

    '=================================
    ' 画面初期表示
    '=================================
    Private Sub sDisp1050()
        '利用者名
        Me.wfName.Text = gstrctKDHT.strUserName


    End Sub


    ' 読取の処理を行います.
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim code As String = result
        Dim ret As Integer
        ' Codes rejected by fCheckCode are ignored silently. Trailing spaces are trimmed for
        ' processing, but the NOTCD log entry records the untrimmed code.
        If (fCheckCode(code) = True) Then
            '読み込まれたバーコードを処理します.
            ret = fProcInput(RTrim(code))
            ' Zero means the input was classified and the status decides the reaction. -1, from a
            ' failed fSetPlan or an exception in fProcInput, shows the DB Error box and leaves the
            ' status as set.
            If ret = 0 Then
                Select Case mint1050status
                    Case M1050_STATUS.INIT
                    Case M1050_STATUS.NOTCD
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        sOutputLog(gstrctPicsIni.strOutput_KDPL, "KDPL1E50", "OP************", code)
                    Case M1050_STATUS.DONE
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 23
                        gstrctPLDispHead.initialize()
                        gstrctPLDispData.initialize()
                        Me.Close()

                End Select
            Else
                MessageBox.Show("    Push 1", "DB Error", _
                                       MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        End If
    End Sub
    '===================================
    ' 処理実行
    '===================================

    Sub sMain()
    End Sub

    ''' <summary>
    ''' Returns 0 when the input was classified and -1 when fSetPlan did not return 1 or an
    ''' exception was caught. Inputs not starting with "OP", the exact value tested below, lengths
    ''' other than 14, or codes fEditIPAddress rejects give NOTCD. A failed folder or label step
    ''' gives INIT, and a full success gives DONE.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim ret As Integer = -1
        Dim intRet As Integer
        Dim strOPC As String

        Try

            If pstrInput.StartsWith("OP") Then
                If pstrInput = "OP999999999999" Then
                    mint1050status = M1050_STATUS.NOTCD
                Else
                    If pstrInput.Length = 14 Then
                        ' Example: a 14-character input made of "OP" and 12 more characters yields
                        ' those 12 characters here.
                        strOPC = Mid(pstrInput, 3)
                        If fEditIPAddress(strOPC) = 0 Then

                            Dim dir As String = fgetAppPath() & "FTP"
                            Dim exFlg As Integer
                            Dim strFileName As String
                            exFlg = fMakeFolder(dir, 0)
                            ' The name is the 12 characters after "OP", then strHdNo, then ".DAT",
                            ' inside the FTP folder under the application path.
                            strFileName = dir & "\" & Mid(pstrInput, 3) & gstrctKDHT.strHdNo & ".DAT"

                            ' If the folder cannot be made, 0 is returned with the status INIT
                            ' and no label data written.
                            If exFlg = -1 Then
                                mint1050status = M1050_STATUS.INIT
                                ret = 0
                                GoTo FIN
                            End If
                            intRet = fMakeLabelData(strFileName, 0)
                            If intRet = 0 Then
                                ' Unlike the other INIT paths, this jump leaves ret at -1, so the
                                ' caller shows the DB Error message.
                                If fSetPlan("5", "", 0) <> 1 Then
                                    mint1050status = M1050_STATUS.INIT
                                    GoTo FIN
                                End If
                                mint1050status = M1050_STATUS.DONE
                            Else
                                mint1050status = M1050_STATUS.INIT
                            End If
                            ret = 0
                            GoTo FIN
                        Else
                            ' Control falls through to ret = 0 below, as in the non-OP branch.
                            mint1050status = M1050_STATUS.NOTCD
                        End If
                    Else
                        mint1050status = M1050_STATUS.NOTCD
                        ret = 0
                        GoTo FIN
                    End If

                End If
            Else
                mint1050status = M1050_STATUS.NOTCD
            End If                              'バーコードか判断
            ret = 0                      '処理終了
' The label sits inside the Try, so each GoTo FIN skips only the final ret = 0 and returns
' whatever ret holds at that point.
FIN:
        Catch ex As Exception

            sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' The handler is attached here, so the scanner is enabled only once the form has been
    ''' activated.
    ''' </summary>
    Private Sub frm1050_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True

            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub

End Class
'***********************************************************************************************'
' END OF FILE
'***********************************************************************************************'

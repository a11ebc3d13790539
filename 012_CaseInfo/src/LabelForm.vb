' Shows the current case's line, secondary line, pack sequence and user name from shared global
' structures, marks the checked and current labels, and then waits for barcode scans. On first
' activation the form subscribes to the scanner singleton and enables it. Each scan must pass
' fCheckCode, and fProcInput then sets the form status. "OCRESET" detaches the scanner, sets
' gintStatus to 23 and closes the form, while F2 does the same with 29.
Imports BtScan2

Public Class LabelForm

    'Barcode-Scanner用
    Dim scanLib As BtScanLib
    ''' <summary>
    ''' Keeps the scanner subscription to one, because Activated fires every time the form regains
    ''' focus.
    ''' </summary>
    Private scanHandler As Boolean = False

    Private mintChkFlag As Integer                           'ラベルのチェックフラグ
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    Public mint1E70status As Integer
    Enum M1E70_STATUS
        INIT
        NotChecked
        DONE
    End Enum

    '   *******************************************************************
    '   機能
    '       ファンクションキー、エンターキーが押された時のイベント
    '       
    '   入力
    '
    '   出力
    '
    '   備考
    '   *******************************************************************
    Private Sub frm1E70_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Dim strKey As String = e.KeyCode.ToString

        ' Enterキー
        If strKey = "Return" Then

            'F1キー
        ElseIf strKey = "F1" Then

            'F2キー
        ElseIf strKey = "F2" Then
            ' The handler is removed and the scanner disabled before closing, so later scans do
            ' not reach this closed form.
            RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
            scanLib.Disable()
            ' 29 marks an F2 exit, distinct from the 23 set by an "OCRESET" scan.
            gintStatus = 29
            Me.Close()

        End If

    End Sub

    '   *******************************************************************
    '   機能
    '       画面が表示された時のイベント
    '
    '   入力
    '
    '   出力
    '
    '   備考
    '   *******************************************************************
    ''' <summary>
    ''' 画面の表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frm1E70_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'VGA対応
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            Call VGAtoQVGA(Me)
        End If

        Try
            ' Status restarts at INIT on every load, before any scan is handled.
            mint1E70status = M1E70_STATUS.INIT
            Call sDisp1E70()
            sMain()

        Catch ex As Exception
            Call sErrLog(gAppName, "frm1E70_Load", ex.ToString)
        End Try

    End Sub

    Private Sub sDisp1E70()
        Me.wfLine.Text = gstrctAlratraCase.Line
        Me.wfLine2.Text = gstrctAlratraCase.KasoLine
        ' If PackSeq holds "007", CInt yields 7 and the field shows "7".
        Me.wfSeq.Text = CInt(gstrctAlratraCase.PackSeq)

        Call sReversCheckedLBL(gstrctKDPL.intCheckFlag)
        ' Values 1 to 3 place the arrow on one check label. Any other value clears all three.
        Select Case gstrctKDPL.intCheckLbl
            Case 1 : Me.Check1Label.Text = "->"
            Case 2 : Me.Check2Label.Text = "->"
            Case 3 : Me.Check3Label.Text = "->"
            Case Else
                Me.Check1Label.Text = ""
                Me.Check2Label.Text = ""
                Me.Check3Label.Text = ""
        End Select

        wfName.Text = gstrctKDHT.strUserName
    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)

        ' Codes failing the format check only get the NG beep and leave the status unchanged.
        If fCheckCode(result) = False Then
            'コード仕様不一致

            'Beep音設定
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

            Exit Sub
        End If

        ' Trailing spaces are trimmed first, so "OCRESET  " still matches.
        Dim rtnCode As Integer = fProcInput(RTrim(result))
        ' A nonzero code arises only when fProcInput caught an exception.
        If rtnCode = 0 Then
            Select Case mint1E70status
                Case M1E70_STATUS.DONE
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 23
                    Me.Close()
                ' Any scan other than "OCRESET" leaves the form open.
                Case M1E70_STATUS.NotChecked

            End Select

        Else
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    Sub sMain()

    End Sub

    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' -1 survives only if an exception skips both assignments.
        fProcInput = -1

        Try
            If pstrInput = "OCRESET" Then
                mint1E70status = M1E70_STATUS.DONE
                fProcInput = 0
            Else
                mint1E70status = M1E70_STATUS.NotChecked
                fProcInput = 0
            End If
        Catch ex As Exception
            Call sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try
    End Function

    Private Sub sReversCheckedLBL(ByVal intChkFlg As Integer)
        Dim i As Integer
        ' Bit masks for the palette, case and part/carton labels, in that order.
        Dim intRevNo() As Integer = {1, 2, 4}                                       'フラグリバース計算用


        ' A zero flag sets all three label texts.
        If intChkFlg = 0 Then
            '初期化
            Me.wfPallete.Text = "Palette"
            Me.wfCase.Text = "KD Card/Case Lbl"
            Me.PartCartonLabel.Text = "Part/Carton"
        Else
            For i = 0 To intRevNo.Length - 1
                ' With flag 5, 5 And 1 = 1 sets the palette text, 5 And 2 = 0 matches nothing, and
                ' 5 And 4 = 4 sets the part/carton text, leaving the case label untouched.
                Select Case intChkFlg And intRevNo(i)
                    Case 1 : Me.wfPallete.Text = "Palette"
                    Case 2 : Me.wfCase.Text = "KD Card/Case Lbl"
                    Case 4 : Me.PartCartonLabel.Text = "Part/Carton"
                End Select
            Next
        End If


    End Sub

    Private Sub frm1E70_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated

        'Barcode-Scanner用
        If scanHandler = False Then
            ' getInstance returns a shared scanner object, so the handler must be removed before
            ' closing, as F2 and the DONE scan do.
            scanLib = BtScanLib.getInstance()
            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan

            scanHandler = True
            scanLib.Debug = False
            scanLib.Enable()
        End If
    End Sub

End Class

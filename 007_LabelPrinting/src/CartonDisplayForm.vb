''' <summary>
''' Shows the carton number and user name when the form loads. On Enter, it calls fDemotePackCJ,
''' resets the pack and scan counters, and closes the form with a status code that depends on the
''' item count. If loading fails, the status is set to end and the form closes.
''' </summary>
Public Class CartonDisplayForm

    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub CartonDisplayForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A 240-pixel-wide primary screen gets the QVGA layout before any text is filled in.
        If (Screen.PrimaryScreen.Bounds.Width = 240) Then
            resolution.VGAtoQVGA(Me)
        End If
        Try
            '画面表示処理
            sDisp5035()
            'メイン処理
            sMain()

        Catch ex As Exception
            ' Any exception from display or main processing ends the screen instead of leaving it
            ' half-filled.
            gintStatus = G_STATUS_END
            sErrLog(gAppName, "CartonDisplayForm_Load", ex.ToString())
            Me.Close()
        End Try
    End Sub
    Public Sub sMain()

    End Sub

    Private Sub sDisp5035()
        CartonNoValue.Text = gstrctPPDisp.strCrtnNo
        wfName.Text = gstrctKDHT.strUserName
    End Sub

    Private Sub CartonDisplayForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        '前処理
        Dim ret As Integer
        Dim strKey As String = e.KeyCode.ToString()
        ' This starts at 0, is passed to fDemotePackCJ and fProcData4SRetry2, and becomes
        ' intNumOfPkg.
        Dim intPackNum As Integer

        '処理分岐
        If (strKey = Keys.Return.ToString()) Then
            ' EnterKeyの場合

            ret = fDemotePackCJ(intPackNum)
            If (ret = -1) Then
                ' エラー
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                ' A -1 leaves every counter untouched.
                Return
            ElseIf (ret = -2) Then
                '結果が0

            End If

            ' The counters are reset whatever else fDemotePackCJ returned, including -2.
            gstrctPPDisp.intNumOfPkg = intPackNum
            gstrctPPDisp.intNumOfScanned = 0
            gstrctPPDisp.sResetQty()
            gstrctPPDisp.sResetPkg()

            '場所登録OK時、納品データからCJデータへデータ連結処理
            If gstrctPPDisp.intNumOfItem < 6 Then   '素早く納品は６明細以下
                ret = CInt(fProcData4SRetry2("NOUPDATE", intPackNum))
                If ret = -1 Then
                    ' エラー
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    ' On -1 the form stays open, though the counters are already reset.
                    Return
                End If
                gintStatus = 8
                Me.Close()
            Else
                gstrctPPDispPart.bDisp = False
                gintStatus = 7
                Me.Close()
            End If

        ElseIf (strKey = "F1") Then

        ElseIf (strKey = "F2") Then

        Else
            ' Any key other than Enter does nothing, and F1 and F2 also do nothing.
            Return
        End If

        Return

    End Sub
End Class

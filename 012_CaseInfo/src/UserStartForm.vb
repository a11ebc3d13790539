''' <summary>
''' Shows the user name from gstrctKDHT and then waits for a key. Enter runs fSetPlan with "P" and,
''' unless that returns -1, closes with gintStatus 11. F1 sets gintStatus 3, runs fClearSKey and
''' closes, and F2 closes with gintStatus 29. A failure during Load logs the exception and closes
''' the form with status 29.
''' </summary>
Public Class UserStartForm
    '===================================================
    '   ステータス定数
    '===================================================
    Enum M1045_STATUS
        INIT = 0                                '初期状態
    End Enum

    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    Public mint1045status As Integer

    Private Sub frm1045_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A primary screen 240 pixels wide makes resolution.VGAtoQVGA adjust this form before the
        ' name is shown.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try
            '初期化処理
            mint1045status = M1045_STATUS.INIT

            '画面表示
            Call sDisp1045()

            '処理実行
            Call sMain()

        Catch ex As Exception
            gintStatus = 29             '障害メニュー
            sErrLog(gAppName, "frm1045_Load", ex.ToString)
            Me.Close()
        End Try
    End Sub
    '=================================
    ' 画面初期表示
    '=================================
    Private Sub sDisp1045()

        '利用者名
        Me.wfName.Text = gstrctKDHT.strUserName

    End Sub
    '===================================
    ' 処理実行
    '===================================
    Sub sMain()
    End Sub

    '=================================
    ' キーダウン処理
    '=================================
    Private Sub frm1045_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim intRet As Integer
        Dim entkey As String = e.KeyCode.ToString
        Select Case entkey
            ' Only -1 from fSetPlan counts as failure. The form then stays open, so Enter can be
            ' pressed again.
            Case Keys.Return.ToString()
                intRet = fSetPlan("P", "", 0)
                If intRet = -1 Then
                    MessageBox.Show("    Push 1", "DB Error", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Else
                    gintStatus = 11
                    Me.Close()
                End If
            Case "F1"
                ' The status is set before fClearSKey runs, and the form closes whatever that call
                ' returns; a non-zero result only adds the DB Error message.
                gintStatus = 3
                intRet = fClearSKey()
                If intRet <> 0 Then
                    MessageBox.Show("    Push 1", "DB Error", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
                Me.Close()
            Case "F2"               '関数終了
                gintStatus = 29     '障害メニュー
                Me.Close()                 '関数終了
            Case Else
        End Select
    End Sub
End Class
'***********************************************************************************************'
' END OF FILE
'***********************************************************************************************'

''' <summary>
''' Shows a label-print screen that, once loaded, writes label data for the current item group into
''' a .DAT file in an FTP folder under the application path and then closes itself. Loading scales
''' the form for a 240-pixel-wide screen, sets the form's status to INIT, fills the display and runs
''' sMain, which calls fDoPrint. Only a zero result from fDoPrint leads on to fClearSKey, the PRTOK
''' status, a two-second pause and closing. On failure the form stays open until the operator
''' presses F2, which sets ERRBACK.
''' </summary>
Public Class LabelPrintForm2
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Enum M7E80_STATUS As Integer
        INIT
        MENUBACK
        NOTCD
        DONE
    End Enum

    Dim affected_rows As Integer
    Public mint7E80status As Integer

    '作業者キー入力（処理）7E80

    Private Sub frm7E80_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Return and any unlisted key do nothing, so after a failed print only F2 closes the form.
        Select Case e.KeyCode.ToString
            Case "Return"

            Case "F1"
                'スルー
                Return
            Case "F2"
                gintStatus = Status.ERRBACK
                Me.Close()
            Case Else
        End Select

    End Sub

    '作業者キー入力（起動）7E80

    Private Sub frm7E80_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ret As Integer
        Dim strRet As String
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If
        Try
            mint7E80status = M7E80_STATUS.INIT
            sDisp7E80()
            sMain()
        Catch ex As Exception
            sErrLog(gAppName, "frm7E80_Load", ex.ToString())
            Exit Sub
        End Try
    End Sub

    '*************************************
    'ディスプレイ
    '*************************************
    Private Sub sDisp7E80()
        'プリント数(1固定）
        wfPrtCnt.Text = "1"
        '-----ユーザー名
        wfName.Text = gstrctKDHT.strUserName
    End Sub

    Sub sMain()

        Dim ret As Integer

        Dim uid As Integer
        Dim sql As String
        Dim leftstr As String
        Dim strcnt As Short

        Try
            '-----受け取ったカートンNo.からラベルを作成する
            'スマート端末に表示するラベルを作成する

            ret = fDoPrint()
            If ret = 0 Then
                ret = fClearSKey()
                ' A failed fClearSKey only warns, because the label file is already written, so
                ' the status still becomes PRTOK and the form closes.
                If ret <> 0 Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
                gintStatus = Status.PRTOK
                '正常速度ではほとんどタイムラグがありませんので
                '作業者が異変に気づくまでスリープしましょう
                System.Threading.Thread.Sleep(2000)  'これでも短いか......
                Me.Close()
                Exit Sub
            End If
            Exit Sub
        Catch oExcept As Exception
            sErrLog(gAppName, "sMain", oExcept.ToString)
            Exit Sub
        End Try
    End Sub

    Private Function fDoPrint() As Integer

        fDoPrint = -1

        Dim ret, uid As Integer

        Dim sFTPPath As String
        sFTPPath = fgetAppPath() & "\FTP"

        '-----FTP用のフォルダを作成
        ret = fMakeFolder(sFTPPath, 0)
        If ret = -1 Then
            Exit Function
        End If

        '-----FTP用のファイルを作成
        sFTPPath = sFTPPath + "\" + gstrctCALNOREX.strIPAddress + gstrctKDHT.strHdNo + ".DAT"

        uid = fMakeLabelData2(gstrctCALNOREX.strItemGr, sFTPPath, 1)
        ' Any nonzero result from fMakeLabelData2 leaves the return value at -1, so sMain does not
        ' close the form.
        If uid <> 0 Then
            Exit Function
        End If
        fDoPrint = 0
    End Function


End Class

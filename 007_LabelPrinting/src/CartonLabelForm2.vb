''' <summary>
''' Shows a carton record taken from shared globals and returns the operator's choice through
''' gintStatus. On load it adapts to a 240-pixel-wide screen and fills the fields. If loading fails,
''' it sets G_STATUS_END, logs the error and closes. F1 closes with status 4. Enter closes with
''' status 16 unless fNotPack returns -1.
''' </summary>
Public Class CartonLabelForm2

    '報告書表示データ
    Private tmpStr As List(Of Dictionary(Of String, String))
    '影響を受けた件数
    Private affected_rows As Integer
    Private Sub frm5E50_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '解像度変更対応
        If Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If
        Try
            sDisp5E50()
            sMain()
        Catch ex As Exception
            gintStatus = G_STATUS_END
            Call sErrLog(gAppName, "frm5E50_Load", ex.ToString)
            Me.Close()
        End Try

    End Sub
    Public Sub sMain()
    End Sub
    Private Sub sDisp5E50()
        'MSC
        MscPrefixValue.Text = Mid$(gstrctPPDisp.strMsc, 1, 4)
        MscSuffixValue.Text = Mid$(gstrctPPDisp.strMsc, 5)
        'PNT
        PntValue.Text = gstrctPPDisp.strPNT

        'TRM
        TrmValue.Text = gstrctPPDisp.strTRM

        'LOT:3byte sp
        LotValue.Text = Mid$(gstrctPPDisp.strCaseNo, 1, 3)
        'GR:2byte sp
        GroupValue.Text = Mid$(gstrctPPDisp.strCaseNo, 4, 2)
        'SEQ:2byte
        wfSeq.Text = Mid$(gstrctPPDisp.strCaseNo, 6, 2)


        'CartonNoFrom  
        wfCrtnFrom.Text = gstrctPPDisp.strCrtnFrom
        'CartonNoTo    
        CreationToValue.Text = gstrctPPDisp.strCrtnTo

        'Operator      
        wfName.Text = gstrctKDHT.strUserName

    End Sub
    Private Sub frm5E50_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim intRtn As Integer
        ' Keys are matched by enum name; Enter and Return share one value, whose name the
        ' runtime picks, so it is compared with Keys.Return.ToString().
        Select Case e.KeyCode.ToString
            Case "F1" 'Level UP
                gintStatus = 4
                Me.Close()
            Case Keys.Return.ToString() '登録
                intRtn = fNotPack()
                ' On -1 the form stays open and gintStatus is left unchanged, so the operator can
                ' press Enter again.
                If intRtn = -1 Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                'INSERTに成功したらEND_NPGE
                gintStatus = 16
                Me.Close()
            Case "F2" '未包装起動
            Case Else
        End Select
    End Sub


End Class

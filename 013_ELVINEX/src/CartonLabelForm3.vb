' Shows a carton label screen filled from global display data and the worker name, then waits for
' a key. Before closing, the form leaves gintStatus at 19 after a successful Enter, 7 on F1, or 24
' when loading fails.
#Region " Imports "
#End Region

Public Class CartonLabelForm3

#Region " Member variables "
    Dim tmpStr As System.Collections.Generic.List(Of System.Collections.Generic.Dictionary(Of String, String))
    Dim affected_rows As Integer
#End Region

    Private Sub frm2E50_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            'VGA 해상도 일때 QVGA 로 조정. 
            VGAtoQVGA(Me) '2008.07.21
        End If
        ' An exception from filling the labels or from sMain is logged and closes the form.
        Try

            '-----화면표시작업-----
            sDisp2E50()

            '-----실행작업-----
            sMain()


        Catch exp As System.Exception

            '#### ERROR ####
            gintStatus = 24

            Call sErrLog(gAppName, "frm2E50_Load", exp.ToString)

            Me.Close()

        End Try
    End Sub
    Sub sMain()
    End Sub
    Private Sub sDisp2E50()

        'Carton
        MscPart1Label.Text = Mid(gstrctPPDisp.strMsc, 1, 4)
        ' Mid is 1-based, so a 9-character value splits into characters 1-4 and 5-9, and a value
        ' under 5 characters leaves part 2 empty.
        MscPart2Label.Text = Mid(gstrctPPDisp.strMsc, 5)
        PntValueLabel.Text = gstrctPPDisp.strPNT
        TrmValueLabel.Text = gstrctPPDisp.strTRM
        CaseNoPart1Label.Text = Mid(gstrctPPDisp.strCaseNo, 1, 3)
        ' The case number shows only characters 1-3, 4-5 and 6-7, so anything past the seventh is
        ' dropped.
        CaseNoPart2Label.Text = Mid(gstrctPPDisp.strCaseNo, 4, 2)
        CaseNoPart3Label.Text = Mid(gstrctPPDisp.strCaseNo, 6, 2)

        wfCrtnFrom.Text = gstrctPPDisp.strCrtnFrom
        CreatedToLabel.Text = gstrctPPDisp.strCrtnTo

        'ワーカー名
        wfName.Text = gstrctKDHT.strUserName

    End Sub

#Region " Keydown "
    Private Sub frm2E50_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Dim intErr As Integer
        Select Case e.KeyCode.ToString()
            Case Keys.Return.ToString()

                'UPDATE
                intErr = CInt(fNotPack())
                ' On a -1 result, the form stays open so Enter can be retried, and gintStatus is
                ' left unchanged.
                If intErr = -1 Then
                    ' データアクセスエラー
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Return

                End If

                gintStatus = 19

                Me.Close()

            Case "F1"

                gintStatus = 7

                Me.Close()

            Case "F2"
        End Select
    End Sub
#End Region

End Class

''' <summary>
''' Shows the selected packing record and the user's name, then uses the Return key to choose the
''' next step of delivery-note handling. On load the form rescales for a 240-pixel-wide screen, sets
''' mint2020status to INIT and copies fields from gstrctPPDisp and gstrctKDHT into its labels. On
''' Return it searches from index 0 with fSearchPackCP and, on success, uses fCheckDelivery and
''' fSearchPackCP4Delv to pick a gintStatus value. The form closes only after setting gintStatus to
''' 7, 8 or 22; every other outcome leaves it open.
''' </summary>
Public Class frm2020

#Region "Variables"
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    Enum M2020_STATUS
        INIT = 0
        MENUBACK = 1
        DONE = 2

    End Enum

    ''' <summary>
    ''' Holds an M2020_STATUS value; the load handler sets it to INIT.
    ''' </summary>
    Public mint2020status As Integer
#End Region

    Private Sub fm2020_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Display
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            ' Only an exact width of 240 pixels triggers the rescale; any other width keeps the
            ' designed layout.
            resolution.VGAtoQVGA(Me)
        End If

        Try
            ' Global var for Status
            mint2020status = M2020_STATUS.INIT

            ' Display Data
            sDisp2020()

            ' Main
            sMain()

        Catch ex As Exception
            ' Any exception during loading is logged under gAppName, and the form still opens,
            ' possibly with only some fields filled.
            sErrLog(gAppName, "fm2020_Load", ex.ToString)
        End Try

    End Sub

    'Sub Program :sDisp2020()
    'Description :引数のデータを表示
    'Argument    :NA
    'Returns     :NA
    'Date    Update    Version  Name       Description
    '-------------------------------------------------
    'ZZZZZZZ ZZZZZZZZ  ZZZZZZ   ZZZZZZZZZZ ZZZZZZZZZZZ
    Private Sub sDisp2020()
        wfSeq.Text = gstrctPPDisp.strSeq
        wfItem.Text = gstrctPPDisp.intNumOfItem
        wfPkg.Text = gstrctPPDisp.intNumOfPkg
        ' Splits strMsc after its fourth character, e.g. "ABCDEFG" shows "ABCD" and "EFG".
        wfMsc1.Text = Mid(gstrctPPDisp.strMsc, 1, 4)
        wfMsc2.Text = Mid(gstrctPPDisp.strMsc, 5)
        wfLine.Text = gstrctPPDisp.strLine
        wfPNT.Text = gstrctPPDisp.strPNT
        wfTRM.Text = gstrctPPDisp.strTRM
        ' Splits strCaseNo into 3, 2 and remaining characters, e.g. "ABCDEFGH" shows "ABC", "DE"
        ' and "FGH".
        wfCsNo1.Text = Mid(gstrctPPDisp.strCaseNo, 1, 3)
        wfCsNo2.Text = Mid(gstrctPPDisp.strCaseNo, 4, 2)
        wfCsNo3.Text = Mid(gstrctPPDisp.strCaseNo, 6)
        wfCrtnFrom.Text = gstrctPPDisp.strCrtnFrom
        wfCrtnTo.Text = gstrctPPDisp.strCrtnTo
        wfCrtnType.Text = gstrctPPDisp.strCrtnType
        wfCaseQty.Text = gstrctPPDisp.intNumOfCase

        wfName.Text = gstrctKDHT.strUserName

    End Sub


    'Sub Program :sMain()
    'Description :
    'Date    Update    Version  Name       Description
    '-------------------------------------------------
    '090219  090219    NA                  N/A
    Public Sub sMain()

    End Sub

    Private Sub frm2020_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim intRtn As Integer

        ' Keys are compared by their names, and F1 and F2 have empty branches, so only Return does
        ' anything.
        Select Case e.KeyCode.ToString

            Case Keys.Return.ToString()
                gstrctCALNOREX.intIndex = 0

                intRtn = fSearchPackCP(0)
                Select Case intRtn
                    Case -1
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        ' After the reset to 0, a failed search leaves the index at -1.
                        gstrctCALNOREX.intIndex -= 1
                    Case 0

                        '予定作成モード
                        Select Case fCheckDelivery(1)
                            Case 0
                                '納品書印刷モード
                                gintStatus = 7
                                Me.Close()
                            ' A result of 1 triggers a search for the next record that still needs
                            ' a delivery note.
                            Case 1
                                '納品書なし
                                intRtn = fSearchPackCP4Delv("", 0, 0)       '納品書がある場合の次データ検索

                                Select Case intRtn
                                    Case 0

                                        gintStatus = 8
                                        Me.Close()

                                    ' A result of -2 ends delivery-note issuing with status 22,
                                    ' and the form closes even if clearing the key fails.
                                    Case -2
                                        'F8 = 納品書発行終了
                                        gintStatus = 22

                                        '(1S Key削除)ファンクションで処理は抜ける.
                                        intRtn = fClearSKey()
                                        If intRtn <> 0 Then
                                            'ErrProc
                                            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        End If
                                        '正常処理へ
                                        Me.Close()

                                    ' A result of -1 leaves gintStatus unchanged and keeps the
                                    ' form open.
                                    Case -1
                                        '納品書発行対象がいない場合
                                        '次に印刷する物がある場合、エラー終了
                                End Select

                            ' Any result of fCheckDelivery other than 0 or 1 counts as a database
                            ' error.
                            Case Else
                                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                gstrctCALNOREX.intIndex -= 1
                        End Select
                End Select

            Case Keys.F1.ToString

            Case Keys.F2.ToString

        End Select

    End Sub

    Private Sub frm2020_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    End Sub

End Class

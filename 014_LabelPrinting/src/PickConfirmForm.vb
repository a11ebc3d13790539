''' <summary>
''' Confirms a pick on the handheld. Loading shows the user name. Pressing Enter clears the pick
''' flag on the current PACKCP row and moves its quantity in memory to a fixed location key. On
''' success, Enter advances gstrctCALNOREX.intIndex and calls fSrchPackCP4Ohmono(2). That call's
''' result keeps the form open with a DB warning, closes it with NOHIT5, or unlocks the part and
''' closes it with MENUBACK. gstrctPPDispPart and gstrctPPDisp must already describe the part and
''' carton before Enter is pressed, and an exception during loading closes the form with ERRBACK.
''' </summary>
Public Class PickConfirmForm
    Dim tmpStr As List(Of Dictionary(Of String, String))

    Dim affected_rows As Integer

    Private Sub frm7E75_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ret As Integer
        Dim strRet As String
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If
        Try
            sDisp7E75()
            sMain()
        Catch ex As Exception
            gintStatus = Status.ERRBACK
            sErrLog(gAppName, "frm7E75_Load", ex.ToString())
            Me.Close()
            Exit Sub
        End Try
    End Sub

    Sub sMain()

    End Sub

    '*************************************
    'ディスプレイ
    '*************************************
    Private Sub sDisp7E75()
        '-----ユーザー名
        wfName.Text = gstrctKDHT.strUserName
    End Sub

    '出荷チェックテーブルの作成(出荷済となる)
    Function fInvalidatePKCP() As Integer
        Dim uid As Integer
        Dim sql As String
        Dim Keys(2) As String
        Dim Values(2) As String
        Dim sLctnCode As String

        Try
            fInvalidatePKCP = -1
            Keys(0) = "ItemCode"
            Values(0) = gstrctPPDispPart.strItemCode

            Keys(1) = "ItemInCode"
            Values(1) = gstrctPPDispPart.strItemInCode

            Keys(2) = "PlanSerial"
            Values(2) = gstrctPPDispPart.strSerial
            sLctnCode = gstrctPPDispPart.strLocation

            '-----KeyとValueの作成
            Dim w_Key As String
            w_Key = ""

            ' Single quotes in each value are doubled before embedding, e.g. AB'C becomes 'AB''C'.
            ' A row must match item code, inner code and plan serial to be updated.
            w_Key = Keys(0) + " = '" + Replace(Values(0), "'", "''") + "'"
            w_Key = w_Key + " and " + Keys(1) + " = '" + Replace(Values(1), "'", "''") + "'"
            w_Key = w_Key + " and " + Keys(2) + " = '" + Replace(Values(2), "'", "''") + "'"

            ' PlanSerial is replaced by the result of fGetNewSerialNo, left-padded with zeros to
            ' six characters, e.g. 42 becomes 000042. Both location columns get the same fixed
            ' literal that the quantity move below uses.
            sql = "UPDATE PACKCP SET PickFlag='0' , PairLctn='" + "?????" + "' , StockLctn='" + "?????" + "' , PlanSerial='" + fGetNewSerialNo(Values(2)).PadLeft(6, "0") + "' WHERE " + w_Key

            affected_rows = dbClient.Execute(sql)

            ' When no row matched, the function returns -1 and the in-memory carton totals stay
            ' untouched.
            If affected_rows = 0 Then
                Exit Function
            End If

            '-----カートンの数量を更新(出荷済以外)
            gstrctPPDisp.fSetQty(gstrctPPDisp.strCrtnNo & sLctnCode & gstrctPPDispPart.strItemInCode, -CInt(gstrctPPDispPart.strPackQty), 0)
            gstrctPPDisp.fSetPkg(gstrctPPDisp.strCrtnNo & sLctnCode & gstrctPPDispPart.strItemInCode, -1, 0)

            gstrctPPDisp.fSetQty(gstrctPPDisp.strCrtnNo & "?????" & gstrctPPDispPart.strItemInCode, CInt(gstrctPPDispPart.strPackQty), 0)
            gstrctPPDisp.fSetPkg(gstrctPPDisp.strCrtnNo & "?????" & gstrctPPDispPart.strItemInCode, 1, 0)

            fInvalidatePKCP = 0

        Catch oExcept As Exception
            ' Any exception, including CInt failing on a non-numeric strPackQty, is logged and
            ' leaves the result at -1.
            sErrLog(gAppName, "fInvalidatePKCP", oExcept.ToString)
            Exit Function
        End Try

    End Function


    '作業者キー入力（処理）7E75

    Private Sub frm7E75_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Dim ret As Integer

        Select Case e.KeyCode.ToString
            Case Keys.Return.ToString()
                ret = fInvalidatePKCP()
                ' After the warning the form stays open, so Enter can be pressed again.
                If ret = -1 Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Return
                ElseIf ret = -2 Then
                    Exit Sub
                Else
                    ' intIndex advances only after a successful update and before the search runs.
                    gstrctCALNOREX.intIndex += 1
                    ret = fSrchPackCP4Ohmono(2)
                    Select Case ret
                        Case -1
                            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            Return
                        Case -2
                            gintStatus = Status.NOHIT5
                            Me.Close()
                            Exit Sub
                    End Select
                    ' Any search result other than -1 or -2 counts as success.
                    gstrctPPDispPart.bLocked = False
                    gintStatus = Status.MENUBACK
                End If
                Me.Close()
            Case "F1"
                'スルー
                Return
            Case "F2"
        End Select
    End Sub

End Class

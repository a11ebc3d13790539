''' <summary>
''' Runs once at startup to decide which screen follows. It stores the terminal number from the
''' command line and loads country and terminal settings. When a user number is already known, it
''' resolves the employee and any pending carton to choose a recovery screen. Outcomes go to
''' gintStatus before the form closes: G_STATUS_END for setup or database failures, and
''' G_STATUS_CALL when no user or no pending work exists. While the form is open, Enter and F2
''' choose between those same two.
''' </summary>
Public Class StartupForm
    ''' <summary>
    ''' Fixed-size strings marshalled inline, sized 17, 17 and 4097 characters including the
    ''' terminator, to match an unmanaged layout.
    ''' </summary>
    Public Structure MWA_STARTUP
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=17)> Public term_dev As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=17)> Public proc_dev As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=4097)> Public proc_path As String
    End Structure

    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    '----------------------------------------------
    ' 機能：処理開始
    ' 名称：StartupForm.Load
    ''------------------------------------------------
    Private Sub StartupForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '' VGA
        '' ディスプレイの解像度が240の場合、QVGAに切り替える
        If Screen.PrimaryScreen.Bounds.Width = SCREEN_WIDTH_QVGA Then
            resolution.VGAtoQVGA(Me)
        End If

        Try

            Dim structStart As MWA_STARTUP
            Dim intRes As Integer

            ' 端末Noを保持
            gstrctKDHT.strHdNo = Command().Trim()

            ' 初期設定
            ' --------------------------------------------------------------------------
            ' <マルチ国対応>
            ' 配信先、会社、拠点コードの取得処理
            intRes = fGetCountry()

            ' The trimmed command-line argument becomes gstrctKDHT.strHdNo, which ScanForm later
            ' uses to pick its HTCTRL row. Any fGetCountry result other than COMPLETE ends the
            ' application.
            If intRes <> COMPLETE Then


                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                gintStatus = G_STATUS_END
                Me.Close()
                Exit Sub

            End If

            ' --------------------------------------------------------------------------

            ' 共通設定データ（端末の会社、拠点、ソケットNoなど）を取得
            intRes = fGetTitle()

            ' NODATA means no common settings were found and gets its own message; other
            ' non-COMPLETE results count as database errors. Both end the application.
            If intRes = NODATA Then

                fFnc_WrpMsg("E", G_CONST_MID_E5E03, MODULE_NAME_ND, 1)

                gintStatus = G_STATUS_END
                Me.Close()

                ' 初期設定終了
                Exit Sub

            ElseIf intRes <> COMPLETE Then

                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                gintStatus = G_STATUS_END
                Me.Close()
                Exit Sub

            End If

            ' Without a user number the operator goes straight to G_STATUS_CALL.
            If gstrctKDHT.strUserNo IsNot Nothing Then

                intRes = fGetEmplName(gstrctKDHT.strUserNo)

                If intRes = COMPLETE Then
                    ' A non-empty search key means earlier work is pending and is recovered; an
                    ' empty key sends a known user to G_STATUS_CALL.
                    If gstrctCALNOREX.strSearchKey <> "" Then
                        intRes = fMakeRecovery2()

                        If intRes = COMPLETE Then
                            gstrctCALNOREX.intIndex = 0

                            ' Characters 21 to 25 of the search key are taken as the carton
                            ' number; Mid returns fewer characters, or none, for a shorter key.
                            gstrctPPDisp.strCrtnNo = Mid(gstrctCALNOREX.strSearchKey, 21, 5)

                            ' 処理の結果「戻り値」のチェック
                            ' -2:マスタ検索に該当なし
                            ' -1:検索 Error
                            '  1:検索 OK ( kit No.を取得する)
                            intRes = fSearchPackCP(0) ' 実行処理part1-- 起動時のパレットIDからコンスーポイントコードを求める
                            ' A result of -1 (search error) or -2 (no master match) returns to the
                            ' previous menu; only -1 shows a message.
                            If intRes = -1 Then
                                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                gintStatus = G_STATUS_BEFOREMENU
                                Me.Close()
                            ElseIf intRes = -2 Then
                                ' すでに納品済みのダンボールに張ってあるパレットＩＤをかざされた場合
                                gintStatus = G_STATUS_BEFOREMENU
                                Me.Close()
                            Else
                                ' 送信メニュか確定リストを出すかを調べる
                                intRes = fCheckDelivery(1)
                                ' A result of 0 shows the confirmation list. A result of 1
                                ' rebuilds delivery data and opens the send menu. Anything else is
                                ' reported as a database error.
                                Select Case intRes
                                    Case 0
                                        ' 確定リストを表示
                                        gstrctPPDispPart.bNextCarton = False
                                        gintStatus = G_STATUS_CNFMENU
                                        Me.Close()
                                        Exit Sub
                                    Case 1


                                        If fMakeRecovery4Deliv() = COMPLETE Then

                                            ' 送信メニューを表示
                                            ' ダンボール内の商品の空チェックを行う
                                            ' 戻り値
                                            '   -1     Fatal Error
                                            '   0=    空あり
                                            '   0>    空なし
                                            '   0      空なし かつ 全てのSPから要求数と入り数が同じ
                                            '   1      空なし かつ 納品済み商品が存在する
                                            '   -------------------------------
                                            intRes = fSearchPackCP4Delv("", 0, 0)
                                            ' On -1 the method returns without setting gintStatus
                                            ' or closing; any other result opens the delivery
                                            ' menu.
                                            If intRes = -1 Then
                                                Exit Sub
                                            Else
                                                gintStatus = G_STATUS_DELVMENU
                                                Me.Close()
                                            End If

                                        Else

                                            gintStatus = G_STATUS_BEFOREMENU
                                            Me.Close()

                                        End If

                                    Case Else
                                        ' エラーがあり。
                                        ' エラーメッセージを表示
                                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        ' intIndex was set to 0 above, so this leaves it at -1,
                                        ' and the form is not closed on this path.
                                        gstrctCALNOREX.intIndex = gstrctCALNOREX.intIndex - 1
                                End Select
                            End If
                        Else
                            gintStatus = G_STATUS_BEFOREMENU
                            Me.Close()
                        End If
                    Else '' strBarcode=""

                        gintStatus = G_STATUS_CALL
                        Me.Close()

                    End If


                ElseIf intRes = FATAL Then

                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    gintStatus = G_STATUS_END
                    Me.Close()

                ElseIf intRes = NODATA Then ''ＰＩＣＳユーザーマスタに存在しない場合

                    gintStatus = G_STATUS_CALL
                    Me.Close()

                End If

            Else

                gintStatus = G_STATUS_CALL
                Me.Close()

            End If

        Catch ex As Exception

            ' Any exception during startup is logged and ends the application.
            gintStatus = G_STATUS_END

            sErrLog(gAppName, "StartupForm_Load", ex.ToString())

            Me.Close()

        End Try

    End Sub

    '----------------------------------------------
    ' 概要：メイン処理
    ' 機能：戻り値：なし
    '       引　数：なし
    ''------------------------------------------------
    Sub sMain()


    End Sub

    Private Sub StartupForm_KeyDown( _
 ByVal sender As Object, _
 ByVal e As System.Windows.Forms.KeyEventArgs _
 ) Handles Me.KeyDown
        ' Key names are compared as strings; Keys.Return.ToString() gives Return, which is the
        ' Enter key's name.
        Select Case e.KeyCode.ToString
            Case Keys.Return.ToString()

                gintStatus = G_STATUS_CALL
                Me.Close()

            ' F1 is accepted but takes no action.
            Case "F1"

            Case "F2"

                gintStatus = G_STATUS_END
                Me.Close()

        End Select
    End Sub

End Class

''' <summary>
''' Shows up to three remaining package rows and the user name, then closes on a key press,
''' reporting the outcome to the caller through the shared global gintStatus. Load scales the layout
''' for a 240-pixel-wide screen, blanks every row with sClrAll, fills rows from the global package
''' arrays, and calls sMain. Return runs fSrchPackCP4Ohmono before closing with status 6, F1 closes
''' with status 4, and a load error closes with status 20.
''' </summary>
Public Class PackageDisplayForm

#Region "定数・変数定義"
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    'ステータス
    Public Enum M7015_STATUS
        INIT = 0
        MENUBACK
        NotCd
        DONE
    End Enum

    ''' <summary>
    ''' Held as an Integer that takes M7015_STATUS values, and public so code outside the form can
    ''' read it.
    ''' </summary>
    Public mint7015status As Integer
#End Region

#Region "画面ロード"
    Private Sub frm7015_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '2009/10/21. VGA/QVGA対応 --------------------------------------->>>>>
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        '------------------------------------------------------------------<<<<<

        Try

            '初期化
            mint7015status = M7015_STATUS.INIT

            '画面掲示
            sDisp7015()

            '主処理
            sMain()

        Catch ex As Exception
            gintStatus = 20
            sErrLog(gAppName, "frm7015_Load", ex.ToString)
            Close()
        End Try

    End Sub
#End Region

#Region "画面表示"

    Private Sub sDisp7015()

        sClrAll()

        ' Rows are filled by the remaining count, always starting from array index 0. For example,
        ' with 5 packages and 3 scanned, 2 remain, so rows 1 and 2 are filled and row 3 keeps its
        ' blank.
        If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned > 0 Then
            Dim index As Integer = 0
            wfPart1.Text = gastrctPPDispPart(index).strPartNoDisp
            ClValue1.Text = gastrctPPDispPart(index).strCL
            ZncValue1.Text = gastrctPPDispPart(index).strZ
            ' CInt throws on a non-numeric quantity, and Load's handler then logs it and closes
            ' with status 20.
            wfQty1.Text = CInt(gastrctPPDispPart(index).strPackQty)

        End If
        If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned > 1 Then
            Dim index As Integer = 1
            wfPart2.Text = gastrctPPDispPart(index).strPartNoDisp
            ClValue2.Text = gastrctPPDispPart(index).strCL
            ZncValue2.Text = gastrctPPDispPart(index).strZ
            wfQty2.Text = CInt(gastrctPPDispPart(index).strPackQty)

        End If
        If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned > 2 Then
            Dim index As Integer = 2
            wfPart3.Text = gastrctPPDispPart(index).strPartNoDisp
            ClValue3.Text = gastrctPPDispPart(index).strCL
            ZncValue3.Text = gastrctPPDispPart(index).strZ
            wfQty3.Text = CInt(gastrctPPDispPart(index).strPackQty)

        End If

        wfName.Text = gstrctKDHT.strUserName

    End Sub

#End Region

#Region "バックカウンタのメインルーチン"
    Public Sub sMain()

    End Sub

#End Region

#Region "入力後の画面表示"

    Private Function fProcInput(ByVal pstrInput As String) As Integer

        ' Stays -1 only if an exception occurs before a branch sets 0.
        fProcInput = -1

        Try
            'MENUのF5以外、メニューに戻る
            If pstrInput = "OCMENUBACK" Then
                mint7015status = M7015_STATUS.MENUBACK
                fProcInput = 0
                Exit Function
            End If

            ' Any other input sets NotCd and still returns 0.
            mint7015status = M7015_STATUS.NotCd
            fProcInput = 0

        Catch ex As Exception

            sErrLog(gAppName, "fProcInput", ex.ToString)
            Exit Function

        End Try

        Exit Function

    End Function

#End Region

#Region "画面クリア"

    ''' <summary>
    ''' Called first by sDisp7015 so rows beyond the remaining count stay blank.
    ''' </summary>
    Private Sub sClrAll()

        '--------加工指示(第7水準)--------
        wfPart1.Text = " "
        ClValue1.Text = " "
        ZncValue1.Text = " "
        wfQty1.Text = " "

        wfPart2.Text = " "
        ClValue2.Text = " "
        ZncValue2.Text = " "
        wfQty2.Text = " "

        wfPart3.Text = " "
        ClValue3.Text = " "
        ZncValue3.Text = " "
        wfQty3.Text = " "

    End Sub

#End Region

#Region "キー押下"
    Private Sub frm7015_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim pstrKey As String

        ' Keys are matched by their enum names, so Return, F1 and F2 are compared as strings.
        pstrKey = e.KeyCode.ToString()

        Select Case pstrKey
            Case Keys.Return.ToString() 'SCAN押下
                gstrctCALNOREX.intIndex = 0
                ' A search failure only shows a warning, and the form still closes with status 6
                ' below.
                If fSrchPackCP4Ohmono(2) = -1 Then MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                gintStatus = 6
                Me.Close()
            Case "F1" 'Clear
                gintStatus = 4
                Me.Close()
            ' F2 and any other key leave the form open.
            Case "F2"
        End Select
    End Sub
#End Region

End Class

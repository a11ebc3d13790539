' Cancels a packing group from a handheld screen. On load the form scales its layout for a
' 240-pixel-wide display and shows the worker name; pressing Enter deletes the group's rows from
' PACKCP and then from PACKCJ. The result goes back to the caller through gintStatus before the
' form closes: 4 after a successful deletion, 6 on F1, 16 when loading throws. The item group is
' read from gstrctCALNOREX, so it must be filled before the form is shown.
Option Explicit On
Public Class CancelPackForm
    ''' <summary>
    ''' Holds the rows of the latest query, one dictionary per row keyed by column name. It is
    ''' reused for both tables.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

#Region " プロパティ定義 "
    Private mint7E55status As Integer

    Public Enum M7E55_STATUS
        INIT = 0
        MENUBACK
        DONE
    End Enum

#End Region

#Region " フォームロード "
    Private Sub frm7E55_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' 解像度がVGAの場合は、QVGAにする
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try
            ' 画面表示
            Call sDisp7E55()

            ' メイン処理
            Call sMain()

        Catch ex As Exception

            ' Status 16 tells the caller that loading failed. The form then closes without waiting
            ' for input.
            gintStatus = 16

            ' エラーログ書き込み
            Call sErrLog(gAppName, "frm7E55_Load", ex.ToString)

            Me.Close()
            Return
        End Try

    End Sub
#End Region

#Region " メイン処理 "
    Sub sMain()

    End Sub
#End Region

#Region "画面表示処理"
    Private Sub sDisp7E55()

        wfName.Text = gstrctKDHT.strUserName '作業者名

    End Sub
#End Region

#Region " 全てのケースが全出荷された旨、パレットに書込み "
    ''' <summary>
    ''' Returns 0 once both tables are processed. Otherwise it keeps the initial -1, including when
    ''' an exception is caught and logged. It is declared without a type, so the caller receives an
    ''' Object and converts it.
    ''' </summary>
    Private Function fPicsAllCancel()

        Dim marrColumns(6) As String
        Dim marrColumnsData(6) As String
        Dim strWhere As String
        Dim retInt As Integer

        fPicsAllCancel = -1

        marrColumns(0) = "ItemGr"
        marrColumns(1) = "ItemCode"
        marrColumns(2) = "SortLctn1"
        marrColumns(3) = "SortLctn2"
        marrColumns(4) = "SortLctn3"
        marrColumns(5) = "ItemInCode"
        marrColumns(6) = "TempSerial"

        marrColumnsData(0) = gstrctCALNOREX.strItemGr
        ' Only rows whose other key columns hold exactly these blank fills are matched. For
        ' example, ItemCode must equal 30 spaces and SortLctn1 must equal 5 spaces.
        marrColumnsData(1) = Space(30)          '商品コード
        marrColumnsData(2) = Space(5)           '整理場所１
        marrColumnsData(3) = Space(5)           '整理場所２
        marrColumnsData(4) = Space(5)           '整理場所３
        marrColumnsData(5) = Space(30)          '入数コード
        marrColumnsData(6) = Space(6)           '一時保存用シリアル

        Try
            strWhere = ""
            ' Only the group value is quote-escaped, since the padding values contain no quotes.
            ' For example, group A'B gives ItemGr = 'A''B', followed by six "and column =
            ' 'spaces'" terms.
            strWhere = marrColumns(0) + " = '" + Replace(marrColumnsData(0), "'", "''") + "'"
            strWhere = strWhere & " and " & marrColumns(1) & " = '" & marrColumnsData(1) & "'"
            strWhere = strWhere & " and " & marrColumns(2) & " = '" & marrColumnsData(2) & "'"
            strWhere = strWhere & " and " & marrColumns(3) & " = '" & marrColumnsData(3) & "'"
            strWhere = strWhere & " and " & marrColumns(4) & " = '" & marrColumnsData(4) & "'"
            strWhere = strWhere & " and " & marrColumns(5) & " = '" & marrColumnsData(5) & "'"
            strWhere = strWhere & " and " & marrColumns(6) & " = '" & marrColumnsData(6) & "'"

            '*** ﾊﾟﾚｯﾄ管理テーブルを読込む ***
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWhere)

            Dim tmpDic As New Dictionary(Of String, String)
            Dim strRowItemGr As String = ""         '文字列変数
            Dim i1 As Integer = 0
            ' Rows are handled in query order. The loop stops at the first row whose right-trimmed
            ' ItemGr differs from the group value, or after the last row.
            If tmpStr.Count > 0 Then
                Do
                    tmpDic = tmpStr(i1)

                    Dim strItemGr As String = Nothing

                    If tmpDic.TryGetValue("ItemGr", strItemGr) Then
                        strRowItemGr = RTrim(strItemGr)
                    End If

                    If marrColumnsData(0) = RTrim(strRowItemGr) Then
                        ' Each matching row repeats the delete with the same WHERE clause, so
                        ' three matching rows give three calls.
                        retInt = modPublicCALNOREX.fDeletePackCP("DEL01", strWhere)
                        ' Any nonzero result leaves the function returning -1 and skips the PACKCJ
                        ' step entirely.
                        If retInt <> 0 Then Exit Function
                    Else
                        Exit Do
                    End If

                    i1 = i1 + 1


                    If tmpStr.Count = i1 Then
                        Exit Do
                    End If
                Loop
            End If



            '*** 実績テーブルを読込む ***
            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & strWhere)

            ' Resets the row state so the PACKCJ pass starts at the first row, just as the PACKCP
            ' pass did.
            tmpDic = New Dictionary(Of String, String)
            strRowItemGr = ""
            i1 = 0

            If tmpStr.Count > 0 Then
                Do
                    tmpDic = tmpStr(i1)

                    Dim strItemGr As String = Nothing

                    If tmpDic.TryGetValue("ItemGr", strItemGr) Then
                        strRowItemGr = RTrim(strItemGr)
                    End If

                    If marrColumnsData(0) = RTrim(strRowItemGr) Then
                        retInt = modPublicCALNOREX.fDeletePackCJ("DEL02", strWhere)
                        ' The first call deletes the whole group, so only its -1 is a failure: later
                        ' calls find no row.
                        If retInt <> 0 AndAlso i1 = 0 Then Exit Function
                    Else
                        Exit Do
                    End If

                    i1 = i1 + 1


                    If tmpStr.Count = i1 Then
                        Exit Do
                    End If
                Loop
            End If

            ' Reached only when neither loop exited the function early.
            Return 0

        Catch ex As Exception
            ' エラーログ書き込み
            Call sErrLog(gAppName, "fPicsAllCancel", ex.ToString)
        End Try

    End Function
#End Region

#Region " ファンクションキー処理 "
    Private Sub frm7E55_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' The key is matched by its Keys enum name; Enter is Keys.Return.ToString().
        Dim key As String = e.KeyCode.ToString()
        Dim intChk As Integer

        ' Cases compare against Keys enum names, so function keys match as literal strings such as
        ' "F1".
        Select Case key
            '-----------------------
            ' ENTERキー
            '-----------------------
            Case Keys.Return.ToString()
                ' IF ﾊﾟﾚｯﾄに含まれるケースの次ｼｰｹﾝｽが最終値であった場合

                '★★　全てのケースが全出荷された旨、パレットに書込み　★★
                intChk = fPicsAllCancel()

                ' Only a successful deletion closes the form. On failure a warning is shown and
                ' the form stays open, so Enter can be pressed again.
                If intChk = 0 Then
                    gintStatus = 4
                    Me.Close()
                Else
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    'キャンセル時は何もしない
                End If

                '-----------------------
            ' F1キー
            '-----------------------

            Case "F1"
                ' F1 closes the form with status 6 without touching either table.
                gintStatus = 6
                Me.Close()
                Return
                '-----------------------
            ' F2キー
            '-----------------------
            Case "F2"

        End Select

    End Sub

#End Region

End Class

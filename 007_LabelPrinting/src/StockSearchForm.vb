' Stock-search screen. Pressing Enter runs fSearchStock and closes with gintStatus 12 when it
' returns -2, or with 4 for any other result except -1, which shows a DB error and keeps the form
' open. F1 closes with gintStatus 4.
Option Strict Off
Option Explicit On

Public Class StockSearchForm

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#Region "変数定義"
    Private tmpStr As List(Of Dictionary(Of String, String)) ' QUERY用
    Private affected_rows As Integer ' 更新行数
#End Region

    Private Sub StockSearchForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'QVGA対応
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then resolution.VGAtoQVGA(Me)
        Try
            Call sMain()
        Catch ex As Exception
            gintStatus = G_STATUS_END
            sErrLog(gAppName, "StockSearchForm_Load", ex.ToString)
            Me.Close()
        End Try
    End Sub
    Public Sub sMain()
    End Sub


    ''' <summary>
    ''' Keys are compared by name. Enter and Return share one Keys value, so this case matches that
    ''' key. F2 is accepted but ignored.
    ''' </summary>
    Private Sub StockSearchForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim intReturn As Integer

        'テンキー処理
        Select Case e.KeyCode.ToString
            Case Keys.Return.ToString()

                intReturn = fSearchStock()

                If intReturn = -1 Then
                    System.Windows.Forms.MessageBox.Show("    Push 1", "DB Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)

                    Exit Sub
                Else
                    If intReturn = -2 Then

                        '状態遷移用追加
                        gintStatus = 12

                        Close()

                        Exit Sub
                    End If

                    gintStatus = 4

                    Close()

                    Exit Sub

                End If


            Case "F1"
                gintStatus = 4
                Close()

            Case "F2"

        End Select
    End Sub

End Class

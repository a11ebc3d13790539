' Shows the current user's name when loaded and waits for the Enter key; after a five-second
' pause, Enter sets gintStatus to 4 and closes the form. A failure while loading logs the
' exception under the function name, sets gintStatus to 18 and closes.
Imports ELVINEX.resolution
Imports ELVINEX.modPublic
''' <summary>
''' 作業中出力完了
''' </summary>
''' <remarks></remarks>
Public Class ReturnConfirmForm

#Region "変数定義"
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer              'DB操作による影響を受けた行数を含む情報
#End Region


    Private Sub frm2E95_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If


        Const cFuncName As String = "frm2E95_Load"

        Try

            sDisp2E95()

            Call sMain()

        Catch ex As Exception

            gintStatus = 18

            Call modPublic.sErrLog(modConst.gAppName, cFuncName, ex.ToString)

            Me.Close()

        End Try

    End Sub
    Public Sub sMain()

    End Sub
    Private Sub sDisp2E95()

        Me.wfName.Text = gstrctKDHT.strUserName

    End Sub

    Private Sub frm2E95_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim strKey As String = e.KeyCode.ToString()
        Select Case strKey
            Case Keys.Return.ToString()

                ' Sleep runs on the UI thread, so for the full 5000 ms the form takes no input and
                ' does not repaint before the status is set and it closes.
                System.Threading.Thread.Sleep(5000)

                gintStatus = 4

                Me.Close()

            Case "F1"
            Case "F2"

            Case Else
        End Select
    End Sub


End Class

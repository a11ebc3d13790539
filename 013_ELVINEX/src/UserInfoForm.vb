' Shows the current user's name when loaded and closes on F2, leaving gintStatus at 24; F1 and
' other keys do nothing. A failure while loading logs the exception under the function name, sets
' gintStatus to 18 instead and closes the form.
Imports ELVINEX.resolution
Imports ELVINEX.modPublic
''' <summary>
''' VB作成データ異常（要再作成）
''' </summary>
''' <remarks></remarks>
Public Class UserInfoForm

#Region "変数定義"
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer              'DB操作による影響を受けた行数を含む情報
#End Region

    Private Sub frm2E97_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim strKey As String = e.KeyCode.ToString()

        Select Case strKey
            Case "F1"
            Case "F2"
                gintStatus = 24
                Me.Close()
            Case Else
        End Select

    End Sub
    Private Sub frm2E97_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' On a primary screen 240 pixels wide, the form is passed to resolution.VGAtoQVGA before
        ' its fields are filled.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Const cFuncName As String = "frm2E97_Load"

        Try

            sDisp2E97()

            Call sMain()

        Catch ex As Exception

            gintStatus = 18

            Call modPublic.sErrLog(modConst.gAppName, cFuncName, ex.ToString)

            Me.Close()

        End Try

    End Sub
    Public Sub sMain()

    End Sub
    Private Sub sDisp2E97()

        Me.wfName.Text = gstrctKDHT.strUserName

    End Sub
End Class

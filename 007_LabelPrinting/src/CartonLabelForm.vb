''' <summary>
''' Shows the carton number and user name from shared global structures when the form loads, and
''' rescales the layout when the primary screen is exactly 240 pixels wide. Pressing Enter closes
''' the form. If loading fails, the form sets the global status to end, logs the exception and
''' closes.
''' </summary>
Public Class CartonLabelForm

    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frm5026_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Screen.PrimaryScreen.Bounds.Width = 240 Then resolution.VGAtoQVGA(Me)

        Try
            sDisp5026()
            sMain()
        Catch ex As Exception
            gintStatus = G_STATUS_END
            modPublic.sErrLog(gAppName, "frm5026_Load", ex.ToString)
            Me.Close()
        End Try
    End Sub

    '　処理　：メイン
    Public Sub sMain()

    End Sub

    Private Sub sDisp5026()
        ' Both values come from global structures, so those must be filled before this form loads.
        Me.wfCartonNo.Text = gstrctPPDisp.strCrtnNo
        Me.wfName.Text = gstrctKDHT.strUserName

    End Sub

    Private Sub frm5026_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim strKey As String
        strKey = e.KeyCode.ToString
        ' Keys are matched by name, so Enter arrives as the name of Keys.Return; F1 and F2 do nothing.
        Select Case strKey
            Case Keys.Return.ToString()
                Me.Close()
            Case "F1"
            Case "F2"
        End Select
    End Sub
End Class

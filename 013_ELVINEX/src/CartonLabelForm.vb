' Shows a carton number and the user name in two labels when the form loads, and closes the form
' on Enter. If loading throws, it sets the shared status to 24, logs the exception and closes the
' form.
Imports SmartDeviceProject2
Imports System.Windows.Forms
Imports System.Threading.Thread
Imports BtrieveDbClientLib
Imports ELVINEX.modConst
Imports ELVINEX.modConstCALNOREX
Imports ELVINEX.modPublic

Public Class CartonLabelForm
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frm2026_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only a primary screen exactly 240 pixels wide triggers the QVGA rescaling.
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If
        Try

            sDisp2026()
            sMain()


        Catch ex As Exception
            gintStatus = 24
            sErrLog(gAppName, "frm2026_Load", ex.ToString)
            Me.Close()
        End Try
    End Sub

    Public Sub sMain()

    End Sub
    Private Sub sDisp2026()
        ' Both labels are filled once at load, so later changes to these shared structures do not
        ' show on this form.
        CartonNoLabel.Text = gstrctPPDisp.strCrtnNo
        wfName.Text = gstrctKDHT.strUserName
    End Sub
    Private Sub frm2026_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Enter closes the form; F1, F2 and all other keys leave it open.
        Select Case e.KeyCode.ToString

            Case Keys.Return.ToString() '戻る
                Me.Close()
            Case "F1"
            Case "F2"
                Return
        End Select
    End Sub
End Class

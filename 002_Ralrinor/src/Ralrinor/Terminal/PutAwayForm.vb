' Shows the put-away start location and user name from shared globals, then closes with exit code
' 1 (F1) or 5 (F2 or a load failure) in gintStatus.
Option Explicit On 

Namespace Ralrinor.Terminal
Public Class PutAwayForm

    Private tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    Private Sub PutAwayForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only a primary screen exactly 240 pixels wide triggers the conversion; any other width
        ' keeps the designed layout.
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If
        Try

            sDisp4020()

            sMain()

        Catch ex As Exception
            ' Uses the same code as F2, so a failed load ends the same way as the user's End key.
            gintStatus = 5
            Call sErrLog(gAppName, "frm2020_Load", ex.ToString)
            Me.Close()
        End Try

    End Sub

    Public Sub sMain()
    End Sub

#Region "Function"

    Private Sub sDisp4020()

        wfLocation.Text = gstrctP4000.strLctnStart
        wfName.Text = gstrctKDHT.strUserName

    End Sub

#End Region

    Private Sub PutAwayForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Keys are matched by their enum name text; Return and unlisted keys leave the form open.
        Select Case e.KeyCode.ToString
            Case "Return"
            Case "F1"
                gintStatus = 1
                Me.Close()
            Case "F2" ' End
                gintStatus = 5
                Me.Close()
            Case Else
        End Select

    End Sub
End Class
End Namespace

' Shows the user name in a form and turns key presses into a global status value before closing.
' On load, the layout is converted when the screen is 240 pixels wide, and then the name is filled
' in. Any exception sets the end status, logs the error and closes the form. Return calls
' fPicsAllCancel and closes only when the result is zero; F1 sets status 4 and closes.
Option Explicit On
Imports BtrieveDbClientLib
Public Class MainForm
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
    Dim mint5E55Status As Integer
    Enum M5E55_STATUS
        INIT
        MENUBACK
        DONE
    End Enum


    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Only an exact width of 240 triggers the conversion; any other width keeps the designed
        ' layout.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try
            Call sDisp5E55()
            Call sMain()

        Catch ex As Exception
            gintStatus = G_STATUS_END

            sErrLog(gAppName, "MainForm_Load", ex.ToString)
            Me.Close()

        End Try

    End Sub

    Sub sMain()

    End Sub

    Private Sub sDisp5E55()


        Me.wfName.Text = gstrctKDHT.strUserName

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Dim tmpKeyCode As String

        tmpKeyCode = e.KeyCode.ToString

        Select Case tmpKeyCode

            Case Is = Keys.Return.ToString()
                Dim intRet As Integer = CInt(fPicsAllCancel())
                ' A nonzero result shows the warning and exits before Me.Close, so gintStatus is
                ' left unchanged and the form stays open.
                If intRet = 0 Then
                    gintStatus = 2

                Else
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                Me.Close()

            Case Is = "F1"
                gintStatus = 4
                Me.Close()

            Case Is = "F2"


        End Select

    End Sub

End Class

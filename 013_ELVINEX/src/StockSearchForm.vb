' Search screen that waits for a key. Enter runs fSearchStock and F1 goes back, and in both cases
' the form closes with a code in gintStatus for the caller. Load only adapts the layout for a
' 240-pixel-wide screen and calls sMain, which writes a trace line.
Option Explicit On
Imports System.Data.SqlClient

Public Class StockSearchForm
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frm2E45_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Resolution
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        ' A load exception is logged and closes the form with status 24.
        Try

            sMain()

        Catch ex As Exception
            gintStatus = 24
            sErrLog(gAppName, "frm2E45_Load", ex.ToString)
            Me.Close()
        End Try
    End Sub

    Public Sub sMain()
        Debug.WriteLine("Function " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " start. [" & Now & "]")


    End Sub
    Private Sub frm2E45_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Debug.WriteLine("Function " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " start. [" & Now & "]")
        ' The key name is compared as text; for example, the Enter key's KeyCode gives "Return".
        Dim strKEY As String = e.KeyCode.ToString()
        Dim intReturn As Integer

        Select Case strKEY
            Case Keys.Return.ToString()

                intReturn = fSearchStock()

                ' A result of -1 keeps the form open after the DB error box, -2 closes with status
                ' 15, and any other result closes with status 7.
                If intReturn = -1 Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                ElseIf intReturn = -2 Then
                    gintStatus = 15
                    Me.Close()
                    Exit Sub
                Else
                    gintStatus = 7
                    Me.Close()
                    Exit Sub
                End If

            Case "F1"
                gintStatus = 7
                Me.Close()
                Exit Sub

            ' F2 and any other key do nothing.
            Case "F2"

        End Select

    End Sub
End Class

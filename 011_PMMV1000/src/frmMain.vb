''' <summary>
''' Startup form that runs two checks on load, then closes itself and leaves the next step in
''' gintStatus for the caller. A failed country check, or a title lookup that returns DataNothing or
''' Err, sets QUIT. Any other title result sets NAME, as does pressing Enter.
''' </summary>
Public Class frmMain
    '변수 선언
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lintStatus As Integer
        ' A primary screen 240 pixels wide gets the form rescaled by resolution.VGAtoQVGA before
        ' any check runs.
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        ' gstrFuncName supplies the routine name for the error log written in the Catch block.
        gstrFuncName = "frm_Load"

        Try
            If gclsCheck.fGetCountry() = False Then
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                gintStatus = G_ENUM_STATUS.QUIT
                Me.Close()
                Exit Sub
            End If

            Select Case gclsCheck.fGetTitle()
                Case clsCheck.SET_MODE.DataNothing
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    gintStatus = G_ENUM_STATUS.QUIT
                    Me.Close()
                    Exit Sub
                Case clsCheck.SET_MODE.Err

                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    gintStatus = G_ENUM_STATUS.QUIT
                    Me.Close()
                    Exit Sub
                ' Any title result other than DataNothing or Err sets NAME, so every path through
                ' the load handler closes the form.
                Case Else
                    gintStatus = G_ENUM_STATUS.NAME
                    Me.Close()
                    Exit Sub
            End Select

        Catch ex As Exception
            gintStatus = G_ENUM_STATUS.QUIT
            clsPublic.sErrLog(clsPublic.gAppName, gstrFuncName, ex.ToString())
            MessageBox.Show(ex.Message, "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Me.Close()
        End Try

    End Sub

    Public Sub sMain()
    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode.ToString()
            ' Enter and Return are two names for one key code, so both strings are matched; F1 and
            ' F2 do nothing.
            Case "Return", "Enter"
                gintStatus = G_ENUM_STATUS.NAME
                Me.Close()
            Case "F1"
            Case "F2"
        End Select

    End Sub


End Class

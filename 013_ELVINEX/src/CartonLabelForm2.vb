' Displays a carton's number and the current user's name, taken from shared global structures, and
' waits for the Return key to continue. On Return it calls fDemotePackCJ to get a package count,
' stores it in gstrctPPDisp and resets that structure's scan counters. It then closes the form,
' leaving the outcome in gintStatus for whatever code reads it next. Load failures leave
' gintStatus at 24.
Imports BtrieveDbClientNew
Imports CON = BtrieveDbClientLib.clsConstants
Imports System.Data.OleDb
Imports ELVINEX.modConst

Public Class CartonLabelForm2

    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    Private Sub frm2035_Load(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles MyBase.Load
        ' On a primary screen exactly 240 pixels wide, the layout is converted by VGAtoQVGA before
        ' any labels are filled.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            VGAtoQVGA(Me)
        End If

        Try
            Call sDisp2035()
            Call sMain()
        Catch exp As Exception
            ' Any exception while filling the labels sets status 24, is logged under this
            ' handler's name, and closes the form.
            gintStatus = 24
            sErrLog(gAppName, "frm2035_Load", exp.ToString)
            Me.Close()
        End Try


    End Sub
    Public Sub sMain()

    End Sub

    Private Sub sDisp2035()
        CartonNoValue.Text = gstrctPPDisp.strCrtnNo
        wfName.Text = gstrctKDHT.strUserName
    End Sub

    Private Sub frm2035_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim intRetCod As Integer
        Dim intNumOfPkg As Integer
        ' Keys are matched by their name string, so Return is compared as the text of Keys.Return.
        Select Case e.KeyCode.ToString
            Case Keys.Return.ToString()
                intRetCod = fDemotePackCJ(intNumOfPkg)
                ' A result of -1 shows a database warning, and -2 returns silently; both leave the
                ' form open for another try.
                If intRetCod = -1 Then
                    MessageBox.Show("    Push 1", "DB Error", _
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                                        MessageBoxDefaultButton.Button1)
                    Exit Sub
                ElseIf intRetCod = -2 Then
                    Exit Sub
                End If
                gstrctPPDisp.intNumOfPkg = intNumOfPkg
                ' The scanned count and the per-quantity and per-package data are cleared before
                ' branching, so both exit paths start from zero.
                gstrctPPDisp.intNumOfScanned = 0
                gstrctPPDisp.sResetQty()
                gstrctPPDisp.sResetPkg()
                ' For example, 5 packages go through fProcData4SRetry2 with "NOUPDATE" and then
                ' close with status 12. With 6 or more, bDisp is cleared and the form closes with
                ' status 11.
                If gstrctPPDisp.intNumOfPkg < 6 Then
                    intRetCod = fProcData4SRetry2("NOUPDATE", intNumOfPkg)
                    If intRetCod = -1 Then
                        MessageBox.Show("    Push 1", "DB Error", _
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                                        MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    gintStatus = 12
                    Me.Close()
                Else
                    gstrctPPDispPart.bDisp = False
                    gintStatus = 11
                    Me.Close()
                End If
            Case "F1"

            Case "F2"

        End Select
    End Sub
End Class

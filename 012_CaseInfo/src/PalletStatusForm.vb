' Shows the case held in global state, and on Enter moves on to the pallet step by updating the
' pallet quantity and running follow-up database steps. Load scales the layout for a
' 240-pixel-wide screen, sets the status to INIT, and fills the labels from the global case and
' user structures. On a database error, Enter shows a message and the form stays open. When the
' form closes, the next screen comes from the global gintStatus it sets.
Imports SmartDeviceProject2.resolution
Public Class PalletStatusForm

#Region "ScreenItem Definition"

#End Region

#Region "Private Definition"
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
#End Region


#Region "Public Definition"
    Public mint1025status As Integer
    Public Enum M1025_STATUS
        INIT = 0
        DONE = 1
        PALTOVER = 2
    End Enum


#End Region


#Region "Form Event"
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    Private Sub frm1025_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only a 240-pixel-wide primary screen triggers the conversion; any other width keeps the
        ' designed layout.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            VGAtoQVGA(Me)
        End If

        Dim intRtn As Integer = 0                 ' 戻り値
        ' Exceptions are logged and not rethrown, so the form still opens with whatever labels
        ' were already filled.
        Try
            mint1025status = M1025_STATUS.INIT
            Call sDisp1025()
            Call sMain()

        Catch ex As Exception
            Call modPublic.sErrLog(gAppName, "", ex.ToString)
        End Try
    End Sub

    Private Sub sDisp1025()
        wfLine.Text = gstrctAlratraCase.Line
        ' CInt throws on a non-numeric PackSeq; the Load handler then logs it and the later labels
        ' stay unset.
        wfSeq.Text = CInt(gstrctAlratraCase.PackSeq)
        MscLabel.Text = gstrctAlratraCase.Msc_Disp
        PntLabel.Text = gstrctAlratraCase.Pnt
        TrmLabel.Text = gstrctAlratraCase.Trm
        wfCaseNo.Text = gstrctAlratraCase.CaseNo
        wfName.Text = gstrctKDHT.strUserName
    End Sub

    Public Sub sMain()

    End Sub

    Private Sub frm1025_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Dim msg As String = ""

        Select Case e.KeyCode.ToString()
            Case Keys.Return.ToString()
                ' Both pallet structures are reset before the update, so they are cleared even
                ' when the update fails.
                gstrctPLDispHead.initialize()
                gstrctPLDispData.initialize()

                ' -1 shows the error and keeps the form open. 0 beeps NG, sets KANSEI and closes.
                ' Any other value goes on to the search.
                Dim ret As Integer = fUpdPaletteQty(1)
                If ret = -1 Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                ElseIf ret = 0 Then
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    gintStatus = M0000_STATUS.KANSEI
                    Me.Close()
                    Exit Sub
                End If


                ' 1 continues the pallet step, 0 leaves the form open with nothing more done, and
                ' any other result is an error.
                ret = fSearchPackAP3("1")

                If ret = 1 Then
                    ' Only a return of exactly 1 counts as success here.
                    If fSetPlan("3", "", 0) <> 1 Then
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    ' The search key is copied from the case before fUpdateHTCTRL4PL is called.
                    gstrctKDPL.strSearchKey = gstrctAlratraCase.KeyData

                    ret = fUpdateHTCTRL4PL()
                    If ret = -1 Then
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    ' The result of fMakeCommandFile is not checked; the status is set and the
                    ' form closes either way.
                    Call fMakeCommandFile("DISP_PAL  ", "RESUME_NOTPACK      ")

                    gintStatus = M0000_STATUS.FUKAHYOKAKUNIN_KAKUNINNO_YOMITORI
                    Me.Close()

                ElseIf ret = 0 Then
                    '何もしない
                Else
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If


            ' F1 and F2 do nothing on this screen.
            Case "F1"

            Case "F2"
                Exit Sub

        End Select
    End Sub


    Private Sub frm1025_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    End Sub
#End Region


End Class

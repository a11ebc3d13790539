' Pack plan entry screen. It shows the user name and, when Enter is pressed, moves on to the next
' packing checkpoint. It invalidates the current checkpoint, advances gstrctCALNOREX.intIndex, and
' searches again with fSearchPackCP(2). The search result and bRetry decide the value placed in
' gintStatus before the form closes, and the caller uses that value to choose the next screen.
Imports LabelPrinting.modPublicE
Imports LabelPrinting.modPublic
Imports LabelPrinting.modConst
Imports LabelPrinting.modConstDB
Imports LabelPrinting.modConstCALNOREX
Imports LabelPrinting.modPublicHT
Imports LabelPrinting.modPublicDB
Imports LabelPrinting.modPublic025

Public Class PackPlanEntryForm

    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub PackPlanEntryForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        '   Change VGA
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            Call VGAtoQVGA(Me)
        End If
        '
        Try
            '
            Call sDisp5E75()
            Call sMain()
            '
        Catch ex As Exception
            gintStatus = G_STATUS_END
            Call sErrLog(gAppName, "PackPlanEntryForm_Load", ex.ToString)
            Me.Close()
            Exit Sub
        End Try
    End Sub

    Sub sMain()

        ' Returns at once, so loading does nothing beyond showing the user name.
        Exit Sub

    End Sub

    Private Sub sDisp5E75()

        Me.wfName.Text = gstrctKDHT.strUserName

    End Sub

    Private Sub PackPlanEntryForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim intRet As Integer
        Select Case e.KeyCode.ToString
            '----------
            '   Enter button
            '----------
            Case Keys.Return.ToString()
                ' A result of -1 shows a DB error message. A result of -2 stops silently. In both
                ' cases the index is not advanced.
                intRet = fInvalidatePKCP()
                If intRet = -1 Then
                    MessageBox.Show("    Push 1", "DB Error", _
                     MessageBoxButtons.OK, _
                    MessageBoxIcon.Warning, _
                    MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                If intRet = -2 Then
                    Exit Sub
                End If
                '   Change of scanning box
                gstrctCALNOREX.intIndex = gstrctCALNOREX.intIndex + 1
                intRet = fSearchPackCP(2)
                If intRet = -1 Then
                    Exit Sub
                ElseIf intRet = -2 Then
                    '   Case NF
                    '   Is Retry?
                    If gstrctCALNOREX.bRetry <> 0 Then
                        gintStatus = 6
                        Me.Close()
                    Else
                        intRet = fUpdatePackPlan()
                        If intRet = -1 Then
                            sErrLog(gAppName, "fProcInput", "ERROR ON UPDATING PACKPLAN")
                        End If
                        '   change screen
                        gintStatus = 9
                        Me.Close()
                    End If
                Else
                    ' A checkpoint was found, so the display part is unlocked before moving to
                    ' status 4.
                    gstrctPPDispPart.bLocked = False
                    gintStatus = 4
                    Me.Close()
                    Exit Sub
                End If
                '----------
                '   F1 button
                '----------
            Case "F1"
                Exit Sub
                '----------
                '   F2 button
                '----------
            Case "F2"
                Exit Sub
                '----------
                '   other button
                '----------
            Case Else
        End Select
    End Sub


End Class

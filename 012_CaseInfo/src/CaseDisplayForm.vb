' Shows the current case's line, sequence, MSC, plant, terminal, case number and user name from
' global structures, then acts on keys. Enter runs, in order, a plan status update, a palette
' quantity update, a command file write and a quantity clear, then sets gintStatus to 18 and
' closes. A failure in either of the first two steps shows a message and returns, so the form
' stays open and Enter can be pressed again. F1 sets gintStatus to 5 and closes without touching
' the database.
Public Partial Class CaseDisplayForm
    Inherits System.Windows.Forms.Form

    ''******************************************************
    ''Status Define
    ''******************************************************
    Enum M1E35_STATUS
        INIT = 0
        ''' <summary>
        ''' DONE takes the value 1, following INIT.
        ''' </summary>
        DONE
    End Enum

    '*******************************************************
    'DataGrid Data Variables
    '*******************************************************
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer            '登録件数チェク 0:未登録　1:登録ずみ

    '******************************************************
    '    Global Variable 
    '******************************************************
    Public mint1E35status As Integer

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        MyBase.New()
        InitializeComponent()

    End Sub


    Private Sub frm1E35_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Resolution Check and Change VGA to QVGA
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            ' The layout is scaled only when the primary screen is exactly 240 pixels wide.
            resolution.VGAtoQVGA(Me)
        End If
        'Set Status Data Reset
        Try

            mint1E35status = M1E35_STATUS.INIT
            '画面表示設定
            sDisp1E35()

            '処理開始
            sMain()

        Catch oExcept As Exception
            ' Any exception from the display or sMain is logged here, and the form stays open with
            ' whatever fields were already filled.
            sErrLog(gAppName, "", oExcept.ToString())
            Exit Sub
        End Try

    End Sub


    ''********************************************************************************
    '' <procedure> sDisp1E35() </procedure>                            
    '' <summary> Display Case Data </summary>                            
    '' <returns> None </returns>
    ''********************************************************************************
    Private Sub sDisp1E35()

        'Line
        wfLine.Text = gstrctAlratraCase.Line
        'Seq
        wfSeq.Text = CInt(gstrctAlratraCase.PackSeq)
        'MSC
        wfMSC.Text = gstrctAlratraCase.Msc_Disp
        'PLT
        wfPNT.Text = gstrctAlratraCase.Pnt
        'TRM
        wfTrm.Text = gstrctAlratraCase.Trm
        'CaseNo
        wfCaseNo.Text = gstrctAlratraCase.CaseNo
        'UserName
        wfName.Text = gstrctKDHT.strUserName

    End Sub

    ''********************************************************************************
    '' <procedure> sMain() </procedure>                            
    '' <summary> Main Proc. </summary>                            
    '' <returns> None </returns>
    ''********************************************************************************
    Public Sub sMain()

    End Sub

    ''*********************************************************************************
    '' <procedure> frm1E35_KeyDown </procedure>
    ''*********************************************************************************
    Private Sub frm1E35_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim intRtn As Integer

        'Define KeyEvent
        Select Case e.KeyCode.ToString()
            ' Keys are matched by name, so e.KeyCode "Enter" equals Keys.Enter.ToString.
            Case Keys.Enter.ToString

                'set status done
                intRtn = fSetPlan("2", "", 0)
                ' Only a return of exactly 1 counts as success; 0 or -1 stops here before any
                ' quantity is changed.
                If intRtn <> 1 Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                intRtn = fUpdPaletteQty(0)

                ' Only -1 is treated as failure, so any other return value lets processing go on.
                If intRtn = -1 Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                ' The command file is written only after both database steps have passed.
                fMakeCommandFile("ERACE_PAL ", "START_NOTPACK       ")


                'ここから数量クリアの処理を追加
                intRtn = fClearSKey2()
                'クリアに失敗した場合
                If intRtn <> 0 Then
                    'Database Error
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If


                ' This point is reached even when the clear failed, since that error only shows a
                ' message.
                gintStatus = 18

                Me.Close()


            Case Keys.F1.ToString()
                gintStatus = 5
                Me.Close()
            ' F2 and all other keys are ignored, leaving the form open.
            Case Keys.F2.ToString()
            Case Else
        End Select

    End Sub

End Class

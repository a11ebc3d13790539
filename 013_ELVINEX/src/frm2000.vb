' Startup screen that decides where the program goes next and does no other work of its own. On
' load it stores the command-line text as the terminal number, then runs a chain of lookups:
' fGetCountry, fGetTitle, fGetEmplName, and then the recovery and pack searches. For each outcome
' it writes a step number into the shared gintStatus and closes itself. The checks run in a fixed
' order, and any failure stops the chain, so a later call is reached only when every earlier one
' returned its success value. Any exception during load is logged and handled like a fatal error,
' choosing step 24.
Option Explicit On


Public Class frm2000
    '処理内容　: 起動時の画面

    'Private ベース変数
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

#Region "構造体宣言"
    ''' <summary>
    ''' Marshalling layout with fixed inline character buffers. Under ByValTStr, SizeConst counts
    ''' characters including the terminating null, so the fields carry at most 16, 16 and 4096
    ''' characters, and longer text is cut off.
    ''' </summary>
    Public Structure MWA_STARTUP
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=17)> Public term_dev As String        '端末デバイス名／ 
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=17)> Public proc_dev As String        'プロセスデバイス名 E2000	
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=4097)> Public proc_path As String   'プロセスパス
    End Structure
#End Region

#Region "メニュー起動時の処理"
    '*****************************************************************************************
    '　機能：　メニュー起動時の処理
    '　引数：　ByVal sender As System.Object, ByVal e As System.EventArgs
    '　備考：　なし
    '*****************************************************************************************
    Private Sub frm2000_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only a screen exactly 240 pixels wide triggers VGAtoQVGA on this form; any other width
        ' keeps the designed layout.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then                     'DENSO QVGA 
            Call VGAtoQVGA(Me)
        End If

        Dim mWa As New MWA_STARTUP
        Dim intResult As Integer
        Try
            ' Command() returns the whole command-line argument text, which is trimmed and kept as
            ' the terminal number.
            gstrctKDHT.strHdNo = Command().Trim()                  '端末№ を格納

            ' Any nonzero result ends startup with a DB Error box and step 24, and the form closes
            ' before anything else is tried.
            intResult = fGetCountry()                                           '存在するか
            If intResult <> 0 Then
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                '最終場所へ
                gintStatus = 24                              '終了処理　へ

                '画面を閉じる
                Me.Close()

                Return
            End If
gettitle:
            intResult = fGetTitle()
            ' A result of -2 gets its own message, E2E03, through fFnc_WrpMsg, while every other
            ' nonzero value is reported as a DB error; both lead to step 24.
            If intResult = -2 Then
                intResult = fFnc_WrpMsg("E", G_CONST_MID_E2E03, "ND", 1)
                '最終場所へ
                gintStatus = 24                              '終了処理　へ

                '画面を閉じる
                Me.Close()

                Return
            ElseIf intResult <> 0 Then
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                '最終場所へ
                gintStatus = 24                              '終了処理　へ

                '画面を閉じる
                Me.Close()

                Return
            End If

            ' Only Nothing skips the employee lookup and chooses step 1; an empty string is not
            ' Nothing and goes on to fGetEmplName.
            If gstrctKDHT.strUserNo Is Nothing Then
                gintStatus = 1                              '2000　へ
                Me.Close()
                Exit Sub
            End If
            intResult = fGetEmplName(gstrctKDHT.strUserNo)                      '存在するか
            ' Results 0, -1 and -2 are handled below; any other value sets no step and leaves the
            ' form open.
            If intResult = 0 Then                                               'データあり

                ' In VB a Nothing key compares equal to "", so both an empty and a missing search
                ' key skip recovery and choose step 1.
                If gstrctCALNOREX.strSearchKey <> "" Then

                    intResult = fMakeRecovery()
                    If intResult = gGINT_NOMAL Then
                        gstrctCALNOREX.intIndex = 0
                        intResult = fSearchPackCP(0)

                        If intResult = -1 Then
                            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            gintStatus = 2                  '2005へ
                            Me.Close()
                            Exit Sub
                        ElseIf intResult = -2 Then       'データ連番エラー(既に削除されている）
                            gintStatus = 13                 '13-1000へ
                            Me.Close()
                            Exit Sub
                        Else
                            ' fCheckDelivery(1) returns 0 for no planned delivery and 1 for a
                            ' planned one; any other value is shown as a DB error.
                            intResult = fCheckDelivery(1)
                            If intResult = 0 Then                           '納品予定なし
                                gstrctPPDispPart.bNextCarton = False
                                gintStatus = 7                              'CALNOREX-4000へ
                                Me.Close()
                                Exit Sub
                            ElseIf intResult = 1 Then                       '納品予定あり
                                If fMakeRecovery4Deliv() = gGINT_NOMAL Then
                                    intResult = fSearchPackCP4Delv("", 0, 0)        '該当データを探す聲で検索
                                    If intResult = gGINT_NOMAL Then
                                        gintStatus = 8                      'CALNOREX-4000へ
                                        Me.Close()
                                        Exit Sub
                                    ElseIf intResult = -2 Then
                                        ' gintStatus is set to 22 here and then to 4 below,
                                        ' whatever fClearSKey returns, so this branch always
                                        ' leaves with step 4; a failed clear only adds the DB
                                        ' Error box.
                                        gintStatus = 22
                                        intResult = fClearSKey()            '20130711追加
                                        If intResult <> gGINT_NOMAL Then
                                            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        End If
                                        gintStatus = 4                      'CALNOREX-4000へ
                                        Me.Close()
                                        Exit Sub
                                    ElseIf intResult = -1 Then                     '納品予定なし
                                        Exit Sub
                                    Else
                                        Exit Sub
                                    End If
                                Else
                                    gintStatus = 2
                                    Me.Close()
                                End If
                            Else
                                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                ' intIndex was set to 0 above, so on this path it ends at -1, and
                                ' the form stays open.
                                gstrctCALNOREX.intIndex = gstrctCALNOREX.intIndex - 1
                                Exit Sub
                            End If
                        End If

                    Else
                        gintStatus = 2
                        Me.Close()
                    End If
                Else
                    gintStatus = 1
                    Me.Close()
                End If
            ElseIf intResult = -1 Then                                   'エラー
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                gintStatus = 24                                   '終了処理へ

                '画面を閉じる
                Me.Close()

                Return
            ElseIf intResult = -2 Then                               'データなし
                gintStatus = 1
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            ' Any exception in the chain is logged under the name frm2000_Load and treated as
            ' fatal, choosing step 24.
            gintStatus = 24
            Call sErrLog(gAppName, "frm2000_Load", ex.ToString)
            Me.Close()
            Exit Sub
        End Try
    End Sub
#End Region

#Region "メインルーチン"
    '*****************************************************************************************
    '　機能：　なし
    '　引数：　なし
    '　備考：　なし
    '*****************************************************************************************
    Public Sub sMain()

    End Sub
#End Region


#Region "処理_KeyPress"
    ''' <summary>
    ''' KeyCode is compared by its name, so Return matches the string "Return". F1 is accepted but
    ''' does nothing, and any unlisted key is ignored.
    ''' </summary>
    Private Sub frm2000_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim mstrKey As String                               '押されたキー

        mstrKey = e.KeyCode.ToString

        Select Case mstrKey
            Case Keys.Return.ToString()           'ＯＣ 1                     CALNOREX-1000 へ
                gintStatus = 1
                Me.Close()
            Case "F1"                'F1                     なし
            Case "F2"                'F2                     CALNOREX-終了処理	 へ
                gintStatus = 24      'CALNOREX-終了処理	
                Me.Close()
        End Select
    End Sub
#End Region

End Class

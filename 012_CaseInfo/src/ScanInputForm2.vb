Imports BtScan2
Public Partial Class ScanInputForm2
    Inherits System.Windows.Forms.Form

    ''******************************************************
    ''Status Define
    ''******************************************************
    Enum M1E50_STATUS
        ''' <summary>
        ''' The order gives INIT 0, MENUBACK 1, NOTCD 2 and DONE 3; load resets the status to 0.
        ''' </summary>
        INIT = 0
        MENUBACK
        NOTCD
        DONE
    End Enum

    '******************************************************
    '    Global Variable 
    '******************************************************
    Public mint1E50status As Integer


    ' バーコード入力用
    Private scanLib As BtScan2.BtScanLib      '// BtScan2
    ''' <summary>
    ''' Activated fires each time the form regains focus. This flag keeps the scanner subscribed and
    ''' enabled only once per form instance.
    ''' </summary>
    Private scanHandler As Boolean = False      '// scanHandlerフラグ

    '*******************************************************
    'DataGrid Data Variables
    '*******************************************************
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer            '登録件数チェク 0:未登録　1:登録ずみ

    ''************************Public Sub New
    ''************************Public Sub New
    ''************************Public Sub New

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        MyBase.New()
        InitializeComponent()

    End Sub
    ''************************Form Key Change
    ''************************Form Key Change
    ''************************Form Key Change

    Private Sub frm1E50_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        'Define KeyEvent
        Select Case e.KeyCode.ToString()
            Case Keys.Enter.ToString

            Case Keys.F1.ToString()
            Case Keys.F2.ToString()
                ' F2 is the only key that leaves this screen; codes arrive through the scanner
                ' event, not Enter.
                gintStatus = 29
                sReleaseScan()
                Me.Close()
            Case Else

        End Select


    End Sub
    '''************************Form Load 
    '''************************Form Load 
    '''************************Form Load 

    Private Sub frm1E50_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim intRtn As Integer
        Dim strMsg As String

        'Resolution Check and Change VGA to QVGA
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If
        'Set Status Data Reset

        Try
            mint1E50status = M1E50_STATUS.INIT
            '画面表示設定
            sDisp1E50()

            '処理開始
            sMain()

        Catch oExcept As Exception
            ' A load failure leaves with the same status 29 as F2.
            gintStatus = 29
            sErrLog(gAppName, "frm1E50_Load", oExcept.ToString())
            sReleaseScan()
            Me.Close()
            Exit Sub
        End Try
    End Sub

    ''******************************************************************************
    'Function Name   :sDisp1E50
    ''******************************************************************************
    'Parameters      :None
    'Return          :None
    ''******************************************************************************
    Private Sub sDisp1E50()
        wfName.Text = gstrctKDHT.strUserName
    End Sub

    ''*********************************************************************************
    '' <procedure> btScanLib_OnScan </procedure>                            
    '' <summary> EventHandler </summary>                            
    '' <returns> None </returns>
    '' <param name="result"></param>
    ''********************************************************************************

    Private Sub btScanLib_OnScan(ByVal result As String)

        Dim strInput As String
        Dim intRtn As Integer


        strInput = result

        'CodeCheck
        If fCheckCode(strInput) = False Then
            ' A code rejected by fCheckCode is dropped with no beep, log or status change.
            Return
        End If

        ' Trailing spaces are trimmed, so the 14-character length check counts only the code
        ' itself.
        intRtn = fProcInput(RTrim(strInput))
        ' fProcInput returns -1 only when it threw. Every other outcome, including a failed label
        ' write, returns 0.
        If intRtn <> 0 Then
            'Database Error
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        ' INIT means nothing has been recorded yet.
        Select Case mint1E50status

            Case M1E50_STATUS.INIT
                '初期処理で待機中に登録要求をされた場合
                'Do Nothing

            Case M1E50_STATUS.NOTCD
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                sOutputLog(gstrctPicsIni.strOutput_KDPL, "KDPL1E50", "OP************", strInput)
                Exit Sub

            Case M1E50_STATUS.DONE

                'common.pltファイル作成（タスク間通信ファイル）
                fMakeCommandFile("ERACE_PAL ", "START_NOTPACK       ")
                'Structure Initialize
                gstrctPLDispHead.initialize()
                gstrctPLDispData.initialize()

                ' Unsubscribe and disable before closing so later scans do not reach this form.
                RemoveHandler scanLib.OnScan, New ScanEventHandler(AddressOf btScanLib_OnScan)
                scanLib.Disable()

                gintStatus = 3
                Me.Close()

        End Select

    End Sub

    Public Sub sMain()

    End Sub

    ''*********************************************************************************
    '' <procedure> fProcInput </procedure>                            
    '' <summary>  Process Input Data </summary>                            
    '' <returns> 0　=　Success, -1 = Error  </returns>
    '' <param name="pstrInput"></param>
    ''********************************************************************************
    Private Function fProcInput(ByVal pstrInput As String) As Integer

        ' This is the default for the exception path; every path that finishes normally sets 0.
        fProcInput = -1


        Try

            'パレット情報ダンボール情報 and Other Bar Code
            If pstrInput.StartsWith("OP") = True Then
                ' This is tested before the length check, which it would also pass, so this fixed
                ' code always ends as NOTCD.
                If pstrInput = "OP999999999999" Then
                    mint1E50status = M1E50_STATUS.NOTCD
                Else

                    If pstrInput.Length = 14 Then


                        Dim intRtnx As Integer
                        Dim strFileName As String               'ファイル名
                        Dim intRtn As Integer                   '戻り値
                        Dim strPath As String                   '作成するフォルダーのパス
                        ' Mid from position 3 drops the OP prefix, leaving the 12 characters that
                        ' follow.
                        intRtnx = fEditIPAddress(Mid(pstrInput, 3))
                        If intRtnx = 0 Then
                            '一応パスを取得
                            strPath = fgetAppPath() & "FTP"

                            'フォルダーの作成 
                            intRtn = fMakeFolder(strPath, 0)
                            ' For example, tail 123456789012 and strHdNo 05 give
                            ' FTP\12345678901205.DAT under the application path.
                            strFileName = strPath & "\" & Mid(pstrInput, 3) & gstrctKDHT.strHdNo & ".DAT"

                            ' If the folder cannot be made, no file is written and the status is
                            ' set to NOTCD, so the caller gives the NG beep.
                            If intRtn = -1 Then
                                mint1E50status = M1E50_STATUS.NOTCD
                                fProcInput = 0
                                GoTo ExitProc

                            End If


                            'ファイル書き込み処理
                            intRtn = fMakeLabelData(strFileName, 1)

                            ' Only a successful label write marks DONE. On failure the status
                            ' is set to NOTCD and the code can be scanned again.
                            If intRtn = 0 Then
                                mint1E50status = M1E50_STATUS.DONE
                            Else
                                mint1E50status = M1E50_STATUS.NOTCD
                            End If


                            fProcInput = 0
                            GoTo ExitProc
                        Else
                            mint1E50status = M1E50_STATUS.NOTCD
                        End If

                    Else
                        mint1E50status = M1E50_STATUS.NOTCD
                        fProcInput = 0
                        GoTo ExitProc
                    End If
                End If
            Else
                mint1E50status = M1E50_STATUS.NOTCD
            End If

            fProcInput = 0

            'Exception
        Catch oExcept As Exception
            sErrLog(gAppName, "fProcInput", oExcept.ToString())
        End Try

ExitProc:
    End Function

    Private Sub sReleaseScan()
        If scanHandler = True Then
            RemoveHandler scanLib.OnScan, New ScanEventHandler(AddressOf btScanLib_OnScan)
            scanLib.Disable()
        End If
        scanHandler = True
    End Sub

    Private Sub frm1E50_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'HT Hard KeyCode Read Using Class BarcodeReader 
        If scanHandler = False Then
            scanLib = BtScan2.BtScanLib.getInstance()
            AddHandler scanLib.OnScan, New ScanEventHandler(AddressOf btScanLib_OnScan)
            scanHandler = True
            scanLib.Debug = False
            scanLib.Enable()
        End If
    End Sub

End Class

' Lets a handheld scanner user store a new dotted address for the current section. A 14-character
' scan starting "OP" is reshaped by fEditIPAddress and written into the SECTION row's Hinmei
' column. The same value, padded to twelve digits, goes into gstrctKDPL.strIPAddress. The row is
' picked by the center code, section ID and section already held in gstrctKDPL. Activated attaches
' the shared BtScanLib once; each scan passes fCheckCode, then fProcInput sets mint1013status, and
' btScanLib_OnScan turns that status into an NG beep or a gintStatus value followed by Close.
Imports CaseInfo.modConst
Imports CaseInfo.modConstKDPL
Imports CaseInfo.modConstMakeAP
Imports CaseInfo.modPublicPL050
Public Class ItemEditForm

    ''' <summary>
    ''' Shared scanner object from BtScan2.BtScanLib.getInstance, assigned on the first activation
    ''' only.
    ''' </summary>
    Dim btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' True while btScanLib_OnScan is attached. It stops Activated from attaching the handler again
    ''' each time the form regains focus, which would run every scan more than once.
    ''' </summary>
    Dim scanHandler As Boolean = False

    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
    ''' <summary>
    ''' Result of the latest fProcInput call. btScanLib_OnScan reads it right after that call to
    ''' choose between refusing the scan, saving and closing, or returning to the menu.
    ''' </summary>
    Public mint1013status As Integer

    ''' <summary>
    ''' Values fProcInput leaves in mint1013status: NOTCD refuses the scan and keeps the form open,
    ''' DONE closes with gintStatus 3, MENUBACK closes with gintStatus 2.
    ''' </summary>
    Enum M1013_STATUS As Integer
        INIT = 0
        MENUBACK = 1
        NOTCD = 2
        DONE = 3
    End Enum

    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : キーダウン
    '       備考 : none
    '       返送 : none
    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub frm1013_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Only F2 acts; Return and F1 are caught and ignored. F2 detaches the scanner only when
        ' scanHandler is set, so it does not touch btScanLib before Activated has assigned it.
        Select Case e.KeyCode.ToString()
            Case "Return"
            Case "F1"
            Case "F2"
                '処理終了
                If scanHandler = True Then
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    scanHandler = False
                End If
                ' 29 is the same exit code the load failure path writes.
                gintStatus = 29
                Me.Close()
            Case Else
        End Select
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : form load
    '       備考 : none
    '       返送 : none
    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub frm1050_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' On a 240-pixel-wide screen the form is passed to VGAtoQVGA before anything is displayed.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            VGAtoQVGA(Me)
        End If

        Dim intErr As Integer = 0

        ' An exception from the display or sMain is logged under gAppName, and the form closes
        ' with gintStatus 29.
        Try
            'ステートマシンの初期化
            mint1013status = M1013_STATUS.INIT

            '画面表示
            sDisp1013()

            '処理本文
            sMain()

        Catch ex As Exception
            '処理終了
            gintStatus = 29
            sErrLog(gAppName, "frm1013_Load", ex.ToString())
            Me.Close()
            Exit Sub
        End Try

    End Sub

    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : Disaplay on Control Visual Function
    '       備考 : None
    '       返送 : None
    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub sDisp1013()

        '「氏名」
        wfName.Text = gstrctKDHT.strUserName

    End Sub

    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : scan Code 処理
    '       備考 : none
    '       返送 : none
    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strScan As String = result
        Dim intRet As Integer

        ' Scans refused by fCheckCode only produce an NG beep; fProcInput is not called and
        ' mint1013status keeps its last value.
        If fCheckCode(strScan) = False Then
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Exit Sub
        End If

        ' Trailing spaces are trimmed for parsing, but the NOTCD log entry below records the
        ' untrimmed scan.
        intRet = fProcInput(RTrim(strScan))

        ' A 0 return means fProcInput has set mint1013status. -1 comes only from its exception
        ' handler and shows the DB Error box while the form stays open for another scan.
        If intRet = 0 Then

            Select Case mint1013status
                Case M1013_STATUS.INIT
                ' NOTCD: the scan is refused with an NG beep and logged through sOutputLog with
                ' the raw text; the scanner stays attached.
                Case M1013_STATUS.NOTCD

                    'キー入力を受け付けない
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    sOutputLog(gstrctPicsIni.strOutput_KDPL, "KDPL1E", "OP************", strScan)
                    Exit Sub

                ' DONE: the address is already stored, so the handler is detached and the scanner
                ' disabled before closing with gintStatus 3.
                Case M1013_STATUS.DONE

                    '終了
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    gintStatus = 3

                    Me.Close()

                Case M1013_STATUS.MENUBACK
                    'btScanLibイベント削除
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = 2
                    Me.Close()
                Case Else

                    '処理なし

            End Select
        Else
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        End If
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : Main処理
    '       備考 : none
    '       返送 : none
    '----------------------------------------------------------------------------------------------------------------------------
    Public Sub sMain()
        '処理なし
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : キー入力内容判定
    '       備考 : none
    '       返送 : none
    '----------------------------------------------------------------------------------------------------------------------------
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' Starts at -1 so that leaving through the Catch returns failure. Every path that finishes
        ' normally sets mint1013status and returns 0.
        fProcInput = -1

        Dim strWhereName() As String = New String(2) {}
        Dim strWhereItem() As String = New String(2) {}

        Dim strUpdateName() As String = New String(0) {}
        Dim strUpdateItem() As String = New String(0) {}

        Const sProcName As String = "fProcInput"

        Dim strTemp As String
        Dim strVal As String()

        Dim strQuery As String

        Try
            ' The fixed code OP999999999999 is tested before the length check because it is also
            ' 14 characters and would otherwise be treated as an address. Any other OP scan of a
            ' different length is refused as NOTCD.
            If pstrInput.StartsWith("OP") = True Then
                'IPアドレス設定メニュー
                If pstrInput = "OP999999999999" Then
                    'リモートコントロール機能：シャットダウン
                    mint1013status = M1013_STATUS.NOTCD

                ElseIf pstrInput.Length = 14 Then
                    'IPアドレス設定メニュー：IPアドレス入力

                    ' 不要なデータを削除
                    strTemp = Mid(pstrInput, 3)

                    ' 入力された内容を整形
                    If fEditIPAddress(strTemp) = 0 Then

                        ' 移動項目を入力
                        strWhereName(0) = "CenterCode"
                        ' The WHERE values come from gstrctKDPL, not from the scan, so the update
                        ' touches only the SECTION row of the section already selected.
                        strWhereName(1) = "SectionID"
                        strWhereName(2) = "Section"
                        strWhereItem(0) = gstrctKDPL.strCenterCode
                        strWhereItem(1) = gstrctKDPL.strSectionID
                        strWhereItem(2) = gstrctKDPL.strSection

                        strQuery = ""

                        ' Each value is wrapped in single quotes with embedded quotes doubled, and
                        ' the three conditions are joined with "and".
                        strQuery = strWhereName(0) + " = '" + Replace(strWhereItem(0), "'", "''") + "'"
                        strQuery &= " and " + strWhereName(1) + " = '" + Replace(strWhereItem(1), "'", "''") + "'"
                        strQuery &= " and " + strWhereName(2) + " = '" + Replace(strWhereItem(2), "'", "''") + "'"

                        ' The reshaped text is stored in Hinmei, the column SectionEntryForm later
                        ' reads back and splits on dots.
                        affected_rows = dbClient.Execute("UPDATE SECTION SET Hinmei='" + Replace(strTemp, "'", "''") + "' WHERE " + strQuery)

                        ' Expects four dot-separated parts once fEditIPAddress returns 0. Each
                        ' part is left-padded to three digits, so parts 1, 22, 333 and 4 give
                        ' 001022333004. Fewer parts raise an exception that lands in the Catch and
                        ' returns -1.
                        strVal = Split(strTemp, ".")
                        gstrctKDPL.strIPAddress = strVal(0).PadLeft(3, "0"c) + strVal(1).PadLeft(3, "0"c) + strVal(2).PadLeft(3, "0"c) + strVal(3).PadLeft(3, "0"c)
                        mint1013status = M1013_STATUS.DONE
                    Else
                        ' A non-zero result from fEditIPAddress refuses the scan without touching
                        ' the database.
                        mint1013status = M1013_STATUS.NOTCD
                    End If
                Else
                    mint1013status = M1013_STATUS.NOTCD
                    fProcInput = 0
                    Exit Function
                End If
            ElseIf pstrInput = "OCMENUBACK" Then
                mint1013status = M1013_STATUS.MENUBACK
            Else
                'その他
                mint1013status = M1013_STATUS.NOTCD
            End If

            fProcInput = 0

        Catch exp As Exception
            ' Logged under this method's name; the -1 set at the top stays as the return value.
            sErrLog(gAppName, sProcName, exp.ToString())
            Exit Function
        End Try

    End Function

    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : フォームがアクティブになった直後に発生します
    '       備考 : none
    '       返送 : none
    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub frm1013_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activated fires every time the form regains focus. The flag makes attaching the handler
        ' and enabling the scanner happen once per form instance.
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub
End Class

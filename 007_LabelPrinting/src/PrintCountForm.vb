' Runs a scan-driven screen that writes label data for the current item group to a .DAT file under
' the application's FTP folder. Activated hooks the scanner once. Each scan passes through
' fCheckCode and then fProcInput, which records the outcome in mint5050status. The scan handler
' acts on that status: NOTCD beeps and shows an error, DONE resets the item-code check data and
' closes the form, and INIT leaves the form open for another scan. F2 and the DONE path both
' unhook and disable the scanner before closing.
Imports System.IO
Public Class PrintCountForm
    Inherits System.Windows.Forms.Form

    Private btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Guards Activated so the scan handler is attached only the first time; Activated can fire
    ''' again, and a second AddHandler would run btScanLib_OnScan twice per scan.
    ''' </summary>
    Private scanHandler As Boolean = False

    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    ''' <summary>
    ''' Written by fProcInput and read by btScanLib_OnScan right after fProcInput returns 0; holds
    ''' an M5050_STATUS value.
    ''' </summary>
    Public mint5050status As Integer
    ' Cartons printed and then checked: this carton (1), or every carton of the group (0) where a program prints once the group is packed.
    Protected mintLabelFlag As Integer = gLABEL_FLAG_ONE

    'formのサイズ調整用のため、追加をする必要あり

    Public Sub New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    Private Sub frm5050_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Keys are matched by their enum name; F1 is matched but does nothing.
        Select Case e.KeyCode.ToString
            Case "F1"
            Case "F2"
                ' The handler is removed and the scanner disabled before Close, so scans stop
                ' reaching this form once it ends.
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = G_STATUS_END
                Call Me.Close()
                Exit Sub
        End Select
    End Sub

    Private Sub frm5050_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'VGA->QVGA対応
        If Screen.PrimaryScreen.Bounds.Width = 240 Then Call resolution.VGAtoQVGA(CType(Me, Control))

        ' Any exception while initialising is logged and closes the form with G_STATUS_END.
        Try
            Me.mint5050status = M5050_STATUS.INIT
            Call sDisp5050()
            Call sMain()

        Catch ex As Exception
            gintStatus = G_STATUS_END
            Call sErrLog(gAppName, "frm5050_Load", ex.ToString)
            Call Me.Close()
        End Try
    End Sub

    Private Sub sDisp5050()
        ' The print count field always starts at 1.
        Me.wfPrtCnt.Text = "1"
        Me.wfName.Text = gstrctKDHT.strUserName
    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)
        ' A code that fails fCheckCode gets an NG beep and a message and never reaches fProcInput,
        ' so mint5050status keeps its previous value.
        If fCheckCode(result) = False Then
            Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
            fFnc_WrpMsg("E", G_CONST_MID_E5E85, "ND", 1)
            Exit Sub
        End If

        ' fProcInput returns 0 on every path that does not throw, so Case Else runs only when it
        ' caught an exception.
        Select Case fProcInput(RTrim(result))
            Case 0
                '2012-07-06 KDPPスキャンイベントを制御するため追加
                Select Case Me.mint5050status
                    ' NOTCD means the scan was not a usable OP code; the raw scan is written to
                    ' the CALNOREX log.
                    Case M5050_STATUS.NOTCD
                        Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                        Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E85", "OP************", result)
                        Call fFnc_WrpMsg("E", G_CONST_MID_E5E85, "ND", 1)
                        Exit Sub
                    ' INIT, left when folder creation or label output failed, matches no case, so
                    ' the form stays open.
                    Case M5050_STATUS.DONE
                        '初期化！
                        gstrctChkItemCode.initialize()
                        Call fInitItemCode(gstrctChkItemCode, mintLabelFlag)
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 10
                        Call Me.Close()
                End Select
            Case Else
                MessageBox.Show("    Push 1", _
                                            "DB Error", MessageBoxButtons.OK, _
                                            MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Select
    End Sub

    Public Sub sMain()
        Return
    End Sub

    Private Function fProcInput(ByVal pstrInput As String) As Integer
        'Caution:Check JAN before calling this function

        Dim strExportPath As String
        Dim tmpInt As Integer
        Dim tmpInt2 As Integer

        Dim strHead(2) As String
        Dim strData(2) As String

        Dim arHead(0) As String
        Dim arData(0) As String

        fProcInput = -1
        Try
            ' Example: "OP192168001010" has length 14 and a numeric tail, so it writes
            ' FTP\192168001010 followed by strHdNo and ".DAT"; the file name uses the 12 digits as
            ' scanned.
            If pstrInput.StartsWith("OP") = True Then
                ' This code is also 14 characters long, so it must be tested before the length
                ' check.
                If pstrInput = "OP999999999999" Then
                    Me.mint5050status = M5050_STATUS.NOTCD
                ElseIf pstrInput.Length = 14 Then
                    ' A non-numeric tail sets NOTCD below and falls through to the final Return 0.
                    If fEditIPAddress(Mid(pstrInput, 3)) = 0 Then
                        strExportPath = fgetAppPath() & "\FTP"
                        tmpInt2 = fMakeFolder(strExportPath, 0)
                        strExportPath &= "\" & Mid(pstrInput, 3) & gstrctKDHT.strHdNo & ".DAT"

                        ' Status is reset before output, so any failure after this point leaves
                        ' INIT rather than a stale DONE.
                        Me.mint5050status = M5050_STATUS.INIT
                        If tmpInt2 = -1 Then
                            '万万が一フォルダが作成できないパターンがあるのだろうか・・
                            fFnc_WrpMsg("E", G_CONST_MID_E5E93, "ND", 1)
                            Return 0
                        End If

                        '商品登録済アイテムのAP作成
                        If fUpdateAP(gstrctCALNOREX.strItemGr) = -1 Then
                            ' A failed fUpdateAP only shows a message; label data is still
                            ' written.
                            fFnc_WrpMsg("E", G_CONST_MID_E5E94, "ND", 1)
                        End If
                        tmpInt = fMakeLabelData(gstrctCALNOREX.strItemGr, strExportPath, mintLabelFlag)

                        ' Only a 0 result from fMakeLabelData leads to DONE and closes the form.
                        If tmpInt = 0 Then
                            Me.mint5050status = M5050_STATUS.DONE
                        Else
                            fFnc_WrpMsg("E", G_CONST_MID_E5E91, "ND", 1)
                            '出力エラー
                        End If
                        Return 0
                    Else
                        Me.mint5050status = M5050_STATUS.NOTCD
                    End If
                Else
                    Me.mint5050status = M5050_STATUS.NOTCD
                    Return 0
                End If

            Else
                Me.mint5050status = M5050_STATUS.NOTCD
            End If

            Return 0

        Catch ex As Exception
            Call sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try

    End Function

    Private Function fEditIPAddress(ByRef pstrIPAddress As String) As Integer
        ' Returns 0 after splitting a numeric string into four 3-character groups joined with
        ' dots, or -1 if the string is not numeric or an error occurs.
        fEditIPAddress = -1
        Try
            If IsNumeric(pstrIPAddress) Then
                '3桁くぎりアドレス編集用

                Dim strTemp As String

                ' Example: "192168001010" splits into "192", "168", "001" and "010"; each group
                ' goes through fIntZerosapress before joining.
                strTemp = fIntZerosapress(Mid(pstrIPAddress, 1, 3)) & "." & _
                          fIntZerosapress(Mid(pstrIPAddress, 4, 3)) & "." & _
                          fIntZerosapress(Mid(pstrIPAddress, 7, 3)) & "." & _
                          fIntZerosapress(Mid(pstrIPAddress, 10, 3))

                pstrIPAddress = strTemp
                Return 0
            End If

        Catch ex As Exception
            Call sErrLog(gAppName, "fEditIPAddress", ex.ToString)
        End Try

    End Function

    '----------------------------
    '2011-04-06 フォルダを作成するファンクション追加
    '----------------------------
    Private Function fMakeFolder(ByVal pstrFolder As String, ByVal intAttr As Integer) As Integer
        ' Returns 0 when the folder already exists or is created, and -1 when creation throws.
        fMakeFolder = -1
        Try
            If Directory.Exists(pstrFolder) = False Then
                Directory.CreateDirectory(pstrFolder)
            End If
            Return 0
        Catch ex As Exception
            Call sErrLog(gAppName, "fMakeFolder", ex.ToString)
        End Try
    End Function

    Private Sub frm5050_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If (Me.scanHandler = False) Then
            ' btScanLib is assigned here, so KeyDown and OnScan depend on the form having been
            ' activated first.
            btScanLib = BtScan2.BtScanLib.getInstance
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            Me.scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub

    Public Enum M5050_STATUS
        INIT = 0
        MENUBACK = 1
        NOTCD = 2
        DONE = 3
    End Enum
End Class

Imports ELVINEX.resolution
Imports ELVINEX.modPublic
Public Class ScanInputForm

    ''' <summary>
    ''' Holds the outcome of the latest scan as set by fProcInput; MENUBACK is not assigned anywhere
    ''' in this form.
    ''' </summary>
    Public Enum M2E85_STATUS
        INIT = 0
        MENUBACK = 1
        NOTCD = 2
        DONE = 3
    End Enum

#Region "変数定義"
    Dim btScanLib As BtScan2.BtScanLib      'バーコードリーダー用
    ''' <summary>
    ''' True while btScanLib_OnScan is attached; Activated and Closed test it so that the handler is
    ''' added once and removed once.
    ''' </summary>
    Dim scanHandler As Boolean = False
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer            'DB操作による影響を受けた行数を含む情報
    Public mint2E85status As Integer
#End Region


    Private Sub frm2E85_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim strKey As String = e.KeyCode.ToString()

        Select Case strKey
            Case "F1"
            Case "F2"
                gintStatus = 24
                Me.Close()
            Case Else
        End Select

    End Sub
    Private Sub frm2E80_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Const cFuncName As String = "frm2E80_Load"

        Try

            mint2E85status = M2E85_STATUS.INIT
            sDisp2E85()

            Call sMain()

        Catch ex As Exception

            gintStatus = 24

            Call modPublic.sErrLog(modConst.gAppName, cFuncName, ex.ToString)

            Me.Close()

        End Try

    End Sub
    Private Sub sDisp2E85()
        Me.wfPrtCnt.Text = CStr(gstrctPPDisp.intNumOfCase)
        Me.wfName.Text = gstrctKDHT.strUserName
    End Sub
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strTemp As String
        Dim intRet As Integer

        strTemp = result

        ' A code rejected by fCheckCode beeps, shows the message and returns without calling
        ' fProcInput or changing mint2E85status.
        If fCheckCode(strTemp) = False Then
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            fFnc_WrpMsg("E", G_CONST_MID_E2E85, "ND", 1)
            Return
        End If

        mint2E85status = M2E85_STATUS.INIT
        ' Trailing spaces are trimmed first, so "OP" plus 12 characters followed by padding still
        ' meets the 14-character test in fProcInput; the log below still records the untrimmed
        ' text.
        intRet = fProcInput(RTrim(strTemp))

        If intRet = 0 Then

            ' mint2E85status is reset to INIT before each scan. A failure that leaves it alone
            ' falls through the INIT case.
            Select Case mint2E85status

                Case M2E85_STATUS.INIT

                Case M2E85_STATUS.NOTCD

                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E85", "OP************", strTemp)

                    '未登録コード読込
                    Call fFnc_WrpMsg("E", G_CONST_MID_E2E85, "ND", 1)
                    Return

                Case M2E85_STATUS.DONE

                    ' A nonzero result from fClearSKey only shows a message; the reset and close
                    ' below still run.
                    intRet = fClearSKey()

                    If intRet <> 0 Then

                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                    End If

                    '初期化
                    gstrctChkItemCode.initialize()

                    'Initialize
                    Call fInitItemCode(gstrctChkItemCode, 0)

                    ' The scanner is detached and disabled before Close, so no further scan
                    ' reaches this form while it shuts down.
                    RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan

                    btScanLib.Disable()

                    gintStatus = 4   'ISBN読込
                    Me.Close()

                Case M2E85_STATUS.MENUBACK
                Case Else
            End Select

        Else
            ' A nonzero return means fProcInput caught and logged an exception, and mint2E85status
            ' is then not examined.
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        End If


    End Sub

    Public Sub sMain()
    End Sub
    ''' <summary>
    ''' Returns 0 unless an exception is caught, in which case it logs it and returns -1. For
    ''' example, "OP999999999999" gives NOTCD; "OP" plus 12 characters accepted by fEditIPAddress
    ''' gives DONE when fMakeLabelData returns 0; any other input gives NOTCD.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer

        Const cFuncName As String = "fProcInput"
        Dim intRet As Integer

        Dim aryStr1() As String
        Dim aryStr2() As String
        Dim strFileName() As String
        Dim strAPName() As String
        Dim strDat As String
        Dim intRes As Integer


        ReDim aryStr1(2)
        ReDim aryStr2(2)
        ReDim strFileName(0)
        ReDim strAPName(0)

        intRet = -1

        Try

            If pstrInput.StartsWith("OP") = True Then

                If pstrInput = "OP999999999999" Then

                    mint2E85status = M2E85_STATUS.NOTCD

                Else
                    If pstrInput.Length = 14 Then

                        'IPアドレスの妥当性をチェックする
                        If fEditIPAddress(Mid(pstrInput, 3)) = 0 Then

                            strDat = fgetAppPath() & "\FTP"

                            'データ作成先にフォルダーの作成
                            intRes = fMakeFolder(strDat, 0)

                            ' The file name is the 12 characters after "OP", then
                            ' gstrctKDHT.strHdNo, then ".DAT", inside the FTP folder under
                            ' fgetAppPath.
                            strDat = strDat & "\" & Mid(pstrInput, 3) & gstrctKDHT.strHdNo & ".DAT"

                            ' If the folder cannot be made, status stays INIT, so the caller's
                            ' Select does nothing more after this message.
                            If intRes = -1 Then

                                Call fFnc_WrpMsg("E", G_CONST_MID_E2E93, "ND", 1)
                                intRet = 0
                                Exit Try

                            End If

                            If gstrctKDHT.bLinkFlag = True Then

                                'アプリパラメータ更新 
                                If LabelPrinting.modPublicMakeAP.fUpdateAP(gstrctCALNOREX.strItemGr) = -1 Then
                                    Call fFnc_WrpMsg("E", G_CONST_MID_E2E94, "ND", 1)

                                End If
                            End If
                            '送信データ作成
                            intRes = fMakeLabelData(gstrctCALNOREX.strItemGr, strDat, 0)

                            ' On failure the status stays INIT, so the form stays open for another
                            ' scan.
                            If intRes = 0 Then
                                mint2E85status = M2E85_STATUS.DONE
                            Else
                                Call fFnc_WrpMsg("E", G_CONST_MID_E2E91, "ND", 1)
                            End If

                            intRet = 0
                            Exit Try

                        End If

                    End If

                    ' Reached when the length is not 14 or when fEditIPAddress returns nonzero.
                    mint2E85status = M2E85_STATUS.NOTCD

                End If
            Else

                mint2E85status = M2E85_STATUS.NOTCD

            End If

            intRet = 0

        Catch ex As Exception

            Call modPublic.sErrLog(modConst.gAppName, cFuncName, ex.ToString)

        End Try

        Return intRet

    End Function

    Private Sub frm2E85_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed

        If Me.scanHandler = True Then
            RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
            scanHandler = False
        End If

    End Sub

    Private Sub frm2E85_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If Me.scanHandler = False Then

            ' The reader is enabled only after the handler is attached, so no scan arrives before
            ' btScanLib_OnScan can receive it.
            Me.btScanLib = BtScan2.BtScanLib.getInstance()

            AddHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan

            scanHandler = True

            btScanLib.Debug = False

            btScanLib.Enable()

        End If

    End Sub
End Class

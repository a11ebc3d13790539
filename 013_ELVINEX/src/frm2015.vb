' A scanner-driven handheld screen that waits for a barcode scan or a key press, then ends by
' setting the global gintStatus and closing, so the caller picks the next screen from that status.
' Loading scales the layout for small screens, resets the shared display structure and shows
' title, section and user name. Activation attaches the scan handler once, guarded by scanHandler.
' Scans are validated, classified by fProcInput into mint2015status, then acted on. Enter runs
' fMakePackCP and fUpdateHTCTRL and maps their result codes to statuses.
Option Strict Off
Option Explicit On

Imports ELVINEX.modConstCALNOREX
Imports ELVINEX.modPublicKD
Imports BtrieveDbClientLib
Imports System.IO.Directory

Public Class frm2015
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' INIT is set on load; MENUBACK, SHUTDOWN and NOTCD are set by fProcInput from the scanned
    ''' text.
    ''' </summary>
    Enum M2015_STATUS
        INIT
        MENUBACK
        SHUTDOWN
        NOTCD
        DONE
    End Enum

    Private btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' True while btScanLib_OnScan is attached, so repeated Activated events do not attach it
    ''' twice.
    ''' </summary>
    Private scanHandler As Boolean = False

    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
    ''' <summary>
    ''' Holds an M2015_STATUS value as an Integer and is read by the scan handler after fProcInput.
    ''' </summary>
    Public mint2015status As Integer

    Private Sub frm2015_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '画面の解像度を設定
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try

            mint2015status = M2015_STATUS.INIT

            '出力構造体初期化
            gstrctPPDisp.initialize()

            sDisp2015()

            sMain()


        Catch ex As Exception

            ' Any exception during loading closes the form with KD_MSC_ERR, so the caller sees an
            ' error status.
            gintStatus = KD_PP0000_STS.KD_MSC_ERR
            Call sErrLog(gAppName, "frm2015_Load", ex.ToString)

            Me.Close()

        End Try

    End Sub

    Private Sub sDisp2015()

        '画面項目の設定
        wfTitle.Text = gstrctKDHT.strTitle
        wfSection.Text = gstrctCALNOREX.strSectionName
        wfName.Text = gstrctKDHT.strUserName

    End Sub
    Private Sub btScanLib_OnScan(ByVal result As String)

        ' A code that fails fCheckCode gives an NG beep and a message; the scan is dropped and the
        ' status is left unchanged.
        If fCheckCode(result) = False Then
            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Call fFnc_WrpMsg("E", G_CONST_MID_E2E05, "ND", 1)
            Exit Sub
        End If

        ' fProcInput returns K_PROC_CONTINUE unless it threw, so the DB error message appears only
        ' on an exception.
        Select Case fProcInput(RTrim(result))

            Case K_PROC_CONTINUE

            Case Else

                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub

        End Select

        ' For example, scanning "OCMENUBACK" sets MENUBACK, which gives KD_NORMAL2 and closes the
        ' form. Any other valid code gives NOTCD, which does nothing, so the form stays open for
        ' the next scan.
        Select Case mint2015status

            Case M2015_STATUS.INIT

                '4:正常
                '次画面へ移行
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()

                gintStatus = KD_PP0000_STS.KD_NORMAL4
                Me.Close()
            Case M2015_STATUS.MENUBACK

                '2:戻る
                '前画面へ戻る
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()

                gintStatus = KD_PP0000_STS.KD_NORMAL2
                Me.Close()

            Case M2015_STATUS.SHUTDOWN

                'オールクリア処理
                sFinishApp()

                gintStatus = KD_PP0000_STS.KD_MSC_ERR
                Me.Close()

            Case M2015_STATUS.NOTCD

        End Select

    End Sub

    Sub sMain()

    End Sub

    Private Function fProcInput(ByVal pstrInput As String) As Integer

        ' The default K_PROC_ERR survives only if an exception is caught below.
        fProcInput = K_PROC_ERR

        Try

            ' The comparisons are exact and case-sensitive; the caller only strips trailing spaces
            ' with RTrim.
            If pstrInput = "OCMENUBACK" Then
                mint2015status = M2015_STATUS.MENUBACK
                fProcInput = K_PROC_CONTINUE

            ElseIf pstrInput = "OCSHUTDOWN" Then
                mint2015status = M2015_STATUS.SHUTDOWN
                fProcInput = K_PROC_CONTINUE

            Else
                mint2015status = M2015_STATUS.NOTCD
                fProcInput = K_PROC_CONTINUE
            End If

        Catch ex As Exception
            Call sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try

    End Function

    Private Sub frm2015_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Dim strOutput As String             'エラーログ内容文

        ' Key codes are compared by name, so Keys.Return.ToString() matches the text "Return".
        Select Case e.KeyCode.ToString

            Case Keys.Return.ToString()

                Dim lngRtn As Integer

                lngRtn = fMakePackCP()

                ' K_PROC_ERR clears the stored Btrieve status and file name, then falls through to
                ' the common update path below.
                If lngRtn = K_PROC_ERR Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    gstrctCALNOREX.lngBtrvStatus = KD_CONST_Zero_LNG
                    gstrctCALNOREX.strErrBtrvFile = ""
                ElseIf lngRtn = K_PROC_DBERR Then
                    Call fFnc_WrpMsg("E", G_CONST_MID_E2E18, 1, 1)
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = KD_PP0000_STS.KD_NORMAL2
                    Me.Close()
                    Exit Sub
                ElseIf lngRtn = K_PROC_ERR_CTRL Then
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = KD_PP0000_STS.KD_NORMAL3
                    Me.Close()
                    Exit Sub
                ElseIf lngRtn = K_PROC_ERR_2015 Then
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = KD_PP0000_STS.KD_NORMAL20  'KD_PP2014Line
                    lngRtn = fUpdateHTCTRL()
                    If lngRtn = K_PROC_ERR Then
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    End If
                    Me.Close()
                    Exit Sub
                ElseIf lngRtn = K_PROC_DUP_IC Then
                    Call sOutputLog(gstrctPicsIni.strOutput_KDPL, _
                                    "KDPL1E17", _
                                    "A" & _
                                    "********************************", _
                                    strOutput)
                    Call fFnc_WrpMsg("E", G_CONST_MID_H2018, "ND", 4)
                ElseIf lngRtn = K_PROC_DUP_DATA Then
                    Call fFnc_WrpMsg("E", G_CONST_MID_E2E19, 1, 1)  '重複登録
                End If

                ' Reached by K_PROC_ERR, K_PROC_DUP_IC, K_PROC_DUP_DATA and any unlisted result.
                ' It updates control data, resets the scan count and closes with KD_CONTINUE6.
                lngRtn = fUpdateHTCTRL()
                If lngRtn = K_PROC_ERR Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If

                gstrctPPDisp.intNumOfScanned = 0

                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = KD_PP0000_STS.KD_CONTINUE6 'KD_PP2014
                Me.Close()

                Exit Sub

            Case "F1"   'F1ボタン

            Case "F2"   'F2ボタン

                'オールクリア処理
                If scanHandler Then
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    scanHandler = False
                End If
                gintStatus = KD_PP0000_STS.KD_MSC_ERR
                Me.Close()

                Exit Sub

        End Select

    End Sub

    Private Sub frm2015_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Not scanHandler Then
            ' The shared scanner instance gets the handler attached, debug output turned off, and
            ' is then enabled.
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub
End Class

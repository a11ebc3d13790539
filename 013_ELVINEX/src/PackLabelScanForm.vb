' Scan screen that takes a barcode from a shared scanner, turns a code of "OP" plus 12 characters
' into a label data file, then checks the pack against the database and closes with a result code
' in gintStatus. Activated attaches the scan handler once. On each scan, fProcInput sets
' mint2060status, and btScanLib_OnScan then branches on that status. fMakeLabelData3 builds the
' label list from gstrctDelvLabelData and passes it to fPrintProc2. Before every close triggered
' by a scan, the handler is removed and the scanner disabled.
Option Explicit On
Imports System.Data.SqlClient

Imports BtScan2

Public Class PackLabelScanForm

    Dim btScanLib As BtScanLib
    ''' <summary>
    ''' Set to True on the first activation so the scan handler is attached only once; without it
    ''' every reactivation would add another handler and one scan would be processed several times.
    ''' </summary>
    Dim scanHandler As Boolean = False
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    ''' <summary>
    ''' Result of the last fProcInput call, holding one of the M2060_STATUS values; btScanLib_OnScan
    ''' reads it right after fProcInput returns 0 to decide what to do.
    ''' </summary>
    Public mint2060status As Integer

    Public Enum M2060_STATUS
        INIT = 0
        MENUBACK
        NOTCD
        DONE
    End Enum

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frm2060_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Resolution
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If
        ' Any exception during setup is logged and closes the form with gintStatus 24.
        Try
            mint2060status = M2060_STATUS.INIT

            sDisp2060()

            sMain()

        Catch ex As Exception
            gintStatus = 24
            sErrLog(gAppName, "frm2060_Load", ex.ToString)
            Me.Close()
        End Try
    End Sub
    Private Sub sDisp2060()

        ' The displayed print count starts at 2 and becomes 3 when a delivery location is set;
        ' fMakeLabelData3 uses the same strDLoctn check to add a delivery label.
        Dim intCnt As Integer = 2

        If gstrctDelvLabelData.strDLoctn <> "" Then
            intCnt += 1
        End If

        'MEMO PrtCnt
        wfPrtCnt.Text = CStr(intCnt)

        'MEMO NAME
        wfName.Text = gstrctKDHT.strUserName

    End Sub

    ''' <summary>
    ''' Handles one scan. An invalid code gets an NG beep and the E2E85 message. Otherwise
    ''' fProcInput sets mint2060status, and the result decides whether the form stays open or closes
    ''' with a gintStatus code. On the DB error paths after a search, gstrctCALNOREX.intIndex is
    ''' decremented and the form stays open for another scan.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strBarcode As String = result

        If fCheckCode(strBarcode) = False Then
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            fFnc_WrpMsg("E", G_CONST_MID_E2E85, "ND", 1)
            Return
        End If


        Dim intFncRtn As Integer


        ' Trailing spaces are removed first, so the 14-character length check in fProcInput
        ' applies to the trimmed text.
        intFncRtn = fProcInput(RTrim(strBarcode))

        If intFncRtn = 0 Then
            ' INIT and MENUBACK do nothing here; fProcInput also returns INIT after it has already
            ' shown its own error message.
            Select Case mint2060status
                Case M2060_STATUS.MENUBACK

                ' A code that fProcInput could not use is logged together with the scanned text
                ' and rejected.
                Case M2060_STATUS.NOTCD
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    'MEMO LOG
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E85", "OP************", strBarcode)
                    fFnc_WrpMsg("E", G_CONST_MID_E2E85, "ND", 1)
                    Exit Sub
                Case M2060_STATUS.DONE
                    ' Result codes: -1 is a DB error, 0 goes on to the delivery check, -2 updates
                    ' the pack plan and finishes; any other value leaves the form open with no
                    ' message.
                    intFncRtn = fSearchPackCP(0)
                    Select Case intFncRtn
                        Case -1
                            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            ' Steps the index back by one before returning, leaving the form open
                            ' for another scan.
                            gstrctCALNOREX.intIndex -= 1
                            Exit Sub
                        Case 0
                            Select Case fCheckDelivery(0)
                                Case 0
                                    ' A result of 1 closes with status 7, -1 shows the DB error,
                                    ' and any other value closes with status 22.
                                    intFncRtn = fCheckPackCP(gstrctCALNOREX.strItemGr, "1")
                                    If intFncRtn = 1 Then
                                        ' The scanner comes from a shared instance, so the handler
                                        ' is removed and scanning disabled before closing;
                                        ' otherwise later scans would still call into this closed
                                        ' form.
                                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                                        btScanLib.Disable()
                                        gintStatus = 7
                                        Me.Close()
                                        Exit Sub
                                    ElseIf intFncRtn = -1 Then
                                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        gstrctCALNOREX.intIndex -= 1
                                        Exit Sub
                                    Else
                                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                                        btScanLib.Disable()
                                        gintStatus = 22
                                        Me.Close()
                                        Exit Sub
                                    End If
                                Case 1
                                    ' Any result other than -1 closes the form with status 8.
                                    intFncRtn = fSearchPackCP4Delv("", 0, 0)
                                    If intFncRtn = -1 Then
                                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        gstrctCALNOREX.intIndex -= 1
                                        Exit Sub
                                    Else
                                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                                        btScanLib.Disable()
                                        gintStatus = 8
                                        Me.Close()
                                        Exit Sub
                                    End If

                                Case Else
                                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    gstrctCALNOREX.intIndex -= 1
                                    Exit Sub
                            End Select
                        Case -2

                            ' The return value of fUpdatePackPlan is not checked; the flow
                            ' continues to the AP update either way.
                            fUpdatePackPlan()


                            'AP登録
                            If gstrctKDHT.bLinkFlag Then
                                ' When bLinkFlag is set and the AP update returns -1, E2E94 is
                                ' shown and the form stays open with the scanner still enabled;
                                ' otherwise the form closes with status 4.
                                If LabelPrinting.modPublicMakeAP.fUpdateAP(gstrctCALNOREX.strItemGr) = -1 Then
                                    fFnc_WrpMsg("E", G_CONST_MID_E2E94, "ND", 1)
                                    Exit Sub
                                End If
                            End If

                            RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                            btScanLib.Disable()
                            gintStatus = 4
                            Me.Close()
                            Exit Sub
                    End Select
                Case M2060_STATUS.INIT

            End Select
        Else
            ' fProcInput returns -1 only when it throws, so this box always follows a logged
            ' exception.
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Only writes a trace line; Load calls it after the display has been filled.
    ''' </summary>
    Public Sub sMain()
        Debug.WriteLine("Function " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " start. [" & Now & "]")

    End Sub

#Region "ファンクション"
    ''----------------------------------------------------------------------
    '' <fProcInput>
    ''
    '' <引数>
    ''      pstrInput : 受信文字
    '' <戻り値>
    ''      0:正常
    ''      -1：異常
    ''
    ''----------------------------------------------------------------------
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Debug.WriteLine("Function " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " start. [" & Now & "]")

        Dim strTargetValue() As String = New String(2) {}
        Dim strAttachedData() As String = New String(2) {}
        Dim strFilePathF45() As String = New String(0) {}
        Dim strFilePath3() As String = New String(0) {}
        Dim intRtn As Integer
        Dim intRtnPrint As Integer

        ' Starts as -1 and is set to 0 on every path that finishes without an exception.
        fProcInput = -1

        Try

            If pstrInput.StartsWith("OP") Then
                ' This fixed code is always treated as not usable.
                If pstrInput = "OP999999999999" Then
                    mint2060status = M2060_STATUS.NOTCD
                Else

                    ' Only "OP" followed by exactly 12 characters is processed. For example,
                    ' "OP123456789012" passes with strIpAdd "123456789012", while a 13- or
                    ' 15-character code becomes NOTCD.
                    If pstrInput.Length = 2 + 12 Then

                        Dim strIpAdd As String = Mid(pstrInput, 2 + 1)
                        If fEditIPAddress(strIpAdd) = 0 Then
                            Dim strFPath As String = fgetAppPath() + "\FTP"
                            intRtn = fMakeFolder(strFPath, 0)

                            ' The file name takes the 12 characters from pstrInput again rather
                            ' than from strIpAdd. For example, "OP123456789012" gives the FTP
                            ' folder, then "123456789012", then strHdNo and ".DAT".
                            Dim strFilePath As String = strFPath & "\" & Mid(pstrInput, 2 + 1) & gstrctKDHT.strHdNo & ".DAT"

                            ' Returns 0 with the status set to INIT, so OnScan does not also show
                            ' the DB error box.
                            If intRtn = -1 Then
                                mint2060status = M2060_STATUS.INIT
                                fFnc_WrpMsg("E", G_CONST_MID_E2E93, "ND", 1)
                                fProcInput = 0
                                Exit Function
                            End If


                            ' When writing fails, the status is set to INIT and 0 is returned, so
                            ' only the E2E91 message is shown.
                            intRtnPrint = fMakeLabelData3(strFilePath)
                            If intRtnPrint = 0 Then
                                'Change Status
                                mint2060status = M2060_STATUS.DONE
                            Else
                                mint2060status = M2060_STATUS.INIT
                                fFnc_WrpMsg("E", G_CONST_MID_E2E91, "ND", 1)
                            End If
                            fProcInput = 0
                            Exit Function
                        Else
                            ' A code rejected by fEditIPAddress falls through to the return of 0
                            ' below with the status NOTCD.
                            mint2060status = M2060_STATUS.NOTCD
                        End If
                    Else
                        mint2060status = M2060_STATUS.NOTCD
                        fProcInput = 0
                        Exit Function
                    End If
                End If
            Else
                'その他バーコードの場合RETURNS
                mint2060status = M2060_STATUS.NOTCD
            End If

            fProcInput = 0

        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Builds the label list for one print job. A parts label is always added, and a delivery label
    ''' is appended as a second entry when strDLoctn is not empty. fPrintInit is called with the
    ''' target file first, then fPrintProc2 receives the parallel type and data arrays. Only a 0
    ''' result from it gives 0; any other result or an exception gives -1.
    ''' </summary>
    Private Function fMakeLabelData3(ByVal pstrFilePath) As Integer
        Debug.WriteLine("Function " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " start. [" & Now & "]")
        fMakeLabelData3 = -1

        Dim intFuncRtn As Integer
        fMakeLabelData3 = -1

        Dim strTargetValue() As PRINT_TYPE
        Dim strAttachedData() As String

        Try

            Call fPrintInit(pstrFilePath)
            ReDim Preserve strTargetValue(0)
            strTargetValue(0) = PRINT_TYPE.PartsLabel
            ReDim Preserve strAttachedData(0)
            ' The fields are concatenated in this fixed order with no separator between them.
            strAttachedData(0) = gstrctDelvLabelData.strItemCode & gstrctDelvLabelData.strPQty & _
                                gstrctDelvLabelData.strPSerial & gstrctDelvLabelData.strPLoctn & _
                                gstrctDelvLabelData.strPHosoYou & gstrctDelvLabelData.strPHosoZai & _
                                gstrctDelvLabelData.strPCartonType & gstrctDelvLabelData.strKasoLine & _
                                gstrctDelvLabelData.strYYYYMMDDS & gstrctDelvLabelData.strPackSeq & _
                                gstrctDelvLabelData.strAlratra & gstrctDelvLabelData.strCase


            If gstrctDelvLabelData.strDLoctn <> "" Then
                ' ReDim Preserve grows both arrays to two entries and keeps index 0, so each label
                ' type stays paired with its data at the same index.
                ReDim Preserve strTargetValue(1)
                strTargetValue(1) = PRINT_TYPE.DeliveryLabel
                ReDim Preserve strAttachedData(1)
                strAttachedData(1) = gstrctDelvLabelData.strItemCode & gstrctDelvLabelData.strDQty & _
                                        gstrctDelvLabelData.strDSerial & gstrctDelvLabelData.strDLoctn & _
                                        gstrctDelvLabelData.strDHosoYou & gstrctDelvLabelData.strDHosoZai & _
                                        gstrctDelvLabelData.strDCartonType
            End If


            intFuncRtn = fPrintProc2(strTargetValue, strAttachedData, pstrFilePath)

            If intFuncRtn = 0 Then
                fMakeLabelData3 = 0
            End If


        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try

    End Function

#End Region

    Private Sub frm2060_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Debug.WriteLine("Function " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " start. [" & Now & "]")

        ' Runs only on the first activation: it fetches the shared scanner instance, attaches the
        ' handler and enables scanning.
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub
End Class

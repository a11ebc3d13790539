' Waits for barcode scans from the shared BtScan2 scanner and, for a 14-character code beginning
' with "OP", writes a label data file into an FTP folder under the application path. Activated
' attaches btScanLib_OnScan once. Each scan is checked by fCheckCode and then passed to
' fProcInput. fProcInput records its outcome in mint5E80status, and btScanLib_OnScan reads that
' value to decide whether to reject the scan, keep waiting or close. Both the DONE path and F2
' detach the handler and disable the scanner before closing, and they set gintStatus to tell the
' caller which screen comes next.
Imports LabelPrinting.modConst
Imports LabelPrinting.modConstDB
Imports LabelPrinting.modConstCALNOREX
Imports LabelPrinting.modPublic
Imports LabelPrinting.modPublicHT
Imports LabelPrinting.modPublicDB
Imports LabelPrinting.modPublic050
Imports LabelPrinting.modPublicMakeAP
Imports BtScan2

Public Class LabelPrintForm

    Private scanLib As BtScanLib
    ''' <summary>
    ''' Set once the handler is attached, so later Activated events do not add btScanLib_OnScan a
    ''' second time and run it twice for each scan.
    ''' </summary>
    Private scanHandler As Boolean = False
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    ''' <summary>
    ''' The outcomes fProcInput leaves for btScanLib_OnScan: INIT keeps the form open for another
    ''' scan, NOTCD rejects the scan, and DONE closes the form with gintStatus 10.
    ''' </summary>
    Enum M5E80_STATUS
        INIT
        MENUBACK
        NOTCD
        DONE
    End Enum

    Public mint5E80status As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub LabelPrintForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode.ToString
            Case "F1"
            Case "F2"

                ' The scanner is a shared instance, so it is detached and disabled here to stop it
                ' delivering scans to a closed form.
                RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                scanLib.Disable()
                gintStatus = G_STATUS_END
                Me.Close()

            Case Else
        End Select


    End Sub

    Private Sub LabelPrintForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        '   Change VGA
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            Call VGAtoQVGA(Me)
        End If
        '
        Try

            ' Starts each showing of the form in INIT, so no status is left over from an earlier
            ' scan.
            mint5E80status = M5E80_STATUS.INIT

            Call sDisp5E80()
            Call sMain()
            '

        Catch ex As Exception
            gintStatus = G_STATUS_END
            Call sErrLog(gAppName, "LabelPrintForm_Load", ex.ToString)
            Me.Close()
            Exit Sub
        End Try
    End Sub

    Private Sub sDisp5E80()

        ' The print count defaults to 1 on every load.
        Me.wfPrtCnt.Text = 1
        Me.wfName.Text = gstrctKDHT.strUserName
    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim data As String = result

        ' Codes that fail fCheckCode are rejected before fProcInput runs, so they never change
        ' mint5E80status.
        If fCheckCode(data) = False Then
            sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
            fFnc_WrpMsg("E", G_CONST_MID_E5E85, "ND", 1)
            Exit Sub
        End If

        Dim intRet As Integer

        ' Trailing spaces are trimmed first because fProcInput checks for an exact length of 14.
        intRet = fProcInput(RTrim(data))
        If intRet = 0 Then

            Select Case mint5E80status
                Case M5E80_STATUS.INIT


                ' A rejected code is written to the output log with its raw scan text, and the
                ' form stays open for another scan.
                Case M5E80_STATUS.NOTCD
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E85", "OP************", data)
                    fFnc_WrpMsg("E", G_CONST_MID_E5E85, "ND", 1)
                    Exit Sub
                Case M5E80_STATUS.DONE

                    ' The checked item code is reset before closing, so the next screen starts
                    ' from fresh item data.
                    gstrctChkItemCode.initialize()
                    fInitItemCode(gstrctChkItemCode, 1)
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 10

                    Me.Close()
                    Exit Sub
                Case M5E80_STATUS.MENUBACK
                Case Else
            End Select


        Else
            ' fProcInput returns nonzero only when it caught an exception, because every path that
            ' completes sets 0.
            MessageBox.Show("    Push 1", "DB Error", _
                  MessageBoxButtons.OK, _
                 MessageBoxIcon.Warning, _
                 MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
    End Sub


    Sub sMain()

    End Sub

    Private Function fProcInput(ByVal pstrInput As String) As Integer

        ' This -1 survives only when an exception is thrown, so callers must read mint5E80status
        ' to learn what happened.
        fProcInput = -1


        Dim strbarcode As String
        Dim intRet As Integer
        Dim strOutputPath As String
        Dim strValues() As String = New String(2) {}
        Dim strWhere() As String = New String(2) {}
        Dim strItemIPAddr() As String = New String(0) {}
        Dim strItemOData() As String = New String(0) {}

        Try


            ' For example, "OP999999999999" gives NOTCD. "OP192168001010" has length 14, so
            ' "192168001010" goes on to fEditIPAddress. "OP12" gives NOTCD.
            If pstrInput.StartsWith("OP") Then
                '   not labeling
                If pstrInput = "OP999999999999" Then
                    mint5E80status = M5E80_STATUS.NOTCD

                ElseIf pstrInput.Length = 14 Then

                    ' Mid is 1-based, so starting at position 3 drops "OP" and leaves the 12
                    ' digits.
                    strbarcode = Mid(pstrInput, 3)

                    intRet = fEditIPAddress(strbarcode)

                    If intRet = 0 Then

                        ' The folder result is checked only after the file path is built. The
                        ' status is INIT at that point, so a folder failure leaves the form open.
                        strOutputPath = fgetAppPath() + "\FTP"
                        intRet = fMakeFolder(strOutputPath, 0)
                        mint5E80status = M5E80_STATUS.INIT

                        ' The file name joins the 12 digits, the handheld number strHdNo and
                        ' ".DAT".
                        strOutputPath = strOutputPath & "\" & Mid(pstrInput, 3) & gstrctKDHT.strHdNo & ".DAT"
                        If intRet = -1 Then
                            fFnc_WrpMsg("E", G_CONST_MID_E5E93, "ND", 1)
                            fProcInput = 0
                            Exit Function
                        End If

                        '   File Lock for Make a/p ==============>>
                        If gstrctKDHT.bLinkFlag Then
                            ' This runs only when bLinkFlag is set. If it fails, a message is
                            ' shown, but the label data is still written.
                            intRet = fUpdateAP(gstrctCALNOREX.strItemGr)
                            If intRet = -1 Then
                                fFnc_WrpMsg("E", G_CONST_MID_E5E94, "ND", 1)
                            End If
                        End If
                        '   File Lock for Make a/p <<==============

                        intRet = fMakeLabelData(gstrctCALNOREX.strItemGr, strOutputPath, 1)
                        '
                        If intRet = 0 Then
                            ' Only a successful write sets DONE. A failed write shows a message
                            ' and returns 0 with the status INIT, so OnScan does not close
                            ' the form.
                            mint5E80status = M5E80_STATUS.DONE
                        Else
                            fFnc_WrpMsg("E", G_CONST_MID_E5E91, "ND", 1)
                        End If
                        fProcInput = 0
                        Exit Function

                    Else
                        ' A non-numeric code falls through to the 0 at the end with NOTCD set.
                        mint5E80status = M5E80_STATUS.NOTCD
                    End If

                Else
                    '
                    mint5E80status = M5E80_STATUS.NOTCD
                    fProcInput = 0
                    Exit Function
                End If

            Else
                mint5E80status = M5E80_STATUS.NOTCD
            End If

            fProcInput = 0

        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString())
        End Try

    End Function

    ''' <summary>
    ''' Rewrites the argument in place through ByRef, cutting it into four 3-character groups joined
    ''' by dots. For example, "192168001010" gives groups "192", "168", "001" and "010", each passed
    ''' through fIntZerosapress. It returns 0 only when IsNumeric accepts the input.
    ''' </summary>
    Private Function fEditIPAddress(ByRef pstrIPAddress As String) As Integer

        fEditIPAddress = -1
        Try
            If IsNumeric(pstrIPAddress) Then
                pstrIPAddress = fIntZerosapress(Mid(pstrIPAddress, 1, 3)) & "." & _
                    fIntZerosapress(Mid(pstrIPAddress, 4, 3)) & "." & _
                    fIntZerosapress(Mid(pstrIPAddress, 7, 3)) & "." & _
                    fIntZerosapress(Mid(pstrIPAddress, 10, 3))

                fEditIPAddress = 0
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fEditIPAddress", ex.ToString())
        End Try

    End Function

    ''' <summary>
    ''' Returns 0 when the folder already exists or was created, and -1 after logging an exception.
    ''' </summary>
    Private Function fMakeFolder(ByVal pstrFolder As String, _
                         ByVal intAttr As Integer) As Integer

        fMakeFolder = -1

        Try
            If System.IO.Directory.Exists(pstrFolder) = False Then

                '   Create the folder when it does not exist
                System.IO.Directory.CreateDirectory(pstrFolder)

            End If

            fMakeFolder = 0

        Catch ex As Exception
            sErrLog(gAppName, "fMakeFolder", ex.ToString())
        End Try

    End Function

    Private Sub LabelPrintForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        If scanHandler = False Then

            ' Activated fires each time the form regains focus, so the scanFlag guard limits this
            ' setup to the first activation.
            scanLib = BtScanLib.getInstance()
            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            scanLib.Debug = False
            scanLib.Enable()

        End If

    End Sub

End Class

' A handheld packing screen that lists up to five parts still to be scanned into the current
' carton and accepts barcodes from a scanner library. When the form is activated it subscribes
' once to the scanner's OnScan event. Each scan is screened by fCheckCode, then fProcInput turns
' it into an M2045_STATUS value in mint2045status, which btScanLib_OnScan acts on straight away.
' Error statuses beep, log and show a message while the form stays open. DONE, RETRY and PRINT
' unsubscribe, disable the scanner, set gintStatus and close. Carton and part data come from the
' shared gstrctPPDisp and gastrctPPDispPart, which sDisp2045 displays and fProcInput updates.
Imports BtScan2

Public Class PackingForm

    'Begin BlueBirdMOD 
    Private scanLib As BtScanLib
    ''' <summary>
    ''' Outcome of processing one scan; INIT is 0 and each later member takes the next integer.
    ''' </summary>
    Public Enum M2045_STATUS As Integer
        INIT = 0
        MENUBACK
        NOTCD
        NOTEXIST
        DSCAN
        DONE
        RETRY
        PRINT
    End Enum
    ''' <summary>
    ''' True while this form is subscribed to OnScan, so Activated never adds the handler twice and
    ''' F2 removes it only when it was added.
    ''' </summary>
    Private scanHandler As Boolean = False
    'End BlueBirdMOD

    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    ''' <summary>
    ''' Set by fProcInput and read by btScanLib_OnScan right after the call, so it only describes
    ''' the most recent scan.
    ''' </summary>
    Public mint2045status As Integer

    Private Sub frm2045_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Keys are matched by the name of their KeyCode; F1 is accepted but does nothing.
        Select Case e.KeyCode.ToString
            Case "F1"

            Case "F2"
                'Menu Back
                If scanHandler Then
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    scanHandler = False
                End If
                ' 24 is the same gintStatus value the load failure path sets before closing.
                gintStatus = 24

                Me.Close()
        End Select

    End Sub

    Private Sub frm2045_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The layout is adjusted by VGAtoQVGA only when the primary screen is exactly 240 pixels
        ' wide.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            VGAtoQVGA(Me)
        End If

        Try
            mint2045status = M2045_STATUS.INIT

            sDisp2045()
            Call sMain()

        Catch ex As Exception
            ' Any exception while filling the display sets gintStatus to 24, logs the error and
            ' closes the form.
            gintStatus = 24
            sErrLog(gAppName, "frm2045_Load", ex.ToString)
            Me.Close()
        End Try

    End Sub

Rem BlueBird MOD  Begin 

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strInput As String
        Dim intRet As Integer

        strInput = result
        ' A barcode rejected here never reaches fProcInput, so mint2045status keeps the value from
        ' the previous scan.
        If (Not fCheckCode(strInput)) Then
            ' READ SOME WRONG BARCODE
            sBeepSound(Beep_Type.A, Beep_Selection.NG)
            fFnc_WrpMsg("E", G_CONST_MID_E2E25, "ND", 1)
            Return
        End If

        ' fProcInput returns 0 when it has decided a status and -1 on a processing failure, which
        ' falls through to the message box instead.
        intRet = fProcInput(RTrim(strInput))

        If intRet = 0 Then
            Select Case mint2045status
                ' INIT and MENUBACK need no action, so a scan leading to them leaves the form open
                ' and silent.
                Case M2045_STATUS.INIT
                Case M2045_STATUS.MENUBACK
                Case M2045_STATUS.NOTCD
                    sBeepSound(Beep_Type.A, Beep_Selection.NG)
                    'ERROR LOG
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E25", "P*************************", strInput)
                    'SET ERROR CODE
                    fFnc_WrpMsg("E", G_CONST_MID_E2E25, "ND", 1)

                Case M2045_STATUS.NOTEXIST
                    sBeepSound(Beep_Type.A, Beep_Selection.NG)
                    'ERROR LOG
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E30", "P*************************", strInput)
                    'SET ERROR CODE
                    fFnc_WrpMsg("E", G_CONST_MID_E2E30, "ND", 1)

                Case M2045_STATUS.DSCAN
                    sBeepSound(Beep_Type.A, Beep_Selection.NG)
                    'ERROR LOG
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E35", "P*************************", strInput)
                    'SET ERROR CODE
                    fFnc_WrpMsg("E", G_CONST_MID_E2E35, "ND", 1)


                ' The handler is removed and the scanner disabled before closing, so the shared
                ' scanner instance stops calling into this form; each closing status hands a
                ' different gintStatus value (12, 10 or 13) onward.
                Case M2045_STATUS.DONE
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 12
                    Me.Close()

                Case M2045_STATUS.RETRY
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 10
                    Me.Close()

                Case M2045_STATUS.PRINT
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 13
                    Me.Close()
            End Select
        Else
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

    End Sub

Rem BlueBird MOD  End

    Public Sub sMain()

    End Sub

    Private Sub sDisp2045()
        Dim idx As Integer

        Call sClrAll()

        ' The screen shows up to five rows in all.
        wfTotalPG.Text = gstrctPPDisp.strCrtnNo

        ' Rows are filled only while the remaining count exceeds the row index; for example 7
        ' packages with 4 scanned leaves 3, so rows 1 to 3 are filled and rows 4 and 5 stay blank
        ' from sClrAll.
        If (gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned) > 0 Then
            idx = 0
            PartIdLabel1.Text = gastrctPPDispPart(idx).strID
            wfPartNo1.Text = gastrctPPDispPart(idx).strPartNoDisp
            ClLabel1.Text = gastrctPPDispPart(idx).strCL
            ZncLabel1.Text = gastrctPPDispPart(idx).strZ
            wfSerial1.Text = gastrctPPDispPart(idx).strSerial
        End If

        If (gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned) > 1 Then
            idx = 1
            PartIdLabel2.Text = gastrctPPDispPart(idx).strID
            wfPartNo2.Text = gastrctPPDispPart(idx).strPartNoDisp
            ClLabel2.Text = gastrctPPDispPart(idx).strCL
            ZncLabel2.Text = gastrctPPDispPart(idx).strZ
            wfSerial2.Text = gastrctPPDispPart(idx).strSerial
        End If

        If (gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned) > 2 Then
            idx = 2
            PartIdLabel3.Text = gastrctPPDispPart(idx).strID
            wfPartNo3.Text = gastrctPPDispPart(idx).strPartNoDisp
            ClLabel3.Text = gastrctPPDispPart(idx).strCL
            ZncLabel3.Text = gastrctPPDispPart(idx).strZ
            wfSerial3.Text = gastrctPPDispPart(idx).strSerial
        End If

        If (gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned) > 3 Then
            idx = 3
            PartIdLabel4.Text = gastrctPPDispPart(idx).strID
            wfPartNo4.Text = gastrctPPDispPart(idx).strPartNoDisp
            ClLabel4.Text = gastrctPPDispPart(idx).strCL
            ZncLabel4.Text = gastrctPPDispPart(idx).strZ
            wfSerial4.Text = gastrctPPDispPart(idx).strSerial
        End If

        If (gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned) > 4 Then
            idx = 4
            PartIdLabel5.Text = gastrctPPDispPart(idx).strID
            wfPartNo5.Text = gastrctPPDispPart(idx).strPartNoDisp
            ClLabel5.Text = gastrctPPDispPart(idx).strCL
            ZncLabel5.Text = gastrctPPDispPart(idx).strZ
            wfSerial5.Text = gastrctPPDispPart(idx).strSerial
        End If

        ' The integer remaining count is converted implicitly to text for the label.
        wfPut1.Text = gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned

        wfName.Text = gstrctKDHT.strUserName

    End Sub

    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' Stays -1 if an exception is caught or fProcData4SRetry2 reports -1, which makes the
        ' caller show the error box.
        Dim intRet As Integer = -1
        Dim strBarD As String
        Dim intCnt As Integer
        Dim intRemain As Integer

        Try
            Select Case RTrim(pstrInput)
                ' The menu-back code is treated as an invalid code (NOTCD), not as MENUBACK.
                Case "OCMENUBACK"
                    mint2045status = M2045_STATUS.NOTCD
                    intRet = 0
                    GoTo PROC_END
                Case "OCZEROOK"
                    ' The zero-OK code is passed on as "ZEROOK" without the item conversion
                    ' applied to P barcodes.
                    strBarD = "ZEROOK"
                Case Else
                    'for rescan
                    If pstrInput.StartsWith("P") Then
                        ' Only P barcodes of length 19 or 25 are accepted: character 1 is kept,
                        ' characters 2 to 11 are converted by fBackDispItem, and everything from
                        ' character 12 is appended unchanged; for example, a 19-character code
                        ' becomes "P", the converted block and the last 8 characters.
                        If pstrInput.Length = 19 Or pstrInput.Length = 25 Then
                            strBarD = Mid(pstrInput, 1, 1) & fBackDispItem(Mid(pstrInput, 2, 10), True) & Mid(pstrInput, 12)
                        Else
                            mint2045status = M2045_STATUS.NOTCD
                            intRet = 0
                            GoTo PROC_END
                        End If
                    Else
                        mint2045status = M2045_STATUS.NOTCD
                        intRet = 0
                        GoTo PROC_END
                    End If

            End Select

            ' Return codes -1, -2 and -3 map to failure, NOTEXIST and DSCAN; intRemain is then
            ' used as the count still left to scan.
            intCnt = fProcData4SRetry2(strBarD, intRemain)
            If intCnt = -1 Then
                GoTo PROC_END
            ElseIf intCnt = -2 Then
                mint2045status = M2045_STATUS.NOTEXIST
                intRet = 0
                GoTo PROC_END
            ElseIf intCnt = -3 Then
                mint2045status = M2045_STATUS.DSCAN
                intRet = 0
                GoTo PROC_END
            End If

            ' This scan completes the carton when it brings the scanned count up to the package
            ' count, for example 5 packages with 4 already scanned.
            If gstrctPPDisp.intNumOfPkg = gstrctPPDisp.intNumOfScanned + 1 Then
                If gstrctPPDisp.strCrtnNo = gstrctPPDisp.strCrtnTo Then
                    ' On the last carton the pack plan is updated; a -1 result is only logged, and
                    ' PRINT is still set.
                    intCnt = fUpdatePackPlan()
                    If intCnt = -1 Then
                        sErrLog(gAppName, "fProcInput", "ERROR ON UPDATING PACKPLAN")
                        'error handle, should never goes in here
                    End If
                    mint2045status = M2045_STATUS.PRINT
                Else
                    'Increase carton
                    gstrctPPDisp.strCrtnNo = (CInt(gstrctPPDisp.strCrtnNo) + 1).ToString.PadLeft(5, "0"c)
                    mint2045status = M2045_STATUS.RETRY
                End If
            Else
                ' With 5 packages and intRemain of 2, the scanned count becomes 3.
                gstrctPPDisp.intNumOfScanned = gstrctPPDisp.intNumOfPkg - intRemain
                mint2045status = M2045_STATUS.DONE
            End If
            intRet = 0

        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try

' Every early exit jumps here after setting its status, so only one return point exists.
PROC_END:
        Return intRet
    End Function
    ''' <summary>
    ''' Each field is set to a single space rather than an empty string.
    ''' </summary>
    Private Sub sClrAll()
        PartIdLabel1.Text = " "
        wfPartNo1.Text = " "
        ClLabel1.Text = " "
        ZncLabel1.Text = " "
        wfSerial1.Text = " "

        PartIdLabel2.Text = " "
        wfPartNo2.Text = " "
        ClLabel2.Text = " "
        ZncLabel2.Text = " "
        wfSerial2.Text = " "

        PartIdLabel3.Text = " "
        wfPartNo3.Text = " "
        ClLabel3.Text = " "
        ZncLabel3.Text = " "
        wfSerial3.Text = " "

        PartIdLabel4.Text = " "
        wfPartNo4.Text = " "
        ClLabel4.Text = " "
        ZncLabel4.Text = " "
        wfSerial4.Text = " "

        PartIdLabel5.Text = " "
        wfPartNo5.Text = " "
        ClLabel5.Text = " "
        ZncLabel5.Text = " "
        wfSerial5.Text = " "

    End Sub

    ''' <summary>
    ''' Activated can fire many times during the form's life, and scanHandler limits subscribing and
    ''' enabling to the first time.
    ''' </summary>
    Private Sub frm2045_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        'Begin BlueBirdMOD
        If scanHandler = False Then
            scanLib = BtScanLib.getInstance()
            AddHandler scanLib.OnScan, AddressOf Me.btScanLib_OnScan
            scanHandler = True
            scanLib.Debug = False
            scanLib.Enable()
        End If
        'End BlueBirdMOD

    End Sub
End Class

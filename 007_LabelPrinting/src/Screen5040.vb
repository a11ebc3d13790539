''' <summary>
''' A handheld scanning screen that shows the current part's locations, quantities, part number,
''' type flags and package counts, along with the carton number and user name, and then waits for
''' barcode scans. The scanner is hooked up on the first activation and released on close. Each scan
''' must pass fCheckCode and is then handed to fProcInput, which validates it, looks it up and
''' records an outcome in mint5040status. The OnScan handler turns that outcome into a beep and
''' warning message, or closes the form with gintStatus 7 for DONE or 8 for RETRY.
''' </summary>
Public Class Screen5040

    ''' <summary>
    ''' fProcInput sets one of these values and btScanLib_OnScan acts on it. INIT and MENUBACK
    ''' produce no reaction at all.
    ''' </summary>
    Public Enum M5040_STATUS
        INIT
        MENUBACK
        NOTCD
        NOTEXIST
        DSCAN
        DONE
        RETRY
    End Enum

#Region "Member Variable"

    Private btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Set once the OnScan handler is attached. Activated therefore attaches the handler only once,
    ''' even though the form can be activated many times, and Closed detaches it only when it is
    ''' attached.
    ''' </summary>
    Private scanHandler As Boolean = False

    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
    ''' <summary>
    ''' Holds an M5040_STATUS value stored as an Integer. It is written by fProcInput and read by
    ''' the scan handler right after fProcInput returns.
    ''' </summary>
    Public mint5040status As Integer
#End Region

#Region "Constructor"
    Public Sub New()

        InitializeComponent()

    End Sub
#End Region


#Region "mainProc"
    ''' <summary>
    ''' Keys are matched by the name of the key code. F1 is accepted but does nothing.
    ''' </summary>
    Private Sub Screen5040_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim Key As String = e.KeyCode.ToString()
        Select Case Key
            Case "F1"
            Case "F2"
                gintStatus = G_STATUS_END
                Me.Close()
        End Select
    End Sub


    Private Sub Screen5040_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A screen 240 pixels wide gets the form's layout scaled before any fields are filled.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try
            mint5040status = M5040_STATUS.INIT

            sDisp5040()
            sMain()

        Catch oExcept As Exception
            ' Any exception while filling the display ends the screen with the end status after it
            ' is logged.
            gintStatus = G_STATUS_END
            Call sErrLog(gAppName, "Screen5040_Load", oExcept.ToString)
            Close()
        End Try

    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)

        Dim strScan As String

        strScan = result

        ' A code that fails its check digit is refused with this warning.
        If fCheckCode(strScan) = False Then
            sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
            fFnc_WrpMsg("E", G_CONST_MID_E5E25, "ND", 1)      'Txt E
            Exit Sub
        End If

        Dim intRet As Integer
        ' fProcInput returns 0 for every handled outcome, rejected scans included. It returns -1
        ' only when the lookup reports -1 or an exception is caught, and that case shows the DB
        ' error box.
        intRet = fProcInput(RTrim(strScan))

        If intRet = 0 Then
            Select Case mint5040status
                Case M5040_STATUS.INIT, M5040_STATUS.MENUBACK

                Case M5040_STATUS.NOTCD
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E25", "P*************************", strScan)
                    fFnc_WrpMsg("E", G_CONST_MID_E5E25, "ND", 1)      'Txt E
                Case M5040_STATUS.NOTEXIST
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E30", "P*************************", strScan)
                    fFnc_WrpMsg("E", G_CONST_MID_E5E30, "ND", 1)      'Txt E
                Case M5040_STATUS.DSCAN
                    sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E35", "P*************************", strScan)
                    fFnc_WrpMsg("E", G_CONST_MID_E5E35, "ND", 1)      'Txt E
                Case M5040_STATUS.DONE

                    ' The handler is detached and the scanner disabled before the form closes, so
                    ' later scans no longer reach this screen.
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    gintStatus = 7
                    Me.Close()
                Case M5040_STATUS.RETRY

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    gintStatus = 8
                    Me.Close()
            End Select

        Else
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    Public Sub sMain()

    End Sub

    Private Sub sDisp5040()
        'CALNOREX Setting Display
        'Location, qty, partno, parts type(CL, Z), package information

        If gstrctPPDispPart.bDisp = True Then
            wfLctn1.Text = gstrctPPDispPart.strLocation1
            wfLctn2.Text = gstrctPPDispPart.strLocation2
            wfQty1.Text = CStr(gstrctPPDisp.fGetQty(gstrctPPDispPart.strItemInCode, 1))
            wfQty2.Text = CStr(gstrctPPDisp.fGetQty(gstrctPPDispPart.strItemInCode, 0))
            wfPart.Text = gstrctPPDispPart.strPartNoDisp
            wfCL.Text = gstrctPPDispPart.strCL
            wfZ.Text = gstrctPPDispPart.strZ
            wfPkg1.Text = CStr(gstrctPPDisp.fGetPkg(gstrctPPDispPart.strItemInCode, 1))
            wfPkg2.Text = CStr(gstrctPPDisp.fGetPkg(gstrctPPDispPart.strItemInCode, 0))
        Else
            wfLctn1.Text = " "
            wfLctn2.Text = " "
            wfQty1.Text = " "
            wfQty2.Text = " "
            wfPart.Text = " "
            wfCL.Text = " "
            wfZ.Text = " "
            wfPkg1.Text = " "
            wfPkg2.Text = " "
            gstrctPPDispPart.bDisp = True
        End If

        wfCrtnNo.Text = gstrctPPDisp.strCrtnNo
        wfName.Text = gstrctKDHT.strUserName
    End Sub

#End Region

    Private Function fProcInput(ByVal pstrInput As String) As Integer

        ' Defaults to -1, so both Exit Function and the exception path return -1.
        fProcInput = -1

        Try

            If RTrim(pstrInput) = "OCMENUBACK" Then
                mint5040status = M5040_STATUS.NOTCD
                Return 0
            End If

            '=============================
            'CALNOREX part no input
            If pstrInput.StartsWith("P") Then
                ' Only scans that start with "P" and are 19 or 25 characters long go on. For
                ' example, a 20-character "P" scan gets NOTCD, and bDisp is cleared so the next
                ' display is blank.
                If pstrInput.Length = 19 Or pstrInput.Length = 25 Then


                Else
                    gstrctPPDispPart.bDisp = False
                    mint5040status = M5040_STATUS.NOTCD
                    Return 0
                End If
            Else
                gstrctPPDispPart.bDisp = False
                mint5040status = M5040_STATUS.NOTCD
                Return 0
            End If

            Dim scan_count As Integer
            Dim intResult As Integer

            Dim user_scan As String
            ' Keeps the first character, passes characters 2 to 11 (ten characters) through
            ' fBackDispItem, and appends everything from character 12 on. A 25-character scan
            ' becomes "P", the converted ten characters, and the last 14 characters.
            user_scan = Mid(pstrInput, 1, 1) & fBackDispItem(Mid(pstrInput, 2, 10), True) & Mid(pstrInput, 12)
            intResult = CInt(fProcData4SRetry(user_scan, scan_count))

            ' A result of -1 leaves the return value at -1. A result of -2 gives NOTEXIST and
            ' blanks the display, and -3 gives DSCAN. Any other result carries on, with scan_count
            ' stored as the scanned total.
            Select Case intResult
                'data available at SPP base table
                Case -1
                    Exit Function

                    'Quantity of scanned package
                Case -2
                    gstrctPPDispPart.bDisp = False
                    mint5040status = M5040_STATUS.NOTEXIST
                    Return 0
                Case -3
                    mint5040status = M5040_STATUS.DSCAN
                    Return 0


            End Select

            gstrctPPDisp.intNumOfScanned = scan_count

            'Check package
            If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned < 6 Then
                intResult = CInt(fProcData4SRetry2("NOUPDATE", scan_count))

                If intResult = -1 Then
                    Exit Function
                End If
                mint5040status = M5040_STATUS.RETRY
            Else
                mint5040status = M5040_STATUS.DONE
            End If

            fProcInput = 0

        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try

    End Function

    Private Sub Screen5040_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The shared scanner instance comes from getInstance and is enabled only after the handler
        ' is attached.
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub

    Private Sub Screen5040_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        If scanHandler Then
            RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            btScanLib.Disable()
            scanHandler = False
        End If
    End Sub

End Class

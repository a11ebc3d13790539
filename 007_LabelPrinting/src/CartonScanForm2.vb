''' <summary>
''' Shows the current carton and up to five remaining parts, then turns each barcode scan into a
''' status that decides whether the form stays open or closes. Display data comes from the shared
''' globals gstrctPPDisp and gastrctPPDispPart. Activated attaches the scan handler once, and
''' btScanLib_OnScan checks each scan with fCheckCode. fProcInput hands accepted scans to
''' fProcData4SRetry2 and records the outcome in mint5045status. OnScan then either beeps, logs and
''' shows an error while staying open, or unhooks and disables the scanner, sets gintStatus for the
''' caller and closes.
''' </summary>
Public Class CartonScanForm2

    Dim btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Activated fires every time the form regains focus, so this flag keeps OnScan from being
    ''' attached twice, which would run it twice per scan; nothing shown resets it.
    ''' </summary>
    Dim scanHandler As Boolean = False
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    ''' <summary>
    ''' fProcInput writes this status and btScanLib_OnScan reads it straight afterwards to pick the
    ''' reaction to the scan.
    ''' </summary>
    Public mint5045status As Integer

    Public Enum M5045_STATUS As Integer
        INIT = 0
        MENUBACK = 1
        NOTCD = 2
        NOTEXIST = 3
        DSCAN = 4
        DONE = 5
        RETRY = 6
        PRINT = 7
    End Enum

    ''' <summary>
    ''' F1 is accepted but does nothing; F2 leaves with gintStatus set to G_STATUS_END.
    ''' </summary>
    Private Sub frm5045_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode.ToString

            Case "F1"
            Case "F2"
                ' The handler is removed and the scanner disabled before Close, so no scan event
                ' reaches a form that is closing.
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = G_STATUS_END
                Me.Close()
        End Select
    End Sub

    Private Sub frm5045_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A 240-pixel-wide screen gets the layout rescaled before anything is drawn.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try

            mint5045status = M5045_STATUS.INIT
            Call sDisp5045()
            Call sMain()

        Catch ex As System.Exception

            ' Any exception while displaying ends the form with G_STATUS_END, and the current
            ' method name is logged.
            gintStatus = G_STATUS_END

            sErrLog(modConst.gAppName, _
                    Reflection.MethodInfo.GetCurrentMethod.Name, _
                    ex.ToString)

            Me.Close()
        End Try

    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)

        Dim tmpResult As String

        Dim intpRet As Integer

        tmpResult = result

        ' Scans rejected by fCheckCode never reach fProcInput and get the same E5E25 message as
        ' the NOTCD case.
        If fCheckCode(tmpResult) = False Then

            Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)

            fFnc_WrpMsg("E", G_CONST_MID_E5E25, "ND", 1)

            Exit Sub

        End If

        ' Trailing blanks are removed here, so the 19 and 25 length checks in fProcInput apply to
        ' the trimmed code.
        intpRet = fProcInput(RTrim(tmpResult))

        If intpRet = 0 Then

            ' fProcInput never sets INIT or MENUBACK, so those branches leave the form open and
            ' unchanged.
            Select Case mint5045status

                Case M5045_STATUS.INIT

                Case M5045_STATUS.MENUBACK

                Case M5045_STATUS.NOTCD
                    ' The three error statuses keep the scanner attached, so the operator can
                    ' simply scan again.
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)

                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E25", "P*************************", tmpResult)

                    fFnc_WrpMsg("E", G_CONST_MID_E5E25, "ND", 1)

                Case M5045_STATUS.NOTEXIST
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)

                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E30", "P*************************", tmpResult)

                    fFnc_WrpMsg("E", G_CONST_MID_E5E30, "ND", 1)
                Case M5045_STATUS.DSCAN
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)

                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E35", "P*************************", tmpResult)

                    fFnc_WrpMsg("E", G_CONST_MID_E5E35, "ND", 1)
                ' DONE, RETRY and PRINT each close the form with their own gintStatus value, which
                ' the code that opened the form reads.
                Case M5045_STATUS.DONE

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    gintStatus = 8

                    Me.Close()
                Case M5045_STATUS.RETRY

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    gintStatus = 6

                    Me.Close()
                Case M5045_STATUS.PRINT
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    gintStatus = 9

                    Me.Close()
            End Select
        Else
            ' A non-zero return means fProcData4SRetry2 returned -1 or fProcInput caught an
            ' exception.
            MessageBox.Show("    Push 1", _
                             "DB Error", _
                             MessageBoxButtons.OK, _
                             MessageBoxIcon.Exclamation, _
                             MessageBoxDefaultButton.Button1)
            Exit Sub
        End If 'fProcInput

    End Sub

    Public Sub sMain()

    End Sub

    ''' <summary>
    ''' Rows are filled only for remaining = intNumOfPkg - intNumOfScanned, at most five. For
    ''' example, 7 packages with 4 scanned leaves 3, so rows 1-3 show gastrctPPDispPart(0) to (2)
    ''' and rows 4-5 stay blank.
    ''' </summary>
    Private Sub sDisp5045()

        Call sClrAll()

        CartonNoLabel.Text = gstrctPPDisp.strCrtnNo

        If (gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned) > 0 Then
            Dim indx As Integer = 0
            IdLabel1.Text = gastrctPPDispPart(indx).strID
            wfPart1.Text = gastrctPPDispPart(indx).strPartNoDisp
            ClLabel1.Text = gastrctPPDispPart(indx).strCL
            ZncLabel1.Text = gastrctPPDispPart(indx).strZ
            wfSerial1.Text = gastrctPPDispPart(indx).strSerial
        End If

        If (gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned) > 1 Then
            Dim indx As Integer = 1
            IdLabel2.Text = gastrctPPDispPart(indx).strID
            wfPart2.Text = gastrctPPDispPart(indx).strPartNoDisp
            ClLabel2.Text = gastrctPPDispPart(indx).strCL
            ZncLabel2.Text = gastrctPPDispPart(indx).strZ
            wfSerial2.Text = gastrctPPDispPart(indx).strSerial
        End If

        If (gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned) > 2 Then
            Dim indx As Integer = 2
            IdLabel3.Text = gastrctPPDispPart(indx).strID
            wfPart3.Text = gastrctPPDispPart(indx).strPartNoDisp
            ClLabel3.Text = gastrctPPDispPart(indx).strCL
            ZncLabel3.Text = gastrctPPDispPart(indx).strZ
            wfSerial3.Text = gastrctPPDispPart(indx).strSerial
        End If

        If (gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned) > 3 Then
            Dim indx As Integer = 3
            IdLabel4.Text = gastrctPPDispPart(indx).strID
            wfPart4.Text = gastrctPPDispPart(indx).strPartNoDisp
            ClLabel4.Text = gastrctPPDispPart(indx).strCL
            ZncLabel4.Text = gastrctPPDispPart(indx).strZ
            wfSerial4.Text = gastrctPPDispPart(indx).strSerial
        End If

        If (gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned) > 4 Then
            Dim indx As Integer = 4
            IdLabel5.Text = gastrctPPDispPart(indx).strID
            wfPart5.Text = gastrctPPDispPart(indx).strPartNoDisp
            ClLabel5.Text = gastrctPPDispPart(indx).strCL
            ZncLabel5.Text = gastrctPPDispPart(indx).strZ
            wfSerial5.Text = gastrctPPDispPart(indx).strSerial
        End If

        ' The integer difference is converted implicitly to text for the count label.
        wfPut1.Text = gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned
        wfName.Text = gstrctKDHT.strUserName

    End Sub

    ''' <summary>
    ''' Returns 0 whenever mint5045status has been set, and -1 when the data call returned -1 or an
    ''' exception occurred.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer

        Dim intRet As Integer

        Dim intCount As Integer

        Const clsComp As String = "fProcInput"

        ' The -1 default reaches the caller unchanged on the early exit for -1 and on any caught
        ' exception.
        fProcInput = -1

        Try

            If RTrim(pstrInput) = "OCMENUBACK" Then
                'Menu back  
                mint5045status = M5045_STATUS.NOTCD
                fProcInput = 0
                Exit Function
            ElseIf RTrim(pstrInput) = "OCZEROOK" Then
                'Zero ok
                intRet = fProcData4SRetry2("ZEROOK", intCount)
            Else

                ' Only part codes that start with "P" and are 19 or 25 characters long are
                ' processed; anything else becomes NOTCD.
                If pstrInput.StartsWith("P") Then

                    If pstrInput.Length = 19 Or pstrInput.Length = 25 Then

                        ' Characters 2-11 are passed through fBackDispItem and put back between
                        ' the leading "P" and the tail that starts at position 12.
                        pstrInput = Mid(pstrInput, 1, 1) & _
                                    fBackDispItem(Mid(pstrInput, 2, 10), True) & _
                                    Mid(pstrInput, 12)

                        ' intCount starts at 0, and the else branch below uses whatever value it
                        ' holds after this call.
                        intRet = fProcData4SRetry2(pstrInput, intCount)

                    Else
                        mint5045status = M5045_STATUS.NOTCD
                        fProcInput = 0
                        Exit Function
                    End If
                Else
                    mint5045status = M5045_STATUS.NOTCD
                    fProcInput = 0
                    Exit Function
                End If
            End If

            'Return code
            If intRet = -1 Then
                Exit Function
            ElseIf intRet = -2 Then
                mint5045status = M5045_STATUS.NOTEXIST
                fProcInput = 0
                Exit Function
            ElseIf intRet = -3 Then
                mint5045status = M5045_STATUS.DSCAN
                fProcInput = 0
                Exit Function
            End If

            ' The carton is complete when this scan was the last outstanding package. If it was
            ' also the last carton in the range, the next step is PRINT; otherwise the carton
            ' number moves on and the status is RETRY.
            If gstrctPPDisp.intNumOfPkg = gstrctPPDisp.intNumOfScanned + 1 Then

                If gstrctPPDisp.strCrtnNo = gstrctPPDisp.strCrtnTo Then
                    'next is print screen
                    mint5045status = M5045_STATUS.PRINT
                Else
                    ' The carton number is kept as a five-digit zero-padded string, for example
                    ' "00041" becomes "00042". A non-numeric value makes CInt throw, and the Catch
                    ' block leaves the result at -1.
                    gstrctPPDisp.strCrtnNo = CStr(CInt(gstrctPPDisp.strCrtnNo) + 1).PadLeft(5, "0"c)
                    mint5045status = M5045_STATUS.RETRY
                End If

            Else

                ' The scanned count is rebuilt from intCount instead of being incremented, for
                ' example 5 packages with intCount 3 gives 2 scanned.
                gstrctPPDisp.intNumOfScanned = gstrctPPDisp.intNumOfPkg - intCount

                mint5045status = M5045_STATUS.DONE
            End If

            fProcInput = 0

        Catch ex As Exception

            sErrLog(modConst.gAppName, _
                     clsComp, _
                     ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Every cell is set to a single space, and sDisp5045 overwrites only as many rows as there are
    ''' remaining parts.
    ''' </summary>
    Private Sub sClrAll()


        IdLabel1.Text = " "
        wfPart1.Text = " "
        ClLabel1.Text = " "
        ZncLabel1.Text = " "
        wfSerial1.Text = " "

        IdLabel2.Text = " "
        wfPart2.Text = " "
        ClLabel2.Text = " "
        ZncLabel2.Text = " "
        wfSerial2.Text = " "

        IdLabel3.Text = " "
        wfPart3.Text = " "
        ClLabel3.Text = " "
        ZncLabel3.Text = " "
        wfSerial3.Text = " "

        IdLabel4.Text = " "
        wfPart4.Text = " "
        ClLabel4.Text = " "
        ZncLabel4.Text = " "
        wfSerial4.Text = " "

        IdLabel5.Text = " "
        wfPart5.Text = " "
        ClLabel5.Text = " "
        ZncLabel5.Text = " "
        wfSerial5.Text = " "

    End Sub

    ''' <summary>
    ''' The scanner instance is fetched and hooked only on the first activation, which runs after
    ''' Load has filled the display.
    ''' </summary>
    Private Sub frm5045_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not scanHandler Then
            btScanLib = BtScan2.BtScanLib.getInstance

            '-------------------------
            'Added handler for scan button.
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            '-------------------------

            btScanLib.Debug = False
            ' Debug is switched off before Enable, so scanning starts in that mode.
            btScanLib.Enable()

        End If
    End Sub

End Class

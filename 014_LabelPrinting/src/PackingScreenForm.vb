' Handles barcode scans on the packing screen. Each scan is checked by fCheckCode and then
' classified by fProcInput, which records the outcome in mint7014status; btScanLib_OnScan then
' beeps, logs, or sets gintStatus and closes the form. For an item scan, fProcInput loads the
' matching PACKCP rows into tmpStr and tmpStr_PACKCP, fills the display structures, and reserves
' each row whose PickFlag is "0". To do so it sets mintRow and calls fSearchStock2, which runs
' fSearchPackPlan2, fResetStock2 and UpdatePackPlan in that order. Those three methods read
' tmpStr(mintRow), so they depend on fProcInput having run the query and set the row first. The
' scan handler is attached once in Activated and detached before the form closes.
Imports BTClientLib
Imports QVGA
Public Class PackingScreenForm
    ''' <summary>
    ''' Outcomes of processing one scan. fProcInput stores a value in mint7014status and the Select
    ''' in btScanLib_OnScan acts on it, so a new status needs a case there to have any effect.
    ''' </summary>
    Public Enum M7014_STATUS
        INIT
        MENUBACK
        SHUTDOWN
        NOTI
        COMPLETED
        NOTEXIST
        DONE
    End Enum

    ''' <summary>
    ''' Obtained from BtScanLib.getInstance in Activated, so it is Nothing until the form has been
    ''' activated once.
    ''' </summary>
    Dim btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Activated fires every time the form regains focus; this flag makes the OnScan handler attach
    ''' and the scanner enable only on the first activation, so a single scan is not handled more
    ''' than once.
    ''' </summary>
    Dim scanHandler As Boolean = False
    ''' <summary>
    ''' Holds the last PACKCP query result; the stock and plan methods read their keys from its
    ''' row mintRow.
    ''' </summary>
    Dim tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count returned by the last dbClient.Execute; fResetStock2 treats 0 as a failed stock
    ''' update.
    ''' </summary>
    Dim affected_rows As Integer
    Dim mintRow As Integer                  ' the row of tmpStr_PACKCP being reserved
    ''' <summary>
    ''' Set to the same list object as tmpStr after each PACKCP query; the stock and plan methods
    ''' check its Count before indexing tmpStr with mintRow.
    ''' </summary>
    Public tmpStr_PACKCP As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Holds an M7014_STATUS value widened to Integer; it is only meaningful after fProcInput has
    ''' classified the current scan.
    ''' </summary>
    Public mint7014status As Integer
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' F2 leaves the screen: the handler is removed and the scanner disabled before Close, so the
    ''' shared scanner instance stops calling into this form, then gintStatus is set to 16. Return,
    ''' F1 and all other keys do nothing.
    ''' </summary>
    Private Sub frm7014_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode.ToString()
            Case "Return"
            Case "F1"
            Case "F2"
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 16
                Me.Close()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' On a 240-pixel-wide screen the layout is converted with VGAtoQVGA before anything is drawn.
    ''' Exceptions from display setup are swallowed, so the form still opens.
    ''' </summary>
    Private Sub frm7014_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try
            Me.mint7014status = M7014_STATUS.INIT
            sDisp7014()
            sMain()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the value labels first so nothing from an earlier screen remains, then shows the
    ''' logged-in user's name.
    ''' </summary>
    Private Sub sDisp7014()
        Call sClrAll()

        Me.wfName.Text = gstrctKDHT.strUserName
    End Sub

    ''' <summary>
    ''' Invalid barcodes get an NG beep and are dropped before fProcInput runs. When fProcInput
    ''' returns nonzero, the DB Error box is shown and the status is not acted on, so the form stays
    ''' open for the next scan.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)
        If fCheckCode(result) = False Then
            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Return
        End If
        Dim pstrInput As String = result

        ' Trailing blanks from the scanner are trimmed so the 26-character length check in
        ' fProcInput counts only real characters.
        Dim intRetCode As Integer = fProcInput(RTrim(pstrInput))

        If intRetCode = 0 Then
        Else
            MessageBox.Show("    Push 1", "DB Error", _
        MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Return
        End If

        ' A successful return only means the scan was classified; what happens next depends on the
        ' status fProcInput set. INIT closes with gintStatus 4 and MENUBACK with 3. NOTI and
        ' NOTEXIST only beep and leave the form open.
        Select Case mint7014status
            Case M7014_STATUS.INIT
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 4
                Me.Close()
            Case M7014_STATUS.MENUBACK
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 3
                Me.Close()
            Case M7014_STATUS.SHUTDOWN
                ' Shutdown runs sFinishApp before setting gintStatus to 16 and closing.
                Call sFinishApp()
                gintStatus = 16
                Me.Close()
            Case M7014_STATUS.NOTI
                Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                ' A rejected "I" code is written to the CALNOREX output log along with the raw
                ' input.
                Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E15", "J******", pstrInput)
            Case M7014_STATUS.NOTEXIST
                Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Case M7014_STATUS.DONE
                ' DONE means at least one PACKCP row was reserved. The scanner is released and the
                ' form closes with gintStatus 5.
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 5
                Me.Close()
        End Select

    End Sub

    Sub sMain()

    End Sub

    ''' <summary>
    ''' Returns 0 whenever the scan was classified, including NOTI and NOTEXIST, and -1 only when an
    ''' exception is caught or fSearchStock2 fails partway through. For example, "OCMENUBACK" sets
    ''' MENUBACK and returns 0 without querying the database.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim blComplete As Boolean
        Dim efcCnt As Integer
        Dim intRet As Integer
        Dim counter As Integer
        Dim strKey(2) As String
        Dim strWKKey(2) As String
        Dim strSQL As String
        Dim tmpDictionary As Dictionary(Of String, String)
        Dim i As Integer

        Dim result As Integer = -1
        Try
            If pstrInput = "OCMENUBACK" Then
                Me.mint7014status = M7014_STATUS.MENUBACK
                result = 0
                Exit Try
            End If
            If pstrInput = "OCSHUTDOWN" Then
                Me.mint7014status = M7014_STATUS.SHUTDOWN
                result = 0
                Exit Try
            End If
            ' An item scan is "I" followed by a 25-character code, 26 characters in all.
            ' Mid(pstrInput, 2, 25) takes characters 2 to 26, so the "I" is dropped and trailing
            ' blanks are trimmed.
            If pstrInput.StartsWith("I") Then
                If pstrInput.Length <> 26 Then
                    Me.mint7014status = M7014_STATUS.NOTI
                    result = 0
                    Exit Try
                End If

                ' Display state is reset on every item scan so values from the previous scan never
                ' show. ReDim (4) gives five part slots, indexes 0 to 4.
                gstrctPPDisp.initialize()
                gstrctPPDisp.intNumOfScanned = 0
                Erase gastrctPPDispPart
                ReDim gastrctPPDispPart(4)

                efcCnt = 0
                blComplete = False

                ' The PACKCP key takes ItemCode from the scan and compares ItemInCode with 30
                ' spaces and PlanSerial with 6 spaces. A row whose PlanSerial has been overwritten
                ' with a non-blank serial by UpdatePackPlan no longer matches this key.
                strKey(0) = "ItemCode"
                strKey(1) = "ItemInCode"
                strKey(2) = "PlanSerial"
                strWKKey(0) = RTrim(Mid(pstrInput, 2, 25))
                strWKKey(1) = Space(30)
                strWKKey(2) = Space(6)

                strSQL = ""
                ' Each value goes through fSqlText, so a quote in the scanned code is doubled
                ' instead of ending the SQL literal.
                strSQL = strKey(0) + " = " + "'" + fSqlText(strWKKey(0)) + "'"
                strSQL = strSQL + " and " + strKey(1) + " = " + "'" + fSqlText(strWKKey(1)) + "'"
                strSQL = strSQL + " and " + strKey(2) + " = " + "'" + fSqlText(strWKKey(2)) + "'"

                ' tmpStr and tmpStr_PACKCP now refer to the same list; fSearchStock2 and its
                ' callees read their keys from it.
                tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " + strSQL)
                Me.tmpStr_PACKCP = tmpStr

                tmpDictionary = New Dictionary(Of String, String)
                Dim wstrItemCode As String = ""
                Dim wstrItemGr As String = ""
                Dim wstrItemMCode As String = ""
                Dim wstrLine As String = ""
                Dim wstrPickFlag As String = ""
                Dim wstrBhk As String = ""
                Dim wstrCenterCode As String = ""
                Dim wstrSectionID As String = ""
                Dim wstrSection As String = ""
                Dim wstrItemInCodeDisp As String = ""
                Dim wstrItemInCode As String = ""
                Dim wstrBunkatuJ As String = ""
                i = 0
                'データが無い場合は例外発生
                If tmpStr.Count > 0 Then
                    ' Walks the rows in query order and stops at the first row whose ItemCode
                    ' differs from the scanned code, or after the last row.
                    While (True)
                        tmpDictionary = tmpStr(i)
                        'データ取得
                        Dim strValue As String = Nothing
                        If (tmpDictionary.TryGetValue("ItemCode", strValue)) Then
                            wstrItemCode = RTrim(strValue)
                        End If
                        If (tmpDictionary.TryGetValue("ItemGr", strValue)) Then
                            wstrItemGr = RTrim(strValue)
                        End If
                        If (tmpDictionary.TryGetValue("ItemMCode", strValue)) Then
                            wstrItemMCode = RTrim(strValue)
                        End If
                        If (tmpDictionary.TryGetValue("Line", strValue)) Then
                            wstrLine = RTrim(strValue)
                        End If
                        If (tmpDictionary.TryGetValue("PickFlag", strValue)) Then
                            wstrPickFlag = RTrim(strValue)
                        End If
                        If (tmpDictionary.TryGetValue("Bhk", strValue)) Then
                            wstrBhk = RTrim(strValue)
                        End If
                        If (tmpDictionary.TryGetValue("CenterCode", strValue)) Then
                            wstrCenterCode = RTrim(strValue)
                        End If
                        If (tmpDictionary.TryGetValue("SectionID", strValue)) Then
                            wstrSectionID = RTrim(strValue)
                        End If
                        If (tmpDictionary.TryGetValue("Section", strValue)) Then
                            wstrSection = RTrim(strValue)
                        End If
                        If (tmpDictionary.TryGetValue("ItemInCodeDisp", strValue)) Then
                            wstrItemInCodeDisp = RTrim(strValue)
                        End If
                        If (tmpDictionary.TryGetValue("ItemInCode", strValue)) Then
                            wstrItemInCode = RTrim(strValue)
                        End If
                        If (tmpDictionary.TryGetValue("BunkatuJ", strValue)) Then
                            wstrBunkatuJ = RTrim(strValue)
                        End If

                        ' The display fields are overwritten by every matching row, so the last
                        ' matching row processed is the one shown.
                        If strWKKey(0) = RTrim(wstrItemCode) Then
                            gstrctCALNOREX.strItemGr = RTrim(wstrItemGr)

                            ' ItemGr layout by position: 1-13 Alratra (1-7 Msc, 8-10 PNT, 11-13 TRM),
                            ' 14-20 case number, 21-25 first carton, 26-30 last carton. Mid
                            ' returns an empty string past the end, so a short ItemGr gives blank
                            ' parts instead of an error.
                            gstrctPPDisp.strAlratra = Mid(RTrim(wstrItemGr), 1, 13)
                            gstrctPPDisp.strCaseNo = Mid(RTrim(wstrItemGr), 14, 7)
                            gstrctPPDisp.strCrtnFrom = Mid(RTrim(wstrItemGr), 21, 5)
                            gstrctPPDisp.strCrtnTo = Mid(RTrim(wstrItemGr), 26, 5)
                            gstrctPPDisp.strCrtnType = RTrim(wstrItemMCode)

                            gstrctPPDisp.strItemCode = RTrim(wstrItemCode)

                            gstrctPPDisp.strMsc = Mid(RTrim(wstrItemGr), 1, 7)

                            gstrctPPDisp.strPNT = Mid(RTrim(wstrItemGr), 8, 3)
                            gstrctPPDisp.strTRM = Mid(RTrim(wstrItemGr), 11, 3)

                            gstrctPPDisp.strCrtnType = RTrim(wstrItemMCode)

                            gstrctPPDisp.strLine = RTrim(wstrLine)

                            ' Only rows with PickFlag "0" are reserved. UpdatePackPlan sets the
                            ' flag to '1', so a row is reserved at most once.
                            If "0" = RTrim(wstrPickFlag) Then
                                blComplete = True
                                gstrctCALNOREX.strBhk = RTrim(wstrBhk)
                                gstrctCALNOREX.strCenterCode = RTrim(wstrCenterCode)
                                gstrctCALNOREX.strItemGr = RTrim(wstrItemGr)

                                gstrctPPDisp.strCrtnFrom = Mid(RTrim(wstrItemGr), 21, 5)
                                gstrctPPDisp.strCrtnTo = Mid(RTrim(wstrItemGr), 26, 5)
                                ' The carton number comes from positions 21 to 25 of ItemCode, not
                                ' ItemGr. UpdatePackPlan puts it at the start of the quantity and
                                ' package keys.
                                gstrctPPDisp.strCrtnNo = Mid(RTrim(wstrItemCode), 21, 5)

                                ' Counts the rows reserved in this scan.
                                gstrctPPDisp.intNumOfPkg += 1

                                'Stockから取得
                                mintRow = i
                                intRet = fSearchStock2("PKCP1")
                                ' A failure abandons the scan with result -1. Rows reserved
                                ' earlier in the loop stay updated in the database, and the rows
                                ' after this one are not processed.
                                If intRet = -1 Then
                                    Exit Try
                                End If

                                ' Only the first three reserved rows fill part slots, even though
                                ' five slots were allocated; efcCnt keeps counting past three.
                                If efcCnt < 3 Then
                                    gastrctPPDispPart(efcCnt).strPartNoDisp = Mid(RTrim(wstrItemInCodeDisp), 1, 12)
                                    ' CL is positions 11 and 12 of ItemInCode, and Z is position
                                    ' 13; a shorter code leaves them blank because Mid returns ""
                                    ' past the end.
                                    gastrctPPDispPart(efcCnt).strCL = Mid(RTrim(wstrItemInCode), 11, 2)
                                    gastrctPPDispPart(efcCnt).strZ = Mid(RTrim(wstrItemInCode), 13, 1)
                                    gastrctPPDispPart(efcCnt).strPackQty = RTrim(wstrBunkatuJ)
                                End If
                                efcCnt += 1
                            End If
                        Else
                            Exit While
                        End If

                        i = i + 1
                        ' The loop's only exits are here and the ItemCode mismatch above.
                        If tmpStr.Count = i Then
                            Exit While
                        End If
                    End While
                Else
                    'データが無い場合の処理
                    If (efcCnt = -1) Then
                        result = -1
                        Exit Try
                    Else
                        Me.mint7014status = M7014_STATUS.NOTEXIST
                        result = 0
                        Exit Try
                    End If
                End If
            Else
                ' Any input that is neither a menu command nor begins with "I" is reported as
                ' NOTI.
                Me.mint7014status = M7014_STATUS.NOTI
                result = 0
                Exit Try
            End If

            ' DONE is set before fUpdateHTCTRL runs. A failed update only shows the message and
            ' the result is still 0, so btScanLib_OnScan closes the form as DONE anyway.
            If blComplete = True Then
                Me.mint7014status = M7014_STATUS.DONE
                intRet = fUpdateHTCTRL()
                If intRet = -1 Then
                    MessageBox.Show("    Push 1", "DB Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
            Else
                ' Rows were found, but none had PickFlag "0", so nothing was reserved.
                Me.mint7014status = M7014_STATUS.NOTEXIST
            End If
            result = 0
        Catch ex As Exception
            ' result keeps -1 here, so btScanLib_OnScan shows the DB Error box and leaves the
            ' status unhandled.
            Call sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try

        Return result

    End Function

    Private Sub sClrAll()
        ' The labels are set to a single space rather than an empty string.
        Me.MscValueLabel1.Text = " "
        Me.MscValueLabel2.Text = " "
        Me.PntValueLabel.Text = " "
        Me.TrmValueLabel.Text = " "
        Me.CaseNoValueLabel1.Text = " "
        Me.CaseNoValueLabel2.Text = " "
        Me.CaseNoValueLabel3.Text = " "
        Me.wfCartonNo.Text = " "
        Me.wfType.Text = " "
    End Sub

    ''' <summary>
    ''' Makes a value safe to place inside single quotes: Nothing becomes "", and every quote is
    ''' doubled, so O'K becomes O''K.
    ''' </summary>
    Private Shared Function fSqlText(ByVal pstrValue As String) As String
        If pstrValue Is Nothing Then
            Return ""
        End If
        Return pstrValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Reserves stock for PACKCP row mintRow. It builds a fixed-width PACKPLAN2 key, looks up the
    ''' plan with fSearchPackPlan2, reserves a STOCK row with fResetStock2, then writes the outcome
    ''' back with UpdatePackPlan. Returns 0 only when all three steps run without returning -1;
    ''' otherwise it returns -1 and skips the later steps.
    ''' </summary>
    Public Function fSearchStock2(ByVal pstrKey As String) As Integer
        Dim result As Integer = -1
        Dim tmpDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim wstrPicsType As String = ""
        Dim wstrCstmID As String = ""
        Dim wstrCstmCode As String = ""
        Dim wstrCenterCode As String = ""
        Dim wstrProductDate As String = ""
        Dim wstrShift As String = ""
        Dim wstrLine As String = ""
        Dim wstrItemID As String = ""
        Dim wstrItemGr As String = ""
        Dim wstrItemCode As String = ""
        Dim wstrPartID As String = ""
        Dim wstrwstrItemGr As String = ""
        Dim strKey_PACKPLAN2 As STRCT_KEY_PACKPLAN2
        Dim wstrCartonType As String
        Dim strStockLctn As String
        Dim strSerialNo As String
        ' tmpStr_PACKCP and tmpStr point to the same list set in fProcInput; mintRow is the row the
        ' caller's loop is on.
        If tmpStr_PACKCP.Count > 0 Then
            tmpDictionary = tmpStr(mintRow)
            'データ取得
            Dim strValue As String = Nothing
            If (tmpDictionary.TryGetValue("PicsType", strValue)) Then
                wstrPicsType = RTrim(strValue)
            End If
            If (tmpDictionary.TryGetValue("Cstmid", strValue)) Then
                wstrCstmID = RTrim(strValue)
            End If
            If (tmpDictionary.TryGetValue("CstmCode", strValue)) Then
                wstrCstmCode = RTrim(strValue)
            End If
            If (tmpDictionary.TryGetValue("CenterCode", strValue)) Then
                wstrCenterCode = RTrim(strValue)
            End If
            If (tmpDictionary.TryGetValue("ProductDate", strValue)) Then
                wstrProductDate = RTrim(strValue)
            End If
            If (tmpDictionary.TryGetValue("Shift", strValue)) Then
                wstrShift = RTrim(strValue)
            End If
            If (tmpDictionary.TryGetValue("Line", strValue)) Then
                wstrLine = RTrim(strValue)
            End If
            If (tmpDictionary.TryGetValue("ItemGr", strValue)) Then
                wstrItemGr = RTrim(strValue)
            End If
            If (tmpDictionary.TryGetValue("wstrItemGr", strValue)) Then
                wstrwstrItemGr = RTrim(strValue)
            End If
            If (tmpDictionary.TryGetValue("ItemInID", strValue)) Then
                wstrItemID = RTrim(strValue)
            End If
            If (tmpDictionary.TryGetValue("ItemInCode", strValue)) Then
                wstrItemCode = RTrim(strValue)
            End If
            If (tmpDictionary.TryGetValue("PartID", strValue)) Then
                wstrPartID = RTrim(strValue)
            End If
            ' Each key part is padded to its column width; PadRight never truncates. For example,
            ' CstmCode "AB12" becomes "AB12" plus four spaces, eight characters.
            strKey_PACKPLAN2.PicsType = RTrim(wstrPicsType).PadRight(2, " "c)
            strKey_PACKPLAN2.CstmID = RTrim(wstrCstmID).PadRight(1, " "c)
            strKey_PACKPLAN2.CstmCode = RTrim(wstrCstmCode).PadRight(8, " "c)
            strKey_PACKPLAN2.CenterCode = RTrim(wstrCenterCode).PadRight(5, " "c)
            ' PDATE is the product date padded to 7 with NUL characters rather than spaces,
            ' followed by the one-character shift. A 5-character date therefore becomes date + two
            ' NULs + shift.
            strKey_PACKPLAN2.PDATE = RTrim(wstrProductDate).PadRight(7, ControlChars.NullChar) & RTrim(wstrShift).PadRight(1, " "c)
            strKey_PACKPLAN2.Line = RTrim(wstrLine).PadRight(2, " "c)
            ' Padding ItemGr to 30 first guarantees the three Mid slices return exactly 13, 7 and
            ' 5 characters even for a short value.
            wstrItemGr = RTrim(wstrItemGr).PadRight(30, " "c)
            strKey_PACKPLAN2.Alratra = Mid(wstrItemGr, 1, 13).PadRight(13, " "c)
            strKey_PACKPLAN2.CaseNo = Mid(wstrItemGr, 14, 7).PadRight(7, " "c)
            strKey_PACKPLAN2.CartonNo = Mid(wstrItemGr, 21, 5).PadRight(5, " "c)
            strKey_PACKPLAN2.ItemID = RTrim(wstrItemID).PadRight(1, " "c)
            strKey_PACKPLAN2.ItemCode = RTrim(wstrItemCode).PadRight(30, " "c)
            strKey_PACKPLAN2.PartID = RTrim(wstrPartID).PadRight(1, " "c)

        End If
        ' Blank serials are set outside the If, so they are filled even when no PACKCP row was
        ' loaded.
        strKey_PACKPLAN2.SerialNo = Space(6)
        strKey_PACKPLAN2.TempSerial = Space(6)

        ' wstrCartonType, as left by fSearchPackPlan2, is used both as part of the stock key and
        ' as the value written to ItemMCode.
        Dim itr As Integer = fSearchPackPlan2(strKey_PACKPLAN2, wstrCartonType)
        If itr = -1 Then
        Else
            ' On success, fResetStock2 fills strStockLctn and strSerialNo through its ByRef
            ' parameters; UpdatePackPlan then stores them in the PACKCP row.
            itr = fResetStock2(pstrKey, strStockLctn, strSerialNo, wstrCartonType)
            If itr = -1 Then
                Return result
            End If
            ' -2 means stock rows were found but the first did not match, so nothing was reserved.
            ' The placeholder location "?????" and an empty serial are still written to the plan.
            ' bRetry is set to -1 only when a stock row was actually reserved.
            If itr = -2 Then
            Else
                gstrctCALNOREX.bRetry = -1
            End If
            itr = UpdatePackPlan(pstrKey, strStockLctn, strSerialNo, wstrCartonType)
            If itr = -1 Then
                Return result
            End If
            result = 0
        End If

        Return result

    End Function

    ''' <summary>
    ''' Finds and reserves one STOCK row for PACKCP row mintRow. The first query matches ten columns
    ''' from the row, ZaikoStatus '3' and the carton type, with blank StockDate, StockTime and
    ''' SerialNo. Only the first result is checked. If its ten columns match, the key is rebuilt
    ''' with that row's real date, time and serial and the row is set to ZaikoStatus '5'. Returns 0
    ''' with the row's location and serial, -1 when nothing is found, the update touches no rows, or
    ''' an exception occurs, and -2 when the first row does not match.
    ''' </summary>
    Public Function fResetStock2(ByVal pstrKey As String, ByRef pstrLocation As String, ByRef pstrSerial As String, ByVal pstrCartonType As String) As Integer
        Dim result As Integer = -1
        Try
            Dim wstrKey(12) As String
            Dim wstrKeydata(12) As String

            Dim strLocation As String
            Dim strSerial As String
            Dim wstrKeyF As String
            Dim itr As Integer
            Dim strQuery As String

            Dim tmpDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim wstrPicsType As String = ""
            Dim wstrCstmid As String = ""
            Dim wstrCstmCode As String = ""
            Dim wstrCenterCode As String = ""
            Dim wstrBhk As String = ""
            Dim wstrItemInID As String = ""
            Dim wstrItemInCode As String = ""
            Dim wstrBunkatuJ As String = ""
            Dim wstrItemMCode As String = ""
            Dim wstrCartonType As String = ""
            Dim wstrStockLctn As String = ""
            Dim wstrPackQtyP As String = ""
            ' With an empty list, every wstrKeydata element stays Nothing, and fSqlText turns each
            ' into '' in the WHERE clause.
            If tmpStr_PACKCP.Count > 0 Then
                tmpDictionary = tmpStr(mintRow)
                'データ取得
                Dim strValue As String = Nothing
                If (tmpDictionary.TryGetValue("PicsType", strValue)) Then
                    wstrPicsType = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("Cstmid", strValue)) Then
                    wstrCstmid = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("CstmCode", strValue)) Then
                    wstrCstmCode = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("CenterCode", strValue)) Then
                    wstrCenterCode = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("Bhk", strValue)) Then
                    wstrBhk = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("ItemInID", strValue)) Then
                    wstrItemInID = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("ItemInCode", strValue)) Then
                    wstrItemInCode = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("BunkatuJ", strValue)) Then
                    wstrBunkatuJ = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("ItemMCode", strValue)) Then
                    wstrItemMCode = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("pstrCartonType", strValue)) Then
                    wstrCartonType = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("StockLctn", strValue)) Then
                    wstrStockLctn = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("PackQtyP", strValue)) Then
                    wstrPackQtyP = RTrim(strValue)
                End If
                strLocation = RTrim(wstrStockLctn)
                strSerial = RTrim(wstrPackQtyP)
                wstrKeydata(0) = RTrim(wstrPicsType)
                wstrKeydata(1) = RTrim(wstrCstmid)
                wstrKeydata(2) = RTrim(wstrCstmCode)
                wstrKeydata(3) = RTrim(wstrCenterCode)
                wstrKeydata(4) = RTrim(wstrBhk)
                wstrKeydata(5) = RTrim(wstrItemInID)
                wstrKeydata(6) = RTrim(wstrItemInCode)
                ' Only stock in ZaikoStatus '3' can be reserved. The UPDATE below changes it to
                ' '5', so a reserved row is not found again by later scans.
                wstrKeydata(7) = "3"
                wstrKeydata(8) = RTrim(wstrBunkatuJ)
                wstrKeydata(9) = RTrim(pstrCartonType)
                wstrKeydata(10) = Space(8)
                wstrKeydata(11) = Space(4)
                wstrKeydata(12) = Space(6)
                ' The carton type used in the stock key also replaces the carton type on the
                ' display.
                gstrctPPDisp.strCrtnType = RTrim(pstrCartonType)
            End If

            wstrKey(0) = "PicsType"
            wstrKey(1) = "Cstmid"
            wstrKey(2) = "CstmCode"
            wstrKey(3) = "CenterCode"
            wstrKey(4) = "Bhk"
            wstrKey(5) = "Itemid"
            wstrKey(6) = "ItemCode"
            wstrKey(7) = "ZaikoStatus"
            wstrKey(8) = "Qty"
            wstrKey(9) = "CartonType"
            wstrKey(10) = "StockDate"
            wstrKey(11) = "StockTime"
            wstrKey(12) = "SerialNo"
            wstrKeyF = ""
            wstrKeyF = wstrKey(0) & " = " & "'" & fSqlText(wstrKeydata(0)) & "'" & " and "
            wstrKeyF = wstrKeyF & wstrKey(1) & " = " & "'" & fSqlText(wstrKeydata(1)) & "'" & " and "
            wstrKeyF = wstrKeyF & wstrKey(2) & " = " & "'" & fSqlText(wstrKeydata(2)) & "'" & " and "
            wstrKeyF = wstrKeyF & wstrKey(3) & " = " & "'" & fSqlText(wstrKeydata(3)) & "'" & " and "
            wstrKeyF = wstrKeyF & wstrKey(4) & " = " & "'" & fSqlText(wstrKeydata(4)) & "'" & " and "
            wstrKeyF = wstrKeyF & wstrKey(5) & " = " & "'" & fSqlText(wstrKeydata(5)) & "'" & " and "
            wstrKeyF = wstrKeyF & wstrKey(6) & " = " & "'" & fSqlText(wstrKeydata(6)) & "'" & " and "
            wstrKeyF = wstrKeyF & wstrKey(7) & " = " & "'" & fSqlText(wstrKeydata(7)) & "'" & " and "
            wstrKeyF = wstrKeyF & wstrKey(8) & " = " & "'" & fSqlText(wstrKeydata(8)) & "'" & " and "
            wstrKeyF = wstrKeyF & wstrKey(9) & " = " & "'" & fSqlText(wstrKeydata(9)) & "'" & " and "
            wstrKeyF = wstrKeyF & wstrKey(10) & " = " & "'" & fSqlText(wstrKeydata(10)) & "'" & " and "
            wstrKeyF = wstrKeyF & wstrKey(11) & " = " & "'" & fSqlText(wstrKeydata(11)) & "'" & " and "
            wstrKeyF = wstrKeyF & wstrKey(12) & " = " & "'" & fSqlText(wstrKeydata(12)) & "'"

            tmpDictionary = New Dictionary(Of String, String)
            wstrPicsType = ""
            wstrCstmid = ""
            wstrCstmCode = ""
            wstrCenterCode = ""
            wstrBhk = ""
            Dim wstrItemID_DB As String = ""
            Dim wstrItemCode_DB As String = ""
            Dim wstrZaikoSts_DB As String = ""
            Dim wstrIQty_DB As String = ""
            Dim wstrCartonType_DB As String = ""
            Dim wstrStockDt_DB As String = ""
            Dim wstrStockTm_DB As String = ""
            Dim wstrSerialNo_DB As String = ""
            Dim wstrStockLctn_DB As String = ""
            Dim intCounter As Integer = 0
            ' Only the first returned row is examined, since intCounter is never advanced.
            Dim tmpStrStock As List(Of Dictionary(Of String, String)) = dbClient.Query("SELECT * FROM STOCK WHERE " & wstrKeyF)
            If tmpStrStock.Count > 0 Then
                tmpDictionary = tmpStrStock(intCounter)
                'データ取得
                Dim strValue As String = Nothing
                If (tmpDictionary.TryGetValue("PicsType", strValue)) Then
                    wstrPicsType = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("Cstmid", strValue)) Then
                    wstrCstmid = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("CstmCode", strValue)) Then
                    wstrCstmCode = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("CenterCode", strValue)) Then
                    wstrCenterCode = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("Bhk", strValue)) Then
                    wstrBhk = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("Itemid", strValue)) Then
                    wstrItemID_DB = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("ItemCode", strValue)) Then
                    wstrItemCode_DB = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("ZaikoStatus", strValue)) Then
                    wstrZaikoSts_DB = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("Qty", strValue)) Then
                    wstrIQty_DB = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("CartonType", strValue)) Then
                    wstrCartonType_DB = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("StockDate", strValue)) Then
                    wstrStockDt_DB = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("StockTime", strValue)) Then
                    wstrStockTm_DB = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("SerialNo", strValue)) Then
                    wstrSerialNo_DB = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("Location", strValue)) Then
                    wstrStockLctn_DB = RTrim(strValue)
                End If
                ' The returned values are trimmed before comparison, because the key values were
                ' trimmed when the key was built.
                If wstrKeydata(0) = RTrim(wstrPicsType) And wstrKeydata(1) = RTrim(wstrCstmid) And wstrKeydata(2) = RTrim(wstrCstmCode) And
                wstrKeydata(3) = RTrim(wstrCenterCode) And wstrKeydata(4) = RTrim(wstrBhk) And wstrKeydata(5) = RTrim(wstrItemID_DB) And
                wstrKeydata(6) = RTrim(wstrItemCode_DB) And wstrKeydata(7) = RTrim(wstrZaikoSts_DB) And wstrKeydata(8) = RTrim(wstrIQty_DB) And
                wstrKeydata(9) = RTrim(wstrCartonType_DB) Then
                    ' StockDate, StockTime and SerialNo are replaced with the row's own values so
                    ' the UPDATE targets exactly the row just read, not the blank-keyed search.
                    wstrKeydata(10) = RTrim(wstrStockDt_DB)
                    wstrKeydata(11) = RTrim(wstrStockTm_DB)
                    wstrKeydata(12) = RTrim(wstrSerialNo_DB)
                    strLocation = RTrim(wstrStockLctn_DB)
                    strSerial = RTrim(wstrSerialNo_DB)
                    wstrKeyF = ""
                    wstrKeyF = wstrKey(0) & " = " & "'" & fSqlText(wstrKeydata(0)) & "'" & " and "
                    wstrKeyF = wstrKeyF & wstrKey(1) & " = " & "'" & fSqlText(wstrKeydata(1)) & "'" & " and "
                    wstrKeyF = wstrKeyF & wstrKey(2) & " = " & "'" & fSqlText(wstrKeydata(2)) & "'" & " and "
                    wstrKeyF = wstrKeyF & wstrKey(3) & " = " & "'" & fSqlText(wstrKeydata(3)) & "'" & " and "
                    wstrKeyF = wstrKeyF & wstrKey(4) & " = " & "'" & fSqlText(wstrKeydata(4)) & "'" & " and "
                    wstrKeyF = wstrKeyF & wstrKey(5) & " = " & "'" & fSqlText(wstrKeydata(5)) & "'" & " and "
                    wstrKeyF = wstrKeyF & wstrKey(6) & " = " & "'" & fSqlText(wstrKeydata(6)) & "'" & " and "
                    wstrKeyF = wstrKeyF & wstrKey(7) & " = " & "'" & fSqlText(wstrKeydata(7)) & "'" & " and "
                    wstrKeyF = wstrKeyF & wstrKey(8) & " = " & "'" & fSqlText(wstrKeydata(8)) & "'" & " and "
                    wstrKeyF = wstrKeyF & wstrKey(9) & " = " & "'" & fSqlText(wstrKeydata(9)) & "'" & " and "
                    wstrKeyF = wstrKeyF & wstrKey(10) & " = " & "'" & fSqlText(wstrKeydata(10)) & "'" & " and "
                    wstrKeyF = wstrKeyF & wstrKey(11) & " = " & "'" & fSqlText(wstrKeydata(11)) & "'" & " and "
                    wstrKeyF = wstrKeyF & wstrKey(12) & " = " & "'" & fSqlText(wstrKeydata(12)) & "'"
                    affected_rows = dbClient.Execute("UPDATE STOCK SET ZaikoStatus='5' WHERE " & wstrKeyF)
                    ' No rows updated leaves the result at -1, and the ByRef outputs are left
                    ' unchanged.
                    If affected_rows = 0 Then
                        Exit Try
                    End If
                    pstrLocation = strLocation
                    pstrSerial = strSerial
                    result = 0
                    Exit Try
                End If
            Else
                Exit Try
            End If
            ' Reached only when a stock row was returned but did not match the key; the caller
            ' then writes this placeholder location into PACKCP.
            pstrLocation = "?????"
            pstrSerial = ""
            result = -2
        Catch ex As Exception
            Call sErrLog(gAppName, "fResetStock2", ex.ToString)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Marks PACKCP row mintRow as reserved. It sets PickFlag '1', stores the stock location, puts
    ''' the stock serial in PlanSerial and the carton type in ItemMCode. It then adds the row's
    ''' PackQtyP and one package to the display totals. Returns 0 on success and -1 on any
    ''' exception. If the exception happens after the UPDATE, the database change remains.
    ''' </summary>
    Public Function UpdatePackPlan(ByVal pstrKey As String, ByVal pstrLocation As String, ByVal pstrSerial As String, ByVal pstrCartonType As String) As Integer
        Dim result As Integer = -1

        Try
            Dim wstrKey(2) As String
            Dim wstrKeydata(2) As String

            Dim wstrKeyF As String
            Dim itr As Integer
            Dim tmpDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim wstrItemCode As String = ""
            Dim wstrItemInCode As String = ""
            Dim wstrPlanSerial As String = ""
            Dim wstrPackQtyP As String = ""
            If tmpStr_PACKCP.Count > 0 Then
                tmpDictionary = tmpStr(mintRow)
                'データ取得
                Dim strValue As String = Nothing
                If (tmpDictionary.TryGetValue("ItemCode", strValue)) Then
                    wstrItemCode = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("ItemInCode", strValue)) Then
                    wstrItemInCode = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("PlanSerial", strValue)) Then
                    wstrPlanSerial = RTrim(strValue)
                End If
                If (tmpDictionary.TryGetValue("PackQtyP", strValue)) Then
                    wstrPackQtyP = RTrim(strValue)
                End If

                wstrKey(0) = "ItemCode"
                wstrKeydata(0) = RTrim(wstrItemCode)
                wstrKey(1) = "ItemInCode"
                wstrKeydata(1) = RTrim(wstrItemInCode)
                wstrKey(2) = "PlanSerial"
                wstrKeydata(2) = RTrim(wstrPlanSerial)
            End If

            wstrKeyF = ""
            wstrKeyF = wstrKey(0) & " = " & "'" & fSqlText(wstrKeydata(0)) & "'"
            wstrKeyF = wstrKeyF & " and " & wstrKey(1) & " = " & "'" & fSqlText(wstrKeydata(1)) & "'"
            wstrKeyF = wstrKeyF & " and " & wstrKey(2) & " = " & "'" & fSqlText(wstrKeydata(2)) & "'"
            ' Rows of one part share the blank PlanSerial until reserved; TempSerial keeps this row's own.
            wstrKeyF = wstrKeyF & " and TempSerial = @p0"
            ' TempSerial is sent as the @p0 parameter. Reading tmpDictionary("TempSerial") throws
            ' if the column is missing or no row was loaded; the exception is caught and -1 is
            ' returned.
            affected_rows = dbClient.Execute("UPDATE PACKCP SET PickFlag='1' , StockLctn='" & fSqlText(pstrLocation) & _
                                            "' , PlanSerial='" & fSqlText(pstrSerial) & _
                                            "' , ItemMCode='" & fSqlText(pstrCartonType) & _
                                            "' WHERE " & wstrKeyF, RTrim(tmpDictionary("TempSerial")))

            ' The display totals are keyed by carton number + location + ItemInCode. PackQtyP must
            ' be integer text: "0012" passes through CInt and CStr as "12", while a blank or
            ' non-numeric value throws after the UPDATE has already run.
            gstrctPPDisp.fSetQty(gstrctPPDisp.strCrtnNo & pstrLocation & wstrKeydata(1), CStr(CInt(RTrim(wstrPackQtyP))), 0)
            gstrctPPDisp.fSetPkg(gstrctPPDisp.strCrtnNo & pstrLocation & wstrKeydata(1), 1, 0)
            result = 0

        Catch ex As Exception
            Call sErrLog(gAppName, "fSetPKCP2", ex.ToString)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Runs on every activation, but the scanHandler flag lets the setup happen once. Debug is
    ''' switched off before Enable, so the scanner starts delivering scans only after the handler is
    ''' attached.
    ''' </summary>
    Private Sub frm7014_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub

End Class

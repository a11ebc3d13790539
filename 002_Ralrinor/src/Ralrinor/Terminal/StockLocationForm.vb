' Runs a put-away screen on a handheld barcode terminal. Item barcodes are checked against the
' STOCK table and collected, and scanning the matching location barcode writes that location to
' every collected item and closes the form. The scanner's OnScan event is hooked in Activated and
' drives btScanLib_OnScan. That handler validates the code, passes it to fProcInput, then acts on
' the status fProcInput leaves in mint4015status. Load resets the count, the duplicate table and
' the item list before any scan, and gintStatus reports how the form ended: 2 after a cancel or a
' finished location scan, 5 after F2 or a load error.
Imports BtScan2

Namespace Ralrinor.Terminal
Public Class StockLocationForm
    ''' <summary>
    '''    put away screen
    ''' </summary>
    Enum M4015_STATUS
        INIT = 0
        CANCEL
        MENUBACK
        NA
        LOCMATCHED
        LOCUNMATCHED
        SECOND
        NOTEXIST
        DONE
    End Enum

    Dim barcodeScanner As BtScanLib                                    '[V1] Generation of classes in BtScanLib.
    ' Barcode control (object for VB / C #/JScript .Net)
    Dim scanHandler As Boolean = False                          '[V1] Variable Declaration

    ''' <summary>
    ''' Rows from the last STOCK query, one column-name dictionary per row; only the first row is
    ''' read.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))

    ''' <summary>
    ''' Row count from the last UPDATE; zero means no STOCK row matched the key.
    ''' </summary>
    Private affected_rows As Integer


    ''' <summary>
    ''' Holds an M4015_STATUS value written by fProcInput and read right after it returns.
    ''' </summary>
    Public mint4015status As Integer           '&H04A101@VB6.0.022
    ''' <summary>
    ''' Number of accepted item barcodes; after each acceptance it equals the length of
    ''' gstrScanItem.
    ''' </summary>
    Public mintCnt As Integer
    ''' <summary>
    ''' Accepted item barcodes in scan order, grown by one per acceptance; fUpdateStock replays them
    ''' when the location is confirmed.
    ''' </summary>
    Private gstrScanItem() As String
    ''' <summary>
    ''' Maps each accepted full barcode to True to catch repeat scans; the same item code with a
    ''' different serial suffix is a different key.
    ''' </summary>
    Public mhtScanPart As New Hashtable


    Private Sub frm4015_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode.ToString

            Case "F1"

            ' F2 aborts: unhook and disable the scanner only if Activated hooked it, then close
            ' with status 5.
            Case "F2"
                If scanHandler = True Then
                    RemoveHandler barcodeScanner.OnScan, (AddressOf btScanLib_OnScan)
                    barcodeScanner.Disable()
                End If
                gintStatus = 5
                Me.Close()

            Case Else


        End Select
    End Sub

    Private Sub frm4015_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'QVGA
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If
        Try
            ' Starting from zero items means a first matching location scan finishes without
            ' touching STOCK, and the update loop in fProcInput runs 0 To -1, i.e. not at all.
            mint4015status = M4015_STATUS.INIT

            'Form [StockLocationForm] Data after the call initialization process descriptor
            mintCnt = 0
            mhtScanPart.Clear()
            gstrScanItem = Nothing

            'Screen Display
            Call sDisp4015()

            'Main module
            Call sMain()

        Catch ex As Exception
            'Setting error end status
            gintStatus = 5

            'Error log output
            sErrLog(gAppName, "frm4015_Load", ex.ToString)

            'Close the form
            Me.Close()
        End Try
    End Sub
    Private Sub btScanLib_OnScan(ByVal result As String)               ' [V1] Barcode Processing
        Dim strBarcd As String = result
        Dim sts As Integer = 0

        'Bar code items and check item data
        If Not fCheckCode(strBarcd) Then

            'NG beep
            sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)

            sts = 0
            mint4015status = M4015_STATUS.INIT

        Else

            ' fProcInput returns 0 whenever it finished normally, whatever status it set, and -1
            ' after a caught exception or a failed stock update.
            sts = fProcInput(strBarcd)

        End If

        If sts = 0 Then
            ' VB Select Case does not fall through, so the empty cases (INIT, SECOND, NOTEXIST)
            ' take no action.
            Select Case mint4015status
                Case M4015_STATUS.INIT
                Case M4015_STATUS.CANCEL                    '[V1]
                    RemoveHandler barcodeScanner.OnScan, (AddressOf btScanLib_OnScan) '[V1]
                    barcodeScanner.Disable() '[V1]
                    gintStatus = 2
                    Me.Close()

                ' Unrecognised barcode format; the scanned code is written to the log.
                Case M4015_STATUS.NA                        '&H04A101@VB6.0.022
                    sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR4E50", "P*************************", strBarcd)          '[V1]

                ' Location confirmed and any collected stock updated, so unhook the scanner and
                ' return status 2.
                Case M4015_STATUS.LOCMATCHED                      '[V1]
                    RemoveHandler barcodeScanner.OnScan, (AddressOf btScanLib_OnScan) '[V1]
                    barcodeScanner.Disable() '[V1]
                    gintStatus = 2
                    Me.Close()

                ' Logs the expected start location next to the location just scanned.
                Case M4015_STATUS.LOCUNMATCHED                       '[V1]
                    sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR4E40", gstrctP4000.strLctnStart, _
                                                                    gstrctP4000.strLctnM)          '[V1]

                Case M4015_STATUS.SECOND
                Case M4015_STATUS.NOTEXIST                    '&H04A101@VB6.0.022
                Case M4015_STATUS.DONE                    '&H04A101@VB6.0.022
                    sUpdateScreen(strBarcd)

            End Select
        Else

            ' Shown for any -1 from fProcInput; the status is left as it was and the scanner stays
            ' active.
            MessageBox.Show( _
            "Push 1        to return", _
            "DB Error", _
            MessageBoxButtons.OK, _
            MessageBoxIcon.Exclamation, _
            MessageBoxDefaultButton.Button1)

        End If
        Exit Sub

    End Sub
    Public Sub sMain()
    End Sub
    ''' <summary>
    ''' Clears the item detail fields and shows the current count, the user name and the target
    ''' location derived from strLctnStart.
    ''' </summary>
    Private Sub sDisp4015()

        wfPart.Text = ""
        ClValue.Text = ""
        ZncValue.Text = ""
        wfPut.Text = mintCnt
        wfName.Text = gstrctKDHT.strUserName
        wfLocation.Text = (fstrDivision(2, gstrctP4000.strLctnStart))

    End Sub
    ''' <summary>
    ''' Fills the item fields from the accepted barcode using 1-based Mid. Characters 2-11 go
    ''' through fstrDivision twice for the part display, characters 12-13 go to ClValue and
    ''' character 14 to ZncValue.
    ''' </summary>
    Private Sub sUpdateScreen(ByVal buf As String)

        wfPut.Text = mintCnt
        wfPart.Text = fstrDivision(7, fstrDivision(4, Mid(buf, 2, 10)))
        ClValue.Text = Mid(buf, 12, 2)
        ZncValue.Text = Mid(buf, 14, 1)

    End Sub
    ''' <summary>
    ''' Doubles each single quote so a value can sit inside the quoted SQL literals built below; for
    ''' example O'N becomes O''N.
    ''' </summary>
    Private Function fSqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function
    ''' <summary>
    ''' Classifies one validated barcode and records the outcome in mint4015status. The result
    ''' starts at -1 and is set to 0 on each normal exit, so an exception or a failed stock update
    ''' leaves -1.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer

        Dim idx As Integer
        Dim sts As Integer
        Dim strItem As String

        Dim keyFld(7) As String
        Dim keyData(7) As String

        Dim strWhere As String

        '2003/11/04
        '2003/11/19
        '2003/11/21
        '2003/11/27
        Dim wkrData As Dictionary(Of String, String)

        Dim pType As String
        Dim cstmid As String
        Dim ccode As String
        Dim ccenter As String
        Dim bhk As String
        Dim loc As String
        Dim iCode As String
        Dim iType As String
        Dim dbItemCode As String
        Dim dbItemType As String
        Dim sumcd As String
        Dim serNum As String
        Dim zaikoSts As String

        fProcInput = -1

        Try

            ' Cancel code; trailing spaces are ignored.
            If RTrim(pstrInput) = "OCCANCEL" Then
                mint4015status = M4015_STATUS.CANCEL

                fProcInput = 0
                Exit Function
            End If

            '2003/12/08
            If pstrInput.StartsWith("T") Then
                ' Location barcodes carry the location from the fifth character on, e.g. T123ABC
                ' gives ABC. It is stored even on a mismatch so the log can show it.
                gstrctP4000.strLctnM = Mid(pstrInput, 5)   '[V1]
                If gstrctP4000.strLctnStart = Mid(pstrInput, 5) Then '[V1]
                    If mintCnt = 0 Then                                '[V1]
                        mint4015status = M4015_STATUS.LOCMATCHED
                        fProcInput = 0
                        Exit Function
                    Else
                        '2005.2.5
                        For idx = 0 To mintCnt - 1
                            'Stock update
                            sts = fUpdateStock(gstrScanItem(idx))

                            If sts = -1 Then
                                Exit Function
                            ElseIf sts = -2 Then
                                fProcInput = 0
                                Exit Function
                            End If
                        Next
                        '2005.2.5 end
                        mint4015status = M4015_STATUS.LOCMATCHED
                        fProcInput = 0
                        Exit Function
                    End If
                Else                                                '[V1]
                    mint4015status = M4015_STATUS.LOCUNMATCHED      '[V1]
                    fProcInput = 0
                    Exit Function
                End If
            End If                                          '[V1]

            '2003/12/08 end
            If pstrInput.StartsWith("Z") Then

                ' The Hashtable indexer yields Nothing for an absent key, which If treats as
                ' False, so only barcodes already accepted are reported as SECOND.
                If mhtScanPart(pstrInput) Then
                    mint4015status = M4015_STATUS.SECOND
                    fProcInput = 0
                    Exit Function
                End If

                ' Length decides the serial. A 19-character code has none and uses 999998; a
                ' 25-character code uses characters 20-25, e.g. one ending in 000123 gives 000123.
                ' Any other length is NA.
                If pstrInput.Length() = 19 Then
                    sumcd = "999998"
                Else
                    If pstrInput.Length() = 25 Then
                        sumcd = Mid(pstrInput, 20)
                    Else
                        mint4015status = M4015_STATUS.NA
                        fProcInput = 0
                        Exit Function
                    End If
                End If
                ' The prefix was already checked, so iType is always Z here; characters 2-14 are
                ' the 13-character item code that fBackDispItem converts for lookup.
                iType = Mid(pstrInput, 1, 1)
                iCode = Mid(pstrInput, 2, 13)
                strItem = fBackDispItem(iCode, True)
            Else
                mint4015status = M4015_STATUS.NA
                fProcInput = 0
                Exit Function
            End If

            ' The same eight key columns and values are rebuilt in fUpdateStock, so the later
            ' UPDATE targets the row checked here.
            keyFld(0) = "PicsType"
            keyFld(1) = "Cstmid"
            keyFld(2) = "CstmCode"
            keyFld(3) = "CenterCode"
            keyFld(4) = "Bhk"
            keyFld(5) = "Itemid"
            keyFld(6) = "ItemCode"
            keyFld(7) = "SerialNo"

            keyData(0) = gstrctKDHT.strPackType
            keyData(1) = gstrctKDHT.strCstmid
            keyData(2) = gstrctKDHT.strCstmCode
            keyData(3) = gstrctP4000.strCenterCode
            keyData(4) = gstrctP4000.strBhk
            keyData(5) = iType
            keyData(6) = strItem
            keyData(7) = sumcd


            strWhere = ""

            strWhere = keyFld(0) & " = '" & fSqlText(keyData(0)) & "' and " & _
                       keyFld(1) & " = '" & fSqlText(keyData(1)) & "' and " & _
                       keyFld(2) & " = '" & fSqlText(keyData(2)) & "' and " & _
                       keyFld(3) & " = '" & fSqlText(keyData(3)) & "' and " & _
                       keyFld(4) & " = '" & fSqlText(keyData(4)) & "' and " & _
                       keyFld(5) & " = '" & fSqlText(keyData(5)) & "' and " & _
                       keyFld(6) & " = '" & fSqlText(keyData(6)) & "' and " & _
                       keyFld(7) & " = '" & fSqlText(keyData(7)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strWhere)
            wkrData = New Dictionary(Of String, String)
            If tmpStr.Count > 0 Then
                wkrData = tmpStr(0)


                Dim datVal As String = Nothing

                ' Get PicsType
                If wkrData.TryGetValue(keyFld(0), datVal) Then
                    pType = RTrim(datVal)
                End If
                ' Get Cstmid
                If wkrData.TryGetValue(keyFld(1), datVal) Then
                    cstmid = RTrim(datVal)
                End If
                ' Get CstmCode
                If wkrData.TryGetValue(keyFld(2), datVal) Then
                    ccode = RTrim(datVal)
                End If
                ' Get CenterCode
                If wkrData.TryGetValue(keyFld(3), datVal) Then
                    ccenter = RTrim(datVal)
                End If
                ' Get Bhk
                If wkrData.TryGetValue(keyFld(4), datVal) Then
                    bhk = RTrim(datVal)
                End If
                ' Get Location
                If wkrData.TryGetValue("Location", datVal) Then
                    loc = RTrim(datVal)
                End If
                ' Get Itemid
                If wkrData.TryGetValue(keyFld(5), datVal) Then
                    dbItemType = RTrim(datVal)
                End If
                ' Get ItemCode
                If wkrData.TryGetValue(keyFld(6), datVal) Then
                    dbItemCode = RTrim(datVal)
                End If
                ' Get ZaikoStatus
                If wkrData.TryGetValue("ZaikoStatus", datVal) Then
                    zaikoSts = RTrim(datVal)
                End If
                ' Get SerialNo
                If wkrData.TryGetValue(keyFld(7), datVal) Then
                    serNum = RTrim(datVal)
                End If

                ' Re-checks the returned key columns with trailing spaces trimmed on both sides.
                ' Any mismatch, like an empty result, sets NOTEXIST and the barcode is not
                ' collected.
                If RTrim(gstrctKDHT.strPackType) = RTrim(pType) And
                            RTrim(gstrctKDHT.strCstmid) = RTrim(cstmid) And
                             RTrim(gstrctKDHT.strCstmCode) = RTrim(ccode) And
                             RTrim(gstrctP4000.strCenterCode) = RTrim(ccenter) And
                             RTrim(gstrctP4000.strBhk) = RTrim(bhk) And
                             RTrim(iType) = RTrim(dbItemType) And
                             RTrim(strItem) = RTrim(dbItemCode) And
                             RTrim(sumcd) = RTrim(serNum) Then

                Else

                    'RALRINOR4E00    Entered items are different[
                    mint4015status = M4015_STATUS.NOTEXIST
                    fProcInput = 0
                    Exit Function
                End If
            Else
                'RALRINOR4E00    Entered items are different]
                mint4015status = M4015_STATUS.NOTEXIST
                fProcInput = 0
                Exit Function
            End If

            ' Accepts the item by appending it and marking it in the duplicate table. Add cannot
            ' meet an existing key because repeats returned earlier. DONE then makes the handler
            ' refresh the screen.
            mintCnt += 1
            ReDim Preserve gstrScanItem(mintCnt - 1)
            gstrScanItem(mintCnt - 1) = pstrInput
            mhtScanPart.Add(pstrInput, True)
            mint4015status = M4015_STATUS.DONE
            fProcInput = 0

        Catch ex As Exception

            'Error log output
            sErrLog(gAppName, "fProcInput", ex.ToString)

        End Try
    End Function
    ''' <summary>
    ''' Moves one collected barcode to the confirmed location. It returns 0 when the UPDATE changes
    ''' at least one row, and -1 when none match or an exception is logged.
    ''' </summary>
    Private Function fUpdateStock(ByVal wstrInput As String) As Integer
        Dim wfPart As String
        Dim wfItemCd As String

        Dim keyFld(7) As String
        Dim keyData(7) As String

        Dim strWhere As String

        fUpdateStock = -1

        Try
            'Locatin division
            wfPart = Mid(wstrInput, 2, 13)
            wfItemCd = fBackDispItem(wfPart, True)

            keyFld(0) = "PicsType"
            keyFld(1) = "Cstmid"
            keyFld(2) = "CstmCode"
            keyFld(3) = "CenterCode"
            keyFld(4) = "Bhk"
            keyFld(5) = "Itemid"
            keyFld(6) = "ItemCode"
            keyFld(7) = "SerialNo"

            keyData(0) = gstrctKDHT.strPackType
            keyData(1) = gstrctKDHT.strCstmid
            keyData(2) = gstrctKDHT.strCstmCode
            keyData(3) = gstrctP4000.strCenterCode
            keyData(4) = gstrctP4000.strBhk
            keyData(5) = Mid(wstrInput, 1, 1)
            keyData(6) = wfItemCd
            ' For a 19-character barcode, Mid from position 20 yields an empty string, which VB
            ' treats as equal to Nothing, so the serial falls back to 999998 as in fProcInput.
            If Mid(wstrInput, 20, 6) = Nothing Then
                keyData(7) = "999998"
            Else
                keyData(7) = Mid(wstrInput, 20, 6)
            End If

            strWhere = ""

            strWhere = keyFld(0) & " = '" & fSqlText(keyData(0)) & "' and " & _
                       keyFld(1) & " = '" & fSqlText(keyData(1)) & "' and " & _
                       keyFld(2) & " = '" & fSqlText(keyData(2)) & "' and " & _
                       keyFld(3) & " = '" & fSqlText(keyData(3)) & "' and " & _
                       keyFld(4) & " = '" & fSqlText(keyData(4)) & "' and " & _
                       keyFld(5) & " = '" & fSqlText(keyData(5)) & "' and " & _
                       keyFld(6) & " = '" & fSqlText(keyData(6)) & "' and " & _
                       keyFld(7) & " = '" & fSqlText(keyData(7)) & "'"

            ' At this point strLctnStart equals the scanned location. The row gets ZaikoStatus 3,
            ' the current date, the first four characters of the current time and the user number.
            affected_rows = dbClient.Execute("UPDATE STOCK SET Location='" & fSqlText(gstrctP4000.strLctnStart) & _
                                            "', ZaikoStatus='3', StockDate='" & fgetDefaultDate("") & _
                                            "', StockTime='" & Mid(fgetDefaultTime(""), 1, 4) & _
                                            "', StockEmp='" & fSqlText(gstrctKDHT.strUserNo) & _
                                            "' WHERE " & strWhere)

            If affected_rows = 0 Then
                Exit Function
            End If

            fUpdateStock = 0

        Catch ex As Exception

            'Error log output
            sErrLog(gAppName, "fUpdateStock", ex.ToString)

        End Try
    End Function
    ''' <summary>
    ''' Hooks the scanner on the first activation only. A second AddHandler would make
    ''' btScanLib_OnScan run twice for each scan.
    ''' </summary>
    Private Sub frm4015_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If scanHandler = False Then              '[V1]
            barcodeScanner = BtScanLib.getInstance()  '[V1] Generation of classes in BtScanLib.
            AddHandler barcodeScanner.OnScan, (AddressOf btScanLib_OnScan)  '[V1] Event handler
            scanHandler = True
            barcodeScanner.Debug = False
            barcodeScanner.Enable()
        End If

    End Sub
End Class
End Namespace

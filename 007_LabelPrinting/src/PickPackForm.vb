''' <summary>
''' Shows one part's pick details and carton quantities from shared global state, and on Enter
''' records that part as picked with its carton quantity. Load fills the labels from gstrctPPDisp
''' and gstrctPPDispPart. The Return key runs fZeroPicked, which opens the pack record and updates
''' it, reading the stock record first unless the location is the placeholder. It then writes the
''' carton quantity and a package count back into gstrctPPDisp, reading the first row of tmpStrCP
''' after fOpenPackCP. Next, fSearchPackCP(2) picks the next screen through gintStatus: 9 once the
''' pack plan is updated, 4 otherwise, and F1 also sets 4.
''' </summary>
Public Class PickPackForm
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
    Private Sub PickPackForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ex As Exception

        'QVGA is not supported in WinCEV5
        'QVGA = resolution is 240 x 320
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            ' Only an exact 240-pixel-wide screen triggers the layout conversion; any other width
            ' keeps the form as designed.
            resolution.VGAtoQVGA(Me)
        End If

        ' Any exception while filling the display sets the end status, logs it and closes the
        ' form, so the caller sees G_STATUS_END rather than a half-filled screen.
        Try
            sDisp5E65()
            sMain()
        Catch ex
            gintStatus = G_STATUS_END
            sErrLog(gAppName, "PickPackForm_Load", ex.ToString)
            Me.Close()
        End Try

    End Sub
    Public Sub sMain()

    End Sub

    Private Sub sDisp5E65()
        Dim strLctn As String

        ' The lookup key is carton number + location + trimmed item-in code; fZeroPicked builds a
        ' key of the same form so that fSetQty updates the entry read here.
        strLctn = gstrctPPDisp.strCrtnNo & _
                   gstrctPPDispPart.strLocation & _
                   RTrim(gstrctPPDispPart.strItemInCode)

        wfPart.Text = gstrctPPDispPart.strPartNoDisp
        CLValueLabel.Text = gstrctPPDispPart.strCL
        ZValueLabel.Text = gstrctPPDispPart.strZ

        ' Both quantities use the same key and differ only in the last argument, 1 for wfQty1 and
        ' 0 for wfQty2; fZeroPicked writes slot 1.
        wfQty1.Text = gstrctPPDisp.fGetQty(RTrim(strLctn), 1)
        wfQty2.Text = gstrctPPDisp.fGetQty(RTrim(strLctn), 0)

        wfName.Text = gstrctKDHT.strUserName
    End Sub

    ''' <summary>
    ''' Returns 0 only when tmpStrCP holds a row at the end; any failed open or update exits early
    ''' with -1, and a logged exception also leaves -1.
    ''' </summary>
    Private Function fZeroPicked()
        'related tbls: dbHTPACKCP, dbHTSTOCK
        Dim intRet As Integer
        Dim dicTmp As Dictionary(Of String, String)

        Dim findkey00(2) As String
        Dim findvalue00(2) As String

        Dim findkey01(7) As String
        Dim findvalue01(7) As String

        Dim ItemInCode As String
        Dim PicsType As String
        Dim Cstmid As String
        Dim CstmCode As String
        Dim CenterCode As String
        Dim Bhk As String
        Dim strLctn As String
        Dim strItemInID As String
        Dim strNewLctn As String
        Dim strSerialNo As String
        Dim strPackQtyJ As String

        dicTmp = New Dictionary(Of String, String)

        fZeroPicked = -1

        Try
            findkey00(0) = "ItemCode"           'NOT rtrim
            findvalue00(0) = gstrctPPDispPart.strItemCode
            findkey00(1) = "ItemInCode"
            findvalue00(1) = gstrctPPDispPart.strItemInCode
            findkey00(2) = "PlanSerial"
            findvalue00(2) = gstrctPPDispPart.strSerial

            ' The pack record is located by item code, item-in code and plan serial; a nonzero
            ' result stops before any update.
            intRet = fOpenPackCP("PACKCPKEY06", "UPD01", findkey00, findvalue00, False)
            If intRet <> 0 Then Exit Function

            ' Rows at the placeholder location skip the stock lookup and use update mode 3; all
            ' others open the stock record first and use mode 1.
            If gstrctPPDispPart.strLocation = "?????" Then
                intRet = fUpdProc("UPD01", "UPD02", 3)
                If intRet = 0 Then
                Else
                    Exit Function
                End If
            Else
                Dim dicCP As New Dictionary(Of String, String)

                strSerialNo = ""
                Cstmid = ""
                CstmCode = ""
                CenterCode = ""
                Bhk = ""
                ItemInCode = ""
                PicsType = ""
                strItemInID = ""

                ' If tmpStrCP is empty here, neither the stock open nor the update runs, and the
                ' later check fails too, so the function returns -1.
                If tmpStrCP.Count > 0 Then
                    dicCP = tmpStrCP.Item(0)

                    Dim tmpVal As String = Nothing

                    If dicCP.TryGetValue("PicsType", tmpVal) Then PicsType = RTrim(tmpVal)
                    If dicCP.TryGetValue("Cstmid", tmpVal) Then Cstmid = RTrim(tmpVal)
                    If dicCP.TryGetValue("CstmCode", tmpVal) Then CstmCode = RTrim(tmpVal)
                    If dicCP.TryGetValue("CenterCode", tmpVal) Then CenterCode = RTrim(tmpVal)
                    If dicCP.TryGetValue("Bhk", tmpVal) Then Bhk = RTrim(tmpVal)
                    If dicCP.TryGetValue("ItemInID", tmpVal) Then strItemInID = RTrim(tmpVal)
                    If dicCP.TryGetValue("ItemInCode", tmpVal) Then ItemInCode = RTrim(tmpVal)
                    If dicCP.TryGetValue("PlanSerial", tmpVal) Then strSerialNo = RTrim(tmpVal)

                    ' Stock keys come from the pack row; the item-in ID is matched against Itemid
                    ' and the item-in code against ItemCode.
                    findkey01(0) = "PicsType"
                    findvalue01(0) = RTrim(PicsType)
                    findkey01(1) = "Cstmid"
                    findvalue01(1) = RTrim(Cstmid)
                    findkey01(2) = "CstmCode"
                    findvalue01(2) = RTrim(CstmCode)
                    findkey01(3) = "CenterCode"
                    findvalue01(3) = RTrim(CenterCode)
                    findkey01(4) = "Bhk"
                    findvalue01(4) = RTrim(Bhk)
                    findkey01(5) = "Itemid"
                    findvalue01(5) = RTrim(strItemInID)
                    findkey01(6) = "ItemCode" 'ItemInCode
                    findvalue01(6) = RTrim(ItemInCode)
                    findkey01(7) = "SerialNo"
                    findvalue01(7) = RTrim(strSerialNo)

                    intRet = fOpenStock("STOCKKEY00", "UPD02", findkey01, findvalue01, 0)
                    If intRet <> 0 Then Exit Function

                    intRet = fUpdProc("UPD01", "UPD02", 1)
                    If intRet <> 0 Then Exit Function
                End If
            End If

            dicTmp = New Dictionary(Of String, String)

            strNewLctn = ""
            ItemInCode = ""
            strPackQtyJ = ""

            If tmpStrCP.Count > 0 Then
                dicTmp = tmpStrCP.Item(0)

                Dim tmpVal As String = Nothing

                ' The key is rebuilt from the row's StockLctn and trimmed ItemInCode, not from
                ' the displayed location.
                If dicTmp.TryGetValue("StockLctn", tmpVal) Then strNewLctn = tmpVal
                If dicTmp.TryGetValue("ItemInCode", tmpVal) Then ItemInCode = tmpVal
                If dicTmp.TryGetValue("PackQtyJ", tmpVal) Then strPackQtyJ = tmpVal

                ' Example: carton "C1", StockLctn "A01", ItemInCode "X9  " gives key "C1A01X9",
                ' the same key built on load when the location is unchanged.
                strLctn = RTrim(gstrctPPDisp.strCrtnNo & _
                           strNewLctn & RTrim(ItemInCode))

                'qty picked here is CARTON qty: PackQtyJ
                gstrctPPDisp.fSetQty(strLctn, strPackQtyJ, 1)

                gstrctPPDisp.fSetPkg(strLctn, 1, 1) 'update pkgpicked
                ' One more scanned part is counted for each successful Enter.
                gstrctPPDisp.intNumOfScanned = gstrctPPDisp.intNumOfScanned + 1

                fZeroPicked = 0
            End If


        Catch ex As Exception
            sErrLog(gAppName, "fZeroPicked", ex.ToString())
        End Try
    End Function

    Private Sub PickPackForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim key As String
        Dim intRet As Integer

        key = e.KeyCode.ToString

        Select Case key
            Case Keys.Return.ToString()
                ' A failed pick shows a message but still falls through to the search.
                intRet = fZeroPicked()
                If intRet <> 0 Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If

                ' A result of -1 shows a message and keeps the form open; -2 updates the pack plan
                ' and returns status 9, and a failed plan update is only logged.
                intRet = fSearchPackCP(2)
                If intRet = -1 Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                ElseIf intRet = -2 Then
                    intRet = fUpdatePackPlan()
                    If intRet = -1 Then
                        sErrLog(gAppName, "fProcInput", "ERROR ON UPDATING PACKPLAN")
                    End If

                    gintStatus = 9
                    Me.Close()
                Else
                    ' Any result other than -1 and -2 returns status 4.
                    gintStatus = 4
                    Me.Close()
                End If
            Case "F1"
                gintStatus = 4
                Me.Close()

            ' F2 and all other keys do nothing.
            Case "F2"

        End Select

    End Sub

End Class

''' <summary>
''' Displays one part of a carton being picked and, when Enter is pressed, records it as picked and
''' moves on to the next row. On load it fills the labels from the shared gstrctPPDisp,
''' gstrctPPDispPart and gstrctKDHT structures, looking quantities up by a key made of carton
''' number, location and item-in code. Enter runs fZeroPicked, which opens the pack record, applies
''' an update through fUpdProc, and then marks that carton line's quantity and package state in
''' gstrctPPDisp. It then advances gstrctCALNOREX.intIndex and searches again. The form closes with
''' gintStatus 6 after a successful search or F1, 7 when the search returns -2, and 16 on a load
''' failure.
''' </summary>
Public Class PartLabelForm
    ''' <summary>
    ''' The local variable of the same name in fZeroPicked shadows this field, so that method never
    ''' reads or writes it.
    ''' </summary>
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    Private Sub frm7E65_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On a primary screen 240 pixels wide, VGAtoQVGA scales the form's layout down before any
        ' label is filled.
        If (Screen.PrimaryScreen.Bounds.Width = 240) Then
            resolution.VGAtoQVGA(Me)
        End If
        Try
            'メイン処理
            Call sDisp7E65()
            Call sMain()
        Catch ex As Exception
            ' Status 16 stays set for the caller to see after the form closes on any failure while
            ' filling the display.
            gintStatus = 16
            Call sErrLog(gAppName, "frm7E65_Load", ex.ToString())
            Me.Close()
            Exit Sub
        End Try
    End Sub
    Sub sMain()
    End Sub
    Private Sub sDisp7E65()
        Dim strItemInCrtnNo As String

        '表示項目をここに記述
        strItemInCrtnNo = gstrctPPDisp.strCrtnNo & gstrctPPDispPart.strLocation & RTrim(gstrctPPDispPart.strItemInCode)
        wfPart.Text = gstrctPPDispPart.strPartNoDisp
        CategoryLabel.Text = gstrctPPDispPart.strCL
        ZoneLabel.Text = gstrctPPDispPart.strZ

        wfQty1.Text = gstrctPPDisp.fGetQty(RTrim(strItemInCrtnNo), 1)
        wfQty2.Text = gstrctPPDisp.fGetQty(RTrim(strItemInCrtnNo), 0)

        wfName.Text = gstrctKDHT.strUserName
    End Sub
    ''' <summary>
    ''' Returns 0 only when the pack record opens, its update succeeds, and tmpStrCP holds a row to
    ''' copy quantities from. Every other path, including an exception, leaves the initial -1. It
    ''' has no declared return type, so the result is an Object holding an Integer.
    ''' </summary>
    Private Function fZeroPicked()
        Dim intStatus As Integer
        Dim strChangeQty As String
        Dim strStockLctn As String
        Dim strItemInCode As String
        Dim strItemInCrtnNo As String
        Dim strPackQtyJ As String
        Dim strKey(2) As String
        Dim strDbKey(2) As String
        Dim strStockKey(7) As String
        Dim strDbStockKey(7) As String
        Dim tmpStr As Dictionary(Of String, String)

        tmpStr = New Dictionary(Of String, String)
        fZeroPicked = -1
        Try
            '2008/10/18
            strKey(0) = "ItemCode"
            strDbKey(0) = gstrctPPDispPart.strItemCode
            strKey(1) = "ItemInCode"
            strDbKey(1) = gstrctPPDispPart.strItemInCode
            strKey(2) = "PlanSerial"
            strDbKey(2) = gstrctPPDispPart.strSerial
            intStatus = fOpenPackCP("PACKCPKEY06", "UPD01", strKey, strDbKey, False)
            If (intStatus = 0) Then
                ' A location of "?????" skips the stock lookup and calls fUpdProc with mode 3. Any
                ' other location goes through the stock record and uses mode 1.
                If gstrctPPDispPart.strLocation = "?????" Then
                    If (fUpdProc("UPD01", "UPD02", 3) = 0) Then
                    Else
                        GoTo EndProc
                    End If
                Else
                    Dim strPicsType As String
                    Dim strCstmid As String
                    Dim strCstmCode As String
                    Dim strCenterCode As String
                    Dim strBhk As String
                    Dim strItemInID As String
                    Dim strItemInCode2 As String
                    Dim strSerialNo As String

                    Dim tmpDicCP As Dictionary(Of String, String)
                    tmpDicCP = New Dictionary(Of String, String)

                    strPicsType = ""
                    strCstmid = ""
                    strCstmCode = ""
                    strCenterCode = ""
                    strBhk = ""
                    strItemInID = ""
                    strItemInCode2 = ""
                    strSerialNo = ""

                    ' When tmpStrCP is empty, the stock lookup and update are skipped and the
                    ' later block also finds no row, so the function returns -1 without changing
                    ' anything.
                    If tmpStrCP.Count > 0 Then
                        tmpDicCP = tmpStrCP.Item(0)
                        Dim tmpData As String = Nothing
                        If tmpDicCP.TryGetValue("PicsType", tmpData) Then
                            strPicsType = RTrim(tmpData)
                        End If

                        If tmpDicCP.TryGetValue("Cstmid", tmpData) Then
                            strCstmid = RTrim(tmpData)
                        End If

                        If tmpDicCP.TryGetValue("CstmCode", tmpData) Then
                            strCstmCode = RTrim(tmpData)
                        End If

                        If tmpDicCP.TryGetValue("CenterCode", tmpData) Then
                            strCenterCode = RTrim(tmpData)
                        End If

                        If tmpDicCP.TryGetValue("Bhk", tmpData) Then
                            strBhk = RTrim(tmpData)
                        End If

                        If tmpDicCP.TryGetValue("ItemInID", tmpData) Then
                            strItemInID = RTrim(tmpData)
                        End If

                        If tmpDicCP.TryGetValue("ItemInCode", tmpData) Then
                            strItemInCode2 = RTrim(tmpData)
                        End If

                        If tmpDicCP.TryGetValue("PlanSerial", tmpData) Then
                            strSerialNo = RTrim(tmpData)
                        End If

                        'New Item In Lctn
                        strStockKey(0) = "PicsType"
                        strDbStockKey(0) = RTrim(strPicsType)
                        strStockKey(1) = "Cstmid"
                        strDbStockKey(1) = RTrim(strCstmid)
                        strStockKey(2) = "CstmCode"
                        strDbStockKey(2) = RTrim(strCstmCode)
                        strStockKey(3) = "CenterCode"
                        strDbStockKey(3) = RTrim(strCenterCode)
                        strStockKey(4) = "Bhk"
                        strDbStockKey(4) = RTrim(strBhk)
                        strStockKey(5) = "Itemid"
                        strDbStockKey(5) = RTrim(strItemInID)
                        strStockKey(6) = "ItemCode"
                        strDbStockKey(6) = RTrim(strItemInCode2)
                        strStockKey(7) = "SerialNo"
                        strDbStockKey(7) = RTrim(strSerialNo)
                        '2008/10/18
                        intStatus = fOpenStock("STOCKKEY00", "UPD02", strStockKey, strDbStockKey, 0)
                        If (intStatus = 0) Then
                            'Process Log
                            If (fUpdProc("UPD01", "UPD02", 1) = 0) Then
                            Else
                                GoTo EndProc
                            End If
                        Else
                            GoTo EndProc
                        End If
                    End If
                End If

                tmpStr = New Dictionary(Of String, String)
                strStockLctn = ""
                strItemInCode = ""
                strChangeQty = ""
                If tmpStrCP.Count > 0 Then
                    tmpStr = tmpStrCP.Item(0)
                    Dim tmpData As String = Nothing
                    If tmpStr.TryGetValue("StockLctn", tmpData) Then
                        strStockLctn = tmpData
                    End If

                    If tmpStr.TryGetValue("ItemInCode", tmpData) Then
                        strItemInCode = tmpData
                    End If

                    If tmpStr.TryGetValue("PackQtyJ", tmpData) Then
                        strChangeQty = tmpData
                    End If

                    ' Location and item-in code come from the pack row and are each trimmed. A row
                    ' with location "L01 " and code "A5" on carton "C1" gives "C1L01A5". PackQtyJ
                    ' is stored as the flag-1 quantity, the package state is set, and the scanned
                    ' count goes up by one.
                    strItemInCrtnNo = RTrim(gstrctPPDisp.strCrtnNo & RTrim(strStockLctn) & RTrim(strItemInCode))
                    gstrctPPDisp.fSetQty(strItemInCrtnNo, strChangeQty, 1)
                    gstrctPPDisp.fSetPkg(strItemInCrtnNo, 1, 1)
                    gstrctPPDisp.intNumOfScanned = gstrctPPDisp.intNumOfScanned + 1
                    fZeroPicked = 0
                End If
            End If

' Each failed step jumps here with the result still -1. The label is inside the Try, so the Catch
' is not involved.
EndProc:
        Catch ex As Exception
            Call sErrLog(gAppName, "fZeroPicked", ex.ToString)
        End Try
    End Function

    Private Sub frm7E65_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'Enter
        Dim stRtn As Integer
        Dim key_str As String
        ' Keys are matched by their enum names; Enter is Keys.Return.ToString().
        key_str = e.KeyCode.ToString

        Select Case key_str
            Case Keys.Return.ToString()
                ' A failed zero-pick only shows a message. The index still advances and the next
                ' search still runs.
                stRtn = fZeroPicked()
                If (stRtn <> 0) Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
                gstrctCALNOREX.intIndex = gstrctCALNOREX.intIndex + 1
                stRtn = fSrchPackCP4Ohmono(2)
                ' On -1 the form stays open with intIndex already advanced.
                If (stRtn = -1) Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                ElseIf (stRtn = -2) Then
                    gintStatus = 7        'end of row
                    Me.Close()
                Else
                    gintStatus = 6
                    Me.Close()
                End If

            ' F1 closes with the same status 6 as a successful Enter but records no pick. F2 is
            ' matched but does nothing.
            Case "F1"
                gintStatus = 6
                Me.Close()
            Case "F2"

        End Select
    End Sub
End Class

Option Strict Off
Option Explicit On

Imports BTClientLib

Partial Module modPublic015


    ''' <summary>
    ''' Reserves one stock row for the item at the given customer centre. It returns 1 when a row
    ''' moved from ZaikoStatus 3 to 5 and fSearchLocation succeeded. It returns 0 when no row
    ''' matched and a temporary B serial was issued instead. Any other outcome returns -1, including
    ''' exceptions. pstrctStock carries the search key in and the found row's fields out.
    ''' </summary>
    Private Function fSearchStock2(ByVal pstrctHinmei As LabelPrinting.modConstCALNOREX.STRCT_KEY_HINMEI, ByVal pstrctPackPlan As LabelPrinting.modConstCALNOREX.STRCT_KEY_PACKPLAN, ByRef pstrctStock As LabelPrinting.modConstCALNOREX.STRCT_KEY_STOCK, ByRef pstrctPackCp As LabelPrinting.modConstCALNOREX.STRCT_SET_PACKCP, ByRef plngBSerial As Long) As Integer
        Dim lngCount As Long
        Dim intSPos As Integer
        Dim strKeyName(12) As String
        Dim strParam(12) As String
        Dim strKeyNo1(0) As String
        Dim strParam1(0) As String
        Dim strWhereOld As String
        Dim v_Cols As Dictionary(Of String, String)
        Dim strPicsTypeOld As String
        Dim strCstmidOld As String
        Dim strCstmCodeOld As String
        Dim strCenterCodeOld As String
        Dim strBhkOld As String
        Dim strItemidOld As String
        Dim strItemCodeOld As String
        Dim strZaikoStatusOld As String
        Dim strStockDateOld As String
        Dim strStockTimeOld As String
        Dim strSerialNoOld As String
        Dim strLocationOld As String
        Dim strQtyOld As String
        Dim strCartonTypeOld As String

        ' This is the default result, so every early Exit Function and the Catch path below report
        ' -1.
        fSearchStock2 = -1

        Try
            strKeyName(0) = "PicsType"
            strKeyName(1) = "Cstmid"
            strKeyName(2) = "CstmCode"
            strKeyName(3) = "CenterCode"
            strKeyName(4) = "Bhk"
            strKeyName(5) = "Itemid"
            strKeyName(6) = "ItemCode"
            strKeyName(7) = "ZaikoStatus"
            strKeyName(8) = "Qty"
            strKeyName(9) = "CartonType"
            strKeyName(10) = "StockDate"
            strKeyName(11) = "StockTime"
            strKeyName(12) = "SerialNo"
            strParam(0) = pstrctStock.PicsType
            strParam(1) = pstrctStock.Cstmid
            strParam(2) = pstrctStock.CstmCode
            strParam(3) = pstrctStock.CenterCode
            strParam(4) = pstrctStock.Bhk
            strParam(5) = pstrctStock.ItemID
            strParam(6) = pstrctStock.ItemCode
            ' Only rows in status 3 are candidates. The reservation below moves the row to status
            ' 5, so the same search cannot pick it again.
            strParam(7) = "3"
            ' Blank values are sized to the fixed field widths: Qty 5, CartonType 3, StockDate 8,
            ' StockTime 4 and SerialNo 6. Found values are padded back to these same widths below.
            strParam(8) = Space(5)
            strParam(9) = Space(3)
            strParam(10) = Space(8)
            strParam(11) = Space(4)
            strParam(12) = Space(6)

            strWhereOld = ""
            ' Single quotes are doubled so a value containing an apostrophe stays inside its SQL
            ' string literal. For example, O'Neil becomes 'O''Neil'.
            strWhereOld = strKeyName(0) + " = '" + Replace(strParam(0), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(1) + " = '" + Replace(strParam(1), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(2) + " = '" + Replace(strParam(2), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(3) + " = '" + Replace(strParam(3), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(4) + " = '" + Replace(strParam(4), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(5) + " = '" + Replace(strParam(5), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(6) + " = '" + Replace(strParam(6), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(7) + " = '" + Replace(strParam(7), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(8) + " = '" + Replace(strParam(8), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(9) + " = '" + Replace(strParam(9), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(10) + " = '" + Replace(strParam(10), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(11) + " = '" + Replace(strParam(11), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(12) + " = '" + Replace(strParam(12), "'", "''") + "'"

            ' Only the first returned row is used, even when several match. The result is held in
            ' the module-level tmpStr, which every call overwrites.
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " + strWhereOld)

            v_Cols = New Dictionary(Of String, String)
            strPicsTypeOld = ""
            strCstmidOld = ""
            strCstmCodeOld = ""
            strCenterCodeOld = ""
            strBhkOld = ""
            strItemidOld = ""
            strItemCodeOld = ""
            strZaikoStatusOld = ""
            strStockDateOld = ""
            strStockTimeOld = ""
            strSerialNoOld = ""
            strLocationOld = ""
            strQtyOld = ""
            strCartonTypeOld = ""

            If tmpStr.Count > 0 Then
                v_Cols = tmpStr.Item(0)
                Dim value As String
                value = Nothing
                ' Values are right-trimmed because fixed-width fields come back padded. A missing
                ' column leaves its variable empty, and the comparison below then fails.
                If v_Cols.TryGetValue(strKeyName(0), value) Then strPicsTypeOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(1), value) Then strCstmidOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(2), value) Then strCstmCodeOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(3), value) Then strCenterCodeOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(4), value) Then strBhkOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(5), value) Then strItemidOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(6), value) Then strItemCodeOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(7), value) Then strZaikoStatusOld = RTrim(value)
                If v_Cols.TryGetValue("StockDate", value) Then strStockDateOld = RTrim(value)
                If v_Cols.TryGetValue("StockTime", value) Then strStockTimeOld = RTrim(value)
                If v_Cols.TryGetValue("SerialNo", value) Then strSerialNoOld = RTrim(value)
                If v_Cols.TryGetValue("Location", value) Then strLocationOld = RTrim(value)
                If v_Cols.TryGetValue("Qty", value) Then strQtyOld = RTrim(value)
                If v_Cols.TryGetValue("CartonType", value) Then strCartonTypeOld = RTrim(value)

                ' Re-checks the key fields against the row, ignoring trailing blanks. lngCount can
                ' only reach 1 here.
                If RTrim(strParam(0)) = RTrim(strPicsTypeOld) Then
                    If RTrim(strParam(1)) = RTrim(strCstmidOld) Then
                        If RTrim(strParam(2)) = RTrim(strCstmCodeOld) Then
                            If RTrim(strParam(3)) = RTrim(strCenterCodeOld) Then
                                If RTrim(strParam(4)) = RTrim(strBhkOld) Then
                                    If RTrim(strParam(5)) = RTrim(strItemidOld) Then
                                        If RTrim(strParam(6)) = RTrim(strItemCodeOld) Then
                                            If RTrim(strParam(7)) = RTrim(strZaikoStatusOld) Then
                                                ' Padding back to field width makes these values
                                                ' match the stored fields in the UPDATE condition.
                                                ' For example, serial "B12" becomes "B12   ".
                                                pstrctStock.StockDate = RTrim(strStockDateOld).PadRight(8, " "c)
                                                pstrctStock.StockTime = RTrim(strStockTimeOld).PadRight(4, " "c)
                                                pstrctStock.SerialNo = RTrim(strSerialNoOld).PadRight(6, " "c)
                                                pstrctStock.Location = RTrim(strLocationOld).PadRight(5, " "c)
                                                pstrctStock.Qty = RTrim(strQtyOld).PadRight(5, " "c)
                                                ' Qty and CartonType are replaced by the row's own
                                                ' values, so the UPDATE targets this row rather than
                                                ' the blank placeholders.
                                                strParam(8) = pstrctStock.Qty
                                                strParam(9) = RTrim(strCartonTypeOld).PadRight(3, " "c)
                                                lngCount = lngCount + 1
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            If lngCount = 0 Then
                '在庫がなかった場合
                plngBSerial = plngBSerial + 1
                ' The counter wraps from 9999 back to 1, so issued serials run from B00001 to
                ' B09998. The test is for equality only, so the caller must pass a value below
                ' 9999.
                If plngBSerial = 9999 Then
                    plngBSerial = 1
                End If
                ' Five-digit zero padding plus the B prefix fills the six-character SerialNo
                ' width. For example, 42 gives "B00042".
                pstrctStock.SerialNo = "B" + CStr(plngBSerial).PadLeft(5, "0"c)
                ' Five question marks fill the five-character location fields and mark the
                ' location as unknown.
                pstrctStock.LOCATION_PairLocation = fStrRepeat(5, "?")
                pstrctStock.Location = fStrRepeat(5, "?")
                fSearchStock2 = 0
                Exit Function
            Else
                ' The found row's date, time and serial complete the key, so the UPDATE matches
                ' only that row.
                strParam(10) = pstrctStock.StockDate
                strParam(11) = pstrctStock.StockTime
                strParam(12) = pstrctStock.SerialNo
                strKeyNo1(0) = "ZaikoStatus"
                strParam1(0) = "5"

                strWhereOld = ""
                strWhereOld = strKeyName(0) + " = '" + Replace(strParam(0), "'", "''") + "'"
                strWhereOld = strWhereOld + " and " + strKeyName(1) + " = '" + Replace(strParam(1), "'", "''") + "'"
                strWhereOld = strWhereOld + " and " + strKeyName(2) + " = '" + Replace(strParam(2), "'", "''") + "'"
                strWhereOld = strWhereOld + " and " + strKeyName(3) + " = '" + Replace(strParam(3), "'", "''") + "'"
                strWhereOld = strWhereOld + " and " + strKeyName(4) + " = '" + Replace(strParam(4), "'", "''") + "'"
                strWhereOld = strWhereOld + " and " + strKeyName(5) + " = '" + Replace(strParam(5), "'", "''") + "'"
                strWhereOld = strWhereOld + " and " + strKeyName(6) + " = '" + Replace(strParam(6), "'", "''") + "'"
                strWhereOld = strWhereOld + " and " + strKeyName(7) + " = '" + Replace(strParam(7), "'", "''") + "'"
                strWhereOld = strWhereOld + " and " + strKeyName(8) + " = '" + Replace(strParam(8), "'", "''") + "'"
                strWhereOld = strWhereOld + " and " + strKeyName(9) + " = '" + Replace(strParam(9), "'", "''") + "'"
                strWhereOld = strWhereOld + " and " + strKeyName(10) + " = '" + Replace(strParam(10), "'", "''") + "'"
                strWhereOld = strWhereOld + " and " + strKeyName(11) + " = '" + Replace(strParam(11), "'", "''") + "'"
                strWhereOld = strWhereOld + " and " + strKeyName(12) + " = '" + Replace(strParam(12), "'", "''") + "'"

                ' The condition still requires ZaikoStatus = '3'. If the row changed status after
                ' the SELECT, no row is updated and the function returns -1.
                affected_rows = dbClient.Execute("UPDATE STOCK SET ZaikoStatus='5' WHERE " + strWhereOld)

                If affected_rows = 0 Then
                    '更新失敗した時のエラー処理
                    Exit Function
                End If

                ' fSearchLocation receives pstrctStock already filled from the found row, and a
                ' result below 1 counts as failure. The status 5 written above stays in place when
                ' this path returns -1.
                intSPos = fSearchLocation(pstrctStock, pstrctPackCp)

                If intSPos < 1 Then
                    Exit Function
                End If

            End If

            fSearchStock2 = 1
        Catch Exc As Exception
            Call sErrLog(gAppName, "fSearchStock2", Exc.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Single-argument variant of the same reservation, and it issues no temporary serial. It
    ''' returns 0 only when a row came back but failed the field re-check. An empty query result
    ''' returns -1.
    ''' </summary>
    Private Function fSearchStock2(ByRef pstrctStock As LabelPrinting.modConstCALNOREX.STRCT_KEY_STOCK) As Integer
        Dim lngCount As Long
        Dim intSPos As Integer
        Dim intPos As Integer
        Dim strKeyName(12) As String
        Dim strParam(12) As String
        Dim strWhereOld As String
        Dim v_Cols As Dictionary(Of String, String)

        intPos = -1
        Dim strKeyNo As String
        strKeyNo = "KEYSTOCK1"
        Dim strKeyNo1(0) As String
        Dim strParam1(0) As String

        fSearchStock2 = -1

        Try
            strKeyName(0) = "PicsType"
            strKeyName(1) = "Cstmid"
            strKeyName(2) = "CstmCode"
            strKeyName(3) = "CenterCode"
            strKeyName(4) = "Bhk"
            strKeyName(5) = "Itemid"
            strKeyName(6) = "ItemCode"
            strKeyName(7) = "ZaikoStatus"
            strKeyName(8) = "Qty"
            strKeyName(9) = "CartonType"
            strKeyName(10) = "StockDate"
            strKeyName(11) = "StockTime"
            strKeyName(12) = "SerialNo"
            strParam(0) = pstrctStock.PicsType
            strParam(1) = pstrctStock.Cstmid
            strParam(2) = pstrctStock.CstmCode
            strParam(3) = pstrctStock.CenterCode
            strParam(4) = pstrctStock.Bhk
            strParam(5) = pstrctStock.ItemID
            strParam(6) = pstrctStock.ItemCode
            strParam(7) = "3"
            strParam(8) = Space(5)
            strParam(9) = Space(3)
            strParam(10) = Space(8)
            strParam(11) = Space(4)
            strParam(12) = Space(6)

            strWhereOld = ""
            strWhereOld = strKeyName(0) + " = '" + Replace(strParam(0), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(1) + " = '" + Replace(strParam(1), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(2) + " = '" + Replace(strParam(2), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(3) + " = '" + Replace(strParam(3), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(4) + " = '" + Replace(strParam(4), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(5) + " = '" + Replace(strParam(5), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(6) + " = '" + Replace(strParam(6), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(7) + " = '" + Replace(strParam(7), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(8) + " = '" + Replace(strParam(8), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(9) + " = '" + Replace(strParam(9), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(10) + " = '" + Replace(strParam(10), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(11) + " = '" + Replace(strParam(11), "'", "''") + "'"
            strWhereOld = strWhereOld + " and " + strKeyName(12) + " = '" + Replace(strParam(12), "'", "''") + "'"

            ' As in the other variant, only the first row is read, and blanks stand in for Qty,
            ' CartonType, date, time and serial.
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " + strWhereOld)

            v_Cols = New Dictionary(Of String, String)
            Dim strPicsTypeOld As String
            strPicsTypeOld = ""
            Dim strCstmidOld As String
            strCstmidOld = ""
            Dim strCstmCodeOld As String
            strCstmCodeOld = ""
            Dim strCenterCodeOld As String
            strCenterCodeOld = ""
            Dim strBhkOld As String
            strBhkOld = ""
            Dim strItemidOld As String
            strItemidOld = ""
            Dim strItemCodeOld As String
            strItemCodeOld = ""
            Dim strZaikoStatusOld As String
            strZaikoStatusOld = ""
            Dim strStockDateOld As String
            strStockDateOld = ""
            Dim strStockTimeOld As String
            strStockTimeOld = ""
            Dim strSerialNoOld As String
            strSerialNoOld = ""
            Dim strLocationOld As String
            strLocationOld = ""
            Dim strQtyOld As String
            strQtyOld = ""
            Dim strCartonTypeOld As String
            strCartonTypeOld = ""

            strParam(9) = pstrctStock.PACKPLAN_CaseType
            If tmpStr.Count > 0 Then
                v_Cols = tmpStr.Item(0)
                Dim value As String
                value = Nothing
                If v_Cols.TryGetValue(strKeyName(0), value) Then strPicsTypeOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(1), value) Then strCstmidOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(2), value) Then strCstmCodeOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(3), value) Then strCenterCodeOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(4), value) Then strBhkOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(5), value) Then strItemidOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(6), value) Then strItemCodeOld = RTrim(value)
                If v_Cols.TryGetValue(strKeyName(7), value) Then strZaikoStatusOld = RTrim(value)
                If v_Cols.TryGetValue("StockDate", value) Then strStockDateOld = RTrim(value)
                If v_Cols.TryGetValue("StockTime", value) Then strStockTimeOld = RTrim(value)
                If v_Cols.TryGetValue("SerialNo", value) Then strSerialNoOld = RTrim(value)
                If v_Cols.TryGetValue("Location", value) Then strLocationOld = RTrim(value)
                If v_Cols.TryGetValue("Qty", value) Then strQtyOld = RTrim(value)
                If v_Cols.TryGetValue("CartonType", value) Then strCartonTypeOld = RTrim(value)

                If RTrim(strParam(0)) = RTrim(strPicsTypeOld) Then
                    If RTrim(strParam(1)) = RTrim(strCstmidOld) Then
                        If RTrim(strParam(2)) = RTrim(strCstmCodeOld) Then
                            If RTrim(strParam(3)) = RTrim(strCenterCodeOld) Then
                                If RTrim(strParam(4)) = RTrim(strBhkOld) Then
                                    If RTrim(strParam(5)) = RTrim(strItemidOld) Then
                                        If RTrim(strParam(6)) = RTrim(strItemCodeOld) Then
                                            If RTrim(strParam(7)) = RTrim(strZaikoStatusOld) Then
                                                pstrctStock.StockDate = RTrim(strStockDateOld).PadRight(8, " "c)
                                                pstrctStock.StockTime = RTrim(strStockTimeOld).PadRight(4, " "c)
                                                pstrctStock.SerialNo = RTrim(strSerialNoOld).PadRight(6, " "c)
                                                pstrctStock.Location = RTrim(strLocationOld).PadRight(5, " "c)
                                                pstrctStock.Qty = RTrim(strQtyOld).PadRight(5, " "c)
                                                strParam(8) = pstrctStock.Qty
                                                strParam(9) = RTrim(strCartonTypeOld).PadRight(3, " "c)
                                                lngCount = lngCount + 1
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' Reached only when a row was returned but a key field differed after trimming.
                ' The location is marked unknown, and the serial is left as passed in.
                If lngCount = 0 Then
                    '在庫がなかった場合
                    pstrctStock.Location = fStrRepeat(5, "?")
                    fSearchStock2 = 0
                    Exit Function
                Else
                    ' The found row's date, time and serial, together with its Qty and CartonType
                    ' set above, narrow the UPDATE to that single row.
                    strParam(10) = pstrctStock.StockDate
                    strParam(11) = pstrctStock.StockTime
                    strParam(12) = pstrctStock.SerialNo

                    strWhereOld = ""
                    strWhereOld = strKeyName(0) + " = '" + Replace(strParam(0), "'", "''") + "'"
                    strWhereOld = strWhereOld + " and " + strKeyName(1) + " = '" + Replace(strParam(1), "'", "''") + "'"
                    strWhereOld = strWhereOld + " and " + strKeyName(2) + " = '" + Replace(strParam(2), "'", "''") + "'"
                    strWhereOld = strWhereOld + " and " + strKeyName(3) + " = '" + Replace(strParam(3), "'", "''") + "'"
                    strWhereOld = strWhereOld + " and " + strKeyName(4) + " = '" + Replace(strParam(4), "'", "''") + "'"
                    strWhereOld = strWhereOld + " and " + strKeyName(5) + " = '" + Replace(strParam(5), "'", "''") + "'"
                    strWhereOld = strWhereOld + " and " + strKeyName(6) + " = '" + Replace(strParam(6), "'", "''") + "'"
                    strWhereOld = strWhereOld + " and " + strKeyName(7) + " = '" + Replace(strParam(7), "'", "''") + "'"
                    strWhereOld = strWhereOld + " and " + strKeyName(8) + " = '" + Replace(strParam(8), "'", "''") + "'"
                    strWhereOld = strWhereOld + " and " + strKeyName(9) + " = '" + Replace(strParam(9), "'", "''") + "'"
                    strWhereOld = strWhereOld + " and " + strKeyName(10) + " = '" + Replace(strParam(10), "'", "''") + "'"
                    strWhereOld = strWhereOld + " and " + strKeyName(11) + " = '" + Replace(strParam(11), "'", "''") + "'"
                    strWhereOld = strWhereOld + " and " + strKeyName(12) + " = '" + Replace(strParam(12), "'", "''") + "'"

                    ' The condition still requires status 3, so a row taken by another caller
                    ' after the SELECT updates nothing and the result stays -1.
                    affected_rows = dbClient.Execute("UPDATE STOCK SET ZaikoStatus='5' WHERE " + strWhereOld)

                    If affected_rows = 0 Then
                        '更新失敗した時のエラー処理
                        Exit Function
                    End If

                    ' A result below 1 counts as failure, and the status 5 already written stays
                    ' in place.
                    intSPos = fSearchLocation(pstrctStock)

                    If intSPos < 1 Then
                        Exit Function
                    End If

                End If

                fSearchStock2 = 1
            End If
        Catch Exc As Exception
            ' Sets the failure result explicitly, so an exception raised after any earlier
            ' assignment still reports -1.
            fSearchStock2 = -1
            Call sErrLog(gAppName, "fSearchStock2", Exc.ToString)
        Finally
        End Try

    End Function

End Module

Option Strict Off
Option Explicit On

Imports BTClientLib

Partial Module modPublic015


    '********************************************************************************
    '*  Function Name   :   fSetPackCp
    '*
    '*  Outline         :   Ý’è“ú‚ª‚Ü‚¾‚È‚Ì‚Å‚PŒiŽq‚P‚rƒŒƒR[ƒh‚ÌI––”úB
    '
    '********************************************************************************
    Private Function fSetPackCp( _
            ByVal pstrctHinmei As STRCT_KEY_HINMEI, _
            ByRef pstrctPackCp As STRCT_SET_PACKCP, _
            ByVal pstrctTrans As STRCT_KEY_TRANS, _
            ByVal pstrctSpm As STRCT_KEY_SPM, _
            ByRef pstrctPackPlan As STRCT_KEY_PACKPLAN, _
            ByVal pstrctStock As STRCT_KEY_STOCK, _
            ByVal pstrctPlan As STRCT_KEY_PLAN, _
            ByVal pstrPltLctn As String) As Boolean

        Dim strWork As String
        Dim strItem As String
        Dim strTable() As String
        Dim strKey() As String
        Dim strData() As String
        Dim strValue() As String
        Dim strSQL As String
        Dim iResult As Integer
        Dim iCnt1 As Integer
        Dim iCnt2 As Integer
        Dim strTime As String
        Dim strDate As String
        Dim strSerial As String
        Dim iIndex As Integer

        Dim strCartonFrom As String

        'ÊíŒŸõ‚É—p‚¢‚éˆ×‚É’Ç‰Á
        Dim strkey1(2) As String 'Key1
        Dim strData1(2) As String 'Data1

        iIndex = -1

        ' Stays False on a zero-row insert or any exception; True only after the row is written.
        fSetPackCp = False

        Try
            strTime = Format(Now, "HHmm")
            strDate = Format(Now, "yyyyMMdd")
            ' Joined hinmei fields; this prefix starts ItemGr, ItemCode and ItemCodeDisp.
            strItem = pstrctHinmei.Msc & pstrctHinmei.Pnt & pstrctHinmei.Trm & pstrctHinmei.Lot & pstrctHinmei.Gr & pstrctHinmei.Seq

            'KDPPFILE.TXT PACKAJMeƒe[ƒuƒ‹—
            ReDim strTable(53)

            ' strTable and strValue are paired by index: entry n names the column for value n, 54
            ' of each (0 to 53). A new column needs both ReDim bounds and both loop limits raised
            ' together.
            strTable(0) = "HandyNo"            '1     HT”Ô†
            strTable(1) = "PicsType"           '2     Pics‹æ•ª
            strTable(2) = "Cstmid"             '3     ID
            strTable(3) = "CstmCode"           '4     ƒR[ƒh
            strTable(4) = "TrSectionId"        '5     ”[•iæID
            strTable(5) = "TrSection"          '6     ”[•iæƒR[ƒh
            strTable(6) = "PickFlag"           '7     ?????ŽæèŒãƒtƒ‰ƒO
                                               '                        0: o—Í‘ÎÛŠO
                                               '                        1: o—Í‘ÎÛ
            strTable(7) = "WKSumDate"          '8     ”[•iŽwŽ¦“ú
            strTable(8) = "ProductDate"        '9     ¶Yú
            strTable(9) = "Shift"              '10    ’š€
            strTable(10) = "Line"              '11    ƒ‰ƒCƒ“No
            strTable(11) = "PackNo"            '12    ŒQ”Ô†
            strTable(12) = "ItemID"            '13    —¿‘ªªÌß°ÄÞID
            strTable(13) = "ItemGr"            '14    —¿‘ªªÌß°ÄÞÈÌÞ
            strTable(14) = "ItemCode"          '15    PACKPLANƒQ[ƒg‚ðŽg—p
            strTable(15) = "ItemMCode"         '16    ƒªªÌß°Ä“à—e
            strTable(16) = "ItemCodeDisp"      '17    ŽÀÏ°ÄÞºÞ°°PACKPLAN
            strTable(17) = "ItemInID"          '18    “à—eªªÌß°ÄÞID
            strTable(18) = "ItemInCode"        '19    ƒOƒ8ƒTƒbƒvƒR[ƒh
            strTable(19) = "ItemInCodeDisp"    '20    “à—eªªÌß°ÄÞºÞ°°
            strTable(20) = "PackQtyP"          '21    Pƒpƒbƒ`“à—e
            strTable(21) = "PackQtyJ"          '22    ƒJƒbƒgƒpƒbƒ`“à—e
            strTable(22) = "CaseQty"           '23    ƒPSƒf(SPMƒq<>UŒÅ’è,StockŽæ“¾ˆ—)
            strTable(23) = "CenterCode"        '24    Center
            strTable(24) = "Bhk"               '25    “X—p
            strTable(25) = "SortLctn1"         '26    Œ…ˆÊ’u
            strTable(26) = "SortLctn2"         '27    ’i‘±ˆÊ’u
            strTable(27) = "SortLctn3"         '28    “Á•ÊS4480Ž–‘OÀ•W
            strTable(28) = "DisplayLctn"       '29    Æ‡”pÀ•W
            strTable(29) = "PairLctn"          '30    “Œ‹^®‚¶ƒyƒAÀ•W
            strTable(30) = "StockLctn"         '31    ?????ÀÝÀ•W
            strTable(31) = "PlanSerial"        '32    ŠöŒ³Ò°ÄÞNo
            strTable(32) = "SerialNo"          '33    Serialnumber
            strTable(33) = "TempSerial"        '34    ƒVƒŠƒAƒ‹Ò°ÄÞÛŒì‘Ì
            strTable(34) = "ScanDate"          '35    ¸·Þ“ú•t
            strTable(35) = "ScanTime"          '36    ¸·Þ“ú•t
            strTable(36) = "UserNo"            '37    ½ÀÞ°No
            strTable(37) = "StartDate"         '38    “ú•t
            strTable(38) = "StartTime"         '39    Žžˆæ“Á(HTI/F")
            strTable(39) = "EndDate"           '40    ì‹Æ‘¤“ú•t
            strTable(40) = "EndTime"           '41    ì‹Æ‘¤Žžˆæ“Á
            strTable(41) = "PartID"            '42    [Å¸‚]PACKPLAN
            strTable(42) = "HosoYou"           '43    ï×—p
            strTable(43) = "HosoTan"           '44    ï×’P‰Ê
            strTable(44) = "HosoZai"           '45    ï×—Ê‹ÆŽÒ“Š“üŠ¨¯Ä
            strTable(45) = "Inz"               '46    “üû
            strTable(46) = "SetDaisu"          '47    ƒZƒbƒg‘äŽï“dŽqî•ñ‚ÌŠÜ‚Þ/ƒZƒbƒg—¿‘ª
            strTable(47) = "PalLctn"           '48    ƒpƒŒƒbƒgˆÊ’u
            strTable(48) = "OffDate"           '49    ƒIƒtƒ‰ƒCƒ““ú•t
            strTable(49) = "OffTime"           '50    ƒIƒtƒ‰ƒCƒ“û°
            strTable(50) = "S6030"             '51    S6030’l
            strTable(51) = "PartName"          '52    [Å¸‚]PACKPLAN
            strTable(52) = "BunkatuJ"          '53    —¿‘ª‚Å‚Ì•ªŠ„”Š‚ÌŠÜ‚Þ”
            strTable(53) = "Filler"            '54    ƒtƒBƒ‰[

            'KDPPFILE.TXT PACKAJMeƒe[ƒuƒ‹’l

            ReDim strValue(53)
            strValue(0) = gstrctKDHT.strHdNo            '1     HT”Ô†
            strValue(1) = pstrctStock.PicsType          '2     Pics‹æ•ª
            strValue(2) = pstrctStock.Cstmid            '3     ID
            strValue(3) = pstrctStock.CstmCode          '4     ƒR[ƒh
            strValue(4) = pstrctTrans.SectionId         '5     ”[•iæID
            strValue(5) = pstrctTrans.SectionCode       '6     ”[•iæƒR[ƒh
            ' Stock at the default location gets PickFlag "0", any other location "1". The same
            ' test below decides whether PlanSerial is regenerated or copied.
            If pstrctStock.Location = conDefLctn Then   '7     ?????ŽæèŒãƒtƒ‰ƒO
                strValue(6) = "0"
            Else
                strValue(6) = "1"
            End If

            strValue(7) = pstrctSpm.YYYYMMDD            '8     ”[•iŽwŽ¦“ú
            strValue(8) = pstrctPackCp.ProductDate      '9     ¶Yú
            strValue(9) = pstrctPackCp.Shift            '10    ’š€
            strValue(10) = pstrctPackCp.Line            '11    ƒ‰ƒCƒ“No

            'Œ™¯¸¼Þ®Ý‚ªŽg—p‚³‚ê‚Ä‚¢‚È‚¢ê‡, PLAN‚©‚çŽæ“¾
            strValue(11) = pstrctPlan.PackSeq '12    ŒQ”Ô†

            strValue(12) = pstrctTrans.SubWKItemId      '13    —¿‘ªªÌß°ÄÞID
            ' ItemGr is strItem followed by CartonFrom and CartonTo. On success it is kept in
            ' gstrctCALNOREX.strItemGr and can become the HTCTRL search key.
            strValue(13) = strItem & pstrctSpm.CartonFrom & pstrctSpm.CartonTo      '14    —¿‘ªªÌß°ÄÞÈÌÞ
            ' ItemCode and ItemCodeDisp get the same value: strItem, the carton number, then five
            ' spaces.
            strValue(14) = strItem & pstrctPackPlan.CartonNo & Space(5)  '15    PACKPLANƒQ[ƒg‚ðŽg—p
            strValue(15) = pstrctStock.PACKPLAN_CaseType                '16    ƒªªÌß°Ä“à—e
            strValue(16) = strItem & pstrctPackPlan.CartonNo & Space(5)  '17    ŽÀÏ°ÄÞºÞ°°PACKPLAN
            strValue(17) = "P"                                          '18    “à—eªªÌß°ÄÞID
            strValue(18) = pstrctPackPlan.SPM_ItemInCode                '19    ƒOƒ8ƒTƒbƒvƒR[ƒh
            strValue(19) = pstrctPackPlan.SPM_ItemInCodeDisp            '20    “à—eªªÌß°ÄÞºÞ°°
            strValue(20) = pstrctPackPlan.SPM_PackQtyP                  '21    Pƒpƒbƒ`“à—e
            strValue(21) = "00000"                                      '22    ƒJƒbƒgƒpƒbƒ`“à—e
            strValue(22) = pstrctPackPlan.SPM_CaseQty                   '23    ƒPSƒf(SPMƒq<>UŒÅ’è,StockŽæ“¾ˆ—)
            strValue(23) = pstrctStock.CenterCode                       '24    Center
            strValue(24) = pstrctStock.Bhk                              '25    “X—p
            strValue(25) = pstrctStock.Location                         '26    Œ…ˆÊ’u
            ' Unused columns get fixed-width blanks rather than empty strings.
            strValue(26) = Space(5)                                     '27    ’i‘±ˆÊ’u
            strValue(27) = Space(5)                                     '28    “Á•ÊS4480Ž–‘OÀ•W
            strValue(28) = pstrctStock.Location                         '29    Æ‡”pÀ•W

            '30    “Œ‹^®‚¶ƒyƒA‚ÌÀ•WŽæ“¾
            strValue(29) = pstrctStock.LOCATION_PairLocation

            strValue(30) = pstrctStock.Location                         '31    ?????ÀÝÀ•W

            If pstrctStock.Location = conDefLctn Then                   'Œ´
                '32 Ý’èÌßÝÉ¨Jµ°ÉÙ’l
                strValue(31) = fGetNewSerialNo(pstrctStock.SerialNo).PadLeft(6, "0"c)

            Else
                strValue(31) = pstrctStock.SerialNo                     '32
            End If
            strValue(32) = Space(6)                                     '33
            strValue(33) = pstrctStock.PACKPLAN_TempSerial              '34
            strValue(34) = Space(8)                                     '35    HT Scan“ú•t(WS3100ƒoƒCƒgB’è‚ÅƒXƒy[ƒXƒ|[ƒs)
            strValue(35) = Space(8)                                     '36    HT Scanžˆæ(WS3100ƒoƒCƒgB’è‚ÅƒXƒy[ƒXƒ|[ƒs)
            strValue(36) = Space(6)                                     '37    “o˜^è[
            strValue(37) = strDate                                      '38    “o˜^“ú•t
            strValue(38) = strTime                                      '39    “o˜^Žžˆæ
            strValue(39) = Space(8)                                     '40    XV“ú
            strValue(40) = Space(6)                                     '41    XV”Ô†

            strValue(41) = pstrctStock.PACKPLAN_PartID                  '42    [Å¸‚]PACKPLAN
            strValue(42) = pstrctPackPlan.SPM_HosoYou                   '43    ï×—p
            strValue(43) = pstrctPackPlan.SPM_HosoTan                   '44    ï×’P‰Ê
            strValue(44) = pstrctPackPlan.SPM_HosoZai                   '45    ï×—Ê‹ÆŽÒ“Š“üŠ¨¯Ä
            strValue(45) = pstrctPackPlan.SPM_Inz                       '46    “üû
            strValue(46) = pstrctPackPlan.SPM_SetDaisu                  '47    ƒZƒbƒg‘äŽï“dŽqî•ñ‚ÌŠÜ‚Þ/ƒZƒbƒg—¿‘ª
            strValue(47) = pstrPltLctn                                  '48    ƒpƒŒƒbƒgˆÊ’u
            strValue(48) = pstrctPackCp.OffDate                         '49    ƒIƒtƒ‰ƒCƒ““ú•t
            strValue(49) = pstrctPackCp.OffTime                         '50    ƒIƒtƒ‰ƒCƒ“û°
            strValue(50) = gstrctKDHT.strS6030                          '51    S6030

            strValue(51) = pstrctStock.PACKPLAN_PartName                '52    [Å¸‚]PACKPLAN
            strValue(52) = pstrctStock.Qty                              '53    —¿‘ª‚Å‚Ì•ªŠ„”Š‚ÌŠÜ‚Þ”
            strValue(53) = Space(102)                                   '54    ƒtƒBƒ‰[

            'INSERT•¶¶¬
            strSQL = "INSERT INTO PACKAJ ("
            ' Columns are listed in strTable order, so the values appended below must follow the
            ' same order.
            For iCnt1 = 0 To 53
                strSQL = strSQL & strTable(iCnt1) & ","
            Next      'INSERT•¶
            strSQL = strSQL & " ) VALUES ("

            For iCnt1 = 0 To 53
                ' Every value is quoted with its single quotes doubled; only the last (index 53)
                ' has no trailing comma.
                If iCnt1 <> 53 Then
                    strSQL = strSQL & "'" & Replace(strValue(iCnt1), "'", "''") & "',"
                Else
                    strSQL = strSQL & "'" & Replace(strValue(iCnt1), "'", "''") & "'"
                End If
            Next
            strSQL = strSQL & ")"

            ' A zero row count is treated as failure, and the globals below are left unchanged.
            affected_rows = dbClient.Execute(strSQL)
            If 0 = affected_rows Then
                Exit Function
            End If

            ' Updated only after a successful insert; fUpdateHTCTRL reads strItemGr for programs
            ' 2000 and 3000.
            gstrctCALNOREX.intIndex = -1
            gstrctCALNOREX.strItemGr = strValue(13)
            fSetPackCp = True

        Catch ex As Exception
            Call sErrLog(gAppName, "fSetPackCp", ex.ToString)
        End Try

    End Function

    'V—pŒê‘Ì
    Private Function fSetPackCp2( _
            ByVal pstrctHinmei As STRCT_KEY_HINMEI, _
            ByRef pstrctPackCp As STRCT_SET_PACKCP, _
            ByVal pstrctTrans As STRCT_KEY_TRANS, _
            ByVal pstrctSpm As STRCT_KEY_SPM, _
            ByRef pstrctPackPlan As STRCT_KEY_PACKPLAN, _
            ByVal pstrctStock As STRCT_KEY_STOCK, _
            ByVal pstrctPlan As STRCT_KEY_PLAN, _
            ByVal pstrPltLctn As String) As Integer

    End Function


    '********************************************************************************
    '*  ŠT—pFŒŸõˆ—
    '*
    '*  à–¾ÚFˆø”‚ÉŽw’è‚³‚ê‚½Œ‚ðLOCATIONŒŸõ‚µAŒŸõŒ‹‰Ê‚ð•Ô‚·ˆ—B
    '
    '********************************************************************************
    Private Function fSearchLocation(ByRef pstrctStock As STRCT_KEY_STOCK, ByRef pstrctPackCp As STRCT_SET_PACKCP) As Integer

        ' Fills pstrctStock.LOCATION_PairLocation by trying the exact product first, then the
        ' product "999999" row, then the stock's own location.
        Dim strTable(3) As String
        Dim strKey(3) As String
        Dim strWhere As String
        Dim strPairLocation As String
        Dim strPairLctn_Tmp As String
        Dim rtnDictionary As Dictionary(Of String, String)

        ' -1 only when an exception is caught; every completed lookup returns 1, even when both
        ' queries find nothing.
        fSearchLocation = -1

        Try

            strTable(0) = "CenterCode"
            strTable(1) = "Bhk"
            strTable(2) = "Location"
            strTable(3) = "Product"

            strKey(0) = pstrctStock.CenterCode
            strKey(1) = pstrctStock.Bhk
            strKey(2) = pstrctStock.Location
            strKey(3) = pstrctStock.Product


            'Where
            strWhere = ""
            strWhere = strTable(0) & " = '" & Replace(strKey(0), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(1) & " = '" & Replace(strKey(1), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(2) & " = '" & Replace(strKey(2), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(3) & " = '" & Replace(strKey(3), "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strWhere)
            rtnDictionary = New Dictionary(Of String, String)
            strPairLocation = ""
            ' Only the first matching row is used.
            If Not tmpStr.Count <= 0 Then

                rtnDictionary = tmpStr(0)

                strPairLctn_Tmp = Nothing
                If rtnDictionary.TryGetValue("PairLocation", strPairLctn_Tmp) Then
                    strPairLocation = RTrim(strPairLctn_Tmp)
                End If

                ' Padded to five with spaces. A row without a PairLocation column gives five
                ' spaces, and PadRight never truncates longer values.
                pstrctStock.LOCATION_PairLocation = RTrim(strPairLocation).PadRight(5, " "c)
            Else

                ' Second attempt with only the product changed to "999999"; center, Bhk and
                ' location stay the same.
                strKey(3) = "999999"    '999999ŽæìŒŸõ

                'Where
                strWhere = ""
                strWhere = strTable(0) & " = '" & Replace(strKey(0), "'", "''") & "'"
                strWhere = strWhere & " and " & strTable(1) & " = '" & Replace(strKey(1), "'", "''") & "'"
                strWhere = strWhere & " and " & strTable(2) & " = '" & Replace(strKey(2), "'", "''") & "'"
                strWhere = strWhere & " and " & strTable(3) & " = '" & Replace(strKey(3), "'", "''") & "'"

                tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strWhere)
                rtnDictionary = New Dictionary(Of String, String)
                strPairLocation = ""
                If Not tmpStr.Count <= 0 Then

                    rtnDictionary = tmpStr(0)

                    strPairLctn_Tmp = Nothing
                    If rtnDictionary.TryGetValue("PairLocation", strPairLctn_Tmp) Then
                        strPairLocation = RTrim(strPairLctn_Tmp)
                    End If

                    pstrctStock.LOCATION_PairLocation = RTrim(strPairLocation).PadRight(5, " "c)
                Else
                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, gAppName, 5, "[LOCATION] Location = " & pstrctStock.Location)

                    ' This fallback copies the location as it is, without the five-wide padding
                    ' used when a row is found.
                    pstrctStock.LOCATION_PairLocation = pstrctStock.Location

                End If

            End If

            Return 1

        Catch ex As Exception

            Call sErrLog(gAppName, "wfSearchLocation", ex.ToString)

        End Try

    End Function

    '********************************************************************************
    '*  ŠT—pFŒŸõˆ—
    '*
    '*  à–¾ÚFˆø”‚ÉŽw’è‚³‚ê‚½Œ‚ðLOCATIONŒŸõ‚µAŒŸõŒ‹‰Ê‚ð•Ô‚·ˆ—B
    '
    '********************************************************************************
    Private Function fSearchLocation(ByRef pstrctStock As STRCT_KEY_STOCK) As Integer

        ' Same lookup order and fallback as the two-argument overload; only pstrctStock is
        ' written.
        Dim strTable(3) As String
        Dim strKey(3) As String
        Dim strWhere As String
        Dim strPairLocation As String
        Dim strPairLctn_Tmp As String
        Dim rtnDictionary As Dictionary(Of String, String)

        ' -1 only on a caught exception; every completed lookup returns 1.
        fSearchLocation = -1

        Try

            strTable(0) = "CenterCode"
            strTable(1) = "Bhk"
            strTable(2) = "Location"
            strTable(3) = "Product"

            strKey(0) = pstrctStock.CenterCode
            strKey(1) = pstrctStock.Bhk
            strKey(2) = pstrctStock.Location
            strKey(3) = pstrctStock.Product


            'Where
            strWhere = ""
            strWhere = strTable(0) & " = '" & Replace(strKey(0), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(1) & " = '" & Replace(strKey(1), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(2) & " = '" & Replace(strKey(2), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(3) & " = '" & Replace(strKey(3), "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strWhere)
            rtnDictionary = New Dictionary(Of String, String)
            strPairLocation = ""
            If Not tmpStr.Count <= 0 Then

                rtnDictionary = tmpStr(0)

                strPairLctn_Tmp = Nothing
                If rtnDictionary.TryGetValue("PairLocation", strPairLctn_Tmp) Then
                    strPairLocation = RTrim(strPairLctn_Tmp)
                End If

                pstrctStock.LOCATION_PairLocation = RTrim(strPairLocation).PadRight(5, " "c)
            Else

                strKey(3) = "999999"    '999999ŽæìŒŸõ

                'Where
                strWhere = ""
                strWhere = strTable(0) & " = '" & Replace(strKey(0), "'", "''") & "'"
                strWhere = strWhere & " and " & strTable(1) & " = '" & Replace(strKey(1), "'", "''") & "'"
                strWhere = strWhere & " and " & strTable(2) & " = '" & Replace(strKey(2), "'", "''") & "'"
                strWhere = strWhere & " and " & strTable(3) & " = '" & Replace(strKey(3), "'", "''") & "'"

                tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strWhere)
                rtnDictionary = New Dictionary(Of String, String)
                strPairLocation = ""
                If Not tmpStr.Count <= 0 Then

                    rtnDictionary = tmpStr(0)

                    strPairLctn_Tmp = Nothing
                    If rtnDictionary.TryGetValue("PairLocation", strPairLctn_Tmp) Then
                        strPairLocation = RTrim(strPairLctn_Tmp)
                    End If

                    pstrctStock.LOCATION_PairLocation = RTrim(strPairLocation).PadRight(5, " "c)
                Else
                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, gAppName, 5, "[LOCATION] Location = " & pstrctStock.Location)

                    pstrctStock.LOCATION_PairLocation = pstrctStock.Location

                End If

            End If

            Return 1

        Catch ex As Exception

            Call sErrLog(gAppName, "fSearchLocation", ex.ToString)

        End Try

    End Function

    Public Function fChkAccess(ByVal pstrAccess As String) As Integer

    End Function

    '********************************************************************************
    '*  機能：HTCTRL更新(HT通番)
    '
    '********************************************************************************

    Public Function fUpdateHTCTRL() As Integer

        ' Writes this terminal's search key to its HTCTRL row. Returns 0 on success, and -1 when
        ' no row matches the HTNumber or an exception occurs.
        Dim strSQL As String
        Dim strTable(0) As String
        Dim strKey(0) As String
        Dim strWhere As String

        strTable(0) = "HTNumber"
        strKey(0) = gstrctKDHT.strHdNo

        fUpdateHTCTRL = -1

        Try

            strTable(0) = "HTNumber"
            strKey(0) = gstrctKDHT.strHdNo

            'Where
            strWhere = ""
            strWhere = strTable(0) & " = '" & Replace(strKey(0), "'", "''") & "'"

            ' For program IDs 2000 and 3000 the key is the item group stored by the last
            ' successful fSetPackCp. Other programs use the display item code.
            If gstrctKDHT.strPrgID = G_CONST_PGID_2000 Or gstrctKDHT.strPrgID = G_CONST_PGID_3000 Then

                strSQL = "UPDATE HTCTRL SET SearchKey='" & Replace(gstrctCALNOREX.strItemGr, "'", "''") & "' WHERE " & strWhere

            Else

                strSQL = "UPDATE HTCTRL SET SearchKey='" & Replace(gstrctPPDisp.strItemCode, "'", "''") & "' WHERE " & strWhere

            End If

            affected_rows = dbClient.Execute(strSQL)
            ' Zero rows means no HTCTRL row exists for this terminal; nothing is inserted in that
            ' case.
            If 0 = affected_rows Then

                Exit Function

            End If

            fUpdateHTCTRL = 0

        Catch ex As Exception

            Call sErrLog(gAppName, "fUpdateHTCTRL", ex.ToString)

        End Try

    End Function

    Public Function fGetNewSerialNo(ByVal SeedNo As String) As String
        Dim ctrlTime As Date = Now
        Dim ctrlSerial As Long
        Dim wSerial1 As String
        Dim wSerial2 As Long
        fGetNewSerialNo = ""

        Try
            ' Seconds since midnight, from 0 to 86399; the seed is added to this count.
            ctrlSerial = ctrlTime.Hour * 3600
            ctrlSerial = ctrlSerial + ctrlTime.Minute * 60
            ctrlSerial = ctrlSerial + ctrlTime.Second

            ' The seed's first character is skipped. The rest must parse as a number; if it does
            ' not, the exception is logged and the result stays empty.
            wSerial1 = Mid(SeedNo, 2)
            wSerial2 = CType(wSerial1, Long)
            ctrlSerial = ctrlSerial + wSerial2
            ' Example: 10:30:15 gives 37815, and seed "Y000100" adds 100 for 37915, padded to
            ' "037915"; its leading "0" makes the result "Y37915". A sum of 123456 gives "Z23456".
            ' Sums of 1,000,000 or more are seven digits long, so the result is seven characters
            ' ("Z" plus six).
            wSerial1 = Mid(ctrlSerial.ToString.PadLeft(6, "0"c), 1, 1)
            If wSerial1 = "0" Then
                fGetNewSerialNo = "Y" & Mid(ctrlSerial.ToString.PadLeft(6, "0"c), 2)
            Else
                fGetNewSerialNo = "Z" & Mid(ctrlSerial.ToString.PadLeft(6, "0"c), 2)
            End If
        Catch ex As Exception
            Call sErrLog(gAppName, "fGetNewSerialNo", ex.ToString)
        End Try
    End Function

    '********************************************************************************
    '*  機能：新パックパターンマスタ検索処理
    '
    '********************************************************************************
    Public Function fSearchPackPlan2(ByVal pstrctPackPlan2 As STRCT_KEY_PACKPLAN2, ByRef pstrCaseType As String) As Integer

    End Function

    '********************************************************************************
    '*  機能：CALNOREX02ロケーションファイル検索処理
    '********************************************************************************
    Public Function fSearchPalLctn(ByVal pstrYYYYMMDD As String, _
                                    ByVal pstrMsc As String, _
                                    ByVal pstrGr As String, _
                                    ByVal pstrCartonNo As String) As String

        Dim strTable(3) As String
        Dim strKey(3) As String
        Dim strWhere As String
        Dim rtnPltLctn As String
        Dim strPltLctn As String
        Dim rtnDictionary As Dictionary(Of String, String)

        ' Seven spaces are returned when no row matches or an exception occurs.
        fSearchPalLctn = Space(7)

        Try

            strTable(0) = "YYYYMMDD"
            strTable(1) = "Msc"
            strTable(2) = "Gr"
            strTable(3) = "CartonNo"

            strKey(0) = pstrYYYYMMDD
            strKey(1) = pstrMsc
            strKey(2) = pstrGr
            strKey(3) = pstrCartonNo

            'Where
            strWhere = ""
            strWhere = strTable(0) & " = '" & Replace(strKey(0), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(1) & " = '" & Replace(strKey(1), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(2) & " = '" & Replace(strKey(2), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(3) & " = '" & Replace(strKey(3), "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM PLTLCTN WHERE " & strWhere)
            rtnDictionary = New Dictionary(Of String, String)
            rtnPltLctn = ""
            If Not tmpStr.Count <= 0 Then
                rtnDictionary = tmpStr(0)

                strPltLctn = Nothing
                If rtnDictionary.TryGetValue("sPalLctn", strPltLctn) Then
                    rtnPltLctn = RTrim(strPltLctn)
                End If
                ' Padded to seven; a row without sPalLctn gives seven spaces, and longer values
                ' are not truncated.
                fSearchPalLctn = RTrim(rtnPltLctn).PadRight(7, " "c)
            End If

        Catch ex As Exception
            Call sErrLog(gAppName, "fSearchPalLctn", ex.ToString)
        End Try

    End Function

    '********************************************************************************
    '*  機能：パックパターンファイル検索
    '********************************************************************************
    Private Function wfCheckPackCP(ByRef pstrctPlan As STRCT_KEY_PLAN) As Integer

        Dim strTable(2) As String
        Dim strKey(2) As String
        Dim strWhere As String
        Dim strItemCode As String
        Dim rtnDictionary As Dictionary(Of String, String)
        Dim strtmpItemCode As String

        Dim strCartonNo As String

        ' Returns 1 when the stored ItemCode matches the key, 0 when it differs or no row exists,
        ' and -1 only on exception.
        wfCheckPackCP = -1

        strTable(0) = "ItemCode"
        strTable(1) = "ItemInCode"
        strTable(2) = "PlanSerial"

        ' Carton key is the plan fields followed by mstrCartonFrom, padded to 30. ItemInCode and
        ' PlanSerial are matched as blanks of 30 and 6.
        strCartonNo = pstrctPlan.Msc & pstrctPlan.Pnt & pstrctPlan.Trm & pstrctPlan.Lot & pstrctPlan.Gr & pstrctPlan.Seq & mstrCartonFrom

        strKey(0) = strCartonNo.PadRight(30)
        strKey(1) = Space(30)
        strKey(2) = Space(6)

        Try

            'Where
            strWhere = ""
            strWhere = strTable(0) & " = '" & Replace(strKey(0), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(1) & " = '" & Replace(strKey(1), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(2) & " = '" & Replace(strKey(2), "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWhere)
            rtnDictionary = New Dictionary(Of String, String)
            strItemCode = ""
            If Not tmpStr.Count <= 0 Then

                rtnDictionary = tmpStr(0)

                strtmpItemCode = Nothing
                If rtnDictionary.TryGetValue("ItemCode", strtmpItemCode) Then
                    strItemCode = RTrim(strtmpItemCode)
                End If

                ''数量指定、数量未指定の左合わせマッチングの為、マッチングキー設定修正
                If RTrim(strItemCode) = RTrim(strKey(0)) Then
                    Return 1
                Else
                    Return 0
                End If
            Else
                Return 0    'SS-144対応　0を返しメニュー画面に遷移する
            End If

        Catch ex As Exception
            Call sErrLog(gAppName, "wfSearchPackCP", ex.ToString)
        End Try

    End Function

    '********************************************************************************
    '*  機能：PartMマスタ検索処理
    '*  戻り値：0 - 該当レコード無し
    '*         -1 - ＤＢ制御エラー
    '********************************************************************************
    Public Function fSearchPartM(ByVal pstrBhk As String, ByVal pstrItemCode As String, _
                                    ByRef pstrLblKB As String) As Integer

        Dim strTable As String
        ' strKey holds column names and strData their values, paired by index.
        Dim strKey(5) As String
        Dim strData(5) As String
        Dim iIndex As Integer
        Dim strSQL As String
        Dim strWhere As String
        Dim rtnDictionary As Dictionary(Of String, String)
        Dim rtnLabelKB As String
        Dim rtnTmpLabelKB As String

        iIndex = -1
        strTable = "PARTM01"

        fSearchPartM = -1

        strKey(0) = "PicsType"
        strKey(1) = "Cstmid"
        strKey(2) = "CstmCode"
        strKey(3) = "Bhk"
        strKey(4) = "Itemid"
        strKey(5) = "ItemCode"

        strData(0) = gstrctKDHT.strPackType
        strData(1) = gstrctKDHT.strCstmid
        strData(2) = gstrctKDHT.strCstmCode
        strData(3) = pstrBhk
        ' Itemid is fixed at "P", the same ID that fSetPackCp writes into ItemInID.
        strData(4) = "P"
        strData(5) = pstrItemCode

        ' Set before the query so the caller gets a single space when no row matches or the query
        ' throws.
        pstrLblKB = Space(1)

        Try
            'Where
            strWhere = ""
            strWhere = strKey(0) & " = '" & Replace(strData(0), "'", "''") & "'"
            strWhere = strWhere & " and " & strKey(1) & " = '" & Replace(strData(1), "'", "''") & "'"
            strWhere = strWhere & " and " & strKey(2) & " = '" & Replace(strData(2), "'", "''") & "'"
            strWhere = strWhere & " and " & strKey(3) & " = '" & Replace(strData(3), "'", "''") & "'"
            strWhere = strWhere & " and " & strKey(4) & " = '" & Replace(strData(4), "'", "''") & "'"
            strWhere = strWhere & " and " & strKey(5) & " = '" & Replace(strData(5), "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM PARTM WHERE " & strWhere)
            rtnDictionary = New Dictionary(Of String, String)
            rtnLabelKB = ""
            If Not tmpStr.Count <= 0 Then

                rtnDictionary = tmpStr(0)

                rtnTmpLabelKB = Nothing
                If rtnDictionary.TryGetValue("LabelKB", rtnTmpLabelKB) Then
                    rtnLabelKB = RTrim(rtnTmpLabelKB)
                End If

                ' A found row with no LabelKB column yields an empty string rather than the single
                ' space.
                pstrLblKB = rtnLabelKB
                ' 1 is the found result, alongside the 0 and -1 in the header.
                Return 1

            Else
                Return 0
            End If

        Catch ex As Exception
            Call sErrLog(gAppName, "fSearchPartM", ex.ToString)
        Finally
        End Try

    End Function

End Module

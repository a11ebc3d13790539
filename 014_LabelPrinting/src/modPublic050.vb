' Builds and prints carton labels for an item group over the carton range on screen, with helpers
' for formatting an IP address, creating a folder, uploading a file by FTP and filling an
' item-code list. fMakeLabelData reads PACKCP and PACKCJ, uses the search helpers to decide each
' carton's labels, collects print types and fixed-width records in growing arrays and prints them
' all with one fPrintProc2 call. fMakeLabelData2 loads PACKCP rows into the shared list
' tmpStrPACKCP, which fGetPrintKind then scans for each carton, and prints each carton as soon as
' it is decided. Both build a carton's item code from the first 20 characters of
' gstrctCALNOREX.strItemGr plus the carton number zero-padded to 5 digits. The range runs from
' gstrctPPDisp.strCrtnFrom to strCrtnTo, or covers only strCrtnNo when intSisyoFlg is 1. Most
' functions return 0 on success and -1 on failure, and they log exceptions through sErrLog instead
' of throwing them.
Imports BTClientLib

Module modPublic050
    ''' <summary>
    ''' Every query in the module goes through this client, and each result row comes back as a
    ''' dictionary keyed by column name.
    ''' </summary>
    Private dbClient As BtrieveDbClient
    ''' <summary>
    ''' Filled by fMakeLabelData2 and then read by fGetPrintKind, so it must be loaded before
    ''' fGetPrintKind is called.
    ''' </summary>
    Public tmpStrPACKCP As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Scratch result that each query overwrites; keep its contents in another variable before the
    ''' next query if they are still needed.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' PACKCP rows for the group, kept by fMakeLabelData and handed to fSearchPackCP2 for every
    ''' carton.
    ''' </summary>
    Public tmpStrCP2 As List(Of Dictionary(Of String, String))

    Private affected_rows As Integer


    '---------------------------------------------------------------------------------------------------
    'NAME        fEditIPAddress
    'DESCRIPTION IPĢäŗXé­üAIPAddressāNāēāXé╔æŅė·éĘéķé®
    'PARAMETERS  1ÄŅé│é╬é­Go
    'RETURNS     0   ÄĖö┌
    '      外       ÄĖös
    '---------------------------------------------------------------------------------------------------
    Public Function fEditIPAddress(ByRef pstrIPAddress As String) As Integer
        ' The ByRef argument is rewritten only on success, so after a -1 the caller still holds
        ' its original text.
        fEditIPAddress = -1

        Dim strResult As String
        Try
            ' Text with dots, such as an address that is already formatted, is not numeric, so it
            ' is rejected here instead of being formatted twice.
            If Not IsNumeric(pstrIPAddress) Then
                Exit Function
            End If
            ' The address is read as four fixed 3-character groups at positions 1, 4, 7 and 10.
            ' For example, "192168001010" splits into "192", "168", "001" and "010". Shorter input
            ' leaves the trailing groups short or empty.
            strResult = fIntZerosapress(Mid(pstrIPAddress, 1, 3)) & "." & fIntZerosapress(Mid(pstrIPAddress, 4, 3)) & "." & fIntZerosapress(Mid(pstrIPAddress, 7, 3)) & "." & fIntZerosapress(Mid(pstrIPAddress, 10, 3))
            pstrIPAddress = strResult

            fEditIPAddress = 0
        Catch ex As Exception
            Call sErrLog(gAppName, "fEditIPAddress", ex.ToString)
        End Try
    End Function

    '---------------------------------------------------------------------------------------------------
    'NAME        fMakeFolder
    'DESCRIPTION fĢäŗXé­ŹņÉ¼éĄé▄éĘüB
    'PARAMETERS  pstrFolder: fĢäŗXüB
    '            intAttr:   éĘé▀é­ŹņÉ¼éĄé▄éĘüB
    'RETURNS     0      ÄĖö┌
    '            ИИЙHОИ║|      ÄĖös
    '---------------------------------------------------------------------------------------------------
    Public Function fMakeFolder(ByVal pstrFolder As String, ByVal intAttr As Integer) As Integer
        fMakeFolder = -1

        Try
            '' Õvf[^öėŹņÉ¼
            If System.IO.Directory.Exists(pstrFolder) = False Then
                System.IO.Directory.CreateDirectory(pstrFolder)
            End If

            fMakeFolder = 0
        Catch ex As Exception
            Call sErrLog(gAppName, "fMakeFolder", ex.ToString)
        End Try
    End Function

    '--------------------------------------------------------------------------------
    'NAME        fGetPrintKind
    'DESCRIPTION āåā{āŹüAī%‚Ø‚”éřéķé®.
    'PARAMETERS  
    'RETURNS     0   ÄĖö┌
    '            -2   ÄĖôs
    '      外       ÄĖös
    '--------------------------------------------------------------------------------
    Public Function fGetPrintKind(ByVal pstrItemCode As String, ByVal pstrKey As String) As Integer
        ' Returns -2 when any row in the item's run has PickFlag "0". It returns 0 when every
        ' counted row has "3", or when no row matches. It returns -1 otherwise, including an empty
        ' list or an exception.
        fGetPrintKind = -1
        Dim tmpCount As Integer = 0
        Dim tmpPick0 As Integer = 0
        Dim tmpPick3 As Integer = 0
        Try
            Dim i As Integer
            Dim strBefore As String
            Dim tmpDic As New Dictionary(Of String, String)

            Dim itemcode, pickflag As String
            itemcode = ""
            pickflag = ""

            strBefore = ""

            '” õŹ×
            i = 0
            ' If the list has never been assigned, reading Count throws, and the exception is
            ' logged with a result of -1.
            If tmpStrPACKCP.Count <= 0 Then
                'Check data.
                Exit Function
            End If

            Dim tmp As String
            ' The scan starts at row 0, passes the rows of earlier cartons and stops at the first
            ' row after the matching run. itemcode and pickflag are not reset per row, so a row
            ' missing a field keeps the previous row's value.
            While (True)
                tmpDic = tmpStrPACKCP.Item(i)
                If tmpDic.TryGetValue("ItemCode", tmp) Then
                    itemcode = tmp
                End If
                If tmpDic.TryGetValue("PickFlag", tmp) Then
                    pickflag = tmp
                End If

                If RTrim(pstrItemCode) = RTrim(itemcode) Then
                    tmpCount += 1
                    If RTrim(pickflag) = "0" Then
                        tmpPick0 += 1
                    ElseIf RTrim(pickflag) = "3" Then
                        tmpPick3 += 1
                    End If
                ElseIf tmpCount > 0 Then
                    Exit While
                End If
                i = i + 1
                If tmpStrPACKCP.Count = i Then
                    Exit While
                End If
            End While
            ' A "0" flag decides the result before the "3" count is compared, so it wins over any
            ' mix of other flags.
            If tmpPick0 > 0 Then
                fGetPrintKind = -2
                Exit Function
            End If
            ' If no row matches, both counts are 0 and the result is 0. Examples: flags
            ' "3","3" give 0; "3","0" give -2; "3","1" give -1.
            If tmpCount = tmpPick3 Then
                fGetPrintKind = 0
                Exit Function
            End If

        Catch ex As Exception
            Call sErrLog(gAppName, "fGetPrintKind", ex.ToString)
        End Try
    End Function

    '-----------------------------------------------------------------------------
    'NAME        fMakeLabelData
    'DESCRIPTION COPYéĘéķé®ÉVŹņéĘéķé®
    'PARAMETERS 
    'RETURNS     0   ÄĖö┌
    '      外       ÄĖös
    '--------------------------------------------------------------------------------
    Public Function fMakeLabelData(ByVal pstrItemCodeGrp As String, ByVal pstrFilePath As String, Optional ByVal intSisyoFlg As Integer = 0) As Integer
        '------------------------------------------------------------------------
        'Variables
        '------------------------------------------------------------------------
        Dim strKey1 As String = "KEY1"
        Dim strKey2 As String = "KEY2"
        Dim arrySrchName(6) As String
        Dim arrySrchContents(6) As String
        Dim arrySrchNameCJ(2) As String
        Dim arrySrchContentsCJ(2) As String

        Dim lngCnt, lngtmpCnt, lngtmpFrom, lngtmpTo As Long
        Dim intRet As Integer
        Dim intExistFlg As Boolean = False

        Dim i As Integer
        Dim intPkgMax As Integer
        Dim strPackCP1ItemCode As String
        Dim strPackCJItemCode As String

        Dim strPackCP1ItemClass As String
        Dim strPackCJItemClass As String
        Dim intNoPack As Integer
        Dim intNxtPkg As Long

        Dim strctLblData As LABEL_DATA_STR
        Dim l_strItemCode As String
        Dim strWhere As String
        strPackCP1ItemCode = ""
        strPackCP1ItemClass = ""
        strPackCJItemCode = ""
        strPackCJItemClass = ""
        Dim l_strArrySearchContentCP2() As String
        Dim l_strArrySearchNameMultiCP2() As String
        Dim tmp As String
        Dim prtTypes() As PRINT_TYPE
        Dim prtContents() As String

        fMakeLabelData = -1

        Try
            ' The print output is initialised before any query, so this happens even when a query
            ' below finds no rows and the function returns -1.
            fPrintInit(pstrFilePath)

            lngtmpCnt = 0
            lngtmpFrom = gstrctPPDisp.strCrtnFrom
            lngtmpTo = gstrctPPDisp.strCrtnTo

            arrySrchName(0) = "ItemGr"
            ' Single quotes are doubled so that the group stays inside the SQL literal. The other
            ' key columns are compared with blank strings of fixed widths, so only rows where
            ' those fields are blank match.
            arrySrchContents(0) = Replace(RTrim(pstrItemCodeGrp), "'", "''")
            arrySrchName(1) = "ItemCode"
            arrySrchContents(1) = Space(30)
            arrySrchName(2) = "SortLctn1"
            arrySrchContents(2) = Space(5)
            arrySrchName(3) = "SortLctn2"
            arrySrchContents(3) = Space(5)
            arrySrchName(4) = "SortLctn3"
            arrySrchContents(4) = Space(5)
            arrySrchName(5) = "ItemInCode"
            arrySrchContents(5) = Space(30)
            arrySrchName(6) = "TempSerial"
            arrySrchContents(6) = Space(6)

            strWhere = ""
            strWhere = arrySrchName(0) & " = '" & arrySrchContents(0) & "'"
            strWhere = strWhere & " and " & arrySrchName(1) & " = '" & arrySrchContents(1) & "'"
            strWhere = strWhere & " and " & arrySrchName(2) & " = '" & arrySrchContents(2) & "'"
            strWhere = strWhere & " and " & arrySrchName(3) & " = '" & arrySrchContents(3) & "'"
            strWhere = strWhere & " and " & arrySrchName(4) & " = '" & arrySrchContents(4) & "'"
            strWhere = strWhere & " and " & arrySrchName(5) & " = '" & arrySrchContents(5) & "'"
            strWhere = strWhere & " and " & arrySrchName(6) & " = '" & arrySrchContents(6) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWhere)
            tmpStrCP2 = tmpStr
            If tmpStr.Count = 0 Then
                Exit Function
            End If

            arrySrchNameCJ(0) = "ItemCode"
            ' PACKCJ is keyed by the first 25 characters of the group instead of the whole group.
            arrySrchContentsCJ(0) = Replace(Mid(RTrim(pstrItemCodeGrp), 1, 25), "'", "''")
            arrySrchNameCJ(1) = "ItemInCode"
            arrySrchContentsCJ(1) = Space(30)
            arrySrchNameCJ(2) = "PlanSerial"
            arrySrchContentsCJ(2) = Space(6)

            strWhere = ""
            strWhere = arrySrchNameCJ(0) & " = '" & arrySrchContentsCJ(0) & "'"
            strWhere = strWhere & " and " & arrySrchNameCJ(1) & " = '" & arrySrchContentsCJ(1) & "'"
            strWhere = strWhere & " and " & arrySrchNameCJ(2) & " = '" & arrySrchContentsCJ(2) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & strWhere)
            tmpStrCJ = tmpStr

            Dim tmpDic As New Dictionary(Of String, String)
            strPackCJItemCode = ""
            strPackCJItemClass = ""
            If tmpStr.Count = 0 Then
                Exit Function
            End If

            ' Only the first PACKCJ row is read, and its code and ID are used for every carton in
            ' the loop.
            tmpDic = tmpStr.Item(0)
            If tmpDic.TryGetValue("ItemCode", tmp) Then
                strPackCJItemCode = RTrim(tmp)
            End If
            If tmpDic.TryGetValue("ItemID", tmp) Then
                strPackCJItemClass = RTrim(tmp)
            End If

            intNxtPkg = 0
            For lngCnt = lngtmpFrom To lngtmpTo
                ' With intSisyoFlg 0 every carton in the range is handled; with 1 only the carton
                ' equal to strCrtnNo is handled.
                If intSisyoFlg = 0 OrElse (intSisyoFlg = 1 AndAlso lngCnt = CLng(gstrctPPDisp.strCrtnNo)) Then
                    'Search PACKCP
                    l_strItemCode = Mid(gstrctCALNOREX.strItemGr, 1, 20) & CStr(lngtmpFrom + lngtmpCnt).PadLeft(5, "0"c)
                    intPkgMax = fSearchPackCP2(l_strItemCode, strKey1, tmpStrCP2)

                    ' A -1 from the PACKCP search stops the whole run with -1, and no labels are
                    ' printed.
                    If intPkgMax = -1 Then
                        Exit Function
                    End If

                    ' On -2, PACKCP is read again and its first row sets the code and ID. Because
                    ' intPkgMax stays -2, flow then continues into the PACKCJ branch below, not
                    ' the no-pack branch.
                    If intPkgMax = -2 Then
                        strWhere = ""
                        strWhere = arrySrchName(0) & " = '" & arrySrchContents(0) & "'"
                        strWhere = strWhere & " and " & arrySrchName(1) & " = '" & arrySrchContents(1) & "'"
                        strWhere = strWhere & " and " & arrySrchName(2) & " = '" & arrySrchContents(2) & "'"
                        strWhere = strWhere & " and " & arrySrchName(3) & " = '" & arrySrchContents(3) & "'"
                        strWhere = strWhere & " and " & arrySrchName(4) & " = '" & arrySrchContents(4) & "'"
                        strWhere = strWhere & " and " & arrySrchName(5) & " = '" & arrySrchContents(5) & "'"
                        strWhere = strWhere & " and " & arrySrchName(6) & " = '" & arrySrchContents(6) & "'"

                        tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWhere)

                        tmpDic = New Dictionary(Of String, String)
                        strPackCP1ItemCode = ""
                        strPackCP1ItemClass = ""
                        If tmpStr.Count = 0 Then
                            Exit Function
                        End If

                        tmpDic = tmpStr.Item(0)
                        If tmpDic.TryGetValue("ItemCode", tmp) Then
                            strPackCP1ItemCode = RTrim(tmp)
                        End If
                        If tmpDic.TryGetValue("ItemID", tmp) Then
                            strPackCP1ItemClass = RTrim(tmp)
                        End If
                    End If

                    ' strPackCP1ItemCode is set only in the -2 branch above. Otherwise it holds
                    ' the value from an earlier carton or is still empty, which gives an empty
                    ' carton field.
                    If intPkgMax = 0 Then
                        'No Pack Label
                        strctLblData.strALRATRA = gstrctPPDisp.strAlratra
                        strctLblData.strCaseNO = gstrctPPDisp.strCaseNo
                        strctLblData.strCarton = Mid(RTrim(strPackCP1ItemCode), 21, 5)
                        ' The arrays grow by one so that intNxtPkg indexes the new last slot.
                        ' Class "C" picks the plain label and any other class picks the oil
                        ' variant.
                        ReDim Preserve prtTypes(intNxtPkg)
                        If RTrim(strPackCP1ItemClass) = "C" Then
                            prtTypes(intNxtPkg) = PRINT_TYPE.NotPackLabel
                        Else
                            prtTypes(intNxtPkg) = PRINT_TYPE.OilNotPackLabel
                        End If

                        ReDim Preserve prtContents(intNxtPkg)
                        ' Record layout is ALRATRA 13, case 7, carton 5, then 5 spaces and a
                        ' 6-character table tag, 36 characters in all. PadRight does not truncate,
                        ' so a longer field shifts everything after it.
                        prtContents(intNxtPkg) = strctLblData.strALRATRA.PadRight(13, " ") _
                                            & strctLblData.strCaseNO.PadRight(7, " ") _
                                            & strctLblData.strCarton.PadRight(5, " ") _
                                            & Space(5) & "PACKCJ"
                        intNxtPkg += 1
                    Else
                        'Search PACKCJ
                        intPkgMax = fSearchPackCJ(l_strItemCode, strKey2, tmpStrCJ)
                        If intPkgMax = -1 Then
                            Exit Function
                        End If

                        If intPkgMax = -2 Then
                            strWhere = ""
                            strWhere = arrySrchNameCJ(0) & " = '" & arrySrchContentsCJ(0) & "'"
                            strWhere = strWhere & " and " & arrySrchNameCJ(1) & " = '" & arrySrchContentsCJ(1) & "'"
                            strWhere = strWhere & " and " & arrySrchNameCJ(2) & " = '" & arrySrchContentsCJ(2) & "'"
                            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & strWhere)
                            ' The rows of this query are only checked for count; an empty result
                            ' ends the function with -1.
                            If tmpStr.Count = 0 Then
                                Exit Function
                            End If
                        Else 'PACKCJ Copy
                            strctLblData.strALRATRA = gstrctPPDisp.strAlratra
                            strctLblData.strCaseNO = gstrctPPDisp.strCaseNo
                            strctLblData.strCarton = Mid(RTrim(strPackCJItemCode), 21, 5)

                            ' Two entries are added per carton. If intNxtPkg is 0, it becomes 1,
                            ' the contents list goes to slot 0 and the carton label to slot 1, and
                            ' intNxtPkg ends at 2. Both records carry the same text.
                            intNxtPkg += 1
                            ReDim Preserve prtTypes(intNxtPkg)
                            If RTrim(strPackCJItemClass) = "C" Then
                                prtTypes(intNxtPkg - 1) = PRINT_TYPE.ContentsList
                                prtTypes(intNxtPkg) = PRINT_TYPE.CartonLabel
                            Else
                                prtTypes(intNxtPkg - 1) = PRINT_TYPE.OilContentsList
                                prtTypes(intNxtPkg) = PRINT_TYPE.OilCartonLabel
                            End If

                            ReDim Preserve prtContents(intNxtPkg)
                            prtContents(intNxtPkg - 1) = strctLblData.strALRATRA.PadRight(13, " ") _
                                                & strctLblData.strCaseNO.PadRight(7, " ") _
                                                & strctLblData.strCarton.PadRight(5, " ") _
                                                & Space(5) & "PACKCJ"

                            prtContents(intNxtPkg) = strctLblData.strALRATRA.PadRight(13, " ") _
                                                & strctLblData.strCaseNO.PadRight(7, " ") _
                                                & strctLblData.strCarton.PadRight(5, " ") _
                                                & Space(5) & "PACKCJ"
                            intNxtPkg += 1

                            intExistFlg = True
                        End If
                    End If
                End If
                lngtmpCnt = lngtmpCnt + 1
            Next

            ' Every collected entry is printed in one call, and only its 0 result turns into
            ' success. If no carton added an entry, both arrays are still Nothing when passed.
            intRet = fPrintProc2(prtTypes, prtContents, pstrFilePath)
            If intRet = 0 Then
                fMakeLabelData = 0
            End If
        Catch ex As Exception
            Call sErrLog(gAppName, "fMakeLabelData", ex.ToString)
        End Try
    End Function   'fMakeLabelData

    'Search "Name" & "Contents" 
    '------------------------------------------------------------------------
    Public Function fMakeLabelData2(ByVal pstrItemCodeGrp As String, ByVal pstrFilePath As String, Optional ByVal intSisyoFlg As Integer = 0) As Integer
        '------------------------------------------------------------------------
        'Variables
        '------------------------------------------------------------------------
        Dim lngCnt, lngtmpCnt As Long
        Dim i As Integer
        Dim strPackCPItemCode As String
        Dim strPackCJItemCode As String
        Dim strPackCPItemClass As String
        Dim strPackCJItemClass As String
        Dim intIsPK0 As Integer

        Dim strctLblData As LABEL_DATA_STR
        Dim l_strItemCode As String
        Dim l_strArrySearchContentCP2() As String
        Dim arrySrchName(6) As String
        Dim l_strKEY As String
        Dim arrySrchContent(6) As String

        ' This key is passed to fGetPrintKind for each carton.
        l_strKEY = "KEY1"
        fMakeLabelData2 = -1

        Try
            Dim lngtmpFrom, lngtmpTo As Long
            lngtmpFrom = gstrctPPDisp.strCrtnFrom
            lngtmpTo = gstrctPPDisp.strCrtnTo

            arrySrchName(0) = "ItemGr"
            arrySrchContent(0) = Replace(RTrim(pstrItemCodeGrp), "'", "''")
            arrySrchName(1) = "ItemCode"
            arrySrchContent(1) = Space(30)
            arrySrchName(2) = "SortLctn1"
            arrySrchContent(2) = Space(5)
            arrySrchName(3) = "SortLctn2"
            arrySrchContent(3) = Space(5)
            arrySrchName(4) = "SortLctn3"
            arrySrchContent(4) = Space(5)
            arrySrchName(5) = "ItemInCode"
            arrySrchContent(5) = Space(30)
            arrySrchName(6) = "TempSerial"
            arrySrchContent(6) = Space(6)

            Dim whereStr = ""
            whereStr = arrySrchName(0) & " = '" & arrySrchContent(0) & "'"
            whereStr = whereStr & " and " & arrySrchName(1) & " = '" & arrySrchContent(1) & "'"
            whereStr = whereStr & " and " & arrySrchName(2) & " = '" & arrySrchContent(2) & "'"
            whereStr = whereStr & " and " & arrySrchName(3) & " = '" & arrySrchContent(3) & "'"
            whereStr = whereStr & " and " & arrySrchName(4) & " = '" & arrySrchContent(4) & "'"
            whereStr = whereStr & " and " & arrySrchName(5) & " = '" & arrySrchContent(5) & "'"
            whereStr = whereStr & " and " & arrySrchName(6) & " = '" & arrySrchContent(6) & "'"

            ' The rows are stored in tmpStrPACKCP before the loop because fGetPrintKind reads that
            ' list, not this query.
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & whereStr)
            tmpStrPACKCP = tmpStr
            ' With no rows the function logs and returns -1 before fPrintInit, so nothing is
            ' initialised.
            If tmpStr.Count = 0 Then
                Call sErrLog(gAppName, "fMakeLabelData2", "Error")
                Exit Function
            End If

            fPrintInit(pstrFilePath)

            lngtmpCnt = 0
            For lngCnt = lngtmpFrom To lngtmpTo
                If intSisyoFlg = 0 OrElse (intSisyoFlg = 1 AndAlso lngCnt = CLng(gstrctPPDisp.strCrtnNo)) Then
                    Dim prtContents() As String = Nothing

                    l_strItemCode = Mid(gstrctCALNOREX.strItemGr, 1, 20) & CStr(lngtmpFrom + lngtmpCnt).PadLeft(5, "0"c)
                    intIsPK0 = fGetPrintKind(l_strItemCode, l_strKEY)

                    ' A -1 ends the run with -1, and cartons already printed in earlier passes
                    ' stay printed.
                    If intIsPK0 = -1 Then
                        Exit Function
                    End If
                    strctLblData.strALRATRA = gstrctPPDisp.strAlratra
                    strctLblData.strCaseNO = gstrctPPDisp.strCaseNo
                    ' Characters 21 to 25 of the built item code are the zero-padded carton number
                    ' when strItemGr has at least 20 characters. Carton 12 gives "00012".
                    strctLblData.strCarton = Mid(l_strItemCode, 21, 5)
                    ReDim prtContents(0)
                    ' Unlike fMakeLabelData, a short carton field is padded with "0" instead of
                    ' spaces, and the record is tagged "PACKCP".
                    prtContents(0) = strctLblData.strALRATRA.PadRight(13, " ") _
                     & strctLblData.strCaseNO.PadRight(7, " ") _
                     & strctLblData.strCarton.PadRight(5, "0"c) _
                     & Space(5) & "PACKCP"
                    ' Each carton is printed by its own call; a result of 0 prints a contents list
                    ' and -2 prints a not-pack label. Any nonzero print result stops the loop with
                    ' -1.
                    If intIsPK0 = 0 Then
                        If fPrintProc(PRINT_TYPE.ContentsList, prtContents, pstrFilePath) <> 0 Then Exit Function
                    ElseIf intIsPK0 = -2 Then
                        If fPrintProc(PRINT_TYPE.NotPackLabel, prtContents, pstrFilePath) <> 0 Then Exit Function
                    End If
                End If
                lngtmpCnt = lngtmpCnt + 1
            Next

            fMakeLabelData2 = 0

        Catch ex As Exception
            Call sErrLog(gAppName, "fMakeLabelData2", ex.ToString)
        End Try
    End Function   'fMakeLabelData2

    'FTPĀŲé▌
    '-------------------------------------------------------------------------------
    'NAME        fSendFTP
    'DESCRIPTION Üß╚įĢ/Ģ\Üß╚įĢŲé▌
    'PARAMETERS  
    'RETURNS     0       ÄĖö┌
    ' Ąż Ą,ĄżÉŌ    ÄĖôs
    '--------------------------------------------------------------------------------
    Function fSendFTP(ByVal pstrIPAddress As String, ByVal pstrPath As String)
        ' The function has no As clause, so it returns an Object holding 0 or -1.
        fSendFTP = -1

        Dim user_FTP As clsFTP
        Try
            ' The upload goes to the remote folder "/PICS2004/" on port 21, logging in as
            ' anonymous with an empty password.
            user_FTP = New clsFTP(pstrIPAddress, "/PICS2004/", "anonymous", "", 21)
            ' A failed login skips the upload without an exception; the final result is then
            ' decided by flag_bool in the Finally block.
            If user_FTP.Login() = True Then
                user_FTP.UploadFile(pstrPath)
            End If

            ' Exit Function still runs the Finally block, which can change this 0 to -1.
            fSendFTP = 0
            Exit Function

        Catch er As Exception
            fSendFTP = -1
            Call sErrLog(gAppName, "fSendFTP", er.ToString)
            Exit Function
        Finally 'Close connection
            Try
                ' If the constructor threw, user_FTP is Nothing, so this line throws too. The
                ' inner Catch then sets -1 and logs the error a second time.
                If user_FTP.flag_bool = False Then fSendFTP = -1
                user_FTP.CloseConnection()
            Catch er As Exception
                fSendFTP = -1
                Call sErrLog(gAppName, "fSendFTP", er.ToString)
            End Try
        End Try
    End Function

    Public Function fInitItemCode(ByRef pItemCode As Chk_ItemCode, Optional ByVal intSisyoFlg As Integer = 0)
        '------------------------------------------------------------------------------
        ' NAME         fInitItemCode
        ' DESCRIPTION  Ź┼Ź─ÉĄé╚ūßé╠ś_Ś¬É╗ē╝ÉFŹŃĢ¬Ź
        ' PARAMETERS   pitem   : item code class
        '              AryitemCode : item code
        '              intsisyoFlg : intsisyo flag
        ' RETURNS      0         : Success
        ' ĄżÉŌ          : Failed
        Dim lngFrom As Long
        Dim lngTo As Long
        Dim lngCnt As Long
        Dim idx As Long
        ' Returns 0 once the list is built, or -1 if an exception is logged.
        fInitItemCode = -1
        Try
            lngFrom = gstrctPPDisp.strCrtnFrom
            lngTo = gstrctPPDisp.strCrtnTo

            '3.Initialize arryOfChkItemCode
            If intSisyoFlg = 1 Then  'Print Š¢Å
                ' Only the carton on screen is listed, so the loop below runs exactly once.
                lngFrom = gstrctPPDisp.strCrtnNo : lngTo = lngFrom ' only the carton on screen
                pItemCode.intMaxCount = 1 '1qŹ┼Ź─
            Else
                ' If strCrtnFrom is greater than strCrtnTo, this count is zero or negative. The
                ' loop then never runs and the existing array is left as it was.
                pItemCode.intMaxCount = CInt(lngTo - lngFrom + 1)
            End If
            pItemCode.intCount = pItemCode.intMaxCount
            ' Example: From 3 To 5 gives three entries ending "00003", "00004" and "00005".
            For lngCnt = lngFrom To lngTo
                idx = lngCnt - lngFrom 'ö{É╗ē║é­╝æĢö
                ' The first pass resizes the array to a single slot, which drops any longer list
                ' left by an earlier call. Each later pass grows it by one, so it ends with
                ' intMaxCount entries.
                ReDim Preserve pItemCode.arryOfChkItemCode(CInt(idx))
                ' Each entry is reset before its code is set, so no field survives from an earlier
                ' call.
                pItemCode.arryOfChkItemCode(CInt(idx)).initialize()
                pItemCode.arryOfChkItemCode(CInt(idx)).strItemCode = Mid(gstrctCALNOREX.strItemGr, 1, 20) & CStr(lngFrom + idx).PadLeft(5, "0"c)
            Next
            fInitItemCode = 0
        Catch ex As Exception
            Call sErrLog(gAppName, "fInitItemCode", ex.ToString)
        End Try
    End Function
End Module

' Reads database tables into shared global structures: terminal session data and the packing
' progress for one group or item code. fGetCountry, fGetTitle and fGetEmplName read HTCTRL,
' HTTITLE and PICSUSER for the terminal number in gstrctKDHT. fGetTitle depends on the country
' that fGetCountry leaves there. The recovery functions query PACKCP, and PACKCJ or SECTION in
' some variants, for the key in gstrctCALNOREX.strSearchKey, fill gstrctPPDisp, and call
' fGetKasoLine and fGetCartonType on the first matching row. Every query writes the module list
' tmpStr, so callers restore it from tmpStr_PKCPRE1 after those helpers; the functions with bodies
' return 0 or a negative code and log exceptions through sErrLog instead of rethrowing.
Option Strict Off
Option Explicit On

Imports LabelPrinting.modConst
Imports LabelPrinting.modConstMakeAP

Module modPublic000

    ''' <summary>
    ''' Holds a list of item in-codes with no duplicates; the recovery functions use its count as
    ''' the number of distinct items in a group. It is a Structure, so each recovery function works
    ''' on its own local copy and the list never outlives the call.
    ''' </summary>
    Structure ITEMINCODE_STR
        Dim astrItemInCode() As String
        ''' <summary>
        ''' Number of codes stored, or -1 while the list is empty. After ProcItem("A"),
        ''' ProcItem("B"), ProcItem("A") the array holds A and B and this is 2. The value is copied
        ''' straight into gstrctPPDisp.intNumOfItem, so -1 reaches that field when no code was
        ''' added.
        ''' </summary>
        Dim intIndex As Integer

        ''' <summary>
        ''' Puts the list into its empty state. Both recovery functions that use the structure call
        ''' this before any ProcItem.
        ''' </summary>
        Public Sub initialize()
            astrItemInCode = Nothing
            intIndex = -1
        End Sub

        ''' <summary>
        ''' Adds a code only if it is not already stored. The comparison is the VB string = operator
        ''' on the value as passed; the callers RTrim it first, so trailing spaces do not make two
        ''' codes differ.
        ''' </summary>
        Public Sub ProcItem(ByVal strItemInCode As String)
            Dim i As Integer

            ' The first code creates a one-element array and jumps the count from -1 straight to
            ' 1.
            If intIndex = -1 Then
                ReDim astrItemInCode(0)
                astrItemInCode(0) = strItemInCode
                intIndex = 1
            Else
                ' Linear scan over the stored codes; a match leaves both the array and the count
                ' unchanged.
                For i = 0 To (intIndex - 1)
                    If astrItemInCode(i) = strItemInCode Then
                        Exit Sub
                    End If
                Next i

                ' The array grows by exactly one slot per new code, so its upper bound always
                ' equals the old count and the new code goes there.
                ReDim Preserve astrItemInCode(intIndex)
                astrItemInCode(intIndex) = strItemInCode
                intIndex = intIndex + 1
            End If

        End Sub

    End Structure


    ''' <summary>
    ''' Scratch result list shared by every query in this module. Each function overwrites it, so a
    ''' caller that is iterating tmpStr must restore it after calling any other function here.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Receives the value returned by the latest dbClient.Execute call made here.
    ''' </summary>
    Private affected_rows As Integer
    ''' <summary>
    ''' PACKCP rows read by the recovery functions. fGetKasoLine and fGetCartonType read a first row
    ''' only when this list is non-empty.
    ''' </summary>
    Public tmpStr_PKCPRE1 As List(Of Dictionary(Of String, String))

    ''' <summary>
    ''' Doubles each single quote so that a value can sit inside a quoted SQL literal; for example
    ''' AB'C becomes AB''C. Nothing becomes an empty string, so the concatenations that follow never
    ''' see a null.
    ''' </summary>
    Private Function fSqlStr(ByVal pstrValue As String) As String
        If pstrValue Is Nothing Then
            Return ""
        End If
        Return pstrValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Loads the HTCTRL row for the terminal number in gstrctKDHT.strHdNo and copies section,
    ''' customer, pack type and search key into gstrctKDHT and gstrctKDPL. If the row's country
    ''' formats to "000", or there is no row, the country is set to "001" and written back with an
    ''' UPDATE or an INSERT. Returns 0 on success and -1 if any step throws.
    ''' </summary>
    Function fGetCountry() As Integer
        Dim sSQL As String
        Dim wInt As Integer
        Dim strFlag As String

        Dim sAryKeyName(0) As String
        Dim sAryKeyVal(0) As String
        Dim sLogTime As String

        fGetCountry = -1

        Try

            sSQL = ""
            ' The only filter is the terminal number, and only the first returned row is used.
            sSQL = "HTNumber = '" & fSqlStr(gstrctKDHT.strHdNo) & "'"

            tmpStr = dbClient.Query("SELECT * FROM HTCTRL WHERE " & sSQL)
            Dim aRowTmp As New Dictionary(Of String, String)

            Dim strCountry As String = ""
            Dim strEmplCode As String = ""
            Dim strSectionID As String = ""
            Dim strSection As String = ""
            Dim strCstmid As String = ""
            Dim strCstmCode As String = ""
            Dim strPackType As String = ""
            Dim strS6030 As String = ""
            Dim strSearchKey As String = ""
            Dim strUserNo As String

            ' Each column is copied only if the row dictionary has it; otherwise the variable
            ' keeps its empty-string default.
            If tmpStr.Count > 0 Then
                aRowTmp = tmpStr(0)
                Dim rValue As String = Nothing
                If (aRowTmp.TryGetValue("Country", rValue)) Then
                    strCountry = RTrim(rValue)
                    Console.WriteLine("RESULT: {0}", rValue)
                End If
                ' strEmplCode
                If (aRowTmp.TryGetValue("EmplCode", rValue)) Then
                    strEmplCode = RTrim(rValue)
                    Console.WriteLine("RESULT: {0}", rValue)
                End If
                ' strSectionID
                If (aRowTmp.TryGetValue("SectionID", rValue)) Then
                    strSectionID = RTrim(rValue)
                    Console.WriteLine("RESULT: {0}", rValue)
                End If
                ' strSection
                If (aRowTmp.TryGetValue("Section", rValue)) Then
                    strSection = RTrim(rValue)
                    Console.WriteLine("RESULT: {0}", rValue)
                End If

                ' strCstmid
                If (aRowTmp.TryGetValue("Cstmid", rValue)) Then
                    strCstmid = RTrim(rValue)
                    Console.WriteLine("RESULT: {0}", rValue)
                End If
                ' strCstmCode
                If (aRowTmp.TryGetValue("CstmCode", rValue)) Then
                    strCstmCode = RTrim(rValue)
                    Console.WriteLine("RESULT: {0}", rValue)
                End If
                ' strPackType
                If (aRowTmp.TryGetValue("PackType", rValue)) Then
                    strPackType = RTrim(rValue)
                    Console.WriteLine("RESULT: {0}", rValue)
                End If
                ' strS6030
                If (aRowTmp.TryGetValue("S6030", rValue)) Then
                    strS6030 = RTrim(rValue)
                    Console.WriteLine("RESULT: {0}", rValue)
                End If

                ' strSearchKey
                If aRowTmp.TryGetValue("SearchKey", rValue) Then
                    strSearchKey = RTrim(rValue)
                    Console.WriteLine("RESULT: {0}", rValue)
                End If

                ' The stored country passes through fstrZeroput with width 3, and the result
                ' decides which branch follows. The employee code is kept aside because it is
                ' stored only on the branch that keeps the country.
                sLogTime = fstrZeroput(3, strCountry)
                strUserNo = strEmplCode

                ' The section and customer fields are copied before the country branch, so they
                ' are set whether or not the country is rewritten afterwards.
                gstrctKDHT.strSectionID = strSectionID
                gstrctKDHT.strSection = strSection

                gstrctKDHT.strCstmid = strCstmid
                gstrctKDHT.strCstmCode = strCstmCode
                gstrctKDHT.strPackType = strPackType
                gstrctKDHT.strS6030 = strS6030
                gstrctKDPL.strSectionID = RTrim(strSectionID)
                gstrctKDPL.strSection = RTrim(strSection)
                gstrctKDPL.strSearchKey = RTrim(strSearchKey)

                ' WHERE = HTCTRLのCountry値はSpace か Not Spaceか
                ' Space の場合 WHERE は Insertの変数に代入
                If sLogTime <> "000" Then
                    ' A usable country and the user number go into gstrctKDHT, and the method
                    ' returns without touching the database.
                    gstrctKDHT.strCountry = sLogTime
                    gstrctKDHT.strUserNo = strUserNo

                    fGetCountry = 0
                    Exit Function
                ElseIf sLogTime = "000" Then

                    ' Flag "0" means a row exists and only its Country column needs updating.
                    sLogTime = "001"
                    strFlag = "0"
                End If
            Else
                ' Flag "1" means the terminal has no HTCTRL row at all, so one is inserted. In
                ' that case the section and customer fields of gstrctKDHT and gstrctKDPL are not
                ' written here.
                sLogTime = "001"
                strFlag = "1"
            End If

            '''''''''''''''''''''''''''''''''''''
            '   HTCTRL.Country = Spaceの場合
            gstrctKDHT.strCountry = "001"
            ' gstrctKDHT.strCountry is already "001" for both cases, so the UPDATE and the INSERT
            ' write the same country value.
            Select Case strFlag
                Case "0"
                    sAryKeyName(0) = "HTNumber"
                    sAryKeyVal(0) = gstrctKDHT.strHdNo

                    sSQL = ""
                    sSQL = sAryKeyName(0) & " = '" & fSqlStr(sAryKeyVal(0)) & "'"

                    'UPDATE SQL
                    Dim mes As String = "UPDATE HTCTRL SET Country='" & fSqlStr(gstrctKDHT.strCountry) & "' WHERE " & sSQL

                    ' Updates by terminal number; the value Execute returns is not checked, so the
                    ' result is 0 whatever row count it reports.
                    affected_rows = dbClient.Execute(mes)
                Case "1"
                    'INSERT SQL
                    Dim mes As String = "INSERT INTO HTCTRL (HTNumber,Country) " & _
                     "VALUES ('" & _
                      fSqlStr(gstrctKDHT.strHdNo) & "','" & _
                      fSqlStr(gstrctKDHT.strCountry) & "')"

                    ' The INSERT writes only HTNumber and Country; any other HTCTRL columns are
                    ' left to the database defaults.
                    affected_rows = dbClient.Execute(mes)
            End Select

            ' Reached only through the "000" or no-row path; the path that keeps the country
            ' already returned 0 earlier.
            fGetCountry = 0

        Catch ex As Exception
            ' Exceptions are logged, not rethrown, so the caller sees only the -1 set at the
            ' start.
            sErrLog(gAppName, "fGetCountry", ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Looks up the screen title for the current country and program ID, then records the program
    ''' ID as ExeName on the terminal's HTCTRL row. gstrctKDHT.strCountry must already be set,
    ''' normally by fGetCountry. Returns 0 on success, -2 when HTTITLE has no matching row, and -1
    ''' on an exception.
    ''' </summary>
    Function fGetTitle() As Integer

        Dim sSQL As String
        Dim sAryKeyName(0) As String
        Dim sAryKeyVal(0) As String

        Dim wInt As Integer
        Dim wstrTitle As String

        fGetTitle = -1
        Try
            sSQL = ""
            ' Both keys are read from gstrctKDHT, so an empty country or program ID simply finds
            ' no row and ends with -2.
            sSQL = "Country = '" & fSqlStr(gstrctKDHT.strCountry) & "'"
            sSQL = sSQL & " and PrgID = '" & fSqlStr(gstrctKDHT.strPrgID) & "'"
            tmpStr = dbClient.Query("SELECT * FROM HTTITLE WHERE " & sSQL)


            Dim aRowTmp As New Dictionary(Of String, String)
            Dim strTitle As String = ""
            If tmpStr.Count > 0 Then
                aRowTmp = tmpStr(0)
                Dim rValue As String = Nothing
                If aRowTmp.TryGetValue("Title", rValue) Then
                    strTitle = RTrim(rValue)
                End If
                gstrctKDHT.strTitle = strTitle
            Else
                ' When no title is found the method returns before the ExeName update, so HTCTRL
                ' is left unchanged.
                fGetTitle = -2
                Exit Function
            End If

            sAryKeyName(0) = "HTNumber"
            sAryKeyVal(0) = gstrctKDHT.strHdNo
            sSQL = ""
            sSQL = sAryKeyName(0) & " = '" & fSqlStr(sAryKeyVal(0)) & "'"
            ' Runs only after a title was found, which keeps ExeName from being set to a program
            ' that has no title for this country.
            affected_rows = dbClient.Execute("UPDATE HTCTRL SET ExeName='" & _
                                                             fSqlStr(gstrctKDHT.strPrgID) & "' WHERE " & sSQL)


            fGetTitle = 0

        Catch ex As Exception
            sErrLog(gAppName, "fGetTitle", ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Reads the employee name for a user number from PICSUSER into gstrctKDHT.strUserName. Returns
    ''' 0 when a row exists (even if its name column is missing, which leaves an empty name), -2
    ''' when there is no row, and -1 on an exception.
    ''' </summary>
    Public Function fGetEmplName(ByVal pstrUserNo As String) As Integer
        Dim sSQL As String
        Dim wInt As Integer

        fGetEmplName = -1

        Try
            sSQL = ""
            sSQL = "EmplCode = '" & fSqlStr(pstrUserNo) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & sSQL)

            Dim aRowTmp As New Dictionary(Of String, String)
            Dim strEmplName As String = ""

            If tmpStr.Count > 0 Then
                aRowTmp = tmpStr(0)
                Dim rValue As String = Nothing
                If aRowTmp.TryGetValue("EmplName", rValue) Then
                    strEmplName = RTrim(rValue)
                End If
                gstrctKDHT.strUserName = strEmplName
            Else
                ' With no matching user, strUserName keeps whatever it held before.
                fGetEmplName = -2
                Exit Function
            End If


            fGetEmplName = 0
        Catch ex As Exception
            sErrLog(gAppName, "fGetEmplName", ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds packing progress for the group in gstrctCALNOREX.strSearchKey. PACKCP rows give the
    ''' packages, PACKCJ rows add packages counted as scanned, and then the section name is read.
    ''' Returns 0 only when every step succeeds, otherwise -1.
    ''' </summary>
    Function fMakeRecovery() As Integer
        ' strAry1 holds the PACKCP column names and strAry2 the values they must equal; both
        ' queries in this method use the pair.
        Dim strAry1(6), strAry2(6) As String
        Dim sSQL As String
        Dim itemincode_ns As ITEMINCODE_STR
        Dim strKasoLine As String
        Dim retCode As Integer
        Dim strAryKey11(2), strAryKey22(2) As String

        fMakeRecovery = -1
        ' Starts an empty distinct-code list, which collects in-codes from both the PACKCP and the
        ' PACKCJ passes.
        itemincode_ns.initialize()

        Try
            strAry1(0) = "ItemGr"
            strAry1(1) = "ItemCode"
            strAry1(2) = "SortLctn1"
            strAry1(3) = "SortLctn2"
            strAry1(4) = "SortLctn3"
            strAry1(5) = "ItemInCode"
            strAry1(6) = "TempSerial"

            ' Only the group column carries the search key. The other six keys are fixed runs of
            ' spaces (30, 5, 5, 5, 30 and 6 long), so the query matches rows whose item,
            ' sort-location, in-code and serial columns hold those blank values.
            strAry2(0) = gstrctCALNOREX.strSearchKey
            strAry2(1) = Space(30)
            strAry2(2) = Space(5)
            strAry2(3) = Space(5)
            strAry2(4) = Space(5)
            strAry2(5) = Space(30)
            strAry2(6) = Space(6)

            sSQL = ""
            sSQL = strAry1(0) & " = '" & fSqlStr(strAry2(0)) & "'"
            sSQL = sSQL & " and " & strAry1(1) & " = '" & fSqlStr(strAry2(1)) & "'"
            sSQL = sSQL & " and " & strAry1(2) & " = '" & fSqlStr(strAry2(2)) & "'"
            sSQL = sSQL & " and " & strAry1(3) & " = '" & fSqlStr(strAry2(3)) & "'"
            sSQL = sSQL & " and " & strAry1(4) & " = '" & fSqlStr(strAry2(4)) & "'"
            sSQL = sSQL & " and " & strAry1(5) & " = '" & fSqlStr(strAry2(5)) & "'"
            sSQL = sSQL & " and " & strAry1(6) & " = '" & fSqlStr(strAry2(6)) & "'"

            ' The result list becomes both tmpStr and tmpStr_PKCPRE1; the two names point to the
            ' same list object, so fGetKasoLine and fGetCartonType can read its first row.
            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & sSQL)
            tmpStr_PKCPRE1 = tmpStr

            Dim aRowTmp As New Dictionary(Of String, String)
            Dim strItemGr As String = ""
            Dim strWKSumDate As String = ""
            Dim strPackNo As String = ""
            Dim strCenterCode As String = ""
            Dim strBhk As String = ""
            Dim strItemCode As String = ""
            Dim strStockLctn As String = ""
            Dim strItemInCode As String = ""
            Dim strsBunkatuJ As String = ""

            Dim intIndex As Integer = 0
            Dim bFirstTime As Boolean = False

            ' Rows are handled in the order the query returns them; the loop ends at a group
            ' mismatch or after the last row.
            If tmpStr.Count > 0 Then
                While True
                    aRowTmp = tmpStr(intIndex)


                    Dim rValue As String = Nothing
                    If aRowTmp.TryGetValue("ItemGr", rValue) Then
                        strItemGr = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("WKSumDate", rValue) Then
                        strWKSumDate = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("PackNo", rValue) Then
                        strPackNo = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("CenterCode", rValue) Then
                        strCenterCode = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("Bhk", rValue) Then
                        strBhk = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("ItemCode", rValue) Then
                        strItemCode = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("StockLctn", rValue) Then
                        strStockLctn = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("ItemInCode", rValue) Then
                        strItemInCode = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("sBunkatuJ", rValue) Then
                        strsBunkatuJ = RTrim(rValue)
                    End If

                    If aRowTmp.TryGetValue("PackNo", rValue) Then
                        strPackNo = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("PackNo", rValue) Then
                        strPackNo = RTrim(rValue)
                    End If


                    ' The group is compared after RTrim, against the search key as stored in
                    ' gstrctCALNOREX.
                    If strAry2(0) = RTrim(strItemGr) Then
                        If bFirstTime = False Then

                            ' Only the first matching row sets the header fields and runs the line
                            ' and carton lookups; later rows only add packages.
                            gstrctAlratraCase.YYYYMMDD = RTrim(strWKSumDate)

                            gstrctCALNOREX.strItemGr = RTrim(strItemGr)
                            ' ItemGr layout by position: 1-13 Alratra (1-7 Msc, 8-10 PNT, 11-13 TRM),
                            ' 14-20 case number, 21-25 first carton, 26-30 last carton. The
                            ' current carton starts at the first one. Mid returns a short or empty
                            ' part past the end instead of throwing.
                            gstrctPPDisp.strAlratra = Mid(RTrim(strItemGr), 1, 13)
                            gstrctPPDisp.strMsc = Mid(RTrim(strItemGr), 1, 7)
                            gstrctPPDisp.strPNT = Mid(RTrim(strItemGr), 8, 3)
                            gstrctPPDisp.strTRM = Mid(RTrim(strItemGr), 11, 3)
                            gstrctPPDisp.strCaseNo = Mid(RTrim(strItemGr), 14, 7)
                            gstrctPPDisp.strCrtnFrom = Mid(RTrim(strItemGr), 21, 5)
                            gstrctPPDisp.strCrtnTo = Mid(RTrim(strItemGr), 26, 5)
                            gstrctPPDisp.strCrtnNo = Mid(RTrim(strItemGr), 21, 5)
                            gstrctPPDisp.strSeq = RTrim(strPackNo)
                            ' Number of cartons in the range, counted inclusively. With positions
                            ' 21-25 = "00003" and 26-30 = "00007", 7 - 3 + 1 = 5. If either part
                            ' is empty or not numeric, CLng throws; the exception is caught,
                            ' logged, and the method returns -1.
                            gstrctPPDisp.intNumOfCase = CInt(CLng(gstrctPPDisp.strCrtnTo) - CLng(gstrctPPDisp.strCrtnFrom) + 1)
                            gstrctCALNOREX.strCenterCode = RTrim(strCenterCode)
                            gstrctCALNOREX.strBhk = RTrim(strBhk)

                            ' retCode starts at 0 because it is an uninitialised local Integer, so
                            ' the line lookup always runs and the carton lookup runs only if the
                            ' line lookup succeeded.
                            If retCode = 0 Then
                                retCode = fGetKasoLine("PKCPRE1", strKasoLine)
                            End If
                            ' The line is copied out before fGetCartonType reuses strKasoLine for
                            ' the carton type. If PLAN had no row, strKasoLine is still unassigned
                            ' and strLine receives Nothing.
                            gstrctPPDisp.strLine = strKasoLine
                            If retCode = 0 Then
                                retCode = fGetCartonType("PKCPRE1", strKasoLine)
                            End If
                            ' Both helpers replaced tmpStr with PLAN and SPM results. Pointing it
                            ' back at the PACKCP list lets the loop go on indexing the right rows;
                            ' this happens before the failure check, so it runs on both paths.
                            tmpStr = tmpStr_PKCPRE1
                            If retCode = 0 Then
                                gstrctPPDisp.strCrtnType = strKasoLine

                            End If
                            ' A failed line or carton lookup aborts the whole recovery with -1 and
                            ' skips the PACKCJ and SECTION steps.
                            If retCode <> 0 Then
                                Exit Function
                            End If

                        End If
                        ' Each matching PACKCP row counts as one package. The counters are only
                        ' incremented here, never reset, so they add to whatever gstrctPPDisp held
                        ' before the call.
                        gstrctPPDisp.strItemCode = RTrim(strItemCode)
                        gstrctPPDisp.intNumOfPkg = gstrctPPDisp.intNumOfPkg + 1
                        ' The detail key is positions 21-25 of the item code followed by the stock
                        ' location and the in-code. If the item code is only 20 characters long,
                        ' Mid returns an empty string and the key starts with the stock location.
                        gstrctPPDisp.fSetQty(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), RTrim(strsBunkatuJ), 0)
                        gstrctPPDisp.fSetPkg(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), 1, 0)

                        ' Duplicate in-codes across rows are counted once, which gives the
                        ' distinct-item total set after both passes.
                        itemincode_ns.ProcItem(RTrim(strItemInCode))

                        bFirstTime = True
                    Else
                        ' A row from another group ends the scan once matches have been seen; if
                        ' the very first row does not match, the method returns -1 without reading
                        ' PACKCJ.
                        If bFirstTime Then
                            Exit While
                        Else
                            Exit Function
                        End If
                    End If

                    ' The index is compared with the count after each increment, so a list of N
                    ' rows is read at indexes 0 to N-1.
                    intIndex += 1
                    If tmpStr.Count = intIndex Then
                        Exit While
                    End If
                End While
            Else
                ' No PACKCP rows for the group means nothing to recover, and the result is -1.
                Exit Function
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            sSQL = ""
            sSQL = strAry1(0) & " = '" & fSqlStr(strAry2(0)) & "'"
            sSQL = sSQL & " and " & strAry1(1) & " = '" & fSqlStr(strAry2(1)) & "'"
            sSQL = sSQL & " and " & strAry1(2) & " = '" & fSqlStr(strAry2(2)) & "'"
            sSQL = sSQL & " and " & strAry1(3) & " = '" & fSqlStr(strAry2(3)) & "'"
            sSQL = sSQL & " and " & strAry1(4) & " = '" & fSqlStr(strAry2(4)) & "'"
            sSQL = sSQL & " and " & strAry1(5) & " = '" & fSqlStr(strAry2(5)) & "'"
            sSQL = sSQL & " and " & strAry1(6) & " = '" & fSqlStr(strAry2(6)) & "'"

            ' Same seven-column key as the PACKCP query, applied to PACKCJ.
            tmpStr = dbClient.Query("SELECT * FROM PACKCJ WHERE " & sSQL)
            intIndex = 0

            ' When PACKCJ has no rows the method returns -1 at once, leaving intNumOfItem and the
            ' section name unset even though the PACKCP data is already loaded.
            If tmpStr.Count = 0 Then
                Exit Function
            Else
                While True
                    aRowTmp = tmpStr(intIndex)

                    Dim rValue As String = Nothing
                    If aRowTmp.TryGetValue("ItemGr", rValue) Then
                        strItemGr = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("WKSumDate", rValue) Then
                        strWKSumDate = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("PackNo", rValue) Then
                        strPackNo = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("CenterCode", rValue) Then
                        strCenterCode = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("Bhk", rValue) Then
                        strBhk = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("ItemCode", rValue) Then
                        strItemCode = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("StockLctn", rValue) Then
                        strStockLctn = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("ItemInCode", rValue) Then
                        strItemInCode = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("sBunkatuJ", rValue) Then
                        strsBunkatuJ = RTrim(rValue)
                    End If

                    If aRowTmp.TryGetValue("PackNo", rValue) Then
                        strPackNo = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("PackNo", rValue) Then
                        strPackNo = RTrim(rValue)
                    End If

                    ' Unlike the PACKCP pass, a mismatch here just stops the loop, and the method
                    ' goes on to the section lookup.
                    If (strAry2(0) = RTrim(strItemGr)) Then

                        ' Each PACKCJ row is added once as a package (mode 0) and once as scanned
                        ' (mode 1), with the same key that the PACKCP pass uses.
                        gstrctPPDisp.strItemCode = RTrim(strItemCode)
                        gstrctPPDisp.intNumOfPkg = gstrctPPDisp.intNumOfPkg + 1
                        gstrctPPDisp.fSetQty(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), RTrim(strsBunkatuJ), 0)
                        gstrctPPDisp.fSetPkg(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), 1, 0)

                        gstrctPPDisp.intNumOfScanned = gstrctPPDisp.intNumOfScanned + 1
                        gstrctPPDisp.fSetQty(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), RTrim(strsBunkatuJ), 1)
                        gstrctPPDisp.fSetPkg(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), 1, 1)

                        ' A scanned row clears the part-display lock flag.
                        gstrctPPDispPart.bLocked = False
                        itemincode_ns.ProcItem(RTrim(strItemInCode))

                        If bFirstTime = False Then
                            gstrctCALNOREX.strItemGr = RTrim(strItemGr)
                            gstrctCALNOREX.strCenterCode = RTrim(strCenterCode)

                            gstrctCALNOREX.strBhk = RTrim(strBhk)
                            gstrctPPDisp.strAlratra = Mid(RTrim(strItemGr), 1, 13)
                            gstrctPPDisp.strMsc = Mid(RTrim(strItemGr), 1, 7)
                            gstrctPPDisp.strPNT = Mid(RTrim(strItemGr), 8, 3)
                            gstrctPPDisp.strTRM = Mid(RTrim(strItemGr), 11, 3)
                            gstrctPPDisp.strCaseNo = Mid(RTrim(strItemGr), 14, 7)
                            gstrctPPDisp.strCrtnFrom = Mid(RTrim(strItemGr), 21, 5)
                            gstrctPPDisp.strCrtnTo = Mid(RTrim(strItemGr), 26, 5)
                            gstrctPPDisp.strCrtnNo = Mid(RTrim(strItemGr), 21, 5)
                            gstrctPPDisp.intNumOfCase = CInt(CLng(gstrctPPDisp.strCrtnTo) - CLng(gstrctPPDisp.strCrtnFrom) + 1)
                            gstrctPPDisp.strSeq = RTrim(strPackNo)

                        End If
                    Else
                        Exit While
                    End If

                    intIndex += 1
                    If tmpStr.Count = intIndex Then
                        Exit While
                    End If
                End While
            End If
            ' The distinct in-code count from both passes; it is at least 1 here because the
            ' PACKCP pass needed at least one match to get this far.
            gstrctPPDisp.intNumOfItem = itemincode_ns.intIndex

            'SectionテーブルからArea,項目を取得
            strAryKey11(0) = "CenterCode"
            strAryKey11(1) = "SectionID"
            strAryKey11(2) = "Section"

            ' strCenterCode comes from the PACKCP row above. strSectionID and strSection must
            ' already be set in gstrctCALNOREX before the call.
            strAryKey22(0) = gstrctCALNOREX.strCenterCode
            strAryKey22(1) = gstrctCALNOREX.strSectionID
            strAryKey22(2) = gstrctCALNOREX.strSection

            sSQL = ""
            ' All three SECTION keys must match, so a center code, section ID or section that
            ' differs from the stored values leaves the name unresolved.
            sSQL = strAryKey11(0) & " = '" & fSqlStr(strAryKey22(0)) & "'"
            sSQL = sSQL & " and " & strAryKey11(1) & " = '" & fSqlStr(strAryKey22(1)) & "'"
            sSQL = sSQL & " and " & strAryKey11(2) & " = '" & fSqlStr(strAryKey22(2)) & "'"


            tmpStr = dbClient.Query("SELECT * FROM SECTION WHERE " & sSQL)
            aRowTmp = New Dictionary(Of String, String)
            Dim strSectionName As String = ""

            If tmpStr.Count > 0 Then
                aRowTmp = tmpStr(0)
                Dim rValue As String = Nothing

                If aRowTmp.TryGetValue("SectionName", rValue) Then
                    strSectionName = RTrim(rValue)
                End If
                gstrctCALNOREX.strSectionName = RTrim(strSectionName)
            Else
                ' With no SECTION row the name becomes a single space and the method returns -1,
                ' although the package data stays loaded.
                gstrctCALNOREX.strSectionName = " "
                Exit Function
            End If

            ' 0 is reached only after PACKCP, both helper lookups, PACKCJ and SECTION have all
            ' produced rows.
            fMakeRecovery = 0

        Catch ex As Exception
            ' Exceptions are logged and the -1 set at the start is returned; gstrctPPDisp may
            ' already hold partial counts.
            sErrLog(gAppName, "fMakeRecovery", ex.ToString)
        End Try

    End Function

    Function fMakeRecovery2() As Integer
    End Function

    Function fMakeRecovery4Ohmono() As Integer
    End Function

    ''' <summary>
    ''' Rebuilds progress for one item code from PACKCP alone. A PickFlag of 0 or 1 counts a row as
    ''' a package only, and 3 counts it as both package and scanned. Line and carton type come from
    ''' the first matching row, and the distinct in-code count goes into intNumOfItem. Returns 0 on
    ''' success and -1 on a failed lookup, a first-row mismatch or an exception.
    ''' </summary>
    Function fMakeRecovery4Ohmono2() As Integer

        Dim strAry1(2), strAry2(2) As String
        Dim sSQL As String
        Dim itemincode_ns As ITEMINCODE_STR
        Dim strKasoLine As String
        Dim retCode As Integer
        Dim bFirstTime As Boolean

        fMakeRecovery4Ohmono2 = -1
        itemincode_ns.initialize()
        Try
            ' The search key is matched against ItemCode here, with in-code and plan serial fixed
            ' to 30 and 6 spaces.
            strAry1(0) = "ItemCode"
            strAry1(1) = "ItemInCode"
            strAry1(2) = "PlanSerial"

            strAry2(0) = gstrctCALNOREX.strSearchKey
            strAry2(1) = Space(30)
            strAry2(2) = Space(6)

            sSQL = ""
            sSQL = strAry1(0) & " = '" & fSqlStr(strAry2(0)) & "'"
            sSQL = sSQL & " and " & strAry1(1) & " = '" & fSqlStr(strAry2(1)) & "'"
            sSQL = sSQL & " and " & strAry1(2) & " = '" & fSqlStr(strAry2(2)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & sSQL)
            ' Shares the PACKCP list with the helpers, as in fMakeRecovery.
            tmpStr_PKCPRE1 = tmpStr

            Dim aRowTmp As New Dictionary(Of String, String)
            Dim strItemCode As String = ""
            Dim strItemGr As String = ""
            Dim wstrPackNo As String = ""
            Dim strCenterCode As String = ""
            Dim strBhk As String = ""
            Dim strPickFlag As String = ""
            Dim strItemInCode As String = ""
            Dim strStockLctn As String = ""
            Dim strsBunkatuJ As String = ""
            Dim intIndex As Integer = 0

            If tmpStr.Count > 0 Then
                While True
                    aRowTmp = tmpStr(intIndex)

                    Dim rValue As String = Nothing
                    If aRowTmp.TryGetValue("ItemCode", rValue) Then
                        strItemCode = RTrim(rValue)
                    End If

                    If aRowTmp.TryGetValue("ItemGr", rValue) Then
                        strItemGr = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("PackNo", rValue) Then
                        wstrPackNo = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("CenterCode", rValue) Then
                        strCenterCode = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("Bhk", rValue) Then
                        strBhk = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("PickFlag", rValue) Then
                        strPickFlag = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("ItemInCode", rValue) Then
                        strItemInCode = RTrim(rValue)
                    End If
                    If aRowTmp.TryGetValue("StockLctn", rValue) Then
                        strStockLctn = RTrim(rValue)
                    End If
                    ' This variant reads the split quantity from the BunkatuJ column.
                    If aRowTmp.TryGetValue("BunkatuJ", rValue) Then
                        strsBunkatuJ = RTrim(rValue)
                    End If

                    ' Rows are matched on item code rather than on group.
                    If (strAry2(0) = RTrim(strItemCode)) Then
                        ' The header comes from the group in this row, using the same position
                        ' layout as in fMakeRecovery; strCrtnNo and gstrctAlratraCase.YYYYMMDD are
                        ' left untouched.
                        If bFirstTime = False Then
                            gstrctCALNOREX.strItemGr = RTrim(strItemGr)

                            gstrctPPDisp.strAlratra = Mid(RTrim(strItemGr), 1, 13)
                            gstrctPPDisp.strMsc = Mid(RTrim(strItemGr), 1, 7)
                            gstrctPPDisp.strPNT = Mid(RTrim(strItemGr), 8, 3)
                            gstrctPPDisp.strTRM = Mid(RTrim(strItemGr), 11, 3)
                            gstrctPPDisp.strCaseNo = Mid(RTrim(strItemGr), 14, 7)
                            gstrctPPDisp.strCrtnFrom = Mid(RTrim(strItemGr), 21, 5)
                            gstrctPPDisp.strCrtnTo = Mid(RTrim(strItemGr), 26, 5)
                            gstrctPPDisp.strSeq = RTrim(wstrPackNo)

                            gstrctPPDisp.intNumOfCase = CInt(CLng(gstrctPPDisp.strCrtnTo) - CLng(gstrctPPDisp.strCrtnFrom) + 1)
                            gstrctCALNOREX.strCenterCode = RTrim(strCenterCode)
                            gstrctCALNOREX.strBhk = RTrim(strBhk)

                            If retCode = 0 Then
                                retCode = fGetKasoLine("PKCPRE1", strKasoLine)
                            End If

                            gstrctPPDisp.strLine = strKasoLine

                            If retCode = 0 Then
                                retCode = fGetCartonType("PKCPRE1", strKasoLine)
                            End If
                            ' Restores tmpStr to the PACKCP list after the helpers replaced it, so
                            ' the loop keeps reading PACKCP rows.
                            tmpStr = tmpStr_PKCPRE1

                            If retCode = 0 Then
                                gstrctPPDisp.strCrtnType = strKasoLine

                            End If
                            If retCode <> 0 Then
                                Exit Function
                            End If
                            ' bFirstTime is set only after both lookups succeed, so a failure
                            ' exits before any row is counted.
                            bFirstTime = True
                        End If

                        ' PickFlag 0 or 1 records the row as planned only. Any PickFlag other than
                        ' 0, 1 or 3 adds nothing, not even to the distinct in-code list.
                        If ("0" = RTrim(strPickFlag)) Or ("1" = RTrim(strPickFlag)) Then

                            gstrctPPDisp.strItemCode = RTrim(strItemCode)
                            gstrctPPDisp.intNumOfPkg = gstrctPPDisp.intNumOfPkg + 1

                            gstrctPPDisp.fSetQty(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), RTrim(strsBunkatuJ), 0)
                            gstrctPPDisp.fSetPkg(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), 1, 0)
                            itemincode_ns.ProcItem(RTrim(strItemInCode))
                        ElseIf "3" = RTrim(strPickFlag) Then

                            ' PickFlag 3 records the row as both a package and a scanned package,
                            ' and clears the part-display lock.
                            gstrctPPDisp.strItemCode = RTrim(strItemCode)
                            gstrctPPDisp.intNumOfPkg = gstrctPPDisp.intNumOfPkg + 1

                            gstrctPPDisp.fSetQty(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), RTrim(strsBunkatuJ), 0)
                            gstrctPPDisp.fSetPkg(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), 1, 0)

                            gstrctPPDisp.intNumOfScanned = gstrctPPDisp.intNumOfScanned + 1
                            gstrctPPDisp.fSetQty(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), RTrim(strsBunkatuJ), 1)
                            gstrctPPDisp.fSetPkg(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), 1, 1)

                            gstrctPPDispPart.bLocked = False
                            itemincode_ns.ProcItem(RTrim(strItemInCode))
                        End If

                    Else
                        ' A row for another item code stops the scan after a match; if the first
                        ' row differs, the method returns -1.
                        If bFirstTime Then
                            Exit While
                        Else
                            Exit Function
                        End If
                    End If

                    intIndex += 1
                    If tmpStr.Count = intIndex Then
                        Exit While
                    End If
                End While
            End If
            ' If PACKCP returned no rows, the loop is skipped, intNumOfItem receives -1 from the
            ' empty list, and the method still returns 0.
            gstrctPPDisp.intNumOfItem = itemincode_ns.intIndex
            fMakeRecovery4Ohmono2 = 0

        Catch ex As Exception
            sErrLog(gAppName, "fMakeRecovery4Ohmono2", ex.ToString)
        End Try

    End Function

    '   fMakeRecovery 納品書検収の時
    Function fMakeRecovery4Deliv() As Integer
        ' Rebuilds progress for a group from PACKCP using the planned and received quantities
        ' (PackQtyP, PackQtyJ) instead of package counts, then reads the section name. Unlike
        ' fMakeRecovery it fetches no carton type and keeps no distinct in-code list. Returns 0 on
        ' success and -1 on an empty result, a failed line lookup, a missing SECTION row or an
        ' exception.
        Dim sSQL As String

        Dim strKeyCP1 As String     ' PKCPRE1 ファイル
        Dim strKeySec1 As String    ' SECTIONファイル

        Dim swBF02 As Boolean

        Dim strKasoLine As String
        Dim retCode As Integer
        Dim strAryKey1(6) As String, strAryKey2(6) As String
        Dim strAryKey11(2) As String, strAryKey22(2) As String


        fMakeRecovery4Deliv = -1
        retCode = -1

        swBF02 = False

        strKeyCP1 = "KEYCP1"
        strKeySec1 = "KEYSEC1"
        fMakeRecovery4Deliv = -1

        ' Same seven-column PACKCP key as fMakeRecovery: the group equals the search key and the
        ' other columns are fixed runs of spaces.
        strAryKey1(0) = "ItemGr"
        strAryKey1(1) = "ItemCode"
        strAryKey1(2) = "SortLctn1"
        strAryKey1(3) = "SortLctn2"
        strAryKey1(4) = "SortLctn3"
        strAryKey1(5) = "ItemInCode"
        strAryKey1(6) = "TempSerial"

        strAryKey2(0) = gstrctCALNOREX.strSearchKey
        strAryKey2(1) = Space(30)
        strAryKey2(2) = Space(5)
        strAryKey2(3) = Space(5)
        strAryKey2(4) = Space(5)
        strAryKey2(5) = Space(30)
        strAryKey2(6) = Space(6)

        Try
            sSQL = ""
            sSQL = strAryKey1(0) & " = '" & fSqlStr(strAryKey2(0)) & "'"
            sSQL = sSQL & " and " & strAryKey1(1) & " = '" & fSqlStr(strAryKey2(1)) & "'"
            sSQL = sSQL & " and " & strAryKey1(2) & " = '" & fSqlStr(strAryKey2(2)) & "'"
            sSQL = sSQL & " and " & strAryKey1(3) & " = '" & fSqlStr(strAryKey2(3)) & "'"
            sSQL = sSQL & " and " & strAryKey1(4) & " = '" & fSqlStr(strAryKey2(4)) & "'"
            sSQL = sSQL & " and " & strAryKey1(5) & " = '" & fSqlStr(strAryKey2(5)) & "'"
            sSQL = sSQL & " and " & strAryKey1(6) & " = '" & fSqlStr(strAryKey2(6)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & sSQL)
            ' Shared with fGetKasoLine, which reads the first row through tmpStr while this list
            ' is current.
            tmpStr_PKCPRE1 = tmpStr

            Dim aRowTmp As New Dictionary(Of String, String)
            Dim strItemGr As String = ""
            Dim strWKSumDate As String = ""
            Dim strPackNo As String = ""
            Dim strCenterCode As String = ""
            Dim strBhk As String = ""
            Dim strItemCode As String = ""
            Dim strStockLctn As String = ""
            Dim strItemInCode As String = ""
            Dim strsBunkatuJ As String = ""
            Dim strPackQtyP As String = ""
            Dim strPackQtyJ As String = ""
            Dim strSortLctn3 As String = ""
            Dim strItemInID As String = ""

            Dim intIndex As Integer = 0

            If tmpStr.Count > 0 Then
                While True
                    aRowTmp = tmpStr(intIndex)
                    Dim rValue As String = Nothing
                    ' strItemGr
                    If aRowTmp.TryGetValue("ItemGr", rValue) Then
                        strItemGr = RTrim(rValue)
                    End If
                    ' strWKSumDate
                    If aRowTmp.TryGetValue("WKSumDate", rValue) Then
                        strWKSumDate = RTrim(rValue)
                    End If
                    ' strPackNo
                    If aRowTmp.TryGetValue("PackNo", rValue) Then
                        strPackNo = RTrim(rValue)
                    End If
                    ' strCenterCode
                    If aRowTmp.TryGetValue("CenterCode", rValue) Then
                        strCenterCode = RTrim(rValue)
                    End If
                    ' strItemInID
                    If aRowTmp.TryGetValue("ItemInID", rValue) Then
                        strItemInID = RTrim(rValue)
                    End If
                    ' strBhk
                    If aRowTmp.TryGetValue("Bhk", rValue) Then
                        strBhk = RTrim(rValue)
                    End If
                    ' strSortLctn3
                    If aRowTmp.TryGetValue("SortLctn3", rValue) Then
                        strSortLctn3 = RTrim(rValue)
                    End If
                    ' strItemCode
                    If aRowTmp.TryGetValue("ItemCode", rValue) Then
                        strItemCode = RTrim(rValue)
                    End If
                    ' strStockLctn
                    If aRowTmp.TryGetValue("StockLctn", rValue) Then
                        strStockLctn = RTrim(rValue)
                    End If
                    ' strItemInCode
                    If aRowTmp.TryGetValue("ItemInCode", rValue) Then
                        strItemInCode = RTrim(rValue)
                    End If
                    ' strsBunkatuJ
                    If aRowTmp.TryGetValue("BunkatuJ", rValue) Then
                        strsBunkatuJ = RTrim(rValue)
                    End If
                    ' strPackQtyP
                    If aRowTmp.TryGetValue("PackQtyP", rValue) Then
                        strPackQtyP = RTrim(rValue)
                    End If
                    ' strPackQtyJ
                    If aRowTmp.TryGetValue("PackQtyJ", rValue) Then
                        strPackQtyJ = RTrim(rValue)
                    End If

                    ' Matching is on the trimmed group; a row from another group ends the method
                    ' immediately.
                    If RTrim(strItemGr) = strAryKey2(0) Then

                        '''''''''''''''''''''''''''''''''''''
                        If swBF02 = False Then
                            ' Header fields use the same group layout as in fMakeRecovery, taken
                            ' only from the first matching row.
                            gstrctAlratraCase.YYYYMMDD = RTrim(strWKSumDate)
                            gstrctCALNOREX.strItemGr = RTrim(strItemGr)
                            gstrctPPDisp.strAlratra = Mid(RTrim(strItemGr), 1, 13)
                            gstrctPPDisp.strMsc = Mid(RTrim(strItemGr), 1, 7)
                            gstrctPPDisp.strPNT = Mid(RTrim(strItemGr), 8, 3)
                            gstrctPPDisp.strTRM = Mid(RTrim(strItemGr), 11, 3)
                            gstrctPPDisp.strCaseNo = Mid(RTrim(strItemGr), 14, 7)
                            gstrctPPDisp.strCrtnFrom = Mid(RTrim(strItemGr), 21, 5)
                            gstrctPPDisp.strCrtnTo = Mid(RTrim(strItemGr), 26, 5)
                            gstrctPPDisp.strCrtnNo = Mid(RTrim(strItemGr), 21, 5)
                            gstrctPPDisp.strSeq = RTrim(strPackNo)

                            gstrctPPDisp.intNumOfCase = CInt(CLng(gstrctPPDisp.strCrtnTo) - CLng(gstrctPPDisp.strCrtnFrom) + 1)
                            gstrctCALNOREX.strCenterCode = RTrim(strCenterCode)
                            gstrctCALNOREX.strBhk = RTrim(strBhk)

                            ' The line lookup must succeed; tmpStr is pointed back at the PACKCP
                            ' list only on success, and on failure the method returns -1 right
                            ' away.
                            If fGetKasoLine(strKeyCP1, strKasoLine) = 0 Then
                                tmpStr = tmpStr_PKCPRE1
                                gstrctPPDisp.strLine = strKasoLine
                            Else
                                Exit Function
                            End If
                        End If
                        gstrctPPDisp.strItemCode = RTrim(strItemCode)
                        gstrctPPDisp.intNumOfPkg = gstrctPPDisp.intNumOfPkg + 1
                        ' Records the planned quantity with mode 2 and the received quantity with
                        ' mode 1 under the same detail key as the other recovery functions.
                        gstrctPPDisp.fSetQty2(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), RTrim(strPackQtyP), 2)
                        gstrctPPDisp.fSetQty2(Mid(RTrim(strItemCode), 21, 5) & RTrim(strStockLctn) & RTrim(strItemInCode), RTrim(strPackQtyJ), 1)
                        swBF02 = True
                        ' The result is set to 0 after each matched row.
                        fMakeRecovery4Deliv = 0
                    Else
                        Exit Function
                    End If
                    intIndex += 1

                    If tmpStr.Count = intIndex Then
                        Exit While
                    End If
                End While
            Else
                ' An empty PACKCP result returns -1 without reading SECTION.
                fMakeRecovery4Deliv = -1
                Exit Function
            End If

            strAryKey11(0) = "CenterCode"
            strAryKey11(1) = "SectionID"
            strAryKey11(2) = "Section"

            strAryKey22(0) = gstrctCALNOREX.strCenterCode
            strAryKey22(1) = gstrctCALNOREX.strSectionID
            strAryKey22(2) = gstrctCALNOREX.strSection

            sSQL = ""
            sSQL = strAryKey11(0) & " = '" & fSqlStr(strAryKey22(0)) & "'"
            sSQL = sSQL & " and " & strAryKey11(1) & " = '" & fSqlStr(strAryKey22(1)) & "'"
            sSQL = sSQL & " and " & strAryKey11(2) & " = '" & fSqlStr(strAryKey22(2)) & "'"
            ' Uses the center code from the first matched row, plus the section ID and section
            ' already held in gstrctCALNOREX.
            tmpStr = dbClient.Query("SELECT * FROM SECTION WHERE " & sSQL)

            aRowTmp = New Dictionary(Of String, String)
            Dim strSectionName As String = ""

            If tmpStr.Count > 0 Then
                aRowTmp = tmpStr(0)

                Dim rValue As String = Nothing
                If aRowTmp.TryGetValue("SectionName", rValue) Then
                    strSectionName = RTrim(rValue)
                End If
                gstrctCALNOREX.strSectionName = RTrim(strSectionName)
            Else
                ' Unlike fMakeRecovery, the section name is left as it was when no SECTION row
                ' exists.
                fMakeRecovery4Deliv = -1
                Exit Function

            End If

            fMakeRecovery4Deliv = 0
        Catch ex As Exception
            sErrLog(gAppName, "fMakeRecovery4Deliv", ex.ToString)
        Finally

        End Try

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '       梱包明細カソローラインを読む
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Function fGetKasoLine(ByVal wstrDBName As String, ByRef pstrKasoLine As String) As Integer

        Dim sItemTbl(10) As String                              ' ｹｰｽ仕分け項目テーブル
        Dim sItemVal(10) As String                              ' ｹｰｽ仕分け項目データー

        Dim sSQL As String
        Dim strPicsType As String               ' PicsType
        Dim strCstmid As String                 ' CustomerID
        Dim strCstmCode As String               ' CustomerCode
        Dim strLine As String                   ' KasoLine
        Dim strProductDate As String
        Dim strShift As String
        Dim strItemCode As String

        ' Finds the KasoLine in PLAN for the first PACKCP row and returns it through pstrKasoLine,
        ' padded to at least 2 characters. The row is read through tmpStr, which every caller in
        ' this module has just pointed at the same list as tmpStr_PKCPRE1. The method replaces
        ' tmpStr with the PLAN result, so callers restore it afterwards.
        fGetKasoLine = -1

        Try

            Dim aRowTmp As New Dictionary(Of String, String)

            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strLine = ""
            strProductDate = ""
            strShift = ""
            strItemCode = ""


            ' With an empty PACKCP list every key stays empty, and the PLAN query is still run
            ' with those empty values.
            If tmpStr_PKCPRE1.Count > 0 Then
                aRowTmp = tmpStr(0)
                Dim rValue As String = Nothing

                If aRowTmp.TryGetValue("PicsType", rValue) Then
                    strPicsType = RTrim(rValue)
                End If
                If aRowTmp.TryGetValue("Cstmid", rValue) Then
                    strCstmid = RTrim(rValue)
                End If
                If aRowTmp.TryGetValue("CstmCode", rValue) Then
                    strCstmCode = RTrim(rValue)
                End If
                If aRowTmp.TryGetValue("Line", rValue) Then
                    strLine = RTrim(rValue)
                End If
                If aRowTmp.TryGetValue("ProductDate", rValue) Then
                    strProductDate = RTrim(rValue)
                End If
                If aRowTmp.TryGetValue("Shift", rValue) Then
                    strShift = RTrim(rValue)
                End If
                If aRowTmp.TryGetValue("ItemCode", rValue) Then
                    strItemCode = RTrim(rValue)
                End If
            End If


            '   ｹｰｽ仕分け項目データー設定
            sItemTbl(0) = "PicsType"
            sItemTbl(1) = "CstmId"
            sItemTbl(2) = "CstmCode"
            sItemTbl(3) = "Line"
            sItemTbl(4) = "YYYYMMDDS"
            sItemTbl(5) = "Msc"
            sItemTbl(6) = "Pnt"
            sItemTbl(7) = "Trm"
            sItemTbl(8) = "Lot"
            sItemTbl(9) = "Gr"
            sItemTbl(10) = "Seq"


            '   ｹｰｽ仕分け項目データー設定
            sItemVal(0) = strPicsType
            sItemVal(1) = strCstmid
            sItemVal(2) = strCstmCode
            sItemVal(3) = strLine
            ' Production date and shift are joined with no separator into the single YYYYMMDDS
            ' key.
            sItemVal(4) = strProductDate & strShift
            ' The item code is cut by position: 1-7 Msc, 8-10 Pnt, 11-13 Trm, 14-16 Lot, 17-18 Gr,
            ' 19-20 Seq. For "AAAAAAABBBCCCDDDEEFF" the pieces are AAAAAAA, BBB, CCC, DDD, EE and
            ' FF; Mid returns empty pieces for a shorter code.
            sItemVal(5) = Mid(strItemCode, 1, 7)
            sItemVal(6) = Mid(strItemCode, 8, 3)
            sItemVal(7) = Mid(strItemCode, 11, 3)
            sItemVal(8) = Mid(strItemCode, 14, 3)
            sItemVal(9) = Mid(strItemCode, 17, 2)
            sItemVal(10) = Mid(strItemCode, 19, 2)


            sSQL = ""
            sSQL = sItemTbl(0) & " = '" & fSqlStr(sItemVal(0)) & "'"
            sSQL = sSQL & " and " & sItemTbl(1) & " = '" & fSqlStr(sItemVal(1)) & "'"
            sSQL = sSQL & " and " & sItemTbl(2) & " = '" & fSqlStr(sItemVal(2)) & "'"
            sSQL = sSQL & " and " & sItemTbl(3) & " = '" & fSqlStr(sItemVal(3)) & "'"
            sSQL = sSQL & " and " & sItemTbl(4) & " = '" & fSqlStr(sItemVal(4)) & "'"
            sSQL = sSQL & " and " & sItemTbl(5) & " = '" & fSqlStr(sItemVal(5)) & "'"
            sSQL = sSQL & " and " & sItemTbl(6) & " = '" & fSqlStr(sItemVal(6)) & "'"
            sSQL = sSQL & " and " & sItemTbl(7) & " = '" & fSqlStr(sItemVal(7)) & "'"
            sSQL = sSQL & " and " & sItemTbl(8) & " = '" & fSqlStr(sItemVal(8)) & "'"
            sSQL = sSQL & " and " & sItemTbl(9) & " = '" & fSqlStr(sItemVal(9)) & "'"
            sSQL = sSQL & " and " & sItemTbl(10) & " = '" & fSqlStr(sItemVal(10)) & "'"

            ' All eleven keys must match, and only the first returned PLAN row is used.
            tmpStr = dbClient.Query("SELECT * FROM PLAN WHERE " & sSQL)

            aRowTmp = New Dictionary(Of String, String)
            Dim strKasoLine As String = ""

            If tmpStr.Count > 0 Then
                aRowTmp = tmpStr(0)
                Dim rValue As String = Nothing

                If aRowTmp.TryGetValue("KasoLine", rValue) Then
                    strKasoLine = RTrim(rValue)
                End If

                ' Short values are padded with spaces to two characters: "A" becomes "A " and an
                ' empty value becomes two spaces. PadRight never truncates, so longer values pass
                ' unchanged.
                pstrKasoLine = RTrim(strKasoLine).PadRight(2, " "c)
            End If
            ' 0 is returned even when PLAN has no row; pstrKasoLine is then left as the caller
            ' passed it.
            fGetKasoLine = 0

        Catch ex As Exception
            sErrLog(gAppName, "fGetKasoLine", ex.ToString)
        End Try

    End Function


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '      梱包明細の情報、検品マスター情報からカートンNoを取得する　
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Function fGetCartonType(ByVal wstrDBName As String, ByRef pstrCartonType As String) As Integer

        Dim sItemTbl(11) As String             ' ｹｰｽ仕分け項目データー
        Dim sItemVal(11) As String
        Dim sSQL As String
        Dim strPicsType As String               ' PicsType
        Dim strCstmid As String                 ' CustomerID
        Dim strCstmCode As String               ' CustomerCode
        Dim strYYYYMMDD As String
        Dim strCartonType As String
        Dim strItemCode As String
        Dim strItemInCode As String     'Item引取コード
        Dim strPartID As String         '部品連番

        ' Finds the carton type in SPM for the first row of tmpStr_PKCPRE1 and returns it through
        ' pstrCartonType. Returns -1 when SPM has no matching row or an exception occurs. tmpStr
        ' ends up holding the SPM result, which callers replace with the PACKCP list.
        fGetCartonType = -1
        Try


            Dim aRowTmp As New Dictionary(Of String, String)

            strYYYYMMDD = ""
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strItemInCode = ""      'Item引取コード
            strPartID = ""          '部品連番
            strItemCode = ""

            ' Unlike fGetKasoLine, this method reads the PACKCP row from tmpStr_PKCPRE1 directly,
            ' so it does not depend on what tmpStr holds.
            If tmpStr_PKCPRE1.Count > 0 Then
                aRowTmp = tmpStr_PKCPRE1(0)

                Dim rValue As String = Nothing
                If aRowTmp.TryGetValue("PicsType", rValue) Then
                    strPicsType = RTrim(rValue)
                End If
                If aRowTmp.TryGetValue("Cstmid", rValue) Then
                    strCstmid = RTrim(rValue)
                End If
                If aRowTmp.TryGetValue("CstmCode", rValue) Then
                    strCstmCode = RTrim(rValue)
                End If
                If aRowTmp.TryGetValue("ItemInCode", rValue) Then
                    strItemInCode = RTrim(rValue)
                End If
                If aRowTmp.TryGetValue("PartID", rValue) Then
                    strPartID = RTrim(rValue)
                End If
                If aRowTmp.TryGetValue("ItemCode", rValue) Then
                    strItemCode = RTrim(rValue)
                End If

            End If

            '   ｹｰｽ仕分け項目データー設定
            sItemTbl(0) = "YYYYMMDD"
            sItemTbl(1) = "PicsType"
            sItemTbl(2) = "CstmId"
            sItemTbl(3) = "CstmCode"
            sItemTbl(4) = "Msc"
            sItemTbl(5) = "Pnt"
            sItemTbl(6) = "Trm"
            sItemTbl(7) = "Gr"
            sItemTbl(8) = "PartNo"
            sItemTbl(9) = "PartCL"
            sItemTbl(10) = "PartZnc"
            sItemTbl(11) = "PartID"

            '   ｹｰｽ仕分け項目データー設定
            sItemVal(0) = RTrim(strYYYYMMDD)
            sItemVal(1) = RTrim(strPicsType)
            sItemVal(2) = RTrim(strCstmid)
            sItemVal(3) = RTrim(strCstmCode)
            sItemVal(4) = RTrim(Mid(strItemCode, 1, 7))
            sItemVal(5) = RTrim(Mid(strItemCode, 8, 3))
            sItemVal(6) = RTrim(Mid(strItemCode, 11, 3))
            ' Gr comes from positions 17-18 of the item code, the same positions fGetKasoLine
            ' uses; the Lot part at 14-16 is not part of this key.
            sItemVal(7) = RTrim(Mid(strItemCode, 17, 2))
            ' The in-code is split into PartNo (1-10), PartCL (11-12) and PartZnc (13); each piece
            ' is trimmed before matching.
            sItemVal(8) = RTrim(Mid(strItemInCode, 1, 10))
            sItemVal(9) = RTrim(Mid(strItemInCode, 11, 2))
            sItemVal(10) = RTrim(Mid(strItemInCode, 13, 1))
            sItemVal(11) = RTrim(strPartID)

            sSQL = ""
            sSQL = sItemTbl(0) & " = '" & fSqlStr(sItemVal(0)) & "'"
            sSQL = sSQL & " and " & sItemTbl(1) & " = '" & fSqlStr(sItemVal(1)) & "'"
            sSQL = sSQL & " and " & sItemTbl(2) & " = '" & fSqlStr(sItemVal(2)) & "'"
            sSQL = sSQL & " and " & sItemTbl(3) & " = '" & fSqlStr(sItemVal(3)) & "'"
            sSQL = sSQL & " and " & sItemTbl(4) & " = '" & fSqlStr(sItemVal(4)) & "'"
            sSQL = sSQL & " and " & sItemTbl(5) & " = '" & fSqlStr(sItemVal(5)) & "'"
            sSQL = sSQL & " and " & sItemTbl(6) & " = '" & fSqlStr(sItemVal(6)) & "'"
            sSQL = sSQL & " and " & sItemTbl(7) & " = '" & fSqlStr(sItemVal(7)) & "'"
            sSQL = sSQL & " and " & sItemTbl(8) & " = '" & fSqlStr(sItemVal(8)) & "'"
            sSQL = sSQL & " and " & sItemTbl(9) & " = '" & fSqlStr(sItemVal(9)) & "'"
            sSQL = sSQL & " and " & sItemTbl(10) & " = '" & fSqlStr(sItemVal(10)) & "'"
            sSQL = sSQL & " and " & sItemTbl(11) & " = '" & fSqlStr(sItemVal(11)) & "'"

            ' All twelve SPM keys must match, and only the first returned row is used.
            tmpStr = dbClient.Query("SELECT * FROM SPM WHERE " & sSQL)

            aRowTmp = New Dictionary(Of String, String)
            strCartonType = ""
            If tmpStr.Count > 0 Then
                aRowTmp = tmpStr(0)

                Dim rValue As String = Nothing
                If aRowTmp.TryGetValue("CartonType", rValue) Then
                    strCartonType = RTrim(rValue)
                End If

                ' When the row lacks a CartonType column, the output becomes an empty string.
                pstrCartonType = RTrim(strCartonType)
            Else
                ' No SPM row leaves pstrCartonType unchanged and returns -1, which makes the
                ' calling recovery function stop.
                Exit Function

            End If
            fGetCartonType = 0


        Catch ex As Exception
            ' Exceptions are logged and the method returns -1, which the recovery functions treat
            ' the same as a missing row.
            sErrLog(gAppName, "fGetCartonType", ex.ToString)
        End Try

    End Function

End Module

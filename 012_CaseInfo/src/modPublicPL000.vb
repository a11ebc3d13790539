' Connects to a Btrieve database server and reads and writes the control, title, user, item and
' section tables behind a handheld terminal's case and palette screens. fGetCountry must run
' first, because it reads Setting.ini and creates the module-level dbClient that every other
' function queries. Each function builds a WHERE clause from global structure fields or
' parameters, runs a SELECT, and reads only the first returned row. It copies right-trimmed column
' values into those globals or into ByRef parameters, and some functions then write back with
' UPDATE or INSERT. Every query overwrites the shared tmpStr. The usual return codes are 0 for
' success, -1 for an error or no row, and -2 for a missing lookup row.
Imports SmartDeviceProject2
Imports BTClientLib
Imports btLibDefNet


Module modPublicPL000

    ''' <summary>
    ''' Collects distinct item codes in the order they are first seen, in a growable array whose
    ''' used length is intIndex.
    ''' </summary>
    Public Structure ITEMINCODE_STR
        ''' <summary>
        ''' Holds only the distinct codes; its upper bound is always intIndex - 1 once at least one
        ''' code has been added.
        ''' </summary>
        Dim astrItemInCode() As String
        ''' <summary>
        ''' Holds -1 before the first code and the number of stored codes afterwards; ProcItem
        ''' relies on the -1 to detect the first call.
        ''' </summary>
        Dim intIndex As Integer

        ''' <summary>
        ''' Call this before the first ProcItem; a freshly declared structure starts with intIndex
        ''' 0, so the first-item branch would not be taken.
        ''' </summary>
        Public Sub initialize()
            astrItemInCode = Nothing
            intIndex = -1
        End Sub

        ''' <summary>
        ''' Adds a code unless it is already stored, using a linear scan. For example,
        ''' ProcItem("A"), ProcItem("B"), ProcItem("A") leaves {"A","B"} with intIndex 2.
        ''' </summary>
        Public Sub ProcItem(ByVal strItemInCode As String)

            ' First item: this branch creates a one-element array instead of scanning an empty
            ' one.
            If intIndex = -1 Then
                ReDim astrItemInCode(0)
                astrItemInCode(0) = strItemInCode
                intIndex = 1
            Else
                Dim intIx As Integer
                ' Compares with = on strings, so "A" and "A " count as different codes.
                For intIx = 0 To (intIndex - 1)
                    If astrItemInCode(intIx) = strItemInCode Then
                        Exit Sub
                    End If
                Next

                ' Grows the array by one slot and keeps the existing codes, so each new distinct
                ' code costs a full array copy.
                ReDim Preserve astrItemInCode(0 To intIndex)
                astrItemInCode(intIndex) = strItemInCode
                intIndex = intIndex + 1
            End If

        End Sub

    End Structure

    ''' <summary>
    ''' Created only in fGetCountry, and replaced on each call; the other functions reach it only
    ''' after that call has run.
    ''' </summary>
    Dim dbClient As BtrieveDbClient
    ''' <summary>
    ''' Holds the rows of the most recent query, one dictionary per row keyed by column name; each
    ''' query replaces it.
    ''' </summary>
    Dim tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Receives the row count from each Execute; nothing in this module reads it.
    ''' </summary>
    Dim affected_rows As Integer

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function fSqlStr(ByVal pstrVal As String) As String
        Return Replace(pstrVal, "'", "''")
    End Function

    ''' <summary>
    ''' Returns 0 when the country code is resolved, and -1 when any step throws; the exception text
    ''' is logged in that case.
    ''' </summary>
    Public Function fGetCountry() As Integer

        Dim intRet As Integer

        Dim strCntryFld(0) As String
        Dim strCntryVal(0) As String
        Dim strWrkCtry As String

        Dim strCond As String
        Dim strQuery As String
        Dim strCntry As String
        Dim strUserNo As String

        ' Stays -1 only if an exception skips the later assignments.
        intRet = -1

        Try
            ' These defaults are used when Setting.ini is absent or has fewer than three fields.
            Dim strFileName As String = "Setting.ini"
            Dim strFilePath As String = fgetAppPath()
            Dim strFullPath As String = System.IO.Path.Combine(strFilePath, strFileName)

            Dim ix As Integer = 0
            Dim strServer As String = "192.168.1.1"
            Dim iPort As Integer = 11433
            Dim strDataFile As String = "demodata"
            ' Setting.ini holds one comma-separated line of server, port and data file.
            ' Missing fields keep the defaults above, a non-numeric port keeps the default
            ' port, and extra fields are ignored. Spaces or a line break next to the server or
            ' data file are trimmed.
            If (System.IO.File.Exists(strFullPath)) Then
                Dim sr As System.IO.StreamReader = New System.IO.StreamReader(strFullPath)
                Dim line As String = sr.ReadToEnd()
                sr.Close()
                For Each chunk As String In line.Split(","c)
                    If ix = 0 Then strServer = chunk.Trim()
                    If ix = 1 Then
                        If IsNumeric(chunk) Then iPort = Convert.ToInt32(chunk)
                    End If
                    If ix = 2 Then strDataFile = chunk.Trim()
                    ix += 1
                Next
            End If

            ' A new client is built on every call, so a changed Setting.ini takes effect the next
            ' time this function runs.
            dbClient = New BtrieveDbClient(strServer, iPort, strDataFile)

            strCond = ""
            ' The handheld's own number is the key; only the first matching HTCTRL row is used.
            strCond = "HTNumber" & " = " & "'" & fSqlStr(gstrctKDHT.strHdNo) & "'"
            tmpStr = dbClient.Query("SELECT * FROM HTCTRL WHERE " & strCond)
            Dim singleEntry As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim val As String = ""
            Dim EmplCode As String = ""
            Dim SectionID As String = ""
            Dim Section As String = ""
            Dim Cstmid As String = ""
            Dim CstmCode As String = ""
            Dim PackType As String = ""
            Dim S6030 As String = ""
            Dim SearchKey As String = ""
            ' With a row, its fields are copied to the globals; with no row, a new HTCTRL row is
            ' inserted further down.
            If tmpStr.Count > 0 Then
                singleEntry = tmpStr.Item(0)
                Dim valAsString As String = Nothing
                ' A missing column leaves its local at "", because TryGetValue assigns the local
                ' only on success.
                If singleEntry.TryGetValue("Country", valAsString) Then
                    val = RTrim(valAsString)
                    Console.WriteLine("RESULT: {0}", valAsString)
                End If
                If singleEntry.TryGetValue("EmplCode", valAsString) Then
                    EmplCode = RTrim(valAsString)
                    Console.WriteLine("RESULT: {0}", valAsString)
                End If
                If singleEntry.TryGetValue("SectionID", valAsString) Then
                    SectionID = RTrim(valAsString)
                    Console.WriteLine("RESULT: {0}", valAsString)
                End If
                If singleEntry.TryGetValue("Section", valAsString) Then
                    Section = RTrim(valAsString)
                    Console.WriteLine("RESULT: {0}", valAsString)
                End If
                If singleEntry.TryGetValue("Cstmid", valAsString) Then
                    Cstmid = RTrim(valAsString)
                    Console.WriteLine("RESULT: {0}", valAsString)
                End If
                If singleEntry.TryGetValue("CstmCode", valAsString) Then
                    CstmCode = RTrim(valAsString)
                    Console.WriteLine("RESULT: {0}", valAsString)
                End If
                If singleEntry.TryGetValue("PackType", valAsString) Then
                    PackType = RTrim(valAsString)
                    Console.WriteLine("RESULT: {0}", valAsString)
                End If
                If singleEntry.TryGetValue("S6030", valAsString) Then
                    S6030 = RTrim(valAsString)
                    Console.WriteLine("RESULT: {0}", valAsString)
                End If
                If singleEntry.TryGetValue("SearchKey", valAsString) Then
                    SearchKey = RTrim(valAsString)
                    Console.WriteLine("RESULT: {0}", valAsString)
                End If
                strCntry = val
                ' The converted value is compared with "000" to decide whether the stored country
                ' is usable.
                strWrkCtry = fstrZeroput(3, strCntry)
                strUserNo = EmplCode
                gstrctKDHT.strSectionID = SectionID
                gstrctKDHT.strSection = Section
                gstrctKDHT.strCstmid = Cstmid
                gstrctKDHT.strCstmCode = CstmCode
                gstrctKDHT.strPackType = PackType
                gstrctKDHT.strS6030 = S6030
                ' SectionID, Section and SearchKey also go to gstrctKDPL, which fUpdPaletteQty
                ' uses later for its SECTION key.
                gstrctKDPL.strSectionID = RTrim(SectionID)
                gstrctKDPL.strSection = RTrim(Section)
                gstrctKDPL.strSearchKey = RTrim(SearchKey)

                ' A usable country is kept as is, and the user number is stored only on this path.
                If strWrkCtry <> "000" Then
                    gstrctKDHT.strCountry = strWrkCtry
                    gstrctKDHT.strUserNo = strUserNo
                    intRet = 0
                    ' Leaves with 0 and skips the default-country write below.
                    Exit Try
                ElseIf strWrkCtry = "000" Then
                    strWrkCtry = "001"
                    strCntry = "0"
                End If
            Else
                ' No HTCTRL row selects the INSERT branch, via strCntry "1".
                strWrkCtry = "001"
                strCntry = "1"
            End If

            ' Both fallback paths store "001" as the country, both in the global and in the row
            ' they write.
            gstrctKDHT.strCountry = "001"

            ' Any other strCntry value cannot reach here, because both paths that fall through set
            ' it to "0" or "1".
            Select Case strCntry
                Case "0"
                    strCntryFld(0) = "HTNumber"
                    strCntryVal(0) = gstrctKDHT.strHdNo

                    strCond = ""
                    strCond = strCntryFld(0) & " = " & "'" & fSqlStr(strCntryVal(0)) & "'"

                    ' Only the Country column is rewritten; the other columns already copied to
                    ' the globals are left as read.
                    strQuery = "UPDATE HTCTRL SET Country='" & fSqlStr(gstrctKDHT.strCountry) & "' WHERE " & strCond
                    affected_rows = dbClient.Execute(strQuery)
                Case "1"
                    ' The new row carries only HTNumber and Country, so the next call finds it and
                    ' reads "" for every other column.
                    strQuery = "INSERT INTO HTCTRL (HTNumber,Country) VALUES ('" & fSqlStr(gstrctKDHT.strHdNo) & "','" & fSqlStr(gstrctKDHT.strCountry) & "')"
                    affected_rows = dbClient.Execute(strQuery)
            End Select

            ' The write's row count is not checked; reaching this line counts as success.
            intRet = 0

        Catch ex As Exception
            Call sErrLog(gAppName, "fGetCountry", ex.ToString)
        End Try

        Return intRet
    End Function

    ''' <summary>
    ''' Needs gstrctKDHT.strCountry and strPrgID to be set first; fGetCountry supplies the country.
    ''' </summary>
    Public Function fGetTitle() As Integer

        Dim intRet As Integer

        Dim strCntryFld(0) As String
        Dim strCntryVal(0) As String

        Dim strCond As String
        Dim strQuery As String
        Dim strTitle As String

        intRet = -1

        Try
            strCond = ""
            ' Title rows are keyed by country and program id together.
            strCond = "Country" & " = " & "'" & fSqlStr(gstrctKDHT.strCountry) & "'"
            strCond = strCond & " and " & "PrgID" & " = " & "'" & fSqlStr(gstrctKDHT.strPrgID) & "'"
            tmpStr = dbClient.Query("SELECT * FROM HTTITLE WHERE " & strCond)
            Dim singleEntry As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim val As String = ""
            ' A matching row with no Title column stores "" as the title and still counts as
            ' success.
            If tmpStr.Count > 0 Then
                singleEntry = tmpStr.Item(0)
                Dim valAsString As String = Nothing
                If singleEntry.TryGetValue("Title", valAsString) Then
                    val = RTrim(valAsString)
                End If
                strTitle = val
                gstrctKDHT.strTitle = strTitle
            Else
                ' When no title row exists, this returns -2 and the HTCTRL update below is
                ' skipped.
                intRet = -2
                Exit Try
            End If

            strCntryFld(0) = "HTNumber"
            strCntryVal(0) = gstrctKDHT.strHdNo

            strCond = ""
            strCond = strCntryFld(0) & " = " & "'" & fSqlStr(strCntryVal(0)) & "'"

            ' Records the program id as ExeName on this handheld's control row, but only after its
            ' title has been found.
            strQuery = "UPDATE HTCTRL SET ExeName='" & fSqlStr(gstrctKDHT.strPrgID) & "' WHERE " & strCond
            affected_rows = dbClient.Execute(strQuery)

            intRet = 0

        Catch ex As Exception
            Call sErrLog(gAppName, "fGetTitle", ex.ToString)
        End Try

        Return intRet
    End Function

    ''' <summary>
    ''' Looks up PICSUSER by employee code and stores the name from the first matching row.
    ''' </summary>
    Public Function fGetEmplName(ByVal pstrUserNo As String) As Integer

        Dim intRet As Integer

        Dim strCond As String
        Dim strEmplName As String

        intRet = -1

        Try
            strCond = ""
            strCond = "EmplCode" & " = " & "'" & fSqlStr(pstrUserNo) & "'"
            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & strCond)
            Dim singleEntry As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim val As String = ""
            ' Only 0 means the name was stored. A missing user returns -2 and an error -1; both
            ' leave strUserName unchanged.
            If tmpStr.Count > 0 Then
                singleEntry = tmpStr.Item(0)
                Dim valAsString As String = Nothing
                If singleEntry.TryGetValue("EmplName", valAsString) Then
                    val = RTrim(valAsString)
                End If
                ' A row without an EmplName column stores "" and still returns 0.
                strEmplName = val
                gstrctKDHT.strUserName = strEmplName
            Else
                intRet = -2
                Exit Try
            End If
            intRet = 0

        Catch ex As Exception
            Call sErrLog(gAppName, "fGetEmplName", ex.ToString)
        End Try

        Return intRet
    End Function

    ''' <summary>
    ''' Reads the first row of the table named by wstrDBName, builds a twelve-column key from it and
    ''' returns the SPM CartonType through pstrCartonType.
    ''' </summary>
    Public Function fGetCartonType(ByVal wstrDBName As String, ByRef pstrCartonType As String) As Integer

        Dim intRet As Integer

        Dim strSPMKeyFld(11) As String
        Dim strSPMKeyVal(11) As String

        Dim strCond As String

        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strItemCode As String
        Dim strItemInCode As String
        Dim strPartID As String
        Dim strYYYYMMDD As String

        intRet = -1

        Try
            ' Every row of the source table is fetched, but only the first one is used.
            tmpStr = dbClient.Query("SELECT * FROM" & " " & wstrDBName)
            Dim singleEntry As Dictionary(Of String, String) = New Dictionary(Of String, String)
            strYYYYMMDD = ""
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strItemCode = ""
            strItemInCode = ""
            strPartID = ""
            ' An empty source table exits with -1, without logging, and leaves pstrCartonType
            ' unchanged.
            If tmpStr.Count > 0 Then
                singleEntry = tmpStr.Item(0)
                Dim valAsString As String = Nothing
                If singleEntry.TryGetValue("WKSumDate", valAsString) Then
                    strYYYYMMDD = RTrim(valAsString)
                End If
                If singleEntry.TryGetValue("PicsType", valAsString) Then
                    strPicsType = RTrim(valAsString)
                End If
                If singleEntry.TryGetValue("Cstmid", valAsString) Then
                    strCstmid = RTrim(valAsString)
                End If
                If singleEntry.TryGetValue("CstmCode", valAsString) Then
                    strCstmCode = RTrim(valAsString)
                End If
                If singleEntry.TryGetValue("ItemCode", valAsString) Then
                    strItemCode = RTrim(valAsString)
                End If
                If singleEntry.TryGetValue("ItemInCode", valAsString) Then
                    strItemInCode = RTrim(valAsString)
                End If
                If singleEntry.TryGetValue("PartID", valAsString) Then
                    strPartID = RTrim(valAsString)
                End If
            Else
                Exit Try
            End If

            ' The field names and values must stay at the same indexes, because the WHERE loop
            ' pairs them by index.
            strSPMKeyFld(0) = "YYYYMMDD"
            strSPMKeyFld(1) = "PicsType"
            strSPMKeyFld(2) = "CstmId"
            strSPMKeyFld(3) = "CstmCode"
            strSPMKeyFld(4) = "Msc"
            strSPMKeyFld(5) = "Pnt"
            strSPMKeyFld(6) = "Trm"
            strSPMKeyFld(7) = "Gr"
            strSPMKeyFld(8) = "PartNo"
            strSPMKeyFld(9) = "PartCL"
            strSPMKeyFld(10) = "PartZnc"
            strSPMKeyFld(11) = "PartID"

            strSPMKeyVal(0) = RTrim(strYYYYMMDD)
            strSPMKeyVal(1) = RTrim(strPicsType)
            strSPMKeyVal(2) = RTrim(strCstmid)
            strSPMKeyVal(3) = RTrim(strCstmCode)
            ' Mid counts from 1 and returns a shorter or empty string when ItemCode is short, so a
            ' short code produces blank key parts instead of an error.
            strSPMKeyVal(4) = RTrim(Mid(strItemCode, 1, 7))
            strSPMKeyVal(5) = RTrim(Mid(strItemCode, 8, 3))
            strSPMKeyVal(6) = RTrim(Mid(strItemCode, 11, 3))
            ' Characters 14 to 16 of ItemCode are not part of the SPM key. For example, with
            ' "ABCDEFG123XYZ999GR", Msc is "ABCDEFG", Pnt "123", Trm "XYZ" and Gr "GR".
            strSPMKeyVal(7) = RTrim(Mid(strItemCode, 17, 2))
            ' ItemInCode splits into PartNo (characters 1 to 10), PartCL (11 to 12) and PartZnc
            ' (13).
            strSPMKeyVal(8) = RTrim(Mid(strItemInCode, 1, 10))
            strSPMKeyVal(9) = RTrim(Mid(strItemInCode, 11, 2))
            strSPMKeyVal(10) = RTrim(Mid(strItemInCode, 13, 1))
            strSPMKeyVal(11) = RTrim(strPartID)

            strCond = ""
            strCond = strSPMKeyFld(0) & " = " & "'" & fSqlStr(strSPMKeyVal(0)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(1) & " = " & "'" & fSqlStr(strSPMKeyVal(1)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(2) & " = " & "'" & fSqlStr(strSPMKeyVal(2)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(3) & " = " & "'" & fSqlStr(strSPMKeyVal(3)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(4) & " = " & "'" & fSqlStr(strSPMKeyVal(4)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(5) & " = " & "'" & fSqlStr(strSPMKeyVal(5)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(6) & " = " & "'" & fSqlStr(strSPMKeyVal(6)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(7) & " = " & "'" & fSqlStr(strSPMKeyVal(7)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(8) & " = " & "'" & fSqlStr(strSPMKeyVal(8)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(9) & " = " & "'" & fSqlStr(strSPMKeyVal(9)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(10) & " = " & "'" & fSqlStr(strSPMKeyVal(10)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(11) & " = " & "'" & fSqlStr(strSPMKeyVal(11)) & "'"
            ' Every part of the key must match exactly, including the right-trimmed blanks.
            tmpStr = dbClient.Query("SELECT * FROM SPM WHERE " & strCond)
            Dim singleData As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim CartonType As String = ""
            If tmpStr.Count > 0 Then
                singleData = tmpStr.Item(0)
                Dim valAsString As String = Nothing
                If singleData.TryGetValue("CartonType", valAsString) Then
                    CartonType = RTrim(valAsString)
                End If
                ' When a row exists but has no CartonType column, pstrCartonType is set to "" and
                ' the function returns 0.
                pstrCartonType = RTrim(CartonType)
            Else
                ' No SPM match returns -1 without logging.
                Exit Try
            End If

            intRet = 0

        Catch ex As Exception
            Call sErrLog(gAppName, "fGetCartonType", ex.ToString)
        End Try

        Return intRet
    End Function

    ''' <summary>
    ''' Reads the first row of the table named by wstrDBName, builds an eleven-column PLAN key and
    ''' returns KasoLine padded to at least two characters.
    ''' </summary>
    Public Function fGetKasoLine(ByVal wstrDBName As String, ByRef pstrKasoLine As String) As Integer

        Dim intRet As Integer

        Dim strSPMKeyFld(10) As String
        Dim strSPMKeyVal(10) As String

        Dim strCond As String

        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strItemCode As String
        Dim strShift As String
        Dim strLine As String
        Dim strProductDate As String

        intRet = -1

        Try
            ' As in fGetCartonType, an empty source table returns -1 without logging.
            tmpStr = dbClient.Query("SELECT * FROM" & " " & wstrDBName)
            Dim singleEntry As Dictionary(Of String, String) = New Dictionary(Of String, String)
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strLine = ""
            strProductDate = ""
            strShift = ""
            strItemCode = ""
            If tmpStr.Count > 0 Then
                singleEntry = tmpStr.Item(0)
                Dim valAsString As String = Nothing
                If singleEntry.TryGetValue("PicsType", valAsString) Then
                    strPicsType = RTrim(valAsString)
                End If
                If singleEntry.TryGetValue("Cstmid", valAsString) Then
                    strCstmid = RTrim(valAsString)
                End If
                If singleEntry.TryGetValue("CstmCode", valAsString) Then
                    strCstmCode = RTrim(valAsString)
                End If
                If singleEntry.TryGetValue("Line", valAsString) Then
                    strLine = RTrim(valAsString)
                End If
                If singleEntry.TryGetValue("ProductDate", valAsString) Then
                    strProductDate = RTrim(valAsString)
                End If
                If singleEntry.TryGetValue("Shift", valAsString) Then
                    strShift = RTrim(valAsString)
                End If
                If singleEntry.TryGetValue("ItemCode", valAsString) Then
                    strItemCode = RTrim(valAsString)
                End If
            Else
                Exit Try
            End If

            strSPMKeyFld(0) = "PicsType"
            strSPMKeyFld(1) = "CstmId"
            strSPMKeyFld(2) = "CstmCode"
            strSPMKeyFld(3) = "Line"
            strSPMKeyFld(4) = "YYYYMMDDS"
            strSPMKeyFld(5) = "Msc"
            strSPMKeyFld(6) = "Pnt"
            strSPMKeyFld(7) = "Trm"
            strSPMKeyFld(8) = "Lot"
            strSPMKeyFld(9) = "Gr"
            strSPMKeyFld(10) = "Seq"

            strSPMKeyVal(0) = strPicsType
            strSPMKeyVal(1) = strCstmid
            strSPMKeyVal(2) = strCstmCode
            strSPMKeyVal(3) = strLine
            ' Date and shift are joined into one key value. For example, ProductDate "20240101"
            ' with Shift "1" gives "202401011".
            strSPMKeyVal(4) = strProductDate & strShift
            ' ItemCode is cut into six parts: characters 1-7, 8-10, 11-13, 14-16, 17-18 and 19-20.
            ' Unlike fGetCartonType, the parts are not right-trimmed here.
            strSPMKeyVal(5) = Mid(strItemCode, 1, 7)
            strSPMKeyVal(6) = Mid(strItemCode, 8, 3)
            strSPMKeyVal(7) = Mid(strItemCode, 11, 3)
            strSPMKeyVal(8) = Mid(strItemCode, 14, 3)
            strSPMKeyVal(9) = Mid(strItemCode, 17, 2)
            strSPMKeyVal(10) = Mid(strItemCode, 19, 2)

            strCond = ""
            strCond = strSPMKeyFld(0) & " = " & "'" & fSqlStr(strSPMKeyVal(0)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(1) & " = " & "'" & fSqlStr(strSPMKeyVal(1)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(2) & " = " & "'" & fSqlStr(strSPMKeyVal(2)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(3) & " = " & "'" & fSqlStr(strSPMKeyVal(3)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(4) & " = " & "'" & fSqlStr(strSPMKeyVal(4)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(5) & " = " & "'" & fSqlStr(strSPMKeyVal(5)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(6) & " = " & "'" & fSqlStr(strSPMKeyVal(6)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(7) & " = " & "'" & fSqlStr(strSPMKeyVal(7)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(8) & " = " & "'" & fSqlStr(strSPMKeyVal(8)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(9) & " = " & "'" & fSqlStr(strSPMKeyVal(9)) & "'"
            strCond = strCond & " and " & strSPMKeyFld(10) & " = " & "'" & fSqlStr(strSPMKeyVal(10)) & "'"
            ' Only the first matching PLAN row is read.
            tmpStr = dbClient.Query("SELECT * FROM PLAN WHERE " & strCond)
            Dim singleData As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim KasoLine As String = ""
            If tmpStr.Count > 0 Then
                singleEntry = tmpStr.Item(0)
                Dim valAsString As String = Nothing
                If singleEntry.TryGetValue("KasoLine", valAsString) Then
                    KasoLine = RTrim(valAsString)
                End If
                ' PadRight only widens, so "" becomes two spaces, "A" becomes "A " and "ABC" stays
                ' "ABC".
                pstrKasoLine = RTrim(KasoLine).PadRight(2, " "c)
            Else
                ' No PLAN match returns -1 and leaves pstrKasoLine unchanged.
                Exit Try
            End If

            intRet = 0

        Catch ex As Exception
            Call sErrLog(gAppName, "fGetKasoLine", ex.ToString)
        End Try

        Return intRet
    End Function

    ''' <summary>
    ''' Adjusts SECTION.Seq for the current center and section. intFlg 1 counts up to a cap of 6,
    ''' intFlg 0 counts down to a floor of 0, and any other value rewrites the count unchanged.
    ''' </summary>
    Public Function fUpdPaletteQty(ByVal intFlg As Integer) As Integer

        Dim intRet As Integer

        Dim strCntrFld(2) As String
        Dim strCntrVal(2) As String

        Dim strCond As String
        Dim strQuery As String
        Dim strSeq As String
        Dim intSeq As Integer

        intRet = -1

        strCntrFld(0) = "CenterCode"
        strCntrFld(1) = "SectionID"
        strCntrFld(2) = "Section"

        ' These values come from gstrctKDPL, which fGetCountry fills in part; strCenterCode must
        ' be set elsewhere.
        strCntrVal(0) = gstrctKDPL.strCenterCode
        strCntrVal(1) = gstrctKDPL.strSectionID
        strCntrVal(2) = gstrctKDPL.strSection

        strCond = ""
        strCond = strCntrFld(0) & " = " & "'" & fSqlStr(strCntrVal(0)) & "'"
        strCond = strCond & " and " & strCntrFld(1) & " = " & "'" & fSqlStr(strCntrVal(1)) & "'"
        strCond = strCond & " and " & strCntrFld(2) & " = " & "'" & fSqlStr(strCntrVal(2)) & "'"

        ' The WHERE clause is built outside the Try, so it is the same string for the SELECT and
        ' the UPDATE.
        Try
            tmpStr = dbClient.Query("SELECT * FROM SECTION WHERE " & strCond)
            Dim singleData As Dictionary(Of String, String) = New Dictionary(Of String, String)
            strSeq = ""
            If tmpStr.Count > 0 Then
                Try
                    singleData = tmpStr.Item(0)
                    Dim valAsString As String = Nothing
                    If singleData.TryGetValue("Seq", valAsString) Then
                        strSeq = RTrim(valAsString)
                    End If
                    ' A blank or non-numeric Seq counts as 0. CInt rounds numeric text, so "2.5"
                    ' becomes 2.
                    If IsNumeric(strSeq) Then
                        intSeq = CInt(strSeq)
                    Else
                        intSeq = 0
                    End If
                    If intFlg = 1 Then
                        ' At the cap, this returns 0 without writing, so callers can tell "full"
                        ' apart from 1, "updated".
                        If intSeq >= 6 Then
                            intRet = 0
                            Return intRet
                        End If
                        ' Incrementing from 5 writes "000006", because the count is stored as six
                        ' zero-padded digits.
                        intSeq = intSeq + 1
                    ElseIf intFlg = 0 Then
                        ' Decrementing from 0 still writes "000000", so the row is updated even
                        ' when the count does not change.
                        If intSeq <= 0 Then
                            intSeq = 0
                        Else
                            intSeq = intSeq - 1
                        End If
                    End If
                    ' The new count is stored as text, so the SECTION.Seq column holds a string
                    ' and not a number.
                    strQuery = "UPDATE SECTION SET Seq='" & CStr(intSeq).PadLeft(6, "0"c) & "' WHERE " & strCond
                    affected_rows = dbClient.Execute(strQuery)
                Catch ex As Exception
                    ' An error after the row is read returns -1 at once and is not logged, unlike
                    ' errors caught by the outer handler.
                    Return intRet
                End Try
            Else
                ' No SECTION row returns -1 without logging.
                Exit Try
            End If

            ' A return of 1 means the row was rewritten, including the unchanged rewrite for flags
            ' other than 0 and 1.
            intRet = 1

        Catch ex As Exception
            Call sErrLog(gAppName, "fUpdPaletteQty", ex.ToString)
        End Try

        Return intRet
    End Function

    ''' <summary>
    ''' Returns 1 when an HTCTRL row with a blank HTNumber has the given search key, 0 when rows
    ''' come back but none match after trimming, and -1 when no rows return or an error occurs.
    ''' </summary>
    Public Function FindHtControl(ByVal pstrSrchKey As String) As Integer

        Dim intRet As Integer

        Dim strSrchFld(1) As String
        Dim strSrchVal(1) As String
        Dim strCond As String
        Dim intLoop As Integer

        intRet = -1

        Try
            strSrchFld(0) = "SearchKey"
            strSrchFld(1) = "HTNumber"

            strSrchVal(0) = pstrSrchKey
            ' Eight spaces select rows with a blank HTNumber.
            strSrchVal(1) = Space(8)

            strCond = ""
            strCond = strSrchFld(0) & " = " & "'" & fSqlStr(strSrchVal(0)) & "'"
            strCond = strCond & " and " & strSrchFld(1) & " = " & "'" & fSqlStr(strSrchVal(1)) & "'"
            tmpStr = dbClient.Query("SELECT * FROM HTCTRL WHERE " & strCond)
            Dim singleEntry As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim val As String = ""
            intLoop = 0
            ' With no rows, intRet stays -1 rather than 0.
            If tmpStr.Count > 0 Then
                ' Walks the rows by index and stops at the first trimmed match or after the last
                ' row.
                While True
                    singleEntry = tmpStr.Item(intLoop)
                    Dim valAsString As String = Nothing
                    If singleEntry.TryGetValue("SearchKey", valAsString) Then
                        val = RTrim(valAsString)
                    End If
                    ' Trailing spaces are ignored on both sides, so "K1" matches a stored "K1   ".
                    If RTrim(strSrchVal(0)) = RTrim(val) Then
                        intRet = 1
                        Exit While
                    End If
                    intLoop = intLoop + 1
                    ' After the last row this sets 0 and ends the loop, so Item is never read past
                    ' the end of the list.
                    If tmpStr.Count = intLoop Then
                        intRet = 0
                        Exit While
                    End If
                End While
            End If
        Catch ex As Exception
            ' Errors from this function are logged under the name fSrchHTCTRL.
            Call sErrLog(gAppName, "fSrchHTCTRL", ex.ToString)
        End Try

        Return intRet
    End Function

End Module

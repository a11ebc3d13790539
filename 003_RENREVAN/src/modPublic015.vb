Imports BTClientLib
''' <summary>
''' Builds packing records for the section named in gstrctCALNOREX, sending every read and write as
''' SQL text through dbClient. fMakePackCP is the entry point. It locks the SECTION row and loads
''' the plan keys from it. Next, fSearchData2 walks TRANS, PLAN, SPM or SUBSPM, PACKPLAN, STOCK and
''' LOCATION to reserve stock and insert one PACKAJ row per stock line, and fSearchData3 adds
''' delivery rows to PACKCP. Every query overwrites the shared tmpStr list, so rows needed later are
''' kept in tmpStrLoc1 or tmpStr_KEYCP1. The mstrCartonFrom, mstrCartonTo, mstrPalLctn and
''' mstrProductPP fields carry values from one step to a later one, so the call order matters.
''' </summary>
Module modPublic015

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '   %P  : G_CONST_PublicNo               = '015'
    '   %I  : G_CONST_Information            = module
    '   %D  : G_CONST_CreateDate             = 2009/08/02
    '   %C  : G_CONST_Comment                = ModPublic015 (Bt API Exec Modlule)
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '   %P  : G_CONST_PublicNo               = '039'
    '   %PC : G_CONST_P_Console_FG           = '022'
    '   %PH : G_CONST_P_HandyTerminal_FG     = '082'
    '   %I  : G_CONST_Information            = 詰合せ
    '   %D  : G_CONST_CreateDate             = 2009/05/12
    '   %C  : G_CONST_Comment                = '051'Public Funtion
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private mstrCartonFrom As String
    ''' <summary>
    ''' mstrCartonFrom and this field hold the five-character carton bounds that fSearchTrans cuts
    ''' from the TRANS SubWKItem. fUpdSection writes both back to SECTION, and wfCheckPackCP appends
    ''' mstrCartonFrom to its PACKCP key, so fSearchTrans must run before either of them.
    ''' </summary>
    Private mstrCartonTo As String
    ''' <summary>
    ''' Holds the TRANS PalLctn, padded to seven characters by fSearchTrans; fUpdSection in mode 0
    ''' stores it in the SECTION Dansa column.
    ''' </summary>
    Private mstrPalLctn As String

    Private mstrFilePath As String
    ''' <summary>
    ''' Holds the first six characters of the Product of the last PACKPLAN line stored by
    ''' fSearchPackPlan. fMakeDelivery uses it as the Product key of every delivery stock line, and
    ''' fSearchLocation then uses that key to choose the LOCATION row.
    ''' </summary>
    Dim mstrProductPP As String
    ''' <summary>
    ''' Every read goes through Query, whose result is used as a list of rows, each a dictionary
    ''' from column name to text. Every write goes through Execute, whose return is used as the
    ''' number of rows changed, with zero treated as failure.
    ''' </summary>
    Dim dbClient As BtrieveDbClient

    'SQLStatement
    Dim tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' tmpStr above is the shared result buffer: each query in this module replaces it, so a method
    ''' that calls another query method loses its own rows unless it keeps the list reference first.
    ''' This field holds the row count of the latest Execute, and each writer checks it right after
    ''' its own call.
    ''' </summary>
    Dim affected_rows As Integer
    ''' <summary>
    ''' Holds the SECTION rows that fSrchLockSection keeps so that fSearchSection2 can map them
    ''' without running its own query.
    ''' </summary>
    Public tmpStrLoc1 As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Holds the PACKCP rows for the current item and carton, stored by fSearchData3. fMakeDelivery
    ''' and fSetPackCpValue read them after fSearchPartM and fSearchStock2 have replaced tmpStr.
    ''' </summary>
    Public tmpStr_KEYCP1 As List(Of Dictionary(Of String, String))

    ''' <summary>
    ''' Reads the SECTION row for the center, section ID and section held in gstrctCALNOREX and
    ''' spreads its values over the four structures passed by reference. Only the first returned row
    ''' is used. Returns 1 when a row was found, 0 when none was, and -1 when the query or the field
    ''' copy threw.
    ''' </summary>
    Private Function fSearchSection(ByRef pstrctHinmei As STRCT_KEY_HINMEI, ByRef pstrctTrans As STRCT_KEY_TRANS, _
                                   ByRef pstrctPlan As STRCT_KEY_PLAN, ByRef pstrctPackCp As STRCT_SET_PACKCP) As Integer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSearchSection
        '   %D  : G_CONST_CreateDate             = 2009/02/06
        '   %R  : G_CONST_Return
        '           1 : OK
        '           0 : No Found Data
        '          -1 : DB ERR
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim intRet As Integer
        Dim intCount As Integer
        Dim strHinmei As String
        Dim strDate As String
        Dim strKeyName() As String
        Dim strKeyValue() As String

        Dim strSelect As String
        Dim colHTSEARCH As Dictionary(Of String, String)

        Dim strHinmeiStr As String
        Dim strProductDate As String
        Dim strSectionID As String
        Dim strSection As String
        Dim strCartonFrom As String
        Dim strCartonTo As String
        Dim strDansa As String
        Dim strYYYYMMDDS As String
        Dim strLine As String
        Dim strOffDate As String
        Dim strOffTime As String
        Dim strSeq As String

        ' Starts at -1, so an exception that jumps to the Catch leaves the DB-error code in place.
        fSearchSection = -1

        ReDim strKeyName(2)
        ReDim strKeyValue(2)

        Try

            strKeyName(0) = "CenterCode"
            strKeyName(1) = "SectionID"
            strKeyName(2) = "Section"

            strKeyValue(0) = gstrctCALNOREX.strCenterCode
            strKeyValue(1) = gstrctCALNOREX.strSectionID
            strKeyValue(2) = gstrctCALNOREX.strSection

            strSelect = ""
            ' The WHERE clause is plain text with each value inside single quotes. The same
            ' three-key clause is rebuilt in fLockSection, fUnLockSection, fSrchLockSection and
            ' fUpdSection, so a change to the section key must be made in all of them.
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"

            ' The reply replaces the module-wide tmpStr list, so any rows a caller held only
            ' through tmpStr are gone after this line.
            tmpStr = dbClient.Query("SELECT * FROM SECTION WHERE " & strSelect)

            ' Every local is reset to empty, so a column missing from the row ends up as spaces
            ' after the padding below instead of keeping stale text.
            colHTSEARCH = New Dictionary(Of String, String)    '(2010/04/01)
            strHinmeiStr = ""
            strProductDate = ""
            strSectionID = ""
            strSection = ""
            strCartonFrom = ""
            strCartonTo = ""
            strDansa = ""
            strYYYYMMDDS = ""
            strLine = ""
            strOffDate = ""
            strOffTime = ""
            strSeq = ""

            ' Only the first row is mapped; any further rows with the same three keys are ignored.
            If tmpStr.Count > 0 Then
                colHTSEARCH = tmpStr(0)

                Dim tmpTxt As String = Nothing

                ' TryGetValue leaves the local unchanged when a column is absent. RTrim strips the
                ' padding of the stored value so that each field can be padded again to the width
                ' this module uses.
                If colHTSEARCH.TryGetValue("Hinmei", tmpTxt) = True Then strHinmeiStr = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("YYYYMMDD", tmpTxt) = True Then strProductDate = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("SectionID", tmpTxt) = True Then strSectionID = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("Section", tmpTxt) = True Then strSection = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("CartonFrom", tmpTxt) = True Then strCartonFrom = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("CartonTo", tmpTxt) = True Then strCartonTo = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("Dansa", tmpTxt) = True Then strDansa = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("YYYYMMDDS", tmpTxt) = True Then strYYYYMMDDS = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("Line", tmpTxt) = True Then strLine = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("OffDate", tmpTxt) = True Then strOffDate = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("OffTime", tmpTxt) = True Then strOffTime = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("Seq", tmpTxt) = True Then strSeq = RTrim(tmpTxt)

                ' Hinmei is padded to 30 so every Mid below has characters to cut even when the
                ' stored value is short. Msc is positions 1-7, Pnt 8-10, Trm 11-13, Lot 14-16, Gr
                ' 17-18 and Seq 19-20, the same order fUpdSection uses when it writes Hinmei.
                strHinmei = RTrim(strHinmeiStr).PadRight(30, " "c)

                ' Example: a Hinmei of AAAAAAABBBCCCDDDEEFF gives Msc AAAAAAA, Pnt BBB, Trm CCC,
                ' Lot DDD, Gr EE and Seq FF. A value only 10 characters long leaves Trm, Lot, Gr
                ' and Seq as spaces.
                pstrctHinmei.Msc = Mid(strHinmei, 1, 7).PadRight(7, " "c)
                pstrctHinmei.Pnt = Mid(strHinmei, 8, 3).PadRight(3, " "c)
                pstrctHinmei.Trm = Mid(strHinmei, 11, 3).PadRight(3, " "c)
                pstrctHinmei.Lot = Mid(strHinmei, 14, 3).PadRight(3, " "c)
                pstrctHinmei.Gr = Mid(strHinmei, 17, 2).PadRight(2, " "c)
                pstrctHinmei.Seq = Mid(strHinmei, 19, 2).PadRight(2, " "c)

                pstrctTrans.YYYYMMDD = RTrim(strProductDate).PadRight(8, " "c)
                pstrctTrans.SectionId = strSectionID
                pstrctTrans.SectionCode = strSection
                ' PalItemId is fixed at A, and PalItem is Msc followed by Gr, nine characters;
                ' fSearchTrans compares both of these with the TRANS row it reads.
                pstrctTrans.PalItemId = "A"
                pstrctTrans.PalItem = pstrctHinmei.Msc & pstrctHinmei.Gr
                ' SubWKItem is Msc(7) + Gr(2) + CartonFrom(5) + CartonTo(5), 19 characters.
                ' fSearchTrans cuts the carton bounds back out at positions 10 and 15, so these
                ' widths must stay in step with those Mid calls.
                pstrctTrans.SubWKItem = pstrctHinmei.Msc _
                                   & pstrctHinmei.Gr _
                                   & RTrim(strCartonFrom).PadRight(5, " "c) _
                                   & RTrim(strCartonTo).PadRight(5, " "c)
                ' The SECTION Dansa column becomes the PalLctn key of the TRANS lookup, padded to
                ' seven characters.
                pstrctTrans.PalLctn = RTrim(strDansa).PadRight(7, " "c)

                pstrctPlan.YYYYMMDDS = RTrim(strYYYYMMDDS).PadRight(9, " "c)
                pstrctPlan.Line = RTrim(strLine).PadRight(2, " "c)
                pstrctPlan.OffDate = RTrim(strOffDate).PadRight(4, " "c)
                pstrctPlan.OffTime = RTrim(strOffTime).PadRight(4, " "c)
                pstrctPlan.Msc = pstrctHinmei.Msc
                pstrctPlan.Pnt = pstrctHinmei.Pnt
                pstrctPlan.Trm = pstrctHinmei.Trm
                pstrctPlan.Lot = pstrctHinmei.Lot
                pstrctPlan.Gr = pstrctHinmei.Gr
                pstrctPlan.Seq = pstrctHinmei.Seq
                pstrctPlan.PackSeq = RTrim(strSeq).PadRight(6, " "c)
                pstrctPlan.YYYYMMDD = RTrim(strProductDate).PadRight(8, " "c)

                ' YYYYMMDDS packs an eight-character date with a one-character shift: the first
                ' eight characters go to ProductDate and the ninth to Shift. fSearchPackPlan joins
                ' the two again for its Date key.
                pstrctPackCp.ProductDate = Mid(strYYYYMMDDS, 1, 8).PadRight(8, " "c)
                pstrctPackCp.Shift = Mid(strYYYYMMDDS, 9, 1).PadRight(1, " "c)
                pstrctPackCp.Line = RTrim(strLine).PadRight(2, " "c)
                pstrctPackCp.OffDate = RTrim(strOffDate).PadRight(4, " "c)
                pstrctPackCp.OffTime = RTrim(strOffTime).PadRight(4, " "c)
            Else
                ' With no SECTION row the method reports 0, and the output structures keep
                ' whatever the caller passed in.
                fSearchSection = 0
                Exit Try
            End If

            fSearchSection = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchSection", ex.ToString)
            Exit Try
        End Try

    End Function

    ''' <summary>
    ''' Uses the same field mapping as fSearchSection, but reuses the SECTION rows already fetched
    ''' by fSrchLockSection instead of querying. Returns 1 even when there are no rows, leaving the
    ''' structures unchanged, and -1 only on an exception.
    ''' </summary>
    Private Function fSearchSection2(ByRef pstrctHinmei As STRCT_KEY_HINMEI, ByRef pstrctTrans As STRCT_KEY_TRANS, _
                               ByRef pstrctPlan As STRCT_KEY_PLAN, ByRef pstrctPackCp As STRCT_SET_PACKCP, _
                               ByRef pstrKey As String) As Integer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSearchSection2
        '   %D  : G_CONST_CreateDate             = 2009/09/16
        '   %R  : G_CONST_Return
        '           1 : OK
        '          -1 : DB ERR
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim intRet As Integer
        Dim intCount As Integer
        Dim strHinmei As String
        Dim strDate As String
        Dim strKeyName() As String
        Dim strKeyValue() As String

        Dim colHTSEARCH As Dictionary(Of String, String)

        Dim strHinmeiStr As String
        Dim strProductDate As String
        Dim strSectionID As String
        Dim strSection As String
        Dim strCartonFrom As String
        Dim strCartonTo As String
        Dim strDansa As String
        Dim strYYYYMMDDS As String
        Dim strLine As String
        Dim strOffDate As String
        Dim strOffTime As String
        Dim strSeq As String

        fSearchSection2 = -1

        ReDim strKeyName(2)
        ReDim strKeyValue(2)

        Try

            colHTSEARCH = New Dictionary(Of String, String)    '(2010/04/01)

            strHinmeiStr = ""
            strProductDate = ""
            strSectionID = ""
            strSection = ""
            strCartonFrom = ""
            strCartonTo = ""
            strDansa = ""
            strYYYYMMDDS = ""
            strLine = ""
            strOffDate = ""
            strOffTime = ""
            strSeq = ""

            ' An empty saved list skips the mapping and still falls through to the success code.
            ' The return value alone therefore does not tell an empty SECTION result from a loaded
            ' one.
            If tmpStrLoc1.Count > 0 Then

                ' When called from fSrchLockSection, tmpStr and tmpStrLoc1 refer to the same list
                ' because no query runs in between, so this reads the first SECTION row.
                colHTSEARCH = tmpStr(0)

                Dim tmpTxt As String = Nothing

                If colHTSEARCH.TryGetValue("Hinmei", tmpTxt) = True Then strHinmeiStr = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("YYYYMMDD", tmpTxt) = True Then strProductDate = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("SectionID", tmpTxt) = True Then strSectionID = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("Section", tmpTxt) = True Then strSection = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("CartonFrom", tmpTxt) = True Then strCartonFrom = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("CartonTo", tmpTxt) = True Then strCartonTo = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("Dansa", tmpTxt) = True Then strDansa = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("YYYYMMDDS", tmpTxt) = True Then strYYYYMMDDS = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("Line", tmpTxt) = True Then strLine = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("OffDate", tmpTxt) = True Then strOffDate = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("OffTime", tmpTxt) = True Then strOffTime = RTrim(tmpTxt)
                If colHTSEARCH.TryGetValue("Seq", tmpTxt) = True Then strSeq = RTrim(tmpTxt)

                ' The split and padding must stay identical to fSearchSection, because
                ' fSearchData2 later re-reads SECTION through that method and expects the same
                ' field widths.
                strHinmei = RTrim(strHinmeiStr).PadRight(30, " "c)

                pstrctHinmei.Msc = Mid(strHinmei, 1, 7).PadRight(7, " "c)
                pstrctHinmei.Pnt = Mid(strHinmei, 8, 3).PadRight(3, " "c)
                pstrctHinmei.Trm = Mid(strHinmei, 11, 3).PadRight(3, " "c)
                pstrctHinmei.Lot = Mid(strHinmei, 14, 3).PadRight(3, " "c)
                pstrctHinmei.Gr = Mid(strHinmei, 17, 2).PadRight(2, " "c)
                pstrctHinmei.Seq = Mid(strHinmei, 19, 2).PadRight(2, " "c)

                pstrctTrans.YYYYMMDD = RTrim(strProductDate).PadRight(8, " "c)
                pstrctTrans.SectionId = strSectionID
                pstrctTrans.SectionCode = strSection
                pstrctTrans.PalItemId = "A"
                pstrctTrans.PalItem = pstrctHinmei.Msc & pstrctHinmei.Gr
                ' Builds the same 19-character carton key shape as fSearchSection. fSearchData2
                ' sets SubWKItemId separately before it probes TRANS with this value.
                pstrctTrans.SubWKItem = pstrctHinmei.Msc _
                                   & pstrctHinmei.Gr _
                                   & RTrim(strCartonFrom).PadRight(5, " "c) _
                                   & RTrim(strCartonTo).PadRight(5, " "c)
                pstrctTrans.PalLctn = RTrim(strDansa).PadRight(7, " "c)

                pstrctPlan.YYYYMMDDS = RTrim(strYYYYMMDDS).PadRight(9, " "c)
                pstrctPlan.Line = RTrim(strLine).PadRight(2, " "c)
                pstrctPlan.OffDate = RTrim(strOffDate).PadRight(4, " "c)
                pstrctPlan.OffTime = RTrim(strOffTime).PadRight(4, " "c)
                pstrctPlan.Msc = pstrctHinmei.Msc
                pstrctPlan.Pnt = pstrctHinmei.Pnt
                pstrctPlan.Trm = pstrctHinmei.Trm
                pstrctPlan.Lot = pstrctHinmei.Lot
                pstrctPlan.Gr = pstrctHinmei.Gr
                pstrctPlan.Seq = pstrctHinmei.Seq
                pstrctPlan.PackSeq = RTrim(strSeq).PadRight(6, " "c)
                pstrctPlan.YYYYMMDD = RTrim(strProductDate).PadRight(8, " "c)

                ' Shift is the ninth character of YYYYMMDDS; an eight-character value gives a
                ' single space.
                pstrctPackCp.ProductDate = Mid(strYYYYMMDDS, 1, 8).PadRight(8, " "c)
                pstrctPackCp.Shift = Mid(strYYYYMMDDS, 9, 1).PadRight(1, " "c)
                pstrctPackCp.Line = RTrim(strLine).PadRight(2, " "c)
                pstrctPackCp.OffDate = RTrim(strOffDate).PadRight(4, " "c)
                pstrctPackCp.OffTime = RTrim(strOffTime).PadRight(4, " "c)
            End If

            fSearchSection2 = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchSection", ex.ToString)
            Exit Try
        End Try

    End Function

    ''' <summary>
    ''' Sets the SECTION Access flag for the configured section to pstrLock, 'L' or 'F', unless a
    ''' row already shows the 'L' being asked for. The first row that needs a change triggers one
    ''' UPDATE over all rows with the three keys, and the loop then ends. Returns True when at least
    ''' one row exists and either no write was needed or the write changed a row. Returns False when
    ''' there are no rows, the update changed nothing, or an exception occurred.
    ''' </summary>
    Public Function fLockSection(ByVal pstrLock As String, ByRef pstrKey As String) As Boolean

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fLockSection
        '   %D  : G_CONST_CreateDate             = 2009/11/25
        '   %R  : G_CONST_Return
        '           True  : OK
        '           False : DB ERR or Parameter ERR
        '   %A  : G_CONST_Argument
        '           pstrLock : 'L'= LOCK
        '                      'F'= UNLOCK
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim strUPDATE As String
        Dim intRet As Integer

        Dim strKeyName() As String
        Dim strKeyValue() As String
        Dim strSelect As String
        Dim strAccess As String
        Dim intCount As Integer

        Dim colHTSECTION As Dictionary(Of String, String)

        fLockSection = False
        ReDim strKeyName(2)
        ReDim strKeyValue(2)

        Try
            strKeyName(0) = "CenterCode"
            strKeyName(1) = "SectionID"
            strKeyName(2) = "Section"

            strKeyValue(0) = gstrctCALNOREX.strCenterCode
            strKeyValue(1) = gstrctCALNOREX.strSectionID
            strKeyValue(2) = gstrctCALNOREX.strSection

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"

            ' Reads the current rows first, so an existing lock can be seen before anything is
            ' written.
            tmpStr = dbClient.Query("SELECT * FROM SECTION WHERE " & strSelect)

            colHTSECTION = New Dictionary(Of String, String)
            strAccess = ""
            intCount = 0

            ' With no rows the method returns False without writing, so a section missing from
            ' SECTION cannot be locked.
            If tmpStr.Count > 0 Then

                Do    'Loop

                    colHTSECTION = tmpStr(intCount)

                    Dim tmpTxt As String = Nothing

                    ' If the Access column is missing, strAccess keeps the value from the previous
                    ' row, or empty on the first row.
                    If colHTSECTION.TryGetValue("Access", tmpTxt) = True Then strAccess = RTrim(tmpTxt)

                    ' Only an 'L' request on a row already marked 'L' is skipped. An 'F' request
                    ' always writes, even when the row already holds 'F'.
                    If strAccess = "L" And strAccess = pstrLock Then
                    Else
                        strSelect = ""
                        strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
                        strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
                        strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"

                        ' The UPDATE uses the same three keys, so it changes every SECTION row of
                        ' this section at once, not only the row being inspected.
                        strUPDATE = "UPDATE SECTION SET Access='" & pstrLock & "'" & " WHERE " & strSelect

                        affected_rows = dbClient.Execute(strUPDATE)
                        If affected_rows = 0 Then
                            Exit Try
                        End If

                        ' One successful write covers all rows, so the loop stops here.
                        Exit Do
                    End If

                    intCount = intCount + 1
                    ' Ends after the last row. Count was checked above, so index 0 is always valid
                    ' on the first pass.
                    If tmpStr.Count = intCount Then
                        Exit Do
                    End If

                Loop

            Else
                fLockSection = False
                Exit Try
            End If

            fLockSection = True
        Catch ex As Exception
            sErrLog(gAppName, "wfLockSection", ex.ToString)
            Exit Try
        End Try

    End Function

    ''' <summary>
    ''' Writes Access='F' to every SECTION row of the configured section, whatever the current
    ''' value. Returns True only when the database reports at least one row changed. fMakePackCP
    ''' calls it to release the lock taken by fSrchLockSection.
    ''' </summary>
    Public Function fUnLockSection() As Boolean

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fUnLockSection
        '   %D  : G_CONST_CreateDate             = 2009/02/06
        '   %R  : G_CONST_Return
        '           True  : OK
        '           False : DB ERR or Parameter ERR
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim strUPDATE As String
        Dim intRet As Integer

        Dim strKeyName() As String
        Dim strKeyValue() As String
        Dim strSelect As String

        fUnLockSection = False
        ReDim strKeyName(2)
        ReDim strKeyValue(2)

        Try
            strKeyName(0) = "CenterCode"
            strKeyName(1) = "SectionID"
            strKeyName(2) = "Section"

            strKeyValue(0) = gstrctCALNOREX.strCenterCode
            strKeyValue(1) = gstrctCALNOREX.strSectionID
            strKeyValue(2) = gstrctCALNOREX.strSection

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"

            ' No current value is read first, so the same statement serves both for releasing a
            ' lock and for repeating a release.
            strUPDATE = "UPDATE SECTION SET Access='F'" & " WHERE " & strSelect

            affected_rows = dbClient.Execute(strUPDATE)
            If affected_rows = 0 Then
                Exit Try
            End If

            fUnLockSection = True

        Catch ex As Exception
            sErrLog(gAppName, "fUnLockSection", ex.ToString)
            Exit Try
        End Try
    End Function

    ''' <summary>
    ''' Locks or unlocks the configured SECTION rows like fLockSection, and also stamps
    ''' gstrctKDHT.strHdNo into HtNo. When locking, it fills the four structures from the SECTION
    ''' row through fSearchSection2. Unlike fLockSection, it keeps looping after a write, so each
    ''' row not already in the requested state causes another UPDATE of the same keys and a
    ''' one-second pause. Returns False when there are no rows, a write changes nothing,
    ''' fSearchSection2 fails, or an exception occurs.
    ''' </summary>
    Public Function fSrchLockSection(ByVal pstrLock As String, ByRef pstrctHinmei As STRCT_KEY_HINMEI, _
                                     ByRef pstrctTrans As STRCT_KEY_TRANS, ByRef pstrctPlan As STRCT_KEY_PLAN, _
                                     ByRef pstrctPackCP As STRCT_SET_PACKCP) As Boolean

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSrchLockSection
        '   %D  : G_CONST_CreateDate             = 2009/09/11
        '   %R  : G_CONST_Return
        '           True  : OK
        '           False : DB ERR or Parameter ERR
        '   %A  : G_CONST_Argument
        '           pstrLock : 'L'= LOCK
        '                      'F'= UNLOCK
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim intRet As Integer

        Dim strKeyName() As String
        Dim strKeyValue() As String
        Dim strSelect As String
        Dim strAccess As String
        Dim intCount As Integer

        Dim intRETLOC1 As Integer

        Dim colHTSECTION As Dictionary(Of String, String)

        fSrchLockSection = False
        ReDim strKeyName(2)
        ReDim strKeyValue(2)

        Try
            strKeyName(0) = "CenterCode"
            strKeyName(1) = "SectionID"
            strKeyName(2) = "Section"

            strKeyValue(0) = gstrctCALNOREX.strCenterCode
            strKeyValue(1) = gstrctCALNOREX.strSectionID
            strKeyValue(2) = gstrctCALNOREX.strSection

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"

            tmpStr = dbClient.Query("SELECT * FROM SECTION WHERE " & strSelect)
            ' Keeps a reference to the rows so fSearchSection2 can map them without a new query.
            ' This must happen before any other query method runs and replaces tmpStr.
            tmpStrLoc1 = tmpStr

            colHTSECTION = New Dictionary(Of String, String)
            strAccess = ""
            intCount = 0

            If tmpStr.Count > 0 Then

                Do    'Loop

                    colHTSECTION = tmpStr(intCount)

                    Dim tmpTxt As String = Nothing

                    If colHTSECTION.TryGetValue("Access", tmpTxt) = True Then strAccess = RTrim(tmpTxt)

                    '************************************************************************************************************
                    'Lockする場合は、BACKOUT処理を行う。
                    '************************************************************************************************************
                    If pstrLock = "L" Then

                        ' Runs once per row while locking, with the literal LOC1 as pstrKey. Any
                        ' result below 1 ends the attempt with False before this row is written,
                        ' although writes made for earlier rows remain.
                        intRETLOC1 = fSearchSection2(pstrctHinmei, pstrctTrans, pstrctPlan, pstrctPackCP, "LOC1")

                        If intRETLOC1 < 1 Then
                            fSrchLockSection = False
                            Exit Try
                        End If

                    End If
                    '************************************************************************************************************
                    'Lockする場合は、BACKOUT処理を行う。 END
                    '************************************************************************************************************

                    If strAccess = "L" And strAccess = pstrLock Then
                    Else
                        ' Reached for every row except one already marked 'L' when 'L' is
                        ' requested. The clause rebuilt here is the same section key, so the write
                        ' again covers all rows of the section.
                        strSelect = ""
                        strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
                        strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
                        strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"

                        ' Access and HtNo are written in one statement, so the SECTION row records
                        ' which gstrctKDHT.strHdNo took or released it.
                        affected_rows = dbClient.Execute("UPDATE SECTION SET Access='" & pstrLock & "' , HtNo='" & gstrctKDHT.strHdNo & "' WHERE " & strSelect)
                        If (affected_rows = 0) Then
                            Exit Try    'Exit Loop
                        End If

                        ' Pauses one second after each write before the next row is examined. With
                        ' n rows needing a change, the call blocks for about n seconds.
                        Threading.Thread.Sleep(1000)
                    End If

                    intCount = intCount + 1
                    If tmpStr.Count = intCount Then
                        Exit Do
                    End If

                Loop

            Else
                fSrchLockSection = False
                Exit Try
            End If

            fSrchLockSection = True

        Catch ex As Exception
            sErrLog(gAppName, "fSrchLockSection", ex.ToString)
            Exit Try
        End Try

    End Function

    ''' <summary>
    ''' Entry point for building packing records. It locks SECTION and loads the plan keys, runs
    ''' fSearchData2 to create the PACKAJ rows and fSearchData3 for delivery rows, and drives the
    ''' fSearchPlan/fSetPlan/fMakePackAP chain when gstrctKDHT.bLinkFlag is set, then unlocks.
    ''' Returns the fSearchData2 result, which is 1 on success. Returns -3 when wfCheckPackCP finds
    ''' the item already recorded, -5 or -6 from the linked chain, and -1 when locking, unlocking or
    ''' any other step fails or throws.
    ''' </summary>
    Public Function fMakePackCP() As Integer

        Dim strctHinmei As STRCT_KEY_HINMEI
        Dim strctTrans As STRCT_KEY_TRANS
        Dim strctPlan As STRCT_KEY_PLAN
        Dim strctSpm As STRCT_KEY_SPM2
        Dim strctPackCp As STRCT_SET_PACKCP
        Dim intRet As Integer
        Dim intRET1 As Integer
        Dim intRet2 As Integer
        Dim intRet3 As Integer

        fMakePackCP = -1

        mstrFilePath = ""
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'SECTIONをLOCKする。
        'SECTIONをレコードを読み込み、HINMEIをセット
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Try

            ' fSrchLockSection with 'L' both takes the lock and fills strctHinmei, strctTrans,
            ' strctPlan and strctPackCp from SECTION. If it fails, nothing is unlocked here and
            ' the result stays -1.
            If fSrchLockSection("L", strctHinmei, strctTrans, strctPlan, strctPackCp) = False Then
                Exit Try
            End If

            Do
                ' fSearchData2 returns 1 on success, 6 when the item is already in PACKCP, and 0
                ' or a negative code on failure. Any value other than 1 releases the lock and ends
                ' the run.
                intRet = fSearchData2(strctHinmei, strctTrans, strctPlan)
                If intRet <> 1 Then
                    'NO DATA
                    If fUnLockSection() = False Then
                        Exit Try
                    End If
                    ' A 6 becomes -3 for the caller; every other failure from fSearchData2 leaves
                    ' the result at -1.
                    If intRet = 6 Then
                        fMakePackCP = -3
                    End If
                    Exit Try
                End If

                ' fSearchData3 reads gstrctCALNOREX.strItemGr and gstrctPPDisp.strCrtnNo, which
                ' fSetPackCp and fSearchData2 have just set, so it must come after fSearchData2.
                intRET1 = fSearchData3()
                ' On -1 the lock is released, but the run still continues to the linked step and
                ' to the final unlock below, which writes 'F' a second time.
                If intRET1 = -1 Then

                    If fUnLockSection() = False Then
                        Exit Try
                    End If

                End If

                ' The linked chain runs only when bLinkFlag is set. The inner intRet test always
                ' passes here, because any other value has already left the loop above.
                If gstrctKDHT.bLinkFlag = True Then
                    If intRet = 1 Then
                        Kdpl.strSectionID = "?"
                        Kdpl.strSection = "????????"

                        ' Repeats until fSearchPlan returns 3 or an unexpected code. A 0 followed
                        ' by a successful fMakePackAP comes back here and searches again.
                        Do
                            ' Dispatch on modPublicMakeAP.fSearchPlan: 0 creates the plan and pack
                            ' records, 1 simply calls it again, 3 ends the loop, and any other
                            ' code sets -6 and ends it.
                            Select Case modPublicMakeAP.fSearchPlan(strctSpm, 0)

                                Case 0                 'Match
                                    intRet2 = -1
                                    Try
                                        ' If fSetPlan reports -1, the lock is released and the
                                        ' function returns with -1, so fMakePackAP is not called.
                                        intRet2 = fSetPlan("1", "", 1)
                                        If intRet2 = -1 Then
                                            fUnLockSection()
                                            Exit Function
                                        End If
                                    Catch ex As Exception
                                        intRet2 = -1
                                        Throw ex
                                    End Try

                                    intRet3 = -1
                                    Try
                                        ' An Exit Function inside this Try still runs the Finally
                                        ' below. A failed fMakePackAP is therefore always mapped
                                        ' to a result code and followed by the fSetPlan call and
                                        ' the unlock before returning.
                                        intRet3 = fMakePackAP(strctSpm, False)
                                        If intRet3 <> 1 Then
                                            Exit Function
                                        End If
                                    Catch ex As Exception
                                        intRet3 = -1
                                        Throw ex
                                    Finally
                                        ' Result mapping: 1 leaves the code alone, -1 or 0 become
                                        ' -6, and -2 becomes -5. Any other value besides 1 keeps
                                        ' the earlier code but still goes through the fSetPlan
                                        ' call and unlock below.
                                        Select Case intRet3
                                            Case 1

                                            Case -1, 0
                                                fMakePackCP = -6

                                            Case -2
                                                fMakePackCP = -5

                                        End Select
                                        If intRet3 <> 1 Then
                                            Try
                                                ' Calls fSetPlan with "0", "" and -1 after the pack
                                                ' step failed. The nested Finally releases the lock
                                                ' whether or not this call throws.
                                                intRet2 = fSetPlan("0", "", -1)
                                            Catch ex As Exception
                                                intRet2 = -1
                                                Throw ex
                                            Finally
                                                fUnLockSection()
                                            End Try
                                        End If
                                    End Try

                                ' No match: nothing is done and fSearchPlan is called again on the
                                ' next pass.
                                Case 1               'No Match

                                Case 3
                                    Exit Do

                                Case Else
                                    fMakePackCP = -6
                                    Exit Do
                            End Select
                        Loop
                    End If
                End If
            Loop While intRet = 0

            ' On the normal path the lock is released before the result is set. If unlocking
            ' fails, the run returns -1 even though the records were already written.
            If fUnLockSection() = False Then
                Exit Try
            End If

            ' Codes -5 and -6 from the linked chain take precedence; otherwise the result is the
            ' fSearchData2 value, which is 1 on this path.
            If fMakePackCP <> -5 AndAlso fMakePackCP <> -6 Then
                fMakePackCP = intRet
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fMakePackCP", ex.ToString)
            Exit Try
        End Try
    End Function

    ''' <summary>
    ''' Resolves the carton range for the current item, then creates one PACKAJ row per stock line
    ''' it can handle. It probes TRANS and PLAN until a consistent pair is loaded, and stops with 6
    ''' when wfCheckPackCP finds the item and first carton already in PACKCP. Otherwise it saves the
    ''' plan to SECTION, expands SPM into per-carton entries, reserves matching STOCK rows and fills
    ''' the gstrctPPDisp counts. Returns 1 on success, 6 for an existing record, or a helper's
    ''' result below 1.
    ''' </summary>
    Public Function fSearchData2(ByRef pstrctHinmei As STRCT_KEY_HINMEI, ByRef pstrctTrans As STRCT_KEY_TRANS, _
                                ByRef pstrctPlan As STRCT_KEY_PLAN) As Integer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSearchData2
        '   %D  : G_CONST_CreateDate             = 2009/02/12
        '   %R  : G_CONST_Return
        '           1 : OK
        '          -1 : DB ERR or Parameter ERR
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim i As Long
        Dim intSpm As Long

        Dim intRet As Integer
        Dim intRet5 As Integer
        Dim lngBSerial As Long
        Dim lngNumOfItemCP As Long = 0

        Dim strctPackCp As STRCT_SET_PACKCP             '(2010/05/10)
        Dim strctSPM As STRCT_KEY_SPM
        Dim strctPackPlan() As STRCT_KEY_PACKPLAN
        Dim strctStock() As STRCT_KEY_STOCK             '(11/11)
        Dim strPltLctn As String

        ' Every Exit Function below leaves -1 unless a helper's code was copied just before. The
        ' method has no exception handler, so exceptions from its helpers reach the Catch in
        ' fMakePackCP.
        fSearchData2 = -1
        intRet = 0
        ' Z is used for the first TRANS probe. After a mismatch, fSearchPlan clears it to a space
        ' and sets the ten-zero carton part, and the next probe uses those values.
        pstrctTrans.SubWKItemId = "Z"

        '*********************************************
        'TransGoDoTran('90')
        '*********************************************
        Do While intRet = 0
            ' fSearchTrans returns 1 both when it loaded a TRANS row and when the query found
            ' none. It returns 0 when a row came back but its trimmed keys differ, and -1 on
            ' error. Only 0 repeats the loop.
            intRet = fSearchTrans(pstrctHinmei, _
                                  pstrctTrans, _
                                  strctSPM, _
                                  strctPackCp)

            If intRet = -1 Then
                Exit Function
            End If

            ' After a result of 1, fSearchPlan is told to keep SubWKItemId and SubWKItem. After 0
            ' it resets them, and the loop probes TRANS again with the reset values.
            If intRet = 1 Then
                intRet5 = fSearchPlan(pstrctHinmei, pstrctTrans, pstrctPlan, strctPackCp, True)
            Else
                intRet5 = fSearchPlan(pstrctHinmei, pstrctTrans, pstrctPlan, strctPackCp)
            End If

            ' fSearchPlan gives -2 when the PLAN row's pack type or customer differs, and -1 when
            ' there is no row or an error occurs. Either code ends the method and is returned as
            ' is.
            If intRet5 < 1 Then
                fSearchData2 = intRet5
                Exit Function
            End If
        Loop

        ' wfCheckPackCP keys on the plan's Hinmei parts plus mstrCartonFrom, which the last
        ' fSearchTrans set. A hit means the record already exists, and nothing is written to
        ' SECTION, STOCK or PACKAJ.
        If wfCheckPackCP(pstrctPlan) = 1 Then  'MATCH
            fSearchData2 = 6
        Else  'NO MATCH
            ' Mode 0 copies the plan from gstrctCALNOREX, plus the carton range and pallet
            ' location from fSearchTrans, into SECTION. fSearchSection then re-reads that row so
            ' the structures match what was stored.
            If fUpdSection(0, pstrctPlan) = False Then
                Exit Function
            End If
            ' A return of 0 (no row) is accepted here; only a negative result stops the method.
            If fSearchSection(pstrctHinmei, pstrctTrans, pstrctPlan, strctPackCp) < 0 Then
                Exit Function
            End If

            ' The display record is filled from the plan and the carton range loaded by
            ' fSearchTrans. strCrtnNo starts at the first carton, and fSearchData3 later uses it
            ' to build its PACKCP key.
            gstrctPPDisp.strSeq = pstrctPlan.PackSeq
            gstrctPPDisp.strMsc = pstrctHinmei.Msc
            gstrctPPDisp.strPNT = pstrctHinmei.Pnt
            gstrctPPDisp.strTRM = pstrctHinmei.Trm
            gstrctPPDisp.strAlratra = pstrctHinmei.Msc.PadLeft(7, " "c) & pstrctHinmei.Pnt.PadLeft(3, " "c) & pstrctHinmei.Trm.PadLeft(3, " "c)
            ' Gr and Seq arrive already two characters wide from fSearchSection, so the padding
            ' here only changes shorter values. The result is Lot + Gr + Seq, seven characters.
            gstrctPPDisp.strCaseNo = pstrctHinmei.Lot & pstrctHinmei.Gr.PadLeft(2, " "c) & pstrctHinmei.Seq.PadRight(2, "0"c)
            gstrctPPDisp.strCrtnFrom = strctSPM.CartonFrom
            gstrctPPDisp.strCrtnTo = strctSPM.CartonTo
            gstrctPPDisp.strCrtnNo = strctSPM.CartonFrom
            gstrctPPDisp.strCrtnType = ""

            ' fSearchSpm uses the SubWKItemId loaded from TRANS to pick the SPM table (C) or
            ' SUBSPM. It returns one pack-plan entry per carton number in the range.
            intRet5 = fSearchSpm(pstrctHinmei, _
                                 strctSPM, _
                                 strctPackPlan, _
                                 strctPackCp, _
                                 pstrctTrans.SubWKItemId)

            ' fSearchSpm's 0 (no cartons) or -1 becomes the result, and nothing is inserted.
            If intRet5 < 1 Then
                fSearchData2 = intRet5
            Else
                ' Each carton entry is matched to its PACKPLAN stock lines. strctStock is cleared
                ' first, so an entry with no stored lines comes back as Nothing instead of holding
                ' the previous carton's array.
                For i = 0 To strctPackPlan.Length - 1

                    strctStock = Nothing

                    intRet5 = fSearchPackPlan(pstrctHinmei, strctPackPlan(i), strctStock, strctPackCp, pstrctTrans.SubWKItemId, strctSPM)

                    ' fSearchPackPlan gives 0 when no lines were stored and no sub item was found,
                    ' or when their quantities do not add up to the entry's Tume. That ends the
                    ' whole method with 0, after earlier cartons may already have been inserted.
                    If intRet5 < 1 Then
                        fSearchData2 = intRet5
                        Exit Function
                    End If

                    ' Nothing here means fSearchPackPlan succeeded only through the SUBSPM check.
                    ' No PACKAJ row is made for this carton, and it is counted so the displayed
                    ' item count leaves it out.
                    If strctStock Is Nothing Then
                        lngNumOfItemCP = lngNumOfItemCP + 1
                    Else
                        ' Each stock line goes to fSearchStock. A 1 means a STOCK row was
                        ' reserved. A 0 means no free stock, which still yields a PACKAJ row with
                        ' a B serial and a question-mark location. A negative result ends the
                        ' method with -1.
                        For intSpm = 0 To strctStock.Length - 1

                            '詰合せ実績作成処理（現品あり）
                            intRet5 = fSearchStock(pstrctHinmei, _
                                        strctPackPlan(i), _
                                        strctStock(intSpm), _
                                        strctPackCp, lngBSerial)

                            If intRet5 < 0 Then
                                Exit Function
                            End If

                            ' The pallet location comes from PLTLCTN for this carton's date, Msc,
                            ' Gr and number, or is seven spaces when none is found.
                            strPltLctn = fSearchPalLctn(strctSPM.YYYYMMDD, strctSPM.Msc, strctSPM.Gr, strctPackPlan(i).CartonNo)
                            ' A failed INSERT ends the method with -1. Cartons and lines inserted
                            ' earlier in the loop are not removed here.
                            If fSetPackCp(pstrctHinmei, strctPackCp, pstrctTrans, strctSPM, strctPackPlan(i), strctStock(intSpm), _
                                       pstrctPlan, strPltLctn) = False Then
                                Exit Function
                            End If

                            ' intNumOfPkg counts the PACKAJ rows written. The key passed to
                            ' fSetQty and fSetPkg joins carton number, stock location and trimmed
                            ' item code.
                            gstrctPPDisp.intNumOfPkg += 1

                            gstrctPPDisp.fSetQty(strctPackPlan(i).CartonNo & strctStock(intSpm).Location & RTrim(strctStock(intSpm).ItemCode), strctStock(intSpm).Qty, 0)

                            gstrctPPDisp.fSetPkg(strctPackPlan(i).CartonNo & strctStock(intSpm).Location & RTrim(strctStock(intSpm).ItemCode), 1, 0)

                        Next
                    End If

                    ' These display fields are overwritten for each carton, so after the loop they
                    ' describe the last one.
                    gstrctPPDisp.strCrtnType = strctPackPlan(i).SPM_CartonType        '(14/09)
                    gstrctPPDisp.strLine = pstrctPlan.KasoLine       '(11/11)
                    ' Number of cartons in the range loaded by fSearchTrans: From 00003 and To
                    ' 00007 give 7 - 3 + 1 = 5. This replaces the entry count fSearchSpm stored,
                    ' and non-numeric bounds make CLng throw.
                    gstrctPPDisp.intNumOfCase = CLng(gstrctPPDisp.strCrtnTo) - CLng(gstrctPPDisp.strCrtnFrom) + 1     '(2010/04/21)
                Next

                ' Entries handled only through SUBSPM are subtracted: four carton entries, one of
                ' them with no stored lines, give 3.
                gstrctPPDisp.fSetNumOfItem(strctPackPlan.Length - lngNumOfItemCP)          '(2010/04/21)
                fSearchData2 = 1
            End If
        End If

    End Function

    ''' <summary>
    ''' Looks up the PLAN row for the pack type and customer in gstrctKDHT, plus the date, line, off
    ''' date, off time and Hinmei parts already in pstrctPlan. It reloads the Hinmei, plan and TRANS
    ''' key fields from that row and fills gstrctAlratraCase for display. Returns 1 on success, -2
    ''' when the first row's pack type or customer differs after trimming, and -1 when no row is
    ''' found or an exception occurs.
    ''' </summary>
    Private Function fSearchPlan(ByRef pstrctHinmei As STRCT_KEY_HINMEI, ByRef pstrctTrans As STRCT_KEY_TRANS,
                                 ByRef pstrctPlan As STRCT_KEY_PLAN, ByRef pstrctPackCp As STRCT_SET_PACKCP,
                                 Optional ByVal pblnLoad As Boolean = False) As Integer

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSearchPlan
        '   %D  : G_CONST_CreateDate             = 2009/02/12
        '   %R  : G_CONST_Return
        '           1 : OK
        '          -1 : DB ERR or Parameter ERR
        '          -2 : HIT Count = 0
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim strSelect As String
        Dim strKeyName() As String
        Dim strKeyValue() As String
        Dim intCount As Long

        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strMsc As String
        Dim strPnt As String
        Dim strTrm As String
        Dim strLot As String
        Dim strGr As String
        Dim strSeq As String
        Dim strYYYYMMDD As String
        Dim strYYYYMMDDS As String
        Dim strOffDate As String
        Dim strOffTime As String
        Dim strPackSeq As String
        Dim strLine As String
        Dim strKasoLine As String
        Dim strKukuri As String

        Dim colHPLAN As Dictionary(Of String, String)         '(13/09)

        fSearchPlan = -1
        ReDim strKeyName(12)
        ReDim strKeyValue(12)

        Try

            strKeyName(0) = "PicsType"
            strKeyName(1) = "CstmId"
            strKeyName(2) = "CstmCode"
            strKeyName(3) = "YYYYMMDDS"
            strKeyName(4) = "Line"
            strKeyName(5) = "OffDate"
            strKeyName(6) = "OffTime"
            strKeyName(7) = "Msc"
            strKeyName(8) = "Pnt"
            strKeyName(9) = "Trm"
            strKeyName(10) = "Lot"
            strKeyName(11) = "Gr"
            strKeyName(12) = "Seq"

            strKeyValue(0) = gstrctKDHT.strPackType
            strKeyValue(1) = gstrctKDHT.strCstmid
            strKeyValue(2) = gstrctKDHT.strCstmCode
            strKeyValue(3) = pstrctPlan.YYYYMMDDS
            strKeyValue(4) = pstrctPlan.Line
            strKeyValue(5) = pstrctPlan.OffDate
            strKeyValue(6) = pstrctPlan.OffTime
            strKeyValue(7) = pstrctPlan.Msc
            strKeyValue(8) = pstrctPlan.Pnt
            strKeyValue(9) = pstrctPlan.Trm
            strKeyValue(10) = pstrctPlan.Lot
            strKeyValue(11) = pstrctPlan.Gr
            strKeyValue(12) = pstrctPlan.Seq

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"  'YYYYMMDDS
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"
            strSelect &= " and " & strKeyName(6) & " = " & "'" & strKeyValue(6) & "'"  '0318
            strSelect &= " and " & strKeyName(7) & " = " & "'" & strKeyValue(7) & "'"
            strSelect &= " and " & strKeyName(8) & " = " & "'" & strKeyValue(8) & "'"
            strSelect &= " and " & strKeyName(9) & " = " & "'" & strKeyValue(9) & "'"  '0318
            strSelect &= " and " & strKeyName(10) & " = " & "'" & strKeyValue(10) & "'"
            strSelect &= " and " & strKeyName(11) & " = " & "'" & strKeyValue(11) & "'"
            strSelect &= " and " & strKeyName(12) & " = " & "'" & strKeyValue(12) & "'"

            ' All thirteen values come from gstrctKDHT and the current pstrctPlan, so the plan
            ' must already hold the SECTION values mapped by fSearchSection or fSearchSection2.
            tmpStr = dbClient.Query("SELECT * FROM PLAN WHERE " & strSelect)

            colHPLAN = New Dictionary(Of String, String)      '(13/09)
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strMsc = ""
            strPnt = ""
            strTrm = ""
            strLot = ""
            strGr = ""
            strSeq = ""
            strYYYYMMDD = ""
            strYYYYMMDDS = ""
            strOffDate = ""
            strOffTime = ""
            strPackSeq = ""
            strLine = ""
            strKasoLine = ""
            strKukuri = ""

            ' Only the first returned row is used.
            If tmpStr.Count > 0 Then
                colHPLAN = tmpStr(0)

                Dim tmpTxt As String = Nothing

                If colHPLAN.TryGetValue(strKeyName(0), tmpTxt) = True Then strPicsType = RTrim(tmpTxt)
                If colHPLAN.TryGetValue(strKeyName(1), tmpTxt) = True Then strCstmid = RTrim(tmpTxt)
                If colHPLAN.TryGetValue(strKeyName(2), tmpTxt) = True Then strCstmCode = RTrim(tmpTxt)
                If colHPLAN.TryGetValue("Msc", tmpTxt) = True Then strMsc = RTrim(tmpTxt)
                If colHPLAN.TryGetValue("Pnt", tmpTxt) = True Then strPnt = RTrim(tmpTxt)
                If colHPLAN.TryGetValue("Trm", tmpTxt) = True Then strTrm = RTrim(tmpTxt)
                If colHPLAN.TryGetValue("Lot", tmpTxt) = True Then strLot = RTrim(tmpTxt)
                If colHPLAN.TryGetValue("Gr", tmpTxt) = True Then strGr = RTrim(tmpTxt)
                If colHPLAN.TryGetValue("Seq", tmpTxt) = True Then strSeq = RTrim(tmpTxt)
                If colHPLAN.TryGetValue("YYYYMMDD", tmpTxt) = True Then strYYYYMMDD = RTrim(tmpTxt)
                If colHPLAN.TryGetValue("YYYYMMDDS", tmpTxt) = True Then strYYYYMMDDS = RTrim(tmpTxt)       'Hidukes + shift
                If colHPLAN.TryGetValue("OffDate", tmpTxt) = True Then strOffDate = RTrim(tmpTxt)
                If colHPLAN.TryGetValue("OffTime", tmpTxt) = True Then strOffTime = RTrim(tmpTxt)
                If colHPLAN.TryGetValue("PackSeq", tmpTxt) = True Then strPackSeq = RTrim(tmpTxt)
                If colHPLAN.TryGetValue("Line", tmpTxt) = True Then strLine = RTrim(tmpTxt)                'HT02T1, 2009/08/25
                If colHPLAN.TryGetValue("KasoLine", tmpTxt) = True Then strKasoLine = RTrim(tmpTxt)        'HT02T1, 2009/08/25
                If colHPLAN.TryGetValue("Kukuri", tmpTxt) = True Then strKukuri = RTrim(tmpTxt)        '(2010/03/30)

                '***Condition APPROVED***
                intCount = 0
                ' Re-checks the first three keys after trimming trailing blanks. A difference
                ' gives -2 and leaves every output unchanged.
                If RTrim(strKeyValue(0)) = RTrim(strPicsType) AndAlso _
                 RTrim(strKeyValue(1)) = RTrim(strCstmid) AndAlso _
                 RTrim(strKeyValue(2)) = RTrim(strCstmCode) Then

                    intCount = intCount + 1
                End If

                '***MATCH COUNT ,0***
                If intCount = 0 Then

                    fSearchPlan = -2
                    Exit Try

                End If

                ' Values are padded again to the widths fSearchSection uses, so key strings built
                ' later from these fields keep their lengths.
                pstrctHinmei.Msc = RTrim(strMsc).PadRight(7, " "c)
                pstrctHinmei.Pnt = RTrim(strPnt).PadRight(3, " "c)
                pstrctHinmei.Trm = RTrim(strTrm).PadRight(3, " "c)
                pstrctHinmei.Lot = RTrim(strLot).PadRight(3, " "c)
                pstrctHinmei.Gr = RTrim(strGr).PadRight(2, " "c)
                pstrctHinmei.Seq = RTrim(strSeq).PadRight(2, " "c)

                pstrctPlan.YYYYMMDD = RTrim(strYYYYMMDD).PadRight(8, " "c)
                pstrctPlan.YYYYMMDDS = RTrim(strYYYYMMDDS).PadRight(9, " "c)
                pstrctPlan.Msc = pstrctHinmei.Msc
                pstrctPlan.Pnt = pstrctHinmei.Pnt
                pstrctPlan.Trm = pstrctHinmei.Trm
                pstrctPlan.Lot = pstrctHinmei.Lot
                pstrctPlan.Gr = pstrctHinmei.Gr
                pstrctPlan.Seq = pstrctHinmei.Seq
                pstrctPlan.OffDate = RTrim(strOffDate).PadRight(4, " "c)
                pstrctPlan.OffTime = RTrim(strOffTime).PadRight(4, " "c)       '0318
                pstrctPlan.PackSeq = RTrim(strPackSeq).PadRight(6, " "c)
                pstrctPlan.Line = RTrim(strLine).PadRight(2, " "c)           'HT02T1, 2009/08/25
                pstrctPlan.KasoLine = RTrim(strKasoLine).PadRight(2, " "c)      'HT02T1, 2009/08/25
                ' The TRANS key is rebuilt from the plan and gstrctCALNOREX. PalLctn is set to
                ' seven spaces, replacing the Dansa value loaded from SECTION.
                pstrctTrans.YYYYMMDD = pstrctPlan.YYYYMMDD
                pstrctTrans.SectionId = gstrctCALNOREX.strSectionID
                pstrctTrans.SectionCode = gstrctCALNOREX.strSection
                pstrctTrans.PalItemId = "A"
                pstrctTrans.PalItem = pstrctHinmei.Msc & pstrctHinmei.Gr
                pstrctTrans.PalLctn = Space(7)

                gstrctAlratraCase.Msc = pstrctPlan.Msc
                ' Msc_Disp inserts a hyphen after the fourth character: Msc ABCDEFG becomes
                ' ABCD-EFG.
                gstrctAlratraCase.Msc_Disp = Mid(pstrctPlan.Msc, 1, 4) & "-" & Mid(pstrctPlan.Msc, 5, 3)
                gstrctAlratraCase.Pnt = pstrctPlan.Pnt
                gstrctAlratraCase.Trm = pstrctPlan.Trm
                gstrctAlratraCase.Lot = pstrctPlan.Lot
                gstrctAlratraCase.Gr = pstrctPlan.Gr
                gstrctAlratraCase.Seq = pstrctPlan.Seq
                ' CaseNo joins Lot, Gr and Seq with hyphens. AlratraCaseNo below joins all six
                ' parts without separators, 20 characters with the padded widths above.
                gstrctAlratraCase.CaseNo = gstrctAlratraCase.Lot & "-" & gstrctAlratraCase.Gr & "-" & gstrctAlratraCase.Seq
                ' This date comes from the Kukuri column, not from the PLAN YYYYMMDD column.
                gstrctAlratraCase.YYYYMMDD = RTrim(strKukuri).PadRight(8, " "c)

                gstrctAlratraCase.Line = pstrctPlan.Line
                gstrctAlratraCase.AlratraCaseNo = gstrctAlratraCase.Msc & gstrctAlratraCase.Pnt & gstrctAlratraCase.Trm & gstrctAlratraCase.Lot & gstrctAlratraCase.Gr & gstrctAlratraCase.Seq

                ' Without pblnLoad, the TRANS key is reset to a blank SubWKItemId and a SubWKItem
                ' of Msc + Gr + ten zeros. That is 19 characters, like the carton form, and
                ' fSearchData2's next fSearchTrans probe uses it.
                If pblnLoad = False Then
                    pstrctTrans.SubWKItemId = Space(1)
                    pstrctTrans.SubWKItem = pstrctHinmei.Msc & pstrctHinmei.Gr & "0000000000"
                End If

            Else
                Exit Try

            End If

            fSearchPlan = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchPlan", ex.ToString)
            Exit Try
        End Try

    End Function

    ''' <summary>
    ''' Reads the TRANS row for the key in pstrctTrans. When its first five columns match after
    ''' trimming, it copies SubWKItemId, SubWKItem and PalLctn back into pstrctTrans and derives the
    ''' SPM key and carton range from SubWKItem. Returns 1 on a match and also when no row exists,
    ''' leaving the outputs untouched. Returns 0 when a row comes back with differing keys, and -1
    ''' on an exception.
    ''' </summary>
    Private Function fSearchTrans(ByVal pstrctHinmei As STRCT_KEY_HINMEI, _
                                  ByRef pstrctTrans As STRCT_KEY_TRANS, _
                                  ByRef pstrctSpm As STRCT_KEY_SPM, _
                                  ByRef pstrctPackCp As STRCT_SET_PACKCP) As Integer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSearchTrans
        '   %D  : G_CONST_CreateDate             = 2009/09/04
        '   %R  : G_CONST_Return
        '           1 : OK
        '           0 : NO FOUND
        '          -1 : DB ERR or Parameter ERR
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim strSelect As String
        Dim strKeyName() As String
        Dim strKeyValue() As String
        Dim intCount As Long

        Dim strYYYYMMDD As String
        Dim strSectionId As String
        Dim strSectionCode As String
        Dim strPalItemId As String
        Dim strPalItem As String
        Dim strPalLctn As String
        Dim strSubWKItem As String
        Dim strSubWKItemId As String
        Dim strSDayCnt As String

        Dim colHTRANS As Dictionary(Of String, String)    '(13/09)

        fSearchTrans = -1

        ReDim strKeyName(7)
        ReDim strKeyValue(7)

        Try

            strKeyName(0) = "YYYYMMDD"
            strKeyName(1) = "SectionId"
            strKeyName(2) = "SectionCode"
            strKeyName(3) = "PalItemId"
            strKeyName(4) = "PalItem"
            strKeyName(5) = "PalLctn"       '0226
            strKeyName(6) = "SubWKItem"
            strKeyName(7) = "SubWKItemId"

            strKeyValue(0) = pstrctTrans.YYYYMMDD
            strKeyValue(1) = pstrctTrans.SectionId
            strKeyValue(2) = pstrctTrans.SectionCode
            strKeyValue(3) = pstrctTrans.PalItemId
            strKeyValue(4) = pstrctTrans.PalItem
            strKeyValue(5) = pstrctTrans.PalLctn        '0226
            strKeyValue(6) = pstrctTrans.SubWKItem
            ' SubWKItemId is cut to one character after trimming, so an empty value becomes a
            ' single space in the query.
            strKeyValue(7) = RTrim(pstrctTrans.SubWKItemId).PadRight(1, " "c)

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"
            strSelect &= " and " & strKeyName(6) & " = " & "'" & strKeyValue(6) & "'"
            strSelect &= " and " & strKeyName(7) & " = " & "'" & strKeyValue(7) & "'"

            ' All eight keys go into the query, including the current SubWKItem and PalLctn.
            tmpStr = dbClient.Query("SELECT * FROM TRANS WHERE " & strSelect)

            colHTRANS = New Dictionary(Of String, String)
            strYYYYMMDD = ""
            strSectionId = ""
            strSectionCode = ""
            strPalItemId = ""
            strPalItem = ""
            strSubWKItemId = ""
            strSubWKItem = ""
            strPalLctn = ""
            strSDayCnt = ""

            If tmpStr.Count > 0 Then
                colHTRANS = tmpStr(0)

                Dim tmpTxt As String = Nothing

                If colHTRANS.TryGetValue(strKeyName(0), tmpTxt) = True Then strYYYYMMDD = RTrim(tmpTxt)
                If colHTRANS.TryGetValue(strKeyName(1), tmpTxt) = True Then strSectionId = RTrim(tmpTxt)
                If colHTRANS.TryGetValue(strKeyName(2), tmpTxt) = True Then strSectionCode = RTrim(tmpTxt)
                If colHTRANS.TryGetValue(strKeyName(3), tmpTxt) = True Then strPalItemId = RTrim(tmpTxt)
                If colHTRANS.TryGetValue(strKeyName(4), tmpTxt) = True Then strPalItem = RTrim(tmpTxt)             '0226
                If colHTRANS.TryGetValue("SubWKItemId", tmpTxt) = True Then strSubWKItemId = RTrim(tmpTxt)
                If colHTRANS.TryGetValue("SubWKItem", tmpTxt) = True Then strSubWKItem = RTrim(tmpTxt)
                If colHTRANS.TryGetValue("PalLctn", tmpTxt) = True Then strPalLctn = RTrim(tmpTxt)
                ' The YYYYMMDD column is read a second time into strSDayCnt, which becomes the SPM
                ' date key below.
                If colHTRANS.TryGetValue("YYYYMMDD", tmpTxt) = True Then strSDayCnt = RTrim(tmpTxt)

                intCount = 0
                ' Only date, section ID, section code, pallet item ID and pallet item are
                ' re-checked after trimming; PalLctn, SubWKItem and SubWKItemId are not compared
                ' here.
                If RTrim(strKeyValue(0)) = RTrim(strYYYYMMDD) AndAlso _
                   RTrim(strKeyValue(1)) = RTrim(strSectionId) AndAlso _
                   RTrim(strKeyValue(2)) = RTrim(strSectionCode) AndAlso _
                   RTrim(strKeyValue(3)) = RTrim(strPalItemId) AndAlso _
                   RTrim(strKeyValue(4)) = RTrim(strPalItem) Then         '0226

                    intCount = intCount + 1
                End If

                '***MATCH COUNT ,0***
                If intCount = 0 Then
                    ' A 0 leaves pstrctTrans and pstrctSpm as passed. fSearchData2 then reloads
                    ' PLAN with the reset TRANS key and probes again.
                    fSearchTrans = 0
                    Exit Try
                End If

                pstrctTrans.SubWKItemId = RTrim(strSubWKItemId).PadRight(1, " "c)
                pstrctTrans.SubWKItem = RTrim(strSubWKItem).PadRight(30, " "c)
                pstrctTrans.PalLctn = RTrim(strPalLctn).PadRight(7, " "c)
                pstrctSpm.YYYYMMDD = RTrim(strSDayCnt).PadRight(8, " "c)
                ' SubWKItem layout is Msc at 1-7, Gr at 8-9, CartonFrom at 10-14 and CartonTo at
                ' 15-19. For example, ABCDEFG01 followed by 00003 and 00007 gives Gr 01 and
                ' cartons 00003 to 00007. Msc is not padded, so a short SubWKItem gives a shorter
                ' value.
                pstrctSpm.Msc = Mid(strSubWKItem, 1, 7)
                pstrctSpm.Pnt = pstrctHinmei.Pnt
                pstrctSpm.Trm = pstrctHinmei.Trm
                pstrctSpm.Gr = Mid(strSubWKItem, 8, 2).PadRight(2, " "c)
                pstrctSpm.CartonFrom = Mid(strSubWKItem, 10, 5).PadRight(5, " "c)
                ' The carton bounds and pallet location are also kept in module fields for
                ' fUpdSection and wfCheckPackCP, which run later in fSearchData2.
                mstrCartonFrom = pstrctSpm.CartonFrom                           '(11/11)
                pstrctSpm.CartonTo = Mid(strSubWKItem, 15, 5).PadRight(5, " "c)
                mstrCartonTo = pstrctSpm.CartonTo
                pstrctSpm.TRANS_PalLctn = RTrim(strPalLctn).PadRight(7, " "c)
                mstrPalLctn = pstrctSpm.TRANS_PalLctn
            End If

            fSearchTrans = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchTrans", ex.ToString)
            Exit Try
        End Try

    End Function

    ''' <summary>
    ''' Writes the current plan back to the configured SECTION row. Mode 0 stores date, date plus
    ''' shift, the Hinmei, off date and time, line and pack sequence, plus the carton range and
    ''' pallet location held in the module fields. Mode 1 stores only the carton range and pallet
    ''' location from gstrctCALNOREX. Returns True only when the UPDATE changed at least one row.
    ''' </summary>
    Private Function fUpdSection(ByVal pintMode As Integer, ByVal pobjSetStruct As Object) As Boolean

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fUpdSection
        '   %D  : G_CONST_CreateDate             = 2009/09/07
        '   %R  : G_CONST_Return
        '           True  : OK
        '           False : DB ERR or Parameter ERR
        '   %A  : G_CONST_Argument
        '           pintMode = 0 : all data
        '                      1 : part data
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim strUPDATE As String

        Dim strKeyName() As String
        Dim strKeyValue() As String
        Dim strSelect As String

        Dim strItem_() As String
        Dim strValue_() As String

        fUpdSection = False

        ReDim strKeyName(2)
        ReDim strKeyValue(2)

        Try

            strKeyName(0) = "CenterCode"
            strKeyName(1) = "SectionID"
            strKeyName(2) = "Section"

            strKeyValue(0) = gstrctCALNOREX.strCenterCode
            strKeyValue(1) = gstrctCALNOREX.strSectionID
            strKeyValue(2) = gstrctCALNOREX.strSection

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"

            ' Both modes use the same three-key WHERE clause, so every SECTION row of the section
            ' receives the new values.
            If pintMode = 0 Then
                ReDim strItem_(9)
                ReDim strValue_(9)

                strItem_(0) = "YYYYMMDD"
                strItem_(1) = "YYYYMMDDS"
                strItem_(2) = "Hinmei"
                strItem_(3) = "OffDate"
                strItem_(4) = "OffTime"
                strItem_(5) = "CartonFrom"
                strItem_(6) = "CartonTo"
                strItem_(7) = "Line"
                strItem_(8) = "Seq"
                strItem_(9) = "Dansa"

                strValue_(0) = gstrctCALNOREX.YYYYMMDD
                strValue_(1) = gstrctCALNOREX.YYYYMMDDS
                ' Hinmei is assembled in the Msc, Pnt, Trm, Lot, Gr, Seq order that fSearchSection
                ' and fSearchSection2 split by position. The widths of these gstrctCALNOREX parts
                ' therefore decide where each part is read back from.
                strValue_(2) = gstrctCALNOREX.Msc & gstrctCALNOREX.Pnt & gstrctCALNOREX.Trm _
                             & gstrctCALNOREX.Lot & gstrctCALNOREX.Gr & gstrctCALNOREX.Seq
                strValue_(3) = gstrctCALNOREX.OffDate
                strValue_(4) = gstrctCALNOREX.OffTime
                ' The carton bounds and pallet location here come from the last fSearchTrans call,
                ' not from gstrctCALNOREX.
                strValue_(5) = mstrCartonFrom
                strValue_(6) = mstrCartonTo
                strValue_(7) = gstrctCALNOREX.Line
                strValue_(8) = gstrctCALNOREX.PackSeq
                strValue_(9) = mstrPalLctn

                strUPDATE = "UPDATE SECTION SET YYYYMMDD='" & strValue_(0) & "'" _
                                         & " , YYYYMMDDS='" & strValue_(1) & "'" _
                                         & " , Hinmei='" & strValue_(2) & "'" _
                                         & " , OffDate='" & strValue_(3) & "'" _
                                         & " , OffTime='" & strValue_(4) & "'" _
                                         & " , CartonFrom='" & strValue_(5) & "'" _
                                         & " , CartonTo='" & strValue_(6) & "'" _
                                         & " , Line='" & strValue_(7) & "'" _
                                         & " , Seq='" & strValue_(8) & "'" _
                                         & " , Dansa='" & strValue_(9) & "'" _
                                         & " WHERE " & strSelect
            ElseIf pintMode = 1 Then
                ReDim strItem_(2)
                ReDim strValue_(2)

                strItem_(0) = "CartonFrom"
                strItem_(1) = "CartonTo"
                strItem_(2) = "Dansa"

                ' Mode 1 takes all three values from gstrctCALNOREX, using TRANS_PalLctn for the
                ' Dansa column.
                strValue_(0) = gstrctCALNOREX.CartonFrom
                strValue_(1) = gstrctCALNOREX.CartonTo
                strValue_(2) = gstrctCALNOREX.TRANS_PalLctn

                strUPDATE = "UPDATE SECTION SET CartonFrom='" & strValue_(0) & "'" _
                            & " , CartonTo='" & strValue_(1) & "'" _
                            & " , Dansa='" & strValue_(2) & "'" _
                            & " WHERE " & strSelect
            End If

            affected_rows = dbClient.Execute(strUPDATE)
            If affected_rows = 0 Then
                Exit Try
            End If

            fUpdSection = True

        Catch ex As Exception
            sErrLog(gAppName, "fUpdSection", ex.ToString)
            Exit Try
        End Try
    End Function

    ''' <summary>
    ''' Expands the SPM rows (SubWKItemId C) or SUBSPM rows for the item and carton range into one
    ''' pack-plan entry per carton number. Rows are read in order until the first whose ten key
    ''' columns differ after trimming. Returns 1 with at least one entry, 0 when there are none, and
    ''' -1 on an exception. The entry count is also written to gstrctPPDisp.intNumOfCase.
    ''' </summary>
    Private Function fSearchSpm(ByVal pstrctHinmei As STRCT_KEY_HINMEI, _
                                ByVal pstrctSpm As STRCT_KEY_SPM, _
                                ByRef pstrctPackPlan() As STRCT_KEY_PACKPLAN, _
                                ByRef pstrctPackCp As STRCT_SET_PACKCP, _
                                ByRef pstrSubWkItemID As String) As Integer

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSearchSpm
        '   %D  : G_CONST_CreateDate             = 2009/08/05
        '   %R  : G_CONST_Return
        '           1 : OK
        '          -1 : DB ERR or Parameter ERR
        '           0 : HIT Count = 0
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim ix As Long
        Dim lngCartonF As Long
        Dim lngCartonT As Long
        Dim lngCount As Long

        Dim lngKUnit As Long
        Dim lngSetDaisu As Long

        Dim strSelect As String
        Dim strIndex As String
        Dim strTable As String
        Dim strKeyName() As String
        Dim strKeyValue() As String

        Dim strPicsType As String
        Dim strCstmId As String
        Dim strCstmCode As String
        Dim strYYYYMMDD As String
        Dim strMsc As String
        Dim strPnt As String
        Dim strTrm As String
        Dim strGr As String
        Dim strCartonF As String
        Dim strCartonT As String
        Dim strPartNo As String
        Dim strPartCL As String
        Dim strPartZnc As String
        Dim strCenterCode As String
        Dim strInz As String
        Dim strSetDaisu As String
        Dim strTume As String
        Dim strCartonType As String
        Dim strPartID As String
        Dim strHosoYou As String
        Dim strHosoTan As String
        Dim strHosoZai As String
        Dim strPartName As String

        Dim intCount As Integer

        Dim colHSPM As Dictionary(Of String, String)         '(13/09)

        fSearchSpm = -1

        ReDim strKeyName(13)
        ReDim strKeyValue(13)

        Try

            ' The ID loaded from TRANS selects the table; any value other than C, including a
            ' blank, uses SUBSPM.
            If pstrSubWkItemID = "C" Then
                strTable = "SPM"
                strIndex = "SPMKEY01"
            Else
                strTable = "SUBSPM"
                strIndex = "SUBSPMKEY01"
            End If

            strKeyName(0) = "YYYYMMDD"
            strKeyName(1) = "PicsType"
            strKeyName(2) = "CstmId"
            strKeyName(3) = "CstmCode"
            strKeyName(4) = "Msc"
            strKeyName(5) = "Pnt"
            strKeyName(6) = "Trm"
            strKeyName(7) = "Gr"
            strKeyName(8) = "CartonFrom"
            strKeyName(9) = "CartonTo"
            strKeyName(10) = "PartNo"
            strKeyName(11) = "PartID"
            strKeyName(12) = "PartCL"
            strKeyName(13) = "PartZnc"

            strKeyValue(0) = pstrctSpm.YYYYMMDD    'HIDUKE
            strKeyValue(1) = gstrctKDHT.strPackType
            strKeyValue(2) = gstrctKDHT.strCstmid
            strKeyValue(3) = gstrctKDHT.strCstmCode

            strKeyValue(4) = pstrctSpm.Msc
            strKeyValue(5) = pstrctSpm.Pnt
            strKeyValue(6) = pstrctSpm.Trm
            strKeyValue(7) = pstrctSpm.Gr                   '0318
            strKeyValue(8) = pstrctSpm.CartonFrom
            strKeyValue(9) = pstrctSpm.CartonTo
            ' PartNo, PartID, PartCL and PartZnc are matched against blanks of widths 10, 2, 2 and
            ' 1, so only rows holding blanks in those columns are returned.
            strKeyValue(10) = Space(10)
            strKeyValue(11) = Space(2)
            strKeyValue(12) = Space(2)
            strKeyValue(13) = Space(1)

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"
            strSelect &= " and " & strKeyName(6) & " = " & "'" & strKeyValue(6) & "'"
            strSelect &= " and " & strKeyName(7) & " = " & "'" & strKeyValue(7) & "'"
            strSelect &= " and " & strKeyName(8) & " = " & "'" & strKeyValue(8) & "'"
            strSelect &= " and " & strKeyName(9) & " = " & "'" & strKeyValue(9) & "'"
            strSelect &= " and " & strKeyName(10) & " = " & "'" & strKeyValue(10) & "'"
            strSelect &= " and " & strKeyName(11) & " = " & "'" & strKeyValue(11) & "'"
            strSelect &= " and " & strKeyName(12) & " = " & "'" & strKeyValue(12) & "'"
            strSelect &= " and " & strKeyName(13) & " = " & "'" & strKeyValue(13) & "'"

            ' The table name comes from the branch above; the rest of the WHERE clause is the same
            ' for both tables.
            tmpStr = dbClient.Query("SELECT * FROM " & strTable & " WHERE " & strSelect)

            colHSPM = New Dictionary(Of String, String)   '(13/09)
            strYYYYMMDD = ""
            strPicsType = ""
            strCstmId = ""
            strCstmCode = ""
            strMsc = ""
            strPnt = ""
            strTrm = ""
            strGr = ""
            strCartonF = ""
            strCartonT = ""
            strPartNo = ""
            strPartCL = ""
            strPartZnc = ""
            strCenterCode = ""
            strInz = ""
            strSetDaisu = ""
            strTume = ""
            strCartonType = ""
            strPartID = ""
            strHosoYou = ""
            strHosoTan = ""
            strHosoZai = ""
            strPartName = ""

            intCount = 0
            lngCount = 0

            If tmpStr.Count > 0 Then

                Do
                    colHSPM = tmpStr(intCount)

                    Dim tmpTxt As String = Nothing

                    If colHSPM.TryGetValue(strKeyName(0), tmpTxt) = True Then strYYYYMMDD = RTrim(tmpTxt)
                    If colHSPM.TryGetValue(strKeyName(1), tmpTxt) = True Then strPicsType = RTrim(tmpTxt)
                    If colHSPM.TryGetValue(strKeyName(2), tmpTxt) = True Then strCstmId = RTrim(tmpTxt)
                    If colHSPM.TryGetValue(strKeyName(3), tmpTxt) = True Then strCstmCode = RTrim(tmpTxt)
                    If colHSPM.TryGetValue(strKeyName(4), tmpTxt) = True Then strMsc = RTrim(tmpTxt)
                    If colHSPM.TryGetValue(strKeyName(5), tmpTxt) = True Then strPnt = RTrim(tmpTxt)
                    If colHSPM.TryGetValue(strKeyName(6), tmpTxt) = True Then strTrm = RTrim(tmpTxt)
                    If colHSPM.TryGetValue(strKeyName(7), tmpTxt) = True Then strGr = RTrim(tmpTxt)
                    If colHSPM.TryGetValue(strKeyName(8), tmpTxt) = True Then strCartonF = RTrim(tmpTxt)
                    If colHSPM.TryGetValue(strKeyName(9), tmpTxt) = True Then strCartonT = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("CartonFrom", tmpTxt) = True Then strCartonF = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("CartonTo", tmpTxt) = True Then strCartonT = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("YYYYMMDD", tmpTxt) = True Then strYYYYMMDD = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("Msc", tmpTxt) = True Then strMsc = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("Pnt", tmpTxt) = True Then strPnt = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("Trm", tmpTxt) = True Then strTrm = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("Gr", tmpTxt) = True Then strGr = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("PartNo", tmpTxt) = True Then strPartNo = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("PartCL", tmpTxt) = True Then strPartCL = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("PartZnc", tmpTxt) = True Then strPartZnc = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("CenterCode", tmpTxt) = True Then strCenterCode = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("Inz", tmpTxt) = True Then strInz = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("SetDaisu", tmpTxt) = True Then strSetDaisu = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("CartonTume", tmpTxt) = True Then strTume = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("CartonType", tmpTxt) = True Then strCartonType = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("PartID", tmpTxt) = True Then strPartID = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("HosoYou", tmpTxt) = True Then strHosoYou = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("HosoTan", tmpTxt) = True Then strHosoTan = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("HosoZai", tmpTxt) = True Then strHosoZai = RTrim(tmpTxt)
                    If colHSPM.TryGetValue("PartName", tmpTxt) = True Then strPartName = RTrim(tmpTxt)

                    ' A row is used only if date, pack type, customer ID and code, Msc, Pnt, Trm,
                    ' Gr and both carton bounds equal the query values after trimming. The first
                    ' mismatch ends the scan, so later rows are not examined.
                    If (RTrim(strKeyValue(0)) = RTrim(strYYYYMMDD)) AndAlso _
                       (RTrim(strKeyValue(1)) = RTrim(strPicsType)) AndAlso _
                       (RTrim(strKeyValue(2)) = RTrim(strCstmId)) AndAlso _
                       (RTrim(strKeyValue(3)) = RTrim(strCstmCode)) AndAlso _
                       (RTrim(strKeyValue(4)) = RTrim(strMsc)) AndAlso _
                       (RTrim(strKeyValue(5)) = RTrim(strPnt)) AndAlso _
                       (RTrim(strKeyValue(6)) = RTrim(strTrm)) AndAlso _
                       (RTrim(strKeyValue(7)) = RTrim(strGr)) AndAlso _
                       (RTrim(strKeyValue(8)) = RTrim(strCartonF)) AndAlso _
                       (RTrim(strKeyValue(9)) = RTrim(strCartonT)) Then

                        ' Each carton number from the lower to the upper bound becomes one entry:
                        ' bounds 00003 and 00005 give CartonNo 00003, 00004 and 00005. A lower
                        ' bound above the upper gives none, and non-numeric bounds throw, so the
                        ' method returns -1.
                        lngCartonF = CLng(strCartonF)
                        lngCartonT = CLng(strCartonT)

                        '***CARTON NO BREAK***
                        For ix = lngCartonF To lngCartonT

                            '***ADD ARRAY***
                            ReDim Preserve pstrctPackPlan(lngCount)

                            '***SET STRUCTURE ITEMS***
                            pstrctPackPlan(lngCount).Product = strYYYYMMDD                   '(11/11)
                            ' Alratra is Msc(7) + Pnt(3) + Trm(3), 13 characters, and
                            ' fSearchPackPlan uses it as a PACKPLAN key.
                            pstrctPackPlan(lngCount).Alratra = RTrim(strMsc).PadRight(7, " "c) & RTrim(strPnt).PadRight(3, " "c) & RTrim(strTrm).PadRight(3, " "c)
                            ' CaseNo takes Lot and Seq from the Hinmei argument but Gr from the
                            ' row.
                            pstrctPackPlan(lngCount).CaseNo = pstrctHinmei.Lot & RTrim(strGr).PadRight(2, " "c) & pstrctHinmei.Seq
                            pstrctPackPlan(lngCount).CartonNo = CStr(ix).PadLeft(5, "0"c)
                            ' ItemCode is PartNo(10) + PartCL(2) + PartZnc(1), 13 characters;
                            ' fSearchSubSPM cuts it apart again at these positions.
                            pstrctPackPlan(lngCount).ItemCode = RTrim(strPartNo).PadRight(10, " "c) & RTrim(strPartCL).PadRight(2, " "c) & RTrim(strPartZnc).PadRight(1, " "c)
                            pstrctPackPlan(lngCount).CenterCode = RTrim(strCenterCode).PadRight(5, " "c)

                            '***SPM***
                            If IsNumeric(strInz) Then
                                ' A non-numeric Inz or SetDaisu counts as 1. Inz 4 and SetDaisu 3
                                ' give CaseQty 00012, while Inz 4 with a blank SetDaisu gives
                                ' 00004.
                                lngKUnit = CLng(strInz)
                            Else
                                lngKUnit = 1
                            End If
                            If IsNumeric(strSetDaisu) Then
                                lngSetDaisu = CLng(strSetDaisu)
                            Else
                                lngSetDaisu = 1
                            End If

                            If IsNumeric(strTume) Then
                                ' Tume, the total that fSearchPackPlan compares its summed line
                                ' quantities with, defaults to 0 when not numeric.
                                pstrctPackPlan(lngCount).Tume = CLng(strTume)
                            Else
                                pstrctPackPlan(lngCount).Tume = 0
                            End If

                            pstrctPackPlan(lngCount).SPM_PicsType = gstrctKDHT.strPackType
                            pstrctPackPlan(lngCount).SPM_CstmId = gstrctKDHT.strCstmid
                            pstrctPackPlan(lngCount).SPM_CstmCode = gstrctKDHT.strCstmCode
                            pstrctPackPlan(lngCount).SPM_ItemInCode = RTrim(strPartNo).PadRight(10, " "c) & _
                                                            RTrim(strPartCL).PadRight(2, " "c) & _
                                                            RTrim(strPartZnc).PadRight(1, " "c)
                            pstrctPackPlan(lngCount).SPM_ItemInCodeDisp = fDispItemChg(DispItemChg.ToLorvitra, pstrctPackPlan(lngCount).SPM_ItemInCode)  '(2011/07/01)
                            ' PackQtyP keeps the raw Tume text zero-filled to five characters, so
                            ' 12 becomes 00012.
                            pstrctPackPlan(lngCount).SPM_PackQtyP = RTrim(strTume).PadLeft(5, "0"c)
                            pstrctPackPlan(lngCount).SPM_CaseQty = CStr(lngKUnit * lngSetDaisu).PadLeft(5, "0"c)
                            pstrctPackPlan(lngCount).SPM_CartonType = RTrim(strCartonType).PadRight(3, " "c)
                            ' HosoYou and HosoTan are padded on the right with zeros, so 1 becomes
                            ' 10 and 25 becomes 25000.
                            pstrctPackPlan(lngCount).SPM_HosoYou = RTrim(strHosoYou).PadRight(2, "0"c)
                            pstrctPackPlan(lngCount).SPM_HosoTan = RTrim(strHosoTan).PadRight(5, "0"c)
                            pstrctPackPlan(lngCount).SPM_HosoZai = RTrim(strHosoZai).PadRight(3, " "c)
                            pstrctPackPlan(lngCount).SPM_Inz = RTrim(strInz).PadRight(5, " "c)
                            pstrctPackPlan(lngCount).SPM_SetDaisu = RTrim(strSetDaisu).PadRight(3, " "c)
                            pstrctPackPlan(lngCount).SPM_PartID = RTrim(strPartID).PadRight(2, " "c)
                            ' Every entry gets item ID P, which fSearchPackPlan passes on as its
                            ' ItemID key.
                            pstrctPackPlan(lngCount).ItemID = "P"

                            ' lngCount runs across all matching rows, so entries from several SPM
                            ' rows are appended one after another in the same array.
                            lngCount = lngCount + 1
                        Next

                    Else
                        Exit Do
                    End If

                    intCount = intCount + 1
                    If tmpStr.Count = intCount Then
                        Exit Do
                    End If
                Loop
            End If
            ' Written before the zero check, so the display count changes even when nothing
            ' matched. fSearchData2 later overwrites it from the carton bounds.
            gstrctPPDisp.intNumOfCase = lngCount

            If lngCount = 0 Then
                fSearchSpm = 0
                Exit Try
            End If

            fSearchSpm = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchSpm", ex.ToString)
            Exit Try
        End Try

    End Function

    ''' <summary>
    ''' Collects the PACKPLAN lines for one carton entry into pstrctStock and checks that their
    ''' quantities add up to the entry's Tume. Rows are read until the first whose eleven key
    ''' columns differ after trimming; only rows with the entry's PartID are kept. Returns 1 when
    ''' lines were stored and sum to Tume, or when the SUBSPM check found a sub item. Returns 0 when
    ''' no lines were stored or the sum differs, and -1 on an exception or a failed SUBSPM check.
    ''' </summary>
    Private Function fSearchPackPlan(ByVal pstrctHinmei As STRCT_KEY_HINMEI, ByVal pstrctPackPlan As STRCT_KEY_PACKPLAN, _
                                     ByRef pstrctStock() As STRCT_KEY_STOCK, ByRef pstrctPackCp As STRCT_SET_PACKCP, _
                                     ByVal pstrSubWkItemID As String, _
                                     ByVal pstrctSPM As STRCT_KEY_SPM) As Integer                                         '(13/09)

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSearchPackPlan
        '   %D  : G_CONST_CreateDate             = 2009/09/09
        '   %R  : G_CONST_Return
        '           1 : OK
        '          -1 : DB ERR or Parameter ERR
        '           0 : HIT Count = 0
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim strSelect As String
        Dim strKeyName() As String
        Dim strKeyValue() As String
        Dim intCount As Integer

        Dim lngCaseSu As Long

        Dim strKey As String

        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strDate As String
        Dim strLine As String
        Dim strAlratra As String
        Dim strCaseNo As String
        Dim strCartonNo As String
        Dim strItemID As String
        Dim strItemCode As String
        Dim strBhk As String
        Dim strShime As String
        Dim strDuNo As String
        Dim strShNo As String
        Dim strSNo As String
        Dim lngNumOfStock As Long
        Dim flgSubItemCP As Boolean = False
        Dim flgMakeSubItemCP As Boolean = False

        Dim strTume As String
        Dim strTempSerial As String
        Dim strPartID As String
        Dim strPartName As String
        Dim strProduct As String
        Dim strPackSeq As String
        Dim strCaseType As String

        Dim colHPACKPLAN As Dictionary(Of String, String)         '(13/09)

        fSearchPackPlan = -1

        ReDim strKeyName(12)
        ReDim strKeyValue(12)

        Try

            strKeyName(0) = "PicsType"
            strKeyName(1) = "Cstmid"
            strKeyName(2) = "CstmCode"
            strKeyName(3) = "CenterCode"
            strKeyName(4) = "Date"
            strKeyName(5) = "Line"
            strKeyName(6) = "Alratra"
            strKeyName(7) = "CaseNo"
            strKeyName(8) = "CartonNo"
            strKeyName(9) = "ItemID"
            strKeyName(10) = "ItemCode"
            strKeyName(11) = "SerialNo"
            strKeyName(12) = "TempSerial"

            strKeyValue(0) = pstrctPackPlan.SPM_PicsType
            strKeyValue(1) = pstrctPackPlan.SPM_CstmId
            strKeyValue(2) = pstrctPackPlan.SPM_CstmCode
            strKeyValue(3) = pstrctPackPlan.CenterCode
            ' The Date key is the nine-character ProductDate + Shift pair taken from SECTION, the
            ' same layout as YYYYMMDDS.
            strKeyValue(4) = pstrctPackCp.ProductDate & pstrctPackCp.Shift
            strKeyValue(5) = pstrctPackCp.Line
            strKeyValue(6) = pstrctPackPlan.Alratra

            strKeyValue(7) = pstrctPackPlan.CaseNo

            ' For SubWkItemID B the carton key is 00000 instead of the entry's carton number, so
            ' every carton entry of the range reads the same PACKPLAN lines.
            If RTrim(pstrSubWkItemID) = "B" Then
                strKeyValue(8) = "00000"
            Else
                strKeyValue(8) = pstrctPackPlan.CartonNo
            End If

            strKeyValue(9) = pstrctPackPlan.ItemID
            strKeyValue(10) = pstrctPackPlan.ItemCode

            ' SerialNo and TempSerial are matched against six blanks.
            strKeyValue(11) = Space(6)
            strKeyValue(12) = Space(6)

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"
            strSelect &= " and " & strKeyName(6) & " = " & "'" & strKeyValue(6) & "'"
            strSelect &= " and " & strKeyName(7) & " = " & "'" & strKeyValue(7) & "'"
            strSelect &= " and " & strKeyName(8) & " = " & "'" & strKeyValue(8) & "'"
            strSelect &= " and " & strKeyName(9) & " = " & "'" & strKeyValue(9) & "'"
            strSelect &= " and " & strKeyName(10) & " = " & "'" & strKeyValue(10) & "'"
            strSelect &= " and " & strKeyName(11) & " = " & "'" & strKeyValue(11) & "'"
            strSelect &= " and " & strKeyName(12) & " = " & "'" & strKeyValue(12) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKPLAN WHERE " & strSelect)

            colHPACKPLAN = New Dictionary(Of String, String)      '(13/09)
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strCenterCode = ""
            strDate = ""
            strLine = ""
            strAlratra = ""
            strCaseNo = ""
            strCartonNo = ""
            strItemID = ""
            strItemCode = ""
            strPartID = ""
            strBhk = ""
            strShime = ""
            strDuNo = ""
            strShNo = ""
            strSNo = ""
            strTume = ""
            strPartName = ""
            strProduct = ""
            strPackSeq = ""
            strCaseType = ""
            strTempSerial = ""

            intCount = 0
            ' Rows are scanned in order; the first row whose keys differ ends the scan even if
            ' later rows would match.
            If tmpStr.Count > 0 Then

                Do
                    colHPACKPLAN = tmpStr(intCount)

                    Dim tmpTxt As String = Nothing
                    If colHPACKPLAN.TryGetValue(strKeyName(0), tmpTxt) = True Then strPicsType = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue(strKeyName(1), tmpTxt) = True Then strCstmid = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue(strKeyName(2), tmpTxt) = True Then strCstmCode = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue(strKeyName(3), tmpTxt) = True Then strCenterCode = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue(strKeyName(4), tmpTxt) = True Then strDate = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue(strKeyName(5), tmpTxt) = True Then strLine = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue(strKeyName(6), tmpTxt) = True Then strAlratra = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue(strKeyName(7), tmpTxt) = True Then strCaseNo = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue(strKeyName(8), tmpTxt) = True Then strCartonNo = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue(strKeyName(9), tmpTxt) = True Then strItemID = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue(strKeyName(10), tmpTxt) = True Then strItemCode = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue("PartID", tmpTxt) = True Then strPartID = RTrim(tmpTxt)

                    If colHPACKPLAN.TryGetValue("PicsType", tmpTxt) = True Then strPicsType = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue("Cstmid", tmpTxt) = True Then strCstmid = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue("CstmCode", tmpTxt) = True Then strCstmCode = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue("Bhk", tmpTxt) = True Then strBhk = RTrim(tmpTxt)
                    ' strShime receives CenterCode, strDuNo ItemID, strShNo ItemCode and strSNo
                    ' BunkatuJ; these feed the stock entry built below.
                    If colHPACKPLAN.TryGetValue("CenterCode", tmpTxt) = True Then strShime = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue("ItemID", tmpTxt) = True Then strDuNo = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue("ItemCode", tmpTxt) = True Then strShNo = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue("BunkatuJ", tmpTxt) = True Then strSNo = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue("PartID", tmpTxt) = True Then strPartID = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue("Tume", tmpTxt) = True Then strTume = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue("PartName", tmpTxt) = True Then strPartName = RTrim(tmpTxt)  '0308
                    If colHPACKPLAN.TryGetValue("Product", tmpTxt) = True Then strProduct = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue("PackSeq", tmpTxt) = True Then strPackSeq = RTrim(tmpTxt)
                    If colHPACKPLAN.TryGetValue("CaseType", tmpTxt) = True Then strCaseType = RTrim(tmpTxt)  '0308
                    If colHPACKPLAN.TryGetValue("TempSerial", tmpTxt) = True Then strTempSerial = RTrim(tmpTxt)  '0308

                    '***Guard condition APPROVED***
                    If (RTrim(strKeyValue(0)) = RTrim(strPicsType)) AndAlso _
                       (RTrim(strKeyValue(1)) = RTrim(strCstmid)) AndAlso _
                       (RTrim(strKeyValue(2)) = RTrim(strCstmCode)) AndAlso _
                       (RTrim(strKeyValue(3)) = RTrim(strCenterCode)) AndAlso _
                       (RTrim(strKeyValue(4)) = RTrim(strDate)) AndAlso _
                       (RTrim(strKeyValue(5)) = RTrim(strLine)) AndAlso _
                       (RTrim(strKeyValue(6)) = RTrim(strAlratra)) AndAlso _
                       (RTrim(strKeyValue(7)) = RTrim(strCaseNo)) AndAlso _
                       (RTrim(strKeyValue(8)) = RTrim(strCartonNo)) AndAlso _
                       (RTrim(strKeyValue(9)) = RTrim(strItemID)) AndAlso _
                       (RTrim(strKeyValue(10)) = RTrim(strItemCode)) Then

                        '*** STRUCTURE ADD ***
                        If RTrim(pstrctPackPlan.SPM_PartID) = RTrim(strPartID) Then

                            ' When the carton key is 00000 and the ID is C, SUBSPM decides. A hit
                            ' sets both flags, so the line is not stored but the method can still
                            ' succeed; a miss stores it; an error ends with -1.
                            If (strKeyValue(8) = "00000" AndAlso RTrim(pstrSubWkItemID) = "C") Then
                                '２Ｓ貼付の必要有無を調査する。
                                Select Case fSearchSubSPM(pstrctSPM, pstrctPackPlan)
                                    Case 1
                                        flgSubItemCP = True
                                        flgMakeSubItemCP = True
                                    Case 0
                                        flgMakeSubItemCP = False
                                    Case Else
                                        Exit Try
                                End Select
                            Else
                                flgMakeSubItemCP = False
                            End If

                            If flgMakeSubItemCP = False Then
                                ' ReDim Preserve resizes the array to exactly the number of lines
                                ' stored so far, starting from index 0.
                                ReDim Preserve pstrctStock(lngNumOfStock)
                                '***SET STRUCTURE ITEMS***
                                pstrctStock(lngNumOfStock).PicsType = RTrim(strPicsType).PadRight(2, " "c)
                                pstrctStock(lngNumOfStock).Cstmid = RTrim(strCstmid).PadRight(2, " "c)
                                pstrctStock(lngNumOfStock).CstmCode = RTrim(strCstmCode).PadRight(8, " "c)
                                pstrctStock(lngNumOfStock).Bhk = RTrim(strBhk).PadRight(3, " "c)
                                pstrctStock(lngNumOfStock).CenterCode = RTrim(strShime).PadRight(5, " "c)
                                pstrctStock(lngNumOfStock).ItemID = RTrim(strDuNo).PadRight(1, " "c)
                                pstrctStock(lngNumOfStock).ItemCode = RTrim(strShNo).PadRight(30, " "c)
                                ' Qty is BunkatuJ zero-filled to five, so 7 becomes 00007;
                                ' fSearchStock later matches it exactly against STOCK Qty.
                                pstrctStock(lngNumOfStock).Qty = RTrim(strSNo).PadLeft(5, "0"c)               '0418

                                pstrctStock(lngNumOfStock).PACKPLAN_PartID = RTrim(strPartID).PadRight(2, " "c)
                                pstrctStock(lngNumOfStock).PACKPLAN_Tume = RTrim(strTume).PadRight(5, " "c)
                                pstrctStock(lngNumOfStock).PACKPLAN_PartName = RTrim(strPartName).PadRight(30, " "c) '0308
                                ' Product keeps only its first six characters. The same value goes
                                ' to mstrProductPP for fMakeDelivery, so the last stored line
                                ' decides it.
                                pstrctStock(lngNumOfStock).Product = Mid(strProduct, 1, 6).PadRight(6, " "c)         '(11/11)
                                mstrProductPP = pstrctStock(lngNumOfStock).Product                           '(11/11)
                                pstrctStock(lngNumOfStock).PACKPLAN_PackNo = RTrim(strPackSeq).PadRight(6, " "c)
                                pstrctStock(lngNumOfStock).PACKPLAN_CaseType = RTrim(strCaseType).PadRight(3, " "c)   '0308

                                '***ADD EVERY LOOP***
                                strKey = RTrim(strSNo).PadLeft(5, "0"c)                        '3月16日 追加
                                ' Summed quantities: lines with BunkatuJ 5 and 7 give 12, which
                                ' must equal the entry's Tume for a result of 1. A non-numeric
                                ' value adds nothing.
                                If IsNumeric(strKey) = True Then
                                    lngCaseSu = lngCaseSu + CLng(strKey)
                                Else
                                    lngCaseSu = lngCaseSu + 0
                                End If
                                ' TempSerial is padded to five characters and later copied into
                                ' the PACKAJ TempSerial column by fSetPackCp.
                                pstrctStock(lngNumOfStock).PACKPLAN_TempSerial = RTrim(strTempSerial).PadRight(5, " "c)    '0308

                                lngNumOfStock = lngNumOfStock + 1
                            End If

                        End If
                    Else
                        Exit Do
                    End If

                    intCount = intCount + 1
                    If tmpStr.Count = intCount Then
                        Exit Do
                    End If
                Loop

            End If

            ' No stored lines and no sub item give 0, which makes fSearchData2 stop.
            If lngNumOfStock = 0 Then
                If flgSubItemCP = False Then
                    fSearchPackPlan = 0
                    Exit Try
                End If
            End If

            ' A quantity mismatch fails only when lines were stored and no sub item was found.
            ' With 20 expected and lines of 5 and 7, the result is 0.
            If lngCaseSu <> pstrctPackPlan.Tume Then
                If lngNumOfStock <> 0 Then
                    If flgSubItemCP = False Then
                        fSearchPackPlan = 0
                        Exit Try
                    End If
                End If
            End If

            fSearchPackPlan = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchPackPlan", ex.ToString)
            Exit Try
        End Try

    End Function

    Private Function fSearchWKNumber(ByVal pstrWorkNo As String, ByRef pstrMaker As String, ByRef pstrNohinno As String) As Integer
    End Function

    Private Function fSearchJump(ByVal pstrMaker As String, ByVal pstrNohinno As String, ByRef pstrS6030 As String) As Integer
    End Function

    ''' <summary>
    ''' Finds one free STOCK row (ZaikoStatus 3) for a PACKPLAN line, marks it taken (ZaikoStatus 5)
    ''' and sets its pair location. When no row matches, it gives the line a B serial instead. The
    ''' match needs the exact quantity and, except for program IDs G_CONST_PGID_3000 and
    ''' G_CONST_PGID_7000, the case type. Returns 1 when reserved, 0 when a B serial was assigned,
    ''' and -1 on a failed update, location lookup or exception.
    ''' </summary>
    Private Function fSearchStock(ByVal pstrctHinmei As STRCT_KEY_HINMEI, ByVal pstrctPackPlan As STRCT_KEY_PACKPLAN, _
                                  ByRef pstrctStock As STRCT_KEY_STOCK, ByRef pstrctPackCp As STRCT_SET_PACKCP, _
                                  ByRef plngBSerial As Long) As Integer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSearchStock
        '   %D  : G_CONST_CreateDate             = 2009/09/09
        '   %R  : G_CONST_Return
        '           1 : OK
        '          -1 : DB ERR or Parameter ERR
        '           0 : HIT Count = 0
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim lngNohinSu As Long

        Dim strSelect As String
        Dim strKeyName() As String
        Dim strKeyValue() As String
        Dim strKeyName_(0) As String
        Dim strKeyValue_(0) As String
        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strBunkatuJ As String
        Dim strItemID As String
        Dim strItemCode As String
        Dim strZaikoStatus As String
        Dim strQty As String
        Dim strStockDate As String
        Dim strStockTime As String
        Dim strSerialNo As String
        Dim strCartonType As String
        Dim strLocation As String
        Dim strUPDATE As String
        Dim colHSTOCK As Dictionary(Of String, String)     '(13/09)

        Dim intRet As Integer

        fSearchStock = -1
        ReDim strKeyName(12)
        ReDim strKeyValue(12)

        Try

            strKeyName(0) = "PicsType"
            strKeyName(1) = "Cstmid"
            strKeyName(2) = "CstmCode"
            strKeyName(3) = "CenterCode"
            strKeyName(4) = "Bhk"
            strKeyName(5) = "Itemid"
            strKeyName(6) = "ItemCode"                                     '0318
            strKeyName(7) = "ZaikoStatus"
            strKeyName(8) = "Qty"
            strKeyName(9) = "CartonType"                                   '0315
            strKeyName(10) = "StockDate"                                     '0409
            strKeyName(11) = "StockTime"                                     '0409
            strKeyName(12) = "SerialNo"

            strKeyValue(0) = pstrctStock.PicsType
            strKeyValue(1) = pstrctStock.Cstmid
            strKeyValue(2) = pstrctStock.CstmCode
            strKeyValue(3) = pstrctStock.CenterCode
            strKeyValue(4) = pstrctStock.Bhk
            strKeyValue(5) = pstrctStock.ItemID
            strKeyValue(6) = pstrctStock.ItemCode
            ' Status 3 is the value searched for and 5 the value written after taking the row;
            ' both fSearchStock2 overloads use the same pair.
            strKeyValue(7) = "3"
            strKeyValue(8) = pstrctStock.Qty

            ' For these two program IDs the case type is blank in the query and is not required to
            ' match in the check below.
            If gstrctKDHT.strPrgID = G_CONST_PGID_3000 OrElse gstrctKDHT.strPrgID = G_CONST_PGID_7000 Then
                strKeyValue(9) = Space(3)
            Else
                strKeyValue(9) = pstrctStock.PACKPLAN_CaseType              '0409
            End If

            ' StockDate, StockTime and SerialNo are matched against blanks in the search. The
            ' values of the row found are put into the key afterwards for the UPDATE.
            strKeyValue(10) = Space(8)                                       '0409
            strKeyValue(11) = Space(4)                                       '0409
            strKeyValue(12) = Space(6)

            ' select文を作成
            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"          'Itemid
            strSelect &= " and " & strKeyName(6) & " = " & "'" & strKeyValue(6) & "'"             '0318
            strSelect &= " and " & strKeyName(7) & " = " & "'" & strKeyValue(7) & "'"
            strSelect &= " and " & strKeyName(8) & " = " & "'" & strKeyValue(8) & "'"
            strSelect &= " and " & strKeyName(9) & " = " & "'" & strKeyValue(9) & "'"
            strSelect &= " and " & strKeyName(10) & " = " & "'" & strKeyValue(10) & "'"          '0409
            strSelect &= " and " & strKeyName(11) & " = " & "'" & strKeyValue(11) & "'"           '0409
            strSelect &= " and " & strKeyName(12) & " = " & "'" & strKeyValue(12) & "'"           '0409

            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strSelect)

            colHSTOCK = New Dictionary(Of String, String)
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strCenterCode = ""
            strBunkatuJ = ""
            strItemID = ""
            strItemCode = ""
            strZaikoStatus = ""
            strQty = ""
            strCartonType = ""
            strStockDate = ""
            strStockTime = ""
            strSerialNo = ""
            strLocation = ""
            strCartonType = ""
            strUPDATE = ""

            If tmpStr.Count > 0 Then
                ' Only the first returned row is examined; if it fails the checks, no other row is
                ' tried.
                colHSTOCK = tmpStr(0)

                Dim tmpTxt As String = Nothing

                If colHSTOCK.TryGetValue(strKeyName(0), tmpTxt) = True Then strPicsType = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(1), tmpTxt) = True Then strCstmid = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(2), tmpTxt) = True Then strCstmCode = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(3), tmpTxt) = True Then strCenterCode = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(4), tmpTxt) = True Then strBunkatuJ = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(5), tmpTxt) = True Then strItemID = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(6), tmpTxt) = True Then strItemCode = RTrim(tmpTxt)          '0318
                If colHSTOCK.TryGetValue(strKeyName(7), tmpTxt) = True Then strZaikoStatus = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(8), tmpTxt) = True Then strQty = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(9), tmpTxt) = True Then strCartonType = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("StockDate", tmpTxt) = True Then strStockDate = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("StockTime", tmpTxt) = True Then strStockTime = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("SerialNo", tmpTxt) = True Then strSerialNo = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("Location", tmpTxt) = True Then strLocation = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("CartonType", tmpTxt) = True Then strCartonType = RTrim(tmpTxt)

                '***GUARD CONDITION APPROVED***
                If (RTrim(strKeyValue(0)) = RTrim(strPicsType)) AndAlso _
                   (RTrim(strKeyValue(1)) = RTrim(strCstmid)) AndAlso _
                   (RTrim(strKeyValue(2)) = RTrim(strCstmCode)) AndAlso _
                   (RTrim(strKeyValue(3)) = RTrim(strCenterCode)) AndAlso _
                   (RTrim(strKeyValue(4)) = RTrim(strBunkatuJ)) AndAlso _
                   (RTrim(strKeyValue(5)) = RTrim(strItemID)) AndAlso _
                   (RTrim(strKeyValue(6)) = RTrim(strItemCode)) AndAlso _
                   (RTrim(strKeyValue(7)) = RTrim(strZaikoStatus)) AndAlso _
                   (RTrim(strKeyValue(8)) = RTrim(strQty)) Then

                    ' With a matching key, the case type must also match unless the program ID is
                    ' one of the two exempt ones. The row's own case type is then used in the
                    ' UPDATE key.
                    If RTrim(strKeyValue(9)) = RTrim(strCartonType) OrElse _
                       gstrctKDHT.strPrgID = G_CONST_PGID_3000 OrElse gstrctKDHT.strPrgID = G_CONST_PGID_7000 Then '0409

                        pstrctStock.StockDate = RTrim(strStockDate).PadRight(8, " "c)                     '1014
                        pstrctStock.StockTime = RTrim(strStockTime).PadRight(4, " "c)                     '1014
                        pstrctStock.SerialNo = RTrim(strSerialNo).PadRight(6, " "c)
                        pstrctStock.Location = RTrim(strLocation).PadRight(5, " "c)

                        strKeyValue(9) = RTrim(strCartonType).PadRight(3, " "c)

                        ' lngNohinSu can only be 0 or 1 here, since one row at most is examined.
                        lngNohinSu = lngNohinSu + 1   '0409

                    End If
                End If
            End If

            If lngNohinSu = 0 Then

                ' Each unmatched line takes the next B serial from the caller's counter, which
                ' goes back to 1 instead of reaching 9999. A counter at 41 gives B00042, and one
                ' at 9998 becomes 9999, is reset to 1 and gives B00001.
                plngBSerial = plngBSerial + 1
                If plngBSerial = 9999 Then
                    plngBSerial = 1
                End If

                pstrctStock.SerialNo = "B" & CStr(plngBSerial).PadLeft(5, "0"c)
                ' The question-mark location is what fSetPackCp checks to set PickFlag 0 and build
                ' a PlanSerial from the B serial.
                pstrctStock.LOCATION_PairLocation = fStrRepeat(5, "?")
                pstrctStock.Location = fStrRepeat(5, "?")
                fSearchStock = 0
                Exit Try
            End If

            ' The key now carries the date, time and serial of the row found, so the UPDATE
            ' targets that row and not the blank-keyed search.
            strKeyValue(10) = pstrctStock.StockDate
            strKeyValue(11) = pstrctStock.StockTime
            strKeyValue(12) = pstrctStock.SerialNo

            ' update文を作成
            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"          'Itemid
            strSelect &= " and " & strKeyName(6) & " = " & "'" & strKeyValue(6) & "'"
            strSelect &= " and " & strKeyName(7) & " = " & "'" & strKeyValue(7) & "'"
            strSelect &= " and " & strKeyName(8) & " = " & "'" & strKeyValue(8) & "'"
            strSelect &= " and " & strKeyName(9) & " = " & "'" & strKeyValue(9) & "'"  '0409
            strSelect &= " and " & strKeyName(10) & " = " & "'" & strKeyValue(10) & "'"          '0409
            strSelect &= " and " & strKeyName(11) & " = " & "'" & strKeyValue(11) & "'"           '0409
            strSelect &= " and " & strKeyName(12) & " = " & "'" & strKeyValue(12) & "'"           '0409

            ' The UPDATE names all 13 keys, including the case type taken from the row.
            strUPDATE = "UPDATE STOCK SET ZaikoStatus='" & "5" & "'" & " WHERE " & strSelect

            affected_rows = dbClient.Execute(strUPDATE)
            If affected_rows = 0 Then
                Exit Try
            End If

            ' fSearchLocation fills LOCATION_PairLocation and returns 1 unless it throws, so a
            ' failure here means an exception was logged there.
            intRet = fSearchLocation(pstrctStock, pstrctPackCp)
            If intRet < 1 Then
                Exit Try
            End If

            fSearchStock = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchStock", ex.ToString)
            Exit Try
        End Try

    End Function

    ''' <summary>
    ''' Like fSearchStock, but without requiring a quantity or case type. It takes the first free
    ''' STOCK row for the item, copies its date, time, serial, location and quantity into
    ''' pstrctStock, and reserves it with ZaikoStatus 5. The same B-serial fallback and return codes
    ''' as fSearchStock apply.
    ''' </summary>
    Private Function fSearchStock2(ByVal pstrctHinmei As STRCT_KEY_HINMEI, ByVal pstrctPackPlan As STRCT_KEY_PACKPLAN, _
                                  ByRef pstrctStock As STRCT_KEY_STOCK, ByRef pstrctPackCp As STRCT_SET_PACKCP, _
                                  ByRef plngBSerial As Long) As Integer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSearchStock2
        '   %D  : G_CONST_CreateDate             = 2009/09/16
        '   %R  : G_CONST_Return
        '           1 : OK
        '          -1 : DB ERR or Parameter ERR
        '           0 : HIT Count = 0
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim lngNohinSu As Long              '2010/03/04

        Dim strSelect As String
        Dim strKeyName() As String
        Dim strKeyValue() As String
        Dim strKeyName_(0) As String
        Dim strKeyValue_(0) As String
        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strBunkatuJ As String
        Dim strItemID As String
        Dim strItemCode As String
        Dim strZaikoStatus As String
        Dim strQty As String
        Dim strStockDate As String
        Dim strStockTime As String
        Dim strSerialNo As String
        Dim strCartonType As String
        Dim strLocation As String
        Dim colHSTOCK As Dictionary(Of String, String)     '(13/09)

        Dim intRet As Integer

        fSearchStock2 = -1

        ReDim strKeyName(12)
        ReDim strKeyValue(12)

        Try

            strKeyName(0) = "PicsType"
            strKeyName(1) = "Cstmid"
            strKeyName(2) = "CstmCode"
            strKeyName(3) = "CenterCode"
            strKeyName(4) = "Bhk"
            strKeyName(5) = "Itemid"
            strKeyName(6) = "ItemCode"          '0318
            strKeyName(7) = "ZaikoStatus"
            strKeyName(8) = "Qty"
            strKeyName(9) = "CartonType"              '0315
            strKeyName(10) = "StockDate"             '0409
            strKeyName(11) = "StockTime"             '0409
            strKeyName(12) = "SerialNo"              '0409

            strKeyValue(0) = pstrctStock.PicsType
            strKeyValue(1) = pstrctStock.Cstmid
            strKeyValue(2) = pstrctStock.CstmCode
            strKeyValue(3) = pstrctStock.CenterCode
            strKeyValue(4) = pstrctStock.Bhk
            strKeyValue(5) = pstrctStock.ItemID
            strKeyValue(6) = pstrctStock.ItemCode       '0318
            strKeyValue(7) = "3"
            ' Qty and CartonType are searched as blanks here; the row's own values replace them in
            ' the key before the UPDATE.
            strKeyValue(8) = Space(5)
            strKeyValue(9) = Space(3)           '0315

            strKeyValue(10) = Space(8)           '0409
            strKeyValue(11) = Space(4)           '0409
            strKeyValue(12) = Space(6)           '0409

            ' select文を作成
            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"          'Itemid
            strSelect &= " and " & strKeyName(6) & " = " & "'" & strKeyValue(6) & "'"        '0318
            strSelect &= " and " & strKeyName(7) & " = " & "'" & strKeyValue(7) & "'"
            strSelect &= " and " & strKeyName(8) & " = " & "'" & strKeyValue(8) & "'"
            strSelect &= " and " & strKeyName(9) & " = " & "'" & strKeyValue(9) & "'"     '0315
            strSelect &= " and " & strKeyName(10) & " = " & "'" & strKeyValue(10) & "'"          '0409
            strSelect &= " and " & strKeyName(11) & " = " & "'" & strKeyValue(11) & "'"          '0409
            strSelect &= " and " & strKeyName(12) & " = " & "'" & strKeyValue(12) & "'"          '0409

            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strSelect)

            colHSTOCK = New Dictionary(Of String, String)
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strCenterCode = ""
            strBunkatuJ = ""
            strItemID = ""
            strItemCode = ""
            strZaikoStatus = ""
            strStockDate = ""
            strStockTime = ""
            strSerialNo = ""
            strLocation = ""
            strQty = ""
            strCartonType = ""

            If tmpStr.Count > 0 Then
                colHSTOCK = tmpStr(0)

                Dim tmpTxt As String = Nothing

                If colHSTOCK.TryGetValue(strKeyName(0), tmpTxt) = True Then strPicsType = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(1), tmpTxt) = True Then strCstmid = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(2), tmpTxt) = True Then strCstmCode = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(3), tmpTxt) = True Then strCenterCode = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(4), tmpTxt) = True Then strBunkatuJ = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(5), tmpTxt) = True Then strItemID = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(6), tmpTxt) = True Then strItemCode = RTrim(tmpTxt)          '0318
                If colHSTOCK.TryGetValue(strKeyName(7), tmpTxt) = True Then strZaikoStatus = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("StockDate", tmpTxt) = True Then strStockDate = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("StockTime", tmpTxt) = True Then strStockTime = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("SerialNo", tmpTxt) = True Then strSerialNo = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("Location", tmpTxt) = True Then strLocation = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("Qty", tmpTxt) = True Then strQty = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("CartonType", tmpTxt) = True Then strCartonType = RTrim(tmpTxt)

                '***GUARD CONDITION APPROVED***
                If (RTrim(strKeyValue(0)) = RTrim(strPicsType)) AndAlso _
                   (RTrim(strKeyValue(1)) = RTrim(strCstmid)) AndAlso _
                   (RTrim(strKeyValue(2)) = RTrim(strCstmCode)) AndAlso _
                   (RTrim(strKeyValue(3)) = RTrim(strCenterCode)) AndAlso _
                   (RTrim(strKeyValue(4)) = RTrim(strBunkatuJ)) AndAlso _
                   (RTrim(strKeyValue(5)) = RTrim(strItemID)) AndAlso _
                   (RTrim(strKeyValue(6)) = RTrim(strItemCode)) AndAlso _
                   (RTrim(strKeyValue(7)) = RTrim(strZaikoStatus)) Then

                    '***YUKO***
                    pstrctStock.StockDate = RTrim(strStockDate).PadRight(8, " "c)         '1014
                    pstrctStock.StockTime = RTrim(strStockTime).PadRight(4, " "c)         '1014
                    pstrctStock.SerialNo = RTrim(strSerialNo).PadRight(6, " "c)
                    pstrctStock.Location = RTrim(strLocation).PadRight(5, " "c)

                    ' The quantity found is padded on the right with spaces, unlike the left
                    ' zero-fill in fSearchPackPlan, so 7 becomes '7    '.
                    pstrctStock.Qty = RTrim(strQty).PadRight(5, " "c)

                    strKeyValue(8) = pstrctStock.Qty
                    strKeyValue(9) = RTrim(strCartonType).PadRight(3, " "c)

                    lngNohinSu = lngNohinSu + 1

                End If
            End If

            If lngNohinSu = 0 Then
                plngBSerial = plngBSerial + 1
                If plngBSerial = 9999 Then
                    plngBSerial = 1
                End If
                pstrctStock.SerialNo = "B" & CStr(plngBSerial).PadLeft(5, "0"c)
                pstrctStock.LOCATION_PairLocation = fStrRepeat(5, "?")
                pstrctStock.Location = fStrRepeat(5, "?")
                fSearchStock2 = 0
                Exit Try
            End If

            strKeyValue(10) = pstrctStock.StockDate
            strKeyValue(11) = pstrctStock.StockTime
            strKeyValue(12) = pstrctStock.SerialNo

            strKeyName_(0) = "ZaikoStatus"
            strKeyValue_(0) = "5"

            ' update文を作成
            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"          'Itemid
            strSelect &= " and " & strKeyName(6) & " = " & "'" & strKeyValue(6) & "'"       '0318
            strSelect &= " and " & strKeyName(7) & " = " & "'" & strKeyValue(7) & "'"
            strSelect &= " and " & strKeyName(8) & " = " & "'" & strKeyValue(8) & "'"
            strSelect &= " and " & strKeyName(9) & " = " & "'" & strKeyValue(9) & "'"    '0315
            strSelect &= " and " & strKeyName(10) & " = " & "'" & strKeyValue(10) & "'"   '0409
            strSelect &= " and " & strKeyName(11) & " = " & "'" & strKeyValue(11) & "'"   '0409
            strSelect &= " and " & strKeyName(12) & " = " & "'" & strKeyValue(12) & "'"   '0409

            affected_rows = dbClient.Execute("UPDATE STOCK SET ZaikoStatus='5'" & " WHERE " & strSelect)
            If affected_rows = 0 Then
                Exit Try
            End If

            intRet = fSearchLocation(pstrctStock, pstrctPackCp)
            If intRet < 1 Then
                Exit Try
            End If

            fSearchStock2 = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchStock2", ex.ToString)
            Exit Try
        End Try
    End Function

    ''' <summary>
    ''' Reserves one free STOCK row for a delivery line built by fMakeDelivery. It searches with
    ''' blank quantity and case type, copies the row's date, time, serial, location and quantity
    ''' into pstrctStock, sets ZaikoStatus 5 and resolves the pair location. Returns 1 when reserved
    ''' and 0 when a row came back with different keys, with the location then set to question
    ''' marks. Returns -1 when no row is found, the update changes nothing, or an exception occurs.
    ''' </summary>
    Private Function fSearchStock2(ByRef pstrctStock As STRCT_KEY_STOCK) As Integer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSearchStock2
        '   %D  : G_CONST_CreateDate             = 2015/02/24
        '   %R  : G_CONST_Return
        '           1 : OK
        '          -1 : DB ERR or Parameter ERR
        '           0 : No Data
        '   %A  : G_CONST_Argument
        '           pstrctStock : STRCT_KEY_STOCK
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim intCount As Long

        Dim strSelect As String
        Dim strKeyName() As String
        Dim strKeyValue() As String
        Dim strKeyName_(0) As String
        Dim strKeyValue_(0) As String

        Dim strKey As String
        Dim intRet As Integer
        Dim intRetLoc As Integer

        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strBunkatuJ As String
        Dim strItemID As String
        Dim strItemCode As String
        Dim strZaikoStatus As String
        Dim strQty As String
        Dim strCartonType As String
        Dim strStockDate As String
        Dim strStockTime As String
        Dim strSerialNo As String
        Dim strLocation As String

        Dim colHSTOCK As Dictionary(Of String, String)        '(13/09)

        ReDim strKeyName(12)
        ReDim strKeyValue(12)

        intRet = -1
        strKey = "KEYSTOCK1"

        fSearchStock2 = -1

        Try
            strKeyName(0) = "PicsType"
            strKeyName(1) = "Cstmid"
            strKeyName(2) = "CstmCode"
            strKeyName(3) = "CenterCode"
            strKeyName(4) = "Bhk"
            strKeyName(5) = "Itemid"
            strKeyName(6) = "ItemCode"               '0318
            strKeyName(7) = "ZaikoStatus"
            strKeyName(8) = "Qty"
            strKeyName(9) = "CartonType"        '0120  Updated
            strKeyName(10) = "StockDate"       '0409
            strKeyName(11) = "StockTime"      '0409
            strKeyName(12) = "SerialNo"       '0409

            strKeyValue(0) = pstrctStock.PicsType
            strKeyValue(1) = pstrctStock.Cstmid
            strKeyValue(2) = pstrctStock.CstmCode
            strKeyValue(3) = pstrctStock.CenterCode
            strKeyValue(4) = pstrctStock.Bhk
            strKeyValue(5) = pstrctStock.ItemID
            strKeyValue(6) = pstrctStock.ItemCode                                  '0318
            strKeyValue(7) = "3"
            strKeyValue(8) = Space(5)
            strKeyValue(9) = Space(3)
            strKeyValue(10) = Space(8)                           '0409
            strKeyValue(11) = Space(4)                           '0409
            strKeyValue(12) = Space(6)                           '0409

            ' select文を作成
            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"          'Itemid
            strSelect &= " and " & strKeyName(6) & " = " & "'" & strKeyValue(6) & "'"                      '0318
            strSelect &= " and " & strKeyName(7) & " = " & "'" & strKeyValue(7) & "'"
            strSelect &= " and " & strKeyName(8) & " = " & "'" & strKeyValue(8) & "'"
            strSelect &= " and " & strKeyName(9) & " = " & "'" & strKeyValue(9) & "'"       '0409  0120
            strSelect &= " and " & strKeyName(10) & " = " & "'" & strKeyValue(10) & "'"       '0409
            strSelect &= " and " & strKeyName(11) & " = " & "'" & strKeyValue(11) & "'"       '0409
            strSelect &= " and " & strKeyName(12) & " = " & "'" & strKeyValue(12) & "'"       '0409

            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strSelect)

            colHSTOCK = New Dictionary(Of String, String)
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strCenterCode = ""
            strBunkatuJ = ""
            strItemID = ""
            strItemCode = ""
            strZaikoStatus = ""
            strStockDate = ""
            strStockTime = ""
            strSerialNo = ""
            strLocation = ""
            strQty = ""
            strCartonType = ""

            ' Set after the query text was built, so it does not affect the search. When a row
            ' matches, it is replaced by the row's case type before the UPDATE.
            strKeyValue(9) = pstrctStock.PACKPLAN_CaseType        '0120

            If tmpStr.Count > 0 Then
                colHSTOCK = tmpStr(0)

                Dim tmpTxt As String = Nothing

                If colHSTOCK.TryGetValue(strKeyName(0), tmpTxt) = True Then strPicsType = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(1), tmpTxt) = True Then strCstmid = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(2), tmpTxt) = True Then strCstmCode = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(3), tmpTxt) = True Then strCenterCode = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(4), tmpTxt) = True Then strBunkatuJ = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(5), tmpTxt) = True Then strItemID = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(6), tmpTxt) = True Then strItemCode = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue(strKeyName(7), tmpTxt) = True Then strZaikoStatus = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("StockDate", tmpTxt) = True Then strStockDate = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("StockTime", tmpTxt) = True Then strStockTime = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("SerialNo", tmpTxt) = True Then strSerialNo = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("Location", tmpTxt) = True Then strLocation = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("Qty", tmpTxt) = True Then strQty = RTrim(tmpTxt)
                If colHSTOCK.TryGetValue("CartonType", tmpTxt) = True Then strCartonType = RTrim(tmpTxt)

                '***GUARD CONDITION APPROVED***
                If (RTrim(strKeyValue(0)) = RTrim(strPicsType)) AndAlso _
                   (RTrim(strKeyValue(1)) = RTrim(strCstmid)) AndAlso _
                   (RTrim(strKeyValue(2)) = RTrim(strCstmCode)) AndAlso _
                   (RTrim(strKeyValue(3)) = RTrim(strCenterCode)) AndAlso _
                   (RTrim(strKeyValue(4)) = RTrim(strBunkatuJ)) AndAlso _
                   (RTrim(strKeyValue(5)) = RTrim(strItemID)) AndAlso _
                   (RTrim(strKeyValue(6)) = RTrim(strItemCode)) AndAlso _
                   (RTrim(strKeyValue(7)) = RTrim(strZaikoStatus)) Then

                    pstrctStock.StockDate = RTrim(strStockDate).PadRight(8, " "c)         '1014
                    pstrctStock.StockTime = RTrim(strStockTime).PadRight(4, " "c)         '1014
                    pstrctStock.SerialNo = RTrim(strSerialNo).PadRight(6, " "c)

                    pstrctStock.Location = RTrim(strLocation).PadRight(5, " "c)
                    ' Qty is padded on the right with spaces; fMakeDelivery converts it with CInt
                    ' to add it to its running total.
                    pstrctStock.Qty = RTrim(strQty).PadRight(5, " "c)

                    strKeyValue(8) = pstrctStock.Qty
                    strKeyValue(9) = RTrim(strCartonType).PadRight(3, " "c)          '0120

                    intCount = intCount + 1
                End If

                If intCount = 0 Then
                    pstrctStock.Location = fStrRepeat(5, "?")
                    fSearchStock2 = 0
                    Exit Try
                End If
            Else
                ' An empty result leaves -1, which fMakeDelivery treats as an error rather than as
                ' missing stock.
                Exit Try
            End If

            strKeyValue(10) = pstrctStock.StockDate
            strKeyValue(11) = pstrctStock.StockTime
            strKeyValue(12) = pstrctStock.SerialNo

            ' update文を作成
            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"          'Itemid
            strSelect &= " and " & strKeyName(6) & " = " & "'" & strKeyValue(6) & "'"
            strSelect &= " and " & strKeyName(7) & " = " & "'" & strKeyValue(7) & "'"
            strSelect &= " and " & strKeyName(8) & " = " & "'" & strKeyValue(8) & "'"
            strSelect &= " and " & strKeyName(9) & " = " & "'" & strKeyValue(9) & "'"
            strSelect &= " and " & strKeyName(10) & " = " & "'" & strKeyValue(10) & "'"
            strSelect &= " and " & strKeyName(11) & " = " & "'" & strKeyValue(11) & "'"
            strSelect &= " and " & strKeyName(12) & " = " & "'" & strKeyValue(12) & "'"

            affected_rows = dbClient.Execute("UPDATE STOCK SET ZaikoStatus='5'" & " WHERE " & strSelect)
            If affected_rows = 0 Then
                Exit Try
            End If

            ' The single-argument fSearchLocation uses the stock Product, which fMakeDelivery
            ' filled from mstrProductPP.
            intRetLoc = fSearchLocation(pstrctStock)
            If intRetLoc < 1 Then
                Exit Try
            End If

            fSearchStock2 = 1

        Catch ex As Exception
            fSearchStock2 = -1
            sErrLog(gAppName, "fSearchStock2", ex.ToString)
            Exit Try
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Inserts one PACKAJ row for a reserved or B-serial stock line. The 54 columns come from the
    ''' stock, plan, TRANS, SPM and pack-plan structures, gstrctKDHT and the current time. On
    ''' success it stores the ItemGr value in gstrctCALNOREX.strItemGr, which fSearchData3 and
    ''' fUpdateHTCTRL read. Returns True only when the INSERT added a row.
    ''' </summary>
    Private Function fSetPackCp(ByVal pstrctHinmei As STRCT_KEY_HINMEI, ByRef pstrctPackCp As STRCT_SET_PACKCP, _
                                ByVal pstrctTrans As STRCT_KEY_TRANS, ByVal pstrctSpm As STRCT_KEY_SPM, _
                                ByRef pstrctPackPlan As STRCT_KEY_PACKPLAN, ByVal pstrctStock As STRCT_KEY_STOCK, _
                                ByVal pstrctPlan As STRCT_KEY_PLAN, ByVal pstrPltLctn As String) As Boolean

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSetPackCp
        '   %D  : G_CONST_CreateDate             = 2009/09/09
        '   %R  : G_CONST_Return
        '           True   : OK
        '           False  : DB ERR or Parameter ERR
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim strInsert As String
        Dim intRet As Integer
        Dim strItemGr As String
        Dim strDate As String
        Dim strTime As String
        Dim strColName(53) As String
        Dim strItem(53) As String
        Dim intCnt As Integer
        Dim intCnt2 As Integer

        intRet = -1
        fSetPackCp = False

        Try
            ' StartDate and StartTime are the clock time of the insert, formatted as yyyyMMdd and
            ' HHmm.
            strTime = Format(Now, "HHmm")                      'OFFTIME
            strDate = Format(Now, "yyyyMMdd")                    'TODAY'S DATE
            ' strItemGr joins Msc, Pnt, Trm, Lot, Gr and Seq, 20 characters with the padded widths
            ' used in this module.
            strItemGr = pstrctHinmei.Msc & pstrctHinmei.Pnt & pstrctHinmei.Trm _
                      & pstrctHinmei.Lot & pstrctHinmei.Gr & pstrctHinmei.Seq

            strColName(0) = "HandyNo"
            strColName(1) = "PicsType"
            strColName(2) = "Cstmid"
            strColName(3) = "CstmCode"
            strColName(4) = "TrSectionId"
            strColName(5) = "TrSection"
            strColName(6) = "PickFlag"
            strColName(7) = "WKSumDate"
            strColName(8) = "ProductDate"
            strColName(9) = "Shift"
            strColName(10) = "Line"
            strColName(11) = "PackNo"
            strColName(12) = "ItemID"
            strColName(13) = "ItemGr"
            strColName(14) = "ItemCode"
            strColName(15) = "ItemMCode"
            strColName(16) = "ItemCodeDisp"
            strColName(17) = "ItemInID"
            strColName(18) = "ItemInCode"
            strColName(19) = "ItemInCodeDisp"
            strColName(20) = "PackQtyP"
            strColName(21) = "PackQtyJ"
            strColName(22) = "CaseQty"
            strColName(23) = "CenterCode"
            strColName(24) = "Bhk"
            strColName(25) = "SortLctn1"
            strColName(26) = "SortLctn2"
            strColName(27) = "SortLctn3"
            strColName(28) = "DisplayLctn"
            strColName(29) = "PairLctn"
            strColName(30) = "StockLctn"
            strColName(31) = "PlanSerial"
            strColName(32) = "SerialNo"
            strColName(33) = "TempSerial"
            strColName(34) = "ScanDate"
            strColName(35) = "ScanTime"
            strColName(36) = "UserNo"
            strColName(37) = "StartDate"
            strColName(38) = "StartTime"
            strColName(39) = "EndDate"
            strColName(40) = "EndTime"
            strColName(41) = "PartID"
            strColName(42) = "HosoYou"
            strColName(43) = "HosoTan"
            strColName(44) = "HosoZai"
            strColName(45) = "Inz"
            strColName(46) = "SetDaisu"
            strColName(47) = "PalLctn"
            strColName(48) = "OffDate"
            strColName(49) = "OffTime"
            strColName(50) = "S6030"
            strColName(51) = "PartName"
            strColName(52) = "BunkatuJ"
            strColName(53) = "Filler"

            strItem(0) = gstrctKDHT.strHdNo
            strItem(1) = pstrctStock.PicsType
            strItem(2) = pstrctStock.Cstmid
            strItem(3) = pstrctStock.CstmCode

            strItem(4) = pstrctTrans.SectionId
            strItem(5) = pstrctTrans.SectionCode

            ' PickFlag is 0 for a line without stock (question-mark location from fSearchStock)
            ' and 1 for a reserved one.
            If pstrctStock.Location = "?????" Then
                strItem(6) = "0"
            Else
                strItem(6) = "1"
            End If

            strItem(7) = pstrctSpm.YYYYMMDD
            strItem(8) = pstrctPackCp.ProductDate
            strItem(9) = pstrctPackCp.Shift
            strItem(10) = pstrctPackCp.Line
            strItem(11) = pstrctPlan.PackSeq
            strItem(12) = pstrctTrans.SubWKItemId
            ' ItemGr is the 20-character Hinmei plus CartonFrom and CartonTo, 30 characters.
            ' ItemCode and ItemCodeDisp are the Hinmei plus this carton number and five spaces,
            ' also 30, so characters 21-25 hold the carton number.
            strItem(13) = strItemGr & pstrctSpm.CartonFrom & pstrctSpm.CartonTo
            strItem(14) = strItemGr & pstrctPackPlan.CartonNo & Space(5)
            strItem(15) = pstrctStock.PACKPLAN_CaseType       '0308
            strItem(16) = strItemGr & pstrctPackPlan.CartonNo & Space(5)
            strItem(17) = "P"
            strItem(18) = pstrctPackPlan.SPM_ItemInCode
            strItem(19) = pstrctPackPlan.SPM_ItemInCodeDisp
            strItem(20) = pstrctPackPlan.SPM_PackQtyP
            strItem(21) = "00000"
            strItem(22) = pstrctPackPlan.SPM_CaseQty
            strItem(23) = pstrctStock.CenterCode              '(2010/06/21) 2014/10/20
            strItem(24) = pstrctStock.Bhk
            ' SortLctn1, DisplayLctn and StockLctn all take the stock line's location, while
            ' SortLctn2 and SortLctn3 are blank.
            strItem(25) = pstrctStock.Location
            strItem(26) = Space(5)
            strItem(27) = Space(5)

            strItem(28) = pstrctStock.Location
            strItem(29) = pstrctStock.LOCATION_PairLocation
            strItem(30) = pstrctStock.Location

            If pstrctStock.Location = "?????" Then
                ' Lines without stock get a PlanSerial from fGetNewSerialNo seeded with the B
                ' serial, so B00042 at 10:15:30 gives Y36972. Reserved lines keep the STOCK
                ' serial.
                strItem(31) = fGetNewSerialNo(pstrctStock.SerialNo).PadLeft(6, "0"c)
            Else
                strItem(31) = pstrctStock.SerialNo                '(2010/01/20)
            End If
            strItem(32) = Space(6)
            strItem(33) = pstrctStock.PACKPLAN_TempSerial         '0902
            strItem(34) = Space(8)
            strItem(35) = Space(8)
            strItem(36) = Space(6)
            strItem(37) = strDate
            strItem(38) = strTime
            strItem(39) = Space(8)
            strItem(40) = Space(6)
            strItem(41) = pstrctStock.PACKPLAN_PartID
            strItem(42) = pstrctPackPlan.SPM_HosoYou
            strItem(43) = pstrctPackPlan.SPM_HosoTan
            strItem(44) = pstrctPackPlan.SPM_HosoZai
            strItem(45) = pstrctPackPlan.SPM_Inz
            strItem(46) = pstrctPackPlan.SPM_SetDaisu
            strItem(47) = pstrPltLctn                           '0226
            strItem(48) = pstrctPackCp.OffDate
            strItem(49) = pstrctPackCp.OffTime
            strItem(50) = gstrctKDHT.strS6030
            strItem(51) = pstrctStock.PACKPLAN_PartName        '0308
            ' BunkatuJ holds the line quantity, zero-filled to five by fSearchPackPlan.
            strItem(52) = pstrctStock.Qty
            strItem(53) = Space(102)

            ' Column names and values are joined in the same index order. A column added to one
            ' array must be added at the same index in the other, and the upper bound of 53 raised
            ' in both loops.
            strInsert = "INSERT INTO PACKAJ ("                             '0918
            For intCnt = 0 To 53
                If intCnt <> 53 Then
                    strInsert &= strColName(intCnt) & ","
                Else
                    strInsert &= strColName(intCnt)
                End If
            Next
            strInsert &= " ) VALUES ("

            For intCnt2 = 0 To 53
                If intCnt2 <> 53 Then
                    strInsert &= "'" & strItem(intCnt2) & "',"
                Else
                    strInsert &= "'" & strItem(intCnt2) & "'"
                End If
            Next
            strInsert &= ")"

            ' An INSERT reporting 0 rows returns False without touching strItemGr.
            affected_rows = dbClient.Execute(strInsert)
            If affected_rows = 0 Then
                Exit Try
            End If

            gstrctCALNOREX.intIndex = intRet
            ' strItemGr keeps the ItemGr just inserted; fSearchData3 uses its first 20 characters
            ' and fUpdateHTCTRL the whole value.
            gstrctCALNOREX.strItemGr = strItem(13)

            fSetPackCp = True

        Catch ex As Exception
            sErrLog(gAppName, "fSetPackCp", ex.ToString)
            Exit Try
        Finally
        End Try

    End Function

    Private Function fSetPackCp2(ByVal pstrctHinmei As STRCT_KEY_HINMEI, ByRef pstrctPackCp As STRCT_SET_PACKCP, _
                        ByVal pstrctTrans As STRCT_KEY_TRANS, ByVal pstrctSpm As STRCT_KEY_SPM, _
                        ByRef pstrctPackPlan As STRCT_KEY_PACKPLAN, ByVal pstrctStock As STRCT_KEY_STOCK, _
                        ByVal pstrctPlan As STRCT_KEY_PLAN, ByVal pstrPltLctn As String) As Integer
    End Function

    ''' <summary>
    ''' Resolves the pair location for a stock line from LOCATION by center, Bhk, location and
    ''' Product. If no row exists it retries with Product 999999. If that also finds nothing, it
    ''' logs the location and uses the stock location as its own pair. Returns 1 in all three cases
    ''' and -1 only on an exception.
    ''' </summary>
    Private Function fSearchLocation(ByRef pstrctStock As STRCT_KEY_STOCK, ByRef pstrctPackCp As STRCT_SET_PACKCP) As Integer
        '2011/02/04 ts.PackCPのstockに保存した、Locationが8byteであるため
        '上記に合わせ、関数にて5byteの制御をおこなう。

        Dim strKeyName() As String
        Dim strKeyValue() As String

        Dim strSelect As String

        fSearchLocation = -1

        ReDim strKeyName(3)
        ReDim strKeyValue(3)

        Try
            strKeyName(0) = "CenterCode"
            strKeyName(1) = "Bhk"
            strKeyName(2) = "Location"
            strKeyName(3) = "Product"                                        '2010/4/20

            strKeyValue(0) = pstrctStock.CenterCode
            strKeyValue(1) = pstrctStock.Bhk
            strKeyValue(2) = pstrctStock.Location
            strKeyValue(3) = pstrctStock.Product                                        '2010/4/20

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"   '2010/05/11
            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strSelect)

            Dim colHLOCATION As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim strPairLocation As String = ""

            If tmpStr.Count > 0 Then
                colHLOCATION = tmpStr(0)

                Dim tmpTxt As String = Nothing

                If colHLOCATION.TryGetValue("PairLocation", tmpTxt) = True Then strPairLocation = RTrim(tmpTxt)

                ' PairLocation is trimmed and padded to five characters; a row without the column
                ' gives five spaces.
                pstrctStock.LOCATION_PairLocation = RTrim(strPairLocation).PadRight(5, " "c)

            Else
                '**************************************************
                'DEFAULT LOCATION
                'NO FOUND PICKING DATA
                '**************************************************

                strKeyValue(3) = "999999"
                ' The second lookup keeps center, Bhk and location and changes only the Product
                ' key.
                strSelect = ""
                strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
                strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
                strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
                strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"   '2010/05/11
                tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strSelect)

                colHLOCATION = New Dictionary(Of String, String)
                strPairLocation = ""

                If tmpStr.Count > 0 Then
                    colHLOCATION = tmpStr(0)

                    Dim tmpTxt As String = Nothing

                    If colHLOCATION.TryGetValue("PairLocation", tmpTxt) = True Then strPairLocation = RTrim(tmpTxt)

                    pstrctStock.LOCATION_PairLocation = RTrim(strPairLocation).PadRight(5, " "c)
                Else

                    ' The missing location is logged through sOutputLog before the stock's own
                    ' location is used as its pair.
                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, gAppName, 5, "[LOCATION] Location = " & pstrctStock.Location)

                    pstrctStock.LOCATION_PairLocation = pstrctStock.Location
                End If
            End If

            fSearchLocation = 1

        Catch ex As Exception
            sErrLog(gAppName, "wfSearchLocation", ex.ToString)
            Exit Try
        End Try
    End Function

    ''' <summary>
    ''' Same lookup and fallbacks as the two-argument overload, for callers with no pack-record
    ''' structure; the single-argument fSearchStock2 uses it.
    ''' </summary>
    Private Function fSearchLocation(ByRef pstrctStock As STRCT_KEY_STOCK) As Integer

        Dim strKeyName() As String
        Dim strKeyValue() As String

        Dim strSelect As String

        fSearchLocation = -1

        ReDim strKeyName(3)
        ReDim strKeyValue(3)

        Try
            strKeyName(0) = "CenterCode"
            strKeyName(1) = "Bhk"
            strKeyName(2) = "Location"
            strKeyName(3) = "Product"

            strKeyValue(0) = pstrctStock.CenterCode
            strKeyValue(1) = pstrctStock.Bhk
            strKeyValue(2) = pstrctStock.Location
            strKeyValue(3) = pstrctStock.Product

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strSelect)

            Dim colHLOCATION As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim strPairLocation As String = ""

            If tmpStr.Count > 0 Then
                colHLOCATION = tmpStr(0)

                Dim tmpTxt As String = Nothing

                If colHLOCATION.TryGetValue("PairLocation", tmpTxt) = True Then strPairLocation = RTrim(tmpTxt)

                pstrctStock.LOCATION_PairLocation = RTrim(strPairLocation).PadRight(5, " "c)

            Else
                '**************************************************
                'DEFAULT LOCATION
                'NO FOUND PICKING DATA
                '**************************************************

                strKeyValue(3) = "999999"
                strSelect = ""
                strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
                strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
                strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
                strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
                tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strSelect)

                colHLOCATION = New Dictionary(Of String, String)
                strPairLocation = ""

                If tmpStr.Count > 0 Then
                    colHLOCATION = tmpStr(0)

                    Dim tmpTxt As String = Nothing

                    If colHLOCATION.TryGetValue("PairLocation", tmpTxt) = True Then strPairLocation = RTrim(tmpTxt)

                    pstrctStock.LOCATION_PairLocation = RTrim(strPairLocation).PadRight(5, " "c)
                Else

                    sOutputLog(gstrctPicsIni.strOutput_CALNOREX, gAppName, 5, "[LOCATION] Location = " & pstrctStock.Location)

                    pstrctStock.LOCATION_PairLocation = pstrctStock.Location
                End If
            End If

            fSearchLocation = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchLocation", ex.ToString)
            Exit Try
        End Try
    End Function

    Public Function fChkAccess(ByVal pstrAccess As String) As Integer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fChkAccess
        '   %D  : G_CONST_CreateDate             = 2009/08/05
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    End Function

    ''' <summary>
    ''' Stores a search key on the HTCTRL row whose HTNumber is gstrctKDHT.strHdNo. For program IDs
    ''' G_CONST_PGID_2000 and G_CONST_PGID_3000 the key is the ItemGr saved by fSetPackCp; otherwise
    ''' it is gstrctPPDisp.strItemCode. Returns 0 when a row was changed and -1 otherwise.
    ''' </summary>
    Public Function fUpdateHTCTRL() As Integer

        Dim strUPDATE As String
        Dim intRet As Integer
        Dim strKeyName(0) As String
        Dim strKeyValue(0) As String

        strKeyName(0) = "HTNumber"
        strKeyValue(0) = gstrctKDHT.strHdNo

        fUpdateHTCTRL = -1

        Try
            strKeyName(0) = "HTNumber"
            strKeyValue(0) = gstrctKDHT.strHdNo

            Dim strSelect As String = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"

            If gstrctKDHT.strPrgID = G_CONST_PGID_2000 Or gstrctKDHT.strPrgID = G_CONST_PGID_3000 Then
                strUPDATE = "UPDATE HTCTRL SET SearchKey='" & gstrctCALNOREX.strItemGr & "' WHERE " & strSelect
            Else
                strUPDATE = "UPDATE HTCTRL SET SearchKey='" & gstrctPPDisp.strItemCode & "' WHERE " & strSelect
            End If

            affected_rows = dbClient.Execute(strUPDATE)
            If affected_rows = 0 Then
                Exit Try
            End If

            fUpdateHTCTRL = 0

        Catch ex As Exception
            sErrLog(gAppName, "fUpdateHTCTRL", ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Builds a six-character serial from the time of day and the digits of a seed. It adds the
    ''' seconds since midnight to the number after the seed's first character and zero-pads the sum
    ''' to six digits. The leading digit is replaced by Y when it is 0 and by Z otherwise. Returns
    ''' an empty string when the seed's digits are not numeric.
    ''' </summary>
    Public Function fGetNewSerialNo(ByVal SeedNo As String) As String

        Dim strSerialNo As String = ""
        Dim lngSerialNo As Long
        Dim strFlgSerialNo As String
        Dim strSeedNo As String

        Try
            With Now
                ' At 10:15:30 this gives 36000 + 900 + 30 = 36930 seconds.
                lngSerialNo = (.Hour * 3600)
                lngSerialNo = lngSerialNo + (.Minute * 60)
                lngSerialNo = lngSerialNo + .Second
            End With

            ' The first character, such as the B of a B serial, is dropped: B00042 gives 42, so
            ' 36930 + 42 = 36972.
            strSeedNo = Mid(SeedNo, 2)
            lngSerialNo = lngSerialNo + CLng(strSeedNo)

            ' 036972 starts with 0 and gives Y36972, while 106399 gives Z06399. B serials from
            ' fSearchStock never exceed B09998, so their totals stay below 100000 and always give
            ' Y.
            strFlgSerialNo = Mid(CStr(lngSerialNo).PadLeft(6, "0"c), 1, 1)

            If strFlgSerialNo = "0" Then
                strSerialNo = "Y" & Mid(CStr(lngSerialNo).PadLeft(6, "0"c), 2)
            Else
                strSerialNo = "Z" & Mid(CStr(lngSerialNo).PadLeft(6, "0"c), 2)
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fGetNewSerialNo", ex.ToString)
        End Try

        Return strSerialNo
    End Function

    Public Function fSearchPackPlan2(ByVal pstrctPackPlan2 As STRCT_KEY_PACKPLAN2, ByRef pstrCaseType As String) As Integer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSearchPackPlan2
        '   %D  : G_CONST_CreateDate             = 2009/09/09
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    End Function

    ''' <summary>
    ''' Returns the sPalLctn value of the first PLTLCTN row for the date, Msc, Gr and carton number,
    ''' trimmed and padded to seven characters.
    ''' </summary>
    Public Function fSearchPalLctn(ByVal pstrYYYYMMDD As String, ByVal pstrMsc As String, ByVal pstrGr As String, ByVal pstrCartonNo As String) As String

        Dim strReturn As String
        Dim strKeyName(3) As String
        Dim strKeyValue(3) As String

        ' Seven spaces is the result when no row is found or the query throws.
        strReturn = Space(7)

        Try
            Dim strSelect As String

            strKeyName(0) = "YYYYMMDD"
            strKeyName(1) = "Msc"
            strKeyName(2) = "Gr"
            strKeyName(3) = "CartonNo"

            strKeyValue(0) = pstrYYYYMMDD
            strKeyValue(1) = pstrMsc
            strKeyValue(2) = pstrGr
            strKeyValue(3) = pstrCartonNo

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PLTLCTN WHERE " & strSelect)

            Dim tmpData As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim tmpText As String = ""

            If tmpStr.Count > 0 Then
                tmpData = tmpStr(0)
                Dim pstrPalLctn As String = Nothing
                If tmpData.TryGetValue("sPalLctn", pstrPalLctn) = True Then tmpText = RTrim(pstrPalLctn)

                strReturn = RTrim(tmpText).PadRight(7, " "c)
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fSearchPalLctn", ex.ToString)
        End Try

        Return strReturn

    End Function

    ''' <summary>
    ''' Tells fSearchData2 whether a PACKCP row already exists for the plan's Hinmei and first
    ''' carton, with blank inner item code and plan serial. Returns 1 when the first row's ItemCode
    ''' equals the key after trimming, 0 when it differs or no row exists, and -1 on an exception.
    ''' </summary>
    Private Function wfCheckPackCP(ByRef pstrctPlan As STRCT_KEY_PLAN) As Integer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fCheckPackCP
        '   %D  : G_CONST_CreateDate             = 2009/05/26
        '   %R  : G_CONST_Return
        '           1  : MATCH
        '           0  : NO MATCH
        '          -1  : DB ERR
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim strKeyName(2) As String
        Dim strKeyValue(2) As String

        Dim strItemCode As String
        Dim strSelect As String

        wfCheckPackCP = -1
        strKeyName(0) = "ItemCode"
        strKeyName(1) = "ItemInCode"
        strKeyName(2) = "PlanSerial"

        ' The key is the 20-character Hinmei plus mstrCartonFrom from the last fSearchTrans call,
        ' padded to 30. Cartons 00003-00007 use the Hinmei followed by 00003 and five spaces.
        strItemCode = pstrctPlan.Msc & pstrctPlan.Pnt & pstrctPlan.Trm _
                    & pstrctPlan.Lot & pstrctPlan.Gr & pstrctPlan.Seq _
                    & mstrCartonFrom

        strKeyValue(0) = strItemCode.PadRight(30)
        strKeyValue(1) = Space(30)
        strKeyValue(2) = Space(6)

        Try
            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSelect)

            Dim tempStr As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim strFieldValue As String = ""

            If tmpStr.Count > 0 Then
                tempStr = tmpStr(0)

                Dim tempTxt As String = Nothing
                If tempStr.TryGetValue("ItemCode", tempTxt) = True Then strFieldValue = RTrim(tempTxt)

                ' Both sides are trimmed, so the padding to 30 does not affect the comparison.
                If RTrim(strFieldValue) = RTrim(strKeyValue(0)) Then
                    wfCheckPackCP = 1
                Else
                    wfCheckPackCP = 0
                End If
            Else
                wfCheckPackCP = 0
                Exit Try
            End If

        Catch ex As Exception
            sErrLog(gAppName, "wfSearchPackCP", ex.ToString)
            Exit Try
        End Try

    End Function

    ''' <summary>
    ''' Reads the LabelKB value of the PARTM row for the pack type and customer in gstrctKDHT and
    ''' the given Bhk and item code, with item ID P. Returns 1 when found, 0 when not found, and -1
    ''' on an exception.
    ''' </summary>
    Public Function fSearchPartM(ByVal pstrBhk As String, ByVal pstrItemCode As String, ByRef pstrLblKB As String) As Integer

        Dim intRet As Integer
        Dim strTable As String
        Dim strSelect As String
        Dim strKeyName() As String
        Dim strKeyValue() As String

        ReDim strKeyName(5)
        ReDim strKeyValue(5)

        intRet = -1
        strTable = "PARTM01"

        fSearchPartM = -1

        strKeyName(0) = "PicsType"
        strKeyName(1) = "Cstmid"
        strKeyName(2) = "CstmCode"
        strKeyName(3) = "Bhk"
        strKeyName(4) = "Itemid"
        strKeyName(5) = "ItemCode"

        strKeyValue(0) = gstrctKDHT.strPackType
        strKeyValue(1) = gstrctKDHT.strCstmid
        strKeyValue(2) = gstrctKDHT.strCstmCode
        strKeyValue(3) = pstrBhk
        strKeyValue(4) = "P"
        strKeyValue(5) = pstrItemCode

        ' Set before the search, so pstrLblKB is a single space on every path that finds no row; a
        ' found row replaces it with the trimmed LabelKB.
        pstrLblKB = Space(1)

        Try

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PARTM WHERE " & strSelect)

            Dim tempStr As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim strFieldValue As String = ""

            If tmpStr.Count > 0 Then
                tempStr = tmpStr(0)

                Dim tempTxt As String = Nothing
                If tempStr.TryGetValue("LabelKB", tempTxt) = True Then strFieldValue = RTrim(tempTxt)
                pstrLblKB = strFieldValue
                fSearchPartM = 1
            Else
                fSearchPartM = 0
                Exit Try
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fSearchPartM", ex.ToString)
            Exit Try
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Checks whether SUBSPM has any row for the SPM key and the pack-plan entry's part. Returns 1
    ''' when at least one row exists, 0 when none, and -1 on an exception.
    ''' </summary>
    Private Function fSearchSubSPM(ByVal pstrctSPM As STRCT_KEY_SPM, ByVal pstrctPackPlan As STRCT_KEY_PACKPLAN) As Integer
        Dim intRet As Integer
        Dim strSelect As String
        Dim strKeyName() As String
        Dim strKeyValue() As String

        ReDim strKeyName(11)
        ReDim strKeyValue(11)

        intRet = -1
        fSearchSubSPM = -1

        strKeyName(0) = "YYYYMMDD"
        strKeyName(1) = "PicsType"
        strKeyName(2) = "CstmId"
        strKeyName(3) = "CstmCode"
        strKeyName(4) = "Msc"
        strKeyName(5) = "Pnt"
        strKeyName(6) = "Trm"
        strKeyName(7) = "Gr"
        strKeyName(8) = "PartNo"
        strKeyName(9) = "PartCL"
        strKeyName(10) = "PartZnc"
        strKeyName(11) = "PartID"

        strKeyValue(0) = pstrctSPM.YYYYMMDD    'HIDUKE
        strKeyValue(1) = gstrctKDHT.strPackType
        strKeyValue(2) = gstrctKDHT.strCstmid
        strKeyValue(3) = gstrctKDHT.strCstmCode

        strKeyValue(4) = pstrctSPM.Msc
        strKeyValue(5) = pstrctSPM.Pnt
        strKeyValue(6) = pstrctSPM.Trm
        strKeyValue(7) = pstrctSPM.Gr

        ' ItemCode is cut back into PartNo (1-10), PartCL (11-12) and PartZnc (13), the layout
        ' fSearchSpm builds.
        strKeyValue(8) = Mid(pstrctPackPlan.ItemCode, 1, 10)
        strKeyValue(9) = Mid(pstrctPackPlan.ItemCode, 11, 2)
        strKeyValue(10) = Mid(pstrctPackPlan.ItemCode, 13, 1)

        strKeyValue(11) = pstrctPackPlan.SPM_PartID

        Try
            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"
            strSelect &= " and " & strKeyName(6) & " = " & "'" & strKeyValue(6) & "'"
            strSelect &= " and " & strKeyName(7) & " = " & "'" & strKeyValue(7) & "'"
            strSelect &= " and " & strKeyName(8) & " = " & "'" & strKeyValue(8) & "'"
            strSelect &= " and " & strKeyName(9) & " = " & "'" & strKeyValue(9) & "'"
            strSelect &= " and " & strKeyName(10) & " = " & "'" & strKeyValue(10) & "'"
            strSelect &= " and " & strKeyName(11) & " = " & "'" & strKeyValue(11) & "'"

            tmpStr = dbClient.Query("SELECT * FROM SUBSPM WHERE " & strSelect)

            ' Any returned row counts; its contents are not checked.
            If tmpStr.Count > 0 Then
                fSearchSubSPM = 1
            Else
                fSearchSubSPM = 0
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fSearchSubSPM", ex.ToString)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Adds delivery lines for the carton just packed. It reads the PACKCP rows whose ItemCode is
    ''' the first 20 characters of gstrctCALNOREX.strItemGr plus gstrctPPDisp.strCrtnNo and keeps
    ''' them in tmpStr_KEYCP1. For each row with a stock location other than ?????, it looks up the
    ''' label class in PARTM, and class D sends the rows to fMakeDelivery. The result starts at -2
    ''' once rows exist. It becomes 1 only when fMakeDelivery returns 0 and fNotPackForDelv then
    ''' returns 0, or when fItemNotPack turns a -1 into 1.
    ''' </summary>
    Public Function fSearchData3() As Integer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   %P  : G_CONST_ProcName               = fSearchData3
        '   %D  : G_CONST_CreateDate             = 2009/02/12
        '   %R  : G_CONST_Return
        '           1 : OK
        '          -2 : May be caused by No Reguration Itemcode
        '          -1 : DB ERR or Parameter ERR
        '   %C  : G_CONST_Comments
        '       Strorage to Paing
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim intRet As Integer
        Dim intRetPartM As Integer
        Dim strLblKB As String

        Dim strSelect As String
        Dim strTable As String

        Dim strKeyName(5) As String
        Dim strKeyValue(5) As String

        intRet = -1
        intRetPartM = -1
        strTable = "KEYCP01"
        fSearchData3 = -1

        strKeyName(0) = "ItemCode"
        ' The ItemCode key is the Hinmei part of strItemGr followed by the five-character carton
        ' number, the same Hinmei + carton layout fSetPackCp uses for ItemCode.
        strKeyValue(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo

        strKeyName(1) = "ItemInCode"
        strKeyValue(1) = Space(30)

        strKeyName(2) = "ItemInID"
        strKeyValue(2) = Space(1)

        strKeyName(3) = "StockLctn"
        strKeyValue(3) = Space(5)

        strKeyName(4) = "PlanSerial"
        strKeyValue(4) = Space(6)

        strKeyName(5) = "SerialNo"
        strKeyValue(5) = Space(6)

        Try

            strSelect = ""
            strSelect = strKeyName(0) & " = " & "'" & strKeyValue(0) & "'"
            strSelect &= " and " & strKeyName(1) & " = " & "'" & strKeyValue(1) & "'"
            strSelect &= " and " & strKeyName(2) & " = " & "'" & strKeyValue(2) & "'"
            strSelect &= " and " & strKeyName(3) & " = " & "'" & strKeyValue(3) & "'"
            strSelect &= " and " & strKeyName(4) & " = " & "'" & strKeyValue(4) & "'"
            strSelect &= " and " & strKeyName(5) & " = " & "'" & strKeyValue(5) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strSelect)
            ' The rows are kept because fSearchPartM and fMakeDelivery run further queries that
            ' replace tmpStr.
            tmpStr_KEYCP1 = tmpStr

            Dim tmpStr_col As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim tmpStr_col_ItemCode As String = ""
            Dim tmpStr_col_StockLctn As String = ""
            Dim tmpStr_col_ItemInCode As String = ""

            Dim i As Integer = 0

            If tmpStr.Count > 0 Then
                ' -2 is the starting value once rows exist; only the delivery branch below can
                ' change it to 1.
                fSearchData3 = -2

                Do

                    tmpStr_col = tmpStr_KEYCP1(i)

                    Dim tmpTxt As String = Nothing

                    If tmpStr_col.TryGetValue("ItemCode", tmpTxt) = True Then tmpStr_col_ItemCode = RTrim(tmpTxt)
                    If tmpStr_col.TryGetValue("StockLctn", tmpTxt) = True Then tmpStr_col_StockLctn = RTrim(tmpTxt)
                    If tmpStr_col.TryGetValue("ItemInCode", tmpTxt) = True Then tmpStr_col_ItemInCode = RTrim(tmpTxt)

                    ' Rows are handled in order until the first whose trimmed ItemCode differs
                    ' from the key.
                    If RTrim(tmpStr_col_ItemCode) = strKeyValue(0) Then
                        ' Rows whose stock location is ????? (no stock) are passed over without a
                        ' PARTM lookup.
                        If RTrim(tmpStr_col_StockLctn) <> "?????" Then
                            ' The row's trimmed inner item code and the Bhk in gstrctCALNOREX
                            ' select the PARTM row.
                            intRetPartM = fSearchPartM(RTrim(gstrctCALNOREX.strBhk), RTrim(tmpStr_col_ItemInCode), strLblKB)
                            Select Case intRetPartM
                                Case 1
                                    If strLblKB = "D" Then
                                        ' fMakeDelivery walks all saved PACKCP rows itself, so it
                                        ' can run once per matching row here. Its 0 hands over to
                                        ' fNotPackForDelv, and its success value 1 matches no
                                        ' case, so the result keeps its current value.
                                        Select Case fMakeDelivery(strTable)
                                            Case 0
                                                If fNotPackForDelv(strTable) <> 0 Then
                                                    Exit Do
                                                Else
                                                    fSearchData3 = 1
                                                End If

                                            Case -1
                                                fSearchData3 = -1
                                                Exit Do
                                        End Select
                                    Else
                                        ' A label other than D keeps an earlier 1 and otherwise
                                        ' sets -2.
                                        If fSearchData3 <> 1 Then
                                            fSearchData3 = -2
                                        End If
                                    End If
                                ' Only -1 from fSearchPartM stops the loop; 0 (no PARTM row)
                                ' matches no case and the loop moves to the next row.
                                Case -1
                                    fSearchData3 = -1
                                    Exit Do
                            End Select
                        End If
                    Else
                        Exit Do
                    End If

                    i = i + 1

                    '***EMERGANCY EXCEPTION***
                    If tmpStr_KEYCP1.Count = i Then
                        Exit Do
                    End If

                Loop
            Else
                Exit Try
            End If

        Catch ex As Exception
            fSearchData3 = -1
            sErrLog(gAppName, "fSearchData3", ex.ToString)
            Exit Try

        Finally

            If intRet <> -1 Then
                intRet = -1
            End If

            ' A -1 result, including the no-rows case, is handed to fItemNotPack, and a return of
            ' 0 from it turns the result into 1. This runs in Finally, so it also follows a caught
            ' exception.
            If fSearchData3 = -1 Then
                If fItemNotPack() = 0 Then
                    fSearchData3 = 1
                End If
            End If

        End Try

    End Function

    ''' <summary>
    ''' Builds delivery lines from the PACKCP rows in tmpStr_KEYCP1. It reserves stock rows through
    ''' fSearchStock2 until their summed quantity reaches the row's BunkatuJ, then inserts one
    ''' PACKCP row per reserved stock row, copying the other columns from the first saved row.
    ''' Returns 1 when every insert succeeds and 0 when a stock lookup returns a row with different
    ''' keys. Returns -1 on a failed lookup, non-numeric quantity, failed insert or exception.
    ''' </summary>
    Private Function fMakeDelivery(ByVal pstrKey As String) As Integer

        Dim intKUnit As Integer
        Dim intBunkatuJ As Integer
        Dim intIndex As Integer
        Dim strStockQty As String
        Dim intCount As Integer
        Dim intCnt As Integer
        Dim intCnt2 As Integer
        Dim strCpKey() As String
        Dim strCpKeyValue() As String
        Dim strctStock() As STRCT_KEY_STOCK

        Dim strBunkatuJ As String
        Dim strPicsType As String
        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strCenterCode As String
        Dim strBhk As String
        Dim strItemInCode As String
        Dim strTempSerial As String
        Dim strPartID As String

        Dim strInsert As String

        ReDim strCpKey(53)
        ReDim strCpKeyValue(53)

        fMakeDelivery = -1

        Dim colHPACKCP As Dictionary(Of String, String)   '(13/09)

        Try
            colHPACKCP = New Dictionary(Of String, String)
            strBunkatuJ = ""
            strPicsType = ""
            strCstmid = ""
            strCstmCode = ""
            strCenterCode = ""
            strBhk = ""
            strItemInCode = ""
            strTempSerial = ""
            strPartID = ""

            '***MAKE ARRAY ITEMS***
            intCount = 0
            intKUnit = 0
            If tmpStr_KEYCP1.Count > 0 Then

                Do
                    colHPACKCP = tmpStr_KEYCP1(intCount)

                    Dim tmpTxt As String = Nothing

                    If colHPACKCP.TryGetValue("BunkatuJ", tmpTxt) = True Then strBunkatuJ = RTrim(tmpTxt)
                    If colHPACKCP.TryGetValue("PicsType", tmpTxt) = True Then strPicsType = RTrim(tmpTxt)
                    If colHPACKCP.TryGetValue("Cstmid", tmpTxt) = True Then strCstmid = RTrim(tmpTxt)
                    If colHPACKCP.TryGetValue("CstmCode", tmpTxt) = True Then strCstmCode = RTrim(tmpTxt)
                    If colHPACKCP.TryGetValue("CenterCode", tmpTxt) = True Then strCenterCode = RTrim(tmpTxt)
                    If colHPACKCP.TryGetValue("Bhk", tmpTxt) = True Then strBhk = RTrim(tmpTxt)
                    If colHPACKCP.TryGetValue("ItemInCode", tmpTxt) = True Then strItemInCode = RTrim(tmpTxt)
                    If colHPACKCP.TryGetValue("TempSerial", tmpTxt) = True Then strTempSerial = RTrim(tmpTxt)
                    If colHPACKCP.TryGetValue("PartID", tmpTxt) = True Then strPartID = RTrim(tmpTxt)

                    ' A non-numeric BunkatuJ throws, and the method returns -1.
                    intBunkatuJ = CInt(RTrim(strBunkatuJ))

                    ' intKUnit is the running total of quantities reserved so far, compared with
                    ' each row's BunkatuJ. With BunkatuJ 10 on every row and stock quantities 6
                    ' then 5, two rows are reserved (totals 6, then 11), and the third row stops
                    ' the loop because 11 is not below 10.
                    If intKUnit < intBunkatuJ Then
                        ' The array index follows the row index, which stays contiguous because
                        ' the loop leaves at the first row not used.
                        ReDim Preserve strctStock(intCount)
                        intIndex = intCount
                        strctStock(intIndex).PicsType = RTrim(strPicsType)
                        strctStock(intIndex).Cstmid = RTrim(strCstmid)
                        strctStock(intIndex).CstmCode = RTrim(strCstmCode)
                        strctStock(intIndex).CenterCode = RTrim(strCenterCode)
                        strctStock(intIndex).Bhk = RTrim(strBhk)
                        ' The key asks for stock of item ID D under the row's inner item code,
                        ' with Product from mstrProductPP as set by fSearchPackPlan.
                        strctStock(intIndex).ItemID = "D"
                        strctStock(intIndex).ItemCode = RTrim(strItemInCode)
                        strctStock(intIndex).PACKPLAN_CaseType = Space(3)
                        strctStock(intIndex).Product = mstrProductPP            '(11/11V)
                        strctStock(intIndex).PACKPLAN_PartID = RTrim(strPartID)
                        strctStock(intIndex).PACKPLAN_TempSerial = RTrim(strTempSerial)
                        strctStock(intIndex).Qty = Space(5)

                        ' fSearchStock2 both finds and reserves the row, so each call here takes
                        ' one stock row out of status 3.
                        Select Case fSearchStock2(strctStock(intCount))
                            Case 1
                                If IsNumeric(strctStock(intCount).Qty) Then
                                    strStockQty = strctStock(intCount).Qty
                                    intKUnit = intKUnit + CInt(strStockQty)
                                Else
                                    Exit Try
                                End If

                            Case 0
                                fMakeDelivery = 0
                                Exit Try

                            Case Else
                                Exit Try

                        End Select

                    Else

                        Exit Do

                    End If

                    intCount = intCount + 1

                    If tmpStr_KEYCP1.Count = intCount Then
                        Exit Do
                    End If

                Loop

            End If

            '***MAKE STRUCTURE ITEMS***
            strCpKey(0) = "HandyNo"
            strCpKey(1) = "PicsType"
            strCpKey(2) = "Cstmid"
            strCpKey(3) = "CstmCode"
            strCpKey(4) = "TrSectionId"
            strCpKey(5) = "TrSection"
            strCpKey(6) = "PickFlag"
            strCpKey(7) = "WKSumDate"
            strCpKey(8) = "ProductDate"
            strCpKey(9) = "Shift"
            strCpKey(10) = "Line"
            strCpKey(11) = "PackNo"
            strCpKey(12) = "ItemID"
            strCpKey(13) = "ItemGr"
            strCpKey(14) = "ItemCode"
            strCpKey(15) = "ItemMCode"
            strCpKey(16) = "ItemCodeDisp"
            strCpKey(17) = "ItemInID"
            strCpKey(18) = "ItemInCode"
            strCpKey(19) = "ItemInCodeDisp"
            strCpKey(20) = "PackQtyP"
            strCpKey(21) = "PackQtyJ"
            strCpKey(22) = "CaseQty"
            strCpKey(23) = "CenterCode"
            strCpKey(24) = "Bhk"
            strCpKey(25) = "SortLctn1"
            strCpKey(26) = "SortLctn2"
            strCpKey(27) = "SortLctn3"
            strCpKey(28) = "DisplayLctn"
            strCpKey(29) = "PairLctn"
            strCpKey(30) = "StockLctn"
            strCpKey(31) = "PlanSerial"
            strCpKey(32) = "SerialNo"
            strCpKey(33) = "TempSerial"
            strCpKey(34) = "ScanDate"
            strCpKey(35) = "ScanTime"
            strCpKey(36) = "UserNo"
            strCpKey(37) = "StartDate"
            strCpKey(38) = "StartTime"
            strCpKey(39) = "EndDate"
            strCpKey(40) = "EndTime"
            strCpKey(41) = "PartID"
            strCpKey(42) = "HosoYou"
            strCpKey(43) = "HosoTan"
            strCpKey(44) = "HosoZai"
            strCpKey(45) = "Inz"
            strCpKey(46) = "SetDaisu"
            strCpKey(47) = "PalLctn"
            strCpKey(48) = "OffDate"
            strCpKey(49) = "OffTime"
            strCpKey(50) = "S6030"
            strCpKey(51) = "PartName"
            strCpKey(52) = "BunkatuJ"
            strCpKey(53) = "Filler"

            ' One PACKCP insert per reserved stock row; fSetPackCpValue fills all 54 values from
            ' the first saved row and this stock line.
            For intCount = 0 To strctStock.Length - 1

                If fSetPackCpValue(strCpKeyValue, strCpKey, strctStock(intCount), pstrKey) = -1 Then
                    Exit Try
                End If

                ' PackQtyP becomes the stock quantity as a five-digit number, so a quantity of 6
                ' gives 00006, replacing the 00000 set by fSetPackCpValue.
                strCpKeyValue(20) = CStr(CInt(strctStock(intCount).Qty)).PadLeft(5, "0"c)

                strInsert = "INSERT INTO PACKCP ("
                For intCnt = 0 To 53
                    If intCnt <> 53 Then
                        strInsert &= strCpKey(intCnt) & ","
                    Else
                        strInsert &= strCpKey(intCnt)
                    End If
                Next
                strInsert &= " ) VALUES ("

                For intCnt2 = 0 To 53
                    If intCnt2 <> 53 Then
                        strInsert &= "'" & strCpKeyValue(intCnt2) & "',"
                    Else
                        strInsert &= "'" & strCpKeyValue(intCnt2) & "'"
                    End If
                Next
                strInsert &= ")"

                affected_rows = dbClient.Execute(strInsert)

                If affected_rows = 0 Then
                    ' The log line lists the key values of the failed row: ItemCode, ItemInID,
                    ' ItemInCode, BunkatuJ, StockLctn and PlanSerial.
                    sErrLog(gAppName, "fMakeDelivery", "Can NOT Insert Data:" & strCpKeyValue(14) & strCpKeyValue(17) & strCpKeyValue(18) & strCpKeyValue(52) & strCpKeyValue(30) & strCpKeyValue(31))
                    Exit Try
                End If

                ' Characters 21-25 of the copied ItemCode are the carton number, so the display
                ' key is carton + location + trimmed item code, the same shape fSearchData2 passes
                ' to fSetQty.
                gstrctPPDisp.fSetQty2(Mid(strCpKeyValue(14), 21, 5) & strctStock(intCount).Location _
                                      & RTrim(strctStock(intCount).ItemCode), strCpKeyValue(20), 2)

            Next

            fMakeDelivery = 1
        Catch ex As Exception
            sErrLog(gAppName, "fMakeDelivery", ex.ToString)
            Exit Try
        End Try

    End Function

    ''' <summary>
    ''' Fills pstrKeyValue, in the column order fMakeDelivery sets up in pstrKey, from the first
    ''' PACKCP row in tmpStr_KEYCP1. Fields describing the delivery stock line are overridden with
    ''' its values, and values copied from the row are right-trimmed. Always returns 0, and with no
    ''' saved rows the array is left unchanged.
    ''' </summary>
    Private Function fSetPackCpValue(ByRef pstrKeyValue() As String, ByVal pstrKey() As String, _
                                      ByVal pstrctStock As STRCT_KEY_STOCK, ByVal pstrIndex As String) As Integer

        Dim intRet As Integer = -1

        Dim strHandyNo As String = ""
        Dim strPicsType As String = ""
        Dim strCstmid As String = ""
        Dim strCstmCode As String = ""
        Dim strTrSectionId As String = ""
        Dim strTrSection As String = ""
        Dim strWKSumDate As String = ""
        Dim strProductDate As String = ""
        Dim strShift As String = ""
        Dim strLine As String = ""
        Dim strPackNo As String = ""
        Dim strItemID As String = ""
        Dim strItemGr As String = ""
        Dim strItemCode As String = ""
        Dim strItemMCode As String = ""
        Dim strItemCodeDisp As String = ""
        Dim strItemInCode As String = ""
        Dim strItemInCodeDisp As String = ""
        Dim strPackQtyJ As String = ""
        Dim strCaseQty As String = ""
        Dim strCenterCode As String = ""
        Dim strBhk As String = ""
        Dim strSortLctn1 As String = ""
        Dim strSortLctn2 As String = ""
        Dim strSortLctn3 As String = ""
        Dim strScanDate As String = ""
        Dim strScanTime As String = ""
        Dim strUserNo As String = ""
        Dim strStartDate As String = ""
        Dim strStartTime As String = ""
        Dim strEndDate As String = ""
        Dim strEndTime As String = ""
        Dim strHosoYou As String = ""
        Dim strHosoTan As String = ""
        Dim strHosoZai As String = ""
        Dim strInz As String = ""
        Dim strSetDaisu As String = ""
        Dim strPalLctn As String = ""
        Dim strOffDate As String = ""
        Dim strOffTime As String = ""
        Dim strS6030 As String = ""
        Dim strPartName As String = ""
        Dim strFiller As String = ""

        Dim colHPACKCP As Dictionary(Of String, String) = New Dictionary(Of String, String)

        If tmpStr_KEYCP1.Count > 0 Then
            colHPACKCP = tmpStr_KEYCP1(0)

            Dim tmpTxt As String = Nothing

            If colHPACKCP.TryGetValue("HandyNo", tmpTxt) = True Then strHandyNo = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("PicsType", tmpTxt) = True Then strPicsType = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("Cstmid", tmpTxt) = True Then strCstmid = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("CstmCode", tmpTxt) = True Then strCstmCode = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("TrSectionId", tmpTxt) = True Then strTrSectionId = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("TrSection", tmpTxt) = True Then strTrSection = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("WKSumDate", tmpTxt) = True Then strWKSumDate = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("ProductDate", tmpTxt) = True Then strProductDate = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("Shift", tmpTxt) = True Then strShift = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("Line", tmpTxt) = True Then strLine = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("PackNo", tmpTxt) = True Then strPackNo = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("ItemID", tmpTxt) = True Then strItemID = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("ItemGr", tmpTxt) = True Then strItemGr = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("ItemCode", tmpTxt) = True Then strItemCode = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("ItemMCode", tmpTxt) = True Then strItemMCode = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("ItemCodeDisp", tmpTxt) = True Then strItemCodeDisp = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("ItemInCode", tmpTxt) = True Then strItemInCode = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("ItemInCodeDisp", tmpTxt) = True Then strItemInCodeDisp = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("PackQtyJ", tmpTxt) = True Then strPackQtyJ = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("CaseQty", tmpTxt) = True Then strCaseQty = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("CenterCode", tmpTxt) = True Then strCenterCode = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("Bhk", tmpTxt) = True Then strBhk = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("SortLctn1", tmpTxt) = True Then strSortLctn1 = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("SortLctn2", tmpTxt) = True Then strSortLctn2 = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("SortLctn3", tmpTxt) = True Then strSortLctn3 = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("ScanDate", tmpTxt) = True Then strScanDate = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("ScanTime", tmpTxt) = True Then strScanTime = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("UserNo", tmpTxt) = True Then strUserNo = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("StartDate", tmpTxt) = True Then strStartDate = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("StartTime", tmpTxt) = True Then strStartTime = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("EndDate", tmpTxt) = True Then strEndDate = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("EndTime", tmpTxt) = True Then strEndTime = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("HosoYou", tmpTxt) = True Then strHosoYou = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("HosoTan", tmpTxt) = True Then strHosoTan = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("HosoZai", tmpTxt) = True Then strHosoZai = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("Inz", tmpTxt) = True Then strInz = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("SetDaisu", tmpTxt) = True Then strSetDaisu = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("PalLctn", tmpTxt) = True Then strPalLctn = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("OffDate", tmpTxt) = True Then strOffDate = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("OffTime", tmpTxt) = True Then strOffTime = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("S6030", tmpTxt) = True Then strS6030 = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("PartName", tmpTxt) = True Then strPartName = RTrim(tmpTxt)
            If colHPACKCP.TryGetValue("Filler", tmpTxt) = True Then strFiller = RTrim(tmpTxt)

            pstrKeyValue(0) = RTrim(strHandyNo)
            pstrKeyValue(1) = RTrim(strPicsType)
            pstrKeyValue(2) = RTrim(strCstmid)
            pstrKeyValue(3) = RTrim(strCstmCode)
            pstrKeyValue(4) = RTrim(strTrSectionId)
            pstrKeyValue(5) = RTrim(strTrSection)
            ' PickFlag and ItemInID are both set to D for delivery lines.
            pstrKeyValue(6) = "D"
            pstrKeyValue(7) = RTrim(strWKSumDate)
            pstrKeyValue(8) = RTrim(strProductDate)
            pstrKeyValue(9) = RTrim(strShift)
            pstrKeyValue(10) = RTrim(strLine)
            pstrKeyValue(11) = RTrim(strPackNo)
            pstrKeyValue(12) = RTrim(strItemID)
            pstrKeyValue(13) = RTrim(strItemGr)
            pstrKeyValue(14) = RTrim(strItemCode)
            pstrKeyValue(15) = RTrim(strItemMCode)
            pstrKeyValue(16) = RTrim(strItemCodeDisp)
            pstrKeyValue(17) = "D"
            pstrKeyValue(18) = RTrim(strItemInCode)
            pstrKeyValue(19) = RTrim(strItemInCodeDisp)
            ' PackQtyP starts at 00000, and the caller replaces it with the stock quantity.
            pstrKeyValue(20) = "00000"
            pstrKeyValue(21) = RTrim(strPackQtyJ)
            pstrKeyValue(22) = RTrim(strCaseQty)
            pstrKeyValue(23) = RTrim(strCenterCode)
            pstrKeyValue(24) = RTrim(strBhk)
            pstrKeyValue(25) = RTrim(strSortLctn1)
            pstrKeyValue(26) = RTrim(strSortLctn2)
            pstrKeyValue(27) = RTrim(strSortLctn3)
            ' Display, pair and stock locations, plan serial and temp serial all come from the
            ' reserved stock row, while the SerialNo column gets five spaces.
            pstrKeyValue(28) = pstrctStock.Location
            pstrKeyValue(29) = pstrctStock.LOCATION_PairLocation
            pstrKeyValue(30) = pstrctStock.Location
            pstrKeyValue(31) = pstrctStock.SerialNo
            pstrKeyValue(32) = Space(5)
            pstrKeyValue(33) = pstrctStock.SerialNo
            pstrKeyValue(34) = RTrim(strScanDate)
            pstrKeyValue(35) = RTrim(strScanTime)
            pstrKeyValue(36) = RTrim(strUserNo)
            pstrKeyValue(37) = RTrim(strStartDate)
            pstrKeyValue(38) = RTrim(strStartTime)
            pstrKeyValue(39) = RTrim(strEndDate)
            pstrKeyValue(40) = RTrim(strEndTime)
            pstrKeyValue(41) = pstrctStock.PACKPLAN_PartID
            pstrKeyValue(42) = RTrim(strHosoYou)
            pstrKeyValue(43) = RTrim(strHosoTan)
            pstrKeyValue(44) = RTrim(strHosoZai)
            pstrKeyValue(45) = RTrim(strInz)
            pstrKeyValue(46) = RTrim(strSetDaisu)
            pstrKeyValue(47) = RTrim(strPalLctn)
            pstrKeyValue(48) = RTrim(strOffDate)
            pstrKeyValue(49) = RTrim(strOffTime)
            pstrKeyValue(50) = RTrim(strS6030)
            pstrKeyValue(51) = RTrim(strPartName)
            ' BunkatuJ holds the stock row's own quantity, space-padded on the right by
            ' fSearchStock2.
            pstrKeyValue(52) = pstrctStock.Qty
            pstrKeyValue(53) = RTrim(strFiller)

        End If

        intRet = 0
        fSetPackCpValue = intRet
    End Function

End Module

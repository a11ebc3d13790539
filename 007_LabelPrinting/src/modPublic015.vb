' Builds the packing-control (PACKCP) records for one pallet of the current section. It does this
' through a chain of table lookups on one shared database client. fMakePackCP is the public entry:
' it marks the SECTION row with Access 'L' through fSrchLockSection, runs fSearchData2 to settle
' the TRANS and PLAN keys, expand the SPM carton range, read PACKPLAN parts and STOCK rows and
' insert one PACKCP row per stock entry, then runs fSearchData3 and fMakeDelivery for delivery
' rows, and finally resets Access to 'F'. Fixed-width keys travel between the functions in ByRef
' structures and in module fields: fSearchTrans stores the carton range and pallet location that
' fUpdSection and wfCheckPackCP read later. Every query replaces tmpStr, so rows needed across
' later queries are kept in tmpStrLoc1 or tmpStr_KEYCP1. The search functions report 1 for found,
' 0 or -2 for not matching, and -1 after a logged exception.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports VB = Microsoft.VisualBasic
Imports btSysLibNet
Imports BTClientLib

Partial Module modPublic015

#Region "TEC検索"
    ''' <summary>
    ''' Start carton number of the pallet, five characters, cut from the matched TRANS row's
    ''' SubWKItem by fSearchTrans. fUpdSection mode 0 writes it to SECTION.CartonFrom and
    ''' wfCheckPackCP appends it to the PACKCP item key, so both depend on an earlier matching
    ''' fSearchTrans; the value persists between calls of fMakePackCP.
    ''' </summary>
    Private mstrCartonFrom As String        'カートン/パレット開始
    ''' <summary>
    ''' End carton number, characters 15 to 19 of the matched SubWKItem, stored by fSearchTrans and
    ''' written to SECTION.CartonTo by fUpdSection mode 0.
    ''' </summary>
    Private mstrCartonTo As String          'カートン/パレット終了
    ''' <summary>
    ''' Pallet location from the matched TRANS row, padded to seven characters. fUpdSection mode 0
    ''' stores it in SECTION.Dansa, and fSearchSection reads it back from there into the transfer
    ''' key's PalLctn.
    ''' </summary>
    Private PalLocationCache As String            'パレット生成場所
    ''' <summary>
    ''' Set to an empty string at the start of fMakePackCP.
    ''' </summary>
    Private mstrFilePath As String          'バックアップファイルパス
    ''' <summary>
    ''' First six characters of the PACKPLAN Product of the latest stock entry built by
    ''' fSearchPackPlan. fMakeDelivery copies it into each delivery stock entry, and fSearchLocation
    ''' uses it as the product in the LOCATION key.
    ''' </summary>
    Private mstrProductPP As String             'ＰＰライン用生産セクション
    ''' <summary>
    ''' Query returns rows as a list of column-name dictionaries and Execute returns the number of
    ''' affected rows; the SQL is assembled as text with single quotes in the values doubled.
    ''' </summary>
    Private dbClient As BTClientLib.BtrieveDbClient
    ''' <summary>
    ''' Result list of the latest query. Each search replaces it, so a function that calls another
    ''' search after its own query must take what it needs from the rows first; tmpStrLoc1 and
    ''' tmpStr_KEYCP1 keep references to lists that have to outlive later queries.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count of the latest Execute; the callers treat 0 as a failed update or insert.
    ''' </summary>
    Private affected_rows As Integer
    ''' <summary>
    ''' SECTION rows read by fSrchLockSection; fSearchSection2 checks its count before reading the
    ''' first row.
    ''' </summary>
    Public tmpStrLoc1 As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' PACKCP rows found by fSearchData3 for the current item and first carton. fMakeDelivery walks
    ''' them to gather stock, and fSetPackCpValue copies the first of them into each delivery
    ''' record.
    ''' </summary>
    Public tmpStr_KEYCP1 As List(Of Dictionary(Of String, String))

    '----------------------------------------------------------------------
    '処理概要:TECセクション検索
    '引数　　:モノキー発無し確認検索検索条件指定構造体　
    '　　　　:パレットキー検索条件指定構造体
    '　　　　:コンティナ計画検索条件指定構造体
    '　　　　:梱包CPキーセット構造体
    '戻り値　:1=OK/0=該当データ無し/-1=NG
    '備考　　:
    '----------------------------------------------------------------------
    Private Function fSearchSection(ByRef pstrctHinmei As STRCT_KEY_HINMEI, _
                                  ByRef pstrctTrans As STRCT_KEY_TRANS, _
                                  ByRef pstrctPlan As STRCT_KEY_PLAN, _
                                  ByRef pstrctPackCp As STRCT_SET_PACKCP) As Integer

        ' Reads the SECTION row for the center code, section id and section held in gstrctCALNOREX
        ' and spreads it over the four key structures. fSearchData2 calls it right after
        ' fUpdSection mode 0 has written that row, so the structures reflect what was just saved.
        ' It is also the step that fills the pack-control structure's ProductDate, Shift, Line,
        ' OffDate and OffTime, which fSearchPackPlan needs for its PACKPLAN key and fSetPackCp
        ' writes into PACKCP.
        Dim strCvHinmei As String
        Dim strKey(2) As String
        Dim strVal(2) As String
        ' The result stays -1 when an exception is logged. It is 0 when no SECTION row matches the
        ' current section, and 1 once the four structures are filled.
        fSearchSection = -1

        Try
            ' The three column names and the values below form the same SECTION key that the lock,
            ' unlock and update functions use, so all of them address the same rows.
            strKey(0) = "CenterCode"
            strKey(1) = "SectionID"
            strKey(2) = "Section"
            ' Single quotes in the section values are doubled so that each value stays inside its
            ' SQL literal.
            strVal(0) = Replace(gstrctCALNOREX.strCenterCode, "'", "''")
            strVal(1) = Replace(gstrctCALNOREX.strSectionID, "'", "''")
            strVal(2) = Replace(gstrctCALNOREX.strSection, "'", "''")
            Dim strWhere As String = ""

            strWhere = strKey(0) & " = '" & strVal(0) & "'"
            strWhere = strWhere & " and " & strKey(1) & " = '" & strVal(1) & "'"
            strWhere = strWhere & " and " & strKey(2) & " = '" & strVal(2) & "'"


            ' Only the first returned row is used; further rows with the same key are ignored.
            tmpStr = dbClient.Query("SELECT * FROM SECTION" & " WHERE " & strWhere)

            Dim dicStr = New Dictionary(Of String, String)
            Dim strHinmei As String = ""
            Dim strYYYYMMDD As String = ""
            Dim strSectionId As String = ""
            Dim strSection As String = ""
            Dim strCartonFrom As String = ""
            Dim strCartonTo As String = ""
            Dim strDansa As String = ""
            Dim strYYYYMMDDS As String = ""
            Dim strLine As String = ""
            Dim strOffDate As String = ""
            Dim strOffTime As String = ""
            Dim strSeq As String = ""

            ' A column missing from the row leaves its variable empty, and the padding below turns
            ' it into blanks of the field width.
            If (tmpStr.Count > 0) Then
                dicStr = tmpStr(0)
                Dim strVal1 As String = Nothing
                If dicStr.TryGetValue("Hinmei", strVal1) Then
                    strHinmei = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("YYYYMMDD", strVal1) Then
                    strYYYYMMDD = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("SectionID", strVal1) Then
                    strSectionId = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("Section", strVal1) Then
                    strSection = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("CartonFrom", strVal1) Then
                    strCartonFrom = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("CartonTo", strVal1) Then
                    strCartonTo = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("Dansa", strVal1) Then
                    strDansa = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("YYYYMMDDS", strVal1) Then
                    strYYYYMMDDS = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("Line", strVal1) Then
                    strLine = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("OffDate", strVal1) Then
                    strOffDate = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("OffTime", strVal1) Then
                    strOffTime = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("Seq", strVal1) Then
                    strSeq = RTrim(strVal1)
                End If

                ' Hinmei holds the six item parts back to back, as fUpdSection mode 0 writes them.
                ' Padding to 30 lets Mid cut fixed slices even from a short value:
                ' 'ABCDEFG123XYZL01G101' gives Msc 'ABCDEFG', Pnt '123', Trm 'XYZ', Lot 'L01', Gr
                ' 'G1' and Seq '01'.
                strCvHinmei = RTrim(strHinmei).PadRight(30, Space(1))
                pstrctHinmei.Msc = Mid(strCvHinmei, 1, 7).PadRight(7, Space(1))
                pstrctHinmei.Pnt = Mid(strCvHinmei, 8, 3).PadRight(3, Space(1))
                pstrctHinmei.Trm = Mid(strCvHinmei, 11, 3).PadRight(3, Space(1))
                pstrctHinmei.Lot = Mid(strCvHinmei, 14, 3).PadRight(3, Space(1))
                pstrctHinmei.Gr = Mid(strCvHinmei, 17, 2).PadRight(2, Space(1))
                pstrctHinmei.Seq = Mid(strCvHinmei, 19, 2).PadRight(2, Space(1))

                ' The date is padded to eight characters; fSearchTrans uses this field unchanged
                ' as the first TRANS key value.
                pstrctTrans.YYYYMMDD = RTrim(strYYYYMMDD).PadRight(8, Space(1))
                pstrctTrans.SectionId = strSectionId
                pstrctTrans.SectionCode = strSection
                ' PalItemId is fixed to 'A' and PalItem is Msc followed by Gr, nine characters;
                ' these are among the fields fSearchTrans compares in the TRANS row.
                pstrctTrans.PalItemId = "A"
                pstrctTrans.PalItem = pstrctHinmei.Msc & pstrctHinmei.Gr
                ' SubWKItem takes the 19-character layout that fSearchTrans cuts apart again: Msc
                ' (7), Gr (2), CartonFrom (5) and CartonTo (5). With Msc 'ABCDEFG', Gr 'G1',
                ' CartonFrom '00001' and CartonTo '00004' it becomes 'ABCDEFGG10000100004'.
                pstrctTrans.SubWKItem = pstrctHinmei.Msc & pstrctHinmei.Gr & RTrim(strCartonFrom).PadRight(5, Space(1)) & RTrim(strCartonTo).PadRight(5, Space(1))
                ' Dansa holds the pallet location that fUpdSection mode 0 copied from the TRANS
                ' row, so PalLctn returns to the value the pallet search found.
                pstrctTrans.PalLctn = RTrim(strDansa).PadRight(7, Space(1))

                ' YYYYMMDDS is nine characters; further down its first eight become ProductDate
                ' and the ninth becomes Shift.
                pstrctPlan.YYYYMMDDS = RTrim(strYYYYMMDDS).PadRight(9, Space(1))
                pstrctPlan.Line = RTrim(strLine).PadRight(2, Space(1))
                pstrctPlan.OffDate = RTrim(strOffDate).PadRight(4, Space(1))
                pstrctPlan.OffTime = RTrim(strOffTime).PadRight(4, Space(1))
                ' The plan key repeats the six item parts taken from Hinmei, so fSearchPlan looks
                ' up PLAN with the same values.
                pstrctPlan.Msc = pstrctHinmei.Msc
                pstrctPlan.Pnt = pstrctHinmei.Pnt
                pstrctPlan.Trm = pstrctHinmei.Trm
                pstrctPlan.Lot = pstrctHinmei.Lot
                pstrctPlan.Gr = pstrctHinmei.Gr
                pstrctPlan.Seq = pstrctHinmei.Seq
                ' PackSeq comes from the SECTION Seq column, which fUpdSection mode 0 fills from
                ' the plan's PackSeq.
                pstrctPlan.PackSeq = RTrim(strSeq).PadRight(6, Space(1))
                pstrctPlan.YYYYMMDD = RTrim(strYYYYMMDD).PadRight(8, Space(1))


                ' ProductDate and Shift split YYYYMMDDS: a value 'AAAAAAAAB' gives ProductDate
                ' 'AAAAAAAA' and Shift 'B'. fSearchPackPlan joins them again into the
                ' nine-character PACKPLAN Date key.
                pstrctPackCp.ProductDate = Mid(strYYYYMMDDS, 1, 8).PadRight(8, Space(1))
                pstrctPackCp.Shift = Mid(strYYYYMMDDS, 9, 1).PadRight(1, Space(1))
                pstrctPackCp.Line = RTrim(strLine).PadRight(2, Space(1))
                pstrctPackCp.OffDate = RTrim(strOffDate).PadRight(4, Space(1))
                pstrctPackCp.OffTime = RTrim(strOffTime).PadRight(4, Space(1))


            Else

                ' No SECTION row gives 0 without touching the structures; fSearchData2 stops only
                ' on a negative result, so it continues with the values it already holds.
                fSearchSection = 0
                Exit Function
            End If


            fSearchSection = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchSection", ex.ToString)
        End Try


    End Function

    '----------------------------------------------------------------------
    '処理概要:LOC1セクション検索
    '引数　　:モノキー発無し確認検索検索条件指定構造体　
    '　　　　:パレットキー検索条件指定構造体
    '　　　　:コンティナ計画検索条件指定構造体
    '　　　　:梱包CPキーセット構造体
    '戻り値　:1=OK/-1=NG
    '備考　　:
    '----------------------------------------------------------------------
    Private Function fSearchSection2(ByRef pstrctHinmei As STRCT_KEY_HINMEI, _
                                  ByRef pstrctTrans As STRCT_KEY_TRANS, _
                                  ByRef pstrctPlan As STRCT_KEY_PLAN, _
                                  ByRef pstrctPackCp As STRCT_SET_PACKCP, _
                                  ByRef pstrKey As String) As Integer

        ' Fills the same four structures as fSearchSection with the same slicing and padding, but
        ' runs no query of its own. It checks that tmpStrLoc1 is not empty and then reads the
        ' first row of tmpStr; when fSrchLockSection calls it, both names refer to the same
        ' SECTION result list. It returns 1 even when there are no rows, leaving the structures as
        ' they were, and -1 only after a logged exception.
        Dim strCvHinmei As String
        Dim strKey(2) As String
        Dim strVal(2) As String

        fSearchSection2 = -1

        Try
            Dim dicStr = New Dictionary(Of String, String)
            Dim strHinmei As String = ""
            Dim strYYYYMMDD As String = ""
            Dim strSectionId As String = ""
            Dim strSection As String = ""
            Dim strCartonFrom As String = ""
            Dim strCartonTo As String = ""
            Dim strDansa As String = ""
            Dim strYYYYMMDDS As String = ""
            Dim strLine As String = ""
            Dim strOffDate As String = ""
            Dim strOffTime As String = ""
            Dim strSeq As String = ""

            ' The guard uses tmpStrLoc1 while the row comes from tmpStr; the two agree as long as
            ' no other query has replaced tmpStr since fSrchLockSection stored the list.
            If (tmpStrLoc1.Count > 0) Then
                dicStr = tmpStr(0)
                Dim strVal1 As String = Nothing
                If dicStr.TryGetValue("Hinmei", strVal1) Then
                    strHinmei = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("YYYYMMDD", strVal1) Then
                    strYYYYMMDD = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("SectionID", strVal1) Then
                    strSectionId = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("Section", strVal1) Then
                    strSection = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("CartonFrom", strVal1) Then
                    strCartonFrom = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("CartonTo", strVal1) Then
                    strCartonTo = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("Dansa", strVal1) Then
                    strDansa = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("YYYYMMDDS", strVal1) Then
                    strYYYYMMDDS = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("Line", strVal1) Then
                    strLine = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("OffDate", strVal1) Then
                    strOffDate = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("OffTime", strVal1) Then
                    strOffTime = RTrim(strVal1)
                End If
                If dicStr.TryGetValue("Seq", strVal1) Then
                    strSeq = RTrim(strVal1)
                End If

                ' Same 30-character split as in fSearchSection: Msc 1-7, Pnt 8-10, Trm 11-13, Lot
                ' 14-16, Gr 17-18 and Seq 19-20.
                strCvHinmei = RTrim(strHinmei).PadRight(30, Space(1))
                pstrctHinmei.Msc = Mid(strCvHinmei, 1, 7).PadRight(7, Space(1))
                pstrctHinmei.Pnt = Mid(strCvHinmei, 8, 3).PadRight(3, Space(1))
                pstrctHinmei.Trm = Mid(strCvHinmei, 11, 3).PadRight(3, Space(1))
                pstrctHinmei.Lot = Mid(strCvHinmei, 14, 3).PadRight(3, Space(1))
                pstrctHinmei.Gr = Mid(strCvHinmei, 17, 2).PadRight(2, Space(1))
                pstrctHinmei.Seq = Mid(strCvHinmei, 19, 2).PadRight(2, Space(1))

                pstrctTrans.YYYYMMDD = RTrim(strYYYYMMDD).PadRight(8, Space(1))
                ' SectionId and SectionCode are copied trimmed but not padded, unlike the fields
                ' around them.
                pstrctTrans.SectionId = strSectionId
                pstrctTrans.SectionCode = strSection
                pstrctTrans.PalItemId = "A"
                pstrctTrans.PalItem = pstrctHinmei.Msc & pstrctHinmei.Gr
                ' These transfer values are the starting keys of the first TRANS search in
                ' fSearchData2, so that search uses the pallet item, carton range and location
                ' stored in the SECTION row.
                pstrctTrans.SubWKItem = pstrctHinmei.Msc & pstrctHinmei.Gr & RTrim(strCartonFrom).PadRight(5, Space(1)) & RTrim(strCartonTo).PadRight(5, Space(1))
                pstrctTrans.PalLctn = RTrim(strDansa).PadRight(7, Space(1))

                pstrctPlan.YYYYMMDDS = RTrim(strYYYYMMDDS).PadRight(9, Space(1))
                pstrctPlan.Line = RTrim(strLine).PadRight(2, Space(1))
                pstrctPlan.OffDate = RTrim(strOffDate).PadRight(4, Space(1))
                pstrctPlan.OffTime = RTrim(strOffTime).PadRight(4, Space(1))
                pstrctPlan.Msc = pstrctHinmei.Msc
                pstrctPlan.Pnt = pstrctHinmei.Pnt
                pstrctPlan.Trm = pstrctHinmei.Trm
                pstrctPlan.Lot = pstrctHinmei.Lot
                pstrctPlan.Gr = pstrctHinmei.Gr
                pstrctPlan.Seq = pstrctHinmei.Seq
                pstrctPlan.PackSeq = RTrim(strSeq).PadRight(6, Space(1))
                pstrctPlan.YYYYMMDD = RTrim(strYYYYMMDD).PadRight(8, Space(1))


                ' ProductDate and Shift split the nine-character YYYYMMDDS exactly as in
                ' fSearchSection.
                pstrctPackCp.ProductDate = Mid(strYYYYMMDDS, 1, 8).PadRight(8, Space(1))
                pstrctPackCp.Shift = Mid(strYYYYMMDDS, 9, 1).PadRight(1, Space(1))
                pstrctPackCp.Line = RTrim(strLine).PadRight(2, Space(1))
                pstrctPackCp.OffDate = RTrim(strOffDate).PadRight(4, Space(1))
                pstrctPackCp.OffTime = RTrim(strOffTime).PadRight(4, Space(1))

            End If

            ' Reached with or without a row, so a result of 1 does not prove that the structures
            ' were filled.
            fSearchSection2 = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchSection", ex.ToString)
        End Try


    End Function

    '----------------------------------------------------------------------
    '処理概要:TECセクションアクセスロック
    '引数    :pstrLock as string  ロック状態 "L"@"L"以外=ロック解除
    '　　　　:pstrKey as string  現在の作業キー
    '戻り値　:True=OK/False=NG
    '備考    :
    '----------------------------------------------------------------------
    Public Function fLockSection(ByVal pstrLock As String, ByRef pstrKey As String) As Boolean
        ' Sets the SECTION Access flag of the current section to pstrLock. It reads the rows for
        ' the key; at the first row that is not already 'L' under an 'L' request, one UPDATE
        ' changes every row with the key and the loop stops. Rows already 'L' under an 'L' request
        ' are skipped, so repeating a lock request succeeds without writing. It returns False when
        ' no row matches, when the update touches no row, or after a logged exception.
        Dim strQuery As String
        Dim strKey(2) As String
        Dim strVal(2) As String
        Dim strAccess As String
        Dim strLock As String
        fLockSection = False

        Try

            strKey(0) = "CenterCode"
            strKey(1) = "SectionID"
            strKey(2) = "Section"
            ' Quote-doubled key values of the current section, the same three used by every
            ' SECTION statement in this module.
            strVal(0) = Replace(gstrctCALNOREX.strCenterCode, "'", "''")
            strVal(1) = Replace(gstrctCALNOREX.strSectionID, "'", "''")
            strVal(2) = Replace(gstrctCALNOREX.strSection, "'", "''")


            Dim strWhere As String = ""

            strWhere = strKey(0) & " = '" & strVal(0) & "'"
            strWhere = strWhere & " and " & strKey(1) & " = '" & strVal(1) & "'"
            strWhere = strWhere & " and " & strKey(2) & " = '" & strVal(2) & "'"


            ' All SECTION rows with the key are read so that their Access flags can be checked
            ' before writing.
            tmpStr = dbClient.Query("SELECT * FROM SECTION" & " WHERE " & strWhere)
            Dim dicStr = New Dictionary(Of String, String)
            Dim strAccsess As String = ""
            Dim intCnt As Integer = 0
            If (tmpStr.Count > 0) Then
                Do
                    dicStr = tmpStr(intCnt)
                    Dim strVal1 As String = Nothing
                    ' If a row has no Access column, strAccsess keeps the previous row's value, or
                    ' the empty string on the first row.
                    If dicStr.TryGetValue("Access", strVal1) Then
                        strAccsess = RTrim(strVal1)
                    End If
                    'ロック中で同じロック状態の場合は更新しない
                    If Not (strAccsess = "L" And strAccsess = pstrLock) Then
                        '更新クエリ実行
                        strWhere = ""
                        strWhere = strKey(0) & " = '" & strVal(0) & "'"
                        strWhere = strWhere & " and " & strKey(1) & " = '" & strVal(1) & "'"
                        strWhere = strWhere & " and " & strKey(2) & " = '" & strVal(2) & "'"
                        ' For example, pstrLock 'F' on a row whose Access is 'L' writes 'F', and
                        ' pstrLock 'L' on a row holding 'F' writes 'L'. The WHERE clause repeats
                        ' the section key instead of naming a single row, so one UPDATE changes
                        ' all rows that share the key.
                        strQuery = "UPDATE SECTION SET Access='" & Replace(pstrLock, "'", "''") & "' WHERE " & strWhere
                        affected_rows = dbClient.Execute(strQuery)
                        ' One successful update ends the loop, since it already covered the
                        ' remaining rows with the same key.
                        If (affected_rows <> 0) Then
                            Exit Do
                        Else
                            '更新データがなかったため処理を抜ける。
                            Exit Function
                        End If
                    End If
                    ' Loop Until compares with the row count, so without an update the loop visits
                    ' each returned row once.
                    intCnt = intCnt + 1
                Loop Until intCnt = tmpStr.Count
            Else
                ' No row for the section: the function returns False without writing.
                Exit Function
            End If

            ' True after one successful update, or when every row was already 'L' and 'L' was
            ' requested.
            fLockSection = True
        Catch ex As Exception
            sErrLog(gAppName, "wfLockSection", ex.ToString)
        End Try

    End Function

    '----------------------------------------------------------------------
    '処理概要:TEC検索アクセスロック解除
    '引数    :なし
    '戻り値　:True=OK/False=NG
    '備考    :
    '----------------------------------------------------------------------
    Public Function fUnLockSection() As Boolean
        ' Resets the SECTION Access flag of the current section to 'F' without reading the row
        ' first, so it succeeds from any previous state as long as a row with the key exists.
        ' Unlike fSrchLockSection it leaves HtNo as it is. fMakePackCP calls it when fSearchData2
        ' stops with a result other than 1, when fSearchData3 returns -1, and after its search
        ' loop.
        Dim strKey(2) As String
        Dim strVal(2) As String
        Dim strQuery As String

        fUnLockSection = False

        Try

            strKey(0) = "CenterCode"
            strKey(1) = "SectionID"
            strKey(2) = "Section"
            strVal(0) = Replace(gstrctCALNOREX.strCenterCode, "'", "''")
            strVal(1) = Replace(gstrctCALNOREX.strSectionID, "'", "''")
            strVal(2) = Replace(gstrctCALNOREX.strSection, "'", "''")

            Dim strWhere As String = ""

            ' Same three-column SECTION key as the lock functions, so lock and unlock act on the
            ' same rows.
            strWhere = strKey(0) & " = '" & strVal(0) & "'"
            strWhere = strWhere & " and " & strKey(1) & " = '" & strVal(1) & "'"
            strWhere = strWhere & " and " & strKey(2) & " = '" & strVal(2) & "'"

            ' The unlock writes Access='F' to SECTION rows matching the section key. Zero matched
            ' rows counts as failure and returns False.
            strQuery = "UPDATE SECTION SET Access='F' WHERE " & strWhere
            affected_rows = dbClient.Execute(strQuery)
            If (affected_rows = 0) Then
                Exit Function
            End If

            ' True means at least one SECTION row with the key was updated to 'F'.
            fUnLockSection = True
        Catch ex As Exception
            sErrLog(gAppName, "fUnLockSection", ex.ToString)
        End Try

    End Function

    '----------------------------------------------------------------------
    '処理概要:TEC検索アクセスロック
    '引数    :pstrLock as string  ロック状態 "L"@"L"以外=ロック解除
    '         pstrctHinmei as STRCT_KEY_HINMEI 品名構造体
    '         pstrctTrans as STRCT_KEY_TRANS トランス構造体
    '         pstrctPlan as STRCT_KEY_PLAN 計画構造体
    '         pstrctPackCP as STRCT_SET_PACKCP 梱包CP構造体
    '戻り値　:True=OK/False=NG
    '備考    :
    '----------------------------------------------------------------------
    Public Function fSrchLockSection(ByVal pstrLock As String, ByRef pstrctHinmei As STRCT_KEY_HINMEI, _
                                  ByRef pstrctTrans As STRCT_KEY_TRANS, _
                                  ByRef pstrctPlan As STRCT_KEY_PLAN, _
                                  ByRef pstrctPackCP As STRCT_SET_PACKCP) As Boolean
        ' Marks the current SECTION rows with Access pstrLock and the HT number
        ' gstrctKDHT.strHdNo; for an 'L' request it first copies the stored section values into
        ' the four key structures through fSearchSection2. fMakePackCP calls it with 'L' before
        ' any search, so the structures filled here are the starting keys of fSearchData2. Unlike
        ' fLockSection it goes on through all returned rows instead of stopping after the first
        ' update. It returns False when no row matches, fSearchSection2 fails, an update touches
        ' no row, or an exception is logged.
        Dim strQuery As String
        Dim strKey(2) As String
        Dim strVal(2) As String
        Dim strAccess As String
        Dim strLock As String
        Dim intRtn As Integer
        fSrchLockSection = False

        Try

            strKey(0) = "CenterCode"
            strKey(1) = "SectionID"
            strKey(2) = "Section"
            strVal(0) = Replace(gstrctCALNOREX.strCenterCode, "'", "''")
            strVal(1) = Replace(gstrctCALNOREX.strSectionID, "'", "''")
            strVal(2) = Replace(gstrctCALNOREX.strSection, "'", "''")

            Dim strWhere As String = ""

            strWhere = strKey(0) & " = '" & strVal(0) & "'"
            strWhere = strWhere & " and " & strKey(1) & " = '" & strVal(1) & "'"
            strWhere = strWhere & " and " & strKey(2) & " = '" & strVal(2) & "'"


            ' The result is kept in tmpStrLoc1 because fSearchSection2 checks that list; no query
            ' runs inside the loop, so tmpStr keeps referring to the same rows throughout.
            tmpStr = dbClient.Query("SELECT * FROM SECTION" & " WHERE " & strWhere)
            tmpStrLoc1 = tmpStr
            Dim dicStr = New Dictionary(Of String, String)
            Dim strAccsess As String = ""
            Dim intCnt As Integer = 0
            If (tmpStr.Count > 0) Then
                Do
                    dicStr = tmpStr(intCnt)
                    Dim strVal1 As String = Nothing
                    If dicStr.TryGetValue("Access", strVal1) Then
                        strAccsess = RTrim(strVal1)
                    End If
                    ' fSearchSection2 reads the first row on every pass, so with several rows the
                    ' structures are filled again with the same values. A result of -1 ends the
                    ' function before this row's Access is written.
                    If pstrLock = "L" Then  'LOC1名称を取得
                        intRtn = fSearchSection2(pstrctHinmei, pstrctTrans, pstrctPlan, pstrctPackCP, "LOC1")
                        If intRtn < 1 Then
                            Exit Function
                        End If
                    End If

                    'ロック中で同じロック状態の場合は更新しない
                    If Not (strAccsess = "L" And strAccsess = pstrLock) Then
                        '更新クエリ実行
                        strWhere = ""
                        strWhere = strKey(0) & " = '" & strVal(0) & "'"
                        strWhere = strWhere & " and " & strKey(1) & " = '" & strVal(1) & "'"
                        strWhere = strWhere & " and " & strKey(2) & " = '" & strVal(2) & "'"
                        ' Access and HtNo are written together on every row with the section key,
                        ' recording the HT number that holds the section; quotes in both values
                        ' are doubled.
                        affected_rows = dbClient.Execute("UPDATE SECTION" & " SET Access='" & Replace(pstrLock, "'", "''") & "' , HtNo='" & Replace(gstrctKDHT.strHdNo, "'", "''") & "'" & " WHERE " & strWhere)
                        ' A zero count on any pass ends with False, even when earlier passes have
                        ' already written Access and HtNo.
                        If (affected_rows <> 0) Then


                            ' The function waits one second after each updated row.
                            Thread.Sleep(1000)

                        Else
                            '更新データがなかったため処理を抜ける。
                            Exit Function
                        End If
                    End If
                    intCnt = intCnt + 1
                    ' The loop ends after the last row; an empty result never reaches it because
                    ' of the count check above.
                    If tmpStr.Count = intCnt Then
                        Exit Do
                    End If
                Loop
            Else
                ' No SECTION row for the current section: the lock fails and fMakePackCP returns
                ' -1 without searching.
                Exit Function
            End If

            ' True after every row was either written or already 'L' under an 'L' request.
            fSrchLockSection = True
        Catch ex As Exception
            sErrLog(gAppName, "fSrchLockSection", ex.ToString)
        End Try

    End Function

    '----------------------------------------------------------------------
    '処理概要:パレットピッキング検索
    '戻り値　:検索結果
    '　　　　 -4=キーセットエラー(検索の必要なし）
    '　　　　 -3=検索処理で例外が発生
    '　　　　　-2=計画再作成ＮＧ
    '　　　　　-1=処理で例外が発生
    '　　　　　 0=該当データ無し
    '　　　　　 1=出荷リスト作成実行（出荷リスト作成MDIフォームでレポート印刷）
    '　　　　　 2=移動
    '　　　　　 3=パレット発行
    '　　　　　 4=カートン毎移動(未使用)
    '　　　　　 5=パレットピッキング中断（確認中）
    '　　　　　 6=該当品名のパレットなし

    '備考
    'パレット配置場所の他、パレットと、が製品の有無等を確認する
    '----------------------------------------------------------------------
    Public Function fMakePackCP() As Integer
        '同じ製品・日付のパレットを検索（日付different対応）
        fMakePackCP = -1
        ' Runs the pallet picking flow under the section lock and turns the outcome into one code.
        ' After the lock, fSearchData2 builds the PACKCP records; with result 1, fSearchData3 adds
        ' delivery records, and when gstrctKDHT.bLinkFlag is set, plans are processed through
        ' modPublicMakeAP until its fSearchPlan returns 3 or an unexpected value. The function
        ' returns 1 on success, -3 when fSearchData2 reports existing pack records, -5 or -6 when
        ' the plan pack step fails, and -1 otherwise. An exception reaching the outer Catch is
        ' logged and skips the final unlock.
        Dim intRtn As Integer
        Dim intRtnPlan As Integer
        'パレットデータ検索
        Dim strctHinmei As STRCT_KEY_HINMEI
        Dim strctTrans As STRCT_KEY_TRANS
        Dim strctPlan As STRCT_KEY_PLAN
        Dim strctPackCp As STRCT_SET_PACKCP
        Dim strctPlan2 As STRCT_KEY_SPM2


        mstrFilePath = ""  'バックアップファイルパス読込んでいるかフラグ代わり
        '計画ファイルからCP生成
        Try
            'アクセスロック(ロック中ならバックアップファイル読込んでいるとみなす）
            If Not (fSrchLockSection("L", strctHinmei, strctTrans, strctPlan, strctPackCp)) Then
                GoTo ExitProc
            End If

            ' Every result other than 1 leaves through ExitProc inside the Select, so the Loop
            ' While test is reached only with intRtn equal to 1 and the body runs once.
            Do
                'パレットキーセット検索
                intRtn = fSearchData2(strctHinmei, strctTrans, strctPlan)
                ' Only result 1 goes on to fSearchData3 and the link step.
                Select Case intRtn
                    Case Is <> 1
                        'キーセット検索で使用を行なった場合
                        '検索状態を確認して正常な場合、データクリアするルーチン
                        '検索終了をセット
                        If Not (fUnLockSection()) Then
                            GoTo ExitProc
                        End If
                        Select Case intRtn
                            ' Result 6 means wfCheckPackCP found a PACKCP row for this item and
                            ' first carton; it is reported as -3. Other results leave the function
                            ' at its initial -1.
                            Case Is = 6
                                fMakePackCP = -3
                            Case Else
                        End Select
                        GoTo ExitProc
                    Case Else

                        Dim intRtn1 As Integer
                        ' fSearchData3 returns -1 only after its own fallback fItemNotPack has
                        ' also failed. The section is unlocked then, but the flow still continues
                        ' to the link step and unlocks again after the loop.
                        If fSearchData3() = -1 Then         'pack検索
                            If Not (fUnLockSection()) Then
                                GoTo ExitProc
                            End If
                        End If

                End Select
                ' The link step runs only after a completed pallet search; it first sets the
                ' section fields of gstrctKDPL to question marks.
                If gstrctKDHT.bLinkFlag Then
                    If intRtn = 1 Then
                        gstrctKDPL.strSectionID = "?"
                        gstrctKDPL.strSection = "????????"
                        Do
                            ' modPublicMakeAP.fSearchPlan fills strctPlan2, and its result chooses
                            ' the step: 0 builds a pack, 1 repeats the search, 3 ends the loop,
                            ' and any other value ends it with -6.
                            intRtnPlan = modPublicMakeAP.fSearchPlan(strctPlan2, 0)
                            Select Case intRtnPlan
                                Case 0    'パック作成
                                    Dim intSetPlan As Integer = -1
                                    Try
                                        ' The plan is flagged with fSetPlan("1", "", 1) before
                                        ' fMakePackAP runs; if the pack step fails, the Finally
                                        ' block below calls fSetPlan with "0" and -1.
                                        intSetPlan = fSetPlan("1", "", 1)
                                        ' Jumping to ExitProc here leaves the function with -1 and
                                        ' without the final unlock.
                                        If intSetPlan = -1 Then
                                            GoTo ExitProc
                                        End If
                                    Catch ex As Exception
                                        ' An exception from fSetPlan is rethrown to the outer
                                        ' Catch, which logs it and also skips the final unlock.
                                        intSetPlan = -1
                                        Throw ex
                                    End Try

                                    Dim intRtn3 As Integer = -1
                                    Try
                                        ' A result other than 1 jumps to ExitProc, but the Finally
                                        ' block runs first, turning -1 or 0 into -6 and -2 into -5
                                        ' before the jump completes. The section stays locked on
                                        ' this path.
                                        intRtn3 = CaseInfo.modPublicMakeAP.fMakePackAP(strctPlan2)
                                        If intRtn3 <> 1 Then
                                            GoTo ExitProc
                                        End If

                                    Catch ex As Exception
                                        intRtn3 = -1
                                        Throw ex
                                    Finally
                                        Select Case intRtn3
                                            Case 1
                                            Case -1, 0
                                                fMakePackCP = -6    'パック作成エラー
                                            Case -2
                                                fMakePackCP = -5
                                            Case Else
                                        End Select
                                        ' Any failure of fMakePackAP, including an exception
                                        ' rethrown from the Catch, calls fSetPlan with "0" and -1;
                                        ' an exception there is rethrown to the outer Catch as
                                        ' well.
                                        If intRtn3 <> 1 Then
                                            Dim intSetPlan2 As Integer = -1
                                            Try
                                                intSetPlan2 = fSetPlan("0", "", -1)
                                            Catch ex As Exception
                                                intSetPlan2 = -1
                                                Throw ex
                                            End Try
                                        End If
                                    End Try
                                ' Result 1 has no body, so the Do loop asks fSearchPlan again.
                                Case 1
                                Case 3    '終了
                                    Exit Do
                                Case Else
                                    ' Any result other than 0, 1 or 3 ends the plan loop with -6.
                                    fMakePackCP = -6    'パック作成エラー
                                    Exit Do
                            End Select
                        Loop
                    End If
                End If
            Loop While (intRtn = 0)
            ' The final unlock; if it fails, the function returns its current value, which at this
            ' point is -1, -5 or -6.
            If Not (fUnLockSection()) Then    '検索終了をセット
                GoTo ExitProc
            End If

            ' A pack failure code from the link step takes priority; otherwise the fSearchData2
            ' result, which is 1 here, becomes the return value.
            If fMakePackCP <> -5 And fMakePackCP <> -6 Then
                fMakePackCP = intRtn
            End If

        Catch ex As Exception
            ' Exceptions from every step, including the rethrown ones, are logged here, and the
            ' function returns whatever code was already set.
            sErrLog(gAppName, "fMakePackCP", ex.ToString)
        End Try


' Shared exit for the early returns; nothing is undone here, so a path that jumps here after a
' successful lock and before an unlock leaves Access at 'L'.
ExitProc:

    End Function
#End Region


    '************************************************************************************************
    '*　機能：梱包パレットに子品番を設定するための検索を行う
    '*　戻値：0　　　：該当するレコードなし（異常）
    '* 　　：正の値 ：該当したレコードあり
    '*　　　：負の値 ：検索のエラー
    '************************************************************************************************
    Public Function fSearchData2(ByRef pstrctHinmei As modConstCALNOREX.STRCT_KEY_HINMEI, ByRef pstrctTrans As modConstCALNOREX.STRCT_KEY_TRANS, ByRef pstrctPlan As modConstCALNOREX.STRCT_KEY_PLAN) As Integer
        ' Builds the PACKCP records of one pallet and fills the gstrctPPDisp display counters. It
        ' settles the TRANS and PLAN keys, rejects a pallet already present in PACKCP, saves the
        ' plan to SECTION and reads it back, expands the SPM carton range into pack-plan entries,
        ' reads PACKPLAN parts and STOCK rows for each, and inserts one PACKCP row per stock entry
        ' through fSetPackCp. It returns 1 on success, 6 when wfCheckPackCP finds an existing
        ' record, 0 or -2 for a missing or mismatched plan, SPM or PACKPLAN entry, and -1 on
        ' errors, which the helpers log.
        Dim strctPackCp As modConstCALNOREX.STRCT_SET_PACKCP
        Dim strctPackPlan() As modConstCALNOREX.STRCT_KEY_PACKPLAN
        Dim lngIdxPP As Long
        Dim lngIdxTR As Long

        Dim lngNumOfItemCode As Long = 0
        Dim strctStock() As modConstCALNOREX.STRCT_KEY_STOCK
        Dim lngIdxSTK As Long

        Dim intRtn As Integer
        Dim intMode As Integer
        Dim strctSpm As modConstCALNOREX.STRCT_KEY_SPM

        Dim strPalLctn As String
        Dim aryFieldName(2), aryFindData(2) As String

        ' -1 stays the result of every exit through ExitFunction that sets nothing else, such as a
        ' failed update, insert or stock lookup.
        fSearchData2 = -1
        intMode = 0

        pstrctTrans.SubWKItemId = Space(1)

        ' The first transfer search leaves SubWKItemId open, so it takes the pallet item's row of
        ' either kind (B or C), as the engine's search from "Z" over a blank SubWKItem did. A result
        ' of 0 means the transfer row did not match. fSearchPlan then runs with pblnLoad False and
        ' rebuilds the transfer keys from the plan, and the loop searches again with them. The loop
        ' ends only on 1 or on an error.
        Do While intMode = 0
            ' intMode 1 makes fSearchPlan keep the SubWKItem that fSearchTrans has just loaded;
            ' with 0 it rebuilds SubWKItem from the plan for the next pass. fSearchTrans also
            ' returns 1 when TRANS has no row at all, leaving the keys unchanged.
            intMode = fSearchTrans(pstrctHinmei, pstrctTrans, strctSpm, strctPackCp)
            If intMode = -1 Then
                'エラー時は処理を中止する
                GoTo ExitFunction
            End If
            If intMode = 1 Then
                intRtn = fSearchPlan(pstrctHinmei, pstrctTrans, pstrctPlan, strctPackCp, True)
            Else
                intRtn = fSearchPlan(pstrctHinmei, pstrctTrans, pstrctPlan, strctPackCp, False)
            End If

            If intRtn < 1 Then
                If intRtn = -1 Then
                    'エラー時は処理を中止する
                Else   '該当なしがレスポンスの時は処理をしない
                End If
                ' fSearchPlan returns -1 for no PLAN row or an exception and -2 for a pack type or
                ' customer mismatch; either ends the search with that value.
                fSearchData2 = intRtn
                GoTo ExitFunction
            End If
        Loop

        ' Result 6 is returned before the section is marked, so the SECTION row is left unchanged.
        If wfCheckPackCP(pstrctPlan) = 1 Then
            ''台帳に梱包引当済のレコードがあるとき
            fSearchData2 = 6
            GoTo ExitFunction
        End If

        ' This must run after fSearchTrans. Mode 0 writes CartonFrom, CartonTo and Dansa from the
        ' module fields that only fSearchTrans sets. If no SECTION row matches the center and
        ' section, zero rows are updated and this aborts with -1.
        If fUpdSection(0, pstrctPlan) = False Then
            GoTo ExitFunction
        End If


        ' Reads back the SECTION row that fUpdSection has just written. This fills strctPackCp's
        ' ProductDate, Shift, Line, OffDate and OffTime, which fSearchPackPlan and fSetPackCp use;
        ' a result of 0 still continues because only negative results stop here.
        intRtn = fSearchSection(pstrctHinmei, pstrctTrans, pstrctPlan, strctPackCp)

        If intRtn < 0 Then
            GoTo ExitFunction
        End If

        ' From here gstrctPPDisp holds the screen values: pack sequence, item parts and the carton
        ' range from strctSpm, which fSearchTrans filled.
        gstrctPPDisp.strSeq = pstrctPlan.PackSeq
        gstrctPPDisp.strMsc = pstrctHinmei.Msc
        gstrctPPDisp.strPNT = pstrctHinmei.Pnt
        gstrctPPDisp.strTRM = pstrctHinmei.Trm
        ' Msc, Pnt and Trm are already padded to 7, 3 and 3 by fSearchPlan or fSearchSection, so
        ' PadLeft changes nothing for those values and the result is 13 characters.
        gstrctPPDisp.strAlratra = pstrctHinmei.Msc.PadLeft(7, " ") & pstrctHinmei.Pnt.PadLeft(3, " ") & pstrctHinmei.Trm.PadLeft(3, " ")
        ' CaseNo runs Lot, Gr and Seq together; with Lot 'L01', Gr 'G1' and Seq '01' it reads
        ' 'L01G101'. PadRight with '0' only adds a zero when Seq is shorter than two characters.
        gstrctPPDisp.strCaseNo = pstrctHinmei.Lot & pstrctHinmei.Gr.PadLeft(2, " ") & pstrctHinmei.Seq.PadRight(2, "0")
        gstrctPPDisp.strCrtnFrom = strctSpm.CartonFrom
        gstrctPPDisp.strCrtnTo = strctSpm.CartonTo
        ' The carton number starts at the first carton; fSearchData3 appends it to the first 20
        ' characters of strItemGr to find the PACKCP rows of that carton.
        gstrctPPDisp.strCrtnNo = strctSpm.CartonFrom
        gstrctPPDisp.strCrtnType = ""

        ' fSearchSpm turns the SPM or SUBSPM row for this carton range into one entry per carton
        ' number; SubWKItemId 'C' selects SPM and any other value SUBSPM.
        intRtn = fSearchSpm(pstrctHinmei, strctSpm, strctPackPlan, strctPackCp, pstrctTrans.SubWKItemId)

        ' fSearchSpm returns 0 when no carton entry was produced, and the search ends with that 0.
        If intRtn < 1 Then
            If intRtn = -1 Then 'エラー時は処理を中止する
            Else   '該当なしの時は処理をしない
            End If
            fSearchData2 = intRtn
            GoTo ExitFunction
        Else
            ' strctStock is reset for every carton entry because fSearchPackPlan only grows the
            ' array and leaves it Nothing when it adds no part.
            For lngIdxPP = 0 To strctPackPlan.Length - 1
                strctStock = Nothing
                intRtn = fSearchPackPlan(pstrctHinmei, strctPackPlan(lngIdxPP), strctStock, strctPackCp, pstrctTrans.SubWKItemId, strctSpm)
                ' A PACKPLAN mismatch for any carton entry ends the search with 0 or -1, while the
                ' PACKCP rows already inserted for earlier entries stay in place.
                If intRtn < 1 Then
                    If intRtn = -1 Then  'エラー時は処理を中止する
                    Else   '該当なしの時は処理をしない
                    End If
                    fSearchData2 = intRtn
                    GoTo ExitFunction
                Else
                    ' strctStock is still Nothing only after fSearchPackPlan returned 1 through
                    ' its SUBSPM branch, because without parts and without that branch it returns
                    ' 0 and the function has already left. Such entries are counted and subtracted
                    ' later: four entries with one counted give fSetNumOfItem(3).
                    If strctStock Is Nothing Then
                        '在庫がない場合、商品点数を減算する
                        lngNumOfItemCode = lngNumOfItemCode + 1
                    Else
                        For lngIdxSTK = 0 To strctStock.Length - 1
                            ' lngIdxTR starts at 0 in each call of fSearchData2 and is shared by
                            ' all its stock lookups; fSearchStock raises it for each part without
                            ' stock, so the serials run B00001, B00002 and so on.
                            intRtn = fSearchStock(pstrctHinmei, strctPackPlan(lngIdxPP), strctStock(lngIdxSTK), strctPackCp, lngIdxTR)

                            ' A result of 0 (no fitting stock) is not an error: the part is still
                            ' inserted with the serial and location that fSearchStock assigned.
                            If intRtn < 0 Then
                                GoTo ExitFunction
                            End If

                            ' Pallet location of this carton from PLTLCTN, or seven spaces when
                            ' none is recorded.
                            strPalLctn = fSearchPalLctn(strctSpm.YYYYMMDD, strctSpm.Msc, strctSpm.Gr, strctPackPlan(lngIdxPP).CartonNo)

                            ' One PACKCP row per stock entry; a failed insert stops with -1,
                            ' leaving the rows inserted for earlier entries and their stock status
                            ' changes in place.
                            If Not fSetPackCp(pstrctHinmei, strctPackCp, pstrctTrans, strctSpm, strctPackPlan(lngIdxPP), strctStock(lngIdxSTK), pstrctPlan, strPalLctn) Then
                                GoTo ExitFunction
                            End If

                            '成功した時は数量を加算する
                            gstrctPPDisp.intNumOfPkg = gstrctPPDisp.intNumOfPkg + 1
                            ' The display totals are keyed by carton number, stock location and
                            ' trimmed item code, for example '00003' & 'A0101' & 'PART01'.
                            gstrctPPDisp.fSetQty(strctPackPlan(lngIdxPP).CartonNo & strctStock(lngIdxSTK).Location & RTrim(strctStock(lngIdxSTK).ItemCode), strctStock(lngIdxSTK).Qty, 0)
                            gstrctPPDisp.fSetPkg(strctPackPlan(lngIdxPP).CartonNo & strctStock(lngIdxSTK).Location & RTrim(strctStock(lngIdxSTK).ItemCode), 1, 0)
                        Next
                    End If
                End If
                ' Carton type and line are overwritten on each pass, so the display ends with the
                ' values of the last carton entry.
                gstrctPPDisp.strCrtnType = strctPackPlan(lngIdxPP).SPM_CartonType
                ' The case count below is the span of the carton range: From '00003' and To
                ' '00005' give 5 - 3 + 1 = 3. It replaces the count fSearchSpm stored, which was
                ' the number of entries it produced.
                gstrctPPDisp.strLine = pstrctPlan.KasoLine

                '箱数を計算する
                gstrctPPDisp.intNumOfCase = CLng(gstrctPPDisp.strCrtnTo) - CLng(gstrctPPDisp.strCrtnFrom) + 1
            Next

            ' The item count is the number of carton entries minus those left without stock
            ' entries.
            gstrctPPDisp.fSetNumOfItem(strctPackPlan.Length - lngNumOfItemCode)

            ' Reached only when every carton entry and every stock entry completed without a stop.
            fSearchData2 = 1
        End If

ExitFunction:
    End Function
    ''' <summary>
    ''' Reads the PLAN row for a 13-column exact key and copies it, padded to fixed widths, into the
    ''' case, plan and transfer keys and into gstrctAlratraCase. It returns 1 when found, -1 for no row
    ''' or an exception, and -2 when the trimmed pack type or customer do not match.
    ''' </summary>
    Private Function fSearchPlan(ByRef pstrctHinmei As modConstCALNOREX.STRCT_KEY_HINMEI, ByRef pstrctTrans As modConstCALNOREX.STRCT_KEY_TRANS, ByRef pstrctPlan As modConstCALNOREX.STRCT_KEY_PLAN, ByRef pstrctPackCp As modConstCALNOREX.STRCT_SET_PACKCP, Optional ByVal pblnLoad As Boolean = False) As Integer
        ' The first three key values come from the settings in gstrctKDHT and the rest from the
        ' plan key, so the PLAN row must match the current pack type and customer as well as the
        ' item.
        Dim aryFieldName(12), aryFindData(12) As String
        Dim strCstmId, strCstmCode, strPackType, strMsc, strPnt, strTrm, strLot, strGr, strSeq, strPackSeq, strKasoLine, strYYYYMMDD, strYYYYMMDDS, strKukuri, strOffdate, strOfftime, strLine As String
        Dim strWhere As String
        Dim lngCount As Long
        Dim items As Dictionary(Of String, String)

        fSearchPlan = -1


        Try

            aryFieldName(0) = "PicsType"
            aryFieldName(1) = "CstmId"
            aryFieldName(2) = "CstmCode"
            aryFieldName(3) = "YYYYMMDDS"
            aryFieldName(4) = "Line"
            aryFieldName(5) = "OffDate"
            aryFieldName(6) = "OffTime"
            aryFieldName(7) = "Msc"
            aryFieldName(8) = "Pnt"
            aryFieldName(9) = "Trm"
            aryFieldName(10) = "Lot"
            aryFieldName(11) = "Gr"
            aryFieldName(12) = "Seq"

            aryFindData(0) = gstrctKDHT.strPackType
            aryFindData(1) = gstrctKDHT.strCstmid
            aryFindData(2) = gstrctKDHT.strCstmCode
            aryFindData(3) = pstrctPlan.YYYYMMDDS
            aryFindData(4) = pstrctPlan.Line
            aryFindData(5) = pstrctPlan.OffDate
            aryFindData(6) = pstrctPlan.OffTime
            aryFindData(7) = pstrctPlan.Msc
            aryFindData(8) = pstrctPlan.Pnt
            aryFindData(9) = pstrctPlan.Trm
            aryFindData(10) = pstrctPlan.Lot
            aryFindData(11) = pstrctPlan.Gr
            aryFindData(12) = pstrctPlan.Seq
            '------------------------
            strWhere = ""
            strWhere = aryFieldName(0) & " = '" & fSqlStr(aryFindData(0)) & "'"
            strWhere = strWhere & " and " & aryFieldName(1) & " = '" & fSqlStr(aryFindData(1)) & "'"
            strWhere = strWhere & " and " & aryFieldName(2) & " = '" & fSqlStr(aryFindData(2)) & "'"
            strWhere = strWhere & " and " & aryFieldName(3) & " = '" & fSqlStr(aryFindData(3)) & "'"
            strWhere = strWhere & " and " & aryFieldName(4) & " = '" & fSqlStr(aryFindData(4)) & "'"
            strWhere = strWhere & " and " & aryFieldName(5) & " = '" & fSqlStr(aryFindData(5)) & "'"
            strWhere = strWhere & " and " & aryFieldName(6) & " = '" & fSqlStr(aryFindData(6)) & "'"
            strWhere = strWhere & " and " & aryFieldName(7) & " = '" & fSqlStr(aryFindData(7)) & "'"
            strWhere = strWhere & " and " & aryFieldName(8) & " = '" & fSqlStr(aryFindData(8)) & "'"
            strWhere = strWhere & " and " & aryFieldName(9) & " = '" & fSqlStr(aryFindData(9)) & "'"
            strWhere = strWhere & " and " & aryFieldName(10) & " = '" & fSqlStr(aryFindData(10)) & "'"
            strWhere = strWhere & " and " & aryFieldName(11) & " = '" & fSqlStr(aryFindData(11)) & "'"
            strWhere = strWhere & " and " & aryFieldName(12) & " = '" & fSqlStr(aryFindData(12)) & "'"

            tmpStr = dbClient.Query("SELECT * FROM PLAN WHERE " & strWhere)

            items = New Dictionary(Of String, String)

            strPackType = ""
            strCstmId = ""
            strCstmCode = ""
            strMsc = ""
            strPnt = ""
            strTrm = ""
            strLot = ""
            strGr = ""
            strSeq = ""
            strYYYYMMDD = ""
            strYYYYMMDDS = ""
            strOffdate = ""
            strOfftime = ""
            strPackSeq = ""
            strLine = ""
            strKasoLine = ""
            strKukuri = ""

            If (tmpStr.Count > 0) Then

                ' Only the first returned row is read.
                items = tmpStr(0)

                Dim value As String = Nothing
                If (items.TryGetValue(aryFieldName(0), value)) Then
                    strPackType = RTrim(value)
                End If
                If (items.TryGetValue(aryFieldName(1), value)) Then
                    strCstmId = RTrim(value)
                End If
                If (items.TryGetValue(aryFieldName(2), value)) Then
                    strCstmCode = RTrim(value)
                End If
                If (items.TryGetValue("Msc", value)) Then
                    strMsc = RTrim(value)
                End If
                If (items.TryGetValue("Pnt", value)) Then
                    strPnt = RTrim(value)
                End If
                If (items.TryGetValue("Trm", value)) Then
                    strTrm = RTrim(value)
                End If
                If (items.TryGetValue("Lot", value)) Then
                    strLot = RTrim(value)
                End If
                If (items.TryGetValue("Gr", value)) Then
                    strGr = RTrim(value)
                End If
                If (items.TryGetValue("Seq", value)) Then
                    strSeq = RTrim(value)
                End If
                If (items.TryGetValue("YYYYMMDD", value)) Then
                    strYYYYMMDD = RTrim(value)
                End If
                If (items.TryGetValue("YYYYMMDDS", value)) Then
                    strYYYYMMDDS = RTrim(value)
                End If
                If (items.TryGetValue("OffDate", value)) Then
                    strOffdate = RTrim(value)
                End If
                If (items.TryGetValue("OffTime", value)) Then
                    strOfftime = RTrim(value)
                End If
                If (items.TryGetValue("PackSeq", value)) Then
                    strPackSeq = RTrim(value)
                End If
                If (items.TryGetValue("Line", value)) Then
                    strLine = RTrim(value)
                End If
                If (items.TryGetValue("KasoLine", value)) Then
                    strKasoLine = RTrim(value)
                End If
                If (items.TryGetValue("Kukuri", value)) Then
                    strKukuri = RTrim(value)
                End If



                lngCount = 0
                '条件を満たすデータがある場合のみ
                If RTrim(aryFindData(0)) = RTrim(strPackType) Then
                    If RTrim(aryFindData(1)) = RTrim(strCstmId) Then
                        If RTrim(aryFindData(2)) = RTrim(strCstmCode) Then
                            lngCount = lngCount + 1
                        End If
                    End If
                End If

                If lngCount = 0 Then
                    'レコードなし
                    fSearchPlan = -2
                    GoTo ExitFunction
                End If

                ' Each part is trimmed and padded to its fixed width, Msc 7, Pnt 3, Trm 3, Lot 3,
                ' Gr 2 and Seq 2, so that joining them elsewhere gives the 20-character item key
                ' that fSearchSection splits.
                pstrctHinmei.Msc = RTrim(strMsc).PadRight(7, " "c)
                pstrctHinmei.Pnt = RTrim(strPnt).PadRight(3, " "c)
                pstrctHinmei.Trm = RTrim(strTrm).PadRight(3, " "c)

                pstrctHinmei.Lot = RTrim(strLot).PadRight(3, " "c)
                pstrctHinmei.Gr = RTrim(strGr).PadRight(2, " "c)
                pstrctHinmei.Seq = RTrim(strSeq).PadRight(2, " "c)

                ' The plan date pads to eight and YYYYMMDDS to nine characters; fSearchSection
                ' later puts the ninth character into Shift.
                pstrctPlan.YYYYMMDD = RTrim(strYYYYMMDD).PadRight(8, " "c)
                pstrctPlan.YYYYMMDDS = RTrim(strYYYYMMDDS).PadRight(9, " "c)

                pstrctPlan.Msc = pstrctHinmei.Msc
                pstrctPlan.Pnt = pstrctHinmei.Pnt
                pstrctPlan.Trm = pstrctHinmei.Trm
                pstrctPlan.Lot = pstrctHinmei.Lot
                pstrctPlan.Gr = pstrctHinmei.Gr
                pstrctPlan.Seq = pstrctHinmei.Seq

                pstrctPlan.OffDate = RTrim(strOffdate).PadRight(4, " "c)
                pstrctPlan.OffTime = RTrim(strOfftime).PadRight(4, " "c)
                pstrctPlan.PackSeq = RTrim(strPackSeq).PadRight(6, " "c)

                pstrctPlan.Line = RTrim(strLine).PadRight(2, " "c)
                ' fSearchData2 shows KasoLine as the display line.
                pstrctPlan.KasoLine = RTrim(strKasoLine).PadRight(2, " "c)

                ' The transfer key is rebuilt from the plan: the plan date, the section from
                ' gstrctCALNOREX, PalItemId 'A', PalItem Msc followed by Gr, and a blank
                ' seven-character PalLctn.
                pstrctTrans.YYYYMMDD = pstrctPlan.YYYYMMDD
                pstrctTrans.SectionId = gstrctCALNOREX.strSectionID
                pstrctTrans.SectionCode = gstrctCALNOREX.strSection
                pstrctTrans.PalItemId = "A"
                pstrctTrans.PalItem = pstrctHinmei.Msc & pstrctHinmei.Gr
                pstrctTrans.PalLctn = Space(7)

                gstrctAlratraCase.Msc = pstrctPlan.Msc
                ' Msc_Disp puts a hyphen after the fourth character, so 'ABCDEFG' becomes
                ' 'ABCD-EFG'; CaseNo joins Lot, Gr and Seq with hyphens, such as 'L01-G1-01'.
                gstrctAlratraCase.Msc_Disp = Mid(pstrctPlan.Msc, 1, 4) & "-" & Mid(pstrctPlan.Msc, 5, 3)
                gstrctAlratraCase.Pnt = pstrctPlan.Pnt
                gstrctAlratraCase.Trm = pstrctPlan.Trm
                gstrctAlratraCase.Lot = pstrctPlan.Lot
                gstrctAlratraCase.Gr = pstrctPlan.Gr
                gstrctAlratraCase.Seq = pstrctPlan.Seq
                gstrctAlratraCase.CaseNo = gstrctAlratraCase.Lot & "-" & gstrctAlratraCase.Gr & "-" & gstrctAlratraCase.Seq
                ' The case date comes from the Kukuri column, not from YYYYMMDD.
                gstrctAlratraCase.YYYYMMDD = RTrim(strKukuri).PadRight(8, " "c)
                gstrctAlratraCase.Line = pstrctPlan.Line
                gstrctAlratraCase.AlratraCaseNo = gstrctAlratraCase.Msc & gstrctAlratraCase.Pnt & gstrctAlratraCase.Trm & gstrctAlratraCase.Lot & gstrctAlratraCase.Gr & gstrctAlratraCase.Seq

                ' SubWKItem rebuilt this way is Msc, Gr and ten zeros, 19 characters, for example
                ' 'ABCDEFGG10000000000'; with pblnLoad True the value loaded from TRANS is kept.
                If pblnLoad = False Then
                    pstrctTrans.SubWKItemId = Space(1)
                    pstrctTrans.SubWKItem = pstrctHinmei.Msc & pstrctHinmei.Gr & "0000000000"
                End If

            Else
                GoTo ExitFunction
            End If

            fSearchPlan = 1
            '--------------------------------------------------
        Catch ex As Exception
            Call sErrLog(gAppName, "fSearchPlan", ex.ToString)

        End Try

ExitFunction:
    End Function
    ''' <summary>
    ''' Looks up the TRANS row for the eight transfer key values and, on a match, loads SubWKItemId,
    ''' SubWKItem and PalLctn into the transfer key and fills the SPM key from SubWKItem. It also
    ''' stores the carton range and pallet location in module fields for fUpdSection and
    ''' wfCheckPackCP. It returns 1 for a match and also when the query returns no rows, 0 when the
    ''' first row's date, section or pallet item differ after trimming, and -1 after a logged
    ''' exception.
    ''' </summary>
    Private Function fSearchTrans(ByVal pstrctHinmei As modConstCALNOREX.STRCT_KEY_HINMEI, ByRef pstrctTrans As modConstCALNOREX.STRCT_KEY_TRANS, ByRef pstrctSpm As modConstCALNOREX.STRCT_KEY_SPM, ByRef pstrctPackCp As modConstCALNOREX.STRCT_SET_PACKCP) As Integer
        Dim aryFieldName(7), aryFindData(7) As String

        Dim strWhere As String
        Dim lngCount As Long
        Dim strYYYYMMDD, strSectionId, strSectionCode, strPalItemId, strPalItem, strSubWKItemId, strSubWKItem, strPalLctn As String
        Dim strtmpYYYYMMDD As String
        Dim items As Dictionary(Of String, String)

        fSearchTrans = -1


        Try

            aryFieldName(0) = "YYYYMMDD"
            aryFieldName(1) = "SectionId"
            aryFieldName(2) = "SectionCode"
            aryFieldName(3) = "PalItemId"
            aryFieldName(4) = "PalItem"
            aryFieldName(5) = "PalLctn"
            aryFieldName(6) = "SubWKItem"
            aryFieldName(7) = "SubWKItemId"

            ' The key comes from pstrctTrans as filled by fSrchLockSection, fSearchSection or
            ' fSearchPlan, depending on the pass.
            aryFindData(0) = pstrctTrans.YYYYMMDD
            aryFindData(1) = pstrctTrans.SectionId
            aryFindData(2) = pstrctTrans.SectionCode
            aryFindData(3) = pstrctTrans.PalItemId
            aryFindData(4) = pstrctTrans.PalItem
            aryFindData(5) = pstrctTrans.PalLctn
            aryFindData(6) = pstrctTrans.SubWKItem
            ' SubWKItemId is reduced to one character, so an empty id is sent as a single space.
            aryFindData(7) = RTrim(pstrctTrans.SubWKItemId).PadRight(1, " "c)
            '------------------------
            strWhere = ""
            strWhere = aryFieldName(0) & " = '" & fSqlStr(aryFindData(0)) & "'"
            strWhere = strWhere & " and " & aryFieldName(1) & " = '" & fSqlStr(aryFindData(1)) & "'"
            strWhere = strWhere & " and " & aryFieldName(2) & " = '" & fSqlStr(aryFindData(2)) & "'"
            strWhere = strWhere & " and " & aryFieldName(3) & " = '" & fSqlStr(aryFindData(3)) & "'"
            strWhere = strWhere & " and " & aryFieldName(4) & " = '" & fSqlStr(aryFindData(4)) & "'"
            strWhere = strWhere & " and " & aryFieldName(5) & " = '" & fSqlStr(aryFindData(5)) & "'"
            strWhere = strWhere & " and " & aryFieldName(6) & " = '" & fSqlStr(aryFindData(6)) & "'"
            strWhere = strWhere & " and " & aryFieldName(7) & " = '" & fSqlStr(aryFindData(7)) & "'"

            ' Only the first returned row is examined.
            tmpStr = dbClient.Query("SELECT * FROM TRANS WHERE " & strWhere)

            items = New Dictionary(Of String, String)

            strYYYYMMDD = ""
            strSectionId = ""
            strSectionCode = ""
            strPalItemId = ""
            strPalItem = ""
            strSubWKItemId = ""
            strSubWKItem = ""
            strPalLctn = ""
            strtmpYYYYMMDD = ""

            If (tmpStr.Count > 0) Then

                items = tmpStr(0)

                Dim value As String = Nothing
                If (items.TryGetValue(aryFieldName(0), value)) Then
                    strYYYYMMDD = RTrim(value)
                End If
                If (items.TryGetValue(aryFieldName(1), value)) Then
                    strSectionId = RTrim(value)
                End If
                If (items.TryGetValue(aryFieldName(2), value)) Then
                    strSectionCode = RTrim(value)
                End If
                If (items.TryGetValue(aryFieldName(3), value)) Then
                    strPalItemId = RTrim(value)
                End If
                If (items.TryGetValue(aryFieldName(4), value)) Then
                    strPalItem = RTrim(value)
                End If
                If (items.TryGetValue("SubWKItemId", value)) Then
                    strSubWKItemId = RTrim(value)
                End If
                If (items.TryGetValue("SubWKItem", value)) Then
                    strSubWKItem = RTrim(value)
                End If
                If (items.TryGetValue("PalLctn", value)) Then
                    strPalLctn = RTrim(value)
                End If
                If (items.TryGetValue("YYYYMMDD", value)) Then
                    strtmpYYYYMMDD = RTrim(value)
                End If


                ' The comparison covers date, section id, section code, pallet item id and pallet
                ' item.
                lngCount = 0
                '条件を満たすデータがある場合のみ
                If RTrim(aryFindData(0)) = RTrim(strYYYYMMDD) Then
                    If RTrim(aryFindData(1)) = RTrim(strSectionId) Then
                        If RTrim(aryFindData(2)) = RTrim(strSectionCode) Then
                            If RTrim(aryFindData(3)) = RTrim(strPalItemId) Then
                                If RTrim(aryFindData(4)) = RTrim(strPalItem) Then
                                    lngCount = lngCount + 1
                                End If
                            End If
                        End If
                    End If
                End If

                If lngCount = 0 Then
                    'レコードなし
                    fSearchTrans = 0
                    ' 0 makes fSearchData2 rebuild the transfer key from the plan and search
                    ' again.
                    GoTo ExitFunction
                End If

                pstrctTrans.SubWKItemId = RTrim(strSubWKItemId).PadRight(1, " "c)
                ' SubWKItem is padded to 30; its first 19 characters carry Msc, Gr and the carton
                ' range.
                pstrctTrans.SubWKItem = RTrim(strSubWKItem).PadRight(30, " "c)
                pstrctTrans.PalLctn = RTrim(strPalLctn).PadRight(7, " "c)

                pstrctSpm.YYYYMMDD = RTrim(strtmpYYYYMMDD).PadRight(8, " "c)
                ' SubWKItem is cut as Msc 1-7, Gr 8-9, CartonFrom 10-14 and CartonTo 15-19:
                ' 'ABCDEFGG10000100004' gives Msc 'ABCDEFG', Gr 'G1', CartonFrom '00001' and
                ' CartonTo '00004'. Msc is not padded, so a short SubWKItem gives a shorter Msc.
                pstrctSpm.Msc = Mid(strSubWKItem, 1, 7)
                pstrctSpm.Pnt = pstrctHinmei.Pnt
                pstrctSpm.Trm = pstrctHinmei.Trm
                pstrctSpm.Gr = Mid(strSubWKItem, 8, 2).PadRight(2, " "c)
                pstrctSpm.CartonFrom = Mid(strSubWKItem, 10, 5).PadRight(5, " "c)
                ' The module copies let fUpdSection mode 0 write the carton range without
                ' receiving the SPM key, and let wfCheckPackCP build its item key from the first
                ' carton.
                mstrCartonFrom = pstrctSpm.CartonFrom
                pstrctSpm.CartonTo = Mid(strSubWKItem, 15, 5).PadRight(5, " "c)
                mstrCartonTo = pstrctSpm.CartonTo
                pstrctSpm.TRANS_PalLctn = RTrim(strPalLctn).PadRight(7, " "c)
                ' Kept for SECTION.Dansa, which fUpdSection mode 0 writes.
                PalLocationCache = pstrctSpm.TRANS_PalLctn
            End If

            ' Also reached when the query returned no rows; the keys then keep their input values
            ' and the module fields keep their earlier contents.
            fSearchTrans = 1
            '--------------------------------------------------
        Catch ex As Exception
            Call sErrLog(gAppName, "fSearchTrans", ex.ToString)

        End Try

ExitFunction:
    End Function
    ''' <summary>
    ''' Marks the section row in SECTION, keyed by center code, section id and section. Mode 0 writes
    ''' the whole plan and mode 1 writes only the carton range and Dansa. It returns False when no
    ''' row is updated or on an exception.
    ''' </summary>
    Private Function fUpdSection(ByVal pintMode As Integer, ByVal pobjSetStruct As Object) As Boolean
        ' pobjSetStruct is passed as Object and its members are resolved at run time under Option
        ' Strict Off. Mode 0 needs a plan key with dates, item parts, OffDate, OffTime, Line and
        ' PackSeq; mode 1 needs a structure with CartonFrom, CartonTo and TRANS_PalLctn. A missing
        ' member throws and ends in the Catch with False.
        Dim strSQL As String
        Dim aryFieldName(2), aryFindData(2) As String
        Dim aryUpdFN(), aryUpdData() As String
        Dim strWhere As String

        fUpdSection = False

        Try

            aryFieldName(0) = "CenterCode"
            aryFieldName(1) = "SectionID"
            aryFieldName(2) = "Section"

            aryFindData(0) = gstrctCALNOREX.strCenterCode
            aryFindData(1) = gstrctCALNOREX.strSectionID
            aryFindData(2) = gstrctCALNOREX.strSection

            strWhere = ""
            strWhere = aryFieldName(0) & " = '" & fSqlStr(aryFindData(0)) & "'"
            strWhere = strWhere & " and " & aryFieldName(1) & " = '" & fSqlStr(aryFindData(1)) & "'"
            strWhere = strWhere & " and " & aryFieldName(2) & " = '" & fSqlStr(aryFindData(2)) & "'"

            ' Only modes 0 and 1 build a statement.
            If pintMode = 0 Then
                ReDim aryUpdFN(9)
                ReDim aryUpdData(9)
                aryUpdFN(0) = "YYYYMMDD"
                aryUpdFN(1) = "YYYYMMDDS"
                aryUpdFN(2) = "Hinmei"
                aryUpdFN(3) = "OffDate"
                aryUpdFN(4) = "OffTime"
                aryUpdFN(5) = "CartonFrom"
                aryUpdFN(6) = "CartonTo"
                aryUpdFN(7) = "Line"
                aryUpdFN(8) = "Seq"
                aryUpdFN(9) = "Dansa"

                aryUpdData(0) = pobjSetStruct.YYYYMMDD
                aryUpdData(1) = pobjSetStruct.YYYYMMDDS
                ' Hinmei joins the six item parts: 'ABCDEFG' & '123' & 'XYZ' & 'L01' & 'G1' & '01'
                ' gives 'ABCDEFG123XYZL01G101', which fSearchSection splits back at the same
                ' offsets.
                aryUpdData(2) = pobjSetStruct.Msc & pobjSetStruct.Pnt & pobjSetStruct.Trm & _
                                pobjSetStruct.Lot & pobjSetStruct.Gr & pobjSetStruct.Seq
                aryUpdData(3) = pobjSetStruct.OffDate
                aryUpdData(4) = pobjSetStruct.OffTime
                ' CartonFrom, CartonTo and Dansa come from the module fields set by fSearchTrans,
                ' not from the structure.
                aryUpdData(5) = mstrCartonFrom
                aryUpdData(6) = mstrCartonTo
                aryUpdData(7) = pobjSetStruct.Line
                aryUpdData(8) = pobjSetStruct.PackSeq
                aryUpdData(9) = PalLocationCache
                strSQL = "UPDATE SECTION SET " & _
                         "YYYYMMDD='" & fSqlStr(aryUpdData(0)) & "' , YYYYMMDDS='" & fSqlStr(aryUpdData(1)) & "' , " & _
                         "Hinmei='" & fSqlStr(aryUpdData(2)) & "' , OffDate='" & fSqlStr(aryUpdData(3)) & "' , " & _
                         "OffTime='" & fSqlStr(aryUpdData(4)) & "' , CartonFrom='" & fSqlStr(aryUpdData(5)) & "' , " & _
                         "CartonTo='" & fSqlStr(aryUpdData(6)) & "' , Line='" & fSqlStr(aryUpdData(7)) & "' , " & _
                         "Seq='" & fSqlStr(aryUpdData(8)) & "' , Dansa='" & fSqlStr(aryUpdData(9)) & "' WHERE " & strWhere

            ElseIf pintMode = 1 Then
                ReDim aryUpdFN(2)
                ReDim aryUpdData(2)
                aryUpdFN(0) = "CartonFrom"
                aryUpdFN(1) = "CartonTo"
                aryUpdFN(2) = "Dansa"

                ' Mode 1 reads the carton range and the TRANS pallet location from the structure
                ' itself.
                aryUpdData(0) = pobjSetStruct.CartonFrom
                aryUpdData(1) = pobjSetStruct.CartonTo
                aryUpdData(2) = pobjSetStruct.TRANS_PalLctn

                strSQL = "UPDATE SECTION SET " & _
                         "CartonFrom='" & fSqlStr(aryUpdData(0)) & "' , CartonTo='" & fSqlStr(aryUpdData(1)) & "' , " & _
                         "Dansa='" & fSqlStr(aryUpdData(2)) & "' WHERE " & strWhere

            End If

            ' The UPDATE changes every SECTION row with the key; zero changed rows returns False.
            affected_rows = dbClient.Execute(strSQL)

            If affected_rows = 0 Then
                GoTo ExitFunction
            End If

            fUpdSection = True

        Catch ex As Exception
            Call sErrLog(gAppName, "fUpdSection", ex.ToString)

        End Try

ExitFunction:
    End Function
    'SQL文字列リテラル用に単一引用符をエスケープする
    Private Function fSqlStr(ByVal pstrValue As String) As String
        ' Doubling quotes keeps a value inside its SQL literal, so A'B becomes A''B.
        Return Replace(pstrValue, "'", "''")
    End Function

    '******************************************************************
    '*関数名:      fSearchSpm
    '*機能　:      01:コード検索
    '*パラメータ:  品目別仕様マスタ
    '*戻り値:      -1:例外 0:error 1:success
    '******************************************************************
    Private Function fSearchSpm(ByVal pstrctHinmei As STRCT_KEY_HINMEI, ByVal pstrctSpm As STRCT_KEY_SPM, ByRef pstrctPackPlan() As STRCT_KEY_PACKPLAN, ByRef pstrctPackCp As STRCT_SET_PACKCP, ByRef pstrSubWkItemID As String) As Integer
        ' Expands the SPM or SUBSPM row of the pallet's date, customer, item and carton range into
        ' pack-plan entries, one per carton number. The query uses fourteen key columns with the
        ' part columns blank; each returned row whose first ten key values match is expanded, and
        ' the first row that differs ends the scan. It stores the number of entries in
        ' gstrctPPDisp.intNumOfCase and returns 1 when at least one entry was made, 0 when none,
        ' and -1 after a logged exception.
        fSearchSpm = -1

        Dim strTable As String   'テーブル名のバッファ
        Dim lngKeyno As Long
        Dim strKey As String
        Dim intItr1 As Integer

        Dim strcSpmCol(13) As String
        Dim strcSpmKey As String
        Dim strcSpmVal(13) As String
        Dim strKeyVal1 As String
        Dim strKeyVal2 As String
        Dim strKeyVal3 As String
        Dim strKeyVal4 As String
        Dim strKeyVal5 As String
        Dim strKeyVal6 As String
        Dim strKeyVal7 As String
        Dim strKeyVal8 As String
        Dim strKeyVal9 As String
        Dim strKeyVal10 As String
        Dim strValCartonFrom As String
        Dim strValCartonTo As String
        Dim strValYyyyMmDd As String
        Dim strValMsc As String
        Dim strValPnt As String
        Dim strValTrm As String
        Dim strValGr As String
        Dim strValPartNo As String
        Dim strValPartCl As String
        Dim strValPartZnc As String
        Dim strValCenterCode As String
        Dim strValInz As String
        Dim strValSetDaisu As String
        Dim strValCartonTume As String
        Dim strValCartonType As String
        Dim strValPartID As String
        Dim strValHosoYou As String
        Dim strValHosoTan As String
        Dim strValHosoZai As String
        Dim strValPartname As String

        Dim lngCartonFrom As Long
        Dim lngCartonTo As Long
        Dim lngSpmInnerQty As Long
        Dim lngSpmCaseQty As Long
        Dim lngOutRow As Long

        Try
            '品名or部品の選択
            If pstrSubWkItemID = "C" Then                               '品名
                strTable = "SPM"
                strKey = "SPMKEY01"
            Else                                                        '部品
                strTable = "SUBSPM"
                strKey = "SUBSPMKEY01"
            End If

            strcSpmCol(0) = "YYYYMMDD"
            strcSpmCol(1) = "PicsType"
            strcSpmCol(2) = "CstmId"
            strcSpmCol(3) = "CstmCode"
            strcSpmCol(4) = "Msc"
            strcSpmCol(5) = "Pnt"
            strcSpmCol(6) = "Trm"
            strcSpmCol(7) = "Gr"
            strcSpmCol(8) = "CartonFrom"
            strcSpmCol(9) = "CartonTo"
            strcSpmCol(10) = "PartNo"
            strcSpmCol(11) = "PartID"
            strcSpmCol(12) = "PartCL"
            strcSpmCol(13) = "PartZnc"

            ' Date, Msc, Gr and the carton range come from the SPM key filled by fSearchTrans; Pnt
            ' and Trm come from the case key.
            strcSpmVal(0) = pstrctSpm.YYYYMMDD
            strcSpmVal(1) = gstrctKDHT.strPackType
            strcSpmVal(2) = gstrctKDHT.strCstmid
            strcSpmVal(3) = gstrctKDHT.strCstmCode
            strcSpmVal(4) = pstrctSpm.Msc
            strcSpmVal(5) = pstrctSpm.Pnt
            strcSpmVal(6) = pstrctSpm.Trm
            strcSpmVal(7) = pstrctSpm.Gr
            strcSpmVal(8) = pstrctSpm.CartonFrom
            strcSpmVal(9) = pstrctSpm.CartonTo
            ' The part columns are sent as blanks of their widths, 10, 2, 2 and 1 characters.
            strcSpmVal(10) = Space(10)
            strcSpmVal(11) = Space(2)
            strcSpmVal(12) = Space(2)
            strcSpmVal(13) = Space(1)

            strcSpmKey = ""
            strcSpmKey = strcSpmCol(0) & " = '" & Replace(strcSpmVal(0), "'", "''") & "'"    'YYYMMMDD
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(1) & " = '" & Replace(strcSpmVal(1), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(2) & " = '" & Replace(strcSpmVal(2), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(3) & " = '" & Replace(strcSpmVal(3), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(4) & " = '" & Replace(strcSpmVal(4), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(5) & " = '" & Replace(strcSpmVal(5), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(6) & " = '" & Replace(strcSpmVal(6), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(7) & " = '" & Replace(strcSpmVal(7), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(8) & " = '" & Replace(strcSpmVal(8), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(9) & " = '" & Replace(strcSpmVal(9), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(10) & " = '" & Replace(strcSpmVal(10), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(11) & " = '" & Replace(strcSpmVal(11), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(12) & " = '" & Replace(strcSpmVal(12), "'", "''") & "'"
            strcSpmKey = strcSpmKey & " and " & strcSpmCol(13) & " = '" & Replace(strcSpmVal(13), "'", "''") & "'"

            'DB検索
            tmpStr = dbClient.Query("SELECT * FROM " & strTable & " WHERE " & strcSpmKey)


            Dim dict As Dictionary(Of String, String) = New Dictionary(Of String, String)

            'DBファイル（スキーマ）の変数定義
            strKeyVal1 = ""
            strKeyVal2 = ""
            strKeyVal3 = ""
            strKeyVal4 = ""
            strKeyVal5 = ""
            strKeyVal6 = ""
            strKeyVal7 = ""
            strKeyVal8 = ""
            strKeyVal9 = ""
            strKeyVal10 = ""

            strValCartonFrom = ""
            strValCartonTo = ""
            strValYyyyMmDd = ""
            strValMsc = ""
            strValPnt = ""
            strValTrm = ""
            strValGr = ""
            strValPartNo = ""
            strValPartCl = ""
            strValPartZnc = ""
            strValCenterCode = ""
            strValInz = ""
            strValSetDaisu = ""
            strValCartonTume = ""
            strValCartonType = ""
            strValPartID = ""
            strValHosoYou = ""
            strValHosoTan = ""
            strValHosoZai = ""
            strValPartname = ""
            ' intItr1 walks the rows and lngOutRow counts the entries produced over all rows.
            intItr1 = 0
            lngOutRow = 0

            If tmpStr.Count > 0 Then

                Do

                    ' Each row is read into the same variables, so a column missing from a row
                    ' keeps the previous row's value.
                    dict = tmpStr(intItr1)

                    Dim str As String = Nothing
                    If dict.TryGetValue(strcSpmCol(0), str) Then strKeyVal1 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(1), str) Then strKeyVal2 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(2), str) Then strKeyVal3 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(3), str) Then strKeyVal4 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(4), str) Then strKeyVal5 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(5), str) Then strKeyVal6 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(6), str) Then strKeyVal7 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(7), str) Then strKeyVal8 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(8), str) Then strKeyVal9 = RTrim(str)
                    If dict.TryGetValue(strcSpmCol(9), str) Then strKeyVal10 = RTrim(str)

                    If dict.TryGetValue("CartonFrom", str) Then strValCartonFrom = RTrim(str)
                    If dict.TryGetValue("CartonTo", str) Then strValCartonTo = RTrim(str)
                    If dict.TryGetValue("YYYYMMDD", str) Then strValYyyyMmDd = RTrim(str)
                    If dict.TryGetValue("Msc", str) Then strValMsc = RTrim(str)
                    If dict.TryGetValue("Pnt", str) Then strValPnt = RTrim(str)
                    If dict.TryGetValue("Trm", str) Then strValTrm = RTrim(str)
                    If dict.TryGetValue("Gr", str) Then strValGr = RTrim(str)
                    If dict.TryGetValue("PartNo", str) Then strValPartNo = RTrim(str)
                    If dict.TryGetValue("PartCL", str) Then strValPartCl = RTrim(str)
                    If dict.TryGetValue("PartZnc", str) Then strValPartZnc = RTrim(str)
                    If dict.TryGetValue("CenterCode", str) Then strValCenterCode = RTrim(str)
                    If dict.TryGetValue("Inz", str) Then strValInz = RTrim(str)
                    If dict.TryGetValue("SetDaisu", str) Then strValSetDaisu = RTrim(str)
                    If dict.TryGetValue("CartonTume", str) Then strValCartonTume = RTrim(str)
                    If dict.TryGetValue("CartonType", str) Then strValCartonType = RTrim(str)
                    If dict.TryGetValue("PartID", str) Then strValPartID = RTrim(str)
                    If dict.TryGetValue("HosoYou", str) Then strValHosoYou = RTrim(str)
                    If dict.TryGetValue("HosoTan", str) Then strValHosoTan = RTrim(str)
                    If dict.TryGetValue("HosoZai", str) Then strValHosoZai = RTrim(str)
                    If dict.TryGetValue("PartName", str) Then strValPartname = RTrim(str)

                    '------------- 20210212 変更開始 -------------------------
                    If RTrim(strcSpmVal(0)) <> RTrim(strKeyVal1) _
                         OrElse RTrim(strcSpmVal(1)) <> RTrim(strKeyVal2) _
                         OrElse RTrim(strcSpmVal(2)) <> RTrim(strKeyVal3) _
                         OrElse RTrim(strcSpmVal(3)) <> RTrim(strKeyVal4) _
                         OrElse RTrim(strcSpmVal(4)) <> RTrim(strKeyVal5) _
                         OrElse RTrim(strcSpmVal(5)) <> RTrim(strKeyVal6) _
                         OrElse RTrim(strcSpmVal(6)) <> RTrim(strKeyVal7) _
                         OrElse RTrim(strcSpmVal(7)) <> RTrim(strKeyVal8) _
                         OrElse RTrim(strcSpmVal(8)) <> RTrim(strKeyVal9) _
                         OrElse RTrim(strcSpmVal(9)) <> RTrim(strKeyVal10) Then
                        '------------- 20210212 変更終了 -------------------------
                        Exit Do
                    End If

                    ' Only rows that passed the ten-column comparison get here. CLng throws on a
                    ' non-numeric or empty carton value, which ends in the Catch with -1.
                    lngCartonFrom = CLng(strValCartonFrom)
                    lngCartonTo = CLng(strValCartonTo)

                    ' One entry per carton number: CartonFrom '00003' and CartonTo '00005' give
                    ' entries '00003', '00004' and '00005'. A range whose end is below its start
                    ' adds no entries.
                    For lngKeyno = lngCartonFrom To lngCartonTo

                        'ｶｰﾄﾝ数分加算
                        ReDim Preserve pstrctPackPlan(lngOutRow)

                        pstrctPackPlan(lngOutRow).Product = strValYyyyMmDd                          '適用開始年月日
                        pstrctPackPlan(lngOutRow).Alratra = RTrim(strValMsc).PadRight(7, " "c) _
                                                & RTrim(strValPnt).PadRight(3, " "c) _
                                                & RTrim(strValTrm).PadRight(3, " "c)                '製品検査請求(6桁):4in
                        ' CaseNo joins the case's Lot, the row's Gr padded to two and the case's
                        ' Seq, for example 'L01' & 'G1' & '01'.
                        pstrctPackPlan(lngOutRow).CaseNo = pstrctHinmei.Lot _
                                                & RTrim(strValGr).PadRight(2, " "c) _
                                                & pstrctHinmei.Seq                                  'Case No
                        ' The carton number gets leading zeros to five digits, so 3 becomes
                        ' '00003'.
                        pstrctPackPlan(lngOutRow).CartonNo = CStr(lngKeyno).PadLeft(5, "0"c)        'ﾊﾟｯｸNo
                        ' ItemCode is PartNo (10), PartCL (2) and PartZnc (1), 13 characters;
                        ' fSearchSubSPM splits it back at the same offsets.
                        pstrctPackPlan(lngOutRow).ItemCode = RTrim(strValPartNo).PadRight(10, " "c) _
                                                   & RTrim(strValPartCl).PadRight(2, " "c) _
                                                   & RTrim(strValPartZnc).PadRight(1, " "c)         '品目CD
                        ' CenterCode is padded to five characters and becomes part of the PACKPLAN
                        ' key.
                        pstrctPackPlan(lngOutRow).CenterCode = RTrim(strValCenterCode).PadRight(5, " "c) 'ｾﾝﾀｰ品番計画マスタ取得
                        ' A non-numeric Inz or SetDaisu counts as 1, so the case quantity below
                        ' stays defined.
                        If IsNumeric(strValInz) Then
                            lngSpmInnerQty = CLng(strValInz)
                        Else
                            lngSpmInnerQty = 1
                        End If
                        If IsNumeric(strValSetDaisu) Then
                            lngSpmCaseQty = CLng(strValSetDaisu)                                    'SPM セット台数
                        Else
                            lngSpmCaseQty = 1
                        End If

                        If IsNumeric(strValCartonTume) Then
                            ' Tume is the carton fill that fSearchPackPlan compares with the sum
                            ' of the PACKPLAN quantities; a non-numeric value becomes 0.
                            pstrctPackPlan(lngOutRow).Tume = CLng(strValCartonTume)                 'カートン詰数
                        Else
                            pstrctPackPlan(lngOutRow).Tume = 0                                      'カートン詰数
                        End If

                        ' The customer fields of the entry come from the settings in gstrctKDHT
                        ' and become the first three PACKPLAN key values in fSearchPackPlan.
                        pstrctPackPlan(lngOutRow).SPM_PicsType = gstrctKDHT.strPackType             '客先パッキング仕様タイプ[PICS]
                        pstrctPackPlan(lngOutRow).SPM_CstmId = gstrctKDHT.strCstmid                 '客先ID[PICS]
                        pstrctPackPlan(lngOutRow).SPM_CstmCode = gstrctKDHT.strCstmCode             '品目CD[PICS]
                        pstrctPackPlan(lngOutRow).SPM_ItemInCode = RTrim(strValPartNo).PadRight(10, " "c) _
                                                   & RTrim(strValPartCl).PadRight(2, " "c) _
                                                   & RTrim(strValPartZnc).PadRight(1, " "c)         'SPM 品目CD[PICS]
                        ' The display form of the inner item code comes from fDispItemChg with
                        ' DispItemChg.ToLorvitra.
                        pstrctPackPlan(lngOutRow).SPM_ItemInCodeDisp = fDispItemChg(DispItemChg.ToLorvitra, pstrctPackPlan(lngOutRow).SPM_ItemInCode)    'SPM 品目CD[PICS](表示用)
                        ' PackQtyP pads the raw CartonTume with leading zeros, so a non-numeric
                        ' value is kept as text.
                        pstrctPackPlan(lngOutRow).SPM_PackQtyP = RTrim(strValCartonTume).PadLeft(5, "0"c)   'SPM 個装数[PICS]
                        ' CaseQty is Inz times SetDaisu, padded to five digits: Inz '4' and
                        ' SetDaisu '3' give '00012'.
                        pstrctPackPlan(lngOutRow).SPM_CaseQty = CStr(lngSpmInnerQty * lngSpmCaseQty).PadLeft(5, "0"c)   'SPM 入数×セット台数
                        pstrctPackPlan(lngOutRow).SPM_CartonType = RTrim(strValCartonType).PadRight(3, " "c)    'SPM カートン種類[PICS]
                        ' HosoYou and HosoTan are padded on the right with zeros, not spaces, so
                        ' '1' becomes '10' and '10000' respectively.
                        pstrctPackPlan(lngOutRow).SPM_HosoYou = RTrim(strValHosoYou).PadRight(2, "0"c)     'SPM 補充用包装仕様 包材要素 用途区分[PICS]
                        pstrctPackPlan(lngOutRow).SPM_HosoTan = RTrim(strValHosoTan).PadRight(5, "0"c)     'SPM 補充用包装仕様 包材要素 単位区分[PICS]
                        pstrctPackPlan(lngOutRow).SPM_HosoZai = RTrim(strValHosoZai).PadRight(3, " "c)     'SPM 補充用包装仕様 包材要素 使用可能区分[PICS]
                        pstrctPackPlan(lngOutRow).SPM_Inz = RTrim(strValInz).PadRight(5, " "c)             'SPM 入数 [PICS]
                        pstrctPackPlan(lngOutRow).SPM_SetDaisu = RTrim(strValSetDaisu).PadRight(3, " "c)   'SPM セット台数[PICS]
                        pstrctPackPlan(lngOutRow).SPM_PartID = RTrim(strValPartID).PadRight(2, " "c)       'SPM パーツID[PICS]

                        ' ItemID 'P' becomes part of the PACKPLAN key that fSearchPackPlan builds
                        ' from this entry.
                        pstrctPackPlan(lngOutRow).ItemID = "P"


                        lngOutRow += 1

                    Next lngKeyno

                    '------------- 20210212 変更開始 -------------------------
                    intItr1 += 1
                    ' The scan ends after the last row; a row failing the comparison ends it
                    ' earlier.
                    If tmpStr.Count = intItr1 Then Exit Do
                    '------------- 20210212 変更終了 -------------------------

                Loop
            End If

            ' The count is stored before the zero check, so the display shows 0 when nothing was
            ' produced. fSearchData2 overwrites it with the size of the carton range after each
            ' carton entry it completes.
            gstrctPPDisp.intNumOfCase = lngOutRow

            If lngOutRow = 0 Then
                fSearchSpm = 0
                Exit Function
            End If

            fSearchSpm = 1

        Catch ex As Exception
            sErrLog(gAppName, "fSearchSpm", ex.ToString)

        End Try
    End Function


    '==========================================================================================
    'ID           :SI-VB2010-15.201,15.301
    '関数名       :fSearchPackPlan
    '機能         :PackPlanテーブルの検索処理を行う
    '返り値       :Enum [Const.Define KEY_STATUS 参照]
    Private Function fSearchPackPlan( _
        ByVal pstrctHinmei As STRCT_KEY_HINMEI, _
        ByVal pstrctPackPlan As STRCT_KEY_PACKPLAN, _
        ByRef pstrctStock() As STRCT_KEY_STOCK, _
        ByRef pstrctPackCp As STRCT_SET_PACKCP, _
        ByVal pstrSubWkItemID As String, _
        ByVal pstrctSPM As STRCT_KEY_SPM _
       ) As Integer

        ' Collects the PACKPLAN parts of one carton entry into pstrctStock, one stock entry per
        ' matching row with the same part id. The key joins the customer settings, center code,
        ' ProductDate and Shift, line, item, case and carton numbers. It returns 1 when parts were
        ' found and their quantities add up to the carton fill Tume, or when a SUBSPM row covers
        ' the part; 0 when no part was collected or the sum differs; and -1 on a failed SUBSPM
        ' lookup or a logged exception.
        Dim strKeyField(12) As String
        Dim strKeyValue(12) As String

        Dim strWhere As String
        Dim blnHikiate As Boolean
        Dim blnSubFlg As Boolean

        Dim rowIndex As Long
        Dim totaltume As Long '土入数の加算
        Dim intIndex As Integer

        ' blnSubFlg records that a SUBSPM row covered a part, which later exempts the entry from
        ' the no-part and quantity checks.
        blnHikiate = False
        blnSubFlg = False
        fSearchPackPlan = -1
        Try

            strKeyField(0) = "PicsType"
            strKeyField(1) = "Cstmid"
            strKeyField(2) = "CstmCode"
            strKeyField(3) = "CenterCode"
            strKeyField(4) = "Date"
            strKeyField(5) = "Line"
            strKeyField(6) = "Alratra"
            strKeyField(7) = "CaseNo"
            strKeyField(8) = "CartonNo"
            strKeyField(9) = "ItemID"
            strKeyField(10) = "ItemCode"
            strKeyField(11) = "SerialNo" '空白を設定
            strKeyField(12) = "TempSerial"   '空白を設定

            ' The customer fields and center code come from the carton entry built by fSearchSpm.
            strKeyValue(0) = pstrctPackPlan.SPM_PicsType
            strKeyValue(1) = pstrctPackPlan.SPM_CstmId
            strKeyValue(2) = pstrctPackPlan.SPM_CstmCode
            strKeyValue(3) = pstrctPackPlan.CenterCode
            ' Date is ProductDate followed by Shift, nine characters, and Line comes from the same
            ' structure; fSearchSection fills both, so it has to run first.
            strKeyValue(4) = pstrctPackCp.ProductDate & pstrctPackCp.Shift
            strKeyValue(5) = pstrctPackCp.Line
            strKeyValue(6) = pstrctPackPlan.Alratra
            strKeyValue(7) = pstrctPackPlan.CaseNo

            ' For item id 'B' the carton number key is '00000' instead of the entry's own carton
            ' number.
            If RTrim(pstrSubWkItemID) = "B" Then
                strKeyValue(8) = "00000"
            Else
                strKeyValue(8) = pstrctPackPlan.CartonNo
            End If

            strKeyValue(9) = pstrctPackPlan.ItemID
            strKeyValue(10) = pstrctPackPlan.ItemCode
            ' SerialNo and TempSerial are sent as six blanks.
            strKeyValue(11) = Space(6)
            strKeyValue(12) = Space(6)

            strWhere = ""
            strWhere = strKeyField(0) & " = '" & fQuoteText(strKeyValue(0)) & "'"
            strWhere = strWhere + " and " & strKeyField(1) & " = '" & fQuoteText(strKeyValue(1)) & "'"
            strWhere = strWhere + " and " & strKeyField(2) & " = '" & fQuoteText(strKeyValue(2)) & "'"
            strWhere = strWhere + " and " & strKeyField(3) & " = '" & fQuoteText(strKeyValue(3)) & "'"
            strWhere = strWhere + " and " & strKeyField(4) & " = '" & fQuoteText(strKeyValue(4)) & "'"
            strWhere = strWhere + " and " & strKeyField(5) & " = '" & fQuoteText(strKeyValue(5)) & "'"
            strWhere = strWhere + " and " & strKeyField(6) & " = '" & fQuoteText(strKeyValue(6)) & "'"
            strWhere = strWhere + " and " & strKeyField(7) & " = '" & fQuoteText(strKeyValue(7)) & "'"
            strWhere = strWhere + " and " & strKeyField(8) & " = '" & fQuoteText(strKeyValue(8)) & "'"
            strWhere = strWhere + " and " & strKeyField(9) & " = '" & fQuoteText(strKeyValue(9)) & "'"
            strWhere = strWhere + " and " & strKeyField(10) & " = '" & fQuoteText(strKeyValue(10)) & "'"
            strWhere = strWhere + " and " & strKeyField(11) & " = '" & fQuoteText(strKeyValue(11)) & "'"
            strWhere = strWhere + " and " & strKeyField(12) & " = '" & fQuoteText(strKeyValue(12)) & "'"
            ' PACKPLAN is queried on all thirteen key columns; the loop then rechecks the first
            ' eleven on trimmed values.
            tmpStr = dbClient.Query("SELECT * FROM PACKPLAN WHERE " & strWhere)


            Dim reader As Dictionary(Of String, String) = New Dictionary(Of String, String)

            Dim pub_picstype As String
            Dim pub_CstmId As String
            Dim pub_CstmCode As String
            Dim pub_CenterCode As String
            Dim pub_Date As String
            Dim pub_Line As String
            Dim pub_Alratra As String
            Dim pub_CaseNo As String
            Dim pub_CartonNo As String
            Dim pub_ItemID As String
            Dim pub_ItemCode As String
            Dim pub_TempSerial As String
            Dim pub_PartID As String
            Dim pub_PICS_Type As String
            Dim pub_Bhk As String
            Dim pub_BunkatuJ As String
            Dim pub_Tume As String
            Dim pub_PartName As String
            Dim pub_Product As String
            Dim pub_PackSeq As String
            Dim pub_CaseType As String
            Dim tmp As String

            pub_picstype = ""
            pub_CstmId = ""
            pub_Date = ""
            pub_Line = ""
            pub_Alratra = ""
            pub_CaseNo = ""
            pub_CartonNo = ""
            pub_ItemID = ""
            pub_ItemCode = ""
            pub_CstmCode = ""
            pub_PartID = ""
            pub_PICS_Type = ""
            pub_CstmId = ""
            pub_CstmCode = ""
            pub_Bhk = ""
            pub_CenterCode = ""
            pub_ItemID = ""
            pub_ItemCode = ""
            pub_BunkatuJ = ""
            pub_PartID = ""
            pub_Tume = ""
            pub_PartName = ""
            pub_Product = ""
            pub_PackSeq = ""
            pub_CaseType = ""
            pub_TempSerial = ""
            ' intIndex walks the rows; rowIndex, starting at 0, counts the stock entries added.
            intIndex = 0

            If tmpStr.Count > 0 Then
                Do
                    ' Rows are read in order until one of the eleven key values differs after
                    ' trimming; that row ends the scan.
                    reader = tmpStr(intIndex)
                    'フィールドの取り出し
                    tmp = Nothing
                    'バインドされた変数に取得値を代入

                    If reader.TryGetValue(strKeyField(0), tmp) Then pub_picstype = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(1), tmp) Then pub_CstmId = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(2), tmp) Then pub_CstmCode = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(3), tmp) Then pub_CenterCode = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(4), tmp) Then pub_Date = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(5), tmp) Then pub_Line = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(6), tmp) Then pub_Alratra = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(7), tmp) Then pub_CaseNo = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(8), tmp) Then pub_CartonNo = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(9), tmp) Then pub_ItemID = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(10), tmp) Then pub_ItemCode = RTrim(tmp)

                    If reader.TryGetValue("PartID", tmp) Then pub_PartID = RTrim(tmp)
                    If reader.TryGetValue("PicsType", tmp) Then pub_PICS_Type = RTrim(tmp)
                    If reader.TryGetValue("Cstmid", tmp) Then pub_CstmId = RTrim(tmp)
                    If reader.TryGetValue("CstmCode", tmp) Then pub_CstmCode = RTrim(tmp)
                    If reader.TryGetValue("Bhk", tmp) Then pub_Bhk = RTrim(tmp)
                    If reader.TryGetValue("CenterCode", tmp) Then pub_CenterCode = RTrim(tmp)
                    If reader.TryGetValue("ItemID", tmp) Then pub_ItemID = RTrim(tmp)
                    If reader.TryGetValue("ItemCode", tmp) Then pub_ItemCode = RTrim(tmp)
                    If reader.TryGetValue("BunkatuJ", tmp) Then pub_BunkatuJ = RTrim(tmp)
                    If reader.TryGetValue("PartID", tmp) Then pub_PartID = RTrim(tmp)
                    If reader.TryGetValue("Tume", tmp) Then pub_Tume = RTrim(tmp)
                    If reader.TryGetValue("PartName", tmp) Then pub_PartName = RTrim(tmp)
                    If reader.TryGetValue("Product", tmp) Then pub_Product = RTrim(tmp)
                    If reader.TryGetValue("PackSeq", tmp) Then pub_PackSeq = RTrim(tmp)
                    If reader.TryGetValue("CaseType", tmp) Then pub_CaseType = RTrim(tmp)
                    If reader.TryGetValue("TempSerial", tmp) Then pub_TempSerial = RTrim(tmp)

                    If RTrim(strKeyValue(0)) = RTrim(pub_picstype) AndAlso _
                        RTrim(strKeyValue(1)) = RTrim(pub_CstmId) AndAlso _
                        RTrim(strKeyValue(2)) = RTrim(pub_CstmCode) AndAlso _
                        RTrim(strKeyValue(3)) = RTrim(pub_CenterCode) AndAlso _
                        RTrim(strKeyValue(4)) = RTrim(pub_Date) AndAlso _
                        RTrim(strKeyValue(5)) = RTrim(pub_Line) AndAlso _
                        RTrim(strKeyValue(6)) = RTrim(pub_Alratra) AndAlso _
                        RTrim(strKeyValue(7)) = RTrim(pub_CaseNo) AndAlso _
                        RTrim(strKeyValue(8)) = RTrim(pub_CartonNo) AndAlso _
                        RTrim(strKeyValue(9)) = RTrim(pub_ItemID) AndAlso _
                        RTrim(strKeyValue(10)) = RTrim(pub_ItemCode) Then

                        '引当中Partを調査する
                        If RTrim(pstrctPackPlan.SPM_PartID) = RTrim(pub_PartID) Then
                            '同じPartがあったら
                            If strKeyValue(8) = "00000" AndAlso RTrim(pstrSubWkItemID) = "C" Then
                                ' This branch needs carton key '00000' together with item id 'C',
                                ' which happens when the carton number itself is '00000'. A SUBSPM
                                ' row marks the part as covered without adding a stock entry and
                                ' lets the function succeed without one; a failed lookup returns
                                ' -1.
                                Select Case fSearchSubSPM(pstrctSPM, pstrctPackPlan)
                                    Case 1
                                        blnSubFlg = True
                                        blnHikiate = True
                                    Case 0
                                        blnHikiate = False
                                    Case Else
                                        Exit Function
                                End Select
                            Else
                                blnHikiate = False
                            End If

                            If Not blnHikiate Then
                                '引当可能数を算出　混載指示の場合マルチ部品があるのでここで対応
                                ReDim Preserve pstrctStock(rowIndex)

                                '取得出来た項目を設定する
                                pstrctStock(rowIndex).PicsType = RTrim(pub_PICS_Type).PadRight(2, " "c)
                                ' The stock entry takes its key fields from the PACKPLAN row,
                                ' padded to fixed widths, and fSearchStock queries STOCK with
                                ' them.
                                pstrctStock(rowIndex).Cstmid = RTrim(pub_CstmId).PadRight(2, " "c)
                                pstrctStock(rowIndex).CstmCode = RTrim(pub_CstmCode).PadRight(8, " "c)
                                pstrctStock(rowIndex).Bhk = RTrim(pub_Bhk).PadRight(3, " "c)
                                pstrctStock(rowIndex).CenterCode = RTrim(pub_CenterCode).PadRight(5, " "c)
                                pstrctStock(rowIndex).ItemID = RTrim(pub_ItemID).PadRight(1, " "c)
                                pstrctStock(rowIndex).ItemCode = RTrim(pub_ItemCode).PadRight(30, " "c)
                                ' Qty is BunkatuJ with leading zeros, so '7' becomes '00007';
                                ' fSearchStock matches the STOCK Qty column against this value.
                                pstrctStock(rowIndex).Qty = RTrim(pub_BunkatuJ).PadLeft(5, "0"c)


                                pstrctStock(rowIndex).PACKPLAN_PartID = RTrim(pub_PartID).PadRight(2, " "c)
                                pstrctStock(rowIndex).PACKPLAN_Tume = RTrim(pub_Tume).PadRight(5, " "c)
                                pstrctStock(rowIndex).PACKPLAN_PartName = RTrim(pub_PartName).PadRight(30, " "c)
                                ' Product keeps the first six characters of the PACKPLAN Product;
                                ' fSearchLocation uses it in the LOCATION key, and mstrProductPP
                                ' keeps the latest one for fMakeDelivery.
                                pstrctStock(rowIndex).Product = Mid(pub_Product, 1, 6).PadRight(6, " "c)
                                mstrProductPP = pstrctStock(rowIndex).Product
                                pstrctStock(rowIndex).PACKPLAN_PackNo = RTrim(pub_PackSeq).PadRight(6, " "c)
                                pstrctStock(rowIndex).PACKPLAN_CaseType = RTrim(pub_CaseType).PadRight(3, " "c)

                                ' Quantities add up for the Tume check: BunkatuJ values '5' and
                                ' '7' give 12. A non-numeric value adds 0.
                                tmp = RTrim(pub_BunkatuJ).PadLeft(5, "0"c)
                                If IsNumeric(tmp) Then
                                    totaltume = totaltume + CLng(tmp)
                                Else
                                    totaltume = totaltume + 0
                                End If
                                pstrctStock(rowIndex).PACKPLAN_TempSerial = RTrim(pub_TempSerial).PadRight(5, " "c)

                                rowIndex = rowIndex + 1
                            End If
                        End If
                    Else
                        Exit Do
                    End If
                    ' Rows whose part id differs from SPM_PartID add nothing but do not end the
                    ' scan.
                    intIndex = intIndex + 1	'次のレコードへ
                Loop While tmpStr.Count <> intIndex

            End If

            ' With no stock entry and no SUBSPM coverage the carton has no parts and the result is
            ' 0.
            If rowIndex = 0 AndAlso Not blnSubFlg Then  'SubSPMが存在した時は対象外
                fSearchPackPlan = 0
                Exit Function
            ElseIf totaltume <> pstrctPackPlan.Tume AndAlso rowIndex <> 0 AndAlso Not blnSubFlg Then
                '管理リストの数量が不正であればここに飛ぶ
                fSearchPackPlan = 0
                ' The summed BunkatuJ must equal the carton fill from SPM: with Tume 12, parts of
                ' 5 and 7 pass, while parts of 5 and 6 give 0. The SUBSPM case skips this check.
                Exit Function
            End If

            ' Reached with at least one part whose quantities match Tume, or with SUBSPM coverage.
            fSearchPackPlan = 1

        Catch ex As Exception

            Call sErrLog(gAppName, "fSearchPackPlan", ex.ToString)
        End Try

    End Function

    '==========================================================================================
    'ID           :SI-VB2010-15.201,15.301
    '関数名       :fSearchWKNumber
    '引数         :作業指示番号
    Private Function fSearchWKNumber( _
        ByVal pstrWorkNo As String, _
        ByRef pstrMaker As String, _
        ByRef pstrNohinno As String _
       ) As Integer

    End Function
    '==========================================================================================
    'ID           :SI-VB2010-15.201,15.301
    '関数名       :fSearchJump
    '引数         :メーカーコード
    '             :納品書番号
    Private Function fSearchJump( _
        ByVal pstrMaker As String, _
        ByVal pstrNohinno As String, _
        ByRef pstrS6030 As String _
       ) As Integer

    End Function
    '==========================================================================================
    'ID           :SI-VB2010-15.201,15.301
    '関数名       :fSearchStock
    '機能         :在庫テーブルの検索処理を行う
    Private Function fSearchStock( _
        ByVal pstrctHinmei As STRCT_KEY_HINMEI, _
        ByVal pstrctPackPlan As STRCT_KEY_PACKPLAN, _
        ByRef pstrctStock As STRCT_KEY_STOCK, _
        ByRef pstrctPackCp As STRCT_SET_PACKCP, _
        ByRef plngBSerial As Long _
       ) As Integer

        ' Finds the STOCK row for one stock entry in status '3' with the entry's quantity, takes
        ' its date, time, serial and location, and moves it to status '5'; fSearchLocation then
        ' adds the pair location. When no fitting row is found it assigns the next 'B' serial from
        ' plngBSerial and a question-mark location and returns 0. An update that touches nothing
        ' or a failed location lookup leaves -1.
        Dim strKeyField(12) As String
        Dim strKeyValue(12) As String

        Dim strWhere As String
        Dim intResult As Integer
        Dim rowIndex As Long

        Dim strSQL As String

        fSearchStock = -1
        Try

            strKeyField(0) = "PicsType"
            strKeyField(1) = "Cstmid"
            strKeyField(2) = "CstmCode"
            strKeyField(3) = "CenterCode"
            strKeyField(4) = "Bhk"
            strKeyField(5) = "Itemid"
            strKeyField(6) = "ItemCode"
            strKeyField(7) = "ZaikoStatus"
            strKeyField(8) = "Qty"
            strKeyField(9) = "CartonType"
            strKeyField(10) = "StockDate"
            strKeyField(11) = "StockTime"
            strKeyField(12) = "SerialNo"

            ' The key fields come from the stock entry that fSearchPackPlan built, already padded.
            strKeyValue(0) = pstrctStock.PicsType
            strKeyValue(1) = pstrctStock.Cstmid
            strKeyValue(2) = pstrctStock.CstmCode
            strKeyValue(3) = pstrctStock.CenterCode
            strKeyValue(4) = pstrctStock.Bhk
            strKeyValue(5) = pstrctStock.ItemID
            strKeyValue(6) = pstrctStock.ItemCode

            '新検品に画面、PG引当状況の検索処理を追加
            strKeyValue(7) = "3"   '指定した在庫Statusの在庫を取得


            ' Qty must equal the five-digit quantity that fSearchPackPlan padded, such as '00007'.
            strKeyValue(8) = pstrctStock.Qty

            ' For G_CONST_PGID_3000 and G_CONST_PGID_7000 the carton type is sent as blanks and
            ' not compared later; other programs require the PACKPLAN case type.
            If gstrctKDHT.strPrgID = G_CONST_PGID_3000 OrElse
                gstrctKDHT.strPrgID = G_CONST_PGID_7000 Then
                strKeyValue(9) = Space(3)
            Else
                strKeyValue(9) = pstrctStock.PACKPLAN_CaseType
            End If
            ' Date, time and serial are sent as blanks of their widths.
            strKeyValue(10) = Space(8)
            strKeyValue(11) = Space(4)
            strKeyValue(12) = Space(6)

            strWhere = ""
            strWhere = strKeyField(0) & " = '" & fQuoteText(strKeyValue(0)) & "'"
            strWhere = strWhere + " and " & strKeyField(1) & " = '" & fQuoteText(strKeyValue(1)) & "'"
            strWhere = strWhere + " and " & strKeyField(2) & " = '" & fQuoteText(strKeyValue(2)) & "'"
            strWhere = strWhere + " and " & strKeyField(3) & " = '" & fQuoteText(strKeyValue(3)) & "'"
            strWhere = strWhere + " and " & strKeyField(4) & " = '" & fQuoteText(strKeyValue(4)) & "'"
            strWhere = strWhere + " and " & strKeyField(5) & " = '" & fQuoteText(strKeyValue(5)) & "'"
            strWhere = strWhere + " and " & strKeyField(6) & " = '" & fQuoteText(strKeyValue(6)) & "'"
            strWhere = strWhere + " and " & strKeyField(7) & " = '" & fQuoteText(strKeyValue(7)) & "'"
            strWhere = strWhere + " and " & strKeyField(8) & " = '" & fQuoteText(strKeyValue(8)) & "'"
            strWhere = strWhere + " and " & strKeyField(9) & " = '" & fQuoteText(strKeyValue(9)) & "'"
            strWhere = strWhere + " and " & strKeyField(10) & " = '" & fQuoteText(strKeyValue(10)) & "'"
            strWhere = strWhere + " and " & strKeyField(11) & " = '" & fQuoteText(strKeyValue(11)) & "'"
            strWhere = strWhere + " and " & strKeyField(12) & " = '" & fQuoteText(strKeyValue(12)) & "'"
            ' Status '3' is the stock status this lookup asks for.
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " & strWhere)


            Dim reader As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim pub_PicsType As String
            Dim pub_Cstmid As String
            Dim pub_CstmCode As String
            Dim pub_CenterCode As String
            Dim pub_Bhk As String
            Dim pub_Itemid As String
            Dim pub_ItemCode As String
            Dim pub_ZaikoStatus As String
            Dim pub_Qty As String
            Dim pub_CartonType As String
            Dim pub_StockDate As String
            Dim pub_StockTime As String
            Dim pub_SerialNo As String
            Dim pub_Location As String
            Dim pub_CaseType As String
            Dim tmp As String

            pub_PicsType = ""
            pub_Cstmid = ""
            pub_CstmCode = ""
            pub_CenterCode = ""
            pub_Bhk = ""
            pub_Itemid = ""
            pub_ItemCode = ""
            pub_ZaikoStatus = ""
            pub_Qty = ""
            pub_CartonType = ""
            pub_StockDate = ""
            pub_StockTime = ""
            pub_SerialNo = ""
            pub_Location = ""
            pub_CaseType = ""
            strSQL = ""
            If tmpStr.Count > 0 Then
                ' Only the first returned row is examined; the Do block ends after one pass.
                reader = tmpStr(0)
                Do
                    'フィールドの取り出し
                    tmp = Nothing
                    'バインドされた変数に取得値を代入

                    If reader.TryGetValue(strKeyField(0), tmp) Then pub_PicsType = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(1), tmp) Then pub_Cstmid = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(2), tmp) Then pub_CstmCode = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(3), tmp) Then pub_CenterCode = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(4), tmp) Then pub_Bhk = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(5), tmp) Then pub_Itemid = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(6), tmp) Then pub_ItemCode = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(7), tmp) Then pub_ZaikoStatus = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(8), tmp) Then pub_Qty = RTrim(tmp)
                    If reader.TryGetValue(strKeyField(9), tmp) Then pub_CartonType = RTrim(tmp)
                    If reader.TryGetValue("StockDate", tmp) Then pub_StockDate = RTrim(tmp)
                    If reader.TryGetValue("StockTime", tmp) Then pub_StockTime = RTrim(tmp)
                    If reader.TryGetValue("SerialNo", tmp) Then pub_SerialNo = RTrim(tmp)
                    If reader.TryGetValue("Location", tmp) Then pub_Location = RTrim(tmp)
                    If reader.TryGetValue("CartonType", tmp) Then pub_CaseType = RTrim(tmp)

                    If RTrim(strKeyValue(0)) = RTrim(pub_PicsType) AndAlso
                        RTrim(strKeyValue(1)) = RTrim(pub_Cstmid) AndAlso
                        RTrim(strKeyValue(2)) = RTrim(pub_CstmCode) AndAlso
                        RTrim(strKeyValue(3)) = RTrim(pub_CenterCode) AndAlso
                        RTrim(strKeyValue(4)) = RTrim(pub_Bhk) AndAlso
                        RTrim(strKeyValue(5)) = RTrim(pub_Itemid) AndAlso
                        RTrim(strKeyValue(6)) = RTrim(pub_ItemCode) AndAlso
                        RTrim(strKeyValue(7)) = RTrim(pub_ZaikoStatus) AndAlso
                        RTrim(strKeyValue(8)) = RTrim(pub_Qty) Then
                        If RTrim(strKeyValue(9)) = RTrim(pub_CartonType) OrElse gstrctKDHT.strPrgID = G_CONST_PGID_3000 OrElse gstrctKDHT.strPrgID = G_CONST_PGID_7000 Then
                            pstrctStock.StockDate = RTrim(pub_StockDate).PadRight(8, " "c)
                            pstrctStock.StockTime = RTrim(pub_StockTime).PadRight(4, " "c)
                            pstrctStock.SerialNo = RTrim(pub_SerialNo).PadRight(6, " "c)
                            pstrctStock.Location = RTrim(pub_Location).PadRight(5, " "c)
                            ' The row's own carton type replaces the key value, so the UPDATE
                            ' below carries the row's own values.
                            strKeyValue(9) = RTrim(pub_CaseType).PadRight(3, " "c)

                            rowIndex = rowIndex + 1
                        End If
                    End If
                    Exit Do

                Loop

            End If


            If rowIndex = 0 Then
                'シリアル№をカウントアップする

                plngBSerial = plngBSerial + 1
                ' The counter was raised by one and returns to 1 when it reaches 9999, so 9998 is
                ' followed by 1; the serial is 'B' plus five digits, such as 'B00001'.
                If plngBSerial = 9999 Then
                    plngBSerial = 1
                End If
                pstrctStock.SerialNo = "B" & CStr(plngBSerial).PadLeft(5, "0"c)

                ' Both location fields get the value of fStrRepeat(5, "?"), and the function
                ' returns 0, which fSearchData2 does not treat as an error.
                pstrctStock.LOCATION_PairLocation = fStrRepeat(5, "?")
                pstrctStock.Location = fStrRepeat(5, "?")
                fSearchStock = 0


            Else
                ' The key is completed with the row's date, time and serial so that the update
                ' addresses the row just read.
                strKeyValue(10) = pstrctStock.StockDate
                strKeyValue(11) = pstrctStock.StockTime
                strKeyValue(12) = pstrctStock.SerialNo


                strWhere = ""
                strWhere = strKeyField(0) & " = '" & fQuoteText(strKeyValue(0)) & "'"
                strWhere = strWhere + " and " & strKeyField(1) & " = '" & fQuoteText(strKeyValue(1)) & "'"
                strWhere = strWhere + " and " & strKeyField(2) & " = '" & fQuoteText(strKeyValue(2)) & "'"
                strWhere = strWhere + " and " & strKeyField(3) & " = '" & fQuoteText(strKeyValue(3)) & "'"
                strWhere = strWhere + " and " & strKeyField(4) & " = '" & fQuoteText(strKeyValue(4)) & "'"
                strWhere = strWhere + " and " & strKeyField(5) & " = '" & fQuoteText(strKeyValue(5)) & "'"
                strWhere = strWhere + " and " & strKeyField(6) & " = '" & fQuoteText(strKeyValue(6)) & "'"
                strWhere = strWhere + " and " & strKeyField(7) & " = '" & fQuoteText(strKeyValue(7)) & "'"
                strWhere = strWhere + " and " & strKeyField(8) & " = '" & fQuoteText(strKeyValue(8)) & "'"
                strWhere = strWhere + " and " & strKeyField(9) & " = '" & fQuoteText(strKeyValue(9)) & "'"
                strWhere = strWhere + " and " & strKeyField(10) & " = '" & fQuoteText(strKeyValue(10)) & "'"
                strWhere = strWhere + " and " & strKeyField(11) & " = '" & fQuoteText(strKeyValue(11)) & "'"
                strWhere = strWhere + " and " & strKeyField(12) & " = '" & fQuoteText(strKeyValue(12)) & "'"

                ' After the update the row no longer carries status '3', the value these stock
                ' lookups search for.
                strSQL = "UPDATE STOCK SET ZaikoStatus='5' WHERE " & strWhere
                affected_rows = dbClient.Execute(strSQL)

                ' Exit Try skips the remaining steps and the function keeps -1.
                If affected_rows = 0 Then
                    Exit Try
                End If

                ' fSearchLocation returns -1 only after a logged exception; its result is the last
                ' condition for success.
                intResult = fSearchLocation(pstrctStock, pstrctPackCp)
                If intResult < 1 Then
                    Exit Try
                End If
                fSearchStock = 1
            End If

        Catch ex As Exception

            Call sErrLog(gAppName, "fSearchStock", ex.ToString)
        End Try

    End Function

    '==========================================================================================
    '関数名       :fQuoteText
    '機能         :SQL文字列リテラル内の引用符を二重化する
    Private Function fQuoteText(ByVal pstrValue As String) As String
        ' Nothing becomes an empty string, so the literal becomes ''; otherwise quotes are
        ' doubled, A'B to A''B.
        If pstrValue Is Nothing Then
            Return ""
        End If
        Return pstrValue.Replace("'", "''")
    End Function


    ''' <summary>
    ''' Looks up status '3' stock by the stock entry's customer, center, Bhk and item, with
    ''' quantity, carton type, date, time and serial sent as blanks. On a match it copies date,
    ''' time, serial, location and quantity from the first row, moves that row to status '5' and
    ''' reads its pair location. Without a match it assigns the next 'B' serial from plngBSerial and
    ''' a question-mark location and returns 0; -1 comes from a failed update, location lookup or a
    ''' logged exception.
    ''' </summary>
    Private Function fSearchStock2(ByVal pstrctHinmei As modConstCALNOREX.STRCT_KEY_HINMEI, ByVal pstrctPackPlan As modConstCALNOREX.STRCT_KEY_PACKPLAN, ByRef pstrctStock As modConstCALNOREX.STRCT_KEY_STOCK, ByRef pstrctPackCp As modConstCALNOREX.STRCT_SET_PACKCP, ByRef plngBSerial As Long) As Integer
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
            ' The key fields come from the stock entry; status is fixed at '3' and the remaining
            ' columns are blanks of their widths.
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

            ' Only the first returned row is examined.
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

                ' The first row must match the eight key fields from PicsType to ZaikoStatus after
                ' trimming; quantity and carton type are taken from the row, not compared.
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
                                                ' The row's quantity and carton type replace the
                                                ' blank key values so that the update below
                                                ' addresses this row.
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
                ' Same wrap as in fSearchStock: the counter returns to 1 when it reaches 9999.
                If plngBSerial = 9999 Then
                    plngBSerial = 1
                End If
                pstrctStock.SerialNo = "B" + CStr(plngBSerial).PadLeft(5, "0"c)
                pstrctStock.LOCATION_PairLocation = fStrRepeat(5, "?")
                pstrctStock.Location = fStrRepeat(5, "?")
                ' 0 is returned without touching STOCK.
                fSearchStock2 = 0
                Exit Function
            Else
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

                ' Status '5' is written with the key completed from the row's own values.
                affected_rows = dbClient.Execute("UPDATE STOCK SET ZaikoStatus='5' WHERE " + strWhereOld)

                If affected_rows = 0 Then
                    '更新失敗した時のエラー処理
                    Exit Function
                End If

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
    ''' Form used by fMakeDelivery: looks up status '3' stock by the entry's customer, center, Bhk
    ''' and item code with the other key columns blank, copies date, time, serial, location and
    ''' quantity from the first row, sets that row to status '5' and reads its pair location. It
    ''' returns 1 on success, 0 when a row exists but differs in its key fields, and -1 when the
    ''' query is empty, the update or location lookup fails, or an exception is logged.
    ''' </summary>
    Private Function fSearchStock2(ByRef pstrctStock As modConstCALNOREX.STRCT_KEY_STOCK) As Integer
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
            ' Status '3' is the stock asked for; quantity, carton type, date, time and serial are
            ' sent as blanks.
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

            ' Only the first returned row is examined.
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

            ' The case type set here is replaced by the row's own carton type when the row
            ' matches.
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
                                                ' Qty becomes the stock row's quantity, which
                                                ' fMakeDelivery adds to its running total.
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

                ' A differing first row gets the question-mark location and returns 0 without a
                ' serial, and fMakeDelivery passes that 0 on.
                If lngCount = 0 Then
                    '在庫がなかった場合
                    pstrctStock.Location = fStrRepeat(5, "?")
                    fSearchStock2 = 0
                    Exit Function
                Else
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

                    ' The completed key carries the row's quantity, carton type, date, time and
                    ' serial.
                    affected_rows = dbClient.Execute("UPDATE STOCK SET ZaikoStatus='5' WHERE " + strWhereOld)

                    If affected_rows = 0 Then
                        '更新失敗した時のエラー処理
                        Exit Function
                    End If

                    ' This form of fSearchLocation uses the entry's Product, which fMakeDelivery
                    ' takes from mstrProductPP.
                    intSPos = fSearchLocation(pstrctStock)

                    If intSPos < 1 Then
                        Exit Function
                    End If

                End If

                ' This assignment sits inside the row check, so an empty query result leaves -1.
                fSearchStock2 = 1
            End If
        Catch Exc As Exception
            fSearchStock2 = -1
            Call sErrLog(gAppName, "fSearchStock2", Exc.ToString)
        Finally
        End Try

    End Function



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

        ' Inserts one PACKCP row for a stock entry, combining the HT number, customer and section,
        ' pallet date and line, item and carton numbers, SPM packing values, stock location and
        ' serial, and the current date and time. The column names and values are two parallel
        ' 54-element arrays joined into one INSERT. On success it keeps the ItemGr value in
        ' gstrctCALNOREX.strItemGr, which fSearchData3 and fUpdateHTCTRL read.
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

        fSetPackCp = False

        Try
            ' Creation time and date come from the local clock, formatted HHmm and yyyyMMdd.
            strTime = Format(Now, "HHmm")
            strDate = Format(Now, "yyyyMMdd")
            ' strItem is the 20-character item key Msc, Pnt, Trm, Lot, Gr and Seq.
            strItem = pstrctHinmei.Msc & pstrctHinmei.Pnt & pstrctHinmei.Trm & pstrctHinmei.Lot & pstrctHinmei.Gr & pstrctHinmei.Seq

            'KDPPFILE.TXT PACKAJMeƒe[ƒuƒ‹—
            ReDim strTable(53)

            ' Column names in insert order; strValue below holds the value for the same index.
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
            ' The HT number is the same value fSrchLockSection writes to SECTION.HtNo.
            strValue(0) = gstrctKDHT.strHdNo            '1     HT”Ô†
            strValue(1) = pstrctStock.PicsType          '2     Pics‹æ•ª
            strValue(2) = pstrctStock.Cstmid            '3     ID
            strValue(3) = pstrctStock.CstmCode          '4     ƒR[ƒh
            strValue(4) = pstrctTrans.SectionId         '5     ”[•iæID
            strValue(5) = pstrctTrans.SectionCode       '6     ”[•iæƒR[ƒh
            ' PickFlag is '0' when the stock location equals conDefLctn and '1' otherwise.
            If pstrctStock.Location = conDefLctn Then   '7     ?????ŽæèŒãƒtƒ‰ƒO
                strValue(6) = "0"
            Else
                strValue(6) = "1"
            End If

            ' WKSumDate is the TRANS row date carried in the SPM key.
            strValue(7) = pstrctSpm.YYYYMMDD            '8     ”[•iŽwŽ¦“ú
            ' ProductDate, Shift and Line come from the pack-control structure that fSearchSection
            ' filled.
            strValue(8) = pstrctPackCp.ProductDate      '9     ¶Yú
            strValue(9) = pstrctPackCp.Shift            '10    ’š€
            strValue(10) = pstrctPackCp.Line            '11    ƒ‰ƒCƒ“No

            'Œ™¯¸¼Þ®Ý‚ªŽg—p‚³‚ê‚Ä‚¢‚È‚¢ê‡, PLAN‚©‚çŽæ“¾
            strValue(11) = pstrctPlan.PackSeq '12    ŒQ”Ô†

            strValue(12) = pstrctTrans.SubWKItemId      '13    —¿‘ªªÌß°ÄÞID
            ' ItemGr is strItem followed by CartonFrom and CartonTo. On success it is kept in
            ' gstrctCALNOREX.strItemGr and can become the HTCTRL search key.
            strValue(13) = strItem & pstrctSpm.CartonFrom & pstrctSpm.CartonTo      '14    —¿‘ªªÌß°ÄÞÈÌÞ
            ' ItemCode is the item key, the carton number and five spaces, 30 characters, for
            ' example 'ABCDEFG123XYZL01G101' & '00003' & five spaces. wfCheckPackCP and
            ' fSearchData3 rebuild the first 25 characters of this layout to find such rows.
            strValue(14) = strItem & pstrctPackPlan.CartonNo & Space(5)  '15    PACKPLANƒQ[ƒg‚ðŽg—p
            strValue(15) = pstrctStock.PACKPLAN_CaseType                '16    ƒªªÌß°Ä“à—e
            strValue(16) = strItem & pstrctPackPlan.CartonNo & Space(5)  '17    ŽÀÏ°ÄÞºÞ°°PACKPLAN
            strValue(17) = "P"                                          '18    “à—eªªÌß°ÄÞID
            ' ItemInCode is the 13-character part code from SPM, with ItemInID 'P'.
            strValue(18) = pstrctPackPlan.SPM_ItemInCode                '19    ƒOƒ8ƒTƒbƒvƒR[ƒh
            strValue(19) = pstrctPackPlan.SPM_ItemInCodeDisp            '20    “à—eªªÌß°ÄÞºÞ°°
            strValue(20) = pstrctPackPlan.SPM_PackQtyP                  '21    Pƒpƒbƒ`“à—e
            ' PackQtyJ is fixed at '00000' for these rows.
            strValue(21) = "00000"                                      '22    ƒJƒbƒgƒpƒbƒ`“à—e
            strValue(22) = pstrctPackPlan.SPM_CaseQty                   '23    ƒPSƒf(SPMƒq<>UŒÅ’è,StockŽæ“¾ˆ—)
            strValue(23) = pstrctStock.CenterCode                       '24    Center
            strValue(24) = pstrctStock.Bhk                              '25    “X—p
            ' The stock location fills SortLctn1, DisplayLctn and StockLctn; when fSearchStock
            ' found no fitting stock, it is the location that fSearchStock assigned.
            strValue(25) = pstrctStock.Location                         '26    Œ…ˆÊ’u
            strValue(26) = Space(5)                                     '27    ’i‘±ˆÊ’u
            strValue(27) = Space(5)                                     '28    “Á•ÊS4480Ž–‘OÀ•W
            strValue(28) = pstrctStock.Location                         '29    Æ‡”pÀ•W

            '30    “Œ‹^®‚¶ƒyƒA‚ÌÀ•WŽæ“¾
            strValue(29) = pstrctStock.LOCATION_PairLocation

            strValue(30) = pstrctStock.Location                         '31    ?????ÀÝÀ•W

            ' When the location equals conDefLctn, PlanSerial is derived from the stock serial by
            ' fGetNewSerialNo; otherwise the stock serial is used as it is.
            If pstrctStock.Location = conDefLctn Then                   'Œ´
                '32 Ý’èÌßÝÉ¨Jµ°ÉÙ’l
                strValue(31) = fGetNewSerialNo(pstrctStock.SerialNo).PadLeft(6, "0"c)

            Else
                strValue(31) = pstrctStock.SerialNo                     '32
            End If
            ' SerialNo, scan date and time, user and update fields are blanks of their widths.
            strValue(32) = Space(6)                                     '33
            ' TempSerial comes from the PACKPLAN row.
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
            ' PalLctn is the value from fSearchPalLctn, seven spaces when none was found.
            strValue(47) = pstrPltLctn                                  '48    ƒpƒŒƒbƒgˆÊ’u
            strValue(48) = pstrctPackCp.OffDate                         '49    ƒIƒtƒ‰ƒCƒ““ú•t
            strValue(49) = pstrctPackCp.OffTime                         '50    ƒIƒtƒ‰ƒCƒ“û°
            strValue(50) = gstrctKDHT.strS6030                          '51    S6030

            strValue(51) = pstrctStock.PACKPLAN_PartName                '52    [Å¸‚]PACKPLAN
            ' BunkatuJ is the stock entry's five-digit quantity.
            strValue(52) = pstrctStock.Qty                              '53    —¿‘ª‚Å‚Ì•ªŠ„”Š‚ÌŠÜ‚Þ”
            ' Filler is 102 spaces.
            strValue(53) = Space(102)                                   '54    ƒtƒBƒ‰[

            'INSERT•¶¶¬
            strSQL = "INSERT INTO PACKCP ("
            ' The column list and the value list use the same indexes 0 to 53, so a column added
            ' to one array needs its value at the same index in the other.
            For iCnt1 = 0 To 53
                strSQL = strSQL & strTable(iCnt1) & IIf(iCnt1 < 53, ",", "")
            Next      'INSERT•¶
            strSQL = strSQL & " ) VALUES ("

            For iCnt1 = 0 To 53
                If iCnt1 <> 53 Then
                    ' Each value is quoted with its single quotes doubled; the last one gets no
                    ' trailing comma.
                    strSQL = strSQL & "'" & Replace(strValue(iCnt1), "'", "''") & "',"
                Else
                    strSQL = strSQL & "'" & Replace(strValue(iCnt1), "'", "''") & "'"
                End If
            Next
            strSQL = strSQL & ")"

            ' Zero inserted rows returns False without updating strItemGr.
            affected_rows = dbClient.Execute(strSQL)
            If 0 = affected_rows Then
                Exit Function
            End If

            ' strItemGr keeps this row's ItemGr, the item key plus CartonFrom and CartonTo, 30
            ' characters.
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

        ' Reads the pair location of a stock location from LOCATION by center code, Bhk, location
        ' and product. If no row exists for the product it repeats the query with product
        ' '999999', and if that also finds nothing it logs the location and uses the location
        ' itself as the pair. It returns 1 in all three cases and -1 only after a logged
        ' exception.
        Dim strTable(3) As String
        Dim strKey(3) As String
        Dim strWhere As String
        Dim strPairLocation As String
        Dim strPairLctn_Tmp As String
        Dim rtnDictionary As Dictionary(Of String, String)

        fSearchLocation = -1

        Try

            strTable(0) = "CenterCode"
            strTable(1) = "Bhk"
            strTable(2) = "Location"
            strTable(3) = "Product"

            strKey(0) = pstrctStock.CenterCode
            strKey(1) = pstrctStock.Bhk
            strKey(2) = pstrctStock.Location
            ' Product is the six-character PACKPLAN product taken in fSearchPackPlan.
            strKey(3) = pstrctStock.Product


            'Where
            strWhere = ""
            strWhere = strTable(0) & " = '" & Replace(strKey(0), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(1) & " = '" & Replace(strKey(1), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(2) & " = '" & Replace(strKey(2), "'", "''") & "'"
            strWhere = strWhere & " and " & strTable(3) & " = '" & Replace(strKey(3), "'", "''") & "'"

            ' Only the first row's PairLocation is used.
            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & strWhere)
            rtnDictionary = New Dictionary(Of String, String)
            strPairLocation = ""
            If Not tmpStr.Count <= 0 Then

                rtnDictionary = tmpStr(0)

                strPairLctn_Tmp = Nothing
                If rtnDictionary.TryGetValue("PairLocation", strPairLctn_Tmp) Then
                    strPairLocation = RTrim(strPairLctn_Tmp)
                End If

                ' A row without a PairLocation column gives five spaces.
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
                    ' The unmatched location is written to the log output set in
                    ' gstrctPicsIni.strOutput_CALNOREX.
                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, gAppName, 5, "[LOCATION] Location = " & pstrctStock.Location)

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

        ' Same lookup as the two-argument form: product row, then product '999999', then the
        ' location itself as the pair. The one-argument fSearchStock2 calls this form.
        Dim strTable(3) As String
        Dim strKey(3) As String
        Dim strWhere As String
        Dim strPairLocation As String
        Dim strPairLctn_Tmp As String
        Dim rtnDictionary As Dictionary(Of String, String)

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

        ' Stores a search key in the HTCTRL row of this HT number. For G_CONST_PGID_2000 and
        ' G_CONST_PGID_3000 the key is the ItemGr saved by fSetPackCp; for other programs it is
        ' gstrctPPDisp.strItemCode. It returns 0 on success and -1 when no row is updated or an
        ' exception is logged.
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
            ' The HT number identifies the row; its quotes are doubled.
            strWhere = strTable(0) & " = '" & Replace(strKey(0), "'", "''") & "'"

            If gstrctKDHT.strPrgID = G_CONST_PGID_2000 Or gstrctKDHT.strPrgID = G_CONST_PGID_3000 Then

                ' strItemGr is 30 characters: the item key, CartonFrom and CartonTo.
                strSQL = "UPDATE HTCTRL SET SearchKey='" & Replace(gstrctCALNOREX.strItemGr, "'", "''") & "' WHERE " & strWhere

            Else

                strSQL = "UPDATE HTCTRL SET SearchKey='" & Replace(gstrctPPDisp.strItemCode, "'", "''") & "' WHERE " & strWhere

            End If

            affected_rows = dbClient.Execute(strSQL)
            If 0 = affected_rows Then

                Exit Function

            End If

            fUpdateHTCTRL = 0

        Catch ex As Exception

            Call sErrLog(gAppName, "fUpdateHTCTRL", ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Derives a six-character serial from the time of day and the digits of SeedNo after its first
    ''' character. Seconds since midnight plus that number, padded to six digits, keep their last
    ''' five digits behind 'Y' when the first digit is 0 and behind 'Z' otherwise. At 10:00:00 with
    ''' seed 'B00003': 36000 + 3 = 36003, '036003', result 'Y36003'. At 23:00:00 with 'B20000':
    ''' 82800 + 20000 = 102800, result 'Z02800'. A non-numeric seed throws, is logged, and the
    ''' result stays empty.
    ''' </summary>
    Public Function fGetNewSerialNo(ByVal SeedNo As String) As String
        Dim ctrlTime As Date = Now
        Dim ctrlSerial As Long
        Dim wSerial1 As String
        Dim wSerial2 As Long
        fGetNewSerialNo = ""

        Try
            ctrlSerial = ctrlTime.Hour * 3600
            ctrlSerial = ctrlSerial + ctrlTime.Minute * 60
            ctrlSerial = ctrlSerial + ctrlTime.Second

            ' Mid from position 2 drops the leading letter, so 'B00003' yields '00003'.
            wSerial1 = Mid(SeedNo, 2)
            wSerial2 = CType(wSerial1, Long)
            ctrlSerial = ctrlSerial + wSerial2
            ' For a six-character seed the sum stays below 200000, so the first digit of the
            ' padded value is 0 or 1.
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

        ' Returns the pallet location stored in PLTLCTN for a date, Msc, Gr and carton number,
        ' trimmed and padded to seven characters. No row, a row without sPalLctn, or a logged
        ' exception give seven spaces.
        Dim strTable(3) As String
        Dim strKey(3) As String
        Dim strWhere As String
        Dim rtnPltLctn As String
        Dim strPltLctn As String
        Dim rtnDictionary As Dictionary(Of String, String)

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

            ' The carton number is the five-digit number of the pack-plan entry; date, Msc and Gr
            ' come from the SPM key.
            tmpStr = dbClient.Query("SELECT * FROM PLTLCTN WHERE " & strWhere)
            rtnDictionary = New Dictionary(Of String, String)
            rtnPltLctn = ""
            If Not tmpStr.Count <= 0 Then
                rtnDictionary = tmpStr(0)

                strPltLctn = Nothing
                If rtnDictionary.TryGetValue("sPalLctn", strPltLctn) Then
                    rtnPltLctn = RTrim(strPltLctn)
                End If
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

        ' Tells whether PACKCP already holds a row for the plan's item and first carton. The item
        ' key is the six plan parts followed by mstrCartonFrom, padded to 30, with ItemInCode and
        ' PlanSerial sent as blanks. It returns 1 when the first row's trimmed ItemCode equals the
        ' key, 0 when it differs or nothing is found, and -1 after a logged exception.
        Dim strTable(2) As String
        Dim strKey(2) As String
        Dim strWhere As String
        Dim strItemCode As String
        Dim rtnDictionary As Dictionary(Of String, String)
        Dim strtmpItemCode As String

        Dim strCartonNo As String

        wfCheckPackCP = -1

        strTable(0) = "ItemCode"
        strTable(1) = "ItemInCode"
        strTable(2) = "PlanSerial"

        ' For example 'ABCDEFG123XYZL01G101' and carton '00001' give 'ABCDEFG123XYZL01G10100001'
        ' plus five spaces, the layout fSetPackCp writes as ItemCode. mstrCartonFrom is whatever
        ' the last matching fSearchTrans stored.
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
            ' Only the first row is compared; both sides are trimmed, so trailing blanks from the
            ' padding do not matter.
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

        ' Reads the LabelKB of an item from PARTM by the pack type and customer in gstrctKDHT, the
        ' given Bhk, item id 'P' and the item code. pstrLblKB is reset to one space first, so it
        ' stays blank when no row is found or an exception occurs. It returns 1 with the trimmed
        ' LabelKB, 0 when no row exists, and -1 after a logged exception; fSearchData3 builds
        ' delivery records for LabelKB 'D'.
        Dim strTable As String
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
        ' Item id 'P' is fixed, while fSearchData3 passes the inner item code of a PACKCP row.
        strData(4) = "P"
        strData(5) = pstrItemCode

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

                pstrLblKB = rtnLabelKB
                Return 1

            Else
                Return 0
            End If

        Catch ex As Exception
            Call sErrLog(gAppName, "fSearchPartM", ex.ToString)
        Finally
        End Try

    End Function



    'サブ支給・調達パレットか調べる
    Private Function fSearchSubSPM(ByVal pstrctSPM As STRCT_KEY_SPM,
                                   ByVal pstrctPackPlan As STRCT_KEY_PACKPLAN) As Integer
        ' Checks whether SUBSPM has a row for the SPM key's date, item and group, the customer
        ' settings, and the part of a pack-plan entry. It returns 1 when a row exists, 0 when
        ' none, and -1 after a logged exception.
        Dim strKey() As String
        Dim strKeyValue() As String
        Dim result As Integer

        ReDim strKey(11)
        ReDim strKeyValue(11)
        fSearchSubSPM = -1
        result = -1

        strKey(0) = "YYYYMMDD"
        strKey(1) = "PicsType"
        strKey(2) = "CstmId"
        strKey(3) = "CstmCode"
        strKey(4) = "Msc"
        strKey(5) = "Pnt"
        strKey(6) = "Trm"
        strKey(7) = "Gr"
        strKey(8) = "PartNo"
        strKey(9) = "PartCL"
        strKey(10) = "PartZnc"
        strKey(11) = "PartID"

        strKeyValue(0) = pstrctSPM.YYYYMMDD
        strKeyValue(1) = gstrctKDHT.strPackType
        strKeyValue(2) = gstrctKDHT.strCstmid
        strKeyValue(3) = gstrctKDHT.strCstmCode
        strKeyValue(4) = pstrctSPM.Msc
        strKeyValue(5) = pstrctSPM.Pnt
        strKeyValue(6) = pstrctSPM.Trm
        strKeyValue(7) = pstrctSPM.Gr
        ' Characters 1-10, 11-12 and 13 of ItemCode are the PartNo, PartCL and PartZnc that
        ' fSearchSpm joined; '1234567890AB5' splits into '1234567890', 'AB' and '5'.
        strKeyValue(8) = Mid(pstrctPackPlan.ItemCode, 1, 10)
        strKeyValue(9) = Mid(pstrctPackPlan.ItemCode, 11, 2)
        strKeyValue(10) = Mid(pstrctPackPlan.ItemCode, 13, 1)
        strKeyValue(11) = pstrctPackPlan.SPM_PartID

        Try
            Dim strWkKey As String
            strWkKey = ""
            strWkKey = strKey(0) & " = '" & Replace(strKeyValue(0), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(1) & " = '" & Replace(strKeyValue(1), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(2) & " = '" & Replace(strKeyValue(2), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(3) & " = '" & Replace(strKeyValue(3), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(4) & " = '" & Replace(strKeyValue(4), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(5) & " = '" & Replace(strKeyValue(5), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(6) & " = '" & Replace(strKeyValue(6), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(7) & " = '" & Replace(strKeyValue(7), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(8) & " = '" & Replace(strKeyValue(8), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(9) & " = '" & Replace(strKeyValue(9), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(10) & " = '" & Replace(strKeyValue(10), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(11) & " = '" & Replace(strKeyValue(11), "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM SUBSPM WHERE " & strWkKey)

            If tmpStr.Count > 0 Then
                fSearchSubSPM = 1
            Else
                fSearchSubSPM = 0
            End If
            ' GoTo fExit leaves the Try with the result set just above.
            GoTo fExit
        Catch ex As System.Exception
            sErrLog(gAppName, "fSearchSubSPM", ex.ToString())
        Finally

        End Try
fExit:
    End Function
    'KEYCP01レコード作成後、ステータス１はセットする
    Public Function fSearchData3() As Integer

        ' Handles the PACKCP rows for the current item and first carton after fSearchData2 has
        ' inserted its rows. The key is the first 20 characters of strItemGr followed by the
        ' displayed carton number, with ItemInCode, ItemInID, StockLctn, PlanSerial and SerialNo
        ' blank. Rows with a real stock location whose inner item has LabelKB 'D' lead to
        ' fMakeDelivery. It returns 1 when fMakeDelivery returned 0 and fNotPackForDelv then
        ' returned 0, -2 when rows exist but none led to that, and -1 on errors; a -1 tries
        ' fItemNotPack in the Finally block and becomes 1 if that returns 0.
        Dim strKey() As String
        Dim strKeyValue() As String
        Dim intCount As Integer
        Dim wkCount As Integer
        Dim strKeyCP As String
        Dim wkFlg As String

        ReDim strKey(5)
        ReDim strKeyValue(5)
        intCount = -1
        wkCount = -1

        ' strKeyCP is handed to fMakeDelivery and fNotPackForDelv.
        strKeyCP = "KEYCP01" 'PACKCPﾌｧｲﾙ用のキー
        fSearchData3 = -1

        strKey(0) = "ItemCode"
        ' For example strItemGr 'ABCDEFG123XYZL01G1010000100004' and carton '00001' give
        ' 'ABCDEFG123XYZL01G10100001', the first 25 characters of the ItemCode that fSetPackCp
        ' writes.
        strKeyValue(0) = Mid(gstrctCALNOREX.strItemGr, 1, 20) & gstrctPPDisp.strCrtnNo

        strKey(1) = "ItemInCode"
        strKeyValue(1) = Space(30)

        strKey(2) = "ItemInID"
        strKeyValue(2) = Space(1)

        strKey(3) = "StockLctn"
        strKeyValue(3) = Space(5)

        strKey(4) = "PlanSerial"
        strKeyValue(4) = Space(6)

        strKey(5) = "SerialNo"
        strKeyValue(5) = Space(6)

        Try
            Dim i As Integer
            Dim strWkKey As String
            Dim wkItemCode As String
            Dim wkItemInCode As String
            Dim wkLocation As String
            Dim stritem As Dictionary(Of String, String)
            '-- １）"11"パレットか調べる
            strWkKey = ""
            strWkKey = strKey(0) & " = '" & Replace(strKeyValue(0), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(1) & " = '" & Replace(strKeyValue(1), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(2) & " = '" & Replace(strKeyValue(2), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(3) & " = '" & Replace(strKeyValue(3), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(4) & " = '" & Replace(strKeyValue(4), "'", "''") & "'"
            strWkKey = strWkKey & " and " & strKey(5) & " = '" & Replace(strKeyValue(5), "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " & strWkKey)
            ' List is a reference type, so this shares the same list as tmpStr rather than copying
            ' it. This loop, fMakeDelivery and fSetPackCpValue read their rows through tmpStr_KEYCP1,
            ' which the queries they run in between do not replace.
            tmpStr_KEYCP1 = tmpStr

            stritem = New Dictionary(Of String, String)
            wkItemCode = ""
            wkLocation = ""
            wkItemInCode = ""
            i = 0

            ' With no row the result stays -1, which the Finally block hands to fItemNotPack.
            If tmpStr.Count > 0 Then '-------------２）データが存在する場合
                ' -2 remains the result when rows exist but none completes the delivery path; a
                ' later success sets 1 and a failure -1.
                fSearchData3 = -2
                Do
                    ' ３）Item情報を取得する
                    stritem = tmpStr_KEYCP1.Item(i)
                    Dim str As String = Nothing

                    If stritem.TryGetValue("ItemCode", str) = True Then
                        wkItemCode = RTrim(str)
                    End If
                    ' ４）ロケーションを取得する
                    If stritem.TryGetValue("StockLctn", str) = True Then
                        wkLocation = RTrim(str)
                    End If
                    '２）内箱品番を取得する
                    If stritem.TryGetValue("ItemInCode", str) = True Then
                        wkItemInCode = RTrim(str)
                    End If

                    ' Rows are compared on their trimmed ItemCode; the first row that differs ends
                    ' the scan.
                    If RTrim(wkItemCode) = strKeyValue(0) Then
                        ' Rows whose StockLctn is '?????' are passed over.
                        If RTrim(wkLocation) <> "?????" Then
                            ' fSearchPartM returns the LabelKB of the inner item code in wkFlg; 0
                            ' (no PARTM row) passes the row over and -1 ends with -1.
                            wkCount = fSearchPartM(RTrim(gstrctCALNOREX.strBhk), RTrim(wkItemInCode), wkFlg)
                            Select Case wkCount
                                Case 1
                                    If wkFlg = "D" Then
                                        '２）レコードデータ未作成(再ﾘﾄﾗｲ)なら作成
                                        Select Case fMakeDelivery(strKeyCP)
                                            Case 0
                                                If fNotPackForDelv(strKeyCP) = 0 Then
                                                    fSearchData3 = 1
                                                Else
                                                    GoTo fExit
                                                End If
                                            Case -1
                                                fSearchData3 = -1
                                                GoTo fExit
                                                '２）Error 
                                        End Select
                                    Else
                                        ' A label other than 'D' keeps an earlier 1 and otherwise
                                        ' sets -2.
                                        If fSearchData3 <> 1 Then
                                            fSearchData3 = -2
                                        End If
                                    End If
                                Case -1
                                    fSearchData3 = -1
                                    GoTo fExit
                                Case 0
                            End Select
                        End If
                    Else
                        GoTo fExit
                    End If
                    i = i + 1
                    ' After the last row the function leaves through fExit; the Finally block
                    ' still runs on the way out.
                    If tmpStr_KEYCP1.Count = i Then '２）該当するデータがなくなったらLoop抜け
                        GoTo fExit
                    End If
                Loop
            End If
        Catch ex As System.Exception
            fSearchData3 = -1
            sErrLog(gAppName, "fSearchData3", ex.ToString())
        Finally

            If intCount <> -1 Then
                intCount = -1
            End If

            ' The fallback runs for every -1, including an empty query, a PARTM or delivery
            ' failure and a caught exception.
            If fSearchData3 = -1 Then
                If fItemNotPack() = 0 Then
                    fSearchData3 = 1
                End If
            End If
        End Try
fExit:

    End Function
    '２）納品データ用レコードの作成
    Private Function fMakeDelivery(ByVal pstrKey As String) As Integer

        ' Builds delivery PACKCP records from the rows in tmpStr_KEYCP1. For each row it makes a
        ' stock entry for the inner item code with item id 'D' and looks up status '3' stock
        ' through the one-argument fSearchStock2, adding the found quantities until they reach the
        ' row's BunkatuJ. Then it inserts one PACKCP row per gathered entry, copying the first
        ' KEYCP row through fSetPackCpValue and adding the entry's quantity, and updates the
        ' display totals. It returns 1 when all inserts succeed, 0 when a stock row differs from
        ' the key, and -1 otherwise.
        Dim strWKKey As String
        Dim intCount As Integer
        Dim strQty As String
        Dim stocks() As STRCT_KEY_STOCK
        Dim qty As Integer
        Dim count As Integer
        Dim cpFiled As String()
        Dim cpFiledData As String()

        ReDim cpFiled(53)
        ReDim cpFiledData(53)
        fMakeDelivery = -1

        Try


            Dim str As String = Nothing
            Dim tmpStr_item As Dictionary(Of String, String)
            tmpStr_item = New Dictionary(Of String, String)

            Dim wkBunkatsu As String = ""
            Dim wkPicsType As String = ""
            Dim wkCstmid As String = ""
            Dim wkCstmCode As String = ""
            Dim wkCenterCode As String = ""
            Dim wkBhk As String = ""
            Dim wkItemInCode As String = ""
            Dim wkPartID As String = ""
            Dim wkTempSerial As String = ""

            intCount = 0
            count = 0
            ' Rows are visited in order; intCount is both the row index and the index of the stock
            ' entry made for that row.
            If tmpStr_KEYCP1.Count > 0 Then
                Do
                    tmpStr_item = tmpStr_KEYCP1.Item(intCount)
                    If tmpStr_item.TryGetValue("BunkatuJ", str) = True Then
                        wkBunkatsu = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("PicsType", str) = True Then
                        wkPicsType = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("Cstmid", str) = True Then
                        wkCstmid = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("CstmCode", str) = True Then
                        wkCstmCode = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("CenterCode", str) = True Then
                        wkCenterCode = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("Bhk", str) = True Then
                        wkBhk = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("ItemInCode", str) = True Then
                        wkItemInCode = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("TempSerial", str) = True Then
                        wkTempSerial = RTrim(str)
                    End If
                    If tmpStr_item.TryGetValue("PartID", str) = True Then
                        wkPartID = RTrim(str)
                    End If

                    ' With BunkatuJ '10' on two rows and 10 found for the first row, the second
                    ' row stops the loop because the total has already reached 10, so only one
                    ' entry is gathered.
                    qty = CInt(RTrim(wkBunkatsu))
                    ' count adds up the stock found so far; once it reaches this row's BunkatuJ
                    ' no more stock is gathered. Entries already gathered for earlier rows are
                    ' still inserted. A non-numeric BunkatuJ makes CInt throw, which ends in the
                    ' Catch with -1.
                    If count >= qty Then
                        Exit Do
                    Else
                        ' stocks grows by one entry per row visited, at the same index as the row.
                        ReDim Preserve stocks(intCount)
                        With stocks(intCount)
                            .PicsType = RTrim(wkPicsType)
                            .Cstmid = RTrim(wkCstmid)
                            .CstmCode = RTrim(wkCstmCode)
                            .CenterCode = RTrim(wkCenterCode)
                            .Bhk = RTrim(wkBhk)
                            .ItemID = "D"
                            .ItemCode = RTrim(wkItemInCode)
                            .PACKPLAN_CaseType = Space(3)
                            ' Product comes from mstrProductPP and becomes part of the LOCATION
                            ' key in fSearchLocation.
                            .Product = mstrProductPP
                            .PACKPLAN_PartID = RTrim(wkPartID)
                            .PACKPLAN_TempSerial = RTrim(wkTempSerial)
                            ' Qty is blank before the lookup; fSearchStock2 fills it from the
                            ' stock row.
                            .Qty = Space(5)
                        End With
                        ' fSearchStock2 moves the found stock to status '5' and fills its
                        ' location, pair location, serial and quantity.
                        Select Case fSearchStock2(stocks(intCount))
                            Case 1 '存在する場合
                                ' A non-numeric quantity from the stock row ends with -1.
                                If IsNumeric(stocks(intCount).Qty) = True Then
                                    strQty = stocks(intCount).Qty
                                    count += CInt(strQty)
                                Else
                                    GoTo fExit
                                End If
                            ' A differing stock row stops with 0 before any insert, and
                            ' fSearchData3 then calls fNotPackForDelv; stock rows already set to
                            ' status '5' for earlier rows keep that status.
                            Case 0
                                fMakeDelivery = 0
                                GoTo fExit
                            Case Else
                                GoTo fExit
                        End Select
                        intCount = intCount + 1
                        If tmpStr_KEYCP1.Count = intCount Then
                            Exit Do
                        End If
                    End If
                Loop
            End If
            'PACKCPレコード作成
            cpFiled(0) = "HandyNo"
            cpFiled(1) = "PicsType"
            cpFiled(2) = "Cstmid"
            cpFiled(3) = "CstmCode"
            cpFiled(4) = "TrSectionId"
            cpFiled(5) = "TrSection"
            cpFiled(6) = "PickFlag"
            cpFiled(7) = "WKSumDate"
            cpFiled(8) = "ProductDate"
            cpFiled(9) = "Shift"
            cpFiled(10) = "Line"
            cpFiled(11) = "PackNo"
            cpFiled(12) = "ItemID"
            cpFiled(13) = "ItemGr"
            cpFiled(14) = "ItemCode" '出荷Ｐ品番
            cpFiled(15) = "ItemMCode"
            cpFiled(16) = "ItemCodeDisp"
            cpFiled(17) = "ItemInID"
            cpFiled(18) = "ItemInCode" '内箱品番
            cpFiled(19) = "ItemInCodeDisp"
            cpFiled(20) = "PackQtyP"
            cpFiled(21) = "PackQtyJ" '出荷Ｊ数
            cpFiled(22) = "CaseQty"
            cpFiled(23) = "CenterCode"
            cpFiled(24) = "Bhk"
            cpFiled(25) = "SortLctn1"
            cpFiled(26) = "SortLctn2"
            cpFiled(27) = "SortLctn3"
            cpFiled(28) = "DisplayLctn"
            cpFiled(29) = "PairLctn"
            cpFiled(30) = "StockLctn" '出荷Ｐロケ
            cpFiled(31) = "PlanSerial"
            cpFiled(32) = "SerialNo"
            cpFiled(33) = "TempSerial"
            cpFiled(34) = "ScanDate"
            cpFiled(35) = "ScanTime"
            cpFiled(36) = "UserNo"
            cpFiled(37) = "StartDate"
            cpFiled(38) = "StartTime"
            cpFiled(39) = "EndDate"
            cpFiled(40) = "EndTime"
            cpFiled(41) = "PartID"
            cpFiled(42) = "HosoYou"
            cpFiled(43) = "HosoTan"
            cpFiled(44) = "HosoZai"
            cpFiled(45) = "Inz"
            cpFiled(46) = "SetDaisu"
            cpFiled(47) = "PalLctn"
            cpFiled(48) = "OffDate"
            cpFiled(49) = "OffTime"
            cpFiled(50) = "S6030"
            cpFiled(51) = "PartName"
            cpFiled(52) = "BunkatuJ"
            cpFiled(53) = "Filler"

            ' When stocks was never filled, stocks.Length throws and the Catch returns -1; this
            ' happens when the first row's BunkatuJ is 0 or less.
            For intCount = 0 To stocks.Length - 1
                ' fSetPackCpValue fills cpFiledData from the first KEYCP row and this stock entry;
                ' the same array is reused for each insert.
                If fSetPackCpValue(cpFiledData, cpFiled, stocks(intCount), pstrKey) = -1 Then
                    GoTo fExit
                Else
                    ' This replaces the "00000" placeholder set by fSetPackCpValue with the
                    ' quantity of this record's own stock.
                    cpFiledData(20) = CStr(CInt(stocks(intCount).Qty)).PadLeft(5, "0"c)
                    '２）納品データを作成する
                    strWKKey = "INSERT INTO PACKCP ("
                    ' Column names and values share the indexes 0 to 53, as in fSetPackCp.
                    For ii As Integer = 0 To 53
                        strWKKey = strWKKey & cpFiled(ii) & If(ii <> 53, ",", "")
                    Next
                    strWKKey = strWKKey & " ) VALUES ("
                    For ii As Integer = 0 To 53
                        If ii <> 53 Then
                            strWKKey = strWKKey & "'" & Replace(cpFiledData(ii), "'", "''") & "',"
                        Else
                            strWKKey = strWKKey & "'" & Replace(cpFiledData(ii), "'", "''") & "'"
                        End If
                    Next
                    strWKKey = strWKKey & ")"
                    affected_rows = dbClient.Execute(strWKKey)

                    If (affected_rows = 0) Then
                        ' The log line lists item code, inner item id and code, quantity, stock
                        ' location and plan serial of the failed row.
                        sErrLog(gAppName, "fMakeDelivery", "Can NOT Insert Data:" & cpFiledData(14) & cpFiledData(17) & cpFiledData(18) & cpFiledData(52) & cpFiledData(30) & cpFiledData(31))
                        'ＤＢアクセスエラーの場合は、とりあえずエラーとする
                        GoTo fExit
                    End If
                    'DispKQty(ii帳).フィールド　之出荷Ｐロケ先頭8桁and品番　と　最大出荷Ｐ数量　を条件に取得した出力情報リストのロケで出力リストに既にあればそこに出荷Ｊ数を追加。無ければ出力情報リストに追加する。
                    gstrctPPDisp.fSetQty2(Mid(cpFiledData(14), 21, 5) & stocks(intCount).Location & RTrim(stocks(intCount).ItemCode), cpFiledData(20), 2)

                End If
            Next
            ' Reached after every gathered entry was inserted and added to the display totals,
            ' whose key starts with characters 21 to 25 of ItemCode, the carton number in the
            ' layout fSetPackCp writes.
            fMakeDelivery = 1
        Catch ex As System.Exception
            sErrLog(gAppName, "fMakeDelivery", ex.ToString())
        End Try
fExit:

    End Function
    'PACKCPテーブルを修正する
    Private Function fSetPackCpValue(ByRef pstrKeyValue() As String, _
                                     ByVal pstrKey() As String, _
                                     ByVal pstrctStock As STRCT_KEY_STOCK, _
                                     ByVal pstrIndex As String) As Integer
        ' Fills one delivery record's 54 values from the first row in tmpStr_KEYCP1 and one stock
        ' entry. Pallet, item, packing and section columns are copied from that row trimmed;
        ' PickFlag and ItemInID become 'D', PackQtyP becomes '00000', and the location fields,
        ' serials, part id and BunkatuJ come from the stock entry.
        fSetPackCpValue = -1

        Dim dicPackCP As Dictionary(Of String, String)
        dicPackCP = New Dictionary(Of String, String)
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
        Dim strFiler As String = ""
        ' Only the first KEYCP row is copied, so every delivery record shares its item, pallet and
        ' packing columns and differs in the stock fields.
        If tmpStr_KEYCP1.Count > 0 Then
            dicPackCP = tmpStr_KEYCP1.Item(0)
            Dim str As String = Nothing
            If dicPackCP.TryGetValue("HandyNo", str) = True Then
                strHandyNo = RTrim(str)
            End If
            If dicPackCP.TryGetValue("PicsType", str) = True Then
                strPicsType = RTrim(str)
            End If
            If dicPackCP.TryGetValue("Cstmid", str) = True Then
                strCstmid = RTrim(str)
            End If
            If dicPackCP.TryGetValue("CstmCode", str) = True Then
                strCstmCode = RTrim(str)
            End If
            If dicPackCP.TryGetValue("TrSectionId", str) = True Then
                strTrSectionId = RTrim(str)
            End If
            If dicPackCP.TryGetValue("TrSection", str) = True Then
                strTrSection = RTrim(str)
            End If
            If dicPackCP.TryGetValue("WKSumDate", str) = True Then
                strWKSumDate = RTrim(str)
            End If
            If dicPackCP.TryGetValue("ProductDate", str) = True Then
                strProductDate = RTrim(str)
            End If
            If dicPackCP.TryGetValue("Shift", str) = True Then
                strShift = RTrim(str)
            End If
            If dicPackCP.TryGetValue("Line", str) = True Then
                strLine = RTrim(str)
            End If
            If dicPackCP.TryGetValue("PackNo", str) = True Then
                strPackNo = RTrim(str)
            End If
            If dicPackCP.TryGetValue("ItemID", str) = True Then
                strItemID = RTrim(str)
            End If
            If dicPackCP.TryGetValue("ItemGr", str) = True Then
                strItemGr = RTrim(str)
            End If
            If dicPackCP.TryGetValue("ItemCode", str) = True Then
                strItemCode = RTrim(str)
            End If
            If dicPackCP.TryGetValue("ItemMCode", str) = True Then
                strItemMCode = RTrim(str)
            End If
            If dicPackCP.TryGetValue("ItemCodeDisp", str) = True Then
                strItemCodeDisp = RTrim(str)
            End If
            If dicPackCP.TryGetValue("ItemInCode", str) = True Then
                strItemInCode = RTrim(str)
            End If
            If dicPackCP.TryGetValue("ItemInCodeDisp", str) = True Then
                strItemInCodeDisp = RTrim(str)
            End If
            If dicPackCP.TryGetValue("PackQtyJ", str) = True Then
                strPackQtyJ = RTrim(str)
            End If
            If dicPackCP.TryGetValue("CaseQty", str) = True Then
                strCaseQty = RTrim(str)
            End If
            If dicPackCP.TryGetValue("CenterCode", str) = True Then
                strCenterCode = RTrim(str)
            End If
            If dicPackCP.TryGetValue("Bhk", str) = True Then
                strBhk = RTrim(str)
            End If
            If dicPackCP.TryGetValue("SortLctn1", str) = True Then
                strSortLctn1 = RTrim(str)
            End If
            If dicPackCP.TryGetValue("SortLctn2", str) = True Then
                strSortLctn2 = RTrim(str)
            End If
            If dicPackCP.TryGetValue("SortLctn3", str) = True Then
                strSortLctn3 = RTrim(str)
            End If
            If dicPackCP.TryGetValue("ScanDate", str) = True Then
                strScanDate = RTrim(str)
            End If
            If dicPackCP.TryGetValue("ScanTime", str) = True Then
                strScanTime = RTrim(str)
            End If
            If dicPackCP.TryGetValue("UserNo", str) = True Then
                strUserNo = RTrim(str)
            End If
            If dicPackCP.TryGetValue("StartDate", str) = True Then
                strStartDate = RTrim(str)
            End If
            If dicPackCP.TryGetValue("StartTime", str) = True Then
                strStartTime = RTrim(str)
            End If
            If dicPackCP.TryGetValue("EndDate", str) = True Then
                strEndDate = RTrim(str)
            End If
            If dicPackCP.TryGetValue("EndTime", str) = True Then
                strEndTime = RTrim(str)
            End If
            If dicPackCP.TryGetValue("HosoYou", str) = True Then
                strHosoYou = RTrim(str)
            End If
            If dicPackCP.TryGetValue("HosoTan", str) = True Then
                strHosoTan = RTrim(str)
            End If
            If dicPackCP.TryGetValue("HosoZai", str) = True Then
                strHosoZai = RTrim(str)
            End If
            If dicPackCP.TryGetValue("Inz", str) = True Then
                strInz = RTrim(str)
            End If
            If dicPackCP.TryGetValue("SetDaisu", str) = True Then
                strSetDaisu = RTrim(str)
            End If
            If dicPackCP.TryGetValue("PalLctn", str) = True Then
                strPalLctn = RTrim(str)
            End If
            If dicPackCP.TryGetValue("OffDate", str) = True Then
                strOffDate = RTrim(str)
            End If
            If dicPackCP.TryGetValue("OffTime", str) = True Then
                strOffTime = RTrim(str)
            End If
            If dicPackCP.TryGetValue("S6030", str) = True Then
                strS6030 = RTrim(str)
            End If
            If dicPackCP.TryGetValue("PartName", str) = True Then
                strPartName = RTrim(str)
            End If
            If dicPackCP.TryGetValue("Filler", str) = True Then
                strFiler = RTrim(str)
            End If
            pstrKeyValue(0) = RTrim(strHandyNo)
            pstrKeyValue(1) = RTrim(strPicsType)
            pstrKeyValue(2) = RTrim(strCstmid)
            pstrKeyValue(3) = RTrim(strCstmCode)
            pstrKeyValue(4) = RTrim(strTrSectionId)
            pstrKeyValue(5) = RTrim(strTrSection)
            ' PickFlag and ItemInID are set to 'D' instead of the copied values.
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
            pstrKeyValue(20) = "00000"
            pstrKeyValue(21) = RTrim(strPackQtyJ)
            pstrKeyValue(22) = RTrim(strCaseQty)
            pstrKeyValue(23) = RTrim(strCenterCode)
            pstrKeyValue(24) = RTrim(strBhk)
            pstrKeyValue(25) = RTrim(strSortLctn1)
            pstrKeyValue(26) = RTrim(strSortLctn2)
            pstrKeyValue(27) = RTrim(strSortLctn3)
            ' DisplayLctn and StockLctn take the stock location, and PairLctn takes the pair found
            ' by fSearchLocation.
            pstrKeyValue(28) = pstrctStock.Location
            pstrKeyValue(29) = pstrctStock.LOCATION_PairLocation
            pstrKeyValue(30) = pstrctStock.Location
            ' PlanSerial and TempSerial both take the stock serial, while SerialNo is five spaces.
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
            ' BunkatuJ is the stock entry's own quantity as read by fSearchStock2.
            pstrKeyValue(52) = pstrctStock.Qty
            pstrKeyValue(53) = RTrim(strFiler)
        End If
        ' 0 is returned whether or not a row was copied.
        fSetPackCpValue = 0
    End Function
End Module

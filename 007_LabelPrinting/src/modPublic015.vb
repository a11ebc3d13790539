Imports System.Threading

Partial Module modPublic015

#Region "TEC検索"
    Private mstrCartonFrom As String        'カートン/パレット開始
    Private mstrCartonTo As String          'カートン/パレット終了
    Private PalLocationCache As String            'パレット生成場所
    Private mstrFilePath As String          'バックアップファイルパス
    Private mstrProductPP As String             'ＰＰライン用生産セクション
    ''' <summary>
    ''' dbClient must be set before any function here runs. If it is Nothing, the call raises an
    ''' exception that is logged, and the function returns its failure value.
    ''' </summary>
    Private dbClient As BTClientLib.BtrieveDbClient
    ''' <summary>
    ''' tmpStr is shared module state that each query here overwrites. A function that reads it must
    ''' do so before another query runs.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    Public tmpStrLoc1 As List(Of Dictionary(Of String, String))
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

        Dim strCvHinmei As String
        Dim strKey(2) As String
        Dim strVal(2) As String
        ' The result stays -1 when an exception is logged. It is 0 when no SPM row matches the
        ' current section, and 1 once the four structures are filled.
        fSearchSection = -1

        Try
            strKey(0) = "CenterCode"
            strKey(1) = "SectionID"
            strKey(2) = "Section"
            ' Single quotes are doubled because each value is placed inside a quoted SQL literal.
            ' A section value containing an apostrophe would otherwise end the literal early.
            strVal(0) = Replace(gstrctCALNOREX.strCenterCode, "'", "''")
            strVal(1) = Replace(gstrctCALNOREX.strSectionID, "'", "''")
            strVal(2) = Replace(gstrctCALNOREX.strSection, "'", "''")
            Dim qClsry As String = ""

            qClsry = strKey(0) & " = '" & strVal(0) & "'"
            qClsry = qClsry & " and " & strKey(1) & " = '" & strVal(1) & "'"
            qClsry = qClsry & " and " & strKey(2) & " = '" & strVal(2) & "'"


            tmpStr = dbClient.Query("SELECT * FROM SPM" & " WHERE " & qClsry)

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

            If (tmpStr.Count > 0) Then
                ' Only the first matching row is used when several rows match.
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

                ' Hinmei is padded to 30 characters before slicing, so each Mid returns full
                ' width. Msc takes characters 1-7, Pnt 8-10, Trm 11-13, Lot 14-16, Gr 17-18 and
                ' Seq 19-20; characters 21-30 are not used. A 12-character Hinmei gives a Trm of
                ' two characters plus a space, and a Lot, Gr and Seq of all spaces.
                strCvHinmei = RTrim(strHinmei).PadRight(30, Space(1))
                pstrctHinmei.Msc = Mid(strCvHinmei, 1, 7).PadRight(7, Space(1))
                pstrctHinmei.Pnt = Mid(strCvHinmei, 8, 3).PadRight(3, Space(1))
                pstrctHinmei.Trm = Mid(strCvHinmei, 11, 3).PadRight(3, Space(1))
                pstrctHinmei.Lot = Mid(strCvHinmei, 14, 3).PadRight(3, Space(1))
                pstrctHinmei.Gr = Mid(strCvHinmei, 17, 2).PadRight(2, Space(1))
                pstrctHinmei.Seq = Mid(strCvHinmei, 19, 2).PadRight(2, Space(1))

                pstrctTrans.YYYYMMDD = RTrim(strYYYYMMDD).PadRight(8, Space(1))
                pstrctTrans.SectionId = strSectionId
                pstrctTrans.SectionCode = strSection
                pstrctTrans.PalItemId = "A"
                pstrctTrans.PalItem = pstrctHinmei.Msc & pstrctHinmei.Gr
                ' SubWKItem is Msc(7) + Gr(2) + CartonFrom(5) + CartonTo(5), which is 19
                ' characters. PadRight never shortens, so a CartonFrom longer than 5 characters
                ' shifts CartonTo to the right.
                pstrctTrans.SubWKItem = pstrctHinmei.Msc & pstrctHinmei.Gr & RTrim(strCartonFrom).PadRight(5, Space(1)) & RTrim(strCartonTo).PadRight(5, Space(1))
                pstrctTrans.PalLctn = RTrim(strDansa).PadRight(7, Space(1))

                ' The plan key keeps all 9 characters of YYYYMMDDS, which are the date and the
                ' shift together.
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


                ' YYYYMMDDS is sliced here unpadded. Characters 1-8 become ProductDate and
                ' character 9 becomes Shift; a value of 8 or fewer characters gives a Shift of one
                ' space.
                pstrctPackCp.ProductDate = Mid(strYYYYMMDDS, 1, 8).PadRight(8, Space(1))
                pstrctPackCp.Shift = Mid(strYYYYMMDDS, 9, 1).PadRight(1, Space(1))
                pstrctPackCp.Line = RTrim(strLine).PadRight(2, Space(1))
                pstrctPackCp.OffDate = RTrim(strOffDate).PadRight(4, Space(1))
                pstrctPackCp.OffTime = RTrim(strOffTime).PadRight(4, Space(1))


            Else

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

            ' tmpStrLoc1 must already be set by fSrchLockSection. An empty list still returns 1
            ' and leaves the structures unchanged, while Nothing raises an exception, which is
            ' logged and returns -1.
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

                strCvHinmei = RTrim(strHinmei).PadRight(30, Space(1))
                pstrctHinmei.Msc = Mid(strCvHinmei, 1, 7).PadRight(7, Space(1))
                pstrctHinmei.Pnt = Mid(strCvHinmei, 8, 3).PadRight(3, Space(1))
                pstrctHinmei.Trm = Mid(strCvHinmei, 11, 3).PadRight(3, Space(1))
                pstrctHinmei.Lot = Mid(strCvHinmei, 14, 3).PadRight(3, Space(1))
                pstrctHinmei.Gr = Mid(strCvHinmei, 17, 2).PadRight(2, Space(1))
                pstrctHinmei.Seq = Mid(strCvHinmei, 19, 2).PadRight(2, Space(1))

                pstrctTrans.YYYYMMDD = RTrim(strYYYYMMDD).PadRight(8, Space(1))
                pstrctTrans.SectionId = strSectionId
                pstrctTrans.SectionCode = strSection
                pstrctTrans.PalItemId = "A"
                pstrctTrans.PalItem = pstrctHinmei.Msc & pstrctHinmei.Gr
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


                pstrctPackCp.ProductDate = Mid(strYYYYMMDDS, 1, 8).PadRight(8, Space(1))
                pstrctPackCp.Shift = Mid(strYYYYMMDDS, 9, 1).PadRight(1, Space(1))
                pstrctPackCp.Line = RTrim(strLine).PadRight(2, Space(1))
                pstrctPackCp.OffDate = RTrim(strOffDate).PadRight(4, Space(1))
                pstrctPackCp.OffTime = RTrim(strOffTime).PadRight(4, Space(1))

            End If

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
            strVal(0) = Replace(gstrctCALNOREX.strCenterCode, "'", "''")
            strVal(1) = Replace(gstrctCALNOREX.strSectionID, "'", "''")
            strVal(2) = Replace(gstrctCALNOREX.strSection, "'", "''")


            Dim qClsry As String = ""

            qClsry = strKey(0) & " = '" & strVal(0) & "'"
            qClsry = qClsry & " and " & strKey(1) & " = '" & strVal(1) & "'"
            qClsry = qClsry & " and " & strKey(2) & " = '" & strVal(2) & "'"


            tmpStr = dbClient.Query("SELECT * FROM SECTION" & " WHERE " & qClsry)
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
                    'ロック中で同じロック状態の場合は更新しない
                    If Not (strAccsess = "L" And strAccsess = pstrLock) Then
                        '更新クエリ実行
                        qClsry = ""
                        qClsry = strKey(0) & " = '" & strVal(0) & "'"
                        qClsry = qClsry & " and " & strKey(1) & " = '" & strVal(1) & "'"
                        qClsry = qClsry & " and " & strKey(2) & " = '" & strVal(2) & "'"
                        strQuery = "UPDATE SECTION SET Access='" & Replace(pstrLock, "'", "''") & "' WHERE " & qClsry
                        affected_rows = dbClient.Execute(strQuery)
                        ' The WHERE clause covers every row with this section key, so one
                        ' successful update sets all of them and the loop stops. Zero affected
                        ' rows returns False.
                        If (affected_rows <> 0) Then
                            Exit Do
                        Else
                            '更新データがなかったため処理を抜ける。
                            Exit Function
                        End If
                    End If
                    intCnt = intCnt + 1
                Loop Until intCnt = tmpStr.Count
            Else
                ' If no SECTION row exists for the section, the function returns False without
                ' writing anything.
                Exit Function
            End If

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

            Dim qClsry As String = ""

            qClsry = strKey(0) & " = '" & strVal(0) & "'"
            qClsry = qClsry & " and " & strKey(1) & " = '" & strVal(1) & "'"
            qClsry = qClsry & " and " & strKey(2) & " = '" & strVal(2) & "'"

            ' The unlock writes Access='F' to PLAN rows matching the section key. Zero matched
            ' rows counts as failure and returns False.
            strQuery = "UPDATE PLAN SET Access='F' WHERE " & qClsry
            affected_rows = dbClient.Execute(strQuery)
            If (affected_rows = 0) Then
                Exit Function
            End If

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

            Dim qClsry As String = ""

            qClsry = strKey(0) & " = '" & strVal(0) & "'"
            qClsry = qClsry & " and " & strKey(1) & " = '" & strVal(1) & "'"
            qClsry = qClsry & " and " & strKey(2) & " = '" & strVal(2) & "'"


            tmpStr = dbClient.Query("SELECT * FROM SECTION" & " WHERE " & qClsry)
            ' tmpStrLoc1 refers to the same list as tmpStr, so fSearchSection2 sees these SECTION
            ' rows. A later query that reassigns tmpStr does not change tmpStrLoc1.
            tmpStrLoc1 = tmpStr
            Dim dicStr = New Dictionary(Of String, String)
            Dim strAccsess As String = ""
            Dim intCnt As Integer = 0
            If (tmpStr.Count > 0) Then
                Do
                    dicStr = tmpStr(intCnt)
                    Dim strVal1 As String = Nothing
                    If dicStr.TryGetValue(strKey(0), strVal1) Then
                        strAccsess = RTrim(strVal1)
                    End If
                    ' Only locking reads the section into the structures. Unlocking leaves them as
                    ' they were passed in.
                    If pstrLock = "L" Then  'LOC1名称を取得
                        intRtn = fSearchSection2(pstrctHinmei, pstrctTrans, pstrctPlan, pstrctPackCP, "LOC1")
                        If intRtn < 1 Then
                            Exit Function
                        End If
                    End If

                    'ロック中で同じロック状態の場合は更新しない
                    If Not (strAccsess = "L" And strAccsess = pstrLock) Then
                        '更新クエリ実行
                        qClsry = ""
                        qClsry = strKey(0) & " = '" & strVal(0) & "'"
                        qClsry = qClsry & " and " & strKey(1) & " = '" & strVal(1) & "'"
                        qClsry = qClsry & " and " & strKey(2) & " = '" & strVal(2) & "'"
                        ' Access and HtNo are written in one update, with HtNo taken from
                        ' gstrctKDHT.strHdNo.
                        affected_rows = dbClient.Execute("UPDATE SECTION" & " SET Access='" & Replace(pstrLock, "'", "''") & "' , HtNo='" & Replace(gstrctKDHT.strHdNo, "'", "''") & "'" & " WHERE " & qClsry)
                        If (affected_rows <> 0) Then


                            ' The function waits one second after each updated row and leaves the
                            ' loop only after the last row. N matching rows therefore take at
                            ' least N seconds.
                            Thread.Sleep(1000)
                            intCnt = intCnt + 1
                            If tmpStr.Count = intCnt Then
                                Exit Do
                            End If

                        Else
                            '更新データがなかったため処理を抜ける。
                            Exit Function
                        End If
                    End If
                Loop
            Else
                Exit Function
            End If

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

            Do
                'パレットキーセット検索
                intRtn = fSearchData2(strctHinmei, strctTrans, strctPlan)
                Select Case intRtn
                    Case Is <> 1
                        'キーセット検索で使用を行なった場合
                        '検索状態を確認して正常な場合、データクリアするルーチン
                        '検索終了をセット
                        If Not (fUnLockSection()) Then
                            GoTo ExitProc
                        End If
                        ' A key-set search result of 6 is reported as -3. Any other result except
                        ' 1 keeps -1.
                        Select Case intRtn
                            Case Is = 6
                                fMakePackCP = -3
                            Case Else
                        End Select
                        GoTo ExitProc
                    Case Else

                        Dim intRtn1 As Integer
                        ' A -1 from the pack search releases the lock here, but the cycle still
                        ' continues below.
                        If fSearchData3() = -1 Then         'pack検索
                            If Not (fUnLockSection()) Then
                                GoTo ExitProc
                            End If
                        End If

                End Select
                If gstrctKDHT.bLinkFlag Then
                    If intRtn = 1 Then
                        gstrctKDPL.strSectionID = "?"
                        gstrctKDPL.strSection = "????????"
                        Do
                            ' For fSearchPlan, 0 builds a pack, 1 searches again with no other
                            ' action, 3 ends the loop, and any other value ends it with -6.
                            intRtnPlan = fSearchPlan(strctPlan2, 0)
                            Select Case intRtnPlan
                                Case 0    'パック作成
                                    Dim intSetPlan As Integer = -1
                                    Try
                                        ' The plan is marked before the pack record is built. A -1
                                        ' here leaves before fMakePackAP runs, so no reset runs
                                        ' and fMakePackCP stays -1.
                                        intSetPlan = fSetPlan("1", "", 1)
                                        If intSetPlan = -1 Then
                                            GoTo ExitProc
                                        End If
                                    Catch ex As Exception
                                        intSetPlan = -1
                                        Throw ex
                                    End Try

                                    Dim intRtn3 As Integer = -1
                                    Try
                                        intRtn3 = fMakePackAP(strctPlan2, False)
                                        If intRtn3 <> 1 Then
                                            GoTo ExitProc
                                        End If

                                    Catch ex As Exception
                                        intRtn3 = -1
                                        Throw ex
                                    Finally
                                        ' Finally runs on every exit from this Try, including the
                                        ' GoTo ExitProc above and an exception from fMakePackAP.
                                        ' So any result other than 1 maps to -6 or -5, and the
                                        ' plan is reset with fSetPlan("0", "", -1) before the
                                        ' function leaves.
                                        Select Case intRtn3
                                            Case 1
                                            Case -1, 0
                                                fMakePackCP = -6    'パック作成エラー
                                            Case -2
                                                fMakePackCP = -5
                                            Case Else
                                        End Select
                                        If intRtn3 <> 1 Then
                                            Dim intSetPlan2 As Integer = -1
                                            Try
                                                ' The result of this reset is not used, so
                                                ' fMakePackCP keeps the -5 or -6 set just above.
                                                intSetPlan2 = fSetPlan("0", "", -1)
                                            Catch ex As Exception
                                                intSetPlan2 = -1
                                                Throw ex
                                            End Try
                                        End If
                                    End Try
                                Case 1
                                Case 3    '終了
                                    Exit Do
                                Case Else
                                    fMakePackCP = -6    'パック作成エラー
                                    Exit Do
                            End Select
                        Loop
                    End If
                End If
            Loop While (intRtn = 0)
            ' If the final unlock fails, the function returns the value held so far, which is -1
            ' unless pack building already set -5 or -6.
            If Not (fUnLockSection()) Then    '検索終了をセット
                GoTo ExitProc
            End If

            ' -5 and -6 come from pack building and must survive here. Otherwise the result
            ' becomes the last key-set search result, which is 1 on the normal path. -3 never
            ' reaches here because that path leaves through ExitProc.
            If fMakePackCP <> -5 And fMakePackCP <> -6 Then
                fMakePackCP = intRtn
            End If

        Catch ex As Exception
            sErrLog(gAppName, "fMakePackCP", ex.ToString)
        End Try


ExitProc:

    End Function
#End Region

End Module

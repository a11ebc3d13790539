''' <summary>
''' Handles carton label scans on a scanner form. Each scan from BtScan2 goes through
''' btScanLib_OnScan to fProcInput, and the status that fProcInput leaves in mint5010status decides
''' whether the form closes, returns to the menu, shuts down or shows an error. For an item label,
''' fProcInput reads the matching PACKCP plan rows into tmpStr_PKCP1 and sets mintRow before each
''' call to fSearchStock2, fSearchPartM or InsertPackPlanRows; those helpers, and fResetStock2 and
''' SetPackPlanLocation under fSearchStock2, read that plan row through mintRow. fResetStock2 and
''' fSearchStock3 reserve stock by moving a STOCK row from ZaikoStatus 3 to 5; the plan row then
''' gets the reserved location, or new PACKCP rows are inserted for each reserved stock row. tmpStr
''' is replaced by every query, so plan rows must be read through tmpStr_PKCP1, and mstrCartonType
''' must already be set by a successful fSearchStock2 before InsertPackPlanRows uses it.
''' </summary>
Public Class CartonScanForm
    ''' <summary>
    ''' Scanner object obtained in frm5010_Activated. Its OnScan event is the only way labels reach
    ''' this form, and each of the five Me.Close calls in this class is preceded by RemoveHandler
    ''' and Disable on it.
    ''' </summary>
    Private btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Set once the OnScan handler is attached, so later Activated events do not attach it again;
    ''' with two attachments, each scan would run btScanLib_OnScan twice and process the same label
    ''' twice.
    ''' </summary>
    Private scanHandler As Boolean = False

    ''' <summary>
    ''' Outcome codes that fProcInput stores in mint5010status; btScanLib_OnScan selects on them
    ''' after a successful return to decide what follows a scan.
    ''' </summary>
    Enum M5010_STATUS
        INIT = 0        ' * 初期化
        MENUBACK        ' * メニューへ戻る
        SHUTDOWN        ' * システム終了
        NOTI            ' * 中味・Ｚ事前検品
        COMPLETED       ' * タスク完了
        NOTEXIST        ' * 該当データ無し
        DONE            ' * タスク正常終了
        DONE2           ' * タスク正常終了(Z事前処理)
    End Enum

    ''' <summary>
    ''' Result of the most recent query. fProcInput, fResetStock2 and fSearchStock3 each assign a
    ''' new list to it, so after any stock lookup it no longer holds plan rows.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    ''' <summary>
    ''' PACKCP plan rows for the scanned item code, kept apart from tmpStr so that stock queries do
    ''' not replace them; the reservation helpers read the row at mintRow from this list.
    ''' </summary>
    Public tmpStr_PKCP1 As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Holds an M5010_STATUS value. fProcInput sets it on every path that returns 0, which is the
    ''' only case in which btScanLib_OnScan reads it.
    ''' </summary>
    Public mint5010status As Integer
    ''' <summary>
    ''' Carton type returned by fSearchPackPlan2 during the last successful fSearchStock2;
    ''' InsertPackPlanRows copies it into every stock key it builds, so it depends on the first pass
    ''' of fProcInput having run.
    ''' </summary>
    Private mstrCartonType As String
    ''' <summary>
    ''' fProcInput sets it to the loop index before calling any helper, so a change to either loop
    ''' must keep it pointing at the row being processed.
    ''' </summary>
    Private mintRow As Integer              ' the row of tmpStr_PKCP1 being reserved

    Private Sub frm5010_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F2 ends the task. gintStatus is set to G_STATUS_END after the scanner is released; F1 is
        ' accepted but does nothing.
        Select Case e.KeyCode.ToString
            Case "F1"
            Case "F2"
                ' Detaching the handler and disabling the scanner before Close keeps a scan that
                ' arrives during closing from reaching btScanLib_OnScan.
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = G_STATUS_END
                Me.Close()
                Exit Sub
        End Select
    End Sub
    ' *************************************************************
    '    機能  : フォームロード時の初期表示を定義する
    ' *************************************************************
    Private Sub frm5010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A primary screen 240 pixels wide has VGAtoQVGA applied to the form before anything is
        ' shown.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            VGAtoQVGA(Me)
        End If
        ' An exception from the initial display or from sMain is caught here and discarded, and
        ' the form still opens.
        Try
            ' INIT stays in place until the first scan that fProcInput processes successfully.
            mint5010status = M5010_STATUS.INIT

            Call sDisp5010()
            Call sMain()
        Catch ex As Exception
        End Try

    End Sub
    ' ** 画面表示初期処理 **
    Private Sub sDisp5010()

        ' The result labels are blanked before the user name from gstrctKDHT is shown, so nothing
        ' from an earlier task remains visible.
        Call sClrAll()

        wfName.Text = gstrctKDHT.strUserName
    End Sub
    ' *************************************************************
    '    機能  : コード入力を判断する。
    '      引数:  result：入力データ
    ' *************************************************************
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strCode As String
        Dim intRet As Integer

        strCode = result

        ' A code that fCheckCode rejects gets the NG beep and message E5E15 and never reaches
        ' fProcInput, so no database work is done for it.
        If fCheckCode(strCode) = False Then
            Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
            Call fFnc_WrpMsg("E", G_CONST_MID_E5E15, "ND", 1)
            Exit Sub
        End If

        ' * コード入力を受入データとする
        intRet = fProcInput(RTrim(strCode))

        ' 0 means fProcInput finished and set mint5010status. The only other value it returns is
        ' -1, for a failed helper or an exception; the DB Error box is then shown and the form
        ' stays open for the next scan.
        If (intRet = 0) Then
            Select Case mint5010status
                ' Each closing case first detaches and disables the scanner, then records in
                ' gintStatus how the form ended: 2 for INIT, 1 for the menu command, G_STATUS_END
                ' for shutdown and 3 for a completed task.
                Case M5010_STATUS.INIT
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = 2
                    Me.Close()
                Case M5010_STATUS.MENUBACK ' * メニューへ戻る
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = 1
                    Me.Close()
                Case M5010_STATUS.SHUTDOWN ' * シャットダウン
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    ' sFinishApp is called before gintStatus is set and before the form closes.
                    sFinishApp()
                    gintStatus = G_STATUS_END
                    Me.Close()
                Case M5010_STATUS.NOTI ' * 中味・Ｚ事前検品
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX5E15", "J******", strCode)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E5E15, "ND", 1)
                ' No PickFlag 0 plan row was handled for this label, or the second plan query
                ' returned no rows; the form stays open.
                Case M5010_STATUS.NOTEXIST ' * ラベルに該当する梱包データ無し
                    Call sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E5E20, "ND", 1)
                ' Set when at least one PickFlag 0 plan row was handled and the second pass ended
                ' normally. The form closes with gintStatus 3 even if fUpdateHTCTRL failed,
                ' because fProcInput shows the DB Error box itself and still returns 0.
                Case M5010_STATUS.DONE ' * タスク完了(正常)
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    gintStatus = 3
                    Me.Close()

                Case M5010_STATUS.COMPLETED ' * タスク完了(正常)
            End Select
        Else
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub
    ' *************************************************************
    '    機能  : 5000メインルーチン
    ' *************************************************************
    Sub sMain()
    End Sub
    ' *************************************************************
    '    機能  : 入力されたラベルを解析しデータベースを更新する。
    '      引数:  pstrInput:入力データ
    '      戻値:  0:成功、-1:失敗
    ' *************************************************************
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' -1 is set first, so every Exit Function that does not set 0 beforehand, including the
        ' one in the catch, reports failure to btScanLib_OnScan.
        fProcInput = -1

        Try
            Dim strKey(2) As String       ' * キー
            Dim strOpe(2) As String       ' * 操作
            Dim intRtn As Integer
            Dim strZFrag As String
            Dim strCenterCode As String
            Dim strBhk As String
            Dim strItemCode As String
            Dim strItemInCode As String
            Dim strItemMCode As String
            Dim strPartMCode As String = Nothing
            Dim strProductDate As String
            Dim strKey2 As String
            Dim DoneF As Boolean
            Dim PartF As Integer
            Dim strPickFlag As String
            Dim strNewTruck As String
            Dim strItemInCodeDisp As String
            Dim strBunkatuJ As String
            Dim strInputItemInCode As String
            Dim strPartNoDisp As String
            Dim strStockLctn1 As String
            Dim intCount As Integer

            ' Any exception raised in this block is logged under the name fProcInput, and the
            ' function returns -1.
            Try

                ' * ファンクション作成
                If (pstrInput = "OCMENUBACK") Then
                    ' * メニューへ戻る
                    mint5010status = M5010_STATUS.MENUBACK
                    fProcInput = 0

                    Exit Function
                ElseIf (pstrInput = "OCSHUTDOWN") Then
                    ' * システム終了
                    mint5010status = M5010_STATUS.SHUTDOWN
                    fProcInput = 0

                    Exit Function
                ElseIf (pstrInput.StartsWith("I") OrElse pstrInput.StartsWith("N")) Then

                    If pstrInput.Length <> 26 Then
                        mint5010status = M5010_STATUS.NOTI
                        fProcInput = 0

                        Exit Function
                    End If

                    ' The prefix selects how fSearchStock2 builds its plan key. "C" (from I) takes
                    ' the carton number from characters 21-25 of ItemGr, and "B" (from N) uses
                    ' "00000".
                    If pstrInput.StartsWith("I") Then
                        strZFrag = "C"
                    Else
                        strZFrag = "B"

                    End If

                    ' Display and reservation globals are reset before the plan is read, so values
                    ' from a previous label do not carry over. gastrctPPDispPart gets five
                    ' elements, 0 to 4, of which the loop fills at most the first three.
                    gstrctCALNOREX.initialize()
                    gstrctPPDisp.initialize()
                    gstrctPPDisp.intNumOfScanned = 0
                    gastrctPPDispPart = Nothing
                    ReDim gastrctPPDispPart(4)

                    PartF = 0
                    DoneF = False
                    ' * Key
                    strKey(0) = "ItemCode"
                    strKey(1) = "ItemInCode"
                    strKey(2) = "PlanSerial"

                    ' * Ope
                    strOpe(0) = RTrim(Mid(pstrInput, 2, 25))
                    strOpe(1) = Space(30)
                    strOpe(2) = Space(6)

                    ' * 検索文字列を作成する
                    strKey2 = ""

                    ' fSqlText doubles any single quote in each value before the value is placed
                    ' between quotes in the WHERE clause.
                    strKey2 = strKey(0) & " = '" & fSqlText(strOpe(0)) & "'"
                    strKey2 = strKey2 & " and " & strKey(1) & " = '" & fSqlText(strOpe(1)) & "'"
                    strKey2 = strKey2 & " and " & strKey(2) & " = '" & fSqlText(strOpe(2)) & "'"

                    tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " + strKey2)


                    ' tmpStr_PKCP1 takes the same list object that tmpStr refers to now; later
                    ' queries assign a new list to tmpStr and leave this one in place.
                    tmpStr_PKCP1 = tmpStr


                    Dim dic As Dictionary(Of String, String) = New Dictionary(Of String, String)


                    ' These variables are declared outside the loop and cleared only here, so a
                    ' column missing from one row leaves the previous row's value in place.
                    strProductDate = ""
                    strItemMCode = ""
                    strItemCode = ""
                    strInputItemInCode = ""
                    strPickFlag = ""
                    strBhk = ""
                    strCenterCode = ""
                    strNewTruck = ""
                    strItemInCodeDisp = ""
                    strPartNoDisp = ""
                    strItemInCode = ""
                    strBunkatuJ = ""


                    intCount = 0
                    ' With no plan rows the first pass is skipped, DoneF stays False and nothing
                    ' is reserved.
                    If tmpStr.Count > 0 Then
                        ' Plan rows are walked in query order. The loop stops after the last row
                        ' or at the first row whose ItemCode differs from the label code, and
                        ' mintRow is set to the row index before any helper runs.
                        Do
                            dic = tmpStr_PKCP1.Item(intCount)
                            mintRow = intCount
                            Dim vAns As String = Nothing

                            ' strProductDate holds the ItemGr column, strInputItemInCode holds
                            ' Line, strItemInCodeDisp holds Section, strPartNoDisp holds
                            ' ItemInCodeDisp and strNewTruck holds SectionID.
                            If dic.TryGetValue("ItemGr", vAns) Then
                                strProductDate = vAns
                            End If

                            If dic.TryGetValue("ItemMCode", vAns) Then
                                strItemMCode = vAns
                            End If

                            If dic.TryGetValue("ItemCode", vAns) Then
                                strItemCode = vAns
                            End If

                            If dic.TryGetValue("Line", vAns) Then
                                strInputItemInCode = vAns
                            End If

                            If dic.TryGetValue("PickFlag", vAns) Then
                                strPickFlag = vAns
                            End If

                            If dic.TryGetValue("Bhk", vAns) Then
                                strBhk = vAns         '全棚区分
                            End If

                            If dic.TryGetValue("CenterCode", vAns) Then
                                strCenterCode = vAns         'プラントコード
                            End If

                            If dic.TryGetValue("SectionID", vAns) Then
                                strNewTruck = vAns
                            End If
                            If dic.TryGetValue("Section", vAns) Then
                                strItemInCodeDisp = vAns
                            End If
                            If dic.TryGetValue("ItemInCodeDisp", vAns) Then
                                strPartNoDisp = vAns
                            End If

                            If dic.TryGetValue("ItemInCode", vAns) Then
                                strItemInCode = vAns
                            End If

                            If dic.TryGetValue("BunkatuJ", vAns) Then
                                strBunkatuJ = vAns
                            End If

                            ' The trimmed ItemCode is compared again with the label code; a row
                            ' that differs ends the loop, and later rows are not read.
                            If strOpe(0) = RTrim(strItemCode) Then
                                ' * 梱包計画が存在する
                                gstrctCALNOREX.strItemGr = RTrim(strProductDate)
                                ' MSC, PNT and TRM shown on screen are characters 1-7, 8-10 and
                                ' 11-13 of ItemGr, all inside the 13-character ALRATRA.
                                gstrctPPDisp.strAlratra = Mid(RTrim(strProductDate), 1, 13)
                                ' With an ItemGr of "AAAAAAABBBCCCDDDDDDDEEEEEFFFFF", ALRATRA is
                                ' the first 13 characters, CaseNo is "DDDDDDD", CrtnFrom is
                                ' "EEEEE" and CrtnTo is "FFFFF". Mid returns an empty string for
                                ' any part that starts beyond a shorter value.
                                gstrctPPDisp.strCaseNo = Mid(RTrim(strProductDate), 14, 7)
                                gstrctPPDisp.strCrtnFrom = Mid(RTrim(strProductDate), 21, 5)
                                gstrctPPDisp.strCrtnTo = Mid(RTrim(strProductDate), 26, 5)
                                gstrctPPDisp.strCrtnType = RTrim(strItemMCode)


                                gstrctPPDisp.strItemCode = RTrim(strItemCode)
                                gstrctPPDisp.strMsc = Mid(RTrim(strProductDate), 1, 7)
                                gstrctPPDisp.strPNT = Mid(RTrim(strProductDate), 8, 3)
                                gstrctPPDisp.strTRM = Mid(RTrim(strProductDate), 11, 3)

                                gstrctPPDisp.strCrtnType = RTrim(strItemMCode)
                                gstrctPPDisp.strLine = RTrim(strInputItemInCode)

                                ' Select Case "0" with Case RTrim(strPickFlag) runs the block only
                                ' when the trimmed PickFlag is "0". A row with any other flag
                                ' still updates the display fields above and is counted past.
                                Select Case "0"
                                    Case RTrim(strPickFlag)
                                        ' DoneF records that at least one PickFlag 0 row was
                                        ' handled; at OK_EXIT it decides between DONE and
                                        ' NOTEXIST.
                                        DoneF = True
                                        gstrctCALNOREX.strBhk = RTrim(strBhk)
                                        gstrctCALNOREX.strCenterCode = RTrim(strCenterCode)
                                        gstrctCALNOREX.strItemGr = RTrim(strProductDate)
                                        gstrctPPDisp.strCrtnFrom = Mid(RTrim(strProductDate), 21, 5)
                                        gstrctPPDisp.strCrtnTo = Mid(RTrim(strProductDate), 26, 5)
                                        ' The carton number comes from characters 21-25 of the
                                        ' plan's ItemCode, not from ItemGr. SetPackPlanLocation
                                        ' and InsertPackPlanRows build their display keys from the
                                        ' same five characters.
                                        gstrctPPDisp.strCrtnNo = Mid(RTrim(strItemCode), 21, 5)
                                        gstrctPPDisp.intNumOfPkg += 1
                                        ' fSearchStock2 reads the plan row through mintRow,
                                        ' reserves stock and writes the location back. A result of
                                        ' -1 ends the whole scan with fProcInput still -1.
                                        intRtn = fSearchStock2("PKCP1", strZFrag)
                                        If intRtn = -1 Then
                                            Exit Function
                                        End If

                                        ' Only the first three parts are shown, but PartF keeps
                                        ' counting past them. CL is characters 11-12 and Z is
                                        ' character 13 of ItemInCode, and the part number shown is
                                        ' cut to 12 characters.
                                        If PartF < 3 Then
                                            gastrctPPDispPart(PartF).strPartNoDisp = Mid(RTrim(strPartNoDisp), 1, 12)
                                            gastrctPPDispPart(PartF).strCL = Mid(RTrim(strItemInCode), 11, 2)
                                            gastrctPPDispPart(PartF).strZ = Mid(RTrim(strItemInCode), 13, 1)

                                            gastrctPPDispPart(PartF).strPackQty = RTrim(strBunkatuJ)
                                        End If
                                        PartF = PartF + 1


                                End Select

                                ' intCount advances for every matching row, whatever its PickFlag;
                                ' the Loop While test then ends the loop after the last row.
                                intCount = intCount + 1
                            Else
                                Exit Do
                            End If
                        Loop While tmpStr_PKCP1.Count <> intCount
                    End If


                    ' * Key
                    strKey(0) = "ItemCode"
                    strKey(1) = "ItemInCode"
                    strKey(2) = "PlanSerial"

                    ' * Ope
                    strOpe(0) = RTrim(Mid(pstrInput, 2, 25))
                    strOpe(1) = Space(30)
                    strOpe(2) = Space(6)

                    ' * 検索文字列を作成する
                    strKey2 = ""

                    strKey2 = strKey(0) & " = '" & fSqlText(strOpe(0)) & "'"
                    strKey2 = strKey2 & " and " & strKey(1) & " = '" & fSqlText(strOpe(1)) & "'"
                    strKey2 = strKey2 & " and " & strKey(2) & " = '" & fSqlText(strOpe(2)) & "'"

                    ' tmpStr now holds STOCK rows from the first pass, so the plan rows are read
                    ' again and kept in tmpStr_PKCP1, which InsertPackPlanRows reads at mintRow.
                    tmpStr = dbClient.Query("SELECT * FROM PACKCP WHERE " + strKey2)
                    tmpStr_PKCP1 = tmpStr


                    dic = New Dictionary(Of String, String)


                    ' Only four columns are read in this pass. As before, a column missing from a
                    ' row keeps the previous row's value.
                    strItemCode = ""
                    strPickFlag = ""
                    strStockLctn1 = ""    '在庫ロケーション1
                    strItemInCode = ""


                    ' If this query returns no rows, the loop is skipped and control falls through
                    ' to the NOTEXIST result instead of OK_EXIT.
                    intCount = 0
                    If tmpStr.Count > 0 Then
                        Do
                            dic = tmpStr_PKCP1.Item(intCount)
                            mintRow = intCount
                            Dim vAns As String = Nothing

                            If dic.TryGetValue("ItemCode", vAns) Then
                                strItemCode = vAns
                            End If

                            If dic.TryGetValue("PickFlag", vAns) Then
                                strPickFlag = vAns
                            End If

                            If dic.TryGetValue("StockLctn", vAns) Then
                                strStockLctn1 = vAns         '在庫ロケーション1
                            End If

                            If dic.TryGetValue("ItemInCode", vAns) Then
                                strItemInCode = vAns
                            End If

                            ' As in the first pass, the first row whose ItemCode differs ends the
                            ' pass, here by jumping to OK_EXIT.
                            If strOpe(0) = RTrim(strItemCode) Then
                                ' * 梱包計画が存在する
                                Select Case "1"
                                    ' Only PickFlag "1" rows with a real stock location are
                                    ' checked for a movement code; rows with the no-stock location
                                    ' or another flag are skipped.
                                    Case RTrim(strPickFlag)
                                        If strStockLctn1 <> "?????" Then
                                            '移動コードの取得
                                            If fSearchPartM(gstrctCALNOREX.strBhk, RTrim(strItemInCode), strPartMCode) = -1 Then
                                                Exit Function
                                            End If

                                            ' fSearchPartM receives the Bhk of the last PickFlag 0
                                            ' row handled in the first pass and returns its code
                                            ' through strPartMCode. Only "D" leads to
                                            ' InsertPackPlanRows for this row.
                                            If strPartMCode = "D" Then
                                                '新しいロケがある
                                                Select Case InsertPackPlanRows("PKCP1")
                                                    ' 0 means no stock could be reserved for the row.
                                                    ' That single plan row (intCount equals mintRow
                                                    ' here) is handed to fNotPackForDelv through
                                                    ' modPublic015.tmpStr_KEYCP1, and a non-zero result
                                                    ' ends the scan with -1. A result of 1 needs no
                                                    ' further step.
                                                    Case 0
                                                        '在庫には有ったが移動作業が未完了
                                                        modPublic015.tmpStr_KEYCP1 = tmpStr_PKCP1.GetRange(intCount, 1)
                                                        If fNotPackForDelv("PKCP1") <> 0 Then
                                                            Exit Function
                                                        End If
                                                    ' -1 from InsertPackPlanRows ends the scan, and
                                                    ' fProcInput returns -1.
                                                    Case -1
                                                        Exit Function
                                                End Select

                                            End If
                                        End If


                                End Select

                                intCount = intCount + 1
                            Else
                                GoTo OK_EXIT
                            End If
                            ' After the last row the pass also ends at OK_EXIT; apart from the
                            ' failure exits, the loop has no other way out.
                            If tmpStr_PKCP1.Count = intCount Then
                                GoTo OK_EXIT
                            End If
                        Loop

                    End If

                    If PartF = -1 Then
                        Exit Function
                    End If


                    ' Reached only when the second query returns no rows. The status is NOTEXIST
                    ' even when DoneF is True, and fUpdateHTCTRL is not called.
                    mint5010status = M5010_STATUS.NOTEXIST
                    fProcInput = 0

                    Exit Function

                Else
                    mint5010status = M5010_STATUS.NOTI
                    fProcInput = 0

                    Exit Function
                End If
' Only the GoTo jumps in the second loop reach this label, so it runs after both passes have
' processed all their rows.
OK_EXIT:
                ' * 更新処理
                If DoneF = True Then
                    mint5010status = M5010_STATUS.DONE
                    ' fUpdateHTCTRL runs once per scan, after all rows are processed. On failure
                    ' it only shows the DB Error box; the result stays 0 with DONE, so
                    ' btScanLib_OnScan still closes the form.
                    intRtn = fUpdateHTCTRL()
                    If intRtn = -1 Then
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    End If
                Else
                    ' A label whose plan rows all had a PickFlag other than "0" ends as NOTEXIST,
                    ' even if the second pass inserted new plan rows.
                    mint5010status = M5010_STATUS.NOTEXIST
                End If
                fProcInput = 0

                Exit Function
            Catch ex As Exception
                Call sErrLog(gAppName, "fProcInput", ex.ToString)
                Exit Function

            End Try
        Finally

        End Try
    End Function

    ' *************************************************************
    '    機能  : 表示をクリアする
    ' *************************************************************
    Private Sub sClrAll()
        ' Each label is set to a single space rather than an empty string; sDisp5010 calls this
        ' before the user name is shown.
        MscLabel.Text = " "   ' * 製品記号１
        MscSuffixLabel.Text = " "   ' * 製品記号２
        PntLabel.Text = " "
        TrmLabel.Text = " "
        CaseNoLabel.Text = " "
        wfCartonNo.Text = " "
        wfType.Text = " "
    End Sub
    ' *************************************************************
    '    機能  : SQL文字列の値を引用符付きで安全にする
    ' *************************************************************
    Private Function fSqlText(ByVal pstrValue As String) As String
        ' Doubling quotes lets a value like a'b be written as 'a''b' inside a SQL literal. Each
        ' WHERE clause and value in this class that is built as a string passes through this
        ' function.
        Return Replace(pstrValue, "'", "''")
    End Function
    ' *************************************************************
    '    機能  : 梱包計画から在庫を引き当てる
    ' *************************************************************
    Function fSearchStock2(ByVal pstrKey As String, _
        Optional ByVal pstrItemID As String = "C") As Integer
        ' Builds the plan key from the plan row mintRow, reserves stock through fResetStock2,
        ' then writes the location back. Returns 0 on success, including when no stock was found
        ' (-2). Returns -1 when fResetStock2 or SetPackPlanLocation fails.
        Dim intRet As Integer
        Dim strctKeyPackPlan2 As STRCT_KEY_PACKPLAN2
        fSearchStock2 = -1

        Dim dic As New Dictionary(Of String, String)

        Dim strPicsType As String = ""
        Dim strCstmID As String = ""
        Dim strCstmCode As String = ""
        Dim strCenterCode As String = ""
        Dim strProductDate As String = ""
        Dim strLine As String = ""
        Dim strItemGr As String = ""        'ALRATRA=13byte　Case-ID=7byte Carton-ID=5byte Carton-To=5byte
        Dim strShift As String = ""
        Dim strItemInID As String = ""
        Dim strItemInCode As String = ""
        Dim strPartID As String = ""

        ' With no plan rows, only the blank serial fields below are set in the key, and the lookup
        ' and reservation still run.
        If tmpStr_PKCP1.Count > 0 Then
            dic = tmpStr_PKCP1.Item(mintRow)
            Dim vAns As String = Nothing
            ' * 存在する
            If dic.TryGetValue("PicsType", vAns) Then
                strPicsType = RTrim(vAns)
            End If

            If dic.TryGetValue("Cstmid", vAns) Then
                strCstmID = RTrim(vAns)
            End If

            If dic.TryGetValue("CstmCode", vAns) Then
                strCstmCode = RTrim(vAns)
            End If

            If dic.TryGetValue("CenterCode", vAns) Then
                strCenterCode = RTrim(vAns)     'プラントコード
            End If

            If dic.TryGetValue("ProductDate", vAns) Then
                strProductDate = RTrim(vAns)
            End If

            If dic.TryGetValue("Line", vAns) Then
                strLine = RTrim(vAns)
            End If

            If dic.TryGetValue("ItemGr", vAns) Then
                strItemGr = RTrim(vAns)
            End If

            If dic.TryGetValue("Shift", vAns) Then
                strShift = RTrim(vAns)
            End If

            If dic.TryGetValue("ItemInID", vAns) Then
                strItemInID = RTrim(vAns)
            End If
            If dic.TryGetValue("ItemInCode", vAns) Then
                strItemInCode = RTrim(vAns)
            End If
            If dic.TryGetValue("PartID", vAns) Then
                strPartID = RTrim(vAns)
            End If


            ' PadRight only lengthens a value, so a value already longer than the width is kept
            ' whole. A 3-character PicsType stays 3 characters, while a 1-character PicsType
            ' becomes 2.
            strctKeyPackPlan2.PicsType = RTrim(strPicsType).PadRight(2, " ")
            strctKeyPackPlan2.CstmID = RTrim(strCstmID).PadRight(1, " ")
            strctKeyPackPlan2.CstmCode = RTrim(strCstmCode).PadRight(8, " ")
            strctKeyPackPlan2.CenterCode = RTrim(strCenterCode).PadRight(5, " ")
            ' PDATE is ProductDate padded with null characters to 7, followed by one Shift
            ' character. A ProductDate "123456" with shift "1" becomes "123456", one vbNullChar,
            ' then "1".
            strctKeyPackPlan2.PDATE = RTrim(strProductDate).PadRight(7, vbNullChar) & _
                                            RTrim(strShift).PadRight(1, " ")
            strctKeyPackPlan2.Line = RTrim(strLine).PadRight(2, " ")


            ' ItemGr layout: characters 1-13 are ALRATRA, 14-20 the case number, 21-25 carton from,
            ' and 26-30 carton to.
            Dim strItemGrWk As String = RTrim(strItemGr).PadRight(30, " ")

            strctKeyPackPlan2.Alratra = Mid(strItemGrWk, 1, 13).PadRight(13, " ")                 ' * AICコード
            strctKeyPackPlan2.CaseNo = Mid(strItemGrWk, 14, 7).PadRight(7, " ")             ' * ケースNo


            If pstrItemID = "C" Then
                strctKeyPackPlan2.CartonNo = Mid(strItemGrWk, 21, 5).PadRight(5, " ")             ' * カートンNo
            Else
                strctKeyPackPlan2.CartonNo = "00000"
            End If


            strctKeyPackPlan2.ItemID = RTrim(strItemInID).PadRight(1, " ")   '正味・Ｚ注文区分
            strctKeyPackPlan2.ItemCode = RTrim(strItemInCode).PadRight(30, " ")  '品番
            strctKeyPackPlan2.PartID = RTrim(strPartID).PadRight(1, " ") '分割フラグ

        End If

        ' The serial fields are always blank, whether or not a plan row was found.
        strctKeyPackPlan2.SerialNo = Space(6)
        strctKeyPackPlan2.TempSerial = Space(6)

        Dim sPkgType As String = Nothing
        ' Only the carton type that fSearchPackPlan2 returns through sPkgType is used afterwards;
        ' its return value is replaced by the next call.
        intRet = fSearchPackPlan2(strctKeyPackPlan2, sPkgType)
        Dim sLocation As String = Nothing
        Dim sSerial As String = Nothing
        ' fResetStock2 reserves one STOCK row for the plan row at mintRow and returns its location
        ' and serial. A result of -2 means no row matched, and the location is then "?????".
        intRet = fResetStock2(pstrKey, sLocation, sSerial, sPkgType)
        If intRet <> -1 Then
            ' bRetry is set to -1 only when a stock row was actually reserved, that is, when
            ' fResetStock2 returned 0.
            If intRet <> -2 Then
                gstrctCALNOREX.bRetry = -1
            End If

            ' SetPackPlanLocation runs for both 0 and -2. The display quantities are set even
            ' without stock, while PACKCP is updated only when a location was found.
            intRet = SetPackPlanLocation(pstrKey, sLocation, sSerial, sPkgType)
            If intRet <> -1 Then
                fSearchStock2 = 0
                ' mstrCartonType changes only when both steps succeed; InsertPackPlanRows later
                ' uses it.
                mstrCartonType = sPkgType
            End If
        End If

    End Function

    ' *************************************************************
    '    機能  : メンバーの在庫テーブルを検索する。
    ' *************************************************************
    Function fResetStock2(ByVal pstrKey As String, _
       ByRef pstrLocation As String, _
       ByRef pstrSerial As String, _
       ByVal pstrCartonType As String _
       ) As Integer
        Dim strSQL As String
        Dim sKey(12) As String
        Dim sOpe(12) As String
        Try
            ' -1 is the default result: an empty plan list, an update that changes no row, or an
            ' exception all return it. 0 means one row was reserved, and -2 means no matching
            ' stock was found.
            fResetStock2 = -1

            Dim dic As New Dictionary(Of String, String)

            Dim skey3 As String
            Dim strLocation1 As String = ""
            Dim strPackQtyP As String = ""
            Dim strPicsType As String = ""
            Dim strCstmid As String = ""
            Dim strCstmCode As String = ""
            Dim strCenterCode As String = ""
            Dim strBhk As String = ""
            Dim strItemInID As String = ""
            Dim strItemInCode As String = ""
            Dim strBunkatuJ As String = ""
            Dim strItemMcode As String = ""
            Dim vAns As String


            If tmpStr_PKCP1.Count > 0 Then
                dic = tmpStr_PKCP1.Item(mintRow)
                vAns = Nothing
                ' * 存在する
                If dic.TryGetValue("StockLctn", vAns) Then
                    strLocation1 = RTrim(vAns)
                End If

                If dic.TryGetValue("PackQtyP", vAns) Then
                    strPackQtyP = RTrim(vAns)
                End If


                If dic.TryGetValue("PicsType", vAns) Then
                    strPicsType = RTrim(vAns)
                End If

                If dic.TryGetValue("Cstmid", vAns) Then
                    strCstmid = RTrim(vAns)
                End If

                If dic.TryGetValue("CstmCode", vAns) Then
                    strCstmCode = RTrim(vAns)
                End If

                If dic.TryGetValue("CenterCode", vAns) Then
                    strCenterCode = RTrim(vAns)     'プラントコード
                End If


                If dic.TryGetValue("Bhk", vAns) Then
                    strBhk = RTrim(vAns)
                End If

                If dic.TryGetValue("ItemInID", vAns) Then
                    strItemInID = RTrim(vAns)
                End If

                If dic.TryGetValue("ItemInCode", vAns) Then
                    strItemInCode = RTrim(vAns)
                End If

                If dic.TryGetValue("BunkatuJ", vAns) Then
                    strBunkatuJ = RTrim(vAns)
                End If

                If dic.TryGetValue("ItemMCode", vAns) Then
                    strItemMcode = RTrim(vAns)
                End If

                ' Stock key for the plan row. Itemid and ItemCode are matched with the plan's
                ' ItemInID and ItemInCode, ZaikoStatus with "3", Qty with the row's BunkatuJ and
                ' CartonType with the carton type from fSearchPackPlan2. StockDate, StockTime and
                ' SerialNo are matched with 8, 4 and 6 spaces.
                sOpe(0) = RTrim(strPicsType)
                sOpe(1) = RTrim(strCstmid)
                sOpe(2) = RTrim(strCstmCode)
                sOpe(3) = RTrim(strCenterCode)
                sOpe(4) = RTrim(strBhk)
                sOpe(5) = RTrim(strItemInID)
                sOpe(6) = RTrim(strItemInCode)
                sOpe(7) = "3"
                sOpe(8) = RTrim(strBunkatuJ)
                sOpe(9) = RTrim(pstrCartonType)
                sOpe(10) = Space(8)
                sOpe(11) = Space(4)
                sOpe(12) = Space(6)

                ' The displayed carton type is set before the search, so it changes even when no
                ' stock is found.
                gstrctPPDisp.strCrtnType = RTrim(pstrCartonType)

                sKey(0) = "PicsType"
                sKey(1) = "Cstmid"
                sKey(2) = "CstmCode"
                sKey(3) = "CenterCode"
                sKey(4) = "Bhk"
                sKey(5) = "Itemid"
                sKey(6) = "ItemCode"
                sKey(7) = "ZaikoStatus"
                sKey(8) = "Qty"
                sKey(9) = "CartonType"
                sKey(10) = "StockDate"
                sKey(11) = "StockTime"
                sKey(12) = "SerialNo"



                skey3 = ""
                skey3 = sKey(0) & " = '" & fSqlText(sOpe(0)) & "'"
                skey3 = skey3 & " and " & sKey(1) & " = '" & fSqlText(sOpe(1)) & "'"
                skey3 = skey3 & " and " & sKey(2) & " = '" & fSqlText(sOpe(2)) & "'"
                skey3 = skey3 & " and " & sKey(3) & " = '" & fSqlText(sOpe(3)) & "'"
                skey3 = skey3 & " and " & sKey(4) & " = '" & fSqlText(sOpe(4)) & "'"
                skey3 = skey3 & " and " & sKey(5) & " = '" & fSqlText(sOpe(5)) & "'"
                skey3 = skey3 & " and " & sKey(6) & " = '" & fSqlText(sOpe(6)) & "'"
                skey3 = skey3 & " and " & sKey(7) & " = '" & fSqlText(sOpe(7)) & "'"
                skey3 = skey3 & " and " & sKey(8) & " = '" & fSqlText(sOpe(8)) & "'"
                skey3 = skey3 & " and " & sKey(9) & " = '" & fSqlText(sOpe(9)) & "'"
                skey3 = skey3 & " and " & sKey(10) & " = '" & fSqlText(sOpe(10)) & "'"
                skey3 = skey3 & " and " & sKey(11) & " = '" & fSqlText(sOpe(11)) & "'"
                skey3 = skey3 & " and " & sKey(12) & " = '" & fSqlText(sOpe(12)) & "'"


                ' This replaces tmpStr; the plan rows stay reachable only through tmpStr_PKCP1.
                tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " + skey3)


                dic = New Dictionary(Of String, String)

                Dim strItemid As String
                Dim strItemCode As String
                Dim strZaikoStatus As String
                Dim strQty As String
                Dim strCartonType As String
                Dim sDate As String
                Dim sTime As String
                Dim sSerialNo As String
                Dim sLocation As String
                Dim strNewLocation As String
                Dim strNewSerial As String
                Dim iCount As Integer

                strPicsType = ""
                strCstmid = ""
                strCstmCode = ""
                strCenterCode = ""
                strBhk = ""
                strItemid = ""
                strItemCode = ""
                strZaikoStatus = ""
                strQty = ""
                strCartonType = ""
                sDate = ""
                sTime = ""
                sSerialNo = ""
                sLocation = ""

                iCount = 0
                ' Only the first returned row is examined. With several matches, the other rows
                ' stay at status 3 for later searches.
                If tmpStr.Count > 0 Then
                    dic = tmpStr.Item(iCount)
                    vAns = Nothing


                    If dic.TryGetValue("PicsType", vAns) Then
                        strPicsType = RTrim(vAns)
                    End If

                    If dic.TryGetValue("Cstmid", vAns) Then
                        strCstmid = RTrim(vAns)
                    End If

                    If dic.TryGetValue("CstmCode", vAns) Then
                        strCstmCode = RTrim(vAns)
                    End If

                    If dic.TryGetValue("CenterCode", vAns) Then
                        strCenterCode = RTrim(vAns)     'プラントコード
                    End If

                    If dic.TryGetValue("Bhk", vAns) Then
                        strBhk = RTrim(vAns)
                    End If

                    If dic.TryGetValue("Itemid", vAns) Then
                        strItemid = RTrim(vAns)
                    End If

                    If dic.TryGetValue("ItemCode", vAns) Then
                        strItemCode = RTrim(vAns)
                    End If

                    If dic.TryGetValue("ZaikoStatus", vAns) Then
                        strZaikoStatus = RTrim(vAns)
                    End If

                    If dic.TryGetValue("Qty", vAns) Then
                        strQty = RTrim(vAns)
                    End If

                    If dic.TryGetValue("CartonType", vAns) Then
                        strCartonType = RTrim(vAns)
                    End If

                    If dic.TryGetValue("StockDate", vAns) Then
                        sDate = RTrim(vAns)
                    End If

                    If dic.TryGetValue("StockTime", vAns) Then
                        sTime = RTrim(vAns)
                    End If

                    If dic.TryGetValue("SerialNo", vAns) Then
                        sSerialNo = RTrim(vAns)
                    End If

                    If dic.TryGetValue("Location", vAns) Then
                        sLocation = RTrim(vAns)
                    End If

                    If dic.TryGetValue("SerialNo", vAns) Then
                        sSerialNo = RTrim(vAns)
                    End If

                    ' The first ten key values are compared again after trimming both sides. If
                    ' any differ, control falls through to the no-stock result with -2.
                    If sOpe(0) = RTrim(strPicsType) And _
                       sOpe(1) = RTrim(strCstmid) And _
                       sOpe(2) = RTrim(strCstmCode) And _
                       sOpe(3) = RTrim(strCenterCode) And _
                       sOpe(4) = RTrim(strBhk) And _
                       sOpe(5) = RTrim(strItemid) And _
                       sOpe(6) = RTrim(strItemCode) And _
                       sOpe(7) = RTrim(strZaikoStatus) And _
                       sOpe(8) = RTrim(strQty) And _
                       sOpe(9) = RTrim(strCartonType) Then

                        sOpe(10) = RTrim(sDate)
                        sOpe(11) = RTrim(sTime)
                        sOpe(12) = RTrim(sSerialNo)

                        ' Location and serial are held here and copied to the ByRef outputs only
                        ' after the update succeeds.
                        strNewLocation = RTrim(sLocation)
                        strNewSerial = RTrim(sSerialNo)


                        ' Moving the row from status 3 to 5 is the reservation. Neither this
                        ' search nor fSearchStock3 will return it again. The key now holds the
                        ' found row's date, time and serial, so only that row is reserved.
                        skey3 = sKey(0) & " = @p0"
                        ' Builds "PicsType = @p0 and Cstmid = @p1 ..." up to @p12, and sOpe is
                        ' passed to Execute in the same index order as sKey.
                        For iCount = 1 To 12
                            skey3 = skey3 & " and " & sKey(iCount) & " = @p" & iCount
                        Next
                        strSQL = "UPDATE STOCK SET ZaikoStatus='5' WHERE " & skey3
                        affected_rows = dbClient.Execute(strSQL, sOpe)
                        ' If no row was updated, the outputs are left as they were and -1 is
                        ' returned.
                        If affected_rows = 0 Then
                            Exit Function
                        End If
                        pstrLocation = strNewLocation
                        pstrSerial = strNewSerial
                        fResetStock2 = 0
                        Exit Function
                    End If
                End If
            Else
                Exit Function
            End If

            '在庫無し
            pstrLocation = "?????"
            pstrSerial = ""
            fResetStock2 = -2
        Catch ex As Exception
            Call sErrLog(gAppName, "fResetStock2", ex.ToString)
        End Try

    End Function
    ' *************************************************************
    '    機能  : 梱包計画に在庫ロケーションを設定する。
    ' *************************************************************
    Function SetPackPlanLocation(ByVal pstrKey As String, _
       ByVal pstrLocation As String, _
       ByVal pstrSerial As String, _
       ByVal pstrCaseType As String _
       ) As Integer
        Dim sKey(2) As String
        Dim sOpe(2) As String
        Dim skey3 As String

        Try
            ' -1 unless a plan row exists and, when a location is given, the PACKCP update changes
            ' at least one row.
            SetPackPlanLocation = -1

            Dim dic As New Dictionary(Of String, String)

            Dim strItemCode As String = ""
            Dim strItemInCode As String = ""
            Dim strPlanSerial As String = ""
            Dim strBunkatuJ As String = ""
            skey3 = ""
            Dim sAns As String

            '存在する
            If tmpStr_PKCP1.Count > 0 Then
                dic = tmpStr_PKCP1.Item(mintRow)
                sAns = Nothing

                If dic.TryGetValue("ItemCode", sAns) Then
                    strItemCode = RTrim(sAns)
                End If

                If dic.TryGetValue("ItemInCode", sAns) Then
                    strItemInCode = RTrim(sAns)
                End If
                If dic.TryGetValue("PlanSerial", sAns) Then
                    strPlanSerial = RTrim(sAns)
                End If
                If dic.TryGetValue("BunkatuJ", sAns) Then
                    strBunkatuJ = RTrim(sAns)
                End If

                sKey(0) = "ItemCode"
                sOpe(0) = RTrim(strItemCode)
                sKey(1) = "ItemInCode"
                sOpe(1) = RTrim(strItemInCode)
                sKey(2) = "PlanSerial"
                sOpe(2) = RTrim(strPlanSerial)
                ' With the no-stock location the plan row is left unchanged, and only the display
                ' counters below are updated.
                If pstrLocation <> "?????" Then
                    skey3 = ""
                    skey3 = sKey(0) & " = '" & fSqlText(sOpe(0)) & "'"
                    skey3 = skey3 & " and " & sKey(1) & " = '" & fSqlText(sOpe(1)) & "'"
                    skey3 = skey3 & " and " & sKey(2) & " = '" & fSqlText(sOpe(2)) & "'"


                    ' Marks the plan row picked with PickFlag '1' and stores the location, stock
                    ' serial and carton type. The row is found by the ItemCode, ItemInCode and
                    ' PlanSerial held in memory, and the in-memory row keeps its old values after
                    ' this update.
                    affected_rows = dbClient.Execute("UPDATE PACKCP SET PickFlag='1' , StockLctn='" & fSqlText(pstrLocation) & _
                        "' , PlanSerial='" & fSqlText(pstrSerial) & "' , ItemMCode='" & fSqlText(pstrCaseType) & "' WHERE " & skey3)


                    If affected_rows = 0 Then
                        Exit Function
                    End If
                End If



                ' The display key joins the carton number (characters 21-25 of ItemCode), the
                ' location ("?????" when there is no stock) and ItemInCode. CInt throws on a blank
                ' or non-numeric BunkatuJ after the PACKCP update has already been made, and the
                ' catch then returns -1.
                gstrctPPDisp.fSetQty(gstrctPPDisp.strCrtnNo & pstrLocation & sOpe(1), CInt(RTrim(strBunkatuJ)), 0)
                ' fSetPkg receives the same key and 1, once for each plan row handled here.
                gstrctPPDisp.fSetPkg(gstrctPPDisp.strCrtnNo & pstrLocation & sOpe(1), 1, 0)
                SetPackPlanLocation = 0

            End If

        Catch ex As Exception
            ' The error is logged under the name fSetPKCP2, and the result stays -1.
            Call sErrLog(gAppName, "fSetPKCP2", ex.ToString)
        End Try


    End Function
    ' *************************************************************
    '        機能  :  移動在庫分の梱包計画をデータベースに追加する
    '          引数:  pstrKey：キー
    '          戻値:  -1: エラーＮＧ
    '                  0: 在庫無し
    '                  1: 正常
    ' *************************************************************
    Function InsertPackPlanRows(ByVal pstrKey As String) As Integer
        ' Column names of the inserted PACKCP row, in insert order. sValue uses the same indexes,
        ' so both arrays must change together.
        Dim sKey(53) As String
        Dim Ans As Integer
        ' Running total of Qty over the reserved stock rows; it is compared with BunkatuJ to
        ' decide when to stop reserving.
        Dim Qty As Long = 0
        Dim iCount As Integer

        Dim intMeisaisu As Long
        Dim strPKCP2() As STRCT_KEY_STOCK = Nothing
        Dim strPKCP3 As String

        Dim strPackCP(53) As String
        Dim strstockDate As String
        Dim strstockTime As String
        Dim strSqlIns As String
        Dim sValue(53) As String
        iCount = 0

        ' Reserves moved stock rows for the plan row mintRow until their total reaches its
        ' BunkatuJ, then inserts one PACKCP row per reserved stock row. Returns 1 after all inserts.
        ' Returns 0 when stock runs out or nothing was needed. Returns -1 on a non-numeric Qty or a failed insert.
        InsertPackPlanRows = -1
        ' * 設定
        ' * キー
        sKey(0) = "HandyNo"
        sKey(1) = "PicsType"
        sKey(2) = "Cstmid"
        sKey(3) = "CstmCode"
        sKey(4) = "TrSectionId"
        sKey(5) = "TrSection"
        sKey(6) = "PickFlag"
        sKey(7) = "WKSumDate"
        sKey(8) = "ProductDate"
        sKey(9) = "Shift"
        sKey(10) = "Line"
        sKey(11) = "PackNo"
        sKey(12) = "ItemID"
        sKey(13) = "ItemGr"
        sKey(14) = "ItemCode"
        sKey(15) = "ItemMCode"
        sKey(16) = "ItemCodeDisp"
        sKey(17) = "ItemInID"
        sKey(18) = "ItemInCode"
        sKey(19) = "ItemInCodeDisp"
        sKey(20) = "PackQtyP"
        sKey(21) = "PackQtyJ"
        sKey(22) = "CaseQty"
        sKey(23) = "CenterCode"
        sKey(24) = "Bhk"
        sKey(25) = "SortLctn1"
        sKey(26) = "SortLctn2"
        sKey(27) = "SortLctn3"
        sKey(28) = "DisplayLctn"
        sKey(29) = "PairLctn"
        sKey(30) = "StockLctn"
        sKey(31) = "PlanSerial"
        sKey(32) = "SerialNo"
        sKey(33) = "TempSerial"
        sKey(34) = "ScanDate"
        sKey(35) = "ScanTime"
        sKey(36) = "UserNo"
        sKey(37) = "StartDate"
        sKey(38) = "StartTime"
        sKey(39) = "EndDate"
        sKey(40) = "EndTime"
        sKey(41) = "PartID"
        sKey(42) = "HosoYou"
        sKey(43) = "HosoTan"
        sKey(44) = "HosoZai"
        sKey(45) = "Inz"
        sKey(46) = "SetDaisu"
        sKey(47) = "PalLctn"
        sKey(48) = "OffDate"
        sKey(49) = "OffTime"
        sKey(50) = "S6030"
        sKey(51) = "PartName"
        sKey(52) = "BunkatuJ"
        sKey(53) = "Filler"

        Try
            Dim dic As New Dictionary(Of String, String)
            Dim sAns As String

            Dim strBunkatuJ As String = ""             '実績数(分割後)
            Dim strPicsType As String = ""             'ピックス情報区分（梱包単位コード）
            Dim strCstmid As String = ""               'センターコード
            Dim strCstmCode As String = ""             '取引先コード
            Dim strCenterCode As String = ""           'プラントコード
            Dim strBhk As String = ""                  '全棚区分
            Dim strItemInCode As String = ""           '品番（Ｚ付）
            Dim strProductDate As String = ""          '生産年月日


            '存在する
            iCount = 0

            If tmpStr_PKCP1.Count > 0 Then

                ' Each pass re-reads the same plan row at mintRow, so only Qty, iCount and
                ' strPKCP2 change between passes.
                Do
                    dic = tmpStr_PKCP1.Item(mintRow)
                    sAns = Nothing

                    If dic.TryGetValue("BunkatuJ", sAns) Then
                        strBunkatuJ = sAns
                    End If

                    If dic.TryGetValue("PicsType", sAns) Then
                        strPicsType = sAns
                    End If
                    If dic.TryGetValue("Cstmid", sAns) Then
                        strCstmid = sAns
                    End If
                    If dic.TryGetValue("CstmCode", sAns) Then
                        strCstmCode = sAns
                    End If
                    If dic.TryGetValue("CenterCode", sAns) Then
                        strCenterCode = sAns     'プラントコード
                    End If
                    If dic.TryGetValue("Bhk", sAns) Then
                        strBhk = sAns
                    End If
                    If dic.TryGetValue("ItemInCode", sAns) Then
                        strItemInCode = sAns
                    End If
                    If dic.TryGetValue("ProductDate", sAns) Then
                        strProductDate = sAns
                    End If

                    ' Copies every column named in sKey from the current plan row, which every
                    ' inserted row takes its copied columns from.
                    For Ans = 0 To strPackCP.Length - 1
                        If dic.TryGetValue(sKey(Ans), sAns) Then
                            strPackCP(Ans) = sAns
                        End If

                    Next

                    strPKCP3 = strBunkatuJ


                    '必要数に達していたら終了
                    If Qty >= CLng(strPKCP3) Then Exit Do
                    ' strPKCP2 grows by one element before each search. A Case 0 result returns at
                    ' once, so when the loop ends normally every element holds a reserved row.
                    ReDim Preserve strPKCP2(iCount)

                    With strPKCP2(iCount)
                        .PicsType = RTrim(strPicsType)
                        .Cstmid = RTrim(strCstmid)
                        .CstmCode = RTrim(strCstmCode)
                        .CenterCode = RTrim(strCenterCode)
                        .Bhk = RTrim(strBhk)
                        ' Stock rows are searched with ItemID "D" and the plan's ItemInCode as
                        ' their item code.
                        .ItemID = "D"
                        .ItemCode = RTrim(strItemInCode)
                        .PACKPLAN_CaseType = mstrCartonType
                        .Product = RTrim(strProductDate)

                        ' Qty starts blank; fSearchStock3 fills it from the reserved row, padded
                        ' on the right to 5 characters.
                        .Qty = Space(5)
                        Select Case fSearchStock3(strPKCP2(iCount))
                            Case 1
                                ' * 該当するものあり
                                If IsNumeric(strPKCP2(iCount).Qty) Then
                                    sValue(21) = strPKCP2(iCount).Qty
                                    Qty = Qty + CLng(sValue(21))
                                Else
                                    Exit Function   '非数値の場合

                                End If
                            ' fSearchStock3 returns 0 both for no stock and for a failed search or
                            ' update; 0 is returned here, and nothing is inserted in this call.
                            Case 0
                                InsertPackPlanRows = 0
                                Exit Function
                        End Select

                    End With

                    iCount = iCount + 1
                Loop
            End If


            ' 0 is set before the inserts. From here on, an exception caught below returns 0,
            ' while a failed insert sets -1 itself.
            InsertPackPlanRows = 0
            ' Nothing was reserved: either there were no plan rows, or the row's BunkatuJ was 0
            ' or less, since Qty starts at 0.
            If strPKCP2 Is Nothing Then Exit Function


            ' The date and time are taken once, so every inserted row gets the same StartDate and
            ' StartTime.
            strstockDate = fgetDefaultDate("")
            strstockTime = fgetDefaultTime("")

            ' One PACKCP row is built for each reserved stock row. Columns not taken from the
            ' stock row or set to fixed values are copied from the plan row at mintRow.
            For iCount = 0 To strPKCP2.Length() - 1   'カウント数分抽出 PKCPとStockをセット

                sValue(0) = RTrim(strPackCP(0))
                sValue(1) = RTrim(strPackCP(1))
                sValue(2) = RTrim(strPackCP(2))
                sValue(3) = RTrim(strPackCP(3))
                sValue(4) = RTrim(strPackCP(4))
                sValue(5) = RTrim(strPackCP(5))

                ' PickFlag is "0" for a row whose location is "?????" and "D" otherwise.
                If strPKCP2(iCount).Location = "?????" Then
                    sValue(6) = "0"
                Else
                    sValue(6) = "D"
                End If

                sValue(7) = RTrim(strPackCP(7))
                sValue(8) = RTrim(strPackCP(8))
                sValue(9) = RTrim(strPackCP(9))
                sValue(10) = RTrim(strPackCP(10))
                sValue(11) = RTrim(strPackCP(11))
                sValue(12) = RTrim(strPackCP(12))
                sValue(13) = RTrim(strPackCP(13))
                sValue(14) = RTrim(strPackCP(14))
                sValue(15) = RTrim(strPackCP(15))
                sValue(16) = RTrim(strPackCP(16))
                sValue(17) = "D"
                sValue(18) = strPKCP2(iCount).ItemCode
                sValue(19) = RTrim(strPackCP(18))

                ' PackQtyP holds the total reserved quantity, not the row's own quantity. In the
                ' 5+5+5 example each of the three rows gets "00015", while BunkatuJ below gets
                ' that row's own "5    ".
                sValue(20) = CStr(Qty).PadLeft(5, "0")

                sValue(21) = "00000"
                sValue(22) = RTrim(strPackCP(22))


                sValue(23) = RTrim(strPackCP(23))

                sValue(24) = RTrim(strPackCP(24))

                ' The three sort locations are blank, and DisplayLctn and StockLctn both take the
                ' stock row's location.
                sValue(25) = Space(5)
                sValue(26) = Space(5)
                sValue(27) = Space(5)
                sValue(28) = strPKCP2(iCount).Location
                sValue(29) = RTrim(strPKCP2(iCount).LOCATION_PairLocation).PadRight(5, " ")
                sValue(30) = strPKCP2(iCount).Location

                If strPKCP2(iCount).Location = "?????" Then
                    sValue(31) = strPKCP2(iCount).SerialNo
                Else
                    sValue(31) = strPKCP2(iCount).SerialNo

                End If


                sValue(32) = Space(6)
                sValue(33) = strPKCP2(iCount).SerialNo
                sValue(34) = Space(8)
                sValue(35) = Space(8)
                sValue(36) = Space(6)

                sValue(37) = strstockDate
                sValue(38) = strstockTime
                sValue(39) = Space(8)
                sValue(40) = Space(6)

                sValue(41) = RTrim(strPackCP(41))
                sValue(42) = RTrim(strPackCP(42))
                sValue(43) = RTrim(strPackCP(43))
                sValue(44) = RTrim(strPackCP(44))
                sValue(45) = RTrim(strPackCP(45))
                sValue(46) = RTrim(strPackCP(46))
                sValue(47) = RTrim(strPackCP(47))
                sValue(48) = RTrim(strPackCP(48))
                sValue(49) = RTrim(strPackCP(49))
                sValue(50) = RTrim(strPackCP(50))
                sValue(51) = RTrim(strPackCP(51))
                sValue(52) = strPKCP2(iCount).Qty
                sValue(53) = Space(102)

                ' Builds INSERT INTO PACKCP (HandyNo,...,Filler ) VALUES ('v0',...,'v53'); the
                ' last column and the last value are written without a trailing comma.
                strSqlIns = "INSERT INTO PACKCP ("
                For intMeisaisu = 0 To 53
                    If intMeisaisu <> 53 Then
                        strSqlIns = strSqlIns & sKey(intMeisaisu) & ","
                    Else
                        strSqlIns = strSqlIns & sKey(intMeisaisu)
                    End If
                Next
                strSqlIns = strSqlIns & " ) VALUES ("


                For intMeisaisu = 0 To 53

                    If intMeisaisu <> 53 Then
                        strSqlIns = strSqlIns & "'" & fSqlText(sValue(intMeisaisu)) & "',"
                    Else
                        strSqlIns = strSqlIns & "'" & fSqlText(sValue(intMeisaisu)) & "'"
                    End If

                Next
                strSqlIns = strSqlIns & ")"

                affected_rows = dbClient.Execute(strSqlIns)

                ' An insert that changes no row stops the loop with -1, and the row's key values
                ' are logged under the name fSetPKCP3.
                If affected_rows = 0 Then
                    InsertPackPlanRows = -1
                    Call sErrLog(gAppName, "fSetPKCP3", "Can NOT Insert Data:" & _
                                        sValue(14) & sValue(17) & sValue(18) & _
                                        sValue(52) & sValue(30) & _
                                        sValue(31))
                    Exit Function
                End If

                ' * 枚数クラスのロード

                gstrctPPDisp.fSetQty2(Mid(sValue(14), 21, 5) & strPKCP2(iCount).Location & RTrim(strPKCP2(iCount).ItemCode), CStr(Qty).PadLeft(5, "0"), 2)

            Next



            ' 1 is returned only after every reserved stock row has been inserted and added to the
            ' display quantities.
            InsertPackPlanRows = 1

        Catch ex As Exception
            Call sErrLog(gAppName, "fSetPKCP3", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Finds one STOCK row for the given key with ZaikoStatus 3 and blank Qty, CartonType, date,
    ''' time and serial, and copies its date, time, serial, location and Qty into pstrctStock. It
    ''' then reserves that row by setting ZaikoStatus to 5. The result is 1 after a reservation and
    ''' 0 otherwise, including an empty result, a non-matching row, an update that changes no row,
    ''' or an exception, because the function never assigns any other value.
    ''' </summary>
    Private Function fSearchStock3(ByRef pstrctStock As STRCT_KEY_STOCK) As Integer
        Dim skey3 As String
        Dim iCount As Long
        Dim sKey(12) As String
        Dim sOpe(12) As String
        Dim SQL As String

        ' 在庫格納キー設定

        sKey = New String() {"PicsType", _
                "Cstmid", _
                "CstmCode", _
                "CenterCode", _
                "Bhk", _
                "Itemid", _
                "ItemCode", _
                "ZaikoStatus", _
                "Qty", _
                "CartonType", _
                "StockDate", _
                "StockTime", _
                "SerialNo"}

        ' PACKPLAN_CaseType is not part of the search key; Qty and CartonType are matched as 5 and
        ' 3 spaces.
        sOpe = New String() {pstrctStock.PicsType, _
                             pstrctStock.Cstmid, _
                             pstrctStock.CstmCode, _
                             pstrctStock.CenterCode, _
                             pstrctStock.Bhk, _
                             pstrctStock.ItemID, _
                             pstrctStock.ItemCode, _
                             "3", _
                             Space(5), _
                             Space(3), _
                             Space(8), _
                             Space(4), _
                             Space(6)}

        ' 該当製品で在庫ロケーション違いを検索

        Try
            skey3 = ""
            skey3 = sKey(0) & " = '" & fSqlText(sOpe(0)) & "'"
            skey3 = skey3 & " and " & sKey(1) & " = '" & fSqlText(sOpe(1)) & "'"
            skey3 = skey3 & " and " & sKey(2) & " = '" & fSqlText(sOpe(2)) & "'"
            skey3 = skey3 & " and " & sKey(3) & " = '" & fSqlText(sOpe(3)) & "'"
            skey3 = skey3 & " and " & sKey(4) & " = '" & fSqlText(sOpe(4)) & "'"
            skey3 = skey3 & " and " & sKey(5) & " = '" & fSqlText(sOpe(5)) & "'"
            skey3 = skey3 & " and " & sKey(6) & " = '" & fSqlText(sOpe(6)) & "'"
            skey3 = skey3 & " and " & sKey(7) & " = '" & fSqlText(sOpe(7)) & "'"
            skey3 = skey3 & " and " & sKey(8) & " = '" & fSqlText(sOpe(8)) & "'"
            skey3 = skey3 & " and " & sKey(9) & " = '" & fSqlText(sOpe(9)) & "'"
            skey3 = skey3 & " and " & sKey(10) & " = '" & fSqlText(sOpe(10)) & "'"
            skey3 = skey3 & " and " & sKey(11) & " = '" & fSqlText(sOpe(11)) & "'"
            skey3 = skey3 & " and " & sKey(12) & " = '" & fSqlText(sOpe(12)) & "'"

            ' Replaces tmpStr, as fResetStock2 does; callers read plan rows only through
            ' tmpStr_PKCP1.
            tmpStr = dbClient.Query("SELECT * FROM STOCK WHERE " + skey3)

            Dim dic As New Dictionary(Of String, String)

            Dim skey1 As String = ""
            Dim skey2 As String = ""
            Dim skey4 As String = ""
            Dim skey5 As String = ""
            Dim skey6 As String = ""
            Dim skey7 As String = ""
            Dim skey8 As String = ""
            Dim sZaikoStatus As String = ""
            Dim sDate As String = ""
            Dim sTime As String = ""
            Dim sSerialNo As String = ""
            Dim sLocation As String = ""
            Dim sQty1 As String = ""
            Dim sCartonType As String = ""

            ' An empty result exits with 0 and leaves pstrctStock's location fields unset. Only a
            ' returned row whose first eight fields differ after trimming takes the placeholder
            ' branch below.
            If tmpStr.Count > 0 Then
                dic = tmpStr.Item(0)
                Dim vAns As String = Nothing


                If dic.TryGetValue(sKey(0), vAns) Then
                    skey1 = RTrim(vAns)
                End If

                If dic.TryGetValue(sKey(1), vAns) Then
                    skey2 = RTrim(vAns)
                End If

                If dic.TryGetValue(sKey(2), vAns) Then
                    skey4 = RTrim(vAns)
                End If

                If dic.TryGetValue(sKey(3), vAns) Then
                    skey5 = RTrim(vAns)     'プラントコード
                End If

                If dic.TryGetValue(sKey(4), vAns) Then
                    skey6 = RTrim(vAns)
                End If

                If dic.TryGetValue(sKey(5), vAns) Then
                    skey7 = RTrim(vAns)
                End If

                If dic.TryGetValue(sKey(6), vAns) Then
                    skey8 = RTrim(vAns)
                End If

                If dic.TryGetValue(sKey(7), vAns) Then
                    sZaikoStatus = RTrim(vAns)
                End If


                If dic.TryGetValue("StockDate", vAns) Then
                    sDate = RTrim(vAns)
                End If

                If dic.TryGetValue("StockTime", vAns) Then
                    sTime = RTrim(vAns)
                End If

                If dic.TryGetValue("SerialNo", vAns) Then
                    sSerialNo = RTrim(vAns)
                End If

                If dic.TryGetValue("Location", vAns) Then
                    sLocation = RTrim(vAns)
                End If


                If dic.TryGetValue("Qty", vAns) Then
                    sQty1 = RTrim(vAns)
                End If
                If dic.TryGetValue("CartonType", vAns) Then
                    sCartonType = RTrim(vAns)
                End If


                If RTrim(sOpe(0)) = RTrim(skey1) AndAlso _
                   RTrim(sOpe(1)) = RTrim(skey2) AndAlso _
                   RTrim(sOpe(2)) = RTrim(skey4) AndAlso _
                   RTrim(sOpe(3)) = RTrim(skey5) AndAlso _
                   RTrim(sOpe(4)) = RTrim(skey6) AndAlso _
                   RTrim(sOpe(5)) = RTrim(skey7) AndAlso _
                   RTrim(sOpe(6)) = RTrim(skey8) AndAlso _
                   RTrim(sOpe(7)) = RTrim(sZaikoStatus) Then


                    pstrctStock.StockDate = RTrim(sDate).PadRight(8, " ")
                    pstrctStock.StockTime = RTrim(sTime).PadRight(4, " ")
                    pstrctStock.SerialNo = RTrim(sSerialNo).PadRight(6, " ")
                    pstrctStock.Location = RTrim(sLocation).PadRight(5, " ")
                    pstrctStock.Qty = RTrim(sQty1).PadRight(5, " ")

                    ' The found Qty and CartonType, padded to 5 and 3 characters, replace the
                    ' blank search values for the UPDATE key.
                    sOpe(8) = pstrctStock.Qty
                    sOpe(9) = RTrim(sCartonType).PadRight(3, " ")

                    iCount = iCount + 1
                End If
            Else
                Exit Function
            End If

            If iCount = 0 Then
                ' Placeholder result for a row that did not match: the serial is "B00001" (1
                ' padded to five digits), and the location and pair location are both built by
                ' fStrRepeat(5, "?").
                pstrctStock.SerialNo = "B" & CStr(1).PadLeft(5, "0")
                pstrctStock.LOCATION_PairLocation = fStrRepeat(5, "?")
                pstrctStock.Location = fStrRepeat(5, "?")

                fSearchStock3 = 0

                Exit Function
            End If


            ' The UPDATE key uses the found row's date, time and serial, so that row is the one
            ' moved from status 3 to 5.
            sOpe(10) = pstrctStock.StockDate
            sOpe(11) = pstrctStock.StockTime
            sOpe(12) = pstrctStock.SerialNo

            skey3 = ""
            skey3 = sKey(0) & " = '" & fSqlText(sOpe(0)) & "'"
            skey3 = skey3 & " and " & sKey(1) & " = '" & fSqlText(sOpe(1)) & "'"
            skey3 = skey3 & " and " & sKey(2) & " = '" & fSqlText(sOpe(2)) & "'"
            skey3 = skey3 & " and " & sKey(3) & " = '" & fSqlText(sOpe(3)) & "'"
            skey3 = skey3 & " and " & sKey(4) & " = '" & fSqlText(sOpe(4)) & "'"
            skey3 = skey3 & " and " & sKey(5) & " = '" & fSqlText(sOpe(5)) & "'"
            skey3 = skey3 & " and " & sKey(6) & " = '" & fSqlText(sOpe(6)) & "'"
            skey3 = skey3 & " and " & sKey(7) & " = '" & fSqlText(sOpe(7)) & "'"
            skey3 = skey3 & " and " & sKey(8) & " = '" & fSqlText(sOpe(8)) & "'"
            skey3 = skey3 & " and " & sKey(9) & " = '" & fSqlText(sOpe(9)) & "'"
            skey3 = skey3 & " and " & sKey(10) & " = '" & fSqlText(sOpe(10)) & "'"
            skey3 = skey3 & " and " & sKey(11) & " = '" & fSqlText(sOpe(11)) & "'"
            skey3 = skey3 & " and " & sKey(12) & " = '" & fSqlText(sOpe(12)) & "'"

            SQL = "UPDATE STOCK SET ZaikoStatus='5' WHERE " & skey3
            affected_rows = dbClient.Execute(SQL)
            ' An update that changes no row returns 0, the same result as no stock, although
            ' pstrctStock already holds the found values.
            If affected_rows = 0 Then
                Exit Function
            End If

            fSearchStock3 = 1

            Exit Function
        Catch ex As Exception
            Call sErrLog(gAppName, "fSearchStock3", ex.ToString)
            Exit Function
        End Try
    End Function


    Private Sub frm5010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Activated fires each time the form regains focus; the flag limits scanner setup to the
        ' first activation. scanHandler is not cleared when the handler is removed on closing.
        If Not scanHandler Then
            btScanLib = BtScan2.BtScanLib.getInstance
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            ' Debug is turned off and the scanner is enabled only after the handler is attached,
            ' so the first scan already reaches btScanLib_OnScan.
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub
End Class

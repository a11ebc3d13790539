''' <summary>
''' Loads the packing-list rows for the current case from the PACKAP table and shows them five at a
''' time on a paged screen. The Load handler calls wfLoadFromAP to fill a PLLIST_STR array and the
''' record count, works out the page count, clears the five display slots and then fills them
''' through sDisp1040. The form-level fields hold the raw query rows and the paging state that these
''' methods share. On an empty result, a failed query or an F2 key press, the form sets gintStatus
''' to 5 and closes.
''' </summary>
Public Class PackingListForm
    'Variables
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
    ''' <summary>
    ''' Zero-based page index; sDisp1040 shows it plus one.
    ''' </summary>
    Dim mintCrntPage As Integer
    Dim mintMaxPage As Integer
    ''' <summary>
    ''' Number of matching rows, set by wfLoadFromAP only when it returns 1.
    ''' </summary>
    Dim mintTotalCnt As Integer

    Private Sub PackingListForm_Load( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
    Handles MyBase.Load

        Dim pstrData() As PLLIST_STR

        ' On a 240-pixel-wide screen the layout is scaled down before anything is filled in.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try
            'Database接続 & 製品マスタ再取得
            Select Case wfLoadFromAP(gstrctAlratraCase.AlratraCaseNo & gstrctAlratraCase.YYYYMMDD, pstrData, mintTotalCnt)
                Case 1
                    '最終ページ数計算 切上げ=最終ページ
                    mintMaxPage = mintTotalCnt / 5
                    If mintTotalCnt > (mintMaxPage * 5) Then
                        mintMaxPage = mintMaxPage + 1
                    End If

                    ' Clearing comes first because sDisp1040 writes only the slots that have data
                    ' and leaves the others as they were.
                    sClrDisp1040()
                    sDisp1040(pstrData)

                    sMain(pstrData)

                ' No rows matched, so there is nothing to list and the form closes at once.
                Case 0
                    gintStatus = 5
                    Me.Close()
                    Exit Sub

                ' -1 is the value wfLoadFromAP keeps when an exception ended it before a result
                ' was set.
                Case -1
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    gintStatus = 5
                    Me.Close()
                    Exit Sub
            End Select

        Catch ex As Exception
            '予期せぬエラーが発生した時の処理
            sErrLog(gAppName, "PackingListForm_Load", ex.ToString())

        End Try
    End Sub


    ''' <summary>
    ''' Shows one page of up to five records. For page 1, indices 5 to 9 go to slots 1 to 5, and the
    ''' No column shows 6 to 10. It stops at the end of the array. The footer shows the pack
    ''' sequence, the page position, the count of unchecked items and the user name.
    ''' </summary>
    Private Sub sDisp1040(ByVal wstrData() As PLLIST_STR, Optional ByVal pintPageCnt As Integer = 0)
        Dim i, intSta, intEnd As Integer

        '配列index算出
        intSta = pintPageCnt * 5
        intEnd = intSta + 5 - 1

        For i = intSta To intEnd
            If wstrData.Length > i Then   '6件以上はいれない
                ' The slot is chosen by the position within the page, while the number shown is
                ' the overall one-based row number.
                Select Case (i Mod 5)
                    Case 0
                        wfNo1.Text = i + 1
                        wfPartNo1.Text = wstrData(i).strData1
                        wfSerial1.Text = wstrData(i).strData2

                    Case 1
                        wfNo2.Text = i + 1
                        wfPartNo2.Text = wstrData(i).strData1
                        wfSerial2.Text = wstrData(i).strData2
                    Case 2
                        wfNo3.Text = i + 1
                        wfNo3.Text = i + 1
                        wfPartNo3.Text = wstrData(i).strData1
                        wfSerial3.Text = wstrData(i).strData2
                    Case 3
                        wfNo4.Text = i + 1
                        wfPartNo4.Text = wstrData(i).strData1
                        wfSerial4.Text = wstrData(i).strData2
                    Case 4
                        wfNo5.Text = i + 1
                        wfPartNo5.Text = wstrData(i).strData1
                        wfSerial5.Text = wstrData(i).strData2
                End Select
            Else
                Exit For
            End If
        Next

        wfSeq.Text = CInt(gstrctAlratraCase.PackSeq)

        wfCrntPG.Text = mintCrntPage + 1
        wfTotalPG.Text = mintMaxPage

        ' Remaining count is the total minus the checked count, both taken from the shared display
        ' data and not from this page's array.
        wfTotal2.Text = gstrctPLDispData.intTotalCnt - gstrctPLDispData.intCheckCnt

        wfName.Text = gstrctKDHT.strUserName

    End Sub

    Private Sub sClrDisp1040()

        wfNo1.Text = ""
        wfNo2.Text = ""
        wfNo3.Text = ""
        wfNo4.Text = ""
        wfNo5.Text = ""

        wfPartNo1.Text = ""
        wfPartNo2.Text = ""
        wfPartNo3.Text = ""
        wfPartNo4.Text = ""
        wfPartNo5.Text = ""

        wfSerial1.Text = ""
        wfSerial2.Text = ""
        wfSerial3.Text = ""
        wfSerial4.Text = ""
        wfSerial5.Text = ""

    End Sub


    Private Sub sMain(ByVal pstrData() As PLLIST_STR)

    End Sub


    ''' <summary>
    ''' Returns 1 with wstrData and pintTotalCnt filled, 0 when the query finds no rows, and -1 if
    ''' an exception occurs. Any exception is logged, not rethrown.
    ''' </summary>
    Private Function wfLoadFromAP(ByVal pstrItemGr As String _
                                , ByRef wstrData() As PLLIST_STR _
                                , ByRef pintTotalCnt As Integer) As Integer
        Dim wintCnt As Integer
        Dim wstrWork As String
        Dim wintEndPoint As Integer
        Dim wintResult As Integer
        Dim wstrFieldsName() As String
        Dim wstrFieldsItem() As String


        ' Seven entries, indices 0 to 6, one for each filter column below.
        wstrFieldsName = New String(6) {}
        wstrFieldsItem = New String(6) {}


        wintEndPoint = -1
        wintResult = -1

        Try
            wstrFieldsName(0) = "PaletteID"
            wstrFieldsItem(0) = "A"
            wstrFieldsName(1) = "ItemGr"
            wstrFieldsItem(1) = gstrctAlratraCase.AlratraCaseNo & gstrctAlratraCase.YYYYMMDD
            wstrFieldsName(2) = "ItemID"
            ' ItemID, ItemCode, ItemInID, ItemInCode and TempSerial are matched against
            ' space-filled values of fixed width: 1, 30, 1, 30 and 6 characters.
            wstrFieldsItem(2) = Space(1)
            wstrFieldsName(3) = "ItemCode"
            wstrFieldsItem(3) = Space(30)
            wstrFieldsName(4) = "ItemInID"
            wstrFieldsItem(4) = Space(1)
            wstrFieldsName(5) = "ItemInCode"
            wstrFieldsItem(5) = Space(30)
            wstrFieldsName(6) = "TempSerial"
            wstrFieldsItem(6) = Space(6)

            'SQL '項目名　'項目

            Dim wstrWhere As String = ""
            wstrWhere = wstrFieldsName(0) + " = '" + wstrFieldsItem(0) + "'"
            ' Only the ItemGr value has its single quotes doubled. The other values are fixed
            ' literals built above.
            wstrWhere = wstrWhere + " and " + wstrFieldsName(1) + " = '" + Replace(wstrFieldsItem(1), "'", "''") + "'"
            wstrWhere = wstrWhere + " and " + wstrFieldsName(2) + " = '" + wstrFieldsItem(2) + "'"
            wstrWhere = wstrWhere + " and " + wstrFieldsName(3) + " = '" + wstrFieldsItem(3) + "'"
            wstrWhere = wstrWhere + " and " + wstrFieldsName(4) + " = '" + wstrFieldsItem(4) + "'"
            wstrWhere = wstrWhere + " and " + wstrFieldsName(5) + " = '" + wstrFieldsItem(5) + "'"
            wstrWhere = wstrWhere + " and " + wstrFieldsName(6) + " = '" + wstrFieldsItem(6) + "'"

            tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " & wstrWhere)

            Dim tmpList As New Dictionary(Of String, String)
            Dim p_PaletteID As String = "", p_ItemGr As String = ""
            Dim p_ItemCode As String = "", p_ItemID As String = ""
            Dim p_ItemInCode As String = "", p_SerialNo As String = ""
            Dim p_CartonType As String = "", p_Flag As String = ""
            Dim cnt As Integer = 0
            If tmpStr.Count > 0 Then
                Do
                    tmpList = tmpStr.Item(cnt)
                    Dim theField As String = Nothing
                    ' Because the p_ variables live outside the loop, a column missing from a row
                    ' keeps the value from the previous row.
                    If tmpList.TryGetValue("PaletteID", theField) = True Then p_PaletteID = RTrim(theField)
                    If tmpList.TryGetValue("ItemGr", theField) = True Then p_ItemGr = RTrim(theField)
                    If tmpList.TryGetValue("ItemCode", theField) = True Then p_ItemCode = RTrim(theField)
                    If tmpList.TryGetValue("ItemID", theField) = True Then p_ItemID = RTrim(theField)
                    If tmpList.TryGetValue("ItemInCode", theField) = True Then p_ItemInCode = RTrim(theField)
                    If tmpList.TryGetValue("SerialNo", theField) = True Then p_SerialNo = RTrim(theField)
                    If tmpList.TryGetValue("CartonType", theField) = True Then p_CartonType = RTrim(theField)
                    If tmpList.TryGetValue("Flag", theField) = True Then p_Flag = RTrim(theField)

                    ' Reading stops at the first row whose PaletteID or ItemGr differs from the
                    ' filter. Rows after it are ignored.
                    If wstrFieldsItem(0) = RTrim(p_PaletteID) AndAlso wstrFieldsItem(1) = RTrim(p_ItemGr) Then

                        '素材マスタデータバッファ作成
                        ReDim Preserve wstrData(wintCnt)
                        ' Mid counts from 1, so this takes characters 21 to 25 of the item code.
                        ' It returns an empty string if the code is shorter than 21 characters.
                        wstrWork = Mid(p_ItemCode, 21, 5)
                        If wstrWork = "00000" OrElse p_ItemID = "B" Then
                            wstrData(wintCnt).strData1 = fDispItemChg(DispItemChg.ToLorvitra, RTrim(p_ItemInCode))
                            wstrData(wintCnt).strData2 = p_SerialNo
                        Else
                            ' Leading zeros are dropped through CLng before padding. For example,
                            ' "00123" becomes "   123" in six characters, shown with the carton
                            ' type in place of a serial.
                            If IsNumeric(wstrWork) Then wstrWork = CLng(wstrWork)
                            wstrData(wintCnt).strData1 = wstrWork.PadLeft(6)
                            wstrData(wintCnt).strData2 = p_CartonType
                        End If
                        '枝番 有無 判定
                        If RTrim(p_Flag) = "1" Then
                            wstrData(wintCnt).bAtrFlg = False
                        Else
                            wstrData(wintCnt).bAtrFlg = True
                        End If

                        wintCnt = wintCnt + 1
                    Else
                        Exit Do
                    End If
                    cnt = cnt + 1
                    ' This is the loop's real exit once every row has been read. The While
                    ' condition is always true once cnt has been incremented.
                    If tmpStr.Count = cnt Then Exit Do
                Loop While (cnt > 0)

                pintTotalCnt = wintCnt
                wintResult = 1
            Else
                wintResult = 0
            End If

        Catch ex As Exception
            '予期せぬエラーが発生した時の処理
            sErrLog(gAppName, "wfLoadFromAP", ex.ToString())
        End Try

        Return wintResult
    End Function


    Private Sub PackingListForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode.ToString
            ' Return and F1 are caught but do nothing. Only F2 leaves the screen, with the same
            ' status as an empty list.
            Case "Return"
            Case "F1"
            Case "F2"
                gintStatus = 5
                Me.Close()

        End Select

    End Sub

End Class

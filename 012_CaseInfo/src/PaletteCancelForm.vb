' A handheld form that cancels the current palette. On load it scales itself for a 240-pixel
' screen, sets mint1E80status to INIT and shows the user name. Enter runs fCancelPallete, which
' does three things in order: it deletes the matching PACKAP rows, then the matching PACKAJ rows,
' then resets the plan. Only after that succeeds does the form update the palette quantity, clear
' a key and write a command file. F1 and F2 store a value in gintStatus and close the form; tmpStr
' holds each query result between steps.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic
Public Class PaletteCancelForm

    '----------------------------------------------
    'Const Define
    '----------------------------------------------
    '状態

    Public Enum M1E80_STATUS As Integer
        ''' <summary>
        ''' These values are kept in mint1E80status; this form only ever assigns INIT.
        ''' </summary>
        INIT = 0                  '初期状態
        MENUBACK = 1                  'メニューに戻る
        NOTA = 2                  '確認
        DONE = 3                  '確認
    End Enum

    '----------------------------------------------
    'Var Define
    '----------------------------------------------
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    '他のファンクションで使う状態をたもつ
    Public mint1E80status As Integer

    '初期セット
    Private Sub frm1E80_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'と言ってもとりあえず変数を定義しなくてはいけないのでグダグダwww
        Dim intRtn As Integer
        Dim strRtn As String

        ' A screen 240 pixels wide gets the layout scaled down by resolution.VGAtoQVGA before
        ' anything is shown.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            '画面サイズの設定
            resolution.VGAtoQVGA(Me)
        End If

        ' Any exception while filling the screen is swallowed, and the form still opens.
        Try
            mint1E80status = M1E80_STATUS.INIT
            'Disp
            Call sDisp1E80()
            Call sMain()

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    Private Sub sDisp1E80()
        wfName.Text = gstrctKDHT.strUserName
    End Sub

    Sub sMain()
    End Sub

    'パレットの全行を削除
    Private Function fCancelPallete() As Integer

        Dim i As Integer
        Dim j As Integer
        Dim intRtn As Integer

        ' The result stays -1 on every early exit; only the full path through PACKAP, PACKAJ and
        ' fSetPlan reaches 1.
        fCancelPallete = -1

        Dim wkStrFields(6) As String
        Dim wkStrValues(6) As String

        Dim strWhere As String


        Dim intRecNo As Integer
        Dim intRecCnt As Integer

        'タグ内容取得
        Dim strItemGr As String
        Dim strItemGrTmp As String

        Dim strItemGr2 As String
        Dim strItemGr2Tmp As String
        Dim intRecNo2 As Integer
        Dim intRecCnt2 As Integer

        Dim oneRecord As Dictionary(Of String, String)

        wkStrFields(0) = "PaletteID"
        wkStrFields(1) = "ItemGr"
        wkStrFields(2) = "ItemID"
        wkStrFields(3) = "ItemCode"
        wkStrFields(4) = "ItemInID"
        wkStrFields(5) = "ItemInCode"
        wkStrFields(6) = "TempSerial"

        ' Only ItemGr depends on the current case: case number, then YYYYMMDD, then two spaces.
        ' The other keys are fixed blank strings of 1, 30, 1, 30 and 6 characters.
        wkStrValues(0) = "A"
        wkStrValues(1) = gstrctAlratraCase.AlratraCaseNo & gstrctAlratraCase.YYYYMMDD & Space(2)
        wkStrValues(2) = Space(1)
        wkStrValues(3) = Space(30)
        wkStrValues(4) = Space(1)
        wkStrValues(5) = Space(30)
        wkStrValues(6) = Space(6)

        strWhere = ""
        strWhere = wkStrFields(0) & " = '" & wkStrValues(0) & "'"
        ' Only the case-derived value gets its single quotes doubled; the other values are
        ' constants without quotes.
        strWhere = strWhere & " and " & wkStrFields(1) & " = '" & Replace(wkStrValues(1), "'", "''") & "'"
        strWhere = strWhere & " and " & wkStrFields(2) & " = '" & wkStrValues(2) & "'"
        strWhere = strWhere & " and " & wkStrFields(3) & " = '" & wkStrValues(3) & "'"
        strWhere = strWhere & " and " & wkStrFields(4) & " = '" & wkStrValues(4) & "'"
        strWhere = strWhere & " and " & wkStrFields(5) & " = '" & wkStrValues(5) & "'"
        strWhere = strWhere & " and " & wkStrFields(6) & " = '" & wkStrValues(6) & "'"

        ' Each row comes back as a dictionary from column name to string value.
        tmpStr = dbClient.Query("SELECT * FROM PACKAP WHERE " & strWhere)

        oneRecord = New Dictionary(Of String, String)
        strItemGr = ""

        intRecNo = 0

        ' An empty PACKAP result counts as an error and returns -1, whereas an empty PACKAJ result
        ' is accepted below.
        If tmpStr.Count > 0 Then
            ' An exception inside the loop is logged and returns -1.
            Try
                Do
                    oneRecord = tmpStr(intRecNo)
                    Dim strItemGrVal As String
                    strItemGrVal = Nothing

                    ' If a row has no ItemGr column, strItemGr keeps the previous row's value.
                    If oneRecord.TryGetValue("ItemGr", strItemGrVal) Then
                        strItemGr = RTrim(strItemGrVal)
                    End If

                    ' Both sides are right-trimmed, so the two padding spaces don't matter. The
                    ' first row that differs ends the loop, and no later rows are deleted.
                    If RTrim(wkStrValues(1)) = RTrim(strItemGr) Then
                        ' A failed delete returns -1 before PACKAJ or the plan are touched.
                        j = fDeletePackAP(fRowKey(oneRecord))
                        If j <> 0 Then Exit Function
                    Else
                        Exit Do
                    End If

                    intRecNo = intRecNo + 1

                    ' With 3 rows, indices 0, 1 and 2 are processed, and the loop exits when
                    ' intRecNo reaches 3.
                    If tmpStr.Count = intRecNo Then
                        Exit Do
                    End If

                Loop

            Catch ex As Exception
                Call sErrLog(gAppName, "fCancelPallete", ex.ToString)
                Exit Function
            End Try
        Else
            Call sErrLog(gAppName, "fCancelPallete", "Error")
            Exit Function
        End If

        ' The same WHERE clause is reused, so PACKAJ is filtered on the same seven key values.
        tmpStr = dbClient.Query("SELECT * FROM PACKAJ WHERE " & strWhere)
        oneRecord = New Dictionary(Of String, String)
        strItemGr2 = ""

        intRecNo2 = 0

        ' If no PACKAJ rows are found, the function goes straight to the plan reset.
        If tmpStr.Count > 0 Then
            Try
                Do
                    oneRecord = tmpStr(intRecNo2)
                    Dim strItemGrVal As String
                    strItemGrVal = Nothing

                    If oneRecord.TryGetValue("ItemGr", strItemGrVal) Then
                        strItemGr2 = RTrim(strItemGrVal)
                    End If


                    If RTrim(wkStrValues(1)) = RTrim(strItemGr2) Then
                        ' A nonzero result from fDeletePackAJ returns -1 without resetting the
                        ' plan.
                        j = fDeletePackAJ(fRowKey(oneRecord))
                        If j <> 0 Then Exit Function
                    Else

                        Exit Do

                    End If

                    intRecNo2 = intRecNo2 + 1

                    If tmpStr.Count = intRecNo2 Then
                        Exit Do
                    End If

                Loop

            Catch ex As Exception
                Call sErrLog(gAppName, "fCancelPallete", ex.ToString)
                Exit Function
            End Try
        End If

        ' fSetPlan must return exactly 1; any other value is logged and the function returns -1.
        j = fSetPlan("0", "0000", 0)
        If j <> 1 Then
            Call sErrLog(gAppName, "fCancelPallete", "Error")
            Exit Function
        End If

        fCancelPallete = 1

    End Function

    'キーの押下(OCX)]
    Private Sub frm1E80_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Dim strKey As String
        Dim intRtn As Integer

        ' The key is compared by its name, so Keys.Return and the literals "F1" and "F2" use the
        ' same test.
        strKey = e.KeyCode.ToString

        Select Case strKey
            Case Keys.Return.ToString()
                If fCancelPallete() = 1 Then
                    intRtn = 0
                    ' If the quantity update fails, Exit Sub skips both closes, so the form stays
                    ' open.
                    intRtn = fUpdPaletteQty(0)
                    If intRtn = -1 Then
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    gintStatus = 3
                    intRtn = fClearSKey2()
                    ' A failure here only shows a message; the command file is still written and
                    ' the form closes.
                    If intRtn = -1 Then
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    End If

                    fMakeCommandFile("ERACE_PAL ", "CANCEL_PALETTE      ")

                    Me.Close()
                Else
                    ' After a failed cancel, the form shows the message and closes with gintStatus
                    ' unchanged.
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If

                Me.Close()

            Case "F1"
                ' F1 stores 5 in gintStatus before closing.
                gintStatus = 5
                Me.Close()

            Case "F2"

                ' F2 stores 29 in gintStatus before closing.
                gintStatus = 29
                Me.Close()

            ' All other keys are ignored.
            Case Else

        End Select

    End Sub
End Class

' Runs the startup checks for this handheld program when the form loads, then closes and reports
' the outcome in gintStatus: 1 to continue, 5 to stop. The steps must run in order because each
' uses the previous one's results. fGetCountry takes the handheld number from the command line and
' loads or creates its HTCTRL row. fGetTitle uses the resulting country and gstrctKDHT.strPrgID to
' read HTTITLE and write ExeName. fGetEmplName resolves the employee name when a user number is
' known. Results reach other code through gstrctKDHT and Kdpl, and the three helpers share tmpStr
' for query rows.
Option Explicit On

Imports System.Runtime.InteropServices
Imports BTClientLib

Public Class StartupForm
#Region "変数定義"
    ''***********************
    '' MWA_MST End Structures
    ''***********************
    Public Structure MWA_STARTUP
        ''' <summary>
        ''' ByValTStr fields are marshaled as fixed inline character buffers of SizeConst
        ''' characters, terminating null included, so at most 16, 16 and 4096 characters survive
        ''' marshaling.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=17)>
        Public term_dev As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=17)>
        Public proc_dev As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=4097)>
        Public proc_path As String
    End Structure

    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
#End Region

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub
#Region "フォームイベント"
    '***********************************************************************************
    '処理名 ： Form_Load
    '機能 ：  
    '返り値 ： 
    '機能説明 ： ロード時のアクション
    '***********************************************************************************
    Private Sub frm6000_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '2005/02/01 *** Start ***
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If
        '2005/02/01 *** End ***
        Try
            'GUIDE001
            Dim intRtn As Integer
            '国コード取得
            intRtn = fGetCountry()
            ' fGetCountry returns either 0 or -1, so any non-zero value here means it caught an
            ' exception, and startup stops with gintStatus 5.
            If intRtn <> 0 Then
                'DBエラー
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                gintStatus = 5
                Me.Close()
                Exit Sub
            End If
            'タイトル取得
            intRtn = fGetTitle()
            ' -2 means HTTITLE has no row for this country and program; it is shown through
            ' fFnc_WrpMsg instead of the DB error box.
            If intRtn = -2 Then
                'タイトルマスターNOT FOUND
                fFnc_WrpMsg("E", G_CONST_MID_E6E03, "ND", 1)
                gintStatus = 5
                Me.Close()
                Exit Sub
            ElseIf intRtn <> 0 Then
                'DBエラー
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                gintStatus = 5
                Me.Close()
                Exit Sub
            End If

            '従業員名取得
            If gstrctKDHT.strUserNo Is Nothing = False Then
                intRtn = fGetEmplName(gstrctKDHT.strUserNo) '従業員コードを読んでくる
                '従業員名を取得できれば
                If intRtn = 0 Then
                    gintStatus = 1
                    Me.Close()
                    '従業員名取得でDBエラーならば
                ElseIf intRtn = -1 Then
                    'DBエラー
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    gintStatus = 5
                    Me.Close()
                    Exit Sub
                    '従業員が存在しなければ
                ElseIf intRtn = -2 Then
                    gintStatus = 1
                    Me.Close()
                End If
            Else
                gintStatus = 1
                Me.Close()
            End If
        Catch ex As Exception
            ' The helpers catch their own exceptions, so this catches failures raised directly in
            ' this block, such as from fFnc_WrpMsg or MessageBox, and still stops with gintStatus
            ' 5.
            gintStatus = 5
            sErrLog(gAppName, "frm6000_Load", ex.ToString)
            Me.Close()
        End Try
    End Sub
    '***********************************************************************************
    '処理名 ： frm6000_KeyDown()
    '機能 ：  
    '返り値 ： 
    '機能説明 ： キーを押した時のアクション
    '***********************************************************************************
    Private Sub frm6000_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode.ToString
            ' Return or Enter continue with gintStatus 1 and F2 stops with 5; F1 and every other
            ' key are ignored.
            Case "Return", "Enter"
                gintStatus = 1
                Me.Close()
            Case "F1"
            Case "F2"
                gintStatus = 5
                Me.Close()
            Case Else
        End Select
    End Sub
#End Region
#Region "関数"
    Public Sub sMain()
    End Sub

    '***********************************************************************************
    '処理名 ： fGetCountry
    '機能 ：  
    '返り値 ： 処理結果... －1:エラー　0:正常終了　
    '機能説明 ： 国コードの取得
    '***********************************************************************************
    Private Function fGetCountry() As Integer
        Dim intRtn As Integer
        Dim Replydata(0) As String
        Dim Keydata(0) As String

        Dim strUpdSQL As String
        Dim strCon As String

        Dim structTbl As MWA_STARTUP
        Dim strCountry As String '国コード（パラメタ内）
        Dim strUpFlg As String
        Dim strUserNo As String
        Dim strEmplCode As String
        Dim strSection As String
        Dim strSectionId As String

        Dim strCstmid As String
        Dim strCstmCode As String
        Dim strPackType As String
        Dim strS6030 As String
        Dim strSearchKey As String

        Try
            Dim tmpData As Dictionary(Of String, String)
            Dim Str As String

            intRtn = -1

            ' Command() returns the program's command-line arguments; once trimmed, this value is
            ' the HTCTRL key used by fGetTitle and by ScanForm's UPDATE.
            gstrctKDHT.strHdNo = Command().Trim()

            strCon = ""
            strCon = "HTNumber = '" & Replace(gstrctKDHT.strHdNo, "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM HTCTRL WHERE " & strCon)

            tmpData = New Dictionary(Of String, String)

            ' Every value starts as an empty string, so a column missing from the row yields ""
            ' and not Nothing.
            strCountry = ""
            strEmplCode = ""
            strSectionId = ""
            strSection = ""
            strCstmid = ""
            strCstmCode = ""
            strPackType = ""
            strS6030 = ""
            strSearchKey = ""
            ' Only the first matching row is read; each value found is right-trimmed and echoed to
            ' the console.
            If tmpStr.Count > 0 Then
                tmpData = tmpStr(0)

                Str = Nothing
                If tmpData.TryGetValue("Country", Str) Then
                    strCountry = RTrim(Str)
                    Console.WriteLine("RESULT: {0}", Str)
                End If

                If tmpData.TryGetValue("EmplCode", Str) Then
                    strEmplCode = RTrim(Str)
                    Console.WriteLine("RESULT: {0}", Str)
                End If

                If tmpData.TryGetValue("SectionID", Str) Then
                    strSectionId = RTrim(Str)
                    Console.WriteLine("RESULT: {0}", Str)
                End If


                If tmpData.TryGetValue("Section", Str) Then
                    strSection = RTrim(Str)
                    Console.WriteLine("RESULT: {0}", Str)
                End If


                If tmpData.TryGetValue("Cstmid", Str) Then
                    strCstmid = RTrim(Str)
                    Console.WriteLine("RESULT: {0}", Str)
                End If


                If tmpData.TryGetValue("CstmCode", Str) Then
                    strCstmCode = RTrim(Str)
                    Console.WriteLine("RESULT: {0}", Str)
                End If

                If tmpData.TryGetValue("PackType", Str) Then
                    strPackType = RTrim(Str)
                    Console.WriteLine("RESULT: {0}", Str)
                End If


                If tmpData.TryGetValue("S6030", Str) Then
                    strS6030 = RTrim(Str)
                    Console.WriteLine("RESULT: {0}", Str)
                End If

                If tmpData.TryGetValue("SearchKey", Str) Then
                    strSearchKey = RTrim(Str)
                    Console.WriteLine("RESULT: {0}", Str)
                End If

                ' The test below works on the result of fstrZeroput(3, strCountry), so only an
                ' exact "000" result takes the default-country path.
                strCountry = fstrZeroput(3, strCountry)
                strUserNo = strEmplCode
                ' These copies into gstrctKDHT and Kdpl happen for any found row, before the
                ' country is tested.
                gstrctKDHT.strSectionID = strSectionId
                gstrctKDHT.strSection = strSection
                gstrctKDHT.strCstmid = strCstmid
                gstrctKDHT.strCstmCode = strCstmCode
                gstrctKDHT.strPackType = strPackType
                gstrctKDHT.strS6030 = strS6030
                Kdpl.strSectionID = RTrim(strSectionId)
                Kdpl.strSection = RTrim(strSection)
                Kdpl.strSearchKey = RTrim(strSearchKey)

                ' A stored country other than "000" is kept as it is, together with the employee
                ' code, and nothing is written back to the table.
                If strCountry <> "000" Then
                    gstrctKDHT.strCountry = strCountry
                    gstrctKDHT.strUserNo = strUserNo

                    intRtn = 0

                    Return intRtn

                Else
                    ' Always true here, since the outer Else is reached only when strCountry is
                    ' "000".
                    If strCountry = "000" Then
                        strCountry = "001" '仮国コードセット
                        strUpFlg = "0"
                    End If

                End If

            Else
                '国コードエリアにレコードが存在しない場合、国コードのデフォルト値をセット
                strCountry = "001" '仮国コードセット
                ' strUpFlg selects the write below: "0" updates the existing row and "1" inserts a
                ' new one. For example, no HTCTRL row for handheld "H01" gives INSERT INTO HTCTRL
                ' (HTNumber,Country) VALUES ('H01','001').
                strUpFlg = "1"
            End If

            ' Both fallback paths leave country "001" in gstrctKDHT, which fGetTitle then uses as
            ' its lookup key.
            gstrctKDHT.strCountry = "001" '国コードセット

            Select Case strUpFlg
                Case "0"
                    Keydata(0) = "HTNumber"
                    Replydata(0) = gstrctKDHT.strHdNo
                    strCon = ""
                    strCon = Keydata(0) & " = '" & Replace(Replydata(0), "'", "''") & "'"

                    strUpdSQL = "UPDATE HTCTRL SET Country='" & gstrctKDHT.strCountry & "' WHERE " & strCon
                    affected_rows = dbClient.Execute(strUpdSQL)
                Case "1"
                    strUpdSQL = "INSERT INTO HTCTRL (HTNumber,Country) VALUES ('" & Replace(gstrctKDHT.strHdNo, "'", "''") & "','" & gstrctKDHT.strCountry & "')"

                    affected_rows = dbClient.Execute(strUpdSQL)
            End Select

            intRtn = 0

        Catch ex As Exception
            sErrLog(gAppName, "fGetCountry", ex.ToString)
        End Try

        Return intRtn
    End Function

    '***********************************************************************************
    '処理名 ： fGetTitle
    '機能 ：  
    '返り値 ： 処理結果... －1:エラー　0:正常終了　－2：データNOT FOUND
    '機能説明 ： タイトルマスターからタイトルを取得する
    '***********************************************************************************
    Private Function fGetTitle() As Integer
        Dim intRtn As Integer
        Dim strCon As String
        Dim strUpd As String

        Dim Replydata(0) As String
        Dim Keydata(0) As String

        Try
            intRtn = -1
            Dim tmpTitle As Dictionary(Of String, String)
            Dim Str As String

            strCon = ""
            strCon = "Country = '" & Replace(gstrctKDHT.strCountry, "'", "''") & "'"
            strCon = strCon & " and PrgID = '" & Replace(gstrctKDHT.strPrgID, "'", "''") & "'"
            tmpStr = dbClient.Query("SELECT * FROM HTTITLE WHERE " & strCon)

            tmpTitle = New Dictionary(Of String, String)
            Dim strTitle As String

            strTitle = ""
            If tmpStr.Count > 0 Then
                tmpTitle = tmpStr(0)
                Str = Nothing
                ' A row without a Title column still counts as found and sets gstrctKDHT.strTitle
                ' to "".
                If tmpTitle.TryGetValue("Title", Str) Then
                    strTitle = RTrim(Str)
                End If
                gstrctKDHT.strTitle = strTitle
            Else
                ' On -2 HTCTRL is not updated, so ExeName keeps its previous value.
                Return -2
            End If

            Keydata(0) = "HTNumber"
            Replydata(0) = gstrctKDHT.strHdNo
            strCon = ""
            strCon = Keydata(0) & " = '" & Replace(Replydata(0), "'", "''") & "'"

            ' ExeName is written only after a title row was found, on the same HTCTRL row
            ' fGetCountry read or created.
            strUpd = "UPDATE HTCTRL SET ExeName='" & Replace(gstrctKDHT.strPrgID, "'", "''") & "' WHERE " & strCon
            affected_rows = dbClient.Execute(strUpd)

            intRtn = 0

        Catch Ex As Exception
            sErrLog(gAppName, "fGetTitle", Ex.ToString)
        End Try

        Return intRtn
    End Function

    '***********************************************************************************
    '処理名 ： fGetEmplName
    '機能 ：  
    '返り値 ： 処理結果... －1:エラー　0:正常終了　－2：データNOT FOUND 
    '機能説明 ： 従業員名の読み出し
    '***********************************************************************************
    Private Function fGetEmplName(ByVal pstrUserNo As String) As Integer
        Dim intRtn As Integer
        Dim strCon As String

        Try
            intRtn = -1
            '従業員名称読込
            Dim tmpName As Dictionary(Of String, String)
            Dim Str As String

            strCon = ""
            strCon = "EmplCode = '" & Replace(pstrUserNo, "'", "''") & "'"
            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & strCon)
            tmpName = New Dictionary(Of String, String)

            Dim strName As String

            strName = ""
            If tmpStr.Count > 0 Then
                tmpName = tmpStr(0)

                Str = Nothing
                If tmpName.TryGetValue("EmplName", Str) Then
                    strName = RTrim(Str)
                End If
                gstrctKDHT.strUserName = strName
            Else
                ' An unknown code leaves gstrctKDHT.strUserName unchanged.
                Return -2
            End If

            intRtn = 0

        Catch Ex As Exception
            ' intRtn is still -1 here, which frm6000_Load turns into the DB error box and
            ' gintStatus 5.
            sErrLog(gAppName, "fGetEmplName", Ex.ToString)
        End Try

        Return intRtn
    End Function
#End Region
End Class

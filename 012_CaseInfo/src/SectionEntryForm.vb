' Handles scans that select a section. A code beginning with G names a center code, section ID and
' section, and the matching SECTION row is looked up. On a match the values are copied into
' gstrctKDHT and gstrctKDPL, and the row's Hinmei text is checked as a four-part dotted address
' and padded into gstrctKDPL.strIPAddress. The HTCTRL row for this handheld's number then gets the
' new section. Activated attaches the shared scanner once; each scan passes fCheckCode, then
' fProcInput sets mint1010status and btScanLib_OnScan turns it into an NG beep or a gintStatus
' value and Close. The fixed codes OCMENUBACK and OCSHUTDOWN go back or end the application.
Imports CaseInfo.modConst
Imports CaseInfo.modConstKDPL
Imports CaseInfo.modConstMakeAP
Public Class SectionEntryForm
    ''' <summary>
    ''' Shared scanner object from BtScan2.BtScanLib.getInstance, assigned on the first activation.
    ''' </summary>
    Dim btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Set once the scan handler is attached, so reactivating the form does not attach it a second
    ''' time.
    ''' </summary>
    Dim scanHandler As Boolean = False

    ''' <summary>
    ''' Rows from the last SECTION query, each a dictionary from column name to value; only the
    ''' first row is read.
    ''' </summary>
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
    ''' <summary>
    ''' Set by fProcInput and read right after it by btScanLib_OnScan to pick the reaction to the
    ''' scan.
    ''' </summary>
    Public mint1010status As Integer

    ''' <summary>
    ''' How btScanLib_OnScan uses each value: MENUBACK closes with gintStatus 1, SHUTDOWN calls
    ''' sFinishApp and closes with 29. NOTG and NOTEXIST only beep NG and keep the form open.
    ''' NOTADDRS closes with 21, DONE closes with 3.
    ''' </summary>
    Enum M1010_STATUS As Integer
        INIT = 0
        MENUBACK = 1
        SHUTDOWN = 2
        NOTG = 3
        NOTEXIST = 4
        NOTADDRS = 5
        DONE = 6
    End Enum

    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : InitializeComponent()の後一度だけ実行する処理です
    '       備考 : none
    '       返送 : none
    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub frm1010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On a 240-pixel-wide screen the form is passed to VGAtoQVGA before the title and name are
        ' shown.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            VGAtoQVGA(Me)
        End If

        Dim intErr As Integer = 0

        ' Any exception during display leaves Load through the Catch without logging, and the form
        ' stays open.
        Try
            'ステートマシンの初期化
            mint1010status = M1010_STATUS.INIT

            If intErr <> 0 Then Err.Raise(-2147221503, gAppName, "WarpError")

            sDisp1010()

            sMain()

            If intErr <> 0 Then Err.Raise(-2147221503, gAppName, "WarpError")


        Catch ex As Exception
            '予期せぬエラー
            Exit Sub
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : Disaplay on Control Visual Function
    '       備考 : None
    '       返送 : None
    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub sDisp1010()

        '「ＨＴ」タイトル(詳細)
        wfTitle.Text = gstrctKDHT.strTitle
        '「氏名」
        wfName.Text = gstrctKDHT.strUserName

    End Sub

    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : scan Code 処理
    '       備考 : none
    '       返送 : none
    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strScan As String = result
        Dim intRet As Integer

        ' Scans refused by fCheckCode only beep NG; fProcInput is not called.
        If fCheckCode(strScan) = False Then
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Exit Sub
        End If

        ' Parsing uses the scan with trailing spaces removed; the NOTG log below records the raw
        ' scan.
        intRet = fProcInput(RTrim(strScan))

        ' A -1 return shows the DB Error box and keeps the form open. It comes from an exception
        ' in fProcInput, and also from a G scan whose SECTION query returns no rows.
        If intRet = 0 Then
            Select Case mint1010status
                Case M1010_STATUS.INIT

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    '次画面へ遷移
                    gintStatus = 2
                    Me.Close()

                ' MENUBACK: the handler is detached and the scanner disabled before closing with
                ' gintStatus 1.
                Case M1010_STATUS.MENUBACK

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    '前画面へ遷移
                    gintStatus = 1
                    Me.Close()

                ' SHUTDOWN: sFinishApp runs first, then gintStatus 29 is written and the form
                ' closes.
                Case M1010_STATUS.SHUTDOWN
                    '処理終了
                    sFinishApp()
                    gintStatus = 29

                    Me.Close()

                ' NOTG: a scan not starting with G is refused with an NG beep and logged through
                ' sOutputLog; the form waits for another scan.
                Case M1010_STATUS.NOTG
                    'キー入力を受け付けない
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    sOutputLog(gstrctPicsIni.strOutput_KDPL, "KDPL1E10", "J******", strScan)
                    Exit Sub
                ' NOTEXIST: a row came back but its trimmed values did not equal the parsed ones.
                ' Only an NG beep is given, with no log entry.
                Case M1010_STATUS.NOTEXIST
                    'キー入力を受け付けない
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    Exit Sub
                ' NOTADDRS: the section was found and already copied into the globals, but its
                ' Hinmei address was empty or malformed. The form closes with 21 so the caller can
                ' tell this apart from DONE.
                Case M1010_STATUS.NOTADDRS

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    gintStatus = 21

                    Me.Close()
                Case M1010_STATUS.DONE

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()

                    '次画面へ遷移
                    gintStatus = 3
                    Me.Close()

                Case Else
                    '処理なし

            End Select
        Else
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub
    Public Sub sMain()
        '処理なし
    End Sub


    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : キー入力内容判定
    '       備考 : none
    '       返送 : none
    '----------------------------------------------------------------------------------------------------------------------------
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' Starts at -1, which is returned from the Catch and from the zero-row branch; every other
        ' path sets mint1010status and returns 0.
        fProcInput = -1

        Dim strWhereName() As String = New String(2) {}
        Dim strWhereItem() As String = New String(2) {}

        Dim strWhereColumn() As String = New String(0) {}
        Dim strWhereValue() As String = New String(0) {}

        Dim strQuery As String
        Dim CenterCode As String
        Dim SectionID As String
        Dim SectionName As String
        Dim BHK As String
        Dim Section As String
        Dim Hinmei As String
        Dim strTemp As String
        Dim tmpDict As Dictionary(Of String, String)
        Dim val As String


        Const sProcName As String = "fProcInput"


        Dim strVal As String()

        Try

            ' The two fixed codes return at once without a database call.
            If pstrInput = "OCMENUBACK" Then
                mint1010status = M1010_STATUS.MENUBACK

                fProcInput = 0

                Exit Function
            End If

            If pstrInput = "OCSHUTDOWN" Then
                mint1010status = M1010_STATUS.SHUTDOWN
                fProcInput = 0
                Exit Function
            End If

            If pstrInput.StartsWith("G") = True Then

                ' 移動項目を入力
                strWhereName(0) = "CenterCode"
                strWhereName(1) = "SectionID"
                strWhereName(2) = "Section"
                ' Fixed positions after the leading G: characters 2 to 6 are the center code, 7
                ' the section ID, 8 onward the section, each with trailing spaces cut. For
                ' G12345A07 this gives 12345, A and 07. A short scan yields empty parts, since Mid
                ' returns an empty string past the end.
                strWhereItem(0) = RTrim(Mid(pstrInput, 2, 5))
                strWhereItem(1) = RTrim(Mid(pstrInput, 7, 1))
                strWhereItem(2) = RTrim(Mid(pstrInput, 8))


                strQuery = ""

                ' Values are quoted with single quotes doubled, giving CenterCode = '...' and
                ' SectionID = '...' and Section = '...'.
                strQuery = strWhereName(0) + " = '" + Replace(strWhereItem(0), "'", "''") + "'"
                strQuery &= " and " + strWhereName(1) + " = '" + Replace(strWhereItem(1), "'", "''") + "'"
                strQuery &= " and " + strWhereName(2) + " = '" + Replace(strWhereItem(2), "'", "''") + "'"


                tmpStr = dbClient.Query("SELECT * FROM SECTION WHERE " + strQuery)
                tmpDict = New Dictionary(Of String, String)

                ' Empty defaults stand for any column the row lacks, since TryGetValue below
                ' leaves them unchanged when a key is missing.
                CenterCode = ""
                SectionID = ""
                Section = ""
                BHK = ""
                SectionName = ""
                Hinmei = ""

                ' With rows, the first one is compared against the parsed values. With none, the
                ' method returns -1 and the caller shows the DB Error box.
                If tmpStr.Count > 0 Then

                    tmpDict = tmpStr(0)
                    val = Nothing
                    ' Each found value has trailing spaces trimmed so it compares equal to the
                    ' RTrim-ed parts of the scan.
                    If tmpDict.TryGetValue("CenterCode", val) Then CenterCode = RTrim(val)
                    If tmpDict.TryGetValue("SectionID", val) Then SectionID = RTrim(val)
                    If tmpDict.TryGetValue("Section", val) Then Section = RTrim(val)
                    If tmpDict.TryGetValue("Bhk", val) Then BHK = RTrim(val)
                    If tmpDict.TryGetValue("Name", val) Then SectionName = RTrim(val)
                    If tmpDict.TryGetValue("Hinmei", val) Then Hinmei = RTrim(val)

                    '存在するＫＤＰＬで、かつ、何も入力されていなければＯＫ
                    If strWhereItem(0) = CenterCode And _
                        strWhereItem(1) = SectionID And _
                        strWhereItem(2) = Section Then

                        'ＨＴ名に入力されたＫＤＰＬを更新
                        gstrctKDHT.strSectionID = SectionID
                        ' The globals are filled before the address checks below, so even a
                        ' NOTADDRS result leaves this section selected. ItemEditForm builds its
                        ' SECTION update from these same gstrctKDPL fields.
                        gstrctKDHT.strSection = Section

                        gstrctKDPL.strCenterCode = CenterCode

                        gstrctKDPL.strBhk = BHK

                        gstrctKDPL.strSectionID = gstrctKDHT.strSectionID

                        gstrctKDPL.strSection = gstrctKDHT.strSection
                        'KDPLパラメータ：名称
                        gstrctKDPL.strSectionName = SectionName

                        ' Hinmei holds the dotted address text that ItemEditForm writes; an empty
                        ' value ends as NOTADDRS.
                        strTemp = Hinmei
                        If strTemp = "" Then
                            '------------------------------------------------------
                            '未入力は再入力させる
                            '------------------------------------------------------
                            mint1010status = M1010_STATUS.NOTADDRS
                            '------------------------------------------------------
                            'fProcInput関数に対する戻り値設定
                            '------------------------------------------------------
                            fProcInput = 0

                            Exit Function
                        End If

                        ' Exactly four dot-separated parts are required; three or five parts end
                        ' as NOTADDRS before any padding.
                        strVal = Split(strTemp, ".")
                        If strVal.Length <> 4 Then
                            mint1010status = M1010_STATUS.NOTADDRS
                            fProcInput = 0
                            Exit Function
                        End If
                        ' Each part is left-padded to three digits, so parts 1, 22, 333 and 4 give
                        ' 001022333004. PadLeft never shortens, so a part longer than three
                        ' characters lengthens the result.
                        gstrctKDPL.strIPAddress = strVal(0).PadLeft(3, "0"c) + strVal(1).PadLeft(3, "0"c) + strVal(2).PadLeft(3, "0"c) + strVal(3).PadLeft(3, "0"c)

                        ' A part containing non-digits makes the joined text non-numeric, so the
                        ' scan ends as NOTADDRS and HTCTRL is not updated.
                        If IsNumeric(gstrctKDPL.strIPAddress) = False Then
                            mint1010status = M1010_STATUS.NOTADDRS
                            fProcInput = 0
                            Exit Function
                        End If


                        ' The HTCTRL row is matched on HTNumber equal to gstrctKDHT.strHdNo, and
                        ' its SectionID and Section columns get the values just found.
                        strWhereColumn(0) = "HTNumber"
                        strWhereValue(0) = gstrctKDHT.strHdNo
                        ' Values are quoted, with single quotes doubled.
                        affected_rows = dbClient.Execute("UPDATE HTCTRL SET SectionID='" + Replace(gstrctKDHT.strSectionID, "'", "''") + "' , Section='" + Replace(gstrctKDHT.strSection, "'", "''") + "' WHERE " + strWhereColumn(0) + "='" + Replace(strWhereValue(0), "'", "''") + "'")
                        ' DONE is set whatever row count Execute returns into affected_rows.
                        fProcInput = 0

                        mint1010status = M1010_STATUS.DONE
                        Exit Function
                    Else
                        ' The row did not match once trimmed, so the scan is refused as NOTEXIST
                        ' and no global is changed.
                        mint1010status = M1010_STATUS.NOTEXIST
                        fProcInput = 0
                        Exit Function
                    End If
                ElseIf tmpStr.Count = 0 Then
                    '無し
                    Exit Function
                Else
                    mint1010status = M1010_STATUS.NOTEXIST
                    fProcInput = 0
                    Exit Function
                End If
            Else
                ' Anything not starting with G, other than the two fixed codes, becomes NOTG.
                mint1010status = M1010_STATUS.NOTG
                fProcInput = 0
                Exit Function
            End If

        Catch exp As Exception
            sErrLog(gAppName, sProcName, exp.ToString())
            Exit Function
        End Try

    End Function

    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : キーダウン
    '       備考 : none
    '       返送 : none
    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub frm1010_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Only F2 acts: the scanner is released and the form closes with gintStatus 29, the same
        ' code a shutdown scan writes. Return and F1 are caught and ignored.
        Select Case e.KeyCode.ToString()
            Case "Return"
            Case "F1"
            Case "F2"
                '処理終了
                RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                btScanLib.Disable()
                gintStatus = 29
                Me.Close()
            Case Else
        End Select
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------
    '       機能 : フォームがアクティブになった直後に発生します
    '       備考 : none
    '       返送 : none
    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub frm1010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activated fires on every return of focus. The flag makes attaching the handler and
        ' enabling the scanner happen once per form instance.
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub
End Class

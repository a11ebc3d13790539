' Handles a barcode scan that selects a warehouse section for the handheld, looks it up in the
' SECTION table and records it against this terminal in HTCTRL before closing. Activated attaches
' the form once to the shared BtScanLib instance. Each scan then flows through btScanLib_OnScan,
' which checks the code, lets fProcInput classify the input into mint3010status, and acts on that
' status. Every closing path detaches the OnScan handler and disables the scanner before it sets
' gintStatus and closes. F2 gives the same exit from the keyboard.
Imports BtScan2

Public Class SectionScanForm

    Private scanLib As BtScanLib
    ''' <summary>
    ''' Guards Activated so the scan handler is attached only once; Activated fires each time the
    ''' form regains focus, and a second AddHandler would run btScanLib_OnScan twice per scan.
    ''' </summary>
    Private scanHandler As Boolean = False

    ''' <summary>
    ''' Rows returned by the last SECTION query, each a column-name to value map; only the first row
    ''' is read.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    ''' <summary>
    ''' Outcome of the last fProcInput call, one of M3010_STATUS; btScanLib_OnScan acts on it only
    ''' when fProcInput returned 0.
    ''' </summary>
    Public mint3010status As Integer

    Public Sub New()
        MyBase.New()

        'Windows フォーム デザイナでサポートされるために必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Return and F1 are consumed with no action, F2 releases the scanner and closes with
    ''' gintStatus 16, and other keys are ignored.
    ''' </summary>
    Private Sub SectionScanForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As String = e.KeyCode.ToString
        Select Case KeyCode
            Case "Return"
                Exit Sub

            Case "F1"
                Exit Sub

            Case "F2"
                'メニューへ
                RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                scanLib.Disable()
                gintStatus = 16       'キーチェック押下中
                Me.Close()
            Case Else
        End Select
    End Sub

    Private Sub SectionScanForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' On a 240-pixel-wide primary screen the layout is rescaled by VGAtoQVGA before anything
        ' is shown.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            VGAtoQVGA(Me)
        End If
        Try
            ' Status starts at INIT; an exception from display or sMain is swallowed and the form
            ' stays open.
            mint3010status = M3010_STATUS.INIT          '初期化
            Call sDisp3010()                            '画面表示処理
            Call sMain()                                'メイン
        Catch exp As Exception
            Exit Sub
        End Try
    End Sub


    Private Sub sDisp3010()
        '担当者設定－数量確認メニュー画面(frm7000) 　（担当者を未設定　フラグ立て）
        Me.wfName.Text = gstrctKDHT.strUserName     '担当者　　　　　　　　　　　
    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim result2 As String
        result2 = result

        '読取データのチェックデジット確認
        If fCheckCode(result2) = False Then
            'チェックデジットＮＧの場合はエラー音を鳴らして終了
            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            ' A scan that fails fCheckCode only beeps; status and database are left untouched.
            Exit Sub
        End If

        Dim rtn As Integer
        ' Trailing spaces are trimmed before parsing; a return of 0 means mint3010status holds the
        ' outcome, while -1 means the HTCTRL update changed no rows or an exception was logged.
        rtn = fProcInput(RTrim(result2))        '入力チェック＆データセット
        If rtn = 0 Then             '入力チェック＆データセットOK？

            Select Case mint3010status
                Case M3010_STATUS.INIT
                    '終了
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 2
                    Me.Close()

                Case M3010_STATUS.MENUBACK    '"OCMENUBACK"
                    '数量確認メニューへ
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 1
                    Me.Close()

                Case M3010_STATUS.SHUTDOWN      '"OCSHUTDOWN"
                    'ＨＴ終了処理
                    Call sFinishApp()
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 18
                    Me.Close()

                Case M3010_STATUS.NOTG          'Gから始まる以外の入力
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    ' The error log records the expected pattern G********* next to the raw scan.
                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX3E15", "G*********", result2) 'エラーログ出力

                ' A section that is not found, or a row whose trimmed keys differ from the scanned
                ' ones, only beeps, so the form stays open for another scan.
                Case M3010_STATUS.NOTEXIST     '倉庫棚組み合わせマスター検索結果なし
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

                Case M3010_STATUS.DONE
                    '終了
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = 4
                    Me.Close()

            End Select
        Else       '入力チェック＆データセットNG？
            ' Reached when fProcInput returns -1; the form stays open and the scanner stays
            ' enabled.
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    Sub sMain()

    End Sub

    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' Defaults to -1 so that each Exit Function path (no rows updated, or a caught exception)
        ' reports failure to btScanLib_OnScan.
        fProcInput = -1                 '初期化

        Try

            '入力データは"OCMENUBACK"    数量確認メニュー画面へ
            If pstrInput = "OCMENUBACK" Then

                '出力値をセット
                mint3010status = M3010_STATUS.MENUBACK
                Return 0
            End If

            '入力データは"OCSHUTDOWN"    シャットダウン
            If pstrInput = "OCSHUTDOWN" Then

                '出力値をセット
                mint3010status = M3010_STATUS.SHUTDOWN
                Return 0
            End If


            '入力データはGで始まる場合
            If Not pstrInput.StartsWith("G") Then

                mint3010status = M3010_STATUS.NOTG
                Return 0

            End If

            Dim strQuery As String

            'テーブル名をセット
            Dim condition_name(0) As String
            Dim condition_value(0) As String

            Dim and_condition_name(2) As String
            Dim and_condition_value(2) As String

          
            '＜入力データの解析
            '項目名
            and_condition_name(0) = "CenterCode"
            and_condition_name(1) = "SectionID"
            and_condition_name(2) = "Section"

            '値
            and_condition_value(0) = RTrim(Mid(pstrInput, 2, 5))
            and_condition_value(1) = RTrim(Mid(pstrInput, 7, 1))
            and_condition_value(2) = RTrim(Mid(pstrInput, 8))

            '条件どり＆存在チェック

            '変数初期化
            strQuery = ""

            ' Each value has its single quotes doubled so it stays inside its quoted SQL literal.
            strQuery = and_condition_name(0) & " = '" & Replace(and_condition_value(0), "'", "''") & "'"
            strQuery = strQuery & " and " & and_condition_name(1) & " = '" & Replace(and_condition_value(1), "'", "''") & "'"
            strQuery = strQuery & " and " & and_condition_name(2) & " = '" & Replace(and_condition_value(2), "'", "''") & "'"

            '格納テーブル名が存在する：クエリー発行
            tmpStr = dbClient.Query("SELECT * FROM SECTION WHERE " & strQuery)

            Dim tmp As Dictionary(Of String, String)
            tmp = New Dictionary(Of String, String)

            Dim pstrCenterCode As String = ""
            Dim pstrSectionID As String = ""
            Dim pstrHeadPol As String = ""
            Dim pstrSection As String = ""
            Dim pstrBhk As String = ""

            ' Only the first returned row is used; a column missing from it leaves the matching
            ' local as an empty string.
            If tmpStr.Count > 0 Then
                tmp = tmpStr(0)
                Dim value As String = Nothing
                If tmp.TryGetValue("CenterCode", value) Then

                    Console.WriteLine("RESULT: {0}", value)
                    pstrCenterCode = value
                End If

                If tmp.TryGetValue("SectionID", value) Then

                    Console.WriteLine("RESULT: {0}", value)
                    pstrSectionID = value
                End If

                If tmp.TryGetValue("Section", value) Then

                    Console.WriteLine("RESULT: {0}", value)
                    pstrSection = value
                End If

                If tmp.TryGetValue("Bhk", value) Then

                    Console.WriteLine("RESULT: {0}", value)
                    pstrBhk = value
                End If

                If tmp.TryGetValue("Name", value) Then

                    Console.WriteLine("RESULT: {0}", value)
                    pstrHeadPol = value
                End If

                '入力された倉庫と取得した倉庫コードが一致したら
                If and_condition_value(0) = RTrim(pstrCenterCode) And and_condition_value(1) = RTrim(pstrSectionID) And and_condition_value(2) = RTrim(pstrSection) Then

                    '取得コードをセットし値を返す
                    gstrctKDHT.strSectionID = RTrim(pstrSectionID)
                    gstrctKDHT.strSection = RTrim(pstrSection)
                    gstrctCALNOREX.strCenterCode = RTrim(pstrCenterCode)
                    gstrctCALNOREX.strBhk = RTrim(pstrBhk)
                    gstrctCALNOREX.strSectionID = gstrctKDHT.strSectionID
                    gstrctCALNOREX.strSection = gstrctKDHT.strSection
                    gstrctCALNOREX.strSectionName = RTrim(pstrHeadPol)

                    '＜PICS.HTCTRL＞更新処理
                    Dim strSQL As String

                    '項目名
                    condition_name(0) = "HTNumber"

                    '値
                    condition_value(0) = gstrctKDHT.strHdNo

                    '変数初期化
                    strQuery = ""

                    strQuery = condition_name(0) & " = '" & Replace(condition_value(0), "'", "''") & "'"

                    ' Writes the chosen section into this terminal's HTCTRL row, keyed by
                    ' gstrctKDHT.strHdNo.
                    strSQL = "UPDATE HTCTRL SET SectionID='" & Replace(gstrctKDHT.strSectionID, "'", "''") & "' , Section='" & Replace(gstrctKDHT.strSection, "'", "''") & "' WHERE " & strQuery

                    affected_rows = dbClient.Execute(strSQL)

                    ' If no row is updated, the result stays -1 and the caller shows the DB Error
                    ' message; otherwise the result becomes 0 with status DONE.
                    If affected_rows = 0 Then
                        Exit Function
                    Else
                        fProcInput = 0
                        mint3010status = M3010_STATUS.DONE

                    End If


                Else
                    mint3010status = M3010_STATUS.NOTEXIST
                    Return 0

                End If
            Else

                mint3010status = M3010_STATUS.NOTEXIST
                Return 0
            End If

            Return 0

        Catch exp As Exception
            ' An exception is logged and returns -1, and mint3010status keeps its previous value.
            Call sErrLog(gAppName, "fProcInput", exp.ToString())
            Exit Function
        End Try
    End Function

    '****************************************************************
    'Function Name      :SectionScanForm_Activated
    'Outline            :フォーム表示
    'Argument           :sender 　(I/ )  Object 　オブジェクト
    '                   :e 　     (I/ )  EventArgs データ
    '****************************************************************

    Private Sub SectionScanForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Runs on every activation but registers only once, attaching the handler before the
        ' shared scanner is enabled.
        If Me.scanHandler = False Then
            scanLib = BtScanLib.getInstance() '//Get BtScanLib handler getInstance() は1回めの呼び出し時にのみオブジェクトを生成する。同じプロセス内では、2回め以降は呼び出し時にすでに生成されているオブジェクトが返される。
            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan '//バーコード読み取り時に呼ばれるコールバック関数を登録する
            Me.scanHandler = True
            scanLib.Debug = False  'デバッグモード
            scanLib.Enable()  'ハンドラーを有効化
        End If
    End Sub

    'Enum
    Enum M3010_STATUS
        INIT = 0        '初期化
        MENUBACK        '数量確認メニュー画面へ
        SHUTDOWN        'シャットダウン
        NOTG            'Gから始まる以外の入力
        NOTEXIST        '倉庫棚組合せマスター検索結果なし
        ''' <summary>
        ''' Set only after the HTCTRL update changes at least one row.
        ''' </summary>
        DONE


    End Enum


End Class

' Startup module that reads connection settings from a comma-separated Setting.ini next to the
' executable, keeping built-in defaults for any missing field, and creates the Btrieve client from
' them. It then loads program settings through sGetIni and runs a screen loop. Each form opens
' modally, and after each one closes the shared gintStatus value picks the next form. The loop
' ends at status 5, when the startup form is disposed and the application exits.
Imports System.IO
Imports BTClientLib

Module Module1

    Public PIC_DIR As String = "\FlashDisk\BT_FILES\drv1\LAT\pic\"

    '.iniファイル取得情報
    Public strIP As String                  'IPアドレス
    Public intPort As Integer               'PortNo.
    Public strDatabase As String            'Database

    Public errFlag As Boolean = False
    '2010.06.18 構内⇔構内実施

    Public MainForm As New StartupForm

    Sub Main()
        ' Status 0 makes the first pass of the loop open the startup form.
        gintStatus = 0
        gstrctKDHT.initialize()
        gstrctKDHT.strPrgID = G_CONST_PGID_6000

        Dim f3 As ScanForm
        Dim f4 As CartonForm
        Dim f5 As PackageDisplayForm
        Dim f20 As frm6020

        Const GSTR_APPNAME As String = "Setting.ini"
        Dim PATH As String = fgetAppPath() '実行ファイルのパスを返す
        Dim strPFile As String = System.IO.Path.Combine(PATH, GSTR_APPNAME) 'ファイルのフルパスを得る

        '接続情報格納配列作成
        Dim sr As StreamReader
        Dim strBagData As String
        Dim Words() As String
        ' Counts the fields read so far; only positions 0 to 2 are used, and any extra fields are
        ' ignored.
        Dim i As Integer = 0

        'デフォルト値設定
        strIP = "192.168.1.1"
        intPort = 11433
        strDatabase = "demodata"

        '.iniファイルからデータ取得
        If File.Exists(strPFile) Then
            sr = New StreamReader(strPFile)
            strBagData = sr.ReadToEnd
            sr.Close()
            ' The file is one comma-separated record: field 0 is the address, field 1 the port,
            ' field 2 the database name.
            Words = strBagData.Trim().Split(","c)
            For Each Word As String In Words
                If i = 0 Then
                    'ip
                    strIP = Word
                ElseIf i = 1 Then
                    'port
                    If IsNumeric(Word) Then
                        intPort = Convert.ToInt32(Word)
                    End If
                ElseIf i = 2 Then
                    '名前
                    strDatabase = Word
                End If
                i += 1
            Next

        End If

        ' The client is created before sGetIni runs, so it always gets either the file values or
        ' the defaults.
        dbClient = New BtrieveDbClient(strIP, intPort, strDatabase)

        'Initializeﾌﾟﾛｼｰｼﾞｬ起動
        If sGetIni() = False Then

            'システムErrorログ出力
            sErrLog(gAppName, "Main", "No ini file")
            ' If settings fail to load, the app stops here without showing any form.
            Exit Sub
        End If

        Try
            Do

                Select Case gintStatus
                    Case 0
                        ' The same MainForm instance is reused every time status returns to 0,
                        ' while the other screens are created fresh and disposed after each use.
                        MainForm.ShowDialog() '6000
                    Case 1  '入出庫作業選択
                        f3 = New ScanForm
                        f3.ShowDialog()
                        f3.Dispose()

                    Case 2  '作業確定
                        f4 = New CartonForm
                        f4.ShowDialog()
                        f4.Dispose()

                    Case 3  'ルート選択
                        f5 = New PackageDisplayForm
                        f5.ShowDialog()
                        f5.Dispose()

                    Case 4  '梱包確認
                        f20 = New frm6020
                        f20.ShowDialog()
                        f20.Dispose()

                    Case 5
                        ' Status 5 is the only way out of the loop.
                        Exit Do

                End Select
            Loop

            'MainFormを消去してから終了
            MainForm.Close()
            MainForm.Dispose()
            ' Application exit runs only after the startup form has been closed and disposed.
            sFdEnd()

        Catch ex As Exception
            ' An exception from any screen ends the loop and is logged, and sFdEnd is not reached.
            sErrLog(gAppName, "Main", ex.ToString)
        End Try

    End Sub

    '===================================================================================
    '関数名    ：sGetIni
    '処理説明  ：フォームがイニシャライズされる前に通る処理
    '           ：各プロシージャー内でネットワーク接続のため、
    '           ：この処理だけはプロシージャーの外で実行（失敗した場合はアプリを終了する）
    'コメント  ：主なシーケンス
    '           ：①ログファイルより情報を取得
    '           ：②管理情報を設定（任意)
    '戻り値    ：正常=True　異常=False
    '===================================================================================
    Private Function sGetIni() As Boolean

        ' The result stays False unless fGetIniData succeeds for the current program ID.
        Dim blnRet As Boolean = False
        Dim ret As String = Nothing

        '◆プログラムIDを取得する
        If fGetIniData(fGetPrgID(), ret) = False Then

            Exit Function

        End If

        blnRet = True

        Return blnRet

    End Function

    '===================================================================================
    '関数名    ：Private Function sDBInit() As Boolean
    '処理説明  ：ファイルオープン処理を行う
    '戻り値    ：なし
    '===================================================================================
    Private Function sDBInit() As Boolean

        ' The result is set to True only after gAppName has been filled in.
        sDBInit = False

        '変数の初期化
        '============基本機能============
        gAppName = fGetAppName()

        sDBInit = True

        '-----終了-----
    End Function

    '===================================================================================
    '関数名    ：Private Sub sFdEnd()
    '処理説明  ：終了処理を行う
    '戻り値    ：なし
    '===================================================================================
    Private Sub sFdEnd()
        Try

            ' Any error raised while exiting is logged rather than passed on.
            Application.Exit()

        Catch ex As Exception
            sErrLog(gAppName, "sFdEnd", ex.ToString)
        End Try
    End Sub

End Module

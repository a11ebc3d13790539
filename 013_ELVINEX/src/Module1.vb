Imports System.IO

''' <summary>
''' Holds the connection settings and the one menu form shared by the whole run. Main runs the
''' screen loop until the work status reaches 24.
''' </summary>
Module Module1

    '---------------------------------------------------------------------------
    '   定数定義
    '---------------------------------------------------------------------------
    Public PIC_DIR As String = "\FlashDisk\BT_FILES\drv1\LAT\pic\"
    Public errFlag As Boolean = False   'メインメニュー　システムエラー検知用
    ''' <summary>
    ''' Created once when the module first loads and reused on every return to status 0. It is
    ''' closed and disposed only after the loop ends.
    ''' </summary>
    Public MainForm As New frm2000
    ''' <summary>
    ''' These three fields start with built-in defaults in Main and are replaced by the fields of
    ''' Setting.ini when that file exists.
    ''' </summary>
    Public strIP As String
    Public intPort As Integer
    Public strDatabase As String

    Public Sub Main()

        ' Status 0 makes the first pass of the loop show MainForm.
        gintStatus = 0
        gstrctKDHT.initialize()
        gstrctKDHT.strPrgID = G_CONST_PGID_2000

        Dim f5 As frm2005
        Dim f1 As frm2010
        Dim f3 As frm2015
        Dim f6 As frm2020
        Dim f7 As frm2025
        Dim f72 As DeliveryScanForm
        Dim f14 As CartonLabelForm2
        Dim f16 As PackingForm
        Dim f8 As PackLabelScanForm

        Dim f9 As StockSearchForm
        Dim f10 As CartonLabelForm3
        Dim f18 As ScanInputForm
        Dim f19 As ReturnConfirmForm
        Dim f20 As UserInfoForm

        Dim strFileName As String = "Setting.ini"
        Dim strAppPath As String = fgetAppPath()
        Dim strPath As String = Path.Combine(strAppPath, strFileName)

        ' h counts comma-separated fields in Setting.ini. Only the first three are used, and any
        ' further fields are ignored.
        Dim h As Integer = 0
        strIP = "192.168.1.1"
        intPort = 11433
        strDatabase = "demodata"

        ' When the file is missing, the defaults stay in place. A file with fewer than three
        ' fields changes only the fields it has.
        If IO.File.Exists(strPath) Then
            Dim r As New System.IO.StreamReader(strPath)
            Dim _text As String = r.ReadToEnd
            ' Fields are used exactly as split, so spaces or a line break next to a value stay
            ' part of it. For example, "host,1234,data" gives strIP "host", intPort 1234 and
            ' strDatabase "data".
            Dim tmps As String() = _text.Split(",")

            Dim s As String
            For Each s In tmps
                If h = 0 Then
                    strIP = s
                ElseIf h = 1 Then
                    ' A non-numeric second field leaves the default port in place.
                    If IsNumeric(s) Then
                        intPort = Convert.ToInt32(s)
                    End If
                ElseIf h = 2 Then
                    strDatabase = s
                End If

                h = h + 1
            Next
        End If

        ' Built after the file is read, so it uses the file's values rather than the defaults.
        dbClient = New BTClientLib.BtrieveDbClient(strIP, intPort, strDatabase)

        ' If the program settings cannot be loaded, Main returns without opening any screen, which
        ' ends the program.
        If sGetIni() = False Then
            sErrLog(gAppName, "Main", "No ini file")
            Return
        End If

        Try

            ' Each pass opens the screen for the current gintStatus modally and reads the status
            ' again once that screen closes. Status 24 leaves the loop.
            Do
                Select Case gintStatus
                    Case 0
                        Call MainForm.ShowDialog()
                    Case 1
                        ' Every screen except MainForm is created fresh for each visit and
                        ' disposed as soon as it closes.
                        f5 = New frm2005()
                        f5.ShowDialog()
                        Call f5.Dispose()
                    Case 2
                        f1 = New frm2010()
                        f1.ShowDialog()
                        Call f1.Dispose()
                    Case 4
                        f3 = New frm2015()
                        f3.ShowDialog()
                        Call f3.Dispose()
                    Case 6
                        f6 = New frm2020()
                        f6.ShowDialog()
                        Call f6.Dispose()
                    Case 7
                        f7 = New frm2025()
                        f7.ShowDialog()
                        Call f7.Dispose()
                    Case 8
                        f72 = New DeliveryScanForm()
                        f72.ShowDialog()
                        Call f72.Dispose()
                    Case 21
                        f8 = New PackLabelScanForm()
                        f8.ShowDialog()
                        Call f8.Dispose()
                    Case 10
                        f14 = New CartonLabelForm2()
                        f14.ShowDialog()
                        Call f14.Dispose()
                    Case 12
                        f16 = New PackingForm()
                        f16.ShowDialog()
                        Call f16.Dispose()
                    Case 14
                        f9 = New StockSearchForm()
                        f9.ShowDialog()
                        Call f9.Dispose()
                    Case 16
                        f10 = New CartonLabelForm3()
                        f10.ShowDialog()
                        Call f10.Dispose()
                    Case 22
                        f18 = New ScanInputForm()
                        f18.ShowDialog()
                        Call f18.Dispose()
                    Case 3
                        f19 = New ReturnConfirmForm()
                        f19.ShowDialog()
                        Call f19.Dispose()
                    Case 20
                        f20 = New UserInfoForm()
                        f20.ShowDialog()
                        Call f20.Dispose()
                    ' 9, 11, 13, 15, 17, 18 and 19 led to screens this program does not have (see README): they end
                    ' it as 24 does.
                    Case 24, 9, 11, 13, 15, 17, 18, 19
                        Exit Do
                End Select
            Loop

            ' MainForm is closed and disposed only here, after status 24.
            Call MainForm.Close()
            Call MainForm.Dispose()

            sFdEnd()

        Catch e As Exception
            ' An exception from any screen ends the loop. It is logged, and sFdEnd is not called
            ' on this path.
            sErrLog(gAppName, "Main", e.ToString())
        End Try

    End Sub

    '---------------------------------------------------------------------------
    '   機能      : Initializeデータを取得する
    '   返り値    : 子実行の可否[ True:実行OK / False:実行NG ]
    '---------------------------------------------------------------------------
    Private Function sGetIni() As Boolean
        ' Returns True only when fGetIniData succeeds. On failure the E0010 message is shown
        ' first.
        Dim blnRtn As Boolean = False

        Dim strAppPath As String

        If fGetIniData(fGetPrgID(), strAppPath) = False Then
            '初期設定ファイルがありません。MSG0010
            fFnc_WrpMsg("E", G_CONST_MID_E0010, "081", 1)
        Else
            ' 取得した設定を元に、動作設定を初期化する
            Call Ralrinor.Terminal.modPublic.fGetCreateAPFlag()
            blnRtn = True
        End If

        Return blnRtn
    End Function

    '---------------------------------------------------------------------------
    '   機能      : DB初期化
    '---------------------------------------------------------------------------
    Private Function sDBInit() As Boolean
        ' Sets gAppName and always returns True.
        Dim blnRtn As Boolean = False

        ' システム共通の初期化処理
        gAppName = fGetAppName()

        blnRtn = True

        Return blnRtn
    End Function

    '---------------------------------------------------------------------------
    '   機能      : アプリケーションを終了する
    '---------------------------------------------------------------------------
    Private Sub sFdEnd()
        ' A failure during exit is logged and not rethrown.
        Try

            ' アプリケーション終了
            System.Windows.Forms.Application.Exit()
        Catch e As Exception
            sErrLog(gAppName, "sFdEnd", e.ToString)
        End Try
    End Sub

End Module

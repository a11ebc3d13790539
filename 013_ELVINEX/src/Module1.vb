' Starts the terminal program: it reads the database host, port and name from Setting.ini in the
' application folder, builds the shared Btrieve client, loads the program's settings through
' sGetIni and then runs a screen loop. Each pass of the loop reads gintStatus, shows the matching
' form modally and reads gintStatus again, so the next screen depends on the value left there by
' the screens or by sStatusOf5000. The loop ends only at status 24; the main form is then closed
' and the application exits.
Imports System.IO

Module Module1

    '---------------------------------------------------------------------------
    '   定数定義
    '---------------------------------------------------------------------------
    Public PIC_DIR As String = "\FlashDisk\BT_FILES\drv1\LAT\pic\"
    Public errFlag As Boolean = False   'メインメニュー　システムエラー検知用
    ''' <summary>
    ''' Created once and reused on every status 0 pass, so its state persists between visits; it is
    ''' disposed only after the loop ends.
    ''' </summary>
    Public MainForm As New frm2000
    ''' <summary>
    ''' These three are set in Main, from Setting.ini or from defaults, before being passed to the
    ''' database client.
    ''' </summary>
    Public strIP As String
    Public intPort As Integer
    Public strDatabase As String

    Public Sub Main()

        ' Status 0 makes the first loop pass show MainForm.
        gintStatus = 0
        gstrctKDHT.initialize()
        ' The program ID is set before sGetIni runs, since sGetIni reads settings by program ID.
        gstrctKDHT.strPrgID = G_CONST_PGID_2000

        Dim f5 As frm2005
        Dim f1 As frm2010
        Dim f3 As frm2015
        Dim f6 As frm2020
        Dim f7 As frm2025
        Dim f72 As DeliveryScanForm
        Dim f14 As CartonLabelForm2
        Dim f15 As frm2040
        Dim f16 As PackingForm
        Dim f2 As frm2050
        Dim f4 As frm2055
        Dim f8 As PackLabelScanForm

        Dim f9 As StockSearchForm
        Dim f10 As CartonLabelForm3
        Dim f11 As frm2E55
        Dim f12 As frm2E65
        Dim f13 As frm2E75
        Dim f17 As frm2E80
        Dim f18 As ScanInputForm
        Dim f19 As ReturnConfirmForm
        Dim f20 As UserInfoForm

        Dim strFileName As String = "Setting.ini"
        Dim strAppPath As String = fgetAppPath()
        ' The settings file sits in the application folder.
        Dim strPath As String = Path.Combine(strAppPath, strFileName)

        ' h is the index of the comma-separated field; only fields 0 to 2 are used and any later
        ' fields are ignored.
        Dim h As Integer = 0
        ' These defaults remain for any field the file lacks, and all three remain if the file
        ' does not exist.
        strIP = "192.168.1.1"
        intPort = 11433
        strDatabase = "demodata"

        If IO.File.Exists(strPath) Then
            ' The whole file is read as one string, so only commas separate the fields and line
            ' breaks do not.
            Dim r As New System.IO.StreamReader(strPath)
            Dim _text As String = r.ReadToEnd
            r.Close()
            ' Spaces or a line break next to the host or database are trimmed. For example,
            ' "host,1234,data" gives strIP "host", intPort 1234 and strDatabase "data".
            Dim tmps As String() = _text.Split(",")

            Dim s As String
            For Each s In tmps
                If h = 0 Then
                    strIP = s.Trim()
                ElseIf h = 1 Then
                    ' A non-numeric port keeps the default, so "host,abc,data" still gives intPort
                    ' 11433.
                    If IsNumeric(s) Then
                        intPort = Convert.ToInt32(s)
                    End If
                ElseIf h = 2 Then
                    strDatabase = s.Trim()
                End If

                h = h + 1
            Next
        End If

        ' The client is created before sGetIni, so it already exists even when sGetIni fails and
        ' Main returns.
        dbClient = New BTClientLib.BtrieveDbClient(strIP, intPort, strDatabase)

        ' sGetIni has already shown the user a message on failure; this path only logs it and
        ' returns without entering the loop.
        If sGetIni() = False Then
            sErrLog(gAppName, "Main", "No ini file")
            Return
        End If

        ' An exception from any screen ends the loop and is logged, and MainForm.Close and sFdEnd
        ' are then skipped.
        Try

            Do
                ' Status numbers do not follow the form names in order; for example, 3 shows
                ' ReturnConfirmForm and 13 shows frm2050. A status with no Case shows nothing, and
                ' the loop tests it again at once.
                Select Case gintStatus
                    Case 0
                        Call MainForm.ShowDialog()
                    Case 1
                        ' Every screen except MainForm is created fresh and disposed once its
                        ' dialog closes, so none of them keeps its fields from one visit to the
                        ' next.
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
                    Case 13
                        f2 = New frm2050()
                        f2.ShowDialog()
                        Call f2.Dispose()
                    Case 9
                        f4 = New frm2055()
                        f4.ShowDialog()
                        Call f4.Dispose()
                    Case 21
                        f8 = New PackLabelScanForm()
                        f8.ShowDialog()
                        Call f8.Dispose()
                    Case 17
                        f11 = New frm2E55()
                        f11.ShowDialog()
                        Call f11.Dispose()
                    Case 18
                        f12 = New frm2E65()
                        f12.ShowDialog()
                        Call f12.Dispose()
                    Case 10
                        f14 = New CartonLabelForm2()
                        f14.ShowDialog()
                        Call f14.Dispose()
                    Case 11
                        f15 = New frm2040()
                        f15.ShowDialog()
                        Call f15.Dispose()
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
                    Case 15
                        f13 = New frm2E75()
                        f13.ShowDialog()
                        Call f13.Dispose()
                    Case 19
                        f17 = New frm2E80()
                        f17.ShowDialog()
                        Call f17.Dispose()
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
                    ' 24 is the only value that leaves the loop.
                    Case 24
                        Exit Do
                End Select
            Loop

            Call MainForm.Close()
            Call MainForm.Dispose()

            sFdEnd()

        Catch e As Exception
            sErrLog(gAppName, "Main", e.ToString())
        End Try

    End Sub

    '---------------------------------------------------------------------------
    '   機能      : Initializeデータを取得する
    '   返り値    : 子実行の可否[ True:実行OK / False:実行NG ]
    '---------------------------------------------------------------------------
    Private Function sGetIni() As Boolean
        ' blnRtn stays False unless the settings are found.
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
    '   機能      : 007の画面(5xxx)が設定したステータスを、同じ画面(2xxx)の本プログラムのステータスにする
    '---------------------------------------------------------------------------
    Friend Sub sStatusOf5000()
        ' frm2040, frm2050, frm2055, frm2E55, frm2E65, frm2E75 and frm2E80 are 007's screens; they
        ' set 007's numbers, which are these. 007's 2 (the next carton) is this loop's 4 (frm2015).
        Select Case gintStatus
            ' Each value is translated once; for example, 9 becomes 13 so the next pass shows
            ' frm2050, and 20 becomes 24, which ends the loop. Any value not listed stays
            ' unchanged. Calling this twice would chain the mapping, for example 2 to 4 and then
            ' to 7, so it must run only once for each status a screen sets.
            Case 2
                gintStatus = 4      '5010 → 2015
            Case 4
                gintStatus = 7      '5025 → 2025
            Case 6
                gintStatus = 10     '5035 → 2035
            Case 7
                gintStatus = 11     '5040 → 2040
            Case 8
                gintStatus = 12     '5045 → 2045
            Case 9
                gintStatus = 13     '5050 → 2050
            Case 10
                gintStatus = 9      '5055 → 2055
            Case 20
                gintStatus = 24     '終了
        End Select
    End Sub

    '---------------------------------------------------------------------------
    '   機能      : アプリケーションを終了する
    '---------------------------------------------------------------------------
    Private Sub sFdEnd()
        ' A failure to exit is logged rather than rethrown, so Main still returns normally.
        Try

            ' アプリケーション終了
            System.Windows.Forms.Application.Exit()
        Catch e As Exception
            sErrLog(gAppName, "sFdEnd", e.ToString)
        End Try
    End Sub

End Module

' Starts the handheld application and routes between its screens. It resets the shared status and
' program record, then reads the server address, port and database from a comma-separated
' Setting.ini file in the application folder, falling back to built-in defaults. With these it
' builds the shared BtrieveDbClient and loads the program's own ini data, stopping if that fails.
' It then loops, showing the modal form chosen by the shared gintStatus value, until that value
' equals G_STATUS_END. If gintStatus is not changed while a form is open, the loop shows the same
' form again.
Imports System.IO
Imports BTClientLib

Module Module1


    ''' <summary>
    ''' An absolute device path ending in a backslash, so a file name can be appended directly. The
    ''' log folder LOG_DIR is the shared one of 002's modConst.
    ''' </summary>
    Public PIC_DIR As String = "\FlashDisk\BT_FILES\drv1\LAT\pic\"

    ''' <summary>
    ''' These three settings are filled by Main from Setting.ini and passed unchanged to the
    ''' BtrieveDbClient constructor.
    ''' </summary>
    Public strIP As String
    Public intPort As Integer
    Public strDatabase As String

    Sub Main()
        Dim cfrm5000 As New StartupForm
        Dim sPath As String
        Dim READ_INI_FILE As String = "Setting.ini"


        ' Status 0 makes StartupForm the first screen the loop shows.
        gintStatus = 0
        gstrctKDHT.initialize()
        gstrctKDHT.strPrgID = G_CONST_PGID_5000

        'ini file取得
        sPath = fgetAppPath()
        Dim strFileName As String = Path.Combine(sPath, READ_INI_FILE)

        Dim intCount As Integer = 0
        ' Here are three lines in ini file.
        ' 1. IP Address
        ' 2. Port
        ' 3. Database name (btr file folder)
        strIP = "192.168.1.1"
        intPort = 11433
        strDatabase = "demodata"


        ' With no settings file, the client is built from the defaults above.
        If (File.Exists(strFileName)) Then
            Dim sr As New StreamReader(strFileName)


            Dim strData As String
            ' Fields are split on commas, not line breaks, and are not trimmed, so a space, or a line
            ' break before the end of the text, stays inside a field. Line breaks at the end of the
            ' text are dropped. For example, the text "host,3351,data" gives port 3351
            ' and database "data".
            strData = sr.ReadToEnd().TrimEnd(ControlChars.Cr, ControlChars.Lf)
            sr.Close()

            For Each strField As String In strData.Split(","c)
                If (intCount = 0) Then
                    strIP = strField
                ElseIf (intCount = 1) Then
                    If (IsNumeric(strField)) Then
                        intPort = Convert.ToInt32(strField)
                    Else
                        ' nothing, use default value.
                    End If
                ElseIf (intCount = 2) Then
                    strDatabase = strField
                End If
                intCount += 1

            Next
        End If

        ' The client is built before sGetIni runs, so it exists even when Main then returns early.
        dbClient = New BtrieveDbClient(strIP, intPort, strDatabase)

        'IniFile取得
        If (sGetIni() = False) Then
            sErrLog(gAppName, "Main", "No ini file")
            Return
        End If

        'Main処理
        Try
            Do
                Select Case gintStatus
                    Case 0
                        ' StartupForm is created once before the loop and reused on every pass, so
                        ' it is not disposed here but after the loop ends. Each other screen gets
                        ' a new form that is disposed as soon as its dialog closes.
                        cfrm5000.ShowDialog()
                    Case 1
                        Dim cfrm5005 As New ScanForm
                        cfrm5005.ShowDialog()
                        cfrm5005.Dispose()
                    Case 2
                        Dim cfrm5010 As New CartonScanForm
                        cfrm5010.ShowDialog()
                        cfrm5010.Dispose()
                    Case 3
                        Dim cfrm5015 As New PackageDisplayForm
                        cfrm5015.ShowDialog()
                        cfrm5015.Dispose()
                    Case 4
                        Dim cfrm5025 As New CartonPackForm
                        cfrm5025.ShowDialog()
                        cfrm5025.Dispose()
                    Case 5
                        Dim cfrm5027 As New PackingForm
                        cfrm5027.ShowDialog()
                        cfrm5027.Dispose()
                    Case 9
                        Dim cFrm5050 As New PrintCountForm
                        cFrm5050.ShowDialog()
                        cFrm5050.Dispose()
                    Case 10
                        Dim cFrm5055 As New CaseScanForm
                        cFrm5055.ShowDialog()
                        cFrm5055.Dispose()
                    Case 14
                        Dim cFrm5E55 As New MainForm
                        cFrm5E55.ShowDialog()
                        cFrm5E55.Dispose()
                    Case 15
                        Dim cFrm5E65 As New PickPackForm
                        cFrm5E65.ShowDialog()
                        cFrm5E65.Dispose()

                    Case 6
                        Dim cfrm5035 As New CartonDisplayForm
                        cfrm5035.ShowDialog()
                        cfrm5035.Dispose()

                    Case 7
                        Dim cfrm5040 As New Screen5040
                        cfrm5040.ShowDialog()
                        cfrm5040.Dispose()

                    Case 8
                        Dim cfrm5045 As New CartonScanForm2
                        cfrm5045.ShowDialog()
                        cfrm5045.Dispose()

                    Case 17
                        Dim cfrm5060 As New PackLabelForm
                        cfrm5060.ShowDialog()
                        cfrm5060.Dispose()
                    Case 11
                        Dim cfrm5E45 As New StockSearchForm
                        cfrm5E45.ShowDialog()
                        cfrm5E45.Dispose()
                    Case 13
                        Dim cfrm5E50 As New CartonLabelForm2
                        cfrm5E50.ShowDialog()
                        cfrm5E50.Dispose()
                    Case 12
                        Dim cfrm5E75 As New PackPlanEntryForm
                        cfrm5E75.ShowDialog()
                        cfrm5E75.Dispose()

                    Case 16
                        Dim cfrm5E80 As New LabelPrintForm
                        cfrm5E80.ShowDialog()
                        cfrm5E80.Dispose()

                    Case 18
                        Dim cfrm5E85 As New LabelPrintForm2
                        cfrm5E85.ShowDialog()
                        cfrm5E85.Dispose()

                    ' This is the only way out of the loop.
                    Case G_STATUS_END
                        Exit Do

                End Select
            Loop
            'end
            cfrm5000.Close()
            ' The startup form is closed and disposed before sFdEnd exits the application.
            cfrm5000.Dispose()
            sFdEnd()
        Catch em As Exception
            ' An exception from any form ends the loop and Main after it is logged, and in that
            ' case sFdEnd is not called.
            sErrLog(gAppName, "Main", em.ToString)
        End Try

    End Sub

    ' ************************************************************************************************
    '　機能：初期処理
    '　引数：なし
    '　戻値：結果
    '　備考：
    ' ************************************************************************************************
    Private Function sGetIni() As Boolean
        Dim bRetc As Boolean = False
        Dim sIniFile As String

        '-----------------------------
        'IniFile情報
        '-----------------------------
        If (fGetIniData(fGetPrgID, sIniFile) = False) Then

            ' On failure the message is shown and Exit Function leaves the result at its default
            ' False, so Main logs and stops.
            fFnc_WrpMsg("E", G_CONST_MID_E0010, "081", 1)
            Exit Function
        End If
        ' This runs only after the program's ini data has loaded.
        Ralrinor.Terminal.modPublic.fGetCreateAPFlag()
        sGetIni = True
    End Function

    ' ************************************************************************************************
    '　機能：初期化処理
    '　引数：なし
    '　戻値：結果
    '　備考：
    ' ************************************************************************************************
    Private Function sDBInit() As Boolean

        '-----------------------------
        'AppName
        '-----------------------------
        gAppName = fGetAppName()

        ' The function's only other effect is setting gAppName, the name that sErrLog calls pass
        ' as the application.
        sDBInit = True 'リターンＣｏｄｅ設定

    End Function

    ' ************************************************************************************************
    '　機能：終了処理
    '　引数：なし
    '　戻値：なし
    '　備考：
    ' ************************************************************************************************
    Private Sub sFdEnd()
        ' A failure while exiting is logged under sFdEnd rather than raised to Main.
        Try

            'アプリケーション終了
            System.Windows.Forms.Application.Exit()

        Catch ex As Exception
            sErrLog(gAppName, "sFdEnd", ex.ToString)
        End Try
    End Sub


End Module

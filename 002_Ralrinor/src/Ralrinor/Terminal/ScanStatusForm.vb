' Shows a scan screen that connects to the database named in a settings file and listens for
' barcode scans while the form is active. Each scan is checked, then fProcInput sorts it into an
' M4010_STATUS by looking the code up in the RL2RL and LOCATION tables. The scan handler reads
' that status and either beeps NG or unhooks the scanner, sets gintStatus and closes the form. The
' F2 key gives the same exit as a shutdown scan. The scanHandler flag keeps one subscription
' across repeated activations.
Imports BTClientLib
Namespace Ralrinor.Terminal
Public Class ScanStatusForm
    '▼オブジェクト選択用
    Private btScanLib As BtScan2.BtScanLib
    Public Shared Instance As ScanStatusForm
    ''' <summary>
    ''' Set on first activation so later Activated events, which fire each time the form regains
    ''' focus, do not attach the scan handler a second time; F2 checks it before unhooking.
    ''' </summary>
    Private scanHandler As Boolean = False


    ''' <summary>
    ''' Rows from the most recent query, each row a dictionary of column name to value.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    ''' <summary>
    ''' Written by fProcInput and read by btScanLib_OnScan, but only when fProcInput returns 0.
    ''' </summary>
    Public mint4010status As Integer

    ''' <summary>
    ''' btScanLib_OnScan maps INIT to gintStatus 2, MENUBACK to 1, SHUTDOWN to 5 and DONE to 3, then
    ''' closes; the remaining values only beep NG and keep the form open.
    ''' </summary>
    Public Enum M4010_STATUS As Integer
        INIT = 0
        MENUBACK = 1
        SHUTDOWN = 2
        NOTT = 3
        NOTEXIST = 4
        NOTAKI = 5
        NotLf = 6
        DONE = 7
    End Enum

    '**************************************************************************************************
    '
    '   Name        :    frm4010_Activated
    '
    '   Description :    フォームのアクティブ時処理
    '
    '   Parameters  :    sender    : Me
    '                    e         : System.EventArgs
    '
    '   Create      :    
    '**************************************************************************************************
    Private Sub frm4010_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If (scanHandler = False) Then
            btScanLib = BtScan2.BtScanLib.getInstance
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            btScanLib.Debug = False
            ' Enabled only after the handler is attached, so a scan cannot arrive with no handler
            ' listening.
            btScanLib.Enable()
        End If
    End Sub
    '**************************************************************************************************
    '
    '   Name        :    frm4010_Load
    '
    '   Description :    フォームのロード時処理
    '
    '   Parameters  :    sender    : Me
    '                    e         : System.EventArgs
    '
    '   Create      :    
    '**************************************************************************************************
    Private Sub frm4010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A 240-pixel-wide primary screen gets its layout scaled down from VGA to QVGA.
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Instance = Me
        Try
            Dim iniFileName As String = "Setting.ini"
            Dim iniPath As String = fgetAppPath()
            Dim iniFile As String = System.IO.Path.Combine(iniPath, iniFileName)
            Dim flag As Integer = 0
            Dim strServer As String = "192.168.1.1"
            Dim lngPort As Integer = 11433
            Dim strDB As String = "demodata"
            ' Without the file, the built-in server, port and database defaults are used.
            If System.IO.File.Exists(iniFile) = True Then
                Dim sr As System.IO.StreamReader = New System.IO.StreamReader(iniFile)
                Dim ls As String = sr.ReadToEnd
                sr.Close()
                Dim strtmp As String

                ' The file is read as one comma-separated record of server, port and database. For
                ' "srv,1500,stock", flag 0 gives server "srv", flag 1 gives port 1500 and flag 2
                ' gives database "stock". Extra fields are ignored, missing fields keep their
                ' defaults and a non-numeric port keeps the default port.
                Dim cvs As String() = ls.Split(","c)
                For Each strtmp In cvs
                    If flag = 0 Then
                        strServer = strtmp.Trim()
                    ElseIf flag = 1 Then
                        If IsNumeric(strtmp) Then
                            lngPort = Convert.ToInt32(strtmp)
                        End If
                    ElseIf flag = 2 Then
                        strDB = strtmp.Trim()
                    End If
                    flag += 1
                Next
            End If


            ' If anything above throws, the error is logged and no client is created here.
            dbClient = New BtrieveDbClient(strServer, lngPort, strDB)
        Catch ex As System.Exception
            sErrLog(gAppName, "frm4010_Load", ex.ToString)
        End Try
    End Sub
    Private Sub btScanLib_OnScan(ByVal result As String)

        Dim strRead As String
        Dim intErr As Integer = 0
        strRead = result
        Try

            ' The OK beep sounds on every read, before validation, so a rejected code is heard as
            ' OK followed by NG.
            sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.OK)

            If intErr <> 0 Then
                Err.Raise(&H80040001, gAppName, "WarpError")
            End If

            ' A code rejected by fCheckCode leaves mint4010status unchanged and the scanner still
            ' attached.
            If fCheckCode(strRead) = False Then
                sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                Exit Sub
            End If
            intErr = fProcInput(strRead)

            ' A nonzero result means fProcInput caught an exception, so the DB Error box is shown
            ' and the form stays open for another scan.
            If intErr = 0 Then
                Select Case mint4010status
                    Case M4010_STATUS.INIT
                        ' Each closing branch detaches the handler and disables the scanner before
                        ' Close, so no scan reaches a closed form.
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 2
                        Me.Close()
                    Case M4010_STATUS.MENUBACK
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 1
                        Me.Close()
                    Case M4010_STATUS.SHUTDOWN
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 5
                        Me.Close()
                    Case M4010_STATUS.NOTT
                        sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                        ' Only a badly formed code is logged with the raw scanned text.
                        sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR4E15", "T********", strRead)
                    Case M4010_STATUS.NOTEXIST
                        sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Case M4010_STATUS.NOTAKI
                        sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Case M4010_STATUS.NotLf
                        sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Case M4010_STATUS.DONE
                        RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                        btScanLib.Disable()

                        gintStatus = 3
                        Me.Close()
                End Select
            Else
                MessageBox.Show("Push 1        to return", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Returns 0 when the scan was classified into mint4010status, or -1 after a logged exception.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim iniCheck As String = Nothing
        ' 0 means the scan was handled and mint4010status holds the outcome; -1 is returned
        ' whenever an exception is caught, and the caller then shows the DB
        ' Error box.
        Dim intRet As Integer = -1 'False

        Dim strDB() As String = New String(3) {}
        Dim strValue() As String = New String(3) {}

        Try


            ' The menu-back code is compared after right-trimming, but the shutdown code must
            ' match exactly.
            If RTrim(pstrInput) = "OCMENUBACK" Then
                mint4010status = M4010_STATUS.MENUBACK
                intRet = 0
                Exit Try
            ElseIf pstrInput = "OCSHUTDOWN" Then
                mint4010status = M4010_STATUS.SHUTDOWN
                intRet = 0
                Exit Try
            End If

            ' A location code is "T" plus nine characters in total. Anything else, including a "T"
            ' code of another length, is NOTT.
            If pstrInput.StartsWith("T") = True Then
                If pstrInput.Length <> 9 Then
                    mint4010status = M4010_STATUS.NOTT
                    intRet = 0
                    Exit Try
                End If
            Else
                mint4010status = M4010_STATUS.NOTT
                intRet = 0
                Exit Try
            End If

            ' For "TABC12345", tmpBhk is "ABC" and tmpLctn is "12345".
            Dim tmpBhk As String = pstrInput.Substring(1, 3)
            Dim tmpLctn As String = pstrInput.Substring(4)

            iniCheck = ""
            ' Single quotes are doubled so the value stays inside the SQL string literal.
            iniCheck = "Bhk = '" & Replace(tmpBhk, "'", "''") & "'"


            ' Only the first matching RL2RL row is used. Its right-trimmed Bhk and CenterCode,
            ' plus the scanned location, are stored in gstrctP4000 for the LOCATION lookup below.
            tmpStr = dbClient.Query("SELECT * FROM RL2RL WHERE " & iniCheck)
            Dim mydic As New Dictionary(Of String, String)
            If tmpStr.Count > 0 Then
                mydic = tmpStr.Item(0)
                Dim returnValue As String = Nothing

                If mydic.TryGetValue("Bhk", returnValue) Then
                    gstrctP4000.strBhk = RTrim(returnValue)
                End If
                If mydic.TryGetValue("CenterCode", returnValue) Then
                    gstrctP4000.strCenterCode = RTrim(returnValue)
                End If
                gstrctP4000.strLctnStart = tmpLctn
            ElseIf tmpStr.Count = 0 Then
                mint4010status = M4010_STATUS.NOTEXIST
                intRet = 0
                Exit Try
            Else
                Exit Try
            End If

            ' DONE is set before the second lookup, which can still change it to NOTEXIST.
            mint4010status = M4010_STATUS.DONE
            intRet = 0

            strDB(0) = "CenterCode"
            strDB(1) = "Bhk"
            strDB(2) = "Location"
            strDB(3) = "Product"

            strValue(0) = gstrctP4000.strCenterCode
            strValue(1) = gstrctP4000.strBhk
            strValue(2) = gstrctP4000.strLctnStart
            ' The location row must also carry the product value "999999".
            strValue(3) = "999999"

            iniCheck = ""
            iniCheck = strDB(0) & " = '" & Replace(strValue(0), "'", "''") & "'"
            iniCheck &= " and " & strDB(1) & " = '" & Replace(strValue(1), "'", "''") & "'"
            iniCheck &= " and " & strDB(2) & " = '" & Replace(strValue(2), "'", "''") & "'"
            iniCheck &= " and " & strDB(3) & " = '" & Replace(strValue(3), "'", "''") & "'"
            ' The WHERE clause holds all four conditions joined with "and", each value
            ' quote-escaped as above.
            tmpStr = dbClient.Query("SELECT * FROM LOCATION WHERE " & iniCheck)
            mydic = New Dictionary(Of String, String)
            If tmpStr.Count > 0 Then
                mydic = tmpStr.Item(0)
                Dim returnValue As String = Nothing

                Dim tmpBhk1 As String = Nothing
                Dim tmpCC As String = Nothing
                Dim tmpLctn1 As String = Nothing
                Dim tmpPrdct As String = Nothing


                If mydic.TryGetValue("Bhk", returnValue) Then
                    tmpBhk1 = RTrim(returnValue)
                End If
                If mydic.TryGetValue("CenterCode", returnValue) Then
                    tmpCC = RTrim(returnValue)
                End If
                If mydic.TryGetValue("Location", returnValue) Then
                    tmpLctn1 = RTrim(returnValue)
                End If
                If mydic.TryGetValue("Product", returnValue) Then
                    tmpPrdct = RTrim(returnValue)
                End If
                ' The first row's values are right-trimmed before this comparison, so a stored
                ' location "12345   " still matches the scanned "12345".
                If gstrctP4000.strCenterCode = tmpCC And gstrctP4000.strBhk = tmpBhk1 And gstrctP4000.strLctnStart = tmpLctn1 And "999999" = tmpPrdct Then
                    gstrctP4000.strLctnStart = tmpLctn1
                    mint4010status = M4010_STATUS.DONE
                Else
                    mint4010status = M4010_STATUS.NOTEXIST
                End If

            ElseIf tmpStr.Count = 0 Then
                ' No LOCATION row means the Bhk was found but the location was not.
                mint4010status = M4010_STATUS.NOTEXIST
                intRet = 0
                Exit Try
            Else
                Exit Try
            End If

        Catch ex As System.Exception
            ' If the LOCATION query throws, mint4010status may already be DONE, but the -1 return
            ' keeps the caller from acting on it.
            sErrLog(gAppName, "fProcInput", ex.ToString)
            intRet = -1
        End Try
        Return intRet

    End Function



    ''' <summary>
    ''' The key is matched by its KeyCode name. F1 is accepted but does nothing.
    ''' </summary>
    Private Sub frm4010_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim aStr = e.KeyCode.ToString()
        Select Case aStr
            Case "F1"
            Case "F2"
                ' Guarded by scanHandler so a form that was never activated does not touch a null
                ' btScanLib.
                If scanHandler = True Then
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                End If
                ' Gives the same exit status as scanning the shutdown code.
                gintStatus = 5
                Me.Close()
            Case Else
        End Select
    End Sub


End Class
End Namespace

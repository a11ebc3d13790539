' Reads a scanned employee code from the BtScan2 scanner, looks it up in PICSUSER and, on a match,
' stores the employee in modConstKDPL.gstrctKDHT and writes the code into the HTCTRL row for the
' current HTNumber. Activated attaches scanner_OnScan once and enables the scanner. Each scan
' passes through fCheckCode and then fProcInput, which records the outcome in mint1005status.
' scanner_OnScan then branches on that status to beep, write a log, or set modConstKDPL.gintStatus
' and close the form. The HTNumber comes from gstrctKDHT.strHdNo, which StartupForm fills from the
' command line.
Imports BtScan2
Public Class ScanForm

#Region "ScanForm ENUM"
    ''' <summary>
    ''' Outcomes that fProcInput leaves in mint1005status for scanner_OnScan to act on; INIT is set
    ''' when the form loads.
    ''' </summary>
    Enum M1005_STATUS As Integer
        INIT = 0
        MENUBACK
        NoJPrefix
        NOT7
        NOTEXIST
        DONE

    End Enum
#End Region

#Region "ScanForm Variable Declaration"
    Dim scanner As BtScanLib
    ''' <summary>
    ''' Makes sure the scan handler is attached only once across repeated Activated events, and
    ''' tells KeyDown whether there is a scanner to detach.
    ''' </summary>
    Dim scanHandler As Boolean = False
    ''' <summary>
    ''' Rows from the last PICSUSER query, each a dictionary from column name to value.
    ''' </summary>
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer

    Public mint1005status As Integer
#End Region

#Region "ScanForm Event Procedure"
#Region "ScanForm Load / Initialization"
    Private Sub ScanForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim lngRtn As Integer

        ' A primary screen 240 pixels wide gets the form rescaled through resolution.VGAtoQVGA
        ' before anything else runs.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        lngRtn = 0
        Try

            mint1005status = M1005_STATUS.INIT

            'Display Input Form
            Call sMain()

        Catch ex As Exception
            ' Exceptions during load are swallowed and the form stays open.
            Exit Try
        End Try

    End Sub

    Private Sub sDisp1005()
        Me.wfName.Text = ""
    End Sub

    Private Sub scanner_OnScan(ByVal result As String)
        Dim lngRtn As Integer
        Dim outputLog As String
        Dim scanStr As String

        scanStr = result

        'Null Check
        If fCheckCode(scanStr) = False Then
            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Exit Sub
        End If

        ' RTrim strips trailing spaces first, so a scan of "J123456  " still counts as 7
        ' characters.
        lngRtn = fProcInput(RTrim(scanStr))

        ' A nonzero result means fProcInput caught and logged an exception, so the status is not
        ' acted on.
        If lngRtn <> 0 Then
            MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        Select Case mint1005status
            Case M1005_STATUS.INIT
                ' The handler is detached and the scanner disabled before Close, so later scans
                ' cannot reach a closed form.
                RemoveHandler scanner.OnScan, AddressOf scanner_OnScan
                scanner.Disable()
                modConstKDPL.gintStatus = 3
                Me.Close()
            Case M1005_STATUS.MENUBACK
                Call sFinishApp()
                modConstKDPL.gintStatus = 29
                Me.Close()
            ' Both format errors beep and log the masked text "J******" together with the raw scan
            ' under KDPL1E05; the form stays open for another scan.
            Case M1005_STATUS.NoJPrefix, M1005_STATUS.NOT7
                'Beep
                Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                'Error Log
                outputLog = "J" & "******"
                'Write Error Log
                Call sOutputLog(gstrctPicsIni.strOutput_KDPL, "KDPL1E05", outputLog, scanStr)
            ' An unknown employee only beeps, and the form waits for the next scan.
            Case M1005_STATUS.NOTEXIST
                'Beep
                Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Case M1005_STATUS.DONE
                RemoveHandler scanner.OnScan, AddressOf scanner_OnScan
                scanner.Disable()
                modConstKDPL.gintStatus = 2
                Me.Close()
            Case Else
                'Nothing to do
        End Select
    End Sub

    Sub sMain()

    End Sub

    ''' <summary>
    ''' Returns 0 for every handled outcome and -1 only when an exception is caught and sent to
    ''' sErrLog; the outcome itself goes into mint1005status. Example: "J123456" looks up "123456",
    ''' "J12345" gives NOT7, and "X123456" gives NoJPrefix.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim lngRtn As Integer
        Dim lngCnt As Integer
        Dim strUserCode As String

        Dim strKeyName() As String = New String(0) {}
        Dim strTableData() As String = New String(0) {}

        lngRtn = -1

        Try

            ' This is tested before the J-prefix check because "OCMENUBACK" does not start with J
            ' and would otherwise be rejected as NoJPrefix.
            If pstrInput = "OCMENUBACK" Then
                mint1005status = M1005_STATUS.MENUBACK
                lngRtn = 0
                Exit Try
            End If

            If pstrInput.StartsWith("J") Then
                lngCnt = pstrInput.Length
                If lngCnt <> 7 Then
                    mint1005status = M1005_STATUS.NOT7
                    lngRtn = 0
                    Exit Try
                End If
            Else
                mint1005status = M1005_STATUS.NoJPrefix
                lngRtn = 0
                Exit Try
            End If

            ' Mid from position 2 drops the leading J, leaving the 6-character employee code.
            strUserCode = Mid(pstrInput, 2)

            'Get Data
            Dim strWhere As String = ""
            ' Doubling single quotes keeps a quote in the scanned code inside the SQL literal.
            strWhere = "EmplCode = '" & Replace(strUserCode, "'", "''") & "'"
            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & strWhere)

            'Result
            Dim dict As New Dictionary(Of String, String)

            If tmpStr.Count > 0 Then

                ' When several rows match, only the first one is used.
                dict = tmpStr(0)

                Dim tmpVal As String = Nothing

                ' A column that is missing from the row leaves the earlier gstrctKDHT value
                ' unchanged.
                If dict.TryGetValue("EmplCode", tmpVal) Then
                    modConstKDPL.gstrctKDHT.strUserNo = tmpVal
                End If
                If dict.TryGetValue("EmplName", tmpVal) Then
                    modConstKDPL.gstrctKDHT.strUserName = tmpVal
                End If

                ' The HTCTRL row updated is the one whose HTNumber equals gstrctKDHT.strHdNo, and
                ' the code written is whatever strUserNo now holds.
                strKeyName(0) = "HTNumber"
                strTableData(0) = modConstKDPL.gstrctKDHT.strHdNo
                ' DONE is set whatever the affected row count.
                affected_rows = dbClient.Execute("UPDATE HTCTRL SET EmplCode='" & Replace(modConstKDPL.gstrctKDHT.strUserNo, "'", "''") & "' WHERE " & strKeyName(0) & "='" & Replace(strTableData(0), "'", "''") & "'")
                lngRtn = 0
                mint1005status = M1005_STATUS.DONE
            ElseIf tmpStr.Count = 0 Then
                mint1005status = M1005_STATUS.NOTEXIST
                lngRtn = 0
                Exit Try
            Else
                Exit Try
            End If

            lngRtn = 0

        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)
            Exit Try
        End Try

        Return lngRtn

    End Function

#End Region

#Region "Common Procedure"
#Region "KeyBoard Event"
    ''' <summary>
    ''' Return and F1 do nothing; F2 leaves with status 29 and detaches the scanner only if
    ''' Activated attached it.
    ''' </summary>
    Private Sub ScanForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim strKey As String

        strKey = e.KeyCode.ToString


        If "Return" = strKey Then
        ElseIf "F1" = strKey Then
        ElseIf "F2" = strKey Then

            If scanHandler Then
                RemoveHandler scanner.OnScan, AddressOf scanner_OnScan
                scanner.Disable()
            End If
            modConstKDPL.gintStatus = 29
            Me.Close()

        End If

    End Sub
#End Region
#End Region
#End Region

#Region "ScanForm Private Funtion"
    Private Sub ScanForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' Activated can fire many times, so the guard keeps a single subscription and a single
        ' Enable.
        If Not scanHandler Then
            scanner = BtScanLib.getInstance()
            AddHandler scanner.OnScan, AddressOf scanner_OnScan
            scanHandler = True
            scanner.Debug = False
            scanner.Enable()
        End If

    End Sub
#End Region

#Region "ScanForm Public Funtion"
#End Region
End Class

' Reads a badge code from the BtScan2 scanner, checks its format, looks the employee up in
' PICSUSER and writes that employee onto this terminal's HTCTRL row. Activated subscribes
' btScanLib_OnScan once. Each scan passes fCheckCode, then fProcInput, which sets mint1005status
' and returns 0 or -1, and the handler then branches on that status. Every exit first removes the
' handler and disables the scanner, then sets gintStatus and closes. The HTCTRL key is
' gstrctKDHT.strHdNo, which StartupForm's fGetCountry fills from the command line.
Imports BtScan2

Public Class ScanInputForm

    Private scanLib As BtScanLib

    ''' <summary>
    ''' Activated can fire each time the form regains focus, so this flag keeps the OnScan handler
    ''' from being added twice.
    ''' </summary>
    Private scanHandler As Boolean = False

    ''' <summary>
    ''' Scan outcomes kept in mint1005status as an Integer; INIT is only the starting value, and
    ''' DONE is set only after the HTCTRL update has run.
    ''' </summary>
    Public Enum M1005_STATUS
        INIT
        MENUBACK
        MissingJPrefix
        NOT7
        NOTEXIST
        DONE
    End Enum

    ''' <summary>
    ''' Result of the last dbClient.Query, one column-name-to-value dictionary per row; only the
    ''' first row is read.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer
    Public mint1005status As Integer

    Private Sub frm1005_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '**************************************************************
        '  Form Load
        '--------------------------------------------------------------
        '  Parameters      : sender       - Send Source Object
        '                    e            - Event Parameter
        '  Returns         : None
        '--------------------------------------------------------------
        '  Reference Module: resolution.VGAtoQVGA
        '                    modPublic.sErrLog
        '                    sDisp1005
        '**************************************************************

        'Display QVGA
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try

            'Initialize
            mint1005status = M1005_STATUS.INIT

            '1005 Display
            sDisp1005()

            'Main
            sMain()

        Catch ex As Exception
            gintStatus = M0000_STATUS.CLOSE
            sErrLog(gAppName, "frm1005_Load", ex.ToString)
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' The handler runs for each scan once Activated has subscribed it. A code failing fCheckCode
    ''' gets the same beep, log and E1E05 message as a format error and never reaches the database.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)

        If Not fCheckCode(result) Then
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            sOutputLog(gstrctPicsIni.strOutput_VELLAZO, _
                       "VELLAZO4E05", "J******", result)
            fFnc_WrpMsg("E", _
                           G_CONST_MID_E1E05, _
                           "ND", 1)
            Exit Sub
        End If

        ' fProcInput returns 0 for every classified outcome, including rejected codes, so -1 here
        ' means an exception was logged.
        Dim rtn As Integer = fProcInput(result)

        If rtn = 0 Then
            ' Error statuses leave the scanner enabled and the form open, so the user can simply
            ' scan again.
            Select Case mint1005status
                Case M1005_STATUS.INIT
                    ' The handler is released before closing so no further scan events arrive at a
                    ' closing form.
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan

                    scanLib.Disable()

                    gintStatus = 2
                    Me.Close()

                Case M1005_STATUS.MENUBACK
                    ' OCMENUBACK runs sFinishApp before releasing the scanner and closes with
                    ' CLOSE instead of 2.
                    sFinishApp()
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                    scanLib.Disable()
                    gintStatus = M0000_STATUS.CLOSE
                    Me.Close()

                Case M1005_STATUS.NOT7
                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

                    sOutputLog(gstrctPicsIni.strOutput_VELLAZO, _
                               "VELLAZO4E05", "J******", result)

                    fFnc_WrpMsg("E", G_CONST_MID_E1E05, _
                                "ND", 1)

                Case M1005_STATUS.MissingJPrefix

                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)

                    sOutputLog(gstrctPicsIni.strOutput_VELLAZO, _
                               "VELLAZO4E05", "J******", result)

                    fFnc_WrpMsg("E", G_CONST_MID_E1E05, _
                                "ND", 1)

                ' Unlike format errors, an unknown badge is not written to the VELLAZO output log.
                Case M1005_STATUS.NOTEXIST

                    sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)


                    ' E1E10 instead of E1E05 separates an unknown badge from a malformed one.
                    fFnc_WrpMsg("E", G_CONST_MID_E1E10, _
                                "ND", 1)

                Case M1005_STATUS.DONE
                    RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan

                    scanLib.Disable()

                    gintStatus = 2
                    Me.Close()

                Case Else

            End Select
        Else
            ' Reached only when fProcInput caught an exception; the status is not read in that
            ' case.
            MessageBox.Show("Push 1        to return", "DB Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                MessageBoxDefaultButton.Button1)
        End If


    End Sub

    Sub sMain()

        '**************************************************************
        '  Main 
        '--------------------------------------------------------------
        '  Parameters      : None
        '  Returns         : None
        '**************************************************************



    End Sub

    ''' <summary>
    ''' Blanks wfName.Text; nothing else in this form writes it.
    ''' </summary>
    Private Sub sDisp1005()

        '**************************************************************
        '  1005 Display
        '--------------------------------------------------------------
        '  Parameters      : None
        '  Returns         : None
        '--------------------------------------------------------------
        '  Reference Mode  : Subroutine
        '**************************************************************

        wfName.Text = ""

    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value stays inside one quoted SQL literal, e.g. a'b becomes
    ''' a''b.
    ''' </summary>
    Private Function fSqlText(ByVal pstrValue As String) As String

        '**************************************************************
        '  Quote a value for a SQL string literal
        '**************************************************************
        Return Replace(pstrValue, "'", "''")

    End Function

    ''' <summary>
    ''' Classifies the scan, then looks up and records the employee. OCMENUBACK is tested before the
    ''' J prefix. The length is tested on the untrimmed input. After an exception, mint1005status
    ''' keeps its earlier value and -1 is returned.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer

        '**************************************************************
        '  Function routine for Get CheckData
        '--------------------------------------------------------------
        '  Parameters  : pstrInput
        '  Returns     : 0                     Successful Terminate
        '                -1                    Error Terminate
        '--------------------------------------------------------------
        '  Reference Module: modPublic.sErrLog
        '**************************************************************
        Dim wRtnCd As Integer
        Dim wstrUserNo As String
        Dim querycond As String
        Dim ff(0) As String
        Dim vv(0) As String
        Dim wintlen As Integer
        fProcInput = -1

        Try
            'check input
            If RTrim(pstrInput) = "OCMENUBACK" Then
                ' Only trailing spaces are trimmed, so OCMENUBACK with leading spaces falls
                ' through and becomes MissingJPrefix.
                mint1005status = M1005_STATUS.MENUBACK
                fProcInput = 0
                Exit Function
            ElseIf pstrInput.StartsWith("J") Then
                wintlen = pstrInput.Length
                ' The J counts toward the length, so J123456 passes while J12345 or J1234567 gives
                ' NOT7.
                If wintlen <> 7 Then
                    mint1005status = M1005_STATUS.NOT7
                    fProcInput = 0
                    Exit Function
                End If
            Else
                mint1005status = M1005_STATUS.MissingJPrefix
                fProcInput = 0
                Exit Function
            End If

            'end check


            wstrUserNo = Mid(pstrInput, 2)

            ' Mid is 1-based, so position 2 drops the J: J123456 gives EmplCode 123456.
            querycond = ""
            querycond = "EmplCode = '" & fSqlText(wstrUserNo) & "'"


            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & querycond)

            Dim row As New Dictionary(Of String, String)

            Dim rowVal As String
            If tmpStr.Count > 0 Then
                row = tmpStr(0)

                rowVal = Nothing
                If row.TryGetValue("EmplCode", rowVal) Then
                    ' Stored as returned, without the RTrim that StartupForm applies to EmplCode.
                    gstrctKDHT.strUserNo = rowVal
                End If
                If row.TryGetValue("EmplName", rowVal) Then
                    gstrctKDHT.strUserName = rowVal
                End If

                ff(0) = "HTNumber"
                vv(0) = gstrctKDHT.strHdNo


                ' affected_rows is not tested, so DONE is set even when no HTCTRL row matched
                ' strHdNo.
                affected_rows = dbClient.Execute("UPDATE HTCTRL SET " & _
                                "EmplCode='" & fSqlText(gstrctKDHT.strUserNo) & "' " & _
                                "WHERE " & ff(0) & "='" & fSqlText(vv(0)) & "'")
                fProcInput = 0

                mint1005status = M1005_STATUS.DONE
            ElseIf tmpStr.Count = 0 Then
                ' An unknown badge still returns 0, so the handler shows E1E10 rather than the DB
                ' error box.
                mint1005status = M1005_STATUS.NOTEXIST
                fProcInput = 0

                Exit Function
            Else
                Exit Function

            End If


            fProcInput = 0

        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Debug is switched off before Enable, and this block runs only on the first activation.
    ''' </summary>
    Private Sub frm1005_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        If Not scanHandler Then
            scanLib = BtScanLib.getInstance()
            AddHandler scanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True
            scanLib.Debug = False
            scanLib.Enable()
        End If
    End Sub

    ''' <summary>
    ''' Keys are compared by enum name strings. F1 does nothing. F2 releases the scanner exactly as
    ''' the scan-driven exits do and closes with CLOSE.
    ''' </summary>
    Private Sub frm1005_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        '**************************************************************
        '  Event routine for Key down
        '--------------------------------------------------------------
        '  Parameters  : sender           - Send Source Object
        '                e                - Event Parameter
        '  Returns     : None
        '--------------------------------------------------------------
        '  Reference Module: None
        '**************************************************************
        Select Case e.KeyCode.ToString

            Case Keys.F1.ToString

            Case Keys.F2.ToString
                RemoveHandler scanLib.OnScan, AddressOf btScanLib_OnScan
                scanLib.Disable()
                gintStatus = M0000_STATUS.CLOSE
                Me.Close()

            Case Else

        End Select
    End Sub

End Class

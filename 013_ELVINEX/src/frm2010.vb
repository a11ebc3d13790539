' Shows a screen that waits for a barcode scan and uses it to pick a section or to leave the
' screen. Activated enables the scanner once and routes each scan to btScanLib_OnScan. That
' handler checks the code, then hands it to fProcInput, which records its verdict in
' mint2010status. A code starting with "G" is looked up in the SECTION table, copied into
' gstrctKDHT and gstrctCALNOREX, and written into HTCTRL. The handler then beeps and shows a
' message, or unhooks the scanner, sets gintStatus and closes the form.
Imports BtScan2                     'Édå˙É}éÊìæóptLib
Public Class frm2010

    '##############'
    '##Const,Enum##'
    '##############'
    Enum M2010_STATUS As Integer
        ''' <summary>
        ''' The handler reads this state after fProcInput returns 0 to decide whether the form stays
        ''' open and what it shows.
        ''' </summary>
        INIT
        MENUBACK
        SHUTDOWN
        NOTG
        NOTEXIST
        DONE
    End Enum
    '################'
    '##DLL-function##'
    '################'
    '**Bt Scan**'
    Private btScanLib As BtScanLib
    ''' <summary>
    ''' True while btScanLib_OnScan is attached. Activated checks it so a second activation does not
    ''' add a second handler and deliver each scan twice.
    ''' </summary>
    Private scanHandler As Boolean = False

    '##################'
    '##Public-variable##'
    '##################'

    '##################'
    '##Private-variable##'
    '##################'



    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count from the HTCTRL update. Zero means no row matched the current HTNumber.
    ''' </summary>
    Private affected_rows As Integer
    ''' <summary>
    ''' Set to INIT on load and overwritten by fProcInput on each scan before the handler inspects
    ''' it.
    ''' </summary>
    Public mint2010status As Integer


    '************************'
    '*  Name        :KEY_DOWN
    '************************'
    Private Sub frm2010_KeyDown(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '----------------
        Select Case e.KeyCode.ToString
            Case "F1"
            Case "F2"
                ' The scanner is unhooked and disabled before shutdown only if Activated hooked
                ' it, so RemoveHandler never runs on a handler that was not added.
                If scanHandler Then
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
                    scanHandler = False
                End If
                ' The outcome is recorded in the shared gintStatus before the form closes.
                gintStatus = modConstCALNOREX.m_status.SHUTDOWN
                Me.Close()
        End Select
    End Sub
    Public Sub New()
        InitializeComponent()

    End Sub
    '************************
    '*  Name        :FORM-LOAD
    '*  Argument    :
    '*  purpose     :
    '************************
    Private Sub frm2010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' A 240-pixel-wide screen is treated as QVGA, and the layout is rescaled from its VGA
        ' design.
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            VGAtoQVGA(Me)
        End If

        Try

            '-------------------------------------
            mint2010status = M2010_STATUS.INIT

            ' The title and user name are filled from gstrctKDHT before any scan can arrive.
            Call sDisp2010()

            Call sMain()

        Catch ex As Exception

        End Try
    End Sub
    '************************
    '*  Name        :sDisp2010
    '*  Argument    :
    '*  Description :ÉÅÉjÉÖÅ[îwåi
    '*  Return      :
    '************************
    Private Sub sDisp2010()
        '20090926
        wfTitle.Text = gstrctKDHT.strTitle
        wfName.Text = gstrctKDHT.strUserName

    End Sub
    '************************
    '*  Name        :btScanLib_OnScan
    '*  Argument    :result - Scan result
    '*  Description :ìÆìI
    '*  Return      :
    '************************
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim intF As Integer                         'RETURN CODE
        Dim strResult As String                     'SCANÉfÅ[É^

        strResult = result

        ' A code that fails fCheckCode never reaches the database. It only beeps and shows message
        ' G_CONST_MID_E2E15.
        If fCheckCode(strResult) = False Then                   ' Å´ÉRÅ[ÉhÉ`ÉFÉbÉN
            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)     'âπèoóÕ
            fFnc_WrpMsg("E", G_CONST_MID_E2E15, "ND", 1)
            Exit Sub
        End If

        ' Trailing spaces are stripped first, so "OCMENUBACK  " still matches the exact
        ' comparisons in fProcInput.
        intF = fProcInput(RTrim(strResult))
        If intF = 0 Then
            ' fProcInput must run first, because this Select depends on the status it just set.
            Select Case mint2010status
                Case M2010_STATUS.INIT
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan     'SCANà‰ë∂âèú
                    btScanLib.Disable()                             'SCANñ≥å¯Ç∆Ç∑ÇÈ
                    gintStatus = m_status.BACK
                    Me.Close()
                Case M2010_STATUS.MENUBACK
                    '0131
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan     'SCANà‰ë∂âèú
                    btScanLib.Disable()                             'SCANñ≥å¯Ç∆Ç∑ÇÈ
                    gintStatus = m_status.MENU_BACK
                    Me.Close()
                ' A shutdown scan calls sFinishApp before closing. The scanner is not unhooked
                ' here, unlike the other closing branches.
                Case M2010_STATUS.SHUTDOWN
                    Call sFinishApp()
                    gintStatus = m_status.SHUTDOWN
                    Me.Close()
                Case M2010_STATUS.NOTG
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)     'âπè¸óÕ
                    '"JJJJJJ",JJJJJJJJÇÃçïàÛÇÕA0224ÇµÇ»Ç¢

                    Call sOutputLog(gstrctPicsIni.strOutput_CALNOREX, "CALNOREX2E15", "J******", strResult) '20091209

                    ' The code was not a "G" code or menu command. The scan is logged through
                    ' sOutputLog, the same message as a failed code check is shown, and the form
                    ' stays open for another scan.
                    fFnc_WrpMsg("E", G_CONST_MID_E2E15, "ND", 1)
                Case M2010_STATUS.NOTEXIST
                    Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)     'âπè¸óÕ
                    fFnc_WrpMsg("E", G_CONST_MID_E2E20, "ND", 1)

                ' Reached only after the HTCTRL update changed at least one row.
                Case M2010_STATUS.DONE

                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan         'SCANà‰ë∂âèú
                    btScanLib.Disable()                                 'SCANñ≥å¯Ç∆Ç∑ÇÈ
                    gintStatus = m_status.GOTO_END
                    Me.Close()
            End Select
        Else
            ' Shown whenever fProcInput returns nonzero: an exception was caught, or the update
            ' matched no row.
            MessageBox.Show("    " & "Push 1", _
                    "DB Error", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation, _
                    MessageBoxDefaultButton.Button1)
        End If
    End Sub

    '************************
    '*  Name        : sMain
    '*  Argument    : ÇiÇkÇh
    '*  Description : tStartÉCÉxÉìÉg
    '*  Return        : ÇiÇkÇh
    '************************
    Sub sMain()
        Return


    End Sub
    '************************
    '*  Name        : fProcInput
    '*  Argument    : (I/ )string:
    '*  Description : 
    '*  Return      : 0 - ôÌèÌèIóπ
    '************************
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim intF As Integer
        Dim Ctmp As String
        Dim whereitems() As String
        Dim wherevalues() As String
        ' Three slots, one for each of the CenterCode, SectionID and Section columns.
        Dim columnNames(2) As String
        Dim columnValues(2) As String


        Const DBKey1 As String = "CenterCode"
        Const DBKey2 As String = "SectionID"
        Const DBKey3 As String = "Section"


        ' A single-slot array that holds only the HTNumber condition for the update.
        whereitems = New String(0) {}
        wherevalues = New String(0) {}

        ' Stays -1 unless a branch below sets it to 0. Leaving the Try early therefore makes the
        ' caller show "DB Error".
        intF = -1

        Try
            Dim strtmp As String
            Dim tmpitems As Dictionary(Of String, String)
            Dim value As String
            'Ç›Ç¬Ç©Ç¡ÇΩèÍçáÇÕÇ±Ç±Ç≈ÇÃèàóù//ÇﬂÇ´ÇÃìYéö
            Dim strSectionID As String
            Dim strSection As String
            Dim strBhk As String
            Dim strCenterCode As String
            Dim strSectionName As String


            ' The two menu commands are matched exactly and are case-sensitive, with no database
            ' access.
            If pstrInput = "OCMENUBACK" Then
                mint2010status = M2010_STATUS.MENUBACK
                intF = 0
            ElseIf pstrInput = "OCSHUTDOWN" Then
                mint2010status = M2010_STATUS.SHUTDOWN
                intF = 0
            ElseIf pstrInput.StartsWith("G") Then

                columnNames(0) = "CenterCode"                     'ÉJÉâÉÄñº
                columnNames(1) = "SectionID"                     'ÉJÉâÉÄñº
                columnNames(2) = "Section"                     'ÉJÉâÉÄñº

                ' Fixed positions after the leading "G". For "G12345A01", CenterCode is "12345",
                ' SectionID is "A" and Section is "01". For the short code "G12", Mid gives "12",
                ' "" and "".
                columnValues(0) = RTrim(Mid(pstrInput, 2, 5))
                columnValues(1) = RTrim(Mid(pstrInput, 7, 1))
                columnValues(2) = RTrim(Mid(pstrInput, 8))

                strtmp = ""
                ' Single quotes inside each value are doubled so the value stays within its quoted
                ' SQL literal.
                strtmp = columnNames(0) & " = '" & Replace(columnValues(0), "'", "''") & "'"
                strtmp = strtmp & " and " & columnNames(1) & " = '" & Replace(columnValues(1), "'", "''") & "'"
                strtmp = strtmp & " and " & columnNames(2) & " = '" & Replace(columnValues(2), "'", "''") & "'"

                ' Each returned row is a column-name-to-value dictionary, and only the first row
                ' is used below.
                tmpStr = dbClient.Query("SELECT * FROM SECTION WHERE " & strtmp)
                tmpitems = New Dictionary(Of String, String)
                strCenterCode = ""
                strSection = ""
                strSectionName = ""
                strBhk = ""
                strSectionID = ""

                ' No matching row leads to NOTEXIST with intF 0, so the caller beeps and shows
                ' E2E20 rather than a DB error.
                If tmpStr.Count > 0 Then
                    tmpitems = tmpStr.Item(0)        '0Ç¬ÇµÇ©ñﬂÇ¡ÇƒÇ±Ç»Ç¢ÇÕÇ∏
                    value = Nothing
                    ' A column missing from the row leaves its string empty. The comparison below
                    ' then fails, and the result is NOTEXIST.
                    If tmpitems.TryGetValue(DBKey1, value) Then
                        Console.WriteLine("RESULT: {0}", value)
                        strCenterCode = value
                    End If
                    If tmpitems.TryGetValue(DBKey2, value) Then
                        Console.WriteLine("RESULT: {0}", value)
                        strSectionID = value
                    End If
                    If tmpitems.TryGetValue(DBKey3, value) Then
                        Console.WriteLine("RESULT: {0}", value)
                        strSection = value
                    End If
                    If tmpitems.TryGetValue("Bhk", value) Then
                        Console.WriteLine("RESULT: {0}", value)
                        strBhk = value
                    End If
                    If tmpitems.TryGetValue("Name", value) Then
                        Console.WriteLine("RESULT: {0}", value)
                        strSectionName = value
                    End If


                    ' The row counts as a match only if all three database values, with trailing
                    ' spaces removed, equal the parsed parts.
                    If columnValues(0) = RTrim(strCenterCode) And columnValues(1) = RTrim(strSectionID) And columnValues(2) = RTrim(strSection) Then
                        ' The global section fields are filled before the update is attempted, so
                        ' they keep these values even if no HTCTRL row changes.
                        gstrctKDHT.strSectionID = RTrim(strSectionID)
                        gstrctKDHT.strSection = RTrim(strSection)
                        gstrctCALNOREX.strCenterCode = RTrim(strCenterCode)
                        gstrctCALNOREX.strBhk = RTrim(strBhk)
                        gstrctCALNOREX.strSectionID = gstrctKDHT.strSectionID
                        gstrctCALNOREX.strSection = gstrctKDHT.strSection
                        gstrctCALNOREX.strSectionName = RTrim(strSectionName)


                        whereitems(0) = "HTNumber"                     'ÉJÉâÉÄñº
                        wherevalues(0) = gstrctKDHT.strHdNo

                        strtmp = ""
                        strtmp = whereitems(0) & " = '" & Replace(wherevalues(0), "'", "''") & "'"

                        ' The row for the current HTNumber (gstrctKDHT.strHdNo) is updated with
                        ' the matched SectionID and Section.
                        Ctmp = "UPDATE HTCTRL SET " & "SectionID=" & "'" & Replace(gstrctKDHT.strSectionID, "'", "''") & "'" & ", " & "Section=" & "'" & Replace(gstrctKDHT.strSection, "'", "''") & "'" & " WHERE " & strtmp
                        affected_rows = dbClient.Execute(Ctmp)
                        ' Exit Try skips the intF = 0 below, so the function returns -1 while
                        ' mint2010status keeps its earlier value.
                        If affected_rows = 0 Then
                            Exit Try
                        Else
                            intF = 0
                            mint2010status = M2010_STATUS.DONE
                        End If
                    Else
                        mint2010status = M2010_STATUS.NOTEXIST
                        intF = 0
                    End If
                Else
                    ' An empty query result is reported the same way as a row whose key fields do
                    ' not match.
                    mint2010status = M2010_STATUS.NOTEXIST
                    intF = 0
                End If
                ' Every path in the "G" branch that reaches this line has already set intF to 0.
                intF = 0
            Else
                ' Any other input, including an empty string, becomes NOTG.
                mint2010status = M2010_STATUS.NOTG
                intF = 0
            End If

        Catch ex As Exception
            ' The exception is only logged. intF is still -1, so the caller shows the DB error
            ' box.
            Call sErrLog(gAppName, "fProcInput", ex.ToString())
        End Try
        ' 0 means mint2010status holds a fresh verdict. -1 means it does not.
        Return intF
    End Function

    ''' <summary>
    ''' The scanner is hooked here rather than in Load, so returning to this form after the handler
    ''' was removed on F2 hooks it again.
    ''' </summary>
    Private Sub frm2010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        '0131
        If scanHandler = False Then
            '----------------------------------------
            'SCANDLLèâä˙âªèàóù
            '----------------------------------------
            btScanLib = BtScanLib.getInstance
            ' The handler is attached before Enable, so no scan arrives without a receiver.
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan       'Scan Handler
            scanHandler = True
            btScanLib.Debug = False                             'tráÌêßå‰ÇpDebugSting Ç…èoóÕ
            btScanLib.Enable()                                  'ASCANLIB ENABLE
        End If

    End Sub
  
End Class

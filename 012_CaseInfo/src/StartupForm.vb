''' <summary>
''' Runs at start-up without user input. It applies screen scaling, reads Setting.ini, and takes the
''' HTNumber from the command line. It then calls fGetCountry, fGetTitle and, when a user number is
''' already known, fGetEmplName, and closes with modConstKDPL.gintStatus set from the outcome.
''' Failures close with status 29 after a message box or an error log, while success, an
''' unregistered employee or no user number close with status 1.
''' </summary>
Public Class StartupForm

#Region "StartupForm Variable Declaration"
    'Application Status Data Structure
    Structure MWA_STARTUP
        ''' <summary>
        ''' These fields marshal as fixed inline character buffers of 17, 17 and 4097 characters.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=17)> Public term_dev As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=17)> Public proc_dev As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=4097)> Public proc_path As String
    End Structure

    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
#End Region

#Region "StartupForm Event Procedure"
#Region "StartupForm Load / Initialization"
    Private Sub StartupForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim lngRtn As Integer

        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        lngRtn = 0
        Try

            Dim uMWA_STARTUP As MWA_STARTUP = Nothing
            'Initialize
            If lngRtn <> 0 Then Err.Raise(vbObjectError + 1, gAppName, "WarpError")

            Dim strSettingParam As String = "Setting.ini"      'Boot用INIファイル
            Dim strAppDir As String = fgetAppPath()
            Dim strSettingParamPath As String = System.IO.Path.Combine(strAppDir, strSettingParam)
            Dim intFlg As Integer
            Dim userPass As String
            Dim userPort As Integer
            Dim userDBName As String

            ' These defaults stay in force when Setting.ini is missing or has fewer than three
            ' fields.
            intFlg = 0
            userPass = "192.168.1.1"
            userPort = 11433
            userDBName = "demodata"

            If System.IO.File.Exists(strSettingParamPath) Then
                Dim stmp As String
                Using sr As System.IO.StreamReader = New System.IO.StreamReader(strSettingParamPath)
                    stmp = sr.ReadToEnd
                End Using
                Dim stmpAry() As String
                ' The file is read as comma-separated fields in the order first value, port,
                ' database name, and any field after the third is ignored. Example: "a,1500,db"
                ' gives "a", 1500 and "db", while a non-numeric port keeps 11433.
                stmpAry = stmp.Split(","c)

                For Each procwk As String In stmpAry
                    If (intFlg = 0) Then
                        userPass = procwk
                    ElseIf (intFlg = 1) Then
                        If IsNumeric(procwk) Then
                            userPort = Convert.ToInt32(procwk)
                        End If
                    ElseIf (intFlg = 2) Then
                        userDBName = procwk
                    End If
                    intFlg = intFlg + 1
                Next procwk
            End If


            ' The trimmed command-line text becomes strHdNo, which ScanForm later uses as the
            ' HTCTRL HTNumber key.
            gstrctKDHT.strHdNo = Command().Trim()

            'Get Country Data
            lngRtn = fGetCountry()
            'Error
            If lngRtn <> 0 Then
                'Error Message
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                'If Error
                modConstKDPL.gintStatus = 29
                'Close
                Me.Close()

                Exit Try
            End If

            ' A result of -2 is checked first and shown as a no-data message; otherwise the
            ' general nonzero check below would report it as a DB error.
            lngRtn = fGetTitle()

            'Error(No Data)
            If lngRtn = -2 Then
                'Error Message
                fFnc_WrpMsg("E", G_CONST_MID_E1E03, "ND", 1)
                'If Error
                modConstKDPL.gintStatus = 29
                'Close
                Me.Close()

                Exit Try
            End If

            'Error
            If lngRtn <> 0 Then
                'Error Message
                MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                'If Error
                modConstKDPL.gintStatus = 29
                'Close
                Me.Close()
                Exit Try
            End If

            'Get Employee Name
            If gstrctKDHT.strUserNo IsNot Nothing Then
                ' Both 0 and -2 (not registered) close with status 1 and -1 closes with 29; any
                ' other value leaves gintStatus untouched and the form open.
                lngRtn = fGetEmplName(gstrctKDHT.strUserNo)
                'If Success
                If lngRtn = 0 Then
                    modConstKDPL.gintStatus = 1
                    Me.Close()

                    'Error
                ElseIf lngRtn = -1 Then
                    'Error Message
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    'If Error
                    modConstKDPL.gintStatus = 29
                    'Close
                    Me.Close()
                    Exit Try
                    'No Register
                ElseIf lngRtn = -2 Then
                    modConstKDPL.gintStatus = 1
                    'Close
                    Me.Close()

                End If
            Else
                modConstKDPL.gintStatus = 1
                Me.Close()
            End If

            Exit Try

        Catch ex As Exception

            'If Error
            modConstKDPL.gintStatus = 29
            ' Any exception in the steps above closes the form with status 29 after the stack
            ' trace is logged.
            sErrLog(gAppName, "StartupForm_Load", ex.ToString)
            Me.Close()

            Exit Try
        End Try

    End Sub
#End Region

    Sub sMain()

    End Sub
#Region "KeyBoard Event"
    ''' <summary>
    ''' Return closes with status 1 and F2 with status 29; the key is matched by its KeyCode name,
    ''' for example "Return".
    ''' </summary>
    Private Sub StartupForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim strKey As String

        strKey = e.KeyCode.ToString

        If Keys.Return.ToString() = strKey Then
            modConstKDPL.gintStatus = 1
            Me.Close()
        ElseIf "F1" = strKey Then
        ElseIf "F2" = strKey Then
            modConstKDPL.gintStatus = 29
            Me.Close()
        Else
        End If
    End Sub

#End Region
#End Region
End Class

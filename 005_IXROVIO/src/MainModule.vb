Imports System.Windows.Forms


Module MainModule

    Public errFlag As Boolean = False
    ''' <summary>
    ''' A single startup form is reused for the whole run and disposed only after the loop ends.
    ''' </summary>
    Public _startupForm As New frm2000
    Sub Main()
        gintStatus = POS.Status.Initiate       'Initiate status

        'Inital structure
        gstrctKDHT.initialize()            'Structure
        gstrctP2000.initialize() 'Structure

        gstrctKDHT.strPrgID = G_CONST_PGID_2000

        'Setup data base
        If sGetIni() Then
        Else
            sErrLog(gAppName, "Main", "No ini file")
            Exit Sub
        End If

        If sDBInit() Then
        Else
            sErrLog(gAppName, "Main", "Cannot get connected to DB")
            ' Unlike the ini failure, a database failure still runs the final process.
            sFdEnd()
            Exit Sub
        End If

        Try
            ' The loop leaves only when gintStatus is FinCurrentPrg; any other value runs its case
            ' again.
            While (True)
                Select Case gintStatus
                    Case Status.Initiate
                        'Initiate process
                        _startupForm.ShowDialog()
                    Case Status.ActivationScan

                        Dim f2005 As New frm2005
                        f2005.ShowDialog()
                        f2005.Dispose()
                    Case Status.LocationScan
                        Dim f2010 As New frm2010
                        f2010.ShowDialog()
                        f2010.Dispose()
                    Case Status.PutAwayCheck
                        Dim f2015 As New frm2015
                        f2015.ShowDialog()
                        f2015.Dispose()
                    Case Status.Registration
                        ' No screen of this program sets Registration, and frm2020 is not part of it.

                    Case Status.FinCurrentPrg
                        Exit While

                    Case Else
                End Select
            End While

            _startupForm.Close()
            _startupForm.Dispose()
            'End up
            sFdEnd()

        Catch ex As Exception
            sErrLog(gAppName, "Main", ex.ToString)
        End Try



    End Sub
    Private Function sDBInit() As Boolean
        'DB Initiate
        sDBInit = False

        ' gAppName is set here, so errors logged before this point use its earlier value.
        gAppName = fGetAppName()   'Get current application name

        If fOpenDB(gstrctPicsIni.strMain_PICS2004) Then
        Else
            Exit Function
        End If
        sDBInit = True

    End Function

    Private Sub sFdEnd()
        'Final process of main
        Try
            If IsNothing(gclsDB) Then
            Else
                gclsDB = Nothing
            End If

            ' The database reference is cleared before the application exits.
            Application.Exit()
        Catch ex As Exception
            sErrLog(gAppName, "sFdEnd", ex.ToString)
            Exit Sub
        End Try

    End Sub

    Private Function sGetIni() As Boolean

        'Initialize gstrctKDHT
        Dim strIniData As String = ""
        sGetIni = False
        If fGetIniData(fGetPrgID, strIniData) Then
        Else
            Exit Function
        End If
        sGetIni = True

    End Function
End Module

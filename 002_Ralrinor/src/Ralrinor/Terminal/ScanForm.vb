' Form that waits for an employee badge scan and records the scanned employee against this
' terminal. Load resets the status and clears the name label, and the first Activated event
' subscribes to the BtScan2 scanner. Each scan then goes through fCheckCode and fProcInput, which
' leaves an M4005_STATUS value in mint4005status for btScanLib_OnScan to act on. An accepted
' employee, the menu-back code and F2 unsubscribe the scanner, set gintStatus and close, while
' rejected scans beep and leave the scanner waiting. User data goes into the shared gstrctKDHT
' structure and the HTCTRL table that MainForm also uses.
Option Explicit On 

Imports System.io

Imports SmartDeviceProject2

Imports BtrieveDbClientLib

Namespace Ralrinor.Terminal
Public Class ScanForm
    ''' <summary>
    ''' Outcome codes that fProcInput stores in mint4005status. INIT is 0 and the rest count up from
    ''' 1.
    ''' </summary>
    Enum M4005_STATUS
        INIT = 0
        MENUBACK
        NOTJ
        NOT7
        NOTEXIST
        DONE
    End Enum


    ''' <summary>
    ''' Scanner instance obtained on the first activation. It stays Nothing until then.
    ''' </summary>
    Private btScanLib As BtScan2.BtScanLib

    ''' <summary>
    ''' Set to the loaded form so other code can reach it through the class.
    ''' </summary>
    Public Shared Instance As ScanForm

    ''' <summary>
    ''' Becomes True once OnScan is subscribed. Repeated Activated events then add no second
    ''' handler, and F2 unsubscribes only a handler that was registered.
    ''' </summary>
    Private scanHandler As Boolean = False

    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

    ''' <summary>
    ''' Holds an M4005_STATUS value as an Integer. fProcInput writes it and btScanLib_OnScan reads
    ''' it right afterwards.
    ''' </summary>
    Public mint4005status As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frm4005_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strfilename As String
        Dim strfilePath As String
        Dim strPath As String
        Dim sr As StreamReader
        Dim content As String
        Dim arContent() As String
        Dim ar As String
        Dim intIndex As Integer
        Dim tmpIP As String
        Dim tmpPort As Integer
        Dim tmpDB As String

        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Instance = Me

        Try

            'Read Setting file

            strfilename = "Setting.ini" 'file name
            strfilePath = fgetAppPath()
            strPath = Path.Combine(strfilePath, strfilename)

            ' Setting.ini is parsed by position in the same way as MainForm: server, then port if
            ' numeric, then database name. The defaults stay when fields are missing.
            intIndex = 0
            tmpIP = "192.168.1.1"
            tmpPort = 11433
            tmpDB = "demodata"

            'Open server IP setting ini file
            If File.Exists(strPath) = True Then

                sr = New StreamReader(strPath)
                content = sr.ReadToEnd
                sr.Close()
                arContent = content.Split(",")

                For Each ar In arContent
                    If intIndex = 0 Then
                        tmpIP = ar
                    ElseIf intIndex = 1 Then
                        If IsNumeric(ar) = True Then
                            tmpPort = Convert.ToInt32(ar)
                        End If
                    ElseIf intIndex = 2 Then
                        tmpDB = ar
                    End If

                    intIndex += 1
                Next
            End If

            ' The status is reset before the first scan so no earlier value carries over.
            mint4005status = M4005_STATUS.INIT
            sDisp4005()

            Exit Sub
        Catch ex As Exception
            gintStatus = 5

            sErrLog(gAppName, "frm4005_Load", ex.ToString)
            Me.Close()
            Exit Sub
        Finally
        End Try
    End Sub

    Private Sub sDisp4005()
        wfName.Text = ""
    End Sub

    ''' <summary>
    ''' Activated fires each time the form regains focus, and the flag limits the subscription and
    ''' Enable call to the first time.
    ''' </summary>
    Private Sub frm4005_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
            scanHandler = True

            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub


    ''' <summary>
    ''' Handles one scan. A code that fCheckCode rejects only beeps. Otherwise the status fProcInput
    ''' set decides whether the form closes or beeps and keeps listening.
    ''' </summary>
    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strInput As String
        Dim intRtn As Integer

        strInput = result
        intRtn = 0
        Try
            If fCheckCode(strInput) = False Then
                sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                Exit Sub
            End If

            intRtn = fProcInput(strInput)

            If intRtn = 0 Then

                ' Each closing branch first removes the handler and disables the scanner, so no
                ' later scan reaches this form after Close.
                Select Case mint4005status
                    Case M4005_STATUS.INIT
                        RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 2
                        Me.Close()
                        Exit Sub
                    Case M4005_STATUS.MENUBACK
                        RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 5
                        Me.Close()
                        Exit Sub
                    Case M4005_STATUS.NOTJ
                        sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                        ' A malformed badge is also written to the output log together with the
                        ' raw input. An unknown employee (NOTEXIST) only beeps.
                        sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR4E05", "J******", strInput)
                    Case M4005_STATUS.NOT7
                        sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                        sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR4E05", "J******", strInput)
                    Case M4005_STATUS.NOTEXIST
                        sBeepSound(BEEP_TYPE.Pattern1, BEEP_SELECTION.NG)
                    Case M4005_STATUS.DONE
                        RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                        btScanLib.Disable()
                        gintStatus = 2
                        Me.Close()
                        Exit Sub
                End Select
            Else
                ' A -1 from fProcInput comes from a query failure or an exception. It shows the
                ' error box but leaves the scanner enabled, so the user can scan again.
                MessageBox.Show("Push 1        to return", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            Exit Sub
        Catch ex As Exception
            sErrLog(gAppName, "sMain", ex.ToString)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Classifies a scan and, for a valid badge, loads the employee and updates HTCTRL. It returns
    ''' 0 whenever it set a status, including rejections, and -1 if a statement throws.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        Dim strEmployeeCode As String

        Dim intLen As Integer
        Dim intRtn As Integer
        Dim strWhereFELDID() As String
        Dim strWhereVALUE() As String
        ReDim strWhereFELDID(0)
        ReDim strWhereVALUE(0)

        fProcInput = -1

        Dim strWhere As String
        Try
            ' Trailing spaces are trimmed only for this comparison; the J checks below use the raw
            ' input.
            If RTrim(pstrInput) = "OCMENUBACK" Then
                mint4005status = M4005_STATUS.MENUBACK
                Return 0
            End If


            If pstrInput.StartsWith("J") Then
                intLen = pstrInput.Length

                ' The length includes the J, so "J123456" passes and "J12345" sets NOT7. A code
                ' that does not start with an uppercase J sets NOTJ.
                If intLen <> 7 Then
                    mint4005status = M4005_STATUS.NOT7
                    Return 0
                End If
            Else
                mint4005status = M4005_STATUS.NOTJ
                Return 0
            End If


            '7 digits only, default 1 digit is automatically indicated by screen  ( J123456 )
            strEmployeeCode = Mid(pstrInput, 2)
            Dim tmpval As String = Nothing

            strWhere = ""
            ' The code after the J is matched against PICSUSER.EmplCode with its quotes doubled,
            ' e.g. "123456" from "J123456".
            strWhere = "EmplCode = '" & Replace(strEmployeeCode, "'", "''") & "'"
            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & strWhere)


            Dim list As New Dictionary(Of String, String)
            If tmpStr.Count > 0 Then
                list = tmpStr(0)
                If list.TryGetValue("EmplCode", tmpval) Then
                    ' strUserNo takes the row's EmplCode value, which is written back to HTCTRL
                    ' below.
                    gstrctKDHT.strUserNo = tmpval
                End If
                If list.TryGetValue("EmplName", tmpval) Then
                    gstrctKDHT.strUserName = tmpval
                End If

                strWhereFELDID(0) = "HTNumber"
                strWhereVALUE(0) = gstrctKDHT.strHdNo
                ' Stores the employee on this terminal's HTCTRL row. The row is keyed by the
                ' strHdNo that MainForm.fGetCountry read from the command line.
                affected_rows = dbClient.Execute("UPDATE HTCTRL SET EmplCode='" & Replace(gstrctKDHT.strUserNo, "'", "''") & "' WHERE " & strWhereFELDID(0) & "='" & Replace(strWhereVALUE(0), "'", "''") & "'")
                fProcInput = 0
                mint4005status = M4005_STATUS.DONE
            ElseIf tmpStr.Count = 0 Then
                ' An unknown employee is still a handled result (0), so OnScan beeps instead of
                ' showing a DB error.
                mint4005status = M4005_STATUS.NOTEXIST
                Return 0
            Else
                Exit Function
            End If

            fProcInput = 0

            Exit Function
        Catch ex As Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' F2 unsubscribes and disables the scanner if it was registered, then closes with gintStatus
    ''' 5. F1 and other keys are ignored.
    ''' </summary>
    Private Sub frm4005_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim strKey As String
        strKey = e.KeyCode.ToString

        Select Case strKey
            Case "F1"

            Case "F2"

                If scanHandler = True Then
                    RemoveHandler btScanLib.OnScan, AddressOf Me.btScanLib_OnScan
                    btScanLib.Disable()
                End If
                gintStatus = 5
                Me.Close()
            Case Else

        End Select

    End Sub
End Class
End Namespace

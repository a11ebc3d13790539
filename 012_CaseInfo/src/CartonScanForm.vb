' Drives a handheld carton-scan screen. It shows the current case and progress from global
' structures, then reacts to barcodes delivered by the shared scanner library. Activated
' subscribes to scans once and enables the scanner. Each scan is validated, then classified by
' fProcInput into a status that OnScan acts on. Only the "OCRESET" code, or the F2 key,
' unsubscribes, disables the scanner, sets a global status code and closes the form.
Option Strict Off
Option Explicit On
Public Class CartonScanForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared scanner instance, obtained in Activated. Every exit path must remove its handler and
    ''' disable it.
    ''' </summary>
    Private btScanLib As BtScan2.BtScanLib
    ''' <summary>
    ''' Guards against subscribing more than once, since Activated fires each time the form regains
    ''' focus.
    ''' </summary>
    Dim scanHandler As Boolean = False

    Private tmpStr As List(Of System.Collections.Generic.Dictionary(Of String, String))
    Private affected_rows As Integer

    ''' <summary>
    ''' Written by Load and fProcInput and read by OnScan to choose the reaction to a scan.
    ''' </summary>
    Public mint1E30status As Integer

    Public Enum M1E30_STATUS As Integer
        INIT = 0
        NOTCD = 1
        DONE = 2
    End Enum
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub


    Private Sub frm1E30_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Dim strKey As String

        strKey = e.KeyCode.ToString

        Select Case strKey

            Case "Return"

            Case "F1"

            Case "F2"  '戻る
                ' Global status code left for whoever resumes after this form closes.
                gintStatus = 29
                ' Unsubscribing and disabling before Close keeps later scans from reaching a
                ' closed form.
                RemoveHandler btScanLib.OnScan, New BtScan2.ScanEventHandler(AddressOf btScanLib_OnScan)
                btScanLib.Disable()
                Me.Close()
            Case Else

        End Select

    End Sub


    Private Sub frm1E30_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Screens 240 pixels wide are scaled down by resolution.VGAtoQVGA. Other widths keep the
        ' designed layout.
        Select Case Screen.PrimaryScreen.Bounds.Width
            Case 240
                resolution.VGAtoQVGA(Me)
        End Select

        Try

            mint1E30status = M1E30_STATUS.INIT

            '表示処理
            sDisp1E30()
            sMain()
        Catch ex As System.Exception
            sErrLog(gAppName, "", ex.ToString)
        End Try

    End Sub

    Private Sub sDisp1E30()
        wfCheck.Text = gstrctPLDispData.intCheckCnt
        wfTotal.Text = gstrctPLDispData.intTotalCnt
        wfLine.Text = gstrctAlratraCase.Line
        wfMSC.Text = gstrctAlratraCase.Msc_Disp
        wfPNT.Text = gstrctAlratraCase.Pnt
        wfTrm.Text = gstrctAlratraCase.Trm
        wfCaseNo.Text = gstrctAlratraCase.CaseNo
        wfCrtnNo.Text = ""
        wfPartNo.Text = ""
        wfSerial.Text = ""

        '完了エリア表示処理
        If gstrctPLDispData.strCartonNo = "" Then
            wfMSC2.Text = ""
            wfPNT2.Text = ""
            wfTrm2.Text = ""
            wfCaseNo2.Text = ""
            wfLine2.Text = ""
        ElseIf gstrctPLDispData.strCartonNo = "00000" Then
            wfMSC2.Text = ""
            wfPNT2.Text = ""
            wfTrm2.Text = ""
            wfCaseNo2.Text = ""
            wfCrtnNo.Text = ""
            wfPartNo.Text = gstrctPLDispData.strItemCode
            wfSerial.Text = gstrctPLDispData.strSerial
            wfLine2.Text = ""
        Else
            ' Splits the 20-character case number by fixed positions. Characters 1-4 and 5-7 give
            ' the MSC field "xxxx-yyy", 8-10 PNT, 11-13 Trm, and 14-16, 17-18, 19-20 the dashed
            ' case number.
            wfMSC2.Text = Mid(gstrctPLDispData.strAlratraCaseNo, 1, 4) & "-" & Mid(gstrctPLDispData.strAlratraCaseNo, 5, 3)
            wfPNT2.Text = Mid(gstrctPLDispData.strAlratraCaseNo, 8, 3)
            wfTrm2.Text = Mid(gstrctPLDispData.strAlratraCaseNo, 11, 3)
            wfCaseNo2.Text = Mid(gstrctPLDispData.strAlratraCaseNo, 14, 3) & "-" & Mid(gstrctPLDispData.strAlratraCaseNo, 17, 2) & "-" & Mid(gstrctPLDispData.strAlratraCaseNo, 19, 2)
            wfCrtnNo.Text = gstrctPLDispData.strCartonNo
            wfPartNo.Text = ""
            wfSerial.Text = ""
            wfLine2.Text = gstrctPLDispData.strLine
        End If

        wfName.Text = gstrctKDHT.strUserName

    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strInput As String = result

        ' Input rejected by fCheckCode only beeps NG and leaves the status unchanged.
        If fCheckCode(strInput) = False Then
            sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Exit Sub
        End If

        Dim intRtn As Integer = fProcInput(RTrim(strInput))

        ' INIT matches no case, so a scan only acts once fProcInput has set NOTCD or DONE.
        Select Case mint1E30status
            Case M1E30_STATUS.NOTCD
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                sOutputLog(gstrctPicsIni.strOutput_KDPL, "KDPL1E30", "P*************************", strInput)
            Case M1E30_STATUS.DONE
                RemoveHandler btScanLib.OnScan, New BtScan2.ScanEventHandler(AddressOf btScanLib_OnScan)
                btScanLib.Disable()
                gintStatus = 5
                ' Clearing the carton fields makes the next display show an empty completion area.
                gstrctPLDispData.strCartonNo = ""
                gstrctPLDispData.strItemCode = ""
                gstrctPLDispData.strItemID = ""
                gstrctPLDispData.strSerial = ""
                ' Both arguments are space-padded literals, so their widths are kept as written.
                fMakeCommandFile("RETURN_HT ", "RESUME_HANDY        ")
                Me.Close()

        End Select

    End Sub


    Public Sub sMain()
    End Sub

    ''' <summary>
    ''' The first character is expected to be the flag. A "C" scan takes the case number from
    ''' characters 2-21 and the carton from 22-26. A "P" scan takes the item code from 2-14 and the
    ''' serial from 20-25.
    ''' </summary>
    Private Function sDecodeScnData(ByVal pstrFlag As String, ByVal pstrScanData As String, ByRef pstrctData As KDPL_DISP_DATA)

        If pstrFlag = "C" Then
            pstrctData.strItemID = Space(1)
            pstrctData.strItemCode = Space(30)
            pstrctData.strSerial = Space(6)
            pstrctData.strCartonNo = RTrim(Mid(pstrScanData, 22, 5))
            pstrctData.strAlratraCaseNo = RTrim(Mid(pstrScanData, 2, 20))
        ElseIf pstrFlag = "P" Then
            pstrctData.strCartonNo = "00000"
            pstrctData.strItemID = "P"
            pstrctData.strItemCode = RTrim(Mid(pstrScanData, 2, 13))
            pstrctData.strSerial = RTrim(Mid(pstrScanData, 20, 6))
            pstrctData.strAlratraCaseNo = ""
        End If

    End Function

    Private Function fProcInput(pstrInput As String) As Integer

        Const M_SUCCESS As Integer = 0 'function succeeded
        Const M_FAILED As Integer = -1 'function failed

        ' Starts as failed, so an exception leaves -1 as the result.
        fProcInput = M_FAILED

        Try

            'OCResetの場合
            If pstrInput = "OCRESET" Then
                mint1E30status = M1E30_STATUS.DONE
                fProcInput = M_SUCCESS
                Exit Function
            End If

            mint1E30status = M1E30_STATUS.NOTCD

            fProcInput = M_SUCCESS
        Catch ex As System.Exception
            sErrLog(gAppName, "fProcInput", ex.ToString)
            Exit Try
        End Try

    End Function


    Private Sub frm1E30_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance()
            AddHandler btScanLib.OnScan, New BtScan2.ScanEventHandler(AddressOf btScanLib_OnScan)
            scanHandler = True
            btScanLib.Debug = False
            btScanLib.Enable()
        End If
    End Sub
End Class

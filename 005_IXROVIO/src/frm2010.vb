' This is a handheld scanner screen that takes one barcode per scan, checks and classifies it, and
' looks up its code in the RL2RL table. It sets the global gintStatus, which picks the next step.
' Load publishes the form in Instance and fills the header. The first Activated subscribes to the
' scanner's OnScan event and enables scanning, and FormClosed undoes that. Each scan passes
' through fCheckCode and then fProcInput, which records the outcome in mint2010status. OnScan
' turns that outcome into gintStatus and closes the form unless gintStatus is LocationScan. On
' success the code and location are left in gstrctP2000.
Imports IXROVIO.MainModule
Imports IXROVIO.modConstRALRINOR
Imports IXROVIO.modConst
Imports IXROVIO.modPrtDef
Imports IXROVIO.modPublic
Imports IXROVIO.modPublicHT
Public Class frm2010

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()

    End Sub

#End Region

#Region " 列挙体/定数 "


    ''' <summary>
    ''' fProcInput stores one of these in mint2010status for each scan, and btScanLib_OnScan maps it
    ''' to gintStatus.
    ''' </summary>
    Public Enum M2010_STATUS As Integer
        INIT = 0
        MENUBACK = 1            '初期表示へ戻る
        SHUTDOWN = 2            '終了ボタン押下
        NOTT = 3                'Tで始まらない
        NOTEXIST = 4            'データ無し
        NOTAKI = 5              '空きがない
        NOTLF = 6               'Loadが指定されていない
        DONE = 7                'データあり
    End Enum
#End Region

#Region " 変数定義 "
    Private objBtScanLib As BtScanLib
    Public Shared Instance As frm2010
    ''' <summary>
    ''' This is true once this form has subscribed to OnScan. It keeps the subscription to one, and
    ''' it tells FormClosed whether anything must be undone.
    ''' </summary>
    Dim scanHandler As Boolean = False
    Public mint2010status As Integer
#End Region

#Region " メソッド "
    ''' ****************************************************************************
    ''' <summary>
    '''   フォームロード時処理
    ''' </summary>
    ''' <param name="sender">呼び出し元</param>
    ''' <param name="e">イベント</param>
    ''' <remarks>
    ''' </remarks>
    ''' ****************************************************************************
    Private Sub frm2010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form is published through the shared Instance field before the header is filled.
        Instance = Me

        Try
            mint2010status = M2010_STATUS.INIT
            Call sDisp2010()

        Catch Exc As Exception
            ' If loading fails, the status ends the current program, so the caller does not stay
            ' on this screen.
            gintStatus = Status.FinCurrentPrg
            sErrLog(gAppName, "frm2010_Load", Exc.ToString)
        End Try

    End Sub

    Private Sub frm2010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activated fires every time the form regains focus. Without this flag each activation
        ' would add another handler, and one scan would be processed several times.
        If scanHandler = False Then
            objBtScanLib = BtScanLib.getInstance
            AddHandler objBtScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True

            objBtScanLib.Debug = False
            objBtScanLib.Enable()
        End If
    End Sub

    Private Sub frm2010_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If scanHandler Then
            RemoveHandler objBtScanLib.OnScan, AddressOf btScanLib_OnScan
            objBtScanLib.Disable()
        End If
    End Sub

    Private Sub btScanLib_OnScan(ByVal result As String)
        Dim strResult As String = result
        Dim intRtn As Integer = 0
        Try

            ' A code that fCheckCode rejects only beeps. The status is not changed and the form
            ' stays open.
            If Not (fCheckCode(strResult)) Then
                sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                Exit Sub
            End If

            ' A result of 0 means the input was classified. A result of -1 means a database
            ' failure or an exception.
            intRtn = fProcInput(strResult)
            If intRtn = 0 Then
                Select Case mint2010status
                    Case M2010_STATUS.INIT
                        gintStatus = Status.LocationScan

                    Case M2010_STATUS.MENUBACK
                        gintStatus = Status.ActivationScan

                    Case M2010_STATUS.SHUTDOWN
                        sFinishApp()
                        gintStatus = Status.FinCurrentPrg
                    ' For NOTT and NOTEXIST the scan beeps (NOTT also writes a log entry) and
                    ' gintStatus is left as it was.
                    Case M2010_STATUS.NOTT
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                        sOutputLog(gstrctPicsIni.strOutput_RALRINOR, "RALRINOR2E15", "T********", strResult)
                    Case M2010_STATUS.NOTEXIST
                        sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    Case M2010_STATUS.DONE
                        gintStatus = Status.PutAwayCheck
                End Select
                ' Any status other than LocationScan ends this screen. For example, DONE sets
                ' PutAwayCheck and the form closes.
                If gintStatus <> Status.LocationScan Then Me.Close()
            Else
                ' On -1 the message is shown and the startup form is shown again. This form is not
                ' closed here.
                System.Windows.Forms.MessageBox.Show("Push 1        to return", "DB Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                _startupForm.Show()

            End If


        Catch Exc As Exception
            sErrLog(gAppName, "sMain", Exc.ToString)
        End Try

        Exit Sub
    End Sub

    ''' ****************************************************************************
    ''' <summary>
    '''   入力処理
    ''' </summary>
    ''' <param name="pstrInput">入力パラメータ</param>
    ''' <returns>処理結果 0:正常   -1:その他のエラー</returns>
    ''' <remarks>
    ''' </remarks>
    ''' ****************************************************************************
    Private Function fProcInput(ByVal pstrInput As String) As Integer
        ' The result starts as -1, so an exception, or a lookup that ends with -1, returns -1.
        fProcInput = -1

        Dim intLen As Integer = 0

        Dim intRecCount As Integer
        Dim strBhk As String = ""

        Dim strKey As String = ""

        Dim strLctnParam2 As String

        Dim clsExtended As BtLib.Extended

        Try

            ' OCMENUBACK is compared after RTrim, but OCSHUTDOWN must match exactly.
            If RTrim(pstrInput) = "OCMENUBACK" Then
                mint2010status = M2010_STATUS.MENUBACK
                fProcInput = 0
                Exit Function
            End If

            If pstrInput = "OCSHUTDOWN" Then
                mint2010status = M2010_STATUS.SHUTDOWN
                fProcInput = 0
                Exit Function
            End If

            '先頭が"T"で始まっているか
            If pstrInput.StartsWith("T") Then
                intLen = pstrInput.Length
                ' A code must be "T" plus exactly eight more characters. A wrong length is
                ' reported the same way as a missing "T".
                If intLen <> 9 Then
                    mint2010status = M2010_STATUS.NOTT
                    fProcInput = 0
                    Exit Function
                End If
            Else
                mint2010status = M2010_STATUS.NOTT
                fProcInput = 0
                Exit Function
            End If

            ' Characters 1 to 3 are the key, and the rest is the location. For example,
            ' "TABC12345" gives strBhk "ABC" and strLctnParam2 "12345".
            strBhk = pstrInput.Substring(1, 3)
            strLctnParam2 = RTrim(pstrInput.Substring(4))
            strKey = ""

            strKey = "@Bhk = " & strBhk

            ' fGetData returns a record count. A count above 0 copies the Bhk and CenterCode of
            ' record set RL2RL1 and the scanned location into gstrctP2000.
            intRecCount = gclsDB.fGetData("RL2RL", "RL2RLKEY00", strKey, "RL2RL1", 32767, 32767)
            If intRecCount > 0 Then
                clsExtended = gclsDB.Extended("RL2RL1")
                gstrctP2000.strBhk = RTrim(clsExtended("Bhk"))
                gstrctP2000.strCenterCode = RTrim(clsExtended("CenterCode"))
                gstrctP2000.strLctnStart = strLctnParam2
                clsExtended = Nothing
            Else
                ' -0 is 0, so this branch handles a key with no matching rows. The scan is
                ' reported as NOTEXIST with a normal result of 0.
                If intRecCount = -0 Then
                    mint2010status = M2010_STATUS.NOTEXIST
                    fProcInput = 0
                    gclsDB.fCloseRecord("RL2RL1")
                    Exit Function
                ElseIf intRecCount = -1 Then
                    ' -1 leaves the result at -1 and mint2010status unchanged, so the caller shows
                    ' the DB error.
                    gclsDB.fCloseRecord("RL2RL1")
                    Exit Function
                End If
            End If

            ' The record set is closed on the success path as well, after its fields have been
            ' copied.
            gclsDB.fCloseRecord("RL2RL1")

            ' DONE is set only after the matching row has been copied into gstrctP2000.
            mint2010status = M2010_STATUS.DONE



            fProcInput = 0


        Catch exc As Exception
            sErrLog(gAppName, "fProcInput", exc.ToString)
        End Try
    End Function

    ''' ****************************************************************************
    ''' <summary>
    '''   画面にタイトル、ユーザー名をセットする
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' ****************************************************************************
    Private Sub sDisp2010()
        ' The location field is cleared, and the title and user name come from gstrctKDHT.
        wfLocation.Text = ""
        wfTitle.Text = gstrctKDHT.strTitle
        wfName.Text = gstrctKDHT.strUserName

    End Sub


#End Region



End Class

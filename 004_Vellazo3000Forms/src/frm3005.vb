' Form that waits for an employee barcode. On first activation it subscribes to the shared scanner
' and enables it. Each scan is checked by fCheckCode and then classified by fProcInput into
' mint3005status. A known employee code is stored in gstrctKDHT and written to HTCTRL. The scan
' handler reads that status to move on (gintStatus 2), go back to the menu (4), or beep, show a
' message and keep waiting for the next scan. F2 unsubscribes and closes with 4.
Option Strict Off
Option Explicit On

Imports BTClientLib


Public Class frm3005

#Region "Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

#End Region

	Private btScanLib As BtScan2.BtScanLib
	''' <summary>
	''' Activated fires each time the form regains focus, and this flag keeps the scan handler from
	''' being attached more than once.
	''' </summary>
	Dim scanHandler As Boolean = False

	Enum M3005_STATUS
		INIT = 0
		MENUBACK = 1
		NOTJ = 2
		NOT7 = 3
		NOTEXIST = 4
		DONE = 5
	End Enum
	''' <summary>
	''' Written by Load and fProcInput and read by the scan handler right after fProcInput returns
	''' 0.
	''' </summary>
	Public mint3005status As Integer

	'定数/変数用宣言


    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer

	Private Sub frm3005_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

		'デザインの設定

        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            Call VGAtoQVGA(Me)
        End If

		Try
			'初期表示
			mint3005status = M3005_STATUS.INIT
			Call sDisp3005()

			Call sMain()


		Catch ex As Exception
			gintStatus = 4
			sErrLog(gAppName, "frm3005_Load", ex.ToString)
			Me.Close()
		End Try

	End Sub

	''' <summary>
	''' A nonzero fProcInput result only occurs after a logged exception and shows the DB error box.
	''' The form stays open with the scanner still enabled.
	''' </summary>
	Private Sub btScanLib_OnScan(ByVal result As String)

		Dim strCode As String = result
		If Not fCheckCode(strCode) Then
            Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
            Call fFnc_WrpMsg("E", G_CONST_MID_E3E05, "ND", 1)    		'「コードが正しくありません。」
			Exit Sub
		End If

		Dim lint3005Rtn As Integer

		lint3005Rtn = fProcInput(strCode)
		If lint3005Rtn = 0 Then
			Select Case mint3005status
				Case M3005_STATUS.INIT
                    ' Detaching and disabling before closing stops the shared scanner instance
                    ' from delivering later scans to this closed form.
                    RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
                    btScanLib.Disable()
					'次の3007-1へ
					gintStatus = 2
					Me.Close()

				Case M3005_STATUS.MENUBACK
					Call sFinishApp()
					gintStatus = 4
					Me.Close()

				' Invalid or unknown codes only beep and show a message. The form stays open with
				' the scanner enabled, so the user can scan again.
				Case M3005_STATUS.NOT7
					Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E3E05, "ND", 1)    		'「コードが正しくありません。」

				Case M3005_STATUS.NOTJ
					Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E3E05, "ND", 1)    		'「コードが正しくありません。」

				Case M3005_STATUS.NOTEXIST
					Call sBeepSound(BEEP_TYPE.A, BEEP_SELECTION.NG)
                    Call fFnc_WrpMsg("E", G_CONST_MID_E3E10, "ND", 1)    		'「入力された担当者は存在しません。」

				Case M3005_STATUS.DONE
					RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
					btScanLib.Disable()
					gintStatus = 2
					'次の3007-1へ
					Me.Close()

			End Select
		Else
			'エラーメッセージ表示
            MessageBox.Show("Push 1        to return", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
		End If

	End Sub

	Public Sub sMain()

	End Sub
	Private Sub sDisp3005()

		'タイトル初期値設定
        wfName.Text = ""

	End Sub

	Private Function fSqlEsc(ByVal pstrValue As String) As String

		fSqlEsc = Replace(pstrValue, "'", "''")

	End Function

	Private Function fProcInput(ByVal pstrInput As String) As Integer

		Dim sWhere As String
		' Drops the first character, for example "J123456" becomes "123456", which is the value
		' looked up as EmplCode.
		Dim emCode As String = Mid(pstrInput, 2)
        Dim strUpd(0) As String
		Dim strWhere(0) As String

		fProcInput = -1

		Try

			'メニュー戻りコードの場合は終了
			If RTrim(pstrInput) = "OCMENUBACK" Then
				mint3005status = M3005_STATUS.MENUBACK
				fProcInput = 0
				Exit Function
			End If

			' "J"始点と7文字チェック
			If pstrInput.StartsWith("J") Then
				If pstrInput.Length <> 7 Then
					mint3005status = M3005_STATUS.NOT7
					fProcInput = 0
					Exit Function
				End If
			Else
				mint3005status = M3005_STATUS.NOTJ
				fProcInput = 0
				Exit Function
			End If

			'''' マスタ検索(入力された社員番号が、社員マスタに登録されているか)
			'社員マスタ検索（存在チェック）
			sWhere = ""
			sWhere = "EmplCode = '" + fSqlEsc(emCode) + "'"
            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " + sWhere)

            Dim row As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ' A query result either has rows or is empty, so every path that returns 0 sets a
            ' status other than INIT.
            If tmpStr.Count > 0 Then

                row = tmpStr.Item(0)
                'キー値のチェック用Dim
                Dim str As String = Nothing

                'テーブル検索
                If (row.TryGetValue("EmplCode", str)) Then
                    ' The user number and name are taken from the table row, not from the scan,
                    ' and unlike frm3000 they are not trimmed.
                    gstrctKDHT.strUserNo = str
                End If
                If (row.TryGetValue("EmplName", str)) Then
                    gstrctKDHT.strUserName = str
                End If

                strUpd(0) = "HTNumber"

                strWhere(0) = gstrctKDHT.strHdNo
                ' Records the employee against this handheld's HTCTRL row, which is keyed by the
                ' handheld number set in frm3000.
                affected_rows = dbClient.Execute("UPDATE HTCTRL SET EmplCode='" + fSqlEsc(gstrctKDHT.strUserNo) + "' WHERE " + strUpd(0) + "='" + fSqlEsc(strWhere(0)) + "'")

				fProcInput = 0
				mint3005status = M3005_STATUS.DONE

			ElseIf tmpStr.Count = 0 Then

				'存在しない場合はその旨通知してOCRに戻る
				mint3005status = M3005_STATUS.NOTEXIST
				fProcInput = 0
				Exit Function

			End If

			fProcInput = 0
		Catch ex As Exception
			sErrLog(gAppName, "fProcInput", ex.ToString)
		End Try


	End Function

	''' <summary>
	''' getInstance returns the shared scanner. The handler is attached and the scanner enabled only
	''' on the first activation.
	''' </summary>
	Private Sub frm3005_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If scanHandler = False Then
            btScanLib = BtScan2.BtScanLib.getInstance
            AddHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
            scanHandler = True

            btScanLib.Debug = False
            btScanLib.Enable()
        End If
	End Sub

	Private Sub frm3005_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown


		Dim lstrKey As String = e.KeyCode.ToString


		Select Case lstrKey

			Case "F1"

			Case "F2"
				' Same cleanup as a successful scan, so the scanner no longer calls into this form
				' once it closes.
				RemoveHandler btScanLib.OnScan, AddressOf btScanLib_OnScan
				btScanLib.Disable()
				gintStatus = 4
				Me.Close()

			Case Else

		End Select

	End Sub

End Class

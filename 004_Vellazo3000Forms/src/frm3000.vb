' Startup form that does all of its work in Load. It reads the handheld number from the command
' line, then reads or creates that handheld's HTCTRL row to fix the country. It then looks up the
' program title in HTTITLE, records the program in HTCTRL, and fetches the user's name from
' PICSUSER. Each lookup returns 0 on success, -1 on an exception and -2 where a required row is
' missing. The outcome reaches the caller through gintStatus (1 to go on, 4 on error) before the
' form closes itself. The functions share results through gstrctKDHT, and tmpStr holds the rows
' from the most recent query.
Option Explicit On
Imports BTClientLib

Public Class frm3000

#Region "Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

#End Region

	' ===============================================================
	' #INIT-TERM-DEV prototypes
	' ===============================================================
	Structure MWA_STARTUP
		''' <summary>
		''' Each field is marshalled as an inline fixed-size character buffer of 17, 17 and 4097
		''' characters, including the terminating null.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=17)> Public term_dev As String	   ' ornet.init-term-dev
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=17)> Public proc_dev As String     ' ornet.init-proc-dev
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=4097)> Public proc_path As String ' executable name
	End Structure

	'定数/変数用宣言

	Private tmpStr As List(Of Dictionary(Of String, String))
	''' <summary>
	''' Holds the row count returned by the most recent dbClient.Execute call.
	''' </summary>
	Private affected_rows As Integer

	''' <summary>
	''' The order matters: fGetTitle needs the country set by fGetCountry, and fGetEmplName needs
	''' the user number that fGetCountry stores.
	''' </summary>
	Private Sub frm3000_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

		Dim lintRtn As Integer

		'デザインの設定
		If Screen.PrimaryScreen.Bounds.Width = 240 Then
            ' The layout is adjusted only when the primary screen is exactly 240 pixels wide.
            VGAtoQVGA(Me)
		End If

		' A nonzero fGetCountry result means an exception was logged. The user gets a DB error
		' box, gintStatus becomes 4 and the form closes.
		Try
			'対象国の取得
			lintRtn = fGetCountry()

			'-1:該当0件
			If lintRtn <> 0 Then
				'エラーメッセージ表示
                MessageBox.Show("Push 1        to return", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

				'-- 20110908 メニュー戻り不備対応 CHG START -------------------------------------------------
				gintStatus = 4
				'-- 20110908 メニュー戻り不備対応 CHG E N D ------------------------------------------------

				'フォームを閉じる
				Me.Close()

				'プロシージャを抜ける
				Exit Sub

			End If

			'タイトル部の取得・表示
			lintRtn = fGetTitle()
			'-2:該当0件
			If lintRtn = -2 Then
                ' A missing title only shows this message. Unlike the other failures, gintStatus
                ' is not set and the form is not closed.
                Call fFnc_WrpMsg("E", G_CONST_MID_E3E03, "ND", 1)    	'「アプリケーション名称が見つかりません。
				Exit Sub

				'-1:該当0件
			ElseIf lintRtn <> 0 Then
				'エラーメッセージ表示
                MessageBox.Show("Push 1        to return", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

				'-- 20110908 メニュー戻り不備対応 CHG START -------------------------------------------------
				gintStatus = 4
				'-- 20110908 メニュー戻り不備対応 CHG E N D ------------------------------------------------

				'フォームを閉じる
				Me.Close()

				'プロシージャを抜ける
				Exit Sub
			End If

			'ユーザ氏名の取得
			If gstrctKDHT.strUserNo Is Nothing = False Then
				' strUserNo is only filled by fGetCountry when the stored country is not "000".
				' Otherwise it keeps whatever value it had before.
				lintRtn = fGetEmplName(gstrctKDHT.strUserNo)
				' Both 0 (name found) and -2 (no PICSUSER row) continue with gintStatus 1. Only
				' -1, an exception, stops with 4.
				If lintRtn = 0 Then
					'次のフォーム
					gintStatus = 1
					Me.Close()
				ElseIf lintRtn = -1 Then
					'エラーメッセージ表示
                    MessageBox.Show("Push 1        to return", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

					'-- 20110908 メニュー戻り不備対応 CHG START -------------------------------------------------
					gintStatus = 4
					'-- 20110908 メニュー戻り不備対応 CHG E N D ------------------------------------------------

					'forms close
					Me.Close()

					'プロシージャを抜ける
					Exit Sub
				ElseIf lintRtn = -2 Then

					'次のフォーム
					gintStatus = 1
					Me.Close()

				End If
			Else
				'次のフォーム
				gintStatus = 1
				Me.Close()
			End If

		Catch ex As Exception

			' Any exception thrown in Load, including from the message calls, ends with gintStatus
			' 4 after logging.
			gintStatus = 4
			sErrLog(gAppName, "frm3000_Load", ex.ToString)
			Me.Close()

		End Try

	End Sub

	Public Sub sMain()


	End Sub

	''' <summary>
	''' Doubles every single quote so a value can sit inside a quoted SQL literal, for example
	''' O'Neil becomes O''Neil.
	''' </summary>
	Private Function fSqlEsc(ByVal pstrValue As String) As String

		fSqlEsc = Replace(pstrValue, "'", "''")

	End Function

	''' <summary>
	''' Returns 0 or -1. With a stored nonzero country it returns at once and writes nothing. A
	''' "000" country is rewritten to "001", and a missing row is inserted with "001".
	''' </summary>
	Private Function fGetCountry() As Integer

		Dim strMode As String
		Dim lstr3000 As MWA_STARTUP
		Dim lintRtn As Integer
		Dim sqlStr As String
		Dim strHead() As String = New String(0) {}
		Dim strHead2() As String = New String(0) {}
		Dim strUserId As String

        ' Stays -1 when an exception is caught, because only the success paths overwrite it.
        fGetCountry = -1

        Try

			' The first space-separated word of the trimmed command line is taken as the handheld
			' number and keys every HTCTRL read and write.
			gstrctKDHT.strHdNo = Split(Command().Trim())(0)

			'KEYNONE
			Dim sWhere As String = ""
			sWhere = "HTNumber = '" + fSqlEsc(gstrctKDHT.strHdNo) + "'"
            tmpStr = dbClient.Query("SELECT * FROM HTCTRL WHERE " + sWhere)

            Dim row As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim strCountry As String = ""
            Dim strEmCode As String = ""
            Dim strSectionID As String = ""
            Dim strSection As String = ""
            Dim strCstmid As String = ""
            Dim strCstmCode As String = ""
            Dim strPackType As String = ""
            Dim strS6030 As String = ""
            Dim strSearchKey As String = ""

            ' Only the first returned row is used, even if several rows match.
            If tmpStr.Count > 0 Then
                row = tmpStr.Item(0)
                'キー値のチェック用Dim
                Dim str As String = Nothing
                'テーブル検索
                If (row.TryGetValue("Country", str)) Then
                    strCountry = RTrim(str)
                    System.Console.WriteLine("RESULT: {0}", str)
                End If
                If (row.TryGetValue("EmplCode", str)) Then
                    strEmCode = RTrim(str)
                    System.Console.WriteLine("RESULT: {0}", str)
                End If
                If (row.TryGetValue("SectionID", str)) Then
                    strSectionID = RTrim(str)
                    System.Console.WriteLine("RESULT: {0}", str)
                End If
                If (row.TryGetValue("Section", str)) Then
                    strSection = RTrim(str)
                    System.Console.WriteLine("RESULT: {0}", str)
                End If
                If (row.TryGetValue("Cstmid", str)) Then
                    strCstmid = RTrim(str)
                    System.Console.WriteLine("RESULT: {0}", str)
                End If
                If (row.TryGetValue("CstmCode", str)) Then
                    strCstmCode = RTrim(str)
                    System.Console.WriteLine("RESULT: {0}", str)
                End If
                If (row.TryGetValue("PackType", str)) Then
                    strPackType = RTrim(str)
                    System.Console.WriteLine("RESULT: {0}", str)
                End If
                If (row.TryGetValue("S6030", str)) Then
                    strS6030 = RTrim(str)
                    System.Console.WriteLine("RESULT: {0}", str)
                End If
                If (row.TryGetValue("SearchKey", str)) Then
                    strSearchKey = RTrim(str)
                    System.Console.WriteLine("RESULT: {0}", str)
                End If

				sqlStr = fstrZeroput(3, strCountry)
                strUserId = strEmCode

                gstrctKDHT.strSectionID = strSectionID
                gstrctKDHT.strSection = strSection
                gstrctKDHT.strCstmid = strCstmid
                gstrctKDHT.strCstmCode = strCstmCode
                gstrctKDHT.strPackType = strPackType
                ' Any padded country other than "000" is accepted as is together with the stored
                ' employee code. "000" goes on to the update branch.
                If sqlStr = "000" = False Then
                    gstrctKDHT.strCountry = sqlStr
                    gstrctKDHT.strUserNo = strUserId
                    fGetCountry = 0
                    Exit Function
                ElseIf sqlStr = "000" Then
                    sqlStr = "001"
                    strMode = "0"
                End If

            Else
                'char取得(管理項目)
                sqlStr = "001"
                ' No HTCTRL row exists for this handheld, so one is inserted with only HTNumber
                ' and Country.
                strMode = "1"
            End If

            ' Both fall-through paths use country "001". strUserNo is not assigned on these paths.
            gstrctKDHT.strCountry = "001"

            ' strMode is "0" when the stored country was "000" and "1" when no row exists. The
            ' early return covers every other case.
            Select Case strMode

                '更新
                Case "0"
                    strHead(0) = "HTNumber"
                    strHead2(0) = gstrctKDHT.strHdNo
                    sWhere = ""
                    sWhere = strHead(0) + " = '" + fSqlEsc(strHead2(0)) + "'"
                    sqlStr = "UPDATE HTCTRL SET " _
                    + "Country='" + fSqlEsc(gstrctKDHT.strCountry) + "' " _
                    + "WHERE " + sWhere

                    affected_rows = dbClient.Execute(sqlStr)

                '追加
                Case "1"

                    sqlStr = "INSERT INTO HTCTRL (" _
                    + "HTNumber," _
                    + "Country" _
                    + ") VALUES (" _
                    + "'" + fSqlEsc(gstrctKDHT.strHdNo) + "'," _
                    + "'" + fSqlEsc(gstrctKDHT.strCountry) + "'" _
                    + ")"

                    affected_rows = dbClient.Execute(sqlStr)

            End Select

            fGetCountry = 0

		Catch ex As Exception

			sErrLog(gAppName, "fGetCountry", ex.ToString)

		End Try

	End Function

	''' <summary>
	''' Returns 0 after storing the title in gstrctKDHT.strTitle and recording strPrgID as ExeName
	''' in this handheld's HTCTRL row. Returns -2 when HTTITLE has no row for the country and
	''' program pair, and -1 on an exception.
	''' </summary>
	Private Function fGetTitle() As Integer

		Dim sqlStr As String
		Dim lintRtn As Integer
		Dim strHead() As String = New String(0) {}
		Dim strHead2() As String = New String(0) {}

        fGetTitle = -1

        Try
			'キーNoUSER
			Dim sWhere As String = ""
			sWhere = "Country = '" + fSqlEsc(gstrctKDHT.strCountry) + "'"
			sWhere = sWhere + " and PrgID = '" + fSqlEsc(gstrctKDHT.strPrgID) + "'"
            tmpStr = dbClient.Query("SELECT * FROM HTTITLE WHERE " + sWhere)

            Dim row As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim strTitle As String = ""
            If tmpStr.Count > 0 Then

                row = tmpStr.Item(0)
                'キー値のチェック用Dim
                Dim str As String = Nothing

                'テーブル検索
                If (row.TryGetValue("Title", str)) Then
                    strTitle = RTrim(str)
                End If

                gstrctKDHT.strTitle = strTitle
            Else
                ' Leaving here skips the ExeName update, so HTCTRL is only changed once a title
                ' has been found.
                fGetTitle = -2
                Exit Function
            End If

            strhead(0) = "HTNumber"
            strhead2(0) = gstrctKDHT.strHdNo
            sWhere = ""
            sWhere = strHead(0) + " = '" + fSqlEsc(strHead2(0)) + "'"
            sqlStr = "UPDATE HTCTRL SET " _
            + "ExeName='" + fSqlEsc(gstrctKDHT.strPrgID) + "' " _
            + "WHERE " + sWhere

            affected_rows = dbClient.Execute(sqlStr)

            fGetTitle = 0

		Catch ex As Exception

			sErrLog(gAppName, "fGetTitle", ex.ToString)

		End Try

	End Function

	''' <summary>
	''' Returns 0 after storing the employee's right-trimmed name, -2 when PICSUSER has no such
	''' EmplCode (strUserName is left unchanged), and -1 on an exception.
	''' </summary>
	Private Function fGetEmplName(ByVal pstrUserNo As String) As Integer

		Dim sqlStr As String
		Dim lintRtn As Integer

        fGetEmplName = -1

        Try

			'キーNoUSER
			Dim sWhere As String = ""
			sWhere = "EmplCode = '" + fSqlEsc(pstrUserNo) + "'"
            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " + sWhere)

            Dim row As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim strName As String = ""
            If tmpStr.Count > 0 Then

                row = tmpStr.Item(0)
                'キー値のチェック用Dim
                Dim str As String = Nothing

                'テーブル検索
                If (row.TryGetValue("EmplName", str)) Then
                    strName = RTrim(str)
                End If
                gstrctKDHT.strUserName = strName

            Else
                fGetEmplName = -2
                Exit Function
            End If

            fGetEmplName = 0

		Catch ex As Exception
			sErrLog(gAppName, "fGetEmplName", ex.ToString)
		End Try

	End Function

	''' <summary>
	''' Keys.Return and Keys.Enter share the same value, so ToString may yield either name, which is
	''' why both are listed. F2 leaves with gintStatus 4, and F1 and other keys do nothing.
	''' </summary>
	Private Sub frm3000_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

		Dim lstrKey As String = e.KeyCode.ToString

		Select Case lstrKey

			Case "Return", "Enter"
				gintStatus = 1
				Me.Close()

			Case "F1"

			Case "F2"

				gintStatus = 4

				Me.Close()

			Case Else

		End Select

	End Sub


End Class

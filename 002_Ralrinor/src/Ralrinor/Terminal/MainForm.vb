' Startup form that identifies the handheld terminal and its user from the database before the
' menu flow continues. On load it reads Setting.ini, then calls fGetCountry, fGetTitle and
' fGetEmplName in that order. Each later step reads values an earlier one stored in the shared
' gstrctKDHT structure: the terminal number and country, then the user number. Every outcome ends
' by setting gintStatus and closing the form, so the caller reads gintStatus to decide what comes
' next. Queries go through dbClient, whose rows come back as lists of column-name dictionaries
' kept in tmpStr.
Option Explicit On 

Imports System.IO

Imports BTClientLib

Namespace Ralrinor.Terminal
Public Class MainForm


    ''' <summary>
    ''' Result rows of the most recent dbClient.Query. Each query method overwrites it, so it only
    ''' reflects the query that just ran.
    ''' </summary>
    Private tmpStr As List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Row count returned by the most recent dbClient.Execute.
    ''' </summary>
    Private affected_rows As Integer


	''' <summary>
	''' Runs the startup sequence. A nonzero result from the country or title lookup shows a DB
	''' error box, or the fFnc_WrpMsg message when the title is missing, sets gintStatus to 5 and
	''' closes. The user lookup outcomes other than -1 end with gintStatus 1.
	''' </summary>
	Private Sub frm4000_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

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
		

		' On a 240-pixel-wide screen the form is passed to resolution.VGAtoQVGA before any other
		' work.
		If Screen.PrimaryScreen.Bounds.Width = 240 Then
			resolution.VGAtoQVGA(Me)
		End If

		Dim strEmplName As String
        strEmplName = ""

		Dim intRtn As Integer
		intRtn = 0

		Try
			' Read Setting file

			strfilename = "Setting.ini" 'file name
			strfilePath = fgetAppPath()
			strPath = Path.Combine(strfilePath, strfilename)

			' The defaults hold if Setting.ini is absent or has fewer fields. intIndex counts the
			' comma-separated fields so each position maps to one setting.
			intIndex = 0
			tmpIP = "192.168.1.1"
			tmpPort = 11433
            tmpDB = "DEMODATA"


            'Open server IP setting ini file
            If File.Exists(strPath) = True Then

				sr = New StreamReader(strPath)
				content = sr.ReadToEnd
				sr.Close()
				' Fields are positional: the first is the server, the second the port and the
				' third the database name. Any further fields are skipped.
				arContent = content.Split(",")

                For Each ar In arContent
                    If intIndex = 0 Then
                        tmpIP = ar
                    ElseIf intIndex = 1 Then
                        ' A non-numeric port field leaves 11433 in place. A numeric value beyond
                        ' the Int32 range still makes Convert.ToInt32 throw, which lands in the
                        ' Catch and closes with gintStatus 5.
                        If IsNumeric(ar) = True Then
                            tmpport = Convert.ToInt32(ar)
                        End If
                    ElseIf intIndex = 2 Then
                        tmpDB = ar
                    End If

                        intIndex += 1
					Next
				End If


            'Get Country
            intRtn = fGetCountry()

			' fGetCountry has to succeed first because it fills strHdNo, strCountry and possibly
			' strUserNo, which fGetTitle and fGetEmplName then use.
			If intRtn <> 0 Then
				MessageBox.Show("Push 1        to return", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
				gintStatus = 5
				Me.Close()
				Exit Sub
			End If

			'Get Title
			intRtn = fGetTitle()
			' -2 means no HTTITLE row exists for this country and program, and it is reported
			' apart from a general -1 failure.
			If intRtn = -2 Then
				fFnc_WrpMsg("E", G_CONST_MID_E4E03, "ND", 1)
				gintStatus = 5
				Me.Close()
				Exit Sub
			End If
			If intRtn <> 0 Then
				MessageBox.Show("Push 1        to return", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
				gintStatus = 5
				Me.Close()
				Exit Sub
			End If

			'Get EmplName

			
			'Loading Picsuser latest
			If gstrctKDHT.strUserNo Is Nothing = False Then

				' strUserNo is set only when fGetCountry found an HTCTRL row with a country other
				' than "000". Otherwise it keeps its earlier value, and Nothing skips this lookup
				' and closes with gintStatus 1.
				intRtn = fGetEmplName(gstrctKDHT.strUserNo)

				' A found user (0) and an unknown user (-2) both close with gintStatus 1. Only -1
				' is treated as a database error.
				If intRtn = 0 Then
					gintStatus = 1
					Me.Close()
					Exit Sub
				End If
			
				If intRtn = -1 Then
					MessageBox.Show("Push 1        to return", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
					gintStatus = 5
					Me.Close()
					Exit Sub
				End If

				If intRtn = -2 Then
					gintStatus = 1
					Me.Close()
					Exit Sub
				End If
			Else
				gintStatus = 1
				Me.Close()
			End If

			Exit Sub
		Catch ex As Exception
			' Any unexpected exception is logged under the handler's name and handled like a
			' database failure.
			gintStatus = 5

			sErrLog(gAppName, "frm4000_Load", ex.ToString)
			Me.Close()
			Exit Sub
		Finally
		End Try
	End Sub

	
	Public Sub sMain()
	End Sub

	''' <summary>
	''' Looks up the user in PICSUSER by employee code. It returns 0 when a row exists and stores
	''' EmplName in strUserName if that column is present, -2 when no row matches, and -1 if the
	''' query throws.
	''' </summary>
	Private Function fGetEmplName(ByVal pstrUserNo As String) As Integer

		Dim intRtn As Integer
        intRtn = 0
		Dim strEmplName As String
        strEmplName = ""
		Dim intCnt As Integer
		intCnt = 0


		fGetEmplName = -1

		Try
			Dim strWhere As String
			strWhere = ""
			' Single quotes in the code are doubled so the value stays inside the SQL string
			' literal, e.g. AB'1 becomes 'AB''1'.
			strWhere = "EmplCode = '" & Replace(pstrUserNo, "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM PICSUSER WHERE " & strWhere)
            Dim list As New Dictionary(Of String, String)
            If tmpStr.Count > 0 Then
                ' Only the first row is used when several match.
                list = tmpStr(0)
                Dim tmpval As String = Nothing
                If list.TryGetValue("EmplName", tmpval) Then
                    gstrctKDHT.strUserName = tmpval
                    Console.WriteLine("RESULT: {0}", tmpval)
                End If

            ElseIf tmpStr.Count = 0 Then
                Return -2
            Else
                Exit Function
            End If

            fGetEmplName = 0

			Exit Function
        Catch ex As Exception
            sErrLog(gAppName, "fGetEmplName", ex.ToString)
        Finally

		End Try
	End Function

	''' <summary>
	''' Reads the screen title from HTTITLE for the current country and program ID, then records the
	''' program ID as ExeName on this terminal's HTCTRL row. It returns 0 on success, -2 when no
	''' title row exists, and -1 if either statement throws.
	''' </summary>
	Private Function fGetTitle() As Integer

		Dim strWhere As String
        strWhere = ""
		Dim strCntCode As String
		strCntCode = ""
		Dim intCnt As Integer
		intCnt = 0
		Dim strWhereFELDID() As String
		Dim strWhereVALUE() As String
		ReDim strWhereFELDID(0)
		ReDim strWhereVALUE(0)

		fGetTitle = -1

		Try

			strWhere = ""

			' The closing quote of the country literal comes from the next line, giving a
			' condition such as Country = '001' and PrgID = 'X'.
			strWhere = "Country = '" & Replace(gstrctKDHT.strCountry, "'", "''")
			strWhere = strWhere & "' and PrgID = '" & Replace(gstrctKDHT.strPrgID, "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM HTTITLE WHERE " & strWhere)
            Dim list As New Dictionary(Of String, String)
            If tmpStr.Count > 0 Then
                list = tmpStr(0)
                Dim tmpval As String = Nothing
                If list.TryGetValue("Title", tmpval) Then
                    gstrctKDHT.strTitle = tmpval
                    Console.WriteLine("RESULT: {0}", tmpval)
                End If

            ElseIf tmpStr.Count = 0 Then
                Return -2
            Else
                Exit Function
            End If


            'Program name update
			strWhereFELDID(0) = "HTNumber"
			strWhereVALUE(0) = gstrctKDHT.strHdNo
            ' This update runs only after a title was found. It is keyed by the terminal number
            ' that fGetCountry took from the command line.
            affected_rows = dbClient.Execute("UPDATE HTCTRL SET ExeName='" & Replace(gstrctKDHT.strPrgID, "'", "''") & "' WHERE " & strWhereFELDID(0) & "='" & Replace(strWhereVALUE(0), "'", "''") & "'")

            fGetTitle = 0


        Catch ex As Exception
            sErrLog(gAppName, "fGetTitle", ex.ToString)

        Finally

		End Try

	End Function

	''' <summary>
	''' Identifies the terminal from the command line and loads its HTCTRL settings into gstrctKDHT.
	''' A row whose country resolves to "000" is rewritten to country "001", and a missing row is
	''' inserted with country "001"; both paths return 0. The function returns -1 on an exception.
	''' </summary>
	Private Function fGetCountry() As Integer

		Dim strWhere As String
        strWhere = ""
		Dim stSts As MWA_STARTUP
		Dim strCntCode As String
        strCntCode = ""
        Dim strUserNo As String
        strUserNo = ""
        Dim strInsert As String
        strInsert = ""
		Dim intCnt As Integer
		intCnt = 0
		Dim strWhereFELDID() As String
		Dim strWhereVALUE() As String
		ReDim strWhereFELDID(0)
		ReDim strWhereVALUE(0)

		fGetCountry = -1

		Try


			' The trimmed command-line text is used as the terminal number for every HTCTRL
			' statement in this form.
			gstrctKDHT.strHdNo = Command().Trim()

			'HTCTRL Find
			strWhere = ""
			strWhere = "HTNumber = '" & Replace(gstrctKDHT.strHdNo, "'", "''") & "'"

            tmpStr = dbClient.Query("SELECT * FROM HTCTRL WHERE " & strWhere)
            Dim list As New Dictionary(Of String, String)
            If tmpStr.Count > 0 Then
                list = tmpStr(0)
                Dim tmpval As String = Nothing
                If list.TryGetValue("Country", tmpval) Then
                    Console.WriteLine("RESULT: {0}", tmpval)
                    ' The country passes through fstrZeroput(3, ...), and the result is compared
                    ' with "000" below.
                    strCntCode = fstrZeroput(3, tmpval)
                End If

                ' A column missing from the row leaves the matching variable or gstrctKDHT field
                ' unchanged.
                If list.TryGetValue("EmplCode", tmpval) Then
                    Console.WriteLine("RESULT: {0}", tmpval)
                    strUserNo = tmpval
                End If

                If list.TryGetValue("SectionID", tmpval) Then
                    Console.WriteLine("RESULT: {0}", tmpval)
                    gstrctKDHT.strSectionID = tmpval
                End If

                If list.TryGetValue("Section", tmpval) Then
                    Console.WriteLine("RESULT: {0}", tmpval)
                    gstrctKDHT.strSection = tmpval
                End If

                If list.TryGetValue("Cstmid", tmpval) Then
                    Console.WriteLine("RESULT: {0}", tmpval)
                    gstrctKDHT.strCstmid = tmpval
                End If

                If list.TryGetValue("CstmCode", tmpval) Then
                    Console.WriteLine("RESULT: {0}", tmpval)
                    gstrctKDHT.strCstmCode = tmpval
                End If

                If list.TryGetValue("PackType", tmpval) Then
                    Console.WriteLine("RESULT: {0}", tmpval)
                    gstrctKDHT.strPackType = tmpval
                End If


                ' A country other than "000" is accepted as it is. This includes an empty string
                ' when the Country column is missing. Only this path stores strUserNo.
                If strCntCode <> "000" Then
                    gstrctKDHT.strCountry = strCntCode
                    gstrctKDHT.strUserNo = strUserNo
                    Return 0
                ElseIf strCntCode = "000" Then
                    ' strInsert chooses the write below: "0" updates the existing row and "1"
                    ' inserts a new one.
                    strCntCode = "001"
                    strInsert = "0"
                End If

            ElseIf tmpStr.Count = 0 Then
                strCntCode = "001"
                strInsert = "1"
            Else
                Exit Function
            End If

            ' Both fallback paths end with country "001", which fGetTitle then uses in its lookup.
            gstrctKDHT.strCountry = "001"

            Select Case strInsert

                Case "0"
                    'HTCTRL Update
                    strWhereFELDID(0) = "HTNumber"
                    strWhereVALUE(0) = gstrctKDHT.strHdNo
                    affected_rows = dbClient.Execute("UPDATE HTCTRL SET Country='" & Replace(gstrctKDHT.strCountry, "'", "''") & "' WHERE " & strWhereFELDID(0) & "='" & Replace(strWhereVALUE(0), "'", "''") & "'")

                Case "1"
                    'HTCTRL Insert
                    affected_rows = dbClient.Execute("INSERT INTO HTCTRL (HTNumber, Country) VALUES ('" & Replace(gstrctKDHT.strHdNo, "'", "''") & "','" & Replace(gstrctKDHT.strCountry, "'", "''") & "')")

            End Select

            fGetCountry = 0

            Exit Function
        Catch ex As Exception
            sErrLog(gAppName, "fGetCountry", ex.ToString)
            ' The form is closed here as well, and the caller still receives -1 and runs its own
            ' error handling.
            Me.Close()
            Exit Function
        Finally

		End Try

	End Function

	''' <summary>
	''' Enter or Return closes with gintStatus 1 and F2 closes with gintStatus 5. F1 and other keys
	''' do nothing.
	''' </summary>
	Private Sub frm4000_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

		Dim strKey As String
		strKey = e.KeyCode.ToString

		Select Case strKey
			Case "Return", "Enter"
				gintStatus = 1
				Me.Close()
			Case "F1"
			Case "F2"
				gintStatus = 5
				Me.Close()
			Case Else
		End Select

	End Sub

End Class
End Namespace

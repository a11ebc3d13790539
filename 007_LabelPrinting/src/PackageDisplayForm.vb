''' <summary>
''' Fills up to three rows with the part number, CL, Z and pack quantity of the packages not yet
''' scanned, plus the worker name, when the form loads, then acts on key presses. Enter runs a pack
''' search and a delivery check, then either closes the form with a status code in the shared
''' gintStatus or stays open after a message. F1 closes the form with status 2. Any error while
''' loading is logged, sets the end status and closes the form.
''' </summary>
Public Class PackageDisplayForm

    'Variable For DB
    Dim tmpStr As List(Of Dictionary(Of String, String))
    Dim affected_rows As Integer
    Public tmpStr_PKCP1 As List(Of Dictionary(Of String, String))

    Public mint5015status As Integer
    Enum M5015_STATUS
        INIT
        MENUBACK
        NotCd
        DONE
    End Enum


    Private Sub frm5015_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'If Resolution is QVGA then resize form to QVGA
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        ' Any exception here, including a non-numeric pack quantity in sDisp5015, is logged and
        ' ends the form with G_STATUS_END.
        Try
            '画面表示&入力待ち
            mint5015status = M5015_STATUS.INIT
            Call sDisp5015()
            Call sMain()

        Catch exp As Exception
            gintStatus = G_STATUS_END
            Call sErrLog(gAppName, "frm5015_Load", exp.ToString)
            Me.Close()
        End Try
    End Sub 'frm5015_Load

    Private Sub sDisp5015()
        Call sClrAll()
        ' Rows are filled from the remaining count. For example, 5 packages with 3 scanned leaves
        ' 2, so rows 1 and 2 come from entries 0 and 1 and row 3 keeps the blanks from sClrAll.
        If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned > 0 Then
            With gastrctPPDispPart(0)
                wfPart1.Text = .strPartNoDisp
                wfCL1.Text = .strCL
                wfZnc1.Text = .strZ
                ' Round-tripping through CInt drops leading zeros, so "0012" shows as "12".
                wfQty1.Text = CStr(CInt(.strPackQty))
            End With
        End If
        If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned > 1 Then
            With gastrctPPDispPart(1)
                wfPart2.Text = .strPartNoDisp
                wfCL2.Text = .strCL
                wfZnc2.Text = .strZ
                wfQty2.Text = CStr(CInt(.strPackQty))
            End With
        End If
        If gstrctPPDisp.intNumOfPkg - gstrctPPDisp.intNumOfScanned > 2 Then
            With gastrctPPDispPart(2)
                wfPart3.Text = .strPartNoDisp
                wfCL3.Text = .strCL
                wfZnc3.Text = .strZ
                wfQty3.Text = CStr(CInt(.strPackQty))
            End With
        End If

        'Worker name
        wfName.Text = gstrctKDHT.strUserName
    End Sub 'sDisp5015


    Sub sMain()
    End Sub 'sMain

    ''' <summary>
    ''' Returns 0 when the input was handled and -1 if an exception was logged. "OCMENUBACK" sets
    ''' the MENUBACK status, and any other input sets NotCd.
    ''' </summary>
    Private Function fProcInput(ByVal pstrInput As String) As Integer

        fProcInput = -1
        Try

            '１）入力チェック
            If pstrInput = "OCMENUBACK" Then '１）－１　"menuback"の場合、 
                mint5015status = M5015_STATUS.MENUBACK            '--> Go Back to Menu
                fProcInput = 0
                Exit Function
            End If

            '数量入力に行きます。
            mint5015status = M5015_STATUS.NotCd

            fProcInput = 0 'Normal end

        Catch exp As Exception
            Call sErrLog(gAppName, "fProcInput", exp.ToString)
        End Try
    End Function 'fProcInput

    Private Sub sClrAll()
        'Part 1data clearing
        wfPart1.Text = " "
        wfCL1.Text = " "
        wfZnc1.Text = " "
        wfQty1.Text = " "
        'Part 2 data clearing
        wfPart2.Text = " "
        wfCL2.Text = " "
        wfZnc2.Text = " "
        wfQty2.Text = " "
        'Part 3 data clearing
        wfPart3.Text = " " : wfCL3.Text = " " : wfZnc3.Text = " " : wfQty3.Text = " "
    End Sub


    Private Sub frm5015_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim intCheck As Integer
        ' Keys are matched by their enum name, so Enter arrives as "Return" and function keys as
        ' "F1" and "F2".
        Select Case e.KeyCode.ToString()

            Case Keys.Return.ToString()
                gstrctCALNOREX.intIndex = 0
                ' A search result of -1 shows the DB error and leaves the form open with the index
                ' still at 0.
                If fSearchPackCP(2) = -1 Then      'Get the data from DB 
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                ' A result of 0 closes with status 4, and 1 goes on to the delivery search. Any
                ' other value shows the error, steps the index back by one and stays open.
                Select Case fCheckDelivery(1)
                    Case 0
                        gintStatus = 4
                        Me.Close()
                        Exit Sub
                    Case 1
                        intCheck = fSearchPackCP4Delv("", 0, 0)
                        Select Case intCheck
                            Case 0
                                gintStatus = 5
                                Me.Close()
                                Exit Sub
                            ' -2 closes with status 18 even when clearing fails; that failure only
                            ' adds a message. A -1 or any unlisted result leaves the form open
                            ' without a message.
                            Case -2
                                gintStatus = 18
                                intCheck = fClearSKey()
                                If intCheck <> 0 Then
                                    'DBのエラー表示をしてメニュー画面へ
                                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                End If
                                Me.Close()
                                Exit Sub
                            Case -1
                                Exit Sub
                        End Select
                    Case Else
                        MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        gstrctCALNOREX.intIndex -= 1
                        Exit Sub

                End Select

            Case "F1"
                gintStatus = 2
                Me.Close()
                Exit Sub

            ' F2 is caught but changes nothing.
            Case "F2"

                Exit Sub


        End Select

    End Sub
  
End Class

' Runs a label print as soon as the form loads. It shows a print count of 1 and the user name,
' then writes label data to a .DAT file in an FTP folder under the application path. After that it
' calls fClearSKey, sets gintStatus to 4 and closes after two seconds. Any exception, or F2, sets
' gintStatus to 16 and closes the form, and exceptions are also logged. The layout is rescaled
' first when the primary screen is 240 pixels wide.
Imports LabelPrinting.modConstCALNOREX
Imports LabelPrinting.modPublicCALNOREX
Imports SmartDeviceProject1.resolution

Public Class LabelPrintForm
    '       ***** Private変数 *****

    Private tmpStr As List(Of Dictionary(Of String, String))
    Private affected_rows As Integer


    '=====================================================           
    Public mint7050status As Integer           'ステータスフラグ     
    Private Sub frm7050_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode.ToString
            Case "Return"
                Exit Select

            Case "F1"
                Exit Select

            ' F2 sets gintStatus to 16, the same value the error paths use, and closes.
            Case "F2"
                gintStatus = 16
                Me.Close()

            Case Else
                Exit Select
        End Select
    End Sub

    Private Sub frm7050_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240) Then
            VGAtoQVGA(Me)
        End If

        Try

            mint7050status = M7050_STATUS.INIT             'ステータスフラグに0をセット

            sDisp7050()

            sMain()

        Catch ex As Exception
            gintStatus = 16
            sErrLog(gAppName, "frm7050_Load", ex.ToString)
            Me.Close()

        End Try

    End Sub

    Private Sub sDisp7050()
        wfPrtCnt.Text = "1"
        wfName.Text = gstrctKDHT.strUserName
    End Sub

    Sub sMain()
        Try
            Dim rtn As Integer

            rtn = fDoPrint()

            ' Only a zero result from fDoPrint closes the form; otherwise it stays open with no
            ' message.
            If rtn = 0 Then
                rtn = fClearSKey()
                ' A failure of fClearSKey only shows a warning; status 4 and closing still follow.
                If rtn <> 0 Then
                    MessageBox.Show("    Push 1", "DB Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
                gintStatus = 4
                System.Threading.Thread.Sleep(2000)
                Me.Close()
            End If

        Catch ex As Exception
            ' Errors set status 16 and close the form.
            gintStatus = 16
            sErrLog(gAppName, "sMain", ex.ToString)
            Me.Close()
        End Try

    End Sub

    Private Function fDoPrint() As Integer

        Dim rtn As Integer
        Dim filename As String
        Dim folder As String

        ' Starts at -1, so each early Exit Function reports failure.
        fDoPrint = -1

        folder = fgetAppPath() & "\FTP"
        rtn = fMakeFolder(folder, 0)
        If rtn = -1 Then Exit Function

        filename = folder + "\" + gstrctCALNOREX.strIPAddress + gstrctKDHT.strHdNo + ".DAT"

        rtn = fMakeLabelData2(gstrctCALNOREX.strItemGr, filename, 1)
        If rtn <> 0 Then Exit Function

        fDoPrint = 0

    End Function

    Public Enum M7050_STATUS
        INIT
        MENUBACK
        NoCode
        DONE
    End Enum

End Class

Imports Vellazo3000Forms
''' <summary>
''' Start of the stock-take screen 5015: the database client from Setting.ini, the terminal's start-up check
''' (004's frm3000), then frm5015 on the location given on the command line after the terminal name:
''' its center code, then its Bhk and location as on its tag (e.g. "HT01 C0001 A01L0001").
''' </summary>
Module MainModule

    ''' <summary>The location being counted and what frm5015 has found there.</summary>
    Public Structure S5000_STR
        Public strCenterCode As String
        Public strBhk As String
        Public strLocation As String
        Public strItemId As String
        Public strItemCode As String
        Public strPartNo As String
        Public strCL As String
        Public strZnc As String
        Public lngCntnumber As Long
        Public lngMCntnumber As Long
    End Structure
    Public gstrctS5000 As S5000_STR

    Sub Main()
        gstrctKDHT.initialize()
        gstrctKDHT.strPrgID = G_CONST_PGID_5000
        Dim args() As String = Environment.GetCommandLineArgs()
        sOpenDbClient()
        If args.Length < 4 OrElse fGetIniData(fGetPrgID(), "") = False Then Exit Sub
        gstrctS5000.strCenterCode = args(2)
        gstrctS5000.strBhk = Left(args(3), 3)
        gstrctS5000.strLocation = Mid(args(3), 4)

        Dim frmStart As New frm3000
        frmStart.ShowDialog()
        If gintStatus = 1 Then
            Dim frm As New frm5015
            frm.ShowDialog()
        End If
    End Sub

End Module

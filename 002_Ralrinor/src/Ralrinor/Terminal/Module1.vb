Namespace Ralrinor.Terminal
''' <summary>
''' Start of program 4000: builds the database client from Setting.ini, then shows one screen at a time
''' according to gintStatus until it becomes 5.
''' </summary>
Module Module1

    Sub Main()
        gstrctKDHT.initialize()
        gstrctKDHT.strPrgID = G_CONST_PGID_4000
        sOpenDbClient()
        fGetIniData(fGetPrgID(), "")

        gintStatus = 0
        Do
            Dim frm As Form
            Select Case gintStatus
                Case 0 : frm = New MainForm
                Case 1 : frm = New ScanForm
                Case 2 : frm = New ScanStatusForm
                Case 3 : frm = New StockLocationForm
                Case 4 : frm = New PutAwayForm
                Case Else : Exit Do
            End Select
            frm.ShowDialog()
            frm.Dispose()
        Loop
    End Sub

End Module
End Namespace

Imports BTClientLib
''' <summary>
''' Start of program 1000: builds the database client from Setting.ini, reads the ini files, then shows one
''' screen at a time according to gintStatus until it becomes 29.
''' </summary>
Module MainModule

    ''' <summary>The one client of the shared modConst.</summary>
    Public ReadOnly Property dbClient As BtrieveDbClient
        Get
            Return Ralrinor.Terminal.modConst.dbClient
        End Get
    End Property

    Sub Main()
        gintStatus = 0
        gstrctKDHT.initialize()
        gstrctKDHT.strPrgID = G_CONST_PGID_1000
        sOpenDbClient()
        If Not fGetIniData(fGetPrgID(), "") Then Exit Sub
        fGetCreateAPFlag()

        Do
            Dim frm As Form
            Select Case gintStatus
                Case 0 : frm = New StartupForm
                Case 1 : frm = New ScanForm
                Case 2 : frm = New SectionEntryForm
                Case 3 : frm = New PaletteScanForm
                Case 4 : frm = New CaseInfoForm
                Case 5 : frm = New frm1030
                Case 11 : frm = New ScanInputForm
                Case 12 : frm = New PaletteCancelForm
                Case 14 : frm = New CaseDisplayForm
                Case 17 : frm = New UserStartForm
                Case 18 : frm = New ScanInputForm2
                Case 19 : frm = New CartonScanForm
                Case 20 : frm = New LabelForm
                Case 21 : frm = New ItemEditForm
                Case 22 : frm = New PalletStatusForm
                Case 23 : frm = New PackingLabelCheckForm
                Case 68 : frm = New PackingListForm
                Case Else : Exit Do
            End Select
            frm.ShowDialog()
            frm.Dispose()
        Loop
    End Sub

End Module

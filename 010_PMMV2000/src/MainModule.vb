''' <summary>
''' Start of the move-completion program PMMV2000, on the start of PMMV1000: the start-up check (frmMain) and the
''' worker sign-in (frmPMMV1005) of PMMV1000, then frmPMMV2010 for one move after another until QUIT.
''' </summary>
Module MainModule

    Sub Main()
        sStart("PMMV2000")
        Do
            Select Case gintStatus
                Case G_ENUM_STATUS.START : sShow(New frmMain)
                Case G_ENUM_STATUS.NAME : sShow(New frmPMMV1005)
                Case G_ENUM_STATUS.QUIT : Exit Do
                Case Else : sShow(New frmPMMV2010)
            End Select
        Loop
    End Sub

End Module

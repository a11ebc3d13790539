''' <summary>
''' Names of the 2000 screens that no other part holds (the shared CALNOREX globals stay in 003's
''' RENREVAN.modConstCALNOREX).
''' </summary>
Module modConstCALNOREX

    Public Const gGINT_NOMAL As Integer = 0
    Public Const KD_CONST_Zero_LNG As Long = 0

    ' Results of frm2015's fProcInput and of fMakePackCP (-3: the plan is already packed,
    ' -5: the linked quantities differ, -6: the pack could not be made).
    Public Const K_PROC_CONTINUE As Integer = 0
    Public Const K_PROC_ERR As Integer = -1
    Public Const K_PROC_DBERR As Integer = -2
    Public Const K_PROC_ERR_CTRL As Integer = -3
    Public Const K_PROC_DUP_IC As Integer = -4
    Public Const K_PROC_DUP_DATA As Integer = -5
    Public Const K_PROC_ERR_2015 As Integer = -6

    ' Screens of the status loop in Module1.Main that frm2015 and frm2010 go to.
    Public Enum KD_PP0000_STS
        KD_NORMAL2 = 2
        KD_NORMAL3 = 3
        KD_NORMAL4 = 4
        KD_CONTINUE6 = 6
        KD_NORMAL20 = 20
        KD_MSC_ERR = 24
    End Enum

    Public Enum m_status
        MENU_BACK = 1
        BACK = 2
        GOTO_END = 4
        SHUTDOWN = 24
    End Enum

End Module

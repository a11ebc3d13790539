''' <summary>
''' Program 2000's own globals that no other part holds: the record-engine access and the put-away
''' screens' state. The shared globals (gintStatus, gstrctKDHT, the ini records, G_CONST_*) are 002's.
''' </summary>
Module modConst

    Public gclsDB As New clsDBAccess

    ''' <summary>The location tag and the part label being checked.</summary>
    Public Structure P2000_STR
        Public strBhk, strCenterCode, strLctnStart, strLctnM As String
        Public strPartScan, strScanItemID, strScanSerial As String

        Public Sub initialize()
            strBhk = "" : strCenterCode = "" : strLctnStart = "" : strLctnM = ""
            strPartScan = "" : strScanItemID = "" : strScanSerial = ""
        End Sub
    End Structure
    Public gstrctP2000 As P2000_STR

End Module

''' <summary>The screens of MainModule's loop, as the forms number them in gintStatus.</summary>
Module POS
    Public Enum Status
        Initiate = 0            'frm2000
        ActivationScan = 1      'frm2005
        LocationScan = 2        'frm2010
        PutAwayCheck = 3        'frm2015
        Registration = 4        'frm2020
        FinCurrentPrg = 5
    End Enum
End Module

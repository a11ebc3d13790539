' Formats a numeric address string into dotted four-group form, and builds label print records
' from the current case in gstrctAlratraCase before passing them to the print routine. Both
' functions return 0 on success and -1 on failure, and log any exception through sErrLog.
' fMakeLabelData calls fPrintInit first, then passes the same file path to fPrintProc2.
Option Strict Off
Option Explicit On 
Imports SmartDeviceProject2

Friend Module modPublicPL050

    Function fEditIPAddress(ByRef pstrIPAddress As String) As Integer

        Dim strAddress As String
        Dim intReturn As Integer = -1

        Try
            ' Non-numeric input returns -1 and leaves the caller's string unchanged.
            If IsNumeric(pstrIPAddress) = False Then Return intReturn

            ' Takes four three-character groups starting at positions 1, 4, 7 and 10, so
            ' "192168001010" yields "192", "168", "001" and "010", each passed through
            ' fIntZerosapress and joined with dots.
            strAddress = fIntZerosapress(Mid(pstrIPAddress, 1, 3)) & "." & _
                fIntZerosapress(Mid(pstrIPAddress, 4, 3)) & "." & _
                fIntZerosapress(Mid(pstrIPAddress, 7, 3)) & "." & _
                fIntZerosapress(Mid(pstrIPAddress, 10, 3))


            ' The ByRef argument is overwritten only after all four groups are built.
            pstrIPAddress = strAddress

            intReturn = 0

        Catch oExcept As Exception
            sErrLog(gAppName, "fEditIPAddress", oExcept.ToString)
        End Try

        Return intReturn

    End Function

    Public Function fMakeLabelData(ByVal pstrFilePath As String, Optional ByVal intSisyoFlg As Integer = 0) As Integer

        Dim lintResultPrint As Integer
        Dim lintReturn As Integer = -1
        Dim lstrLine As String = ""
        Dim lstrData As LABEL_DATA_STR_PL
        Dim lintType() As PRINT_TYPE
        Dim lstrPrintData() As String

        Try
            Call fPrintInit(pstrFilePath)

            If intSisyoFlg = 0 Then
                ' Characters 1 to 13 and 14 to 20 of the case number become separate fields.
                lstrData.strALRATRA = Mid(gstrctAlratraCase.AlratraCaseNo, 1, 13)
                lstrData.strCaseNO = Mid(gstrctAlratraCase.AlratraCaseNo, 14, 7)
                lstrData.strKukuri = gstrctAlratraCase.YYYYMMDD

                ReDim Preserve lstrPrintData(0)
                ReDim Preserve lintType(0)

                lintType(0) = PRINT_TYPE.AList
                lstrLine = lstrData.strALRATRA & lstrData.strCaseNO & lstrData.strKukuri & gstrctAlratraCase.Line
                ' PadRight leaves a line longer than 30 characters as it is, so the suffix then
                ' moves right.
                lstrPrintData(0) = lstrLine.PadRight(30) & "PACKAJ"

                ' Flag 0 yields two records with identical text; any other flag yields one record
                ' with a different suffix.
                ReDim Preserve lstrPrintData(1)
                ReDim Preserve lintType(1)
                lintType(1) = PRINT_TYPE.CaseLabel
                lstrPrintData(1) = lstrLine.PadRight(30) & "PACKAJ"
            Else
                lstrData.strALRATRA = Mid(gstrctAlratraCase.AlratraCaseNo, 1, 13)
                lstrData.strCaseNO = Mid(gstrctAlratraCase.AlratraCaseNo, 14, 7)
                lstrData.strKukuri = gstrctAlratraCase.YYYYMMDD

                ReDim Preserve lstrPrintData(0)
                ReDim Preserve lintType(0)

                lintType(0) = PRINT_TYPE.NotCaseLabel
                lstrLine = lstrData.strALRATRA & lstrData.strCaseNO & lstrData.strKukuri & gstrctAlratraCase.Line
                lstrPrintData(0) = lstrLine.PadRight(30) & "PACKAP"

            End If

            lintResultPrint = fPrintProc2(lintType, lstrPrintData, pstrFilePath)

            ' Only a result of 0 from fPrintProc2 counts as success.
            If lintResultPrint = 0 Then lintReturn = 0

        Catch oExcept As Exception
            sErrLog(gAppName, "fMakeLabelData", oExcept.ToString)
        End Try

        Return lintReturn

    End Function

End Module

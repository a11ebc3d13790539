' Declares table names and index names as shared string constants, in the string form that the
' clsDBAccess open, update and delete methods take for their table and index arguments.
Option Strict Off
Option Explicit On

Public Class clsBTRFile
    'マスタ定数
    Public Const G_CONST_TBL_HTCTRL As String = "HTCTRL"
    Public Const G_CONST_KEY_HTCTRLKEY00 As String = "HTCTRLKEY00"
    Public Const G_CONST_TBL_HTTITLE As String = "HTTITLE"
    Public Const G_CONST_KEY_HTTITLEKEY00 As String = "HTTITLEKEY00"
    Public Const G_CONST_TBL_MOVEGR As String = "MOVEGR"
    Public Const G_CONST_KEY_MOVEGRKEY00 As String = "MOVEGRKEY00"
    Public Const G_CONST_TBL_MOVEJ As String = "MOVEJ"
    Public Const G_CONST_KEY_MOVEJKEY00 As String = "MOVEJKEY00"
    Public Const G_CONST_TBL_MOVESEQ As String = "MOVESEQ"
    Public Const G_CONST_KEY_MOVESEQKEY00 As String = "MOVESEQKEY00"
    Public Const G_CONST_TBL_PACKCJ As String = "PACKCJ"
    ''' <summary>
    ''' Not every index number is 00: PACKCJ uses 06, PACKPLAN uses 07 and VANPJ uses 18.
    ''' </summary>
    Public Const G_CONST_KEY_PACKCJKEY06 As String = "PACKCJKEY06"
    Public Const G_CONST_TBL_PACKPLAN As String = "PACKPLAN"
    Public Const G_CONST_KEY_PACKPLANKEY07 As String = "PACKPLANKEY07"
    Public Const G_CONST_TBL_PICSMSG As String = "PICSMSG"
    Public Const G_CONST_KEY_PICSMSGKEY00 As String = "PICSMSGKEY00"
    Public Const G_CONST_TBL_PICSUSER As String = "PICSUSER"
    ''' <summary>
    ''' PICSUSER is the only table here with two index constants, KEY00 and KEY01; every other table
    ''' has one.
    ''' </summary>
    Public Const G_CONST_KEY_PICSUSERKEY00 As String = "PICSUSERKEY00"
    Public Const G_CONST_KEY_PICSUSERKEY01 As String = "PICSUSERKEY01"
    Public Const G_CONST_TBL_VANPJ As String = "VANPJ"
    Public Const G_CONST_KEY_VANPJKEY18 As String = "VANPJKEY18"

End Class

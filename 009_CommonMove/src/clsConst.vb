' Collects shared string constants for job status, barcode prefixes and command codes, item kinds,
' shifts, flags, a print id, error titles with their prompts, and ticket classes. All values are
' text, so the statuses "30" and "50" are strings, not numbers.
Option Strict Off
Option Explicit On

Public Class clsConst
    'ジョブステータス
    Public Const G_CONST_MOVEJ_STATUS_PRINT As String = "30"   'ピーリストの印刷
    Public Const G_CONST_MOVEJ_STATUS_MOVED As String = "50"
    'バーコード定数　ここから
    Public Const G_CONST_BARCD_OK As String = "OCOK"
    Public Const G_CONST_BARCD_CANCEL As String = "OCCANCEL"
    Public Const G_CONST_BARCD_MENUBACK As String = "OCMENUBACK"
    Public Const G_CONST_BARCD_OTHER As String = "OCOTHER"

    ''' <summary>
    ''' OC and OP are two characters long and the other barcode prefixes are one, so a prefix match
    ''' has to use each constant's own length.
    ''' </summary>
    Public Const G_CONST_BARCDID_OC As String = "OC"
    Public Const G_CONST_BARCDID_USER As String = "J"
    Public Const G_CONST_BARCDID_MOVE As String = "H"
    Public Const G_CONST_BARCDID_PARTS As String = "P"
    Public Const G_CONST_BARCDID_CASE As String = "A"
    Public Const G_CONST_BARCDID_CARTON As String = "C"
    Public Const G_CONST_BARCDID_JUJU As String = "K"

    Public Const G_CONST_BARCDID_IP As String = "OP"
    'バーコード定数　ここまで

    'ITEMID定数　ここから
    Public Const G_CONST_ITEMID_PARTS As String = "P"
    Public Const G_CONST_ITEMID_CARTON As String = "C"
    Public Const G_CONST_ITEMID_CASE As String = "A"
    Public Const G_CONST_ITEMID_OTHER As String = "O"
    'ITEMID定数　ここまで

    'センサーのシフト
    Public Const G_CONST_SHIFT_DAY As String = "D"
    Public Const G_CONST_SHIFT_NIGHT As String = "N"

    Public Const G_CONST_FLAG_ON As String = "1"
    Public Const G_CONST_FLAG_OFF As String = "0"

    Public Const G_CONST_PRINTID_MOVELIST As String = "MV"

    '共通メニュー
    Public Const G_CONST_BC_USER As String = "J******"

    Public Const G_CONST_EMT_FILEIO As String = "No Ini File"
    Public Const G_CONST_EMT_WARP As String = "Warp Error"
    Public Const G_CONST_EMT_DB As String = "DB Error"

    ''' <summary>
    ''' All three prompts are the same text, so only the paired titles above tell the error kinds
    ''' apart.
    ''' </summary>
    Public Const G_CONST_EM_FILEIO As String = "Push 1        to return"
    Public Const G_CONST_EM_WARP As String = "Push 1        to return"
    Public Const G_CONST_EM_DB As String = "Push 1        to return"

    '移動管理票分類
    Public Const G_CONST_MT_HANDY As String = "H"
    Public Const G_CONST_MT_ERROR As String = "E"
    Public Const G_CONST_MT_STOP As String = "S"
End Class

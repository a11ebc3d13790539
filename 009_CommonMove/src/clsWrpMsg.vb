' Wraps frmWrpMsg so callers can use it like a message box. They set pImgFile and pSelection, call
' sMsgBox, then read pRtnCode. The form's Load handler runs its whole key-input loop during Show,
' so the key code is ready when Show returns.
Imports System.Threading

Public Class clsWrpMsg
    '--- Warp Message クラス ---
    Private WithEvents frmMessage As New frmWrpMsg
    Private WithEvents tmrClose As System.Windows.Forms.Timer
    Private mstrImgFile As String
    Private mintRtnCode As Integer
    Private mintSelection As clsPublicHT.MsgSelect
    Public gstrRtnCode As String

    Public WriteOnly Property pImgFile() As String
        Set(ByVal Value As String)
            mstrImgFile = Value
        End Set
    End Property

    Public WriteOnly Property pSelection() As clsPublicHT.MsgSelect
        Set(ByVal Value As clsPublicHT.MsgSelect)
            mintSelection = Value
        End Set
    End Property

    Public ReadOnly Property pRtnCode() As String
        Get
            ' The Integer key code is converted implicitly to text, so 2005 is returned as "2005".
            pRtnCode = mintRtnCode
        End Get
    End Property

    Public Sub sMsgBox()
        'メッセージボックスの表示
        '
        frmMessage.pImgFile = mstrImgFile
        frmMessage.pSelection = mintSelection
        frmMessage.Show()
        ' This must be read before Dispose, because the form is unusable afterwards.
        mintRtnCode = frmMessage.pRtnCode
        frmMessage.Dispose()
    End Sub

    Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        ' Blocks the UI thread for four seconds before tearing the form down.
        Thread.Sleep(4000)
        frmMessage.Dispose()
        tmrClose.Dispose()
        gstrRtnCode = "OK"
    End Sub
End Class

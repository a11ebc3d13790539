' Wraps the frmWrpMsg dialog. Callers set pImgFile and pSelection and then call ShowMessageBox,
' which shows the form modally. Afterwards they read pRtnCode, the code the form reported when it
' closed.
Option Explicit On
Public Class clsWrpMsg
    '-----------------------------------------------------------------------
    '   プロパティー
    '-----------------------------------------------------------------------
    Public WriteOnly Property pImgFile() As String
        Set(ByVal Value As String)
            mstrImgFile = Value
        End Set
    End Property
    Public WriteOnly Property pSelection() As Integer
        Set(ByVal Value As Integer)
            mintSelection = Value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the Integer field as a String through implicit conversion.
    ''' </summary>
    Public ReadOnly Property pRtnCode() As String
        Get
            Return mintRtnCode
        End Get
    End Property
    '-----------------------------------------------------------------------
    '   プロパティー変数
    '-----------------------------------------------------------------------
    Private mstrImgFile As String
    Private mintRtnCode As Integer
    Private mintSelection As Integer
    ''' <summary>
    ''' Set to "OK" only by tmrClose_Tick.
    ''' </summary>
    Public gstrRtnCode As String
    '-----------------------------------------------------------------------
    '   オブジェクト作成
    '-----------------------------------------------------------------------
    Private WithEvents frmMessage As New frmWrpMsg
    Private WithEvents tmrClose As Timer
    '-----------------------------------------------------------------------
    '   メッセージデータの表示
    '-----------------------------------------------------------------------
    Public Sub ShowMessageBox()
        If frmMessage Is Nothing OrElse frmMessage.IsDisposed Then frmMessage = New frmWrpMsg
        ' Settings are copied into the form just before ShowDialog, so values set after this call
        ' affect only the next message.
        frmMessage.pImgFile = mstrImgFile
        frmMessage.pSelection = mintSelection
        frmMessage.ShowDialog()
        ' Read before Dispose, while the closed form still holds its result.
        mintRtnCode = frmMessage.pRtnCode
        ' The form is disposed here; the next call makes a new one.
        frmMessage.Dispose()
    End Sub

    Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        ' Waits four seconds inside the tick, then disposes both the dialog and the timer, so the
        ' handler acts once.
        Threading.Thread.Sleep(4000)
        frmMessage.Dispose()
        tmrClose.Dispose()
        gstrRtnCode = "OK"
    End Sub

End Class

' Wraps a modal message form so that callers set the image file and selection, call sMsgBox, then
' read pRtnCode. sMsgBox creates a new form if the previous one was disposed, copies both settings
' into it, shows it modally, keeps its return code as an integer and disposes it.
Option Strict On
Option Explicit On 
Imports System.Threading.Thread

Public Class clsWrpMsg
    Private WithEvents frmMessage As New frmWrpMsg
    Private WithEvents tmrClose As System.Windows.Forms.Timer

    Private mstrImgFile As String
    Private mintRtnCode As Integer
    Private mintSelection As Integer

    Public gstrRtnCode As String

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

    Public ReadOnly Property pRtnCode() As String

        Get
            ' The code is stored as an integer, so this reads "0" until the first sMsgBox call has
            ' finished.
            pRtnCode = CStr(mintRtnCode)
        End Get

    End Property

    Public Sub sMsgBox()

        If frmMessage Is Nothing OrElse frmMessage.IsDisposed Then frmMessage = New frmWrpMsg
        frmMessage.pImgFile = mstrImgFile
        frmMessage.pSelection = mintSelection
        frmMessage.ShowDialog()
        ' CInt throws if the form's return code is not numeric text, and then the form is not
        ' disposed here.
        mintRtnCode = CInt(frmMessage.pRtnCode)
        ' The form is disposed here; the next call makes a new one.
        frmMessage.Dispose()

    End Sub

    ''' <summary>
    ''' Waits four seconds inside the tick, then disposes the form and the timer and sets
    ''' gstrRtnCode to "OK".
    ''' </summary>
    Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrClose.Tick

        Sleep(4000)
        frmMessage.Dispose()
        tmrClose.Dispose()
        gstrRtnCode = "OK"

    End Sub

End Class

''' <summary>
''' Shows a frmWrpMsg dialog modally, passing it an image file and selection set beforehand through
''' the write-only properties, then keeps its return code for pRtnCode. ShowMessage builds a new
''' dialog when the held one is missing or disposed, and disposes it after each use, so every call
''' shows a fresh form.
''' </summary>
Public Class clsWrpMsg

    '----------------------------------
    '   private variable
    '----------------------------------
    Private WithEvents frmMessage As New frmWrpMsg
    Private WithEvents tmrClose As System.Windows.Forms.Timer

    Private mstrImgFile As String
    Private mintRtnCode As Integer
    Private mintSelection As Integer


    '----------------------------------
    '   public variable
    '----------------------------------
    Public gstrRtnCode As String

    '- Image File
    WriteOnly Property pImgFile() As String
        Set(ByVal value As String)
            mstrImgFile = value
        End Set
    End Property


    '- Selection
    WriteOnly Property pSelection() As Integer
        Set(ByVal value As Integer)
            mintSelection = value
        End Set
    End Property


    '- Return Code
    ReadOnly Property pRtnCode() As String
        Get
            ' The Integer code is returned as a String by implicit conversion.
            Return mintRtnCode
        End Get
    End Property


    '****************************
    '   Display Message Form
    '****************************
    '- Guide Message
    Public Sub ShowMessage()


        If frmMessage Is Nothing OrElse frmMessage.IsDisposed Then frmMessage = New frmWrpMsg
        frmMessage.pImgFile = mstrImgFile
        frmMessage.pSelection = mintSelection
        frmMessage.ShowDialog()
        mintRtnCode = frmMessage.pRtnCode
        frmMessage.Dispose()

    End Sub

    '- Close Form Interval
    Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrClose.Tick

        ' The tick blocks for four seconds before disposing the dialog and this timer and setting
        ' gstrRtnCode to OK.
        System.Threading.Thread.Sleep(4000)
        frmMessage.Dispose()
        Me.tmrClose.Dispose()
        gstrRtnCode = "OK"
    End Sub

End Class

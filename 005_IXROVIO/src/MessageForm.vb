' Shows a bitmap from a GDI handle and turns one numeric key code into a return code that depends
' on the selection mode. The caller sets pImgFile and pSelection before the form loads, because
' the Load handler reads both. The handler shows the image, runs sMain once and closes the form.
' The caller then reads pRtnCode.
Option Strict Off
Option Explicit On 

Imports System
Imports System.Drawing
Imports System.Windows.Forms


Public Class MessageForm
    '------------------------------------------------------------------------------
    '  NAME	    :
    '
    '  DATE	    : 2005.08.10
    '------------------------------------------------------------------------------
    '                    Modification History
    '------------------------------------------------------------------------------
    '  yyyy.mm.dd	ver.m.rr	Details of Modifications
    '------------------------------------------------------------------------------

    Private mstrImgFile As String
    ''' <summary>
    ''' Result read through pRtnCode; it stays 0 unless sMain matches an allowed key, and becomes -1
    ''' for UInteger.MaxValue.
    ''' </summary>
    Private mintRtnCode As Integer
    ''' <summary>
    ''' Kept beyond Load so the image in WarpBox1 stays valid until the Disposed handler releases
    ''' it.
    ''' </summary>
    Private mimgWarp As System.Drawing.Image
    ''' <summary>
    ''' Selection mode: 1 accepts only gKEY_CR, 2 accepts gKEY_MO or gKEY_CR, and 3 accepts only
    ''' gKEY_BS.
    ''' </summary>
    Private mintSelection As Integer

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#End Region

    Private Sub frmWrpMsg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Const cstrSubName As String = "frmWrpMsg_Load"

        ' pImgFile must parse as a whole number; if it does not, or FromHbitmap fails, the Catch
        ' logs it and skips sMain and Close, leaving pRtnCode at 0.
        Try
            Dim lngRetCode As Integer

            '画面入力処理
            If lngRetCode <> 0 Then Err.Raise(vbObjectError + 1, gAppName, "WarpError")

            '画像表示
            mimgWarp = System.Drawing.Image.FromHbitmap(New System.IntPtr(CType(mstrImgFile, Long)))
            WarpBox1.Image = mimgWarp

            '遷移メニュー処理
            sMain()

            'エラー処理記載
            If lngRetCode <> 0 Then Err.Raise(vbObjectError + 1, gAppName, "WarpError")

            '終了処理
            Close()

        Catch objException As Exception
            sErrLog(gAppName, cstrSubName, objException.ToString)
            Return
        End Try

    End Sub

    Private Sub MessageForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If mimgWarp IsNot Nothing Then
            mimgWarp.Dispose()
            ' Clearing the field keeps a later Disposed call from disposing the image twice.
            mimgWarp = Nothing
        End If
    End Sub

    Sub sMain()

        Const cstrSubName As String = "sMain"

        Try
            ' The Do body runs once, so a key that matches nothing also ends the loop.
            Dim lngKey As UInteger

            '入力処理
            Do
                ' CUInt throws on empty, non-numeric, negative or too-large text; the Catch logs
                ' it and mintRtnCode keeps its value.
                lngKey = CUInt(WarpField1.Text)
                ' Only the first matching Case runs, so with selection 3 a key equal to gKEY_CR
                ' leaves mintRtnCode unchanged.
                Select Case lngKey
                    Case gKEY_MO
                        If mintSelection = 2 Then
                            mintRtnCode = gKEY_MO
                            Exit Do
                        End If
                    Case gKEY_CR
                        If mintSelection = 1 Or mintSelection = 2 Then
                            mintRtnCode = gKEY_CR
                            Exit Do
                        End If
                    Case gKEY_BS
                        If mintSelection = 3 Then
                            mintRtnCode = gKEY_BS
                            Exit Do
                        End If
                    Case UInteger.MaxValue
                        mintRtnCode = -1
                        Exit Do
                End Select
            Loop While False

        Catch objException As Exception
            sErrLog(gAppName, cstrSubName, objException.ToString)
            Return
        End Try

    End Sub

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
    ''' Returns the Integer as text, so -1 reads as "-1".
    ''' </summary>
    Public ReadOnly Property pRtnCode() As String
        Get
            Return mintRtnCode
        End Get
    End Property

End Class

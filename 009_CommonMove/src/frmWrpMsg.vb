' Shows an image on a Warp terminal and waits for a key permitted by the configured button
' selection, exposing it as pRtnCode. The caller sets pImgFile, pSelection and AppName before
' showing the form. The Load handler opens the frame, loads the image, runs sMain's input loop,
' closes the frame and closes the form. Failures are logged through clsPublic.sErrLog with AppName
' as the source, and the frame is closed in the handler if it had been opened.
Partial Public Class frmWrpMsg

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化が InitializeComponent() 呼び出しの後で行われます。

    End Sub

    Private mstrImgFile As String
    ''' <summary>
    ''' Remains 0 if sMain leaves its loop through an exception.
    ''' </summary>
    Private mintRtnCode As Short
    Private mintSelection As clsPublicHT.MsgSelect
    ''' <summary>
    ''' Used as the source in Err.Raise and in error-log entries; it is Nothing unless AppName was
    ''' set.
    ''' </summary>
    Private gAppName As String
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

    Public WriteOnly Property AppName() As String
        Set(ByVal Value As String)
            gAppName = Value
        End Set
    End Property

    Public ReadOnly Property pRtnCode() As Short
        Get
            pRtnCode = mintRtnCode
        End Get
    End Property

    Private Sub frmWrpMsg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim clsPub As New clsPublic
        Dim blnOpen As Boolean = False
        Try
            If WarpFrame1.Open() <> 0 Then
                Err.Raise(vbObjectError + 1, gAppName, "WarpError")
            End If

            ' Marks the frame as open so the Catch block closes it. The flag is cleared before the
            ' normal Close, so a failing Close is not tried a second time.
            blnOpen = True

            WarpBox1.SetImage(mstrImgFile)

            ''****************************************
            '' メイン処理へ
            ''****************************************
            Call sMain()

            blnOpen = False
            If WarpFrame1.Close() <> 0 Then
                Err.Raise(vbObjectError + 1, gAppName, "WarpError")
            End If

            Me.Close()

        Catch ex As Exception
            clsPub.sErrLog(gAppName, "frmWrpMsg_Load", ex.ToString)
            If blnOpen Then
                WarpFrame1.Close()
            End If
            Me.Close()

        Finally
            clsPub = Nothing

        End Try

    End Sub

    Public Sub sMain()
        Dim clsPub As New clsPublic
        Try
            While True
                Select Case WarpFrame1.Input(WarpField1)
                    ' Code 2005 is accepted for Btn_OK and Btn_OKCancel selections. Code 2007 is
                    ' accepted for Btn_Q1 and Btn_OKCancel. Other selections keep looping on these
                    ' codes.
                    Case 2005
                        If mintSelection = clsPublicHT.MsgSelect.Btn_OKCancel OrElse mintSelection = clsPublicHT.MsgSelect.Btn_OK Then
                            mintRtnCode = 2005
                            Exit While
                        End If

                    Case 2007
                        If mintSelection = clsPublicHT.MsgSelect.Btn_Q1 OrElse mintSelection = clsPublicHT.MsgSelect.Btn_OKCancel Then
                            mintRtnCode = 2007
                            Exit While
                        End If

                    ' Code 9999 ends the wait whatever the selection.
                    Case 9999
                        mintRtnCode = 9999
                        Exit While
                End Select
            End While

        Catch ex As Exception
            ' An exception from Input ends the loop and is only logged, so Load goes on to close
            ' the frame normally.
            clsPub.sErrLog(gAppName, "sMain", ex.ToString)

        Finally
            clsPub = Nothing

        End Try
    End Sub
End Class

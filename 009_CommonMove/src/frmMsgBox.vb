' Shows a message on a Warp terminal screen and waits for the one key that closes it. The caller
' sets Set_BoxType and Set_Message before showing the form. The Load handler then opens the frame
' and spreads the message over three 20-character lines with a key prompt. Next it loops on input
' until the key allowed for the box type arrives, closes the frame and closes the form.
' Get_PushKey reads the accepted key code afterwards, and it stays -1 if the loop never finished.
Partial Public Class frmMsgBox

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化が InitializeComponent() 呼び出しの後で行われます。

    End Sub

    ''' <summary>
    ''' Width of each of the three message lines; 3 × 20 matches the 60-character padding in
    ''' wsShowMessage.
    ''' </summary>
    Private Const M_CONST_MAX_LENGTH As Integer = 20

    Public Enum BOX_TYPE As Short
        ERROR_BOX
        INFO_BOX
    End Enum

    '**========================================================================================
    ' メンバー変数定義
    '**========================================================================================
    Private mintRtnCode As Short = -1   'ﾌﾟｯｼｭした機能ｷｰ

    ''' <summary>
    ''' If Set_BoxType is never called, this defaults to ERROR_BOX, the first enum value (0).
    ''' </summary>
    Private mBoxType As BOX_TYPE
    Private mstrMsg As String = ""

    '******************************************************************************
    'Module Name :Set_BoxType
    'Function    :Property
    'Outline     :ボックス種別
    '******************************************************************************
    Public WriteOnly Property Set_BoxType() As BOX_TYPE
        Set(ByVal value As BOX_TYPE)

            mBoxType = value

        End Set
    End Property

    '******************************************************************************
    'Module Name :Set_Message
    'Function    :Property
    '******************************************************************************
    Public WriteOnly Property Set_Message() As String
        Set(ByVal value As String)

            mstrMsg = value

        End Set
    End Property

    '******************************************************************************
    'Module Name :Get_PushKey
    'Function    :Property
    'Outline     :押されたキーの取得
    '******************************************************************************
    Public ReadOnly Property Get_PushKey() As Short
        Get

            Get_PushKey = mintRtnCode

        End Get
    End Property

    '******************************************************************************
    'Module Name :ＰＧ　スタートアップ
    '
    'Function    :ＰＧ　スタート時処理
    '
    'Outline     :
    '
    '******************************************************************************
    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        WarpFrame1.Open()

        Try
            Call wsShowMessage()

            ''メインループ
            Call wsMainLoop()

            ' A nonzero result from Close is turned into an exception, but the Finally block still
            ' closes the form.
            If WarpFrame1.Close <> 0 Then
                Err.Raise(vbObjectError + 1, "", "WarpError")
            End If

        Catch ex As Exception
            'プログラムを終了する
            Throw ex
        Finally
            Me.Close()
        End Try

    End Sub

    '*****************************************************************************
    '関数名 : wsShowMessage
    '機　能 : 画面表示
    '引　数 : なし
    '戻り値 : なし
    '機能説明 : Messaageを表示します。
    '備　考 :
    '*****************************************************************************
    Private Sub wsShowMessage()
        Dim strMsg As String
        strMsg = ""

        Try

            ' Padding to 60 keeps all three Substring calls in range for short messages, and
            ' anything past 60 characters is dropped. For example, "Disk full" fills line one as
            ' "Disk full" plus 11 spaces, and lines two and three show only spaces.
            strMsg = mstrMsg.PadRight(60)
            wfInfo1.Puts(strMsg.Substring(0, M_CONST_MAX_LENGTH))
            wfInfo2.Puts(strMsg.Substring(M_CONST_MAX_LENGTH, M_CONST_MAX_LENGTH))
            wfInfo3.Puts(strMsg.Substring(40, M_CONST_MAX_LENGTH))

            Select Case mBoxType

                Case BOX_TYPE.INFO_BOX
                    wfMsg.Puts("  Push ENT key.  ")

                Case BOX_TYPE.ERROR_BOX
                    wfMsg.Puts("   Push Q1 key.  ")

            End Select

        Catch ex As Exception
            Throw ex

        End Try
    End Sub

    '*****************************************************************************
    '関数名 : wsMainLoop
    '機　能 : メインプロセス
    '引　数 : なし
    '戻り値 : なし
    '機能説明 : メイン
    '備　考 :
    '*****************************************************************************
    Private Sub wsMainLoop()

        Dim ShortRtn As Short

        While True

            ' Input blocks until the terminal returns a key code for the wfInput field.
            ShortRtn = WarpFrame1.Input(wfInput)

            Select Case ShortRtn

                ' Code 2005 ends the loop only for an INFO_BOX, and 2007 only for an ERROR_BOX.
                ' This matches the ENT and Q1 prompts shown. Any other code is ignored and input
                ' is requested again.
                Case 2005
                    If mBoxType = BOX_TYPE.INFO_BOX Then Exit While

                Case 2007
                    If mBoxType = BOX_TYPE.ERROR_BOX Then Exit While

            End Select

        End While

        ' After the loop, ShortRtn holds the key that was accepted (2005 or 2007).
        mintRtnCode = ShortRtn

    End Sub

End Class

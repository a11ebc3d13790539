' Displays fields cut from a part label, together with the user name and storage location, then
' runs a one-pass key check and closes. The caller sets pPartLabel before the form loads, since
' the Load handler passes it to sDisp2E32. sMain and Close follow. User name and location come
' from shared global structures, not from the label.
Option Strict Off
Option Explicit On 

Imports System
Imports System.Windows.Forms
Imports btLibDefNet.btDefine
Imports btLibDefNet.btToolProfile
Public Class PartLabelForm
    '------------------------------------------------------------------------------
    '  NAME	    : PartLabelForm.vb
    '
    '  DATE	    :
    '------------------------------------------------------------------------------
    '                   Modification History
    '------------------------------------------------------------------------------
    '   Date    Version     Description
    '------------------------------------------------------------------------------

    Private mstrPartLabel As String

    Public WriteOnly Property pPartLabel() As String
        Set(ByVal value As String)
            mstrPartLabel = value
        End Set
    End Property
    ''' <summary>
    ''' If sDisp2E32 throws, the Catch logs it and Close is skipped; sMain logs its own exceptions,
    ''' so they do not stop the close.
    ''' </summary>
    Private Sub frm2E32_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Const cstrSubName As String = "frm2E32_Load"

        Try
            Dim lngRetCode As Integer

            Call sDisp2E32(mstrPartLabel)

            '判定
            Call sMain()

            'エラー処理記載
            If lngRetCode <> 0 Then Err.Raise(vbObjectError + 1, gAppName, "WarpError")
            '終了処理
            Close()

        Catch objException As Exception
            sErrLog(gAppName, cstrSubName, objException.ToString)
            Return
        End Try


    End Sub

    ''' <summary>
    ''' For a 14-character label, character 1 is skipped, characters 2 to 11 give the part, 12 to 13
    ''' the CL value and 14 the ZNC value. Mid returns a shorter or empty string when buf is short,
    ''' so a short label shows blank fields instead of failing.
    ''' </summary>
    Private Sub sDisp2E32(ByVal buf As String)

        '-------------------------------------------------------------------------------
        '  機能     : 遷移情報よりフォーム表示
        '  返り値   : Non
        '  機能説明 : 前処理
        '【I,O】name : Input/Output 変数名 型 : 内容
        '  引数　　 : buf As String 型 : EDIで受信したメッセージ
        '  備考     :
        '-------------------------------------------------------------------------------

        wfName.Text = gstrctKDHT.strUserName
        '現在庫場所表示
        wfLocation.Text = fstrDivision(2, gstrctP2000.strLctnStart)    '倉庫
        '品番の表示
        wfPart.Text = fstrDivision(7, fstrDivision(4, Mid(buf, 2, 10)))  'PP
        'ロットの表示
        ClValueLabel.Text = Mid(buf, 12, 2)  'CL
        'ZNCの表示
        ZncValueLabel.Text = Mid(buf, 14, 1)  'ZNC
        '2D 表示終わり

    End Sub

    Sub sMain()

        Const cstrSubName As String = "sMain"

        Try
            ' shtKey starts at 0 and is not assigned here, so the Case taken depends on which key
            ' constant, if any, equals 0.
            Dim shtKey As Short

            '入力処理
            Do
                ' The body runs once, whatever shtKey holds; only -1 shows a message.
                Select Case shtKey
                    ' An empty Case still ends the Select, and Loop While False then ends the
                    ' loop, the same as Exit Do.
                    Case gKEY_MO
                    Case gKEY_CR
                        Exit Do     '中止
                    Case gKEY_BS
                        'ＢＳキー
                    Case -1
                        'キー１
                        MessageBox.Show("Push 1        to return", "Warp Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        ' MessageBox.Show blocks until OK is pressed, so _startupForm appears only
                        ' after the message is dismissed.
                        _startupForm.Show()
                        Exit Do        '終了
                End Select
            Loop While False
        Catch objException As Exception
            ' Exceptions are logged and not rethrown, so the Load handler still reaches Close.
            sErrLog(gAppName, cstrSubName, objException.ToString)
        End Try
    End Sub

End Class

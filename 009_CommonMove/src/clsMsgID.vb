Option Strict Off
Option Explicit On

''' <summary>
''' The same code appears in several groups, such as "2010" in E2010, H2010 and I2010, so a code
''' alone does not say which message is meant.
''' </summary>
Public Class clsMsgID
    'common
    Public Const E0100 As String = "0100" 'ファイル・DB I/O Error
    Public Const E0010 As String = "0010" 'ワープシステムエラー
    Public Const E0020 As String = "0020" 'System Error
    Public Const E0230 As String = "0230"

    '作業選択＆部品ラベル入力
    Public Const E2010 As String = "2010" '環境エラーの場合　終了します
    Public Const E2020 As String = "2020" ' %s
    Public Const E2030 As String = "2030" '部品ラベルはかきかえたあとのバーコードです
    Public Const E2040 As String = "2040" '部品ラベルのデータが違います
    Public Const E2050 As String = "2050" '本アイテムは移動済です

    'MSG
    Public Const H0010 As String = "0010" '%s
    Public Const H2010 As String = "2010" '品番   %s
    Public Const H2020 As String = "2020" '台車入力
    Public Const H2030 As String = "2030" '現品票を読取ってください
    Public Const H2050 As String = "2050" '入力が違います
    Public Const H2060 As String = "2060" '未デリバリーです。入力パーツは破棄されません

    ' INFO
    Public Const I2010 As String = "2010" '台車   % は空台車に変更になりました。入力して下さい。
End Class

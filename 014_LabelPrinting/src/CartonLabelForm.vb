''' <summary>
''' On load, the form passes itself to resolution.VGAtoQVGA when the primary screen is 240 pixels
''' wide. It then fills its labels from global structures and runs the main routine. Any exception
''' sets the global status to 24, logs the details and closes the form.
''' </summary>
Public Class CartonLabelForm
    Dim tmpStr As System.Collections.Generic.List(Of System.Collections.Generic.Dictionary(Of String, String)) 'DataBase処理用
    Dim affected_rows As Integer

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub

    Private Sub frm7026_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strMthNm As String = "frm7026_Load"

        ' Only an exact width of 240 triggers the conversion. Every other width keeps the layout
        ' as built by InitializeComponent.
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width = 240 Then
            resolution.VGAtoQVGA(Me)
        End If

        Try
            '画面表示設定
            Call sDisp7026()
            '２．４．主処理
            Call sMain()

        Catch ex As Exception
            gintStatus = 24
            Call sErrLog(gAppName, strMthNm, ex.ToString)
            Me.Close()
            Exit Sub
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '  機能：主処理
    '-------------------------------------------------------------------------------
    Sub sMain()
    End Sub

    ''------------------------------------------------------------------------------------
    ''  機能：画面表示設定
    ''------------------------------------------------------------------------------------
    Private Sub sDisp7026()

        ' Both texts come from global structures, so they must be filled before this form loads.
        CartonNumberLabel.Text = gstrctPPDisp.strCrtnNo
        wfName.Text = gstrctKDHT.strUserName
    End Sub

End Class

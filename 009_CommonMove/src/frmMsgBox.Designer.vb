Partial Public Class frmMsgBox
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents WarpFrame1 As WarpControl.WarpFrame
    Friend WithEvents wfInput As WarpControl.WarpField
    Friend WithEvents wfMsg As WarpControl.WarpField
    Friend WithEvents wfInfo1 As WarpControl.WarpField
    Friend WithEvents wfInfo2 As WarpControl.WarpField
    Friend WithEvents wfInfo3 As WarpControl.WarpField
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.WarpFrame1 = New WarpControl.WarpFrame
        Me.wfInput = New WarpControl.WarpField
        Me.wfInfo1 = New WarpControl.WarpField
        Me.wfInfo2 = New WarpControl.WarpField
        Me.wfInfo3 = New WarpControl.WarpField
        Me.wfMsg = New WarpControl.WarpField
        Me.WarpFrame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'WarpFrame1
        '
        Me.WarpFrame1.BackColor = 3
        Me.WarpFrame1.Controls.Add(Me.wfMsg)
        Me.WarpFrame1.Controls.Add(Me.wfInfo3)
        Me.WarpFrame1.Controls.Add(Me.wfInfo2)
        Me.WarpFrame1.Controls.Add(Me.wfInfo1)
        Me.WarpFrame1.Controls.Add(Me.wfInput)
        Me.WarpFrame1.Location = New System.Drawing.Point(0, 0)
        Me.WarpFrame1.Name = "WarpFrame1"
        Me.WarpFrame1.Size = New System.Drawing.Size(160, 160)
        Me.WarpFrame1.TabIndex = 0
        Me.WarpFrame1.Text = "WarpFrame1"
        Me.WarpFrame1.UseMacro = False
        Me.WarpFrame1.UseMacroFileName = ""
        '
        'wfInput
        '
        Me.wfInput.BackColor = 3
        Me.wfInput.DecimalPointPosition = 0
        Me.wfInput.Font = New System.Drawing.Font("ＭＳ ゴシック", 22.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.wfInput.ForeColor = 3
        Me.wfInput.Format = ""
        Me.wfInput.InputMode.Secret = True
        Me.wfInput.Length = 1
        Me.wfInput.Location = New System.Drawing.Point(140, 94)
        Me.wfInput.MacroBcr = ""
        Me.wfInput.MacroIn = ""
        Me.wfInput.MacroKey = ""
        Me.wfInput.MacroOut = ""
        Me.wfInput.Name = "wfInput"
        Me.wfInput.Size = New System.Drawing.Size(12, 24)
        Me.wfInput.TabIndex = 9
        '
        'wfInfo1
        '
        Me.wfInfo1.BackColor = 3
        Me.wfInfo1.DecimalPointPosition = 0
        Me.wfInfo1.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.wfInfo1.FontSize = WarpControl.FontSizes.Small
        Me.wfInfo1.Format = ""
        Me.wfInfo1.Length = 20
        Me.wfInfo1.Location = New System.Drawing.Point(0, 28)
        Me.wfInfo1.MacroBcr = ""
        Me.wfInfo1.MacroIn = ""
        Me.wfInfo1.MacroKey = ""
        Me.wfInfo1.MacroOut = ""
        Me.wfInfo1.Name = "wfInfo1"
        Me.wfInfo1.Size = New System.Drawing.Size(160, 16)
        Me.wfInfo1.TabIndex = 10
        '
        'wfInfo2
        '
        Me.wfInfo2.BackColor = 3
        Me.wfInfo2.DecimalPointPosition = 0
        Me.wfInfo2.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.wfInfo2.FontSize = WarpControl.FontSizes.Small
        Me.wfInfo2.Format = ""
        Me.wfInfo2.Length = 20
        Me.wfInfo2.Location = New System.Drawing.Point(0, 44)
        Me.wfInfo2.MacroBcr = ""
        Me.wfInfo2.MacroIn = ""
        Me.wfInfo2.MacroKey = ""
        Me.wfInfo2.MacroOut = ""
        Me.wfInfo2.Name = "wfInfo2"
        Me.wfInfo2.Size = New System.Drawing.Size(160, 16)
        Me.wfInfo2.TabIndex = 11
        '
        'wfInfo3
        '
        Me.wfInfo3.BackColor = 3
        Me.wfInfo3.DecimalPointPosition = 0
        Me.wfInfo3.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.wfInfo3.FontSize = WarpControl.FontSizes.Small
        Me.wfInfo3.Format = ""
        Me.wfInfo3.Length = 20
        Me.wfInfo3.Location = New System.Drawing.Point(0, 60)
        Me.wfInfo3.MacroBcr = ""
        Me.wfInfo3.MacroIn = ""
        Me.wfInfo3.MacroKey = ""
        Me.wfInfo3.MacroOut = ""
        Me.wfInfo3.Name = "wfInfo3"
        Me.wfInfo3.Size = New System.Drawing.Size(160, 16)
        Me.wfInfo3.TabIndex = 12
        '
        'wfMsg
        '
        Me.wfMsg.BackColor = 3
        Me.wfMsg.DecimalPointPosition = 0
        Me.wfMsg.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.wfMsg.FontSize = WarpControl.FontSizes.Small
        Me.wfMsg.Format = ""
        Me.wfMsg.Length = 20
        Me.wfMsg.Location = New System.Drawing.Point(0, 116)
        Me.wfMsg.MacroBcr = ""
        Me.wfMsg.MacroIn = ""
        Me.wfMsg.MacroKey = ""
        Me.wfMsg.MacroOut = ""
        Me.wfMsg.Name = "wfMsg"
        Me.wfMsg.Size = New System.Drawing.Size(160, 16)
        Me.wfMsg.TabIndex = 54
        '
        'frmMsgBox
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(160, 160)
        Me.Controls.Add(Me.WarpFrame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmMsgBox"
        Me.Text = "frm1H70"
        Me.WarpFrame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

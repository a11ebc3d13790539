Partial Public Class frmWrpMsg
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
    Friend WithEvents WarpHWBcr1 As WarpControl.WarpHWBcr
    Friend WithEvents WarpBox1 As WarpControl.WarpBox
    Friend WithEvents WarpField1 As WarpControl.WarpField
    Friend WithEvents WarpField2 As WarpControl.WarpField
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.WarpFrame1 = New WarpControl.WarpFrame
        Me.WarpField1 = New WarpControl.WarpField
        Me.WarpBox1 = New WarpControl.WarpBox
        Me.WarpField2 = New WarpControl.WarpField
        Me.WarpHWBcr1 = New WarpControl.WarpHWBcr
        Me.WarpFrame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'WarpFrame1
        '
        Me.WarpFrame1.BackColor = 3
        Me.WarpFrame1.Controls.Add(Me.WarpField1)
        Me.WarpFrame1.Controls.Add(Me.WarpBox1)
        Me.WarpFrame1.Controls.Add(Me.WarpField2)
        Me.WarpFrame1.Location = New System.Drawing.Point(0, 0)
        Me.WarpFrame1.Name = "WarpFrame1"
        Me.WarpFrame1.TabIndex = 1
        Me.WarpFrame1.Text = "WarpFrame1"
        Me.WarpFrame1.UseMacro = False
        Me.WarpFrame1.UseMacroFileName = ""
        '
        'WarpField1
        '
        Me.WarpField1.BackColor = 3
        Me.WarpField1.DecimalPointPosition = 0
        Me.WarpField1.Font = New System.Drawing.Font("ＭＳ ゴシック", 22.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.WarpField1.Format = ""
        Me.WarpField1.InputMode.Secret = True
        Me.WarpField1.Length = 1
        Me.WarpField1.Location = New System.Drawing.Point(144, 104)
        Me.WarpField1.MacroBcr = ""
        Me.WarpField1.MacroIn = ""
        Me.WarpField1.MacroKey = ""
        Me.WarpField1.MacroOut = ""
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(12, 24)
        Me.WarpField1.TabIndex = 4
        '
        'WarpBox1
        '
        Me.WarpBox1.BackColor = 3
        Me.WarpBox1.BoxType = WarpControl.BoxTypes.Normal
        Me.WarpBox1.DrawMode = WarpControl.DrawModes.Stretch
        Me.WarpBox1.Font = New System.Drawing.Font("ＭＳ ゴシック", 22.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.WarpBox1.ForeColor = 3
        Me.WarpBox1.Image = ""
        Me.WarpBox1.Location = New System.Drawing.Point(0, 32)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(160, 64)
        Me.WarpBox1.TabIndex = 3
        '
        'WarpField2
        '
        Me.WarpField2.BackColor = 3
        Me.WarpField2.DecimalPointPosition = 0
        Me.WarpField2.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.WarpField2.Format = ""
        Me.WarpField2.InputAttribute.Reverse = True
        Me.WarpField2.InputMode.Clear = True
        Me.WarpField2.Length = 12
        Me.WarpField2.Location = New System.Drawing.Point(32, 136)
        Me.WarpField2.MacroBcr = ""
        Me.WarpField2.MacroIn = ""
        Me.WarpField2.MacroKey = ""
        Me.WarpField2.MacroOut = ""
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(120, 20)
        Me.WarpField2.TabIndex = 2
        '
        'WarpHWBcr1
        '
        Me.WarpHWBcr1.Decode.UPC_EAN_JAN = True
        Me.WarpHWBcr1.DiscreteFirstLen = 0
        Me.WarpHWBcr1.DiscreteSecondLen = 0
        Me.WarpHWBcr1.InterleavedFirstLen = 0
        Me.WarpHWBcr1.InterleavedSecondLen = 0
        Me.WarpHWBcr1.OptionCode.SevenCheckForNW7 = False
        Me.WarpHWBcr1.OptionCode.TransferStartStopChar = False
        Me.WarpHWBcr1.OptionCode.UpcToJanConvert = False
        '
        'frmWrpMsg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(0, 0)
        Me.Controls.Add(Me.WarpFrame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmWrpMsg"
        Me.Text = "Form1"
        Me.WarpFrame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

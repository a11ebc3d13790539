<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPMMV1010
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfFrom = New System.Windows.Forms.Label
        Me.wfFromLbl = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfName
        '
        Me.wfName.BackColor = System.Drawing.Color.White
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(2, 303)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        Me.wfName.Text = "Echo System"
        Me.wfName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpBox1
        '
        Me.WarpBox1.BackColor = System.Drawing.Color.White
        Me.WarpBox1.Location = New System.Drawing.Point(2, 273)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfFrom
        '
        Me.wfFrom.BackColor = System.Drawing.Color.White
        Me.wfFrom.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfFrom.Location = New System.Drawing.Point(0, 141)
        Me.wfFrom.Name = "wfFrom"
        Me.wfFrom.Size = New System.Drawing.Size(475, 38)
        Me.wfFrom.Text = "XXXXXXXXXXXXXXX"
        Me.wfFrom.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfFromLbl
        '
        Me.wfFromLbl.BackColor = System.Drawing.Color.White
        Me.wfFromLbl.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfFromLbl.Location = New System.Drawing.Point(0, 102)
        Me.wfFromLbl.Name = "wfFromLbl"
        Me.wfFromLbl.Size = New System.Drawing.Size(475, 38)
        Me.wfFromLbl.Text = "From"
        '
        'frmPMMV1010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfFromLbl)
        Me.Controls.Add(Me.wfFrom)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Name = "frmPMMV1010"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfFrom As System.Windows.Forms.Label
    Friend WithEvents wfFromLbl As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CartonForm
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドして、コンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.WarpField10 = New System.Windows.Forms.Label
        Me.wfCarton = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(2, 303)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'WarpBox1
        '
        Me.WarpBox1.Location = New System.Drawing.Point(2, 273)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'WarpField10
        '
        Me.WarpField10.BackColor = System.Drawing.Color.White
        Me.WarpField10.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField10.Location = New System.Drawing.Point(0, 0)
        Me.WarpField10.Name = "WarpField10"
        Me.WarpField10.Size = New System.Drawing.Size(182, 48)
        Me.WarpField10.Text = "Carton-No"
        '
        'wfCarton
        '
        Me.wfCarton.BackColor = System.Drawing.Color.White
        Me.wfCarton.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCarton.Location = New System.Drawing.Point(0, 60)
        Me.wfCarton.Name = "wfCarton"
        Me.wfCarton.Size = New System.Drawing.Size(475, 48)
        Me.wfCarton.Text = "ZZZZ9"
        Me.wfCarton.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CartonForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfCarton)
        Me.Controls.Add(Me.WarpField10)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Name = "CartonForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents WarpField10 As System.Windows.Forms.Label
    Friend WithEvents wfCarton As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm3010
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.wfLocation = New System.Windows.Forms.Label
        Me.WarpField2 = New System.Windows.Forms.Label
        Me.wfTitle = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfName
        '
        Me.wfName.BackColor = System.Drawing.Color.White
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 303)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'WarpBox1
        '
        Me.WarpBox1.BackColor = System.Drawing.Color.White
        Me.WarpBox1.Location = New System.Drawing.Point(0, 273)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfLocation
        '
        Me.wfLocation.BackColor = System.Drawing.Color.White
        Me.wfLocation.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLocation.Location = New System.Drawing.Point(101, 48)
        Me.wfLocation.Name = "wfLocation"
        Me.wfLocation.Size = New System.Drawing.Size(353, 48)
        Me.wfLocation.Text = "XX-XXX"
        Me.wfLocation.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField2
        '
        Me.WarpField2.BackColor = System.Drawing.Color.White
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(0, 48)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(100, 48)
        Me.WarpField2.Text = "Location"
        '
        'wfTitle
        '
        Me.wfTitle.BackColor = System.Drawing.Color.White
        Me.wfTitle.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfTitle.Location = New System.Drawing.Point(0, 0)
        Me.wfTitle.Name = "wfTitle"
        Me.wfTitle.Size = New System.Drawing.Size(475, 38)
        '
        'frm3010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfTitle)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfLocation)
        Me.Controls.Add(Me.WarpField2)
        Me.Name = "frm3010"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfLocation As System.Windows.Forms.Label
    Friend WithEvents WarpField2 As System.Windows.Forms.Label
    Friend WithEvents wfTitle As System.Windows.Forms.Label
End Class

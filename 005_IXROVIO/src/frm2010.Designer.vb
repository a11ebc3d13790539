<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm2010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm2010))
        Me.wfTitle = New System.Windows.Forms.Label
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.wfLocation = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfTitle
        '
        Me.wfTitle.BackColor = System.Drawing.Color.White
        Me.wfTitle.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfTitle.Location = New System.Drawing.Point(0, 0)
        Me.wfTitle.Name = "wfTitle"
        Me.wfTitle.Size = New System.Drawing.Size(475, 32)
        Me.wfTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField3
        '
        Me.WarpField3.BackColor = System.Drawing.Color.White
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(0, 44)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(475, 38)
        Me.WarpField3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfLocation
        '
        Me.wfLocation.BackColor = System.Drawing.Color.White
        Me.wfLocation.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfLocation.Location = New System.Drawing.Point(0, 97)
        Me.wfLocation.Name = "wfLocation"
        Me.wfLocation.Size = New System.Drawing.Size(475, 48)
        Me.wfLocation.Text = "X - XXXX"
        Me.wfLocation.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpBox1
        '
        Me.WarpBox1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom
        Me.WarpBox1.Image = CType(resources.GetObject("WarpBox1.Image"), System.Drawing.Image)
        Me.WarpBox1.Location = New System.Drawing.Point(0, 267)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 24)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 294)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 32)
        '
        'frm2010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfLocation)
        Me.Controls.Add(Me.WarpField3)
        Me.Controls.Add(Me.wfTitle)
        Me.Name = "frm2010"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfTitle As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents wfLocation As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
End Class

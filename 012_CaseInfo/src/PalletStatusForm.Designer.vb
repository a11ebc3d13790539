<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PalletStatusForm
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
        Me.MscLabel = New System.Windows.Forms.Label
        Me.wfCaseNo = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfName = New System.Windows.Forms.Label
        Me.PntLabel = New System.Windows.Forms.Label
        Me.TrmLabel = New System.Windows.Forms.Label
        Me.wfLine = New System.Windows.Forms.Label
        Me.wfSeq = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'MscLabel
        '
        Me.MscLabel.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.MscLabel.Location = New System.Drawing.Point(0, 109)
        Me.MscLabel.Name = "MscLabel"
        Me.MscLabel.Size = New System.Drawing.Size(197, 44)
        Me.MscLabel.Text = "XXXX-XXX"
        '
        'wfCaseNo
        '
        Me.wfCaseNo.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfCaseNo.Location = New System.Drawing.Point(0, 153)
        Me.wfCaseNo.Name = "wfCaseNo"
        Me.wfCaseNo.Size = New System.Drawing.Size(475, 44)
        Me.wfCaseNo.Text = "XXX-XX-XX"
        '
        'WarpBox1
        '
        Me.WarpBox1.Location = New System.Drawing.Point(0, 223)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 253)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'PntLabel
        '
        Me.PntLabel.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.PntLabel.Location = New System.Drawing.Point(192, 109)
        Me.PntLabel.Name = "PntLabel"
        Me.PntLabel.Size = New System.Drawing.Size(107, 44)
        Me.PntLabel.Text = "XXX"
        Me.PntLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TrmLabel
        '
        Me.TrmLabel.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.TrmLabel.Location = New System.Drawing.Point(294, 109)
        Me.TrmLabel.Name = "TrmLabel"
        Me.TrmLabel.Size = New System.Drawing.Size(107, 44)
        Me.TrmLabel.Text = "XXX"
        Me.TrmLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfLine
        '
        Me.wfLine.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfLine.Location = New System.Drawing.Point(24, 65)
        Me.wfLine.Name = "wfLine"
        Me.wfLine.Size = New System.Drawing.Size(91, 44)
        Me.wfLine.Text = "XX"
        '
        'wfSeq
        '
        Me.wfSeq.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfSeq.Location = New System.Drawing.Point(192, 65)
        Me.wfSeq.Name = "wfSeq"
        Me.wfSeq.Size = New System.Drawing.Size(107, 44)
        Me.wfSeq.Text = "999"
        Me.wfSeq.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PalletStatusForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfSeq)
        Me.Controls.Add(Me.wfLine)
        Me.Controls.Add(Me.TrmLabel)
        Me.Controls.Add(Me.PntLabel)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.wfCaseNo)
        Me.Controls.Add(Me.MscLabel)
        Me.Name = "PalletStatusForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MscLabel As System.Windows.Forms.Label
    Friend WithEvents wfCaseNo As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents PntLabel As System.Windows.Forms.Label
    Friend WithEvents TrmLabel As System.Windows.Forms.Label
    Friend WithEvents wfLine As System.Windows.Forms.Label
    Friend WithEvents wfSeq As System.Windows.Forms.Label
End Class

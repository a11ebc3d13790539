<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PackingScreenForm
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
        Me.MscValueLabel2 = New System.Windows.Forms.Label
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.MscValueLabel1 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.TrmValueLabel = New System.Windows.Forms.Label
        Me.PntValueLabel = New System.Windows.Forms.Label
        Me.WarpField9 = New System.Windows.Forms.Label
        Me.CaseNoValueLabel3 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.CaseNoValueLabel2 = New System.Windows.Forms.Label
        Me.WarpField4 = New System.Windows.Forms.Label
        Me.CaseNoValueLabel1 = New System.Windows.Forms.Label
        Me.WarpField8 = New System.Windows.Forms.Label
        Me.wfCartonNo = New System.Windows.Forms.Label
        Me.WarpField10 = New System.Windows.Forms.Label
        Me.wfType = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'MscValueLabel2
        '
        Me.MscValueLabel2.BackColor = System.Drawing.Color.White
        Me.MscValueLabel2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.MscValueLabel2.Location = New System.Drawing.Point(282, 0)
        Me.MscValueLabel2.Name = "MscValueLabel2"
        Me.MscValueLabel2.Size = New System.Drawing.Size(110, 48)
        Me.MscValueLabel2.Text = "XX"
        Me.MscValueLabel2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(262, 0)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(20, 48)
        Me.WarpField7.Text = "-"
        Me.WarpField7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MscValueLabel1
        '
        Me.MscValueLabel1.BackColor = System.Drawing.Color.White
        Me.MscValueLabel1.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.MscValueLabel1.Location = New System.Drawing.Point(122, 0)
        Me.MscValueLabel1.Name = "MscValueLabel1"
        Me.MscValueLabel1.Size = New System.Drawing.Size(140, 48)
        Me.MscValueLabel1.Text = "XXXX"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 48)
        Me.Label1.Text = "MSC"
        '
        'WarpField3
        '
        Me.WarpField3.BackColor = System.Drawing.Color.White
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(282, 49)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(86, 48)
        Me.WarpField3.Text = "TRM"
        '
        'TrmValueLabel
        '
        Me.TrmValueLabel.BackColor = System.Drawing.Color.White
        Me.TrmValueLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.TrmValueLabel.Location = New System.Drawing.Point(365, 49)
        Me.TrmValueLabel.Name = "TrmValueLabel"
        Me.TrmValueLabel.Size = New System.Drawing.Size(110, 48)
        Me.TrmValueLabel.Text = "XXX"
        Me.TrmValueLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PntValueLabel
        '
        Me.PntValueLabel.BackColor = System.Drawing.Color.White
        Me.PntValueLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.PntValueLabel.Location = New System.Drawing.Point(122, 49)
        Me.PntValueLabel.Name = "PntValueLabel"
        Me.PntValueLabel.Size = New System.Drawing.Size(110, 48)
        Me.PntValueLabel.Text = "XXX"
        '
        'WarpField9
        '
        Me.WarpField9.BackColor = System.Drawing.Color.White
        Me.WarpField9.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField9.Location = New System.Drawing.Point(0, 49)
        Me.WarpField9.Name = "WarpField9"
        Me.WarpField9.Size = New System.Drawing.Size(69, 48)
        Me.WarpField9.Text = "PNT"
        '
        'CaseNoValueLabel3
        '
        Me.CaseNoValueLabel3.BackColor = System.Drawing.Color.White
        Me.CaseNoValueLabel3.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CaseNoValueLabel3.Location = New System.Drawing.Point(342, 98)
        Me.CaseNoValueLabel3.Name = "CaseNoValueLabel3"
        Me.CaseNoValueLabel3.Size = New System.Drawing.Size(80, 48)
        Me.CaseNoValueLabel3.Text = "99"
        Me.CaseNoValueLabel3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(322, 98)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(20, 48)
        Me.Label9.Text = "-"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CaseNoValueLabel2
        '
        Me.CaseNoValueLabel2.BackColor = System.Drawing.Color.White
        Me.CaseNoValueLabel2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CaseNoValueLabel2.Location = New System.Drawing.Point(242, 98)
        Me.CaseNoValueLabel2.Name = "CaseNoValueLabel2"
        Me.CaseNoValueLabel2.Size = New System.Drawing.Size(80, 48)
        Me.CaseNoValueLabel2.Text = "XX"
        Me.CaseNoValueLabel2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField4
        '
        Me.WarpField4.BackColor = System.Drawing.Color.White
        Me.WarpField4.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField4.Location = New System.Drawing.Point(222, 98)
        Me.WarpField4.Name = "WarpField4"
        Me.WarpField4.Size = New System.Drawing.Size(20, 48)
        Me.WarpField4.Text = "-"
        Me.WarpField4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CaseNoValueLabel1
        '
        Me.CaseNoValueLabel1.BackColor = System.Drawing.Color.White
        Me.CaseNoValueLabel1.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CaseNoValueLabel1.Location = New System.Drawing.Point(122, 98)
        Me.CaseNoValueLabel1.Name = "CaseNoValueLabel1"
        Me.CaseNoValueLabel1.Size = New System.Drawing.Size(100, 48)
        Me.CaseNoValueLabel1.Text = "999"
        '
        'WarpField8
        '
        Me.WarpField8.BackColor = System.Drawing.Color.White
        Me.WarpField8.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField8.Location = New System.Drawing.Point(0, 98)
        Me.WarpField8.Name = "WarpField8"
        Me.WarpField8.Size = New System.Drawing.Size(100, 48)
        Me.WarpField8.Text = "Case-No"
        '
        'wfCartonNo
        '
        Me.wfCartonNo.BackColor = System.Drawing.Color.White
        Me.wfCartonNo.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCartonNo.Location = New System.Drawing.Point(122, 148)
        Me.wfCartonNo.Name = "wfCartonNo"
        Me.wfCartonNo.Size = New System.Drawing.Size(160, 48)
        Me.wfCartonNo.Text = "ZZZZ9"
        '
        'WarpField10
        '
        Me.WarpField10.BackColor = System.Drawing.Color.White
        Me.WarpField10.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField10.Location = New System.Drawing.Point(0, 148)
        Me.WarpField10.Name = "WarpField10"
        Me.WarpField10.Size = New System.Drawing.Size(109, 48)
        Me.WarpField10.Text = "Carton-No "
        '
        'wfType
        '
        Me.wfType.BackColor = System.Drawing.Color.White
        Me.wfType.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfType.Location = New System.Drawing.Point(122, 197)
        Me.wfType.Name = "wfType"
        Me.wfType.Size = New System.Drawing.Size(160, 48)
        Me.wfType.Text = "XXX"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(0, 197)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 48)
        Me.Label3.Text = "Type"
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
        'PackingScreenForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.wfCartonNo)
        Me.Controls.Add(Me.WarpField10)
        Me.Controls.Add(Me.CaseNoValueLabel3)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.CaseNoValueLabel2)
        Me.Controls.Add(Me.WarpField4)
        Me.Controls.Add(Me.CaseNoValueLabel1)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.WarpField3)
        Me.Controls.Add(Me.TrmValueLabel)
        Me.Controls.Add(Me.PntValueLabel)
        Me.Controls.Add(Me.WarpField9)
        Me.Controls.Add(Me.MscValueLabel2)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.MscValueLabel1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "PackingScreenForm"

        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MscValueLabel2 As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents MscValueLabel1 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents TrmValueLabel As System.Windows.Forms.Label
    Friend WithEvents PntValueLabel As System.Windows.Forms.Label
    Friend WithEvents WarpField9 As System.Windows.Forms.Label
    Friend WithEvents CaseNoValueLabel3 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CaseNoValueLabel2 As System.Windows.Forms.Label
    Friend WithEvents WarpField4 As System.Windows.Forms.Label
    Friend WithEvents CaseNoValueLabel1 As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents wfCartonNo As System.Windows.Forms.Label
    Friend WithEvents WarpField10 As System.Windows.Forms.Label
    Friend WithEvents wfType As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CaseScanForm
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
        Me.CountLabel = New System.Windows.Forms.Label
        Me.WarpField1 = New System.Windows.Forms.Label
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.TrmLabel = New System.Windows.Forms.Label
        Me.PntLabel = New System.Windows.Forms.Label
        Me.WarpField9 = New System.Windows.Forms.Label
        Me.MscPart2Label = New System.Windows.Forms.Label
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.MscPart1Label = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.CaseNoPart3Label = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.CaseNoPart2Label = New System.Windows.Forms.Label
        Me.WarpField4 = New System.Windows.Forms.Label
        Me.CaseNoPart1Label = New System.Windows.Forms.Label
        Me.WarpField8 = New System.Windows.Forms.Label
        Me.WarpField12 = New System.Windows.Forms.Label
        Me.CartonToLabel = New System.Windows.Forms.Label
        Me.wfCrtnFrom = New System.Windows.Forms.Label
        Me.WarpField10 = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'CountLabel
        '
        Me.CountLabel.BackColor = System.Drawing.Color.White
        Me.CountLabel.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.CountLabel.Location = New System.Drawing.Point(242, 0)
        Me.CountLabel.Name = "CountLabel"
        Me.CountLabel.Size = New System.Drawing.Size(80, 48)
        Me.CountLabel.Text = "99"
        Me.CountLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField1
        '
        Me.WarpField1.BackColor = System.Drawing.Color.White
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(0, 0)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(240, 48)
        Me.WarpField1.Text = "Tag Scan"
        '
        'WarpField3
        '
        Me.WarpField3.BackColor = System.Drawing.Color.White
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(381, 52)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(60, 24)
        Me.WarpField3.Text = "TRM"
        '
        'TrmLabel
        '
        Me.TrmLabel.BackColor = System.Drawing.Color.White
        Me.TrmLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.TrmLabel.Location = New System.Drawing.Point(368, 76)
        Me.TrmLabel.Name = "TrmLabel"
        Me.TrmLabel.Size = New System.Drawing.Size(110, 48)
        Me.TrmLabel.Text = "XXX"
        Me.TrmLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PntLabel
        '
        Me.PntLabel.BackColor = System.Drawing.Color.White
        Me.PntLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.PntLabel.Location = New System.Drawing.Point(270, 76)
        Me.PntLabel.Name = "PntLabel"
        Me.PntLabel.Size = New System.Drawing.Size(110, 48)
        Me.PntLabel.Text = "XXX"
        Me.PntLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField9
        '
        Me.WarpField9.BackColor = System.Drawing.Color.White
        Me.WarpField9.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField9.Location = New System.Drawing.Point(277, 51)
        Me.WarpField9.Name = "WarpField9"
        Me.WarpField9.Size = New System.Drawing.Size(50, 24)
        Me.WarpField9.Text = "PNT"
        '
        'MscPart2Label
        '
        Me.MscPart2Label.BackColor = System.Drawing.Color.White
        Me.MscPart2Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.MscPart2Label.Location = New System.Drawing.Point(160, 76)
        Me.MscPart2Label.Name = "MscPart2Label"
        Me.MscPart2Label.Size = New System.Drawing.Size(110, 48)
        Me.MscPart2Label.Text = "XXX"
        Me.MscPart2Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(140, 76)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(20, 48)
        Me.WarpField7.Text = "-"
        Me.WarpField7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MscPart1Label
        '
        Me.MscPart1Label.BackColor = System.Drawing.Color.White
        Me.MscPart1Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.MscPart1Label.Location = New System.Drawing.Point(0, 76)
        Me.MscPart1Label.Name = "MscPart1Label"
        Me.MscPart1Label.Size = New System.Drawing.Size(140, 48)
        Me.MscPart1Label.Text = "XXX"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(0, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 24)
        Me.Label1.Text = "MSC"
        '
        'CaseNoPart3Label
        '
        Me.CaseNoPart3Label.BackColor = System.Drawing.Color.White
        Me.CaseNoPart3Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CaseNoPart3Label.Location = New System.Drawing.Point(222, 152)
        Me.CaseNoPart3Label.Name = "CaseNoPart3Label"
        Me.CaseNoPart3Label.Size = New System.Drawing.Size(80, 48)
        Me.CaseNoPart3Label.Text = "99"
        Me.CaseNoPart3Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(202, 152)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(20, 48)
        Me.Label9.Text = "-"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CaseNoPart2Label
        '
        Me.CaseNoPart2Label.BackColor = System.Drawing.Color.White
        Me.CaseNoPart2Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CaseNoPart2Label.Location = New System.Drawing.Point(122, 152)
        Me.CaseNoPart2Label.Name = "CaseNoPart2Label"
        Me.CaseNoPart2Label.Size = New System.Drawing.Size(80, 48)
        Me.CaseNoPart2Label.Text = "XX"
        Me.CaseNoPart2Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField4
        '
        Me.WarpField4.BackColor = System.Drawing.Color.White
        Me.WarpField4.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField4.Location = New System.Drawing.Point(102, 152)
        Me.WarpField4.Name = "WarpField4"
        Me.WarpField4.Size = New System.Drawing.Size(20, 48)
        Me.WarpField4.Text = "-"
        Me.WarpField4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CaseNoPart1Label
        '
        Me.CaseNoPart1Label.BackColor = System.Drawing.Color.White
        Me.CaseNoPart1Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CaseNoPart1Label.Location = New System.Drawing.Point(2, 152)
        Me.CaseNoPart1Label.Name = "CaseNoPart1Label"
        Me.CaseNoPart1Label.Size = New System.Drawing.Size(100, 48)
        Me.CaseNoPart1Label.Text = "999"
        Me.CaseNoPart1Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField8
        '
        Me.WarpField8.BackColor = System.Drawing.Color.White
        Me.WarpField8.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField8.Location = New System.Drawing.Point(2, 127)
        Me.WarpField8.Name = "WarpField8"
        Me.WarpField8.Size = New System.Drawing.Size(100, 24)
        Me.WarpField8.Text = "Case-No"
        '
        'WarpField12
        '
        Me.WarpField12.BackColor = System.Drawing.Color.White
        Me.WarpField12.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField12.Location = New System.Drawing.Point(166, 228)
        Me.WarpField12.Name = "WarpField12"
        Me.WarpField12.Size = New System.Drawing.Size(20, 48)
        Me.WarpField12.Text = "-"
        Me.WarpField12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CartonToLabel
        '
        Me.CartonToLabel.BackColor = System.Drawing.Color.White
        Me.CartonToLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CartonToLabel.Location = New System.Drawing.Point(187, 228)
        Me.CartonToLabel.Name = "CartonToLabel"
        Me.CartonToLabel.Size = New System.Drawing.Size(160, 48)
        Me.CartonToLabel.Text = "XXXXX"
        Me.CartonToLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCrtnFrom
        '
        Me.wfCrtnFrom.BackColor = System.Drawing.Color.White
        Me.wfCrtnFrom.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCrtnFrom.Location = New System.Drawing.Point(0, 228)
        Me.wfCrtnFrom.Name = "wfCrtnFrom"
        Me.wfCrtnFrom.Size = New System.Drawing.Size(160, 48)
        Me.wfCrtnFrom.Text = "XXXXX"
        Me.wfCrtnFrom.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField10
        '
        Me.WarpField10.BackColor = System.Drawing.Color.White
        Me.WarpField10.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField10.Location = New System.Drawing.Point(0, 204)
        Me.WarpField10.Name = "WarpField10"
        Me.WarpField10.Size = New System.Drawing.Size(475, 24)
        Me.WarpField10.Text = "CartonNo                from      To"
        '
        'WarpBox1
        '
        Me.WarpBox1.BackColor = System.Drawing.Color.White
        Me.WarpBox1.Location = New System.Drawing.Point(0, 286)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfName
        '
        Me.wfName.BackColor = System.Drawing.Color.White
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 316)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'CaseScanForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.CountLabel)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.WarpField3)
        Me.Controls.Add(Me.TrmLabel)
        Me.Controls.Add(Me.PntLabel)
        Me.Controls.Add(Me.WarpField9)
        Me.Controls.Add(Me.MscPart2Label)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.MscPart1Label)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CaseNoPart3Label)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.CaseNoPart2Label)
        Me.Controls.Add(Me.WarpField4)
        Me.Controls.Add(Me.CaseNoPart1Label)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.WarpField12)
        Me.Controls.Add(Me.CartonToLabel)
        Me.Controls.Add(Me.wfCrtnFrom)
        Me.Controls.Add(Me.WarpField10)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfName)
        Me.Name = "CaseScanForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents TrmLabel As System.Windows.Forms.Label
    Friend WithEvents PntLabel As System.Windows.Forms.Label
    Friend WithEvents WarpField9 As System.Windows.Forms.Label
    Friend WithEvents MscPart2Label As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents MscPart1Label As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CaseNoPart3Label As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CaseNoPart2Label As System.Windows.Forms.Label
    Friend WithEvents WarpField4 As System.Windows.Forms.Label
    Friend WithEvents CaseNoPart1Label As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents WarpField12 As System.Windows.Forms.Label
    Friend WithEvents CartonToLabel As System.Windows.Forms.Label
    Friend WithEvents wfCrtnFrom As System.Windows.Forms.Label
    Friend WithEvents WarpField10 As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CartonLabelForm3
    Inherits System.Windows.Forms.Form

    'Form 은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.TrmValueLabel = New System.Windows.Forms.Label
        Me.PntValueLabel = New System.Windows.Forms.Label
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
        Me.CreatedToLabel = New System.Windows.Forms.Label
        Me.wfCrtnFrom = New System.Windows.Forms.Label
        Me.WarpField10 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'WarpBox1
        '
        Me.WarpBox1.BackColor = System.Drawing.Color.White
        Me.WarpBox1.Location = New System.Drawing.Point(0, 236)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 96)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfName
        '
        Me.wfName.BackColor = System.Drawing.Color.White
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 334)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'WarpField3
        '
        Me.WarpField3.BackColor = System.Drawing.Color.White
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(381, 3)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(60, 24)
        Me.WarpField3.Text = "TRM"
        '
        'TrmValueLabel
        '
        Me.TrmValueLabel.BackColor = System.Drawing.Color.White
        Me.TrmValueLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.TrmValueLabel.Location = New System.Drawing.Point(368, 27)
        Me.TrmValueLabel.Name = "TrmValueLabel"
        Me.TrmValueLabel.Size = New System.Drawing.Size(110, 48)
        Me.TrmValueLabel.Text = "XXX"
        Me.TrmValueLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PntValueLabel
        '
        Me.PntValueLabel.BackColor = System.Drawing.Color.White
        Me.PntValueLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.PntValueLabel.Location = New System.Drawing.Point(270, 27)
        Me.PntValueLabel.Name = "PntValueLabel"
        Me.PntValueLabel.Size = New System.Drawing.Size(110, 48)
        Me.PntValueLabel.Text = "XXX"
        Me.PntValueLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField9
        '
        Me.WarpField9.BackColor = System.Drawing.Color.White
        Me.WarpField9.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField9.Location = New System.Drawing.Point(277, 2)
        Me.WarpField9.Name = "WarpField9"
        Me.WarpField9.Size = New System.Drawing.Size(50, 24)
        Me.WarpField9.Text = "PNT"
        '
        'MscPart2Label
        '
        Me.MscPart2Label.BackColor = System.Drawing.Color.White
        Me.MscPart2Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.MscPart2Label.Location = New System.Drawing.Point(160, 27)
        Me.MscPart2Label.Name = "MscPart2Label"
        Me.MscPart2Label.Size = New System.Drawing.Size(110, 48)
        Me.MscPart2Label.Text = "XXX"
        Me.MscPart2Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(140, 27)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(20, 48)
        Me.WarpField7.Text = "-"
        Me.WarpField7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MscPart1Label
        '
        Me.MscPart1Label.BackColor = System.Drawing.Color.White
        Me.MscPart1Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.MscPart1Label.Location = New System.Drawing.Point(0, 27)
        Me.MscPart1Label.Name = "MscPart1Label"
        Me.MscPart1Label.Size = New System.Drawing.Size(140, 48)
        Me.MscPart1Label.Text = "XXX"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(0, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 24)
        Me.Label1.Text = "MSC"
        '
        'CaseNoPart3Label
        '
        Me.CaseNoPart3Label.BackColor = System.Drawing.Color.White
        Me.CaseNoPart3Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CaseNoPart3Label.Location = New System.Drawing.Point(222, 103)
        Me.CaseNoPart3Label.Name = "CaseNoPart3Label"
        Me.CaseNoPart3Label.Size = New System.Drawing.Size(80, 48)
        Me.CaseNoPart3Label.Text = "99"
        Me.CaseNoPart3Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(202, 103)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(20, 48)
        Me.Label9.Text = "-"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CaseNoPart2Label
        '
        Me.CaseNoPart2Label.BackColor = System.Drawing.Color.White
        Me.CaseNoPart2Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CaseNoPart2Label.Location = New System.Drawing.Point(122, 103)
        Me.CaseNoPart2Label.Name = "CaseNoPart2Label"
        Me.CaseNoPart2Label.Size = New System.Drawing.Size(80, 48)
        Me.CaseNoPart2Label.Text = "XX"
        Me.CaseNoPart2Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField4
        '
        Me.WarpField4.BackColor = System.Drawing.Color.White
        Me.WarpField4.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField4.Location = New System.Drawing.Point(102, 103)
        Me.WarpField4.Name = "WarpField4"
        Me.WarpField4.Size = New System.Drawing.Size(20, 48)
        Me.WarpField4.Text = "-"
        Me.WarpField4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CaseNoPart1Label
        '
        Me.CaseNoPart1Label.BackColor = System.Drawing.Color.White
        Me.CaseNoPart1Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CaseNoPart1Label.Location = New System.Drawing.Point(2, 103)
        Me.CaseNoPart1Label.Name = "CaseNoPart1Label"
        Me.CaseNoPart1Label.Size = New System.Drawing.Size(100, 48)
        Me.CaseNoPart1Label.Text = "999"
        Me.CaseNoPart1Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField8
        '
        Me.WarpField8.BackColor = System.Drawing.Color.White
        Me.WarpField8.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField8.Location = New System.Drawing.Point(2, 78)
        Me.WarpField8.Name = "WarpField8"
        Me.WarpField8.Size = New System.Drawing.Size(100, 24)
        Me.WarpField8.Text = "Case-No"
        '
        'WarpField12
        '
        Me.WarpField12.BackColor = System.Drawing.Color.White
        Me.WarpField12.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField12.Location = New System.Drawing.Point(166, 179)
        Me.WarpField12.Name = "WarpField12"
        Me.WarpField12.Size = New System.Drawing.Size(20, 48)
        Me.WarpField12.Text = "-"
        Me.WarpField12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CreatedToLabel
        '
        Me.CreatedToLabel.BackColor = System.Drawing.Color.White
        Me.CreatedToLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CreatedToLabel.Location = New System.Drawing.Point(187, 179)
        Me.CreatedToLabel.Name = "CreatedToLabel"
        Me.CreatedToLabel.Size = New System.Drawing.Size(160, 48)
        Me.CreatedToLabel.Text = "XXXXX"
        Me.CreatedToLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCrtnFrom
        '
        Me.wfCrtnFrom.BackColor = System.Drawing.Color.White
        Me.wfCrtnFrom.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCrtnFrom.Location = New System.Drawing.Point(0, 179)
        Me.wfCrtnFrom.Name = "wfCrtnFrom"
        Me.wfCrtnFrom.Size = New System.Drawing.Size(160, 48)
        Me.wfCrtnFrom.Text = "XXXXX"
        Me.wfCrtnFrom.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField10
        '
        Me.WarpField10.BackColor = System.Drawing.Color.White
        Me.WarpField10.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField10.Location = New System.Drawing.Point(0, 155)
        Me.WarpField10.Name = "WarpField10"
        Me.WarpField10.Size = New System.Drawing.Size(475, 24)
        Me.WarpField10.Text = "CartonNo                from      To"
        '
        'CartonLabelForm3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.WarpField3)
        Me.Controls.Add(Me.TrmValueLabel)
        Me.Controls.Add(Me.PntValueLabel)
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
        Me.Controls.Add(Me.CreatedToLabel)
        Me.Controls.Add(Me.wfCrtnFrom)
        Me.Controls.Add(Me.WarpField10)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfName)
        Me.Name = "CartonLabelForm3"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents TrmValueLabel As System.Windows.Forms.Label
    Friend WithEvents PntValueLabel As System.Windows.Forms.Label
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
    Friend WithEvents CreatedToLabel As System.Windows.Forms.Label
    Friend WithEvents wfCrtnFrom As System.Windows.Forms.Label
    Friend WithEvents WarpField10 As System.Windows.Forms.Label
End Class

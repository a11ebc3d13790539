<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CaseInfoForm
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
        Me.wfCntOfCase = New System.Windows.Forms.Label
        Me.wfCaseNo = New System.Windows.Forms.Label
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.WarpField10 = New System.Windows.Forms.Label
        Me.MscLabel = New System.Windows.Forms.Label
        Me.PntLabel = New System.Windows.Forms.Label
        Me.TrmLabel = New System.Windows.Forms.Label
        Me.WarpField5 = New System.Windows.Forms.Label
        Me.WarpField6 = New System.Windows.Forms.Label
        Me.WarpField8 = New System.Windows.Forms.Label
        Me.wfLine = New System.Windows.Forms.Label
        Me.WarpField1 = New System.Windows.Forms.Label
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.wfLine2 = New System.Windows.Forms.Label
        Me.wfSeq = New System.Windows.Forms.Label
        Me.WarpField2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 270)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'WarpBox1
        '
        Me.WarpBox1.Location = New System.Drawing.Point(0, 240)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfCntOfCase
        '
        Me.wfCntOfCase.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfCntOfCase.Location = New System.Drawing.Point(375, 205)
        Me.wfCntOfCase.Name = "wfCntOfCase"
        Me.wfCntOfCase.Size = New System.Drawing.Size(100, 32)
        Me.wfCntOfCase.Text = "ZZZZ9"
        '
        'wfCaseNo
        '
        Me.wfCaseNo.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfCaseNo.Location = New System.Drawing.Point(16, 205)
        Me.wfCaseNo.Name = "wfCaseNo"
        Me.wfCaseNo.Size = New System.Drawing.Size(200, 32)
        Me.wfCaseNo.Text = "999-XX-99"
        '
        'WarpField7
        '
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(0, 171)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(100, 24)
        Me.WarpField7.Text = "CaseNo"
        '
        'WarpField10
        '
        Me.WarpField10.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField10.Location = New System.Drawing.Point(343, 171)
        Me.WarpField10.Name = "WarpField10"
        Me.WarpField10.Size = New System.Drawing.Size(100, 24)
        Me.WarpField10.Text = "#ofCase"
        '
        'MscLabel
        '
        Me.MscLabel.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.MscLabel.Location = New System.Drawing.Point(0, 125)
        Me.MscLabel.Name = "MscLabel"
        Me.MscLabel.Size = New System.Drawing.Size(197, 44)
        Me.MscLabel.Text = "XXXX-XXX"
        '
        'PntLabel
        '
        Me.PntLabel.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.PntLabel.Location = New System.Drawing.Point(256, 125)
        Me.PntLabel.Name = "PntLabel"
        Me.PntLabel.Size = New System.Drawing.Size(107, 44)
        Me.PntLabel.Text = "XXX"
        '
        'TrmLabel
        '
        Me.TrmLabel.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.TrmLabel.Location = New System.Drawing.Point(369, 125)
        Me.TrmLabel.Name = "TrmLabel"
        Me.TrmLabel.Size = New System.Drawing.Size(107, 44)
        Me.TrmLabel.Text = "XXX"
        '
        'WarpField5
        '
        Me.WarpField5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField5.Location = New System.Drawing.Point(0, 100)
        Me.WarpField5.Name = "WarpField5"
        Me.WarpField5.Size = New System.Drawing.Size(100, 24)
        Me.WarpField5.Text = "MSC"
        '
        'WarpField6
        '
        Me.WarpField6.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField6.Location = New System.Drawing.Point(263, 100)
        Me.WarpField6.Name = "WarpField6"
        Me.WarpField6.Size = New System.Drawing.Size(100, 24)
        Me.WarpField6.Text = "PNT"
        '
        'WarpField8
        '
        Me.WarpField8.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField8.Location = New System.Drawing.Point(378, 100)
        Me.WarpField8.Name = "WarpField8"
        Me.WarpField8.Size = New System.Drawing.Size(100, 24)
        Me.WarpField8.Text = "TRM"
        '
        'wfLine
        '
        Me.wfLine.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLine.Location = New System.Drawing.Point(45, 33)
        Me.wfLine.Name = "wfLine"
        Me.wfLine.Size = New System.Drawing.Size(80, 56)
        Me.wfLine.Text = "XX"
        Me.wfLine.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField1
        '
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(16, 0)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(100, 24)
        Me.WarpField1.Text = "Line"
        '
        'WarpField3
        '
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(152, 33)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(80, 56)
        Me.WarpField3.Text = "-"
        Me.WarpField3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfLine2
        '
        Me.wfLine2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLine2.Location = New System.Drawing.Point(243, 33)
        Me.wfLine2.Name = "wfLine2"
        Me.wfLine2.Size = New System.Drawing.Size(80, 56)
        Me.wfLine2.Text = "XX"
        Me.wfLine2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSeq
        '
        Me.wfSeq.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfSeq.Location = New System.Drawing.Point(356, 33)
        Me.wfSeq.Name = "wfSeq"
        Me.wfSeq.Size = New System.Drawing.Size(100, 56)
        Me.wfSeq.Text = "999"
        Me.wfSeq.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField2
        '
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(343, 0)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(100, 32)
        Me.WarpField2.Text = "Seq"
        '
        'CaseInfoForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.WarpField2)
        Me.Controls.Add(Me.wfSeq)
        Me.Controls.Add(Me.wfLine2)
        Me.Controls.Add(Me.WarpField3)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.wfLine)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.WarpField6)
        Me.Controls.Add(Me.WarpField5)
        Me.Controls.Add(Me.TrmLabel)
        Me.Controls.Add(Me.PntLabel)
        Me.Controls.Add(Me.MscLabel)
        Me.Controls.Add(Me.WarpField10)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.wfCaseNo)
        Me.Controls.Add(Me.wfCntOfCase)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfName)
        Me.Name = "CaseInfoForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfCntOfCase As System.Windows.Forms.Label
    Friend WithEvents wfCaseNo As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents WarpField10 As System.Windows.Forms.Label
    Friend WithEvents MscLabel As System.Windows.Forms.Label
    Friend WithEvents PntLabel As System.Windows.Forms.Label
    Friend WithEvents TrmLabel As System.Windows.Forms.Label
    Friend WithEvents WarpField5 As System.Windows.Forms.Label
    Friend WithEvents WarpField6 As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents wfLine As System.Windows.Forms.Label
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents wfLine2 As System.Windows.Forms.Label
    Friend WithEvents wfSeq As System.Windows.Forms.Label
    Friend WithEvents WarpField2 As System.Windows.Forms.Label
End Class

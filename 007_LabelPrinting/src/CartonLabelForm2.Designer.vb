<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CartonLabelForm2
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントのリストをクリーンアップします。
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
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.TrmValue = New System.Windows.Forms.Label
        Me.PntValue = New System.Windows.Forms.Label
        Me.WarpField9 = New System.Windows.Forms.Label
        Me.MscSuffixValue = New System.Windows.Forms.Label
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.MscPrefixValue = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.wfSeq = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.GroupValue = New System.Windows.Forms.Label
        Me.WarpField4 = New System.Windows.Forms.Label
        Me.LotValue = New System.Windows.Forms.Label
        Me.WarpField8 = New System.Windows.Forms.Label
        Me.WarpField12 = New System.Windows.Forms.Label
        Me.CreationToValue = New System.Windows.Forms.Label
        Me.wfCrtnFrom = New System.Windows.Forms.Label
        Me.WarpField10 = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'WarpField3
        '
        Me.WarpField3.BackColor = System.Drawing.Color.White
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(381, 1)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(60, 24)
        Me.WarpField3.Text = "TRM"
        '
        'TrmValue
        '
        Me.TrmValue.BackColor = System.Drawing.Color.White
        Me.TrmValue.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.TrmValue.Location = New System.Drawing.Point(368, 25)
        Me.TrmValue.Name = "TrmValue"
        Me.TrmValue.Size = New System.Drawing.Size(110, 48)
        Me.TrmValue.Text = "XXX"
        Me.TrmValue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PntValue
        '
        Me.PntValue.BackColor = System.Drawing.Color.White
        Me.PntValue.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.PntValue.Location = New System.Drawing.Point(270, 25)
        Me.PntValue.Name = "PntValue"
        Me.PntValue.Size = New System.Drawing.Size(110, 48)
        Me.PntValue.Text = "XXX"
        Me.PntValue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField9
        '
        Me.WarpField9.BackColor = System.Drawing.Color.White
        Me.WarpField9.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField9.Location = New System.Drawing.Point(277, 0)
        Me.WarpField9.Name = "WarpField9"
        Me.WarpField9.Size = New System.Drawing.Size(50, 24)
        Me.WarpField9.Text = "PNT"
        '
        'MscSuffixValue
        '
        Me.MscSuffixValue.BackColor = System.Drawing.Color.White
        Me.MscSuffixValue.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.MscSuffixValue.Location = New System.Drawing.Point(160, 25)
        Me.MscSuffixValue.Name = "MscSuffixValue"
        Me.MscSuffixValue.Size = New System.Drawing.Size(110, 48)
        Me.MscSuffixValue.Text = "XXX"
        Me.MscSuffixValue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(140, 25)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(20, 48)
        Me.WarpField7.Text = "-"
        Me.WarpField7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MscPrefixValue
        '
        Me.MscPrefixValue.BackColor = System.Drawing.Color.White
        Me.MscPrefixValue.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.MscPrefixValue.Location = New System.Drawing.Point(0, 25)
        Me.MscPrefixValue.Name = "MscPrefixValue"
        Me.MscPrefixValue.Size = New System.Drawing.Size(140, 48)
        Me.MscPrefixValue.Text = "XXX"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 24)
        Me.Label1.Text = "MSC"
        '
        'wfSeq
        '
        Me.wfSeq.BackColor = System.Drawing.Color.White
        Me.wfSeq.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfSeq.Location = New System.Drawing.Point(222, 101)
        Me.wfSeq.Name = "wfSeq"
        Me.wfSeq.Size = New System.Drawing.Size(80, 48)
        Me.wfSeq.Text = "99"
        Me.wfSeq.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(202, 101)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(20, 48)
        Me.Label9.Text = "-"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupValue
        '
        Me.GroupValue.BackColor = System.Drawing.Color.White
        Me.GroupValue.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.GroupValue.Location = New System.Drawing.Point(122, 101)
        Me.GroupValue.Name = "GroupValue"
        Me.GroupValue.Size = New System.Drawing.Size(80, 48)
        Me.GroupValue.Text = "XX"
        Me.GroupValue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField4
        '
        Me.WarpField4.BackColor = System.Drawing.Color.White
        Me.WarpField4.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField4.Location = New System.Drawing.Point(102, 101)
        Me.WarpField4.Name = "WarpField4"
        Me.WarpField4.Size = New System.Drawing.Size(20, 48)
        Me.WarpField4.Text = "-"
        Me.WarpField4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LotValue
        '
        Me.LotValue.BackColor = System.Drawing.Color.White
        Me.LotValue.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.LotValue.Location = New System.Drawing.Point(2, 101)
        Me.LotValue.Name = "LotValue"
        Me.LotValue.Size = New System.Drawing.Size(100, 48)
        Me.LotValue.Text = "999"
        Me.LotValue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField8
        '
        Me.WarpField8.BackColor = System.Drawing.Color.White
        Me.WarpField8.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField8.Location = New System.Drawing.Point(2, 76)
        Me.WarpField8.Name = "WarpField8"
        Me.WarpField8.Size = New System.Drawing.Size(100, 24)
        Me.WarpField8.Text = "Case-No"
        '
        'WarpField12
        '
        Me.WarpField12.BackColor = System.Drawing.Color.White
        Me.WarpField12.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField12.Location = New System.Drawing.Point(166, 177)
        Me.WarpField12.Name = "WarpField12"
        Me.WarpField12.Size = New System.Drawing.Size(20, 48)
        Me.WarpField12.Text = "-"
        Me.WarpField12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CreationToValue
        '
        Me.CreationToValue.BackColor = System.Drawing.Color.White
        Me.CreationToValue.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CreationToValue.Location = New System.Drawing.Point(187, 177)
        Me.CreationToValue.Name = "CreationToValue"
        Me.CreationToValue.Size = New System.Drawing.Size(160, 48)
        Me.CreationToValue.Text = "XXXXX"
        Me.CreationToValue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCrtnFrom
        '
        Me.wfCrtnFrom.BackColor = System.Drawing.Color.White
        Me.wfCrtnFrom.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCrtnFrom.Location = New System.Drawing.Point(0, 177)
        Me.wfCrtnFrom.Name = "wfCrtnFrom"
        Me.wfCrtnFrom.Size = New System.Drawing.Size(160, 48)
        Me.wfCrtnFrom.Text = "XXXXX"
        Me.wfCrtnFrom.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField10
        '
        Me.WarpField10.BackColor = System.Drawing.Color.White
        Me.WarpField10.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField10.Location = New System.Drawing.Point(0, 153)
        Me.WarpField10.Name = "WarpField10"
        Me.WarpField10.Size = New System.Drawing.Size(475, 24)
        Me.WarpField10.Text = "CartonNo                from      To"
        '
        'WarpBox1
        '
        Me.WarpBox1.BackColor = System.Drawing.Color.White
        Me.WarpBox1.Location = New System.Drawing.Point(0, 234)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 96)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfName
        '
        Me.wfName.BackColor = System.Drawing.Color.White
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 332)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'CartonLabelForm2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.WarpField3)
        Me.Controls.Add(Me.TrmValue)
        Me.Controls.Add(Me.PntValue)
        Me.Controls.Add(Me.WarpField9)
        Me.Controls.Add(Me.MscSuffixValue)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.MscPrefixValue)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.wfSeq)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.GroupValue)
        Me.Controls.Add(Me.WarpField4)
        Me.Controls.Add(Me.LotValue)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.WarpField12)
        Me.Controls.Add(Me.CreationToValue)
        Me.Controls.Add(Me.wfCrtnFrom)
        Me.Controls.Add(Me.WarpField10)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfName)
        Me.Name = "CartonLabelForm2"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents TrmValue As System.Windows.Forms.Label
    Friend WithEvents PntValue As System.Windows.Forms.Label
    Friend WithEvents WarpField9 As System.Windows.Forms.Label
    Friend WithEvents MscSuffixValue As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents MscPrefixValue As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents wfSeq As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupValue As System.Windows.Forms.Label
    Friend WithEvents WarpField4 As System.Windows.Forms.Label
    Friend WithEvents LotValue As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents WarpField12 As System.Windows.Forms.Label
    Friend WithEvents CreationToValue As System.Windows.Forms.Label
    Friend WithEvents wfCrtnFrom As System.Windows.Forms.Label
    Friend WithEvents WarpField10 As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
End Class

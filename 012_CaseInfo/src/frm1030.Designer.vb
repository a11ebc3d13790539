<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm1030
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
        Me.wfLine = New System.Windows.Forms.Label()
        Me.wfKLine = New System.Windows.Forms.Label()
        Me.wfSeq = New System.Windows.Forms.Label()
        Me.wfCheck = New System.Windows.Forms.Label()
        Me.WarpField1 = New System.Windows.Forms.Label()
        Me.wfTotal = New System.Windows.Forms.Label()
        Me.wfMSC = New System.Windows.Forms.Label()
        Me.wfPNT = New System.Windows.Forms.Label()
        Me.wfTrm = New System.Windows.Forms.Label()
        Me.wfCaseNo = New System.Windows.Forms.Label()
        Me.wfLine2 = New System.Windows.Forms.Label()
        Me.wfMSC2 = New System.Windows.Forms.Label()
        Me.wfPNT2 = New System.Windows.Forms.Label()
        Me.wfTrm2 = New System.Windows.Forms.Label()
        Me.wfCaseNo2 = New System.Windows.Forms.Label()
        Me.wfCrtnNo = New System.Windows.Forms.Label()
        Me.wfPartNo = New System.Windows.Forms.Label()
        Me.wfSerial = New System.Windows.Forms.Label()
        Me.WarpBox1 = New System.Windows.Forms.PictureBox()
        Me.wfName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'wfLine
        '
        Me.wfLine.BackColor = System.Drawing.Color.White
        Me.wfLine.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfLine.Location = New System.Drawing.Point(0, 0)
        Me.wfLine.Name = "wfLine"
        Me.wfLine.Size = New System.Drawing.Size(60, 44)
        Me.wfLine.Text = "XX"
        '
        'wfKLine
        '
        Me.wfKLine.BackColor = System.Drawing.Color.Black
        Me.wfKLine.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfKLine.ForeColor = System.Drawing.Color.White
        Me.wfKLine.Location = New System.Drawing.Point(60, 0)
        Me.wfKLine.Name = "wfKLine"
        Me.wfKLine.Size = New System.Drawing.Size(60, 44)
        Me.wfKLine.Text = "XX"
        Me.wfKLine.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSeq
        '
        Me.wfSeq.BackColor = System.Drawing.Color.White
        Me.wfSeq.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfSeq.Location = New System.Drawing.Point(117, 0)
        Me.wfSeq.Name = "wfSeq"
        Me.wfSeq.Size = New System.Drawing.Size(80, 44)
        Me.wfSeq.Text = "999"
        Me.wfSeq.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCheck
        '
        Me.wfCheck.BackColor = System.Drawing.Color.White
        Me.wfCheck.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfCheck.Location = New System.Drawing.Point(197, 0)
        Me.wfCheck.Name = "wfCheck"
        Me.wfCheck.Size = New System.Drawing.Size(120, 44)
        Me.wfCheck.Text = "ZZZZ9"
        Me.wfCheck.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField1
        '
        Me.WarpField1.BackColor = System.Drawing.Color.White
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(317, 0)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(40, 44)
        Me.WarpField1.Text = "/"
        Me.WarpField1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfTotal
        '
        Me.wfTotal.BackColor = System.Drawing.Color.White
        Me.wfTotal.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfTotal.Location = New System.Drawing.Point(357, 0)
        Me.wfTotal.Name = "wfTotal"
        Me.wfTotal.Size = New System.Drawing.Size(120, 44)
        Me.wfTotal.Text = "ZZZZ9"
        Me.wfTotal.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfMSC
        '
        Me.wfMSC.BackColor = System.Drawing.Color.White
        Me.wfMSC.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfMSC.Location = New System.Drawing.Point(0, 44)
        Me.wfMSC.Name = "wfMSC"
        Me.wfMSC.Size = New System.Drawing.Size(182, 44)
        Me.wfMSC.Text = "XXXX-XXX"
        '
        'wfPNT
        '
        Me.wfPNT.BackColor = System.Drawing.Color.White
        Me.wfPNT.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfPNT.Location = New System.Drawing.Point(182, 44)
        Me.wfPNT.Name = "wfPNT"
        Me.wfPNT.Size = New System.Drawing.Size(80, 44)
        Me.wfPNT.Text = "XXX"
        '
        'wfTrm
        '
        Me.wfTrm.BackColor = System.Drawing.Color.White
        Me.wfTrm.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfTrm.Location = New System.Drawing.Point(262, 44)
        Me.wfTrm.Name = "wfTrm"
        Me.wfTrm.Size = New System.Drawing.Size(80, 44)
        Me.wfTrm.Text = "XXX"
        '
        'wfCaseNo
        '
        Me.wfCaseNo.BackColor = System.Drawing.Color.White
        Me.wfCaseNo.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfCaseNo.Location = New System.Drawing.Point(0, 88)
        Me.wfCaseNo.Name = "wfCaseNo"
        Me.wfCaseNo.Size = New System.Drawing.Size(238, 44)
        Me.wfCaseNo.Text = "XXX-XX-XX"
        '
        'wfLine2
        '
        Me.wfLine2.BackColor = System.Drawing.Color.White
        Me.wfLine2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLine2.Location = New System.Drawing.Point(0, 132)
        Me.wfLine2.Name = "wfLine2"
        Me.wfLine2.Size = New System.Drawing.Size(80, 56)
        Me.wfLine2.Text = "XX"
        Me.wfLine2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfMSC2
        '
        Me.wfMSC2.BackColor = System.Drawing.Color.White
        Me.wfMSC2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfMSC2.Location = New System.Drawing.Point(0, 188)
        Me.wfMSC2.Name = "wfMSC2"
        Me.wfMSC2.Size = New System.Drawing.Size(140, 28)
        Me.wfMSC2.Text = "XXXX-XXX"
        '
        'wfPNT2
        '
        Me.wfPNT2.BackColor = System.Drawing.Color.White
        Me.wfPNT2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPNT2.Location = New System.Drawing.Point(140, 188)
        Me.wfPNT2.Name = "wfPNT2"
        Me.wfPNT2.Size = New System.Drawing.Size(60, 28)
        Me.wfPNT2.Text = "XXX"
        Me.wfPNT2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfTrm2
        '
        Me.wfTrm2.BackColor = System.Drawing.Color.White
        Me.wfTrm2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfTrm2.Location = New System.Drawing.Point(200, 188)
        Me.wfTrm2.Name = "wfTrm2"
        Me.wfTrm2.Size = New System.Drawing.Size(60, 28)
        Me.wfTrm2.Text = "XXX"
        Me.wfTrm2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCaseNo2
        '
        Me.wfCaseNo2.BackColor = System.Drawing.Color.White
        Me.wfCaseNo2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfCaseNo2.Location = New System.Drawing.Point(260, 188)
        Me.wfCaseNo2.Name = "wfCaseNo2"
        Me.wfCaseNo2.Size = New System.Drawing.Size(140, 28)
        Me.wfCaseNo2.Text = "XXX-XX-XX"
        '
        'wfCrtnNo
        '
        Me.wfCrtnNo.BackColor = System.Drawing.Color.White
        Me.wfCrtnNo.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfCrtnNo.Location = New System.Drawing.Point(0, 216)
        Me.wfCrtnNo.Name = "wfCrtnNo"
        Me.wfCrtnNo.Size = New System.Drawing.Size(238, 44)
        Me.wfCrtnNo.Text = "XXXX-XXX"
        '
        'wfPartNo
        '
        Me.wfPartNo.BackColor = System.Drawing.Color.White
        Me.wfPartNo.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfPartNo.Location = New System.Drawing.Point(0, 260)
        Me.wfPartNo.Name = "wfPartNo"
        Me.wfPartNo.Size = New System.Drawing.Size(238, 44)
        Me.wfPartNo.Text = "XXX-XX-XX"
        '
        'wfSerial
        '
        Me.wfSerial.BackColor = System.Drawing.Color.White
        Me.wfSerial.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial.Location = New System.Drawing.Point(238, 260)
        Me.wfSerial.Name = "wfSerial"
        Me.wfSerial.Size = New System.Drawing.Size(238, 44)
        Me.wfSerial.Text = "XXXXXX"
        '
        'WarpBox1
        '
        Me.WarpBox1.Location = New System.Drawing.Point(2, 326)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(2, 356)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'frm1030
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.wfSerial)
        Me.Controls.Add(Me.wfPartNo)
        Me.Controls.Add(Me.wfCrtnNo)
        Me.Controls.Add(Me.wfCaseNo2)
        Me.Controls.Add(Me.wfTrm2)
        Me.Controls.Add(Me.wfPNT2)
        Me.Controls.Add(Me.wfMSC2)
        Me.Controls.Add(Me.wfLine2)
        Me.Controls.Add(Me.wfCaseNo)
        Me.Controls.Add(Me.wfTrm)
        Me.Controls.Add(Me.wfPNT)
        Me.Controls.Add(Me.wfMSC)
        Me.Controls.Add(Me.wfTotal)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.wfCheck)
        Me.Controls.Add(Me.wfSeq)
        Me.Controls.Add(Me.wfKLine)
        Me.Controls.Add(Me.wfLine)
        Me.Name = "frm1030"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfLine As System.Windows.Forms.Label
    Friend WithEvents wfKLine As System.Windows.Forms.Label
    Friend WithEvents wfSeq As System.Windows.Forms.Label
    Friend WithEvents wfCheck As System.Windows.Forms.Label
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    Friend WithEvents wfTotal As System.Windows.Forms.Label
    Friend WithEvents wfMSC As System.Windows.Forms.Label
    Friend WithEvents wfPNT As System.Windows.Forms.Label
    Friend WithEvents wfTrm As System.Windows.Forms.Label
    Friend WithEvents wfCaseNo As System.Windows.Forms.Label
    Friend WithEvents wfLine2 As System.Windows.Forms.Label
    Friend WithEvents wfMSC2 As System.Windows.Forms.Label
    Friend WithEvents wfPNT2 As System.Windows.Forms.Label
    Friend WithEvents wfTrm2 As System.Windows.Forms.Label
    Friend WithEvents wfCaseNo2 As System.Windows.Forms.Label
    Friend WithEvents wfCrtnNo As System.Windows.Forms.Label
    Friend WithEvents wfPartNo As System.Windows.Forms.Label
    Friend WithEvents wfSerial As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
End Class

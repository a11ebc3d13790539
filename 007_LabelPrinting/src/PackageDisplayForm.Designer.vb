Option Explicit On
Option Strict On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PackageDisplayForm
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
        Me.WarpField14 = New System.Windows.Forms.Label
        Me.wfZnc1 = New System.Windows.Forms.Label
        Me.wfCL1 = New System.Windows.Forms.Label
        Me.WarpField13 = New System.Windows.Forms.Label
        Me.wfPart1 = New System.Windows.Forms.Label
        Me.WarpField11 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.wfQty1 = New System.Windows.Forms.Label
        Me.wfQty2 = New System.Windows.Forms.Label
        Me.wfZnc2 = New System.Windows.Forms.Label
        Me.wfCL2 = New System.Windows.Forms.Label
        Me.wfPart2 = New System.Windows.Forms.Label
        Me.wfQty3 = New System.Windows.Forms.Label
        Me.wfZnc3 = New System.Windows.Forms.Label
        Me.wfCL3 = New System.Windows.Forms.Label
        Me.wfPart3 = New System.Windows.Forms.Label
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'WarpField14
        '
        Me.WarpField14.BackColor = System.Drawing.Color.White
        Me.WarpField14.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField14.Location = New System.Drawing.Point(298, 0)
        Me.WarpField14.Name = "WarpField14"
        Me.WarpField14.Size = New System.Drawing.Size(50, 24)
        Me.WarpField14.Text = "Znc"
        Me.WarpField14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfZnc1
        '
        Me.wfZnc1.BackColor = System.Drawing.Color.White
        Me.wfZnc1.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.wfZnc1.Location = New System.Drawing.Point(298, 26)
        Me.wfZnc1.Name = "wfZnc1"
        Me.wfZnc1.Size = New System.Drawing.Size(50, 38)
        Me.wfZnc1.Text = "X"
        Me.wfZnc1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCL1
        '
        Me.wfCL1.BackColor = System.Drawing.Color.White
        Me.wfCL1.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.wfCL1.Location = New System.Drawing.Point(241, 26)
        Me.wfCL1.Name = "wfCL1"
        Me.wfCL1.Size = New System.Drawing.Size(50, 38)
        Me.wfCL1.Text = "XX"
        Me.wfCL1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField13
        '
        Me.WarpField13.BackColor = System.Drawing.Color.White
        Me.WarpField13.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField13.Location = New System.Drawing.Point(241, 0)
        Me.WarpField13.Name = "WarpField13"
        Me.WarpField13.Size = New System.Drawing.Size(50, 24)
        Me.WarpField13.Text = "CL"
        Me.WarpField13.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPart1
        '
        Me.wfPart1.BackColor = System.Drawing.Color.White
        Me.wfPart1.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart1.Location = New System.Drawing.Point(0, 26)
        Me.wfPart1.Name = "wfPart1"
        Me.wfPart1.Size = New System.Drawing.Size(235, 38)
        Me.wfPart1.Text = "XXXX-XX-XXXX"
        Me.wfPart1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField11
        '
        Me.WarpField11.BackColor = System.Drawing.Color.White
        Me.WarpField11.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField11.Location = New System.Drawing.Point(33, 0)
        Me.WarpField11.Name = "WarpField11"
        Me.WarpField11.Size = New System.Drawing.Size(100, 24)
        Me.WarpField11.Text = "Part-No"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(361, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 24)
        Me.Label1.Text = "Qty"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfQty1
        '
        Me.wfQty1.BackColor = System.Drawing.Color.White
        Me.wfQty1.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.wfQty1.Location = New System.Drawing.Point(354, 26)
        Me.wfQty1.Name = "wfQty1"
        Me.wfQty1.Size = New System.Drawing.Size(124, 38)
        Me.wfQty1.Text = "XXXXX"
        Me.wfQty1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfQty2
        '
        Me.wfQty2.BackColor = System.Drawing.Color.White
        Me.wfQty2.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.wfQty2.Location = New System.Drawing.Point(354, 64)
        Me.wfQty2.Name = "wfQty2"
        Me.wfQty2.Size = New System.Drawing.Size(124, 38)
        Me.wfQty2.Text = "XXXXX"
        Me.wfQty2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfZnc2
        '
        Me.wfZnc2.BackColor = System.Drawing.Color.White
        Me.wfZnc2.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.wfZnc2.Location = New System.Drawing.Point(298, 64)
        Me.wfZnc2.Name = "wfZnc2"
        Me.wfZnc2.Size = New System.Drawing.Size(50, 38)
        Me.wfZnc2.Text = "X"
        Me.wfZnc2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCL2
        '
        Me.wfCL2.BackColor = System.Drawing.Color.White
        Me.wfCL2.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.wfCL2.Location = New System.Drawing.Point(241, 64)
        Me.wfCL2.Name = "wfCL2"
        Me.wfCL2.Size = New System.Drawing.Size(50, 38)
        Me.wfCL2.Text = "XX"
        Me.wfCL2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPart2
        '
        Me.wfPart2.BackColor = System.Drawing.Color.White
        Me.wfPart2.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart2.Location = New System.Drawing.Point(0, 64)
        Me.wfPart2.Name = "wfPart2"
        Me.wfPart2.Size = New System.Drawing.Size(235, 38)
        Me.wfPart2.Text = "XXXX-XX-XXXX"
        Me.wfPart2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfQty3
        '
        Me.wfQty3.BackColor = System.Drawing.Color.White
        Me.wfQty3.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.wfQty3.Location = New System.Drawing.Point(354, 102)
        Me.wfQty3.Name = "wfQty3"
        Me.wfQty3.Size = New System.Drawing.Size(124, 38)
        Me.wfQty3.Text = "XXXXX"
        Me.wfQty3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfZnc3
        '
        Me.wfZnc3.BackColor = System.Drawing.Color.White
        Me.wfZnc3.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.wfZnc3.Location = New System.Drawing.Point(298, 102)
        Me.wfZnc3.Name = "wfZnc3"
        Me.wfZnc3.Size = New System.Drawing.Size(50, 38)
        Me.wfZnc3.Text = "X"
        Me.wfZnc3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCL3
        '
        Me.wfCL3.BackColor = System.Drawing.Color.White
        Me.wfCL3.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.wfCL3.Location = New System.Drawing.Point(241, 102)
        Me.wfCL3.Name = "wfCL3"
        Me.wfCL3.Size = New System.Drawing.Size(50, 38)
        Me.wfCL3.Text = "XX"
        Me.wfCL3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPart3
        '
        Me.wfPart3.BackColor = System.Drawing.Color.White
        Me.wfPart3.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart3.Location = New System.Drawing.Point(0, 102)
        Me.wfPart3.Name = "wfPart3"
        Me.wfPart3.Size = New System.Drawing.Size(235, 38)
        Me.wfPart3.Text = "XXXX-XX-XXXX"
        Me.wfPart3.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        Me.WarpBox1.Location = New System.Drawing.Point(0, 210)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 90)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'PackageDisplayForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfQty3)
        Me.Controls.Add(Me.wfZnc3)
        Me.Controls.Add(Me.wfCL3)
        Me.Controls.Add(Me.wfPart3)
        Me.Controls.Add(Me.wfQty2)
        Me.Controls.Add(Me.wfZnc2)
        Me.Controls.Add(Me.wfCL2)
        Me.Controls.Add(Me.wfPart2)
        Me.Controls.Add(Me.wfQty1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.WarpField14)
        Me.Controls.Add(Me.wfZnc1)
        Me.Controls.Add(Me.wfCL1)
        Me.Controls.Add(Me.WarpField13)
        Me.Controls.Add(Me.wfPart1)
        Me.Controls.Add(Me.WarpField11)
        Me.Name = "PackageDisplayForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WarpField14 As System.Windows.Forms.Label
    Friend WithEvents wfZnc1 As System.Windows.Forms.Label
    Friend WithEvents wfCL1 As System.Windows.Forms.Label
    Friend WithEvents WarpField13 As System.Windows.Forms.Label
    Friend WithEvents wfPart1 As System.Windows.Forms.Label
    Friend WithEvents WarpField11 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents wfQty1 As System.Windows.Forms.Label
    Friend WithEvents wfQty2 As System.Windows.Forms.Label
    Friend WithEvents wfZnc2 As System.Windows.Forms.Label
    Friend WithEvents wfCL2 As System.Windows.Forms.Label
    Friend WithEvents wfPart2 As System.Windows.Forms.Label
    Friend WithEvents wfQty3 As System.Windows.Forms.Label
    Friend WithEvents wfZnc3 As System.Windows.Forms.Label
    Friend WithEvents wfCL3 As System.Windows.Forms.Label
    Friend WithEvents wfPart3 As System.Windows.Forms.Label
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
End Class

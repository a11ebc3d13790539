Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PackageDisplayForm
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "
<System.Diagnostics.DebuggerNonUserCode()> _
Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
        If Not components Is Nothing Then
            components.Dispose()
        End If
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
        Me.ZncValue3 = New System.Windows.Forms.Label
        Me.ZncValue2 = New System.Windows.Forms.Label
        Me.ZncValue1 = New System.Windows.Forms.Label
        Me.ClValue3 = New System.Windows.Forms.Label
        Me.ClValue2 = New System.Windows.Forms.Label
        Me.ClValue1 = New System.Windows.Forms.Label
        Me.WarpField8 = New System.Windows.Forms.Label
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.wfQty3 = New System.Windows.Forms.Label
        Me.wfPart3 = New System.Windows.Forms.Label
        Me.wfQty2 = New System.Windows.Forms.Label
        Me.wfPart2 = New System.Windows.Forms.Label
        Me.wfQty1 = New System.Windows.Forms.Label
        Me.wfPart1 = New System.Windows.Forms.Label
        Me.WarpField6 = New System.Windows.Forms.Label
        Me.WarpField1 = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ZncValue3
        '
        Me.ZncValue3.BackColor = System.Drawing.Color.White
        Me.ZncValue3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncValue3.Location = New System.Drawing.Point(262, 88)
        Me.ZncValue3.Name = "ZncValue3"
        Me.ZncValue3.Size = New System.Drawing.Size(50, 24)
        Me.ZncValue3.Text = "X"
        Me.ZncValue3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ZncValue2
        '
        Me.ZncValue2.BackColor = System.Drawing.Color.White
        Me.ZncValue2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncValue2.Location = New System.Drawing.Point(262, 60)
        Me.ZncValue2.Name = "ZncValue2"
        Me.ZncValue2.Size = New System.Drawing.Size(50, 24)
        Me.ZncValue2.Text = "X"
        Me.ZncValue2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ZncValue1
        '
        Me.ZncValue1.BackColor = System.Drawing.Color.White
        Me.ZncValue1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncValue1.Location = New System.Drawing.Point(262, 32)
        Me.ZncValue1.Name = "ZncValue1"
        Me.ZncValue1.Size = New System.Drawing.Size(50, 24)
        Me.ZncValue1.Text = "X"
        Me.ZncValue1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClValue3
        '
        Me.ClValue3.BackColor = System.Drawing.Color.White
        Me.ClValue3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClValue3.Location = New System.Drawing.Point(203, 88)
        Me.ClValue3.Name = "ClValue3"
        Me.ClValue3.Size = New System.Drawing.Size(50, 24)
        Me.ClValue3.Text = "XX"
        Me.ClValue3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClValue2
        '
        Me.ClValue2.BackColor = System.Drawing.Color.White
        Me.ClValue2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClValue2.Location = New System.Drawing.Point(203, 60)
        Me.ClValue2.Name = "ClValue2"
        Me.ClValue2.Size = New System.Drawing.Size(50, 24)
        Me.ClValue2.Text = "XX"
        Me.ClValue2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClValue1
        '
        Me.ClValue1.BackColor = System.Drawing.Color.White
        Me.ClValue1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClValue1.Location = New System.Drawing.Point(203, 32)
        Me.ClValue1.Name = "ClValue1"
        Me.ClValue1.Size = New System.Drawing.Size(50, 24)
        Me.ClValue1.Text = "XX"
        Me.ClValue1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField8
        '
        Me.WarpField8.BackColor = System.Drawing.Color.White
        Me.WarpField8.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField8.Location = New System.Drawing.Point(262, 0)
        Me.WarpField8.Name = "WarpField8"
        Me.WarpField8.Size = New System.Drawing.Size(50, 24)
        Me.WarpField8.Text = "Znc"
        Me.WarpField8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(203, 0)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(50, 24)
        Me.WarpField7.Text = "CL"
        Me.WarpField7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfQty3
        '
        Me.wfQty3.BackColor = System.Drawing.Color.White
        Me.wfQty3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfQty3.Location = New System.Drawing.Point(324, 84)
        Me.wfQty3.Name = "wfQty3"
        Me.wfQty3.Size = New System.Drawing.Size(120, 28)
        Me.wfQty3.Text = "XXXXXX"
        '
        'wfPart3
        '
        Me.wfPart3.BackColor = System.Drawing.Color.White
        Me.wfPart3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart3.Location = New System.Drawing.Point(26, 84)
        Me.wfPart3.Name = "wfPart3"
        Me.wfPart3.Size = New System.Drawing.Size(170, 28)
        Me.wfPart3.Text = "XXXX-XX-XXXX"
        '
        'wfQty2
        '
        Me.wfQty2.BackColor = System.Drawing.Color.White
        Me.wfQty2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfQty2.Location = New System.Drawing.Point(324, 56)
        Me.wfQty2.Name = "wfQty2"
        Me.wfQty2.Size = New System.Drawing.Size(120, 28)
        Me.wfQty2.Text = "XXXXXX"
        '
        'wfPart2
        '
        Me.wfPart2.BackColor = System.Drawing.Color.White
        Me.wfPart2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart2.Location = New System.Drawing.Point(26, 56)
        Me.wfPart2.Name = "wfPart2"
        Me.wfPart2.Size = New System.Drawing.Size(170, 28)
        Me.wfPart2.Text = "XXXX-XX-XXXX"
        '
        'wfQty1
        '
        Me.wfQty1.BackColor = System.Drawing.Color.White
        Me.wfQty1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfQty1.Location = New System.Drawing.Point(324, 28)
        Me.wfQty1.Name = "wfQty1"
        Me.wfQty1.Size = New System.Drawing.Size(120, 28)
        Me.wfQty1.Text = "XXXXX"
        '
        'wfPart1
        '
        Me.wfPart1.BackColor = System.Drawing.Color.White
        Me.wfPart1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart1.Location = New System.Drawing.Point(26, 28)
        Me.wfPart1.Name = "wfPart1"
        Me.wfPart1.Size = New System.Drawing.Size(170, 28)
        Me.wfPart1.Text = "XXXX-XX-XXXX"
        '
        'WarpField6
        '
        Me.WarpField6.BackColor = System.Drawing.Color.White
        Me.WarpField6.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField6.Location = New System.Drawing.Point(324, 0)
        Me.WarpField6.Name = "WarpField6"
        Me.WarpField6.Size = New System.Drawing.Size(120, 28)
        Me.WarpField6.Text = "Qty"
        '
        'WarpField1
        '
        Me.WarpField1.BackColor = System.Drawing.Color.White
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(26, 0)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(180, 28)
        Me.WarpField1.Text = "Part-No"
        '
        'WarpBox1
        '
        Me.WarpBox1.BackColor = System.Drawing.Color.White
        Me.WarpBox1.Location = New System.Drawing.Point(0, 239)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 96)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfName
        '
        Me.wfName.BackColor = System.Drawing.Color.White
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 337)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'PackageDisplayForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.ZncValue3)
        Me.Controls.Add(Me.ZncValue2)
        Me.Controls.Add(Me.ZncValue1)
        Me.Controls.Add(Me.ClValue3)
        Me.Controls.Add(Me.ClValue2)
        Me.Controls.Add(Me.ClValue1)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.wfQty3)
        Me.Controls.Add(Me.wfPart3)
        Me.Controls.Add(Me.wfQty2)
        Me.Controls.Add(Me.wfPart2)
        Me.Controls.Add(Me.wfQty1)
        Me.Controls.Add(Me.wfPart1)
        Me.Controls.Add(Me.WarpField6)
        Me.Controls.Add(Me.WarpField1)
        Me.Name = "PackageDisplayForm"
        Me.ResumeLayout(False)

    End Sub
#End Region 
    Friend WithEvents ZncValue3 As System.Windows.Forms.Label
    Friend WithEvents ZncValue2 As System.Windows.Forms.Label
    Friend WithEvents ZncValue1 As System.Windows.Forms.Label
    Friend WithEvents ClValue3 As System.Windows.Forms.Label
    Friend WithEvents ClValue2 As System.Windows.Forms.Label
    Friend WithEvents ClValue1 As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents wfQty3 As System.Windows.Forms.Label
    Friend WithEvents wfPart3 As System.Windows.Forms.Label
    Friend WithEvents wfQty2 As System.Windows.Forms.Label
    Friend WithEvents wfPart2 As System.Windows.Forms.Label
    Friend WithEvents wfQty1 As System.Windows.Forms.Label
    Friend WithEvents wfPart1 As System.Windows.Forms.Label
    Friend WithEvents WarpField6 As System.Windows.Forms.Label
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
End Class

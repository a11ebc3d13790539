<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPMMV1015
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.wfInfo2 = New System.Windows.Forms.Label
        Me.wfInfo1 = New System.Windows.Forms.Label
        Me.wfType = New System.Windows.Forms.Label
        Me.WarpField2 = New System.Windows.Forms.Label
        Me.wfCount = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfName
        '
        Me.wfName.BackColor = System.Drawing.Color.White
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 303)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        Me.wfName.Text = "Echo System"
        Me.wfName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpBox1
        '
        Me.WarpBox1.BackColor = System.Drawing.Color.White
        Me.WarpBox1.Location = New System.Drawing.Point(0, 273)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfInfo2
        '
        Me.wfInfo2.BackColor = System.Drawing.Color.White
        Me.wfInfo2.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfInfo2.Location = New System.Drawing.Point(0, 211)
        Me.wfInfo2.Name = "wfInfo2"
        Me.wfInfo2.Size = New System.Drawing.Size(475, 38)
        Me.wfInfo2.Text = "XXXXXXX-XX-XX"
        Me.wfInfo2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfInfo1
        '
        Me.wfInfo1.BackColor = System.Drawing.Color.White
        Me.wfInfo1.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfInfo1.Location = New System.Drawing.Point(0, 159)
        Me.wfInfo1.Name = "wfInfo1"
        Me.wfInfo1.Size = New System.Drawing.Size(475, 38)
        Me.wfInfo1.Text = "XXXX-XX-XXXX XX X"
        Me.wfInfo1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfType
        '
        Me.wfType.BackColor = System.Drawing.Color.White
        Me.wfType.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfType.Location = New System.Drawing.Point(0, 108)
        Me.wfType.Name = "wfType"
        Me.wfType.Size = New System.Drawing.Size(475, 38)
        Me.wfType.Text = "[Parts]"
        '
        'WarpField2
        '
        Me.WarpField2.BackColor = System.Drawing.Color.White
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(0, 51)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(266, 38)
        Me.WarpField2.Text = "Scan:"
        Me.WarpField2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'wfCount
        '
        Me.wfCount.BackColor = System.Drawing.Color.White
        Me.wfCount.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfCount.Location = New System.Drawing.Point(272, 51)
        Me.wfCount.Name = "wfCount"
        Me.wfCount.Size = New System.Drawing.Size(206, 38)
        Me.wfCount.Text = "999"
        Me.wfCount.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmPMMV1015
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfCount)
        Me.Controls.Add(Me.WarpField2)
        Me.Controls.Add(Me.wfType)
        Me.Controls.Add(Me.wfInfo1)
        Me.Controls.Add(Me.wfInfo2)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Name = "frmPMMV1015"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfInfo2 As System.Windows.Forms.Label
    Friend WithEvents wfInfo1 As System.Windows.Forms.Label
    Friend WithEvents wfType As System.Windows.Forms.Label
    Friend WithEvents WarpField2 As System.Windows.Forms.Label
    Friend WithEvents wfCount As System.Windows.Forms.Label
End Class

Namespace Ralrinor.Terminal
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScanStatusForm
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドして、コンポーネントの一覧をクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScanStatusForm))
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfLocation = New System.Windows.Forms.Label
        Me.wfTitle = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 253)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 32)
        '
        'WarpBox1
        '
        Me.WarpBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.WarpBox1.Image = CType(resources.GetObject("WarpBox1.Image"), System.Drawing.Image)
        Me.WarpBox1.Location = New System.Drawing.Point(0, 223)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 24)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfLocation
        '
        Me.wfLocation.BackColor = System.Drawing.Color.White
        Me.wfLocation.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfLocation.Location = New System.Drawing.Point(0, 97)
        Me.wfLocation.Name = "wfLocation"
        Me.wfLocation.Size = New System.Drawing.Size(475, 48)
        Me.wfLocation.Text = "X - XXXX"
        Me.wfLocation.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfTitle
        '
        Me.wfTitle.BackColor = System.Drawing.Color.White
        Me.wfTitle.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfTitle.Location = New System.Drawing.Point(0, 0)
        Me.wfTitle.Name = "wfTitle"
        Me.wfTitle.Size = New System.Drawing.Size(475, 32)
        Me.wfTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ScanStatusForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfLocation)
        Me.Controls.Add(Me.wfTitle)
        Me.Name = "frm4010"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfLocation As System.Windows.Forms.Label
    Friend WithEvents wfTitle As System.Windows.Forms.Label
End Class
End Namespace

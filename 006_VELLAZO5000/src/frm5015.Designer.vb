<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm5015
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
        Me.wfLocation = New System.Windows.Forms.Label
        Me.WarpField2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.wfPartNo = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.wfCL = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.wfZnc = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.wfPut1 = New System.Windows.Forms.Label
        Me.wfPut2 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'wfLocation
        '
        Me.wfLocation.BackColor = System.Drawing.Color.White
        Me.wfLocation.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLocation.Location = New System.Drawing.Point(174, 0)
        Me.wfLocation.Name = "wfLocation"
        Me.wfLocation.Size = New System.Drawing.Size(301, 48)
        Me.wfLocation.Text = "X - XXXX"
        Me.wfLocation.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField2
        '
        Me.WarpField2.BackColor = System.Drawing.Color.White
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(0, 0)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(168, 48)
        Me.WarpField2.Text = "Location"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(0, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 48)
        Me.Label1.Text = "Part-No"
        '
        'wfPartNo
        '
        Me.wfPartNo.BackColor = System.Drawing.Color.White
        Me.wfPartNo.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfPartNo.Location = New System.Drawing.Point(174, 48)
        Me.wfPartNo.Name = "wfPartNo"
        Me.wfPartNo.Size = New System.Drawing.Size(301, 48)
        Me.wfPartNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.Location = New System.Drawing.Point(0, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 48)
        Me.Label2.Text = "CL"
        '
        'wfCL
        '
        Me.wfCL.BackColor = System.Drawing.Color.White
        Me.wfCL.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfCL.Location = New System.Drawing.Point(174, 96)
        Me.wfCL.Name = "wfCL"
        Me.wfCL.Size = New System.Drawing.Size(80, 48)
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(297, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 48)
        Me.Label3.Text = "Znc"
        '
        'wfZnc
        '
        Me.wfZnc.BackColor = System.Drawing.Color.White
        Me.wfZnc.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfZnc.Location = New System.Drawing.Point(395, 96)
        Me.wfZnc.Name = "wfZnc"
        Me.wfZnc.Size = New System.Drawing.Size(80, 48)
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(0, 144)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(175, 48)
        Me.Label4.Text = "#ofScan"
        '
        'wfPut1
        '
        Me.wfPut1.BackColor = System.Drawing.Color.White
        Me.wfPut1.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfPut1.Location = New System.Drawing.Point(174, 144)
        Me.wfPut1.Name = "wfPut1"
        Me.wfPut1.Size = New System.Drawing.Size(123, 48)
        Me.wfPut1.Text = "ZZZZ"
        '
        'wfPut2
        '
        Me.wfPut2.BackColor = System.Drawing.Color.White
        Me.wfPut2.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfPut2.Location = New System.Drawing.Point(174, 192)
        Me.wfPut2.Name = "wfPut2"
        Me.wfPut2.Size = New System.Drawing.Size(123, 48)
        Me.wfPut2.Text = "ZZZZ"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Location = New System.Drawing.Point(0, 192)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(175, 48)
        Me.Label6.Text = "#ofMinus"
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
        'frm5015
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfPut2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.wfPut1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.wfZnc)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.wfCL)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.wfPartNo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.wfLocation)
        Me.Controls.Add(Me.WarpField2)
        Me.Name = "frm5015"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfLocation As System.Windows.Forms.Label
    Friend WithEvents WarpField2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents wfPartNo As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents wfCL As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents wfZnc As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents wfPut1 As System.Windows.Forms.Label
    Friend WithEvents wfPut2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
End Class

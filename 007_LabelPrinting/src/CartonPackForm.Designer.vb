<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CartonPackForm
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.wfQty2 = New System.Windows.Forms.Label
        Me.WarpField9 = New System.Windows.Forms.Label
        Me.wfQty1 = New System.Windows.Forms.Label
        Me.PkgTotal = New System.Windows.Forms.Label
        Me.WarpField6 = New System.Windows.Forms.Label
        Me.PkgScanned = New System.Windows.Forms.Label
        Me.WarpField1 = New System.Windows.Forms.Label
        Me.WarpField14 = New System.Windows.Forms.Label
        Me.ZValue = New System.Windows.Forms.Label
        Me.ClValue = New System.Windows.Forms.Label
        Me.WarpField13 = New System.Windows.Forms.Label
        Me.wfPart = New System.Windows.Forms.Label
        Me.WarpField11 = New System.Windows.Forms.Label
        Me.LocationValue2 = New System.Windows.Forms.Label
        Me.WarpField5 = New System.Windows.Forms.Label
        Me.LocationValue1 = New System.Windows.Forms.Label
        Me.WarpField2 = New System.Windows.Forms.Label
        Me.wfNumOfLoc = New System.Windows.Forms.Label
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.CartonNoValue = New System.Windows.Forms.Label
        Me.WarpField10 = New System.Windows.Forms.Label
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(252, 198)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(100, 24)
        Me.WarpField7.Text = "Qty"
        '
        'wfQty2
        '
        Me.wfQty2.BackColor = System.Drawing.Color.White
        Me.wfQty2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfQty2.Location = New System.Drawing.Point(376, 222)
        Me.wfQty2.Name = "wfQty2"
        Me.wfQty2.Size = New System.Drawing.Size(100, 48)
        Me.wfQty2.Text = "9"
        Me.wfQty2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField9
        '
        Me.WarpField9.BackColor = System.Drawing.Color.White
        Me.WarpField9.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField9.Location = New System.Drawing.Point(354, 222)
        Me.WarpField9.Name = "WarpField9"
        Me.WarpField9.Size = New System.Drawing.Size(20, 48)
        Me.WarpField9.Text = "/"
        Me.WarpField9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfQty1
        '
        Me.wfQty1.BackColor = System.Drawing.Color.White
        Me.wfQty1.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfQty1.Location = New System.Drawing.Point(252, 222)
        Me.wfQty1.Name = "wfQty1"
        Me.wfQty1.Size = New System.Drawing.Size(100, 48)
        Me.wfQty1.Text = "9"
        Me.wfQty1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PkgTotal
        '
        Me.PkgTotal.BackColor = System.Drawing.Color.White
        Me.PkgTotal.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.PkgTotal.Location = New System.Drawing.Point(125, 222)
        Me.PkgTotal.Name = "PkgTotal"
        Me.PkgTotal.Size = New System.Drawing.Size(100, 48)
        Me.PkgTotal.Text = "9"
        Me.PkgTotal.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField6
        '
        Me.WarpField6.BackColor = System.Drawing.Color.White
        Me.WarpField6.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField6.Location = New System.Drawing.Point(102, 222)
        Me.WarpField6.Name = "WarpField6"
        Me.WarpField6.Size = New System.Drawing.Size(20, 48)
        Me.WarpField6.Text = "/"
        Me.WarpField6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PkgScanned
        '
        Me.PkgScanned.BackColor = System.Drawing.Color.White
        Me.PkgScanned.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.PkgScanned.Location = New System.Drawing.Point(0, 222)
        Me.PkgScanned.Name = "PkgScanned"
        Me.PkgScanned.Size = New System.Drawing.Size(100, 48)
        Me.PkgScanned.Text = "1"
        Me.PkgScanned.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField1
        '
        Me.WarpField1.BackColor = System.Drawing.Color.White
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(0, 197)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(100, 24)
        Me.WarpField1.Text = "#ofPackage"
        '
        'WarpField14
        '
        Me.WarpField14.BackColor = System.Drawing.Color.White
        Me.WarpField14.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField14.Location = New System.Drawing.Point(418, 123)
        Me.WarpField14.Name = "WarpField14"
        Me.WarpField14.Size = New System.Drawing.Size(50, 24)
        Me.WarpField14.Text = "Z"
        Me.WarpField14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ZValue
        '
        Me.ZValue.BackColor = System.Drawing.Color.White
        Me.ZValue.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.ZValue.Location = New System.Drawing.Point(425, 147)
        Me.ZValue.Name = "ZValue"
        Me.ZValue.Size = New System.Drawing.Size(50, 48)
        Me.ZValue.Text = "X"
        Me.ZValue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClValue
        '
        Me.ClValue.BackColor = System.Drawing.Color.White
        Me.ClValue.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.ClValue.Location = New System.Drawing.Point(345, 147)
        Me.ClValue.Name = "ClValue"
        Me.ClValue.Size = New System.Drawing.Size(80, 48)
        Me.ClValue.Text = "XX"
        Me.ClValue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField13
        '
        Me.WarpField13.BackColor = System.Drawing.Color.White
        Me.WarpField13.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField13.Location = New System.Drawing.Point(317, 123)
        Me.WarpField13.Name = "WarpField13"
        Me.WarpField13.Size = New System.Drawing.Size(100, 24)
        Me.WarpField13.Text = "CL"
        Me.WarpField13.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPart
        '
        Me.wfPart.BackColor = System.Drawing.Color.White
        Me.wfPart.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart.Location = New System.Drawing.Point(0, 147)
        Me.wfPart.Name = "wfPart"
        Me.wfPart.Size = New System.Drawing.Size(345, 48)
        Me.wfPart.Text = "XXXX-XX-XXXX"
        Me.wfPart.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField11
        '
        Me.WarpField11.BackColor = System.Drawing.Color.White
        Me.WarpField11.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField11.Location = New System.Drawing.Point(0, 123)
        Me.WarpField11.Name = "WarpField11"
        Me.WarpField11.Size = New System.Drawing.Size(100, 24)
        Me.WarpField11.Text = "PartNo"
        '
        'LocationValue2
        '
        Me.LocationValue2.BackColor = System.Drawing.Color.White
        Me.LocationValue2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.LocationValue2.Location = New System.Drawing.Point(255, 75)
        Me.LocationValue2.Name = "LocationValue2"
        Me.LocationValue2.Size = New System.Drawing.Size(130, 48)
        Me.LocationValue2.Text = "XXX"
        Me.LocationValue2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField5
        '
        Me.WarpField5.BackColor = System.Drawing.Color.White
        Me.WarpField5.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField5.Location = New System.Drawing.Point(233, 75)
        Me.WarpField5.Name = "WarpField5"
        Me.WarpField5.Size = New System.Drawing.Size(20, 48)
        Me.WarpField5.Text = "-"
        Me.WarpField5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LocationValue1
        '
        Me.LocationValue1.BackColor = System.Drawing.Color.White
        Me.LocationValue1.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.LocationValue1.Location = New System.Drawing.Point(101, 75)
        Me.LocationValue1.Name = "LocationValue1"
        Me.LocationValue1.Size = New System.Drawing.Size(130, 48)
        Me.LocationValue1.Text = "XX"
        Me.LocationValue1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField2
        '
        Me.WarpField2.BackColor = System.Drawing.Color.White
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(0, 48)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(100, 24)
        Me.WarpField2.Text = "Location"
        '
        'wfNumOfLoc
        '
        Me.wfNumOfLoc.BackColor = System.Drawing.Color.White
        Me.wfNumOfLoc.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfNumOfLoc.Location = New System.Drawing.Point(376, 0)
        Me.wfNumOfLoc.Name = "wfNumOfLoc"
        Me.wfNumOfLoc.Size = New System.Drawing.Size(100, 48)
        Me.wfNumOfLoc.Text = "XX"
        Me.wfNumOfLoc.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField3
        '
        Me.WarpField3.BackColor = System.Drawing.Color.White
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(296, 0)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(80, 24)
        Me.WarpField3.Text = "#ofLoc"
        '
        'CartonNoValue
        '
        Me.CartonNoValue.BackColor = System.Drawing.Color.White
        Me.CartonNoValue.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CartonNoValue.Location = New System.Drawing.Point(101, 0)
        Me.CartonNoValue.Name = "CartonNoValue"
        Me.CartonNoValue.Size = New System.Drawing.Size(160, 48)
        Me.CartonNoValue.Text = "XXXXX"
        Me.CartonNoValue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField10
        '
        Me.WarpField10.BackColor = System.Drawing.Color.White
        Me.WarpField10.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField10.Location = New System.Drawing.Point(0, 0)
        Me.WarpField10.Name = "WarpField10"
        Me.WarpField10.Size = New System.Drawing.Size(100, 24)
        Me.WarpField10.Text = "CartonNo"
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
        'CartonPackForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.wfQty2)
        Me.Controls.Add(Me.WarpField9)
        Me.Controls.Add(Me.wfQty1)
        Me.Controls.Add(Me.PkgTotal)
        Me.Controls.Add(Me.WarpField6)
        Me.Controls.Add(Me.PkgScanned)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.WarpField14)
        Me.Controls.Add(Me.ZValue)
        Me.Controls.Add(Me.ClValue)
        Me.Controls.Add(Me.WarpField13)
        Me.Controls.Add(Me.wfPart)
        Me.Controls.Add(Me.WarpField11)
        Me.Controls.Add(Me.LocationValue2)
        Me.Controls.Add(Me.WarpField5)
        Me.Controls.Add(Me.LocationValue1)
        Me.Controls.Add(Me.WarpField2)
        Me.Controls.Add(Me.wfNumOfLoc)
        Me.Controls.Add(Me.WarpField3)
        Me.Controls.Add(Me.CartonNoValue)
        Me.Controls.Add(Me.WarpField10)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Name = "CartonPackForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents wfQty2 As System.Windows.Forms.Label
    Friend WithEvents WarpField9 As System.Windows.Forms.Label
    Friend WithEvents wfQty1 As System.Windows.Forms.Label
    Friend WithEvents PkgTotal As System.Windows.Forms.Label
    Friend WithEvents WarpField6 As System.Windows.Forms.Label
    Friend WithEvents PkgScanned As System.Windows.Forms.Label
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    Friend WithEvents WarpField14 As System.Windows.Forms.Label
    Friend WithEvents ZValue As System.Windows.Forms.Label
    Friend WithEvents ClValue As System.Windows.Forms.Label
    Friend WithEvents WarpField13 As System.Windows.Forms.Label
    Friend WithEvents wfPart As System.Windows.Forms.Label
    Friend WithEvents WarpField11 As System.Windows.Forms.Label
    Friend WithEvents LocationValue2 As System.Windows.Forms.Label
    Friend WithEvents WarpField5 As System.Windows.Forms.Label
    Friend WithEvents LocationValue1 As System.Windows.Forms.Label
    Friend WithEvents WarpField2 As System.Windows.Forms.Label
    Friend WithEvents wfNumOfLoc As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents CartonNoValue As System.Windows.Forms.Label
    Friend WithEvents WarpField10 As System.Windows.Forms.Label
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
End Class

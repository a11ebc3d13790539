<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocationScanForm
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
        Me.ZoneValue = New System.Windows.Forms.Label
        Me.ClassValue = New System.Windows.Forms.Label
        Me.WarpField13 = New System.Windows.Forms.Label
        Me.wfPart = New System.Windows.Forms.Label
        Me.WarpField11 = New System.Windows.Forms.Label
        Me.wfLocation = New System.Windows.Forms.Label
        Me.WarpField2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.wfSerial = New System.Windows.Forms.Label
        Me.wfPut = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'WarpField14
        '
        Me.WarpField14.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.WarpField14.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField14.Location = New System.Drawing.Point(418, 51)
        Me.WarpField14.Name = "WarpField14"
        Me.WarpField14.Size = New System.Drawing.Size(50, 48)
        Me.WarpField14.Text = "Z"
        Me.WarpField14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ZoneValue
        '
        Me.ZoneValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ZoneValue.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.ZoneValue.Location = New System.Drawing.Point(419, 102)
        Me.ZoneValue.Name = "ZoneValue"
        Me.ZoneValue.Size = New System.Drawing.Size(50, 48)
        Me.ZoneValue.Text = "X"
        Me.ZoneValue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClassValue
        '
        Me.ClassValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClassValue.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.ClassValue.Location = New System.Drawing.Point(329, 102)
        Me.ClassValue.Name = "ClassValue"
        Me.ClassValue.Size = New System.Drawing.Size(80, 48)
        Me.ClassValue.Text = "XX"
        Me.ClassValue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField13
        '
        Me.WarpField13.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.WarpField13.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField13.Location = New System.Drawing.Point(330, 51)
        Me.WarpField13.Name = "WarpField13"
        Me.WarpField13.Size = New System.Drawing.Size(80, 48)
        Me.WarpField13.Text = "CL"
        Me.WarpField13.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPart
        '
        Me.wfPart.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.wfPart.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart.Location = New System.Drawing.Point(0, 102)
        Me.wfPart.Name = "wfPart"
        Me.wfPart.Size = New System.Drawing.Size(324, 48)
        Me.wfPart.Text = "XXXX-XX-XXXX"
        Me.wfPart.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField11
        '
        Me.WarpField11.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.WarpField11.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField11.Location = New System.Drawing.Point(0, 51)
        Me.WarpField11.Name = "WarpField11"
        Me.WarpField11.Size = New System.Drawing.Size(100, 48)
        Me.WarpField11.Text = "PartNo"
        '
        'wfLocation
        '
        Me.wfLocation.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.wfLocation.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLocation.Location = New System.Drawing.Point(101, 0)
        Me.wfLocation.Name = "wfLocation"
        Me.wfLocation.Size = New System.Drawing.Size(367, 48)
        Me.wfLocation.Text = "XX-XXX"
        Me.wfLocation.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField2
        '
        Me.WarpField2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(0, 0)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(100, 48)
        Me.WarpField2.Text = "Location"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(0, 151)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 48)
        Me.Label1.Text = "SerialNo"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.Location = New System.Drawing.Point(255, 151)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 48)
        Me.Label2.Text = "Total"
        '
        'wfSerial
        '
        Me.wfSerial.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.wfSerial.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial.Location = New System.Drawing.Point(0, 200)
        Me.wfSerial.Name = "wfSerial"
        Me.wfSerial.Size = New System.Drawing.Size(231, 48)
        Me.wfSerial.Text = "XXXXXX"
        '
        'wfPut
        '
        Me.wfPut.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.wfPut.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfPut.Location = New System.Drawing.Point(255, 200)
        Me.wfPut.Name = "wfPut"
        Me.wfPut.Size = New System.Drawing.Size(155, 48)
        Me.wfPut.Text = "ZZZZ9"
        Me.wfPut.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(0, 303)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(475, 38)
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(0, 273)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(475, 27)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'LocationScanForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.wfPut)
        Me.Controls.Add(Me.wfSerial)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.WarpField14)
        Me.Controls.Add(Me.ZoneValue)
        Me.Controls.Add(Me.ClassValue)
        Me.Controls.Add(Me.WarpField13)
        Me.Controls.Add(Me.wfPart)
        Me.Controls.Add(Me.WarpField11)
        Me.Controls.Add(Me.wfLocation)
        Me.Controls.Add(Me.WarpField2)
        Me.Name = "LocationScanForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WarpField14 As System.Windows.Forms.Label
    Friend WithEvents ZoneValue As System.Windows.Forms.Label
    Friend WithEvents ClassValue As System.Windows.Forms.Label
    Friend WithEvents WarpField13 As System.Windows.Forms.Label
    Friend WithEvents wfPart As System.Windows.Forms.Label
    Friend WithEvents WarpField11 As System.Windows.Forms.Label
    Friend WithEvents wfLocation As System.Windows.Forms.Label
    Friend WithEvents WarpField2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents wfSerial As System.Windows.Forms.Label
    Friend WithEvents wfPut As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class

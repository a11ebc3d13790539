<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CartonScanForm2
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ZncLabel5 = New System.Windows.Forms.Label
        Me.ZncLabel4 = New System.Windows.Forms.Label
        Me.ZncLabel3 = New System.Windows.Forms.Label
        Me.ZncLabel2 = New System.Windows.Forms.Label
        Me.ZncLabel1 = New System.Windows.Forms.Label
        Me.ClLabel5 = New System.Windows.Forms.Label
        Me.ClLabel4 = New System.Windows.Forms.Label
        Me.ClLabel3 = New System.Windows.Forms.Label
        Me.ClLabel2 = New System.Windows.Forms.Label
        Me.ClLabel1 = New System.Windows.Forms.Label
        Me.WarpField8 = New System.Windows.Forms.Label
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfName = New System.Windows.Forms.Label
        Me.wfPut1 = New System.Windows.Forms.Label
        Me.WarpField11 = New System.Windows.Forms.Label
        Me.wfSerial5 = New System.Windows.Forms.Label
        Me.wfPart5 = New System.Windows.Forms.Label
        Me.IdLabel5 = New System.Windows.Forms.Label
        Me.wfSerial4 = New System.Windows.Forms.Label
        Me.wfPart4 = New System.Windows.Forms.Label
        Me.IdLabel4 = New System.Windows.Forms.Label
        Me.wfSerial3 = New System.Windows.Forms.Label
        Me.wfPart3 = New System.Windows.Forms.Label
        Me.IdLabel3 = New System.Windows.Forms.Label
        Me.wfSerial2 = New System.Windows.Forms.Label
        Me.wfPart2 = New System.Windows.Forms.Label
        Me.IdLabel2 = New System.Windows.Forms.Label
        Me.wfSerial1 = New System.Windows.Forms.Label
        Me.wfPart1 = New System.Windows.Forms.Label
        Me.IdLabel1 = New System.Windows.Forms.Label
        Me.WarpField6 = New System.Windows.Forms.Label
        Me.WarpField1 = New System.Windows.Forms.Label
        Me.WarpField4 = New System.Windows.Forms.Label
        Me.CartonNoLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ZncLabel5
        '
        Me.ZncLabel5.BackColor = System.Drawing.Color.White
        Me.ZncLabel5.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncLabel5.Location = New System.Drawing.Point(293, 192)
        Me.ZncLabel5.Name = "ZncLabel5"
        Me.ZncLabel5.Size = New System.Drawing.Size(50, 24)
        Me.ZncLabel5.Text = "X"
        Me.ZncLabel5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ZncLabel4
        '
        Me.ZncLabel4.BackColor = System.Drawing.Color.White
        Me.ZncLabel4.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncLabel4.Location = New System.Drawing.Point(293, 164)
        Me.ZncLabel4.Name = "ZncLabel4"
        Me.ZncLabel4.Size = New System.Drawing.Size(50, 24)
        Me.ZncLabel4.Text = "X"
        Me.ZncLabel4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ZncLabel3
        '
        Me.ZncLabel3.BackColor = System.Drawing.Color.White
        Me.ZncLabel3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncLabel3.Location = New System.Drawing.Point(293, 136)
        Me.ZncLabel3.Name = "ZncLabel3"
        Me.ZncLabel3.Size = New System.Drawing.Size(50, 24)
        Me.ZncLabel3.Text = "X"
        Me.ZncLabel3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ZncLabel2
        '
        Me.ZncLabel2.BackColor = System.Drawing.Color.White
        Me.ZncLabel2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncLabel2.Location = New System.Drawing.Point(293, 108)
        Me.ZncLabel2.Name = "ZncLabel2"
        Me.ZncLabel2.Size = New System.Drawing.Size(50, 24)
        Me.ZncLabel2.Text = "X"
        Me.ZncLabel2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ZncLabel1
        '
        Me.ZncLabel1.BackColor = System.Drawing.Color.White
        Me.ZncLabel1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncLabel1.Location = New System.Drawing.Point(293, 80)
        Me.ZncLabel1.Name = "ZncLabel1"
        Me.ZncLabel1.Size = New System.Drawing.Size(50, 24)
        Me.ZncLabel1.Text = "X"
        Me.ZncLabel1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClLabel5
        '
        Me.ClLabel5.BackColor = System.Drawing.Color.White
        Me.ClLabel5.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClLabel5.Location = New System.Drawing.Point(234, 192)
        Me.ClLabel5.Name = "ClLabel5"
        Me.ClLabel5.Size = New System.Drawing.Size(50, 24)
        Me.ClLabel5.Text = "XX"
        Me.ClLabel5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClLabel4
        '
        Me.ClLabel4.BackColor = System.Drawing.Color.White
        Me.ClLabel4.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClLabel4.Location = New System.Drawing.Point(234, 164)
        Me.ClLabel4.Name = "ClLabel4"
        Me.ClLabel4.Size = New System.Drawing.Size(50, 24)
        Me.ClLabel4.Text = "XX"
        Me.ClLabel4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClLabel3
        '
        Me.ClLabel3.BackColor = System.Drawing.Color.White
        Me.ClLabel3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClLabel3.Location = New System.Drawing.Point(234, 136)
        Me.ClLabel3.Name = "ClLabel3"
        Me.ClLabel3.Size = New System.Drawing.Size(50, 24)
        Me.ClLabel3.Text = "XX"
        Me.ClLabel3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClLabel2
        '
        Me.ClLabel2.BackColor = System.Drawing.Color.White
        Me.ClLabel2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClLabel2.Location = New System.Drawing.Point(234, 108)
        Me.ClLabel2.Name = "ClLabel2"
        Me.ClLabel2.Size = New System.Drawing.Size(50, 24)
        Me.ClLabel2.Text = "XX"
        Me.ClLabel2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClLabel1
        '
        Me.ClLabel1.BackColor = System.Drawing.Color.White
        Me.ClLabel1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClLabel1.Location = New System.Drawing.Point(234, 80)
        Me.ClLabel1.Name = "ClLabel1"
        Me.ClLabel1.Size = New System.Drawing.Size(50, 24)
        Me.ClLabel1.Text = "XX"
        Me.ClLabel1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField8
        '
        Me.WarpField8.BackColor = System.Drawing.Color.White
        Me.WarpField8.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField8.Location = New System.Drawing.Point(293, 48)
        Me.WarpField8.Name = "WarpField8"
        Me.WarpField8.Size = New System.Drawing.Size(50, 24)
        Me.WarpField8.Text = "Znc"
        Me.WarpField8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(234, 48)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(50, 24)
        Me.WarpField7.Text = "CL"
        Me.WarpField7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField3
        '
        Me.WarpField3.BackColor = System.Drawing.Color.White
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(0, 0)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(160, 44)
        Me.WarpField3.Text = "CartonNo"
        '
        'WarpBox1
        '
        Me.WarpBox1.Location = New System.Drawing.Point(0, 277)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 307)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'wfPut1
        '
        Me.wfPut1.BackColor = System.Drawing.Color.White
        Me.wfPut1.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfPut1.Location = New System.Drawing.Point(351, 216)
        Me.wfPut1.Name = "wfPut1"
        Me.wfPut1.Size = New System.Drawing.Size(120, 44)
        Me.wfPut1.Text = "ZZZZ9"
        Me.wfPut1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField11
        '
        Me.WarpField11.BackColor = System.Drawing.Color.White
        Me.WarpField11.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField11.Location = New System.Drawing.Point(224, 216)
        Me.WarpField11.Name = "WarpField11"
        Me.WarpField11.Size = New System.Drawing.Size(120, 44)
        Me.WarpField11.Text = "Total"
        Me.WarpField11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSerial5
        '
        Me.wfSerial5.BackColor = System.Drawing.Color.White
        Me.wfSerial5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial5.Location = New System.Drawing.Point(355, 188)
        Me.wfSerial5.Name = "wfSerial5"
        Me.wfSerial5.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial5.Text = "XXXXXX"
        '
        'wfPart5
        '
        Me.wfPart5.BackColor = System.Drawing.Color.White
        Me.wfPart5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart5.Location = New System.Drawing.Point(57, 188)
        Me.wfPart5.Name = "wfPart5"
        Me.wfPart5.Size = New System.Drawing.Size(170, 28)
        Me.wfPart5.Text = "XXXX-XX-XXXX"
        '
        'IdLabel5
        '
        Me.IdLabel5.BackColor = System.Drawing.Color.White
        Me.IdLabel5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.IdLabel5.Location = New System.Drawing.Point(-2, 188)
        Me.IdLabel5.Name = "IdLabel5"
        Me.IdLabel5.Size = New System.Drawing.Size(36, 28)
        Me.IdLabel5.Text = "X"
        Me.IdLabel5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSerial4
        '
        Me.wfSerial4.BackColor = System.Drawing.Color.White
        Me.wfSerial4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial4.Location = New System.Drawing.Point(355, 160)
        Me.wfSerial4.Name = "wfSerial4"
        Me.wfSerial4.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial4.Text = "XXXXXX"
        '
        'wfPart4
        '
        Me.wfPart4.BackColor = System.Drawing.Color.White
        Me.wfPart4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart4.Location = New System.Drawing.Point(57, 160)
        Me.wfPart4.Name = "wfPart4"
        Me.wfPart4.Size = New System.Drawing.Size(170, 28)
        Me.wfPart4.Text = "XXXX-XX-XXXX"
        '
        'IdLabel4
        '
        Me.IdLabel4.BackColor = System.Drawing.Color.White
        Me.IdLabel4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.IdLabel4.Location = New System.Drawing.Point(-2, 160)
        Me.IdLabel4.Name = "IdLabel4"
        Me.IdLabel4.Size = New System.Drawing.Size(36, 28)
        Me.IdLabel4.Text = "X"
        Me.IdLabel4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSerial3
        '
        Me.wfSerial3.BackColor = System.Drawing.Color.White
        Me.wfSerial3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial3.Location = New System.Drawing.Point(355, 132)
        Me.wfSerial3.Name = "wfSerial3"
        Me.wfSerial3.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial3.Text = "XXXXXX"
        '
        'wfPart3
        '
        Me.wfPart3.BackColor = System.Drawing.Color.White
        Me.wfPart3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart3.Location = New System.Drawing.Point(57, 132)
        Me.wfPart3.Name = "wfPart3"
        Me.wfPart3.Size = New System.Drawing.Size(170, 28)
        Me.wfPart3.Text = "XXXX-XX-XXXX"
        '
        'IdLabel3
        '
        Me.IdLabel3.BackColor = System.Drawing.Color.White
        Me.IdLabel3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.IdLabel3.Location = New System.Drawing.Point(-2, 132)
        Me.IdLabel3.Name = "IdLabel3"
        Me.IdLabel3.Size = New System.Drawing.Size(36, 28)
        Me.IdLabel3.Text = "X"
        Me.IdLabel3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSerial2
        '
        Me.wfSerial2.BackColor = System.Drawing.Color.White
        Me.wfSerial2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial2.Location = New System.Drawing.Point(355, 104)
        Me.wfSerial2.Name = "wfSerial2"
        Me.wfSerial2.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial2.Text = "XXXXXX"
        '
        'wfPart2
        '
        Me.wfPart2.BackColor = System.Drawing.Color.White
        Me.wfPart2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart2.Location = New System.Drawing.Point(57, 104)
        Me.wfPart2.Name = "wfPart2"
        Me.wfPart2.Size = New System.Drawing.Size(170, 28)
        Me.wfPart2.Text = "XXXX-XX-XXXX"
        '
        'IdLabel2
        '
        Me.IdLabel2.BackColor = System.Drawing.Color.White
        Me.IdLabel2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.IdLabel2.Location = New System.Drawing.Point(-2, 104)
        Me.IdLabel2.Name = "IdLabel2"
        Me.IdLabel2.Size = New System.Drawing.Size(36, 28)
        Me.IdLabel2.Text = "X"
        Me.IdLabel2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSerial1
        '
        Me.wfSerial1.BackColor = System.Drawing.Color.White
        Me.wfSerial1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial1.Location = New System.Drawing.Point(355, 76)
        Me.wfSerial1.Name = "wfSerial1"
        Me.wfSerial1.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial1.Text = "XXXXXX"
        '
        'wfPart1
        '
        Me.wfPart1.BackColor = System.Drawing.Color.White
        Me.wfPart1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart1.Location = New System.Drawing.Point(57, 76)
        Me.wfPart1.Name = "wfPart1"
        Me.wfPart1.Size = New System.Drawing.Size(170, 28)
        Me.wfPart1.Text = "XXXX-XX-XXXX"
        '
        'IdLabel1
        '
        Me.IdLabel1.BackColor = System.Drawing.Color.White
        Me.IdLabel1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.IdLabel1.Location = New System.Drawing.Point(-2, 76)
        Me.IdLabel1.Name = "IdLabel1"
        Me.IdLabel1.Size = New System.Drawing.Size(36, 28)
        Me.IdLabel1.Text = "X"
        Me.IdLabel1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField6
        '
        Me.WarpField6.BackColor = System.Drawing.Color.White
        Me.WarpField6.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField6.Location = New System.Drawing.Point(355, 48)
        Me.WarpField6.Name = "WarpField6"
        Me.WarpField6.Size = New System.Drawing.Size(120, 28)
        Me.WarpField6.Text = "Serial"
        '
        'WarpField1
        '
        Me.WarpField1.BackColor = System.Drawing.Color.White
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(57, 48)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(180, 28)
        Me.WarpField1.Text = "Part-No"
        '
        'WarpField4
        '
        Me.WarpField4.BackColor = System.Drawing.Color.White
        Me.WarpField4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField4.Location = New System.Drawing.Point(-2, 48)
        Me.WarpField4.Name = "WarpField4"
        Me.WarpField4.Size = New System.Drawing.Size(36, 28)
        Me.WarpField4.Text = "ID"
        Me.WarpField4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CartonNoLabel
        '
        Me.CartonNoLabel.BackColor = System.Drawing.Color.White
        Me.CartonNoLabel.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.CartonNoLabel.Location = New System.Drawing.Point(316, 0)
        Me.CartonNoLabel.Name = "CartonNoLabel"
        Me.CartonNoLabel.Size = New System.Drawing.Size(160, 44)
        Me.CartonNoLabel.Text = "XXXXX"
        Me.CartonNoLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CartonScanForm2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.ZncLabel5)
        Me.Controls.Add(Me.ZncLabel4)
        Me.Controls.Add(Me.ZncLabel3)
        Me.Controls.Add(Me.ZncLabel2)
        Me.Controls.Add(Me.ZncLabel1)
        Me.Controls.Add(Me.ClLabel5)
        Me.Controls.Add(Me.ClLabel4)
        Me.Controls.Add(Me.ClLabel3)
        Me.Controls.Add(Me.ClLabel2)
        Me.Controls.Add(Me.ClLabel1)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.WarpField3)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.wfPut1)
        Me.Controls.Add(Me.WarpField11)
        Me.Controls.Add(Me.wfSerial5)
        Me.Controls.Add(Me.wfPart5)
        Me.Controls.Add(Me.IdLabel5)
        Me.Controls.Add(Me.wfSerial4)
        Me.Controls.Add(Me.wfPart4)
        Me.Controls.Add(Me.IdLabel4)
        Me.Controls.Add(Me.wfSerial3)
        Me.Controls.Add(Me.wfPart3)
        Me.Controls.Add(Me.IdLabel3)
        Me.Controls.Add(Me.wfSerial2)
        Me.Controls.Add(Me.wfPart2)
        Me.Controls.Add(Me.IdLabel2)
        Me.Controls.Add(Me.wfSerial1)
        Me.Controls.Add(Me.wfPart1)
        Me.Controls.Add(Me.IdLabel1)
        Me.Controls.Add(Me.WarpField6)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.WarpField4)
        Me.Controls.Add(Me.CartonNoLabel)
        Me.Name = "CartonScanForm2"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ZncLabel5 As System.Windows.Forms.Label
    Friend WithEvents ZncLabel4 As System.Windows.Forms.Label
    Friend WithEvents ZncLabel3 As System.Windows.Forms.Label
    Friend WithEvents ZncLabel2 As System.Windows.Forms.Label
    Friend WithEvents ZncLabel1 As System.Windows.Forms.Label
    Friend WithEvents ClLabel5 As System.Windows.Forms.Label
    Friend WithEvents ClLabel4 As System.Windows.Forms.Label
    Friend WithEvents ClLabel3 As System.Windows.Forms.Label
    Friend WithEvents ClLabel2 As System.Windows.Forms.Label
    Friend WithEvents ClLabel1 As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents wfPut1 As System.Windows.Forms.Label
    Friend WithEvents WarpField11 As System.Windows.Forms.Label
    Friend WithEvents wfSerial5 As System.Windows.Forms.Label
    Friend WithEvents wfPart5 As System.Windows.Forms.Label
    Friend WithEvents IdLabel5 As System.Windows.Forms.Label
    Friend WithEvents wfSerial4 As System.Windows.Forms.Label
    Friend WithEvents wfPart4 As System.Windows.Forms.Label
    Friend WithEvents IdLabel4 As System.Windows.Forms.Label
    Friend WithEvents wfSerial3 As System.Windows.Forms.Label
    Friend WithEvents wfPart3 As System.Windows.Forms.Label
    Friend WithEvents IdLabel3 As System.Windows.Forms.Label
    Friend WithEvents wfSerial2 As System.Windows.Forms.Label
    Friend WithEvents wfPart2 As System.Windows.Forms.Label
    Friend WithEvents IdLabel2 As System.Windows.Forms.Label
    Friend WithEvents wfSerial1 As System.Windows.Forms.Label
    Friend WithEvents wfPart1 As System.Windows.Forms.Label
    Friend WithEvents IdLabel1 As System.Windows.Forms.Label
    Friend WithEvents WarpField6 As System.Windows.Forms.Label
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    Friend WithEvents WarpField4 As System.Windows.Forms.Label
    Friend WithEvents CartonNoLabel As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PackingForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WarpBox1 = New System.Windows.Forms.PictureBox()
        Me.wfName = New System.Windows.Forms.Label()
        Me.wfPut1 = New System.Windows.Forms.Label()
        Me.WarpField11 = New System.Windows.Forms.Label()
        Me.wfSerial5 = New System.Windows.Forms.Label()
        Me.wfPartNo5 = New System.Windows.Forms.Label()
        Me.PartIdLabel5 = New System.Windows.Forms.Label()
        Me.wfSerial4 = New System.Windows.Forms.Label()
        Me.wfPartNo4 = New System.Windows.Forms.Label()
        Me.PartIdLabel4 = New System.Windows.Forms.Label()
        Me.wfSerial3 = New System.Windows.Forms.Label()
        Me.wfPartNo3 = New System.Windows.Forms.Label()
        Me.PartIdLabel3 = New System.Windows.Forms.Label()
        Me.wfSerial2 = New System.Windows.Forms.Label()
        Me.wfPartNo2 = New System.Windows.Forms.Label()
        Me.PartIdLabel2 = New System.Windows.Forms.Label()
        Me.wfSerial1 = New System.Windows.Forms.Label()
        Me.wfPartNo1 = New System.Windows.Forms.Label()
        Me.PartIdLabel1 = New System.Windows.Forms.Label()
        Me.WarpField6 = New System.Windows.Forms.Label()
        Me.WarpField1 = New System.Windows.Forms.Label()
        Me.WarpField4 = New System.Windows.Forms.Label()
        Me.wfTotalPG = New System.Windows.Forms.Label()
        Me.WarpField3 = New System.Windows.Forms.Label()
        Me.WarpField8 = New System.Windows.Forms.Label()
        Me.WarpField7 = New System.Windows.Forms.Label()
        Me.ClLabel1 = New System.Windows.Forms.Label()
        Me.ClLabel2 = New System.Windows.Forms.Label()
        Me.ClLabel3 = New System.Windows.Forms.Label()
        Me.ClLabel4 = New System.Windows.Forms.Label()
        Me.ClLabel5 = New System.Windows.Forms.Label()
        Me.ZncLabel1 = New System.Windows.Forms.Label()
        Me.ZncLabel2 = New System.Windows.Forms.Label()
        Me.ZncLabel3 = New System.Windows.Forms.Label()
        Me.ZncLabel4 = New System.Windows.Forms.Label()
        Me.ZncLabel5 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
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
        'wfPartNo5
        '
        Me.wfPartNo5.BackColor = System.Drawing.Color.White
        Me.wfPartNo5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPartNo5.Location = New System.Drawing.Point(57, 188)
        Me.wfPartNo5.Name = "wfPartNo5"
        Me.wfPartNo5.Size = New System.Drawing.Size(170, 28)
        Me.wfPartNo5.Text = "XXXX-XX-XXXX"
        '
        'PartIdLabel5
        '
        Me.PartIdLabel5.BackColor = System.Drawing.Color.White
        Me.PartIdLabel5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.PartIdLabel5.Location = New System.Drawing.Point(-2, 188)
        Me.PartIdLabel5.Name = "PartIdLabel5"
        Me.PartIdLabel5.Size = New System.Drawing.Size(36, 28)
        Me.PartIdLabel5.Text = "X"
        Me.PartIdLabel5.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'wfPartNo4
        '
        Me.wfPartNo4.BackColor = System.Drawing.Color.White
        Me.wfPartNo4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPartNo4.Location = New System.Drawing.Point(57, 160)
        Me.wfPartNo4.Name = "wfPartNo4"
        Me.wfPartNo4.Size = New System.Drawing.Size(170, 28)
        Me.wfPartNo4.Text = "XXXX-XX-XXXX"
        '
        'PartIdLabel4
        '
        Me.PartIdLabel4.BackColor = System.Drawing.Color.White
        Me.PartIdLabel4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.PartIdLabel4.Location = New System.Drawing.Point(-2, 160)
        Me.PartIdLabel4.Name = "PartIdLabel4"
        Me.PartIdLabel4.Size = New System.Drawing.Size(36, 28)
        Me.PartIdLabel4.Text = "X"
        Me.PartIdLabel4.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'wfPartNo3
        '
        Me.wfPartNo3.BackColor = System.Drawing.Color.White
        Me.wfPartNo3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPartNo3.Location = New System.Drawing.Point(57, 132)
        Me.wfPartNo3.Name = "wfPartNo3"
        Me.wfPartNo3.Size = New System.Drawing.Size(170, 28)
        Me.wfPartNo3.Text = "XXXX-XX-XXXX"
        '
        'PartIdLabel3
        '
        Me.PartIdLabel3.BackColor = System.Drawing.Color.White
        Me.PartIdLabel3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.PartIdLabel3.Location = New System.Drawing.Point(-2, 132)
        Me.PartIdLabel3.Name = "PartIdLabel3"
        Me.PartIdLabel3.Size = New System.Drawing.Size(36, 28)
        Me.PartIdLabel3.Text = "X"
        Me.PartIdLabel3.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'wfPartNo2
        '
        Me.wfPartNo2.BackColor = System.Drawing.Color.White
        Me.wfPartNo2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPartNo2.Location = New System.Drawing.Point(57, 104)
        Me.wfPartNo2.Name = "wfPartNo2"
        Me.wfPartNo2.Size = New System.Drawing.Size(170, 28)
        Me.wfPartNo2.Text = "XXXX-XX-XXXX"
        '
        'PartIdLabel2
        '
        Me.PartIdLabel2.BackColor = System.Drawing.Color.White
        Me.PartIdLabel2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.PartIdLabel2.Location = New System.Drawing.Point(-2, 104)
        Me.PartIdLabel2.Name = "PartIdLabel2"
        Me.PartIdLabel2.Size = New System.Drawing.Size(36, 28)
        Me.PartIdLabel2.Text = "X"
        Me.PartIdLabel2.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'wfPartNo1
        '
        Me.wfPartNo1.BackColor = System.Drawing.Color.White
        Me.wfPartNo1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPartNo1.Location = New System.Drawing.Point(57, 76)
        Me.wfPartNo1.Name = "wfPartNo1"
        Me.wfPartNo1.Size = New System.Drawing.Size(170, 28)
        Me.wfPartNo1.Text = "XXXX-XX-XXXX"
        '
        'PartIdLabel1
        '
        Me.PartIdLabel1.BackColor = System.Drawing.Color.White
        Me.PartIdLabel1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.PartIdLabel1.Location = New System.Drawing.Point(-2, 76)
        Me.PartIdLabel1.Name = "PartIdLabel1"
        Me.PartIdLabel1.Size = New System.Drawing.Size(36, 28)
        Me.PartIdLabel1.Text = "X"
        Me.PartIdLabel1.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'wfTotalPG
        '
        Me.wfTotalPG.BackColor = System.Drawing.Color.White
        Me.wfTotalPG.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfTotalPG.Location = New System.Drawing.Point(316, 0)
        Me.wfTotalPG.Name = "wfTotalPG"
        Me.wfTotalPG.Size = New System.Drawing.Size(160, 44)
        Me.wfTotalPG.Text = "XXXXX"
        Me.wfTotalPG.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'PackingForm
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
        Me.Controls.Add(Me.wfPartNo5)
        Me.Controls.Add(Me.PartIdLabel5)
        Me.Controls.Add(Me.wfSerial4)
        Me.Controls.Add(Me.wfPartNo4)
        Me.Controls.Add(Me.PartIdLabel4)
        Me.Controls.Add(Me.wfSerial3)
        Me.Controls.Add(Me.wfPartNo3)
        Me.Controls.Add(Me.PartIdLabel3)
        Me.Controls.Add(Me.wfSerial2)
        Me.Controls.Add(Me.wfPartNo2)
        Me.Controls.Add(Me.PartIdLabel2)
        Me.Controls.Add(Me.wfSerial1)
        Me.Controls.Add(Me.wfPartNo1)
        Me.Controls.Add(Me.PartIdLabel1)
        Me.Controls.Add(Me.WarpField6)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.WarpField4)
        Me.Controls.Add(Me.wfTotalPG)
        Me.Name = "PackingForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents wfPut1 As System.Windows.Forms.Label
    Friend WithEvents WarpField11 As System.Windows.Forms.Label
    Friend WithEvents wfSerial5 As System.Windows.Forms.Label
    Friend WithEvents wfPartNo5 As System.Windows.Forms.Label
    Friend WithEvents PartIdLabel5 As System.Windows.Forms.Label
    Friend WithEvents wfSerial4 As System.Windows.Forms.Label
    Friend WithEvents wfPartNo4 As System.Windows.Forms.Label
    Friend WithEvents PartIdLabel4 As System.Windows.Forms.Label
    Friend WithEvents wfSerial3 As System.Windows.Forms.Label
    Friend WithEvents wfPartNo3 As System.Windows.Forms.Label
    Friend WithEvents PartIdLabel3 As System.Windows.Forms.Label
    Friend WithEvents wfSerial2 As System.Windows.Forms.Label
    Friend WithEvents wfPartNo2 As System.Windows.Forms.Label
    Friend WithEvents PartIdLabel2 As System.Windows.Forms.Label
    Friend WithEvents wfSerial1 As System.Windows.Forms.Label
    Friend WithEvents wfPartNo1 As System.Windows.Forms.Label
    Friend WithEvents PartIdLabel1 As System.Windows.Forms.Label
    Friend WithEvents WarpField6 As System.Windows.Forms.Label
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    Friend WithEvents WarpField4 As System.Windows.Forms.Label
    Friend WithEvents wfTotalPG As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents ClLabel1 As System.Windows.Forms.Label
    Friend WithEvents ClLabel2 As System.Windows.Forms.Label
    Friend WithEvents ClLabel3 As System.Windows.Forms.Label
    Friend WithEvents ClLabel4 As System.Windows.Forms.Label
    Friend WithEvents ClLabel5 As System.Windows.Forms.Label
    Friend WithEvents ZncLabel1 As System.Windows.Forms.Label
    Friend WithEvents ZncLabel2 As System.Windows.Forms.Label
    Friend WithEvents ZncLabel3 As System.Windows.Forms.Label
    Friend WithEvents ZncLabel4 As System.Windows.Forms.Label
    Friend WithEvents ZncLabel5 As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Screen5040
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
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.wfQty2 = New System.Windows.Forms.Label
        Me.WarpField9 = New System.Windows.Forms.Label
        Me.wfQty1 = New System.Windows.Forms.Label
        Me.wfPkg2 = New System.Windows.Forms.Label
        Me.WarpField6 = New System.Windows.Forms.Label
        Me.wfPkg1 = New System.Windows.Forms.Label
        Me.WarpField1 = New System.Windows.Forms.Label
        Me.WarpField14 = New System.Windows.Forms.Label
        Me.wfZ = New System.Windows.Forms.Label
        Me.wfCL = New System.Windows.Forms.Label
        Me.WarpField13 = New System.Windows.Forms.Label
        Me.wfPart = New System.Windows.Forms.Label
        Me.WarpField11 = New System.Windows.Forms.Label
        Me.wfLctn2 = New System.Windows.Forms.Label
        Me.WarpField5 = New System.Windows.Forms.Label
        Me.wfLctn1 = New System.Windows.Forms.Label
        Me.WarpField2 = New System.Windows.Forms.Label
        Me.wfCrtnNo = New System.Windows.Forms.Label
        Me.WarpField10 = New System.Windows.Forms.Label
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(0, 104)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(100, 48)
        Me.WarpField7.Text = "Qty"
        '
        'wfQty2
        '
        Me.wfQty2.BackColor = System.Drawing.Color.White
        Me.wfQty2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfQty2.Location = New System.Drawing.Point(255, 104)
        Me.wfQty2.Name = "wfQty2"
        Me.wfQty2.Size = New System.Drawing.Size(130, 48)
        Me.wfQty2.Text = "9"
        Me.wfQty2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField9
        '
        Me.WarpField9.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField9.Location = New System.Drawing.Point(233, 104)
        Me.WarpField9.Name = "WarpField9"
        Me.WarpField9.Size = New System.Drawing.Size(20, 48)
        Me.WarpField9.Text = "/"
        Me.WarpField9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfQty1
        '
        Me.wfQty1.BackColor = System.Drawing.Color.White
        Me.wfQty1.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfQty1.Location = New System.Drawing.Point(101, 104)
        Me.wfQty1.Name = "wfQty1"
        Me.wfQty1.Size = New System.Drawing.Size(130, 48)
        Me.wfQty1.Text = "9"
        Me.wfQty1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPkg2
        '
        Me.wfPkg2.BackColor = System.Drawing.Color.White
        Me.wfPkg2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfPkg2.Location = New System.Drawing.Point(255, 254)
        Me.wfPkg2.Name = "wfPkg2"
        Me.wfPkg2.Size = New System.Drawing.Size(100, 48)
        Me.wfPkg2.Text = "9"
        Me.wfPkg2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField6
        '
        Me.WarpField6.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField6.Location = New System.Drawing.Point(233, 253)
        Me.WarpField6.Name = "WarpField6"
        Me.WarpField6.Size = New System.Drawing.Size(20, 48)
        Me.WarpField6.Text = "/"
        Me.WarpField6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPkg1
        '
        Me.wfPkg1.BackColor = System.Drawing.Color.White
        Me.wfPkg1.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfPkg1.Location = New System.Drawing.Point(131, 254)
        Me.wfPkg1.Name = "wfPkg1"
        Me.wfPkg1.Size = New System.Drawing.Size(100, 48)
        Me.wfPkg1.Text = "1"
        Me.wfPkg1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField1
        '
        Me.WarpField1.BackColor = System.Drawing.Color.White
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(0, 254)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(125, 48)
        Me.WarpField1.Text = "#ofPackage"
        '
        'WarpField14
        '
        Me.WarpField14.BackColor = System.Drawing.Color.White
        Me.WarpField14.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField14.Location = New System.Drawing.Point(418, 154)
        Me.WarpField14.Name = "WarpField14"
        Me.WarpField14.Size = New System.Drawing.Size(50, 48)
        Me.WarpField14.Text = "Z"
        Me.WarpField14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfZ
        '
        Me.wfZ.BackColor = System.Drawing.Color.White
        Me.wfZ.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfZ.Location = New System.Drawing.Point(419, 205)
        Me.wfZ.Name = "wfZ"
        Me.wfZ.Size = New System.Drawing.Size(50, 48)
        Me.wfZ.Text = "X"
        Me.wfZ.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCL
        '
        Me.wfCL.BackColor = System.Drawing.Color.White
        Me.wfCL.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfCL.Location = New System.Drawing.Point(329, 205)
        Me.wfCL.Name = "wfCL"
        Me.wfCL.Size = New System.Drawing.Size(80, 48)
        Me.wfCL.Text = "XX"
        Me.wfCL.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField13
        '
        Me.WarpField13.BackColor = System.Drawing.Color.White
        Me.WarpField13.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField13.Location = New System.Drawing.Point(330, 154)
        Me.WarpField13.Name = "WarpField13"
        Me.WarpField13.Size = New System.Drawing.Size(80, 48)
        Me.WarpField13.Text = "CL"
        Me.WarpField13.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPart
        '
        Me.wfPart.BackColor = System.Drawing.Color.White
        Me.wfPart.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart.Location = New System.Drawing.Point(0, 205)
        Me.wfPart.Name = "wfPart"
        Me.wfPart.Size = New System.Drawing.Size(324, 48)
        Me.wfPart.Text = "XXXX-XX-XXXX"
        Me.wfPart.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField11
        '
        Me.WarpField11.BackColor = System.Drawing.Color.White
        Me.WarpField11.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField11.Location = New System.Drawing.Point(0, 154)
        Me.WarpField11.Name = "WarpField11"
        Me.WarpField11.Size = New System.Drawing.Size(100, 48)
        Me.WarpField11.Text = "PartNo"
        '
        'wfLctn2
        '
        Me.wfLctn2.BackColor = System.Drawing.Color.White
        Me.wfLctn2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLctn2.Location = New System.Drawing.Point(255, 52)
        Me.wfLctn2.Name = "wfLctn2"
        Me.wfLctn2.Size = New System.Drawing.Size(130, 48)
        Me.wfLctn2.Text = "XXX"
        Me.wfLctn2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField5
        '
        Me.WarpField5.BackColor = System.Drawing.Color.White
        Me.WarpField5.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField5.Location = New System.Drawing.Point(233, 52)
        Me.WarpField5.Name = "WarpField5"
        Me.WarpField5.Size = New System.Drawing.Size(20, 48)
        Me.WarpField5.Text = "-"
        Me.WarpField5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfLctn1
        '
        Me.wfLctn1.BackColor = System.Drawing.Color.White
        Me.wfLctn1.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLctn1.Location = New System.Drawing.Point(101, 52)
        Me.wfLctn1.Name = "wfLctn1"
        Me.wfLctn1.Size = New System.Drawing.Size(130, 48)
        Me.wfLctn1.Text = "XX"
        Me.wfLctn1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField2
        '
        Me.WarpField2.BackColor = System.Drawing.Color.White
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(0, 52)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(100, 48)
        Me.WarpField2.Text = "Location"
        '
        'wfCrtnNo
        '
        Me.wfCrtnNo.BackColor = System.Drawing.Color.White
        Me.wfCrtnNo.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCrtnNo.Location = New System.Drawing.Point(101, 0)
        Me.wfCrtnNo.Name = "wfCrtnNo"
        Me.wfCrtnNo.Size = New System.Drawing.Size(284, 48)
        Me.wfCrtnNo.Text = "XXXXX"
        Me.wfCrtnNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField10
        '
        Me.WarpField10.BackColor = System.Drawing.Color.White
        Me.WarpField10.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField10.Location = New System.Drawing.Point(0, 0)
        Me.WarpField10.Name = "WarpField10"
        Me.WarpField10.Size = New System.Drawing.Size(100, 48)
        Me.WarpField10.Text = "CartonNo"
        '
        'wfName
        '
        Me.wfName.BackColor = System.Drawing.Color.White
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 384)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'WarpBox1
        '
        Me.WarpBox1.BackColor = System.Drawing.Color.White
        Me.WarpBox1.Location = New System.Drawing.Point(0, 354)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'Screen5040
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
        Me.Controls.Add(Me.wfPkg2)
        Me.Controls.Add(Me.WarpField6)
        Me.Controls.Add(Me.wfPkg1)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.WarpField14)
        Me.Controls.Add(Me.wfZ)
        Me.Controls.Add(Me.wfCL)
        Me.Controls.Add(Me.WarpField13)
        Me.Controls.Add(Me.wfPart)
        Me.Controls.Add(Me.WarpField11)
        Me.Controls.Add(Me.wfLctn2)
        Me.Controls.Add(Me.WarpField5)
        Me.Controls.Add(Me.wfLctn1)
        Me.Controls.Add(Me.WarpField2)
        Me.Controls.Add(Me.wfCrtnNo)
        Me.Controls.Add(Me.WarpField10)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Name = "Screen5040"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents wfQty2 As System.Windows.Forms.Label
    Friend WithEvents WarpField9 As System.Windows.Forms.Label
    Friend WithEvents wfQty1 As System.Windows.Forms.Label
    Friend WithEvents wfPkg2 As System.Windows.Forms.Label
    Friend WithEvents WarpField6 As System.Windows.Forms.Label
    Friend WithEvents wfPkg1 As System.Windows.Forms.Label
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    Friend WithEvents WarpField14 As System.Windows.Forms.Label
    Friend WithEvents wfZ As System.Windows.Forms.Label
    Friend WithEvents wfCL As System.Windows.Forms.Label
    Friend WithEvents WarpField13 As System.Windows.Forms.Label
    Friend WithEvents wfPart As System.Windows.Forms.Label
    Friend WithEvents WarpField11 As System.Windows.Forms.Label
    Friend WithEvents wfLctn2 As System.Windows.Forms.Label
    Friend WithEvents WarpField5 As System.Windows.Forms.Label
    Friend WithEvents wfLctn1 As System.Windows.Forms.Label
    Friend WithEvents WarpField2 As System.Windows.Forms.Label
    Friend WithEvents wfCrtnNo As System.Windows.Forms.Label
    Friend WithEvents WarpField10 As System.Windows.Forms.Label
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
End Class

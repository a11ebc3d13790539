<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeliveryScanForm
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
        Me.wfName = New System.Windows.Forms.Label()
        Me.WarpBox1 = New System.Windows.Forms.PictureBox()
        Me.WarpField7 = New System.Windows.Forms.Label()
        Me.wfQty2 = New System.Windows.Forms.Label()
        Me.WarpField9 = New System.Windows.Forms.Label()
        Me.wfQty1 = New System.Windows.Forms.Label()
        Me.WarpField14 = New System.Windows.Forms.Label()
        Me.wfZ = New System.Windows.Forms.Label()
        Me.wfCL = New System.Windows.Forms.Label()
        Me.WarpField13 = New System.Windows.Forms.Label()
        Me.wfPart = New System.Windows.Forms.Label()
        Me.WarpField11 = New System.Windows.Forms.Label()
        Me.wfLctn2 = New System.Windows.Forms.Label()
        Me.WarpField5 = New System.Windows.Forms.Label()
        Me.wfLctn1 = New System.Windows.Forms.Label()
        Me.WarpField2 = New System.Windows.Forms.Label()
        Me.wfNumOfLoc = New System.Windows.Forms.Label()
        Me.WarpField3 = New System.Windows.Forms.Label()
        Me.wfCrtnNo = New System.Windows.Forms.Label()
        Me.WarpField10 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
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
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(253, 199)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(100, 24)
        Me.WarpField7.Text = "Qty"
        Me.WarpField7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfQty2
        '
        Me.wfQty2.BackColor = System.Drawing.Color.White
        Me.wfQty2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfQty2.Location = New System.Drawing.Point(377, 223)
        Me.wfQty2.Name = "wfQty2"
        Me.wfQty2.Size = New System.Drawing.Size(100, 48)
        Me.wfQty2.Text = "9"
        Me.wfQty2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField9
        '
        Me.WarpField9.BackColor = System.Drawing.Color.White
        Me.WarpField9.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField9.Location = New System.Drawing.Point(355, 223)
        Me.WarpField9.Name = "WarpField9"
        Me.WarpField9.Size = New System.Drawing.Size(20, 48)
        Me.WarpField9.Text = "/"
        Me.WarpField9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfQty1
        '
        Me.wfQty1.BackColor = System.Drawing.Color.White
        Me.wfQty1.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfQty1.Location = New System.Drawing.Point(253, 223)
        Me.wfQty1.Name = "wfQty1"
        Me.wfQty1.Size = New System.Drawing.Size(100, 48)
        Me.wfQty1.Text = "9"
        Me.wfQty1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField14
        '
        Me.WarpField14.BackColor = System.Drawing.Color.White
        Me.WarpField14.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField14.Location = New System.Drawing.Point(419, 124)
        Me.WarpField14.Name = "WarpField14"
        Me.WarpField14.Size = New System.Drawing.Size(50, 24)
        Me.WarpField14.Text = "Z"
        Me.WarpField14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfZ
        '
        Me.wfZ.BackColor = System.Drawing.Color.White
        Me.wfZ.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfZ.Location = New System.Drawing.Point(426, 148)
        Me.wfZ.Name = "wfZ"
        Me.wfZ.Size = New System.Drawing.Size(50, 48)
        Me.wfZ.Text = "X"
        Me.wfZ.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCL
        '
        Me.wfCL.BackColor = System.Drawing.Color.White
        Me.wfCL.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCL.Location = New System.Drawing.Point(346, 148)
        Me.wfCL.Name = "wfCL"
        Me.wfCL.Size = New System.Drawing.Size(80, 48)
        Me.wfCL.Text = "XX"
        Me.wfCL.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField13
        '
        Me.WarpField13.BackColor = System.Drawing.Color.White
        Me.WarpField13.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField13.Location = New System.Drawing.Point(318, 124)
        Me.WarpField13.Name = "WarpField13"
        Me.WarpField13.Size = New System.Drawing.Size(100, 24)
        Me.WarpField13.Text = "CL"
        Me.WarpField13.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPart
        '
        Me.wfPart.BackColor = System.Drawing.Color.White
        Me.wfPart.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart.Location = New System.Drawing.Point(1, 148)
        Me.wfPart.Name = "wfPart"
        Me.wfPart.Size = New System.Drawing.Size(345, 48)
        Me.wfPart.Text = "XXXX-XX-XXXX"
        Me.wfPart.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField11
        '
        Me.WarpField11.BackColor = System.Drawing.Color.White
        Me.WarpField11.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField11.Location = New System.Drawing.Point(1, 124)
        Me.WarpField11.Name = "WarpField11"
        Me.WarpField11.Size = New System.Drawing.Size(100, 24)
        Me.WarpField11.Text = "PartNo"
        '
        'wfLctn2
        '
        Me.wfLctn2.BackColor = System.Drawing.Color.White
        Me.wfLctn2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLctn2.Location = New System.Drawing.Point(256, 76)
        Me.wfLctn2.Name = "wfLctn2"
        Me.wfLctn2.Size = New System.Drawing.Size(130, 48)
        Me.wfLctn2.Text = "XXX"
        Me.wfLctn2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField5
        '
        Me.WarpField5.BackColor = System.Drawing.Color.White
        Me.WarpField5.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField5.Location = New System.Drawing.Point(234, 76)
        Me.WarpField5.Name = "WarpField5"
        Me.WarpField5.Size = New System.Drawing.Size(20, 48)
        Me.WarpField5.Text = "-"
        Me.WarpField5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfLctn1
        '
        Me.wfLctn1.BackColor = System.Drawing.Color.White
        Me.wfLctn1.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLctn1.Location = New System.Drawing.Point(102, 76)
        Me.wfLctn1.Name = "wfLctn1"
        Me.wfLctn1.Size = New System.Drawing.Size(130, 48)
        Me.wfLctn1.Text = "XX"
        Me.wfLctn1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField2
        '
        Me.WarpField2.BackColor = System.Drawing.Color.White
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(1, 49)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(100, 24)
        Me.WarpField2.Text = "Location"
        '
        'wfNumOfLoc
        '
        Me.wfNumOfLoc.BackColor = System.Drawing.Color.White
        Me.wfNumOfLoc.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfNumOfLoc.Location = New System.Drawing.Point(377, 1)
        Me.wfNumOfLoc.Name = "wfNumOfLoc"
        Me.wfNumOfLoc.Size = New System.Drawing.Size(100, 48)
        Me.wfNumOfLoc.Text = "XX"
        Me.wfNumOfLoc.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField3
        '
        Me.WarpField3.BackColor = System.Drawing.Color.White
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(297, 1)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(80, 24)
        Me.WarpField3.Text = "#ofLoc"
        '
        'wfCrtnNo
        '
        Me.wfCrtnNo.BackColor = System.Drawing.Color.White
        Me.wfCrtnNo.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCrtnNo.Location = New System.Drawing.Point(102, 1)
        Me.wfCrtnNo.Name = "wfCrtnNo"
        Me.wfCrtnNo.Size = New System.Drawing.Size(160, 48)
        Me.wfCrtnNo.Text = "XXXXX"
        Me.wfCrtnNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField10
        '
        Me.WarpField10.BackColor = System.Drawing.Color.White
        Me.WarpField10.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField10.Location = New System.Drawing.Point(1, 1)
        Me.WarpField10.Name = "WarpField10"
        Me.WarpField10.Size = New System.Drawing.Size(100, 24)
        Me.WarpField10.Text = "CartonNo"
        '
        'DeliveryScanForm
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
        Me.Controls.Add(Me.wfNumOfLoc)
        Me.Controls.Add(Me.WarpField3)
        Me.Controls.Add(Me.wfCrtnNo)
        Me.Controls.Add(Me.WarpField10)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Name = "DeliveryScanForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents wfQty2 As System.Windows.Forms.Label
    Friend WithEvents WarpField9 As System.Windows.Forms.Label
    Friend WithEvents wfQty1 As System.Windows.Forms.Label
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
    Friend WithEvents wfNumOfLoc As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents wfCrtnNo As System.Windows.Forms.Label
    Friend WithEvents WarpField10 As System.Windows.Forms.Label
End Class

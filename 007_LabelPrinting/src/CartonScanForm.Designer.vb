<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CartonScanForm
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
        Me.MscSuffixLabel = New System.Windows.Forms.Label
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.MscLabel = New System.Windows.Forms.Label
        Me.WarpField5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TrmLabel = New System.Windows.Forms.Label
        Me.PntLabel = New System.Windows.Forms.Label
        Me.WarpField9 = New System.Windows.Forms.Label
        Me.WarpField8 = New System.Windows.Forms.Label
        Me.CaseNoLabel = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.wfCartonNo = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.wfType = New System.Windows.Forms.Label
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'MscSuffixLabel
        '
        Me.MscSuffixLabel.BackColor = System.Drawing.Color.White
        Me.MscSuffixLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.MscSuffixLabel.Location = New System.Drawing.Point(314, 0)
        Me.MscSuffixLabel.Name = "MscSuffixLabel"
        Me.MscSuffixLabel.Size = New System.Drawing.Size(110, 48)
        Me.MscSuffixLabel.Text = "XX"
        Me.MscSuffixLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(291, 0)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(20, 48)
        Me.WarpField7.Text = "-"
        Me.WarpField7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MscLabel
        '
        Me.MscLabel.BackColor = System.Drawing.Color.White
        Me.MscLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.MscLabel.Location = New System.Drawing.Point(148, 0)
        Me.MscLabel.Name = "MscLabel"
        Me.MscLabel.Size = New System.Drawing.Size(140, 48)
        Me.MscLabel.Text = "XXXX"
        Me.MscLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField5
        '
        Me.WarpField5.BackColor = System.Drawing.Color.White
        Me.WarpField5.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField5.Location = New System.Drawing.Point(0, 0)
        Me.WarpField5.Name = "WarpField5"
        Me.WarpField5.Size = New System.Drawing.Size(100, 48)
        Me.WarpField5.Text = "MSC"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(262, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 48)
        Me.Label4.Text = "TRM"
        '
        'TrmLabel
        '
        Me.TrmLabel.BackColor = System.Drawing.Color.White
        Me.TrmLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.TrmLabel.Location = New System.Drawing.Point(365, 52)
        Me.TrmLabel.Name = "TrmLabel"
        Me.TrmLabel.Size = New System.Drawing.Size(110, 48)
        Me.TrmLabel.Text = "XXX"
        Me.TrmLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PntLabel
        '
        Me.PntLabel.BackColor = System.Drawing.Color.White
        Me.PntLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.PntLabel.Location = New System.Drawing.Point(148, 52)
        Me.PntLabel.Name = "PntLabel"
        Me.PntLabel.Size = New System.Drawing.Size(110, 48)
        Me.PntLabel.Text = "XXX"
        Me.PntLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField9
        '
        Me.WarpField9.BackColor = System.Drawing.Color.White
        Me.WarpField9.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField9.Location = New System.Drawing.Point(0, 52)
        Me.WarpField9.Name = "WarpField9"
        Me.WarpField9.Size = New System.Drawing.Size(100, 48)
        Me.WarpField9.Text = "PNT"
        '
        'WarpField8
        '
        Me.WarpField8.BackColor = System.Drawing.Color.White
        Me.WarpField8.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField8.Location = New System.Drawing.Point(0, 104)
        Me.WarpField8.Name = "WarpField8"
        Me.WarpField8.Size = New System.Drawing.Size(150, 48)
        Me.WarpField8.Text = "Case-No"
        '
        'CaseNoLabel
        '
        Me.CaseNoLabel.BackColor = System.Drawing.Color.White
        Me.CaseNoLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.CaseNoLabel.Location = New System.Drawing.Point(156, 104)
        Me.CaseNoLabel.Name = "CaseNoLabel"
        Me.CaseNoLabel.Size = New System.Drawing.Size(316, 48)
        Me.CaseNoLabel.Text = "999-XX-99"
        Me.CaseNoLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(0, 156)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(182, 48)
        Me.Label1.Text = "Carton-No"
        '
        'wfCartonNo
        '
        Me.wfCartonNo.BackColor = System.Drawing.Color.White
        Me.wfCartonNo.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCartonNo.Location = New System.Drawing.Point(188, 156)
        Me.wfCartonNo.Name = "wfCartonNo"
        Me.wfCartonNo.Size = New System.Drawing.Size(287, 48)
        Me.wfCartonNo.Text = "ZZZZ9"
        Me.wfCartonNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(0, 207)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(182, 48)
        Me.Label3.Text = "Type"
        '
        'wfType
        '
        Me.wfType.BackColor = System.Drawing.Color.White
        Me.wfType.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfType.Location = New System.Drawing.Point(188, 207)
        Me.wfType.Name = "wfType"
        Me.wfType.Size = New System.Drawing.Size(287, 48)
        Me.wfType.Text = "XXX"
        Me.wfType.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'CartonScanForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.wfCartonNo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CaseNoLabel)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TrmLabel)
        Me.Controls.Add(Me.PntLabel)
        Me.Controls.Add(Me.WarpField9)
        Me.Controls.Add(Me.MscSuffixLabel)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.MscLabel)
        Me.Controls.Add(Me.WarpField5)
        Me.Name = "CartonScanForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MscSuffixLabel As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents MscLabel As System.Windows.Forms.Label
    Friend WithEvents WarpField5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TrmLabel As System.Windows.Forms.Label
    Friend WithEvents PntLabel As System.Windows.Forms.Label
    Friend WithEvents WarpField9 As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents CaseNoLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents wfCartonNo As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents wfType As System.Windows.Forms.Label
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
End Class

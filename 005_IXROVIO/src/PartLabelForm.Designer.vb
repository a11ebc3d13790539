<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartLabelForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PartLabelForm))
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.ZncValueLabel = New System.Windows.Forms.Label
        Me.ClValueLabel = New System.Windows.Forms.Label
        Me.wfPart = New System.Windows.Forms.Label
        Me.WarpField8 = New System.Windows.Forms.Label
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.wfLocation = New System.Windows.Forms.Label
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 368)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 32)
        '
        'WarpBox1
        '
        Me.WarpBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.WarpBox1.BackColor = System.Drawing.Color.White
        Me.WarpBox1.Image = CType(resources.GetObject("WarpBox1.Image"), System.Drawing.Image)
        Me.WarpBox1.Location = New System.Drawing.Point(2, 269)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 96)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'ZncValueLabel
        '
        Me.ZncValueLabel.BackColor = System.Drawing.Color.White
        Me.ZncValueLabel.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.ZncValueLabel.Location = New System.Drawing.Point(375, 137)
        Me.ZncValueLabel.Name = "ZncValueLabel"
        Me.ZncValueLabel.Size = New System.Drawing.Size(100, 32)
        Me.ZncValueLabel.Text = "X"
        Me.ZncValueLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClValueLabel
        '
        Me.ClValueLabel.BackColor = System.Drawing.Color.White
        Me.ClValueLabel.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.ClValueLabel.Location = New System.Drawing.Point(275, 137)
        Me.ClValueLabel.Name = "ClValueLabel"
        Me.ClValueLabel.Size = New System.Drawing.Size(100, 32)
        Me.ClValueLabel.Text = "XX"
        Me.ClValueLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPart
        '
        Me.wfPart.BackColor = System.Drawing.Color.White
        Me.wfPart.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart.Location = New System.Drawing.Point(0, 137)
        Me.wfPart.Name = "wfPart"
        Me.wfPart.Size = New System.Drawing.Size(269, 32)
        Me.wfPart.Text = "XXXX-XX-XXXX"
        '
        'WarpField8
        '
        Me.WarpField8.BackColor = System.Drawing.Color.White
        Me.WarpField8.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField8.Location = New System.Drawing.Point(375, 95)
        Me.WarpField8.Name = "WarpField8"
        Me.WarpField8.Size = New System.Drawing.Size(100, 32)
        Me.WarpField8.Text = "Znc"
        Me.WarpField8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(275, 95)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(100, 32)
        Me.WarpField7.Text = "CL"
        Me.WarpField7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(0, 95)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(269, 32)
        Me.Label1.Text = "Part-No"
        '
        'wfLocation
        '
        Me.wfLocation.BackColor = System.Drawing.Color.White
        Me.wfLocation.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfLocation.Location = New System.Drawing.Point(0, 40)
        Me.wfLocation.Name = "wfLocation"
        Me.wfLocation.Size = New System.Drawing.Size(475, 48)
        Me.wfLocation.Text = "X - XXXX"
        Me.wfLocation.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField3
        '
        Me.WarpField3.BackColor = System.Drawing.Color.White
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(0, 0)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(475, 32)
        Me.WarpField3.Text = "Location"
        '
        'PartLabelForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.ZncValueLabel)
        Me.Controls.Add(Me.ClValueLabel)
        Me.Controls.Add(Me.wfPart)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.wfLocation)
        Me.Controls.Add(Me.WarpField3)
        Me.Name = "PartLabelForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ZncValueLabel As System.Windows.Forms.Label
    Friend WithEvents ClValueLabel As System.Windows.Forms.Label
    Friend WithEvents wfPart As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents wfLocation As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
End Class

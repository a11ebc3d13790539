<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm2015
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm2015))
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.wfLocation = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.WarpField8 = New System.Windows.Forms.Label
        Me.wfPart = New System.Windows.Forms.Label
        Me.wfCL = New System.Windows.Forms.Label
        Me.wfZnc = New System.Windows.Forms.Label
        Me.WarpField11 = New System.Windows.Forms.Label
        Me.wfPut = New System.Windows.Forms.Label
        Me.WarpField2 = New System.Windows.Forms.Label
        Me.wfPutTotal = New System.Windows.Forms.Label
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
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
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(0, 95)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(269, 32)
        Me.Label1.Text = "Part-No"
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
        'wfPart
        '
        Me.wfPart.BackColor = System.Drawing.Color.White
        Me.wfPart.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart.Location = New System.Drawing.Point(0, 137)
        Me.wfPart.Name = "wfPart"
        Me.wfPart.Size = New System.Drawing.Size(269, 32)
        Me.wfPart.Text = "XXXX-XX-XXXX"
        '
        'wfCL
        '
        Me.wfCL.BackColor = System.Drawing.Color.White
        Me.wfCL.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfCL.Location = New System.Drawing.Point(275, 137)
        Me.wfCL.Name = "wfCL"
        Me.wfCL.Size = New System.Drawing.Size(100, 32)
        Me.wfCL.Text = "XX"
        Me.wfCL.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfZnc
        '
        Me.wfZnc.BackColor = System.Drawing.Color.White
        Me.wfZnc.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfZnc.Location = New System.Drawing.Point(375, 137)
        Me.wfZnc.Name = "wfZnc"
        Me.wfZnc.Size = New System.Drawing.Size(100, 32)
        Me.wfZnc.Text = "X"
        Me.wfZnc.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField11
        '
        Me.WarpField11.BackColor = System.Drawing.Color.White
        Me.WarpField11.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField11.Location = New System.Drawing.Point(0, 178)
        Me.WarpField11.Name = "WarpField11"
        Me.WarpField11.Size = New System.Drawing.Size(269, 32)
        Me.WarpField11.Text = "Put away"
        '
        'wfPut
        '
        Me.wfPut.BackColor = System.Drawing.Color.White
        Me.wfPut.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfPut.Location = New System.Drawing.Point(331, 178)
        Me.wfPut.Name = "wfPut"
        Me.wfPut.Size = New System.Drawing.Size(147, 32)
        Me.wfPut.Text = "ZZZZ9"
        Me.wfPut.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'WarpField2
        '
        Me.WarpField2.BackColor = System.Drawing.Color.White
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(275, 220)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(58, 32)
        Me.WarpField2.Text = "/"
        Me.WarpField2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPutTotal
        '
        Me.wfPutTotal.BackColor = System.Drawing.Color.White
        Me.wfPutTotal.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfPutTotal.Location = New System.Drawing.Point(331, 220)
        Me.wfPutTotal.Name = "wfPutTotal"
        Me.wfPutTotal.Size = New System.Drawing.Size(147, 32)
        Me.wfPutTotal.Text = "ZZZZ9"
        Me.wfPutTotal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(2, 296)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 32)
        '
        'WarpBox1
        '
        Me.WarpBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.WarpBox1.Image = CType(resources.GetObject("WarpBox1.Image"), System.Drawing.Image)
        Me.WarpBox1.Location = New System.Drawing.Point(2, 269)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 24)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'frm2015
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfPutTotal)
        Me.Controls.Add(Me.WarpField2)
        Me.Controls.Add(Me.wfPut)
        Me.Controls.Add(Me.WarpField11)
        Me.Controls.Add(Me.wfZnc)
        Me.Controls.Add(Me.wfCL)
        Me.Controls.Add(Me.wfPart)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.wfLocation)
        Me.Controls.Add(Me.WarpField3)
        Me.Name = "frm2015"
        Me.ResumeLayout(False)

    End Sub

#End Region
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents wfLocation As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents wfPart As System.Windows.Forms.Label
    Friend WithEvents wfCL As System.Windows.Forms.Label
    Friend WithEvents wfZnc As System.Windows.Forms.Label
    Friend WithEvents WarpField11 As System.Windows.Forms.Label
    Friend WithEvents wfPut As System.Windows.Forms.Label
    Friend WithEvents WarpField2 As System.Windows.Forms.Label
    Friend WithEvents wfPutTotal As System.Windows.Forms.Label
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
End Class

Namespace Ralrinor.Terminal
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PutAwayForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PutAwayForm))
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfPutTotal = New System.Windows.Forms.Label
        Me.WarpField13 = New System.Windows.Forms.Label
        Me.wfPut = New System.Windows.Forms.Label
        Me.WarpField11 = New System.Windows.Forms.Label
        Me.ZncLabel = New System.Windows.Forms.Label
        Me.ClLabel = New System.Windows.Forms.Label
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
        Me.wfName.Location = New System.Drawing.Point(2, 298)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 32)
        '
        'WarpBox1
        '
        Me.WarpBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.WarpBox1.Image = CType(resources.GetObject("WarpBox1.Image"), System.Drawing.Image)
        Me.WarpBox1.Location = New System.Drawing.Point(2, 271)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 24)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfPutTotal
        '
        Me.wfPutTotal.BackColor = System.Drawing.Color.White
        Me.wfPutTotal.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfPutTotal.Location = New System.Drawing.Point(331, 222)
        Me.wfPutTotal.Name = "wfPutTotal"
        Me.wfPutTotal.Size = New System.Drawing.Size(147, 32)
        Me.wfPutTotal.Text = "ZZZZ9"
        Me.wfPutTotal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'WarpField13
        '
        Me.WarpField13.BackColor = System.Drawing.Color.White
        Me.WarpField13.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField13.Location = New System.Drawing.Point(20, 222)
        Me.WarpField13.Name = "WarpField13"
        Me.WarpField13.Size = New System.Drawing.Size(269, 32)
        Me.WarpField13.Text = "Total"
        '
        'wfPut
        '
        Me.wfPut.BackColor = System.Drawing.Color.White
        Me.wfPut.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfPut.Location = New System.Drawing.Point(275, 180)
        Me.wfPut.Name = "wfPut"
        Me.wfPut.Size = New System.Drawing.Size(200, 32)
        Me.wfPut.Text = "ZZZZ9"
        Me.wfPut.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'WarpField11
        '
        Me.WarpField11.BackColor = System.Drawing.Color.White
        Me.WarpField11.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField11.Location = New System.Drawing.Point(20, 180)
        Me.WarpField11.Name = "WarpField11"
        Me.WarpField11.Size = New System.Drawing.Size(269, 32)
        Me.WarpField11.Text = "Put away"
        '
        'ZncLabel
        '
        Me.ZncLabel.BackColor = System.Drawing.Color.White
        Me.ZncLabel.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.ZncLabel.Location = New System.Drawing.Point(375, 139)
        Me.ZncLabel.Name = "ZncLabel"
        Me.ZncLabel.Size = New System.Drawing.Size(100, 32)
        Me.ZncLabel.Text = "X"
        Me.ZncLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClLabel
        '
        Me.ClLabel.BackColor = System.Drawing.Color.White
        Me.ClLabel.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.ClLabel.Location = New System.Drawing.Point(275, 139)
        Me.ClLabel.Name = "ClLabel"
        Me.ClLabel.Size = New System.Drawing.Size(100, 32)
        Me.ClLabel.Text = "XX"
        Me.ClLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPart
        '
        Me.wfPart.BackColor = System.Drawing.Color.White
        Me.wfPart.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart.Location = New System.Drawing.Point(0, 139)
        Me.wfPart.Name = "wfPart"
        Me.wfPart.Size = New System.Drawing.Size(269, 32)
        Me.wfPart.Text = "XXXX-XX-XXXX"
        '
        'WarpField8
        '
        Me.WarpField8.BackColor = System.Drawing.Color.White
        Me.WarpField8.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField8.Location = New System.Drawing.Point(375, 97)
        Me.WarpField8.Name = "WarpField8"
        Me.WarpField8.Size = New System.Drawing.Size(100, 32)
        Me.WarpField8.Text = "Znc"
        Me.WarpField8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(275, 97)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(100, 32)
        Me.WarpField7.Text = "CL"
        Me.WarpField7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(0, 97)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(269, 32)
        Me.Label1.Text = "Part-No"
        '
        'wfLocation
        '
        Me.wfLocation.BackColor = System.Drawing.Color.White
        Me.wfLocation.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfLocation.Location = New System.Drawing.Point(0, 42)
        Me.wfLocation.Name = "wfLocation"
        Me.wfLocation.Size = New System.Drawing.Size(475, 48)
        Me.wfLocation.Text = "X - XXXX"
        Me.wfLocation.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField3
        '
        Me.WarpField3.BackColor = System.Drawing.Color.White
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(0, 2)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(475, 32)
        Me.WarpField3.Text = "Location"
        '
        'PutAwayForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfPutTotal)
        Me.Controls.Add(Me.WarpField13)
        Me.Controls.Add(Me.wfPut)
        Me.Controls.Add(Me.WarpField11)
        Me.Controls.Add(Me.ZncLabel)
        Me.Controls.Add(Me.ClLabel)
        Me.Controls.Add(Me.wfPart)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.wfLocation)
        Me.Controls.Add(Me.WarpField3)
        Me.Name = "PutAwayForm"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfPutTotal As System.Windows.Forms.Label
    Friend WithEvents WarpField13 As System.Windows.Forms.Label
    Friend WithEvents wfPut As System.Windows.Forms.Label
    Friend WithEvents WarpField11 As System.Windows.Forms.Label
    Friend WithEvents ZncLabel As System.Windows.Forms.Label
    Friend WithEvents ClLabel As System.Windows.Forms.Label
    Friend WithEvents wfPart As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents wfLocation As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
End Class
End Namespace

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemLabelForm
    Inherits System.Windows.Forms.Form

    'Form Overrides dispose to clean up the component list.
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
        Me.ZncCode5 = New System.Windows.Forms.Label
        Me.ZncCode4 = New System.Windows.Forms.Label
        Me.ZncCode3 = New System.Windows.Forms.Label
        Me.ZncCode2 = New System.Windows.Forms.Label
        Me.ZncCode = New System.Windows.Forms.Label
        Me.ClCode5 = New System.Windows.Forms.Label
        Me.ClCode4 = New System.Windows.Forms.Label
        Me.ClCode3 = New System.Windows.Forms.Label
        Me.ClCode2 = New System.Windows.Forms.Label
        Me.ClCode = New System.Windows.Forms.Label
        Me.WarpField8 = New System.Windows.Forms.Label
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfName = New System.Windows.Forms.Label
        Me.wfPut1 = New System.Windows.Forms.Label
        Me.WarpField11 = New System.Windows.Forms.Label
        Me.wfSerial5 = New System.Windows.Forms.Label
        Me.wfPart5 = New System.Windows.Forms.Label
        Me.ItemId5 = New System.Windows.Forms.Label
        Me.wfSerial4 = New System.Windows.Forms.Label
        Me.wfPart4 = New System.Windows.Forms.Label
        Me.ItemId4 = New System.Windows.Forms.Label
        Me.wfSerial3 = New System.Windows.Forms.Label
        Me.wfPart3 = New System.Windows.Forms.Label
        Me.ItemId3 = New System.Windows.Forms.Label
        Me.wfSerial2 = New System.Windows.Forms.Label
        Me.wfPart2 = New System.Windows.Forms.Label
        Me.ItemId2 = New System.Windows.Forms.Label
        Me.wfSerial = New System.Windows.Forms.Label
        Me.wfPart = New System.Windows.Forms.Label
        Me.ItemId = New System.Windows.Forms.Label
        Me.WarpField6 = New System.Windows.Forms.Label
        Me.WarpField1 = New System.Windows.Forms.Label
        Me.WarpField4 = New System.Windows.Forms.Label
        Me.wfLocation = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.wfPut2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ZncCode5
        '
        Me.ZncCode5.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncCode5.Location = New System.Drawing.Point(293, 192)
        Me.ZncCode5.Name = "ZncCode5"
        Me.ZncCode5.Size = New System.Drawing.Size(50, 24)
        Me.ZncCode5.Text = "X"
        Me.ZncCode5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ZncCode4
        '
        Me.ZncCode4.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncCode4.Location = New System.Drawing.Point(293, 164)
        Me.ZncCode4.Name = "ZncCode4"
        Me.ZncCode4.Size = New System.Drawing.Size(50, 24)
        Me.ZncCode4.Text = "X"
        Me.ZncCode4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ZncCode3
        '
        Me.ZncCode3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncCode3.Location = New System.Drawing.Point(293, 136)
        Me.ZncCode3.Name = "ZncCode3"
        Me.ZncCode3.Size = New System.Drawing.Size(50, 24)
        Me.ZncCode3.Text = "X"
        Me.ZncCode3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ZncCode2
        '
        Me.ZncCode2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncCode2.Location = New System.Drawing.Point(293, 108)
        Me.ZncCode2.Name = "ZncCode2"
        Me.ZncCode2.Size = New System.Drawing.Size(50, 24)
        Me.ZncCode2.Text = "X"
        Me.ZncCode2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ZncCode
        '
        Me.ZncCode.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ZncCode.Location = New System.Drawing.Point(293, 80)
        Me.ZncCode.Name = "ZncCode"
        Me.ZncCode.Size = New System.Drawing.Size(50, 24)
        Me.ZncCode.Text = "X"
        Me.ZncCode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClCode5
        '
        Me.ClCode5.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClCode5.Location = New System.Drawing.Point(234, 192)
        Me.ClCode5.Name = "ClCode5"
        Me.ClCode5.Size = New System.Drawing.Size(50, 24)
        Me.ClCode5.Text = "XX"
        Me.ClCode5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClCode4
        '
        Me.ClCode4.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClCode4.Location = New System.Drawing.Point(234, 164)
        Me.ClCode4.Name = "ClCode4"
        Me.ClCode4.Size = New System.Drawing.Size(50, 24)
        Me.ClCode4.Text = "XX"
        Me.ClCode4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClCode3
        '
        Me.ClCode3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClCode3.Location = New System.Drawing.Point(234, 136)
        Me.ClCode3.Name = "ClCode3"
        Me.ClCode3.Size = New System.Drawing.Size(50, 24)
        Me.ClCode3.Text = "XX"
        Me.ClCode3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClCode2
        '
        Me.ClCode2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClCode2.Location = New System.Drawing.Point(234, 108)
        Me.ClCode2.Name = "ClCode2"
        Me.ClCode2.Size = New System.Drawing.Size(50, 24)
        Me.ClCode2.Text = "XX"
        Me.ClCode2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ClCode
        '
        Me.ClCode.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.ClCode.Location = New System.Drawing.Point(234, 80)
        Me.ClCode.Name = "ClCode"
        Me.ClCode.Size = New System.Drawing.Size(50, 24)
        Me.ClCode.Text = "XX"
        Me.ClCode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField8
        '
        Me.WarpField8.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField8.Location = New System.Drawing.Point(293, 48)
        Me.WarpField8.Name = "WarpField8"
        Me.WarpField8.Size = New System.Drawing.Size(50, 24)
        Me.WarpField8.Text = "Znc"
        Me.WarpField8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField7
        '
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(234, 48)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(50, 24)
        Me.WarpField7.Text = "CL"
        Me.WarpField7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField3
        '
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(0, 0)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(160, 44)
        Me.WarpField3.Text = "Location"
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
        Me.wfPut1.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfPut1.Location = New System.Drawing.Point(354, 218)
        Me.wfPut1.Name = "wfPut1"
        Me.wfPut1.Size = New System.Drawing.Size(120, 44)
        Me.wfPut1.Text = "ZZZZ9"
        Me.wfPut1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField11
        '
        Me.WarpField11.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField11.Location = New System.Drawing.Point(232, 218)
        Me.WarpField11.Name = "WarpField11"
        Me.WarpField11.Size = New System.Drawing.Size(120, 44)
        Me.WarpField11.Text = "Total"
        '
        'wfSerial5
        '
        Me.wfSerial5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial5.Location = New System.Drawing.Point(355, 188)
        Me.wfSerial5.Name = "wfSerial5"
        Me.wfSerial5.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial5.Text = "XXXXXX"
        '
        'wfPart5
        '
        Me.wfPart5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart5.Location = New System.Drawing.Point(57, 188)
        Me.wfPart5.Name = "wfPart5"
        Me.wfPart5.Size = New System.Drawing.Size(170, 28)
        Me.wfPart5.Text = "XXXX-XX-XXXX"
        '
        'ItemId5
        '
        Me.ItemId5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.ItemId5.Location = New System.Drawing.Point(-2, 188)
        Me.ItemId5.Name = "ItemId5"
        Me.ItemId5.Size = New System.Drawing.Size(36, 28)
        Me.ItemId5.Text = "X"
        Me.ItemId5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSerial4
        '
        Me.wfSerial4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial4.Location = New System.Drawing.Point(355, 160)
        Me.wfSerial4.Name = "wfSerial4"
        Me.wfSerial4.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial4.Text = "XXXXXX"
        '
        'wfPart4
        '
        Me.wfPart4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart4.Location = New System.Drawing.Point(57, 160)
        Me.wfPart4.Name = "wfPart4"
        Me.wfPart4.Size = New System.Drawing.Size(170, 28)
        Me.wfPart4.Text = "XXXX-XX-XXXX"
        '
        'ItemId4
        '
        Me.ItemId4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.ItemId4.Location = New System.Drawing.Point(-2, 160)
        Me.ItemId4.Name = "ItemId4"
        Me.ItemId4.Size = New System.Drawing.Size(36, 28)
        Me.ItemId4.Text = "X"
        Me.ItemId4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSerial3
        '
        Me.wfSerial3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial3.Location = New System.Drawing.Point(355, 132)
        Me.wfSerial3.Name = "wfSerial3"
        Me.wfSerial3.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial3.Text = "XXXXXX"
        '
        'wfPart3
        '
        Me.wfPart3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart3.Location = New System.Drawing.Point(57, 132)
        Me.wfPart3.Name = "wfPart3"
        Me.wfPart3.Size = New System.Drawing.Size(170, 28)
        Me.wfPart3.Text = "XXXX-XX-XXXX"
        '
        'ItemId3
        '
        Me.ItemId3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.ItemId3.Location = New System.Drawing.Point(-2, 132)
        Me.ItemId3.Name = "ItemId3"
        Me.ItemId3.Size = New System.Drawing.Size(36, 28)
        Me.ItemId3.Text = "X"
        Me.ItemId3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSerial2
        '
        Me.wfSerial2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial2.Location = New System.Drawing.Point(355, 104)
        Me.wfSerial2.Name = "wfSerial2"
        Me.wfSerial2.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial2.Text = "XXXXXX"
        '
        'wfPart2
        '
        Me.wfPart2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart2.Location = New System.Drawing.Point(57, 104)
        Me.wfPart2.Name = "wfPart2"
        Me.wfPart2.Size = New System.Drawing.Size(170, 28)
        Me.wfPart2.Text = "XXXX-XX-XXXX"
        '
        'ItemId2
        '
        Me.ItemId2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.ItemId2.Location = New System.Drawing.Point(-2, 104)
        Me.ItemId2.Name = "ItemId2"
        Me.ItemId2.Size = New System.Drawing.Size(36, 28)
        Me.ItemId2.Text = "X"
        Me.ItemId2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSerial
        '
        Me.wfSerial.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial.Location = New System.Drawing.Point(355, 76)
        Me.wfSerial.Name = "wfSerial"
        Me.wfSerial.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial.Text = "XXXXXX"
        '
        'wfPart
        '
        Me.wfPart.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPart.Location = New System.Drawing.Point(57, 76)
        Me.wfPart.Name = "wfPart"
        Me.wfPart.Size = New System.Drawing.Size(170, 28)
        Me.wfPart.Text = "XXXX-XX-XXXX"
        '
        'ItemId
        '
        Me.ItemId.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.ItemId.Location = New System.Drawing.Point(-2, 76)
        Me.ItemId.Name = "ItemId"
        Me.ItemId.Size = New System.Drawing.Size(36, 28)
        Me.ItemId.Text = "X"
        Me.ItemId.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField6
        '
        Me.WarpField6.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField6.Location = New System.Drawing.Point(355, 48)
        Me.WarpField6.Name = "WarpField6"
        Me.WarpField6.Size = New System.Drawing.Size(120, 28)
        Me.WarpField6.Text = "Serial"
        '
        'WarpField1
        '
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(57, 48)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(180, 28)
        Me.WarpField1.Text = "Part-No"
        '
        'WarpField4
        '
        Me.WarpField4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField4.Location = New System.Drawing.Point(-2, 48)
        Me.WarpField4.Name = "WarpField4"
        Me.WarpField4.Size = New System.Drawing.Size(36, 28)
        Me.WarpField4.Text = "ID"
        Me.WarpField4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfLocation
        '
        Me.wfLocation.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfLocation.Location = New System.Drawing.Point(316, 0)
        Me.wfLocation.Name = "wfLocation"
        Me.wfLocation.Size = New System.Drawing.Size(160, 44)
        Me.wfLocation.Text = "XX-XXX"
        Me.wfLocation.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(0, 219)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 44)
        Me.Label1.Text = "Item"
        '
        'wfPut2
        '
        Me.wfPut2.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfPut2.Location = New System.Drawing.Point(98, 219)
        Me.wfPut2.Name = "wfPut2"
        Me.wfPut2.Size = New System.Drawing.Size(120, 44)
        Me.wfPut2.Text = "ZZZZ9"
        Me.wfPut2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ItemLabelForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfPut2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ZncCode5)
        Me.Controls.Add(Me.ZncCode4)
        Me.Controls.Add(Me.ZncCode3)
        Me.Controls.Add(Me.ZncCode2)
        Me.Controls.Add(Me.ZncCode)
        Me.Controls.Add(Me.ClCode5)
        Me.Controls.Add(Me.ClCode4)
        Me.Controls.Add(Me.ClCode3)
        Me.Controls.Add(Me.ClCode2)
        Me.Controls.Add(Me.ClCode)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.WarpField3)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.wfPut1)
        Me.Controls.Add(Me.WarpField11)
        Me.Controls.Add(Me.wfSerial5)
        Me.Controls.Add(Me.wfPart5)
        Me.Controls.Add(Me.ItemId5)
        Me.Controls.Add(Me.wfSerial4)
        Me.Controls.Add(Me.wfPart4)
        Me.Controls.Add(Me.ItemId4)
        Me.Controls.Add(Me.wfSerial3)
        Me.Controls.Add(Me.wfPart3)
        Me.Controls.Add(Me.ItemId3)
        Me.Controls.Add(Me.wfSerial2)
        Me.Controls.Add(Me.wfPart2)
        Me.Controls.Add(Me.ItemId2)
        Me.Controls.Add(Me.wfSerial)
        Me.Controls.Add(Me.wfPart)
        Me.Controls.Add(Me.ItemId)
        Me.Controls.Add(Me.WarpField6)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.WarpField4)
        Me.Controls.Add(Me.wfLocation)
        Me.Name = "ItemLabelForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ZncCode5 As System.Windows.Forms.Label
    Friend WithEvents ZncCode4 As System.Windows.Forms.Label
    Friend WithEvents ZncCode3 As System.Windows.Forms.Label
    Friend WithEvents ZncCode2 As System.Windows.Forms.Label
    Friend WithEvents ZncCode As System.Windows.Forms.Label
    Friend WithEvents ClCode5 As System.Windows.Forms.Label
    Friend WithEvents ClCode4 As System.Windows.Forms.Label
    Friend WithEvents ClCode3 As System.Windows.Forms.Label
    Friend WithEvents ClCode2 As System.Windows.Forms.Label
    Friend WithEvents ClCode As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents wfPut1 As System.Windows.Forms.Label
    Friend WithEvents WarpField11 As System.Windows.Forms.Label
    Friend WithEvents wfSerial5 As System.Windows.Forms.Label
    Friend WithEvents wfPart5 As System.Windows.Forms.Label
    Friend WithEvents ItemId5 As System.Windows.Forms.Label
    Friend WithEvents wfSerial4 As System.Windows.Forms.Label
    Friend WithEvents wfPart4 As System.Windows.Forms.Label
    Friend WithEvents ItemId4 As System.Windows.Forms.Label
    Friend WithEvents wfSerial3 As System.Windows.Forms.Label
    Friend WithEvents wfPart3 As System.Windows.Forms.Label
    Friend WithEvents ItemId3 As System.Windows.Forms.Label
    Friend WithEvents wfSerial2 As System.Windows.Forms.Label
    Friend WithEvents wfPart2 As System.Windows.Forms.Label
    Friend WithEvents ItemId2 As System.Windows.Forms.Label
    Friend WithEvents wfSerial As System.Windows.Forms.Label
    Friend WithEvents wfPart As System.Windows.Forms.Label
    Friend WithEvents ItemId As System.Windows.Forms.Label
    Friend WithEvents WarpField6 As System.Windows.Forms.Label
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    Friend WithEvents WarpField4 As System.Windows.Forms.Label
    Friend WithEvents wfLocation As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents wfPut2 As System.Windows.Forms.Label
End Class

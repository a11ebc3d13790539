<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm6020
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
        Me.wfZnc5 = New System.Windows.Forms.Label
        Me.wfZnc4 = New System.Windows.Forms.Label
        Me.wfZnc3 = New System.Windows.Forms.Label
        Me.wfZnc2 = New System.Windows.Forms.Label
        Me.wfZnc1 = New System.Windows.Forms.Label
        Me.wfCL5 = New System.Windows.Forms.Label
        Me.wfCL4 = New System.Windows.Forms.Label
        Me.wfCL3 = New System.Windows.Forms.Label
        Me.wfCL2 = New System.Windows.Forms.Label
        Me.wfCL1 = New System.Windows.Forms.Label
        Me.WarpField8 = New System.Windows.Forms.Label
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfName = New System.Windows.Forms.Label
        Me.wfPut1 = New System.Windows.Forms.Label
        Me.WarpField11 = New System.Windows.Forms.Label
        Me.wfSerial5 = New System.Windows.Forms.Label
        Me.wfPart5 = New System.Windows.Forms.Label
        Me.wfID5 = New System.Windows.Forms.Label
        Me.wfSerial4 = New System.Windows.Forms.Label
        Me.wfPart4 = New System.Windows.Forms.Label
        Me.wfID4 = New System.Windows.Forms.Label
        Me.wfSerial3 = New System.Windows.Forms.Label
        Me.wfPart3 = New System.Windows.Forms.Label
        Me.wfID3 = New System.Windows.Forms.Label
        Me.wfSerial2 = New System.Windows.Forms.Label
        Me.wfPart2 = New System.Windows.Forms.Label
        Me.wfID2 = New System.Windows.Forms.Label
        Me.wfSerial1 = New System.Windows.Forms.Label
        Me.wfPart1 = New System.Windows.Forms.Label
        Me.wfID1 = New System.Windows.Forms.Label
        Me.WarpField6 = New System.Windows.Forms.Label
        Me.WarpField1 = New System.Windows.Forms.Label
        Me.WarpField4 = New System.Windows.Forms.Label
        Me.wfCrtnFromTo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfZnc5
        '
        Me.wfZnc5.BackColor = System.Drawing.Color.White
        Me.wfZnc5.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.wfZnc5.Location = New System.Drawing.Point(293, 192)
        Me.wfZnc5.Name = "wfZnc5"
        Me.wfZnc5.Size = New System.Drawing.Size(50, 24)
        Me.wfZnc5.Text = "X"
        Me.wfZnc5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfZnc4
        '
        Me.wfZnc4.BackColor = System.Drawing.Color.White
        Me.wfZnc4.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.wfZnc4.Location = New System.Drawing.Point(293, 164)
        Me.wfZnc4.Name = "wfZnc4"
        Me.wfZnc4.Size = New System.Drawing.Size(50, 24)
        Me.wfZnc4.Text = "X"
        Me.wfZnc4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfZnc3
        '
        Me.wfZnc3.BackColor = System.Drawing.Color.White
        Me.wfZnc3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.wfZnc3.Location = New System.Drawing.Point(293, 136)
        Me.wfZnc3.Name = "wfZnc3"
        Me.wfZnc3.Size = New System.Drawing.Size(50, 24)
        Me.wfZnc3.Text = "X"
        Me.wfZnc3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfZnc2
        '
        Me.wfZnc2.BackColor = System.Drawing.Color.White
        Me.wfZnc2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.wfZnc2.Location = New System.Drawing.Point(293, 108)
        Me.wfZnc2.Name = "wfZnc2"
        Me.wfZnc2.Size = New System.Drawing.Size(50, 24)
        Me.wfZnc2.Text = "X"
        Me.wfZnc2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfZnc1
        '
        Me.wfZnc1.BackColor = System.Drawing.Color.White
        Me.wfZnc1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.wfZnc1.Location = New System.Drawing.Point(293, 80)
        Me.wfZnc1.Name = "wfZnc1"
        Me.wfZnc1.Size = New System.Drawing.Size(50, 24)
        Me.wfZnc1.Text = "X"
        Me.wfZnc1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCL5
        '
        Me.wfCL5.BackColor = System.Drawing.Color.White
        Me.wfCL5.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.wfCL5.Location = New System.Drawing.Point(234, 192)
        Me.wfCL5.Name = "wfCL5"
        Me.wfCL5.Size = New System.Drawing.Size(50, 24)
        Me.wfCL5.Text = "XX"
        Me.wfCL5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCL4
        '
        Me.wfCL4.BackColor = System.Drawing.Color.White
        Me.wfCL4.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.wfCL4.Location = New System.Drawing.Point(234, 164)
        Me.wfCL4.Name = "wfCL4"
        Me.wfCL4.Size = New System.Drawing.Size(50, 24)
        Me.wfCL4.Text = "XX"
        Me.wfCL4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCL3
        '
        Me.wfCL3.BackColor = System.Drawing.Color.White
        Me.wfCL3.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.wfCL3.Location = New System.Drawing.Point(234, 136)
        Me.wfCL3.Name = "wfCL3"
        Me.wfCL3.Size = New System.Drawing.Size(50, 24)
        Me.wfCL3.Text = "XX"
        Me.wfCL3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCL2
        '
        Me.wfCL2.BackColor = System.Drawing.Color.White
        Me.wfCL2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.wfCL2.Location = New System.Drawing.Point(234, 108)
        Me.wfCL2.Name = "wfCL2"
        Me.wfCL2.Size = New System.Drawing.Size(50, 24)
        Me.wfCL2.Text = "XX"
        Me.wfCL2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCL1
        '
        Me.wfCL1.BackColor = System.Drawing.Color.White
        Me.wfCL1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.wfCL1.Location = New System.Drawing.Point(234, 80)
        Me.wfCL1.Name = "wfCL1"
        Me.wfCL1.Size = New System.Drawing.Size(50, 24)
        Me.wfCL1.Text = "XX"
        Me.wfCL1.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'wfID5
        '
        Me.wfID5.BackColor = System.Drawing.Color.White
        Me.wfID5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfID5.Location = New System.Drawing.Point(-2, 188)
        Me.wfID5.Name = "wfID5"
        Me.wfID5.Size = New System.Drawing.Size(36, 28)
        Me.wfID5.Text = "X"
        Me.wfID5.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'wfID4
        '
        Me.wfID4.BackColor = System.Drawing.Color.White
        Me.wfID4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfID4.Location = New System.Drawing.Point(-2, 160)
        Me.wfID4.Name = "wfID4"
        Me.wfID4.Size = New System.Drawing.Size(36, 28)
        Me.wfID4.Text = "X"
        Me.wfID4.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'wfID3
        '
        Me.wfID3.BackColor = System.Drawing.Color.White
        Me.wfID3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfID3.Location = New System.Drawing.Point(-2, 132)
        Me.wfID3.Name = "wfID3"
        Me.wfID3.Size = New System.Drawing.Size(36, 28)
        Me.wfID3.Text = "X"
        Me.wfID3.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'wfID2
        '
        Me.wfID2.BackColor = System.Drawing.Color.White
        Me.wfID2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfID2.Location = New System.Drawing.Point(-2, 104)
        Me.wfID2.Name = "wfID2"
        Me.wfID2.Size = New System.Drawing.Size(36, 28)
        Me.wfID2.Text = "X"
        Me.wfID2.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'wfID1
        '
        Me.wfID1.BackColor = System.Drawing.Color.White
        Me.wfID1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfID1.Location = New System.Drawing.Point(-2, 76)
        Me.wfID1.Name = "wfID1"
        Me.wfID1.Size = New System.Drawing.Size(36, 28)
        Me.wfID1.Text = "X"
        Me.wfID1.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'wfCrtnFromTo
        '
        Me.wfCrtnFromTo.BackColor = System.Drawing.Color.White
        Me.wfCrtnFromTo.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfCrtnFromTo.Location = New System.Drawing.Point(316, 0)
        Me.wfCrtnFromTo.Name = "wfCrtnFromTo"
        Me.wfCrtnFromTo.Size = New System.Drawing.Size(160, 44)
        Me.wfCrtnFromTo.Text = "XXXXX"
        Me.wfCrtnFromTo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frm6020
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfZnc5)
        Me.Controls.Add(Me.wfZnc4)
        Me.Controls.Add(Me.wfZnc3)
        Me.Controls.Add(Me.wfZnc2)
        Me.Controls.Add(Me.wfZnc1)
        Me.Controls.Add(Me.wfCL5)
        Me.Controls.Add(Me.wfCL4)
        Me.Controls.Add(Me.wfCL3)
        Me.Controls.Add(Me.wfCL2)
        Me.Controls.Add(Me.wfCL1)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.WarpField3)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.wfPut1)
        Me.Controls.Add(Me.WarpField11)
        Me.Controls.Add(Me.wfSerial5)
        Me.Controls.Add(Me.wfPart5)
        Me.Controls.Add(Me.wfID5)
        Me.Controls.Add(Me.wfSerial4)
        Me.Controls.Add(Me.wfPart4)
        Me.Controls.Add(Me.wfID4)
        Me.Controls.Add(Me.wfSerial3)
        Me.Controls.Add(Me.wfPart3)
        Me.Controls.Add(Me.wfID3)
        Me.Controls.Add(Me.wfSerial2)
        Me.Controls.Add(Me.wfPart2)
        Me.Controls.Add(Me.wfID2)
        Me.Controls.Add(Me.wfSerial1)
        Me.Controls.Add(Me.wfPart1)
        Me.Controls.Add(Me.wfID1)
        Me.Controls.Add(Me.WarpField6)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.WarpField4)
        Me.Controls.Add(Me.wfCrtnFromTo)
        Me.Name = "frm6020"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfZnc5 As System.Windows.Forms.Label
    Friend WithEvents wfZnc4 As System.Windows.Forms.Label
    Friend WithEvents wfZnc3 As System.Windows.Forms.Label
    Friend WithEvents wfZnc2 As System.Windows.Forms.Label
    Friend WithEvents wfZnc1 As System.Windows.Forms.Label
    Friend WithEvents wfCL5 As System.Windows.Forms.Label
    Friend WithEvents wfCL4 As System.Windows.Forms.Label
    Friend WithEvents wfCL3 As System.Windows.Forms.Label
    Friend WithEvents wfCL2 As System.Windows.Forms.Label
    Friend WithEvents wfCL1 As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents wfPut1 As System.Windows.Forms.Label
    Friend WithEvents WarpField11 As System.Windows.Forms.Label
    Friend WithEvents wfSerial5 As System.Windows.Forms.Label
    Friend WithEvents wfPart5 As System.Windows.Forms.Label
    Friend WithEvents wfID5 As System.Windows.Forms.Label
    Friend WithEvents wfSerial4 As System.Windows.Forms.Label
    Friend WithEvents wfPart4 As System.Windows.Forms.Label
    Friend WithEvents wfID4 As System.Windows.Forms.Label
    Friend WithEvents wfSerial3 As System.Windows.Forms.Label
    Friend WithEvents wfPart3 As System.Windows.Forms.Label
    Friend WithEvents wfID3 As System.Windows.Forms.Label
    Friend WithEvents wfSerial2 As System.Windows.Forms.Label
    Friend WithEvents wfPart2 As System.Windows.Forms.Label
    Friend WithEvents wfID2 As System.Windows.Forms.Label
    Friend WithEvents wfSerial1 As System.Windows.Forms.Label
    Friend WithEvents wfPart1 As System.Windows.Forms.Label
    Friend WithEvents wfID1 As System.Windows.Forms.Label
    Friend WithEvents WarpField6 As System.Windows.Forms.Label
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    Friend WithEvents WarpField4 As System.Windows.Forms.Label
    Friend WithEvents wfCrtnFromTo As System.Windows.Forms.Label
End Class

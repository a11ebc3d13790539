<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm2020
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpField1 = New System.Windows.Forms.Label
        Me.wfSeq = New System.Windows.Forms.Label
        Me.wfItem = New System.Windows.Forms.Label
        Me.WarpField2 = New System.Windows.Forms.Label
        Me.WarpField5 = New System.Windows.Forms.Label
        Me.wfMsc1 = New System.Windows.Forms.Label
        Me.WarpField7 = New System.Windows.Forms.Label
        Me.wfMsc2 = New System.Windows.Forms.Label
        Me.WarpField9 = New System.Windows.Forms.Label
        Me.wfPNT = New System.Windows.Forms.Label
        Me.wfTRM = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.WarpField8 = New System.Windows.Forms.Label
        Me.wfCsNo1 = New System.Windows.Forms.Label
        Me.WarpField4 = New System.Windows.Forms.Label
        Me.wfCsNo2 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.wfCsNo3 = New System.Windows.Forms.Label
        Me.WarpField13 = New System.Windows.Forms.Label
        Me.wfPkg = New System.Windows.Forms.Label
        Me.WarpField10 = New System.Windows.Forms.Label
        Me.wfCrtnFrom = New System.Windows.Forms.Label
        Me.WarpField12 = New System.Windows.Forms.Label
        Me.wfCrtnTo = New System.Windows.Forms.Label
        Me.WarpField14 = New System.Windows.Forms.Label
        Me.wfCrtnType = New System.Windows.Forms.Label
        Me.WarpField6 = New System.Windows.Forms.Label
        Me.wfLine = New System.Windows.Forms.Label
        Me.WarpField15 = New System.Windows.Forms.Label
        Me.wfCaseQty = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfName
        '
        Me.wfName.BackColor = System.Drawing.Color.White
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 349)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'WarpField1
        '
        Me.WarpField1.BackColor = System.Drawing.Color.White
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(0, 0)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(50, 24)
        Me.WarpField1.Text = "Seq"
        '
        'wfSeq
        '
        Me.wfSeq.BackColor = System.Drawing.Color.White
        Me.wfSeq.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfSeq.Location = New System.Drawing.Point(52, 0)
        Me.wfSeq.Name = "wfSeq"
        Me.wfSeq.Size = New System.Drawing.Size(100, 48)
        Me.wfSeq.Text = "999"
        Me.wfSeq.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfItem
        '
        Me.wfItem.BackColor = System.Drawing.Color.White
        Me.wfItem.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfItem.Location = New System.Drawing.Point(359, 0)
        Me.wfItem.Name = "wfItem"
        Me.wfItem.Size = New System.Drawing.Size(100, 48)
        Me.wfItem.Text = "999"
        Me.wfItem.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField2
        '
        Me.WarpField2.BackColor = System.Drawing.Color.White
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(302, 0)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(50, 24)
        Me.WarpField2.Text = "Seq"
        '
        'WarpField5
        '
        Me.WarpField5.BackColor = System.Drawing.Color.White
        Me.WarpField5.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField5.Location = New System.Drawing.Point(0, 50)
        Me.WarpField5.Name = "WarpField5"
        Me.WarpField5.Size = New System.Drawing.Size(50, 24)
        Me.WarpField5.Text = "MSC"
        '
        'wfMsc1
        '
        Me.wfMsc1.BackColor = System.Drawing.Color.White
        Me.wfMsc1.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfMsc1.Location = New System.Drawing.Point(0, 75)
        Me.wfMsc1.Name = "wfMsc1"
        Me.wfMsc1.Size = New System.Drawing.Size(140, 48)
        Me.wfMsc1.Text = "XXXX"
        Me.wfMsc1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField7
        '
        Me.WarpField7.BackColor = System.Drawing.Color.White
        Me.WarpField7.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField7.Location = New System.Drawing.Point(140, 75)
        Me.WarpField7.Name = "WarpField7"
        Me.WarpField7.Size = New System.Drawing.Size(20, 48)
        Me.WarpField7.Text = "-"
        Me.WarpField7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfMsc2
        '
        Me.wfMsc2.BackColor = System.Drawing.Color.White
        Me.wfMsc2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfMsc2.Location = New System.Drawing.Point(160, 75)
        Me.wfMsc2.Name = "wfMsc2"
        Me.wfMsc2.Size = New System.Drawing.Size(110, 48)
        Me.wfMsc2.Text = "XXX"
        Me.wfMsc2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField9
        '
        Me.WarpField9.BackColor = System.Drawing.Color.White
        Me.WarpField9.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField9.Location = New System.Drawing.Point(277, 50)
        Me.WarpField9.Name = "WarpField9"
        Me.WarpField9.Size = New System.Drawing.Size(50, 24)
        Me.WarpField9.Text = "PNT"
        '
        'wfPNT
        '
        Me.wfPNT.BackColor = System.Drawing.Color.White
        Me.wfPNT.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfPNT.Location = New System.Drawing.Point(270, 75)
        Me.wfPNT.Name = "wfPNT"
        Me.wfPNT.Size = New System.Drawing.Size(110, 48)
        Me.wfPNT.Text = "XXX"
        Me.wfPNT.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfTRM
        '
        Me.wfTRM.BackColor = System.Drawing.Color.White
        Me.wfTRM.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfTRM.Location = New System.Drawing.Point(368, 75)
        Me.wfTRM.Name = "wfTRM"
        Me.wfTRM.Size = New System.Drawing.Size(110, 48)
        Me.wfTRM.Text = "XXX"
        Me.wfTRM.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(381, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 24)
        Me.Label4.Text = "TRM"
        '
        'WarpField8
        '
        Me.WarpField8.BackColor = System.Drawing.Color.White
        Me.WarpField8.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField8.Location = New System.Drawing.Point(0, 125)
        Me.WarpField8.Name = "WarpField8"
        Me.WarpField8.Size = New System.Drawing.Size(100, 24)
        Me.WarpField8.Text = "Case-No"
        '
        'wfCsNo1
        '
        Me.wfCsNo1.BackColor = System.Drawing.Color.White
        Me.wfCsNo1.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCsNo1.Location = New System.Drawing.Point(0, 149)
        Me.wfCsNo1.Name = "wfCsNo1"
        Me.wfCsNo1.Size = New System.Drawing.Size(100, 48)
        Me.wfCsNo1.Text = "999"
        Me.wfCsNo1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField4
        '
        Me.WarpField4.BackColor = System.Drawing.Color.White
        Me.WarpField4.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField4.Location = New System.Drawing.Point(100, 149)
        Me.WarpField4.Name = "WarpField4"
        Me.WarpField4.Size = New System.Drawing.Size(20, 48)
        Me.WarpField4.Text = "-"
        Me.WarpField4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCsNo2
        '
        Me.wfCsNo2.BackColor = System.Drawing.Color.White
        Me.wfCsNo2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCsNo2.Location = New System.Drawing.Point(120, 149)
        Me.wfCsNo2.Name = "wfCsNo2"
        Me.wfCsNo2.Size = New System.Drawing.Size(80, 48)
        Me.wfCsNo2.Text = "XX"
        Me.wfCsNo2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(200, 149)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(20, 48)
        Me.Label9.Text = "-"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCsNo3
        '
        Me.wfCsNo3.BackColor = System.Drawing.Color.White
        Me.wfCsNo3.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCsNo3.Location = New System.Drawing.Point(220, 149)
        Me.wfCsNo3.Name = "wfCsNo3"
        Me.wfCsNo3.Size = New System.Drawing.Size(80, 48)
        Me.wfCsNo3.Text = "99"
        Me.wfCsNo3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField13
        '
        Me.WarpField13.BackColor = System.Drawing.Color.White
        Me.WarpField13.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField13.Location = New System.Drawing.Point(378, 125)
        Me.WarpField13.Name = "WarpField13"
        Me.WarpField13.Size = New System.Drawing.Size(100, 24)
        Me.WarpField13.Text = "#ofPkg"
        '
        'wfPkg
        '
        Me.wfPkg.BackColor = System.Drawing.Color.White
        Me.wfPkg.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfPkg.Location = New System.Drawing.Point(398, 149)
        Me.wfPkg.Name = "wfPkg"
        Me.wfPkg.Size = New System.Drawing.Size(80, 48)
        Me.wfPkg.Text = "9"
        Me.wfPkg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField10
        '
        Me.WarpField10.BackColor = System.Drawing.Color.White
        Me.WarpField10.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField10.Location = New System.Drawing.Point(0, 199)
        Me.WarpField10.Name = "WarpField10"
        Me.WarpField10.Size = New System.Drawing.Size(475, 24)
        Me.WarpField10.Text = "CartonNo               from   To"
        '
        'wfCrtnFrom
        '
        Me.wfCrtnFrom.BackColor = System.Drawing.Color.White
        Me.wfCrtnFrom.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCrtnFrom.Location = New System.Drawing.Point(0, 223)
        Me.wfCrtnFrom.Name = "wfCrtnFrom"
        Me.wfCrtnFrom.Size = New System.Drawing.Size(160, 48)
        Me.wfCrtnFrom.Text = "XXXXX"
        Me.wfCrtnFrom.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField12
        '
        Me.WarpField12.BackColor = System.Drawing.Color.White
        Me.WarpField12.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField12.Location = New System.Drawing.Point(160, 223)
        Me.WarpField12.Name = "WarpField12"
        Me.WarpField12.Size = New System.Drawing.Size(20, 48)
        Me.WarpField12.Text = "-"
        Me.WarpField12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCrtnTo
        '
        Me.wfCrtnTo.BackColor = System.Drawing.Color.White
        Me.wfCrtnTo.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCrtnTo.Location = New System.Drawing.Point(180, 223)
        Me.wfCrtnTo.Name = "wfCrtnTo"
        Me.wfCrtnTo.Size = New System.Drawing.Size(160, 48)
        Me.wfCrtnTo.Text = "XXXXX"
        Me.wfCrtnTo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField14
        '
        Me.WarpField14.BackColor = System.Drawing.Color.White
        Me.WarpField14.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField14.Location = New System.Drawing.Point(0, 274)
        Me.WarpField14.Name = "WarpField14"
        Me.WarpField14.Size = New System.Drawing.Size(120, 24)
        Me.WarpField14.Text = "CartonType"
        '
        'wfCrtnType
        '
        Me.wfCrtnType.BackColor = System.Drawing.Color.White
        Me.wfCrtnType.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCrtnType.Location = New System.Drawing.Point(0, 298)
        Me.wfCrtnType.Name = "wfCrtnType"
        Me.wfCrtnType.Size = New System.Drawing.Size(120, 48)
        Me.wfCrtnType.Text = "XXX"
        Me.wfCrtnType.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField6
        '
        Me.WarpField6.BackColor = System.Drawing.Color.White
        Me.WarpField6.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField6.Location = New System.Drawing.Point(176, 274)
        Me.WarpField6.Name = "WarpField6"
        Me.WarpField6.Size = New System.Drawing.Size(80, 24)
        Me.WarpField6.Text = "Line"
        Me.WarpField6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfLine
        '
        Me.wfLine.BackColor = System.Drawing.Color.White
        Me.wfLine.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLine.Location = New System.Drawing.Point(176, 298)
        Me.wfLine.Name = "wfLine"
        Me.wfLine.Size = New System.Drawing.Size(80, 48)
        Me.wfLine.Text = "XX"
        Me.wfLine.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField15
        '
        Me.WarpField15.BackColor = System.Drawing.Color.White
        Me.WarpField15.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField15.Location = New System.Drawing.Point(378, 274)
        Me.WarpField15.Name = "WarpField15"
        Me.WarpField15.Size = New System.Drawing.Size(100, 24)
        Me.WarpField15.Text = "#ofCase"
        '
        'wfCaseQty
        '
        Me.wfCaseQty.BackColor = System.Drawing.Color.White
        Me.wfCaseQty.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCaseQty.Location = New System.Drawing.Point(358, 298)
        Me.wfCaseQty.Name = "wfCaseQty"
        Me.wfCaseQty.Size = New System.Drawing.Size(120, 48)
        Me.wfCaseQty.Text = "ZZ9"
        Me.wfCaseQty.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frm2020
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfCaseQty)
        Me.Controls.Add(Me.WarpField15)
        Me.Controls.Add(Me.wfLine)
        Me.Controls.Add(Me.WarpField6)
        Me.Controls.Add(Me.wfCrtnType)
        Me.Controls.Add(Me.WarpField14)
        Me.Controls.Add(Me.wfCrtnTo)
        Me.Controls.Add(Me.WarpField12)
        Me.Controls.Add(Me.wfCrtnFrom)
        Me.Controls.Add(Me.WarpField10)
        Me.Controls.Add(Me.wfPkg)
        Me.Controls.Add(Me.WarpField13)
        Me.Controls.Add(Me.wfCsNo3)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.wfCsNo2)
        Me.Controls.Add(Me.WarpField4)
        Me.Controls.Add(Me.wfCsNo1)
        Me.Controls.Add(Me.WarpField8)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.wfTRM)
        Me.Controls.Add(Me.wfPNT)
        Me.Controls.Add(Me.WarpField9)
        Me.Controls.Add(Me.wfMsc2)
        Me.Controls.Add(Me.WarpField7)
        Me.Controls.Add(Me.wfMsc1)
        Me.Controls.Add(Me.WarpField5)
        Me.Controls.Add(Me.wfItem)
        Me.Controls.Add(Me.WarpField2)
        Me.Controls.Add(Me.wfSeq)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.wfName)
        Me.Name = "frm2020"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    Friend WithEvents wfSeq As System.Windows.Forms.Label
    Friend WithEvents wfItem As System.Windows.Forms.Label
    Friend WithEvents WarpField2 As System.Windows.Forms.Label
    Friend WithEvents WarpField5 As System.Windows.Forms.Label
    Friend WithEvents wfMsc1 As System.Windows.Forms.Label
    Friend WithEvents WarpField7 As System.Windows.Forms.Label
    Friend WithEvents wfMsc2 As System.Windows.Forms.Label
    Friend WithEvents WarpField9 As System.Windows.Forms.Label
    Friend WithEvents wfPNT As System.Windows.Forms.Label
    Friend WithEvents wfTRM As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents WarpField8 As System.Windows.Forms.Label
    Friend WithEvents wfCsNo1 As System.Windows.Forms.Label
    Friend WithEvents WarpField4 As System.Windows.Forms.Label
    Friend WithEvents wfCsNo2 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents wfCsNo3 As System.Windows.Forms.Label
    Friend WithEvents WarpField13 As System.Windows.Forms.Label
    Friend WithEvents wfPkg As System.Windows.Forms.Label
    Friend WithEvents WarpField10 As System.Windows.Forms.Label
    Friend WithEvents wfCrtnFrom As System.Windows.Forms.Label
    Friend WithEvents WarpField12 As System.Windows.Forms.Label
    Friend WithEvents wfCrtnTo As System.Windows.Forms.Label
    Friend WithEvents WarpField14 As System.Windows.Forms.Label
    Friend WithEvents wfCrtnType As System.Windows.Forms.Label
    Friend WithEvents WarpField6 As System.Windows.Forms.Label
    Friend WithEvents wfLine As System.Windows.Forms.Label
    Friend WithEvents WarpField15 As System.Windows.Forms.Label
    Friend WithEvents wfCaseQty As System.Windows.Forms.Label
End Class

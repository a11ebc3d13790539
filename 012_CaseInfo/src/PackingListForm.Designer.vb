<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PackingListForm
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents wfTotalPG As System.Windows.Forms.Label
    Friend WithEvents WarpField5 As System.Windows.Forms.Label
    Friend WithEvents wfCrntPG As System.Windows.Forms.Label
    Friend WithEvents wfSeq As System.Windows.Forms.Label
    Friend WithEvents wfKLine As System.Windows.Forms.Label
    Friend WithEvents WarpField4 As System.Windows.Forms.Label
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    Friend WithEvents WarpField3 As System.Windows.Forms.Label
    Friend WithEvents wfSerial1 As System.Windows.Forms.Label
    Friend WithEvents wfPartNo1 As System.Windows.Forms.Label
    Friend WithEvents wfNo1 As System.Windows.Forms.Label
    Friend WithEvents wfSerial2 As System.Windows.Forms.Label
    Friend WithEvents wfPartNo2 As System.Windows.Forms.Label
    Friend WithEvents wfNo2 As System.Windows.Forms.Label
    Friend WithEvents wfSerial3 As System.Windows.Forms.Label
    Friend WithEvents wfPartNo3 As System.Windows.Forms.Label
    Friend WithEvents wfNo3 As System.Windows.Forms.Label
    Friend WithEvents wfSerial4 As System.Windows.Forms.Label
    Friend WithEvents wfPartNo4 As System.Windows.Forms.Label
    Friend WithEvents wfNo4 As System.Windows.Forms.Label
    Friend WithEvents wfSerial5 As System.Windows.Forms.Label
    Friend WithEvents wfPartNo5 As System.Windows.Forms.Label
    Friend WithEvents wfNo5 As System.Windows.Forms.Label
    Friend WithEvents wfTotal2 As System.Windows.Forms.Label
    Friend WithEvents WarpField2 As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.wfTotalPG = New System.Windows.Forms.Label
        Me.WarpField5 = New System.Windows.Forms.Label
        Me.wfCrntPG = New System.Windows.Forms.Label
        Me.wfSeq = New System.Windows.Forms.Label
        Me.wfKLine = New System.Windows.Forms.Label
        Me.WarpField4 = New System.Windows.Forms.Label
        Me.WarpField1 = New System.Windows.Forms.Label
        Me.WarpField3 = New System.Windows.Forms.Label
        Me.wfSerial1 = New System.Windows.Forms.Label
        Me.wfPartNo1 = New System.Windows.Forms.Label
        Me.wfNo1 = New System.Windows.Forms.Label
        Me.wfSerial2 = New System.Windows.Forms.Label
        Me.wfPartNo2 = New System.Windows.Forms.Label
        Me.wfNo2 = New System.Windows.Forms.Label
        Me.wfSerial3 = New System.Windows.Forms.Label
        Me.wfPartNo3 = New System.Windows.Forms.Label
        Me.wfNo3 = New System.Windows.Forms.Label
        Me.wfSerial4 = New System.Windows.Forms.Label
        Me.wfPartNo4 = New System.Windows.Forms.Label
        Me.wfNo4 = New System.Windows.Forms.Label
        Me.wfSerial5 = New System.Windows.Forms.Label
        Me.wfPartNo5 = New System.Windows.Forms.Label
        Me.wfNo5 = New System.Windows.Forms.Label
        Me.wfTotal2 = New System.Windows.Forms.Label
        Me.WarpField2 = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfTotalPG
        '
        Me.wfTotalPG.BackColor = System.Drawing.Color.White
        Me.wfTotalPG.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfTotalPG.Location = New System.Drawing.Point(326, 0)
        Me.wfTotalPG.Name = "wfTotalPG"
        Me.wfTotalPG.Size = New System.Drawing.Size(120, 44)
        Me.wfTotalPG.Text = "ZZZZ9"
        Me.wfTotalPG.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField5
        '
        Me.WarpField5.BackColor = System.Drawing.Color.White
        Me.WarpField5.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField5.Location = New System.Drawing.Point(286, 0)
        Me.WarpField5.Name = "WarpField5"
        Me.WarpField5.Size = New System.Drawing.Size(40, 44)
        Me.WarpField5.Text = "/"
        Me.WarpField5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCrntPG
        '
        Me.wfCrntPG.BackColor = System.Drawing.Color.White
        Me.wfCrntPG.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfCrntPG.Location = New System.Drawing.Point(166, 0)
        Me.wfCrntPG.Name = "wfCrntPG"
        Me.wfCrntPG.Size = New System.Drawing.Size(120, 44)
        Me.wfCrntPG.Text = "ZZZZ9"
        Me.wfCrntPG.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSeq
        '
        Me.wfSeq.BackColor = System.Drawing.Color.White
        Me.wfSeq.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfSeq.Location = New System.Drawing.Point(86, 0)
        Me.wfSeq.Name = "wfSeq"
        Me.wfSeq.Size = New System.Drawing.Size(80, 44)
        Me.wfSeq.Text = "999"
        Me.wfSeq.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfKLine
        '
        Me.wfKLine.BackColor = System.Drawing.Color.White
        Me.wfKLine.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfKLine.ForeColor = System.Drawing.Color.Black
        Me.wfKLine.Location = New System.Drawing.Point(29, 0)
        Me.wfKLine.Name = "wfKLine"
        Me.wfKLine.Size = New System.Drawing.Size(60, 44)
        Me.wfKLine.Text = "XX"
        Me.wfKLine.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField4
        '
        Me.WarpField4.BackColor = System.Drawing.Color.White
        Me.WarpField4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField4.Location = New System.Drawing.Point(0, 44)
        Me.WarpField4.Name = "WarpField4"
        Me.WarpField4.Size = New System.Drawing.Size(36, 28)
        Me.WarpField4.Text = "ID"
        '
        'WarpField1
        '
        Me.WarpField1.BackColor = System.Drawing.Color.White
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(59, 44)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(180, 28)
        Me.WarpField1.Text = "Carton/Item"
        '
        'WarpField3
        '
        Me.WarpField3.BackColor = System.Drawing.Color.White
        Me.WarpField3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField3.Location = New System.Drawing.Point(330, 44)
        Me.WarpField3.Name = "WarpField3"
        Me.WarpField3.Size = New System.Drawing.Size(120, 28)
        Me.WarpField3.Text = "Type/S.N"
        '
        'wfSerial1
        '
        Me.wfSerial1.BackColor = System.Drawing.Color.White
        Me.wfSerial1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial1.Location = New System.Drawing.Point(330, 72)
        Me.wfSerial1.Name = "wfSerial1"
        Me.wfSerial1.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial1.Text = "XXXXXX"
        '
        'wfPartNo1
        '
        Me.wfPartNo1.BackColor = System.Drawing.Color.White
        Me.wfPartNo1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPartNo1.Location = New System.Drawing.Point(59, 72)
        Me.wfPartNo1.Name = "wfPartNo1"
        Me.wfPartNo1.Size = New System.Drawing.Size(180, 28)
        Me.wfPartNo1.Text = "XXX-XX-XX"
        '
        'wfNo1
        '
        Me.wfNo1.BackColor = System.Drawing.Color.White
        Me.wfNo1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfNo1.Location = New System.Drawing.Point(0, 72)
        Me.wfNo1.Name = "wfNo1"
        Me.wfNo1.Size = New System.Drawing.Size(36, 28)
        Me.wfNo1.Text = "1"
        '
        'wfSerial2
        '
        Me.wfSerial2.BackColor = System.Drawing.Color.White
        Me.wfSerial2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial2.Location = New System.Drawing.Point(330, 100)
        Me.wfSerial2.Name = "wfSerial2"
        Me.wfSerial2.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial2.Text = "XXXXXX"
        '
        'wfPartNo2
        '
        Me.wfPartNo2.BackColor = System.Drawing.Color.White
        Me.wfPartNo2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPartNo2.Location = New System.Drawing.Point(59, 100)
        Me.wfPartNo2.Name = "wfPartNo2"
        Me.wfPartNo2.Size = New System.Drawing.Size(180, 28)
        Me.wfPartNo2.Text = "XXX-XX-XX"
        '
        'wfNo2
        '
        Me.wfNo2.BackColor = System.Drawing.Color.White
        Me.wfNo2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfNo2.Location = New System.Drawing.Point(0, 100)
        Me.wfNo2.Name = "wfNo2"
        Me.wfNo2.Size = New System.Drawing.Size(36, 28)
        Me.wfNo2.Text = "2"
        '
        'wfSerial3
        '
        Me.wfSerial3.BackColor = System.Drawing.Color.White
        Me.wfSerial3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial3.Location = New System.Drawing.Point(330, 128)
        Me.wfSerial3.Name = "wfSerial3"
        Me.wfSerial3.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial3.Text = "XXXXXX"
        '
        'wfPartNo3
        '
        Me.wfPartNo3.BackColor = System.Drawing.Color.White
        Me.wfPartNo3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPartNo3.Location = New System.Drawing.Point(59, 128)
        Me.wfPartNo3.Name = "wfPartNo3"
        Me.wfPartNo3.Size = New System.Drawing.Size(180, 28)
        Me.wfPartNo3.Text = "XXX-XX-XX"
        '
        'wfNo3
        '
        Me.wfNo3.BackColor = System.Drawing.Color.White
        Me.wfNo3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfNo3.Location = New System.Drawing.Point(0, 128)
        Me.wfNo3.Name = "wfNo3"
        Me.wfNo3.Size = New System.Drawing.Size(36, 28)
        Me.wfNo3.Text = "3"
        '
        'wfSerial4
        '
        Me.wfSerial4.BackColor = System.Drawing.Color.White
        Me.wfSerial4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial4.Location = New System.Drawing.Point(330, 156)
        Me.wfSerial4.Name = "wfSerial4"
        Me.wfSerial4.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial4.Text = "XXXXXX"
        '
        'wfPartNo4
        '
        Me.wfPartNo4.BackColor = System.Drawing.Color.White
        Me.wfPartNo4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPartNo4.Location = New System.Drawing.Point(59, 156)
        Me.wfPartNo4.Name = "wfPartNo4"
        Me.wfPartNo4.Size = New System.Drawing.Size(180, 28)
        Me.wfPartNo4.Text = "XXX-XX-XX"
        '
        'wfNo4
        '
        Me.wfNo4.BackColor = System.Drawing.Color.White
        Me.wfNo4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfNo4.Location = New System.Drawing.Point(0, 156)
        Me.wfNo4.Name = "wfNo4"
        Me.wfNo4.Size = New System.Drawing.Size(36, 28)
        Me.wfNo4.Text = "4"
        '
        'wfSerial5
        '
        Me.wfSerial5.BackColor = System.Drawing.Color.White
        Me.wfSerial5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfSerial5.Location = New System.Drawing.Point(330, 184)
        Me.wfSerial5.Name = "wfSerial5"
        Me.wfSerial5.Size = New System.Drawing.Size(120, 28)
        Me.wfSerial5.Text = "XXXXXX"
        '
        'wfPartNo5
        '
        Me.wfPartNo5.BackColor = System.Drawing.Color.White
        Me.wfPartNo5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfPartNo5.Location = New System.Drawing.Point(59, 184)
        Me.wfPartNo5.Name = "wfPartNo5"
        Me.wfPartNo5.Size = New System.Drawing.Size(180, 28)
        Me.wfPartNo5.Text = "XXX-XX-XX"
        '
        'wfNo5
        '
        Me.wfNo5.BackColor = System.Drawing.Color.White
        Me.wfNo5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.wfNo5.Location = New System.Drawing.Point(0, 184)
        Me.wfNo5.Name = "wfNo5"
        Me.wfNo5.Size = New System.Drawing.Size(36, 28)
        Me.wfNo5.Text = "5"
        '
        'wfTotal2
        '
        Me.wfTotal2.BackColor = System.Drawing.Color.White
        Me.wfTotal2.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfTotal2.Location = New System.Drawing.Point(326, 212)
        Me.wfTotal2.Name = "wfTotal2"
        Me.wfTotal2.Size = New System.Drawing.Size(120, 44)
        Me.wfTotal2.Text = "ZZZZ9"
        Me.wfTotal2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField2
        '
        Me.WarpField2.BackColor = System.Drawing.Color.White
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(166, 212)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(120, 44)
        Me.WarpField2.Text = "Total"
        Me.WarpField2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpBox1
        '
        Me.WarpBox1.Location = New System.Drawing.Point(2, 273)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(2, 303)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'PackingListForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.wfTotal2)
        Me.Controls.Add(Me.WarpField2)
        Me.Controls.Add(Me.wfSerial5)
        Me.Controls.Add(Me.wfPartNo5)
        Me.Controls.Add(Me.wfNo5)
        Me.Controls.Add(Me.wfSerial4)
        Me.Controls.Add(Me.wfPartNo4)
        Me.Controls.Add(Me.wfNo4)
        Me.Controls.Add(Me.wfSerial3)
        Me.Controls.Add(Me.wfPartNo3)
        Me.Controls.Add(Me.wfNo3)
        Me.Controls.Add(Me.wfSerial2)
        Me.Controls.Add(Me.wfPartNo2)
        Me.Controls.Add(Me.wfNo2)
        Me.Controls.Add(Me.wfSerial1)
        Me.Controls.Add(Me.wfPartNo1)
        Me.Controls.Add(Me.wfNo1)
        Me.Controls.Add(Me.WarpField3)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.WarpField4)
        Me.Controls.Add(Me.wfTotalPG)
        Me.Controls.Add(Me.WarpField5)
        Me.Controls.Add(Me.wfCrntPG)
        Me.Controls.Add(Me.wfSeq)
        Me.Controls.Add(Me.wfKLine)
        Me.Name = "PackingListForm"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

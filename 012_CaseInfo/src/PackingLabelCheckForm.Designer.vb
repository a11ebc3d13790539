<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PackingLabelCheckForm
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
    '================================================================================
    '説明  : Dispose オーバーライド
    '================================================================================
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

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないで下さい。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfLine = New System.Windows.Forms.Label
        Me.WarpField1 = New System.Windows.Forms.Label
        Me.wfLine2 = New System.Windows.Forms.Label
        Me.wfSeq = New System.Windows.Forms.Label
        Me.wfPallete = New System.Windows.Forms.Label
        Me.Check1Label = New System.Windows.Forms.Label
        Me.Check2Label = New System.Windows.Forms.Label
        Me.wfCase = New System.Windows.Forms.Label
        Me.Check3Label = New System.Windows.Forms.Label
        Me.PartCartonLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(2, 303)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'WarpBox1
        '
        Me.WarpBox1.Location = New System.Drawing.Point(2, 273)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfLine
        '
        Me.wfLine.BackColor = System.Drawing.Color.White
        Me.wfLine.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLine.Location = New System.Drawing.Point(0, 0)
        Me.wfLine.Name = "wfLine"
        Me.wfLine.Size = New System.Drawing.Size(80, 56)
        Me.wfLine.Text = "XX"
        Me.wfLine.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpField1
        '
        Me.WarpField1.BackColor = System.Drawing.Color.White
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(80, 0)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(80, 56)
        Me.WarpField1.Text = "-"
        Me.WarpField1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfLine2
        '
        Me.wfLine2.BackColor = System.Drawing.Color.White
        Me.wfLine2.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfLine2.Location = New System.Drawing.Point(160, 0)
        Me.wfLine2.Name = "wfLine2"
        Me.wfLine2.Size = New System.Drawing.Size(80, 56)
        Me.wfLine2.Text = "XX"
        Me.wfLine2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfSeq
        '
        Me.wfSeq.BackColor = System.Drawing.Color.White
        Me.wfSeq.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfSeq.Location = New System.Drawing.Point(240, 0)
        Me.wfSeq.Name = "wfSeq"
        Me.wfSeq.Size = New System.Drawing.Size(100, 56)
        Me.wfSeq.Text = "999"
        Me.wfSeq.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPallete
        '
        Me.wfPallete.BackColor = System.Drawing.Color.White
        Me.wfPallete.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfPallete.Location = New System.Drawing.Point(76, 56)
        Me.wfPallete.Name = "wfPallete"
        Me.wfPallete.Size = New System.Drawing.Size(400, 56)
        Me.wfPallete.Text = "Pallete"
        Me.wfPallete.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Check1Label
        '
        Me.Check1Label.BackColor = System.Drawing.Color.White
        Me.Check1Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.Check1Label.Location = New System.Drawing.Point(0, 56)
        Me.Check1Label.Name = "Check1Label"
        Me.Check1Label.Size = New System.Drawing.Size(80, 56)
        Me.Check1Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Check2Label
        '
        Me.Check2Label.BackColor = System.Drawing.Color.White
        Me.Check2Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.Check2Label.Location = New System.Drawing.Point(0, 112)
        Me.Check2Label.Name = "Check2Label"
        Me.Check2Label.Size = New System.Drawing.Size(80, 56)
        Me.Check2Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfCase
        '
        Me.wfCase.BackColor = System.Drawing.Color.White
        Me.wfCase.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.wfCase.Location = New System.Drawing.Point(76, 112)
        Me.wfCase.Name = "wfCase"
        Me.wfCase.Size = New System.Drawing.Size(400, 56)
        Me.wfCase.Text = "KD Card/Case Lbl"
        Me.wfCase.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Check3Label
        '
        Me.Check3Label.BackColor = System.Drawing.Color.White
        Me.Check3Label.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.Check3Label.Location = New System.Drawing.Point(0, 168)
        Me.Check3Label.Name = "Check3Label"
        Me.Check3Label.Size = New System.Drawing.Size(80, 56)
        Me.Check3Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PartCartonLabel
        '
        Me.PartCartonLabel.BackColor = System.Drawing.Color.White
        Me.PartCartonLabel.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Regular)
        Me.PartCartonLabel.Location = New System.Drawing.Point(76, 168)
        Me.PartCartonLabel.Name = "PartCartonLabel"
        Me.PartCartonLabel.Size = New System.Drawing.Size(400, 56)
        Me.PartCartonLabel.Text = "Part/Carton"
        Me.PartCartonLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PackingLabelCheckForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.PartCartonLabel)
        Me.Controls.Add(Me.Check3Label)
        Me.Controls.Add(Me.wfCase)
        Me.Controls.Add(Me.Check2Label)
        Me.Controls.Add(Me.Check1Label)
        Me.Controls.Add(Me.wfPallete)
        Me.Controls.Add(Me.wfSeq)
        Me.Controls.Add(Me.wfLine2)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.wfLine)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Name = "PackingLabelCheckForm"
        Me.ResumeLayout(False)

    End Sub
    '================================================================================
    '説明  : wfName オブジェクト
    '================================================================================
    Friend WithEvents wfName As System.Windows.Forms.Label
    '================================================================================
    '説明  : WarpBox1 オブジェクト
    '================================================================================
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    '================================================================================
    '説明  : wfLine オブジェクト
    '================================================================================
    Friend WithEvents wfLine As System.Windows.Forms.Label
    '================================================================================
    '説明  : WarpField1 オブジェクト
    '================================================================================
    Friend WithEvents WarpField1 As System.Windows.Forms.Label
    '================================================================================
    '説明  : wfLine2 オブジェクト
    '================================================================================
    Friend WithEvents wfLine2 As System.Windows.Forms.Label
    '================================================================================
    '説明  : wfSeq オブジェクト
    '================================================================================
    Friend WithEvents wfSeq As System.Windows.Forms.Label
    '================================================================================
    '説明  : wfPallete オブジェクト
    '================================================================================
    Friend WithEvents wfPallete As System.Windows.Forms.Label
    '================================================================================
    '説明  : Check1Label オブジェクト
    '================================================================================
    Friend WithEvents Check1Label As System.Windows.Forms.Label
    '================================================================================
    '説明  : Check2Label オブジェクト
    '================================================================================
    Friend WithEvents Check2Label As System.Windows.Forms.Label
    '================================================================================
    '説明  : wfCase オブジェクト
    '================================================================================
    Friend WithEvents wfCase As System.Windows.Forms.Label
    '================================================================================
    '説明  : Check3Label オブジェクト
    '================================================================================
    Friend WithEvents Check3Label As System.Windows.Forms.Label
    '================================================================================
    '説明  : PartCartonLabel オブジェクト
    '================================================================================
    Friend WithEvents PartCartonLabel As System.Windows.Forms.Label
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.WarpField1 = New System.Windows.Forms.TextBox
        Me.WarpField2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'WarpBox1
        '
        Me.WarpBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WarpBox1.Location = New System.Drawing.Point(0, 48)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 96)
        '
        'WarpField1
        '
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(451, 165)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(24, 48)
        Me.WarpField1.TabIndex = 1
        '
        'WarpField2
        '
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(0, 216)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(475, 38)
        Me.WarpField2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MessageForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.WarpField2)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.WarpBox1)
        Me.Menu = Me.mainMenu1
        Me.Name = "MessageForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents WarpField1 As System.Windows.Forms.TextBox
    Friend WithEvents WarpField2 As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartupForm
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' デザイナ サポートに必要なメソッドです。
    ''' このメソッドの内容をコード エディタで変更しないでください。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StartupForm))
        Me.wfName = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(0, 303)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'WarpBox1
        '
        Me.WarpBox1.Image = CType(resources.GetObject("WarpBox1.Image"), System.Drawing.Image)
        Me.WarpBox1.Location = New System.Drawing.Point(0, 24)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'StartupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.WarpBox1)
        Me.Name = "frm6000"
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region "Controls"
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
#End Region
End Class

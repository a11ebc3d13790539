<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CaseDisplayForm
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
        Me.wfSeq = New System.Windows.Forms.Label
        Me.wfLine = New System.Windows.Forms.Label
        Me.wfTrm = New System.Windows.Forms.Label
        Me.wfPNT = New System.Windows.Forms.Label
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.wfName = New System.Windows.Forms.Label
        Me.wfCaseNo = New System.Windows.Forms.Label
        Me.wfMSC = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'wfSeq
        '
        Me.wfSeq.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfSeq.Location = New System.Drawing.Point(194, 65)
        Me.wfSeq.Name = "wfSeq"
        Me.wfSeq.Size = New System.Drawing.Size(107, 44)
        Me.wfSeq.Text = "999"
        Me.wfSeq.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfLine
        '
        Me.wfLine.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfLine.Location = New System.Drawing.Point(26, 65)
        Me.wfLine.Name = "wfLine"
        Me.wfLine.Size = New System.Drawing.Size(91, 44)
        Me.wfLine.Text = "XX"
        '
        'wfTrm
        '
        Me.wfTrm.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfTrm.Location = New System.Drawing.Point(296, 109)
        Me.wfTrm.Name = "wfTrm"
        Me.wfTrm.Size = New System.Drawing.Size(107, 44)
        Me.wfTrm.Text = "XXX"
        Me.wfTrm.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'wfPNT
        '
        Me.wfPNT.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfPNT.Location = New System.Drawing.Point(194, 109)
        Me.wfPNT.Name = "wfPNT"
        Me.wfPNT.Size = New System.Drawing.Size(107, 44)
        Me.wfPNT.Text = "XXX"
        Me.wfPNT.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'WarpBox1
        '
        Me.WarpBox1.Location = New System.Drawing.Point(2, 223)
        Me.WarpBox1.Name = "WarpBox1"
        Me.WarpBox1.Size = New System.Drawing.Size(475, 27)
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'wfName
        '
        Me.wfName.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Regular)
        Me.wfName.Location = New System.Drawing.Point(2, 253)
        Me.wfName.Name = "wfName"
        Me.wfName.Size = New System.Drawing.Size(475, 38)
        '
        'wfCaseNo
        '
        Me.wfCaseNo.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfCaseNo.Location = New System.Drawing.Point(2, 153)
        Me.wfCaseNo.Name = "wfCaseNo"
        Me.wfCaseNo.Size = New System.Drawing.Size(475, 44)
        Me.wfCaseNo.Text = "XXX-XX-XX"
        '
        'wfMSC
        '
        Me.wfMSC.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Regular)
        Me.wfMSC.Location = New System.Drawing.Point(2, 109)
        Me.wfMSC.Name = "wfMSC"
        Me.wfMSC.Size = New System.Drawing.Size(197, 44)
        Me.wfMSC.Text = "XXXX-XXX"
        '
        'CaseDisplayForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.wfSeq)
        Me.Controls.Add(Me.wfLine)
        Me.Controls.Add(Me.wfTrm)
        Me.Controls.Add(Me.wfPNT)
        Me.Controls.Add(Me.WarpBox1)
        Me.Controls.Add(Me.wfName)
        Me.Controls.Add(Me.wfCaseNo)
        Me.Controls.Add(Me.wfMSC)
        Me.Name = "CaseDisplayForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wfSeq As System.Windows.Forms.Label
    Friend WithEvents wfLine As System.Windows.Forms.Label
    Friend WithEvents wfTrm As System.Windows.Forms.Label
    Friend WithEvents wfPNT As System.Windows.Forms.Label
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents wfName As System.Windows.Forms.Label
    Friend WithEvents wfCaseNo As System.Windows.Forms.Label
    Friend WithEvents wfMSC As System.Windows.Forms.Label
End Class

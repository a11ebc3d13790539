Namespace Ralrinor.Terminal
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWrpMsg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWrpMsg))
        Me.WarpBox1 = New System.Windows.Forms.PictureBox
        Me.WarpField1 = New System.Windows.Forms.TextBox
        Me.WarpField2 = New System.Windows.Forms.Label
        Me.CodePic0100 = New System.Windows.Forms.PictureBox
        Me.CodePic0010 = New System.Windows.Forms.PictureBox
        Me.CodePic0230 = New System.Windows.Forms.PictureBox
        Me.CodePic0020 = New System.Windows.Forms.PictureBox
        Me.CodePic2010 = New System.Windows.Forms.PictureBox
        Me.CodePic2020 = New System.Windows.Forms.PictureBox
        Me.CodePic2030 = New System.Windows.Forms.PictureBox
        Me.CodePic2040 = New System.Windows.Forms.PictureBox
        Me.CodePic2050 = New System.Windows.Forms.PictureBox
        Me.CodePicAlt0010 = New System.Windows.Forms.PictureBox
        Me.CodePicAlt0020 = New System.Windows.Forms.PictureBox
        Me.CodePicAlt0100 = New System.Windows.Forms.PictureBox
        Me.CodePicAlt0230 = New System.Windows.Forms.PictureBox
        Me.CodePicAlt2010 = New System.Windows.Forms.PictureBox
        Me.CodePicAlt2020 = New System.Windows.Forms.PictureBox
        Me.CodePicAlt2030 = New System.Windows.Forms.PictureBox
        Me.CodePicAlt2040 = New System.Windows.Forms.PictureBox
        Me.CodePicAlt2050 = New System.Windows.Forms.PictureBox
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
        Me.WarpBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'WarpField1
        '
        Me.WarpField1.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField1.Location = New System.Drawing.Point(451, 165)
        Me.WarpField1.Name = "WarpField1"
        Me.WarpField1.Size = New System.Drawing.Size(24, 48)
        Me.WarpField1.TabIndex = 1
        Me.WarpField1.Visible = False
        '
        'WarpField2
        '
        Me.WarpField2.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular)
        Me.WarpField2.Location = New System.Drawing.Point(0, 216)
        Me.WarpField2.Name = "WarpField2"
        Me.WarpField2.Size = New System.Drawing.Size(475, 38)
        Me.WarpField2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CodePic0100
        '
        Me.CodePic0100.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePic0100.Image = CType(resources.GetObject("E_0100.Image"), System.Drawing.Image)
        Me.CodePic0100.Location = New System.Drawing.Point(0, 48)
        Me.CodePic0100.Name = "CodePic0100"
        Me.CodePic0100.Size = New System.Drawing.Size(475, 96)
        Me.CodePic0100.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePic0010
        '
        Me.CodePic0010.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePic0010.Image = CType(resources.GetObject("E_0010.Image"), System.Drawing.Image)
        Me.CodePic0010.Location = New System.Drawing.Point(0, 48)
        Me.CodePic0010.Name = "CodePic0010"
        Me.CodePic0010.Size = New System.Drawing.Size(475, 96)
        Me.CodePic0010.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePic0230
        '
        Me.CodePic0230.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePic0230.Image = CType(resources.GetObject("E_0230.Image"), System.Drawing.Image)
        Me.CodePic0230.Location = New System.Drawing.Point(0, 48)
        Me.CodePic0230.Name = "CodePic0230"
        Me.CodePic0230.Size = New System.Drawing.Size(475, 96)
        Me.CodePic0230.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePic0020
        '
        Me.CodePic0020.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePic0020.Image = CType(resources.GetObject("E_0020.Image"), System.Drawing.Image)
        Me.CodePic0020.Location = New System.Drawing.Point(0, 48)
        Me.CodePic0020.Name = "CodePic0020"
        Me.CodePic0020.Size = New System.Drawing.Size(475, 96)
        Me.CodePic0020.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePic2010
        '
        Me.CodePic2010.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePic2010.Image = CType(resources.GetObject("E_2010.Image"), System.Drawing.Image)
        Me.CodePic2010.Location = New System.Drawing.Point(0, 48)
        Me.CodePic2010.Name = "CodePic2010"
        Me.CodePic2010.Size = New System.Drawing.Size(475, 96)
        Me.CodePic2010.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePic2020
        '
        Me.CodePic2020.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePic2020.Image = CType(resources.GetObject("E_2020.Image"), System.Drawing.Image)
        Me.CodePic2020.Location = New System.Drawing.Point(0, 48)
        Me.CodePic2020.Name = "CodePic2020"
        Me.CodePic2020.Size = New System.Drawing.Size(475, 96)
        Me.CodePic2020.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePic2030
        '
        Me.CodePic2030.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePic2030.Image = CType(resources.GetObject("E_2030.Image"), System.Drawing.Image)
        Me.CodePic2030.Location = New System.Drawing.Point(0, 48)
        Me.CodePic2030.Name = "CodePic2030"
        Me.CodePic2030.Size = New System.Drawing.Size(475, 96)
        Me.CodePic2030.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePic2040
        '
        Me.CodePic2040.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePic2040.Image = CType(resources.GetObject("E_2040.Image"), System.Drawing.Image)
        Me.CodePic2040.Location = New System.Drawing.Point(0, 48)
        Me.CodePic2040.Name = "CodePic2040"
        Me.CodePic2040.Size = New System.Drawing.Size(475, 96)
        Me.CodePic2040.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePic2050
        '
        Me.CodePic2050.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePic2050.Image = CType(resources.GetObject("E_2050.Image"), System.Drawing.Image)
        Me.CodePic2050.Location = New System.Drawing.Point(0, 48)
        Me.CodePic2050.Name = "CodePic2050"
        Me.CodePic2050.Size = New System.Drawing.Size(475, 96)
        Me.CodePic2050.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePicAlt0010
        '
        Me.CodePicAlt0010.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePicAlt0010.Image = CType(resources.GetObject("E066_0010.Image"), System.Drawing.Image)
        Me.CodePicAlt0010.Location = New System.Drawing.Point(0, 48)
        Me.CodePicAlt0010.Name = "CodePicAlt0010"
        Me.CodePicAlt0010.Size = New System.Drawing.Size(475, 96)
        Me.CodePicAlt0010.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePicAlt0020
        '
        Me.CodePicAlt0020.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePicAlt0020.Image = CType(resources.GetObject("E066_0020.Image"), System.Drawing.Image)
        Me.CodePicAlt0020.Location = New System.Drawing.Point(0, 48)
        Me.CodePicAlt0020.Name = "CodePicAlt0020"
        Me.CodePicAlt0020.Size = New System.Drawing.Size(475, 96)
        Me.CodePicAlt0020.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePicAlt0100
        '
        Me.CodePicAlt0100.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePicAlt0100.Image = CType(resources.GetObject("E066_0100.Image"), System.Drawing.Image)
        Me.CodePicAlt0100.Location = New System.Drawing.Point(0, 48)
        Me.CodePicAlt0100.Name = "CodePicAlt0100"
        Me.CodePicAlt0100.Size = New System.Drawing.Size(475, 96)
        Me.CodePicAlt0100.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePicAlt0230
        '
        Me.CodePicAlt0230.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePicAlt0230.Image = CType(resources.GetObject("E066_0230.Image"), System.Drawing.Image)
        Me.CodePicAlt0230.Location = New System.Drawing.Point(0, 48)
        Me.CodePicAlt0230.Name = "CodePicAlt0230"
        Me.CodePicAlt0230.Size = New System.Drawing.Size(475, 96)
        Me.CodePicAlt0230.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePicAlt2010
        '
        Me.CodePicAlt2010.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePicAlt2010.Image = CType(resources.GetObject("E066_2010.Image"), System.Drawing.Image)
        Me.CodePicAlt2010.Location = New System.Drawing.Point(0, 48)
        Me.CodePicAlt2010.Name = "CodePicAlt2010"
        Me.CodePicAlt2010.Size = New System.Drawing.Size(475, 96)
        Me.CodePicAlt2010.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePicAlt2020
        '
        Me.CodePicAlt2020.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePicAlt2020.Image = CType(resources.GetObject("E066_2020.Image"), System.Drawing.Image)
        Me.CodePicAlt2020.Location = New System.Drawing.Point(0, 48)
        Me.CodePicAlt2020.Name = "CodePicAlt2020"
        Me.CodePicAlt2020.Size = New System.Drawing.Size(475, 96)
        Me.CodePicAlt2020.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePicAlt2030
        '
        Me.CodePicAlt2030.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePicAlt2030.Image = CType(resources.GetObject("E066_2030.Image"), System.Drawing.Image)
        Me.CodePicAlt2030.Location = New System.Drawing.Point(0, 48)
        Me.CodePicAlt2030.Name = "CodePicAlt2030"
        Me.CodePicAlt2030.Size = New System.Drawing.Size(475, 96)
        Me.CodePicAlt2030.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePicAlt2040
        '
        Me.CodePicAlt2040.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePicAlt2040.Image = CType(resources.GetObject("E066_2040.Image"), System.Drawing.Image)
        Me.CodePicAlt2040.Location = New System.Drawing.Point(0, 48)
        Me.CodePicAlt2040.Name = "CodePicAlt2040"
        Me.CodePicAlt2040.Size = New System.Drawing.Size(475, 96)
        Me.CodePicAlt2040.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'CodePicAlt2050
        '
        Me.CodePicAlt2050.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodePicAlt2050.Image = CType(resources.GetObject("E066_2050.Image"), System.Drawing.Image)
        Me.CodePicAlt2050.Location = New System.Drawing.Point(0, 48)
        Me.CodePicAlt2050.Name = "CodePicAlt2050"
        Me.CodePicAlt2050.Size = New System.Drawing.Size(475, 96)
        Me.CodePicAlt2050.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'frmWrpMsg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 615)
        Me.Controls.Add(Me.CodePicAlt2050)
        Me.Controls.Add(Me.CodePicAlt2040)
        Me.Controls.Add(Me.CodePicAlt2030)
        Me.Controls.Add(Me.CodePicAlt2020)
        Me.Controls.Add(Me.CodePicAlt2010)
        Me.Controls.Add(Me.CodePicAlt0230)
        Me.Controls.Add(Me.CodePicAlt0100)
        Me.Controls.Add(Me.CodePicAlt0020)
        Me.Controls.Add(Me.CodePicAlt0010)
        Me.Controls.Add(Me.CodePic2050)
        Me.Controls.Add(Me.CodePic2040)
        Me.Controls.Add(Me.CodePic2030)
        Me.Controls.Add(Me.CodePic2020)
        Me.Controls.Add(Me.CodePic2010)
        Me.Controls.Add(Me.CodePic0020)
        Me.Controls.Add(Me.CodePic0230)
        Me.Controls.Add(Me.CodePic0010)
        Me.Controls.Add(Me.CodePic0100)
        Me.Controls.Add(Me.WarpField2)
        Me.Controls.Add(Me.WarpField1)
        Me.Controls.Add(Me.WarpBox1)
        Me.Name = "frmWrpMsg"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WarpBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents WarpField1 As System.Windows.Forms.TextBox
    Friend WithEvents WarpField2 As System.Windows.Forms.Label
    Friend WithEvents CodePic0100 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePic0010 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePic0230 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePic0020 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePic2010 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePic2020 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePic2030 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePic2040 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePic2050 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePicAlt0010 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePicAlt0020 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePicAlt0100 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePicAlt0230 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePicAlt2010 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePicAlt2020 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePicAlt2030 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePicAlt2040 As System.Windows.Forms.PictureBox
    Friend WithEvents CodePicAlt2050 As System.Windows.Forms.PictureBox
End Class
End Namespace

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisFltRelative
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DisFltRelative))
        Me.RelDis = New System.Windows.Forms.TextBox()
        Me.ND = New System.Windows.Forms.Button()
        Me.N0 = New System.Windows.Forms.Button()
        Me.N3 = New System.Windows.Forms.Button()
        Me.N2 = New System.Windows.Forms.Button()
        Me.N1 = New System.Windows.Forms.Button()
        Me.N6 = New System.Windows.Forms.Button()
        Me.N5 = New System.Windows.Forms.Button()
        Me.N4 = New System.Windows.Forms.Button()
        Me.N9 = New System.Windows.Forms.Button()
        Me.N8 = New System.Windows.Forms.Button()
        Me.N7 = New System.Windows.Forms.Button()
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.BDR = New System.Windows.Forms.Button()
        Me.BDN = New System.Windows.Forms.Button()
        Me.BDL = New System.Windows.Forms.Button()
        Me.BRT = New System.Windows.Forms.Button()
        Me.BLT = New System.Windows.Forms.Button()
        Me.BUR = New System.Windows.Forms.Button()
        Me.BUP = New System.Windows.Forms.Button()
        Me.BUL = New System.Windows.Forms.Button()
        Me.ValClr = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'RelDis
        '
        Me.RelDis.AcceptsReturn = True
        Me.RelDis.BackColor = System.Drawing.SystemColors.Window
        Me.RelDis.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RelDis.Location = New System.Drawing.Point(5, 5)
        Me.RelDis.MaxLength = 0
        Me.RelDis.Name = "RelDis"
        Me.RelDis.Size = New System.Drawing.Size(63, 20)
        Me.RelDis.TabIndex = 31
        Me.RelDis.Text = "1.0"
        Me.RelDis.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ND
        '
        Me.ND.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ND.Location = New System.Drawing.Point(47, 163)
        Me.ND.Margin = New System.Windows.Forms.Padding(0)
        Me.ND.Name = "ND"
        Me.ND.Size = New System.Drawing.Size(21, 21)
        Me.ND.TabIndex = 213
        Me.ND.Text = "."
        Me.ND.UseVisualStyleBackColor = True
        '
        'N0
        '
        Me.N0.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N0.Location = New System.Drawing.Point(5, 163)
        Me.N0.Margin = New System.Windows.Forms.Padding(0)
        Me.N0.Name = "N0"
        Me.N0.Size = New System.Drawing.Size(42, 21)
        Me.N0.TabIndex = 212
        Me.N0.Text = "0"
        Me.N0.UseVisualStyleBackColor = True
        '
        'N3
        '
        Me.N3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N3.Location = New System.Drawing.Point(47, 142)
        Me.N3.Margin = New System.Windows.Forms.Padding(0)
        Me.N3.Name = "N3"
        Me.N3.Size = New System.Drawing.Size(21, 21)
        Me.N3.TabIndex = 211
        Me.N3.Text = "3"
        Me.N3.UseVisualStyleBackColor = True
        '
        'N2
        '
        Me.N2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N2.Location = New System.Drawing.Point(26, 142)
        Me.N2.Margin = New System.Windows.Forms.Padding(0)
        Me.N2.Name = "N2"
        Me.N2.Size = New System.Drawing.Size(21, 21)
        Me.N2.TabIndex = 210
        Me.N2.Text = "2"
        Me.N2.UseVisualStyleBackColor = True
        '
        'N1
        '
        Me.N1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N1.Location = New System.Drawing.Point(5, 142)
        Me.N1.Margin = New System.Windows.Forms.Padding(0)
        Me.N1.Name = "N1"
        Me.N1.Size = New System.Drawing.Size(21, 21)
        Me.N1.TabIndex = 209
        Me.N1.Text = "1"
        Me.N1.UseVisualStyleBackColor = True
        '
        'N6
        '
        Me.N6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N6.Location = New System.Drawing.Point(47, 121)
        Me.N6.Margin = New System.Windows.Forms.Padding(0)
        Me.N6.Name = "N6"
        Me.N6.Size = New System.Drawing.Size(21, 21)
        Me.N6.TabIndex = 208
        Me.N6.Text = "6"
        Me.N6.UseVisualStyleBackColor = True
        '
        'N5
        '
        Me.N5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N5.Location = New System.Drawing.Point(26, 121)
        Me.N5.Margin = New System.Windows.Forms.Padding(0)
        Me.N5.Name = "N5"
        Me.N5.Size = New System.Drawing.Size(21, 21)
        Me.N5.TabIndex = 207
        Me.N5.Text = "5"
        Me.N5.UseVisualStyleBackColor = True
        '
        'N4
        '
        Me.N4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N4.Location = New System.Drawing.Point(5, 121)
        Me.N4.Margin = New System.Windows.Forms.Padding(0)
        Me.N4.Name = "N4"
        Me.N4.Size = New System.Drawing.Size(21, 21)
        Me.N4.TabIndex = 206
        Me.N4.Text = "4"
        Me.N4.UseVisualStyleBackColor = True
        '
        'N9
        '
        Me.N9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N9.Location = New System.Drawing.Point(47, 100)
        Me.N9.Margin = New System.Windows.Forms.Padding(0)
        Me.N9.Name = "N9"
        Me.N9.Size = New System.Drawing.Size(21, 21)
        Me.N9.TabIndex = 205
        Me.N9.Text = "9"
        Me.N9.UseVisualStyleBackColor = True
        '
        'N8
        '
        Me.N8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N8.Location = New System.Drawing.Point(26, 100)
        Me.N8.Margin = New System.Windows.Forms.Padding(0)
        Me.N8.Name = "N8"
        Me.N8.Size = New System.Drawing.Size(21, 21)
        Me.N8.TabIndex = 204
        Me.N8.Text = "8"
        Me.N8.UseVisualStyleBackColor = True
        '
        'N7
        '
        Me.N7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N7.Location = New System.Drawing.Point(5, 100)
        Me.N7.Margin = New System.Windows.Forms.Padding(0)
        Me.N7.Name = "N7"
        Me.N7.Size = New System.Drawing.Size(21, 21)
        Me.N7.TabIndex = 203
        Me.N7.Text = "7"
        Me.N7.UseVisualStyleBackColor = True
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.White
        Me.ImgLst.Images.SetKeyName(0, "arrowdl.bmp")
        Me.ImgLst.Images.SetKeyName(1, "arrowdn.bmp")
        Me.ImgLst.Images.SetKeyName(2, "arrowdr.bmp")
        Me.ImgLst.Images.SetKeyName(3, "arrowlt.bmp")
        Me.ImgLst.Images.SetKeyName(4, "arrowrt.bmp")
        Me.ImgLst.Images.SetKeyName(5, "arrowul.bmp")
        Me.ImgLst.Images.SetKeyName(6, "arrowup.bmp")
        Me.ImgLst.Images.SetKeyName(7, "arrowur.bmp")
        '
        'BDR
        '
        Me.BDR.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BDR.ImageIndex = 2
        Me.BDR.ImageList = Me.ImgLst
        Me.BDR.Location = New System.Drawing.Point(47, 70)
        Me.BDR.Margin = New System.Windows.Forms.Padding(0)
        Me.BDR.Name = "BDR"
        Me.BDR.Size = New System.Drawing.Size(21, 21)
        Me.BDR.TabIndex = 222
        Me.BDR.UseVisualStyleBackColor = True
        '
        'BDN
        '
        Me.BDN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BDN.ImageIndex = 1
        Me.BDN.ImageList = Me.ImgLst
        Me.BDN.Location = New System.Drawing.Point(26, 70)
        Me.BDN.Margin = New System.Windows.Forms.Padding(0)
        Me.BDN.Name = "BDN"
        Me.BDN.Size = New System.Drawing.Size(21, 21)
        Me.BDN.TabIndex = 221
        Me.BDN.UseVisualStyleBackColor = True
        '
        'BDL
        '
        Me.BDL.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BDL.ImageIndex = 0
        Me.BDL.ImageList = Me.ImgLst
        Me.BDL.Location = New System.Drawing.Point(5, 70)
        Me.BDL.Margin = New System.Windows.Forms.Padding(0)
        Me.BDL.Name = "BDL"
        Me.BDL.Size = New System.Drawing.Size(21, 21)
        Me.BDL.TabIndex = 220
        Me.BDL.UseVisualStyleBackColor = True
        '
        'BRT
        '
        Me.BRT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BRT.ImageIndex = 4
        Me.BRT.ImageList = Me.ImgLst
        Me.BRT.Location = New System.Drawing.Point(47, 49)
        Me.BRT.Margin = New System.Windows.Forms.Padding(0)
        Me.BRT.Name = "BRT"
        Me.BRT.Size = New System.Drawing.Size(21, 21)
        Me.BRT.TabIndex = 219
        Me.BRT.UseVisualStyleBackColor = True
        '
        'BLT
        '
        Me.BLT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BLT.ImageIndex = 3
        Me.BLT.ImageList = Me.ImgLst
        Me.BLT.Location = New System.Drawing.Point(5, 49)
        Me.BLT.Margin = New System.Windows.Forms.Padding(0)
        Me.BLT.Name = "BLT"
        Me.BLT.Size = New System.Drawing.Size(21, 21)
        Me.BLT.TabIndex = 217
        Me.BLT.UseVisualStyleBackColor = True
        '
        'BUR
        '
        Me.BUR.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BUR.ImageIndex = 7
        Me.BUR.ImageList = Me.ImgLst
        Me.BUR.Location = New System.Drawing.Point(47, 28)
        Me.BUR.Margin = New System.Windows.Forms.Padding(0)
        Me.BUR.Name = "BUR"
        Me.BUR.Size = New System.Drawing.Size(21, 21)
        Me.BUR.TabIndex = 216
        Me.BUR.UseVisualStyleBackColor = True
        '
        'BUP
        '
        Me.BUP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BUP.ImageIndex = 6
        Me.BUP.ImageList = Me.ImgLst
        Me.BUP.Location = New System.Drawing.Point(26, 28)
        Me.BUP.Margin = New System.Windows.Forms.Padding(0)
        Me.BUP.Name = "BUP"
        Me.BUP.Size = New System.Drawing.Size(21, 21)
        Me.BUP.TabIndex = 215
        Me.BUP.UseVisualStyleBackColor = True
        '
        'BUL
        '
        Me.BUL.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BUL.ImageIndex = 5
        Me.BUL.ImageList = Me.ImgLst
        Me.BUL.Location = New System.Drawing.Point(5, 28)
        Me.BUL.Margin = New System.Windows.Forms.Padding(0)
        Me.BUL.Name = "BUL"
        Me.BUL.Size = New System.Drawing.Size(21, 21)
        Me.BUL.TabIndex = 214
        Me.BUL.UseVisualStyleBackColor = True
        '
        'ValClr
        '
        Me.ValClr.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValClr.Location = New System.Drawing.Point(26, 49)
        Me.ValClr.Margin = New System.Windows.Forms.Padding(0)
        Me.ValClr.Name = "ValClr"
        Me.ValClr.Size = New System.Drawing.Size(21, 21)
        Me.ValClr.TabIndex = 223
        Me.ValClr.Text = "C"
        Me.ValClr.UseVisualStyleBackColor = True
        '
        'FloatingRelative
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ValClr)
        Me.Controls.Add(Me.BDR)
        Me.Controls.Add(Me.BDN)
        Me.Controls.Add(Me.BDL)
        Me.Controls.Add(Me.BRT)
        Me.Controls.Add(Me.BLT)
        Me.Controls.Add(Me.BUR)
        Me.Controls.Add(Me.BUP)
        Me.Controls.Add(Me.BUL)
        Me.Controls.Add(Me.ND)
        Me.Controls.Add(Me.N0)
        Me.Controls.Add(Me.N3)
        Me.Controls.Add(Me.N2)
        Me.Controls.Add(Me.N1)
        Me.Controls.Add(Me.N6)
        Me.Controls.Add(Me.N5)
        Me.Controls.Add(Me.N4)
        Me.Controls.Add(Me.N9)
        Me.Controls.Add(Me.N8)
        Me.Controls.Add(Me.N7)
        Me.Controls.Add(Me.RelDis)
        Me.Name = "FloatingRelative"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.Size = New System.Drawing.Size(73, 190)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents RelDis As System.Windows.Forms.TextBox
    Friend WithEvents ND As System.Windows.Forms.Button
    Friend WithEvents N0 As System.Windows.Forms.Button
    Friend WithEvents N3 As System.Windows.Forms.Button
    Friend WithEvents N2 As System.Windows.Forms.Button
    Friend WithEvents N1 As System.Windows.Forms.Button
    Friend WithEvents N6 As System.Windows.Forms.Button
    Friend WithEvents N5 As System.Windows.Forms.Button
    Friend WithEvents N4 As System.Windows.Forms.Button
    Friend WithEvents N9 As System.Windows.Forms.Button
    Friend WithEvents N8 As System.Windows.Forms.Button
    Friend WithEvents N7 As System.Windows.Forms.Button
    Friend WithEvents ImgLst As System.Windows.Forms.ImageList
    Friend WithEvents BDR As System.Windows.Forms.Button
    Friend WithEvents BDN As System.Windows.Forms.Button
    Friend WithEvents BDL As System.Windows.Forms.Button
    Friend WithEvents BRT As System.Windows.Forms.Button
    Friend WithEvents BLT As System.Windows.Forms.Button
    Friend WithEvents BUR As System.Windows.Forms.Button
    Friend WithEvents BUP As System.Windows.Forms.Button
    Friend WithEvents BUL As System.Windows.Forms.Button
    Friend WithEvents ValClr As System.Windows.Forms.Button

End Class

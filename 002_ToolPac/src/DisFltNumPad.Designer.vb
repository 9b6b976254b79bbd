<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisFltNumPad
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
        Me.ND = New System.Windows.Forms.Button()
        Me.N0 = New System.Windows.Forms.Button()
        Me.NE = New System.Windows.Forms.Button()
        Me.N3 = New System.Windows.Forms.Button()
        Me.N2 = New System.Windows.Forms.Button()
        Me.N1 = New System.Windows.Forms.Button()
        Me.N6 = New System.Windows.Forms.Button()
        Me.N5 = New System.Windows.Forms.Button()
        Me.N4 = New System.Windows.Forms.Button()
        Me.NP = New System.Windows.Forms.Button()
        Me.N9 = New System.Windows.Forms.Button()
        Me.N8 = New System.Windows.Forms.Button()
        Me.N7 = New System.Windows.Forms.Button()
        Me.NM = New System.Windows.Forms.Button()
        Me.NA = New System.Windows.Forms.Button()
        Me.NF = New System.Windows.Forms.Button()
        Me.NB = New System.Windows.Forms.Button()
        Me.RL = New System.Windows.Forms.Button()
        Me.RC = New System.Windows.Forms.Button()
        Me.RI = New System.Windows.Forms.Button()
        Me.RF = New System.Windows.Forms.Button()
        Me.RA = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ND
        '
        Me.ND.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ND.Location = New System.Drawing.Point(81, 84)
        Me.ND.Margin = New System.Windows.Forms.Padding(0)
        Me.ND.Name = "ND"
        Me.ND.Size = New System.Drawing.Size(21, 21)
        Me.ND.TabIndex = 202
        Me.ND.Text = "."
        Me.ND.UseVisualStyleBackColor = True
        '
        'N0
        '
        Me.N0.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N0.Location = New System.Drawing.Point(39, 84)
        Me.N0.Margin = New System.Windows.Forms.Padding(0)
        Me.N0.Name = "N0"
        Me.N0.Size = New System.Drawing.Size(42, 21)
        Me.N0.TabIndex = 201
        Me.N0.Text = "0"
        Me.N0.UseVisualStyleBackColor = True
        '
        'NE
        '
        Me.NE.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NE.Location = New System.Drawing.Point(102, 63)
        Me.NE.Margin = New System.Windows.Forms.Padding(0)
        Me.NE.Name = "NE"
        Me.NE.Size = New System.Drawing.Size(21, 42)
        Me.NE.TabIndex = 200
        Me.NE.Text = "E"
        Me.NE.UseVisualStyleBackColor = True
        '
        'N3
        '
        Me.N3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N3.Location = New System.Drawing.Point(81, 63)
        Me.N3.Margin = New System.Windows.Forms.Padding(0)
        Me.N3.Name = "N3"
        Me.N3.Size = New System.Drawing.Size(21, 21)
        Me.N3.TabIndex = 199
        Me.N3.Text = "3"
        Me.N3.UseVisualStyleBackColor = True
        '
        'N2
        '
        Me.N2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N2.Location = New System.Drawing.Point(60, 63)
        Me.N2.Margin = New System.Windows.Forms.Padding(0)
        Me.N2.Name = "N2"
        Me.N2.Size = New System.Drawing.Size(21, 21)
        Me.N2.TabIndex = 198
        Me.N2.Text = "2"
        Me.N2.UseVisualStyleBackColor = True
        '
        'N1
        '
        Me.N1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N1.Location = New System.Drawing.Point(39, 63)
        Me.N1.Margin = New System.Windows.Forms.Padding(0)
        Me.N1.Name = "N1"
        Me.N1.Size = New System.Drawing.Size(21, 21)
        Me.N1.TabIndex = 197
        Me.N1.Text = "1"
        Me.N1.UseVisualStyleBackColor = True
        '
        'N6
        '
        Me.N6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N6.Location = New System.Drawing.Point(81, 42)
        Me.N6.Margin = New System.Windows.Forms.Padding(0)
        Me.N6.Name = "N6"
        Me.N6.Size = New System.Drawing.Size(21, 21)
        Me.N6.TabIndex = 196
        Me.N6.Text = "6"
        Me.N6.UseVisualStyleBackColor = True
        '
        'N5
        '
        Me.N5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N5.Location = New System.Drawing.Point(60, 42)
        Me.N5.Margin = New System.Windows.Forms.Padding(0)
        Me.N5.Name = "N5"
        Me.N5.Size = New System.Drawing.Size(21, 21)
        Me.N5.TabIndex = 195
        Me.N5.Text = "5"
        Me.N5.UseVisualStyleBackColor = True
        '
        'N4
        '
        Me.N4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N4.Location = New System.Drawing.Point(39, 42)
        Me.N4.Margin = New System.Windows.Forms.Padding(0)
        Me.N4.Name = "N4"
        Me.N4.Size = New System.Drawing.Size(21, 21)
        Me.N4.TabIndex = 194
        Me.N4.Text = "4"
        Me.N4.UseVisualStyleBackColor = True
        '
        'NP
        '
        Me.NP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NP.Location = New System.Drawing.Point(102, 21)
        Me.NP.Margin = New System.Windows.Forms.Padding(0)
        Me.NP.Name = "NP"
        Me.NP.Size = New System.Drawing.Size(21, 42)
        Me.NP.TabIndex = 193
        Me.NP.Text = "+"
        Me.NP.UseVisualStyleBackColor = True
        '
        'N9
        '
        Me.N9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N9.Location = New System.Drawing.Point(81, 21)
        Me.N9.Margin = New System.Windows.Forms.Padding(0)
        Me.N9.Name = "N9"
        Me.N9.Size = New System.Drawing.Size(21, 21)
        Me.N9.TabIndex = 192
        Me.N9.Text = "9"
        Me.N9.UseVisualStyleBackColor = True
        '
        'N8
        '
        Me.N8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N8.Location = New System.Drawing.Point(60, 21)
        Me.N8.Margin = New System.Windows.Forms.Padding(0)
        Me.N8.Name = "N8"
        Me.N8.Size = New System.Drawing.Size(21, 21)
        Me.N8.TabIndex = 191
        Me.N8.Text = "8"
        Me.N8.UseVisualStyleBackColor = True
        '
        'N7
        '
        Me.N7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N7.Location = New System.Drawing.Point(39, 21)
        Me.N7.Margin = New System.Windows.Forms.Padding(0)
        Me.N7.Name = "N7"
        Me.N7.Size = New System.Drawing.Size(21, 21)
        Me.N7.TabIndex = 190
        Me.N7.Text = "7"
        Me.N7.UseVisualStyleBackColor = True
        '
        'NM
        '
        Me.NM.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NM.Location = New System.Drawing.Point(102, 0)
        Me.NM.Margin = New System.Windows.Forms.Padding(0)
        Me.NM.Name = "NM"
        Me.NM.Size = New System.Drawing.Size(21, 21)
        Me.NM.TabIndex = 189
        Me.NM.Text = "-"
        Me.NM.UseVisualStyleBackColor = True
        '
        'NA
        '
        Me.NA.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NA.Location = New System.Drawing.Point(81, 0)
        Me.NA.Margin = New System.Windows.Forms.Padding(0)
        Me.NA.Name = "NA"
        Me.NA.Size = New System.Drawing.Size(21, 21)
        Me.NA.TabIndex = 188
        Me.NA.Text = "*"
        Me.NA.UseVisualStyleBackColor = True
        '
        'NF
        '
        Me.NF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NF.Location = New System.Drawing.Point(60, 0)
        Me.NF.Margin = New System.Windows.Forms.Padding(0)
        Me.NF.Name = "NF"
        Me.NF.Size = New System.Drawing.Size(21, 21)
        Me.NF.TabIndex = 187
        Me.NF.Text = "/"
        Me.NF.UseVisualStyleBackColor = True
        '
        'NB
        '
        Me.NB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NB.Location = New System.Drawing.Point(39, 0)
        Me.NB.Margin = New System.Windows.Forms.Padding(0)
        Me.NB.Name = "NB"
        Me.NB.Size = New System.Drawing.Size(21, 21)
        Me.NB.TabIndex = 186
        Me.NB.Text = "B"
        Me.NB.UseVisualStyleBackColor = True
        '
        'RL
        '
        Me.RL.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RL.Location = New System.Drawing.Point(9, 84)
        Me.RL.Margin = New System.Windows.Forms.Padding(0)
        Me.RL.Name = "RL"
        Me.RL.Size = New System.Drawing.Size(21, 21)
        Me.RL.TabIndex = 207
        Me.RL.Text = "<"
        Me.RL.UseVisualStyleBackColor = True
        '
        'RC
        '
        Me.RC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RC.Location = New System.Drawing.Point(9, 63)
        Me.RC.Margin = New System.Windows.Forms.Padding(0)
        Me.RC.Name = "RC"
        Me.RC.Size = New System.Drawing.Size(21, 21)
        Me.RC.TabIndex = 206
        Me.RC.Text = ","
        Me.RC.UseVisualStyleBackColor = True
        '
        'RI
        '
        Me.RI.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RI.Location = New System.Drawing.Point(9, 42)
        Me.RI.Margin = New System.Windows.Forms.Padding(0)
        Me.RI.Name = "RI"
        Me.RI.Size = New System.Drawing.Size(21, 21)
        Me.RI.TabIndex = 205
        Me.RI.Text = """"
        Me.RI.UseVisualStyleBackColor = True
        '
        'RF
        '
        Me.RF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RF.Location = New System.Drawing.Point(9, 21)
        Me.RF.Margin = New System.Windows.Forms.Padding(0)
        Me.RF.Name = "RF"
        Me.RF.Size = New System.Drawing.Size(21, 21)
        Me.RF.TabIndex = 204
        Me.RF.Text = "'"
        Me.RF.UseVisualStyleBackColor = True
        '
        'RA
        '
        Me.RA.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RA.Location = New System.Drawing.Point(9, 0)
        Me.RA.Margin = New System.Windows.Forms.Padding(0)
        Me.RA.Name = "RA"
        Me.RA.Size = New System.Drawing.Size(21, 21)
        Me.RA.TabIndex = 203
        Me.RA.Text = "@"
        Me.RA.UseVisualStyleBackColor = True
        '
        'DisFltNumPad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RL)
        Me.Controls.Add(Me.RC)
        Me.Controls.Add(Me.RI)
        Me.Controls.Add(Me.RF)
        Me.Controls.Add(Me.RA)
        Me.Controls.Add(Me.ND)
        Me.Controls.Add(Me.N0)
        Me.Controls.Add(Me.NE)
        Me.Controls.Add(Me.N3)
        Me.Controls.Add(Me.N2)
        Me.Controls.Add(Me.N1)
        Me.Controls.Add(Me.N6)
        Me.Controls.Add(Me.N5)
        Me.Controls.Add(Me.N4)
        Me.Controls.Add(Me.NP)
        Me.Controls.Add(Me.N9)
        Me.Controls.Add(Me.N8)
        Me.Controls.Add(Me.N7)
        Me.Controls.Add(Me.NM)
        Me.Controls.Add(Me.NA)
        Me.Controls.Add(Me.NF)
        Me.Controls.Add(Me.NB)
        Me.Name = "FloatingNumPad"
        Me.Size = New System.Drawing.Size(134, 116)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ND As Button
    Friend WithEvents N0 As Button
    Friend WithEvents NE As Button
    Friend WithEvents N3 As Button
    Friend WithEvents N2 As Button
    Friend WithEvents N1 As Button
    Friend WithEvents N6 As Button
    Friend WithEvents N5 As Button
    Friend WithEvents N4 As Button
    Friend WithEvents NP As Button
    Friend WithEvents N9 As Button
    Friend WithEvents N8 As Button
    Friend WithEvents N7 As Button
    Friend WithEvents NM As Button
    Friend WithEvents NA As Button
    Friend WithEvents NF As Button
    Friend WithEvents NB As Button
    Friend WithEvents RL As Button
    Friend WithEvents RC As Button
    Friend WithEvents RI As Button
    Friend WithEvents RF As Button
    Friend WithEvents RA As Button
End Class

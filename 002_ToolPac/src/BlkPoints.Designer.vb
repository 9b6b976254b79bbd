Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BlkPoints
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BlkPoints))
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.PntLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PDM004 = New System.Windows.Forms.PictureBox()
        Me.PDM032 = New System.Windows.Forms.PictureBox()
        Me.PDM000 = New System.Windows.Forms.PictureBox()
        Me.PDM064 = New System.Windows.Forms.PictureBox()
        Me.PDM096 = New System.Windows.Forms.PictureBox()
        Me.PDM001 = New System.Windows.Forms.PictureBox()
        Me.PDM033 = New System.Windows.Forms.PictureBox()
        Me.PDM065 = New System.Windows.Forms.PictureBox()
        Me.PDM097 = New System.Windows.Forms.PictureBox()
        Me.PDM100 = New System.Windows.Forms.PictureBox()
        Me.PDM068 = New System.Windows.Forms.PictureBox()
        Me.PDM036 = New System.Windows.Forms.PictureBox()
        Me.PDM099 = New System.Windows.Forms.PictureBox()
        Me.PDM067 = New System.Windows.Forms.PictureBox()
        Me.PDM035 = New System.Windows.Forms.PictureBox()
        Me.PDM003 = New System.Windows.Forms.PictureBox()
        Me.PDM034 = New System.Windows.Forms.PictureBox()
        Me.PDM002 = New System.Windows.Forms.PictureBox()
        Me.PDM066 = New System.Windows.Forms.PictureBox()
        Me.PDM098 = New System.Windows.Forms.PictureBox()
        Me.PdmLst = New System.Windows.Forms.ListBox()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.PntLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PntLyo, 1, 0)
        Me.FrmLyo.Controls.Add(Me.PdmLst, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(431, 364)
        Me.FrmLyo.TabIndex = 7
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(58, 329)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(314, 32)
        Me.BtnLyo.TabIndex = 8
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(211, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(100, 26)
        Me.ShoHlp.TabIndex = 2
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(107, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(98, 26)
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(98, 26)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'PntLyo
        '
        Me.PntLyo.ColumnCount = 4
        Me.PntLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.PntLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.PntLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.PntLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.PntLyo.Controls.Add(Me.PDM004, 0, 4)
        Me.PntLyo.Controls.Add(Me.PDM032, 1, 0)
        Me.PntLyo.Controls.Add(Me.PDM000, 0, 0)
        Me.PntLyo.Controls.Add(Me.PDM064, 2, 0)
        Me.PntLyo.Controls.Add(Me.PDM096, 3, 0)
        Me.PntLyo.Controls.Add(Me.PDM001, 0, 1)
        Me.PntLyo.Controls.Add(Me.PDM033, 1, 1)
        Me.PntLyo.Controls.Add(Me.PDM065, 2, 1)
        Me.PntLyo.Controls.Add(Me.PDM097, 3, 1)
        Me.PntLyo.Controls.Add(Me.PDM100, 3, 4)
        Me.PntLyo.Controls.Add(Me.PDM068, 2, 4)
        Me.PntLyo.Controls.Add(Me.PDM036, 1, 4)
        Me.PntLyo.Controls.Add(Me.PDM099, 3, 3)
        Me.PntLyo.Controls.Add(Me.PDM067, 2, 3)
        Me.PntLyo.Controls.Add(Me.PDM035, 1, 3)
        Me.PntLyo.Controls.Add(Me.PDM003, 0, 3)
        Me.PntLyo.Controls.Add(Me.PDM034, 1, 2)
        Me.PntLyo.Controls.Add(Me.PDM002, 0, 2)
        Me.PntLyo.Controls.Add(Me.PDM066, 2, 2)
        Me.PntLyo.Controls.Add(Me.PDM098, 3, 2)
        Me.PntLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntLyo.Location = New System.Drawing.Point(93, 3)
        Me.PntLyo.Name = "PntLyo"
        Me.PntLyo.RowCount = 5
        Me.PntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.PntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.PntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.PntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.PntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.PntLyo.Size = New System.Drawing.Size(335, 320)
        Me.PntLyo.TabIndex = 5
        '
        'PDM004
        '
        Me.PDM004.BackColor = System.Drawing.Color.White
        Me.PDM004.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM004.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM004.Image = CType(resources.GetObject("PDM004.Image"), System.Drawing.Image)
        Me.PDM004.Location = New System.Drawing.Point(3, 259)
        Me.PDM004.Name = "PDM004"
        Me.PDM004.Size = New System.Drawing.Size(77, 58)
        Me.PDM004.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM004.TabIndex = 19
        Me.PDM004.TabStop = False
        '
        'PDM032
        '
        Me.PDM032.BackColor = System.Drawing.Color.White
        Me.PDM032.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM032.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM032.Image = CType(resources.GetObject("PDM032.Image"), System.Drawing.Image)
        Me.PDM032.Location = New System.Drawing.Point(86, 3)
        Me.PDM032.Name = "PDM032"
        Me.PDM032.Size = New System.Drawing.Size(77, 58)
        Me.PDM032.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM032.TabIndex = 1
        Me.PDM032.TabStop = False
        '
        'PDM000
        '
        Me.PDM000.BackColor = System.Drawing.Color.White
        Me.PDM000.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM000.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM000.Image = CType(resources.GetObject("PDM000.Image"), System.Drawing.Image)
        Me.PDM000.Location = New System.Drawing.Point(3, 3)
        Me.PDM000.Name = "PDM000"
        Me.PDM000.Size = New System.Drawing.Size(77, 58)
        Me.PDM000.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM000.TabIndex = 0
        Me.PDM000.TabStop = False
        '
        'PDM064
        '
        Me.PDM064.BackColor = System.Drawing.Color.White
        Me.PDM064.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM064.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM064.Image = CType(resources.GetObject("PDM064.Image"), System.Drawing.Image)
        Me.PDM064.Location = New System.Drawing.Point(169, 3)
        Me.PDM064.Name = "PDM064"
        Me.PDM064.Size = New System.Drawing.Size(77, 58)
        Me.PDM064.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM064.TabIndex = 2
        Me.PDM064.TabStop = False
        '
        'PDM096
        '
        Me.PDM096.BackColor = System.Drawing.Color.White
        Me.PDM096.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM096.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM096.Image = CType(resources.GetObject("PDM096.Image"), System.Drawing.Image)
        Me.PDM096.Location = New System.Drawing.Point(252, 3)
        Me.PDM096.Name = "PDM096"
        Me.PDM096.Size = New System.Drawing.Size(80, 58)
        Me.PDM096.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM096.TabIndex = 3
        Me.PDM096.TabStop = False
        '
        'PDM001
        '
        Me.PDM001.BackColor = System.Drawing.Color.White
        Me.PDM001.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM001.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM001.Location = New System.Drawing.Point(3, 67)
        Me.PDM001.Name = "PDM001"
        Me.PDM001.Size = New System.Drawing.Size(77, 58)
        Me.PDM001.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM001.TabIndex = 4
        Me.PDM001.TabStop = False
        '
        'PDM033
        '
        Me.PDM033.BackColor = System.Drawing.Color.White
        Me.PDM033.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM033.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM033.Image = CType(resources.GetObject("PDM033.Image"), System.Drawing.Image)
        Me.PDM033.Location = New System.Drawing.Point(86, 67)
        Me.PDM033.Name = "PDM033"
        Me.PDM033.Size = New System.Drawing.Size(77, 58)
        Me.PDM033.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM033.TabIndex = 5
        Me.PDM033.TabStop = False
        '
        'PDM065
        '
        Me.PDM065.BackColor = System.Drawing.Color.White
        Me.PDM065.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM065.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM065.Image = CType(resources.GetObject("PDM065.Image"), System.Drawing.Image)
        Me.PDM065.Location = New System.Drawing.Point(169, 67)
        Me.PDM065.Name = "PDM065"
        Me.PDM065.Size = New System.Drawing.Size(77, 58)
        Me.PDM065.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM065.TabIndex = 6
        Me.PDM065.TabStop = False
        '
        'PDM097
        '
        Me.PDM097.BackColor = System.Drawing.Color.White
        Me.PDM097.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM097.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM097.Image = CType(resources.GetObject("PDM097.Image"), System.Drawing.Image)
        Me.PDM097.Location = New System.Drawing.Point(252, 67)
        Me.PDM097.Name = "PDM097"
        Me.PDM097.Size = New System.Drawing.Size(80, 58)
        Me.PDM097.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM097.TabIndex = 7
        Me.PDM097.TabStop = False
        '
        'PDM100
        '
        Me.PDM100.BackColor = System.Drawing.Color.White
        Me.PDM100.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM100.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM100.Image = CType(resources.GetObject("PDM100.Image"), System.Drawing.Image)
        Me.PDM100.Location = New System.Drawing.Point(252, 259)
        Me.PDM100.Name = "PDM100"
        Me.PDM100.Size = New System.Drawing.Size(80, 58)
        Me.PDM100.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM100.TabIndex = 8
        Me.PDM100.TabStop = False
        '
        'PDM068
        '
        Me.PDM068.BackColor = System.Drawing.Color.White
        Me.PDM068.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM068.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM068.Image = CType(resources.GetObject("PDM068.Image"), System.Drawing.Image)
        Me.PDM068.Location = New System.Drawing.Point(169, 259)
        Me.PDM068.Name = "PDM068"
        Me.PDM068.Size = New System.Drawing.Size(77, 58)
        Me.PDM068.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM068.TabIndex = 9
        Me.PDM068.TabStop = False
        '
        'PDM036
        '
        Me.PDM036.BackColor = System.Drawing.Color.White
        Me.PDM036.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM036.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM036.Image = CType(resources.GetObject("PDM036.Image"), System.Drawing.Image)
        Me.PDM036.Location = New System.Drawing.Point(86, 259)
        Me.PDM036.Name = "PDM036"
        Me.PDM036.Size = New System.Drawing.Size(77, 58)
        Me.PDM036.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM036.TabIndex = 10
        Me.PDM036.TabStop = False
        '
        'PDM099
        '
        Me.PDM099.BackColor = System.Drawing.Color.White
        Me.PDM099.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM099.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM099.Image = CType(resources.GetObject("PDM099.Image"), System.Drawing.Image)
        Me.PDM099.Location = New System.Drawing.Point(252, 195)
        Me.PDM099.Name = "PDM099"
        Me.PDM099.Size = New System.Drawing.Size(80, 58)
        Me.PDM099.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM099.TabIndex = 11
        Me.PDM099.TabStop = False
        '
        'PDM067
        '
        Me.PDM067.BackColor = System.Drawing.Color.White
        Me.PDM067.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM067.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM067.Image = CType(resources.GetObject("PDM067.Image"), System.Drawing.Image)
        Me.PDM067.Location = New System.Drawing.Point(169, 195)
        Me.PDM067.Name = "PDM067"
        Me.PDM067.Size = New System.Drawing.Size(77, 58)
        Me.PDM067.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM067.TabIndex = 12
        Me.PDM067.TabStop = False
        '
        'PDM035
        '
        Me.PDM035.BackColor = System.Drawing.Color.White
        Me.PDM035.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM035.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM035.Image = CType(resources.GetObject("PDM035.Image"), System.Drawing.Image)
        Me.PDM035.Location = New System.Drawing.Point(86, 195)
        Me.PDM035.Name = "PDM035"
        Me.PDM035.Size = New System.Drawing.Size(77, 58)
        Me.PDM035.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM035.TabIndex = 13
        Me.PDM035.TabStop = False
        '
        'PDM003
        '
        Me.PDM003.BackColor = System.Drawing.Color.White
        Me.PDM003.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM003.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM003.Image = CType(resources.GetObject("PDM003.Image"), System.Drawing.Image)
        Me.PDM003.Location = New System.Drawing.Point(3, 195)
        Me.PDM003.Name = "PDM003"
        Me.PDM003.Size = New System.Drawing.Size(77, 58)
        Me.PDM003.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM003.TabIndex = 14
        Me.PDM003.TabStop = False
        '
        'PDM034
        '
        Me.PDM034.BackColor = System.Drawing.Color.White
        Me.PDM034.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM034.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM034.Image = CType(resources.GetObject("PDM034.Image"), System.Drawing.Image)
        Me.PDM034.Location = New System.Drawing.Point(86, 131)
        Me.PDM034.Name = "PDM034"
        Me.PDM034.Size = New System.Drawing.Size(77, 58)
        Me.PDM034.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM034.TabIndex = 15
        Me.PDM034.TabStop = False
        '
        'PDM002
        '
        Me.PDM002.BackColor = System.Drawing.Color.White
        Me.PDM002.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM002.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM002.Image = CType(resources.GetObject("PDM002.Image"), System.Drawing.Image)
        Me.PDM002.Location = New System.Drawing.Point(3, 131)
        Me.PDM002.Name = "PDM002"
        Me.PDM002.Size = New System.Drawing.Size(77, 58)
        Me.PDM002.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM002.TabIndex = 16
        Me.PDM002.TabStop = False
        '
        'PDM066
        '
        Me.PDM066.BackColor = System.Drawing.Color.White
        Me.PDM066.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM066.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM066.Image = CType(resources.GetObject("PDM066.Image"), System.Drawing.Image)
        Me.PDM066.Location = New System.Drawing.Point(169, 131)
        Me.PDM066.Name = "PDM066"
        Me.PDM066.Size = New System.Drawing.Size(77, 58)
        Me.PDM066.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM066.TabIndex = 17
        Me.PDM066.TabStop = False
        '
        'PDM098
        '
        Me.PDM098.BackColor = System.Drawing.Color.White
        Me.PDM098.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDM098.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDM098.Image = CType(resources.GetObject("PDM098.Image"), System.Drawing.Image)
        Me.PDM098.Location = New System.Drawing.Point(252, 131)
        Me.PDM098.Name = "PDM098"
        Me.PDM098.Size = New System.Drawing.Size(80, 58)
        Me.PDM098.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PDM098.TabIndex = 18
        Me.PDM098.TabStop = False
        '
        'PdmLst
        '
        Me.PdmLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PdmLst.FormattingEnabled = True
        Me.PdmLst.Items.AddRange(New Object() {"PDMODE000", "PDMODE032", "PDMODE064", "PDMODE096", "PDMODE001", "PDMODE033", "PDMODE065", "PDMODE097", "PDMODE002", "PDMODE034", "PDMODE066", "PDMODE098", "PDMODE003", "PDMODE035", "PDMODE067", "PDMODE099", "PDMODE004", "PDMODE036", "PDMODE068", "PDMODE100"})
        Me.PdmLst.Location = New System.Drawing.Point(3, 3)
        Me.PdmLst.Name = "PdmLst"
        Me.PdmLst.Size = New System.Drawing.Size(84, 316)
        Me.PdmLst.TabIndex = 9
        '
        'BlkPoints
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(437, 370)
        Me.Controls.Add(Me.FrmLyo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BlkPoints"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Block Points"
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.PntLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents BtnLyo As TableLayoutPanel
    Friend WithEvents ShoHlp As Button
    Friend WithEvents Cancel As Button
    Friend WithEvents Accept As Button
    Friend WithEvents PntLyo As TableLayoutPanel
    Friend WithEvents PDM004 As PictureBox
    Friend WithEvents PDM032 As PictureBox
    Friend WithEvents PDM000 As PictureBox
    Friend WithEvents PDM064 As PictureBox
    Friend WithEvents PDM096 As PictureBox
    Friend WithEvents PDM001 As PictureBox
    Friend WithEvents PDM033 As PictureBox
    Friend WithEvents PDM065 As PictureBox
    Friend WithEvents PDM097 As PictureBox
    Friend WithEvents PDM100 As PictureBox
    Friend WithEvents PDM068 As PictureBox
    Friend WithEvents PDM036 As PictureBox
    Friend WithEvents PDM099 As PictureBox
    Friend WithEvents PDM067 As PictureBox
    Friend WithEvents PDM035 As PictureBox
    Friend WithEvents PDM003 As PictureBox
    Friend WithEvents PDM034 As PictureBox
    Friend WithEvents PDM002 As PictureBox
    Friend WithEvents PDM066 As PictureBox
    Friend WithEvents PDM098 As PictureBox
    Friend WithEvents PdmLst As ListBox
End Class

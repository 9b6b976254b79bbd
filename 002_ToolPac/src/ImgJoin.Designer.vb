<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgJoin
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
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImgJoin))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me._C01 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TilTbr = New System.Windows.Forms.ToolStrip()
        Me.TilAdd = New System.Windows.Forms.ToolStripButton()
        Me.CelSel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.RowAdd = New System.Windows.Forms.ToolStripButton()
        Me.RowDel = New System.Windows.Forms.ToolStripButton()
        Me.RowUpp = New System.Windows.Forms.ToolStripButton()
        Me.RowDnn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ColAdd = New System.Windows.Forms.ToolStripButton()
        Me.ColDel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Help = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PreImg = New System.Windows.Forms.PictureBox()
        Me.ResTbr = New System.Windows.Forms.ToolStrip()
        Me.ResGen = New System.Windows.Forms.ToolStripButton()
        Me.RotImg = New System.Windows.Forms.ToolStripButton()
        Me.ResSav = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TilTbr.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.ResTbr.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(6, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Size = New System.Drawing.Size(430, 507)
        Me.SplitContainer1.SplitterDistance = 182
        Me.SplitContainer1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PrcGrd)
        Me.GroupBox1.Controls.Add(Me.TilTbr)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.GroupBox1.Size = New System.Drawing.Size(430, 182)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tiles"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle21
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._C01})
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle22.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle22.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle22.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle22.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle22.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle22
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(6, 41)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.Size = New System.Drawing.Size(418, 135)
        Me.PrcGrd.TabIndex = 2
        '
        '_C01
        '
        Me._C01.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._C01.HeaderText = "C01"
        Me._C01.Name = "_C01"
        '
        'TilTbr
        '
        Me.TilTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TilTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TilAdd, Me.CelSel, Me.ToolStripSeparator4, Me.RowAdd, Me.RowDel, Me.RowUpp, Me.RowDnn, Me.ToolStripSeparator3, Me.ColAdd, Me.ColDel, Me.ToolStripSeparator1, Me.Help})
        Me.TilTbr.Location = New System.Drawing.Point(6, 16)
        Me.TilTbr.Name = "TilTbr"
        Me.TilTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.TilTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TilTbr.Size = New System.Drawing.Size(418, 25)
        Me.TilTbr.TabIndex = 0
        '
        'TilAdd
        '
        Me.TilAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TilAdd.Image = CType(resources.GetObject("TilAdd.Image"), System.Drawing.Image)
        Me.TilAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TilAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.TilAdd.Name = "TilAdd"
        Me.TilAdd.Size = New System.Drawing.Size(23, 22)
        Me.TilAdd.Text = "Add Files (Rows)"
        '
        'CelSel
        '
        Me.CelSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CelSel.Image = CType(resources.GetObject("CelSel.Image"), System.Drawing.Image)
        Me.CelSel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CelSel.ImageTransparentColor = System.Drawing.Color.White
        Me.CelSel.Name = "CelSel"
        Me.CelSel.Size = New System.Drawing.Size(23, 22)
        Me.CelSel.Text = "Select File ..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'RowAdd
        '
        Me.RowAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowAdd.Image = CType(resources.GetObject("RowAdd.Image"), System.Drawing.Image)
        Me.RowAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RowAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.RowAdd.Name = "RowAdd"
        Me.RowAdd.Size = New System.Drawing.Size(23, 22)
        Me.RowAdd.Text = "Add Row"
        '
        'RowDel
        '
        Me.RowDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowDel.Image = CType(resources.GetObject("RowDel.Image"), System.Drawing.Image)
        Me.RowDel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RowDel.ImageTransparentColor = System.Drawing.Color.White
        Me.RowDel.Name = "RowDel"
        Me.RowDel.Size = New System.Drawing.Size(23, 22)
        Me.RowDel.Text = "Delete Row"
        '
        'RowUpp
        '
        Me.RowUpp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowUpp.Image = CType(resources.GetObject("RowUpp.Image"), System.Drawing.Image)
        Me.RowUpp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RowUpp.ImageTransparentColor = System.Drawing.Color.White
        Me.RowUpp.Name = "RowUpp"
        Me.RowUpp.Size = New System.Drawing.Size(23, 22)
        Me.RowUpp.Text = "Move Row Up"
        '
        'RowDnn
        '
        Me.RowDnn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowDnn.Image = CType(resources.GetObject("RowDnn.Image"), System.Drawing.Image)
        Me.RowDnn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RowDnn.ImageTransparentColor = System.Drawing.Color.White
        Me.RowDnn.Name = "RowDnn"
        Me.RowDnn.Size = New System.Drawing.Size(23, 22)
        Me.RowDnn.Text = "Move Row Down"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ColAdd
        '
        Me.ColAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ColAdd.Image = CType(resources.GetObject("ColAdd.Image"), System.Drawing.Image)
        Me.ColAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ColAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.ColAdd.Name = "ColAdd"
        Me.ColAdd.Size = New System.Drawing.Size(23, 22)
        Me.ColAdd.Text = "Add Column"
        '
        'ColDel
        '
        Me.ColDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ColDel.Image = CType(resources.GetObject("ColDel.Image"), System.Drawing.Image)
        Me.ColDel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ColDel.ImageTransparentColor = System.Drawing.Color.White
        Me.ColDel.Name = "ColDel"
        Me.ColDel.Size = New System.Drawing.Size(23, 22)
        Me.ColDel.Text = "Delete Column"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'Help
        '
        Me.Help.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Help.Image = CType(resources.GetObject("Help.Image"), System.Drawing.Image)
        Me.Help.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Help.ImageTransparentColor = System.Drawing.Color.White
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(23, 22)
        Me.Help.Text = "ToolStripButton1"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PreImg)
        Me.GroupBox2.Controls.Add(Me.ResTbr)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.GroupBox2.Size = New System.Drawing.Size(430, 321)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Results"
        '
        'PreImg
        '
        Me.PreImg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PreImg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreImg.Location = New System.Drawing.Point(6, 41)
        Me.PreImg.Name = "PreImg"
        Me.PreImg.Size = New System.Drawing.Size(418, 274)
        Me.PreImg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PreImg.TabIndex = 4
        Me.PreImg.TabStop = False
        '
        'ResTbr
        '
        Me.ResTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ResTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResGen, Me.RotImg, Me.ResSav})
        Me.ResTbr.Location = New System.Drawing.Point(6, 16)
        Me.ResTbr.Name = "ResTbr"
        Me.ResTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.ResTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ResTbr.Size = New System.Drawing.Size(418, 25)
        Me.ResTbr.TabIndex = 1
        '
        'ResGen
        '
        Me.ResGen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ResGen.Image = CType(resources.GetObject("ResGen.Image"), System.Drawing.Image)
        Me.ResGen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ResGen.ImageTransparentColor = System.Drawing.Color.White
        Me.ResGen.Name = "ResGen"
        Me.ResGen.Size = New System.Drawing.Size(23, 22)
        Me.ResGen.Text = "Generate Results"
        '
        'RotImg
        '
        Me.RotImg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RotImg.Image = CType(resources.GetObject("RotImg.Image"), System.Drawing.Image)
        Me.RotImg.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RotImg.ImageTransparentColor = System.Drawing.Color.White
        Me.RotImg.Name = "RotImg"
        Me.RotImg.Size = New System.Drawing.Size(23, 22)
        Me.RotImg.Text = "Rotate Image 90°"
        '
        'ResSav
        '
        Me.ResSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ResSav.Image = CType(resources.GetObject("ResSav.Image"), System.Drawing.Image)
        Me.ResSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ResSav.ImageTransparentColor = System.Drawing.Color.White
        Me.ResSav.Name = "ResSav"
        Me.ResSav.Size = New System.Drawing.Size(23, 22)
        Me.ResSav.Text = "Save to file"
        '
        'ImgJoin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(442, 516)
        Me.Controls.Add(Me.SplitContainer1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImgJoin"
        Me.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Image Join"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TilTbr.ResumeLayout(False)
        Me.TilTbr.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResTbr.ResumeLayout(False)
        Me.ResTbr.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TilTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents ResTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Private WithEvents PreImg As System.Windows.Forms.PictureBox
    Friend WithEvents ResSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TilAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowUpp As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowDnn As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents Help As System.Windows.Forms.ToolStripButton
    Friend WithEvents CelSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _C01 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ResGen As System.Windows.Forms.ToolStripButton
    Friend WithEvents RotImg As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
End Class

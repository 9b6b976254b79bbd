<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BlkSelectAtt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BlkSelectAtt))
        Me.FndVal = New System.Windows.Forms.TextBox()
        Me.MatFrm = New System.Windows.Forms.GroupBox()
        Me.MatLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OptLst = New System.Windows.Forms.ComboBox()
        Me.PrcClr = New System.Windows.Forms.Button()
        Me.PrcAdd = New System.Windows.Forms.Button()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me._Blocks = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Tags = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Factor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MakGrp = New System.Windows.Forms.Button()
        Me.TagLst = New System.Windows.Forms.ListBox()
        Me.MakSel = New System.Windows.Forms.Button()
        Me.BlkLst = New System.Windows.Forms.ListBox()
        Me.BlkFrm = New System.Windows.Forms.GroupBox()
        Me.BlkBar = New System.Windows.Forms.ToolStrip()
        Me.BlkPik = New System.Windows.Forms.ToolStripButton()
        Me.BlkSel = New System.Windows.Forms.ToolStripButton()
        Me.BlkClr = New System.Windows.Forms.ToolStripButton()
        Me.TagFrm = New System.Windows.Forms.GroupBox()
        Me.TagBar = New System.Windows.Forms.ToolStrip()
        Me.TagSel = New System.Windows.Forms.ToolStripButton()
        Me.TagClr = New System.Windows.Forms.ToolStripButton()
        Me.Help = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.MatFrm.SuspendLayout()
        Me.MatLyo.SuspendLayout()
        Me.BlkFrm.SuspendLayout()
        Me.BlkBar.SuspendLayout()
        Me.TagFrm.SuspendLayout()
        Me.TagBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FndVal
        '
        Me.FndVal.AcceptsReturn = True
        Me.FndVal.BackColor = System.Drawing.SystemColors.Window
        Me.FndVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FndVal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FndVal.Location = New System.Drawing.Point(63, 141)
        Me.FndVal.MaxLength = 0
        Me.FndVal.Name = "FndVal"
        Me.FndVal.Size = New System.Drawing.Size(273, 20)
        Me.FndVal.TabIndex = 14
        '
        'MatFrm
        '
        Me.MatFrm.BackColor = System.Drawing.SystemColors.Control
        Me.FrmLyo.SetColumnSpan(Me.MatFrm, 2)
        Me.MatFrm.Controls.Add(Me.MatLyo)
        Me.MatFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MatFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.MatFrm.Location = New System.Drawing.Point(3, 199)
        Me.MatFrm.Name = "MatFrm"
        Me.MatFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.MatFrm.Size = New System.Drawing.Size(481, 190)
        Me.MatFrm.TabIndex = 22
        Me.MatFrm.TabStop = False
        Me.MatFrm.Text = "Match List"
        '
        'MatLyo
        '
        Me.MatLyo.ColumnCount = 4
        Me.MatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.MatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.MatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.MatLyo.Controls.Add(Me.OptLst, 0, 1)
        Me.MatLyo.Controls.Add(Me.FndVal, 1, 1)
        Me.MatLyo.Controls.Add(Me.PrcClr, 3, 1)
        Me.MatLyo.Controls.Add(Me.PrcAdd, 2, 1)
        Me.MatLyo.Controls.Add(Me.PrcGrd, 0, 0)
        Me.MatLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MatLyo.Location = New System.Drawing.Point(6, 16)
        Me.MatLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.MatLyo.Name = "MatLyo"
        Me.MatLyo.RowCount = 2
        Me.MatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.MatLyo.Size = New System.Drawing.Size(469, 168)
        Me.MatLyo.TabIndex = 17
        '
        'OptLst
        '
        Me.OptLst.BackColor = System.Drawing.SystemColors.Window
        Me.OptLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OptLst.Location = New System.Drawing.Point(3, 141)
        Me.OptLst.Name = "OptLst"
        Me.OptLst.Size = New System.Drawing.Size(54, 21)
        Me.OptLst.TabIndex = 16
        '
        'PrcClr
        '
        Me.PrcClr.BackColor = System.Drawing.SystemColors.Control
        Me.PrcClr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcClr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcClr.Location = New System.Drawing.Point(407, 141)
        Me.PrcClr.Name = "PrcClr"
        Me.PrcClr.Size = New System.Drawing.Size(59, 24)
        Me.PrcClr.TabIndex = 4
        Me.PrcClr.Text = "Clear"
        Me.PrcClr.UseVisualStyleBackColor = True
        '
        'PrcAdd
        '
        Me.PrcAdd.BackColor = System.Drawing.SystemColors.Control
        Me.PrcAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcAdd.Location = New System.Drawing.Point(342, 141)
        Me.PrcAdd.Name = "PrcAdd"
        Me.PrcAdd.Size = New System.Drawing.Size(59, 24)
        Me.PrcAdd.TabIndex = 15
        Me.PrcAdd.Text = "Add"
        Me.PrcAdd.UseVisualStyleBackColor = True
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Blocks, Me._Tags, Me._Factor, Me._Value})
        Me.MatLyo.SetColumnSpan(Me.PrcGrd, 4)
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(3, 3)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.ReadOnly = True
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.Size = New System.Drawing.Size(463, 132)
        Me.PrcGrd.TabIndex = 17
        '
        '_Blocks
        '
        Me._Blocks.HeaderText = "Blocks"
        Me._Blocks.Name = "_Blocks"
        Me._Blocks.ReadOnly = True
        '
        '_Tags
        '
        Me._Tags.HeaderText = "Tags"
        Me._Tags.Name = "_Tags"
        Me._Tags.ReadOnly = True
        '
        '_Factor
        '
        Me._Factor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me._Factor.HeaderText = "Factor"
        Me._Factor.Name = "_Factor"
        Me._Factor.ReadOnly = True
        Me._Factor.Width = 62
        '
        '_Value
        '
        Me._Value.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._Value.HeaderText = "Value"
        Me._Value.Name = "_Value"
        Me._Value.ReadOnly = True
        '
        'MakGrp
        '
        Me.MakGrp.BackColor = System.Drawing.SystemColors.Control
        Me.MakGrp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MakGrp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.MakGrp.Location = New System.Drawing.Point(108, 3)
        Me.MakGrp.Name = "MakGrp"
        Me.MakGrp.Size = New System.Drawing.Size(99, 26)
        Me.MakGrp.TabIndex = 23
        Me.MakGrp.Text = "Group"
        Me.MakGrp.UseVisualStyleBackColor = True
        '
        'TagLst
        '
        Me.TagLst.BackColor = System.Drawing.SystemColors.Window
        Me.TagLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TagLst.Location = New System.Drawing.Point(9, 41)
        Me.TagLst.Name = "TagLst"
        Me.TagLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.TagLst.Size = New System.Drawing.Size(220, 134)
        Me.TagLst.Sorted = True
        Me.TagLst.TabIndex = 11
        '
        'MakSel
        '
        Me.MakSel.BackColor = System.Drawing.SystemColors.Control
        Me.MakSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MakSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.MakSel.Location = New System.Drawing.Point(3, 3)
        Me.MakSel.Name = "MakSel"
        Me.MakSel.Size = New System.Drawing.Size(99, 26)
        Me.MakSel.TabIndex = 19
        Me.MakSel.Text = "Select"
        Me.MakSel.UseVisualStyleBackColor = True
        '
        'BlkLst
        '
        Me.BlkLst.BackColor = System.Drawing.SystemColors.Window
        Me.BlkLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkLst.Location = New System.Drawing.Point(9, 41)
        Me.BlkLst.Name = "BlkLst"
        Me.BlkLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.BlkLst.Size = New System.Drawing.Size(219, 134)
        Me.BlkLst.Sorted = True
        Me.BlkLst.TabIndex = 6
        '
        'BlkFrm
        '
        Me.BlkFrm.BackColor = System.Drawing.SystemColors.Control
        Me.BlkFrm.Controls.Add(Me.BlkLst)
        Me.BlkFrm.Controls.Add(Me.BlkBar)
        Me.BlkFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BlkFrm.Location = New System.Drawing.Point(3, 3)
        Me.BlkFrm.Name = "BlkFrm"
        Me.BlkFrm.Padding = New System.Windows.Forms.Padding(9, 3, 9, 6)
        Me.BlkFrm.Size = New System.Drawing.Size(237, 190)
        Me.BlkFrm.TabIndex = 18
        Me.BlkFrm.TabStop = False
        Me.BlkFrm.Text = "Blocks"
        '
        'BlkBar
        '
        Me.BlkBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.BlkBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BlkPik, Me.BlkSel, Me.BlkClr})
        Me.BlkBar.Location = New System.Drawing.Point(9, 16)
        Me.BlkBar.Name = "BlkBar"
        Me.BlkBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.BlkBar.Size = New System.Drawing.Size(219, 25)
        Me.BlkBar.TabIndex = 9
        Me.BlkBar.Text = "ToolStrip1"
        '
        'BlkPik
        '
        Me.BlkPik.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlkPik.Image = CType(resources.GetObject("BlkPik.Image"), System.Drawing.Image)
        Me.BlkPik.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlkPik.ImageTransparentColor = System.Drawing.Color.White
        Me.BlkPik.Name = "BlkPik"
        Me.BlkPik.Size = New System.Drawing.Size(23, 22)
        Me.BlkPik.Text = "Select in Drawing"
        '
        'BlkSel
        '
        Me.BlkSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlkSel.Image = CType(resources.GetObject("BlkSel.Image"), System.Drawing.Image)
        Me.BlkSel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlkSel.ImageTransparentColor = System.Drawing.Color.White
        Me.BlkSel.Name = "BlkSel"
        Me.BlkSel.Size = New System.Drawing.Size(23, 22)
        Me.BlkSel.Text = "Select All"
        '
        'BlkClr
        '
        Me.BlkClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlkClr.Image = CType(resources.GetObject("BlkClr.Image"), System.Drawing.Image)
        Me.BlkClr.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlkClr.ImageTransparentColor = System.Drawing.Color.White
        Me.BlkClr.Name = "BlkClr"
        Me.BlkClr.Size = New System.Drawing.Size(23, 22)
        Me.BlkClr.Text = "Clear All"
        '
        'TagFrm
        '
        Me.TagFrm.BackColor = System.Drawing.SystemColors.Control
        Me.TagFrm.Controls.Add(Me.TagLst)
        Me.TagFrm.Controls.Add(Me.TagBar)
        Me.TagFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TagFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TagFrm.Location = New System.Drawing.Point(246, 3)
        Me.TagFrm.Name = "TagFrm"
        Me.TagFrm.Padding = New System.Windows.Forms.Padding(9, 3, 9, 6)
        Me.TagFrm.Size = New System.Drawing.Size(238, 190)
        Me.TagFrm.TabIndex = 21
        Me.TagFrm.TabStop = False
        Me.TagFrm.Text = "Tags"
        '
        'TagBar
        '
        Me.TagBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TagBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TagSel, Me.TagClr})
        Me.TagBar.Location = New System.Drawing.Point(9, 16)
        Me.TagBar.Name = "TagBar"
        Me.TagBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TagBar.Size = New System.Drawing.Size(220, 25)
        Me.TagBar.TabIndex = 12
        Me.TagBar.Text = "ToolStrip2"
        '
        'TagSel
        '
        Me.TagSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TagSel.Image = CType(resources.GetObject("TagSel.Image"), System.Drawing.Image)
        Me.TagSel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TagSel.ImageTransparentColor = System.Drawing.Color.White
        Me.TagSel.Name = "TagSel"
        Me.TagSel.Size = New System.Drawing.Size(23, 22)
        Me.TagSel.Text = "Select All"
        '
        'TagClr
        '
        Me.TagClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TagClr.Image = CType(resources.GetObject("TagClr.Image"), System.Drawing.Image)
        Me.TagClr.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TagClr.ImageTransparentColor = System.Drawing.Color.White
        Me.TagClr.Name = "TagClr"
        Me.TagClr.Size = New System.Drawing.Size(23, 22)
        Me.TagClr.Text = "Clear All"
        '
        'Help
        '
        Me.Help.BackColor = System.Drawing.SystemColors.Control
        Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(213, 3)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(101, 26)
        Me.Help.TabIndex = 20
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.BlkFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.MatFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.TagFrm, 1, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(487, 431)
        Me.FrmLyo.TabIndex = 24
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.MakSel, 0, 0)
        Me.BtnLyo.Controls.Add(Me.MakGrp, 1, 0)
        Me.BtnLyo.Controls.Add(Me.Help, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(85, 395)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(317, 32)
        Me.BtnLyo.TabIndex = 25
        '
        'BlkSelectAtt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(493, 437)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BlkSelectAtt"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Block Select by Attributes"
        Me.MatFrm.ResumeLayout(False)
        Me.MatLyo.ResumeLayout(False)
        Me.MatLyo.PerformLayout()
        Me.BlkFrm.ResumeLayout(False)
        Me.BlkFrm.PerformLayout()
        Me.BlkBar.ResumeLayout(False)
        Me.BlkBar.PerformLayout()
        Me.TagFrm.ResumeLayout(False)
        Me.TagFrm.PerformLayout()
        Me.TagBar.ResumeLayout(False)
        Me.TagBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents FndVal As System.Windows.Forms.TextBox
    Public WithEvents MatFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents MakSel As System.Windows.Forms.Button
    Public WithEvents MakGrp As System.Windows.Forms.Button
    Public WithEvents Help As System.Windows.Forms.Button
    Public WithEvents BlkFrm As System.Windows.Forms.GroupBox
    Public WithEvents BlkLst As System.Windows.Forms.ListBox
    Public WithEvents TagFrm As System.Windows.Forms.GroupBox
    Public WithEvents TagLst As System.Windows.Forms.ListBox
    Public WithEvents PrcAdd As System.Windows.Forms.Button
    Public WithEvents PrcClr As System.Windows.Forms.Button
    Public WithEvents OptLst As System.Windows.Forms.ComboBox
    Friend WithEvents MatLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents BlkBar As System.Windows.Forms.ToolStrip
    Friend WithEvents BlkSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents BlkClr As System.Windows.Forms.ToolStripButton
    Friend WithEvents BlkPik As System.Windows.Forms.ToolStripButton
    Friend WithEvents TagBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TagSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents TagClr As System.Windows.Forms.ToolStripButton
    Friend WithEvents _Blocks As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Tags As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Factor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Value As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

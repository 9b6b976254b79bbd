<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class XrefLookup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XrefLookup))
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.ResLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ResGrd = New System.Windows.Forms.DataGridView()
        Me._Match = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LupFil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FndFil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResBar = New System.Windows.Forms.ToolStrip()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.CurDwg = New System.Windows.Forms.Label()
        Me.SrcSel = New System.Windows.Forms.Button()
        Me.TopLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.SrcNes = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.SrcFol = New System.Windows.Forms.TextBox()
        Me.FolFrm = New System.Windows.Forms.GroupBox()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FndFrm = New System.Windows.Forms.GroupBox()
        Me.FndGrd = New System.Windows.Forms.DataGridView()
        Me.PrcFil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcFol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FndBar = New System.Windows.Forms.ToolStrip()
        Me.PrcNew = New System.Windows.Forms.ToolStripButton()
        Me.PrcAdd = New System.Windows.Forms.ToolStripButton()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcTog = New System.Windows.Forms.Button()
        Me.Frame2.SuspendLayout()
        Me.ResLyo.SuspendLayout()
        Me.ResBar.SuspendLayout()
        Me.TopLayout.SuspendLayout()
        Me.FolFrm.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.FndFrm.SuspendLayout()
        Me.FndBar.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.FrmLyo.SetColumnSpan(Me.Frame2, 2)
        Me.Frame2.Controls.Add(Me.ResLyo)
        Me.Frame2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame2.Location = New System.Drawing.Point(3, 272)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.Frame2.Size = New System.Drawing.Size(379, 185)
        Me.Frame2.TabIndex = 17
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Results"
        '
        'ResLyo
        '
        Me.ResLyo.ColumnCount = 2
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ResLyo.Controls.Add(Me.ResGrd, 0, 1)
        Me.ResLyo.Controls.Add(Me.ResBar, 1, 1)
        Me.ResLyo.Controls.Add(Me.CurDwg, 0, 0)
        Me.ResLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResLyo.Location = New System.Drawing.Point(6, 16)
        Me.ResLyo.Name = "ResLyo"
        Me.ResLyo.RowCount = 2
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.Size = New System.Drawing.Size(367, 163)
        Me.ResLyo.TabIndex = 4
        '
        'ResGrd
        '
        Me.ResGrd.AllowUserToAddRows = False
        Me.ResGrd.AllowUserToDeleteRows = False
        Me.ResGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.ResGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Match, Me.LupFil, Me.FndFil})
        Me.ResGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ResGrd.Location = New System.Drawing.Point(3, 16)
        Me.ResGrd.Name = "ResGrd"
        Me.ResGrd.RowHeadersVisible = False
        Me.ResGrd.RowTemplate.Height = 18
        Me.ResGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ResGrd.Size = New System.Drawing.Size(336, 144)
        Me.ResGrd.TabIndex = 3
        '
        '_Match
        '
        Me._Match.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me._Match.DefaultCellStyle = DataGridViewCellStyle1
        Me._Match.HeaderText = "Match"
        Me._Match.Name = "_Match"
        Me._Match.Width = 62
        '
        'LupFil
        '
        Me.LupFil.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.LupFil.HeaderText = "Lookup File"
        Me.LupFil.Name = "LupFil"
        '
        'FndFil
        '
        Me.FndFil.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FndFil.HeaderText = "Found In"
        Me.FndFil.Name = "FndFil"
        '
        'ResBar
        '
        Me.ResBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ResBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrCpy, Me.TbrPrt, Me.TbrTbl, Me.TbrExl, Me.TbrWrd, Me.ShoHlp})
        Me.ResBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ResBar.Location = New System.Drawing.Point(342, 13)
        Me.ResBar.Name = "ResBar"
        Me.ResBar.Padding = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.ResBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ResBar.Size = New System.Drawing.Size(25, 150)
        Me.ResBar.TabIndex = 2
        Me.ResBar.Text = "ToolStrip1"
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = CType(resources.GetObject("TbrCpy.Image"), System.Drawing.Image)
        Me.TbrCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(22, 20)
        Me.TbrCpy.Text = "Copy"
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = CType(resources.GetObject("TbrPrt.Image"), System.Drawing.Image)
        Me.TbrPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(22, 20)
        Me.TbrPrt.Text = "Print"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = CType(resources.GetObject("TbrTbl.Image"), System.Drawing.Image)
        Me.TbrTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(22, 20)
        Me.TbrTbl.Text = "Send to AutoCAD"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
        Me.TbrExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(22, 20)
        Me.TbrExl.Text = "Export to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), System.Drawing.Image)
        Me.TbrWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(22, 20)
        Me.TbrWrd.Text = "Send to Word"
        '
        'ShoHlp
        '
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), System.Drawing.Image)
        Me.ShoHlp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(22, 20)
        Me.ShoHlp.Text = "Show Help"
        '
        'CurDwg
        '
        Me.CurDwg.AutoSize = True
        Me.ResLyo.SetColumnSpan(Me.CurDwg, 2)
        Me.CurDwg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CurDwg.Location = New System.Drawing.Point(3, 0)
        Me.CurDwg.Name = "CurDwg"
        Me.CurDwg.Size = New System.Drawing.Size(361, 13)
        Me.CurDwg.TabIndex = 4
        Me.CurDwg.Text = "..."
        '
        'SrcSel
        '
        Me.SrcSel.BackColor = System.Drawing.SystemColors.Control
        Me.SrcSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcSel.Location = New System.Drawing.Point(211, 3)
        Me.SrcSel.Name = "SrcSel"
        Me.SrcSel.Size = New System.Drawing.Size(69, 24)
        Me.SrcSel.TabIndex = 3
        Me.SrcSel.Text = "Select ..."
        Me.SrcSel.UseVisualStyleBackColor = True
        '
        'TopLayout
        '
        Me.TopLayout.ColumnCount = 3
        Me.TopLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TopLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TopLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TopLayout.Controls.Add(Me.SrcSel, 2, 0)
        Me.TopLayout.Controls.Add(Me.SrcNes, 1, 1)
        Me.TopLayout.Controls.Add(Me.Label10, 0, 0)
        Me.TopLayout.Controls.Add(Me.SrcFol, 1, 0)
        Me.TopLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopLayout.Location = New System.Drawing.Point(3, 16)
        Me.TopLayout.Name = "TopLayout"
        Me.TopLayout.RowCount = 2
        Me.TopLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TopLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TopLayout.Size = New System.Drawing.Size(283, 53)
        Me.TopLayout.TabIndex = 19
        '
        'SrcNes
        '
        Me.SrcNes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcNes.BackColor = System.Drawing.SystemColors.Control
        Me.SrcNes.Checked = True
        Me.SrcNes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TopLayout.SetColumnSpan(Me.SrcNes, 2)
        Me.SrcNes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcNes.Location = New System.Drawing.Point(85, 33)
        Me.SrcNes.Name = "SrcNes"
        Me.SrcNes.Size = New System.Drawing.Size(195, 18)
        Me.SrcNes.TabIndex = 4
        Me.SrcNes.Text = "Search Subfolders"
        Me.SrcNes.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Location = New System.Drawing.Point(3, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(76, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Search Folder:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SrcFol
        '
        Me.SrcFol.AcceptsReturn = True
        Me.SrcFol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcFol.BackColor = System.Drawing.SystemColors.Window
        Me.SrcFol.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SrcFol.Location = New System.Drawing.Point(85, 5)
        Me.SrcFol.MaxLength = 0
        Me.SrcFol.Name = "SrcFol"
        Me.SrcFol.Size = New System.Drawing.Size(120, 20)
        Me.SrcFol.TabIndex = 6
        '
        'FolFrm
        '
        Me.FolFrm.BackColor = System.Drawing.SystemColors.Control
        Me.FolFrm.Controls.Add(Me.TopLayout)
        Me.FolFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FolFrm.Location = New System.Drawing.Point(3, 194)
        Me.FolFrm.Name = "FolFrm"
        Me.FolFrm.Size = New System.Drawing.Size(289, 72)
        Me.FolFrm.TabIndex = 15
        Me.FolFrm.TabStop = False
        Me.FolFrm.Text = "Folder Selection"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.FrmLyo.Controls.Add(Me.Frame2, 0, 2)
        Me.FrmLyo.Controls.Add(Me.FolFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.FndFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 1, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(385, 460)
        Me.FrmLyo.TabIndex = 19
        '
        'FndFrm
        '
        Me.FrmLyo.SetColumnSpan(Me.FndFrm, 2)
        Me.FndFrm.Controls.Add(Me.FndGrd)
        Me.FndFrm.Controls.Add(Me.FndBar)
        Me.FndFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FndFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FndFrm.Location = New System.Drawing.Point(3, 3)
        Me.FndFrm.Name = "FndFrm"
        Me.FndFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.FndFrm.Size = New System.Drawing.Size(379, 185)
        Me.FndFrm.TabIndex = 18
        Me.FndFrm.TabStop = False
        Me.FndFrm.Text = "Lookup Drawings"
        '
        'FndGrd
        '
        Me.FndGrd.AllowUserToAddRows = False
        Me.FndGrd.AllowUserToDeleteRows = False
        Me.FndGrd.AllowUserToResizeRows = False
        Me.FndGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.FndGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FndGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.FndGrd.ColumnHeadersHeight = 20
        Me.FndGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrcFil, Me.PrcFol})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FndGrd.DefaultCellStyle = DataGridViewCellStyle3
        Me.FndGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FndGrd.Location = New System.Drawing.Point(6, 41)
        Me.FndGrd.Name = "FndGrd"
        Me.FndGrd.RowHeadersVisible = False
        Me.FndGrd.RowTemplate.Height = 18
        Me.FndGrd.Size = New System.Drawing.Size(367, 138)
        Me.FndGrd.TabIndex = 5
        '
        'PrcFil
        '
        Me.PrcFil.HeaderText = "File"
        Me.PrcFil.Name = "PrcFil"
        '
        'PrcFol
        '
        Me.PrcFol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PrcFol.HeaderText = "Folder"
        Me.PrcFol.Name = "PrcFol"
        '
        'FndBar
        '
        Me.FndBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FndBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrcNew, Me.PrcAdd})
        Me.FndBar.Location = New System.Drawing.Point(6, 16)
        Me.FndBar.Name = "FndBar"
        Me.FndBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.FndBar.Size = New System.Drawing.Size(367, 25)
        Me.FndBar.TabIndex = 6
        Me.FndBar.Text = "ToolStrip1"
        '
        'PrcNew
        '
        Me.PrcNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcNew.Image = CType(resources.GetObject("PrcNew.Image"), System.Drawing.Image)
        Me.PrcNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcNew.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcNew.Name = "PrcNew"
        Me.PrcNew.Size = New System.Drawing.Size(23, 22)
        Me.PrcNew.Text = "Clear List"
        '
        'PrcAdd
        '
        Me.PrcAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcAdd.Image = CType(resources.GetObject("PrcAdd.Image"), System.Drawing.Image)
        Me.PrcAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcAdd.Name = "PrcAdd"
        Me.PrcAdd.Size = New System.Drawing.Size(23, 22)
        Me.PrcAdd.Text = "Add Files"
        '
        'PrcFrm
        '
        Me.PrcFrm.Controls.Add(Me.PrcTog)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcFrm.Location = New System.Drawing.Point(298, 194)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Padding = New System.Windows.Forms.Padding(9, 6, 9, 9)
        Me.PrcFrm.Size = New System.Drawing.Size(84, 72)
        Me.PrcFrm.TabIndex = 20
        Me.PrcFrm.TabStop = False
        Me.PrcFrm.Text = "Process"
        '
        'PrcTog
        '
        Me.PrcTog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcTog.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcTog.Location = New System.Drawing.Point(9, 19)
        Me.PrcTog.Name = "PrcTog"
        Me.PrcTog.Size = New System.Drawing.Size(66, 44)
        Me.PrcTog.TabIndex = 1
        Me.PrcTog.Text = "Start"
        Me.PrcTog.UseVisualStyleBackColor = True
        '
        'XrefLookup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(391, 466)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(325, 445)
        Me.Name = "XrefLookup"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Xref Reverse Lookup"
        Me.Frame2.ResumeLayout(False)
        Me.ResLyo.ResumeLayout(False)
        Me.ResLyo.PerformLayout()
        Me.ResBar.ResumeLayout(False)
        Me.ResBar.PerformLayout()
        Me.TopLayout.ResumeLayout(False)
        Me.TopLayout.PerformLayout()
        Me.FolFrm.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FndFrm.ResumeLayout(False)
        Me.FndFrm.PerformLayout()
        Me.FndBar.ResumeLayout(False)
        Me.FndBar.PerformLayout()
        Me.PrcFrm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents Frame2 As GroupBox
    Friend WithEvents ResGrd As DataGridView
    Friend WithEvents ResBar As ToolStrip
    Friend WithEvents TbrCpy As ToolStripButton
    Friend WithEvents TbrPrt As ToolStripButton
    Friend WithEvents TbrTbl As ToolStripButton
    Friend WithEvents TbrExl As ToolStripButton
    Friend WithEvents TbrWrd As ToolStripButton
    Public WithEvents SrcSel As Button
    Friend WithEvents TopLayout As TableLayoutPanel
    Public WithEvents SrcNes As CheckBox
    Public WithEvents Label10 As Label
    Public WithEvents SrcFol As TextBox
    Public WithEvents FolFrm As GroupBox
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents FndFrm As GroupBox
    Friend WithEvents FndGrd As DataGridView
    Friend WithEvents PrcFil As DataGridViewTextBoxColumn
    Friend WithEvents PrcFol As DataGridViewTextBoxColumn
    Friend WithEvents FndBar As ToolStrip
    Friend WithEvents PrcNew As ToolStripButton
    Friend WithEvents PrcAdd As ToolStripButton
    Friend WithEvents ShoHlp As ToolStripButton
    Friend WithEvents PrcFrm As GroupBox
    Public WithEvents PrcTog As Button
    Friend WithEvents _Match As DataGridViewTextBoxColumn
    Friend WithEvents LupFil As DataGridViewTextBoxColumn
    Friend WithEvents FndFil As DataGridViewTextBoxColumn
    Friend WithEvents ResLyo As TableLayoutPanel
    Friend WithEvents CurDwg As Label
End Class

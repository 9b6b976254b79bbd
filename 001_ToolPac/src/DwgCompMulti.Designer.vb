<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DwgCompMulti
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DwgCompMulti))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ResFrm = New System.Windows.Forms.GroupBox()
        Me.ResLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ResStr = New System.Windows.Forms.ToolStrip()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me._Match = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Details = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._FullName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StartStop = New System.Windows.Forms.Button()
        Me.OrgSel = New System.Windows.Forms.Button()
        Me.CmpSel = New System.Windows.Forms.Button()
        Me.Help = New System.Windows.Forms.Button()
        Me.SrcNes = New System.Windows.Forms.CheckBox()
        Me.OrgFol = New System.Windows.Forms.TextBox()
        Me.ProLbl = New System.Windows.Forms.Label()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ProBar = New System.Windows.Forms.ProgressBar()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FolFrm = New System.Windows.Forms.GroupBox()
        Me.FolLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CmpFol = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ResFrm.SuspendLayout()
        Me.ResLyo.SuspendLayout()
        Me.ResStr.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.PrcLyo.SuspendLayout()
        Me.FolFrm.SuspendLayout()
        Me.FolLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'ResFrm
        '
        Me.ResFrm.BackColor = System.Drawing.SystemColors.Control
        Me.ResFrm.Controls.Add(Me.ResLyo)
        Me.ResFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResFrm.Location = New System.Drawing.Point(3, 163)
        Me.ResFrm.Name = "ResFrm"
        Me.ResFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.ResFrm.Size = New System.Drawing.Size(618, 278)
        Me.ResFrm.TabIndex = 17
        Me.ResFrm.TabStop = False
        Me.ResFrm.Text = "Results"
        '
        'ResLyo
        '
        Me.ResLyo.ColumnCount = 3
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 2.0!))
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ResLyo.Controls.Add(Me.ResStr, 2, 0)
        Me.ResLyo.Controls.Add(Me.PrcGrd, 0, 0)
        Me.ResLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResLyo.Location = New System.Drawing.Point(6, 16)
        Me.ResLyo.Name = "ResLyo"
        Me.ResLyo.RowCount = 1
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.Size = New System.Drawing.Size(606, 256)
        Me.ResLyo.TabIndex = 4
        '
        'ResStr
        '
        Me.ResStr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResStr.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ResStr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ResStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrCpy, Me.TbrPrt, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
        Me.ResStr.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ResStr.Location = New System.Drawing.Point(581, 0)
        Me.ResStr.Name = "ResStr"
        Me.ResStr.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.ResStr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ResStr.Size = New System.Drawing.Size(25, 256)
        Me.ResStr.TabIndex = 2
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
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Match, Me._Details, Me._FullName})
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(3, 3)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(573, 250)
        Me.PrcGrd.TabIndex = 3
        '
        '_Match
        '
        Me._Match.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me._Match.DefaultCellStyle = DataGridViewCellStyle4
        Me._Match.HeaderText = "Match"
        Me._Match.Name = "_Match"
        Me._Match.Width = 62
        '
        '_Details
        '
        Me._Details.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Details.HeaderText = "Details"
        Me._Details.Name = "_Details"
        Me._Details.Width = 64
        '
        '_FullName
        '
        Me._FullName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._FullName.HeaderText = "Full Name"
        Me._FullName.Name = "_FullName"
        '
        'StartStop
        '
        Me.StartStop.BackColor = System.Drawing.SystemColors.Control
        Me.StartStop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StartStop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.StartStop.Location = New System.Drawing.Point(465, 0)
        Me.StartStop.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.StartStop.Name = "StartStop"
        Me.StartStop.Size = New System.Drawing.Size(69, 25)
        Me.StartStop.TabIndex = 9
        Me.StartStop.Text = "&Start"
        Me.StartStop.UseVisualStyleBackColor = True
        '
        'OrgSel
        '
        Me.OrgSel.BackColor = System.Drawing.SystemColors.Control
        Me.OrgSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OrgSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OrgSel.Location = New System.Drawing.Point(540, 3)
        Me.OrgSel.Name = "OrgSel"
        Me.OrgSel.Size = New System.Drawing.Size(69, 24)
        Me.OrgSel.TabIndex = 1
        Me.OrgSel.Text = "Select ..."
        Me.OrgSel.UseVisualStyleBackColor = True
        '
        'CmpSel
        '
        Me.CmpSel.BackColor = System.Drawing.SystemColors.Control
        Me.CmpSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CmpSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmpSel.Location = New System.Drawing.Point(540, 33)
        Me.CmpSel.Name = "CmpSel"
        Me.CmpSel.Size = New System.Drawing.Size(69, 24)
        Me.CmpSel.TabIndex = 3
        Me.CmpSel.Text = "Select ..."
        Me.CmpSel.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.Help.BackColor = System.Drawing.SystemColors.Control
        Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(540, 0)
        Me.Help.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(69, 25)
        Me.Help.TabIndex = 13
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'SrcNes
        '
        Me.SrcNes.AutoSize = True
        Me.SrcNes.BackColor = System.Drawing.SystemColors.Control
        Me.SrcNes.Checked = True
        Me.SrcNes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SrcNes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcNes.Location = New System.Drawing.Point(103, 63)
        Me.SrcNes.Name = "SrcNes"
        Me.SrcNes.Size = New System.Drawing.Size(119, 18)
        Me.SrcNes.TabIndex = 4
        Me.SrcNes.Text = "Search Subfolders"
        Me.SrcNes.UseVisualStyleBackColor = True
        '
        'OrgFol
        '
        Me.OrgFol.AcceptsReturn = True
        Me.OrgFol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OrgFol.BackColor = System.Drawing.SystemColors.Window
        Me.OrgFol.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OrgFol.Location = New System.Drawing.Point(103, 3)
        Me.OrgFol.MaxLength = 0
        Me.OrgFol.Name = "OrgFol"
        Me.OrgFol.ReadOnly = True
        Me.OrgFol.Size = New System.Drawing.Size(431, 20)
        Me.OrgFol.TabIndex = 5
        '
        'ProLbl
        '
        Me.ProLbl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProLbl.BackColor = System.Drawing.SystemColors.Control
        Me.ProLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ProLbl.Location = New System.Drawing.Point(3, 6)
        Me.ProLbl.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.ProLbl.Name = "ProLbl"
        Me.ProLbl.Size = New System.Drawing.Size(39, 16)
        Me.ProLbl.TabIndex = 10
        Me.ProLbl.Text = "0%"
        Me.ProLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PrcFrm
        '
        Me.PrcFrm.BackColor = System.Drawing.SystemColors.Control
        Me.PrcFrm.Controls.Add(Me.PrcLyo)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcFrm.Location = New System.Drawing.Point(3, 113)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Size = New System.Drawing.Size(618, 44)
        Me.PrcFrm.TabIndex = 16
        Me.PrcFrm.TabStop = False
        Me.PrcFrm.Text = "Processing"
        '
        'PrcLyo
        '
        Me.PrcLyo.ColumnCount = 5
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.PrcLyo.Controls.Add(Me.ProLbl, 0, 0)
        Me.PrcLyo.Controls.Add(Me.Help, 4, 0)
        Me.PrcLyo.Controls.Add(Me.StartStop, 3, 0)
        Me.PrcLyo.Controls.Add(Me.ProBar, 1, 0)
        Me.PrcLyo.Controls.Add(Me.Label2, 2, 0)
        Me.PrcLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrcLyo.Name = "PrcLyo"
        Me.PrcLyo.RowCount = 1
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrcLyo.Size = New System.Drawing.Size(612, 25)
        Me.PrcLyo.TabIndex = 15
        '
        'ProBar
        '
        Me.ProBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProBar.Location = New System.Drawing.Point(48, 6)
        Me.ProBar.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.ProBar.Name = "ProBar"
        Me.ProBar.Size = New System.Drawing.Size(341, 12)
        Me.ProBar.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(395, 6)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Complete"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FolFrm
        '
        Me.FolFrm.BackColor = System.Drawing.SystemColors.Control
        Me.FolFrm.Controls.Add(Me.FolLyo)
        Me.FolFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FolFrm.Location = New System.Drawing.Point(3, 3)
        Me.FolFrm.Name = "FolFrm"
        Me.FolFrm.Size = New System.Drawing.Size(618, 104)
        Me.FolFrm.TabIndex = 15
        Me.FolFrm.TabStop = False
        Me.FolFrm.Text = "Folder Selection"
        '
        'FolLyo
        '
        Me.FolLyo.ColumnCount = 3
        Me.FolLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.FolLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FolLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.FolLyo.Controls.Add(Me.CmpSel, 2, 1)
        Me.FolLyo.Controls.Add(Me.OrgSel, 2, 0)
        Me.FolLyo.Controls.Add(Me.SrcNes, 1, 2)
        Me.FolLyo.Controls.Add(Me.Label10, 0, 1)
        Me.FolLyo.Controls.Add(Me.CmpFol, 1, 1)
        Me.FolLyo.Controls.Add(Me.OrgFol, 1, 0)
        Me.FolLyo.Controls.Add(Me.Label9, 0, 0)
        Me.FolLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolLyo.Location = New System.Drawing.Point(3, 16)
        Me.FolLyo.Name = "FolLyo"
        Me.FolLyo.RowCount = 3
        Me.FolLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.FolLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.FolLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.FolLyo.Size = New System.Drawing.Size(612, 85)
        Me.FolLyo.TabIndex = 19
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Location = New System.Drawing.Point(13, 38)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(84, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Compare Folder:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CmpFol
        '
        Me.CmpFol.AcceptsReturn = True
        Me.CmpFol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmpFol.BackColor = System.Drawing.SystemColors.Window
        Me.CmpFol.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CmpFol.Location = New System.Drawing.Point(103, 33)
        Me.CmpFol.MaxLength = 0
        Me.CmpFol.Name = "CmpFol"
        Me.CmpFol.ReadOnly = True
        Me.CmpFol.Size = New System.Drawing.Size(431, 20)
        Me.CmpFol.TabIndex = 6
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Location = New System.Drawing.Point(20, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 13)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "Original Folder:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.ResFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.FolFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(624, 444)
        Me.FrmLyo.TabIndex = 18
        '
        'DwgCompMulti
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(630, 450)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 350)
        Me.Name = "DwgCompMulti"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Drawing Compare Multiple"
        Me.ResFrm.ResumeLayout(False)
        Me.ResLyo.ResumeLayout(False)
        Me.ResLyo.PerformLayout()
        Me.ResStr.ResumeLayout(False)
        Me.ResStr.PerformLayout()
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcLyo.ResumeLayout(False)
        Me.PrcLyo.PerformLayout()
        Me.FolFrm.ResumeLayout(False)
        Me.FolLyo.ResumeLayout(False)
        Me.FolLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents ResFrm As System.Windows.Forms.GroupBox
    Public WithEvents StartStop As System.Windows.Forms.Button
    Public WithEvents OrgSel As System.Windows.Forms.Button
    Public WithEvents CmpSel As System.Windows.Forms.Button
    Public WithEvents Help As System.Windows.Forms.Button
    Public WithEvents SrcNes As System.Windows.Forms.CheckBox
    Public WithEvents OrgFol As System.Windows.Forms.TextBox
    Public WithEvents ProLbl As System.Windows.Forms.Label
    Public WithEvents PrcFrm As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents FolFrm As System.Windows.Forms.GroupBox
    Public WithEvents CmpFol As System.Windows.Forms.TextBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ProBar As System.Windows.Forms.ProgressBar
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FolLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _Match As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Details As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _FullName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ResStr As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResLyo As System.Windows.Forms.TableLayoutPanel

End Class

Partial Class ObjManager
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Drawing")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ObjManager))
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
        Me.Accept = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.TreLyo = New System.Windows.Forms.TableLayoutPanel
        Me.TrePan = New System.Windows.Forms.Panel
        Me.TreVue = New System.Windows.Forms.TreeView
        Me.TreImg = New System.Windows.Forms.ImageList(Me.components)
        Me.TreBar = New System.Windows.Forms.ToolStrip
        Me.PurAll = New System.Windows.Forms.ToolStripButton
        Me.TbrClk = New System.Windows.Forms.ToolStripButton
        Me.PurLvl = New System.Windows.Forms.ToolStripComboBox
        Me.SplCon = New System.Windows.Forms.SplitContainer
        Me.PrcLyo = New System.Windows.Forms.TableLayoutPanel
        Me.PrcPan = New System.Windows.Forms.Panel
        Me.PrcGrd = New System.Windows.Forms.DataGridView
        Me.PrcBar = New System.Windows.Forms.ToolStrip
        Me.PrcExp = New System.Windows.Forms.ToolStripButton
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator
        Me.PrcCpy = New System.Windows.Forms.ToolStripButton
        Me.PrcPrt = New System.Windows.Forms.ToolStripButton
        Me.PrcTbl = New System.Windows.Forms.ToolStripButton
        Me.PrcExl = New System.Windows.Forms.ToolStripButton
        Me.PrcWrd = New System.Windows.Forms.ToolStripButton
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.LayCol = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LayDea = New System.Windows.Forms.ToolStripMenuItem
        Me.LayItm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LayDei = New System.Windows.Forms.ToolStripMenuItem
        Me.XrfCol = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.XrfAtt = New System.Windows.Forms.ToolStripMenuItem
        Me.XrfOvl = New System.Windows.Forms.ToolStripMenuItem
        Me.XrcOne = New System.Windows.Forms.ToolStripSeparator
        Me.XrfBna = New System.Windows.Forms.ToolStripMenuItem
        Me.XrfDea = New System.Windows.Forms.ToolStripMenuItem
        Me.XrcTwo = New System.Windows.Forms.ToolStripSeparator
        Me.XrfRea = New System.Windows.Forms.ToolStripMenuItem
        Me.XrfUna = New System.Windows.Forms.ToolStripMenuItem
        Me.XrcThr = New System.Windows.Forms.ToolStripSeparator
        Me.XrfPta = New System.Windows.Forms.ToolStripMenuItem
        Me.XrfItm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.XrfBni = New System.Windows.Forms.ToolStripMenuItem
        Me.XrfDei = New System.Windows.Forms.ToolStripMenuItem
        Me.XriOne = New System.Windows.Forms.ToolStripSeparator
        Me.XrfRei = New System.Windows.Forms.ToolStripMenuItem
        Me.XrfUni = New System.Windows.Forms.ToolStripMenuItem
        Me.ImgItm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImgDei = New System.Windows.Forms.ToolStripMenuItem
        Me.ImgOne = New System.Windows.Forms.ToolStripSeparator
        Me.ImgRei = New System.Windows.Forms.ToolStripMenuItem
        Me.ImgUni = New System.Windows.Forms.ToolStripMenuItem
        Me.ImgCol = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImgDea = New System.Windows.Forms.ToolStripMenuItem
        Me.IcoOne = New System.Windows.Forms.ToolStripSeparator
        Me.ImgRea = New System.Windows.Forms.ToolStripMenuItem
        Me.ImgUna = New System.Windows.Forms.ToolStripMenuItem
        Me.ComCol = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ComDea = New System.Windows.Forms.ToolStripMenuItem
        Me.ComItm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ComDei = New System.Windows.Forms.ToolStripMenuItem
        Me.ComCur = New System.Windows.Forms.ToolStripMenuItem
        Me.BtnLyo.SuspendLayout()
        Me.TreLyo.SuspendLayout()
        Me.TrePan.SuspendLayout()
        Me.TreBar.SuspendLayout()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.PrcLyo.SuspendLayout()
        Me.PrcPan.SuspendLayout()
        Me.PrcBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.LayCol.SuspendLayout()
        Me.LayItm.SuspendLayout()
        Me.XrfCol.SuspendLayout()
        Me.XrfItm.SuspendLayout()
        Me.ImgItm.SuspendLayout()
        Me.ImgCol.SuspendLayout()
        Me.ComCol.SuspendLayout()
        Me.ComItm.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(165, 385)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(260, 32)
        Me.BtnLyo.TabIndex = 4
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 0)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(80, 29)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(89, 0)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(80, 29)
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(175, 0)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(82, 29)
        Me.ShoHlp.TabIndex = 2
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'TreLyo
        '
        Me.TreLyo.ColumnCount = 1
        Me.TreLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TreLyo.Controls.Add(Me.TrePan, 0, 1)
        Me.TreLyo.Controls.Add(Me.TreBar, 0, 0)
        Me.TreLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreLyo.Location = New System.Drawing.Point(0, 0)
        Me.TreLyo.Name = "TreLyo"
        Me.TreLyo.RowCount = 2
        Me.TreLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TreLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TreLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TreLyo.Size = New System.Drawing.Size(160, 376)
        Me.TreLyo.TabIndex = 6
        '
        'TrePan
        '
        Me.TrePan.BackColor = System.Drawing.SystemColors.Window
        Me.TrePan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TrePan.Controls.Add(Me.TreVue)
        Me.TrePan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrePan.Location = New System.Drawing.Point(3, 28)
        Me.TrePan.Name = "TrePan"
        Me.TrePan.Size = New System.Drawing.Size(154, 345)
        Me.TrePan.TabIndex = 102
        '
        'TreVue
        '
        Me.TreVue.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreVue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreVue.ImageIndex = 0
        Me.TreVue.ImageList = Me.TreImg
        Me.TreVue.Location = New System.Drawing.Point(0, 0)
        Me.TreVue.Name = "TreVue"
        TreeNode6.ImageKey = "TopNod"
        TreeNode6.Name = "TopNod"
        TreeNode6.SelectedImageKey = "TopNod"
        TreeNode6.Text = "Drawing"
        Me.TreVue.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode6})
        Me.TreVue.SelectedImageIndex = 0
        Me.TreVue.ShowNodeToolTips = True
        Me.TreVue.ShowRootLines = False
        Me.TreVue.Size = New System.Drawing.Size(150, 341)
        Me.TreVue.TabIndex = 0
        '
        'TreImg
        '
        Me.TreImg.ImageStream = CType(resources.GetObject("TreImg.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreImg.TransparentColor = System.Drawing.Color.White
        Me.TreImg.Images.SetKeyName(0, "TopNod")
        Me.TreImg.Images.SetKeyName(1, "AppCol")
        Me.TreImg.Images.SetKeyName(2, "AppItm")
        Me.TreImg.Images.SetKeyName(3, "BlkCol")
        Me.TreImg.Images.SetKeyName(4, "BlkItm")
        Me.TreImg.Images.SetKeyName(5, "DicCol")
        Me.TreImg.Images.SetKeyName(6, "DicItm")
        Me.TreImg.Images.SetKeyName(7, "DimCol")
        Me.TreImg.Images.SetKeyName(8, "DimItm")
        Me.TreImg.Images.SetKeyName(9, "ImgCol")
        Me.TreImg.Images.SetKeyName(10, "ImgItm")
        Me.TreImg.Images.SetKeyName(11, "GrpCol")
        Me.TreImg.Images.SetKeyName(12, "GrpItm")
        Me.TreImg.Images.SetKeyName(13, "LayCol")
        Me.TreImg.Images.SetKeyName(14, "LayItm")
        Me.TreImg.Images.SetKeyName(15, "LtpCol")
        Me.TreImg.Images.SetKeyName(16, "LtpItm")
        Me.TreImg.Images.SetKeyName(17, "LyoCol")
        Me.TreImg.Images.SetKeyName(18, "LyoItm")
        Me.TreImg.Images.SetKeyName(19, "MatCol")
        Me.TreImg.Images.SetKeyName(20, "MatItm")
        Me.TreImg.Images.SetKeyName(21, "StyCol")
        Me.TreImg.Images.SetKeyName(22, "StyItm")
        Me.TreImg.Images.SetKeyName(23, "TblCol")
        Me.TreImg.Images.SetKeyName(24, "TblItm")
        Me.TreImg.Images.SetKeyName(25, "UcsCol")
        Me.TreImg.Images.SetKeyName(26, "UcsItm")
        Me.TreImg.Images.SetKeyName(27, "VueCol")
        Me.TreImg.Images.SetKeyName(28, "VueItm")
        Me.TreImg.Images.SetKeyName(29, "XrfCol")
        Me.TreImg.Images.SetKeyName(30, "XrfItm")
        '
        'TreBar
        '
        Me.TreBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TreBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PurAll, Me.TbrClk, Me.PurLvl})
        Me.TreBar.Location = New System.Drawing.Point(0, 0)
        Me.TreBar.Name = "TreBar"
        Me.TreBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TreBar.Size = New System.Drawing.Size(160, 25)
        Me.TreBar.TabIndex = 103
        '
        'PurAll
        '
        Me.PurAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PurAll.Image = CType(resources.GetObject("PurAll.Image"), System.Drawing.Image)
        Me.PurAll.ImageTransparentColor = System.Drawing.Color.White
        Me.PurAll.Name = "PurAll"
        Me.PurAll.Size = New System.Drawing.Size(23, 22)
        Me.PurAll.Text = "Purge All Categories"
        '
        'TbrClk
        '
        Me.TbrClk.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TbrClk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrClk.Image = CType(resources.GetObject("TbrClk.Image"), System.Drawing.Image)
        Me.TbrClk.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrClk.Name = "TbrClk"
        Me.TbrClk.Size = New System.Drawing.Size(23, 22)
        Me.TbrClk.Text = "Mouse Right+Click Information"
        '
        'PurLvl
        '
        Me.PurLvl.AutoSize = False
        Me.PurLvl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PurLvl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PurLvl.Items.AddRange(New Object() {"Mild", "Moderate", "Aggressive"})
        Me.PurLvl.Name = "PurLvl"
        Me.PurLvl.Size = New System.Drawing.Size(90, 23)
        Me.PurLvl.ToolTipText = "Purge Level"
        '
        'SplCon
        '
        Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplCon.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplCon.Location = New System.Drawing.Point(3, 3)
        Me.SplCon.Name = "SplCon"
        '
        'SplCon.Panel1
        '
        Me.SplCon.Panel1.Controls.Add(Me.TreLyo)
        Me.SplCon.Panel1MinSize = 120
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.PrcLyo)
        Me.SplCon.Size = New System.Drawing.Size(584, 376)
        Me.SplCon.SplitterDistance = 160
        Me.SplCon.TabIndex = 0
        '
        'PrcLyo
        '
        Me.PrcLyo.ColumnCount = 1
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrcLyo.Controls.Add(Me.PrcPan, 0, 1)
        Me.PrcLyo.Controls.Add(Me.PrcBar, 0, 0)
        Me.PrcLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcLyo.Location = New System.Drawing.Point(0, 0)
        Me.PrcLyo.Name = "PrcLyo"
        Me.PrcLyo.RowCount = 2
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrcLyo.Size = New System.Drawing.Size(420, 376)
        Me.PrcLyo.TabIndex = 7
        '
        'PrcPan
        '
        Me.PrcPan.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PrcPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrcPan.Controls.Add(Me.PrcGrd)
        Me.PrcPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcPan.Location = New System.Drawing.Point(3, 28)
        Me.PrcPan.Name = "PrcPan"
        Me.PrcPan.Size = New System.Drawing.Size(414, 345)
        Me.PrcPan.TabIndex = 102
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(0, 0)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowHeadersWidth = 26
        Me.PrcGrd.Size = New System.Drawing.Size(410, 341)
        Me.PrcGrd.TabIndex = 0
        '
        'PrcBar
        '
        Me.PrcBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.PrcBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrcExp, Me.SepOne, Me.PrcCpy, Me.PrcPrt, Me.PrcTbl, Me.PrcExl, Me.PrcWrd})
        Me.PrcBar.Location = New System.Drawing.Point(0, 0)
        Me.PrcBar.Name = "PrcBar"
        Me.PrcBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.PrcBar.Size = New System.Drawing.Size(420, 25)
        Me.PrcBar.TabIndex = 103
        '
        'PrcExp
        '
        Me.PrcExp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcExp.Image = CType(resources.GetObject("PrcExp.Image"), System.Drawing.Image)
        Me.PrcExp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcExp.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcExp.Name = "PrcExp"
        Me.PrcExp.Size = New System.Drawing.Size(23, 22)
        Me.PrcExp.Text = "Export"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 25)
        '
        'PrcCpy
        '
        Me.PrcCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcCpy.Image = CType(resources.GetObject("PrcCpy.Image"), System.Drawing.Image)
        Me.PrcCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcCpy.Name = "PrcCpy"
        Me.PrcCpy.Size = New System.Drawing.Size(23, 22)
        Me.PrcCpy.Text = "Copy"
        '
        'PrcPrt
        '
        Me.PrcPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcPrt.Image = CType(resources.GetObject("PrcPrt.Image"), System.Drawing.Image)
        Me.PrcPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcPrt.Name = "PrcPrt"
        Me.PrcPrt.Size = New System.Drawing.Size(23, 22)
        Me.PrcPrt.Text = "Print"
        '
        'PrcTbl
        '
        Me.PrcTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcTbl.Image = CType(resources.GetObject("PrcTbl.Image"), System.Drawing.Image)
        Me.PrcTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcTbl.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcTbl.Name = "PrcTbl"
        Me.PrcTbl.Size = New System.Drawing.Size(23, 22)
        Me.PrcTbl.Text = "Create AutoCAD Table"
        '
        'PrcExl
        '
        Me.PrcExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcExl.Image = CType(resources.GetObject("PrcExl.Image"), System.Drawing.Image)
        Me.PrcExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcExl.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcExl.Name = "PrcExl"
        Me.PrcExl.Size = New System.Drawing.Size(23, 22)
        Me.PrcExl.Text = "Export to Excel"
        '
        'PrcWrd
        '
        Me.PrcWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcWrd.Image = CType(resources.GetObject("PrcWrd.Image"), System.Drawing.Image)
        Me.PrcWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcWrd.Name = "PrcWrd"
        Me.PrcWrd.Size = New System.Drawing.Size(23, 22)
        Me.PrcWrd.Text = "Send to Word"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.SplCon, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.Size = New System.Drawing.Size(590, 420)
        Me.FrmLyo.TabIndex = 11
        '
        'LayCol
        '
        Me.LayCol.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LayDea})
        Me.LayCol.Name = "StaMnu"
        Me.LayCol.Size = New System.Drawing.Size(125, 26)
        '
        'LayDea
        '
        Me.LayDea.Image = CType(resources.GetObject("LayDea.Image"), System.Drawing.Image)
        Me.LayDea.ImageTransparentColor = System.Drawing.Color.White
        Me.LayDea.Name = "LayDea"
        Me.LayDea.Size = New System.Drawing.Size(124, 22)
        Me.LayDea.Text = "Delete All"
        '
        'LayItm
        '
        Me.LayItm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LayDei})
        Me.LayItm.Name = "StaMnu"
        Me.LayItm.Size = New System.Drawing.Size(108, 26)
        '
        'LayDei
        '
        Me.LayDei.Image = CType(resources.GetObject("LayDei.Image"), System.Drawing.Image)
        Me.LayDei.ImageTransparentColor = System.Drawing.Color.White
        Me.LayDei.Name = "LayDei"
        Me.LayDei.Size = New System.Drawing.Size(107, 22)
        Me.LayDei.Text = "Delete"
        '
        'XrfCol
        '
        Me.XrfCol.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XrfAtt, Me.XrfOvl, Me.XrcOne, Me.XrfBna, Me.XrfDea, Me.XrcTwo, Me.XrfRea, Me.XrfUna, Me.XrcThr, Me.XrfPta})
        Me.XrfCol.Name = "StaMnu"
        Me.XrfCol.Size = New System.Drawing.Size(130, 176)
        '
        'XrfAtt
        '
        Me.XrfAtt.Name = "XrfAtt"
        Me.XrfAtt.Size = New System.Drawing.Size(129, 22)
        Me.XrfAtt.Text = "Attach ..."
        '
        'XrfOvl
        '
        Me.XrfOvl.Name = "XrfOvl"
        Me.XrfOvl.Size = New System.Drawing.Size(129, 22)
        Me.XrfOvl.Text = "Overlay ..."
        '
        'XrcOne
        '
        Me.XrcOne.Name = "XrcOne"
        Me.XrcOne.Size = New System.Drawing.Size(126, 6)
        '
        'XrfBna
        '
        Me.XrfBna.Name = "XrfBna"
        Me.XrfBna.Size = New System.Drawing.Size(129, 22)
        Me.XrfBna.Text = "Bind All"
        '
        'XrfDea
        '
        Me.XrfDea.ImageTransparentColor = System.Drawing.Color.White
        Me.XrfDea.Name = "XrfDea"
        Me.XrfDea.Size = New System.Drawing.Size(129, 22)
        Me.XrfDea.Text = "Detach All"
        '
        'XrcTwo
        '
        Me.XrcTwo.Name = "XrcTwo"
        Me.XrcTwo.Size = New System.Drawing.Size(126, 6)
        '
        'XrfRea
        '
        Me.XrfRea.Name = "XrfRea"
        Me.XrfRea.Size = New System.Drawing.Size(129, 22)
        Me.XrfRea.Text = "Reload All"
        '
        'XrfUna
        '
        Me.XrfUna.Name = "XrfUna"
        Me.XrfUna.Size = New System.Drawing.Size(129, 22)
        Me.XrfUna.Text = "Unload All"
        '
        'XrcThr
        '
        Me.XrcThr.Name = "XrcThr"
        Me.XrcThr.Size = New System.Drawing.Size(126, 6)
        '
        'XrfPta
        '
        Me.XrfPta.Name = "XrfPta"
        Me.XrfPta.Size = New System.Drawing.Size(129, 22)
        Me.XrfPta.Text = "Path Type"
        '
        'XrfItm
        '
        Me.XrfItm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XrfBni, Me.XrfDei, Me.XriOne, Me.XrfRei, Me.XrfUni})
        Me.XrfItm.Name = "StaMnu"
        Me.XrfItm.Size = New System.Drawing.Size(113, 98)
        '
        'XrfBni
        '
        Me.XrfBni.Name = "XrfBni"
        Me.XrfBni.Size = New System.Drawing.Size(112, 22)
        Me.XrfBni.Text = "Bind"
        '
        'XrfDei
        '
        Me.XrfDei.Name = "XrfDei"
        Me.XrfDei.Size = New System.Drawing.Size(112, 22)
        Me.XrfDei.Text = "Detach"
        '
        'XriOne
        '
        Me.XriOne.Name = "XriOne"
        Me.XriOne.Size = New System.Drawing.Size(109, 6)
        '
        'XrfRei
        '
        Me.XrfRei.Name = "XrfRei"
        Me.XrfRei.Size = New System.Drawing.Size(112, 22)
        Me.XrfRei.Text = "Reload"
        '
        'XrfUni
        '
        Me.XrfUni.Name = "XrfUni"
        Me.XrfUni.Size = New System.Drawing.Size(112, 22)
        Me.XrfUni.Text = "Unload"
        '
        'ImgItm
        '
        Me.ImgItm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImgDei, Me.ImgOne, Me.ImgRei, Me.ImgUni})
        Me.ImgItm.Name = "StaMnu"
        Me.ImgItm.Size = New System.Drawing.Size(113, 76)
        '
        'ImgDei
        '
        Me.ImgDei.ImageTransparentColor = System.Drawing.Color.White
        Me.ImgDei.Name = "ImgDei"
        Me.ImgDei.Size = New System.Drawing.Size(112, 22)
        Me.ImgDei.Text = "Detach"
        '
        'ImgOne
        '
        Me.ImgOne.Name = "ImgOne"
        Me.ImgOne.Size = New System.Drawing.Size(109, 6)
        '
        'ImgRei
        '
        Me.ImgRei.Name = "ImgRei"
        Me.ImgRei.Size = New System.Drawing.Size(112, 22)
        Me.ImgRei.Text = "Reload"
        '
        'ImgUni
        '
        Me.ImgUni.Name = "ImgUni"
        Me.ImgUni.Size = New System.Drawing.Size(112, 22)
        Me.ImgUni.Text = "Unload"
        '
        'ImgCol
        '
        Me.ImgCol.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImgDea, Me.IcoOne, Me.ImgRea, Me.ImgUna})
        Me.ImgCol.Name = "StaMnu"
        Me.ImgCol.Size = New System.Drawing.Size(130, 76)
        '
        'ImgDea
        '
        Me.ImgDea.ImageTransparentColor = System.Drawing.Color.White
        Me.ImgDea.Name = "ImgDea"
        Me.ImgDea.Size = New System.Drawing.Size(129, 22)
        Me.ImgDea.Text = "Detach All"
        '
        'IcoOne
        '
        Me.IcoOne.Name = "IcoOne"
        Me.IcoOne.Size = New System.Drawing.Size(126, 6)
        '
        'ImgRea
        '
        Me.ImgRea.Name = "ImgRea"
        Me.ImgRea.Size = New System.Drawing.Size(129, 22)
        Me.ImgRea.Text = "Reload All"
        '
        'ImgUna
        '
        Me.ImgUna.Name = "ImgUna"
        Me.ImgUna.Size = New System.Drawing.Size(129, 22)
        Me.ImgUna.Text = "Unload All"
        '
        'ComCol
        '
        Me.ComCol.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComDea})
        Me.ComCol.Name = "StaMnu"
        Me.ComCol.Size = New System.Drawing.Size(125, 26)
        '
        'ComDea
        '
        Me.ComDea.Image = CType(resources.GetObject("ComDea.Image"), System.Drawing.Image)
        Me.ComDea.ImageTransparentColor = System.Drawing.Color.White
        Me.ComDea.Name = "ComDea"
        Me.ComDea.Size = New System.Drawing.Size(124, 22)
        Me.ComDea.Text = "Delete All"
        '
        'ComItm
        '
        Me.ComItm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComDei, Me.ComCur})
        Me.ComItm.Name = "StaMnu"
        Me.ComItm.Size = New System.Drawing.Size(134, 48)
        '
        'ComDei
        '
        Me.ComDei.Image = CType(resources.GetObject("ComDei.Image"), System.Drawing.Image)
        Me.ComDei.ImageTransparentColor = System.Drawing.Color.White
        Me.ComDei.Name = "ComDei"
        Me.ComDei.Size = New System.Drawing.Size(133, 22)
        Me.ComDei.Text = "Delete"
        '
        'ComCur
        '
        Me.ComCur.Image = CType(resources.GetObject("ComCur.Image"), System.Drawing.Image)
        Me.ComCur.ImageTransparentColor = System.Drawing.Color.White
        Me.ComCur.Name = "ComCur"
        Me.ComCur.Size = New System.Drawing.Size(133, 22)
        Me.ComCur.Text = "Set Current"
        '
        'ObjManager
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(590, 420)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(350, 275)
        Me.Name = "ObjManager"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Object Manager"
        Me.BtnLyo.ResumeLayout(False)
        Me.TreLyo.ResumeLayout(False)
        Me.TreLyo.PerformLayout()
        Me.TrePan.ResumeLayout(False)
        Me.TreBar.ResumeLayout(False)
        Me.TreBar.PerformLayout()
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.ResumeLayout(False)
        Me.PrcLyo.ResumeLayout(False)
        Me.PrcLyo.PerformLayout()
        Me.PrcPan.ResumeLayout(False)
        Me.PrcBar.ResumeLayout(False)
        Me.PrcBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.LayCol.ResumeLayout(False)
        Me.LayItm.ResumeLayout(False)
        Me.XrfCol.ResumeLayout(False)
        Me.XrfItm.ResumeLayout(False)
        Me.ImgItm.ResumeLayout(False)
        Me.ImgCol.ResumeLayout(False)
        Me.ComCol.ResumeLayout(False)
        Me.ComItm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class

Partial Class LayManager
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Drawing")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LayManager))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Cancel = New System.Windows.Forms.Button
        Me.Accept = New System.Windows.Forms.Button
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.SplCon = New System.Windows.Forms.SplitContainer
        Me.TrePan = New System.Windows.Forms.Panel
        Me.TreVue = New System.Windows.Forms.TreeView
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.TreBot = New System.Windows.Forms.TableLayoutPanel
        Me.TreVal = New System.Windows.Forms.Label
        Me.TreLab = New System.Windows.Forms.Label
        Me.TreBar = New System.Windows.Forms.ToolStrip
        Me.StaOpt = New System.Windows.Forms.ToolStripDropDownButton
        Me.AndCol = New System.Windows.Forms.ToolStripMenuItem
        Me.AndFrz = New System.Windows.Forms.ToolStripMenuItem
        Me.AndLtp = New System.Windows.Forms.ToolStripMenuItem
        Me.AndLwt = New System.Windows.Forms.ToolStripMenuItem
        Me.AndLok = New System.Windows.Forms.ToolStripMenuItem
        Me.AndOff = New System.Windows.Forms.ToolStripMenuItem
        Me.AndPlt = New System.Windows.Forms.ToolStripMenuItem
        Me.AndPst = New System.Windows.Forms.ToolStripMenuItem
        Me.AndTrn = New System.Windows.Forms.ToolStripMenuItem
        Me.AndNvf = New System.Windows.Forms.ToolStripMenuItem
        Me.StaClk = New System.Windows.Forms.ToolStripButton
        Me.ResOff = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.FltClk = New System.Windows.Forms.ToolStripButton
        Me.PrcGrd = New System.Windows.Forms.DataGridView
        Me.LaySta = New System.Windows.Forms.DataGridViewImageColumn
        Me.LayNam = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LayOff = New System.Windows.Forms.DataGridViewImageColumn
        Me.LayFrz = New System.Windows.Forms.DataGridViewImageColumn
        Me.LayLok = New System.Windows.Forms.DataGridViewImageColumn
        Me.LaySwt = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LayCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LayLtp = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LayLwt = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LayTrn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LayPst = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LayPlt = New System.Windows.Forms.DataGridViewImageColumn
        Me.LayNvf = New System.Windows.Forms.DataGridViewImageColumn
        Me.LayDes = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LayBar = New System.Windows.Forms.ToolStrip
        Me.LftPan = New System.Windows.Forms.ToolStripButton
        Me.LayOne = New System.Windows.Forms.ToolStripSeparator
        Me.TbrNew = New System.Windows.Forms.ToolStripButton
        Me.TbrDel = New System.Windows.Forms.ToolStripButton
        Me.TbrCur = New System.Windows.Forms.ToolStripButton
        Me.LayTwo = New System.Windows.Forms.ToolStripSeparator
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton
        Me.TbrPst = New System.Windows.Forms.ToolStripButton
        Me.LayThr = New System.Windows.Forms.ToolStripSeparator
        Me.TbrRep = New System.Windows.Forms.ToolStripButton
        Me.LayFou = New System.Windows.Forms.ToolStripSeparator
        Me.OrdTog = New System.Windows.Forms.ToolStripButton
        Me.OrdMtp = New System.Windows.Forms.ToolStripButton
        Me.OrdMup = New System.Windows.Forms.ToolStripButton
        Me.OrdMdn = New System.Windows.Forms.ToolStripButton
        Me.OrdMbt = New System.Windows.Forms.ToolStripButton
        Me.LayFiv = New System.Windows.Forms.ToolStripSeparator
        Me.TbrPrv = New System.Windows.Forms.ToolStripButton
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton
        Me.LaySix = New System.Windows.Forms.ToolStripSeparator
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton
        Me.TbrExl = New System.Windows.Forms.ToolStripButton
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton
        Me.LaySev = New System.Windows.Forms.ToolStripSeparator
        Me.TbrClk = New System.Windows.Forms.ToolStripButton
        Me.LayBot = New System.Windows.Forms.TableLayoutPanel
        Me.FltLab = New System.Windows.Forms.Label
        Me.NamFlt = New System.Windows.Forms.TextBox
        Me.RgtLbl = New System.Windows.Forms.Label
        Me.CurLay = New System.Windows.Forms.Label
        Me.LayMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SelFly = New System.Windows.Forms.ToolStripMenuItem
        Me.SelAll = New System.Windows.Forms.ToolStripMenuItem
        Me.SelNon = New System.Windows.Forms.ToolStripMenuItem
        Me.SelOne = New System.Windows.Forms.ToolStripSeparator
        Me.SelVis = New System.Windows.Forms.ToolStripMenuItem
        Me.SelInv = New System.Windows.Forms.ToolStripMenuItem
        Me.SelTwo = New System.Windows.Forms.ToolStripSeparator
        Me.SelDwg = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuOne = New System.Windows.Forms.ToolStripSeparator
        Me.SetFly = New System.Windows.Forms.ToolStripMenuItem
        Me.OffFly = New System.Windows.Forms.ToolStripMenuItem
        Me.OffFal = New System.Windows.Forms.ToolStripMenuItem
        Me.OffTru = New System.Windows.Forms.ToolStripMenuItem
        Me.FrzFly = New System.Windows.Forms.ToolStripMenuItem
        Me.FrzTru = New System.Windows.Forms.ToolStripMenuItem
        Me.FrzFal = New System.Windows.Forms.ToolStripMenuItem
        Me.LokFly = New System.Windows.Forms.ToolStripMenuItem
        Me.LokTru = New System.Windows.Forms.ToolStripMenuItem
        Me.LokFal = New System.Windows.Forms.ToolStripMenuItem
        Me.SetCol = New System.Windows.Forms.ToolStripMenuItem
        Me.SetLtp = New System.Windows.Forms.ToolStripMenuItem
        Me.SetLwt = New System.Windows.Forms.ToolStripMenuItem
        Me.SetPst = New System.Windows.Forms.ToolStripMenuItem
        Me.PltFly = New System.Windows.Forms.ToolStripMenuItem
        Me.PltTru = New System.Windows.Forms.ToolStripMenuItem
        Me.PltFal = New System.Windows.Forms.ToolStripMenuItem
        Me.NvfFly = New System.Windows.Forms.ToolStripMenuItem
        Me.NvfTru = New System.Windows.Forms.ToolStripMenuItem
        Me.NvfFal = New System.Windows.Forms.ToolStripMenuItem
        Me.SetDes = New System.Windows.Forms.ToolStripMenuItem
        Me.InvFly = New System.Windows.Forms.ToolStripMenuItem
        Me.InvOff = New System.Windows.Forms.ToolStripMenuItem
        Me.InvFrz = New System.Windows.Forms.ToolStripMenuItem
        Me.InvLok = New System.Windows.Forms.ToolStripMenuItem
        Me.InvPlt = New System.Windows.Forms.ToolStripMenuItem
        Me.InvNvf = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuTwo = New System.Windows.Forms.ToolStripSeparator
        Me.NamFly = New System.Windows.Forms.ToolStripMenuItem
        Me.CasFly = New System.Windows.Forms.ToolStripMenuItem
        Me.CasUpp = New System.Windows.Forms.ToolStripMenuItem
        Me.CasLow = New System.Windows.Forms.ToolStripMenuItem
        Me.CasSen = New System.Windows.Forms.ToolStripMenuItem
        Me.CasTit = New System.Windows.Forms.ToolStripMenuItem
        Me.NamRep = New System.Windows.Forms.ToolStripMenuItem
        Me.PreSuf = New System.Windows.Forms.ToolStripMenuItem
        Me.ColFly = New System.Windows.Forms.ToolStripMenuItem
        Me.ColAci = New System.Windows.Forms.ToolStripMenuItem
        Me.ColRgb = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuThr = New System.Windows.Forms.ToolStripSeparator
        Me.OthFly = New System.Windows.Forms.ToolStripMenuItem
        Me.ExtVue = New System.Windows.Forms.ToolStripMenuItem
        Me.FrzOff = New System.Windows.Forms.ToolStripMenuItem
        Me.MrgLay = New System.Windows.Forms.ToolStripMenuItem
        Me.WblLay = New System.Windows.Forms.ToolStripMenuItem
        Me.OthOne = New System.Windows.Forms.ToolStripSeparator
        Me.PurLmn = New System.Windows.Forms.ToolStripMenuItem
        Me.ColMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ColSta = New System.Windows.Forms.ToolStripMenuItem
        Me.ColOff = New System.Windows.Forms.ToolStripMenuItem
        Me.ColFrz = New System.Windows.Forms.ToolStripMenuItem
        Me.ColLok = New System.Windows.Forms.ToolStripMenuItem
        Me.ColSwt = New System.Windows.Forms.ToolStripMenuItem
        Me.ColCol = New System.Windows.Forms.ToolStripMenuItem
        Me.ColLtp = New System.Windows.Forms.ToolStripMenuItem
        Me.ColLwt = New System.Windows.Forms.ToolStripMenuItem
        Me.ColTrn = New System.Windows.Forms.ToolStripMenuItem
        Me.ColPst = New System.Windows.Forms.ToolStripMenuItem
        Me.ColPlt = New System.Windows.Forms.ToolStripMenuItem
        Me.ColNvf = New System.Windows.Forms.ToolStripMenuItem
        Me.ColDes = New System.Windows.Forms.ToolStripMenuItem
        Me.StaItm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.StaRes = New System.Windows.Forms.ToolStripMenuItem
        Me.StaTwo = New System.Windows.Forms.ToolStripSeparator
        Me.StaDes = New System.Windows.Forms.ToolStripMenuItem
        Me.StaRen = New System.Windows.Forms.ToolStripMenuItem
        Me.StaThr = New System.Windows.Forms.ToolStripSeparator
        Me.StaDei = New System.Windows.Forms.ToolStripMenuItem
        Me.StaExi = New System.Windows.Forms.ToolStripMenuItem
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.StaCol = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.StaNew = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.StaDea = New System.Windows.Forms.ToolStripMenuItem
        Me.StaExa = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.StaImp = New System.Windows.Forms.ToolStripMenuItem
        Me.FltCol = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.FltDea = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.FltImp = New System.Windows.Forms.ToolStripMenuItem
        Me.FltExp = New System.Windows.Forms.ToolStripMenuItem
        Me.FltItm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.FltRes = New System.Windows.Forms.ToolStripMenuItem
        Me.FltOne = New System.Windows.Forms.ToolStripSeparator
        Me.FltDei = New System.Windows.Forms.ToolStripMenuItem
        Me.FltRen = New System.Windows.Forms.ToolStripMenuItem
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.TrePan.SuspendLayout()
        Me.TreBot.SuspendLayout()
        Me.TreBar.SuspendLayout()
        Me.LayBar.SuspendLayout()
        Me.LayBot.SuspendLayout()
        Me.LayMnu.SuspendLayout()
        Me.ColMnu.SuspendLayout()
        Me.StaItm.SuspendLayout()
        Me.StaCol.SuspendLayout()
        Me.FltCol.SuspendLayout()
        Me.FltItm.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(83, 2)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(74, 27)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 2)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(74, 27)
        Me.Accept.TabIndex = 3
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(273, 435)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(240, 31)
        Me.BtnLyo.TabIndex = 33
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(163, 2)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(74, 27)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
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
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(787, 470)
        Me.FrmLyo.TabIndex = 34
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
        Me.SplCon.Panel1.Controls.Add(Me.TrePan)
        Me.SplCon.Panel1.Controls.Add(Me.TreBot)
        Me.SplCon.Panel1.Controls.Add(Me.TreBar)
        Me.SplCon.Panel1MinSize = 125
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.PrcGrd)
        Me.SplCon.Panel2.Controls.Add(Me.LayBar)
        Me.SplCon.Panel2.Controls.Add(Me.LayBot)
        Me.SplCon.Size = New System.Drawing.Size(781, 426)
        Me.SplCon.SplitterDistance = 125
        Me.SplCon.TabIndex = 99
        Me.SplCon.TabStop = False
        '
        'TrePan
        '
        Me.TrePan.BackColor = System.Drawing.SystemColors.Window
        Me.TrePan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TrePan.Controls.Add(Me.TreVue)
        Me.TrePan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrePan.Location = New System.Drawing.Point(0, 28)
        Me.TrePan.Name = "TrePan"
        Me.TrePan.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.TrePan.Size = New System.Drawing.Size(125, 376)
        Me.TrePan.TabIndex = 101
        '
        'TreVue
        '
        Me.TreVue.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreVue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreVue.ImageIndex = 0
        Me.TreVue.ImageList = Me.ImgLst
        Me.TreVue.Location = New System.Drawing.Point(0, 3)
        Me.TreVue.Name = "TreVue"
        TreeNode1.ImageKey = "TopNod"
        TreeNode1.Name = "TopNod"
        TreeNode1.SelectedImageKey = "TopNod"
        TreeNode1.Text = "Drawing"
        Me.TreVue.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.TreVue.SelectedImageIndex = 0
        Me.TreVue.ShowNodeToolTips = True
        Me.TreVue.ShowRootLines = False
        Me.TreVue.Size = New System.Drawing.Size(121, 369)
        Me.TreVue.TabIndex = 100
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.White
        Me.ImgLst.Images.SetKeyName(0, "TopNod")
        Me.ImgLst.Images.SetKeyName(1, "StaCol")
        Me.ImgLst.Images.SetKeyName(2, "StaItm")
        Me.ImgLst.Images.SetKeyName(3, "FltCol")
        Me.ImgLst.Images.SetKeyName(4, "FltGrp")
        Me.ImgLst.Images.SetKeyName(5, "FltPrp")
        '
        'TreBot
        '
        Me.TreBot.AutoSize = True
        Me.TreBot.ColumnCount = 2
        Me.TreBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TreBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TreBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TreBot.Controls.Add(Me.TreVal, 0, 0)
        Me.TreBot.Controls.Add(Me.TreLab, 0, 0)
        Me.TreBot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TreBot.Location = New System.Drawing.Point(0, 404)
        Me.TreBot.Margin = New System.Windows.Forms.Padding(0)
        Me.TreBot.Name = "TreBot"
        Me.TreBot.RowCount = 1
        Me.TreBot.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TreBot.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TreBot.Size = New System.Drawing.Size(125, 22)
        Me.TreBot.TabIndex = 103
        '
        'TreVal
        '
        Me.TreVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TreVal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreVal.Location = New System.Drawing.Point(43, 2)
        Me.TreVal.Margin = New System.Windows.Forms.Padding(0, 2, 3, 0)
        Me.TreVal.Name = "TreVal"
        Me.TreVal.Size = New System.Drawing.Size(79, 20)
        Me.TreVal.TabIndex = 105
        Me.TreVal.Text = "..."
        Me.TreVal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TreLab
        '
        Me.TreLab.AutoSize = True
        Me.TreLab.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TreLab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreLab.Location = New System.Drawing.Point(0, 2)
        Me.TreLab.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.TreLab.Name = "TreLab"
        Me.TreLab.Size = New System.Drawing.Size(43, 20)
        Me.TreLab.TabIndex = 101
        Me.TreLab.Text = "Object:"
        Me.TreLab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TreBar
        '
        Me.TreBar.AutoSize = False
        Me.TreBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TreBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaOpt, Me.StaClk, Me.ResOff, Me.ToolStripSeparator2, Me.FltClk})
        Me.TreBar.Location = New System.Drawing.Point(0, 0)
        Me.TreBar.Name = "TreBar"
        Me.TreBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TreBar.Size = New System.Drawing.Size(125, 28)
        Me.TreBar.TabIndex = 99
        '
        'StaOpt
        '
        Me.StaOpt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaOpt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AndCol, Me.AndFrz, Me.AndLtp, Me.AndLwt, Me.AndLok, Me.AndOff, Me.AndPlt, Me.AndPst, Me.AndTrn, Me.AndNvf})
        Me.StaOpt.Image = CType(resources.GetObject("StaOpt.Image"), System.Drawing.Image)
        Me.StaOpt.ImageTransparentColor = System.Drawing.Color.White
        Me.StaOpt.Name = "StaOpt"
        Me.StaOpt.Size = New System.Drawing.Size(29, 25)
        Me.StaOpt.Text = "State Restore Options"
        '
        'AndCol
        '
        Me.AndCol.CheckOnClick = True
        Me.AndCol.Name = "AndCol"
        Me.AndCol.Size = New System.Drawing.Size(145, 22)
        Me.AndCol.Text = "Color"
        '
        'AndFrz
        '
        Me.AndFrz.CheckOnClick = True
        Me.AndFrz.Name = "AndFrz"
        Me.AndFrz.Size = New System.Drawing.Size(145, 22)
        Me.AndFrz.Text = "Freeze"
        '
        'AndLtp
        '
        Me.AndLtp.CheckOnClick = True
        Me.AndLtp.Name = "AndLtp"
        Me.AndLtp.Size = New System.Drawing.Size(145, 22)
        Me.AndLtp.Text = "Linetype"
        '
        'AndLwt
        '
        Me.AndLwt.CheckOnClick = True
        Me.AndLwt.Name = "AndLwt"
        Me.AndLwt.Size = New System.Drawing.Size(145, 22)
        Me.AndLwt.Text = "Lineweight"
        '
        'AndLok
        '
        Me.AndLok.CheckOnClick = True
        Me.AndLok.Name = "AndLok"
        Me.AndLok.Size = New System.Drawing.Size(145, 22)
        Me.AndLok.Text = "Lock"
        '
        'AndOff
        '
        Me.AndOff.CheckOnClick = True
        Me.AndOff.Name = "AndOff"
        Me.AndOff.Size = New System.Drawing.Size(145, 22)
        Me.AndOff.Text = "Off"
        '
        'AndPlt
        '
        Me.AndPlt.CheckOnClick = True
        Me.AndPlt.Name = "AndPlt"
        Me.AndPlt.Size = New System.Drawing.Size(145, 22)
        Me.AndPlt.Text = "Plot"
        '
        'AndPst
        '
        Me.AndPst.CheckOnClick = True
        Me.AndPst.Name = "AndPst"
        Me.AndPst.Size = New System.Drawing.Size(145, 22)
        Me.AndPst.Text = "PlotStyle"
        '
        'AndTrn
        '
        Me.AndTrn.CheckOnClick = True
        Me.AndTrn.Name = "AndTrn"
        Me.AndTrn.Size = New System.Drawing.Size(145, 22)
        Me.AndTrn.Text = "Transparency"
        '
        'AndNvf
        '
        Me.AndNvf.CheckOnClick = True
        Me.AndNvf.Name = "AndNvf"
        Me.AndNvf.Size = New System.Drawing.Size(145, 22)
        Me.AndNvf.Text = "Viewport"
        '
        'StaClk
        '
        Me.StaClk.Checked = True
        Me.StaClk.CheckOnClick = True
        Me.StaClk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.StaClk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaClk.Image = CType(resources.GetObject("StaClk.Image"), System.Drawing.Image)
        Me.StaClk.ImageTransparentColor = System.Drawing.Color.White
        Me.StaClk.Name = "StaClk"
        Me.StaClk.Size = New System.Drawing.Size(23, 25)
        Me.StaClk.Text = "Restore states on clicking name"
        '
        'ResOff
        '
        Me.ResOff.Checked = True
        Me.ResOff.CheckOnClick = True
        Me.ResOff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ResOff.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ResOff.Image = CType(resources.GetObject("ResOff.Image"), System.Drawing.Image)
        Me.ResOff.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ResOff.ImageTransparentColor = System.Drawing.Color.White
        Me.ResOff.Name = "ResOff"
        Me.ResOff.Size = New System.Drawing.Size(23, 25)
        Me.ResOff.Text = "Turn off layers not found when restoring layer state"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 28)
        '
        'FltClk
        '
        Me.FltClk.Checked = True
        Me.FltClk.CheckOnClick = True
        Me.FltClk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FltClk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FltClk.Image = CType(resources.GetObject("FltClk.Image"), System.Drawing.Image)
        Me.FltClk.ImageTransparentColor = System.Drawing.Color.White
        Me.FltClk.Name = "FltClk"
        Me.FltClk.Size = New System.Drawing.Size(23, 25)
        Me.FltClk.Text = "Restore filters on clicking name"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowDrop = True
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToOrderColumns = True
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LaySta, Me.LayNam, Me.LayOff, Me.LayFrz, Me.LayLok, Me.LaySwt, Me.LayCol, Me.LayLtp, Me.LayLwt, Me.LayTrn, Me.LayPst, Me.LayPlt, Me.LayNvf, Me.LayDes})
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(0, 28)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowHeadersWidth = 24
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(652, 376)
        Me.PrcGrd.TabIndex = 3
        '
        'LaySta
        '
        Me.LaySta.HeaderText = "Status"
        Me.LaySta.Name = "LaySta"
        Me.LaySta.ToolTipText = "Indicates if a layer contains objects"
        Me.LaySta.Visible = False
        '
        'LayNam
        '
        Me.LayNam.HeaderText = "Name"
        Me.LayNam.Name = "LayNam"
        Me.LayNam.ToolTipText = "The unique name for the layer"
        '
        'LayOff
        '
        Me.LayOff.HeaderText = "Off"
        Me.LayOff.Name = "LayOff"
        Me.LayOff.ToolTipText = "Indicates if the layer is off/on"
        '
        'LayFrz
        '
        Me.LayFrz.HeaderText = "Freeze"
        Me.LayFrz.Name = "LayFrz"
        Me.LayFrz.ToolTipText = "Indicates if the layer is frozen/thawed"
        '
        'LayLok
        '
        Me.LayLok.HeaderText = "Lock"
        Me.LayLok.Name = "LayLok"
        Me.LayLok.ToolTipText = "Indicates if the layer is locked"
        '
        'LaySwt
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.LaySwt.DefaultCellStyle = DataGridViewCellStyle1
        Me.LaySwt.HeaderText = ""
        Me.LaySwt.Name = "LaySwt"
        Me.LaySwt.ReadOnly = True
        Me.LaySwt.ToolTipText = "Swatch showing the color of the layer"
        Me.LaySwt.Width = 20
        '
        'LayCol
        '
        Me.LayCol.HeaderText = "Color"
        Me.LayCol.Name = "LayCol"
        Me.LayCol.ReadOnly = True
        Me.LayCol.ToolTipText = "Color name, ACI index or RGB values"
        '
        'LayLtp
        '
        Me.LayLtp.HeaderText = "Linetype"
        Me.LayLtp.Name = "LayLtp"
        Me.LayLtp.ToolTipText = "Linetype assigned to the layer"
        '
        'LayLwt
        '
        Me.LayLwt.HeaderText = "Lineweight"
        Me.LayLwt.Name = "LayLwt"
        Me.LayLwt.ToolTipText = "Lineweight assigned to the layer"
        '
        'LayTrn
        '
        Me.LayTrn.HeaderText = "Trans"
        Me.LayTrn.Name = "LayTrn"
        Me.LayTrn.ToolTipText = "Indicates the transparency value (lower number is more saturation)"
        '
        'LayPst
        '
        Me.LayPst.HeaderText = "PlotStyle"
        Me.LayPst.Name = "LayPst"
        Me.LayPst.ReadOnly = True
        Me.LayPst.ToolTipText = "Plotstyle assigned to the layer"
        '
        'LayPlt
        '
        Me.LayPlt.HeaderText = "Plot"
        Me.LayPlt.Name = "LayPlt"
        Me.LayPlt.ToolTipText = "Indicates whether the layer will be plotted"
        '
        'LayNvf
        '
        Me.LayNvf.HeaderText = "Viewport"
        Me.LayNvf.Name = "LayNvf"
        Me.LayNvf.ToolTipText = "Indicates whether the layer will be frozen in newly created viewports"
        '
        'LayDes
        '
        Me.LayDes.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.LayDes.HeaderText = "Description"
        Me.LayDes.Name = "LayDes"
        Me.LayDes.ToolTipText = "The detailed description of the layer"
        '
        'LayBar
        '
        Me.LayBar.AutoSize = False
        Me.LayBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.LayBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LftPan, Me.LayOne, Me.TbrNew, Me.TbrDel, Me.TbrCur, Me.LayTwo, Me.TbrCpy, Me.TbrPst, Me.LayThr, Me.TbrRep, Me.LayFou, Me.OrdTog, Me.OrdMtp, Me.OrdMup, Me.OrdMdn, Me.OrdMbt, Me.LayFiv, Me.TbrPrv, Me.TbrPrt, Me.LaySix, Me.TbrTbl, Me.TbrExl, Me.TbrWrd, Me.LaySev, Me.TbrClk})
        Me.LayBar.Location = New System.Drawing.Point(0, 0)
        Me.LayBar.Name = "LayBar"
        Me.LayBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.LayBar.Size = New System.Drawing.Size(652, 28)
        Me.LayBar.TabIndex = 99
        '
        'LftPan
        '
        Me.LftPan.Checked = True
        Me.LftPan.CheckOnClick = True
        Me.LftPan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LftPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LftPan.Image = CType(resources.GetObject("LftPan.Image"), System.Drawing.Image)
        Me.LftPan.ImageTransparentColor = System.Drawing.Color.White
        Me.LftPan.Name = "LftPan"
        Me.LftPan.Size = New System.Drawing.Size(23, 25)
        Me.LftPan.Text = "Show Control Panel"
        '
        'LayOne
        '
        Me.LayOne.Name = "LayOne"
        Me.LayOne.Size = New System.Drawing.Size(6, 28)
        '
        'TbrNew
        '
        Me.TbrNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNew.Image = CType(resources.GetObject("TbrNew.Image"), System.Drawing.Image)
        Me.TbrNew.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrNew.Name = "TbrNew"
        Me.TbrNew.Size = New System.Drawing.Size(23, 25)
        Me.TbrNew.Text = "Create New Layer"
        '
        'TbrDel
        '
        Me.TbrDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrDel.Image = CType(resources.GetObject("TbrDel.Image"), System.Drawing.Image)
        Me.TbrDel.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrDel.Name = "TbrDel"
        Me.TbrDel.Size = New System.Drawing.Size(23, 25)
        Me.TbrDel.Text = "Delete Selected Layers"
        '
        'TbrCur
        '
        Me.TbrCur.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCur.Image = CType(resources.GetObject("TbrCur.Image"), System.Drawing.Image)
        Me.TbrCur.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrCur.Name = "TbrCur"
        Me.TbrCur.Size = New System.Drawing.Size(23, 25)
        Me.TbrCur.Text = "Set Current"
        '
        'LayTwo
        '
        Me.LayTwo.Name = "LayTwo"
        Me.LayTwo.Size = New System.Drawing.Size(6, 28)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = CType(resources.GetObject("TbrCpy.Image"), System.Drawing.Image)
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 25)
        Me.TbrCpy.Text = "Copy Layers"
        '
        'TbrPst
        '
        Me.TbrPst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPst.Image = CType(resources.GetObject("TbrPst.Image"), System.Drawing.Image)
        Me.TbrPst.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPst.Name = "TbrPst"
        Me.TbrPst.Size = New System.Drawing.Size(23, 25)
        Me.TbrPst.Text = "Paste Layers"
        '
        'LayThr
        '
        Me.LayThr.Name = "LayThr"
        Me.LayThr.Size = New System.Drawing.Size(6, 28)
        '
        'TbrRep
        '
        Me.TbrRep.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrRep.Image = CType(resources.GetObject("TbrRep.Image"), System.Drawing.Image)
        Me.TbrRep.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrRep.Name = "TbrRep"
        Me.TbrRep.Size = New System.Drawing.Size(23, 25)
        Me.TbrRep.Text = "Find/Replace"
        '
        'LayFou
        '
        Me.LayFou.Name = "LayFou"
        Me.LayFou.Size = New System.Drawing.Size(6, 28)
        '
        'OrdTog
        '
        Me.OrdTog.CheckOnClick = True
        Me.OrdTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdTog.Image = CType(resources.GetObject("OrdTog.Image"), System.Drawing.Image)
        Me.OrdTog.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdTog.Name = "OrdTog"
        Me.OrdTog.Size = New System.Drawing.Size(23, 25)
        Me.OrdTog.Text = "DrawOrder"
        '
        'OrdMtp
        '
        Me.OrdMtp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdMtp.Image = CType(resources.GetObject("OrdMtp.Image"), System.Drawing.Image)
        Me.OrdMtp.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdMtp.Name = "OrdMtp"
        Me.OrdMtp.Size = New System.Drawing.Size(23, 25)
        Me.OrdMtp.Text = "Move To Top"
        '
        'OrdMup
        '
        Me.OrdMup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdMup.Image = CType(resources.GetObject("OrdMup.Image"), System.Drawing.Image)
        Me.OrdMup.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdMup.Name = "OrdMup"
        Me.OrdMup.Size = New System.Drawing.Size(23, 25)
        Me.OrdMup.Text = "Move Up"
        '
        'OrdMdn
        '
        Me.OrdMdn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdMdn.Image = CType(resources.GetObject("OrdMdn.Image"), System.Drawing.Image)
        Me.OrdMdn.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdMdn.Name = "OrdMdn"
        Me.OrdMdn.Size = New System.Drawing.Size(23, 25)
        Me.OrdMdn.Text = "Move Down"
        '
        'OrdMbt
        '
        Me.OrdMbt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdMbt.Image = CType(resources.GetObject("OrdMbt.Image"), System.Drawing.Image)
        Me.OrdMbt.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdMbt.Name = "OrdMbt"
        Me.OrdMbt.Size = New System.Drawing.Size(23, 25)
        Me.OrdMbt.Text = "Move to bottom"
        '
        'LayFiv
        '
        Me.LayFiv.Name = "LayFiv"
        Me.LayFiv.Size = New System.Drawing.Size(6, 28)
        '
        'TbrPrv
        '
        Me.TbrPrv.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrv.Image = CType(resources.GetObject("TbrPrv.Image"), System.Drawing.Image)
        Me.TbrPrv.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPrv.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPrv.Name = "TbrPrv"
        Me.TbrPrv.Size = New System.Drawing.Size(23, 25)
        Me.TbrPrv.Text = "Preview"
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = CType(resources.GetObject("TbrPrt.Image"), System.Drawing.Image)
        Me.TbrPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 25)
        Me.TbrPrt.Text = "Print"
        '
        'LaySix
        '
        Me.LaySix.Name = "LaySix"
        Me.LaySix.Size = New System.Drawing.Size(6, 28)
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = CType(resources.GetObject("TbrTbl.Image"), System.Drawing.Image)
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 25)
        Me.TbrTbl.Text = "Create Table"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
        Me.TbrExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 25)
        Me.TbrExl.Text = "Export To Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), System.Drawing.Image)
        Me.TbrWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 25)
        Me.TbrWrd.Text = "Export to Word"
        '
        'LaySev
        '
        Me.LaySev.Name = "LaySev"
        Me.LaySev.Size = New System.Drawing.Size(6, 28)
        '
        'TbrClk
        '
        Me.TbrClk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrClk.Image = CType(resources.GetObject("TbrClk.Image"), System.Drawing.Image)
        Me.TbrClk.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrClk.Name = "TbrClk"
        Me.TbrClk.Size = New System.Drawing.Size(23, 25)
        Me.TbrClk.Text = "Mouse Right+Click Information"
        '
        'LayBot
        '
        Me.LayBot.AutoSize = True
        Me.LayBot.ColumnCount = 4
        Me.LayBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LayBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.LayBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LayBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LayBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LayBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LayBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LayBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LayBot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LayBot.Controls.Add(Me.FltLab, 0, 0)
        Me.LayBot.Controls.Add(Me.NamFlt, 1, 0)
        Me.LayBot.Controls.Add(Me.RgtLbl, 2, 0)
        Me.LayBot.Controls.Add(Me.CurLay, 3, 0)
        Me.LayBot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LayBot.Location = New System.Drawing.Point(0, 404)
        Me.LayBot.Margin = New System.Windows.Forms.Padding(0)
        Me.LayBot.Name = "LayBot"
        Me.LayBot.RowCount = 1
        Me.LayBot.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayBot.Size = New System.Drawing.Size(652, 22)
        Me.LayBot.TabIndex = 101
        '
        'FltLab
        '
        Me.FltLab.AutoSize = True
        Me.FltLab.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FltLab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FltLab.Location = New System.Drawing.Point(0, 2)
        Me.FltLab.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.FltLab.Name = "FltLab"
        Me.FltLab.Size = New System.Drawing.Size(34, 20)
        Me.FltLab.TabIndex = 99
        Me.FltLab.Text = "Filter:"
        Me.FltLab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NamFlt
        '
        Me.NamFlt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NamFlt.Location = New System.Drawing.Point(34, 2)
        Me.NamFlt.Margin = New System.Windows.Forms.Padding(0, 2, 3, 0)
        Me.NamFlt.Name = "NamFlt"
        Me.NamFlt.Size = New System.Drawing.Size(77, 20)
        Me.NamFlt.TabIndex = 99
        Me.NamFlt.TabStop = False
        '
        'RgtLbl
        '
        Me.RgtLbl.AutoSize = True
        Me.RgtLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RgtLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgtLbl.Location = New System.Drawing.Point(117, 2)
        Me.RgtLbl.Margin = New System.Windows.Forms.Padding(3, 2, 0, 0)
        Me.RgtLbl.Name = "RgtLbl"
        Me.RgtLbl.Size = New System.Drawing.Size(46, 20)
        Me.RgtLbl.TabIndex = 103
        Me.RgtLbl.Text = "Current:"
        Me.RgtLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CurLay
        '
        Me.CurLay.AutoSize = True
        Me.CurLay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CurLay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CurLay.Location = New System.Drawing.Point(163, 2)
        Me.CurLay.Margin = New System.Windows.Forms.Padding(0, 2, 3, 0)
        Me.CurLay.Name = "CurLay"
        Me.CurLay.Size = New System.Drawing.Size(486, 20)
        Me.CurLay.TabIndex = 104
        Me.CurLay.Text = "..."
        Me.CurLay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LayMnu
        '
        Me.LayMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelFly, Me.MnuOne, Me.SetFly, Me.InvFly, Me.MnuTwo, Me.NamFly, Me.ColFly, Me.MnuThr, Me.OthFly})
        Me.LayMnu.Name = "LayMnu"
        Me.LayMnu.Size = New System.Drawing.Size(107, 154)
        '
        'SelFly
        '
        Me.SelFly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelAll, Me.SelNon, Me.SelOne, Me.SelVis, Me.SelInv, Me.SelTwo, Me.SelDwg})
        Me.SelFly.Name = "SelFly"
        Me.SelFly.Size = New System.Drawing.Size(106, 22)
        Me.SelFly.Text = "Select"
        '
        'SelAll
        '
        Me.SelAll.Name = "SelAll"
        Me.SelAll.Size = New System.Drawing.Size(131, 22)
        Me.SelAll.Text = "All"
        '
        'SelNon
        '
        Me.SelNon.Name = "SelNon"
        Me.SelNon.Size = New System.Drawing.Size(131, 22)
        Me.SelNon.Text = "None"
        '
        'SelOne
        '
        Me.SelOne.Name = "SelOne"
        Me.SelOne.Size = New System.Drawing.Size(128, 6)
        '
        'SelVis
        '
        Me.SelVis.Name = "SelVis"
        Me.SelVis.Size = New System.Drawing.Size(131, 22)
        Me.SelVis.Text = "Visible"
        '
        'SelInv
        '
        Me.SelInv.Name = "SelInv"
        Me.SelInv.Size = New System.Drawing.Size(131, 22)
        Me.SelInv.Text = "Invisible"
        '
        'SelTwo
        '
        Me.SelTwo.Name = "SelTwo"
        Me.SelTwo.Size = New System.Drawing.Size(128, 6)
        '
        'SelDwg
        '
        Me.SelDwg.Name = "SelDwg"
        Me.SelDwg.Size = New System.Drawing.Size(131, 22)
        Me.SelDwg.Text = "In Drawing"
        '
        'MnuOne
        '
        Me.MnuOne.Name = "MnuOne"
        Me.MnuOne.Size = New System.Drawing.Size(103, 6)
        '
        'SetFly
        '
        Me.SetFly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OffFly, Me.FrzFly, Me.LokFly, Me.SetCol, Me.SetLtp, Me.SetLwt, Me.SetPst, Me.PltFly, Me.NvfFly, Me.SetDes})
        Me.SetFly.Name = "SetFly"
        Me.SetFly.Size = New System.Drawing.Size(106, 22)
        Me.SetFly.Text = "Set"
        '
        'OffFly
        '
        Me.OffFly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OffFal, Me.OffTru})
        Me.OffFly.Name = "OffFly"
        Me.OffFly.Size = New System.Drawing.Size(146, 22)
        Me.OffFly.Text = "On"
        '
        'OffFal
        '
        Me.OffFal.Name = "OffFal"
        Me.OffFal.Size = New System.Drawing.Size(100, 22)
        Me.OffFal.Text = "True"
        '
        'OffTru
        '
        Me.OffTru.Name = "OffTru"
        Me.OffTru.Size = New System.Drawing.Size(100, 22)
        Me.OffTru.Text = "False"
        '
        'FrzFly
        '
        Me.FrzFly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FrzTru, Me.FrzFal})
        Me.FrzFly.Name = "FrzFly"
        Me.FrzFly.Size = New System.Drawing.Size(146, 22)
        Me.FrzFly.Text = "Freeze"
        '
        'FrzTru
        '
        Me.FrzTru.Name = "FrzTru"
        Me.FrzTru.Size = New System.Drawing.Size(100, 22)
        Me.FrzTru.Text = "True"
        '
        'FrzFal
        '
        Me.FrzFal.Name = "FrzFal"
        Me.FrzFal.Size = New System.Drawing.Size(100, 22)
        Me.FrzFal.Text = "False"
        '
        'LokFly
        '
        Me.LokFly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LokTru, Me.LokFal})
        Me.LokFly.Name = "LokFly"
        Me.LokFly.Size = New System.Drawing.Size(146, 22)
        Me.LokFly.Text = "Lock"
        '
        'LokTru
        '
        Me.LokTru.Name = "LokTru"
        Me.LokTru.Size = New System.Drawing.Size(100, 22)
        Me.LokTru.Text = "True"
        '
        'LokFal
        '
        Me.LokFal.Name = "LokFal"
        Me.LokFal.Size = New System.Drawing.Size(100, 22)
        Me.LokFal.Text = "False"
        '
        'SetCol
        '
        Me.SetCol.Name = "SetCol"
        Me.SetCol.Size = New System.Drawing.Size(146, 22)
        Me.SetCol.Text = "Color ..."
        '
        'SetLtp
        '
        Me.SetLtp.Name = "SetLtp"
        Me.SetLtp.Size = New System.Drawing.Size(146, 22)
        Me.SetLtp.Text = "Linetype ..."
        '
        'SetLwt
        '
        Me.SetLwt.Name = "SetLwt"
        Me.SetLwt.Size = New System.Drawing.Size(146, 22)
        Me.SetLwt.Text = "Lineweight ..."
        '
        'SetPst
        '
        Me.SetPst.Enabled = False
        Me.SetPst.Name = "SetPst"
        Me.SetPst.Size = New System.Drawing.Size(146, 22)
        Me.SetPst.Text = "Plot Style ..."
        '
        'PltFly
        '
        Me.PltFly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PltTru, Me.PltFal})
        Me.PltFly.Name = "PltFly"
        Me.PltFly.Size = New System.Drawing.Size(146, 22)
        Me.PltFly.Text = "Plot"
        '
        'PltTru
        '
        Me.PltTru.Name = "PltTru"
        Me.PltTru.Size = New System.Drawing.Size(100, 22)
        Me.PltTru.Text = "True"
        '
        'PltFal
        '
        Me.PltFal.Name = "PltFal"
        Me.PltFal.Size = New System.Drawing.Size(100, 22)
        Me.PltFal.Text = "False"
        '
        'NvfFly
        '
        Me.NvfFly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NvfTru, Me.NvfFal})
        Me.NvfFly.Name = "NvfFly"
        Me.NvfFly.Size = New System.Drawing.Size(146, 22)
        Me.NvfFly.Text = "Viewport"
        '
        'NvfTru
        '
        Me.NvfTru.Name = "NvfTru"
        Me.NvfTru.Size = New System.Drawing.Size(107, 22)
        Me.NvfTru.Text = "Freeze"
        '
        'NvfFal
        '
        Me.NvfFal.Name = "NvfFal"
        Me.NvfFal.Size = New System.Drawing.Size(107, 22)
        Me.NvfFal.Text = "Thaw"
        '
        'SetDes
        '
        Me.SetDes.Name = "SetDes"
        Me.SetDes.Size = New System.Drawing.Size(146, 22)
        Me.SetDes.Text = "Description ..."
        '
        'InvFly
        '
        Me.InvFly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InvOff, Me.InvFrz, Me.InvLok, Me.InvPlt, Me.InvNvf})
        Me.InvFly.Name = "InvFly"
        Me.InvFly.Size = New System.Drawing.Size(106, 22)
        Me.InvFly.Text = "Invert"
        '
        'InvOff
        '
        Me.InvOff.Name = "InvOff"
        Me.InvOff.Size = New System.Drawing.Size(121, 22)
        Me.InvOff.Text = "On"
        '
        'InvFrz
        '
        Me.InvFrz.Name = "InvFrz"
        Me.InvFrz.Size = New System.Drawing.Size(121, 22)
        Me.InvFrz.Text = "Freeze"
        '
        'InvLok
        '
        Me.InvLok.Name = "InvLok"
        Me.InvLok.Size = New System.Drawing.Size(121, 22)
        Me.InvLok.Text = "Lock"
        '
        'InvPlt
        '
        Me.InvPlt.Name = "InvPlt"
        Me.InvPlt.Size = New System.Drawing.Size(121, 22)
        Me.InvPlt.Text = "Plot"
        '
        'InvNvf
        '
        Me.InvNvf.Name = "InvNvf"
        Me.InvNvf.Size = New System.Drawing.Size(121, 22)
        Me.InvNvf.Text = "Viewport"
        '
        'MnuTwo
        '
        Me.MnuTwo.Name = "MnuTwo"
        Me.MnuTwo.Size = New System.Drawing.Size(103, 6)
        '
        'NamFly
        '
        Me.NamFly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CasFly, Me.NamRep, Me.PreSuf})
        Me.NamFly.Name = "NamFly"
        Me.NamFly.Size = New System.Drawing.Size(106, 22)
        Me.NamFly.Text = "Name"
        '
        'CasFly
        '
        Me.CasFly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CasUpp, Me.CasLow, Me.CasSen, Me.CasTit})
        Me.CasFly.Name = "CasFly"
        Me.CasFly.Size = New System.Drawing.Size(155, 22)
        Me.CasFly.Text = "Case"
        '
        'CasUpp
        '
        Me.CasUpp.Name = "CasUpp"
        Me.CasUpp.Size = New System.Drawing.Size(122, 22)
        Me.CasUpp.Text = "Upper"
        '
        'CasLow
        '
        Me.CasLow.Name = "CasLow"
        Me.CasLow.Size = New System.Drawing.Size(122, 22)
        Me.CasLow.Text = "Lower"
        '
        'CasSen
        '
        Me.CasSen.Name = "CasSen"
        Me.CasSen.Size = New System.Drawing.Size(122, 22)
        Me.CasSen.Text = "Sentence"
        '
        'CasTit
        '
        Me.CasTit.Name = "CasTit"
        Me.CasTit.Size = New System.Drawing.Size(122, 22)
        Me.CasTit.Text = "Title"
        '
        'NamRep
        '
        Me.NamRep.Name = "NamRep"
        Me.NamRep.Size = New System.Drawing.Size(155, 22)
        Me.NamRep.Text = "Find/Replace ..."
        '
        'PreSuf
        '
        Me.PreSuf.Name = "PreSuf"
        Me.PreSuf.Size = New System.Drawing.Size(155, 22)
        Me.PreSuf.Text = "Prefix/Suffix ..."
        '
        'ColFly
        '
        Me.ColFly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColAci, Me.ColRgb})
        Me.ColFly.Name = "ColFly"
        Me.ColFly.Size = New System.Drawing.Size(106, 22)
        Me.ColFly.Text = "Color"
        '
        'ColAci
        '
        Me.ColAci.Name = "ColAci"
        Me.ColAci.Size = New System.Drawing.Size(155, 22)
        Me.ColAci.Text = "Convert to ACI"
        '
        'ColRgb
        '
        Me.ColRgb.Name = "ColRgb"
        Me.ColRgb.Size = New System.Drawing.Size(155, 22)
        Me.ColRgb.Text = "Convert to RGB"
        '
        'MnuThr
        '
        Me.MnuThr.Name = "MnuThr"
        Me.MnuThr.Size = New System.Drawing.Size(103, 6)
        '
        'OthFly
        '
        Me.OthFly.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExtVue, Me.FrzOff, Me.MrgLay, Me.WblLay, Me.OthOne, Me.PurLmn})
        Me.OthFly.Name = "OthFly"
        Me.OthFly.Size = New System.Drawing.Size(106, 22)
        Me.OthFly.Text = "Other"
        '
        'ExtVue
        '
        Me.ExtVue.Name = "ExtVue"
        Me.ExtVue.Size = New System.Drawing.Size(172, 22)
        Me.ExtVue.Text = "Extents Views"
        '
        'FrzOff
        '
        Me.FrzOff.Name = "FrzOff"
        Me.FrzOff.Size = New System.Drawing.Size(172, 22)
        Me.FrzOff.Text = "Freeze 'Off' Layers"
        '
        'MrgLay
        '
        Me.MrgLay.Name = "MrgLay"
        Me.MrgLay.Size = New System.Drawing.Size(172, 22)
        Me.MrgLay.Text = "Merge Layers ..."
        '
        'WblLay
        '
        Me.WblLay.Name = "WblLay"
        Me.WblLay.Size = New System.Drawing.Size(172, 22)
        Me.WblLay.Text = "Wblock Layers ..."
        '
        'OthOne
        '
        Me.OthOne.Name = "OthOne"
        Me.OthOne.Size = New System.Drawing.Size(169, 6)
        '
        'PurLmn
        '
        Me.PurLmn.Name = "PurLmn"
        Me.PurLmn.Size = New System.Drawing.Size(172, 22)
        Me.PurLmn.Text = "Purge Lman States"
        '
        'ColMnu
        '
        Me.ColMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColSta, Me.ColOff, Me.ColFrz, Me.ColLok, Me.ColSwt, Me.ColCol, Me.ColLtp, Me.ColLwt, Me.ColTrn, Me.ColPst, Me.ColPlt, Me.ColNvf, Me.ColDes})
        Me.ColMnu.Name = "ColMnu"
        Me.ColMnu.Size = New System.Drawing.Size(153, 290)
        '
        'ColSta
        '
        Me.ColSta.CheckOnClick = True
        Me.ColSta.Name = "ColSta"
        Me.ColSta.Size = New System.Drawing.Size(152, 22)
        Me.ColSta.Text = "Status"
        '
        'ColOff
        '
        Me.ColOff.CheckOnClick = True
        Me.ColOff.Name = "ColOff"
        Me.ColOff.Size = New System.Drawing.Size(152, 22)
        Me.ColOff.Text = "On"
        '
        'ColFrz
        '
        Me.ColFrz.CheckOnClick = True
        Me.ColFrz.Name = "ColFrz"
        Me.ColFrz.Size = New System.Drawing.Size(152, 22)
        Me.ColFrz.Text = "Freeze"
        '
        'ColLok
        '
        Me.ColLok.CheckOnClick = True
        Me.ColLok.Name = "ColLok"
        Me.ColLok.Size = New System.Drawing.Size(152, 22)
        Me.ColLok.Text = "Lock"
        '
        'ColSwt
        '
        Me.ColSwt.CheckOnClick = True
        Me.ColSwt.Name = "ColSwt"
        Me.ColSwt.Size = New System.Drawing.Size(152, 22)
        Me.ColSwt.Text = "Color (Swatch)"
        '
        'ColCol
        '
        Me.ColCol.CheckOnClick = True
        Me.ColCol.Name = "ColCol"
        Me.ColCol.Size = New System.Drawing.Size(152, 22)
        Me.ColCol.Text = "Color (Value)"
        '
        'ColLtp
        '
        Me.ColLtp.CheckOnClick = True
        Me.ColLtp.Name = "ColLtp"
        Me.ColLtp.Size = New System.Drawing.Size(152, 22)
        Me.ColLtp.Text = "Linetype"
        '
        'ColLwt
        '
        Me.ColLwt.CheckOnClick = True
        Me.ColLwt.Name = "ColLwt"
        Me.ColLwt.Size = New System.Drawing.Size(152, 22)
        Me.ColLwt.Text = "Lineweight"
        '
        'ColTrn
        '
        Me.ColTrn.CheckOnClick = True
        Me.ColTrn.Name = "ColTrn"
        Me.ColTrn.Size = New System.Drawing.Size(152, 22)
        Me.ColTrn.Text = "Transparency"
        '
        'ColPst
        '
        Me.ColPst.CheckOnClick = True
        Me.ColPst.Name = "ColPst"
        Me.ColPst.Size = New System.Drawing.Size(152, 22)
        Me.ColPst.Text = "Plot Style"
        '
        'ColPlt
        '
        Me.ColPlt.Name = "ColPlt"
        Me.ColPlt.Size = New System.Drawing.Size(152, 22)
        Me.ColPlt.Text = "Plottable"
        '
        'ColNvf
        '
        Me.ColNvf.CheckOnClick = True
        Me.ColNvf.Name = "ColNvf"
        Me.ColNvf.Size = New System.Drawing.Size(152, 22)
        Me.ColNvf.Text = "Viewport"
        '
        'ColDes
        '
        Me.ColDes.CheckOnClick = True
        Me.ColDes.Name = "ColDes"
        Me.ColDes.Size = New System.Drawing.Size(152, 22)
        Me.ColDes.Text = "Description"
        '
        'StaItm
        '
        Me.StaItm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaRes, Me.StaTwo, Me.StaDes, Me.StaRen, Me.StaThr, Me.StaDei, Me.StaExi})
        Me.StaItm.Name = "StaMnu"
        Me.StaItm.Size = New System.Drawing.Size(147, 126)
        '
        'StaRes
        '
        Me.StaRes.Name = "StaRes"
        Me.StaRes.Size = New System.Drawing.Size(146, 22)
        Me.StaRes.Text = "Restore"
        '
        'StaTwo
        '
        Me.StaTwo.Name = "StaTwo"
        Me.StaTwo.Size = New System.Drawing.Size(143, 6)
        '
        'StaDes
        '
        Me.StaDes.Name = "StaDes"
        Me.StaDes.Size = New System.Drawing.Size(146, 22)
        Me.StaDes.Text = "Description ..."
        '
        'StaRen
        '
        Me.StaRen.Name = "StaRen"
        Me.StaRen.Size = New System.Drawing.Size(146, 22)
        Me.StaRen.Text = "Rename ..."
        '
        'StaThr
        '
        Me.StaThr.Name = "StaThr"
        Me.StaThr.Size = New System.Drawing.Size(143, 6)
        '
        'StaDei
        '
        Me.StaDei.Name = "StaDei"
        Me.StaDei.Size = New System.Drawing.Size(146, 22)
        Me.StaDei.Text = "Delete"
        '
        'StaExi
        '
        Me.StaExi.Name = "StaExi"
        Me.StaExi.Size = New System.Drawing.Size(146, 22)
        Me.StaExi.Text = "Export ..."
        '
        'StaCol
        '
        Me.StaCol.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaNew, Me.ToolStripSeparator1, Me.StaDea, Me.StaExa, Me.ToolStripSeparator3, Me.StaImp})
        Me.StaCol.Name = "StaMnu"
        Me.StaCol.Size = New System.Drawing.Size(148, 104)
        '
        'StaNew
        '
        Me.StaNew.Name = "StaNew"
        Me.StaNew.Size = New System.Drawing.Size(147, 22)
        Me.StaNew.Text = "Create New ..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(144, 6)
        '
        'StaDea
        '
        Me.StaDea.Name = "StaDea"
        Me.StaDea.Size = New System.Drawing.Size(147, 22)
        Me.StaDea.Text = "Delete All"
        '
        'StaExa
        '
        Me.StaExa.Name = "StaExa"
        Me.StaExa.Size = New System.Drawing.Size(147, 22)
        Me.StaExa.Text = "Export All ..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(144, 6)
        '
        'StaImp
        '
        Me.StaImp.Name = "StaImp"
        Me.StaImp.Size = New System.Drawing.Size(147, 22)
        Me.StaImp.Text = "Import ..."
        '
        'FltCol
        '
        Me.FltCol.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FltDea, Me.ToolStripSeparator4, Me.FltImp, Me.FltExp})
        Me.FltCol.Name = "StaMnu"
        Me.FltCol.Size = New System.Drawing.Size(125, 76)
        '
        'FltDea
        '
        Me.FltDea.Name = "FltDea"
        Me.FltDea.Size = New System.Drawing.Size(124, 22)
        Me.FltDea.Text = "Delete All"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(121, 6)
        '
        'FltImp
        '
        Me.FltImp.Name = "FltImp"
        Me.FltImp.Size = New System.Drawing.Size(124, 22)
        Me.FltImp.Text = "Import ..."
        '
        'FltExp
        '
        Me.FltExp.Name = "FltExp"
        Me.FltExp.Size = New System.Drawing.Size(124, 22)
        Me.FltExp.Text = "Export ..."
        '
        'FltItm
        '
        Me.FltItm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FltRes, Me.FltOne, Me.FltDei, Me.FltRen})
        Me.FltItm.Name = "StaMnu"
        Me.FltItm.Size = New System.Drawing.Size(130, 76)
        '
        'FltRes
        '
        Me.FltRes.Name = "FltRes"
        Me.FltRes.Size = New System.Drawing.Size(129, 22)
        Me.FltRes.Text = "Restore"
        '
        'FltOne
        '
        Me.FltOne.Name = "FltOne"
        Me.FltOne.Size = New System.Drawing.Size(126, 6)
        '
        'FltDei
        '
        Me.FltDei.Name = "FltDei"
        Me.FltDei.Size = New System.Drawing.Size(129, 22)
        Me.FltDei.Text = "Delete"
        '
        'FltRen
        '
        Me.FltRen.Name = "FltRen"
        Me.FltRen.Size = New System.Drawing.Size(129, 22)
        Me.FltRen.Text = "Rename ..."
        '
        'LayManager
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(790, 470)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 335)
        Me.Name = "LayManager"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Layer Manager"
        Me.BtnLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel1.PerformLayout()
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.Panel2.PerformLayout()
        Me.SplCon.ResumeLayout(False)
        Me.TrePan.ResumeLayout(False)
        Me.TreBot.ResumeLayout(False)
        Me.TreBot.PerformLayout()
        Me.TreBar.ResumeLayout(False)
        Me.TreBar.PerformLayout()
        Me.LayBar.ResumeLayout(False)
        Me.LayBar.PerformLayout()
        Me.LayBot.ResumeLayout(False)
        Me.LayBot.PerformLayout()
        Me.LayMnu.ResumeLayout(False)
        Me.ColMnu.ResumeLayout(False)
        Me.StaItm.ResumeLayout(False)
        Me.StaCol.ResumeLayout(False)
        Me.FltCol.ResumeLayout(False)
        Me.FltItm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

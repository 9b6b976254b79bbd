<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnnKeyNotes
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AnnKeyNotes))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DatGrd = New System.Windows.Forms.DataGridView()
        Me.DatLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.CmdPrc = New System.Windows.Forms.Button()
        Me.DatBar = New System.Windows.Forms.ToolStrip()
        Me.DatNew = New System.Windows.Forms.ToolStripButton()
        Me.DatOpn = New System.Windows.Forms.ToolStripButton()
        Me.DatSav = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.DatImp = New System.Windows.Forms.ToolStripButton()
        Me.DatExp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DatPrt = New System.Windows.Forms.ToolStripButton()
        Me.DatTbl = New System.Windows.Forms.ToolStripButton()
        Me.DatExl = New System.Windows.Forms.ToolStripButton()
        Me.DatWrd = New System.Windows.Forms.ToolStripButton()
        Me.DatOpt = New System.Windows.Forms.ToolStripDropDownButton()
        Me.UseCod = New System.Windows.Forms.ToolStripMenuItem()
        Me.UseDes = New System.Windows.Forms.ToolStripMenuItem()
        Me.HorOne = New System.Windows.Forms.ToolStripSeparator()
        Me.GrpSho = New System.Windows.Forms.ToolStripMenuItem()
        Me.HorTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.BlkLst = New System.Windows.Forms.ToolStripComboBox()
        Me.BlkScl = New System.Windows.Forms.ToolStripTextBox()
        Me.BlkRef = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatGrp = New System.Windows.Forms.ComboBox()
        Me.CmdOpt = New System.Windows.Forms.ComboBox()
        Me.PlcTxt = New System.Windows.Forms.TextBox()
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.TabCon = New System.Windows.Forms.TabControl()
        Me.DatPag = New System.Windows.Forms.TabPage()
        Me.PrcPag = New System.Windows.Forms.TabPage()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.PrcChk = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.PrcKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcBlk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcDes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcBar = New System.Windows.Forms.ToolStrip()
        Me.PrcCol = New System.Windows.Forms.ToolStripButton()
        Me.PrcAll = New System.Windows.Forms.ToolStripButton()
        Me.PrcNon = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrcSym = New System.Windows.Forms.ToolStripButton()
        Me.PrcGen = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrcCpy = New System.Windows.Forms.ToolStripButton()
        Me.PrcSav = New System.Windows.Forms.ToolStripButton()
        Me.PrcPrt = New System.Windows.Forms.ToolStripButton()
        Me.PrcTbl = New System.Windows.Forms.ToolStripButton()
        Me.PrcExl = New System.Windows.Forms.ToolStripButton()
        Me.PrcWrd = New System.Windows.Forms.ToolStripButton()
        Me.StaStr = New System.Windows.Forms.StatusStrip()
        Me.StaLab = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DatLyo.SuspendLayout()
        Me.DatBar.SuspendLayout()
        Me.TabCon.SuspendLayout()
        Me.DatPag.SuspendLayout()
        Me.PrcPag.SuspendLayout()
        Me.PrcBar.SuspendLayout()
        Me.StaStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'DatGrd
        '
        Me.DatGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DatGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DatGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DatLyo.SetColumnSpan(Me.DatGrd, 3)
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DatGrd.DefaultCellStyle = DataGridViewCellStyle4
        Me.DatGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DatGrd.Location = New System.Drawing.Point(3, 55)
        Me.DatGrd.Name = "DatGrd"
        Me.DatGrd.RowHeadersWidth = 26
        Me.DatGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DatGrd.Size = New System.Drawing.Size(278, 424)
        Me.DatGrd.TabIndex = 1
        '
        'DatLyo
        '
        Me.DatLyo.ColumnCount = 3
        Me.DatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.DatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DatLyo.Controls.Add(Me.CmdPrc, 1, 4)
        Me.DatLyo.Controls.Add(Me.DatBar, 0, 1)
        Me.DatLyo.Controls.Add(Me.DatGrd, 0, 3)
        Me.DatLyo.Controls.Add(Me.DatGrp, 0, 2)
        Me.DatLyo.Controls.Add(Me.CmdOpt, 0, 4)
        Me.DatLyo.Controls.Add(Me.PlcTxt, 2, 4)
        Me.DatLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DatLyo.Location = New System.Drawing.Point(0, 0)
        Me.DatLyo.Name = "DatLyo"
        Me.DatLyo.RowCount = 5
        Me.DatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DatLyo.Size = New System.Drawing.Size(284, 511)
        Me.DatLyo.TabIndex = 103
        '
        'CmdPrc
        '
        Me.CmdPrc.Location = New System.Drawing.Point(88, 485)
        Me.CmdPrc.Name = "CmdPrc"
        Me.CmdPrc.Size = New System.Drawing.Size(36, 23)
        Me.CmdPrc.TabIndex = 2
        Me.CmdPrc.Text = "Go"
        Me.CmdPrc.UseVisualStyleBackColor = True
        '
        'DatBar
        '
        Me.DatLyo.SetColumnSpan(Me.DatBar, 3)
        Me.DatBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DatBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.DatBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DatNew, Me.DatOpn, Me.DatSav, Me.SepOne, Me.ShoHlp, Me.DatImp, Me.DatExp, Me.ToolStripSeparator2, Me.DatPrt, Me.DatTbl, Me.DatExl, Me.DatWrd, Me.DatOpt})
        Me.DatBar.Location = New System.Drawing.Point(0, 0)
        Me.DatBar.Name = "DatBar"
        Me.DatBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.DatBar.Size = New System.Drawing.Size(284, 25)
        Me.DatBar.TabIndex = 0
        '
        'DatNew
        '
        Me.DatNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatNew.Image = CType(resources.GetObject("DatNew.Image"), System.Drawing.Image)
        Me.DatNew.ImageTransparentColor = System.Drawing.Color.White
        Me.DatNew.Name = "DatNew"
        Me.DatNew.Size = New System.Drawing.Size(23, 22)
        Me.DatNew.Text = "New"
        '
        'DatOpn
        '
        Me.DatOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatOpn.Image = CType(resources.GetObject("DatOpn.Image"), System.Drawing.Image)
        Me.DatOpn.ImageTransparentColor = System.Drawing.Color.White
        Me.DatOpn.Name = "DatOpn"
        Me.DatOpn.Size = New System.Drawing.Size(23, 22)
        Me.DatOpn.Text = "Open"
        '
        'DatSav
        '
        Me.DatSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatSav.Image = CType(resources.GetObject("DatSav.Image"), System.Drawing.Image)
        Me.DatSav.ImageTransparentColor = System.Drawing.Color.White
        Me.DatSav.Name = "DatSav"
        Me.DatSav.Size = New System.Drawing.Size(23, 22)
        Me.DatSav.Text = "Save"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 25)
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), System.Drawing.Image)
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 22)
        Me.ShoHlp.Text = "ToolStripButton1"
        '
        'DatImp
        '
        Me.DatImp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatImp.Image = CType(resources.GetObject("DatImp.Image"), System.Drawing.Image)
        Me.DatImp.ImageTransparentColor = System.Drawing.Color.White
        Me.DatImp.Name = "DatImp"
        Me.DatImp.Size = New System.Drawing.Size(23, 22)
        Me.DatImp.Text = "Import"
        '
        'DatExp
        '
        Me.DatExp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatExp.Image = CType(resources.GetObject("DatExp.Image"), System.Drawing.Image)
        Me.DatExp.ImageTransparentColor = System.Drawing.Color.White
        Me.DatExp.Name = "DatExp"
        Me.DatExp.Size = New System.Drawing.Size(23, 22)
        Me.DatExp.Text = "Export"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'DatPrt
        '
        Me.DatPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatPrt.Image = CType(resources.GetObject("DatPrt.Image"), System.Drawing.Image)
        Me.DatPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DatPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.DatPrt.Name = "DatPrt"
        Me.DatPrt.Size = New System.Drawing.Size(23, 22)
        Me.DatPrt.Text = "Print"
        '
        'DatTbl
        '
        Me.DatTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatTbl.Image = CType(resources.GetObject("DatTbl.Image"), System.Drawing.Image)
        Me.DatTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DatTbl.ImageTransparentColor = System.Drawing.Color.White
        Me.DatTbl.Name = "DatTbl"
        Me.DatTbl.Size = New System.Drawing.Size(23, 22)
        Me.DatTbl.Text = "Create AutoCAD Table"
        '
        'DatExl
        '
        Me.DatExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatExl.Image = CType(resources.GetObject("DatExl.Image"), System.Drawing.Image)
        Me.DatExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DatExl.ImageTransparentColor = System.Drawing.Color.White
        Me.DatExl.Name = "DatExl"
        Me.DatExl.Size = New System.Drawing.Size(23, 22)
        Me.DatExl.Text = "Export to Excel"
        '
        'DatWrd
        '
        Me.DatWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatWrd.Image = CType(resources.GetObject("DatWrd.Image"), System.Drawing.Image)
        Me.DatWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DatWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.DatWrd.Name = "DatWrd"
        Me.DatWrd.Size = New System.Drawing.Size(23, 22)
        Me.DatWrd.Text = "Send to Word"
        '
        'DatOpt
        '
        Me.DatOpt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatOpt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UseCod, Me.UseDes, Me.HorOne, Me.GrpSho, Me.HorTwo, Me.BlkLst, Me.BlkScl, Me.BlkRef})
        Me.DatOpt.Image = CType(resources.GetObject("DatOpt.Image"), System.Drawing.Image)
        Me.DatOpt.ImageTransparentColor = System.Drawing.Color.White
        Me.DatOpt.Name = "DatOpt"
        Me.DatOpt.Size = New System.Drawing.Size(29, 22)
        Me.DatOpt.Text = "Options"
        '
        'UseCod
        '
        Me.UseCod.Name = "UseCod"
        Me.UseCod.Size = New System.Drawing.Size(181, 22)
        Me.UseCod.Text = "Code"
        '
        'UseDes
        '
        Me.UseDes.Name = "UseDes"
        Me.UseDes.Size = New System.Drawing.Size(181, 22)
        Me.UseDes.Text = "Description"
        '
        'HorOne
        '
        Me.HorOne.Name = "HorOne"
        Me.HorOne.Size = New System.Drawing.Size(178, 6)
        '
        'GrpSho
        '
        Me.GrpSho.CheckOnClick = True
        Me.GrpSho.Name = "GrpSho"
        Me.GrpSho.Size = New System.Drawing.Size(181, 22)
        Me.GrpSho.Text = "Group Column"
        '
        'HorTwo
        '
        Me.HorTwo.Name = "HorTwo"
        Me.HorTwo.Size = New System.Drawing.Size(178, 6)
        '
        'BlkLst
        '
        Me.BlkLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BlkLst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BlkLst.Name = "BlkLst"
        Me.BlkLst.Size = New System.Drawing.Size(121, 23)
        Me.BlkLst.Sorted = True
        '
        'BlkScl
        '
        Me.BlkScl.Name = "BlkScl"
        Me.BlkScl.Size = New System.Drawing.Size(121, 23)
        '
        'BlkRef
        '
        Me.BlkRef.Name = "BlkRef"
        Me.BlkRef.Size = New System.Drawing.Size(181, 22)
        Me.BlkRef.Text = "Refresh Blocks"
        '
        'DatGrp
        '
        Me.DatGrp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatLyo.SetColumnSpan(Me.DatGrp, 3)
        Me.DatGrp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DatGrp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DatGrp.FormattingEnabled = True
        Me.DatGrp.Location = New System.Drawing.Point(3, 28)
        Me.DatGrp.Name = "DatGrp"
        Me.DatGrp.Size = New System.Drawing.Size(278, 21)
        Me.DatGrp.TabIndex = 0
        '
        'CmdOpt
        '
        Me.CmdOpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdOpt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmdOpt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOpt.FormattingEnabled = True
        Me.CmdOpt.Items.AddRange(New Object() {"Block", "LeaderBlock", "LeaderText", "Mtext"})
        Me.CmdOpt.Location = New System.Drawing.Point(3, 486)
        Me.CmdOpt.Name = "CmdOpt"
        Me.CmdOpt.Size = New System.Drawing.Size(79, 21)
        Me.CmdOpt.TabIndex = 2
        '
        'PlcTxt
        '
        Me.PlcTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlcTxt.Location = New System.Drawing.Point(130, 486)
        Me.PlcTxt.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.PlcTxt.Name = "PlcTxt"
        Me.PlcTxt.Size = New System.Drawing.Size(151, 20)
        Me.PlcTxt.TabIndex = 4
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.White
        Me.ImgLst.Images.SetKeyName(0, "Blocks")
        Me.ImgLst.Images.SetKeyName(1, "Scale")
        '
        'TabCon
        '
        Me.TabCon.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabCon.Controls.Add(Me.DatPag)
        Me.TabCon.Controls.Add(Me.PrcPag)
        Me.TabCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCon.Location = New System.Drawing.Point(0, 0)
        Me.TabCon.Name = "TabCon"
        Me.TabCon.SelectedIndex = 0
        Me.TabCon.Size = New System.Drawing.Size(292, 540)
        Me.TabCon.TabIndex = 0
        '
        'DatPag
        '
        Me.DatPag.Controls.Add(Me.DatLyo)
        Me.DatPag.Location = New System.Drawing.Point(4, 25)
        Me.DatPag.Name = "DatPag"
        Me.DatPag.Size = New System.Drawing.Size(284, 511)
        Me.DatPag.TabIndex = 0
        Me.DatPag.Text = "Data"
        Me.DatPag.UseVisualStyleBackColor = True
        '
        'PrcPag
        '
        Me.PrcPag.Controls.Add(Me.PrcGrd)
        Me.PrcPag.Controls.Add(Me.PrcBar)
        Me.PrcPag.Location = New System.Drawing.Point(4, 25)
        Me.PrcPag.Name = "PrcPag"
        Me.PrcPag.Size = New System.Drawing.Size(284, 511)
        Me.PrcPag.TabIndex = 2
        Me.PrcPag.Text = "Process"
        Me.PrcPag.UseVisualStyleBackColor = True
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeColumns = False
        Me.PrcGrd.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrcChk, Me.PrcKey, Me.PrcBlk, Me.PrcDes})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(0, 26)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(284, 485)
        Me.PrcGrd.TabIndex = 6
        '
        'PrcChk
        '
        Me.PrcChk.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.PrcChk.HeaderText = "Process"
        Me.PrcChk.Name = "PrcChk"
        Me.PrcChk.Width = 50
        '
        'PrcKey
        '
        Me.PrcKey.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.PrcKey.HeaderText = "Key Name"
        Me.PrcKey.Name = "PrcKey"
        Me.PrcKey.ReadOnly = True
        Me.PrcKey.Width = 80
        '
        'PrcBlk
        '
        Me.PrcBlk.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PrcBlk.HeaderText = "Block"
        Me.PrcBlk.Name = "PrcBlk"
        Me.PrcBlk.ReadOnly = True
        '
        'PrcDes
        '
        Me.PrcDes.HeaderText = "Description"
        Me.PrcDes.Name = "PrcDes"
        Me.PrcDes.Visible = False
        '
        'PrcBar
        '
        Me.PrcBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.PrcBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrcCol, Me.PrcAll, Me.PrcNon, Me.ToolStripSeparator5, Me.PrcSym, Me.PrcGen, Me.ToolStripSeparator3, Me.PrcCpy, Me.PrcSav, Me.PrcPrt, Me.PrcTbl, Me.PrcExl, Me.PrcWrd})
        Me.PrcBar.Location = New System.Drawing.Point(0, 0)
        Me.PrcBar.Name = "PrcBar"
        Me.PrcBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.PrcBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.PrcBar.Size = New System.Drawing.Size(284, 26)
        Me.PrcBar.TabIndex = 5
        '
        'PrcCol
        '
        Me.PrcCol.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcCol.Image = CType(resources.GetObject("PrcCol.Image"), System.Drawing.Image)
        Me.PrcCol.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcCol.Name = "PrcCol"
        Me.PrcCol.Size = New System.Drawing.Size(23, 20)
        Me.PrcCol.Text = "Collect Keys"
        '
        'PrcAll
        '
        Me.PrcAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcAll.Enabled = False
        Me.PrcAll.Image = CType(resources.GetObject("PrcAll.Image"), System.Drawing.Image)
        Me.PrcAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcAll.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcAll.Name = "PrcAll"
        Me.PrcAll.Size = New System.Drawing.Size(23, 20)
        Me.PrcAll.Text = "Select All"
        '
        'PrcNon
        '
        Me.PrcNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcNon.Enabled = False
        Me.PrcNon.Image = CType(resources.GetObject("PrcNon.Image"), System.Drawing.Image)
        Me.PrcNon.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcNon.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcNon.Name = "PrcNon"
        Me.PrcNon.Size = New System.Drawing.Size(23, 20)
        Me.PrcNon.Text = "Clear All"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 23)
        '
        'PrcSym
        '
        Me.PrcSym.Checked = True
        Me.PrcSym.CheckOnClick = True
        Me.PrcSym.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PrcSym.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcSym.Enabled = False
        Me.PrcSym.Image = CType(resources.GetObject("PrcSym.Image"), System.Drawing.Image)
        Me.PrcSym.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcSym.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcSym.Name = "PrcSym"
        Me.PrcSym.Size = New System.Drawing.Size(23, 20)
        Me.PrcSym.Text = "Add Symbol Column (on Table Place)"
        '
        'PrcGen
        '
        Me.PrcGen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcGen.Enabled = False
        Me.PrcGen.Image = CType(resources.GetObject("PrcGen.Image"), System.Drawing.Image)
        Me.PrcGen.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcGen.Name = "PrcGen"
        Me.PrcGen.Size = New System.Drawing.Size(23, 20)
        Me.PrcGen.Text = "Generate"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 23)
        '
        'PrcCpy
        '
        Me.PrcCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcCpy.Enabled = False
        Me.PrcCpy.Image = CType(resources.GetObject("PrcCpy.Image"), System.Drawing.Image)
        Me.PrcCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcCpy.Name = "PrcCpy"
        Me.PrcCpy.Size = New System.Drawing.Size(23, 20)
        Me.PrcCpy.Text = "Copy to Clipboard"
        '
        'PrcSav
        '
        Me.PrcSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcSav.Enabled = False
        Me.PrcSav.Image = CType(resources.GetObject("PrcSav.Image"), System.Drawing.Image)
        Me.PrcSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcSav.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcSav.Name = "PrcSav"
        Me.PrcSav.Size = New System.Drawing.Size(23, 20)
        Me.PrcSav.Text = "Save"
        '
        'PrcPrt
        '
        Me.PrcPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcPrt.Enabled = False
        Me.PrcPrt.Image = CType(resources.GetObject("PrcPrt.Image"), System.Drawing.Image)
        Me.PrcPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcPrt.Name = "PrcPrt"
        Me.PrcPrt.Size = New System.Drawing.Size(23, 20)
        Me.PrcPrt.Text = "Print"
        '
        'PrcTbl
        '
        Me.PrcTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcTbl.Enabled = False
        Me.PrcTbl.Image = CType(resources.GetObject("PrcTbl.Image"), System.Drawing.Image)
        Me.PrcTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcTbl.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcTbl.Name = "PrcTbl"
        Me.PrcTbl.Size = New System.Drawing.Size(23, 20)
        Me.PrcTbl.Text = "Place as Table"
        '
        'PrcExl
        '
        Me.PrcExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcExl.Enabled = False
        Me.PrcExl.Image = CType(resources.GetObject("PrcExl.Image"), System.Drawing.Image)
        Me.PrcExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcExl.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcExl.Name = "PrcExl"
        Me.PrcExl.Size = New System.Drawing.Size(23, 20)
        Me.PrcExl.Text = "Export To Excel"
        '
        'PrcWrd
        '
        Me.PrcWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcWrd.Enabled = False
        Me.PrcWrd.Image = CType(resources.GetObject("PrcWrd.Image"), System.Drawing.Image)
        Me.PrcWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcWrd.Name = "PrcWrd"
        Me.PrcWrd.Size = New System.Drawing.Size(23, 20)
        Me.PrcWrd.Text = "Export to Word"
        '
        'StaStr
        '
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaLab})
        Me.StaStr.Location = New System.Drawing.Point(0, 540)
        Me.StaStr.Name = "StaStr"
        Me.StaStr.Size = New System.Drawing.Size(292, 22)
        Me.StaStr.SizingGrip = False
        Me.StaStr.TabIndex = 1
        '
        'StaLab
        '
        Me.StaLab.Name = "StaLab"
        Me.StaLab.Size = New System.Drawing.Size(16, 17)
        Me.StaLab.Text = "..."
        '
        'AnnKeyNotes
        '
        Me.Controls.Add(Me.TabCon)
        Me.Controls.Add(Me.StaStr)
        Me.Name = "AnnKeyNotes"
        Me.Size = New System.Drawing.Size(292, 562)
        Me.DatLyo.ResumeLayout(False)
        Me.DatLyo.PerformLayout()
        Me.DatBar.ResumeLayout(False)
        Me.DatBar.PerformLayout()
        Me.TabCon.ResumeLayout(False)
        Me.DatPag.ResumeLayout(False)
        Me.PrcPag.ResumeLayout(False)
        Me.PrcPag.PerformLayout()
        Me.PrcBar.ResumeLayout(False)
        Me.PrcBar.PerformLayout()
        Me.StaStr.ResumeLayout(False)
        Me.StaStr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DatGrd As System.Windows.Forms.DataGridView
    Friend WithEvents DatLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabCon As System.Windows.Forms.TabControl
    Friend WithEvents DatPag As System.Windows.Forms.TabPage
    Friend WithEvents ImgLst As System.Windows.Forms.ImageList
    Friend WithEvents DatBar As System.Windows.Forms.ToolStrip
    Friend WithEvents DatNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents DatOpn As System.Windows.Forms.ToolStripButton
    Friend WithEvents DatSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents DatGrp As System.Windows.Forms.ComboBox
    Friend WithEvents DatImp As System.Windows.Forms.ToolStripButton
    Friend WithEvents DatExp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DatPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents DatTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents DatExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents DatWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents PlcTxt As System.Windows.Forms.TextBox
    Friend WithEvents CmdOpt As System.Windows.Forms.ComboBox
    Friend WithEvents PrcPag As System.Windows.Forms.TabPage
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PrcBar As System.Windows.Forms.ToolStrip
    Friend WithEvents PrcAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrcSym As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrcCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcGen As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcCol As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcChk As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents PrcKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcBlk As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcDes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StaStr As System.Windows.Forms.StatusStrip
    Friend WithEvents StaLab As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents DatOpt As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents UseCod As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UseDes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HorOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GrpSho As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HorTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BlkLst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents BlkScl As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BlkRef As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmdPrc As System.Windows.Forms.Button

End Class

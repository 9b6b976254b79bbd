<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnnGenNotes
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AnnGenNotes))
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.EdtMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EdtCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.EdtCpy = New System.Windows.Forms.ToolStripMenuItem()
        Me.EdtPst = New System.Windows.Forms.ToolStripMenuItem()
        Me.EdtSep = New System.Windows.Forms.ToolStripSeparator()
        Me.EdtSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplCon = New System.Windows.Forms.SplitContainer()
        Me.RtfPan = New System.Windows.Forms.Panel()
        Me.RtfGrd = New System.Windows.Forms.DataGridView()
        Me.FilNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FilFul = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OptTbr = New System.Windows.Forms.ToolStrip()
        Me.UseSty = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddLin = New System.Windows.Forms.ToolStripButton()
        Me.AddBul = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.OrdMtp = New System.Windows.Forms.ToolStripButton()
        Me.OrdMup = New System.Windows.Forms.ToolStripButton()
        Me.OrdMdn = New System.Windows.Forms.ToolStripButton()
        Me.OrdMbt = New System.Windows.Forms.ToolStripButton()
        Me.RtfTbr = New System.Windows.Forms.ToolStrip()
        Me.CmdPrc = New System.Windows.Forms.ToolStripButton()
        Me.CmdLst = New System.Windows.Forms.ToolStripComboBox()
        Me.RtfBox = New System.Windows.Forms.RichTextBox()
        Me.FmtBar = New System.Windows.Forms.ToolStrip()
        Me.TbrNew = New System.Windows.Forms.ToolStripButton()
        Me.TbrOpn = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TopOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrUnd = New System.Windows.Forms.ToolStripButton()
        Me.TbrRed = New System.Windows.Forms.ToolStripButton()
        Me.TopFou = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrSel = New System.Windows.Forms.ToolStripButton()
        Me.TbrPst = New System.Windows.Forms.ToolStripButton()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrCut = New System.Windows.Forms.ToolStripButton()
        Me.BotTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrFnt = New System.Windows.Forms.ToolStripButton()
        Me.BotThr = New System.Windows.Forms.ToolStripSeparator()
        Me.FntBld = New System.Windows.Forms.ToolStripButton()
        Me.FntIta = New System.Windows.Forms.ToolStripButton()
        Me.FntUnd = New System.Windows.Forms.ToolStripButton()
        Me.TopFiv = New System.Windows.Forms.ToolStripSeparator()
        Me.RtfOut = New System.Windows.Forms.ToolStripButton()
        Me.RtfInd = New System.Windows.Forms.ToolStripButton()
        Me.RtfBul = New System.Windows.Forms.ToolStripButton()
        Me.RtfNum = New System.Windows.Forms.ToolStripButton()
        Me.TopSiz = New System.Windows.Forms.ToolStripSeparator()
        Me.HlpSho = New System.Windows.Forms.ToolStripButton()
        Me.PrtDia = New System.Windows.Forms.PrintDialog()
        Me.PrtDoc = New System.Drawing.Printing.PrintDocument()
        Me.PsuDia = New System.Windows.Forms.PageSetupDialog()
        Me.PreDia = New System.Windows.Forms.PrintPreviewDialog()
        Me.StaStr = New System.Windows.Forms.StatusStrip()
        Me.StaLab = New System.Windows.Forms.ToolStripStatusLabel()
        Me.EdtMnu.SuspendLayout()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.RtfPan.SuspendLayout()
        Me.OptTbr.SuspendLayout()
        Me.RtfTbr.SuspendLayout()
        Me.FmtBar.SuspendLayout()
        Me.StaStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'EditorMenu
        '
        Me.EdtMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EdtCut, Me.EdtCpy, Me.EdtPst, Me.EdtSep, Me.EdtSel})
        Me.EdtMnu.Name = "EditorMenu"
        Me.EdtMnu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.EdtMnu.Size = New System.Drawing.Size(123, 98)
        '
        'EdtCut
        '
        Me.EdtCut.Image = CType(resources.GetObject("EdtCut.Image"), System.Drawing.Image)
        Me.EdtCut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.EdtCut.ImageTransparentColor = System.Drawing.Color.White
        Me.EdtCut.Name = "EdtCut"
        Me.EdtCut.Size = New System.Drawing.Size(122, 22)
        Me.EdtCut.Text = "Cut"
        '
        'EdtCpy
        '
        Me.EdtCpy.Image = CType(resources.GetObject("EdtCpy.Image"), System.Drawing.Image)
        Me.EdtCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.EdtCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.EdtCpy.Name = "EdtCpy"
        Me.EdtCpy.Size = New System.Drawing.Size(122, 22)
        Me.EdtCpy.Text = "Copy"
        '
        'EdtPst
        '
        Me.EdtPst.Image = CType(resources.GetObject("EdtPst.Image"), System.Drawing.Image)
        Me.EdtPst.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.EdtPst.ImageTransparentColor = System.Drawing.Color.White
        Me.EdtPst.Name = "EdtPst"
        Me.EdtPst.Size = New System.Drawing.Size(122, 22)
        Me.EdtPst.Text = "Paste"
        '
        'EdtSep
        '
        Me.EdtSep.Name = "EdtSep"
        Me.EdtSep.Size = New System.Drawing.Size(119, 6)
        '
        'EdtSel
        '
        Me.EdtSel.Image = CType(resources.GetObject("EdtSel.Image"), System.Drawing.Image)
        Me.EdtSel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.EdtSel.ImageTransparentColor = System.Drawing.Color.White
        Me.EdtSel.Name = "EdtSel"
        Me.EdtSel.Size = New System.Drawing.Size(122, 22)
        Me.EdtSel.Text = "Select All"
        '
        'SplCon
        '
        Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplCon.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplCon.Location = New System.Drawing.Point(3, 1)
        Me.SplCon.Name = "SplCon"
        '
        'SplCon.Panel1
        '
        Me.SplCon.Panel1.Controls.Add(Me.RtfPan)
        Me.SplCon.Panel1.Controls.Add(Me.RtfTbr)
        Me.SplCon.Panel1MinSize = 100
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.RtfBox)
        Me.SplCon.Panel2.Controls.Add(Me.FmtBar)
        Me.SplCon.Size = New System.Drawing.Size(694, 394)
        Me.SplCon.SplitterDistance = 134
        Me.SplCon.TabIndex = 1
        '
        'RtfPan
        '
        Me.RtfPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RtfPan.Controls.Add(Me.RtfGrd)
        Me.RtfPan.Controls.Add(Me.OptTbr)
        Me.RtfPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtfPan.Location = New System.Drawing.Point(0, 25)
        Me.RtfPan.Name = "RtfPan"
        Me.RtfPan.Size = New System.Drawing.Size(134, 369)
        Me.RtfPan.TabIndex = 102
        '
        'RtfGrd
        '
        Me.RtfGrd.AllowUserToAddRows = False
        Me.RtfGrd.AllowUserToDeleteRows = False
        Me.RtfGrd.AllowUserToResizeColumns = False
        Me.RtfGrd.AllowUserToResizeRows = False
        Me.RtfGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.RtfGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.RtfGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.RtfGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FilNam, Me.FilFul})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.RtfGrd.DefaultCellStyle = DataGridViewCellStyle4
        Me.RtfGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtfGrd.Location = New System.Drawing.Point(26, 0)
        Me.RtfGrd.Name = "RtfGrd"
        Me.RtfGrd.RowHeadersVisible = False
        Me.RtfGrd.RowTemplate.Height = 21
        Me.RtfGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.RtfGrd.Size = New System.Drawing.Size(104, 365)
        Me.RtfGrd.TabIndex = 3
        '
        'FilNam
        '
        Me.FilNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FilNam.HeaderText = "Item"
        Me.FilNam.Name = "FilNam"
        Me.FilNam.ReadOnly = True
        '
        'FilFul
        '
        Me.FilFul.HeaderText = "Hidden"
        Me.FilFul.Name = "FilFul"
        Me.FilFul.Visible = False
        '
        'OptTbr
        '
        Me.OptTbr.Dock = System.Windows.Forms.DockStyle.Left
        Me.OptTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.OptTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UseSty, Me.ToolStripSeparator1, Me.AddLin, Me.AddBul, Me.ToolStripSeparator2, Me.OrdMtp, Me.OrdMup, Me.OrdMdn, Me.OrdMbt})
        Me.OptTbr.Location = New System.Drawing.Point(0, 0)
        Me.OptTbr.Name = "OptTbr"
        Me.OptTbr.Padding = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.OptTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.OptTbr.Size = New System.Drawing.Size(26, 365)
        Me.OptTbr.TabIndex = 101
        '
        'UseSty
        '
        Me.UseSty.CheckOnClick = True
        Me.UseSty.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.UseSty.Image = CType(resources.GetObject("UseSty.Image"), System.Drawing.Image)
        Me.UseSty.ImageTransparentColor = System.Drawing.Color.White
        Me.UseSty.Name = "UseSty"
        Me.UseSty.Size = New System.Drawing.Size(19, 20)
        Me.UseSty.Text = "Use Editor Font Style"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(19, 6)
        '
        'AddLin
        '
        Me.AddLin.CheckOnClick = True
        Me.AddLin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddLin.Image = CType(resources.GetObject("AddLin.Image"), System.Drawing.Image)
        Me.AddLin.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AddLin.ImageTransparentColor = System.Drawing.Color.White
        Me.AddLin.Name = "AddLin"
        Me.AddLin.Size = New System.Drawing.Size(19, 20)
        Me.AddLin.Text = "Add Line Numbers"
        '
        'AddBul
        '
        Me.AddBul.CheckOnClick = True
        Me.AddBul.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddBul.Image = CType(resources.GetObject("AddBul.Image"), System.Drawing.Image)
        Me.AddBul.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AddBul.ImageTransparentColor = System.Drawing.Color.White
        Me.AddBul.Name = "AddBul"
        Me.AddBul.Size = New System.Drawing.Size(19, 20)
        Me.AddBul.Text = "Add Bullets"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(19, 6)
        '
        'OrdMtp
        '
        Me.OrdMtp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdMtp.Image = CType(resources.GetObject("OrdMtp.Image"), System.Drawing.Image)
        Me.OrdMtp.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdMtp.Name = "OrdMtp"
        Me.OrdMtp.Size = New System.Drawing.Size(19, 20)
        Me.OrdMtp.Text = "Move To Top"
        '
        'OrdMup
        '
        Me.OrdMup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdMup.Image = CType(resources.GetObject("OrdMup.Image"), System.Drawing.Image)
        Me.OrdMup.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdMup.Name = "OrdMup"
        Me.OrdMup.Size = New System.Drawing.Size(19, 20)
        Me.OrdMup.Text = "Move Up"
        '
        'OrdMdn
        '
        Me.OrdMdn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdMdn.Image = CType(resources.GetObject("OrdMdn.Image"), System.Drawing.Image)
        Me.OrdMdn.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdMdn.Name = "OrdMdn"
        Me.OrdMdn.Size = New System.Drawing.Size(19, 20)
        Me.OrdMdn.Text = "Move Down"
        '
        'OrdMbt
        '
        Me.OrdMbt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdMbt.Image = CType(resources.GetObject("OrdMbt.Image"), System.Drawing.Image)
        Me.OrdMbt.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdMbt.Name = "OrdMbt"
        Me.OrdMbt.Size = New System.Drawing.Size(19, 20)
        Me.OrdMbt.Text = "Move to bottom"
        '
        'RtfTbr
        '
        Me.RtfTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.RtfTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CmdPrc, Me.CmdLst})
        Me.RtfTbr.Location = New System.Drawing.Point(0, 0)
        Me.RtfTbr.Name = "RtfTbr"
        Me.RtfTbr.Padding = New System.Windows.Forms.Padding(5, 0, 1, 0)
        Me.RtfTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.RtfTbr.Size = New System.Drawing.Size(134, 25)
        Me.RtfTbr.TabIndex = 100
        Me.RtfTbr.Text = "ToolStrip1"
        '
        'CmdPrc
        '
        Me.CmdPrc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdPrc.Image = CType(resources.GetObject("CmdPrc.Image"), System.Drawing.Image)
        Me.CmdPrc.ImageTransparentColor = System.Drawing.Color.White
        Me.CmdPrc.Name = "CmdPrc"
        Me.CmdPrc.Size = New System.Drawing.Size(23, 22)
        Me.CmdPrc.Text = "Process Command"
        '
        'CmdLst
        '
        Me.CmdLst.AutoSize = False
        Me.CmdLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmdLst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdLst.Items.AddRange(New Object() {"Place Leader", "Place Mleader", "Place Mtext", "Update Mtext"})
        Me.CmdLst.Name = "CmdLst"
        Me.CmdLst.Size = New System.Drawing.Size(99, 23)
        '
        'RtfBox
        '
        Me.RtfBox.ContextMenuStrip = Me.EdtMnu
        Me.RtfBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtfBox.Location = New System.Drawing.Point(0, 25)
        Me.RtfBox.Name = "RtfBox"
        Me.RtfBox.Size = New System.Drawing.Size(556, 369)
        Me.RtfBox.TabIndex = 0
        Me.RtfBox.Text = ""
        '
        'FmtBar
        '
        Me.FmtBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FmtBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrNew, Me.TbrOpn, Me.TbrSav, Me.TopOne, Me.TbrUnd, Me.TbrRed, Me.TopFou, Me.TbrSel, Me.TbrPst, Me.TbrCpy, Me.TbrCut, Me.BotTwo, Me.TbrFnt, Me.BotThr, Me.FntBld, Me.FntIta, Me.FntUnd, Me.TopFiv, Me.RtfOut, Me.RtfInd, Me.RtfBul, Me.RtfNum, Me.TopSiz, Me.HlpSho})
        Me.FmtBar.Location = New System.Drawing.Point(0, 0)
        Me.FmtBar.Name = "FmtBar"
        Me.FmtBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.FmtBar.Size = New System.Drawing.Size(556, 25)
        Me.FmtBar.TabIndex = 99
        Me.FmtBar.Text = "ToolStrip1"
        '
        'TbrNew
        '
        Me.TbrNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNew.Image = CType(resources.GetObject("TbrNew.Image"), System.Drawing.Image)
        Me.TbrNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrNew.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrNew.Name = "TbrNew"
        Me.TbrNew.Size = New System.Drawing.Size(23, 22)
        Me.TbrNew.Text = "Clear Content"
        '
        'TbrOpn
        '
        Me.TbrOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrOpn.Image = CType(resources.GetObject("TbrOpn.Image"), System.Drawing.Image)
        Me.TbrOpn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrOpn.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrOpn.Name = "TbrOpn"
        Me.TbrOpn.Size = New System.Drawing.Size(23, 22)
        Me.TbrOpn.Text = "Open"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = CType(resources.GetObject("TbrSav.Image"), System.Drawing.Image)
        Me.TbrSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 22)
        Me.TbrSav.Text = "Save"
        '
        'TopOne
        '
        Me.TopOne.Name = "TopOne"
        Me.TopOne.Size = New System.Drawing.Size(6, 25)
        '
        'TbrUnd
        '
        Me.TbrUnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrUnd.Image = CType(resources.GetObject("TbrUnd.Image"), System.Drawing.Image)
        Me.TbrUnd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrUnd.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrUnd.Name = "TbrUnd"
        Me.TbrUnd.Size = New System.Drawing.Size(23, 22)
        Me.TbrUnd.Text = "Undo"
        '
        'TbrRed
        '
        Me.TbrRed.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrRed.Image = CType(resources.GetObject("TbrRed.Image"), System.Drawing.Image)
        Me.TbrRed.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrRed.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrRed.Name = "TbrRed"
        Me.TbrRed.Size = New System.Drawing.Size(23, 22)
        Me.TbrRed.Text = "Redo"
        '
        'TopFou
        '
        Me.TopFou.Name = "TopFou"
        Me.TopFou.Size = New System.Drawing.Size(6, 25)
        '
        'TbrSel
        '
        Me.TbrSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSel.Image = CType(resources.GetObject("TbrSel.Image"), System.Drawing.Image)
        Me.TbrSel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrSel.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrSel.Name = "TbrSel"
        Me.TbrSel.Size = New System.Drawing.Size(23, 22)
        Me.TbrSel.Text = "Select All"
        '
        'TbrPst
        '
        Me.TbrPst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPst.Image = CType(resources.GetObject("TbrPst.Image"), System.Drawing.Image)
        Me.TbrPst.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPst.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPst.Name = "TbrPst"
        Me.TbrPst.Size = New System.Drawing.Size(23, 22)
        Me.TbrPst.Text = "Paste"
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = CType(resources.GetObject("TbrCpy.Image"), System.Drawing.Image)
        Me.TbrCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 22)
        Me.TbrCpy.Text = "Copy"
        '
        'TbrCut
        '
        Me.TbrCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCut.Image = CType(resources.GetObject("TbrCut.Image"), System.Drawing.Image)
        Me.TbrCut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrCut.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrCut.Name = "TbrCut"
        Me.TbrCut.Size = New System.Drawing.Size(23, 22)
        Me.TbrCut.Text = "Cut"
        '
        'BotTwo
        '
        Me.BotTwo.Name = "BotTwo"
        Me.BotTwo.Size = New System.Drawing.Size(6, 25)
        '
        'TbrFnt
        '
        Me.TbrFnt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrFnt.Image = CType(resources.GetObject("TbrFnt.Image"), System.Drawing.Image)
        Me.TbrFnt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrFnt.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrFnt.Name = "TbrFnt"
        Me.TbrFnt.Size = New System.Drawing.Size(23, 22)
        Me.TbrFnt.Text = "Font ..."
        '
        'BotThr
        '
        Me.BotThr.Name = "BotThr"
        Me.BotThr.Size = New System.Drawing.Size(6, 25)
        '
        'FntBld
        '
        Me.FntBld.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FntBld.Image = CType(resources.GetObject("FntBld.Image"), System.Drawing.Image)
        Me.FntBld.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FntBld.ImageTransparentColor = System.Drawing.Color.White
        Me.FntBld.Name = "FntBld"
        Me.FntBld.Size = New System.Drawing.Size(23, 22)
        Me.FntBld.Text = "Bold"
        '
        'FntIta
        '
        Me.FntIta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FntIta.Image = CType(resources.GetObject("FntIta.Image"), System.Drawing.Image)
        Me.FntIta.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FntIta.ImageTransparentColor = System.Drawing.Color.White
        Me.FntIta.Name = "FntIta"
        Me.FntIta.Size = New System.Drawing.Size(23, 22)
        Me.FntIta.Text = "Italic"
        '
        'FntUnd
        '
        Me.FntUnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FntUnd.Image = CType(resources.GetObject("FntUnd.Image"), System.Drawing.Image)
        Me.FntUnd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FntUnd.ImageTransparentColor = System.Drawing.Color.White
        Me.FntUnd.Name = "FntUnd"
        Me.FntUnd.Size = New System.Drawing.Size(23, 22)
        Me.FntUnd.Text = "Underline"
        '
        'TopFiv
        '
        Me.TopFiv.Name = "TopFiv"
        Me.TopFiv.Size = New System.Drawing.Size(6, 25)
        '
        'RtfOut
        '
        Me.RtfOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RtfOut.Image = CType(resources.GetObject("RtfOut.Image"), System.Drawing.Image)
        Me.RtfOut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RtfOut.ImageTransparentColor = System.Drawing.Color.White
        Me.RtfOut.Name = "RtfOut"
        Me.RtfOut.Size = New System.Drawing.Size(23, 22)
        Me.RtfOut.Text = "Outdent"
        '
        'RtfInd
        '
        Me.RtfInd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RtfInd.Image = CType(resources.GetObject("RtfInd.Image"), System.Drawing.Image)
        Me.RtfInd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RtfInd.ImageTransparentColor = System.Drawing.Color.White
        Me.RtfInd.Name = "RtfInd"
        Me.RtfInd.Size = New System.Drawing.Size(23, 22)
        Me.RtfInd.Text = "Indent"
        '
        'RtfBul
        '
        Me.RtfBul.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RtfBul.Image = CType(resources.GetObject("RtfBul.Image"), System.Drawing.Image)
        Me.RtfBul.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RtfBul.ImageTransparentColor = System.Drawing.Color.White
        Me.RtfBul.Name = "RtfBul"
        Me.RtfBul.Size = New System.Drawing.Size(23, 22)
        Me.RtfBul.Text = "Bullets"
        '
        'RtfNum
        '
        Me.RtfNum.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RtfNum.Image = CType(resources.GetObject("RtfNum.Image"), System.Drawing.Image)
        Me.RtfNum.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RtfNum.ImageTransparentColor = System.Drawing.Color.White
        Me.RtfNum.Name = "RtfNum"
        Me.RtfNum.Size = New System.Drawing.Size(23, 22)
        Me.RtfNum.Text = "Numbers"
        '
        'TopSiz
        '
        Me.TopSiz.Name = "TopSiz"
        Me.TopSiz.Size = New System.Drawing.Size(6, 25)
        '
        'HlpSho
        '
        Me.HlpSho.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HlpSho.Image = CType(resources.GetObject("HlpSho.Image"), System.Drawing.Image)
        Me.HlpSho.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.HlpSho.ImageTransparentColor = System.Drawing.Color.White
        Me.HlpSho.Name = "HlpSho"
        Me.HlpSho.Size = New System.Drawing.Size(23, 22)
        Me.HlpSho.Text = "Help"
        '
        'PrtDia
        '
        Me.PrtDia.Document = Me.PrtDoc
        Me.PrtDia.UseEXDialog = True
        '
        'PsuDia
        '
        Me.PsuDia.Document = Me.PrtDoc
        '
        'PreDia
        '
        Me.PreDia.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PreDia.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PreDia.ClientSize = New System.Drawing.Size(400, 300)
        Me.PreDia.Document = Me.PrtDoc
        Me.PreDia.Enabled = True
        Me.PreDia.Icon = CType(resources.GetObject("PreDia.Icon"), System.Drawing.Icon)
        Me.PreDia.Name = "PrintPreviewDialog1"
        Me.PreDia.Visible = False
        '
        'StaStr
        '
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaLab})
        Me.StaStr.Location = New System.Drawing.Point(3, 395)
        Me.StaStr.Name = "StaStr"
        Me.StaStr.Size = New System.Drawing.Size(694, 22)
        Me.StaStr.SizingGrip = False
        Me.StaStr.TabIndex = 2
        '
        'StaLab
        '
        Me.StaLab.Name = "StaLab"
        Me.StaLab.Size = New System.Drawing.Size(679, 17)
        Me.StaLab.Spring = True
        Me.StaLab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AnnGenNotes
        '
        Me.ClientSize = New System.Drawing.Size(700, 420)
        Me.Controls.Add(Me.SplCon)
        Me.Controls.Add(Me.StaStr)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(710, 250)
        Me.Name = "AnnGenNotes"
        Me.Padding = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac General Notes"
        Me.EdtMnu.ResumeLayout(False)
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel1.PerformLayout()
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.Panel2.PerformLayout()
        Me.SplCon.ResumeLayout(False)
        Me.RtfPan.ResumeLayout(False)
        Me.RtfPan.PerformLayout()
        Me.OptTbr.ResumeLayout(False)
        Me.OptTbr.PerformLayout()
        Me.RtfTbr.ResumeLayout(False)
        Me.RtfTbr.PerformLayout()
        Me.FmtBar.ResumeLayout(False)
        Me.FmtBar.PerformLayout()
        Me.StaStr.ResumeLayout(False)
        Me.StaStr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EdtMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EdtCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EdtCpy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EdtPst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EdtSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EdtSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents RtfTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents RtfBox As System.Windows.Forms.RichTextBox
    Friend WithEvents FmtBar As System.Windows.Forms.ToolStrip
    Friend WithEvents BotTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FntBld As System.Windows.Forms.ToolStripButton
    Friend WithEvents FntIta As System.Windows.Forms.ToolStripButton
    Friend WithEvents FntUnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents BotThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrtDia As System.Windows.Forms.PrintDialog
    Friend WithEvents PrtDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents PsuDia As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PreDia As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents RtfPan As System.Windows.Forms.Panel
    Friend WithEvents TbrNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrOpn As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TopOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrUnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrRed As System.Windows.Forms.ToolStripButton
    Friend WithEvents TopFou As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPst As System.Windows.Forms.ToolStripButton
    Friend WithEvents TopFiv As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RtfOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents RtfInd As System.Windows.Forms.ToolStripButton
    Friend WithEvents RtfBul As System.Windows.Forms.ToolStripButton
    Friend WithEvents TopSiz As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrFnt As System.Windows.Forms.ToolStripButton
    Friend WithEvents HlpSho As System.Windows.Forms.ToolStripButton
    Friend WithEvents RtfGrd As System.Windows.Forms.DataGridView
    Friend WithEvents RtfNum As System.Windows.Forms.ToolStripButton
    Friend WithEvents CmdLst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents CmdPrc As System.Windows.Forms.ToolStripButton
    Friend WithEvents FilNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FilFul As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OptTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents AddLin As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddBul As System.Windows.Forms.ToolStripButton
    Friend WithEvents UseSty As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OrdMtp As System.Windows.Forms.ToolStripButton
    Friend WithEvents OrdMup As System.Windows.Forms.ToolStripButton
    Friend WithEvents OrdMdn As System.Windows.Forms.ToolStripButton
    Friend WithEvents OrdMbt As System.Windows.Forms.ToolStripButton
    Friend WithEvents StaStr As System.Windows.Forms.StatusStrip
    Friend WithEvents StaLab As System.Windows.Forms.ToolStripStatusLabel
End Class

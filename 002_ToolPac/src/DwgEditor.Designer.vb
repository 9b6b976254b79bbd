<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DwgEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DwgEditor))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TooStr = New System.Windows.Forms.StatusStrip()
        Me.StaLab = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.FilOpn = New System.Windows.Forms.ToolStripButton()
        Me.FilSav = New System.Windows.Forms.ToolStripButton()
        Me.TblPrt = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClpCut = New System.Windows.Forms.ToolStripButton()
        Me.ClpCpy = New System.Windows.Forms.ToolStripButton()
        Me.ClpPst = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.OptMnu = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TogArc = New System.Windows.Forms.ToolStripMenuItem()
        Me.TogCir = New System.Windows.Forms.ToolStripMenuItem()
        Me.TogIns = New System.Windows.Forms.ToolStripMenuItem()
        Me.TogLin = New System.Windows.Forms.ToolStripMenuItem()
        Me.TogMtx = New System.Windows.Forms.ToolStripMenuItem()
        Me.TogPnt = New System.Windows.Forms.ToolStripMenuItem()
        Me.TogPln = New System.Windows.Forms.ToolStripMenuItem()
        Me.TogTxt = New System.Windows.Forms.ToolStripMenuItem()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.DwgBak = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreDat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.TabCon = New System.Windows.Forms.TabControl()
        Me.PrpTab = New System.Windows.Forms.TabPage()
        Me.PrpGrd = New System.Windows.Forms.DataGridView()
        Me.PrpTrk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpTit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpSub = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpAut = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpCom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpLsb = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpRev = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpHyp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpCus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ArcTab = New System.Windows.Forms.TabPage()
        Me.ArcGrd = New System.Windows.Forms.DataGridView()
        Me.ArcTrk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ArcCen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ArcBeg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ArcEnd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ArcRad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ArcCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ArcLay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ArcLtp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CirTab = New System.Windows.Forms.TabPage()
        Me.CirGrd = New System.Windows.Forms.DataGridView()
        Me.CirTrk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CirCen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CirRad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CirCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CirLay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CirLtp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InsTab = New System.Windows.Forms.TabPage()
        Me.InsGrd = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Insertion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Rotation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._XScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._YScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._ZScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Attributes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Color = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Layer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinTab = New System.Windows.Forms.TabPage()
        Me.LinGrd = New System.Windows.Forms.DataGridView()
        Me.LinTrk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinBeg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinEnd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MtxTab = New System.Windows.Forms.TabPage()
        Me.MtxGrd = New System.Windows.Forms.DataGridView()
        Me.MtxTrk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MtxCon = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MtxPos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MtxHgt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MtxRot = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MtxWid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntTab = New System.Windows.Forms.TabPage()
        Me.PntGrd = New System.Windows.Forms.DataGridView()
        Me.PntTrk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntCrd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntLay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlnTab = New System.Windows.Forms.TabPage()
        Me.PlnGrd = New System.Windows.Forms.DataGridView()
        Me.PlnTrk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlnCrd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlnElv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlnCls = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.PlnWid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlnLtp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TxtTab = New System.Windows.Forms.TabPage()
        Me.TxtGrd = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TooStr.SuspendLayout()
        Me.TooBar.SuspendLayout()
        Me.TabCon.SuspendLayout()
        Me.PrpTab.SuspendLayout()
        Me.ArcTab.SuspendLayout()
        Me.CirTab.SuspendLayout()
        Me.InsTab.SuspendLayout()
        Me.LinTab.SuspendLayout()
        Me.MtxTab.SuspendLayout()
        Me.PntTab.SuspendLayout()
        Me.PlnTab.SuspendLayout()
        Me.TxtTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'TooStr
        '
        Me.TooStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaLab})
        Me.TooStr.Location = New System.Drawing.Point(3, 548)
        Me.TooStr.Name = "TooStr"
        Me.TooStr.Size = New System.Drawing.Size(786, 22)
        Me.TooStr.SizingGrip = False
        Me.TooStr.TabIndex = 1
        '
        'StaLab
        '
        Me.StaLab.Name = "StaLab"
        Me.StaLab.Size = New System.Drawing.Size(10, 17)
        Me.StaLab.Text = "."
        '
        'TooBar
        '
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FilOpn, Me.FilSav, Me.TblPrt, Me.ToolStripSeparator6, Me.ClpCut, Me.ClpCpy, Me.ClpPst, Me.ToolStripSeparator5, Me.OptMnu, Me.ToolStripSeparator1, Me.ShoHlp})
        Me.TooBar.Location = New System.Drawing.Point(3, 3)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(786, 25)
        Me.TooBar.TabIndex = 0
        '
        'FilOpn
        '
        Me.FilOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FilOpn.Image = CType(resources.GetObject("FilOpn.Image"), System.Drawing.Image)
        Me.FilOpn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FilOpn.ImageTransparentColor = System.Drawing.Color.White
        Me.FilOpn.Name = "FilOpn"
        Me.FilOpn.Size = New System.Drawing.Size(23, 22)
        Me.FilOpn.Text = "Open Drawings ..."
        '
        'FilSav
        '
        Me.FilSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FilSav.Image = CType(resources.GetObject("FilSav.Image"), System.Drawing.Image)
        Me.FilSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FilSav.ImageTransparentColor = System.Drawing.Color.White
        Me.FilSav.Name = "FilSav"
        Me.FilSav.Size = New System.Drawing.Size(23, 22)
        Me.FilSav.Text = "Save & Close"
        '
        'TblPrt
        '
        Me.TblPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblPrt.Image = CType(resources.GetObject("TblPrt.Image"), System.Drawing.Image)
        Me.TblPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TblPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.TblPrt.Name = "TblPrt"
        Me.TblPrt.Size = New System.Drawing.Size(23, 22)
        Me.TblPrt.Text = "Print"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ClpCut
        '
        Me.ClpCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpCut.Image = CType(resources.GetObject("ClpCut.Image"), System.Drawing.Image)
        Me.ClpCut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClpCut.ImageTransparentColor = System.Drawing.Color.White
        Me.ClpCut.Name = "ClpCut"
        Me.ClpCut.Size = New System.Drawing.Size(23, 22)
        Me.ClpCut.Text = "Cut"
        '
        'ClpCpy
        '
        Me.ClpCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpCpy.Image = CType(resources.GetObject("ClpCpy.Image"), System.Drawing.Image)
        Me.ClpCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClpCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.ClpCpy.Name = "ClpCpy"
        Me.ClpCpy.Size = New System.Drawing.Size(23, 22)
        Me.ClpCpy.Text = "Copy"
        '
        'ClpPst
        '
        Me.ClpPst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpPst.Image = CType(resources.GetObject("ClpPst.Image"), System.Drawing.Image)
        Me.ClpPst.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClpPst.ImageTransparentColor = System.Drawing.Color.White
        Me.ClpPst.Name = "ClpPst"
        Me.ClpPst.Size = New System.Drawing.Size(23, 22)
        Me.ClpPst.Text = "Paste"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'OptMnu
        '
        Me.OptMnu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OptMnu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TogArc, Me.TogCir, Me.TogIns, Me.TogLin, Me.TogMtx, Me.TogPnt, Me.TogPln, Me.TogTxt, Me.SepOne, Me.DwgBak, Me.PreDat})
        Me.OptMnu.Image = CType(resources.GetObject("OptMnu.Image"), System.Drawing.Image)
        Me.OptMnu.ImageTransparentColor = System.Drawing.Color.White
        Me.OptMnu.Name = "OptMnu"
        Me.OptMnu.Size = New System.Drawing.Size(29, 22)
        Me.OptMnu.Text = "Options"
        '
        'TogArc
        '
        Me.TogArc.Checked = True
        Me.TogArc.CheckOnClick = True
        Me.TogArc.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogArc.Name = "TogArc"
        Me.TogArc.Size = New System.Drawing.Size(156, 22)
        Me.TogArc.Text = "Arc"
        '
        'TogCir
        '
        Me.TogCir.Checked = True
        Me.TogCir.CheckOnClick = True
        Me.TogCir.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogCir.Name = "TogCir"
        Me.TogCir.Size = New System.Drawing.Size(156, 22)
        Me.TogCir.Text = "Circle"
        '
        'TogIns
        '
        Me.TogIns.Checked = True
        Me.TogIns.CheckOnClick = True
        Me.TogIns.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogIns.Name = "TogIns"
        Me.TogIns.Size = New System.Drawing.Size(156, 22)
        Me.TogIns.Text = "Insert"
        '
        'TogLin
        '
        Me.TogLin.Checked = True
        Me.TogLin.CheckOnClick = True
        Me.TogLin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogLin.Name = "TogLin"
        Me.TogLin.Size = New System.Drawing.Size(156, 22)
        Me.TogLin.Text = "Line"
        '
        'TogMtx
        '
        Me.TogMtx.Checked = True
        Me.TogMtx.CheckOnClick = True
        Me.TogMtx.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogMtx.Name = "TogMtx"
        Me.TogMtx.Size = New System.Drawing.Size(156, 22)
        Me.TogMtx.Text = "Mtext"
        '
        'TogPnt
        '
        Me.TogPnt.Checked = True
        Me.TogPnt.CheckOnClick = True
        Me.TogPnt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogPnt.Name = "TogPnt"
        Me.TogPnt.Size = New System.Drawing.Size(156, 22)
        Me.TogPnt.Text = "Point"
        '
        'TogPln
        '
        Me.TogPln.Checked = True
        Me.TogPln.CheckOnClick = True
        Me.TogPln.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogPln.Name = "TogPln"
        Me.TogPln.Size = New System.Drawing.Size(156, 22)
        Me.TogPln.Text = "Polyline"
        '
        'TogTxt
        '
        Me.TogTxt.Checked = True
        Me.TogTxt.CheckOnClick = True
        Me.TogTxt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogTxt.Name = "TogTxt"
        Me.TogTxt.Size = New System.Drawing.Size(156, 22)
        Me.TogTxt.Text = "Text"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(153, 6)
        '
        'DwgBak
        '
        Me.DwgBak.Checked = True
        Me.DwgBak.CheckOnClick = True
        Me.DwgBak.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DwgBak.Name = "DwgBak"
        Me.DwgBak.Size = New System.Drawing.Size(156, 22)
        Me.DwgBak.Text = "Backup Existing"
        '
        'PreDat
        '
        Me.PreDat.Checked = True
        Me.PreDat.CheckOnClick = True
        Me.PreDat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PreDat.Name = "PreDat"
        Me.PreDat.Size = New System.Drawing.Size(156, 22)
        Me.PreDat.Text = "Preserve Date"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ShoHlp
        '
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), System.Drawing.Image)
        Me.ShoHlp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 22)
        Me.ShoHlp.Text = "Help ..."
        '
        'TabCon
        '
        Me.TabCon.Alignment = System.Windows.Forms.TabAlignment.Right
        Me.TabCon.Controls.Add(Me.PrpTab)
        Me.TabCon.Controls.Add(Me.ArcTab)
        Me.TabCon.Controls.Add(Me.CirTab)
        Me.TabCon.Controls.Add(Me.InsTab)
        Me.TabCon.Controls.Add(Me.LinTab)
        Me.TabCon.Controls.Add(Me.MtxTab)
        Me.TabCon.Controls.Add(Me.PntTab)
        Me.TabCon.Controls.Add(Me.PlnTab)
        Me.TabCon.Controls.Add(Me.TxtTab)
        Me.TabCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCon.Location = New System.Drawing.Point(3, 28)
        Me.TabCon.Multiline = True
        Me.TabCon.Name = "TabCon"
        Me.TabCon.SelectedIndex = 0
        Me.TabCon.Size = New System.Drawing.Size(786, 520)
        Me.TabCon.TabIndex = 0
        '
        'PrpTab
        '
        Me.PrpTab.Controls.Add(Me.PrpGrd)
        Me.PrpTab.Location = New System.Drawing.Point(4, 4)
        Me.PrpTab.Name = "PrpTab"
        Me.PrpTab.Size = New System.Drawing.Size(759, 512)
        Me.PrpTab.TabIndex = 0
        Me.PrpTab.Text = "Properties"
        Me.PrpTab.UseVisualStyleBackColor = True
        '
        'PrpGrd
        '
        Me.PrpGrd.AllowUserToAddRows = False
        Me.PrpGrd.AllowUserToDeleteRows = False
        Me.PrpGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.PrpGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrpGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PrpGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrpGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrpTrk, Me.PrpTit, Me.PrpSub, Me.PrpAut, Me.PrpKey, Me.PrpCom, Me.PrpLsb, Me.PrpRev, Me.PrpHyp, Me.PrpCus})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrpGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PrpGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpGrd.Location = New System.Drawing.Point(0, 0)
        Me.PrpGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpGrd.Name = "PrpGrd"
        Me.PrpGrd.RowHeadersWidth = 21
        Me.PrpGrd.RowTemplate.Height = 18
        Me.PrpGrd.Size = New System.Drawing.Size(759, 512)
        Me.PrpGrd.TabIndex = 3
        '
        'PrpTrk
        '
        Me.PrpTrk.HeaderText = "Tracker"
        Me.PrpTrk.Name = "PrpTrk"
        Me.PrpTrk.Visible = False
        Me.PrpTrk.Width = 68
        '
        'PrpTit
        '
        Me.PrpTit.HeaderText = "Title"
        Me.PrpTit.Name = "PrpTit"
        Me.PrpTit.Width = 60
        '
        'PrpSub
        '
        Me.PrpSub.HeaderText = "Subject"
        Me.PrpSub.Name = "PrpSub"
        Me.PrpSub.Width = 60
        '
        'PrpAut
        '
        Me.PrpAut.HeaderText = "Author"
        Me.PrpAut.Name = "PrpAut"
        Me.PrpAut.Width = 60
        '
        'PrpKey
        '
        Me.PrpKey.HeaderText = "Keywords"
        Me.PrpKey.Name = "PrpKey"
        Me.PrpKey.Width = 60
        '
        'PrpCom
        '
        Me.PrpCom.HeaderText = "Comments"
        Me.PrpCom.Name = "PrpCom"
        Me.PrpCom.Width = 82
        '
        'PrpLsb
        '
        Me.PrpLsb.HeaderText = "LastSavedBy"
        Me.PrpLsb.Name = "PrpLsb"
        Me.PrpLsb.Width = 81
        '
        'PrpRev
        '
        Me.PrpRev.HeaderText = "RevisionNumber"
        Me.PrpRev.Name = "PrpRev"
        Me.PrpRev.Width = 82
        '
        'PrpHyp
        '
        Me.PrpHyp.HeaderText = "HyperlinkBase"
        Me.PrpHyp.Name = "PrpHyp"
        Me.PrpHyp.Width = 81
        '
        'PrpCus
        '
        Me.PrpCus.HeaderText = "Custom"
        Me.PrpCus.Name = "PrpCus"
        Me.PrpCus.Width = 160
        '
        'ArcTab
        '
        Me.ArcTab.Controls.Add(Me.ArcGrd)
        Me.ArcTab.Location = New System.Drawing.Point(4, 4)
        Me.ArcTab.Name = "ArcTab"
        Me.ArcTab.Size = New System.Drawing.Size(759, 512)
        Me.ArcTab.TabIndex = 1
        Me.ArcTab.Text = "Arc"
        Me.ArcTab.UseVisualStyleBackColor = True
        '
        'ArcGrd
        '
        Me.ArcGrd.AllowUserToAddRows = False
        Me.ArcGrd.AllowUserToDeleteRows = False
        Me.ArcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ArcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.ArcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ArcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ArcTrk, Me.ArcCen, Me.ArcBeg, Me.ArcEnd, Me.ArcRad, Me.ArcCol, Me.ArcLay, Me.ArcLtp})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ArcGrd.DefaultCellStyle = DataGridViewCellStyle4
        Me.ArcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ArcGrd.Location = New System.Drawing.Point(0, 0)
        Me.ArcGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.ArcGrd.Name = "ArcGrd"
        Me.ArcGrd.RowHeadersWidth = 21
        Me.ArcGrd.RowTemplate.Height = 18
        Me.ArcGrd.Size = New System.Drawing.Size(759, 512)
        Me.ArcGrd.TabIndex = 4
        '
        'ArcTrk
        '
        Me.ArcTrk.HeaderText = "Tracker"
        Me.ArcTrk.Name = "ArcTrk"
        Me.ArcTrk.Visible = False
        Me.ArcTrk.Width = 68
        '
        'ArcCen
        '
        Me.ArcCen.HeaderText = "Center"
        Me.ArcCen.Name = "ArcCen"
        Me.ArcCen.Width = 105
        '
        'ArcBeg
        '
        Me.ArcBeg.HeaderText = "StartAngle"
        Me.ArcBeg.Name = "ArcBeg"
        Me.ArcBeg.Width = 105
        '
        'ArcEnd
        '
        Me.ArcEnd.HeaderText = "EndAngle"
        Me.ArcEnd.Name = "ArcEnd"
        Me.ArcEnd.Width = 105
        '
        'ArcRad
        '
        Me.ArcRad.HeaderText = "Radius"
        Me.ArcRad.Name = "ArcRad"
        Me.ArcRad.Width = 104
        '
        'ArcCol
        '
        Me.ArcCol.HeaderText = "Color"
        Me.ArcCol.Name = "ArcCol"
        Me.ArcCol.Width = 105
        '
        'ArcLay
        '
        Me.ArcLay.HeaderText = "Layer"
        Me.ArcLay.Name = "ArcLay"
        Me.ArcLay.Width = 105
        '
        'ArcLtp
        '
        Me.ArcLtp.HeaderText = "Linetype"
        Me.ArcLtp.Name = "ArcLtp"
        Me.ArcLtp.Width = 105
        '
        'CirTab
        '
        Me.CirTab.Controls.Add(Me.CirGrd)
        Me.CirTab.Location = New System.Drawing.Point(4, 4)
        Me.CirTab.Name = "CirTab"
        Me.CirTab.Size = New System.Drawing.Size(759, 512)
        Me.CirTab.TabIndex = 2
        Me.CirTab.Text = "Circle"
        Me.CirTab.UseVisualStyleBackColor = True
        '
        'CirGrd
        '
        Me.CirGrd.AllowUserToAddRows = False
        Me.CirGrd.AllowUserToDeleteRows = False
        Me.CirGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CirGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.CirGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CirGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CirTrk, Me.CirCen, Me.CirRad, Me.CirCol, Me.CirLay, Me.CirLtp})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CirGrd.DefaultCellStyle = DataGridViewCellStyle6
        Me.CirGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CirGrd.Location = New System.Drawing.Point(0, 0)
        Me.CirGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.CirGrd.Name = "CirGrd"
        Me.CirGrd.RowHeadersWidth = 21
        Me.CirGrd.RowTemplate.Height = 18
        Me.CirGrd.Size = New System.Drawing.Size(759, 512)
        Me.CirGrd.TabIndex = 5
        '
        'CirTrk
        '
        Me.CirTrk.HeaderText = "Tracker"
        Me.CirTrk.Name = "CirTrk"
        Me.CirTrk.Visible = False
        Me.CirTrk.Width = 68
        '
        'CirCen
        '
        Me.CirCen.HeaderText = "Center"
        Me.CirCen.Name = "CirCen"
        Me.CirCen.Width = 146
        '
        'CirRad
        '
        Me.CirRad.HeaderText = "Radius"
        Me.CirRad.Name = "CirRad"
        Me.CirRad.Width = 147
        '
        'CirCol
        '
        Me.CirCol.HeaderText = "Color"
        Me.CirCol.Name = "CirCol"
        Me.CirCol.Width = 146
        '
        'CirLay
        '
        Me.CirLay.HeaderText = "Layer"
        Me.CirLay.Name = "CirLay"
        Me.CirLay.Width = 147
        '
        'CirLtp
        '
        Me.CirLtp.HeaderText = "Linetype"
        Me.CirLtp.Name = "CirLtp"
        Me.CirLtp.Width = 148
        '
        'InsTab
        '
        Me.InsTab.Controls.Add(Me.InsGrd)
        Me.InsTab.Location = New System.Drawing.Point(4, 4)
        Me.InsTab.Name = "InsTab"
        Me.InsTab.Size = New System.Drawing.Size(759, 512)
        Me.InsTab.TabIndex = 3
        Me.InsTab.Text = "Insert"
        Me.InsTab.UseVisualStyleBackColor = True
        '
        'InsGrd
        '
        Me.InsGrd.AllowUserToAddRows = False
        Me.InsGrd.AllowUserToDeleteRows = False
        Me.InsGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.InsGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.InsGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.InsGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.InsGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me._Insertion, Me._Rotation, Me._XScale, Me._YScale, Me._ZScale, Me._Attributes, Me._Color, Me._Layer})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.InsGrd.DefaultCellStyle = DataGridViewCellStyle8
        Me.InsGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InsGrd.Location = New System.Drawing.Point(0, 0)
        Me.InsGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.InsGrd.Name = "InsGrd"
        Me.InsGrd.RowHeadersWidth = 21
        Me.InsGrd.RowTemplate.Height = 18
        Me.InsGrd.Size = New System.Drawing.Size(759, 512)
        Me.InsGrd.TabIndex = 4
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Tracker"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Visible = False
        Me.DataGridViewTextBoxColumn1.Width = 68
        '
        '_Insertion
        '
        Me._Insertion.HeaderText = "Insertion"
        Me._Insertion.Name = "_Insertion"
        Me._Insertion.Width = 120
        '
        '_Rotation
        '
        Me._Rotation.HeaderText = "Rotation"
        Me._Rotation.Name = "_Rotation"
        Me._Rotation.Width = 60
        '
        '_XScale
        '
        Me._XScale.HeaderText = "XScale"
        Me._XScale.Name = "_XScale"
        Me._XScale.Width = 60
        '
        '_YScale
        '
        Me._YScale.HeaderText = "YScale"
        Me._YScale.Name = "_YScale"
        Me._YScale.Width = 60
        '
        '_ZScale
        '
        Me._ZScale.HeaderText = "ZScale"
        Me._ZScale.Name = "_ZScale"
        Me._ZScale.Width = 60
        '
        '_Attributes
        '
        Me._Attributes.HeaderText = "Attributes"
        Me._Attributes.Name = "_Attributes"
        Me._Attributes.Width = 210
        '
        '_Color
        '
        Me._Color.HeaderText = "Color"
        Me._Color.Name = "_Color"
        Me._Color.Width = 60
        '
        '_Layer
        '
        Me._Layer.HeaderText = "Layer"
        Me._Layer.Name = "_Layer"
        Me._Layer.Width = 93
        '
        'LinTab
        '
        Me.LinTab.Controls.Add(Me.LinGrd)
        Me.LinTab.Location = New System.Drawing.Point(4, 4)
        Me.LinTab.Name = "LinTab"
        Me.LinTab.Size = New System.Drawing.Size(759, 512)
        Me.LinTab.TabIndex = 4
        Me.LinTab.Text = "Line"
        Me.LinTab.UseVisualStyleBackColor = True
        '
        'LinGrd
        '
        Me.LinGrd.AllowUserToAddRows = False
        Me.LinGrd.AllowUserToDeleteRows = False
        Me.LinGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LinGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.LinGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LinTrk, Me.LinBeg, Me.LinEnd, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7})
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LinGrd.DefaultCellStyle = DataGridViewCellStyle10
        Me.LinGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LinGrd.Location = New System.Drawing.Point(0, 0)
        Me.LinGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.LinGrd.Name = "LinGrd"
        Me.LinGrd.RowHeadersWidth = 21
        Me.LinGrd.RowTemplate.Height = 18
        Me.LinGrd.Size = New System.Drawing.Size(759, 512)
        Me.LinGrd.TabIndex = 6
        '
        'LinTrk
        '
        Me.LinTrk.HeaderText = "Tracker"
        Me.LinTrk.Name = "LinTrk"
        Me.LinTrk.Visible = False
        Me.LinTrk.Width = 68
        '
        'LinBeg
        '
        Me.LinBeg.HeaderText = "StartPoint"
        Me.LinBeg.Name = "LinBeg"
        Me.LinBeg.Width = 146
        '
        'LinEnd
        '
        Me.LinEnd.HeaderText = "EndPoint"
        Me.LinEnd.Name = "LinEnd"
        Me.LinEnd.Width = 147
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Color"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 146
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Layer"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Width = 147
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Linetype"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Width = 148
        '
        'MtxTab
        '
        Me.MtxTab.Controls.Add(Me.MtxGrd)
        Me.MtxTab.Location = New System.Drawing.Point(4, 4)
        Me.MtxTab.Name = "MtxTab"
        Me.MtxTab.Size = New System.Drawing.Size(759, 512)
        Me.MtxTab.TabIndex = 5
        Me.MtxTab.Text = "Mtext"
        Me.MtxTab.UseVisualStyleBackColor = True
        '
        'MtxGrd
        '
        Me.MtxGrd.AllowUserToAddRows = False
        Me.MtxGrd.AllowUserToDeleteRows = False
        Me.MtxGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.MtxGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MtxGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.MtxGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MtxGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.MtxTrk, Me.MtxCon, Me.MtxPos, Me.MtxHgt, Me.MtxRot, Me.MtxWid, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13})
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MtxGrd.DefaultCellStyle = DataGridViewCellStyle12
        Me.MtxGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MtxGrd.Location = New System.Drawing.Point(0, 0)
        Me.MtxGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.MtxGrd.Name = "MtxGrd"
        Me.MtxGrd.RowHeadersWidth = 21
        Me.MtxGrd.RowTemplate.Height = 18
        Me.MtxGrd.Size = New System.Drawing.Size(759, 512)
        Me.MtxGrd.TabIndex = 5
        '
        'MtxTrk
        '
        Me.MtxTrk.HeaderText = "Tracker"
        Me.MtxTrk.Name = "MtxTrk"
        Me.MtxTrk.Visible = False
        Me.MtxTrk.Width = 68
        '
        'MtxCon
        '
        Me.MtxCon.HeaderText = "Contents"
        Me.MtxCon.Name = "MtxCon"
        Me.MtxCon.Width = 105
        '
        'MtxPos
        '
        Me.MtxPos.HeaderText = "Position"
        Me.MtxPos.Name = "MtxPos"
        Me.MtxPos.Width = 104
        '
        'MtxHgt
        '
        Me.MtxHgt.HeaderText = "Height"
        Me.MtxHgt.Name = "MtxHgt"
        Me.MtxHgt.Width = 105
        '
        'MtxRot
        '
        Me.MtxRot.HeaderText = "Rotation"
        Me.MtxRot.Name = "MtxRot"
        Me.MtxRot.Width = 104
        '
        'MtxWid
        '
        Me.MtxWid.HeaderText = "Width"
        Me.MtxWid.Name = "MtxWid"
        Me.MtxWid.Width = 105
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Color"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.Width = 106
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Layer"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.Width = 105
        '
        'PntTab
        '
        Me.PntTab.Controls.Add(Me.PntGrd)
        Me.PntTab.Location = New System.Drawing.Point(4, 4)
        Me.PntTab.Name = "PntTab"
        Me.PntTab.Size = New System.Drawing.Size(759, 512)
        Me.PntTab.TabIndex = 6
        Me.PntTab.Text = "Point"
        Me.PntTab.UseVisualStyleBackColor = True
        '
        'PntGrd
        '
        Me.PntGrd.AllowUserToAddRows = False
        Me.PntGrd.AllowUserToDeleteRows = False
        Me.PntGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PntGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.PntGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PntGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PntTrk, Me.PntCrd, Me.PntCol, Me.PntLay})
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PntGrd.DefaultCellStyle = DataGridViewCellStyle14
        Me.PntGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntGrd.Location = New System.Drawing.Point(0, 0)
        Me.PntGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.PntGrd.Name = "PntGrd"
        Me.PntGrd.RowHeadersWidth = 21
        Me.PntGrd.RowTemplate.Height = 18
        Me.PntGrd.Size = New System.Drawing.Size(759, 512)
        Me.PntGrd.TabIndex = 5
        '
        'PntTrk
        '
        Me.PntTrk.HeaderText = "Tracker"
        Me.PntTrk.Name = "PntTrk"
        Me.PntTrk.Visible = False
        Me.PntTrk.Width = 68
        '
        'PntCrd
        '
        Me.PntCrd.HeaderText = "Coordinates"
        Me.PntCrd.Name = "PntCrd"
        Me.PntCrd.Width = 300
        '
        'PntCol
        '
        Me.PntCol.HeaderText = "Color"
        Me.PntCol.Name = "PntCol"
        Me.PntCol.Width = 50
        '
        'PntLay
        '
        Me.PntLay.HeaderText = "Layer"
        Me.PntLay.Name = "PntLay"
        Me.PntLay.Width = 200
        '
        'PlnTab
        '
        Me.PlnTab.Controls.Add(Me.PlnGrd)
        Me.PlnTab.Location = New System.Drawing.Point(4, 4)
        Me.PlnTab.Name = "PlnTab"
        Me.PlnTab.Size = New System.Drawing.Size(759, 512)
        Me.PlnTab.TabIndex = 7
        Me.PlnTab.Text = "Polyline"
        Me.PlnTab.UseVisualStyleBackColor = True
        '
        'PlnGrd
        '
        Me.PlnGrd.AllowUserToAddRows = False
        Me.PlnGrd.AllowUserToDeleteRows = False
        Me.PlnGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.PlnGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PlnGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.PlnGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PlnGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PlnTrk, Me.PlnCrd, Me.PlnElv, Me.PlnCls, Me.PlnWid, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn8, Me.PlnLtp})
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PlnGrd.DefaultCellStyle = DataGridViewCellStyle16
        Me.PlnGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlnGrd.Location = New System.Drawing.Point(0, 0)
        Me.PlnGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.PlnGrd.Name = "PlnGrd"
        Me.PlnGrd.RowHeadersWidth = 21
        Me.PlnGrd.RowTemplate.Height = 18
        Me.PlnGrd.Size = New System.Drawing.Size(759, 512)
        Me.PlnGrd.TabIndex = 6
        '
        'PlnTrk
        '
        Me.PlnTrk.HeaderText = "Tracker"
        Me.PlnTrk.Name = "PlnTrk"
        Me.PlnTrk.Visible = False
        Me.PlnTrk.Width = 68
        '
        'PlnCrd
        '
        Me.PlnCrd.HeaderText = "Coordinates"
        Me.PlnCrd.Name = "PlnCrd"
        Me.PlnCrd.Width = 300
        '
        'PlnElv
        '
        Me.PlnElv.HeaderText = "Elevation"
        Me.PlnElv.Name = "PlnElv"
        Me.PlnElv.Width = 76
        '
        'PlnCls
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle17.NullValue = False
        Me.PlnCls.DefaultCellStyle = DataGridViewCellStyle17
        Me.PlnCls.HeaderText = "Closed"
        Me.PlnCls.Name = "PlnCls"
        Me.PlnCls.Width = 45
        '
        'PlnWid
        '
        Me.PlnWid.HeaderText = "Width"
        Me.PlnWid.Name = "PlnWid"
        Me.PlnWid.Width = 60
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Color"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 57
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Layer"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Width = 59
        '
        'PlnLtp
        '
        Me.PlnLtp.HeaderText = "Linetype"
        Me.PlnLtp.Name = "PlnLtp"
        Me.PlnLtp.Width = 73
        '
        'TxtTab
        '
        Me.TxtTab.Controls.Add(Me.TxtGrd)
        Me.TxtTab.Location = New System.Drawing.Point(4, 4)
        Me.TxtTab.Name = "TxtTab"
        Me.TxtTab.Size = New System.Drawing.Size(759, 512)
        Me.TxtTab.TabIndex = 8
        Me.TxtTab.Text = "Text"
        Me.TxtTab.UseVisualStyleBackColor = True
        '
        'TxtGrd
        '
        Me.TxtGrd.AllowUserToAddRows = False
        Me.TxtGrd.AllowUserToDeleteRows = False
        Me.TxtGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TxtGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.TxtGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TxtGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16})
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TxtGrd.DefaultCellStyle = DataGridViewCellStyle19
        Me.TxtGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TxtGrd.Location = New System.Drawing.Point(0, 0)
        Me.TxtGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.TxtGrd.Name = "TxtGrd"
        Me.TxtGrd.RowHeadersWidth = 21
        Me.TxtGrd.RowTemplate.Height = 18
        Me.TxtGrd.Size = New System.Drawing.Size(759, 512)
        Me.TxtGrd.TabIndex = 6
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Tracker"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Visible = False
        Me.DataGridViewTextBoxColumn2.Width = 68
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Contents"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 300
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Position"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.Width = 69
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Height"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.Width = 63
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Rotation"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.Width = 73
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Width"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.Width = 60
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Color"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.Width = 57
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Layer"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.Width = 59
        '
        'DwgEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me.TabCon)
        Me.Controls.Add(Me.TooBar)
        Me.Controls.Add(Me.TooStr)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DwgEditor"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Drawing Edit"
        Me.TooStr.ResumeLayout(False)
        Me.TooStr.PerformLayout()
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.TabCon.ResumeLayout(False)
        Me.PrpTab.ResumeLayout(False)
        Me.ArcTab.ResumeLayout(False)
        Me.CirTab.ResumeLayout(False)
        Me.InsTab.ResumeLayout(False)
        Me.LinTab.ResumeLayout(False)
        Me.MtxTab.ResumeLayout(False)
        Me.PntTab.ResumeLayout(False)
        Me.PlnTab.ResumeLayout(False)
        Me.TxtTab.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TooBar As System.Windows.Forms.ToolStrip
    Friend WithEvents FilOpn As System.Windows.Forms.ToolStripButton
    Friend WithEvents FilSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TblPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ClpCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClpCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClpPst As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TooStr As System.Windows.Forms.StatusStrip
    Friend WithEvents StaLab As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TabCon As System.Windows.Forms.TabControl
    Friend WithEvents PrpTab As System.Windows.Forms.TabPage
    Friend WithEvents PrpGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ArcTab As System.Windows.Forms.TabPage
    Friend WithEvents CirTab As System.Windows.Forms.TabPage
    Friend WithEvents InsTab As System.Windows.Forms.TabPage
    Friend WithEvents LinTab As System.Windows.Forms.TabPage
    Friend WithEvents MtxTab As System.Windows.Forms.TabPage
    Friend WithEvents PntTab As System.Windows.Forms.TabPage
    Friend WithEvents PlnTab As System.Windows.Forms.TabPage
    Friend WithEvents TxtTab As System.Windows.Forms.TabPage
    Friend WithEvents OptMnu As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TogArc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogCir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogIns As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogLin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogMtx As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogPnt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogPln As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogTxt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InsGrd As System.Windows.Forms.DataGridView
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DwgBak As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PreDat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ArcTrk As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ArcCen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ArcBeg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ArcEnd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ArcRad As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ArcCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ArcLay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ArcLtp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CirGrd As System.Windows.Forms.DataGridView
    Friend WithEvents CirTrk As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CirCen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CirRad As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CirCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CirLay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CirLtp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LinGrd As System.Windows.Forms.DataGridView
    Friend WithEvents LinTrk As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LinBeg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LinEnd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PlnGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TxtGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PntTrk As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntCrd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntLay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlnTrk As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlnCrd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlnElv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlnCls As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents PlnWid As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlnLtp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpTrk As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpTit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpSub As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpAut As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpCom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpLsb As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpRev As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpHyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpCus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Insertion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Rotation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _XScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _YScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _ZScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Attributes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Color As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Layer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MtxGrd As System.Windows.Forms.DataGridView
    Friend WithEvents MtxTrk As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MtxCon As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MtxPos As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MtxHgt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MtxRot As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MtxWid As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn

End Class

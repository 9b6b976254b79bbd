<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ObjGroupDia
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ObjGroupDia))
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.LftBar = New System.Windows.Forms.ToolStrip()
        Me.GrpNew = New System.Windows.Forms.ToolStripButton()
        Me.GrpAll = New System.Windows.Forms.ToolStripButton()
        Me.GrpNon = New System.Windows.Forms.ToolStripButton()
        Me.GrpDel = New System.Windows.Forms.ToolStripButton()
        Me.LftOne = New System.Windows.Forms.ToolStripSeparator()
        Me.ObjAdd = New System.Windows.Forms.ToolStripButton()
        Me.ObjDel = New System.Windows.Forms.ToolStripButton()
        Me.GrpMrk = New System.Windows.Forms.ToolStripButton()
        Me.OrdSho = New System.Windows.Forms.ToolStripButton()
        Me.LftTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.IncUnn = New System.Windows.Forms.ToolStripButton()
        Me.FndNam = New System.Windows.Forms.ToolStripButton()
        Me.ZomExt = New System.Windows.Forms.ToolStripButton()
        Me.ObjLit = New System.Windows.Forms.ToolStripButton()
        Me.ObjSel = New System.Windows.Forms.ToolStripButton()
        Me.ObjLst = New System.Windows.Forms.ToolStripButton()
        Me.LftThr = New System.Windows.Forms.ToolStripSeparator()
        Me.GrpBak = New System.Windows.Forms.ToolStripButton()
        Me.GrpRes = New System.Windows.Forms.ToolStripButton()
        Me.LftFou = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.LftFiv = New System.Windows.Forms.ToolStripSeparator()
        Me.GrpVar = New System.Windows.Forms.ToolStripComboBox()
        Me.TooDot = New System.Windows.Forms.ToolStripButton()
        Me.GrpGrd = New System.Windows.Forms.DataGridView()
        Me.ColKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColAno = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColSel = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColItm = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColDes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.OrdLst = New System.Windows.Forms.ListBox()
        Me.RgtBar = New System.Windows.Forms.ToolStrip()
        Me.OrdUpd = New System.Windows.Forms.ToolStripButton()
        Me.RgtOne = New System.Windows.Forms.ToolStripSeparator()
        Me.OrdMup = New System.Windows.Forms.ToolStripButton()
        Me.OrdMdn = New System.Windows.Forms.ToolStripButton()
        Me.RgtTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.OrdRev = New System.Windows.Forms.ToolStripButton()
        Me.OrdSrt = New System.Windows.Forms.ToolStripButton()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SplCon = New System.Windows.Forms.SplitContainer()
        Me.LftBar.SuspendLayout()
        CType(Me.GrpGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BtnLyo.SuspendLayout()
        Me.RgtBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.SuspendLayout()
        '
        'LftBar
        '
        Me.LftBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.LftBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GrpNew, Me.GrpAll, Me.GrpNon, Me.GrpDel, Me.LftOne, Me.ObjAdd, Me.ObjDel, Me.GrpMrk, Me.OrdSho, Me.LftTwo, Me.IncUnn, Me.FndNam, Me.ZomExt, Me.ObjLit, Me.ObjSel, Me.ObjLst, Me.LftThr, Me.GrpBak, Me.GrpRes, Me.LftFou, Me.TbrCpy, Me.LftFiv, Me.GrpVar, Me.TooDot})
        Me.LftBar.Location = New System.Drawing.Point(0, 0)
        Me.LftBar.Name = "LftBar"
        Me.LftBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.LftBar.Size = New System.Drawing.Size(564, 25)
        Me.LftBar.TabIndex = 3
        Me.LftBar.Text = "ToolStrip1"
        '
        'GrpNew
        '
        Me.GrpNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrpNew.Image = CType(resources.GetObject("GrpNew.Image"), System.Drawing.Image)
        Me.GrpNew.ImageTransparentColor = System.Drawing.Color.White
        Me.GrpNew.Name = "GrpNew"
        Me.GrpNew.Size = New System.Drawing.Size(23, 22)
        Me.GrpNew.Text = "Create a new group"
        '
        'GrpAll
        '
        Me.GrpAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrpAll.Image = CType(resources.GetObject("GrpAll.Image"), System.Drawing.Image)
        Me.GrpAll.ImageTransparentColor = System.Drawing.Color.White
        Me.GrpAll.Name = "GrpAll"
        Me.GrpAll.Size = New System.Drawing.Size(23, 22)
        Me.GrpAll.Text = "Select All Groups"
        '
        'GrpNon
        '
        Me.GrpNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrpNon.Image = CType(resources.GetObject("GrpNon.Image"), System.Drawing.Image)
        Me.GrpNon.ImageTransparentColor = System.Drawing.Color.White
        Me.GrpNon.Name = "GrpNon"
        Me.GrpNon.Size = New System.Drawing.Size(23, 22)
        Me.GrpNon.Text = "Clear All Groups"
        '
        'GrpDel
        '
        Me.GrpDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrpDel.Image = CType(resources.GetObject("GrpDel.Image"), System.Drawing.Image)
        Me.GrpDel.ImageTransparentColor = System.Drawing.Color.White
        Me.GrpDel.Name = "GrpDel"
        Me.GrpDel.Size = New System.Drawing.Size(23, 22)
        Me.GrpDel.Text = "Delete selected groups"
        '
        'LftOne
        '
        Me.LftOne.Name = "LftOne"
        Me.LftOne.Size = New System.Drawing.Size(6, 25)
        '
        'ObjAdd
        '
        Me.ObjAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ObjAdd.Image = CType(resources.GetObject("ObjAdd.Image"), System.Drawing.Image)
        Me.ObjAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.ObjAdd.Name = "ObjAdd"
        Me.ObjAdd.Size = New System.Drawing.Size(23, 22)
        Me.ObjAdd.Text = "Add Objects"
        '
        'ObjDel
        '
        Me.ObjDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ObjDel.Image = CType(resources.GetObject("ObjDel.Image"), System.Drawing.Image)
        Me.ObjDel.ImageTransparentColor = System.Drawing.Color.White
        Me.ObjDel.Name = "ObjDel"
        Me.ObjDel.Size = New System.Drawing.Size(23, 22)
        Me.ObjDel.Text = "Remove Objects"
        '
        'GrpMrk
        '
        Me.GrpMrk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrpMrk.Image = CType(resources.GetObject("GrpMrk.Image"), System.Drawing.Image)
        Me.GrpMrk.ImageTransparentColor = System.Drawing.Color.White
        Me.GrpMrk.Name = "GrpMrk"
        Me.GrpMrk.Size = New System.Drawing.Size(23, 22)
        Me.GrpMrk.Text = "Mark beginning point for future group"
        '
        'OrdSho
        '
        Me.OrdSho.CheckOnClick = True
        Me.OrdSho.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdSho.Image = CType(resources.GetObject("OrdSho.Image"), System.Drawing.Image)
        Me.OrdSho.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdSho.Name = "OrdSho"
        Me.OrdSho.Size = New System.Drawing.Size(23, 22)
        Me.OrdSho.Text = "Show object order panel"
        '
        'LftTwo
        '
        Me.LftTwo.Name = "LftTwo"
        Me.LftTwo.Size = New System.Drawing.Size(6, 25)
        '
        'IncUnn
        '
        Me.IncUnn.CheckOnClick = True
        Me.IncUnn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IncUnn.Image = CType(resources.GetObject("IncUnn.Image"), System.Drawing.Image)
        Me.IncUnn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.IncUnn.ImageTransparentColor = System.Drawing.Color.White
        Me.IncUnn.Name = "IncUnn"
        Me.IncUnn.Size = New System.Drawing.Size(23, 22)
        Me.IncUnn.Text = "Include unnamed (anonymous) groups"
        '
        'FndNam
        '
        Me.FndNam.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FndNam.Image = CType(resources.GetObject("FndNam.Image"), System.Drawing.Image)
        Me.FndNam.ImageTransparentColor = System.Drawing.Color.White
        Me.FndNam.Name = "FndNam"
        Me.FndNam.Size = New System.Drawing.Size(23, 22)
        Me.FndNam.Text = "Find the group(s) an object belongs to"
        '
        'ZomExt
        '
        Me.ZomExt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZomExt.Image = CType(resources.GetObject("ZomExt.Image"), System.Drawing.Image)
        Me.ZomExt.ImageTransparentColor = System.Drawing.Color.White
        Me.ZomExt.Name = "ZomExt"
        Me.ZomExt.Size = New System.Drawing.Size(23, 22)
        Me.ZomExt.Text = "Zoom to extents of group objects"
        '
        'ObjLit
        '
        Me.ObjLit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ObjLit.Image = CType(resources.GetObject("ObjLit.Image"), System.Drawing.Image)
        Me.ObjLit.ImageTransparentColor = System.Drawing.Color.White
        Me.ObjLit.Name = "ObjLit"
        Me.ObjLit.Size = New System.Drawing.Size(23, 22)
        Me.ObjLit.Text = "Highlight objects assigned to selected groups"
        '
        'ObjSel
        '
        Me.ObjSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ObjSel.Image = CType(resources.GetObject("ObjSel.Image"), System.Drawing.Image)
        Me.ObjSel.ImageTransparentColor = System.Drawing.Color.White
        Me.ObjSel.Name = "ObjSel"
        Me.ObjSel.Size = New System.Drawing.Size(23, 22)
        Me.ObjSel.Text = "Set group objects as current selection"
        '
        'ObjLst
        '
        Me.ObjLst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ObjLst.Image = CType(resources.GetObject("ObjLst.Image"), System.Drawing.Image)
        Me.ObjLst.ImageTransparentColor = System.Drawing.Color.White
        Me.ObjLst.Name = "ObjLst"
        Me.ObjLst.Size = New System.Drawing.Size(23, 22)
        Me.ObjLst.Text = "List objects in selected groups"
        '
        'LftThr
        '
        Me.LftThr.Name = "LftThr"
        Me.LftThr.Size = New System.Drawing.Size(6, 25)
        '
        'GrpBak
        '
        Me.GrpBak.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrpBak.Image = CType(resources.GetObject("GrpBak.Image"), System.Drawing.Image)
        Me.GrpBak.ImageTransparentColor = System.Drawing.Color.White
        Me.GrpBak.Name = "GrpBak"
        Me.GrpBak.Size = New System.Drawing.Size(23, 22)
        Me.GrpBak.Text = "Backup group information to objects"
        '
        'GrpRes
        '
        Me.GrpRes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrpRes.Image = CType(resources.GetObject("GrpRes.Image"), System.Drawing.Image)
        Me.GrpRes.ImageTransparentColor = System.Drawing.Color.White
        Me.GrpRes.Name = "GrpRes"
        Me.GrpRes.Size = New System.Drawing.Size(23, 22)
        Me.GrpRes.Text = "Restore groups from objects"
        '
        'LftFou
        '
        Me.LftFou.Name = "LftFou"
        Me.LftFou.Size = New System.Drawing.Size(6, 25)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = CType(resources.GetObject("TbrCpy.Image"), System.Drawing.Image)
        Me.TbrCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 22)
        Me.TbrCpy.Text = "Copy group data to clipboard"
        '
        'LftFiv
        '
        Me.LftFiv.Name = "LftFiv"
        Me.LftFiv.Size = New System.Drawing.Size(6, 25)
        '
        'GrpVar
        '
        Me.GrpVar.AutoSize = False
        Me.GrpVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GrpVar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpVar.Items.AddRange(New Object() {"All Off", "Group On", "Hatch On", "Group & Hatch On"})
        Me.GrpVar.Name = "GrpVar"
        Me.GrpVar.Size = New System.Drawing.Size(129, 23)
        Me.GrpVar.ToolTipText = "PICKSTYLE Variable Setting (Group Behavior)"
        '
        'TooDot
        '
        Me.TooDot.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TooDot.Image = CType(resources.GetObject("TooDot.Image"), System.Drawing.Image)
        Me.TooDot.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TooDot.ImageTransparentColor = System.Drawing.Color.White
        Me.TooDot.Name = "TooDot"
        Me.TooDot.Size = New System.Drawing.Size(67, 20)
        Me.TooDot.Text = "AlreMex"
        Me.TooDot.ToolTipText = "Redefining AutoCAD Productivity"
        Me.TooDot.Visible = False
        '
        'GrpGrd
        '
        Me.GrpGrd.AllowUserToAddRows = False
        Me.GrpGrd.AllowUserToDeleteRows = False
        Me.GrpGrd.AllowUserToResizeRows = False
        Me.GrpGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GrpGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.GrpGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrpGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColKey, Me.ColNam, Me.ColAno, Me.ColSel, Me.ColItm, Me.ColDes})
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrpGrd.DefaultCellStyle = DataGridViewCellStyle16
        Me.GrpGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpGrd.Location = New System.Drawing.Point(0, 25)
        Me.GrpGrd.Name = "GrpGrd"
        Me.GrpGrd.RowHeadersWidth = 26
        Me.GrpGrd.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.GrpGrd.RowTemplate.Height = 20
        Me.GrpGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GrpGrd.Size = New System.Drawing.Size(564, 391)
        Me.GrpGrd.TabIndex = 1
        '
        'ColKey
        '
        Me.ColKey.HeaderText = "Key"
        Me.ColKey.Name = "ColKey"
        Me.ColKey.Visible = False
        '
        'ColNam
        '
        Me.ColNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ColNam.HeaderText = "Name"
        Me.ColNam.Name = "ColNam"
        Me.ColNam.Width = 59
        '
        'ColAno
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle14.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle14.NullValue = False
        Me.ColAno.DefaultCellStyle = DataGridViewCellStyle14
        Me.ColAno.HeaderText = "Anonymous"
        Me.ColAno.Name = "ColAno"
        Me.ColAno.ReadOnly = True
        Me.ColAno.Width = 70
        '
        'ColSel
        '
        Me.ColSel.HeaderText = "Selectable"
        Me.ColSel.Name = "ColSel"
        Me.ColSel.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColSel.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColSel.Width = 70
        '
        'ColItm
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle15.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ColItm.DefaultCellStyle = DataGridViewCellStyle15
        Me.ColItm.HeaderText = "Items"
        Me.ColItm.Name = "ColItm"
        Me.ColItm.ReadOnly = True
        Me.ColItm.Width = 50
        '
        'ColDes
        '
        Me.ColDes.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColDes.HeaderText = "Description"
        Me.ColDes.Name = "ColDes"
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(95, 26)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(104, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(95, 26)
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(216, 425)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(304, 32)
        Me.BtnLyo.TabIndex = 3
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(205, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(96, 26)
        Me.ShoHlp.TabIndex = 2
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'OrdLst
        '
        Me.OrdLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OrdLst.FormattingEnabled = True
        Me.OrdLst.Location = New System.Drawing.Point(0, 25)
        Me.OrdLst.Name = "OrdLst"
        Me.OrdLst.Size = New System.Drawing.Size(163, 391)
        Me.OrdLst.TabIndex = 4
        '
        'RgtBar
        '
        Me.RgtBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.RgtBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OrdUpd, Me.RgtOne, Me.OrdMup, Me.OrdMdn, Me.RgtTwo, Me.OrdRev, Me.OrdSrt})
        Me.RgtBar.Location = New System.Drawing.Point(0, 0)
        Me.RgtBar.Name = "RgtBar"
        Me.RgtBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.RgtBar.Size = New System.Drawing.Size(163, 25)
        Me.RgtBar.TabIndex = 4
        Me.RgtBar.Text = "ToolStrip1"
        '
        'OrdUpd
        '
        Me.OrdUpd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdUpd.Image = CType(resources.GetObject("OrdUpd.Image"), System.Drawing.Image)
        Me.OrdUpd.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdUpd.Name = "OrdUpd"
        Me.OrdUpd.Size = New System.Drawing.Size(23, 22)
        Me.OrdUpd.Text = "Accept changes to order information"
        '
        'RgtOne
        '
        Me.RgtOne.Name = "RgtOne"
        Me.RgtOne.Size = New System.Drawing.Size(6, 25)
        '
        'OrdMup
        '
        Me.OrdMup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdMup.Image = CType(resources.GetObject("OrdMup.Image"), System.Drawing.Image)
        Me.OrdMup.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdMup.Name = "OrdMup"
        Me.OrdMup.Size = New System.Drawing.Size(23, 22)
        Me.OrdMup.Text = "Move object up in list"
        '
        'OrdMdn
        '
        Me.OrdMdn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdMdn.Image = CType(resources.GetObject("OrdMdn.Image"), System.Drawing.Image)
        Me.OrdMdn.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdMdn.Name = "OrdMdn"
        Me.OrdMdn.Size = New System.Drawing.Size(23, 22)
        Me.OrdMdn.Text = "Move object down in list"
        '
        'RgtTwo
        '
        Me.RgtTwo.Name = "RgtTwo"
        Me.RgtTwo.Size = New System.Drawing.Size(6, 25)
        '
        'OrdRev
        '
        Me.OrdRev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdRev.Image = CType(resources.GetObject("OrdRev.Image"), System.Drawing.Image)
        Me.OrdRev.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdRev.Name = "OrdRev"
        Me.OrdRev.Size = New System.Drawing.Size(23, 22)
        Me.OrdRev.Text = "Reverse order of group objects"
        '
        'OrdSrt
        '
        Me.OrdSrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OrdSrt.Image = CType(resources.GetObject("OrdSrt.Image"), System.Drawing.Image)
        Me.OrdSrt.ImageTransparentColor = System.Drawing.Color.White
        Me.OrdSrt.Name = "OrdSrt"
        Me.OrdSrt.Size = New System.Drawing.Size(23, 22)
        Me.OrdSrt.Text = "Sort object list by creation"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.SplCon, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(737, 460)
        Me.FrmLyo.TabIndex = 7
        '
        'SplCon
        '
        Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplCon.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplCon.Location = New System.Drawing.Point(3, 3)
        Me.SplCon.Name = "SplCon"
        '
        'SplCon.Panel1
        '
        Me.SplCon.Panel1.Controls.Add(Me.GrpGrd)
        Me.SplCon.Panel1.Controls.Add(Me.LftBar)
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.OrdLst)
        Me.SplCon.Panel2.Controls.Add(Me.RgtBar)
        Me.SplCon.Size = New System.Drawing.Size(731, 416)
        Me.SplCon.SplitterDistance = 564
        Me.SplCon.TabIndex = 4
        '
        'ObjGroupDia
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(743, 466)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(450, 200)
        Me.Name = "ObjGroupDia"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Group Manager"
        Me.LftBar.ResumeLayout(False)
        Me.LftBar.PerformLayout()
        CType(Me.GrpGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BtnLyo.ResumeLayout(False)
        Me.RgtBar.ResumeLayout(False)
        Me.RgtBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel1.PerformLayout()
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.Panel2.PerformLayout()
        Me.SplCon.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LftBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpGrd As System.Windows.Forms.DataGridView
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents ObjAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents IncUnn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ObjDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents LftTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FndNam As System.Windows.Forms.ToolStripButton
    Friend WithEvents ObjLit As System.Windows.Forms.ToolStripButton
    Friend WithEvents LftFou As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GrpVar As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents GrpDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents LftOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LftFiv As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ObjLst As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents RgtBar As System.Windows.Forms.ToolStrip
    Friend WithEvents OrdMup As System.Windows.Forms.ToolStripButton
    Friend WithEvents OrdMdn As System.Windows.Forms.ToolStripButton
    Friend WithEvents OrdLst As System.Windows.Forms.ListBox
    Friend WithEvents OrdUpd As System.Windows.Forms.ToolStripButton
    Friend WithEvents RgtOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents OrdSho As System.Windows.Forms.ToolStripButton
    Friend WithEvents OrdRev As System.Windows.Forms.ToolStripButton
    Friend WithEvents OrdSrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents RgtTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ZomExt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ObjSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpMrk As System.Windows.Forms.ToolStripButton
    Friend WithEvents LftThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GrpBak As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpRes As System.Windows.Forms.ToolStripButton
    Friend WithEvents TooDot As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColAno As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColSel As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColItm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColDes As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

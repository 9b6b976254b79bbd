<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnnFindReplace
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AnnFindReplace))
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ObjFrm = New System.Windows.Forms.GroupBox()
        Me.ObjLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TagLst = New System.Windows.Forms.ListBox()
        Me.ObjRes = New System.Windows.Forms.Label()
        Me.ObjSel = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TagBar = New System.Windows.Forms.ToolStrip()
        Me.TagSel = New System.Windows.Forms.ToolStripButton()
        Me.TagClr = New System.Windows.Forms.ToolStripButton()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.SngLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SngRep = New System.Windows.Forms.TextBox()
        Me.TesSrc = New System.Windows.Forms.TextBox()
        Me.SngBar = New System.Windows.Forms.ToolStrip()
        Me.TesRep = New System.Windows.Forms.ToolStripButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SngPat = New System.Windows.Forms.TextBox()
        Me.TesRes = New System.Windows.Forms.TextBox()
        Me.MulGrd = New System.Windows.Forms.DataGridView()
        Me.FndCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RepCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MulBar = New System.Windows.Forms.ToolStrip()
        Me.CmdClr = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.CmdAdd = New System.Windows.Forms.ToolStripButton()
        Me.CmdDel = New System.Windows.Forms.ToolStripButton()
        Me.OutChg = New System.Windows.Forms.CheckBox()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TabCon = New System.Windows.Forms.TabControl()
        Me.SngPag = New System.Windows.Forms.TabPage()
        Me.MulPag = New System.Windows.Forms.TabPage()
        Me.MulLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.IgnCas = New System.Windows.Forms.CheckBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ObjFrm.SuspendLayout()
        Me.ObjLyo.SuspendLayout()
        Me.TagBar.SuspendLayout()
        Me.SngLyo.SuspendLayout()
        Me.SngBar.SuspendLayout()
        Me.MulBar.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.TabCon.SuspendLayout()
        Me.SngPag.SuspendLayout()
        Me.MulPag.SuspendLayout()
        Me.MulLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'ObjFrm
        '
        Me.ObjFrm.Controls.Add(Me.ObjLyo)
        Me.ObjFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjFrm.Location = New System.Drawing.Point(3, 3)
        Me.ObjFrm.Name = "ObjFrm"
        Me.ObjFrm.Size = New System.Drawing.Size(253, 146)
        Me.ObjFrm.TabIndex = 22
        Me.ObjFrm.TabStop = False
        Me.ObjFrm.Text = "Objects"
        '
        'ObjLyo
        '
        Me.ObjLyo.ColumnCount = 3
        Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ObjLyo.Controls.Add(Me.TagLst, 0, 2)
        Me.ObjLyo.Controls.Add(Me.ObjRes, 1, 0)
        Me.ObjLyo.Controls.Add(Me.ObjSel, 0, 0)
        Me.ObjLyo.Controls.Add(Me.Label3, 0, 1)
        Me.ObjLyo.Controls.Add(Me.TagBar, 2, 2)
        Me.ObjLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjLyo.Location = New System.Drawing.Point(3, 16)
        Me.ObjLyo.Name = "ObjLyo"
        Me.ObjLyo.RowCount = 3
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ObjLyo.Size = New System.Drawing.Size(247, 127)
        Me.ObjLyo.TabIndex = 19
        '
        'TagLst
        '
        Me.TagLst.BackColor = System.Drawing.SystemColors.Window
        Me.ObjLyo.SetColumnSpan(Me.TagLst, 2)
        Me.TagLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TagLst.Location = New System.Drawing.Point(3, 47)
        Me.TagLst.Name = "TagLst"
        Me.TagLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.TagLst.Size = New System.Drawing.Size(217, 77)
        Me.TagLst.Sorted = True
        Me.TagLst.TabIndex = 15
        '
        'ObjRes
        '
        Me.ObjRes.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ObjRes.AutoSize = True
        Me.ObjRes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjRes.Location = New System.Drawing.Point(73, 9)
        Me.ObjRes.Name = "ObjRes"
        Me.ObjRes.Size = New System.Drawing.Size(103, 13)
        Me.ObjRes.TabIndex = 1
        Me.ObjRes.Text = "(0) Objects Selected"
        Me.ObjRes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ObjSel
        '
        Me.ObjSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjSel.Location = New System.Drawing.Point(3, 3)
        Me.ObjSel.Name = "ObjSel"
        Me.ObjSel.Size = New System.Drawing.Size(64, 25)
        Me.ObjSel.TabIndex = 10
        Me.ObjSel.Text = "< Select"
        Me.ObjSel.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(3, 31)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Attributes:"
        '
        'TagBar
        '
        Me.TagBar.Dock = System.Windows.Forms.DockStyle.None
        Me.TagBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TagBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TagSel, Me.TagClr})
        Me.TagBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.TagBar.Location = New System.Drawing.Point(223, 44)
        Me.TagBar.Name = "TagBar"
        Me.TagBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TagBar.Size = New System.Drawing.Size(24, 48)
        Me.TagBar.TabIndex = 16
        Me.TagBar.Text = "ToolStrip2"
        '
        'TagSel
        '
        Me.TagSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TagSel.Image = CType(resources.GetObject("TagSel.Image"), System.Drawing.Image)
        Me.TagSel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TagSel.ImageTransparentColor = System.Drawing.Color.White
        Me.TagSel.Name = "TagSel"
        Me.TagSel.Size = New System.Drawing.Size(22, 20)
        Me.TagSel.Text = "Select All"
        '
        'TagClr
        '
        Me.TagClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TagClr.Image = CType(resources.GetObject("TagClr.Image"), System.Drawing.Image)
        Me.TagClr.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TagClr.ImageTransparentColor = System.Drawing.Color.White
        Me.TagClr.Name = "TagClr"
        Me.TagClr.Size = New System.Drawing.Size(22, 20)
        Me.TagClr.Text = "Clear All"
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(72, 28)
        Me.Accept.TabIndex = 28
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(81, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(72, 28)
        Me.Cancel.TabIndex = 27
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(159, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(74, 28)
        Me.ShoHlp.TabIndex = 29
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'SngLyo
        '
        Me.SngLyo.ColumnCount = 3
        Me.SngLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SngLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SngLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SngLyo.Controls.Add(Me.Label1, 0, 0)
        Me.SngLyo.Controls.Add(Me.SngRep, 1, 1)
        Me.SngLyo.Controls.Add(Me.TesSrc, 1, 3)
        Me.SngLyo.Controls.Add(Me.SngBar, 2, 3)
        Me.SngLyo.Controls.Add(Me.Label2, 0, 1)
        Me.SngLyo.Controls.Add(Me.Label4, 0, 3)
        Me.SngLyo.Controls.Add(Me.SngPat, 1, 0)
        Me.SngLyo.Controls.Add(Me.TesRes, 1, 4)
        Me.SngLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SngLyo.Location = New System.Drawing.Point(3, 3)
        Me.SngLyo.Name = "SngLyo"
        Me.SngLyo.RowCount = 5
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 9.0!))
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.SngLyo.Size = New System.Drawing.Size(227, 115)
        Me.SngLyo.TabIndex = 56
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(32, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Pattern:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SngRep
        '
        Me.SngRep.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SngRep.Location = New System.Drawing.Point(82, 29)
        Me.SngRep.Name = "SngRep"
        Me.SngRep.Size = New System.Drawing.Size(118, 20)
        Me.SngRep.TabIndex = 3
        '
        'TesSrc
        '
        Me.TesSrc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TesSrc.Location = New System.Drawing.Point(82, 64)
        Me.TesSrc.Name = "TesSrc"
        Me.TesSrc.Size = New System.Drawing.Size(118, 20)
        Me.TesSrc.TabIndex = 6
        '
        'SngBar
        '
        Me.SngBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.SngBar.GripMargin = New System.Windows.Forms.Padding(0)
        Me.SngBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SngBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TesRep})
        Me.SngBar.Location = New System.Drawing.Point(203, 61)
        Me.SngBar.Name = "SngBar"
        Me.SngBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.SngBar.Size = New System.Drawing.Size(24, 26)
        Me.SngBar.TabIndex = 100
        '
        'TesRep
        '
        Me.TesRep.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TesRep.Image = CType(resources.GetObject("TesRep.Image"), System.Drawing.Image)
        Me.TesRep.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TesRep.ImageTransparentColor = System.Drawing.Color.White
        Me.TesRep.Name = "TesRep"
        Me.TesRep.Size = New System.Drawing.Size(21, 20)
        Me.TesRep.Text = "Test Replace"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(3, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Replacement:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(15, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Test String:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SngPat
        '
        Me.SngPat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SngPat.Location = New System.Drawing.Point(82, 3)
        Me.SngPat.Name = "SngPat"
        Me.SngPat.Size = New System.Drawing.Size(118, 20)
        Me.SngPat.TabIndex = 2
        '
        'TesRes
        '
        Me.TesRes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TesRes.Location = New System.Drawing.Point(82, 90)
        Me.TesRes.Name = "TesRes"
        Me.TesRes.ReadOnly = True
        Me.TesRes.Size = New System.Drawing.Size(118, 20)
        Me.TesRes.TabIndex = 101
        '
        'MulGrd
        '
        Me.MulGrd.AllowUserToResizeRows = False
        Me.MulGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MulGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.MulGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MulGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FndCol, Me.RepCol})
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.MulGrd.DefaultCellStyle = DataGridViewCellStyle16
        Me.MulGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MulGrd.Location = New System.Drawing.Point(0, 3)
        Me.MulGrd.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.MulGrd.Name = "MulGrd"
        Me.MulGrd.RowHeadersWidth = 24
        Me.MulGrd.RowTemplate.Height = 20
        Me.MulGrd.Size = New System.Drawing.Size(200, 109)
        Me.MulGrd.TabIndex = 1
        '
        'FndCol
        '
        Me.FndCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FndCol.HeaderText = "Find"
        Me.FndCol.Name = "FndCol"
        '
        'RepCol
        '
        Me.RepCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.RepCol.HeaderText = "Replace"
        Me.RepCol.Name = "RepCol"
        '
        'MulBar
        '
        Me.MulBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.MulBar.GripMargin = New System.Windows.Forms.Padding(0)
        Me.MulBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MulBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CmdClr, Me.SepOne, Me.CmdAdd, Me.CmdDel})
        Me.MulBar.Location = New System.Drawing.Point(203, 0)
        Me.MulBar.Name = "MulBar"
        Me.MulBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MulBar.Size = New System.Drawing.Size(24, 115)
        Me.MulBar.TabIndex = 99
        '
        'CmdClr
        '
        Me.CmdClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdClr.Image = CType(resources.GetObject("CmdClr.Image"), System.Drawing.Image)
        Me.CmdClr.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CmdClr.ImageTransparentColor = System.Drawing.Color.White
        Me.CmdClr.Name = "CmdClr"
        Me.CmdClr.Size = New System.Drawing.Size(21, 20)
        Me.CmdClr.Text = "Clear Grid"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(21, 6)
        '
        'CmdAdd
        '
        Me.CmdAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdAdd.Image = CType(resources.GetObject("CmdAdd.Image"), System.Drawing.Image)
        Me.CmdAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CmdAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.CmdAdd.Name = "CmdAdd"
        Me.CmdAdd.Size = New System.Drawing.Size(21, 20)
        Me.CmdAdd.Text = "Add Row"
        '
        'CmdDel
        '
        Me.CmdDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdDel.Image = CType(resources.GetObject("CmdDel.Image"), System.Drawing.Image)
        Me.CmdDel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CmdDel.ImageTransparentColor = System.Drawing.Color.White
        Me.CmdDel.Name = "CmdDel"
        Me.CmdDel.Size = New System.Drawing.Size(21, 20)
        Me.CmdDel.Text = "Delete Row"
        '
        'OutChg
        '
        Me.OutChg.AutoSize = True
        Me.OutChg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OutChg.Location = New System.Drawing.Point(3, 159)
        Me.OutChg.Name = "OutChg"
        Me.OutChg.Size = New System.Drawing.Size(110, 18)
        Me.OutChg.TabIndex = 102
        Me.OutChg.Text = "Outline Changes"
        Me.OutChg.UseVisualStyleBackColor = True
        '
        'PrmFrm
        '
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrmFrm.Location = New System.Drawing.Point(3, 155)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(253, 199)
        Me.PrmFrm.TabIndex = 58
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmLyo.ColumnCount = 2
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.Controls.Add(Me.OutChg, 0, 1)
        Me.PrmLyo.Controls.Add(Me.TabCon, 0, 0)
        Me.PrmLyo.Controls.Add(Me.IgnCas, 1, 1)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 2
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(247, 180)
        Me.PrmLyo.TabIndex = 104
        '
        'TabCon
        '
        Me.TabCon.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.PrmLyo.SetColumnSpan(Me.TabCon, 2)
        Me.TabCon.Controls.Add(Me.SngPag)
        Me.TabCon.Controls.Add(Me.MulPag)
        Me.TabCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCon.Location = New System.Drawing.Point(3, 3)
        Me.TabCon.Name = "TabCon"
        Me.TabCon.SelectedIndex = 0
        Me.TabCon.Size = New System.Drawing.Size(241, 150)
        Me.TabCon.TabIndex = 57
        '
        'SngPag
        '
        Me.SngPag.Controls.Add(Me.SngLyo)
        Me.SngPag.Location = New System.Drawing.Point(4, 25)
        Me.SngPag.Name = "SngPag"
        Me.SngPag.Padding = New System.Windows.Forms.Padding(3)
        Me.SngPag.Size = New System.Drawing.Size(233, 121)
        Me.SngPag.TabIndex = 0
        Me.SngPag.Text = "Single"
        Me.SngPag.UseVisualStyleBackColor = True
        '
        'MulPag
        '
        Me.MulPag.Controls.Add(Me.MulLyo)
        Me.MulPag.Location = New System.Drawing.Point(4, 25)
        Me.MulPag.Name = "MulPag"
        Me.MulPag.Padding = New System.Windows.Forms.Padding(3)
        Me.MulPag.Size = New System.Drawing.Size(233, 121)
        Me.MulPag.TabIndex = 1
        Me.MulPag.Text = "Multiple"
        Me.MulPag.UseVisualStyleBackColor = True
        '
        'MulLyo
        '
        Me.MulLyo.ColumnCount = 2
        Me.MulLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MulLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MulLyo.Controls.Add(Me.MulBar, 1, 0)
        Me.MulLyo.Controls.Add(Me.MulGrd, 0, 0)
        Me.MulLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MulLyo.Location = New System.Drawing.Point(3, 3)
        Me.MulLyo.Name = "MulLyo"
        Me.MulLyo.RowCount = 1
        Me.MulLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MulLyo.Size = New System.Drawing.Size(227, 115)
        Me.MulLyo.TabIndex = 100
        '
        'IgnCas
        '
        Me.IgnCas.AutoSize = True
        Me.IgnCas.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IgnCas.Location = New System.Drawing.Point(126, 159)
        Me.IgnCas.Name = "IgnCas"
        Me.IgnCas.Size = New System.Drawing.Size(89, 18)
        Me.IgnCas.TabIndex = 103
        Me.IgnCas.Text = "Ignore Case"
        Me.IgnCas.UseVisualStyleBackColor = True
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
        Me.BtnLyo.Location = New System.Drawing.Point(11, 360)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BtnLyo.Size = New System.Drawing.Size(236, 34)
        Me.BtnLyo.TabIndex = 59
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.ObjFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(259, 394)
        Me.FrmLyo.TabIndex = 60
        '
        'AnnFindReplace
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(265, 400)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(275, 430)
        Me.Name = "AnnFindReplace"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Annotation Replace"
        Me.ObjFrm.ResumeLayout(False)
        Me.ObjLyo.ResumeLayout(False)
        Me.ObjLyo.PerformLayout()
        Me.TagBar.ResumeLayout(False)
        Me.TagBar.PerformLayout()
        Me.SngLyo.ResumeLayout(False)
        Me.SngLyo.PerformLayout()
        Me.SngBar.ResumeLayout(False)
        Me.SngBar.PerformLayout()
        Me.MulBar.ResumeLayout(False)
        Me.MulBar.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.TabCon.ResumeLayout(False)
        Me.SngPag.ResumeLayout(False)
        Me.MulPag.ResumeLayout(False)
        Me.MulLyo.ResumeLayout(False)
        Me.MulLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents ObjFrm As System.Windows.Forms.GroupBox
    Public WithEvents ObjSel As System.Windows.Forms.Button
    Public WithEvents ObjRes As System.Windows.Forms.Label
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents SngLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents MulGrd As System.Windows.Forms.DataGridView
    Friend WithEvents MulBar As System.Windows.Forms.ToolStrip
    Friend WithEvents CmdClr As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CmdAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents CmdDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SngRep As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SngPat As System.Windows.Forms.TextBox
    Friend WithEvents FndCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RepCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TagBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TagSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents TagClr As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents TagLst As System.Windows.Forms.ListBox
    Friend WithEvents ObjLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TesSrc As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SngBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TesRep As System.Windows.Forms.ToolStripButton
    Friend WithEvents OutChg As System.Windows.Forms.CheckBox
    Friend WithEvents IgnCas As System.Windows.Forms.CheckBox
    Friend WithEvents TabCon As System.Windows.Forms.TabControl
    Friend WithEvents SngPag As System.Windows.Forms.TabPage
    Friend WithEvents MulPag As System.Windows.Forms.TabPage
    Friend WithEvents MulLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TesRes As System.Windows.Forms.TextBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DwgInsMulti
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DwgInsMulti))
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ArrFrm = New System.Windows.Forms.GroupBox()
        Me.ArrLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.RowLbl = New System.Windows.Forms.Label()
        Me.ColLbl = New System.Windows.Forms.Label()
        Me.WidLab = New System.Windows.Forms.Label()
        Me.ColWid = New System.Windows.Forms.TextBox()
        Me.CntLab = New System.Windows.Forms.Label()
        Me.ColCnt = New System.Windows.Forms.TextBox()
        Me.RowHgt = New System.Windows.Forms.TextBox()
        Me.UseArr = New System.Windows.Forms.CheckBox()
        Me.HgtLab = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.AddSpc = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.PrcFil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcFol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcBar = New System.Windows.Forms.ToolStrip()
        Me.PrcNew = New System.Windows.Forms.ToolStripButton()
        Me.PrcAdd = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.SpcMdl = New System.Windows.Forms.ToolStripButton()
        Me.SpcPap = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.SrcLyo = New System.Windows.Forms.ToolStripComboBox()
        Me.ZomLyo = New System.Windows.Forms.ToolStripButton()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ScxLab = New System.Windows.Forms.Label()
        Me.ScyLab = New System.Windows.Forms.Label()
        Me.SclLab = New System.Windows.Forms.Label()
        Me.InsLab = New System.Windows.Forms.Label()
        Me.InxLab = New System.Windows.Forms.Label()
        Me.InsHor = New System.Windows.Forms.TextBox()
        Me.InyLab = New System.Windows.Forms.Label()
        Me.InsVer = New System.Windows.Forms.TextBox()
        Me.InsExp = New System.Windows.Forms.CheckBox()
        Me.SclHor = New System.Windows.Forms.TextBox()
        Me.SclVer = New System.Windows.Forms.TextBox()
        Me.RotAng = New System.Windows.Forms.TextBox()
        Me.RotLab = New System.Windows.Forms.Label()
        Me.InsPik = New System.Windows.Forms.Button()
        Me.FrmLyo.SuspendLayout()
        Me.ArrFrm.SuspendLayout()
        Me.ArrLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.PrcBar.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Controls.Add(Me.ArrFrm, 1, 1)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(407, 460)
        Me.FrmLyo.TabIndex = 0
        '
        'ArrFrm
        '
        Me.ArrFrm.AutoSize = True
        Me.ArrFrm.Controls.Add(Me.ArrLyo)
        Me.ArrFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ArrFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ArrFrm.Location = New System.Drawing.Point(206, 304)
        Me.ArrFrm.Name = "ArrFrm"
        Me.ArrFrm.Size = New System.Drawing.Size(198, 115)
        Me.ArrFrm.TabIndex = 2
        Me.ArrFrm.TabStop = False
        Me.ArrFrm.Text = "Array"
        '
        'ArrLyo
        '
        Me.ArrLyo.AutoSize = True
        Me.ArrLyo.ColumnCount = 5
        Me.ArrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.ArrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ArrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ArrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ArrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ArrLyo.Controls.Add(Me.RowLbl, 0, 3)
        Me.ArrLyo.Controls.Add(Me.ColLbl, 0, 1)
        Me.ArrLyo.Controls.Add(Me.WidLab, 1, 2)
        Me.ArrLyo.Controls.Add(Me.ColWid, 2, 2)
        Me.ArrLyo.Controls.Add(Me.CntLab, 3, 2)
        Me.ArrLyo.Controls.Add(Me.ColCnt, 4, 2)
        Me.ArrLyo.Controls.Add(Me.RowHgt, 2, 4)
        Me.ArrLyo.Controls.Add(Me.UseArr, 0, 0)
        Me.ArrLyo.Controls.Add(Me.HgtLab, 1, 4)
        Me.ArrLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ArrLyo.Location = New System.Drawing.Point(3, 16)
        Me.ArrLyo.Name = "ArrLyo"
        Me.ArrLyo.RowCount = 5
        Me.ArrLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ArrLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ArrLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ArrLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ArrLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ArrLyo.Size = New System.Drawing.Size(192, 96)
        Me.ArrLyo.TabIndex = 55
        '
        'RowLbl
        '
        Me.RowLbl.AutoSize = True
        Me.ArrLyo.SetColumnSpan(Me.RowLbl, 2)
        Me.RowLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RowLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RowLbl.Location = New System.Drawing.Point(3, 59)
        Me.RowLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.RowLbl.Name = "RowLbl"
        Me.RowLbl.Size = New System.Drawing.Size(60, 13)
        Me.RowLbl.TabIndex = 59
        Me.RowLbl.Text = "Rows:"
        Me.RowLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColLbl
        '
        Me.ColLbl.AutoSize = True
        Me.ArrLyo.SetColumnSpan(Me.ColLbl, 2)
        Me.ColLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ColLbl.Location = New System.Drawing.Point(3, 22)
        Me.ColLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.ColLbl.Name = "ColLbl"
        Me.ColLbl.Size = New System.Drawing.Size(60, 13)
        Me.ColLbl.TabIndex = 58
        Me.ColLbl.Text = "Columns:"
        Me.ColLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WidLab
        '
        Me.WidLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.WidLab.AutoSize = True
        Me.WidLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.WidLab.Location = New System.Drawing.Point(22, 40)
        Me.WidLab.Name = "WidLab"
        Me.WidLab.Size = New System.Drawing.Size(38, 13)
        Me.WidLab.TabIndex = 7
        Me.WidLab.Text = "Width:"
        Me.WidLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ColWid
        '
        Me.ColWid.AcceptsReturn = True
        Me.ColWid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColWid.BackColor = System.Drawing.SystemColors.Window
        Me.ColWid.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ColWid.Location = New System.Drawing.Point(66, 37)
        Me.ColWid.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ColWid.MaxLength = 0
        Me.ColWid.Name = "ColWid"
        Me.ColWid.Size = New System.Drawing.Size(36, 20)
        Me.ColWid.TabIndex = 1
        Me.ColWid.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CntLab
        '
        Me.CntLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.CntLab.AutoSize = True
        Me.CntLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CntLab.Location = New System.Drawing.Point(108, 40)
        Me.CntLab.Name = "CntLab"
        Me.CntLab.Size = New System.Drawing.Size(38, 13)
        Me.CntLab.TabIndex = 6
        Me.CntLab.Text = "Count:"
        Me.CntLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ColCnt
        '
        Me.ColCnt.AcceptsReturn = True
        Me.ColCnt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColCnt.BackColor = System.Drawing.SystemColors.Window
        Me.ColCnt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ColCnt.Location = New System.Drawing.Point(152, 37)
        Me.ColCnt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ColCnt.MaxLength = 0
        Me.ColCnt.Name = "ColCnt"
        Me.ColCnt.Size = New System.Drawing.Size(37, 20)
        Me.ColCnt.TabIndex = 2
        Me.ColCnt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RowHgt
        '
        Me.RowHgt.AcceptsReturn = True
        Me.RowHgt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RowHgt.BackColor = System.Drawing.SystemColors.Window
        Me.RowHgt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RowHgt.Location = New System.Drawing.Point(66, 74)
        Me.RowHgt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RowHgt.MaxLength = 0
        Me.RowHgt.Name = "RowHgt"
        Me.RowHgt.Size = New System.Drawing.Size(36, 20)
        Me.RowHgt.TabIndex = 3
        Me.RowHgt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'UseArr
        '
        Me.UseArr.AutoSize = True
        Me.ArrLyo.SetColumnSpan(Me.UseArr, 5)
        Me.UseArr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseArr.Location = New System.Drawing.Point(6, 2)
        Me.UseArr.Margin = New System.Windows.Forms.Padding(6, 2, 3, 2)
        Me.UseArr.Name = "UseArr"
        Me.UseArr.Size = New System.Drawing.Size(131, 18)
        Me.UseArr.TabIndex = 0
        Me.UseArr.Text = "Use Array Placement"
        Me.UseArr.UseVisualStyleBackColor = True
        '
        'HgtLab
        '
        Me.HgtLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HgtLab.AutoSize = True
        Me.HgtLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HgtLab.Location = New System.Drawing.Point(19, 77)
        Me.HgtLab.Name = "HgtLab"
        Me.HgtLab.Size = New System.Drawing.Size(41, 13)
        Me.HgtLab.TabIndex = 61
        Me.HgtLab.Text = "Height:"
        Me.HgtLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 3)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(46, 425)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(314, 35)
        Me.BtnLyo.TabIndex = 43
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(211, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(100, 29)
        Me.ShoHlp.TabIndex = 2
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(107, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(98, 29)
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(98, 29)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'PrcFrm
        '
        Me.FrmLyo.SetColumnSpan(Me.PrcFrm, 2)
        Me.PrcFrm.Controls.Add(Me.PrcGrd)
        Me.PrcFrm.Controls.Add(Me.PrcBar)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PrcFrm.Size = New System.Drawing.Size(401, 295)
        Me.PrcFrm.TabIndex = 0
        Me.PrcFrm.TabStop = False
        Me.PrcFrm.Text = "Process Drawings"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PrcGrd.ColumnHeadersHeight = 22
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.AddSpc, Me.PrcFil, Me.PrcFol})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(6, 41)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersWidth = 26
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(389, 248)
        Me.PrcGrd.TabIndex = 0
        '
        'AddSpc
        '
        Me.AddSpc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.AddSpc.HeaderText = "Space"
        Me.AddSpc.Items.AddRange(New Object() {"Model", "Paper"})
        Me.AddSpc.Name = "AddSpc"
        Me.AddSpc.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AddSpc.Width = 42
        '
        'PrcFil
        '
        Me.PrcFil.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.PrcFil.HeaderText = "File"
        Me.PrcFil.Name = "PrcFil"
        Me.PrcFil.Width = 48
        '
        'PrcFol
        '
        Me.PrcFol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PrcFol.HeaderText = "Folder"
        Me.PrcFol.Name = "PrcFol"
        '
        'PrcBar
        '
        Me.PrcBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.PrcBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrcNew, Me.PrcAdd, Me.SepOne, Me.SpcMdl, Me.SpcPap, Me.SepTwo, Me.SrcLyo, Me.ZomLyo})
        Me.PrcBar.Location = New System.Drawing.Point(6, 16)
        Me.PrcBar.Name = "PrcBar"
        Me.PrcBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.PrcBar.Size = New System.Drawing.Size(389, 25)
        Me.PrcBar.TabIndex = 4
        Me.PrcBar.Text = "ToolStrip1"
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
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 25)
        '
        'SpcMdl
        '
        Me.SpcMdl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SpcMdl.Image = CType(resources.GetObject("SpcMdl.Image"), System.Drawing.Image)
        Me.SpcMdl.ImageTransparentColor = System.Drawing.Color.White
        Me.SpcMdl.Name = "SpcMdl"
        Me.SpcMdl.Size = New System.Drawing.Size(45, 22)
        Me.SpcMdl.Text = "Model"
        Me.SpcMdl.ToolTipText = "Change Target Space to "
        '
        'SpcPap
        '
        Me.SpcPap.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SpcPap.Image = CType(resources.GetObject("SpcPap.Image"), System.Drawing.Image)
        Me.SpcPap.ImageTransparentColor = System.Drawing.Color.White
        Me.SpcPap.Name = "SpcPap"
        Me.SpcPap.Size = New System.Drawing.Size(41, 22)
        Me.SpcPap.Text = "Paper"
        Me.SpcPap.ToolTipText = "Change Target Space to Paper"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 25)
        '
        'SrcLyo
        '
        Me.SrcLyo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SrcLyo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcLyo.Name = "SrcLyo"
        Me.SrcLyo.Size = New System.Drawing.Size(190, 25)
        Me.SrcLyo.Sorted = True
        Me.SrcLyo.ToolTipText = "Source Layout"
        '
        'ZomLyo
        '
        Me.ZomLyo.CheckOnClick = True
        Me.ZomLyo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZomLyo.Image = CType(resources.GetObject("ZomLyo.Image"), System.Drawing.Image)
        Me.ZomLyo.ImageTransparentColor = System.Drawing.Color.White
        Me.ZomLyo.Name = "ZomLyo"
        Me.ZomLyo.Size = New System.Drawing.Size(23, 22)
        Me.ZomLyo.Text = "Zoom Layout Extents"
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrmFrm.Location = New System.Drawing.Point(3, 304)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(197, 115)
        Me.PrmFrm.TabIndex = 1
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 6
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.ScxLab, 1, 1)
        Me.PrmLyo.Controls.Add(Me.ScyLab, 3, 1)
        Me.PrmLyo.Controls.Add(Me.SclLab, 0, 1)
        Me.PrmLyo.Controls.Add(Me.InsLab, 0, 0)
        Me.PrmLyo.Controls.Add(Me.InxLab, 1, 0)
        Me.PrmLyo.Controls.Add(Me.InsHor, 2, 0)
        Me.PrmLyo.Controls.Add(Me.InyLab, 3, 0)
        Me.PrmLyo.Controls.Add(Me.InsVer, 4, 0)
        Me.PrmLyo.Controls.Add(Me.InsExp, 0, 3)
        Me.PrmLyo.Controls.Add(Me.SclHor, 2, 1)
        Me.PrmLyo.Controls.Add(Me.SclVer, 4, 1)
        Me.PrmLyo.Controls.Add(Me.RotAng, 2, 2)
        Me.PrmLyo.Controls.Add(Me.RotLab, 0, 2)
        Me.PrmLyo.Controls.Add(Me.InsPik, 5, 0)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 4
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(191, 96)
        Me.PrmLyo.TabIndex = 55
        '
        'ScxLab
        '
        Me.ScxLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ScxLab.AutoSize = True
        Me.ScxLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ScxLab.Location = New System.Drawing.Point(43, 31)
        Me.ScxLab.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.ScxLab.Name = "ScxLab"
        Me.ScxLab.Size = New System.Drawing.Size(17, 13)
        Me.ScxLab.TabIndex = 61
        Me.ScxLab.Text = "X:"
        Me.ScxLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ScyLab
        '
        Me.ScyLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ScyLab.AutoSize = True
        Me.ScyLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ScyLab.Location = New System.Drawing.Point(102, 31)
        Me.ScyLab.Name = "ScyLab"
        Me.ScyLab.Size = New System.Drawing.Size(17, 13)
        Me.ScyLab.TabIndex = 60
        Me.ScyLab.Text = "Y:"
        Me.ScyLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SclLab
        '
        Me.SclLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SclLab.AutoSize = True
        Me.SclLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SclLab.Location = New System.Drawing.Point(3, 31)
        Me.SclLab.Name = "SclLab"
        Me.SclLab.Size = New System.Drawing.Size(34, 13)
        Me.SclLab.TabIndex = 59
        Me.SclLab.Text = "Scale"
        Me.SclLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InsLab
        '
        Me.InsLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.InsLab.AutoSize = True
        Me.InsLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.InsLab.Location = New System.Drawing.Point(4, 6)
        Me.InsLab.Name = "InsLab"
        Me.InsLab.Size = New System.Drawing.Size(33, 13)
        Me.InsLab.TabIndex = 58
        Me.InsLab.Text = "Insert"
        Me.InsLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InxLab
        '
        Me.InxLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.InxLab.AutoSize = True
        Me.InxLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.InxLab.Location = New System.Drawing.Point(43, 6)
        Me.InxLab.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.InxLab.Name = "InxLab"
        Me.InxLab.Size = New System.Drawing.Size(17, 13)
        Me.InxLab.TabIndex = 7
        Me.InxLab.Text = "X:"
        Me.InxLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InsHor
        '
        Me.InsHor.AcceptsReturn = True
        Me.InsHor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsHor.BackColor = System.Drawing.SystemColors.Window
        Me.InsHor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InsHor.Location = New System.Drawing.Point(63, 2)
        Me.InsHor.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.InsHor.MaxLength = 0
        Me.InsHor.Name = "InsHor"
        Me.InsHor.Size = New System.Drawing.Size(33, 20)
        Me.InsHor.TabIndex = 0
        Me.InsHor.Text = "0.00"
        Me.InsHor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InyLab
        '
        Me.InyLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.InyLab.AutoSize = True
        Me.InyLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.InyLab.Location = New System.Drawing.Point(102, 6)
        Me.InyLab.Name = "InyLab"
        Me.InyLab.Size = New System.Drawing.Size(17, 13)
        Me.InyLab.TabIndex = 6
        Me.InyLab.Text = "Y:"
        Me.InyLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InsVer
        '
        Me.InsVer.AcceptsReturn = True
        Me.InsVer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsVer.BackColor = System.Drawing.SystemColors.Window
        Me.InsVer.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InsVer.Location = New System.Drawing.Point(125, 2)
        Me.InsVer.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.InsVer.MaxLength = 0
        Me.InsVer.Name = "InsVer"
        Me.InsVer.Size = New System.Drawing.Size(33, 20)
        Me.InsVer.TabIndex = 1
        Me.InsVer.Text = "0.00"
        Me.InsVer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InsExp
        '
        Me.InsExp.AutoSize = True
        Me.InsExp.Checked = True
        Me.InsExp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PrmLyo.SetColumnSpan(Me.InsExp, 6)
        Me.InsExp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.InsExp.Location = New System.Drawing.Point(6, 76)
        Me.InsExp.Margin = New System.Windows.Forms.Padding(6, 2, 3, 2)
        Me.InsExp.Name = "InsExp"
        Me.InsExp.Size = New System.Drawing.Size(108, 18)
        Me.InsExp.TabIndex = 5
        Me.InsExp.Text = "Explode Results"
        Me.InsExp.UseVisualStyleBackColor = True
        '
        'SclHor
        '
        Me.SclHor.AcceptsReturn = True
        Me.SclHor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SclHor.BackColor = System.Drawing.SystemColors.Window
        Me.SclHor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SclHor.Location = New System.Drawing.Point(63, 28)
        Me.SclHor.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SclHor.MaxLength = 0
        Me.SclHor.Name = "SclHor"
        Me.SclHor.Size = New System.Drawing.Size(33, 20)
        Me.SclHor.TabIndex = 2
        Me.SclHor.Text = "1.00"
        Me.SclHor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SclVer
        '
        Me.SclVer.AcceptsReturn = True
        Me.SclVer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SclVer.BackColor = System.Drawing.SystemColors.Window
        Me.SclVer.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SclVer.Location = New System.Drawing.Point(125, 28)
        Me.SclVer.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SclVer.MaxLength = 0
        Me.SclVer.Name = "SclVer"
        Me.SclVer.Size = New System.Drawing.Size(33, 20)
        Me.SclVer.TabIndex = 3
        Me.SclVer.Text = "1.00"
        Me.SclVer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RotAng
        '
        Me.RotAng.AcceptsReturn = True
        Me.RotAng.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RotAng.BackColor = System.Drawing.SystemColors.Window
        Me.RotAng.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RotAng.Location = New System.Drawing.Point(63, 52)
        Me.RotAng.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RotAng.MaxLength = 0
        Me.RotAng.Name = "RotAng"
        Me.RotAng.Size = New System.Drawing.Size(33, 20)
        Me.RotAng.TabIndex = 4
        Me.RotAng.Text = "0.00"
        Me.RotAng.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RotLab
        '
        Me.RotLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.RotLab.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.RotLab, 2)
        Me.RotLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RotLab.Location = New System.Drawing.Point(7, 55)
        Me.RotLab.Name = "RotLab"
        Me.RotLab.Size = New System.Drawing.Size(50, 13)
        Me.RotLab.TabIndex = 8
        Me.RotLab.Text = "Rotation:"
        Me.RotLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InsPik
        '
        Me.InsPik.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsPik.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.InsPik.Location = New System.Drawing.Point(164, 3)
        Me.InsPik.Name = "InsPik"
        Me.InsPik.Size = New System.Drawing.Size(24, 20)
        Me.InsPik.TabIndex = 99
        Me.InsPik.TabStop = False
        Me.InsPik.Text = "<"
        Me.InsPik.UseVisualStyleBackColor = True
        '
        'DwgInsMulti
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(413, 466)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 300)
        Me.Name = "DwgInsMulti"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Drawing Insert Multiple"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ArrFrm.ResumeLayout(False)
        Me.ArrFrm.PerformLayout()
        Me.ArrLyo.ResumeLayout(False)
        Me.ArrLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcFrm.PerformLayout()
        Me.PrcBar.ResumeLayout(False)
        Me.PrcBar.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PrcBar As System.Windows.Forms.ToolStrip
    Friend WithEvents PrcNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents InxLab As System.Windows.Forms.Label
    Public WithEvents InsHor As System.Windows.Forms.TextBox
    Public WithEvents InyLab As System.Windows.Forms.Label
    Public WithEvents InsVer As System.Windows.Forms.TextBox
    Public WithEvents InsPik As System.Windows.Forms.Button
    Public WithEvents RotLab As System.Windows.Forms.Label
    Public WithEvents RotAng As System.Windows.Forms.TextBox
    Public WithEvents InsExp As System.Windows.Forms.CheckBox
    Public WithEvents SclLab As System.Windows.Forms.Label
    Public WithEvents InsLab As System.Windows.Forms.Label
    Public WithEvents ScxLab As System.Windows.Forms.Label
    Public WithEvents ScyLab As System.Windows.Forms.Label
    Public WithEvents SclHor As System.Windows.Forms.TextBox
    Public WithEvents SclVer As System.Windows.Forms.TextBox
    Friend WithEvents ArrFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ArrLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents HgtLab As System.Windows.Forms.Label
    Public WithEvents RowLbl As System.Windows.Forms.Label
    Public WithEvents ColLbl As System.Windows.Forms.Label
    Public WithEvents WidLab As System.Windows.Forms.Label
    Public WithEvents ColWid As System.Windows.Forms.TextBox
    Public WithEvents CntLab As System.Windows.Forms.Label
    Public WithEvents ColCnt As System.Windows.Forms.TextBox
    Public WithEvents RowHgt As System.Windows.Forms.TextBox
    Public WithEvents UseArr As System.Windows.Forms.CheckBox
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SpcMdl As System.Windows.Forms.ToolStripButton
    Friend WithEvents SpcPap As System.Windows.Forms.ToolStripButton
    Friend WithEvents SrcLyo As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddSpc As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents PrcFil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcFol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ZomLyo As System.Windows.Forms.ToolStripButton
End Class

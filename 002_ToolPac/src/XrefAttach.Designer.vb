<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XrefAttach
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
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XrefAttach))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.SplCon = New System.Windows.Forms.SplitContainer()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.PrcFil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcFol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcBar = New System.Windows.Forms.ToolStrip()
        Me.PrcNew = New System.Windows.Forms.ToolStripButton()
        Me.PrcAdd = New System.Windows.Forms.ToolStripButton()
        Me.AttFrm = New System.Windows.Forms.GroupBox()
        Me.AttGrd = New System.Windows.Forms.DataGridView()
        Me.AttNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AttTyp = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.AttLyo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AttLay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AttPnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AttScl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AttRot = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AttPth = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.AttFul = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AttBar = New System.Windows.Forms.ToolStrip()
        Me.AttNew = New System.Windows.Forms.ToolStripButton()
        Me.AttLod = New System.Windows.Forms.ToolStripButton()
        Me.AttSav = New System.Windows.Forms.ToolStripButton()
        Me.AttAdd = New System.Windows.Forms.ToolStripButton()
        Me.AttDel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TypLab = New System.Windows.Forms.ToolStripLabel()
        Me.TypLst = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.LyoFld = New System.Windows.Forms.ToolStripTextBox()
        Me.LayLbl = New System.Windows.Forms.ToolStripLabel()
        Me.LayFld = New System.Windows.Forms.ToolStripTextBox()
        Me.InsLbl = New System.Windows.Forms.ToolStripLabel()
        Me.InsFld = New System.Windows.Forms.ToolStripTextBox()
        Me.SclLbl = New System.Windows.Forms.ToolStripLabel()
        Me.SclFld = New System.Windows.Forms.ToolStripTextBox()
        Me.PthLbl = New System.Windows.Forms.ToolStripLabel()
        Me.PthLst = New System.Windows.Forms.ToolStripComboBox()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.PrcBar.SuspendLayout()
        Me.AttFrm.SuspendLayout()
        Me.AttBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.SplCon, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(751, 373)
        Me.FrmLyo.TabIndex = 5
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
        Me.BtnLyo.Location = New System.Drawing.Point(242, 338)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(266, 32)
        Me.BtnLyo.TabIndex = 3
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(82, 26)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(91, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(82, 26)
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(179, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(84, 26)
        Me.ShoHlp.TabIndex = 2
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'SplCon
        '
        Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplCon.Location = New System.Drawing.Point(3, 3)
        Me.SplCon.Name = "SplCon"
        Me.SplCon.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplCon.Panel1
        '
        Me.SplCon.Panel1.Controls.Add(Me.PrcFrm)
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.AttFrm)
        Me.SplCon.Size = New System.Drawing.Size(745, 329)
        Me.SplCon.SplitterDistance = 153
        Me.SplCon.TabIndex = 5
        '
        'PrcFrm
        '
        Me.PrcFrm.Controls.Add(Me.PrcGrd)
        Me.PrcFrm.Controls.Add(Me.PrcBar)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcFrm.Location = New System.Drawing.Point(0, 0)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PrcFrm.Size = New System.Drawing.Size(745, 153)
        Me.PrcFrm.TabIndex = 4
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
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.PrcGrd.ColumnHeadersHeight = 20
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrcFil, Me.PrcFol})
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle12
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(6, 41)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.Size = New System.Drawing.Size(733, 106)
        Me.PrcGrd.TabIndex = 1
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
        Me.PrcBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrcNew, Me.PrcAdd})
        Me.PrcBar.Location = New System.Drawing.Point(6, 16)
        Me.PrcBar.Name = "PrcBar"
        Me.PrcBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.PrcBar.Size = New System.Drawing.Size(733, 25)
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
        'AttFrm
        '
        Me.AttFrm.Controls.Add(Me.AttGrd)
        Me.AttFrm.Controls.Add(Me.AttBar)
        Me.AttFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AttFrm.Location = New System.Drawing.Point(0, 0)
        Me.AttFrm.Name = "AttFrm"
        Me.AttFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.AttFrm.Size = New System.Drawing.Size(745, 172)
        Me.AttFrm.TabIndex = 5
        Me.AttFrm.TabStop = False
        Me.AttFrm.Text = "Attach Drawings"
        '
        'AttGrd
        '
        Me.AttGrd.AllowUserToAddRows = False
        Me.AttGrd.AllowUserToDeleteRows = False
        Me.AttGrd.AllowUserToResizeRows = False
        Me.AttGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.AttGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AttGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.AttGrd.ColumnHeadersHeight = 20
        Me.AttGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.AttNam, Me.AttTyp, Me.AttLyo, Me.AttLay, Me.AttPnt, Me.AttScl, Me.AttRot, Me.AttPth, Me.AttFul})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AttGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.AttGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttGrd.Location = New System.Drawing.Point(6, 43)
        Me.AttGrd.Name = "AttGrd"
        Me.AttGrd.RowHeadersVisible = False
        Me.AttGrd.Size = New System.Drawing.Size(733, 123)
        Me.AttGrd.TabIndex = 1
        '
        'AttNam
        '
        Me.AttNam.FillWeight = 10.0!
        Me.AttNam.HeaderText = "Name"
        Me.AttNam.Name = "AttNam"
        '
        'AttTyp
        '
        Me.AttTyp.FillWeight = 6.0!
        Me.AttTyp.HeaderText = "Type"
        Me.AttTyp.Name = "AttTyp"
        Me.AttTyp.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AttTyp.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'AttLyo
        '
        Me.AttLyo.FillWeight = 12.0!
        Me.AttLyo.HeaderText = "Layouts"
        Me.AttLyo.Name = "AttLyo"
        '
        'AttLay
        '
        Me.AttLay.FillWeight = 10.0!
        Me.AttLay.HeaderText = "Layer"
        Me.AttLay.Name = "AttLay"
        '
        'AttPnt
        '
        Me.AttPnt.FillWeight = 8.0!
        Me.AttPnt.HeaderText = "Point"
        Me.AttPnt.Name = "AttPnt"
        '
        'AttScl
        '
        Me.AttScl.FillWeight = 5.0!
        Me.AttScl.HeaderText = "Scales"
        Me.AttScl.Name = "AttScl"
        '
        'AttRot
        '
        Me.AttRot.FillWeight = 5.0!
        Me.AttRot.HeaderText = "Rotate"
        Me.AttRot.Name = "AttRot"
        '
        'AttPth
        '
        Me.AttPth.FillWeight = 5.0!
        Me.AttPth.HeaderText = "Path"
        Me.AttPth.Name = "AttPth"
        Me.AttPth.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AttPth.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'AttFul
        '
        Me.AttFul.FillWeight = 20.0!
        Me.AttFul.HeaderText = "FileName"
        Me.AttFul.Name = "AttFul"
        '
        'AttBar
        '
        Me.AttBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.AttBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AttNew, Me.AttLod, Me.AttSav, Me.AttAdd, Me.AttDel, Me.ToolStripSeparator1, Me.TypLab, Me.TypLst, Me.ToolStripLabel1, Me.LyoFld, Me.LayLbl, Me.LayFld, Me.InsLbl, Me.InsFld, Me.SclLbl, Me.SclFld, Me.PthLbl, Me.PthLst})
        Me.AttBar.Location = New System.Drawing.Point(6, 16)
        Me.AttBar.Name = "AttBar"
        Me.AttBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.AttBar.Size = New System.Drawing.Size(733, 27)
        Me.AttBar.TabIndex = 4
        '
        'AttNew
        '
        Me.AttNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AttNew.Image = CType(resources.GetObject("AttNew.Image"), System.Drawing.Image)
        Me.AttNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AttNew.ImageTransparentColor = System.Drawing.Color.White
        Me.AttNew.Name = "AttNew"
        Me.AttNew.Size = New System.Drawing.Size(23, 24)
        Me.AttNew.Text = "Clear List"
        '
        'AttLod
        '
        Me.AttLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AttLod.Image = CType(resources.GetObject("AttLod.Image"), System.Drawing.Image)
        Me.AttLod.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AttLod.ImageTransparentColor = System.Drawing.Color.White
        Me.AttLod.Name = "AttLod"
        Me.AttLod.Size = New System.Drawing.Size(23, 24)
        Me.AttLod.Text = "Load List"
        '
        'AttSav
        '
        Me.AttSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AttSav.Image = CType(resources.GetObject("AttSav.Image"), System.Drawing.Image)
        Me.AttSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AttSav.ImageTransparentColor = System.Drawing.Color.White
        Me.AttSav.Name = "AttSav"
        Me.AttSav.Size = New System.Drawing.Size(23, 24)
        Me.AttSav.Text = "Save List"
        '
        'AttAdd
        '
        Me.AttAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AttAdd.Image = CType(resources.GetObject("AttAdd.Image"), System.Drawing.Image)
        Me.AttAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AttAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.AttAdd.Name = "AttAdd"
        Me.AttAdd.Size = New System.Drawing.Size(23, 24)
        Me.AttAdd.Text = "Add Files"
        '
        'AttDel
        '
        Me.AttDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AttDel.Image = CType(resources.GetObject("AttDel.Image"), System.Drawing.Image)
        Me.AttDel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AttDel.ImageTransparentColor = System.Drawing.Color.White
        Me.AttDel.Name = "AttDel"
        Me.AttDel.Size = New System.Drawing.Size(23, 24)
        Me.AttDel.Text = "Delete Row"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 27)
        '
        'TypLab
        '
        Me.TypLab.Margin = New System.Windows.Forms.Padding(3, 1, 0, 2)
        Me.TypLab.Name = "TypLab"
        Me.TypLab.Size = New System.Drawing.Size(36, 24)
        Me.TypLab.Text = "Type:"
        '
        'TypLst
        '
        Me.TypLst.AutoSize = False
        Me.TypLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypLst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TypLst.Items.AddRange(New Object() {"Attach", "Overlay", "Insert"})
        Me.TypLst.Name = "TypLst"
        Me.TypLst.Size = New System.Drawing.Size(63, 23)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Margin = New System.Windows.Forms.Padding(3, 1, 0, 2)
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(51, 24)
        Me.ToolStripLabel1.Text = "Layouts:"
        '
        'LyoFld
        '
        Me.LyoFld.AutoSize = False
        Me.LyoFld.Name = "LyoFld"
        Me.LyoFld.Size = New System.Drawing.Size(90, 25)
        Me.LyoFld.Text = "Model"
        '
        'LayLbl
        '
        Me.LayLbl.Margin = New System.Windows.Forms.Padding(3, 1, 0, 2)
        Me.LayLbl.Name = "LayLbl"
        Me.LayLbl.Size = New System.Drawing.Size(38, 24)
        Me.LayLbl.Text = "Layer:"
        '
        'LayFld
        '
        Me.LayFld.AutoSize = False
        Me.LayFld.Name = "LayFld"
        Me.LayFld.Size = New System.Drawing.Size(54, 25)
        Me.LayFld.Text = "0"
        '
        'InsLbl
        '
        Me.InsLbl.Margin = New System.Windows.Forms.Padding(3, 1, 0, 2)
        Me.InsLbl.Name = "InsLbl"
        Me.InsLbl.Size = New System.Drawing.Size(38, 24)
        Me.InsLbl.Text = "Point:"
        '
        'InsFld
        '
        Me.InsFld.AutoSize = False
        Me.InsFld.Name = "InsFld"
        Me.InsFld.Size = New System.Drawing.Size(42, 25)
        Me.InsFld.Text = "0,0,0"
        '
        'SclLbl
        '
        Me.SclLbl.Margin = New System.Windows.Forms.Padding(3, 1, 0, 2)
        Me.SclLbl.Name = "SclLbl"
        Me.SclLbl.Size = New System.Drawing.Size(37, 24)
        Me.SclLbl.Text = "Scale:"
        '
        'SclFld
        '
        Me.SclFld.AutoSize = False
        Me.SclFld.Name = "SclFld"
        Me.SclFld.Size = New System.Drawing.Size(42, 25)
        Me.SclFld.Text = "1,1,1"
        '
        'PthLbl
        '
        Me.PthLbl.Margin = New System.Windows.Forms.Padding(3, 1, 0, 2)
        Me.PthLbl.Name = "PthLbl"
        Me.PthLbl.Size = New System.Drawing.Size(34, 24)
        Me.PthLbl.Text = "Path:"
        '
        'PthLst
        '
        Me.PthLst.AutoSize = False
        Me.PthLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PthLst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PthLst.Items.AddRange(New Object() {"Full", "Relative"})
        Me.PthLst.Name = "PthLst"
        Me.PthLst.Size = New System.Drawing.Size(63, 23)
        '
        'XrefAttach
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(757, 373)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(765, 400)
        Me.Name = "XrefAttach"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Xref Attach"
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.ResumeLayout(False)
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcFrm.PerformLayout()
        Me.PrcBar.ResumeLayout(False)
        Me.PrcBar.PerformLayout()
        Me.AttFrm.ResumeLayout(False)
        Me.AttFrm.PerformLayout()
        Me.AttBar.ResumeLayout(False)
        Me.AttBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents PrcFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PrcBar As System.Windows.Forms.ToolStrip
    Friend WithEvents PrcNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents AttFrm As System.Windows.Forms.GroupBox
    Friend WithEvents AttGrd As System.Windows.Forms.DataGridView
    Friend WithEvents AttBar As System.Windows.Forms.ToolStrip
    Friend WithEvents AttNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents AttAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TypLab As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TypLst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents PthLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents PthLst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents InsLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents InsFld As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SclLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SclFld As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents LyoFld As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents AttLod As System.Windows.Forms.ToolStripButton
    Friend WithEvents AttSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents LayLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents LayFld As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents AttNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AttTyp As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents AttLyo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AttLay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AttPnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AttScl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AttRot As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AttPth As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents AttFul As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AttDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcFil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcFol As System.Windows.Forms.DataGridViewTextBoxColumn

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DwgPropsEdit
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DwgPropsEdit))
        Me.RepTbr = New System.Windows.Forms.ToolStrip()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.TbrUnd = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.BakFil = New System.Windows.Forms.ToolStripButton()
        Me.PreDat = New System.Windows.Forms.ToolStripButton()
        Me.WebPan = New System.Windows.Forms.Panel()
        Me.StaStr = New System.Windows.Forms.StatusStrip()
        Me.StaLab = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PrpLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FilVer = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CusGrd = New System.Windows.Forms.DataGridView()
        Me.PrpNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpVal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SumRev = New System.Windows.Forms.TextBox()
        Me.SumLas = New System.Windows.Forms.TextBox()
        Me.SumHyp = New System.Windows.Forms.TextBox()
        Me.SumCom = New System.Windows.Forms.TextBox()
        Me.SumKey = New System.Windows.Forms.TextBox()
        Me.SumAut = New System.Windows.Forms.TextBox()
        Me.SumSub = New System.Windows.Forms.TextBox()
        Me.SumTit = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SplLab = New System.Windows.Forms.Label()
        Me.FilNam = New System.Windows.Forms.TextBox()
        Me.FilImg = New System.Windows.Forms.PictureBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.FilCre = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.FilMod = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.FilSiz = New System.Windows.Forms.TextBox()
        Me.VerSpl = New System.Windows.Forms.SplitContainer()
        Me.HorSpl = New System.Windows.Forms.SplitContainer()
        Me.DirPan = New System.Windows.Forms.Panel()
        Me.FilPan = New System.Windows.Forms.Panel()
        Me.FilLst = New System.Windows.Forms.ListBox()
        Me.TreTbr = New System.Windows.Forms.ToolStrip()
        Me.DwgCnt = New System.Windows.Forms.ToolStripLabel()
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.DirTre = New ToolPac.SupCtlDirTree()
        Me.RepTbr.SuspendLayout()
        Me.WebPan.SuspendLayout()
        Me.StaStr.SuspendLayout()
        Me.PrpLyo.SuspendLayout()
        Me.VerSpl.Panel1.SuspendLayout()
        Me.VerSpl.Panel2.SuspendLayout()
        Me.VerSpl.SuspendLayout()
        Me.HorSpl.Panel1.SuspendLayout()
        Me.HorSpl.Panel2.SuspendLayout()
        Me.HorSpl.SuspendLayout()
        Me.DirPan.SuspendLayout()
        Me.FilPan.SuspendLayout()
        Me.TreTbr.SuspendLayout()
        Me.SuspendLayout()
        '
        'RepTbr
        '
        Me.RepTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.RepTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrSav, Me.ShoHlp, Me.TbrUnd, Me.SepOne, Me.BakFil, Me.PreDat})
        Me.RepTbr.Location = New System.Drawing.Point(0, 0)
        Me.RepTbr.Name = "RepTbr"
        Me.RepTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.RepTbr.Size = New System.Drawing.Size(587, 25)
        Me.RepTbr.TabIndex = 2
        Me.RepTbr.Text = "ToolStrip1"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = CType(resources.GetObject("TbrSav.Image"), System.Drawing.Image)
        Me.TbrSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 22)
        Me.TbrSav.Text = "Save Changes to DWG"
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), System.Drawing.Image)
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 22)
        Me.ShoHlp.Text = "Help"
        '
        'TbrUnd
        '
        Me.TbrUnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrUnd.Image = CType(resources.GetObject("TbrUnd.Image"), System.Drawing.Image)
        Me.TbrUnd.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrUnd.Name = "TbrUnd"
        Me.TbrUnd.Size = New System.Drawing.Size(23, 22)
        Me.TbrUnd.Text = "Cancel Changes Made"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 25)
        '
        'BakFil
        '
        Me.BakFil.CheckOnClick = True
        Me.BakFil.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BakFil.Image = CType(resources.GetObject("BakFil.Image"), System.Drawing.Image)
        Me.BakFil.ImageTransparentColor = System.Drawing.Color.White
        Me.BakFil.Name = "BakFil"
        Me.BakFil.Size = New System.Drawing.Size(23, 22)
        Me.BakFil.Text = "Backup File Before Save"
        '
        'PreDat
        '
        Me.PreDat.CheckOnClick = True
        Me.PreDat.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PreDat.Image = CType(resources.GetObject("PreDat.Image"), System.Drawing.Image)
        Me.PreDat.ImageTransparentColor = System.Drawing.Color.White
        Me.PreDat.Name = "PreDat"
        Me.PreDat.Size = New System.Drawing.Size(23, 22)
        Me.PreDat.Text = "Preserve Existing Date/Time"
        '
        'WebPan
        '
        Me.WebPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.WebPan.Controls.Add(Me.StaStr)
        Me.WebPan.Controls.Add(Me.PrpLyo)
        Me.WebPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebPan.Location = New System.Drawing.Point(0, 25)
        Me.WebPan.Name = "WebPan"
        Me.WebPan.Size = New System.Drawing.Size(587, 541)
        Me.WebPan.TabIndex = 3
        '
        'StaStr
        '
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaLab})
        Me.StaStr.Location = New System.Drawing.Point(0, 515)
        Me.StaStr.Name = "StaStr"
        Me.StaStr.Size = New System.Drawing.Size(583, 22)
        Me.StaStr.SizingGrip = False
        Me.StaStr.TabIndex = 99
        '
        'StaLab
        '
        Me.StaLab.Name = "StaLab"
        Me.StaLab.Size = New System.Drawing.Size(568, 17)
        Me.StaLab.Spring = True
        Me.StaLab.Text = "..."
        Me.StaLab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PrpLyo
        '
        Me.PrpLyo.ColumnCount = 5
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrpLyo.Controls.Add(Me.FilVer, 1, 1)
        Me.PrpLyo.Controls.Add(Me.Label17, 0, 1)
        Me.PrpLyo.Controls.Add(Me.Label11, 0, 0)
        Me.PrpLyo.Controls.Add(Me.CusGrd, 4, 4)
        Me.PrpLyo.Controls.Add(Me.SumRev, 1, 11)
        Me.PrpLyo.Controls.Add(Me.SumLas, 1, 10)
        Me.PrpLyo.Controls.Add(Me.SumHyp, 1, 9)
        Me.PrpLyo.Controls.Add(Me.SumCom, 1, 8)
        Me.PrpLyo.Controls.Add(Me.SumKey, 1, 7)
        Me.PrpLyo.Controls.Add(Me.SumAut, 1, 6)
        Me.PrpLyo.Controls.Add(Me.SumSub, 1, 5)
        Me.PrpLyo.Controls.Add(Me.SumTit, 1, 4)
        Me.PrpLyo.Controls.Add(Me.Label1, 0, 4)
        Me.PrpLyo.Controls.Add(Me.Label2, 0, 5)
        Me.PrpLyo.Controls.Add(Me.Label3, 0, 6)
        Me.PrpLyo.Controls.Add(Me.Label4, 0, 7)
        Me.PrpLyo.Controls.Add(Me.Label5, 0, 8)
        Me.PrpLyo.Controls.Add(Me.Label6, 0, 9)
        Me.PrpLyo.Controls.Add(Me.Label7, 0, 10)
        Me.PrpLyo.Controls.Add(Me.Label8, 0, 11)
        Me.PrpLyo.Controls.Add(Me.SplLab, 1, 3)
        Me.PrpLyo.Controls.Add(Me.FilNam, 1, 0)
        Me.PrpLyo.Controls.Add(Me.Label9, 0, 2)
        Me.PrpLyo.Controls.Add(Me.FilCre, 1, 2)
        Me.PrpLyo.Controls.Add(Me.Label10, 2, 2)
        Me.PrpLyo.Controls.Add(Me.FilMod, 3, 2)
        Me.PrpLyo.Controls.Add(Me.Label18, 2, 1)
        Me.PrpLyo.Controls.Add(Me.FilSiz, 3, 1)
        Me.PrpLyo.Controls.Add(Me.FilImg, 4, 0)
        Me.PrpLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpLyo.Location = New System.Drawing.Point(0, 0)
        Me.PrpLyo.Name = "PrpLyo"
        Me.PrpLyo.RowCount = 12
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.Size = New System.Drawing.Size(583, 537)
        Me.PrpLyo.TabIndex = 20
        '
        'FilVer
        '
        Me.FilVer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilVer.BackColor = System.Drawing.SystemColors.Control
        Me.FilVer.Location = New System.Drawing.Point(65, 29)
        Me.FilVer.Name = "FilVer"
        Me.FilVer.ReadOnly = True
        Me.FilVer.Size = New System.Drawing.Size(84, 20)
        Me.FilVer.TabIndex = 99
        Me.FilVer.TabStop = False
        Me.FilVer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(17, 32)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(45, 13)
        Me.Label17.TabIndex = 105
        Me.Label17.Text = "Version:"
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(24, 6)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(38, 13)
        Me.Label11.TabIndex = 102
        Me.Label11.Text = "Name:"
        '
        'CusGrd
        '
        Me.CusGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CusGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.CusGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CusGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrpNam, Me.PrpVal})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CusGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.CusGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CusGrd.Location = New System.Drawing.Point(311, 105)
        Me.CusGrd.Name = "CusGrd"
        Me.CusGrd.RowHeadersWidth = 24
        Me.PrpLyo.SetRowSpan(Me.CusGrd, 7)
        Me.CusGrd.RowTemplate.Height = 20
        Me.CusGrd.Size = New System.Drawing.Size(269, 403)
        Me.CusGrd.TabIndex = 40
        '
        'PrpNam
        '
        Me.PrpNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.PrpNam.HeaderText = "Name"
        Me.PrpNam.Name = "PrpNam"
        Me.PrpNam.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrpNam.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PrpNam.Width = 41
        '
        'PrpVal
        '
        Me.PrpVal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PrpVal.HeaderText = "Value"
        Me.PrpVal.Name = "PrpVal"
        '
        'SumRev
        '
        Me.SumRev.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLyo.SetColumnSpan(Me.SumRev, 3)
        Me.SumRev.Location = New System.Drawing.Point(65, 514)
        Me.SumRev.Name = "SumRev"
        Me.SumRev.Size = New System.Drawing.Size(240, 20)
        Me.SumRev.TabIndex = 25
        '
        'SumLas
        '
        Me.SumLas.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLyo.SetColumnSpan(Me.SumLas, 3)
        Me.SumLas.Location = New System.Drawing.Point(65, 488)
        Me.SumLas.Name = "SumLas"
        Me.SumLas.Size = New System.Drawing.Size(240, 20)
        Me.SumLas.TabIndex = 24
        '
        'SumHyp
        '
        Me.SumHyp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLyo.SetColumnSpan(Me.SumHyp, 3)
        Me.SumHyp.Location = New System.Drawing.Point(65, 462)
        Me.SumHyp.Name = "SumHyp"
        Me.SumHyp.Size = New System.Drawing.Size(240, 20)
        Me.SumHyp.TabIndex = 23
        '
        'SumCom
        '
        Me.PrpLyo.SetColumnSpan(Me.SumCom, 3)
        Me.SumCom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SumCom.Location = New System.Drawing.Point(65, 209)
        Me.SumCom.Multiline = True
        Me.SumCom.Name = "SumCom"
        Me.SumCom.Size = New System.Drawing.Size(240, 247)
        Me.SumCom.TabIndex = 22
        '
        'SumKey
        '
        Me.SumKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLyo.SetColumnSpan(Me.SumKey, 3)
        Me.SumKey.Location = New System.Drawing.Point(65, 183)
        Me.SumKey.Name = "SumKey"
        Me.SumKey.Size = New System.Drawing.Size(240, 20)
        Me.SumKey.TabIndex = 21
        '
        'SumAut
        '
        Me.SumAut.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLyo.SetColumnSpan(Me.SumAut, 3)
        Me.SumAut.Location = New System.Drawing.Point(65, 157)
        Me.SumAut.Name = "SumAut"
        Me.SumAut.Size = New System.Drawing.Size(240, 20)
        Me.SumAut.TabIndex = 20
        '
        'SumSub
        '
        Me.SumSub.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLyo.SetColumnSpan(Me.SumSub, 3)
        Me.SumSub.Location = New System.Drawing.Point(65, 131)
        Me.SumSub.Name = "SumSub"
        Me.SumSub.Size = New System.Drawing.Size(240, 20)
        Me.SumSub.TabIndex = 19
        '
        'SumTit
        '
        Me.SumTit.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLyo.SetColumnSpan(Me.SumTit, 3)
        Me.SumTit.Location = New System.Drawing.Point(65, 105)
        Me.SumTit.Name = "SumTit"
        Me.SumTit.Size = New System.Drawing.Size(240, 20)
        Me.SumTit.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 108)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 13)
        Me.Label1.TabIndex = 41
        Me.Label1.Text = "Title:"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 134)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "Subject:"
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 160)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 13)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "Author:"
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 186)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 44
        Me.Label4.Text = "Keywords:"
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 209)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 13)
        Me.Label5.TabIndex = 45
        Me.Label5.Text = "Comments:"
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 465)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 13)
        Me.Label6.TabIndex = 46
        Me.Label6.Text = "Hyperlink:"
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 491)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 13)
        Me.Label7.TabIndex = 47
        Me.Label7.Text = "Saved By:"
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 517)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(51, 13)
        Me.Label8.TabIndex = 48
        Me.Label8.Text = "Revision:"
        '
        'SplLab
        '
        Me.SplLab.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplLab.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrpLyo.SetColumnSpan(Me.SplLab, 3)
        Me.SplLab.Location = New System.Drawing.Point(65, 98)
        Me.SplLab.Name = "SplLab"
        Me.SplLab.Size = New System.Drawing.Size(240, 4)
        Me.SplLab.TabIndex = 99
        '
        'FilNam
        '
        Me.FilNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilNam.BackColor = System.Drawing.SystemColors.Control
        Me.PrpLyo.SetColumnSpan(Me.FilNam, 3)
        Me.FilNam.Location = New System.Drawing.Point(65, 3)
        Me.FilNam.Name = "FilNam"
        Me.FilNam.ReadOnly = True
        Me.FilNam.Size = New System.Drawing.Size(240, 20)
        Me.FilNam.TabIndex = 99
        Me.FilNam.TabStop = False
        '
        'FilImg
        '
        Me.FilImg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FilImg.BackColor = System.Drawing.SystemColors.Control
        Me.FilImg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FilImg.Location = New System.Drawing.Point(311, 3)
        Me.FilImg.Name = "FilImg"
        Me.PrpLyo.SetRowSpan(Me.FilImg, 3)
        Me.FilImg.Size = New System.Drawing.Size(142, 92)
        Me.FilImg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.FilImg.TabIndex = 0
        Me.FilImg.TabStop = False
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(15, 55)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 3, 0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(47, 13)
        Me.Label9.TabIndex = 49
        Me.Label9.Text = "Created:"
        '
        'FilCre
        '
        Me.FilCre.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilCre.BackColor = System.Drawing.SystemColors.Control
        Me.FilCre.Location = New System.Drawing.Point(65, 55)
        Me.FilCre.Multiline = True
        Me.FilCre.Name = "FilCre"
        Me.FilCre.ReadOnly = True
        Me.FilCre.Size = New System.Drawing.Size(84, 40)
        Me.FilCre.TabIndex = 99
        Me.FilCre.TabStop = False
        Me.FilCre.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(168, 55)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 3, 0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(50, 13)
        Me.Label10.TabIndex = 50
        Me.Label10.Text = "Modified:"
        '
        'FilMod
        '
        Me.FilMod.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilMod.BackColor = System.Drawing.SystemColors.Control
        Me.FilMod.Location = New System.Drawing.Point(221, 55)
        Me.FilMod.Multiline = True
        Me.FilMod.Name = "FilMod"
        Me.FilMod.ReadOnly = True
        Me.FilMod.Size = New System.Drawing.Size(84, 40)
        Me.FilMod.TabIndex = 99
        Me.FilMod.TabStop = False
        Me.FilMod.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(188, 32)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(30, 13)
        Me.Label18.TabIndex = 107
        Me.Label18.Text = "Size:"
        '
        'FilSiz
        '
        Me.FilSiz.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilSiz.BackColor = System.Drawing.SystemColors.Control
        Me.FilSiz.Location = New System.Drawing.Point(221, 29)
        Me.FilSiz.Name = "FilSiz"
        Me.FilSiz.ReadOnly = True
        Me.FilSiz.Size = New System.Drawing.Size(84, 20)
        Me.FilSiz.TabIndex = 99
        Me.FilSiz.TabStop = False
        Me.FilSiz.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'VerSpl
        '
        Me.VerSpl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VerSpl.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.VerSpl.Location = New System.Drawing.Point(0, 0)
        Me.VerSpl.Name = "VerSpl"
        '
        'VerSpl.Panel1
        '
        Me.VerSpl.Panel1.Controls.Add(Me.HorSpl)
        Me.VerSpl.Panel1.Controls.Add(Me.TreTbr)
        '
        'VerSpl.Panel2
        '
        Me.VerSpl.Panel2.Controls.Add(Me.WebPan)
        Me.VerSpl.Panel2.Controls.Add(Me.RepTbr)
        Me.VerSpl.Size = New System.Drawing.Size(788, 566)
        Me.VerSpl.SplitterDistance = 197
        Me.VerSpl.TabIndex = 40
        '
        'HorSpl
        '
        Me.HorSpl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HorSpl.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.HorSpl.Location = New System.Drawing.Point(0, 25)
        Me.HorSpl.Name = "HorSpl"
        Me.HorSpl.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'HorSpl.Panel1
        '
        Me.HorSpl.Panel1.Controls.Add(Me.DirPan)
        '
        'HorSpl.Panel2
        '
        Me.HorSpl.Panel2.Controls.Add(Me.FilPan)
        Me.HorSpl.Size = New System.Drawing.Size(197, 541)
        Me.HorSpl.SplitterDistance = 284
        Me.HorSpl.TabIndex = 4
        '
        'DirPan
        '
        Me.DirPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DirPan.Controls.Add(Me.DirTre)
        Me.DirPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DirPan.Location = New System.Drawing.Point(0, 0)
        Me.DirPan.Name = "DirPan"
        Me.DirPan.Size = New System.Drawing.Size(197, 284)
        Me.DirPan.TabIndex = 1
        '
        'FilPan
        '
        Me.FilPan.BackColor = System.Drawing.SystemColors.Window
        Me.FilPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FilPan.Controls.Add(Me.FilLst)
        Me.FilPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilPan.Location = New System.Drawing.Point(0, 0)
        Me.FilPan.Name = "FilPan"
        Me.FilPan.Padding = New System.Windows.Forms.Padding(3)
        Me.FilPan.Size = New System.Drawing.Size(197, 253)
        Me.FilPan.TabIndex = 1
        '
        'FilLst
        '
        Me.FilLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.FilLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilLst.FormattingEnabled = True
        Me.FilLst.Location = New System.Drawing.Point(3, 3)
        Me.FilLst.Name = "FilLst"
        Me.FilLst.Size = New System.Drawing.Size(187, 243)
        Me.FilLst.TabIndex = 0
        '
        'TreTbr
        '
        Me.TreTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TreTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DwgCnt})
        Me.TreTbr.Location = New System.Drawing.Point(0, 0)
        Me.TreTbr.Name = "TreTbr"
        Me.TreTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TreTbr.Size = New System.Drawing.Size(197, 25)
        Me.TreTbr.TabIndex = 3
        Me.TreTbr.Text = "ToolStrip1"
        '
        'DwgCnt
        '
        Me.DwgCnt.Name = "DwgCnt"
        Me.DwgCnt.Size = New System.Drawing.Size(73, 22)
        Me.DwgCnt.Text = "(0) Drawings"
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgLst.Images.SetKeyName(0, "mycomputer.bmp")
        Me.ImgLst.Images.SetKeyName(1, "drivestandard.bmp")
        Me.ImgLst.Images.SetKeyName(2, "drivecdrom.bmp")
        Me.ImgLst.Images.SetKeyName(3, "drivenetwork.bmp")
        Me.ImgLst.Images.SetKeyName(4, "driveremove.bmp")
        Me.ImgLst.Images.SetKeyName(5, "folderc.bmp")
        Me.ImgLst.Images.SetKeyName(6, "entirenet.bmp")
        '
        'DirTre
        '
        Me.DirTre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DirTre.Location = New System.Drawing.Point(0, 0)
        Me.DirTre.Name = "DirTre"
        Me.DirTre.Size = New System.Drawing.Size(193, 280)
        Me.DirTre.TabIndex = 0
        '
        'DwgPropsEdit
        '
        Me.ClientSize = New System.Drawing.Size(788, 566)
        Me.Controls.Add(Me.VerSpl)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 250)
        Me.Name = "DwgPropsEdit"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Properties Edit"
        Me.RepTbr.ResumeLayout(False)
        Me.RepTbr.PerformLayout()
        Me.WebPan.ResumeLayout(False)
        Me.WebPan.PerformLayout()
        Me.StaStr.ResumeLayout(False)
        Me.StaStr.PerformLayout()
        Me.PrpLyo.ResumeLayout(False)
        Me.PrpLyo.PerformLayout()
        Me.VerSpl.Panel1.ResumeLayout(False)
        Me.VerSpl.Panel1.PerformLayout()
        Me.VerSpl.Panel2.ResumeLayout(False)
        Me.VerSpl.Panel2.PerformLayout()
        Me.VerSpl.ResumeLayout(False)
        Me.HorSpl.Panel1.ResumeLayout(False)
        Me.HorSpl.Panel2.ResumeLayout(False)
        Me.HorSpl.ResumeLayout(False)
        Me.DirPan.ResumeLayout(False)
        Me.FilPan.ResumeLayout(False)
        Me.TreTbr.ResumeLayout(False)
        Me.TreTbr.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RepTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents WebPan As System.Windows.Forms.Panel
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents VerSpl As System.Windows.Forms.SplitContainer
    Friend WithEvents ImgLst As System.Windows.Forms.ImageList
    Friend WithEvents TreTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents DirPan As System.Windows.Forms.Panel
    Friend WithEvents DwgCnt As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DirTre As SupCtlDirTree
    Friend WithEvents HorSpl As System.Windows.Forms.SplitContainer
    Friend WithEvents FilPan As System.Windows.Forms.Panel
    Friend WithEvents FilLst As System.Windows.Forms.ListBox
    Friend WithEvents PrpLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CusGrd As System.Windows.Forms.DataGridView
    Friend WithEvents SumRev As System.Windows.Forms.TextBox
    Friend WithEvents SumLas As System.Windows.Forms.TextBox
    Friend WithEvents SumHyp As System.Windows.Forms.TextBox
    Friend WithEvents SumCom As System.Windows.Forms.TextBox
    Friend WithEvents SumKey As System.Windows.Forms.TextBox
    Friend WithEvents SumAut As System.Windows.Forms.TextBox
    Friend WithEvents SumSub As System.Windows.Forms.TextBox
    Friend WithEvents SumTit As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents SplLab As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents FilMod As System.Windows.Forms.TextBox
    Friend WithEvents FilCre As System.Windows.Forms.TextBox
    Friend WithEvents FilNam As System.Windows.Forms.TextBox
    Friend WithEvents FilImg As System.Windows.Forms.PictureBox
    Friend WithEvents FilVer As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents FilSiz As System.Windows.Forms.TextBox
    Friend WithEvents PrpNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpVal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StaStr As System.Windows.Forms.StatusStrip
    Friend WithEvents StaLab As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents BakFil As System.Windows.Forms.ToolStripButton
    Friend WithEvents PreDat As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrUnd As System.Windows.Forms.ToolStripButton

End Class

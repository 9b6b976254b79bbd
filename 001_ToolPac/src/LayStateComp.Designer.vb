<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LayStateComp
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
    Friend WithEvents StaGrd As System.Windows.Forms.DataGridView
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LayStateComp))
        Me.StaGrd = New System.Windows.Forms.DataGridView()
        Me.StaTog = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.StaNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StaDes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChkLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ChkLok = New System.Windows.Forms.CheckBox()
        Me.ChkFrz = New System.Windows.Forms.CheckBox()
        Me.ChkOff = New System.Windows.Forms.CheckBox()
        Me.ChkCol = New System.Windows.Forms.CheckBox()
        Me.ChkLtp = New System.Windows.Forms.CheckBox()
        Me.ChkLwt = New System.Windows.Forms.CheckBox()
        Me.ChkPst = New System.Windows.Forms.CheckBox()
        Me.ChkPlt = New System.Windows.Forms.CheckBox()
        Me.ChkTrn = New System.Windows.Forms.CheckBox()
        Me.ChkNvf = New System.Windows.Forms.CheckBox()
        Me.VerSpl = New System.Windows.Forms.SplitContainer()
        Me.StaBar = New System.Windows.Forms.ToolStrip()
        Me.RepGen = New System.Windows.Forms.ToolStripButton()
        Me.WebPan = New System.Windows.Forms.Panel()
        Me.WebWin = New System.Windows.Forms.WebBrowser()
        Me.RepBar = New System.Windows.Forms.ToolStrip()
        Me.HtmFnt = New System.Windows.Forms.ToolStripComboBox()
        Me.HtmSiz = New System.Windows.Forms.ToolStripComboBox()
        Me.HtmPad = New System.Windows.Forms.ToolStripComboBox()
        Me.HtmBrd = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.LftLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ChkFrm = New System.Windows.Forms.GroupBox()
        Me.ChkLyo.SuspendLayout()
        Me.VerSpl.Panel1.SuspendLayout()
        Me.VerSpl.Panel2.SuspendLayout()
        Me.VerSpl.SuspendLayout()
        Me.StaBar.SuspendLayout()
        Me.WebPan.SuspendLayout()
        Me.RepBar.SuspendLayout()
        Me.LftLyo.SuspendLayout()
        Me.ChkFrm.SuspendLayout()
        Me.SuspendLayout()
        '
        'StaGrd
        '
        Me.StaGrd.AllowUserToAddRows = False
        Me.StaGrd.AllowUserToDeleteRows = False
        Me.StaGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.StaGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.StaGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.StaGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.StaTog, Me.StaNam, Me.StaDes})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.StaGrd.DefaultCellStyle = DataGridViewCellStyle3
        Me.StaGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StaGrd.Location = New System.Drawing.Point(3, 3)
        Me.StaGrd.MultiSelect = False
        Me.StaGrd.Name = "StaGrd"
        Me.StaGrd.RowHeadersVisible = False
        Me.StaGrd.RowTemplate.Height = 21
        Me.StaGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.StaGrd.Size = New System.Drawing.Size(137, 211)
        Me.StaGrd.TabIndex = 3
        '
        'StaTog
        '
        Me.StaTog.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.StaTog.HeaderText = "*"
        Me.StaTog.Name = "StaTog"
        Me.StaTog.Width = 19
        '
        'StaNam
        '
        Me.StaNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.StaNam.HeaderText = "State"
        Me.StaNam.Name = "StaNam"
        Me.StaNam.ReadOnly = True
        '
        'StaDes
        '
        Me.StaDes.HeaderText = "Desc"
        Me.StaDes.Name = "StaDes"
        Me.StaDes.ReadOnly = True
        Me.StaDes.Visible = False
        '
        'ChkLyo
        '
        Me.ChkLyo.AutoSize = True
        Me.ChkLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ChkLyo.ColumnCount = 1
        Me.ChkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ChkLyo.Controls.Add(Me.ChkLok, 0, 2)
        Me.ChkLyo.Controls.Add(Me.ChkFrz, 0, 1)
        Me.ChkLyo.Controls.Add(Me.ChkOff, 0, 0)
        Me.ChkLyo.Controls.Add(Me.ChkCol, 0, 3)
        Me.ChkLyo.Controls.Add(Me.ChkLtp, 0, 4)
        Me.ChkLyo.Controls.Add(Me.ChkLwt, 0, 5)
        Me.ChkLyo.Controls.Add(Me.ChkPst, 0, 8)
        Me.ChkLyo.Controls.Add(Me.ChkPlt, 0, 7)
        Me.ChkLyo.Controls.Add(Me.ChkTrn, 0, 6)
        Me.ChkLyo.Controls.Add(Me.ChkNvf, 0, 9)
        Me.ChkLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkLyo.Location = New System.Drawing.Point(3, 16)
        Me.ChkLyo.Name = "ChkLyo"
        Me.ChkLyo.RowCount = 10
        Me.ChkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ChkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ChkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ChkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ChkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ChkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ChkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ChkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ChkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ChkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ChkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ChkLyo.Size = New System.Drawing.Size(131, 194)
        Me.ChkLyo.TabIndex = 3
        '
        'ChkLok
        '
        Me.ChkLok.AutoSize = True
        Me.ChkLok.Location = New System.Drawing.Point(3, 41)
        Me.ChkLok.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.ChkLok.Name = "ChkLok"
        Me.ChkLok.Size = New System.Drawing.Size(50, 17)
        Me.ChkLok.TabIndex = 5
        Me.ChkLok.Text = "Lock"
        Me.ChkLok.UseVisualStyleBackColor = True
        '
        'ChkFrz
        '
        Me.ChkFrz.AutoSize = True
        Me.ChkFrz.Location = New System.Drawing.Point(3, 22)
        Me.ChkFrz.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.ChkFrz.Name = "ChkFrz"
        Me.ChkFrz.Size = New System.Drawing.Size(58, 17)
        Me.ChkFrz.TabIndex = 4
        Me.ChkFrz.Text = "Freeze"
        Me.ChkFrz.UseVisualStyleBackColor = True
        '
        'ChkOff
        '
        Me.ChkOff.AutoSize = True
        Me.ChkOff.Location = New System.Drawing.Point(3, 3)
        Me.ChkOff.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.ChkOff.Name = "ChkOff"
        Me.ChkOff.Size = New System.Drawing.Size(40, 17)
        Me.ChkOff.TabIndex = 3
        Me.ChkOff.Text = "Off"
        Me.ChkOff.UseVisualStyleBackColor = True
        '
        'ChkCol
        '
        Me.ChkCol.AutoSize = True
        Me.ChkCol.Location = New System.Drawing.Point(3, 60)
        Me.ChkCol.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.ChkCol.Name = "ChkCol"
        Me.ChkCol.Size = New System.Drawing.Size(50, 17)
        Me.ChkCol.TabIndex = 6
        Me.ChkCol.Text = "Color"
        Me.ChkCol.UseVisualStyleBackColor = True
        '
        'ChkLtp
        '
        Me.ChkLtp.AutoSize = True
        Me.ChkLtp.Location = New System.Drawing.Point(3, 79)
        Me.ChkLtp.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.ChkLtp.Name = "ChkLtp"
        Me.ChkLtp.Size = New System.Drawing.Size(66, 17)
        Me.ChkLtp.TabIndex = 7
        Me.ChkLtp.Text = "Linetype"
        Me.ChkLtp.UseVisualStyleBackColor = True
        '
        'ChkLwt
        '
        Me.ChkLwt.AutoSize = True
        Me.ChkLwt.Location = New System.Drawing.Point(3, 98)
        Me.ChkLwt.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.ChkLwt.Name = "ChkLwt"
        Me.ChkLwt.Size = New System.Drawing.Size(77, 17)
        Me.ChkLwt.TabIndex = 8
        Me.ChkLwt.Text = "Lineweight"
        Me.ChkLwt.UseVisualStyleBackColor = True
        '
        'ChkPst
        '
        Me.ChkPst.AutoSize = True
        Me.ChkPst.Location = New System.Drawing.Point(3, 155)
        Me.ChkPst.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.ChkPst.Name = "ChkPst"
        Me.ChkPst.Size = New System.Drawing.Size(67, 17)
        Me.ChkPst.TabIndex = 10
        Me.ChkPst.Text = "PlotStyle"
        Me.ChkPst.UseVisualStyleBackColor = True
        '
        'ChkPlt
        '
        Me.ChkPlt.AutoSize = True
        Me.ChkPlt.Location = New System.Drawing.Point(3, 136)
        Me.ChkPlt.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.ChkPlt.Name = "ChkPlt"
        Me.ChkPlt.Size = New System.Drawing.Size(44, 17)
        Me.ChkPlt.TabIndex = 9
        Me.ChkPlt.Text = "Plot"
        Me.ChkPlt.UseVisualStyleBackColor = True
        '
        'ChkTrn
        '
        Me.ChkTrn.AutoSize = True
        Me.ChkTrn.Location = New System.Drawing.Point(3, 117)
        Me.ChkTrn.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.ChkTrn.Name = "ChkTrn"
        Me.ChkTrn.Size = New System.Drawing.Size(91, 17)
        Me.ChkTrn.TabIndex = 13
        Me.ChkTrn.Text = "Transparency"
        Me.ChkTrn.UseVisualStyleBackColor = True
        '
        'ChkNvf
        '
        Me.ChkNvf.AutoSize = True
        Me.ChkNvf.Location = New System.Drawing.Point(3, 174)
        Me.ChkNvf.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.ChkNvf.Name = "ChkNvf"
        Me.ChkNvf.Size = New System.Drawing.Size(67, 17)
        Me.ChkNvf.TabIndex = 11
        Me.ChkNvf.Text = "Viewport"
        Me.ChkNvf.UseVisualStyleBackColor = True
        '
        'VerSpl
        '
        Me.VerSpl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VerSpl.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.VerSpl.Location = New System.Drawing.Point(3, 3)
        Me.VerSpl.Name = "VerSpl"
        '
        'VerSpl.Panel1
        '
        Me.VerSpl.Panel1.Controls.Add(Me.LftLyo)
        Me.VerSpl.Panel1.Controls.Add(Me.StaBar)
        '
        'VerSpl.Panel2
        '
        Me.VerSpl.Panel2.Controls.Add(Me.WebPan)
        Me.VerSpl.Panel2.Controls.Add(Me.RepBar)
        Me.VerSpl.Size = New System.Drawing.Size(784, 464)
        Me.VerSpl.SplitterDistance = 143
        Me.VerSpl.TabIndex = 99
        Me.VerSpl.TabStop = False
        '
        'StaBar
        '
        Me.StaBar.AutoSize = False
        Me.StaBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.StaBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RepGen})
        Me.StaBar.Location = New System.Drawing.Point(0, 0)
        Me.StaBar.Name = "StaBar"
        Me.StaBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.StaBar.Size = New System.Drawing.Size(143, 28)
        Me.StaBar.TabIndex = 99
        '
        'RepGen
        '
        Me.RepGen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RepGen.Image = CType(resources.GetObject("RepGen.Image"), System.Drawing.Image)
        Me.RepGen.ImageTransparentColor = System.Drawing.Color.White
        Me.RepGen.Name = "RepGen"
        Me.RepGen.Size = New System.Drawing.Size(23, 25)
        Me.RepGen.Text = "Generate Report"
        '
        'WebPan
        '
        Me.WebPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.WebPan.Controls.Add(Me.WebWin)
        Me.WebPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebPan.Location = New System.Drawing.Point(0, 26)
        Me.WebPan.Name = "WebPan"
        Me.WebPan.Size = New System.Drawing.Size(637, 438)
        Me.WebPan.TabIndex = 3
        '
        'WebWin
        '
        Me.WebWin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebWin.IsWebBrowserContextMenuEnabled = False
        Me.WebWin.Location = New System.Drawing.Point(0, 0)
        Me.WebWin.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebWin.Name = "WebWin"
        Me.WebWin.Size = New System.Drawing.Size(633, 434)
        Me.WebWin.TabIndex = 2
        '
        'RepBar
        '
        Me.RepBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.RepBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HtmFnt, Me.HtmSiz, Me.HtmPad, Me.HtmBrd, Me.SepOne, Me.TbrSav, Me.TbrPrt, Me.SepTwo, Me.TbrCpy, Me.TbrExl, Me.TbrWrd, Me.SepThr, Me.ShoHlp})
        Me.RepBar.Location = New System.Drawing.Point(0, 0)
        Me.RepBar.Name = "RepBar"
        Me.RepBar.Padding = New System.Windows.Forms.Padding(0, 0, 1, 3)
        Me.RepBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.RepBar.Size = New System.Drawing.Size(637, 26)
        Me.RepBar.TabIndex = 2
        Me.RepBar.Text = "ToolStrip1"
        '
        'HtmFnt
        '
        Me.HtmFnt.AutoSize = False
        Me.HtmFnt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HtmFnt.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.HtmFnt.Name = "HtmFnt"
        Me.HtmFnt.Size = New System.Drawing.Size(150, 23)
        Me.HtmFnt.ToolTipText = "Font Name"
        '
        'HtmSiz
        '
        Me.HtmSiz.AutoSize = False
        Me.HtmSiz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HtmSiz.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.HtmSiz.Items.AddRange(New Object() {"1 (8 pt)", "2 (10 pt)", "3 (12 pt)", "4 (14 pt)", "5 (18 pt)", "6 (24 pt)", "7 (36 pt)"})
        Me.HtmSiz.Name = "HtmSiz"
        Me.HtmSiz.Size = New System.Drawing.Size(69, 23)
        '
        'HtmPad
        '
        Me.HtmPad.AutoSize = False
        Me.HtmPad.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HtmPad.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HtmPad.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.HtmPad.Name = "HtmPad"
        Me.HtmPad.Size = New System.Drawing.Size(39, 23)
        Me.HtmPad.ToolTipText = "Cell Padding"
        '
        'HtmBrd
        '
        Me.HtmBrd.CheckOnClick = True
        Me.HtmBrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HtmBrd.Image = CType(resources.GetObject("HtmBrd.Image"), System.Drawing.Image)
        Me.HtmBrd.ImageTransparentColor = System.Drawing.Color.White
        Me.HtmBrd.Name = "HtmBrd"
        Me.HtmBrd.Size = New System.Drawing.Size(23, 20)
        Me.HtmBrd.Text = "Include Grid Lines"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = CType(resources.GetObject("TbrSav.Image"), System.Drawing.Image)
        Me.TbrSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 20)
        Me.TbrSav.Text = "Save"
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = CType(resources.GetObject("TbrPrt.Image"), System.Drawing.Image)
        Me.TbrPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 20)
        Me.TbrPrt.Text = "Print"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = CType(resources.GetObject("TbrCpy.Image"), System.Drawing.Image)
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 20)
        Me.TbrCpy.Text = "Copy to Clipboard"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
        Me.TbrExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 20)
        Me.TbrExl.Text = "Export To Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), System.Drawing.Image)
        Me.TbrWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 20)
        Me.TbrWrd.Text = "Export to Word"
        '
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 23)
        '
        'ShoHlp
        '
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), System.Drawing.Image)
        Me.ShoHlp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 20)
        Me.ShoHlp.Text = "Help"
        '
        'LftLyo
        '
        Me.LftLyo.ColumnCount = 1
        Me.LftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LftLyo.Controls.Add(Me.ChkFrm, 0, 1)
        Me.LftLyo.Controls.Add(Me.StaGrd, 0, 0)
        Me.LftLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LftLyo.Location = New System.Drawing.Point(0, 28)
        Me.LftLyo.Name = "LftLyo"
        Me.LftLyo.RowCount = 2
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LftLyo.Size = New System.Drawing.Size(143, 436)
        Me.LftLyo.TabIndex = 3
        '
        'ChkFrm
        '
        Me.ChkFrm.AutoSize = True
        Me.ChkFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ChkFrm.Controls.Add(Me.ChkLyo)
        Me.ChkFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkFrm.Location = New System.Drawing.Point(3, 220)
        Me.ChkFrm.Name = "ChkFrm"
        Me.ChkFrm.Size = New System.Drawing.Size(137, 213)
        Me.ChkFrm.TabIndex = 3
        Me.ChkFrm.TabStop = False
        Me.ChkFrm.Text = "Columns"
        '
        'LayStateComp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(790, 470)
        Me.Controls.Add(Me.VerSpl)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(610, 350)
        Me.Name = "LayStateComp"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Layer State Compare"
        Me.ChkLyo.ResumeLayout(False)
        Me.ChkLyo.PerformLayout()
        Me.VerSpl.Panel1.ResumeLayout(False)
        Me.VerSpl.Panel2.ResumeLayout(False)
        Me.VerSpl.Panel2.PerformLayout()
        Me.VerSpl.ResumeLayout(False)
        Me.StaBar.ResumeLayout(False)
        Me.StaBar.PerformLayout()
        Me.WebPan.ResumeLayout(False)
        Me.RepBar.ResumeLayout(False)
        Me.RepBar.PerformLayout()
        Me.LftLyo.ResumeLayout(False)
        Me.LftLyo.PerformLayout()
        Me.ChkFrm.ResumeLayout(False)
        Me.ChkFrm.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents VerSpl As System.Windows.Forms.SplitContainer
    Friend WithEvents StaBar As System.Windows.Forms.ToolStrip
    Friend WithEvents WebPan As System.Windows.Forms.Panel
    Friend WithEvents WebWin As System.Windows.Forms.WebBrowser
    Friend WithEvents RepBar As System.Windows.Forms.ToolStrip
    Friend WithEvents HtmFnt As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents HtmSiz As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents HtmPad As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents HtmBrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents StaTog As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents StaNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StaDes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RepGen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ChkLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ChkCol As System.Windows.Forms.CheckBox
    Friend WithEvents ChkLok As System.Windows.Forms.CheckBox
    Friend WithEvents ChkFrz As System.Windows.Forms.CheckBox
    Friend WithEvents ChkOff As System.Windows.Forms.CheckBox
    Friend WithEvents ChkLwt As System.Windows.Forms.CheckBox
    Friend WithEvents ChkLtp As System.Windows.Forms.CheckBox
    Friend WithEvents ChkNvf As System.Windows.Forms.CheckBox
    Friend WithEvents ChkPst As System.Windows.Forms.CheckBox
    Friend WithEvents ChkPlt As System.Windows.Forms.CheckBox
    Friend WithEvents ChkTrn As System.Windows.Forms.CheckBox
    Friend WithEvents LftLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ChkFrm As System.Windows.Forms.GroupBox
End Class

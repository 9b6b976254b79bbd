<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgExifEditor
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
    Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle
    Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    DataGridViewCellStyle3 = New System.Windows.Forms.DataGridViewCellStyle()
    DataGridViewCellStyle4 = New System.Windows.Forms.DataGridViewCellStyle()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImgExifEditor))
    Me.LftLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.DetFrm = New System.Windows.Forms.GroupBox()
    Me.DetLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.SngFmt = New System.Windows.Forms.Label()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.SngDim = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.SngSiz = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.SngNam = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.PrpFrm = New System.Windows.Forms.GroupBox()
    Me.PrcGrd = New System.Windows.Forms.DataGridView()
    Me.FldCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.ValCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.ConBar = New System.Windows.Forms.ToolStrip()
    Me.TbrLod = New System.Windows.Forms.ToolStripButton()
    Me.TbrSav = New System.Windows.Forms.ToolStripButton()
    Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
    Me.MakBak = New System.Windows.Forms.ToolStripButton()
    Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
    Me.AddPan = New System.Windows.Forms.ToolStripButton()
    Me.TbrCal = New System.Windows.Forms.ToolStripButton()
    Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
    Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
    Me.TbrExp = New System.Windows.Forms.ToolStripButton()
    Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
    Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
    Me.TbrExl = New System.Windows.Forms.ToolStripButton()
    Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
    Me.PreFrm = New System.Windows.Forms.GroupBox()
    Me.SngPre = New System.Windows.Forms.PictureBox()
    Me.SplCon = New System.Windows.Forms.SplitContainer()
    Me.RgtLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.FldBar = New System.Windows.Forms.ToolStrip()
    Me.FldAdd = New System.Windows.Forms.ToolStripButton()
    Me.FldGps = New System.Windows.Forms.ToolStripButton()
    Me.FldFrm = New System.Windows.Forms.GroupBox()
    Me.FldPan = New System.Windows.Forms.Panel()
    Me.FldLst = New System.Windows.Forms.ListBox()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.StaLab = New System.Windows.Forms.TextBox()
    Me.LftLyo.SuspendLayout()
    Me.DetFrm.SuspendLayout()
    Me.DetLyo.SuspendLayout()
    Me.PrpFrm.SuspendLayout()
    Me.ConBar.SuspendLayout()
    Me.PreFrm.SuspendLayout()
    Me.SplCon.Panel1.SuspendLayout()
    Me.SplCon.Panel2.SuspendLayout()
    Me.SplCon.SuspendLayout()
    Me.RgtLyo.SuspendLayout()
    Me.FldBar.SuspendLayout()
    Me.FldFrm.SuspendLayout()
    Me.FldPan.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'LftLyo
    '
    Me.LftLyo.ColumnCount = 2
    Me.LftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
    Me.LftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.LftLyo.Controls.Add(Me.DetFrm, 1, 1)
    Me.LftLyo.Controls.Add(Me.PrpFrm, 0, 2)
    Me.LftLyo.Controls.Add(Me.ConBar, 0, 0)
    Me.LftLyo.Controls.Add(Me.PreFrm, 0, 1)
    Me.LftLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.LftLyo.Location = New System.Drawing.Point(0, 0)
    Me.LftLyo.Name = "LftLyo"
    Me.LftLyo.RowCount = 3
    Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.LftLyo.Size = New System.Drawing.Size(392, 399)
    Me.LftLyo.TabIndex = 103
    '
    'DetFrm
    '
    Me.DetFrm.AutoSize = True
    Me.DetFrm.Controls.Add(Me.DetLyo)
    Me.DetFrm.Dock = System.Windows.Forms.DockStyle.Fill
    Me.DetFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.DetFrm.Location = New System.Drawing.Point(183, 28)
    Me.DetFrm.Name = "DetFrm"
    Me.DetFrm.Size = New System.Drawing.Size(206, 119)
    Me.DetFrm.TabIndex = 99
    Me.DetFrm.TabStop = False
    Me.DetFrm.Text = "Details"
    '
    'DetLyo
    '
    Me.DetLyo.AutoSize = True
    Me.DetLyo.ColumnCount = 2
    Me.DetLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
    Me.DetLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.DetLyo.Controls.Add(Me.SngFmt, 1, 3)
    Me.DetLyo.Controls.Add(Me.Label4, 0, 3)
    Me.DetLyo.Controls.Add(Me.SngDim, 1, 2)
    Me.DetLyo.Controls.Add(Me.Label3, 0, 2)
    Me.DetLyo.Controls.Add(Me.SngSiz, 1, 1)
    Me.DetLyo.Controls.Add(Me.Label2, 0, 1)
    Me.DetLyo.Controls.Add(Me.SngNam, 1, 0)
    Me.DetLyo.Controls.Add(Me.Label1, 0, 0)
    Me.DetLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.DetLyo.Location = New System.Drawing.Point(3, 16)
    Me.DetLyo.Name = "DetLyo"
    Me.DetLyo.RowCount = 4
    Me.DetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.DetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.DetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.DetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.DetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.DetLyo.Size = New System.Drawing.Size(200, 100)
    Me.DetLyo.TabIndex = 0
    '
    'SngFmt
    '
    Me.SngFmt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SngFmt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.SngFmt.Location = New System.Drawing.Point(51, 77)
    Me.SngFmt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.SngFmt.Name = "SngFmt"
    Me.SngFmt.Size = New System.Drawing.Size(146, 21)
    Me.SngFmt.TabIndex = 9
    Me.SngFmt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label4
    '
    Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(3, 81)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(42, 13)
    Me.Label4.TabIndex = 8
    Me.Label4.Text = "Format:"
    Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'SngDim
    '
    Me.SngDim.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SngDim.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.SngDim.Location = New System.Drawing.Point(51, 52)
    Me.SngDim.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.SngDim.Name = "SngDim"
    Me.SngDim.Size = New System.Drawing.Size(146, 21)
    Me.SngDim.TabIndex = 7
    Me.SngDim.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label3
    '
    Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(12, 56)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(33, 13)
    Me.Label3.TabIndex = 6
    Me.Label3.Text = "Dims:"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'SngSiz
    '
    Me.SngSiz.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SngSiz.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.SngSiz.Location = New System.Drawing.Point(51, 27)
    Me.SngSiz.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.SngSiz.Name = "SngSiz"
    Me.SngSiz.Size = New System.Drawing.Size(146, 21)
    Me.SngSiz.TabIndex = 5
    Me.SngSiz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label2
    '
    Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(15, 31)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(30, 13)
    Me.Label2.TabIndex = 4
    Me.Label2.Text = "Size:"
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'SngNam
    '
    Me.SngNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SngNam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.SngNam.Location = New System.Drawing.Point(51, 2)
    Me.SngNam.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.SngNam.Name = "SngNam"
    Me.SngNam.Size = New System.Drawing.Size(146, 21)
    Me.SngNam.TabIndex = 3
    Me.SngNam.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label1
    '
    Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(7, 6)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(38, 13)
    Me.Label1.TabIndex = 2
    Me.Label1.Text = "Name:"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'PrpFrm
    '
    Me.LftLyo.SetColumnSpan(Me.PrpFrm, 2)
    Me.PrpFrm.Controls.Add(Me.PrcGrd)
    Me.PrpFrm.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PrpFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.PrpFrm.Location = New System.Drawing.Point(3, 153)
    Me.PrpFrm.Name = "PrpFrm"
    Me.PrpFrm.Padding = New System.Windows.Forms.Padding(6)
    Me.PrpFrm.Size = New System.Drawing.Size(386, 243)
    Me.PrpFrm.TabIndex = 0
    Me.PrpFrm.TabStop = False
    Me.PrpFrm.Text = "Properties"
    '
    'PrcGrd
    '
    Me.PrcGrd.AllowUserToAddRows = False
    Me.PrcGrd.AllowUserToResizeColumns = False
    Me.PrcGrd.AllowUserToResizeRows = False
    Me.PrcGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
    Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
    Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FldCol, Me.ValCol})
    DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
    DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle2
    Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PrcGrd.Location = New System.Drawing.Point(6, 19)
    Me.PrcGrd.Name = "PrcGrd"
    Me.PrcGrd.RowHeadersWidth = 26
    Me.PrcGrd.RowTemplate.Height = 20
    Me.PrcGrd.Size = New System.Drawing.Size(374, 218)
    Me.PrcGrd.TabIndex = 2
    '
    'FldCol
    '
    Me.FldCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
    DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.FldCol.DefaultCellStyle = DataGridViewCellStyle3
    Me.FldCol.HeaderText = "Field"
    Me.FldCol.Name = "FldCol"
    Me.FldCol.ReadOnly = True
    Me.FldCol.Width = 54
    '
    'ValCol
    '
    Me.ValCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.ValCol.DefaultCellStyle = DataGridViewCellStyle4
    Me.ValCol.HeaderText = "Value"
    Me.ValCol.Name = "ValCol"
    '
    'ConBar
    '
    Me.LftLyo.SetColumnSpan(Me.ConBar, 2)
    Me.ConBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.ConBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrLod, Me.TbrSav, Me.ShoHlp, Me.MakBak, Me.SepOne, Me.AddPan, Me.TbrCal, Me.SepTwo, Me.TbrCpy, Me.TbrExp, Me.TbrPrt, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
    Me.ConBar.Location = New System.Drawing.Point(0, 0)
    Me.ConBar.Name = "ConBar"
    Me.ConBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.ConBar.Size = New System.Drawing.Size(392, 25)
    Me.ConBar.TabIndex = 2
    '
    'TbrLod
    '
    Me.TbrLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrLod.Image = CType(resources.GetObject("TbrLod.Image"), System.Drawing.Image)
    Me.TbrLod.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrLod.Name = "TbrLod"
    Me.TbrLod.Size = New System.Drawing.Size(23, 22)
    Me.TbrLod.Text = "Open"
    '
    'TbrSav
    '
    Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrSav.Enabled = False
    Me.TbrSav.Image = CType(resources.GetObject("TbrSav.Image"), System.Drawing.Image)
    Me.TbrSav.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrSav.Name = "TbrSav"
    Me.TbrSav.Size = New System.Drawing.Size(23, 22)
    Me.TbrSav.Text = "Save"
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
    'MakBak
    '
    Me.MakBak.CheckOnClick = True
    Me.MakBak.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.MakBak.Image = CType(resources.GetObject("MakBak.Image"), System.Drawing.Image)
    Me.MakBak.ImageTransparentColor = System.Drawing.Color.White
    Me.MakBak.Name = "MakBak"
    Me.MakBak.Size = New System.Drawing.Size(23, 22)
    Me.MakBak.Text = "Create Backup"
    '
    'SepOne
    '
    Me.SepOne.Name = "SepOne"
    Me.SepOne.Size = New System.Drawing.Size(6, 25)
    '
    'AddPan
    '
    Me.AddPan.CheckOnClick = True
    Me.AddPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.AddPan.Image = CType(resources.GetObject("AddPan.Image"), System.Drawing.Image)
    Me.AddPan.ImageTransparentColor = System.Drawing.Color.White
    Me.AddPan.Name = "AddPan"
    Me.AddPan.Size = New System.Drawing.Size(23, 22)
    Me.AddPan.Text = "Show Add Panel"
    '
    'TbrCal
    '
    Me.TbrCal.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrCal.Image = CType(resources.GetObject("TbrCal.Image"), System.Drawing.Image)
    Me.TbrCal.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrCal.Name = "TbrCal"
    Me.TbrCal.Size = New System.Drawing.Size(23, 22)
    Me.TbrCal.Text = "Calculate Degree Decimal"
    '
    'SepTwo
    '
    Me.SepTwo.Name = "SepTwo"
    Me.SepTwo.Size = New System.Drawing.Size(6, 25)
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
    'TbrExp
    '
    Me.TbrExp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrExp.Image = CType(resources.GetObject("TbrExp.Image"), System.Drawing.Image)
    Me.TbrExp.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrExp.Name = "TbrExp"
    Me.TbrExp.Size = New System.Drawing.Size(23, 22)
    Me.TbrExp.Text = "Export to File"
    '
    'TbrPrt
    '
    Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrPrt.Image = CType(resources.GetObject("TbrPrt.Image"), System.Drawing.Image)
    Me.TbrPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrPrt.Name = "TbrPrt"
    Me.TbrPrt.Size = New System.Drawing.Size(23, 22)
    Me.TbrPrt.Text = "Send to Browser"
    '
    'TbrTbl
    '
    Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrTbl.Image = CType(resources.GetObject("TbrTbl.Image"), System.Drawing.Image)
    Me.TbrTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrTbl.Name = "TbrTbl"
    Me.TbrTbl.Size = New System.Drawing.Size(23, 22)
    Me.TbrTbl.Text = "Create AutoCAD Table"
    '
    'TbrExl
    '
    Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
    Me.TbrExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrExl.Name = "TbrExl"
    Me.TbrExl.Size = New System.Drawing.Size(23, 22)
    Me.TbrExl.Text = "Export to Excel"
    '
    'TbrWrd
    '
    Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), System.Drawing.Image)
    Me.TbrWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrWrd.Name = "TbrWrd"
    Me.TbrWrd.Size = New System.Drawing.Size(23, 22)
    Me.TbrWrd.Text = "Send to Word"
    '
    'PreFrm
    '
    Me.PreFrm.AutoSize = True
    Me.PreFrm.Controls.Add(Me.SngPre)
    Me.PreFrm.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PreFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.PreFrm.Location = New System.Drawing.Point(3, 28)
    Me.PreFrm.Name = "PreFrm"
    Me.PreFrm.Padding = New System.Windows.Forms.Padding(6)
    Me.PreFrm.Size = New System.Drawing.Size(174, 119)
    Me.PreFrm.TabIndex = 99
    Me.PreFrm.TabStop = False
    Me.PreFrm.Text = "Preview"
    '
    'SngPre
    '
    Me.SngPre.BackColor = System.Drawing.SystemColors.Control
    Me.SngPre.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.SngPre.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SngPre.Location = New System.Drawing.Point(6, 19)
    Me.SngPre.Name = "SngPre"
    Me.SngPre.Size = New System.Drawing.Size(162, 94)
    Me.SngPre.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
    Me.SngPre.TabIndex = 0
    Me.SngPre.TabStop = False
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
    Me.SplCon.Panel1.Controls.Add(Me.LftLyo)
    '
    'SplCon.Panel2
    '
    Me.SplCon.Panel2.Controls.Add(Me.RgtLyo)
    Me.SplCon.Size = New System.Drawing.Size(584, 399)
    Me.SplCon.SplitterDistance = 392
    Me.SplCon.TabIndex = 99
    Me.SplCon.TabStop = False
    '
    'RgtLyo
    '
    Me.RgtLyo.ColumnCount = 1
    Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.RgtLyo.Controls.Add(Me.FldBar, 0, 0)
    Me.RgtLyo.Controls.Add(Me.FldFrm, 0, 1)
    Me.RgtLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.RgtLyo.Location = New System.Drawing.Point(0, 0)
    Me.RgtLyo.Name = "RgtLyo"
    Me.RgtLyo.RowCount = 2
    Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.RgtLyo.Size = New System.Drawing.Size(188, 399)
    Me.RgtLyo.TabIndex = 104
    '
    'FldBar
    '
    Me.RgtLyo.SetColumnSpan(Me.FldBar, 2)
    Me.FldBar.Enabled = False
    Me.FldBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.FldBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FldAdd, Me.FldGps})
    Me.FldBar.Location = New System.Drawing.Point(0, 0)
    Me.FldBar.Name = "FldBar"
    Me.FldBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.FldBar.Size = New System.Drawing.Size(188, 25)
    Me.FldBar.TabIndex = 2
    '
    'FldAdd
    '
    Me.FldAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.FldAdd.Image = CType(resources.GetObject("FldAdd.Image"), System.Drawing.Image)
    Me.FldAdd.ImageTransparentColor = System.Drawing.Color.White
    Me.FldAdd.Name = "FldAdd"
    Me.FldAdd.Size = New System.Drawing.Size(23, 22)
    Me.FldAdd.Text = "Add Selected Fields"
    '
    'FldGps
    '
    Me.FldGps.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.FldGps.Image = CType(resources.GetObject("FldGps.Image"), System.Drawing.Image)
    Me.FldGps.ImageTransparentColor = System.Drawing.Color.White
    Me.FldGps.Name = "FldGps"
    Me.FldGps.Size = New System.Drawing.Size(23, 22)
    Me.FldGps.Text = "Select GPS Fields"
    '
    'FldFrm
    '
    Me.FldFrm.AutoSize = True
    Me.FldFrm.Controls.Add(Me.FldPan)
    Me.FldFrm.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FldFrm.Enabled = False
    Me.FldFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.FldFrm.Location = New System.Drawing.Point(3, 28)
    Me.FldFrm.Name = "FldFrm"
    Me.FldFrm.Padding = New System.Windows.Forms.Padding(6)
    Me.FldFrm.Size = New System.Drawing.Size(182, 368)
    Me.FldFrm.TabIndex = 99
    Me.FldFrm.TabStop = False
    Me.FldFrm.Text = "Fields"
    '
    'FldPan
    '
    Me.FldPan.BackColor = System.Drawing.SystemColors.Window
    Me.FldPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.FldPan.Controls.Add(Me.FldLst)
    Me.FldPan.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FldPan.Location = New System.Drawing.Point(6, 19)
    Me.FldPan.Name = "FldPan"
    Me.FldPan.Size = New System.Drawing.Size(170, 343)
    Me.FldPan.TabIndex = 1
    '
    'FldLst
    '
    Me.FldLst.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.FldLst.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FldLst.FormattingEnabled = True
    Me.FldLst.Location = New System.Drawing.Point(0, 0)
    Me.FldLst.Name = "FldLst"
    Me.FldLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
    Me.FldLst.Size = New System.Drawing.Size(166, 339)
    Me.FldLst.Sorted = True
    Me.FldLst.TabIndex = 0
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.StaLab)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel1.Location = New System.Drawing.Point(3, 402)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(584, 45)
    Me.Panel1.TabIndex = 100
    '
    'StaLab
    '
    Me.StaLab.Dock = System.Windows.Forms.DockStyle.Fill
    Me.StaLab.Location = New System.Drawing.Point(0, 0)
    Me.StaLab.Multiline = True
    Me.StaLab.Name = "StaLab"
    Me.StaLab.ReadOnly = True
    Me.StaLab.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.StaLab.Size = New System.Drawing.Size(584, 45)
    Me.StaLab.TabIndex = 0
    '
    'ImgExifEditor
    '
    Me.ClientSize = New System.Drawing.Size(590, 450)
    Me.Controls.Add(Me.SplCon)
    Me.Controls.Add(Me.Panel1)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(600, 480)
    Me.Name = "ImgExifEditor"
    Me.Padding = New System.Windows.Forms.Padding(3)
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "ToolPac Exif Editor"
    Me.LftLyo.ResumeLayout(False)
    Me.LftLyo.PerformLayout()
    Me.DetFrm.ResumeLayout(False)
    Me.DetFrm.PerformLayout()
    Me.DetLyo.ResumeLayout(False)
    Me.DetLyo.PerformLayout()
    Me.PrpFrm.ResumeLayout(False)
    Me.ConBar.ResumeLayout(False)
    Me.ConBar.PerformLayout()
    Me.PreFrm.ResumeLayout(False)
    Me.SplCon.Panel1.ResumeLayout(False)
    Me.SplCon.Panel2.ResumeLayout(False)
    Me.SplCon.ResumeLayout(False)
    Me.RgtLyo.ResumeLayout(False)
    Me.RgtLyo.PerformLayout()
    Me.FldBar.ResumeLayout(False)
    Me.FldBar.PerformLayout()
    Me.FldFrm.ResumeLayout(False)
    Me.FldPan.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.Panel1.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents LftLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents PrpFrm As System.Windows.Forms.GroupBox
  Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
  Friend WithEvents DetFrm As System.Windows.Forms.GroupBox
  Friend WithEvents DetLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents ConBar As System.Windows.Forms.ToolStrip
  Friend WithEvents TbrLod As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents SngNam As System.Windows.Forms.Label
  Friend WithEvents SngSiz As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Public WithEvents PreFrm As System.Windows.Forms.GroupBox
  Friend WithEvents SngPre As System.Windows.Forms.PictureBox
  Friend WithEvents SngDim As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents SngFmt As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
  Friend WithEvents MakBak As System.Windows.Forms.ToolStripButton
  Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
  Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents TbrCal As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrExp As System.Windows.Forms.ToolStripButton
  Friend WithEvents FldCol As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents ValCol As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents AddPan As System.Windows.Forms.ToolStripButton
  Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
  Friend WithEvents RgtLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents FldBar As System.Windows.Forms.ToolStrip
  Friend WithEvents FldAdd As System.Windows.Forms.ToolStripButton
  Public WithEvents FldFrm As System.Windows.Forms.GroupBox
  Friend WithEvents FldPan As System.Windows.Forms.Panel
  Friend WithEvents FldLst As System.Windows.Forms.ListBox
  Friend WithEvents FldGps As System.Windows.Forms.ToolStripButton
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents StaLab As System.Windows.Forms.TextBox
End Class

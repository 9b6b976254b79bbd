<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DwgSearch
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DwgSearch))
        Me.SrcApp = New System.Windows.Forms.CheckBox()
        Me.SrcFrm = New System.Windows.Forms.GroupBox()
        Me.CriLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PatMat = New System.Windows.Forms.CheckBox()
        Me.HolOnl = New System.Windows.Forms.CheckBox()
        Me.MatCas = New System.Windows.Forms.CheckBox()
        Me.SrcAll = New System.Windows.Forms.RadioButton()
        Me.SrcLbl = New System.Windows.Forms.Label()
        Me.SrcAny = New System.Windows.Forms.RadioButton()
        Me.SrcStr = New System.Windows.Forms.TextBox()
        Me.ResFrm = New System.Windows.Forms.GroupBox()
        Me.ResLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ShoDet = New System.Windows.Forms.Button()
        Me.OpnExi = New System.Windows.Forms.CheckBox()
        Me.SrcRes = New System.Windows.Forms.ListBox()
        Me.CpyClp = New System.Windows.Forms.Button()
        Me.ObjFrm = New System.Windows.Forms.GroupBox()
        Me.ObjLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SrcAtt = New System.Windows.Forms.CheckBox()
        Me.SrcDim = New System.Windows.Forms.CheckBox()
        Me.SrcImg = New System.Windows.Forms.CheckBox()
        Me.SrcLea = New System.Windows.Forms.CheckBox()
        Me.SrcMle = New System.Windows.Forms.CheckBox()
        Me.SrcMtx = New System.Windows.Forms.CheckBox()
        Me.SrcTxt = New System.Windows.Forms.CheckBox()
        Me.SrcTbl = New System.Windows.Forms.CheckBox()
        Me.SrcTol = New System.Windows.Forms.CheckBox()
        Me.TblFrm = New System.Windows.Forms.GroupBox()
        Me.TblLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SrcXrf = New System.Windows.Forms.CheckBox()
        Me.SrcVue = New System.Windows.Forms.CheckBox()
        Me.SrcBlk = New System.Windows.Forms.CheckBox()
        Me.SrcUcs = New System.Windows.Forms.CheckBox()
        Me.SrcTst = New System.Windows.Forms.CheckBox()
        Me.SrcLtp = New System.Windows.Forms.CheckBox()
        Me.SrcLay = New System.Windows.Forms.CheckBox()
        Me.SrcDst = New System.Windows.Forms.CheckBox()
        Me.SrcGrp = New System.Windows.Forms.CheckBox()
        Me.SrcLyo = New System.Windows.Forms.CheckBox()
        Me.PrpFrm = New System.Windows.Forms.GroupBox()
        Me.PrpLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SrcTit = New System.Windows.Forms.CheckBox()
        Me.SrcCus = New System.Windows.Forms.CheckBox()
        Me.SrcSub = New System.Windows.Forms.CheckBox()
        Me.SrcRev = New System.Windows.Forms.CheckBox()
        Me.SrcLsb = New System.Windows.Forms.CheckBox()
        Me.SrcCom = New System.Windows.Forms.CheckBox()
        Me.SrcKey = New System.Windows.Forms.CheckBox()
        Me.SrcAut = New System.Windows.Forms.CheckBox()
        Me.AddClr = New System.Windows.Forms.Button()
        Me.SavLst = New System.Windows.Forms.Button()
        Me.TopFrm = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.FilCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AddLst = New System.Windows.Forms.Button()
        Me.IncSub = New System.Windows.Forms.CheckBox()
        Me.AddFil = New System.Windows.Forms.Button()
        Me.AddFol = New System.Windows.Forms.Button()
        Me.ProLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.StartStop = New System.Windows.Forms.Button()
        Me.Help = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ConLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DotBar = New System.Windows.Forms.ToolStrip()
        Me.TooDot = New System.Windows.Forms.ToolStripButton()
        Me.SrcFrm.SuspendLayout()
        Me.CriLyo.SuspendLayout()
        Me.ResFrm.SuspendLayout()
        Me.ResLyo.SuspendLayout()
        Me.ObjFrm.SuspendLayout()
        Me.ObjLyo.SuspendLayout()
        Me.TblFrm.SuspendLayout()
        Me.TblLyo.SuspendLayout()
        Me.PrpFrm.SuspendLayout()
        Me.PrpLyo.SuspendLayout()
        Me.TopFrm.SuspendLayout()
        CType(Me.PrcGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ProLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.ConLyo.SuspendLayout()
        Me.DotBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'SrcApp
        '
        Me.SrcApp.AutoSize = True
        Me.SrcApp.BackColor = System.Drawing.SystemColors.Control
        Me.SrcApp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcApp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcApp.Location = New System.Drawing.Point(0, 0)
        Me.SrcApp.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcApp.Name = "SrcApp"
        Me.SrcApp.Size = New System.Drawing.Size(71, 18)
        Me.SrcApp.TabIndex = 33
        Me.SrcApp.Text = "AppId"
        Me.SrcApp.UseVisualStyleBackColor = True
        '
        'SrcFrm
        '
        Me.SrcFrm.AutoSize = True
        Me.SrcFrm.BackColor = System.Drawing.SystemColors.Control
        Me.FrmLyo.SetColumnSpan(Me.SrcFrm, 3)
        Me.SrcFrm.Controls.Add(Me.CriLyo)
        Me.SrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcFrm.Location = New System.Drawing.Point(3, 149)
        Me.SrcFrm.Name = "SrcFrm"
        Me.SrcFrm.Padding = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.SrcFrm.Size = New System.Drawing.Size(692, 73)
        Me.SrcFrm.TabIndex = 50
        Me.SrcFrm.TabStop = False
        Me.SrcFrm.Text = "Search Criteria"
        '
        'CriLyo
        '
        Me.CriLyo.ColumnCount = 4
        Me.CriLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.CriLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.CriLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.CriLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.CriLyo.Controls.Add(Me.PatMat, 3, 4)
        Me.CriLyo.Controls.Add(Me.HolOnl, 3, 2)
        Me.CriLyo.Controls.Add(Me.MatCas, 3, 0)
        Me.CriLyo.Controls.Add(Me.SrcAll, 2, 3)
        Me.CriLyo.Controls.Add(Me.SrcLbl, 0, 0)
        Me.CriLyo.Controls.Add(Me.SrcAny, 2, 0)
        Me.CriLyo.Controls.Add(Me.SrcStr, 1, 0)
        Me.CriLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CriLyo.Location = New System.Drawing.Point(3, 16)
        Me.CriLyo.Name = "CriLyo"
        Me.CriLyo.RowCount = 6
        Me.CriLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.CriLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.CriLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.CriLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.CriLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.CriLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.CriLyo.Size = New System.Drawing.Size(686, 51)
        Me.CriLyo.TabIndex = 60
        '
        'PatMat
        '
        Me.PatMat.AutoSize = True
        Me.PatMat.BackColor = System.Drawing.SystemColors.Control
        Me.PatMat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PatMat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PatMat.Location = New System.Drawing.Point(565, 32)
        Me.PatMat.Margin = New System.Windows.Forms.Padding(0)
        Me.PatMat.Name = "PatMat"
        Me.CriLyo.SetRowSpan(Me.PatMat, 2)
        Me.PatMat.Size = New System.Drawing.Size(121, 19)
        Me.PatMat.TabIndex = 6
        Me.PatMat.Text = "Pattern Matching"
        Me.PatMat.UseVisualStyleBackColor = True
        '
        'HolOnl
        '
        Me.HolOnl.AutoSize = True
        Me.HolOnl.BackColor = System.Drawing.SystemColors.Control
        Me.HolOnl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HolOnl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HolOnl.Location = New System.Drawing.Point(565, 16)
        Me.HolOnl.Margin = New System.Windows.Forms.Padding(0)
        Me.HolOnl.Name = "HolOnl"
        Me.CriLyo.SetRowSpan(Me.HolOnl, 2)
        Me.HolOnl.Size = New System.Drawing.Size(121, 16)
        Me.HolOnl.TabIndex = 5
        Me.HolOnl.Text = "Whole Words Only"
        Me.HolOnl.UseVisualStyleBackColor = True
        '
        'MatCas
        '
        Me.MatCas.AutoSize = True
        Me.MatCas.BackColor = System.Drawing.SystemColors.Control
        Me.MatCas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MatCas.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.MatCas.Location = New System.Drawing.Point(565, 0)
        Me.MatCas.Margin = New System.Windows.Forms.Padding(0)
        Me.MatCas.Name = "MatCas"
        Me.CriLyo.SetRowSpan(Me.MatCas, 2)
        Me.MatCas.Size = New System.Drawing.Size(121, 16)
        Me.MatCas.TabIndex = 4
        Me.MatCas.Text = "Match Case"
        Me.MatCas.UseVisualStyleBackColor = True
        '
        'SrcAll
        '
        Me.SrcAll.AutoSize = True
        Me.SrcAll.Dock = System.Windows.Forms.DockStyle.Top
        Me.SrcAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcAll.Location = New System.Drawing.Point(484, 27)
        Me.SrcAll.Name = "SrcAll"
        Me.CriLyo.SetRowSpan(Me.SrcAll, 3)
        Me.SrcAll.Size = New System.Drawing.Size(78, 18)
        Me.SrcAll.TabIndex = 13
        Me.SrcAll.Text = "All Words"
        Me.SrcAll.UseVisualStyleBackColor = True
        '
        'SrcLbl
        '
        Me.SrcLbl.BackColor = System.Drawing.SystemColors.Control
        Me.SrcLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcLbl.Location = New System.Drawing.Point(3, 0)
        Me.SrcLbl.Name = "SrcLbl"
        Me.CriLyo.SetRowSpan(Me.SrcLbl, 6)
        Me.SrcLbl.Size = New System.Drawing.Size(51, 51)
        Me.SrcLbl.TabIndex = 11
        Me.SrcLbl.Text = "String(s):"
        Me.SrcLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SrcAny
        '
        Me.SrcAny.AutoSize = True
        Me.SrcAny.Checked = True
        Me.SrcAny.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SrcAny.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcAny.Location = New System.Drawing.Point(484, 3)
        Me.SrcAny.Name = "SrcAny"
        Me.CriLyo.SetRowSpan(Me.SrcAny, 3)
        Me.SrcAny.Size = New System.Drawing.Size(78, 18)
        Me.SrcAny.TabIndex = 12
        Me.SrcAny.TabStop = True
        Me.SrcAny.Text = "Any Word"
        Me.SrcAny.UseVisualStyleBackColor = True
        '
        'SrcStr
        '
        Me.SrcStr.AcceptsReturn = True
        Me.SrcStr.BackColor = System.Drawing.SystemColors.Window
        Me.SrcStr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SrcStr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcStr.Location = New System.Drawing.Point(60, 3)
        Me.SrcStr.MaxLength = 0
        Me.SrcStr.Multiline = True
        Me.SrcStr.Name = "SrcStr"
        Me.CriLyo.SetRowSpan(Me.SrcStr, 6)
        Me.SrcStr.Size = New System.Drawing.Size(418, 45)
        Me.SrcStr.TabIndex = 1
        '
        'ResFrm
        '
        Me.ResFrm.BackColor = System.Drawing.SystemColors.Control
        Me.FrmLyo.SetColumnSpan(Me.ResFrm, 3)
        Me.ResFrm.Controls.Add(Me.ResLyo)
        Me.ResFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ResFrm.Location = New System.Drawing.Point(3, 328)
        Me.ResFrm.Name = "ResFrm"
        Me.ResFrm.Size = New System.Drawing.Size(692, 235)
        Me.ResFrm.TabIndex = 58
        Me.ResFrm.TabStop = False
        Me.ResFrm.Text = "Results List"
        '
        'ResLyo
        '
        Me.ResLyo.ColumnCount = 2
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 136.0!))
        Me.ResLyo.Controls.Add(Me.ShoDet, 1, 1)
        Me.ResLyo.Controls.Add(Me.OpnExi, 1, 2)
        Me.ResLyo.Controls.Add(Me.SrcRes, 0, 0)
        Me.ResLyo.Controls.Add(Me.CpyClp, 1, 0)
        Me.ResLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResLyo.Location = New System.Drawing.Point(3, 16)
        Me.ResLyo.Name = "ResLyo"
        Me.ResLyo.RowCount = 4
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.Size = New System.Drawing.Size(686, 216)
        Me.ResLyo.TabIndex = 18
        '
        'ShoDet
        '
        Me.ShoDet.BackColor = System.Drawing.SystemColors.Control
        Me.ShoDet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoDet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoDet.Location = New System.Drawing.Point(553, 27)
        Me.ShoDet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 1)
        Me.ShoDet.Name = "ShoDet"
        Me.ShoDet.Size = New System.Drawing.Size(130, 23)
        Me.ShoDet.TabIndex = 16
        Me.ShoDet.Text = "Details ..."
        Me.ShoDet.UseVisualStyleBackColor = True
        '
        'OpnExi
        '
        Me.OpnExi.AutoSize = True
        Me.OpnExi.BackColor = System.Drawing.SystemColors.Control
        Me.OpnExi.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OpnExi.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OpnExi.Location = New System.Drawing.Point(553, 54)
        Me.OpnExi.Name = "OpnExi"
        Me.OpnExi.Size = New System.Drawing.Size(130, 18)
        Me.OpnExi.TabIndex = 17
        Me.OpnExi.Text = "Open on Dialog Exit"
        Me.OpnExi.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.OpnExi.UseVisualStyleBackColor = True
        '
        'SrcRes
        '
        Me.SrcRes.BackColor = System.Drawing.SystemColors.Window
        Me.SrcRes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcRes.Location = New System.Drawing.Point(3, 3)
        Me.SrcRes.Name = "SrcRes"
        Me.ResLyo.SetRowSpan(Me.SrcRes, 4)
        Me.SrcRes.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.SrcRes.Size = New System.Drawing.Size(544, 210)
        Me.SrcRes.TabIndex = 14
        '
        'CpyClp
        '
        Me.CpyClp.BackColor = System.Drawing.SystemColors.Control
        Me.CpyClp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CpyClp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CpyClp.Location = New System.Drawing.Point(553, 0)
        Me.CpyClp.Margin = New System.Windows.Forms.Padding(3, 0, 3, 2)
        Me.CpyClp.Name = "CpyClp"
        Me.CpyClp.Size = New System.Drawing.Size(130, 23)
        Me.CpyClp.TabIndex = 15
        Me.CpyClp.Text = "Copy to Clipboard"
        Me.CpyClp.UseVisualStyleBackColor = True
        '
        'ObjFrm
        '
        Me.ObjFrm.AutoSize = True
        Me.ObjFrm.BackColor = System.Drawing.SystemColors.Control
        Me.ObjFrm.Controls.Add(Me.ObjLyo)
        Me.ObjFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjFrm.Location = New System.Drawing.Point(3, 228)
        Me.ObjFrm.Name = "ObjFrm"
        Me.ObjFrm.Padding = New System.Windows.Forms.Padding(9, 3, 6, 6)
        Me.ObjFrm.Size = New System.Drawing.Size(250, 94)
        Me.ObjFrm.TabIndex = 55
        Me.ObjFrm.TabStop = False
        Me.ObjFrm.Text = "Search Objects"
        '
        'ObjLyo
        '
        Me.ObjLyo.AutoSize = True
        Me.ObjLyo.ColumnCount = 3
        Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ObjLyo.Controls.Add(Me.SrcAtt, 0, 0)
        Me.ObjLyo.Controls.Add(Me.SrcDim, 0, 1)
        Me.ObjLyo.Controls.Add(Me.SrcImg, 0, 2)
        Me.ObjLyo.Controls.Add(Me.SrcLea, 0, 3)
        Me.ObjLyo.Controls.Add(Me.SrcMle, 1, 0)
        Me.ObjLyo.Controls.Add(Me.SrcMtx, 1, 1)
        Me.ObjLyo.Controls.Add(Me.SrcTxt, 1, 2)
        Me.ObjLyo.Controls.Add(Me.SrcTbl, 1, 3)
        Me.ObjLyo.Controls.Add(Me.SrcTol, 2, 0)
        Me.ObjLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjLyo.Location = New System.Drawing.Point(9, 16)
        Me.ObjLyo.Name = "ObjLyo"
        Me.ObjLyo.RowCount = 4
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.Size = New System.Drawing.Size(235, 72)
        Me.ObjLyo.TabIndex = 32
        '
        'SrcAtt
        '
        Me.SrcAtt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SrcAtt.AutoSize = True
        Me.SrcAtt.BackColor = System.Drawing.SystemColors.Control
        Me.SrcAtt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcAtt.Location = New System.Drawing.Point(0, 0)
        Me.SrcAtt.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcAtt.Name = "SrcAtt"
        Me.SrcAtt.Size = New System.Drawing.Size(71, 18)
        Me.SrcAtt.TabIndex = 26
        Me.SrcAtt.Text = "Attribute"
        Me.SrcAtt.UseVisualStyleBackColor = True
        '
        'SrcDim
        '
        Me.SrcDim.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SrcDim.AutoSize = True
        Me.SrcDim.BackColor = System.Drawing.SystemColors.Control
        Me.SrcDim.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcDim.Location = New System.Drawing.Point(0, 18)
        Me.SrcDim.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcDim.Name = "SrcDim"
        Me.SrcDim.Size = New System.Drawing.Size(81, 18)
        Me.SrcDim.TabIndex = 25
        Me.SrcDim.Text = "Dimension"
        Me.SrcDim.UseVisualStyleBackColor = True
        '
        'SrcImg
        '
        Me.SrcImg.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SrcImg.AutoSize = True
        Me.SrcImg.BackColor = System.Drawing.SystemColors.Control
        Me.SrcImg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcImg.Location = New System.Drawing.Point(0, 36)
        Me.SrcImg.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcImg.Name = "SrcImg"
        Me.SrcImg.Size = New System.Drawing.Size(61, 18)
        Me.SrcImg.TabIndex = 29
        Me.SrcImg.Text = "Image"
        Me.SrcImg.UseVisualStyleBackColor = True
        '
        'SrcLea
        '
        Me.SrcLea.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SrcLea.AutoSize = True
        Me.SrcLea.BackColor = System.Drawing.SystemColors.Control
        Me.SrcLea.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcLea.Location = New System.Drawing.Point(0, 54)
        Me.SrcLea.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcLea.Name = "SrcLea"
        Me.SrcLea.Size = New System.Drawing.Size(65, 18)
        Me.SrcLea.TabIndex = 28
        Me.SrcLea.Text = "Leader"
        Me.SrcLea.UseVisualStyleBackColor = True
        '
        'SrcMle
        '
        Me.SrcMle.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SrcMle.AutoSize = True
        Me.SrcMle.BackColor = System.Drawing.SystemColors.Control
        Me.SrcMle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcMle.Location = New System.Drawing.Point(81, 0)
        Me.SrcMle.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcMle.Name = "SrcMle"
        Me.SrcMle.Size = New System.Drawing.Size(74, 18)
        Me.SrcMle.TabIndex = 32
        Me.SrcMle.Text = "MLeader"
        Me.SrcMle.UseVisualStyleBackColor = True
        '
        'SrcMtx
        '
        Me.SrcMtx.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SrcMtx.AutoSize = True
        Me.SrcMtx.BackColor = System.Drawing.SystemColors.Control
        Me.SrcMtx.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcMtx.Location = New System.Drawing.Point(81, 18)
        Me.SrcMtx.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcMtx.Name = "SrcMtx"
        Me.SrcMtx.Size = New System.Drawing.Size(58, 18)
        Me.SrcMtx.TabIndex = 27
        Me.SrcMtx.Text = "Mtext"
        Me.SrcMtx.UseVisualStyleBackColor = True
        '
        'SrcTxt
        '
        Me.SrcTxt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SrcTxt.AutoSize = True
        Me.SrcTxt.BackColor = System.Drawing.SystemColors.Control
        Me.SrcTxt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcTxt.Location = New System.Drawing.Point(81, 36)
        Me.SrcTxt.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcTxt.Name = "SrcTxt"
        Me.SrcTxt.Size = New System.Drawing.Size(53, 18)
        Me.SrcTxt.TabIndex = 24
        Me.SrcTxt.Text = "Text"
        Me.SrcTxt.UseVisualStyleBackColor = True
        '
        'SrcTbl
        '
        Me.SrcTbl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SrcTbl.AutoSize = True
        Me.SrcTbl.BackColor = System.Drawing.SystemColors.Control
        Me.SrcTbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcTbl.Location = New System.Drawing.Point(81, 54)
        Me.SrcTbl.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcTbl.Name = "SrcTbl"
        Me.SrcTbl.Size = New System.Drawing.Size(59, 18)
        Me.SrcTbl.TabIndex = 31
        Me.SrcTbl.Text = "Table"
        Me.SrcTbl.UseVisualStyleBackColor = True
        '
        'SrcTol
        '
        Me.SrcTol.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SrcTol.AutoSize = True
        Me.SrcTol.BackColor = System.Drawing.SystemColors.Control
        Me.SrcTol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcTol.Location = New System.Drawing.Point(155, 0)
        Me.SrcTol.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcTol.Name = "SrcTol"
        Me.SrcTol.Size = New System.Drawing.Size(80, 18)
        Me.SrcTol.TabIndex = 30
        Me.SrcTol.Text = "Tolerance"
        Me.SrcTol.UseVisualStyleBackColor = True
        '
        'TblFrm
        '
        Me.TblFrm.AutoSize = True
        Me.TblFrm.BackColor = System.Drawing.SystemColors.Control
        Me.TblFrm.Controls.Add(Me.TblLyo)
        Me.TblFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TblFrm.Location = New System.Drawing.Point(259, 228)
        Me.TblFrm.Name = "TblFrm"
        Me.TblFrm.Padding = New System.Windows.Forms.Padding(9, 3, 6, 6)
        Me.TblFrm.Size = New System.Drawing.Size(217, 94)
        Me.TblFrm.TabIndex = 56
        Me.TblFrm.TabStop = False
        Me.TblFrm.Text = "Search Tables"
        '
        'TblLyo
        '
        Me.TblLyo.AutoSize = True
        Me.TblLyo.ColumnCount = 3
        Me.TblLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TblLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TblLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TblLyo.Controls.Add(Me.SrcApp, 0, 0)
        Me.TblLyo.Controls.Add(Me.SrcXrf, 2, 2)
        Me.TblLyo.Controls.Add(Me.SrcVue, 2, 1)
        Me.TblLyo.Controls.Add(Me.SrcBlk, 0, 1)
        Me.TblLyo.Controls.Add(Me.SrcUcs, 2, 0)
        Me.TblLyo.Controls.Add(Me.SrcTst, 1, 3)
        Me.TblLyo.Controls.Add(Me.SrcLtp, 1, 2)
        Me.TblLyo.Controls.Add(Me.SrcLay, 1, 0)
        Me.TblLyo.Controls.Add(Me.SrcDst, 0, 2)
        Me.TblLyo.Controls.Add(Me.SrcGrp, 0, 3)
        Me.TblLyo.Controls.Add(Me.SrcLyo, 1, 1)
        Me.TblLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TblLyo.Location = New System.Drawing.Point(9, 16)
        Me.TblLyo.Name = "TblLyo"
        Me.TblLyo.RowCount = 4
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TblLyo.Size = New System.Drawing.Size(202, 72)
        Me.TblLyo.TabIndex = 39
        '
        'SrcXrf
        '
        Me.SrcXrf.AutoSize = True
        Me.SrcXrf.BackColor = System.Drawing.SystemColors.Control
        Me.SrcXrf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcXrf.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcXrf.Location = New System.Drawing.Point(147, 36)
        Me.SrcXrf.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcXrf.Name = "SrcXrf"
        Me.SrcXrf.Size = New System.Drawing.Size(55, 18)
        Me.SrcXrf.TabIndex = 9
        Me.SrcXrf.Text = "Xref"
        Me.SrcXrf.UseVisualStyleBackColor = True
        '
        'SrcVue
        '
        Me.SrcVue.AutoSize = True
        Me.SrcVue.BackColor = System.Drawing.SystemColors.Control
        Me.SrcVue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcVue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcVue.Location = New System.Drawing.Point(147, 18)
        Me.SrcVue.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcVue.Name = "SrcVue"
        Me.SrcVue.Size = New System.Drawing.Size(55, 18)
        Me.SrcVue.TabIndex = 32
        Me.SrcVue.Text = "View"
        Me.SrcVue.UseVisualStyleBackColor = True
        '
        'SrcBlk
        '
        Me.SrcBlk.AutoSize = True
        Me.SrcBlk.BackColor = System.Drawing.SystemColors.Control
        Me.SrcBlk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcBlk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcBlk.Location = New System.Drawing.Point(0, 18)
        Me.SrcBlk.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcBlk.Name = "SrcBlk"
        Me.SrcBlk.Size = New System.Drawing.Size(71, 18)
        Me.SrcBlk.TabIndex = 34
        Me.SrcBlk.Text = "Block"
        Me.SrcBlk.UseVisualStyleBackColor = True
        '
        'SrcUcs
        '
        Me.SrcUcs.AutoSize = True
        Me.SrcUcs.BackColor = System.Drawing.SystemColors.Control
        Me.SrcUcs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcUcs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcUcs.Location = New System.Drawing.Point(147, 0)
        Me.SrcUcs.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcUcs.Name = "SrcUcs"
        Me.SrcUcs.Size = New System.Drawing.Size(55, 18)
        Me.SrcUcs.TabIndex = 7
        Me.SrcUcs.Text = "UCS"
        Me.SrcUcs.UseVisualStyleBackColor = True
        '
        'SrcTst
        '
        Me.SrcTst.AutoSize = True
        Me.SrcTst.BackColor = System.Drawing.SystemColors.Control
        Me.SrcTst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcTst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcTst.Location = New System.Drawing.Point(71, 54)
        Me.SrcTst.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcTst.Name = "SrcTst"
        Me.SrcTst.Size = New System.Drawing.Size(76, 18)
        Me.SrcTst.TabIndex = 38
        Me.SrcTst.Text = "TextStyle"
        Me.SrcTst.UseVisualStyleBackColor = True
        '
        'SrcLtp
        '
        Me.SrcLtp.AutoSize = True
        Me.SrcLtp.BackColor = System.Drawing.SystemColors.Control
        Me.SrcLtp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcLtp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcLtp.Location = New System.Drawing.Point(71, 36)
        Me.SrcLtp.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcLtp.Name = "SrcLtp"
        Me.SrcLtp.Size = New System.Drawing.Size(76, 18)
        Me.SrcLtp.TabIndex = 37
        Me.SrcLtp.Text = "Linetype"
        Me.SrcLtp.UseVisualStyleBackColor = True
        '
        'SrcLay
        '
        Me.SrcLay.AutoSize = True
        Me.SrcLay.BackColor = System.Drawing.SystemColors.Control
        Me.SrcLay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcLay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcLay.Location = New System.Drawing.Point(71, 0)
        Me.SrcLay.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcLay.Name = "SrcLay"
        Me.SrcLay.Size = New System.Drawing.Size(76, 18)
        Me.SrcLay.TabIndex = 36
        Me.SrcLay.Text = "Layer"
        Me.SrcLay.UseVisualStyleBackColor = True
        '
        'SrcDst
        '
        Me.SrcDst.AutoSize = True
        Me.SrcDst.BackColor = System.Drawing.SystemColors.Control
        Me.SrcDst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcDst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcDst.Location = New System.Drawing.Point(0, 36)
        Me.SrcDst.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcDst.Name = "SrcDst"
        Me.SrcDst.Size = New System.Drawing.Size(71, 18)
        Me.SrcDst.TabIndex = 35
        Me.SrcDst.Text = "Dimstyle"
        Me.SrcDst.UseVisualStyleBackColor = True
        '
        'SrcGrp
        '
        Me.SrcGrp.AutoSize = True
        Me.SrcGrp.BackColor = System.Drawing.SystemColors.Control
        Me.SrcGrp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcGrp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcGrp.Location = New System.Drawing.Point(0, 54)
        Me.SrcGrp.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcGrp.Name = "SrcGrp"
        Me.SrcGrp.Size = New System.Drawing.Size(71, 18)
        Me.SrcGrp.TabIndex = 10
        Me.SrcGrp.Text = "Group"
        Me.SrcGrp.UseVisualStyleBackColor = True
        '
        'SrcLyo
        '
        Me.SrcLyo.AutoSize = True
        Me.SrcLyo.BackColor = System.Drawing.SystemColors.Control
        Me.SrcLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcLyo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcLyo.Location = New System.Drawing.Point(71, 18)
        Me.SrcLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcLyo.Name = "SrcLyo"
        Me.SrcLyo.Size = New System.Drawing.Size(76, 18)
        Me.SrcLyo.TabIndex = 8
        Me.SrcLyo.Text = "Layout"
        Me.SrcLyo.UseVisualStyleBackColor = True
        '
        'PrpFrm
        '
        Me.PrpFrm.AutoSize = True
        Me.PrpFrm.BackColor = System.Drawing.SystemColors.Control
        Me.PrpFrm.Controls.Add(Me.PrpLyo)
        Me.PrpFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpFrm.Location = New System.Drawing.Point(482, 228)
        Me.PrpFrm.Name = "PrpFrm"
        Me.PrpFrm.Padding = New System.Windows.Forms.Padding(9, 3, 6, 6)
        Me.PrpFrm.Size = New System.Drawing.Size(213, 94)
        Me.PrpFrm.TabIndex = 57
        Me.PrpFrm.TabStop = False
        Me.PrpFrm.Text = "Search Properties"
        '
        'PrpLyo
        '
        Me.PrpLyo.ColumnCount = 2
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrpLyo.Controls.Add(Me.SrcTit, 0, 0)
        Me.PrpLyo.Controls.Add(Me.SrcCus, 1, 3)
        Me.PrpLyo.Controls.Add(Me.SrcSub, 0, 1)
        Me.PrpLyo.Controls.Add(Me.SrcRev, 1, 2)
        Me.PrpLyo.Controls.Add(Me.SrcLsb, 1, 1)
        Me.PrpLyo.Controls.Add(Me.SrcCom, 1, 0)
        Me.PrpLyo.Controls.Add(Me.SrcKey, 0, 3)
        Me.PrpLyo.Controls.Add(Me.SrcAut, 0, 2)
        Me.PrpLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpLyo.Location = New System.Drawing.Point(9, 16)
        Me.PrpLyo.Name = "PrpLyo"
        Me.PrpLyo.RowCount = 4
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.Size = New System.Drawing.Size(198, 72)
        Me.PrpLyo.TabIndex = 48
        '
        'SrcTit
        '
        Me.SrcTit.AutoSize = True
        Me.SrcTit.BackColor = System.Drawing.SystemColors.Control
        Me.SrcTit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcTit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcTit.Location = New System.Drawing.Point(0, 0)
        Me.SrcTit.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcTit.Name = "SrcTit"
        Me.SrcTit.Size = New System.Drawing.Size(73, 18)
        Me.SrcTit.TabIndex = 41
        Me.SrcTit.Text = "Title"
        Me.SrcTit.UseVisualStyleBackColor = True
        '
        'SrcCus
        '
        Me.SrcCus.AutoSize = True
        Me.SrcCus.BackColor = System.Drawing.SystemColors.Control
        Me.SrcCus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcCus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcCus.Location = New System.Drawing.Point(73, 54)
        Me.SrcCus.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcCus.Name = "SrcCus"
        Me.SrcCus.Size = New System.Drawing.Size(125, 18)
        Me.SrcCus.TabIndex = 40
        Me.SrcCus.Text = "Custom"
        Me.SrcCus.UseVisualStyleBackColor = True
        '
        'SrcSub
        '
        Me.SrcSub.AutoSize = True
        Me.SrcSub.BackColor = System.Drawing.SystemColors.Control
        Me.SrcSub.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcSub.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcSub.Location = New System.Drawing.Point(0, 18)
        Me.SrcSub.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcSub.Name = "SrcSub"
        Me.SrcSub.Size = New System.Drawing.Size(73, 18)
        Me.SrcSub.TabIndex = 42
        Me.SrcSub.Text = "Subject"
        Me.SrcSub.UseVisualStyleBackColor = True
        '
        'SrcRev
        '
        Me.SrcRev.AutoSize = True
        Me.SrcRev.BackColor = System.Drawing.SystemColors.Control
        Me.SrcRev.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcRev.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcRev.Location = New System.Drawing.Point(73, 36)
        Me.SrcRev.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcRev.Name = "SrcRev"
        Me.SrcRev.Size = New System.Drawing.Size(125, 18)
        Me.SrcRev.TabIndex = 47
        Me.SrcRev.Text = "Revision"
        Me.SrcRev.UseVisualStyleBackColor = True
        '
        'SrcLsb
        '
        Me.SrcLsb.AutoSize = True
        Me.SrcLsb.BackColor = System.Drawing.SystemColors.Control
        Me.SrcLsb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcLsb.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcLsb.Location = New System.Drawing.Point(73, 18)
        Me.SrcLsb.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcLsb.Name = "SrcLsb"
        Me.SrcLsb.Size = New System.Drawing.Size(125, 18)
        Me.SrcLsb.TabIndex = 46
        Me.SrcLsb.Text = "LastSaveBy"
        Me.SrcLsb.UseVisualStyleBackColor = True
        '
        'SrcCom
        '
        Me.SrcCom.AutoSize = True
        Me.SrcCom.BackColor = System.Drawing.SystemColors.Control
        Me.SrcCom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcCom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcCom.Location = New System.Drawing.Point(73, 0)
        Me.SrcCom.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcCom.Name = "SrcCom"
        Me.SrcCom.Size = New System.Drawing.Size(125, 18)
        Me.SrcCom.TabIndex = 45
        Me.SrcCom.Text = "Comments"
        Me.SrcCom.UseVisualStyleBackColor = True
        '
        'SrcKey
        '
        Me.SrcKey.AutoSize = True
        Me.SrcKey.BackColor = System.Drawing.SystemColors.Control
        Me.SrcKey.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcKey.Location = New System.Drawing.Point(0, 54)
        Me.SrcKey.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcKey.Name = "SrcKey"
        Me.SrcKey.Size = New System.Drawing.Size(73, 18)
        Me.SrcKey.TabIndex = 44
        Me.SrcKey.Text = "Keyword"
        Me.SrcKey.UseVisualStyleBackColor = True
        '
        'SrcAut
        '
        Me.SrcAut.AutoSize = True
        Me.SrcAut.BackColor = System.Drawing.SystemColors.Control
        Me.SrcAut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcAut.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcAut.Location = New System.Drawing.Point(0, 36)
        Me.SrcAut.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcAut.Name = "SrcAut"
        Me.SrcAut.Size = New System.Drawing.Size(73, 18)
        Me.SrcAut.TabIndex = 43
        Me.SrcAut.Text = "Author"
        Me.SrcAut.UseVisualStyleBackColor = True
        '
        'AddClr
        '
        Me.AddClr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddClr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AddClr.Location = New System.Drawing.Point(3, 0)
        Me.AddClr.Margin = New System.Windows.Forms.Padding(3, 0, 3, 1)
        Me.AddClr.Name = "AddClr"
        Me.AddClr.Size = New System.Drawing.Size(82, 23)
        Me.AddClr.TabIndex = 1
        Me.AddClr.Text = "Clear"
        Me.AddClr.UseVisualStyleBackColor = True
        '
        'SavLst
        '
        Me.SavLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SavLst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SavLst.Location = New System.Drawing.Point(3, 120)
        Me.SavLst.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.SavLst.Name = "SavLst"
        Me.SavLst.Size = New System.Drawing.Size(82, 23)
        Me.SavLst.TabIndex = 6
        Me.SavLst.Text = "Save List ..."
        Me.SavLst.UseVisualStyleBackColor = True
        '
        'TopFrm
        '
        Me.TopFrm.AutoSize = True
        Me.FrmLyo.SetColumnSpan(Me.TopFrm, 3)
        Me.TopFrm.Controls.Add(Me.PrcGrd)
        Me.TopFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TopFrm.Location = New System.Drawing.Point(3, 3)
        Me.TopFrm.Name = "TopFrm"
        Me.TopFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.TopFrm.Size = New System.Drawing.Size(692, 140)
        Me.TopFrm.TabIndex = 0
        Me.TopFrm.TabStop = False
        Me.TopFrm.Text = "Process Files"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowDrop = True
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FilCol, Me.ResCol})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle3
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PrcGrd.Location = New System.Drawing.Point(6, 19)
        Me.PrcGrd.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PrcGrd.MultiSelect = False
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.ReadOnly = True
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowHeadersWidth = 18
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(680, 115)
        Me.PrcGrd.TabIndex = 7
        '
        'FilCol
        '
        Me.FilCol.FillWeight = 199.2745!
        Me.FilCol.HeaderText = "File Name"
        Me.FilCol.Name = "FilCol"
        Me.FilCol.ReadOnly = True
        '
        'ResCol
        '
        Me.ResCol.FillWeight = 116.0657!
        Me.ResCol.HeaderText = "Results"
        Me.ResCol.Name = "ResCol"
        Me.ResCol.ReadOnly = True
        '
        'AddLst
        '
        Me.AddLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddLst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AddLst.Location = New System.Drawing.Point(3, 50)
        Me.AddLst.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.AddLst.Name = "AddLst"
        Me.AddLst.Size = New System.Drawing.Size(82, 23)
        Me.AddLst.TabIndex = 2
        Me.AddLst.Text = "Add List ..."
        Me.AddLst.UseVisualStyleBackColor = True
        '
        'IncSub
        '
        Me.IncSub.AutoSize = True
        Me.IncSub.Dock = System.Windows.Forms.DockStyle.Fill
        Me.IncSub.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IncSub.Location = New System.Drawing.Point(3, 100)
        Me.IncSub.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.IncSub.Name = "IncSub"
        Me.IncSub.Size = New System.Drawing.Size(82, 18)
        Me.IncSub.TabIndex = 5
        Me.IncSub.Text = "Subfolders"
        Me.IncSub.UseVisualStyleBackColor = True
        '
        'AddFil
        '
        Me.AddFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFil.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AddFil.Location = New System.Drawing.Point(3, 25)
        Me.AddFil.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.AddFil.Name = "AddFil"
        Me.AddFil.Size = New System.Drawing.Size(82, 23)
        Me.AddFil.TabIndex = 3
        Me.AddFil.Text = "Add Files ..."
        Me.AddFil.UseVisualStyleBackColor = True
        '
        'AddFol
        '
        Me.AddFol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AddFol.Location = New System.Drawing.Point(3, 75)
        Me.AddFol.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.AddFol.Name = "AddFol"
        Me.AddFol.Size = New System.Drawing.Size(82, 23)
        Me.AddFol.TabIndex = 4
        Me.AddFol.Text = "Add Folder ..."
        Me.AddFol.UseVisualStyleBackColor = True
        '
        'ProLyo
        '
        Me.ProLyo.AutoSize = True
        Me.ProLyo.ColumnCount = 1
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 9.0!))
        Me.ProLyo.Controls.Add(Me.StartStop, 0, 0)
        Me.ProLyo.Controls.Add(Me.Help, 0, 1)
        Me.ProLyo.Controls.Add(Me.Cancel, 0, 2)
        Me.ProLyo.Location = New System.Drawing.Point(698, 146)
        Me.ProLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.ProLyo.Name = "ProLyo"
        Me.ProLyo.RowCount = 4
        Me.FrmLyo.SetRowSpan(Me.ProLyo, 2)
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProLyo.Size = New System.Drawing.Size(84, 78)
        Me.ProLyo.TabIndex = 22
        '
        'StartStop
        '
        Me.StartStop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StartStop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.StartStop.Location = New System.Drawing.Point(3, 2)
        Me.StartStop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.StartStop.Name = "StartStop"
        Me.StartStop.Size = New System.Drawing.Size(78, 23)
        Me.StartStop.TabIndex = 2
        Me.StartStop.Text = "Start"
        Me.StartStop.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(3, 29)
        Me.Help.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(78, 23)
        Me.Help.TabIndex = 3
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(3, 55)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 1, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(78, 23)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Exit"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 4
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.Controls.Add(Me.DotBar, 3, 3)
        Me.FrmLyo.Controls.Add(Me.ConLyo, 3, 0)
        Me.FrmLyo.Controls.Add(Me.ProLyo, 3, 1)
        Me.FrmLyo.Controls.Add(Me.ResFrm, 0, 3)
        Me.FrmLyo.Controls.Add(Me.PrpFrm, 2, 2)
        Me.FrmLyo.Controls.Add(Me.TblFrm, 1, 2)
        Me.FrmLyo.Controls.Add(Me.ObjFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.SrcFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.TopFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(2, 2)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 79.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(786, 566)
        Me.FrmLyo.TabIndex = 23
        '
        'ConLyo
        '
        Me.ConLyo.AutoSize = True
        Me.ConLyo.ColumnCount = 1
        Me.ConLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ConLyo.Controls.Add(Me.SavLst, 0, 5)
        Me.ConLyo.Controls.Add(Me.AddClr, 0, 0)
        Me.ConLyo.Controls.Add(Me.IncSub, 0, 4)
        Me.ConLyo.Controls.Add(Me.AddLst, 0, 2)
        Me.ConLyo.Controls.Add(Me.AddFol, 0, 3)
        Me.ConLyo.Controls.Add(Me.AddFil, 0, 1)
        Me.ConLyo.Location = New System.Drawing.Point(698, 0)
        Me.ConLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.ConLyo.Name = "ConLyo"
        Me.ConLyo.RowCount = 6
        Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ConLyo.Size = New System.Drawing.Size(88, 146)
        Me.ConLyo.TabIndex = 24
        '
        'DotBar
        '
        Me.DotBar.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.DotBar.Dock = System.Windows.Forms.DockStyle.None
        Me.DotBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.DotBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TooDot})
        Me.DotBar.Location = New System.Drawing.Point(707, 325)
        Me.DotBar.Name = "DotBar"
        Me.DotBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.DotBar.Size = New System.Drawing.Size(70, 25)
        Me.DotBar.TabIndex = 99
        '
        'TooDot
        '
        Me.TooDot.Image = CType(resources.GetObject("TooDot.Image"), System.Drawing.Image)
        Me.TooDot.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TooDot.ImageTransparentColor = System.Drawing.Color.White
        Me.TooDot.Margin = New System.Windows.Forms.Padding(0)
        Me.TooDot.Name = "TooDot"
        Me.TooDot.Size = New System.Drawing.Size(67, 25)
        Me.TooDot.Text = "AlreMex"
        Me.TooDot.ToolTipText = "Redefining AutoCAD Productivity"
        '
        'DwgSearch
        '
        Me.AcceptButton = Me.StartStop
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(790, 570)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "DwgSearch"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Drawing Search"
        Me.SrcFrm.ResumeLayout(False)
        Me.CriLyo.ResumeLayout(False)
        Me.CriLyo.PerformLayout()
        Me.ResFrm.ResumeLayout(False)
        Me.ResLyo.ResumeLayout(False)
        Me.ResLyo.PerformLayout()
        Me.ObjFrm.ResumeLayout(False)
        Me.ObjFrm.PerformLayout()
        Me.ObjLyo.ResumeLayout(False)
        Me.ObjLyo.PerformLayout()
        Me.TblFrm.ResumeLayout(False)
        Me.TblFrm.PerformLayout()
        Me.TblLyo.ResumeLayout(False)
        Me.TblLyo.PerformLayout()
        Me.PrpFrm.ResumeLayout(False)
        Me.PrpLyo.ResumeLayout(False)
        Me.PrpLyo.PerformLayout()
        Me.TopFrm.ResumeLayout(False)
        CType(Me.PrcGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ProLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ConLyo.ResumeLayout(False)
        Me.ConLyo.PerformLayout()
        Me.DotBar.ResumeLayout(False)
        Me.DotBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub


    Public WithEvents SrcApp As System.Windows.Forms.CheckBox
    Public WithEvents SrcFrm As System.Windows.Forms.GroupBox
    Public WithEvents ResFrm As System.Windows.Forms.GroupBox
    Public WithEvents CpyClp As System.Windows.Forms.Button
    Public WithEvents OpnExi As System.Windows.Forms.CheckBox
    Public WithEvents ShoDet As System.Windows.Forms.Button
    Public WithEvents SrcRes As System.Windows.Forms.ListBox
    Public WithEvents ObjFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ObjLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents SrcTxt As System.Windows.Forms.CheckBox
    Public WithEvents SrcImg As System.Windows.Forms.CheckBox
    Public WithEvents SrcTbl As System.Windows.Forms.CheckBox
    Public WithEvents SrcTol As System.Windows.Forms.CheckBox
    Public WithEvents SrcMtx As System.Windows.Forms.CheckBox
    Public WithEvents SrcLea As System.Windows.Forms.CheckBox
    Public WithEvents SrcDim As System.Windows.Forms.CheckBox
    Public WithEvents SrcAtt As System.Windows.Forms.CheckBox
    Public WithEvents TblFrm As System.Windows.Forms.GroupBox
    Friend WithEvents TblLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents SrcXrf As System.Windows.Forms.CheckBox
    Public WithEvents SrcVue As System.Windows.Forms.CheckBox
    Public WithEvents SrcBlk As System.Windows.Forms.CheckBox
    Public WithEvents SrcUcs As System.Windows.Forms.CheckBox
    Public WithEvents SrcTst As System.Windows.Forms.CheckBox
    Public WithEvents SrcLtp As System.Windows.Forms.CheckBox
    Public WithEvents SrcLay As System.Windows.Forms.CheckBox
    Public WithEvents SrcDst As System.Windows.Forms.CheckBox
    Public WithEvents SrcGrp As System.Windows.Forms.CheckBox
    Public WithEvents SrcLyo As System.Windows.Forms.CheckBox
    Public WithEvents PrpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrpLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents SrcTit As System.Windows.Forms.CheckBox
    Public WithEvents SrcCus As System.Windows.Forms.CheckBox
    Public WithEvents SrcSub As System.Windows.Forms.CheckBox
    Public WithEvents SrcRev As System.Windows.Forms.CheckBox
    Public WithEvents SrcLsb As System.Windows.Forms.CheckBox
    Public WithEvents SrcCom As System.Windows.Forms.CheckBox
    Public WithEvents SrcKey As System.Windows.Forms.CheckBox
    Public WithEvents SrcAut As System.Windows.Forms.CheckBox
    Friend WithEvents AddClr As System.Windows.Forms.Button
    Friend WithEvents SavLst As System.Windows.Forms.Button
    Friend WithEvents AddLst As System.Windows.Forms.Button
    Friend WithEvents IncSub As System.Windows.Forms.CheckBox
    Friend WithEvents AddFil As System.Windows.Forms.Button
    Friend WithEvents AddFol As System.Windows.Forms.Button
    Friend WithEvents TopFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ProLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents StartStop As System.Windows.Forms.Button
    Friend WithEvents Help As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ResLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ConLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CriLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents PatMat As System.Windows.Forms.CheckBox
    Public WithEvents HolOnl As System.Windows.Forms.CheckBox
    Public WithEvents MatCas As System.Windows.Forms.CheckBox
    Friend WithEvents SrcAll As System.Windows.Forms.RadioButton
    Public WithEvents SrcLbl As System.Windows.Forms.Label
    Friend WithEvents SrcAny As System.Windows.Forms.RadioButton
    Public WithEvents SrcStr As System.Windows.Forms.TextBox
    Public WithEvents SrcMle As System.Windows.Forms.CheckBox
    Friend WithEvents FilCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ResCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DotBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TooDot As System.Windows.Forms.ToolStripButton
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DwgCompDetail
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DwgCompDetail))
        Me.DwgFrm = New System.Windows.Forms.GroupBox()
        Me.DwgLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.NewSel = New System.Windows.Forms.Button()
        Me.NewFil = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OldFil = New System.Windows.Forms.TextBox()
        Me.OldSel = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.OptFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ChkVue = New System.Windows.Forms.CheckBox()
        Me.ChkVar = New System.Windows.Forms.CheckBox()
        Me.ChkLay = New System.Windows.Forms.CheckBox()
        Me.ChkUcs = New System.Windows.Forms.CheckBox()
        Me.ChkTxt = New System.Windows.Forms.CheckBox()
        Me.ChkAid = New System.Windows.Forms.CheckBox()
        Me.ChkBlk = New System.Windows.Forms.CheckBox()
        Me.ChkDim = New System.Windows.Forms.CheckBox()
        Me.ChkPcf = New System.Windows.Forms.CheckBox()
        Me.ChkLtp = New System.Windows.Forms.CheckBox()
        Me.ChkGrp = New System.Windows.Forms.CheckBox()
        Me.ChkLyo = New System.Windows.Forms.CheckBox()
        Me.ChkObj = New System.Windows.Forms.CheckBox()
        Me.RepFrm = New System.Windows.Forms.GroupBox()
        Me.ResGrd = New System.Windows.Forms.DataGridView()
        Me.CatCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItmCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OldCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NewCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ComCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RepTbr = New System.Windows.Forms.ToolStrip()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.CatLbl = New System.Windows.Forms.ToolStripLabel()
        Me.CatLst = New System.Windows.Forms.ToolStripComboBox()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DwgFrm.SuspendLayout()
        Me.DwgLyo.SuspendLayout()
        Me.OptFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.RepFrm.SuspendLayout()
        Me.RepTbr.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'DwgFrm
        '
        Me.DwgFrm.BackColor = System.Drawing.SystemColors.Control
        Me.DwgFrm.Controls.Add(Me.DwgLyo)
        Me.DwgFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DwgFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DwgFrm.Location = New System.Drawing.Point(3, 3)
        Me.DwgFrm.Name = "DwgFrm"
        Me.DwgFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.DwgFrm.Size = New System.Drawing.Size(513, 76)
        Me.DwgFrm.TabIndex = 0
        Me.DwgFrm.TabStop = False
        Me.DwgFrm.Text = "Drawings"
        '
        'DwgLyo
        '
        Me.DwgLyo.ColumnCount = 3
        Me.DwgLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DwgLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DwgLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DwgLyo.Controls.Add(Me.NewSel, 2, 1)
        Me.DwgLyo.Controls.Add(Me.NewFil, 1, 1)
        Me.DwgLyo.Controls.Add(Me.Label1, 0, 0)
        Me.DwgLyo.Controls.Add(Me.Label2, 0, 1)
        Me.DwgLyo.Controls.Add(Me.OldFil, 1, 0)
        Me.DwgLyo.Controls.Add(Me.OldSel, 2, 0)
        Me.DwgLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DwgLyo.Location = New System.Drawing.Point(6, 16)
        Me.DwgLyo.Name = "DwgLyo"
        Me.DwgLyo.RowCount = 2
        Me.DwgLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DwgLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DwgLyo.Size = New System.Drawing.Size(501, 54)
        Me.DwgLyo.TabIndex = 29
        '
        'NewSel
        '
        Me.NewSel.BackColor = System.Drawing.SystemColors.Control
        Me.NewSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NewSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.NewSel.Location = New System.Drawing.Point(440, 29)
        Me.NewSel.Margin = New System.Windows.Forms.Padding(2)
        Me.NewSel.Name = "NewSel"
        Me.NewSel.Size = New System.Drawing.Size(59, 23)
        Me.NewSel.TabIndex = 3
        Me.NewSel.Text = "Select ..."
        Me.NewSel.UseVisualStyleBackColor = True
        '
        'NewFil
        '
        Me.NewFil.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewFil.Location = New System.Drawing.Point(54, 30)
        Me.NewFil.Name = "NewFil"
        Me.NewFil.Size = New System.Drawing.Size(381, 20)
        Me.NewFil.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(6, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Old File:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(0, 34)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "New File:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OldFil
        '
        Me.OldFil.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OldFil.Location = New System.Drawing.Point(54, 3)
        Me.OldFil.Name = "OldFil"
        Me.OldFil.Size = New System.Drawing.Size(381, 20)
        Me.OldFil.TabIndex = 0
        '
        'OldSel
        '
        Me.OldSel.BackColor = System.Drawing.SystemColors.Control
        Me.OldSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OldSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OldSel.Location = New System.Drawing.Point(440, 2)
        Me.OldSel.Margin = New System.Windows.Forms.Padding(2)
        Me.OldSel.Name = "OldSel"
        Me.OldSel.Size = New System.Drawing.Size(59, 23)
        Me.OldSel.TabIndex = 1
        Me.OldSel.Text = "Select ..."
        Me.OldSel.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(104, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(95, 26)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Exit"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Accept
        '
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(95, 26)
        Me.Accept.TabIndex = 3
        Me.Accept.Text = "Compare"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(205, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(95, 26)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'OptFrm
        '
        Me.OptFrm.BackColor = System.Drawing.SystemColors.Control
        Me.OptFrm.Controls.Add(Me.OptLyo)
        Me.OptFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OptFrm.Location = New System.Drawing.Point(3, 85)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.OptFrm.Size = New System.Drawing.Size(513, 68)
        Me.OptFrm.TabIndex = 1
        Me.OptFrm.TabStop = False
        Me.OptFrm.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.ColumnCount = 7
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OptLyo.Controls.Add(Me.ChkVue, 5, 1)
        Me.OptLyo.Controls.Add(Me.ChkVar, 5, 0)
        Me.OptLyo.Controls.Add(Me.ChkLay, 2, 0)
        Me.OptLyo.Controls.Add(Me.ChkUcs, 4, 1)
        Me.OptLyo.Controls.Add(Me.ChkTxt, 4, 0)
        Me.OptLyo.Controls.Add(Me.ChkAid, 0, 0)
        Me.OptLyo.Controls.Add(Me.ChkBlk, 0, 1)
        Me.OptLyo.Controls.Add(Me.ChkDim, 1, 0)
        Me.OptLyo.Controls.Add(Me.ChkPcf, 3, 1)
        Me.OptLyo.Controls.Add(Me.ChkLtp, 3, 0)
        Me.OptLyo.Controls.Add(Me.ChkGrp, 1, 1)
        Me.OptLyo.Controls.Add(Me.ChkLyo, 2, 1)
        Me.OptLyo.Controls.Add(Me.ChkObj, 6, 0)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(6, 16)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 2
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OptLyo.Size = New System.Drawing.Size(501, 46)
        Me.OptLyo.TabIndex = 28
        '
        'ChkVue
        '
        Me.ChkVue.BackColor = System.Drawing.SystemColors.Control
        Me.ChkVue.Checked = True
        Me.ChkVue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkVue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkVue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkVue.Location = New System.Drawing.Point(348, 23)
        Me.ChkVue.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkVue.Name = "ChkVue"
        Me.ChkVue.Size = New System.Drawing.Size(69, 23)
        Me.ChkVue.TabIndex = 11
        Me.ChkVue.Text = "Views"
        Me.ChkVue.UseVisualStyleBackColor = False
        '
        'ChkVar
        '
        Me.ChkVar.BackColor = System.Drawing.SystemColors.Control
        Me.ChkVar.Checked = True
        Me.ChkVar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkVar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkVar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkVar.Location = New System.Drawing.Point(348, 0)
        Me.ChkVar.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkVar.Name = "ChkVar"
        Me.ChkVar.Size = New System.Drawing.Size(69, 23)
        Me.ChkVar.TabIndex = 5
        Me.ChkVar.Text = "Variables"
        Me.ChkVar.UseVisualStyleBackColor = False
        '
        'ChkLay
        '
        Me.ChkLay.BackColor = System.Drawing.SystemColors.Control
        Me.ChkLay.Checked = True
        Me.ChkLay.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkLay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkLay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkLay.Location = New System.Drawing.Point(131, 0)
        Me.ChkLay.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkLay.Name = "ChkLay"
        Me.ChkLay.Size = New System.Drawing.Size(63, 23)
        Me.ChkLay.TabIndex = 2
        Me.ChkLay.Text = "Layers"
        Me.ChkLay.UseVisualStyleBackColor = False
        '
        'ChkUcs
        '
        Me.ChkUcs.BackColor = System.Drawing.SystemColors.Control
        Me.ChkUcs.Checked = True
        Me.ChkUcs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkUcs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkUcs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkUcs.Location = New System.Drawing.Point(273, 23)
        Me.ChkUcs.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkUcs.Name = "ChkUcs"
        Me.ChkUcs.Size = New System.Drawing.Size(75, 23)
        Me.ChkUcs.TabIndex = 10
        Me.ChkUcs.Text = "Ucss"
        Me.ChkUcs.UseVisualStyleBackColor = False
        '
        'ChkTxt
        '
        Me.ChkTxt.BackColor = System.Drawing.SystemColors.Control
        Me.ChkTxt.Checked = True
        Me.ChkTxt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkTxt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkTxt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkTxt.Location = New System.Drawing.Point(273, 0)
        Me.ChkTxt.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkTxt.Name = "ChkTxt"
        Me.ChkTxt.Size = New System.Drawing.Size(75, 23)
        Me.ChkTxt.TabIndex = 4
        Me.ChkTxt.Text = "TextStyles"
        Me.ChkTxt.UseVisualStyleBackColor = False
        '
        'ChkAid
        '
        Me.ChkAid.BackColor = System.Drawing.SystemColors.Control
        Me.ChkAid.Checked = True
        Me.ChkAid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkAid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkAid.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkAid.Location = New System.Drawing.Point(0, 0)
        Me.ChkAid.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkAid.Name = "ChkAid"
        Me.ChkAid.Size = New System.Drawing.Size(59, 23)
        Me.ChkAid.TabIndex = 0
        Me.ChkAid.Text = "AppIds"
        Me.ChkAid.UseVisualStyleBackColor = False
        '
        'ChkBlk
        '
        Me.ChkBlk.BackColor = System.Drawing.SystemColors.Control
        Me.ChkBlk.Checked = True
        Me.ChkBlk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkBlk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkBlk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkBlk.Location = New System.Drawing.Point(0, 23)
        Me.ChkBlk.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkBlk.Name = "ChkBlk"
        Me.ChkBlk.Size = New System.Drawing.Size(59, 23)
        Me.ChkBlk.TabIndex = 6
        Me.ChkBlk.Text = "Blocks"
        Me.ChkBlk.UseVisualStyleBackColor = False
        '
        'ChkDim
        '
        Me.ChkDim.BackColor = System.Drawing.SystemColors.Control
        Me.ChkDim.Checked = True
        Me.ChkDim.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkDim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkDim.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkDim.Location = New System.Drawing.Point(59, 0)
        Me.ChkDim.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkDim.Name = "ChkDim"
        Me.ChkDim.Size = New System.Drawing.Size(72, 23)
        Me.ChkDim.TabIndex = 1
        Me.ChkDim.Text = "DimStyles"
        Me.ChkDim.UseVisualStyleBackColor = False
        '
        'ChkPcf
        '
        Me.ChkPcf.BackColor = System.Drawing.SystemColors.Control
        Me.ChkPcf.Checked = True
        Me.ChkPcf.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkPcf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkPcf.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkPcf.Location = New System.Drawing.Point(194, 23)
        Me.ChkPcf.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkPcf.Name = "ChkPcf"
        Me.ChkPcf.Size = New System.Drawing.Size(79, 23)
        Me.ChkPcf.TabIndex = 9
        Me.ChkPcf.Text = "PlotConfigs"
        Me.ChkPcf.UseVisualStyleBackColor = False
        '
        'ChkLtp
        '
        Me.ChkLtp.BackColor = System.Drawing.SystemColors.Control
        Me.ChkLtp.Checked = True
        Me.ChkLtp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkLtp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkLtp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkLtp.Location = New System.Drawing.Point(194, 0)
        Me.ChkLtp.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkLtp.Name = "ChkLtp"
        Me.ChkLtp.Size = New System.Drawing.Size(79, 23)
        Me.ChkLtp.TabIndex = 3
        Me.ChkLtp.Text = "Linetypes"
        Me.ChkLtp.UseVisualStyleBackColor = False
        '
        'ChkGrp
        '
        Me.ChkGrp.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGrp.Checked = True
        Me.ChkGrp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGrp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkGrp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkGrp.Location = New System.Drawing.Point(59, 23)
        Me.ChkGrp.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkGrp.Name = "ChkGrp"
        Me.ChkGrp.Size = New System.Drawing.Size(72, 23)
        Me.ChkGrp.TabIndex = 7
        Me.ChkGrp.Text = "Groups"
        Me.ChkGrp.UseVisualStyleBackColor = False
        '
        'ChkLyo
        '
        Me.ChkLyo.BackColor = System.Drawing.SystemColors.Control
        Me.ChkLyo.Checked = True
        Me.ChkLyo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkLyo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkLyo.Location = New System.Drawing.Point(131, 23)
        Me.ChkLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkLyo.Name = "ChkLyo"
        Me.ChkLyo.Size = New System.Drawing.Size(63, 23)
        Me.ChkLyo.TabIndex = 8
        Me.ChkLyo.Text = "Layouts"
        Me.ChkLyo.UseVisualStyleBackColor = False
        '
        'ChkObj
        '
        Me.ChkObj.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChkObj.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkObj.Location = New System.Drawing.Point(420, 3)
        Me.ChkObj.Name = "ChkObj"
        Me.OptLyo.SetRowSpan(Me.ChkObj, 2)
        Me.ChkObj.Size = New System.Drawing.Size(78, 40)
        Me.ChkObj.TabIndex = 12
        Me.ChkObj.Text = "Drawing Objects"
        Me.ChkObj.UseVisualStyleBackColor = True
        '
        'RepFrm
        '
        Me.RepFrm.BackColor = System.Drawing.SystemColors.Control
        Me.RepFrm.Controls.Add(Me.ResGrd)
        Me.RepFrm.Controls.Add(Me.RepTbr)
        Me.RepFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RepFrm.Location = New System.Drawing.Point(3, 159)
        Me.RepFrm.Name = "RepFrm"
        Me.RepFrm.Size = New System.Drawing.Size(513, 309)
        Me.RepFrm.TabIndex = 2
        Me.RepFrm.TabStop = False
        Me.RepFrm.Text = "Report"
        '
        'ResGrd
        '
        Me.ResGrd.AllowUserToAddRows = False
        Me.ResGrd.AllowUserToDeleteRows = False
        Me.ResGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ResGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.ResGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CatCol, Me.ItmCol, Me.OldCol, Me.NewCol, Me.ComCol})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ResGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.ResGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ResGrd.Location = New System.Drawing.Point(3, 41)
        Me.ResGrd.Name = "ResGrd"
        Me.ResGrd.RowHeadersVisible = False
        Me.ResGrd.RowTemplate.Height = 20
        Me.ResGrd.Size = New System.Drawing.Size(507, 265)
        Me.ResGrd.TabIndex = 0
        '
        'CatCol
        '
        Me.CatCol.HeaderText = "Category"
        Me.CatCol.Name = "CatCol"
        '
        'ItmCol
        '
        Me.ItmCol.HeaderText = "Item"
        Me.ItmCol.Name = "ItmCol"
        '
        'OldCol
        '
        Me.OldCol.HeaderText = "Old Drawing"
        Me.OldCol.Name = "OldCol"
        '
        'NewCol
        '
        Me.NewCol.HeaderText = "New Drawing"
        Me.NewCol.Name = "NewCol"
        '
        'ComCol
        '
        Me.ComCol.HeaderText = "Comment"
        Me.ComCol.Name = "ComCol"
        '
        'RepTbr
        '
        Me.RepTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.RepTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrCpy, Me.SepOne, Me.TbrPrt, Me.TbrExl, Me.TbrWrd, Me.SepTwo, Me.CatLbl, Me.CatLst})
        Me.RepTbr.Location = New System.Drawing.Point(3, 16)
        Me.RepTbr.Name = "RepTbr"
        Me.RepTbr.Padding = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.RepTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.RepTbr.Size = New System.Drawing.Size(507, 25)
        Me.RepTbr.TabIndex = 0
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = CType(resources.GetObject("TbrCpy.Image"), System.Drawing.Image)
        Me.TbrCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 20)
        Me.TbrCpy.Text = "Copy"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = CType(resources.GetObject("TbrPrt.Image"), System.Drawing.Image)
        Me.TbrPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 20)
        Me.TbrPrt.Text = "Print ..."
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
        Me.TbrExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 20)
        Me.TbrExl.Text = "Export to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), System.Drawing.Image)
        Me.TbrWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 20)
        Me.TbrWrd.Text = "Send to Word"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'CatLbl
        '
        Me.CatLbl.Name = "CatLbl"
        Me.CatLbl.Size = New System.Drawing.Size(35, 20)
        Me.CatLbl.Text = "View:"
        '
        'CatLst
        '
        Me.CatLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CatLst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CatLst.Items.AddRange(New Object() {"All", "AppIds", "Blocks", "DimStyles", "Groups", "Layers", "Layouts", "Linetypes", "Objects", "PlotConfigs", "TextStyles", "Ucss", "Variables", "Views"})
        Me.CatLst.Name = "CatLst"
        Me.CatLst.Size = New System.Drawing.Size(121, 23)
        Me.CatLst.Sorted = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 4)
        Me.FrmLyo.Controls.Add(Me.RepFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.OptFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.DwgFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.Label3, 0, 3)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 5
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(519, 528)
        Me.FrmLyo.TabIndex = 28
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
        Me.BtnLyo.Location = New System.Drawing.Point(108, 493)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(303, 32)
        Me.BtnLyo.TabIndex = 29
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(3, 474)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(513, 13)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Important: Begin drawing compare with a new, empty drawing active!"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DwgCompDetail
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(525, 534)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(535, 375)
        Me.Name = "DwgCompDetail"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Drawing Compare"
        Me.DwgFrm.ResumeLayout(False)
        Me.DwgLyo.ResumeLayout(False)
        Me.DwgLyo.PerformLayout()
        Me.OptFrm.ResumeLayout(False)
        Me.OptLyo.ResumeLayout(False)
        Me.RepFrm.ResumeLayout(False)
        Me.RepFrm.PerformLayout()
        Me.RepTbr.ResumeLayout(False)
        Me.RepTbr.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents DwgFrm As GroupBox
    Public WithEvents Label1 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Cancel As Button
    Public WithEvents Accept As Button
    Public WithEvents ShoHlp As Button
    Public WithEvents OptFrm As GroupBox
    Public WithEvents ChkLay As CheckBox
    Public WithEvents ChkVar As CheckBox
    Public WithEvents ChkBlk As CheckBox
    Public WithEvents ChkTxt As CheckBox
    Public WithEvents ChkUcs As CheckBox
    Public WithEvents ChkVue As CheckBox
    Public WithEvents ChkLtp As CheckBox
    Public WithEvents ChkAid As CheckBox
    Public WithEvents ChkGrp As CheckBox
    Public WithEvents ChkDim As CheckBox
    Public WithEvents ChkLyo As CheckBox
    Public WithEvents ChkPcf As CheckBox
    Public WithEvents RepFrm As GroupBox
    Friend WithEvents OptLyo As TableLayoutPanel
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents DwgLyo As TableLayoutPanel
    Friend WithEvents BtnLyo As TableLayoutPanel
    Friend WithEvents RepTbr As ToolStrip
    Friend WithEvents TbrCpy As ToolStripButton
    Friend WithEvents SepOne As ToolStripSeparator
    Friend WithEvents TbrPrt As ToolStripButton
    Friend WithEvents TbrExl As ToolStripButton
    Friend WithEvents TbrWrd As ToolStripButton
    Friend WithEvents ResGrd As DataGridView
    Friend WithEvents SepTwo As ToolStripSeparator
    Friend WithEvents CatLst As ToolStripComboBox
    Friend WithEvents CatLbl As ToolStripLabel
    Friend WithEvents Label3 As Label
    Friend WithEvents CatCol As DataGridViewTextBoxColumn
    Friend WithEvents ItmCol As DataGridViewTextBoxColumn
    Friend WithEvents OldCol As DataGridViewTextBoxColumn
    Friend WithEvents NewCol As DataGridViewTextBoxColumn
    Friend WithEvents ComCol As DataGridViewTextBoxColumn
    Friend WithEvents ChkObj As CheckBox
    Friend WithEvents NewFil As TextBox
    Friend WithEvents OldFil As TextBox
    Public WithEvents OldSel As Button
    Public WithEvents NewSel As Button

End Class

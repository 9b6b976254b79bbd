<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DwgPropsLink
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
        Me.DwgLst = New ToolPac.CtlDwgProc()
        Me.OptFrm = New System.Windows.Forms.GroupBox()
        Me.OptPan = New System.Windows.Forms.Panel()
        Me.DwgBak = New System.Windows.Forms.CheckBox()
        Me.PreDat = New System.Windows.Forms.CheckBox()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.StartStop = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrpFrm = New System.Windows.Forms.GroupBox()
        Me.PrpLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrpGrd = New System.Windows.Forms.DataGridView()
        Me.PrpFld = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpVal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpChk = New System.Windows.Forms.CheckBox()
        Me.BlkFrm = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.BlkChk = New System.Windows.Forms.CheckBox()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BlkLbl = New System.Windows.Forms.Label()
        Me.BlkNam = New System.Windows.Forms.TextBox()
        Me.TagLbl = New System.Windows.Forms.Label()
        Me.TagPan = New System.Windows.Forms.Panel()
        Me.TagLst = New System.Windows.Forms.ListBox()
        Me.OptFrm.SuspendLayout()
        Me.OptPan.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.PrcLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.PrpFrm.SuspendLayout()
        Me.PrpLyo.SuspendLayout()
        Me.BlkFrm.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.TagPan.SuspendLayout()
        Me.SuspendLayout()
        '
        'DwgLst
        '
        Me.DwgLst.AutoSize = True
        Me.FrmLyo.SetColumnSpan(Me.DwgLst, 3)
        Me.DwgLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DwgLst.Location = New System.Drawing.Point(3, 3)
        Me.DwgLst.Name = "DwgLst"
        Me.DwgLst.Size = New System.Drawing.Size(576, 225)
        Me.DwgLst.TabIndex = 0
        '
        'OptFrm
        '
        Me.OptFrm.AutoSize = True
        Me.OptFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptFrm.BackColor = System.Drawing.SystemColors.Control
        Me.FrmLyo.SetColumnSpan(Me.OptFrm, 2)
        Me.OptFrm.Controls.Add(Me.OptPan)
        Me.OptFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OptFrm.Location = New System.Drawing.Point(3, 465)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.Padding = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.OptFrm.Size = New System.Drawing.Size(382, 50)
        Me.OptFrm.TabIndex = 100
        Me.OptFrm.TabStop = False
        Me.OptFrm.Text = "Process Options"
        '
        'OptPan
        '
        Me.OptPan.AutoSize = True
        Me.OptPan.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptPan.Controls.Add(Me.DwgBak)
        Me.OptPan.Controls.Add(Me.PreDat)
        Me.OptPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptPan.Location = New System.Drawing.Point(3, 16)
        Me.OptPan.Margin = New System.Windows.Forms.Padding(0)
        Me.OptPan.Name = "OptPan"
        Me.OptPan.Size = New System.Drawing.Size(376, 28)
        Me.OptPan.TabIndex = 16
        '
        'DwgBak
        '
        Me.DwgBak.AutoSize = True
        Me.DwgBak.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DwgBak.Location = New System.Drawing.Point(6, 6)
        Me.DwgBak.Name = "DwgBak"
        Me.DwgBak.Size = New System.Drawing.Size(150, 18)
        Me.DwgBak.TabIndex = 6
        Me.DwgBak.Text = "Backup Existing Drawing"
        Me.DwgBak.UseVisualStyleBackColor = True
        '
        'PreDat
        '
        Me.PreDat.AutoSize = True
        Me.PreDat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PreDat.Location = New System.Drawing.Point(156, 6)
        Me.PreDat.Name = "PreDat"
        Me.PreDat.Size = New System.Drawing.Size(147, 18)
        Me.PreDat.TabIndex = 7
        Me.PreDat.Text = "Preserve File Date/Time"
        Me.PreDat.UseVisualStyleBackColor = True
        '
        'PrcFrm
        '
        Me.PrcFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrcFrm.BackColor = System.Drawing.SystemColors.Control
        Me.PrcFrm.Controls.Add(Me.PrcLyo)
        Me.PrcFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcFrm.Location = New System.Drawing.Point(391, 465)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Padding = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.PrcFrm.Size = New System.Drawing.Size(185, 49)
        Me.PrcFrm.TabIndex = 99
        Me.PrcFrm.TabStop = False
        Me.PrcFrm.Text = "Process Control"
        '
        'PrcLyo
        '
        Me.PrcLyo.AutoSize = True
        Me.PrcLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrcLyo.ColumnCount = 2
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrcLyo.Controls.Add(Me.ShoHlp, 1, 0)
        Me.PrcLyo.Controls.Add(Me.StartStop, 0, 0)
        Me.PrcLyo.Dock = System.Windows.Forms.DockStyle.Top
        Me.PrcLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrcLyo.Name = "PrcLyo"
        Me.PrcLyo.RowCount = 1
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrcLyo.Size = New System.Drawing.Size(179, 27)
        Me.PrcLyo.TabIndex = 15
        '
        'ShoHlp
        '
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(92, 0)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(84, 24)
        Me.ShoHlp.TabIndex = 13
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'StartStop
        '
        Me.StartStop.BackColor = System.Drawing.SystemColors.Control
        Me.StartStop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StartStop.Enabled = False
        Me.StartStop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.StartStop.Location = New System.Drawing.Point(3, 0)
        Me.StartStop.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.StartStop.Name = "StartStop"
        Me.StartStop.Size = New System.Drawing.Size(83, 24)
        Me.StartStop.TabIndex = 9
        Me.StartStop.Text = "&Start"
        Me.StartStop.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 3
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.FrmLyo.Controls.Add(Me.OptFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.DwgLst, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrpFrm, 1, 1)
        Me.FrmLyo.Controls.Add(Me.BlkFrm, 2, 1)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 2, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(582, 518)
        Me.FrmLyo.TabIndex = 101
        '
        'PrpFrm
        '
        Me.PrpFrm.Controls.Add(Me.PrpLyo)
        Me.PrpFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpFrm.Location = New System.Drawing.Point(197, 234)
        Me.PrpFrm.Name = "PrpFrm"
        Me.PrpFrm.Size = New System.Drawing.Size(188, 225)
        Me.PrpFrm.TabIndex = 1
        Me.PrpFrm.TabStop = False
        Me.PrpFrm.Text = "Property Set (Not Linked)"
        '
        'PrpLyo
        '
        Me.PrpLyo.ColumnCount = 1
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrpLyo.Controls.Add(Me.PrpGrd, 0, 1)
        Me.PrpLyo.Controls.Add(Me.PrpChk, 0, 0)
        Me.PrpLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrpLyo.Name = "PrpLyo"
        Me.PrpLyo.RowCount = 2
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrpLyo.Size = New System.Drawing.Size(182, 206)
        Me.PrpLyo.TabIndex = 1
        '
        'PrpGrd
        '
        Me.PrpGrd.AllowUserToResizeRows = False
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
        Me.PrpGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrpFld, Me.PrpVal})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrpGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PrpGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpGrd.Location = New System.Drawing.Point(3, 27)
        Me.PrpGrd.Name = "PrpGrd"
        Me.PrpGrd.RowHeadersWidth = 26
        Me.PrpGrd.RowTemplate.Height = 20
        Me.PrpGrd.Size = New System.Drawing.Size(176, 176)
        Me.PrpGrd.TabIndex = 6
        '
        'PrpFld
        '
        Me.PrpFld.HeaderText = "Field"
        Me.PrpFld.Name = "PrpFld"
        Me.PrpFld.Width = 50
        '
        'PrpVal
        '
        Me.PrpVal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PrpVal.HeaderText = "Value"
        Me.PrpVal.Name = "PrpVal"
        '
        'PrpChk
        '
        Me.PrpChk.AutoSize = True
        Me.PrpChk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpChk.Location = New System.Drawing.Point(3, 3)
        Me.PrpChk.Name = "PrpChk"
        Me.PrpChk.Size = New System.Drawing.Size(130, 18)
        Me.PrpChk.TabIndex = 5
        Me.PrpChk.Text = "Populate From Block"
        Me.PrpChk.UseVisualStyleBackColor = True
        '
        'BlkFrm
        '
        Me.BlkFrm.Controls.Add(Me.TableLayoutPanel2)
        Me.BlkFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BlkFrm.Location = New System.Drawing.Point(391, 234)
        Me.BlkFrm.Name = "BlkFrm"
        Me.BlkFrm.Size = New System.Drawing.Size(188, 225)
        Me.BlkFrm.TabIndex = 101
        Me.BlkFrm.TabStop = False
        Me.BlkFrm.Text = "Block Set (Linked)"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 135.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label5, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.BlkChk, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(182, 206)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(1, 27)
        Me.Label5.Margin = New System.Windows.Forms.Padding(1, 3, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Tags:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BlkChk
        '
        Me.BlkChk.AutoSize = True
        Me.BlkChk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BlkChk.Location = New System.Drawing.Point(40, 3)
        Me.BlkChk.Name = "BlkChk"
        Me.BlkChk.Size = New System.Drawing.Size(130, 18)
        Me.BlkChk.TabIndex = 5
        Me.BlkChk.Text = "Populate From Props"
        Me.BlkChk.UseVisualStyleBackColor = True
        '
        'PrmFrm
        '
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrmFrm.Location = New System.Drawing.Point(3, 234)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(188, 225)
        Me.PrmFrm.TabIndex = 102
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.ColumnCount = 2
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 135.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.Controls.Add(Me.BlkLbl, 0, 0)
        Me.PrmLyo.Controls.Add(Me.BlkNam, 1, 0)
        Me.PrmLyo.Controls.Add(Me.TagLbl, 0, 1)
        Me.PrmLyo.Controls.Add(Me.TagPan, 1, 1)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 2
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(182, 206)
        Me.PrmLyo.TabIndex = 0
        '
        'BlkLbl
        '
        Me.BlkLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.BlkLbl.AutoSize = True
        Me.BlkLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BlkLbl.Location = New System.Drawing.Point(1, 6)
        Me.BlkLbl.Margin = New System.Windows.Forms.Padding(1, 0, 2, 0)
        Me.BlkLbl.Name = "BlkLbl"
        Me.BlkLbl.Size = New System.Drawing.Size(37, 13)
        Me.BlkLbl.TabIndex = 0
        Me.BlkLbl.Text = "Block:"
        Me.BlkLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BlkNam
        '
        Me.BlkNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkNam.Location = New System.Drawing.Point(43, 3)
        Me.BlkNam.Name = "BlkNam"
        Me.BlkNam.ReadOnly = True
        Me.BlkNam.Size = New System.Drawing.Size(136, 20)
        Me.BlkNam.TabIndex = 1
        '
        'TagLbl
        '
        Me.TagLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TagLbl.AutoSize = True
        Me.TagLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TagLbl.Location = New System.Drawing.Point(4, 29)
        Me.TagLbl.Margin = New System.Windows.Forms.Padding(1, 3, 2, 0)
        Me.TagLbl.Name = "TagLbl"
        Me.TagLbl.Size = New System.Drawing.Size(34, 13)
        Me.TagLbl.TabIndex = 2
        Me.TagLbl.Text = "Tags:"
        Me.TagLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TagPan
        '
        Me.TagPan.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TagPan.BackColor = System.Drawing.SystemColors.Window
        Me.TagPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TagPan.Controls.Add(Me.TagLst)
        Me.TagPan.Location = New System.Drawing.Point(43, 29)
        Me.TagPan.Name = "TagPan"
        Me.TagPan.Size = New System.Drawing.Size(136, 174)
        Me.TagPan.TabIndex = 4
        '
        'TagLst
        '
        Me.TagLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TagLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TagLst.FormattingEnabled = True
        Me.TagLst.Location = New System.Drawing.Point(0, 0)
        Me.TagLst.Name = "TagLst"
        Me.TagLst.Size = New System.Drawing.Size(132, 169)
        Me.TagLst.Sorted = True
        Me.TagLst.TabIndex = 0
        '
        'DwgPropsLink
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(588, 524)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 450)
        Me.Name = "DwgPropsLink"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Drawing Properties Link"
        Me.OptFrm.ResumeLayout(False)
        Me.OptFrm.PerformLayout()
        Me.OptPan.ResumeLayout(False)
        Me.OptPan.PerformLayout()
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcFrm.PerformLayout()
        Me.PrcLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.PrpFrm.ResumeLayout(False)
        Me.PrpLyo.ResumeLayout(False)
        Me.PrpLyo.PerformLayout()
        Me.BlkFrm.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.TagPan.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DwgLst As ToolPac.CtlDwgProc
    Public WithEvents PrcFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrcLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents ShoHlp As Button
    Public WithEvents StartStop As Button
    Public WithEvents OptFrm As GroupBox
    Friend WithEvents OptPan As System.Windows.Forms.Panel
    Friend WithEvents DwgBak As System.Windows.Forms.CheckBox
    Friend WithEvents PreDat As System.Windows.Forms.CheckBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BlkLbl As System.Windows.Forms.Label
    Friend WithEvents BlkNam As System.Windows.Forms.TextBox
    Friend WithEvents TagLbl As System.Windows.Forms.Label
    Friend WithEvents TagPan As System.Windows.Forms.Panel
    Friend WithEvents TagLst As System.Windows.Forms.ListBox
    Friend WithEvents BlkFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrpLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PrpChk As System.Windows.Forms.CheckBox
    Friend WithEvents BlkChk As System.Windows.Forms.CheckBox
    Friend WithEvents PrpGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PrpFld As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpVal As System.Windows.Forms.DataGridViewTextBoxColumn

End Class

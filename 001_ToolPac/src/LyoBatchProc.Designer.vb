<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LyoBatchProc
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LyoBatchProc))
        Me.LyoLst = New System.Windows.Forms.CheckedListBox()
        Me.ProFrm = New System.Windows.Forms.GroupBox()
        Me.ProLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ProBar = New System.Windows.Forms.ProgressBar()
        Me.ProLbl = New System.Windows.Forms.Label()
        Me.Process = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.TabCon = New System.Windows.Forms.TabControl()
        Me.BlkDel = New System.Windows.Forms.TabPage()
        Me.BlkPan = New System.Windows.Forms.Panel()
        Me.BlkLst = New System.Windows.Forms.ListBox()
        Me.BlkIns = New System.Windows.Forms.TabPage()
        Me.BlkLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BlkRot = New System.Windows.Forms.TextBox()
        Me.BlkScl = New System.Windows.Forms.TextBox()
        Me.BlkVer = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.BlkNam = New System.Windows.Forms.ComboBox()
        Me.AttGrd = New System.Windows.Forms.DataGridView()
        Me._Prompt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BlkLay = New System.Windows.Forms.ComboBox()
        Me.BlkHor = New System.Windows.Forms.TextBox()
        Me.ImgIns = New System.Windows.Forms.TabPage()
        Me.ImgLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ImgRot = New System.Windows.Forms.TextBox()
        Me.ImgScl = New System.Windows.Forms.TextBox()
        Me.ImgVer = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ImgNam = New System.Windows.Forms.ComboBox()
        Me.ImgLay = New System.Windows.Forms.ComboBox()
        Me.ImgHor = New System.Windows.Forms.TextBox()
        Me.ObjCpy = New System.Windows.Forms.TabPage()
        Me.CpyRes = New System.Windows.Forms.Label()
        Me.CpySel = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LyoBar = New System.Windows.Forms.ToolStrip()
        Me.SelAll = New System.Windows.Forms.ToolStripButton()
        Me.SelNon = New System.Windows.Forms.ToolStripButton()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ProFrm.SuspendLayout()
        Me.ProLyo.SuspendLayout()
        Me.TabCon.SuspendLayout()
        Me.BlkDel.SuspendLayout()
        Me.BlkPan.SuspendLayout()
        Me.BlkIns.SuspendLayout()
        Me.BlkLyo.SuspendLayout()
        Me.ImgIns.SuspendLayout()
        Me.ImgLyo.SuspendLayout()
        Me.ObjCpy.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.LyoBar.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'LyoLst
        '
        Me.LyoLst.BackColor = System.Drawing.SystemColors.Window
        Me.LyoLst.ColumnWidth = 123
        Me.LyoLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LyoLst.Location = New System.Drawing.Point(3, 28)
        Me.LyoLst.MultiColumn = True
        Me.LyoLst.Name = "LyoLst"
        Me.LyoLst.Size = New System.Drawing.Size(378, 199)
        Me.LyoLst.Sorted = True
        Me.LyoLst.TabIndex = 5
        '
        'ProFrm
        '
        Me.ProFrm.AutoSize = True
        Me.ProFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ProFrm.Controls.Add(Me.ProLyo)
        Me.ProFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ProFrm.Location = New System.Drawing.Point(3, 3)
        Me.ProFrm.Name = "ProFrm"
        Me.ProFrm.Size = New System.Drawing.Size(222, 42)
        Me.ProFrm.TabIndex = 14
        Me.ProFrm.TabStop = False
        Me.ProFrm.Text = "Progress"
        '
        'ProLyo
        '
        Me.ProLyo.AutoSize = True
        Me.ProLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ProLyo.ColumnCount = 2
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ProLyo.Controls.Add(Me.ProBar, 1, 0)
        Me.ProLyo.Controls.Add(Me.ProLbl, 0, 0)
        Me.ProLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProLyo.Location = New System.Drawing.Point(3, 16)
        Me.ProLyo.Name = "ProLyo"
        Me.ProLyo.RowCount = 1
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ProLyo.Size = New System.Drawing.Size(216, 23)
        Me.ProLyo.TabIndex = 21
        '
        'ProBar
        '
        Me.ProBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProBar.Location = New System.Drawing.Point(30, 5)
        Me.ProBar.Name = "ProBar"
        Me.ProBar.Size = New System.Drawing.Size(183, 12)
        Me.ProBar.TabIndex = 10
        '
        'ProLbl
        '
        Me.ProLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ProLbl.AutoSize = True
        Me.ProLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ProLbl.Location = New System.Drawing.Point(3, 5)
        Me.ProLbl.Name = "ProLbl"
        Me.ProLbl.Size = New System.Drawing.Size(21, 13)
        Me.ProLbl.TabIndex = 8
        Me.ProLbl.Text = "0%"
        Me.ProLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Process
        '
        Me.Process.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Process.AutoSize = True
        Me.Process.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Process.Location = New System.Drawing.Point(231, 9)
        Me.Process.Name = "Process"
        Me.Process.Size = New System.Drawing.Size(69, 36)
        Me.Process.TabIndex = 15
        Me.Process.Text = "Process"
        Me.Process.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(306, 9)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(69, 36)
        Me.ShoHlp.TabIndex = 17
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'TabCon
        '
        Me.TabCon.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabCon.Controls.Add(Me.BlkDel)
        Me.TabCon.Controls.Add(Me.BlkIns)
        Me.TabCon.Controls.Add(Me.ImgIns)
        Me.TabCon.Controls.Add(Me.ObjCpy)
        Me.TabCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCon.Location = New System.Drawing.Point(3, 236)
        Me.TabCon.Name = "TabCon"
        Me.TabCon.SelectedIndex = 0
        Me.TabCon.Size = New System.Drawing.Size(378, 316)
        Me.TabCon.TabIndex = 18
        '
        'BlkDel
        '
        Me.BlkDel.Controls.Add(Me.BlkPan)
        Me.BlkDel.Location = New System.Drawing.Point(4, 25)
        Me.BlkDel.Name = "BlkDel"
        Me.BlkDel.Size = New System.Drawing.Size(370, 287)
        Me.BlkDel.TabIndex = 3
        Me.BlkDel.Text = "Block Delete"
        Me.BlkDel.UseVisualStyleBackColor = True
        '
        'BlkPan
        '
        Me.BlkPan.BackColor = System.Drawing.SystemColors.Window
        Me.BlkPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.BlkPan.Controls.Add(Me.BlkLst)
        Me.BlkPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkPan.Location = New System.Drawing.Point(0, 0)
        Me.BlkPan.Name = "BlkPan"
        Me.BlkPan.Size = New System.Drawing.Size(370, 287)
        Me.BlkPan.TabIndex = 1
        '
        'BlkLst
        '
        Me.BlkLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.BlkLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkLst.FormattingEnabled = True
        Me.BlkLst.Location = New System.Drawing.Point(0, 0)
        Me.BlkLst.Name = "BlkLst"
        Me.BlkLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.BlkLst.Size = New System.Drawing.Size(366, 273)
        Me.BlkLst.Sorted = True
        Me.BlkLst.TabIndex = 0
        '
        'BlkIns
        '
        Me.BlkIns.BackColor = System.Drawing.SystemColors.Control
        Me.BlkIns.Controls.Add(Me.BlkLyo)
        Me.BlkIns.Location = New System.Drawing.Point(4, 25)
        Me.BlkIns.Name = "BlkIns"
        Me.BlkIns.Padding = New System.Windows.Forms.Padding(3)
        Me.BlkIns.Size = New System.Drawing.Size(370, 287)
        Me.BlkIns.TabIndex = 0
        Me.BlkIns.Text = "Block Insert"
        Me.BlkIns.UseVisualStyleBackColor = True
        '
        'BlkLyo
        '
        Me.BlkLyo.ColumnCount = 2
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BlkLyo.Controls.Add(Me.BlkRot, 1, 4)
        Me.BlkLyo.Controls.Add(Me.BlkScl, 1, 3)
        Me.BlkLyo.Controls.Add(Me.BlkVer, 1, 2)
        Me.BlkLyo.Controls.Add(Me.Label2, 0, 0)
        Me.BlkLyo.Controls.Add(Me.Label4, 0, 1)
        Me.BlkLyo.Controls.Add(Me.Label5, 0, 2)
        Me.BlkLyo.Controls.Add(Me.Label6, 0, 3)
        Me.BlkLyo.Controls.Add(Me.Label7, 0, 4)
        Me.BlkLyo.Controls.Add(Me.Label8, 0, 5)
        Me.BlkLyo.Controls.Add(Me.Label9, 0, 6)
        Me.BlkLyo.Controls.Add(Me.BlkNam, 1, 0)
        Me.BlkLyo.Controls.Add(Me.AttGrd, 1, 6)
        Me.BlkLyo.Controls.Add(Me.BlkLay, 1, 5)
        Me.BlkLyo.Controls.Add(Me.BlkHor, 1, 1)
        Me.BlkLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkLyo.Location = New System.Drawing.Point(3, 3)
        Me.BlkLyo.Name = "BlkLyo"
        Me.BlkLyo.RowCount = 7
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BlkLyo.Size = New System.Drawing.Size(364, 281)
        Me.BlkLyo.TabIndex = 0
        '
        'BlkRot
        '
        Me.BlkRot.Location = New System.Drawing.Point(63, 107)
        Me.BlkRot.Name = "BlkRot"
        Me.BlkRot.Size = New System.Drawing.Size(76, 20)
        Me.BlkRot.TabIndex = 13
        Me.BlkRot.Text = "0.0"
        '
        'BlkScl
        '
        Me.BlkScl.Location = New System.Drawing.Point(63, 81)
        Me.BlkScl.Name = "BlkScl"
        Me.BlkScl.Size = New System.Drawing.Size(76, 20)
        Me.BlkScl.TabIndex = 12
        Me.BlkScl.Text = "1.0"
        '
        'BlkVer
        '
        Me.BlkVer.Location = New System.Drawing.Point(63, 55)
        Me.BlkVer.Name = "BlkVer"
        Me.BlkVer.Size = New System.Drawing.Size(144, 20)
        Me.BlkVer.TabIndex = 11
        Me.BlkVer.Text = "0.0"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(19, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Name:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(40, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "X:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(40, 58)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(17, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Y:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(20, 84)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(37, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Scale:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(7, 110)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Rotation:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label8.AutoSize = True
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(21, 136)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(36, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Layer:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Location = New System.Drawing.Point(3, 162)
        Me.Label9.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(54, 119)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Attributes:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'BlkNam
        '
        Me.BlkNam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BlkNam.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BlkNam.FormattingEnabled = True
        Me.BlkNam.Location = New System.Drawing.Point(63, 3)
        Me.BlkNam.Name = "BlkNam"
        Me.BlkNam.Size = New System.Drawing.Size(298, 21)
        Me.BlkNam.Sorted = True
        Me.BlkNam.TabIndex = 7
        '
        'AttGrd
        '
        Me.AttGrd.AllowUserToAddRows = False
        Me.AttGrd.AllowUserToDeleteRows = False
        Me.AttGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AttGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.AttGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Prompt, Me._Value})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AttGrd.DefaultCellStyle = DataGridViewCellStyle1
        Me.AttGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttGrd.Location = New System.Drawing.Point(63, 159)
        Me.AttGrd.Name = "AttGrd"
        Me.AttGrd.RowHeadersVisible = False
        Me.AttGrd.RowTemplate.Height = 18
        Me.AttGrd.Size = New System.Drawing.Size(298, 119)
        Me.AttGrd.TabIndex = 8
        '
        '_Prompt
        '
        Me._Prompt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        Me._Prompt.DefaultCellStyle = DataGridViewCellStyle2
        Me._Prompt.HeaderText = "Prompt"
        Me._Prompt.Name = "_Prompt"
        Me._Prompt.ReadOnly = True
        Me._Prompt.Width = 65
        '
        '_Value
        '
        Me._Value.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._Value.HeaderText = "Value"
        Me._Value.Name = "_Value"
        '
        'BlkLay
        '
        Me.BlkLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkLay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BlkLay.FormattingEnabled = True
        Me.BlkLay.Location = New System.Drawing.Point(63, 133)
        Me.BlkLay.Name = "BlkLay"
        Me.BlkLay.Size = New System.Drawing.Size(298, 21)
        Me.BlkLay.Sorted = True
        Me.BlkLay.TabIndex = 9
        '
        'BlkHor
        '
        Me.BlkHor.Location = New System.Drawing.Point(63, 29)
        Me.BlkHor.Name = "BlkHor"
        Me.BlkHor.Size = New System.Drawing.Size(144, 20)
        Me.BlkHor.TabIndex = 10
        Me.BlkHor.Text = "0.0"
        '
        'ImgIns
        '
        Me.ImgIns.BackColor = System.Drawing.SystemColors.Control
        Me.ImgIns.Controls.Add(Me.ImgLyo)
        Me.ImgIns.Location = New System.Drawing.Point(4, 25)
        Me.ImgIns.Name = "ImgIns"
        Me.ImgIns.Padding = New System.Windows.Forms.Padding(3)
        Me.ImgIns.Size = New System.Drawing.Size(370, 287)
        Me.ImgIns.TabIndex = 1
        Me.ImgIns.Text = "Image Insert"
        Me.ImgIns.UseVisualStyleBackColor = True
        '
        'ImgLyo
        '
        Me.ImgLyo.ColumnCount = 2
        Me.ImgLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ImgLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ImgLyo.Controls.Add(Me.ImgRot, 1, 4)
        Me.ImgLyo.Controls.Add(Me.ImgScl, 1, 3)
        Me.ImgLyo.Controls.Add(Me.ImgVer, 1, 2)
        Me.ImgLyo.Controls.Add(Me.Label10, 0, 0)
        Me.ImgLyo.Controls.Add(Me.Label11, 0, 1)
        Me.ImgLyo.Controls.Add(Me.Label12, 0, 2)
        Me.ImgLyo.Controls.Add(Me.Label13, 0, 3)
        Me.ImgLyo.Controls.Add(Me.Label14, 0, 4)
        Me.ImgLyo.Controls.Add(Me.Label15, 0, 5)
        Me.ImgLyo.Controls.Add(Me.ImgNam, 1, 0)
        Me.ImgLyo.Controls.Add(Me.ImgLay, 1, 5)
        Me.ImgLyo.Controls.Add(Me.ImgHor, 1, 1)
        Me.ImgLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImgLyo.Location = New System.Drawing.Point(3, 3)
        Me.ImgLyo.Name = "ImgLyo"
        Me.ImgLyo.RowCount = 7
        Me.ImgLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.ImgLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.ImgLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.ImgLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.ImgLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.ImgLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.ImgLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ImgLyo.Size = New System.Drawing.Size(364, 281)
        Me.ImgLyo.TabIndex = 1
        '
        'ImgRot
        '
        Me.ImgRot.Location = New System.Drawing.Point(59, 107)
        Me.ImgRot.Name = "ImgRot"
        Me.ImgRot.Size = New System.Drawing.Size(76, 20)
        Me.ImgRot.TabIndex = 13
        Me.ImgRot.Text = "0.0"
        '
        'ImgScl
        '
        Me.ImgScl.Location = New System.Drawing.Point(59, 81)
        Me.ImgScl.Name = "ImgScl"
        Me.ImgScl.Size = New System.Drawing.Size(76, 20)
        Me.ImgScl.TabIndex = 12
        Me.ImgScl.Text = "1.0"
        '
        'ImgVer
        '
        Me.ImgVer.Location = New System.Drawing.Point(59, 55)
        Me.ImgVer.Name = "ImgVer"
        Me.ImgVer.Size = New System.Drawing.Size(144, 20)
        Me.ImgVer.TabIndex = 11
        Me.ImgVer.Text = "0.0"
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label10.AutoSize = True
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Location = New System.Drawing.Point(15, 6)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(38, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Name:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label11.AutoSize = True
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label11.Location = New System.Drawing.Point(36, 32)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(17, 13)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "X:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label12.AutoSize = True
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label12.Location = New System.Drawing.Point(36, 58)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(17, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Y:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label13.AutoSize = True
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label13.Location = New System.Drawing.Point(16, 84)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(37, 13)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "Scale:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label14.AutoSize = True
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label14.Location = New System.Drawing.Point(3, 110)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(50, 13)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "Rotation:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label15.AutoSize = True
        Me.Label15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label15.Location = New System.Drawing.Point(17, 136)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(36, 13)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "Layer:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ImgNam
        '
        Me.ImgNam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImgNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ImgNam.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ImgNam.FormattingEnabled = True
        Me.ImgNam.Location = New System.Drawing.Point(59, 3)
        Me.ImgNam.Name = "ImgNam"
        Me.ImgNam.Size = New System.Drawing.Size(302, 21)
        Me.ImgNam.Sorted = True
        Me.ImgNam.TabIndex = 7
        '
        'ImgLay
        '
        Me.ImgLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImgLay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ImgLay.FormattingEnabled = True
        Me.ImgLay.Location = New System.Drawing.Point(59, 133)
        Me.ImgLay.Name = "ImgLay"
        Me.ImgLay.Size = New System.Drawing.Size(302, 21)
        Me.ImgLay.Sorted = True
        Me.ImgLay.TabIndex = 9
        '
        'ImgHor
        '
        Me.ImgHor.Location = New System.Drawing.Point(59, 29)
        Me.ImgHor.Name = "ImgHor"
        Me.ImgHor.Size = New System.Drawing.Size(144, 20)
        Me.ImgHor.TabIndex = 10
        Me.ImgHor.Text = "0.0"
        '
        'ObjCpy
        '
        Me.ObjCpy.BackColor = System.Drawing.SystemColors.Control
        Me.ObjCpy.Controls.Add(Me.CpyRes)
        Me.ObjCpy.Controls.Add(Me.CpySel)
        Me.ObjCpy.Location = New System.Drawing.Point(4, 25)
        Me.ObjCpy.Name = "ObjCpy"
        Me.ObjCpy.Size = New System.Drawing.Size(370, 287)
        Me.ObjCpy.TabIndex = 2
        Me.ObjCpy.Text = "Object Copy"
        Me.ObjCpy.UseVisualStyleBackColor = True
        '
        'CpyRes
        '
        Me.CpyRes.AutoSize = True
        Me.CpyRes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CpyRes.Location = New System.Drawing.Point(119, 14)
        Me.CpyRes.Name = "CpyRes"
        Me.CpyRes.Size = New System.Drawing.Size(103, 13)
        Me.CpyRes.TabIndex = 1
        Me.CpyRes.Text = "(0) Objects Selected"
        '
        'CpySel
        '
        Me.CpySel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CpySel.Location = New System.Drawing.Point(6, 6)
        Me.CpySel.Name = "CpySel"
        Me.CpySel.Size = New System.Drawing.Size(107, 29)
        Me.CpySel.TabIndex = 0
        Me.CpySel.Text = "< Select Objects"
        Me.CpySel.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.LyoBar, 0, 0)
        Me.FrmLyo.Controls.Add(Me.LyoLst, 0, 1)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.TabCon, 0, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(384, 609)
        Me.FrmLyo.TabIndex = 19
        '
        'LyoBar
        '
        Me.LyoBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LyoBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.LyoBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelAll, Me.SelNon})
        Me.LyoBar.Location = New System.Drawing.Point(0, 0)
        Me.LyoBar.Name = "LyoBar"
        Me.LyoBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.LyoBar.Size = New System.Drawing.Size(384, 25)
        Me.LyoBar.TabIndex = 0
        '
        'SelAll
        '
        Me.SelAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelAll.Image = CType(resources.GetObject("SelAll.Image"), System.Drawing.Image)
        Me.SelAll.ImageTransparentColor = System.Drawing.Color.White
        Me.SelAll.Name = "SelAll"
        Me.SelAll.Size = New System.Drawing.Size(23, 22)
        Me.SelAll.Text = "Select All"
        '
        'SelNon
        '
        Me.SelNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelNon.Image = CType(resources.GetObject("SelNon.Image"), System.Drawing.Image)
        Me.SelNon.ImageTransparentColor = System.Drawing.Color.White
        Me.SelNon.Name = "SelNon"
        Me.SelNon.Size = New System.Drawing.Size(23, 22)
        Me.SelNon.Text = "Clear All"
        '
        'BtnLyo
        '
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BtnLyo.Controls.Add(Me.Process, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.ProFrm, 0, 0)
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.Location = New System.Drawing.Point(3, 558)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(378, 48)
        Me.BtnLyo.TabIndex = 20
        '
        'LyoBatchProc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(390, 615)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 550)
        Me.Name = "LyoBatchProc"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Layout Batch Process"
        Me.ProFrm.ResumeLayout(False)
        Me.ProFrm.PerformLayout()
        Me.ProLyo.ResumeLayout(False)
        Me.ProLyo.PerformLayout()
        Me.TabCon.ResumeLayout(False)
        Me.BlkDel.ResumeLayout(False)
        Me.BlkPan.ResumeLayout(False)
        Me.BlkIns.ResumeLayout(False)
        Me.BlkLyo.ResumeLayout(False)
        Me.BlkLyo.PerformLayout()
        Me.ImgIns.ResumeLayout(False)
        Me.ImgLyo.ResumeLayout(False)
        Me.ImgLyo.PerformLayout()
        Me.ObjCpy.ResumeLayout(False)
        Me.ObjCpy.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.LyoBar.ResumeLayout(False)
        Me.LyoBar.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents LyoLst As System.Windows.Forms.CheckedListBox
    Public WithEvents ProFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ProBar As System.Windows.Forms.ProgressBar
    Public WithEvents ProLbl As System.Windows.Forms.Label
    Public WithEvents Process As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents TabCon As System.Windows.Forms.TabControl
    Friend WithEvents BlkIns As System.Windows.Forms.TabPage
    Friend WithEvents ImgIns As System.Windows.Forms.TabPage
    Friend WithEvents ObjCpy As System.Windows.Forms.TabPage
    Friend WithEvents BlkLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents BlkNam As System.Windows.Forms.ComboBox
    Friend WithEvents AttGrd As System.Windows.Forms.DataGridView
    Friend WithEvents BlkRot As System.Windows.Forms.TextBox
    Friend WithEvents BlkScl As System.Windows.Forms.TextBox
    Friend WithEvents BlkVer As System.Windows.Forms.TextBox
    Friend WithEvents BlkLay As System.Windows.Forms.ComboBox
    Friend WithEvents BlkHor As System.Windows.Forms.TextBox
    Friend WithEvents _Prompt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Value As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ImgLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ImgRot As System.Windows.Forms.TextBox
    Friend WithEvents ImgScl As System.Windows.Forms.TextBox
    Friend WithEvents ImgVer As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ImgNam As System.Windows.Forms.ComboBox
    Friend WithEvents ImgLay As System.Windows.Forms.ComboBox
    Friend WithEvents ImgHor As System.Windows.Forms.TextBox
    Friend WithEvents CpySel As System.Windows.Forms.Button
    Friend WithEvents CpyRes As System.Windows.Forms.Label
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ProLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BlkDel As System.Windows.Forms.TabPage
    Friend WithEvents BlkLst As System.Windows.Forms.ListBox
    Friend WithEvents LyoBar As System.Windows.Forms.ToolStrip
    Friend WithEvents SelAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents SelNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents BlkPan As System.Windows.Forms.Panel
End Class
